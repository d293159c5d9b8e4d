' Stand-in for ArcObjects (ESRI.ArcGIS.Geometry): spatial references. A projected or geographic
' coordinate system holds the WKT text of its .prj and reads names, units, datum and parameters from
' it; an unknown coordinate system has none. The XY, Z and M domains are kept as set.

Imports System.Globalization

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>A node of WKT text: NAME[item, item, ...] where an item is text, a number or a node.</summary>
    Friend Class WktNode
        Public Name As String
        Public ReadOnly Items As New List(Of Object)

        Public Function Child(ByVal sName As String) As WktNode
            For Each o As Object In Items
                If TypeOf o Is WktNode AndAlso String.Equals(DirectCast(o, WktNode).Name, sName, StringComparison.OrdinalIgnoreCase) Then Return DirectCast(o, WktNode)
            Next
            Return Nothing
        End Function

        Public Function Children(ByVal sName As String) As List(Of WktNode)
            Dim list As New List(Of WktNode)
            For Each o As Object In Items
                If TypeOf o Is WktNode AndAlso String.Equals(DirectCast(o, WktNode).Name, sName, StringComparison.OrdinalIgnoreCase) Then list.Add(DirectCast(o, WktNode))
            Next
            Return list
        End Function

        Public Function Text(ByVal i As Integer) As String
            If i < Items.Count AndAlso TypeOf Items(i) Is String Then Return DirectCast(Items(i), String)
            Return ""
        End Function

        Public Function Number(ByVal i As Integer) As Double
            If i < Items.Count AndAlso TypeOf Items(i) Is Double Then Return DirectCast(Items(i), Double)
            Return 0
        End Function

        ''' <summary>The code of the node's AUTHORITY["EPSG", code], 0 when there is none.</summary>
        Public Function Code() As Integer
            Dim pAuth As WktNode = Child("AUTHORITY")
            If pAuth Is Nothing Then Return 0
            Dim o As Object = If(pAuth.Items.Count > 1, pAuth.Items(1), Nothing)
            If TypeOf o Is Double Then Return CInt(o)
            Dim n As Integer
            If TypeOf o Is String AndAlso Integer.TryParse(DirectCast(o, String), n) Then Return n
            Return 0
        End Function

        ''' <summary>The top-level nodes of a WKT text (an ESRI .prj may hold PROJCS or GEOGCS followed by VERTCS).</summary>
        Public Shared Function ParseAll(ByVal s As String) As List(Of WktNode)
            Dim list As New List(Of WktNode)
            Dim pos As Integer = 0
            Do
                SkipSpace(s, pos)
                If pos < s.Length AndAlso s(pos) = ","c Then pos += 1 : SkipSpace(s, pos)
                If pos >= s.Length Then Exit Do
                Dim o As Object = ParseItem(s, pos)
                If TypeOf o Is WktNode Then list.Add(DirectCast(o, WktNode)) Else Exit Do
            Loop
            Return list
        End Function

        Private Shared Sub SkipSpace(ByVal s As String, ByRef pos As Integer)
            While pos < s.Length AndAlso Char.IsWhiteSpace(s(pos))
                pos += 1
            End While
        End Sub

        Private Shared Function ParseItem(ByVal s As String, ByRef pos As Integer) As Object
            SkipSpace(s, pos)
            If s(pos) = """"c Then
                Dim iEnd As Integer = s.IndexOf(""""c, pos + 1)
                Dim sText As String = s.Substring(pos + 1, iEnd - pos - 1)
                pos = iEnd + 1
                Return sText
            End If
            Dim start As Integer = pos
            While pos < s.Length AndAlso Not "[](),""".Contains(s(pos))
                pos += 1
            End While
            Dim sWord As String = s.Substring(start, pos - start).Trim()
            SkipSpace(s, pos)
            If pos < s.Length AndAlso (s(pos) = "["c OrElse s(pos) = "("c) Then
                Dim pNode As New WktNode With {.Name = sWord}
                pos += 1
                Do
                    SkipSpace(s, pos)
                    If s(pos) = "]"c OrElse s(pos) = ")"c Then pos += 1 : Exit Do
                    pNode.Items.Add(ParseItem(s, pos))
                    SkipSpace(s, pos)
                    If s(pos) = ","c Then pos += 1
                Loop
                Return pNode
            End If
            Dim d As Double
            If Double.TryParse(sWord, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            Return sWord
        End Function
    End Class

    ''' <summary>A unit, datum, spheroid, prime meridian, projection or parameter read from its WKT node.</summary>
    Friend Class WktPart
        Implements ILinearUnit, IAngularUnit, IDatum, ISpheroid, IPrimeMeridian, IProjection, IParameter

        Private ReadOnly m_Node As WktNode

        Public Sub New(ByVal pNode As WktNode)
            m_Node = pNode
        End Sub

        Public ReadOnly Property Name() As String Implements ILinearUnit.Name, IAngularUnit.Name, IDatum.Name, ISpheroid.Name, IPrimeMeridian.Name, IProjection.Name, IParameter.Name
            Get
                Return m_Node.Text(0)
            End Get
        End Property

        ''' <summary>Metres per unit for a linear unit, radians per unit for an angular one.</summary>
        Public ReadOnly Property ConversionFactor() As Double Implements ILinearUnit.ConversionFactor, IAngularUnit.ConversionFactor, ILinearUnit.MetersPerUnit
            Get
                Return m_Node.Number(1)
            End Get
        End Property

        Public ReadOnly Property Value() As Double Implements IParameter.Value, IPrimeMeridian.Longitude, ISpheroid.SemiMajorAxis
            Get
                Return m_Node.Number(1)
            End Get
        End Property

        Public ReadOnly Property Spheroid() As ISpheroid Implements IDatum.Spheroid
            Get
                Return New WktPart(m_Node.Child("SPHEROID"))
            End Get
        End Property

        ''' <summary>The flattening from the inverse flattening the WKT gives (0 for a sphere).</summary>
        Public ReadOnly Property Flattening() As Double Implements ISpheroid.Flattening
            Get
                Return If(m_Node.Number(2) = 0, 0, 1 / m_Node.Number(2))
            End Get
        End Property

        Public ReadOnly Property SemiMinorAxis() As Double Implements ISpheroid.SemiMinorAxis
            Get
                Return m_Node.Number(1) * (1 - Flattening)
            End Get
        End Property

        Public ReadOnly Property FactoryCode() As Integer Implements IPrimeMeridian.FactoryCode, IProjection.FactoryCode
            Get
                Return m_Node.Code()
            End Get
        End Property

        Public ReadOnly Property Classification() As String Implements IProjection.Classification
            Get
                Return m_Node.Text(0)
            End Get
        End Property
    End Class

    ''' <summary>What every spatial reference shares: name, WKT, the XY/Z/M domains and the vertical unit.</summary>
    Public MustInherit Class SpatialReferenceBase
        Implements ISpatialReference2, ISpatialReferenceInfo

        ''' <summary>The 2^53 grid of a high-precision domain: domain max = origin + this / units.</summary>
        Private Const GridSize As Double = 9007199254740990.0#

        Friend Wkt As String = ""
        Friend Node As WktNode
        Private m_ZUnit As ILinearUnit
        Private m_FalseX As Double = -450359962737.049
        Private m_FalseY As Double = -450359962737.049
        Private m_XYUnits As Double = 10000
        Private m_Domain As Double()

        Public Overridable ReadOnly Property Name() As String Implements ISpatialReference.Name
            Get
                Return If(Node Is Nothing, "Unknown", Node.Text(0))
            End Get
        End Property

        ''' <summary>The unit of a VERTCS after the system in the .prj; Nothing when there is none.</summary>
        Public ReadOnly Property ZCoordinateUnit() As ILinearUnit Implements ISpatialReference.ZCoordinateUnit
            Get
                Return m_ZUnit
            End Get
        End Property

        Public Sub SetDomain(ByVal XMin As Double, ByVal XMax As Double, ByVal YMin As Double, ByVal YMax As Double) Implements ISpatialReference.SetDomain
            m_FalseX = XMin
            m_FalseY = YMin
            m_XYUnits = GridSize / Math.Max(XMax - XMin, YMax - YMin)
            m_Domain = New Double() {XMin, XMax, YMin, YMax}
        End Sub

        Public Sub GetDomain(ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double) Implements ISpatialReference.GetDomain
            If m_Domain Is Nothing Then
                XMin = m_FalseX
                XMax = m_FalseX + GridSize / m_XYUnits
                YMin = m_FalseY
                YMax = m_FalseY + GridSize / m_XYUnits
            Else
                XMin = m_Domain(0)
                XMax = m_Domain(1)
                YMin = m_Domain(2)
                YMax = m_Domain(3)
            End If
        End Sub

        Public Sub SetFalseOriginAndUnits(ByVal falseX As Double, ByVal falseY As Double, ByVal xyUnits As Double) Implements ISpatialReference.SetFalseOriginAndUnits
            m_FalseX = falseX
            m_FalseY = falseY
            m_XYUnits = xyUnits
            m_Domain = Nothing
        End Sub

        Public Sub GetFalseOriginAndUnits(ByRef falseX As Double, ByRef falseY As Double, ByRef xyUnits As Double) Implements ISpatialReference.GetFalseOriginAndUnits
            falseX = m_FalseX
            falseY = m_FalseY
            xyUnits = m_XYUnits
        End Sub

        Public Sub GetZDomain(ByRef outZMin As Double, ByRef outZMax As Double) Implements ISpatialReference.GetZDomain
            ' The Z domain is fixed here for every spatial reference, whatever its system, whereas
            ' ArcObjects returns the Z domain stored in each spatial reference.
            outZMin = -100000
            outZMax = -100000 + GridSize / 10000
        End Sub

        Public Sub GetZFalseOriginAndUnits(ByRef falseZ As Double, ByRef zUnits As Double) Implements ISpatialReference.GetZFalseOriginAndUnits
            falseZ = -100000
            zUnits = 10000
        End Sub

        ''' <summary>
        ''' The M domain is a copy of the fixed Z domain in this stub, unlike ArcObjects, where each
        ''' spatial reference keeps its own M domain apart from its Z domain.
        ''' </summary>
        Public Sub GetMDomain(ByRef outMMin As Double, ByRef outMMax As Double) Implements ISpatialReference.GetMDomain
            GetZDomain(outMMin, outMMax)
        End Sub

        Public Sub GetMFalseOriginAndUnits(ByRef falseM As Double, ByRef mUnits As Double) Implements ISpatialReference.GetMFalseOriginAndUnits
            GetZFalseOriginAndUnits(falseM, mUnits)
        End Sub

        Public Function HasXYPrecision() As Boolean Implements ISpatialReference.HasXYPrecision
            Return True
        End Function

        Public Function HasZPrecision() As Boolean Implements ISpatialReference.HasZPrecision
            Return True
        End Function

        Public Function HasMPrecision() As Boolean Implements ISpatialReference.HasMPrecision
            Return True
        End Function

        ''' <summary>The spatial reference of a .prj text (see GeometryConvert.SpatialReferenceFromPrj).</summary>
        Friend Shared Function FromWkt(ByVal sWkt As String) As SpatialReferenceBase
            sWkt = If(sWkt, "").Trim()
            Dim nodes As List(Of WktNode) = If(sWkt = "", New List(Of WktNode), WktNode.ParseAll(sWkt))
            Dim pSR As SpatialReferenceBase
            If nodes.Count > 0 AndAlso nodes(0).Name.Equals("PROJCS", StringComparison.OrdinalIgnoreCase) Then
                pSR = New ProjectedCoordinateSystem()
            ElseIf nodes.Count > 0 AndAlso nodes(0).Name.Equals("GEOGCS", StringComparison.OrdinalIgnoreCase) Then
                pSR = New GeographicCoordinateSystem()
                pSR.m_FalseX = -400
                pSR.m_FalseY = -400
                pSR.m_XYUnits = 1000000000.0
            Else
                Return New UnknownCoordinateSystem()
            End If
            pSR.Wkt = sWkt
            pSR.Node = nodes(0)
            For Each n As WktNode In nodes
                If n.Name.Equals("VERTCS", StringComparison.OrdinalIgnoreCase) AndAlso n.Child("UNIT") IsNot Nothing Then pSR.m_ZUnit = New WktPart(n.Child("UNIT"))
            Next
            Return pSR
        End Function
    End Class

    Public Class ProjectedCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IProjectedCoordinateSystem4GEN

        Public ReadOnly Property CoordinateUnit() As ILinearUnit Implements IProjectedCoordinateSystem.CoordinateUnit
            Get
                Return New WktPart(Node.Child("UNIT"))
            End Get
        End Property

        ''' <summary>The geographic system the projection is based on (its GEOGCS).</summary>
        Public ReadOnly Property GeographicCoordinateSystem() As IGeographicCoordinateSystem Implements IProjectedCoordinateSystem.GeographicCoordinateSystem
            Get
                Return DirectCast(FromWkt(WktOf(Node.Child("GEOGCS"))), IGeographicCoordinateSystem)
            End Get
        End Property

        Public ReadOnly Property FactoryCode() As Integer Implements IProjectedCoordinateSystem4GEN.FactoryCode
            Get
                Return Node.Code()
            End Get
        End Property

        Public ReadOnly Property FalseEasting() As Double Implements IProjectedCoordinateSystem4GEN.FalseEasting
            Get
                Return ParameterValue("False_Easting")
            End Get
        End Property

        Public ReadOnly Property FalseNorthing() As Double Implements IProjectedCoordinateSystem4GEN.FalseNorthing
            Get
                Return ParameterValue("False_Northing")
            End Get
        End Property

        Public ReadOnly Property Projection() As IProjection Implements IProjectedCoordinateSystem4GEN.Projection
            Get
                Return New WktPart(Node.Child("PROJECTION"))
            End Get
        End Property

        ''' <summary>Fills the array with the PARAMETER entries of the WKT, in their order, as many as fit.</summary>
        Public Sub GetParameters(ByRef parameters() As IParameter) Implements IProjectedCoordinateSystem4GEN.GetParameters
            Dim list As List(Of WktNode) = Node.Children("PARAMETER")
            For i As Integer = 0 To Math.Min(list.Count, parameters.Length) - 1
                parameters(i) = New WktPart(list(i))
            Next
        End Sub

        Private Function ParameterValue(ByVal sName As String) As Double
            For Each p As WktNode In Node.Children("PARAMETER")
                If p.Text(0).Equals(sName, StringComparison.OrdinalIgnoreCase) Then Return p.Number(1)
            Next
            Return 0
        End Function
    End Class

    Public Class GeographicCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IGeographicCoordinateSystem

        Public ReadOnly Property CoordinateUnit() As IAngularUnit Implements IGeographicCoordinateSystem.CoordinateUnit
            Get
                Return New WktPart(Node.Child("UNIT"))
            End Get
        End Property

        Public ReadOnly Property Datum() As IDatum Implements IGeographicCoordinateSystem.Datum
            Get
                Return New WktPart(Node.Child("DATUM"))
            End Get
        End Property

        Public ReadOnly Property PrimeMeridian() As IPrimeMeridian Implements IGeographicCoordinateSystem.PrimeMeridian
            Get
                Return New WktPart(Node.Child("PRIMEM"))
            End Get
        End Property
    End Class

    ''' <summary>A coordinate system with no definition (no .prj): no units, WKT "".</summary>
    Public Class UnknownCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IUnknownCoordinateSystem
    End Class

    Public Class SpatialReferenceEnvironment
        Implements ISpatialReferenceFactory2

        ''' <summary>The geographic system of a factory code; only WGS 1984 (esriSRGeoCS_WGS1984) is known.</summary>
        Public Function CreateGeographicCoordinateSystem(ByVal gcsType As Integer) As IGeographicCoordinateSystem Implements ISpatialReferenceFactory2.CreateGeographicCoordinateSystem
            ' Every other code throws here, unlike ArcObjects, whose factory builds each of its
            ' predefined geographic coordinate systems.
            Select Case gcsType
                Case esriSRGeoCSType.esriSRGeoCS_WGS1984
                    Return DirectCast(SpatialReferenceBase.FromWkt("GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433],AUTHORITY[""EPSG"",4326]]"), IGeographicCoordinateSystem)
                Case Else
                    Throw New ArgumentException("Unknown geographic coordinate system " & gcsType)
            End Select
        End Function
    End Class

    Friend Module GeometrySR
        ''' <summary>WKT text of a node (used for the GEOGCS part of a projected system).</summary>
        Friend Function WktOf(ByVal pNode As WktNode) As String
            Dim parts As New List(Of String)
            For Each o As Object In pNode.Items
                If TypeOf o Is WktNode Then
                    parts.Add(WktOf(DirectCast(o, WktNode)))
                ElseIf TypeOf o Is Double Then
                    parts.Add(DirectCast(o, Double).ToString("R", CultureInfo.InvariantCulture))
                Else
                    parts.Add("""" & CStr(o) & """")
                End If
            Next
            Return pNode.Name & "[" & String.Join(",", parts) & "]"
        End Function
    End Module

End Namespace
