' Stand-in for ArcObjects (ESRI.ArcGIS.Carto): only the types and members the parts use.

Namespace ESRI.ArcGIS.Carto

    Public Class BasicGeoprocessor
    End Class

    Public Class FeatureLayer
    End Class

    Public Class FeatureLayerClass
    End Class

    Public Class RasterLayer
    End Class

    Public Class RasterLayerClass
    End Class

    Public Class StandaloneTable
    End Class

    Public Class UniqueValueRenderer
    End Class

    Public Enum esriSelectionResultEnum
        esriSelectionResultAdd = 0
        esriSelectionResultNew = 1
        esriSelectionResultSubtract = 2
    End Enum

    Public Enum esriViewDrawPhase
        esriViewBackground = 0
        esriViewGeoSelection = 1
        esriViewGeography = 2
        esriViewGraphics = 3
    End Enum

    Public Interface IActiveView
        Sub PartialRefresh(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing)
        Sub Refresh()
    End Interface

    Public Interface IBasicGeoprocessor
        Function Clip(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing, Optional ByVal p5 As Object = Nothing, Optional ByVal p6 As Object = Nothing) As Object
    End Interface

    Public Interface IBasicMap
        Function Layer(Optional ByVal p1 As Object = Nothing) As Object
        ReadOnly Property LayerCount() As Object
    End Interface

    Public Interface ICompositeLayer
        ReadOnly Property Count() As Object
        Function Layer(Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface IDataLayer2
        ReadOnly Property DataSourceName() As Object
    End Interface

    Public Interface IEnumLayer
        Function [Next]() As Object
        Sub Reset()
    End Interface

    Public Interface IFeatureIdentifyObj
    End Interface

    Public Interface IFeatureLayer
        Property FeatureClass() As Object
        Property Name() As Object
        Function Search(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing) As Object
    End Interface

    Public Interface IFeatureSelection
        Sub Clear()
        Sub SelectFeatures(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing)
        ReadOnly Property SelectionSet() As Object
    End Interface

    Public Interface IGeoFeatureLayer
        Property DisplayField() As Object
        Property Renderer() As Object
        Property RendererPropertyPageClassID() As Object
    End Interface

    Public Interface IGraphicsContainer
        Sub DeleteAllElements()
    End Interface

    Public Interface IGroupLayer
    End Interface

    Public Interface IIdentify
        Function Identify(Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface IIdentifyObj
    End Interface

    Public Interface ILayer
        ReadOnly Property Name() As Object
    End Interface

    Public Interface IMap
        Sub AddLayer(Optional ByVal p1 As Object = Nothing)
        Sub ClearSelection()
        Sub DeleteLayer(Optional ByVal p1 As Object = Nothing)
        ReadOnly Property FeatureSelection() As Object
        Function Layer(Optional ByVal p1 As Object = Nothing) As Object
        ReadOnly Property LayerCount() As Object
        Function Layers(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing) As Object
        ReadOnly Property SpatialReference() As Object
    End Interface

    Public Interface IMapFrame
    End Interface

    Public Interface IRasterIdentifyObj
        ReadOnly Property Name() As Object
    End Interface

    Public Interface IRasterLayer
        Sub CreateFromDataset(Optional ByVal p1 As Object = Nothing)
        Sub CreateFromRaster(Optional ByVal p1 As Object = Nothing)
        Property Name() As Object
        ReadOnly Property Raster() As Object
    End Interface

    Public Interface IRowIdentifyObject
        ReadOnly Property Row() As Object
    End Interface

    Public Interface IStandaloneTable
        Property Table() As Object
    End Interface

    Public Interface IStandaloneTableCollection
        Sub AddStandaloneTable(Optional ByVal p1 As Object = Nothing)
    End Interface

    Public Interface IUniqueValueRenderer
        Sub AddValue(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing)
        Property ColorScheme() As Object
        Property DefaultSymbol() As Object
        Property Field(Optional ByVal p1 As Object = Nothing) As Object
        Property FieldCount() As Object
        Property FieldType(Optional ByVal p1 As Object = Nothing) As Object
        Property Label(Optional ByVal p1 As Object = Nothing) As Object
        Property Symbol(Optional ByVal p1 As Object = Nothing) As Object
        Property UseDefaultSymbol() As Object
        Function Value(Optional ByVal p1 As Object = Nothing) As Object
        ReadOnly Property ValueCount() As Object
    End Interface

End Namespace
