' Stand-in for ArcObjects (ESRI.ArcGIS.ArcMapUI): the document's events the parts handle.

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IDocumentEvents_Event
        Event OpenDocument As IDocumentEvents_OpenDocumentEventHandler
        Event OnContextMenu As IDocumentEvents_OnContextMenuEventHandler
    End Interface

End Namespace
