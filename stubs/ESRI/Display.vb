' Stand-in for ArcObjects (ESRI.ArcGIS.Display): colors, color ramps and symbols that hold their
' settings (nothing is drawn), the screen display of the host's map panel with the transformation
' of its pixels to map coordinates, and the feedbacks a tool draws with.

Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    ''' <summary>
    ''' Colors, color ramps and symbols here only hold or compute values, and the screen display
    ''' draws nothing; what does run is the pixel-to-map transformation and the tracking of presses
    ''' on the host's panel. RubberPolygon.TrackNew asks ScreenDisplay.TrackPoints for points.
    ''' TrackPoints starts the list with LastMouseDown, then pumps window messages every 10 ms while
    ''' the host routes each press on the panel to Track. A double press ends the loop, and so does
    ''' disposing of the panel, in which case TrackPoints returns Nothing. Each press becomes a map
    ''' point through DisplayTransformation, so DeviceWidth, DeviceHeight and VisibleBounds must
    ''' match the panel or the points land in the wrong place. Unlike ArcObjects, where the rubber
    ''' band tracks the mouse by itself, nothing is tracked here unless the host forwards the
    ''' presses.
    ''' </summary>
    Public Enum esriScreenCache
        esriNoScreenCache = -1
    End Enum

    Public Enum esriColorRampAlgorithm
        esriHSVAlgorithm = 0
    End Enum

    Public Enum esriSimpleFillStyle
        esriSFSSolid = 0
        esriSFSNull = 1
    End Enum

    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
    End Enum

    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
    End Enum

    Public Interface IColor
        Property RGB() As Object
    End Interface

    Public Interface IRgbColor
        Property Blue() As Object
        Property Green() As Object
        Property RGB() As Object
        Property Red() As Object
    End Interface

    ''' <summary>A color: red, green and blue (0-255); RGB is the VB form red + 256 * green + 65536 * blue.</summary>
    Public Class RgbColor
        Implements IRgbColor, IColor
        Public Property Red() As Object = 0 Implements IRgbColor.Red
        Public Property Green() As Object = 0 Implements IRgbColor.Green
        Public Property Blue() As Object = 0 Implements IRgbColor.Blue
        Public Property RGB() As Object Implements IRgbColor.RGB, IColor.RGB
            Get
                Return CInt(Red) + 256 * CInt(Green) + 65536 * CInt(Blue)
            End Get
            Set(ByVal value As Object)
                Dim n As Integer = CInt(value)
                Red = n And &HFF
                Green = (n >> 8) And &HFF
                Blue = (n >> 16) And &HFF
            End Set
        End Property
    End Class

    Public Interface IEnumColors
        ReadOnly Property [Next]() As Object
        Sub Reset()
    End Interface

    ''' <summary>The colors of a ramp, one by one; Nothing after the last.</summary>
    Public Class EnumColors
        Implements IEnumColors
        Private ReadOnly m_Colors As List(Of IColor)
        Private m_Pos As Integer
        Public Sub New(ByVal colors As List(Of IColor))
            m_Colors = colors
        End Sub
        Public ReadOnly Property [Next]() As Object Implements IEnumColors.Next
            Get
                If m_Pos >= m_Colors.Count Then Return Nothing
                m_Pos += 1
                Return m_Colors(m_Pos - 1)
            End Get
        End Property
        Public Sub Reset() Implements IEnumColors.Reset
            m_Pos = 0
        End Sub
    End Class

    Public Interface IAlgorithmicColorRamp
        Property Algorithm() As Object
        Function Colors() As Object
        Sub CreateRamp(Optional ByRef ok As Object = Nothing)
        Property FromColor() As Object
        Property Size() As Object
        Property ToColor() As Object
    End Interface

    ''' <summary>Size colors running evenly from FromColor to ToColor (red, green and blue each
    ''' interpolated, whatever the algorithm).</summary>
    Public Class AlgorithmicColorRamp
        Implements IAlgorithmicColorRamp
        Private ReadOnly m_Colors As New List(Of IColor)
        Public Property Algorithm() As Object = esriColorRampAlgorithm.esriHSVAlgorithm Implements IAlgorithmicColorRamp.Algorithm
        Public Property FromColor() As Object Implements IAlgorithmicColorRamp.FromColor
        Public Property ToColor() As Object Implements IAlgorithmicColorRamp.ToColor
        Public Property Size() As Object = 0 Implements IAlgorithmicColorRamp.Size
        Public Function Colors() As Object Implements IAlgorithmicColorRamp.Colors
            Return New EnumColors(m_Colors)
        End Function
        ''' <summary>Makes the colors; ok is set True.</summary>
        Public Sub CreateRamp(Optional ByRef ok As Object = Nothing) Implements IAlgorithmicColorRamp.CreateRamp
            Dim pFrom As IRgbColor = CType(FromColor, IRgbColor)
            Dim pTo As IRgbColor = CType(ToColor, IRgbColor)
            Dim n As Integer = CInt(Size)
            m_Colors.Clear()
            For i As Integer = 0 To n - 1
                Dim t As Double = If(n > 1, i / (n - 1), 0)
                Dim c As New RgbColor
                c.Red = CInt(pFrom.Red + t * (pTo.Red - pFrom.Red))
                c.Green = CInt(pFrom.Green + t * (pTo.Green - pFrom.Green))
                c.Blue = CInt(pFrom.Blue + t * (pTo.Blue - pFrom.Blue))
                m_Colors.Add(c)
            Next
            ok = True
        End Sub
    End Class

    Public Interface IRandomColorRamp
        ReadOnly Property Colors() As Object
        Sub CreateRamp(Optional ByRef ok As Object = Nothing)
        Property EndHue() As Object
        Property MaxSaturation() As Object
        Property MaxValue() As Object
        Property MinSaturation() As Object
        Property MinValue() As Object
        Property Seed() As Object
        Property Size() As Object
        Property StartHue() As Object
        Property UseSeed() As Object
    End Interface

    ''' <summary>Size colors drawn from a random generator (seeded with Seed when UseSeed), with hue,
    ''' saturation and value in their ranges.</summary>
    Public Class RandomColorRamp
        Implements IRandomColorRamp
        Private ReadOnly m_Colors As New List(Of IColor)
        Public Property StartHue() As Object = 0 Implements IRandomColorRamp.StartHue
        Public Property EndHue() As Object = 360 Implements IRandomColorRamp.EndHue
        Public Property MinSaturation() As Object = 0 Implements IRandomColorRamp.MinSaturation
        Public Property MaxSaturation() As Object = 100 Implements IRandomColorRamp.MaxSaturation
        Public Property MinValue() As Object = 0 Implements IRandomColorRamp.MinValue
        Public Property MaxValue() As Object = 100 Implements IRandomColorRamp.MaxValue
        Public Property Seed() As Object = 0 Implements IRandomColorRamp.Seed
        Public Property UseSeed() As Object = False Implements IRandomColorRamp.UseSeed
        Public Property Size() As Object = 0 Implements IRandomColorRamp.Size
        Public ReadOnly Property Colors() As Object Implements IRandomColorRamp.Colors
            Get
                Return New EnumColors(m_Colors)
            End Get
        End Property
        ''' <summary>Makes the colors; ok is set True.</summary>
        Public Sub CreateRamp(Optional ByRef ok As Object = Nothing) Implements IRandomColorRamp.CreateRamp
            Dim rnd As Random = If(CBool(UseSeed), New Random(CInt(Seed)), New Random())
            m_Colors.Clear()
            For i As Integer = 0 To CInt(Size) - 1
                Dim h As Double = CDbl(StartHue) + rnd.NextDouble() * (CDbl(EndHue) - CDbl(StartHue))
                Dim s As Double = (CDbl(MinSaturation) + rnd.NextDouble() * (CDbl(MaxSaturation) - CDbl(MinSaturation))) / 100
                Dim v As Double = (CDbl(MinValue) + rnd.NextDouble() * (CDbl(MaxValue) - CDbl(MinValue))) / 100
                m_Colors.Add(FromHsv(h, s, v))
            Next
            ok = True
        End Sub
        Private Shared Function FromHsv(ByVal h As Double, ByVal s As Double, ByVal v As Double) As IColor
            Dim c As Double = v * s
            Dim hh As Double = ((h Mod 360) + 360) Mod 360 / 60
            Dim x As Double = c * (1 - Math.Abs(hh Mod 2 - 1))
            Dim r, g, b As Double
            Select Case CInt(Math.Floor(hh))
                Case 0 : r = c : g = x
                Case 1 : r = x : g = c
                Case 2 : g = c : b = x
                Case 3 : g = x : b = c
                Case 4 : r = x : b = c
                Case Else : r = c : b = x
            End Select
            Dim m As Double = v - c
            Dim pColor As New RgbColor
            pColor.Red = CInt((r + m) * 255)
            pColor.Green = CInt((g + m) * 255)
            pColor.Blue = CInt((b + m) * 255)
            Return pColor
        End Function
    End Class

    Public Interface ISymbol
    End Interface

    Public Interface ILineSymbol
        Property Color() As Object
        Property Width() As Object
    End Interface

    Public Interface ISimpleLineSymbol
        Property Style() As Object
    End Interface

    Public Class SimpleLineSymbol
        Implements ISimpleLineSymbol, ILineSymbol, ISymbol
        Public Property Style() As Object = esriSimpleLineStyle.esriSLSSolid Implements ISimpleLineSymbol.Style
        Public Property Color() As Object = New RgbColor Implements ILineSymbol.Color
        Public Property Width() As Object = 1.0 Implements ILineSymbol.Width
    End Class

    Public Interface IFillSymbol
        Property Color() As Object
    End Interface

    Public Interface ISimpleFillSymbol
        Property Color() As Object
        Property Outline() As Object
        Property Style() As Object
    End Interface

    Public Class SimpleFillSymbol
        Implements ISimpleFillSymbol, IFillSymbol, ISymbol
        Public Property Color() As Object = New RgbColor Implements ISimpleFillSymbol.Color, IFillSymbol.Color
        Public Property Outline() As Object = New SimpleLineSymbol Implements ISimpleFillSymbol.Outline
        Public Property Style() As Object = esriSimpleFillStyle.esriSFSSolid Implements ISimpleFillSymbol.Style
    End Class

    Public Interface ISimpleMarkerSymbol
        Property Color() As Object
        Property Outline() As Object
        Property OutlineSize() As Object
        Property Size() As Object
        Property Style() As Object
        Property XOffset() As Object
        Property YOffset() As Object
    End Interface

    Public Class SimpleMarkerSymbol
        Implements ISimpleMarkerSymbol, ISymbol
        Public Property Color() As Object = New RgbColor Implements ISimpleMarkerSymbol.Color
        Public Property Outline() As Object = False Implements ISimpleMarkerSymbol.Outline
        Public Property OutlineSize() As Object = 1 Implements ISimpleMarkerSymbol.OutlineSize
        Public Property Size() As Object = 8 Implements ISimpleMarkerSymbol.Size
        Public Property Style() As Object = esriSimpleMarkerStyle.esriSMSCircle Implements ISimpleMarkerSymbol.Style
        Public Property XOffset() As Object = 0 Implements ISimpleMarkerSymbol.XOffset
        Public Property YOffset() As Object = 0 Implements ISimpleMarkerSymbol.YOffset
    End Class

    Public Interface IDisplayTransformation
        Function ToMapPoint(ByVal X As Integer, ByVal Y As Integer) As IPoint
        Function FromPoints(ByVal dPoints As Double) As Double
        Property VisibleBounds() As IEnvelope
    End Interface

    ''' <summary>Maps the pixels of the device (the host's map panel, DeviceWidth x DeviceHeight,
    ''' pixel 0,0 at the top left) onto VisibleBounds, each axis stretched on its own. With no
    ''' bounds a pixel is one map unit.</summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation
        Public Property DeviceWidth() As Integer = 400
        Public Property DeviceHeight() As Integer = 400
        Public Property VisibleBounds() As IEnvelope Implements IDisplayTransformation.VisibleBounds

        Public Function ToMapPoint(ByVal X As Integer, ByVal Y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim pPoint As IPoint = New Point
            If VisibleBounds Is Nothing Then
                pPoint.PutCoords(CDbl(X), CDbl(Y))
            Else
                pPoint.PutCoords(CDbl(VisibleBounds.XMin) + X * XUnitsPerPixel(), CDbl(VisibleBounds.YMax) - Y * YUnitsPerPixel())
            End If
            Return pPoint
        End Function

        ''' <summary>A distance in pixels as map units (along x).</summary>
        Public Function FromPoints(ByVal dPoints As Double) As Double Implements IDisplayTransformation.FromPoints
            If VisibleBounds Is Nothing Then Return dPoints
            Return dPoints * XUnitsPerPixel()
        End Function

        ''' <summary>The pixel of a map point (the inverse of ToMapPoint).</summary>
        Public Sub FromMapPoint(ByVal pPoint As IPoint, ByRef X As Integer, ByRef Y As Integer)
            If VisibleBounds Is Nothing Then
                X = CInt(pPoint.X) : Y = CInt(pPoint.Y)
            Else
                X = CInt((CDbl(pPoint.X) - CDbl(VisibleBounds.XMin)) / XUnitsPerPixel())
                Y = CInt((CDbl(VisibleBounds.YMax) - CDbl(pPoint.Y)) / YUnitsPerPixel())
            End If
        End Sub

        Private Function XUnitsPerPixel() As Double
            Return (CDbl(VisibleBounds.XMax) - CDbl(VisibleBounds.XMin)) / Math.Max(1, DeviceWidth)
        End Function

        Private Function YUnitsPerPixel() As Double
            Return (CDbl(VisibleBounds.YMax) - CDbl(VisibleBounds.YMin)) / Math.Max(1, DeviceHeight)
        End Function
    End Class

    Public Interface IScreenDisplay
        Property ActiveCache() As Object
        Sub DrawPolygon(Optional ByVal polygon As Object = Nothing)
        Sub DrawPolyline(Optional ByVal polyline As Object = Nothing)
        Sub FinishDrawing()
        Sub SetSymbol(Optional ByVal sym As Object = Nothing)
        Sub StartDrawing(Optional ByVal hDC As Object = Nothing, Optional ByVal cacheID As Object = Nothing)
        Function hDC() As Object
        ReadOnly Property DisplayTransformation() As IDisplayTransformation
    End Interface

    ''' <summary>The display of a map: draws nothing; its transformation maps the host's map panel
    ''' (Control, set by the host) to map coordinates. While a rubber band tracks, the host hands the
    ''' panel's mouse presses to Track instead of to the current tool.</summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay
        Private ReadOnly m_Transformation As New DisplayTransformation
        Private m_Tracking As List(Of IPoint)
        Private m_TrackDone As Boolean

        ''' <summary>The host's map panel; Nothing where there is none (then nothing can be tracked).</summary>
        Public Property Control() As Control
        ''' <summary>The pixel of the last mouse press on the panel: where a rubber band starts.</summary>
        Public Property LastMouseDown() As System.Drawing.Point
        Public Property ActiveCache() As Object = 0 Implements IScreenDisplay.ActiveCache

        Public ReadOnly Property DisplayTransformation() As IDisplayTransformation Implements IScreenDisplay.DisplayTransformation
            Get
                Return m_Transformation
            End Get
        End Property

        Public Sub DrawPolygon(Optional ByVal polygon As Object = Nothing) Implements IScreenDisplay.DrawPolygon
        End Sub
        Public Sub DrawPolyline(Optional ByVal polyline As Object = Nothing) Implements IScreenDisplay.DrawPolyline
        End Sub
        Public Sub FinishDrawing() Implements IScreenDisplay.FinishDrawing
        End Sub
        Public Sub SetSymbol(Optional ByVal sym As Object = Nothing) Implements IScreenDisplay.SetSymbol
        End Sub
        Public Sub StartDrawing(Optional ByVal hDC As Object = Nothing, Optional ByVal cacheID As Object = Nothing) Implements IScreenDisplay.StartDrawing
        End Sub
        ''' <summary>
        ''' This stub always returns 0, while in ArcObjects hDC gives the handle of the display's
        ''' device context.
        ''' </summary>
        Public Function hDC() As Object Implements IScreenDisplay.hDC
            Return 0
        End Function

        ''' <summary>True while a rubber band collects the presses on the panel.</summary>
        Public ReadOnly Property Tracking() As Boolean
            Get
                Return m_Tracking IsNot Nothing
            End Get
        End Property

        ''' <summary>A press on the panel while tracking: a single press adds a vertex, a double
        ''' press (clicks = 2) ends the track.</summary>
        Public Sub Track(ByVal X As Integer, ByVal Y As Integer, ByVal clicks As Integer)
            If m_Tracking Is Nothing Then Return
            If clicks >= 2 Then
                m_TrackDone = True
            Else
                m_Tracking.Add(m_Transformation.ToMapPoint(X, Y))
            End If
        End Sub

        ''' <summary>Collects map points from the last press on, until a double press; Nothing when
        ''' there is no panel or it closes first.</summary>
        Friend Function TrackPoints() As List(Of IPoint)
            If Control Is Nothing OrElse m_Tracking IsNot Nothing Then Return Nothing
            Dim points As New List(Of IPoint)
            points.Add(m_Transformation.ToMapPoint(LastMouseDown.X, LastMouseDown.Y))
            m_Tracking = points
            m_TrackDone = False
            Try
                Do Until m_TrackDone OrElse Control.IsDisposed
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                Loop
            Finally
                m_Tracking = Nothing
            End Try
            If Not m_TrackDone Then Return Nothing
            Return points
        End Function
    End Class

    Public Interface INewEnvelopeFeedback
        Property Display() As Object
        Sub MoveTo(Optional ByVal point As Object = Nothing)
        Sub Start(Optional ByVal point As Object = Nothing)
        Function [Stop]() As Object
    End Interface

    ''' <summary>The envelope between the start point and the last point moved to.</summary>
    Public Class NewEnvelopeFeedback
        Implements INewEnvelopeFeedback
        Private m_Start As IPoint
        Private m_Last As IPoint
        Public Property Display() As Object Implements INewEnvelopeFeedback.Display
        Public Sub Start(Optional ByVal point As Object = Nothing) Implements INewEnvelopeFeedback.Start
            m_Start = CType(point, IPoint)
            m_Last = m_Start
        End Sub
        Public Sub MoveTo(Optional ByVal point As Object = Nothing) Implements INewEnvelopeFeedback.MoveTo
            m_Last = CType(point, IPoint)
        End Sub
        Public Function [Stop]() As Object Implements INewEnvelopeFeedback.Stop
            If m_Start Is Nothing Then Return Nothing
            Dim pEnv As IEnvelope = New Envelope
            pEnv.PutCoords(Math.Min(CDbl(m_Start.X), CDbl(m_Last.X)), Math.Min(CDbl(m_Start.Y), CDbl(m_Last.Y)), _
                           Math.Max(CDbl(m_Start.X), CDbl(m_Last.X)), Math.Max(CDbl(m_Start.Y), CDbl(m_Last.Y)))
            Return pEnv
        End Function
    End Class

    Public Interface IMoveGeometryFeedback
    End Interface

    Public Interface IRubberBand
        Function TrackNew(Optional ByVal display As Object = Nothing, Optional ByVal symbol As Object = Nothing) As Object
    End Interface

    ''' <summary>Tracks a polygon on the screen display's panel: its vertices are the press that
    ''' started it and each press after, up to a double press. Nothing when no polygon was made.</summary>
    Public Class RubberPolygon
        Implements IRubberBand
        Public Function TrackNew(Optional ByVal display As Object = Nothing, Optional ByVal symbol As Object = Nothing) As Object Implements IRubberBand.TrackNew
            Dim pDisplay As ScreenDisplay = TryCast(display, ScreenDisplay)
            If pDisplay Is Nothing Then Return Nothing
            Dim points As List(Of IPoint) = pDisplay.TrackPoints()
            If points Is Nothing OrElse points.Count < 3 Then Return Nothing
            Dim pPolygon As IPolygon = New Polygon
            Dim pPointColl As IPointCollection = CType(pPolygon, IPointCollection)
            For Each pPoint As IPoint In points
                pPointColl.AddPoint(pPoint)
            Next
            pPolygon.Close()
            Return pPolygon
        End Function
    End Class

    ''' <summary>A cancel tracker that is never cancelled.</summary>
    Public Class CancelTracker
        Implements ITrackCancel
        Public Property CancelOnClick() As Boolean Implements ITrackCancel.CancelOnClick
        Public Property CheckTime() As Integer Implements ITrackCancel.CheckTime
    End Class

    Public Class CancelTrackerClass
        Inherits CancelTracker
    End Class

End Namespace
