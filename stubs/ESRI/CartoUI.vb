' Stand-in for ArcObjects (ESRI.ArcGIS.CartoUI): only the types and members the parts use.

Namespace ESRI.ArcGIS.CartoUI

    Public Class UniqueValuePropertyPage
    End Class

    Public Interface IRendererPropertyPage
        ReadOnly Property ClassID() As Object
    End Interface

End Namespace
