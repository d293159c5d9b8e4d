' Stand-in for ArcObjects (ESRI.ArcGIS.Carto): renderers, graphic elements and the selection
' environment; each holds its settings and draws nothing.

Namespace ESRI.ArcGIS.Carto

    ''' <summary>One symbol for every feature.</summary>
    Public Class SimpleRenderer
        Implements ISimpleRenderer, IFeatureRenderer
        Public Property Symbol() As Object Implements ISimpleRenderer.Symbol
    End Class

    ''' <summary>A symbol and label per value of the renderer's field(s), in the order added.</summary>
    Public Class UniqueValueRenderer
        Implements IUniqueValueRenderer, IFeatureRenderer
        Private ReadOnly m_Values As New List(Of String)
        Private ReadOnly m_Symbols As New Dictionary(Of String, Object)
        Private ReadOnly m_Labels As New Dictionary(Of String, Object)
        Private ReadOnly m_Fields As New Dictionary(Of Integer, Object)
        Private ReadOnly m_FieldTypes As New Dictionary(Of Integer, Object)

        Public Property ColorScheme() As Object = "" Implements IUniqueValueRenderer.ColorScheme
        Public Property DefaultSymbol() As Object Implements IUniqueValueRenderer.DefaultSymbol
        Public Property UseDefaultSymbol() As Object = False Implements IUniqueValueRenderer.UseDefaultSymbol
        Public Property FieldCount() As Object = 0 Implements IUniqueValueRenderer.FieldCount

        Public Property Field(Optional ByVal index As Object = Nothing) As Object Implements IUniqueValueRenderer.Field
            Get
                Dim v As Object = Nothing
                m_Fields.TryGetValue(CInt(index), v)
                Return v
            End Get
            Set(ByVal value As Object)
                m_Fields(CInt(index)) = value
            End Set
        End Property

        ''' <summary>True when the field at index holds text.</summary>
        Public Property FieldType(Optional ByVal index As Object = Nothing) As Object Implements IUniqueValueRenderer.FieldType
            Get
                Dim v As Object = False
                m_FieldTypes.TryGetValue(CInt(index), v)
                Return v
            End Get
            Set(ByVal value As Object)
                m_FieldTypes(CInt(index)) = value
            End Set
        End Property

        ''' <summary>Adds the value (under heading) with its symbol; a value already there keeps its place.</summary>
        Public Sub AddValue(Optional ByVal value As Object = Nothing, Optional ByVal heading As Object = Nothing, Optional ByVal symbol As Object = Nothing) Implements IUniqueValueRenderer.AddValue
            ' The heading argument is ignored in this stub, so values are not grouped under
            ' headings the way ArcObjects groups them in the legend.
            Dim sValue As String = CStr(value)
            If Not m_Values.Contains(sValue) Then m_Values.Add(sValue)
            m_Symbols(sValue) = symbol
        End Sub

        Public Sub RemoveValue(Optional ByVal value As Object = Nothing) Implements IUniqueValueRenderer.RemoveValue
            Dim sValue As String = CStr(value)
            m_Values.Remove(sValue)
            m_Symbols.Remove(sValue)
            m_Labels.Remove(sValue)
        End Sub

        Public Function Value(Optional ByVal index As Object = Nothing) As Object Implements IUniqueValueRenderer.Value
            Return m_Values(CInt(index))
        End Function

        Public ReadOnly Property ValueCount() As Object Implements IUniqueValueRenderer.ValueCount
            Get
                Return m_Values.Count
            End Get
        End Property

        Public Property Label(Optional ByVal uniqueValue As Object = Nothing) As Object Implements IUniqueValueRenderer.Label
            Get
                Dim v As Object = Nothing
                m_Labels.TryGetValue(CStr(uniqueValue), v)
                Return v
            End Get
            Set(ByVal value As Object)
                m_Labels(CStr(uniqueValue)) = value
            End Set
        End Property

        Public Property Symbol(Optional ByVal uniqueValue As Object = Nothing) As Object Implements IUniqueValueRenderer.Symbol
            Get
                Dim v As Object = Nothing
                m_Symbols.TryGetValue(CStr(uniqueValue), v)
                Return v
            End Get
            Set(ByVal value As Object)
                m_Symbols(CStr(uniqueValue)) = value
            End Set
        End Property
    End Class

    ''' <summary>A raster renderer stretching a band's values over a color ramp.</summary>
    Public Class RasterStretchColorRampRenderer
        Implements IRasterStretchColorRampRenderer, IRasterRenderer, IRasterStretch
        Public Property BandIndex() As Object = 0 Implements IRasterStretchColorRampRenderer.BandIndex
        Public Property ColorRamp() As Object Implements IRasterStretchColorRampRenderer.ColorRamp
        Public Property Raster() As Object Implements IRasterRenderer.Raster
        Public Property StretchType() As Object = esriRasterStretchTypesEnum.esriRasterStretch_NONE Implements IRasterStretch.StretchType
        Public Property StandardDeviationsParam() As Object = 2 Implements IRasterStretch.StandardDeviationsParam
        ''' <summary>
        ''' Does nothing in this stub; in ArcObjects Update recomputes the renderer from its raster
        ''' and current settings, such as the stretch statistics.
        ''' </summary>
        Public Sub Update() Implements IRasterRenderer.Update
        End Sub
    End Class

    ''' <summary>Raster cells drawn by unique value: headings of classes, each class holding its
    ''' values and a label (held as settings; nothing is drawn).</summary>
    Public Class RasterUniqueValueRenderer
        Implements IRasterUniqueValueRenderer, IRasterRenderer
        Private ReadOnly m_Headings As New List(Of String)
        Private ReadOnly m_Classes As New List(Of List(Of KeyValuePair(Of String, List(Of Object))))

        Public Property Raster() As Object Implements IRasterRenderer.Raster
        Public Property Field() As String = "Value" Implements IRasterUniqueValueRenderer.Field

        ''' <summary>
        ''' Does nothing in this stub; in ArcObjects Update rebuilds the renderer's classes from its
        ''' raster and settings.
        ''' </summary>
        Public Sub Update() Implements IRasterRenderer.Update
        End Sub

        Public Property HeadingCount() As Integer Implements IRasterUniqueValueRenderer.HeadingCount
            Get
                Return m_Headings.Count
            End Get
            Set(ByVal value As Integer)
                While m_Headings.Count < value
                    m_Headings.Add("")
                    m_Classes.Add(New List(Of KeyValuePair(Of String, List(Of Object))))
                End While
                While m_Headings.Count > value
                    m_Headings.RemoveAt(m_Headings.Count - 1)
                    m_Classes.RemoveAt(m_Classes.Count - 1)
                End While
            End Set
        End Property

        Public Property Heading(ByVal index As Integer) As String Implements IRasterUniqueValueRenderer.Heading
            Get
                Return m_Headings(index)
            End Get
            Set(ByVal value As String)
                m_Headings(index) = value
            End Set
        End Property

        Public Property ClassCount(ByVal heading As Integer) As Integer Implements IRasterUniqueValueRenderer.ClassCount
            Get
                Return m_Classes(heading).Count
            End Get
            Set(ByVal value As Integer)
                Dim classes As List(Of KeyValuePair(Of String, List(Of Object))) = m_Classes(heading)
                While classes.Count < value
                    classes.Add(New KeyValuePair(Of String, List(Of Object))("", New List(Of Object)))
                End While
                While classes.Count > value
                    classes.RemoveAt(classes.Count - 1)
                End While
            End Set
        End Property

        Public Sub AddValue(ByVal heading As Integer, ByVal [class] As Integer, ByVal value As Object) Implements IRasterUniqueValueRenderer.AddValue
            m_Classes(heading)([class]).Value.Add(value)
        End Sub

        Public Property Label(ByVal heading As Integer, ByVal [class] As Integer) As String Implements IRasterUniqueValueRenderer.Label
            Get
                Return m_Classes(heading)([class]).Key
            End Get
            Set(ByVal value As String)
                m_Classes(heading)([class]) = New KeyValuePair(Of String, List(Of Object))(value, m_Classes(heading)([class]).Value)
            End Set
        End Property

        Public Function Value(ByVal heading As Integer, ByVal [class] As Integer, ByVal index As Integer) As Object Implements IRasterUniqueValueRenderer.Value
            Return m_Classes(heading)([class]).Value(index)
        End Function
    End Class

    Public Class RasterUniqueValueRendererClass
        Inherits RasterUniqueValueRenderer
    End Class

    ''' <summary>How a selection by shape combines with the current one.</summary>
    Public Class SelectionEnvironment
        Implements ISelectionEnvironment
        Public Property CombinationMethod() As Object = esriSelectionResultEnum.esriSelectionResultNew Implements ISelectionEnvironment.CombinationMethod
    End Class

    ''' <summary>A graphic element: a geometry (and a symbol) in the map's graphics.</summary>
    Public Class PolygonElement
        Implements IElement
        Public Property Geometry() As Object Implements IElement.Geometry
        Public Property Symbol() As Object
    End Class

    Public Class LineElement
        Implements IElement
        Public Property Geometry() As Object Implements IElement.Geometry
        Public Property Symbol() As Object
    End Class

    Public Class TextElement
        Implements IElement, ITextElement
        Public Property Geometry() As Object Implements IElement.Geometry
        Public Property Text() As Object = "" Implements ITextElement.Text
    End Class

    Public Class SymbolBackground
        Implements ISymbolBackground
        Public Property FillSymbol() As Object Implements ISymbolBackground.FillSymbol
    End Class

    ''' <summary>The elements of a graphics container, one by one.</summary>
    Public Class EnumElement
        Implements IEnumElement
        Private ReadOnly m_Items As List(Of Object)
        Private m_Pos As Integer
        Public Sub New(ByVal items As IEnumerable(Of Object))
            m_Items = New List(Of Object)(items)
        End Sub
        Public Function [Next]() As Object Implements IEnumElement.Next
            If m_Pos >= m_Items.Count Then Return Nothing
            m_Pos += 1
            Return m_Items(m_Pos - 1)
        End Function
        Public Sub Reset() Implements IEnumElement.Reset
            m_Pos = 0
        End Sub
    End Class

End Namespace
