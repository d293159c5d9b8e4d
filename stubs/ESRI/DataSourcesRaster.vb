' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesRaster): only the types and members the parts use.

Namespace ESRI.ArcGIS.DataSourcesRaster

    Public Class DblPnt
    End Class

    Public Class Raster
    End Class

    Public Class RasterWorkspaceFactory
    End Class

    Public Class RasterWorkspaceFactoryClass
    End Class

    Public Interface IRasterBand
        ReadOnly Property AttributeTable() As Object
        Sub HasTable(Optional ByVal p1 As Object = Nothing)
        ReadOnly Property RasterDataset() As Object
        ReadOnly Property Statistics() As Object
    End Interface

    Public Interface IRasterBandCollection
        Function Item(Optional ByVal p1 As Object = Nothing) As Object
        Function SaveAs(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing) As Object
    End Interface

    Public Interface IRasterProps
        ReadOnly Property Extent() As Object
        ReadOnly Property Height() As Object
        ReadOnly Property MeanCellSize() As Object
        ReadOnly Property PixelType() As Object
        ReadOnly Property Width() As Object
    End Interface

    Public Interface IRasterStatistics
    End Interface

    Public Interface IRasterWorkspace2
        Function OpenRasterDataset(Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface IRawPixels
        Function CreatePixelBlock(Optional ByVal p1 As Object = Nothing) As Object
        Sub Read(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        Sub Write(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
    End Interface

    Public Interface ITemporaryDataset
        Function MakePermanentAs(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing) As Object
    End Interface

End Namespace
