' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesGDB): only the types and members the parts use.

Namespace ESRI.ArcGIS.DataSourcesGDB

    Public Class ScratchWorkspaceFactoryClass
    End Class

    Public Class SdeWorkspaceFactory
    End Class

End Namespace
