' Stand-in for ArcObjects (ESRI.ArcGIS.GeoAnalyst): only the types and members the parts use.

Namespace ESRI.ArcGIS.GeoAnalyst

    Public Class RasterAnalysis
    End Class

    Public Class RasterConversionOp
    End Class

    Public Enum esriRasterEnvSettingEnum
        esriRasterEnvIntersectionOf = 0
        esriRasterEnvMinOf = 1
        esriRasterEnvValue = 2
    End Enum

    Public Interface IConversionOp
        Function RasterDataToLineFeatureData(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing, Optional ByVal p5 As Object = Nothing, Optional ByVal p6 As Object = Nothing) As Object
        Function RasterDataToPointFeatureData(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing) As Object
        Function RasterDataToPolygonFeatureData(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing) As Object
    End Interface

    Public Interface IRasterAnalysisEnvironment
        Property DefaultOutputRasterPrefix() As Object
        Property DefaultOutputVectorPrefix() As Object
        Sub GetCellSize(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        Sub GetExtent(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        Property Mask() As Object
        Property OutSpatialReference() As Object
        Property OutWorkspace() As Object
        Sub SetCellSize(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        Sub SetExtent(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        Property VerifyType() As Object
    End Interface

End Namespace
