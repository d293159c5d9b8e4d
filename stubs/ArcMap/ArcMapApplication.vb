' The stand-in of ArcMap (the start): the application object the parts are hooked to.

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem

Public Class ArcMapApplication
    Implements IApplication, ESRI.ArcGIS.ArcMapUI.IMxApplication

    Public Form As MainForm
    Public ReadOnly Doc As ArcMapDocument
    ''' <summary>The started extensions, in start order.</summary>
    Public ReadOnly Extensions As New List(Of Object)
    Public IsShutDown As Boolean

    Private m_Caption As String = "Untitled - ArcMap"
    Private WithEvents m_StatusBar As New ESRI.ArcGIS.esriSystem.StatusBar
    Private ReadOnly m_Templates As New ArcMapTemplates(Me)
    Private m_Tool As ICommandItem
    Private m_Deactivating As Boolean
    Private m_ExtensionsShutDown As Boolean

    Public Sub New()
        Doc = New ArcMapDocument(Me)
    End Sub

    ''' <summary>Starts ArcMap's own extensions (the editor and snapping), then creates each
    ''' registered extension; each gets Startup(app).</summary>
    Public Sub StartExtensions()
        For Each ext As IExtension In New IExtension() {New ESRI.ArcGIS.Editor.Editor, New ESRI.ArcGIS.Controls.SnappingEnvironment}
            Extensions.Add(ext)
            Dim data As Object = Me
            ext.Startup(data)
        Next
        For Each t As Type In Parts.TypesIn(ESRI.ArcGIS.ADF.CATIDs.MxExtension.Category)
            Try
                Dim ext As Object = Activator.CreateInstance(t)
                Extensions.Add(ext)
                Dim data As Object = Me
                If TypeOf ext Is IExtension Then CType(ext, IExtension).Startup(data)
            Catch ex As Exception
                Parts.ShowError(ex)
            End Try
        Next
    End Sub

    ''' <summary>Calls IExtension.Shutdown on the extensions, once.</summary>
    Public Sub ShutdownExtensions()
        If m_ExtensionsShutDown Then Return
        m_ExtensionsShutDown = True
        For Each ext As Object In Extensions
            Try
                If TypeOf ext Is IExtension Then CType(ext, IExtension).Shutdown()
            Catch ex As Exception
                Parts.ShowError(ex)
            End Try
        Next
    End Sub

    ''' <summary>Runs a command as a click on it: a tool becomes the current tool first.</summary>
    Public Sub RunCommand(ByVal cmd As ICommand)
        If cmd Is Nothing Then Return
        Try
            If TypeOf cmd Is ITool Then CurrentTool = New ArcMapCommandItem(cmd, Me)
            cmd.OnClick()
        Catch ex As Exception
            Parts.ShowError(ex)
        End Try
        If Form IsNot Nothing Then Form.RefreshContents()
    End Sub

    ''' <summary>ArcMap's editor.</summary>
    Public ReadOnly Property Editor() As ESRI.ArcGIS.Editor.Editor
        Get
            For Each ext As Object In Extensions
                If TypeOf ext Is ESRI.ArcGIS.Editor.Editor Then Return CType(ext, ESRI.ArcGIS.Editor.Editor)
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>The current tool's command when it is an ITool.</summary>
    Public ReadOnly Property Tool() As ITool
        Get
            Dim item As ArcMapCommandItem = TryCast(m_Tool, ArcMapCommandItem)
            If item Is Nothing Then Return Nothing
            Return TryCast(item.Command, ITool)
        End Get
    End Property

    Public Property Caption() As String Implements IApplication.Caption
        Get
            Return m_Caption
        End Get
        Set(ByVal value As String)
            m_Caption = value
            If Form IsNot Nothing Then Form.Text = value
        End Set
    End Property

    ''' <summary>The focus map's screen display.</summary>
    Public Function Display() As Object Implements ESRI.ArcGIS.ArcMapUI.IMxApplication.Display
        Return Doc.Map.ScreenDisplay()
    End Function

    Public ReadOnly Property Document() As IDocument Implements IApplication.Document
        Get
            Return Doc
        End Get
    End Property

    Public ReadOnly Property StatusBar() As IStatusBar Implements IApplication.StatusBar
        Get
            Return m_StatusBar
        End Get
    End Property

    Private Sub m_StatusBar_MessageChanged(ByVal pane As Integer, ByVal text As String) Handles m_StatusBar.MessageChanged
        If pane = 0 AndAlso Form IsNot Nothing Then Form.StatusText = text
    End Sub

    Public ReadOnly Property Templates() As ITemplates Implements IApplication.Templates
        Get
            Return m_Templates
        End Get
    End Property

    Public ReadOnly Property hWnd() As Integer Implements IApplication.hWnd
        Get
            Return Form.Handle.ToInt32()
        End Get
    End Property

    Public Property CurrentTool() As ICommandItem Implements IApplication.CurrentTool
        Get
            Return m_Tool
        End Get
        Set(ByVal value As ICommandItem)
            ' A tool that clears the current tool while it is being replaced changes nothing.
            If m_Deactivating Then Return
            Dim old As ITool = Tool
            m_Tool = value
            If old IsNot Nothing AndAlso old IsNot Tool Then
                m_Deactivating = True
                Try
                    old.Deactivate()
                Catch ex As Exception
                    Parts.ShowError(ex)
                Finally
                    m_Deactivating = False
                End Try
            End If
        End Set
    End Property

    Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension Implements IApplication.FindExtensionByCLSID
        Dim id As String = CStr(extensionCLSID.Value)
        For Each ext As Object In Extensions
            If Parts.Fits(ext.GetType(), id) Then Return TryCast(ext, IExtension)
        Next
        Return Nothing
    End Function

    Public Function FindExtensionByName(ByVal extensionName As String) As IExtension Implements IApplication.FindExtensionByName
        For Each ext As Object In Extensions
            Dim e As IExtension = TryCast(ext, IExtension)
            If e IsNot Nothing AndAlso String.Equals(e.Name, extensionName, StringComparison.OrdinalIgnoreCase) Then Return e
        Next
        Return Nothing
    End Function

    ''' <summary>A new empty document: no layers, no file. The caption stays as it is.</summary>
    Public Sub NewDocument(ByVal selectTemplate As Boolean, Optional ByVal templatePath As String = "") Implements IApplication.NewDocument
        Doc.Clear()
        Doc.UpdateContents()
    End Sub

    ''' <summary>Reads a .mxd: its layers, then each extension's stream is given to its Load.</summary>
    Public Sub OpenDocument(Optional ByVal path As String = "") Implements IApplication.OpenDocument
        If String.IsNullOrEmpty(path) Then
            Using dlg As New OpenFileDialog With {.Filter = "ArcMap Documents (*.mxd)|*.mxd"}
                If dlg.ShowDialog() <> DialogResult.OK Then Return
                path = dlg.FileName
            End Using
        End If
        Dim streams As Dictionary(Of String, VariantStream) = MxdFile.Read(path, Doc)
        Doc.Path = Parts.WindowsPath(path)
        Doc.UpdateContents()
        For Each ext As Object In Extensions
            Dim pv As IPersistVariant = TryCast(ext, IPersistVariant)
            If pv Is Nothing Then Continue For
            Try
                Dim s As VariantStream = Nothing
                If streams.TryGetValue(CStr(pv.ID.Value), s) Then pv.Load(s)
            Catch ex As Exception
                Parts.ShowError(ex)
            End Try
        Next
        Doc.UpdateContents()
        Try
            Doc.RaiseOpenDocument()
        Catch ex As Exception
            Parts.ShowError(ex)
        End Try
    End Sub

    ''' <summary>Writes the .mxd to saveAsPath, else to the document's file, else to a file asked for.</summary>
    Public Sub SaveDocument(Optional ByVal saveAsPath As String = "") Implements IApplication.SaveDocument
        Dim path As String = saveAsPath
        If String.IsNullOrEmpty(path) Then path = Doc.Path
        If String.IsNullOrEmpty(path) Then
            Using dlg As New SaveFileDialog With {.Filter = "ArcMap Documents (*.mxd)|*.mxd"}
                If dlg.ShowDialog() <> DialogResult.OK Then Return
                path = dlg.FileName
            End Using
        End If
        MxdFile.Write(path, Doc, Extensions)
        Doc.Path = Parts.WindowsPath(path)
    End Sub

    ''' <summary>Add Data: a shapefile (.shp) or a grid at the path becomes a layer of the focus map,
    ''' named after its file (a shapefile without its extension), as ArcMap names it.</summary>
    Public Sub AddData(ByVal path As String)
        Dim pObject As New ESRI.ArcGIS.Catalog.GxObject(path)
        Dim sFolder As String = CType(pObject.Parent, ESRI.ArcGIS.Catalog.IGxObject).FullName
        Dim layer As Object
        If pObject.Name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then
            Dim pFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
            Dim pFeatureLayer As New ESRI.ArcGIS.Carto.FeatureLayer
            pFeatureLayer.FeatureClass = CType(pFactory.OpenFromFile(sFolder, 0), ESRI.ArcGIS.Geodatabase.IFeatureWorkspace).OpenFeatureClass(pObject.BaseName)
            pFeatureLayer.Name = pObject.BaseName
            layer = pFeatureLayer
        Else
            Dim pRasterLayer As New ESRI.ArcGIS.Carto.RasterLayer
            pRasterLayer.CreateFromFilePath(pObject.FullName)
            layer = pRasterLayer
        End If
        Doc.AddLayer(layer)
    End Sub

    ''' <summary>Shuts the extensions down and closes the main window.</summary>
    Public Sub Shutdown() Implements IApplication.Shutdown
        ShutdownExtensions()
        IsShutDown = True
        If Form IsNot Nothing AndAlso Form.Visible Then Form.Close()
    End Sub

End Class

''' <summary>Item 0: the normal template; the last item: the document's .mxd, once it has one.</summary>
Public Class ArcMapTemplates
    Implements ITemplates

    Private ReadOnly m_App As ArcMapApplication

    Public Sub New(ByVal app As ArcMapApplication)
        m_App = app
    End Sub

    Public ReadOnly Property Count() As Integer Implements ITemplates.Count
        Get
            If String.IsNullOrEmpty(m_App.Doc.Path) Then Return 1
            Return 2
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As String Implements ITemplates.Item
        Get
            If index = 0 Then Return Path.Combine(Parts.Folder, "Normal.mxt")
            Return m_App.Doc.Path
        End Get
    End Property

End Class

''' <summary>A command as it stands on a command bar.</summary>
Public Class ArcMapCommandItem
    Implements ICommandItem

    Private ReadOnly m_App As ArcMapApplication
    Private ReadOnly m_Command As ICommand

    Public Sub New(ByVal cmd As ICommand, ByVal app As ArcMapApplication)
        m_Command = cmd
        m_App = app
    End Sub

    Public ReadOnly Property Command() As Object Implements ICommandItem.Command
        Get
            Return m_Command
        End Get
    End Property

    Public Sub Delete() Implements ICommandItem.Delete
    End Sub

    ''' <summary>As a click on it: a tool becomes the current tool, then OnClick.</summary>
    Public Sub Execute() Implements ICommandItem.Execute
        m_App.RunCommand(m_Command)
    End Sub

End Class

''' <summary>The document's command bars. Find gives the item of a command by its ProgId or
''' "{GUID}" (the parts' commands and the editor's tools), or the editor's toolbar; an ID that
''' names neither gives Nothing. Create makes a shortcut menu.</summary>
Public Class ArcMapCommandBars
    Implements ICommandBars

    Private ReadOnly m_App As ArcMapApplication
    Private ReadOnly m_EditorToolbar As New ArcMapCommandBar

    Public Sub New(ByVal app As ArcMapApplication)
        m_App = app
    End Sub

    Public Function Find(Optional ByVal identifier As Object = Nothing, Optional ByVal noRecurse As Object = Nothing, Optional ByVal noCreate As Object = Nothing) As Object Implements ICommandBars.Find
        Dim id As String = CStr(identifier.Value)
        If String.Equals(id, "esriEditor.EditingToolbarNew", StringComparison.OrdinalIgnoreCase) Then Return m_EditorToolbar
        Dim cmd As ICommand = CommandOf(id, m_App)
        If cmd Is Nothing Then Return Nothing
        Return New ArcMapCommandItem(cmd, m_App)
    End Function

    ''' <summary>A new bar with this name (its type barType, a shortcut menu for the parts).</summary>
    Public Function Create(Optional ByVal name As Object = Nothing, Optional ByVal barType As Object = Nothing) As Object Implements ICommandBars.Create
        Return New ArcMapCommandBar With {.App = m_App}
    End Function

    ''' <summary>The command of an ID, created and given OnCreate once; Nothing when no class has it.</summary>
    Public Shared Function CommandOf(ByVal id As String, ByVal app As ArcMapApplication) As ICommand
        Dim t As Type = Parts.Resolve(id)
        If t Is Nothing OrElse Not GetType(ICommand).IsAssignableFrom(t) Then Return Nothing
        Return Parts.CommandOf(t, app)
    End Function

End Class

''' <summary>A toolbar or shortcut menu: the IDs added to it; Popup shows the commands among them
''' as a context menu at the mouse (nothing when none is known).</summary>
Public Class ArcMapCommandBar
    Implements ICommandBar

    Public App As ArcMapApplication
    Private ReadOnly m_IDs As New List(Of String)
    Private m_Visible As Boolean

    Public Sub Add(Optional ByVal id As Object = Nothing) Implements ICommandBar.Add
        m_IDs.Add(CStr(id.Value))
    End Sub

    ''' <summary>Hidden by esriDockHide, shown by any other dock.</summary>
    Public Sub Dock(Optional ByVal dockFlags As Object = Nothing, Optional ByVal referenceBar As Object = Nothing) Implements ICommandBar.Dock
        m_Visible = CType(dockFlags, esriDockFlags) <> esriDockFlags.esriDockHide
    End Sub

    Public Function IsVisible() As Object Implements ICommandBar.IsVisible
        Return m_Visible
    End Function

    Public Sub Popup(Optional ByVal x As Object = Nothing, Optional ByVal y As Object = Nothing) Implements ICommandBar.Popup
        If App Is Nothing Then Return
        Dim menu As New ContextMenuStrip
        For Each id As String In m_IDs
            Dim cmd As ICommand = ArcMapCommandBars.CommandOf(id, App)
            If cmd Is Nothing Then Continue For
            Dim c As ICommand = cmd
            menu.Items.Add(cmd.Caption, Nothing, Sub(s, e) App.RunCommand(c))
        Next
        If menu.Items.Count = 0 Then
            menu.Dispose()
            Return
        End If
        menu.Show(Cursor.Position)
    End Sub

End Class
