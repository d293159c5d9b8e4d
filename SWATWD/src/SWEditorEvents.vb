Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor

Partial Public Class SWEditor

    ''' <summary>
    ''' Joins the handlers to the editor's events (m_editEvents, set by init) and the document's
    ''' context menu event. The delegates are kept in the fields that Class_Terminate_Renamed
    ''' passes to RemoveHandler.
    ''' </summary>
    Private Sub SetupEvents()
        If s_Joined IsNot Nothing Then s_Joined.TakeDownEvents()
        s_Joined = Me
        dOnCreateFeatureE = New IEditEvents_OnCreateFeatureEventHandler(AddressOf EditTool_OnCreateFeature)
        AddHandler m_editEvents.OnCreateFeature, dOnCreateFeatureE
        dOnSelectionChangedE = New IEditEvents_OnSelectionChangedEventHandler(AddressOf EditTool_OnSelectionChanged)
        AddHandler m_editEvents.OnSelectionChanged, dOnSelectionChangedE
        dOnStopEditingE = New IEditEvents_OnStopEditingEventHandler(AddressOf EditTool_OnStopEditing)
        AddHandler m_editEvents.OnStopEditing, dOnStopEditingE
        dOnContextMenuE = New IDocumentEvents_OnContextMenuEventHandler(AddressOf DocEvents_OnContextMenu)
        AddHandler CType(m_pApp.Document, IDocumentEvents_Event).OnContextMenu, dOnContextMenuE
    End Sub

    ''' <summary>
    ''' The instance whose handlers are joined. The form makes a new SWEditor for each add or remove
    ''' session; the one it replaces stops handling, as when VB released it (Class_Terminate).
    ''' </summary>
    Private Shared s_Joined As SWEditor

    Private Sub TakeDownEvents()
        RemoveHandler CType(m_pApp.Document, IDocumentEvents_Event).OnContextMenu, dOnContextMenuE
        dOnContextMenuE = Nothing
        Class_Terminate_Renamed()
    End Sub

End Class
