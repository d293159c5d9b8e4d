' Stand-in for ArcObjects (ESRI.ArcGIS.Carto): the interfaces and enums of maps, layers,
' renderers and elements. The classes are in CartoMap.vb, CartoLayers.vb and CartoRenderers.vb.

Namespace ESRI.ArcGIS.Carto

    ''' <summary>
    ''' Declares only two stretch types, where the ArcObjects enum has more (such as minimum-maximum
    ''' and histogram equalize), so code naming those does not compile against this stub.
    ''' </summary>
    Public Enum esriRasterStretchTypesEnum
        esriRasterStretch_NONE = 0
        esriRasterStretch_StandardDeviations = 3
    End Enum

    Public Enum esriSelectionResultEnum
        esriSelectionResultNew = 0
        esriSelectionResultAdd = 1
        esriSelectionResultSubtract = 2
        esriSelectionResultAnd = 3
        esriSelectionResultXOR = 4
    End Enum

    ''' <summary>
    ''' Lacks the esriViewGraphicSelection and esriViewForeground phases that the ArcObjects enum
    ''' has.
    ''' </summary>
    Public Enum esriViewDrawPhase
        esriViewNone = 0
        esriViewBackground = 1
        esriViewGeography = 2
        esriViewGeoSelection = 4
        esriViewGraphics = 8
    End Enum

    Public Class BasicGeoprocessor
    End Class

    ''' <summary>
    ''' Implements no interface and does nothing, unlike the ArcObjects class, which implements
    ''' IBasicGeoprocessor and runs the overlays; a cast of it to IBasicGeoprocessor fails here.
    ''' </summary>
    Public Class BasicGeoprocessorClass
        Inherits BasicGeoprocessor
    End Class

    Public Interface IBasicGeoprocessor
        Function Clip(Optional ByVal inputTable As Object = Nothing, Optional ByVal useSelectedInput As Object = Nothing, Optional ByVal clipTable As Object = Nothing, Optional ByVal useSelectedClip As Object = Nothing, Optional ByVal tolerance As Object = Nothing, Optional ByVal outputName As Object = Nothing) As Object
        Function Dissolve(Optional ByVal inputTable As Object = Nothing, Optional ByVal useSelected As Object = Nothing, Optional ByVal dissolveField As Object = Nothing, Optional ByVal summaryFields As Object = Nothing, Optional ByVal outputName As Object = Nothing) As Object
        Function Intersect(Optional ByVal inputTable As Object = Nothing, Optional ByVal useSelectedInput As Object = Nothing, Optional ByVal overlayTable As Object = Nothing, Optional ByVal useSelectedOverlay As Object = Nothing, Optional ByVal tolerance As Object = Nothing, Optional ByVal outputName As Object = Nothing) As Object
        Function Merge(Optional ByVal tables As Object = Nothing, Optional ByVal tableType As Object = Nothing, Optional ByVal outputName As Object = Nothing) As Object
    End Interface

    Public Interface IActiveView
        Sub PartialRefresh(Optional ByVal phase As Object = Nothing, Optional ByVal data As Object = Nothing, Optional ByVal envelope As Object = Nothing)
        Sub Refresh()
        Function ScreenDisplay() As Object
        Property Extent() As Object
        ReadOnly Property FullExtent() As Object
        Sub ContentsChanged()
    End Interface

    Public Interface IBasicMap
        Function Layer(Optional ByVal index As Object = Nothing) As ILayer
        ReadOnly Property LayerCount() As Integer
    End Interface

    Public Interface IMap
        Sub AddLayer(Optional ByVal layer As Object = Nothing)
        Sub ClearSelection()
        Sub DeleteLayer(Optional ByVal layer As Object = Nothing)
        ReadOnly Property FeatureSelection() As Object
        Function Layer(Optional ByVal index As Object = Nothing) As ILayer
        ReadOnly Property LayerCount() As Integer
        Function Layers(Optional ByVal uid As Object = Nothing, Optional ByVal recursive As Object = Nothing) As Object
        Property SpatialReference() As Object
        ''' <summary>
        ''' Both arguments are ByVal here, so the caller's variables get no page size; in ArcObjects
        ''' they are out parameters that receive the width and height.
        ''' </summary>
        Sub GetPageSize(Optional ByVal widthInches As Object = Nothing, Optional ByVal heightInches As Object = Nothing)
        Sub MoveLayer(Optional ByVal layer As Object = Nothing, Optional ByVal toIndex As Object = Nothing)
        Property Name() As Object
        ReadOnly Property SelectionCount() As Object
        Sub SelectByShape(Optional ByVal shape As Object = Nothing, Optional ByVal selectionEnvironment As Object = Nothing, Optional ByVal justOne As Object = Nothing)
    End Interface

    Public Interface IMapFrame
    End Interface

    Public Interface IEnumLayer
        Function [Next]() As Object
        Sub Reset()
    End Interface

    Public Interface ILayer
        Property Name() As String
        Property Visible() As Object
        Function AreaOfInterest() As Object
        ReadOnly Property Valid() As Object
    End Interface

    Public Interface ICompositeLayer
        ReadOnly Property Count() As Object
        Function Layer(Optional ByVal index As Object = Nothing) As Object
    End Interface

    Public Interface IGroupLayer
        Sub Add(Optional ByVal layer As Object = Nothing)
    End Interface

    Public Interface IDataLayer
        Function DataSourceName() As Object
    End Interface

    Public Interface IDataLayer2
        ReadOnly Property DataSourceName() As Object
        Sub Disconnect()
    End Interface

    Public Interface IFeatureLayer
        Property FeatureClass() As Geodatabase.IFeatureClass
        Property Name() As String
        Function Search(Optional ByVal queryFilter As Object = Nothing, Optional ByVal recycling As Object = Nothing) As Object
        Property Selectable() As Object
    End Interface

    Public Interface IFeatureLayerDefinition
        Property DefinitionExpression() As Object
    End Interface

    Public Interface IFeatureSelection
        Sub Clear()
        Sub SelectFeatures(Optional ByVal filter As Object = Nothing, Optional ByVal method As Object = Nothing, Optional ByVal justOne As Object = Nothing)
        Property SelectionSet() As Object
        Sub Add(Optional ByVal feature As Object = Nothing)
        Sub SelectionChanged()
    End Interface

    Public Interface IGeoFeatureLayer
        Property DisplayField() As Object
        Property Renderer() As Object
        Property RendererPropertyPageClassID() As Object
        Function DisplayFeatureClass() As Object
        Function FeatureClass() As Object
    End Interface

    Public Interface IFeatureRenderer
    End Interface

    Public Interface IIdentify
        Function Identify(Optional ByVal geom As Object = Nothing) As Object
    End Interface

    Public Interface IIdentifyObj
        ReadOnly Property Name() As Object
    End Interface

    Public Interface IFeatureIdentifyObj
    End Interface

    Public Interface IRowIdentifyObject
        ReadOnly Property Row() As Object
    End Interface

    Public Interface IRasterIdentifyObj
        ReadOnly Property Name() As Object
        Function MapTip() As Object
    End Interface

    Public Interface IRasterLayer
        Sub CreateFromDataset(Optional ByVal rasterDataset As Object = Nothing)
        Sub CreateFromRaster(Optional ByVal raster As Object = Nothing)
        Sub CreateFromFilePath(Optional ByVal path As Object = Nothing)
        Property Name() As String
        ReadOnly Property Raster() As Object
        Function AreaOfInterest() As Object
        Property Renderer() As Object
        ReadOnly Property FilePath() As Object
        ReadOnly Property RowCount() As Object
        ReadOnly Property ColumnCount() As Object
    End Interface

    Public Interface ITinLayer
        Function Dataset() As Object
    End Interface

    Public Interface IStandaloneTable
        Property Table() As Object
        Property Name() As Object
    End Interface

    Public Interface IStandaloneTableCollection
        Sub AddStandaloneTable(Optional ByVal table As Object = Nothing)
        Sub RemoveStandaloneTable(Optional ByVal table As Object = Nothing)
        Function StandaloneTable(Optional ByVal index As Object = Nothing) As Object
        Function StandaloneTableCount() As Object
    End Interface

    Public Interface ISelectionEnvironment
        Property CombinationMethod() As Object
    End Interface

    Public Interface IUniqueValueRenderer
        Sub AddValue(Optional ByVal value As Object = Nothing, Optional ByVal heading As Object = Nothing, Optional ByVal symbol As Object = Nothing)
        Property ColorScheme() As Object
        Property DefaultSymbol() As Object
        Property Field(Optional ByVal index As Object = Nothing) As Object
        Property FieldCount() As Object
        Property FieldType(Optional ByVal index As Object = Nothing) As Object
        Property Label(Optional ByVal uniqueValue As Object = Nothing) As Object
        Property Symbol(Optional ByVal uniqueValue As Object = Nothing) As Object
        Property UseDefaultSymbol() As Object
        Function Value(Optional ByVal index As Object = Nothing) As Object
        ReadOnly Property ValueCount() As Object
        Sub RemoveValue(Optional ByVal value As Object = Nothing)
    End Interface

    Public Interface ISimpleRenderer
        Property Symbol() As Object
    End Interface

    Public Interface IRasterRenderer
        Property Raster() As Object
        Sub Update()
    End Interface

    Public Interface IRasterUniqueValueRenderer
        Property Field() As String
        Property HeadingCount() As Integer
        Property Heading(ByVal index As Integer) As String
        Property ClassCount(ByVal heading As Integer) As Integer
        Sub AddValue(ByVal heading As Integer, ByVal [class] As Integer, ByVal value As Object)
        Property Label(ByVal heading As Integer, ByVal [class] As Integer) As String
        Function Value(ByVal heading As Integer, ByVal [class] As Integer, ByVal index As Integer) As Object
    End Interface

    Public Interface IRasterStretch
        Property StandardDeviationsParam() As Object
        Property StretchType() As Object
    End Interface

    Public Interface IRasterStretchColorRampRenderer
        Property BandIndex() As Object
        Property ColorRamp() As Object
    End Interface

    Public Interface IElement
        Property Geometry() As Object
    End Interface

    Public Interface IEnumElement
        Function [Next]() As Object
        Sub Reset()
    End Interface

    Public Interface IGraphicsContainer
        Sub DeleteAllElements()
        Sub AddElement(Optional ByVal element As Object = Nothing, Optional ByVal zorder As Object = Nothing)
        Function FindFrame(Optional ByVal frameObject As Object = Nothing) As Object
    End Interface

    Public Interface IGraphicsContainerSelect
        Sub SelectElement(Optional ByVal element As Object = Nothing)
        Function SelectedElements() As Object
    End Interface

    Public Interface IFrameElement
        Property Background() As Object
    End Interface

    Public Interface IRectangleElement
    End Interface

    Public Interface ITextElement
        Property Text() As Object
    End Interface

    Public Interface ISymbolBackground
        Property FillSymbol() As Object
    End Interface

End Namespace
