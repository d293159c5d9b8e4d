' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesFile): only the types and members the parts use.

Namespace ESRI.ArcGIS.DataSourcesFile

    Public Class ArcInfoWorkspaceFactory
    End Class

    Public Class ShapefileWorkspaceFactory
    End Class

End Namespace
