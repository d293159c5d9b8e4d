' Stand-in for ArcObjects (ESRI.ArcGIS.SpatialAnalyst): only the types and members the parts use.

Namespace ESRI.ArcGIS.SpatialAnalyst

    Public Interface IZonalOp
    End Interface

End Namespace
