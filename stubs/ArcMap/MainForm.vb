' The stand-in of ArcMap (the start): the main window with the parts' toolbars, a Customize menu, an
' Editor menu, the table of contents, a map panel (the focus map's features drawn as plain outlines)
' and a status bar.

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Public Class MainForm
    Inherits Form

    Private ReadOnly m_App As ArcMapApplication
    Private ReadOnly m_Menus As New MenuStrip
    Private ReadOnly m_File As New ToolStripMenuItem("File")
    Private ReadOnly m_Customize As New ToolStripMenuItem("Customize")
    Private ReadOnly m_EditorMenu As New ToolStripMenuItem("Editor")
    Private ReadOnly m_StopEditing As New ToolStripMenuItem("Stop Editing")
    ''' <summary>
    ''' The table of contents is a plain list of layer names. Unlike ArcMap's, it has no visibility
    ''' check boxes and no legend, and no click on it is handled.
    ''' </summary>
    Private ReadOnly m_Toc As New ListBox With {.Dock = DockStyle.Left, .Width = 220, .IntegralHeight = False}
    Private ReadOnly m_MapPanel As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White, .BorderStyle = BorderStyle.Fixed3D}
    Private ReadOnly m_Status As New StatusStrip
    Private ReadOnly m_StatusLabel As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly m_ToolBarButtons As New List(Of ToolStripItem)
    Private WithEvents m_Timer As New Timer With {.Interval = 1000}

    Public Sub New(ByVal app As ArcMapApplication)
        m_App = app
        app.Form = Me
        Text = app.Caption
        Size = New Size(1000, 700)
        m_Status.Items.Add(m_StatusLabel)
        m_Menus.Items.Add(m_File)
        ' File holds only Add Data here, while ArcMap's File menu also opens and saves .mxd
        ' documents.
        m_File.DropDownItems.Add("Add Data...", Nothing, AddressOf AddData_Click)
        m_Menus.Items.Add(m_Customize)
        m_Customize.DropDownItems.Add("(none)")
        AddHandler m_Customize.DropDownOpening, AddressOf Customize_Opening
        m_Menus.Items.Add(m_EditorMenu)
        ' This Editor menu holds only Stop Editing, while ArcMap's Editor menu also starts editing
        ' and saves edits.
        m_EditorMenu.DropDownItems.Add(m_StopEditing)
        AddHandler m_EditorMenu.DropDownOpening, Sub(s, e) m_StopEditing.Enabled = m_App.Editor IsNot Nothing AndAlso m_App.Editor.EditWorkspace IsNot Nothing
        AddHandler m_StopEditing.Click, AddressOf StopEditing_Click
        AddHandler m_MapPanel.MouseDown, Sub(s, e) ToolMouse(e, 0)
        AddHandler m_MapPanel.MouseMove, Sub(s, e) ToolMouse(e, 1)
        AddHandler m_MapPanel.MouseUp, Sub(s, e) ToolMouse(e, 2)
        AddHandler m_MapPanel.DoubleClick, AddressOf MapPanel_DoubleClick
        AddHandler m_MapPanel.Resize, Sub(s, e) SizeDisplay()
        AddHandler m_MapPanel.Paint, AddressOf MapPanel_Paint
        AddHandler app.Doc.Map.Refreshed, Sub(s, e) m_MapPanel.Invalidate()
        Display.Control = m_MapPanel
        SizeDisplay()
        MainMenuStrip = m_Menus
        DockControls(New List(Of ToolStrip))
        m_Timer.Start()
    End Sub

    Public Property StatusText() As String
        Get
            Return m_StatusLabel.Text
        End Get
        Set(ByVal value As String)
            m_StatusLabel.Text = value
        End Set
    End Property

    ''' <summary>Docks the map panel, the table of contents, the status bar, the toolbars and
    ''' the menu (the last added is docked first, at the top).</summary>
    Private Sub DockControls(ByVal strips As List(Of ToolStrip))
        Controls.Clear()
        Controls.Add(m_MapPanel)
        Controls.Add(m_Toc)
        Controls.Add(m_Status)
        For i As Integer = strips.Count - 1 To 0 Step -1
            Controls.Add(strips(i))
        Next
        Controls.Add(m_Menus)
    End Sub

    ''' <summary>Shows each registered toolbar (IToolBarDef) below the menu.</summary>
    Public Sub ShowToolBars()
        Dim strips As New List(Of ToolStrip)
        For Each t As Type In Parts.TypesIn(ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Category)
            If Not GetType(IToolBarDef).IsAssignableFrom(t) Then Continue For
            Try
                Dim def As IToolBarDef = CType(Activator.CreateInstance(t), IToolBarDef)
                Dim strip As New ToolStrip With {.Dock = DockStyle.Top, .Text = def.Caption, .ShowItemToolTips = False}
                AddItems(strip.Items, def.ItemCount, AddressOf def.GetItemInfo, True)
                strips.Add(strip)
            Catch ex As Exception
                Parts.ShowError(ex)
            End Try
        Next
        DockControls(strips)
        RefreshContents()
    End Sub

    ''' <summary>Adds the items of a toolbar or menu; an ID that no loaded class has is left out.</summary>
    Private Sub AddItems(ByVal items As ToolStripItemCollection, ByVal count As Integer, ByVal getItemInfo As Action(Of Integer, IItemDef), ByVal onToolBar As Boolean)
        For i As Integer = 0 To count - 1
            Dim def As New ItemDef
            getItemInfo(i, def)
            Dim item As ToolStripItem = MakeItem(def.ID, onToolBar)
            If item Is Nothing Then Continue For
            If def.Group AndAlso items.Count > 0 Then items.Add(New ToolStripSeparator)
            items.Add(item)
        Next
    End Sub

    ''' <summary>A menu (IMenuDef) becomes a drop-down of its items; a command becomes a button
    ''' or menu entry that calls OnClick.</summary>
    Private Function MakeItem(ByVal id As String, ByVal onToolBar As Boolean) As ToolStripItem
        Dim t As Type = Parts.Resolve(id)
        If t Is Nothing Then Return Nothing
        If GetType(IMenuDef).IsAssignableFrom(t) Then
            Dim def As IMenuDef = CType(Activator.CreateInstance(t), IMenuDef)
            Dim menu As ToolStripDropDownItem
            If onToolBar Then menu = New ToolStripDropDownButton(def.Caption) Else menu = New ToolStripMenuItem(def.Caption)
            AddItems(menu.DropDownItems, def.ItemCount, AddressOf def.GetItemInfo, False)
            AddHandler menu.DropDownOpening, AddressOf Menu_Opening
            Return menu
        End If
        If GetType(ICommand).IsAssignableFrom(t) Then
            Dim cmd As ICommand = Parts.CommandOf(t, m_App)
            If cmd Is Nothing Then Return Nothing
            Return CommandItem(cmd, onToolBar)
        End If
        Return Nothing
    End Function

    Private Function CommandItem(ByVal cmd As ICommand, ByVal onToolBar As Boolean) As ToolStripItem
        Dim item As ToolStripItem
        If onToolBar Then
            item = New ToolStripButton
            m_ToolBarButtons.Add(item)
        Else
            item = New ToolStripMenuItem
        End If
        item.Tag = cmd
        Poll(item, True)
        AddHandler item.Click, Sub(s, e) m_App.RunCommand(cmd)
        Return item
    End Function

    ''' <summary>Reads a command's Caption, Enabled and Checked into its item.</summary>
    Private Sub Poll(ByVal item As ToolStripItem, ByVal showErrors As Boolean)
        Dim cmd As ICommand = TryCast(item.Tag, ICommand)
        If cmd Is Nothing Then Return
        Try
            item.Text = cmd.Caption
            item.Enabled = cmd.Enabled
            If TypeOf item Is ToolStripMenuItem Then CType(item, ToolStripMenuItem).Checked = cmd.Checked
            If TypeOf item Is ToolStripButton Then CType(item, ToolStripButton).Checked = cmd.Checked
        Catch ex As Exception
            item.Enabled = False
            If showErrors Then Parts.ShowError(ex)
        End Try
    End Sub

    Private Sub Menu_Opening(ByVal sender As Object, ByVal e As EventArgs)
        For Each item As ToolStripItem In CType(sender, ToolStripDropDownItem).DropDownItems
            Poll(item, True)
        Next
    End Sub

    ''' <summary>Lists all registered commands by category, and the registered menus.</summary>
    Private Sub Customize_Opening(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler m_Customize.DropDownOpening, AddressOf Customize_Opening
        m_Customize.DropDownItems.Clear()
        Dim commands As New ToolStripMenuItem("Commands")
        Dim categories As New SortedDictionary(Of String, ToolStripMenuItem)(StringComparer.OrdinalIgnoreCase)
        For Each t As Type In Parts.TypesIn(ESRI.ArcGIS.ADF.CATIDs.MxCommands.Category)
            Dim cmd As ICommand = Parts.CommandOf(t, m_App)
            If cmd Is Nothing Then Continue For
            Dim category As String = ""
            Try
                category = cmd.Category
            Catch ex As Exception
                Parts.ShowError(ex)
            End Try
            If String.IsNullOrEmpty(category) Then category = "[ No Category ]"
            category = category.Replace("&", "") ' "&SWAT Tools" (005) is the same category as "SWAT Tools"
            If Not categories.ContainsKey(category) Then
                categories(category) = New ToolStripMenuItem(category)
                AddHandler categories(category).DropDownOpening, AddressOf Menu_Opening
            End If
            categories(category).DropDownItems.Add(CommandItem(cmd, False))
        Next
        commands.DropDownItems.AddRange(categories.Values.ToArray())
        Dim menus As New ToolStripMenuItem("Menus")
        For Each t As Type In Parts.TypesIn(ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Category)
            If Not GetType(IMenuDef).IsAssignableFrom(t) Then Continue For
            Try
                menus.DropDownItems.Add(MakeItem(Parts.ProgIdOf(t), False))
            Catch ex As Exception
                Parts.ShowError(ex)
            End Try
        Next
        m_Customize.DropDownItems.Add(commands)
        m_Customize.DropDownItems.Add(menus)
    End Sub

    ''' <summary>The focus map's display; its transformation maps the map panel's pixels.</summary>
    Private ReadOnly Property Display() As ScreenDisplay
        Get
            Return m_App.Doc.Map.Display
        End Get
    End Property

    Private Sub SizeDisplay()
        Dim t As DisplayTransformation = CType(Display.DisplayTransformation, DisplayTransformation)
        t.DeviceWidth = Math.Max(1, m_MapPanel.ClientSize.Width)
        t.DeviceHeight = Math.Max(1, m_MapPanel.ClientSize.Height)
    End Sub

    ''' <summary>A mouse event of the map panel (kind 0 down, 1 move, 2 up), in the panel's pixels:
    ''' while a rubber band tracks, a press goes to it; a right press asks the current tool, then the
    ''' document's handlers, for a context menu; anything else goes to the current tool.</summary>
    Public Sub ToolMouse(ByVal e As MouseEventArgs, ByVal kind As Integer)
        If Display.Tracking Then
            If kind = 0 AndAlso e.Button = MouseButtons.Left Then Display.Track(e.X, e.Y, e.Clicks)
            m_MapPanel.Invalidate()
            Return
        End If
        Dim tool As ITool = m_App.Tool
        Try
            If kind = 0 AndAlso e.Button = MouseButtons.Right Then
                ' If neither the tool nor any document handler takes the right click, no menu
                ' appears. ArcMap shows its own map context menu in that case.
                If tool Is Nothing OrElse Not tool.OnContextMenu(e.X, e.Y) Then m_App.Doc.RaiseContextMenu(e.X, e.Y)
                RefreshContents()
                Return
            End If
            If tool Is Nothing Then Return
            Dim button As Integer = 0
            If (e.Button And MouseButtons.Left) <> 0 Then button = button Or 1
            If (e.Button And MouseButtons.Right) <> 0 Then button = button Or 2
            If (e.Button And MouseButtons.Middle) <> 0 Then button = button Or 4
            Dim shift As Integer = 0
            If (ModifierKeys And Keys.Shift) <> 0 Then shift = shift Or 1
            If (ModifierKeys And Keys.Control) <> 0 Then shift = shift Or 2
            If (ModifierKeys And Keys.Alt) <> 0 Then shift = shift Or 4
            Select Case kind
                Case 0
                    Display.LastMouseDown = e.Location
                    tool.OnMouseDown(button, shift, e.X, e.Y)
                Case 1 : tool.OnMouseMove(button, shift, e.X, e.Y)
                Case 2 : tool.OnMouseUp(button, shift, e.X, e.Y)
            End Select
        Catch ex As Exception
            Parts.ShowError(ex)
        End Try
        If kind <> 1 Then
            RefreshContents()
            m_MapPanel.Invalidate()
        End If
    End Sub

    Private Sub MapPanel_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim tool As ITool = m_App.Tool
        If tool Is Nothing OrElse Display.Tracking Then Return
        Try
            tool.OnDblClick()
        Catch ex As Exception
            Parts.ShowError(ex)
        End Try
        RefreshContents()
    End Sub

    ''' <summary>File > Add Data: the catalog dialog asks for a dataset, which becomes a layer.</summary>
    Private Sub AddData_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim pDialog As New ESRI.ArcGIS.CatalogUI.GxDialog With {.Title = "Add Data"}
        Dim pSelection As ESRI.ArcGIS.Catalog.IEnumGxObject = Nothing
        If Not pDialog.DoModalOpen(0, pSelection) Then Return
        Try
            ' Only the first selected dataset is added, while ArcMap's Add Data adds each dataset
            ' picked in the dialog.
            m_App.AddData(CType(pSelection.Next, ESRI.ArcGIS.Catalog.IGxObject).FullName)
        Catch ex As Exception
            Parts.ShowError(ex)
        End Try
        RefreshContents()
        m_MapPanel.Invalidate()
    End Sub

    ''' <summary>Editor > Stop Editing: asks whether to save, as ArcMap does.</summary>
    Private Sub StopEditing_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim answer As DialogResult = MessageBox.Show(Me, "Do you want to save your edits?", "Editor", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        If answer = DialogResult.Cancel Then Return
        Try
            m_App.Editor.StopEditing(answer = DialogResult.Yes)
        Catch ex As Exception
            Parts.ShowError(ex)
        End Try
        RefreshContents()
    End Sub

    ''' <summary>Draws the visible layers, bottom first: features as black outlines (selected ones in
    ''' cyan), rasters as their grey extent; the graphics' geometries in blue.</summary>
    Private Sub MapPanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim t As DisplayTransformation = CType(CType(m_App.Doc.Map.ScreenDisplay(), ScreenDisplay).DisplayTransformation, DisplayTransformation)
        If t.VisibleBounds Is Nothing Then Return
        Try
            Dim layers As List(Of Object) = m_App.Doc.Map.AllLayers(True)
            layers.Reverse()
            For Each layer As Object In layers
                If TypeOf layer Is ILayer AndAlso Not CBool(CType(layer, ILayer).Visible) Then Continue For
                If TypeOf layer Is RasterLayer Then
                    Dim env As IEnvelope = CType(CType(layer, RasterLayer).AreaOfInterest(), IEnvelope)
                    If env IsNot Nothing Then DrawNts(e.Graphics, Pens.Gray, GeometryConvert.ToNts(CType(env, IGeometry)), t)
                ElseIf TypeOf layer Is FeatureLayer AndAlso CType(layer, FeatureLayer).FeatureClass IsNot Nothing Then
                    Dim fl As FeatureLayer = CType(layer, FeatureLayer)
                    Dim selected As New List(Of Integer)
                    If fl.HasSelection Then selected = FeatureLayer.IDsOf(CType(fl.SelectionSet, ISelectionSet))
                    Dim cursor As IFeatureCursor = CType(fl.Search(Nothing, False), IFeatureCursor)
                    Dim feature As IFeature = cursor.NextFeature
                    While feature IsNot Nothing
                        If feature.Shape IsNot Nothing Then DrawNts(e.Graphics, If(selected.Contains(CInt(feature.OID)), Pens.Cyan, Pens.Black), GeometryConvert.ToNts(feature.Shape), t)
                        feature = cursor.NextFeature
                    End While
                End If
            Next
            For Each element As Object In m_App.Doc.Map.Elements
                If TypeOf element Is IElement AndAlso TypeOf CType(element, IElement).Geometry Is IGeometry Then DrawNts(e.Graphics, Pens.Blue, GeometryConvert.ToNts(CType(CType(element, IElement).Geometry, IGeometry)), t)
            Next
        Catch ex As Exception
            ' A layer whose data can't be read is left undrawn.
        End Try
    End Sub

    Private Shared Sub DrawNts(ByVal g As Graphics, ByVal pen As Pen, ByVal geometry As NetTopologySuite.Geometries.Geometry, ByVal t As DisplayTransformation)
        If geometry Is Nothing Then Return
        For i As Integer = 0 To geometry.NumGeometries - 1
            Dim part As NetTopologySuite.Geometries.Geometry = geometry.GetGeometryN(i)
            Dim pixels As New List(Of Drawing.Point)
            For Each c As NetTopologySuite.Geometries.Coordinate In part.Coordinates
                Dim pt As IPoint = New ESRI.ArcGIS.Geometry.Point
                pt.PutCoords(c.X, c.Y)
                Dim x, y As Integer
                t.FromMapPoint(pt, x, y)
                pixels.Add(New Drawing.Point(x, y))
            Next
            If pixels.Count = 1 Then
                g.DrawRectangle(pen, pixels(0).X - 2, pixels(0).Y - 2, 4, 4)
            ElseIf pixels.Count > 1 Then
                g.DrawLines(pen, pixels.ToArray())
            End If
        Next
    End Sub

    ''' <summary>Shows the focus map's layer names, the caption and the toolbar buttons' state.</summary>
    Public Sub RefreshContents()
        Dim names As New List(Of String)
        For Each layer As Object In m_App.Doc.Map.LayerList
            names.Add(Map.LayerName(layer))
        Next
        If Not names.SequenceEqual(m_Toc.Items.Cast(Of String)()) Then
            m_Toc.Items.Clear()
            m_Toc.Items.AddRange(names.ToArray())
        End If
        If Text <> m_App.Caption Then Text = m_App.Caption
        For Each item As ToolStripItem In m_ToolBarButtons
            Poll(item, False)
        Next
    End Sub

    ''' <summary>Keeps the window up to date; the editor notices a session its workspace ended.</summary>
    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        RefreshContents()
        Try
            If m_App.Editor IsNot Nothing Then m_App.Editor.NoticeWorkspace()
        Catch ex As Exception
            Parts.ShowError(ex)
        End Try
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        m_Timer.Stop()
        m_App.ShutdownExtensions()
        MyBase.OnFormClosing(e)
    End Sub

End Class
