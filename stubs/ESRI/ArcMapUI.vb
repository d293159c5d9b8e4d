' Stand-in for ArcObjects (ESRI.ArcGIS.ArcMapUI): the map document (the host, stubs/ArcMap,
' implements it) and its events (IDocumentEvents_Event in ArcMapUIEvents.vb).

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxDocument
        ReadOnly Property ActivatedView() As Object
        ReadOnly Property ActiveView() As Object
        ReadOnly Property FocusMap() As Carto.IMap
        Property RelativePaths() As Object
        Sub UpdateContents()
        Function PageLayout() As Object
        Sub AddLayer(Optional ByVal inLayer As Object = Nothing)
    End Interface

    Public Interface IPopupDocument
    End Interface

    Public Interface IMxApplication
        Function Display() As Object
    End Interface

    ''' <summary>A handler of the document's context menu event. ArcMap's handler returns whether it
    ''' showed its own menu; a Visual Basic event can't return a value, so here it is a Sub and a
    ''' document with a handler shows no menu of its own.</summary>
    Public Delegate Sub IDocumentEvents_OnContextMenuEventHandler(ByVal X As Integer, ByVal Y As Integer)
    Public Delegate Sub IDocumentEvents_OpenDocumentEventHandler()

End Namespace
