' The stand-in of ArcMap (the start): the one document, its focus map (the ArcObjects stand-in's Map)
' and its events.

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

Public Class ArcMapDocument
    Implements IDocument
    Implements IMxDocument
    Implements IDocumentEvents_Event

    Private ReadOnly m_App As ArcMapApplication
    Private ReadOnly m_CommandBars As ArcMapCommandBars
    Public ReadOnly Map As New Map
    ''' <summary>The .mxd the document was opened from or saved to; "" for none.</summary>
    Public Path As String = ""
    Private m_RelativePaths As Object = False
    Private ReadOnly m_OpenDocumentHandlers As New List(Of IDocumentEvents_OpenDocumentEventHandler)
    Private ReadOnly m_ContextMenuHandlers As New List(Of IDocumentEvents_OnContextMenuEventHandler)

    Public Sub New(ByVal app As ArcMapApplication)
        m_App = app
        m_CommandBars = New ArcMapCommandBars(app)
    End Sub

    ''' <summary>Empties the document: no layers, no file.</summary>
    Public Sub Clear()
        Map.Clear()
        Path = ""
    End Sub

    Public ReadOnly Property Title() As String Implements IDocument.Title
        Get
            If Path = "" Then Return "Untitled"
            Return System.IO.Path.GetFileName(Path)
        End Get
    End Property

    Public ReadOnly Property CommandBars() As Object Implements IDocument.CommandBars
        Get
            Return m_CommandBars
        End Get
    End Property

    ''' <summary>
    ''' ActivatedView and ActiveView both give the focus map whatever is shown, because this stub
    ''' has no layout view; ArcMap gives the page layout for these while its layout view is shown.
    ''' </summary>
    Public ReadOnly Property ActivatedView() As Object Implements IMxDocument.ActivatedView
        Get
            Return Map
        End Get
    End Property

    Public ReadOnly Property ActiveView() As Object Implements IMxDocument.ActiveView
        Get
            Return Map
        End Get
    End Property

    Public ReadOnly Property FocusMap() As IMap Implements IMxDocument.FocusMap
        Get
            Return Map
        End Get
    End Property

    ''' <summary>There is no page layout: the map stands for it.</summary>
    Public Function PageLayout() As Object Implements IMxDocument.PageLayout
        Return Map
    End Function

    Public Property RelativePaths() As Object Implements IMxDocument.RelativePaths
        Get
            Return m_RelativePaths
        End Get
        Set(ByVal value As Object)
            m_RelativePaths = value
        End Set
    End Property

    Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        If m_App.Form IsNot Nothing Then m_App.Form.RefreshContents()
    End Sub

    Public Sub AddLayer(Optional ByVal inLayer As Object = Nothing) Implements IMxDocument.AddLayer
        Map.AddLayer(inLayer)
        UpdateContents()
    End Sub

    Public Custom Event OpenDocument As IDocumentEvents_OpenDocumentEventHandler Implements IDocumentEvents_Event.OpenDocument
        AddHandler(ByVal value As IDocumentEvents_OpenDocumentEventHandler)
            m_OpenDocumentHandlers.Add(value)
        End AddHandler
        RemoveHandler(ByVal value As IDocumentEvents_OpenDocumentEventHandler)
            m_OpenDocumentHandlers.Remove(value)
        End RemoveHandler
        RaiseEvent()
            For Each h As IDocumentEvents_OpenDocumentEventHandler In m_OpenDocumentHandlers.ToArray()
                h()
            Next
        End RaiseEvent
    End Event

    Public Custom Event OnContextMenu As IDocumentEvents_OnContextMenuEventHandler Implements IDocumentEvents_Event.OnContextMenu
        AddHandler(ByVal value As IDocumentEvents_OnContextMenuEventHandler)
            m_ContextMenuHandlers.Add(value)
        End AddHandler
        RemoveHandler(ByVal value As IDocumentEvents_OnContextMenuEventHandler)
            m_ContextMenuHandlers.Remove(value)
        End RemoveHandler
        RaiseEvent(ByVal X As Integer, ByVal Y As Integer)
            For Each h As IDocumentEvents_OnContextMenuEventHandler In m_ContextMenuHandlers.ToArray()
                h(X, Y)
            Next
        End RaiseEvent
    End Event

    ''' <summary>Raises OpenDocument (after a .mxd has been read).</summary>
    Public Sub RaiseOpenDocument()
        RaiseEvent OpenDocument()
    End Sub

    ''' <summary>Raises OnContextMenu; True when a handler took the right click.</summary>
    Public Function RaiseContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean
        If m_ContextMenuHandlers.Count = 0 Then Return False
        RaiseEvent OnContextMenu(X, Y)
        Return True
    End Function

End Class

''' <summary>A layer read back from a .mxd whose data could not be opened: only its name.</summary>
Public Class ArcMapNamedLayer
    Implements ILayer

    Public Property Name() As String Implements ILayer.Name
    Public Property Visible() As Object = True Implements ILayer.Visible

    Public Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Public Function AreaOfInterest() As Object Implements ILayer.AreaOfInterest
        Return Nothing
    End Function

    ''' <summary>A layer without its data is not valid.</summary>
    Public ReadOnly Property Valid() As Object Implements ILayer.Valid
        Get
            Return False
        End Get
    End Property

End Class
