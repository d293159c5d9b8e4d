' Stand-in for ArcObjects (ESRI.ArcGIS.ArcMapUI): only the types and members the parts use.

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxDocument
        ReadOnly Property ActivatedView() As Object
        ReadOnly Property ActiveView() As Object
        ReadOnly Property FocusMap() As Object
        Property RelativePaths() As Object
        Sub UpdateContents()
    End Interface

    Public Interface IPopupDocument
    End Interface

End Namespace
