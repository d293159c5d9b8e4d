' The stand-in of ArcMap (the start): the main window with the parts' toolbars, a Customize menu, the table of contents, a map panel and a status bar.

Imports ESRI.ArcGIS.SystemUI

Public Class MainForm
    Inherits Form

    Private ReadOnly m_App As ArcMapApplication
    Private ReadOnly m_Menus As New MenuStrip
    Private ReadOnly m_Customize As New ToolStripMenuItem("Customize")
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
        m_Menus.Items.Add(m_Customize)
        m_Customize.DropDownItems.Add("(none)")
        AddHandler m_Customize.DropDownOpening, AddressOf Customize_Opening
        AddHandler m_MapPanel.MouseDown, Sub(s, e) ToolMouse(e, 0)
        AddHandler m_MapPanel.MouseMove, Sub(s, e) ToolMouse(e, 1)
        AddHandler m_MapPanel.MouseUp, Sub(s, e) ToolMouse(e, 2)
        AddHandler m_MapPanel.DoubleClick, AddressOf MapPanel_DoubleClick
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

    ''' <summary>Passes a mouse event of the map panel to the current tool, with the pixels mapped
    ''' to the focus map's extent when it has one.</summary>
    Private Sub ToolMouse(ByVal e As MouseEventArgs, ByVal kind As Integer)
        Dim tool As ITool = m_App.Tool
        If tool Is Nothing Then Return
        Dim button As Integer = 0
        If (e.Button And MouseButtons.Left) <> 0 Then button = button Or 1
        If (e.Button And MouseButtons.Right) <> 0 Then button = button Or 2
        If (e.Button And MouseButtons.Middle) <> 0 Then button = button Or 4
        Dim shift As Integer = 0
        If (ModifierKeys And Keys.Shift) <> 0 Then shift = shift Or 1
        If (ModifierKeys And Keys.Control) <> 0 Then shift = shift Or 2
        If (ModifierKeys And Keys.Alt) <> 0 Then shift = shift Or 4
        Dim x As Integer = e.X
        Dim y As Integer = e.Y
        Try
            Dim ext As Object = m_App.Doc.Map.Extent
            If ext IsNot Nothing Then
                x = CInt(ext.XMin + e.X * (ext.XMax - ext.XMin) / Math.Max(1, m_MapPanel.ClientSize.Width))
                y = CInt(ext.YMax - e.Y * (ext.YMax - ext.YMin) / Math.Max(1, m_MapPanel.ClientSize.Height))
            End If
            Select Case kind
                Case 0 : tool.OnMouseDown(button, shift, x, y)
                Case 1 : tool.OnMouseMove(button, shift, x, y)
                Case 2 : tool.OnMouseUp(button, shift, x, y)
            End Select
        Catch ex As Exception
            Parts.ShowError(ex)
        End Try
        If kind <> 1 Then RefreshContents()
    End Sub

    Private Sub MapPanel_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim tool As ITool = m_App.Tool
        If tool Is Nothing Then Return
        Try
            tool.OnDblClick()
        Catch ex As Exception
            Parts.ShowError(ex)
        End Try
        RefreshContents()
    End Sub

    ''' <summary>Shows the focus map's layer names, the caption and the toolbar buttons' state.</summary>
    Public Sub RefreshContents()
        Dim names As New List(Of String)
        For Each layer As Object In m_App.Doc.Map.LayerList
            names.Add(ArcMapMap.LayerName(layer))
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

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        RefreshContents()
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        m_Timer.Stop()
        m_App.ShutdownExtensions()
        MyBase.OnFormClosing(e)
    End Sub

End Class
