Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Utility.CATIDs
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports System.Runtime.InteropServices
<ComClass("3AB3119D-3359-4E39-ACDE-93C960E468AF", "E9552495-1344-49C8-BB73-23FCFB34D14A", "8F65ACFC-57FB-49EE-B6AD-929C5843D521"), _
 ProgId("SWAT_WD.Menu")> Partial Public Class Menu
    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

    'Register and Unregister the function to the ArcGIS menu component category


    <System.Runtime.InteropServices.ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        ' Registration puts the class in the ArcMap command bars category so it appears in the
        ' Customize dialog. Unreg removes it again.
        MxCommandBars.Register(regKey)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub


    Public ReadOnly Property IMenuDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            IMenuDef_Caption = COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property IMenuDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' This count must match the positions handled in IMenuDef_GetItemInfo (0 and 1). A
            ' larger count asks for items that are never filled in.
            IMenuDef_ItemCount = 2
        End Get
    End Property

    Public ReadOnly Property IMenuDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            IMenuDef_Name = "SWAT_WD"
        End Get
    End Property

    Public Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case Is = 0
                itemDef.ID = "SWAT_WD.comAutoDelin"
                itemDef.Group = False
            Case Is = 1
                itemDef.ID = "SWAT_WD.comWdReports"
                itemDef.Group = False
        End Select

    End Sub
End Class
<ComClass("056E5EA9-D58F-4627-9CAE-6FAF60377C59", "F2ABFCD5-3A3C-42EB-8796-48F76C4E10B7", "09285CF6-E66C-4FAF-9A04-2AFA436E02F0"), _
 ProgId("SWAT_WD.Select_Renamed")> Partial Public Class Select_Renamed
    Implements ESRI.ArcGIS.SystemUI.ITool
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "ArcGIS Component Category Registrar generated code"
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registration in the ArcMap commands category makes the tool available to add to menus
        ' and toolbars.
        MxCommands.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

    ''' <summary>
    ''' All COM references held by the tool are released here.
    ''' </summary>
    Public Sub Class_Terminate_Renamed()
        'Release all interface references
        m_pApp = Nothing
        m_pFeedbackEnv = Nothing
        m_pPoint = Nothing
        m_pEditLayer = Nothing
        m_pSelEnv = Nothing
    End Sub

    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "&Watershed Delineator"
        End Get
    End Property

    Public ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            ICommand_Checked = False
        End Get
    End Property

    Public ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ICommand_Enabled = True
        End Get
    End Property

    Public ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Selects features in the map by rectangle"
        End Get
    End Property

    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Developer Samples_Select"
        End Get
    End Property

    Public ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Select Features"
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' In ArcMap the hook passed to OnCreate is the application object. Every handler reaches
        ' the document and focus map through it.
        m_pApp = hook
    End Sub

    ''' <summary>
    ''' Returning True lets ArcMap switch to another tool. The drag state is reset so a half-drawn
    ''' rectangle does not survive.
    ''' </summary>
    Private Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        ITool_Deactivate = True
        DeactivateTool()
    End Function

    Public ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            Dim lRet As Integer
            Static hCursor As Integer
            ' The cursor comes from image 2 of the main form's ImageList1, so that list must hold
            ' at least three images.
            If hCursor = 0 Then
                hCursor = CType(frmMain.DefInstance.ImageList1.Images(2), System.Drawing.Bitmap).GetHicon().ToInt32()
            End If
            lRet = hCursor

            ITool_Cursor = lRet
        End Get
    End Property

    Private Function ITool_OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu

    End Function

    Private Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick

    End Sub

    Private Sub ITool_OnKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown

    End Sub

    Private Sub ITool_OnKeyUp(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
    End Sub

    Private Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        Dim pMxDoc As IMxDocument
        Dim pActiveView As IActiveView

        pMxDoc = m_pApp.Document
        pActiveView = pMxDoc.FocusMap
        m_pSelEnv = New SelectionEnvironment
        m_pEditLayer = frmMain.DefInstance.MonitoringPoint
        ' This point is the drag anchor in map coordinates. OnMouseMove overwrites it, so at mouse
        ' up it holds the last moved position, or the press position for a click.
        m_pPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, y)
        'mouse is down
        m_bIsMouseDown = True
        'reset env
        m_pFeedbackEnv = Nothing
    End Sub

    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        On Error GoTo L0:
        Dim pMxDoc As IMxDocument
        Dim pActiveView As IActiveView

        ' Mouse moves without a button press are ignored.
        If Not m_bIsMouseDown Then Exit Sub

        pMxDoc = m_pApp.Document
        pActiveView = pMxDoc.FocusMap
        If m_pFeedbackEnv Is Nothing Then
            m_pFeedbackEnv = New NewEnvelopeFeedback
            m_pFeedbackEnv.Display = pActiveView.ScreenDisplay
            ' The envelope starts at the anchor from mouse down before the first MoveTo. Starting
            ' it anywhere else would draw the rectangle from the wrong corner.
            m_pFeedbackEnv.Start(m_pPoint)
        End If

        m_pPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, y)
        m_pFeedbackEnv.MoveTo(m_pPoint)


        pMxDoc = Nothing
        pActiveView = Nothing
        Exit Sub
L0:
        MsgBox("An error has occured within the Zoom Out Tool." + vbCr + vbCr + "Error Details : " + Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error")

    End Sub

    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
        Dim pMxDoc As IMxDocument
        Dim pActiveView As IActiveView
        Dim pEnv As IEnvelope
        Dim pFeatSel As IFeatureSelection
        Dim pOutputArr As IArray
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeature As IRow
        Dim selSet As ISelectionSet
        Dim intButton As Integer
        Dim pointN As Double
        Dim pointN_1 As Double
        Dim intPtTypeN As Integer
        Dim ptType As String
        Dim newPtType As String
        Dim ptMsg As Object
        Dim booAllLocationRedefined As Boolean

        On Error GoTo L0

        ' Only the left button (1) acts. Other buttons return without touching the selection or
        ' the tool state.
        If Button = 1 Then
            pOutputArr = New ESRI.ArcGIS.esriSystem.Array
            pFeatSel = m_pEditLayer
            pMxDoc = m_pApp.Document
            pActiveView = pMxDoc.FocusMap
            If Shift = 0 Then
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
            End If
            ' The feedback envelope is only created in OnMouseMove. If it is Nothing here, the
            ' mouse did not move while pressed, so the release is handled as a single click rather
            ' than a rectangle.
            If Not m_pFeedbackEnv Is Nothing Then
                pEnv = m_pFeedbackEnv.Stop()
                ' Shift = 0 replaces the selection; any modifier value adds to it.
                If Shift = 0 Then
                    m_pSelEnv.CombinationMethod = esriSelectionResultEnum.esriSelectionResultNew
                    pMxDoc.FocusMap.SelectByShape(pEnv, m_pSelEnv, False)
                Else
                    m_pSelEnv.CombinationMethod = esriSelectionResultEnum.esriSelectionResultAdd
                    pMxDoc.FocusMap.SelectByShape(pEnv, m_pSelEnv, False)
                End If
                pActiveView.Refresh()
                sel_QueryGetOnlyOneFeatureLayerSelected(m_pApp, m_pEditLayer.Name)
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
            Else
                'if it is not the toolbar and it is not 'shift' key then deselect what is selected
                If Shift = 1 Then
                    'if it  is the toolbar's select features then just refresh the map view
                    pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
                Else
                    pFeatSel.Clear()
                End If

                'select close feature (shift key is down then  the given point is added to the selection)
                Dim bCloseFeature As Boolean
                If Shift = 1 Then
                    bCloseFeature = False
                Else
                    bCloseFeature = True
                End If
                ' The DEM cell size is used as both search distances around the clicked point. A
                ' click therefore picks points within about one grid cell, for example 30 map
                ' units on a 30 m DEM.
                pointN = frmMain.DefInstance.DemCellSize
                pointN_1 = pointN
                SelectByShape(m_pApp, m_pEditLayer, m_pPoint, pointN_1, pointN, bCloseFeature)
                pActiveView.Refresh()

                pFeatSel = m_pEditLayer
                'check if any feature was selected
                If pFeatSel.SelectionSet.Count = 0 Then
                    m_pFeedbackEnv = Nothing
                    m_bIsMouseDown = False
                    MsgBox("None is selected", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
                    Exit Sub
                End If
            End If
            'Need a refresh to see Selection Set
            pFeatSel.SelectionSet.Refresh()

            If Shift = 0 Then
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, m_pEditLayer, Nothing)
            End If
            ' The global gxe_btnIDClicked chooses what the tool does with the selection: redefine
            ' point types, or validate an outlet selection.
            If gxe_btnIDClicked = mxeBTN.mxeBTN_redefine Then
                selSet = pFeatSel.SelectionSet

                'Check the type of first selected point
                selSet.Search(Nothing, False, pFeatureCursor)
                pFeature = pFeatureCursor.NextFeature()
                If Marshal.IsComObject(pFeatureCursor) Then Marshal.ReleaseComObject(pFeatureCursor)
                ' The field index is looked up once on the first row and reused for every row of
                ' the selection below. This works because all rows come from the same monitoring
                ' point layer.
                intPtTypeN = pFeature.Fields.FindField("Type")
                ptType = pFeature.Value(intPtTypeN)
                If selSet.Count = 1 Then    'only one point is selected
                    ' L, O, T and M all count as subbasin outlets. Confirming turns the point into
                    ' W. The way back from an inlet gives T, so the original outlet letter is not
                    ' restored.
                    If ptType = "L" Or ptType = "O" Or ptType = "T" Or ptType = "M" Then  'Subbasin outlet
                        intButton = MsgBox("Switch to Inlet of discharging Watershed", MsgBoxStyle.OkCancel, "Redefine Subbasin Outlet")
                        If intButton = MsgBoxResult.Cancel Then
                            pActiveView.Refresh()    'Restore
                            m_pFeedbackEnv = Nothing
                            m_bIsMouseDown = False
                            pFeatSel.Clear()
                            Exit Sub
                        Else
                            newPtType = "W"
                        End If
                    ElseIf ptType = "P" Or ptType = "D" Or ptType = "S" Then
                        If ptType = "P" Or ptType = "D" Then
                            ptMsg = "Point source of discharge"
                        Else
                            ptMsg = "Permit Compliance System"
                        End If
                        MsgBox("Not possible to redefine this type of location", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, ptMsg)
                        pFeatSel.Clear()
                        pActiveView.Refresh()
                        m_pFeedbackEnv = Nothing
                        m_bIsMouseDown = False
                        Exit Sub
                    ElseIf ptType = "I" Or ptType = "W" Then 'Inlet of discharging watershed
                        intButton = MsgBox("Switch to Subbasin Outlet", MsgBoxStyle.OkCancel, "Inlet of discharging watershed")
                        If intButton = MsgBoxResult.Cancel Then
                            pActiveView.Refresh()    'Restore
                            m_pFeedbackEnv = Nothing
                            m_bIsMouseDown = False
                            pFeatSel.Clear()
                            Exit Sub
                        Else
                            newPtType = "T"
                        End If
                    End If
                ElseIf selSet.Count > 1 Then 'more than one point is selected; give user three options
                    ' With several points selected, the choice comes from the dialog through
                    ' gxe_redefineSelected. Any value other than Inlet or Outlet is treated as a
                    ' cancel.
                    dialogBoxSetting(mxeDlg.mxeDlg_redefine, "Redefine location", "Switch all the selected locations to:", mxeListBox.mxeListBox_selectSingle)
                    frmDialogBox.DefInstance.ShowDialog()
                    If gxe_redefineSelected = mxeRedefine.mxeRedefine_Inlet Then
                        newPtType = "W"
                    ElseIf gxe_redefineSelected = mxeRedefine.mxeRedefine_Outlet Then
                        newPtType = "T"
                    Else
                        pFeatSel.Clear()
                        m_pFeedbackEnv = Nothing
                        m_bIsMouseDown = False
                        frmMain.DefInstance.WindowState = FormWindowState.Normal
                        Exit Sub
                    End If
                Else    'No point selected
                    MsgBox("None is selected", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
                    pActiveView.Refresh()    'Restore
                    m_pFeedbackEnv = Nothing
                    m_bIsMouseDown = False
                    Exit Sub
                End If

                'Change all selected types of outlets (if the type is not P,D, or S) into newPtType (user's choice)
                booAllLocationRedefined = True
                ' This is a second pass over the whole selection. The first pass only read one row
                ' to pick the prompt, so mixed types in a multi-point selection are handled row by
                ' row here.
                selSet.Search(Nothing, False, pFeatureCursor)
                pFeature = pFeatureCursor.NextFeature()
                While Not pFeature Is Nothing
                    ptType = pFeature.Value(intPtTypeN)
                    ' Point sources (P, D) and Permit Compliance System points (S) are never
                    ' rewritten. The flag records that at least one was skipped, so the warning
                    ' appears once after the loop instead of once per row.
                    If ptType = "P" Or ptType = "D" Or ptType = "S" Then
                        booAllLocationRedefined = False
                    Else
                        ' Each row is written back on its own with Store. There is no bulk update,
                        ' so rows before a failing row keep their new type.
                        pFeature.Value(intPtTypeN) = newPtType
                        pFeature.Store()
                    End If
                    pFeature = pFeatureCursor.NextFeature()
                End While
                If Marshal.IsComObject(pFeatureCursor) Then Marshal.ReleaseComObject(pFeatureCursor)
                'Show warning message if at least one of the selected location was not redefined
                If Not booAllLocationRedefined Then
                    MsgBox("At least one of the selected location was not redefined" + vbCr + "Permit Compliance System or Point source of discharge", _
                    MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
                End If

                pFeatSel.Clear()
                'Set symbology layer
                Rend_CreateAndApplyUVRenderer(m_pApp, m_pEditLayer, "Type")
                Rend_ApplyLyrFile(m_pApp, m_pEditLayer, "Type", strSWATAppPath + "LayerFiles\MonitoringPoint.lyr")
                pMxDoc.UpdateContents()
            ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_select Then
                selSet = pFeatSel.SelectionSet
                selSet.Search(Nothing, False, pFeatureCursor)
                pFeature = pFeatureCursor.NextFeature()
                intPtTypeN = pFeature.Fields.FindField("Type")
                ptType = pFeature.Value(intPtTypeN)
                While Not pFeature Is Nothing
                    ptType = pFeature.Value(intPtTypeN)
                    If ptType = "P" Or ptType = "D" Or ptType = "I" Or ptType = "W" Then
                        MsgBox("At least one of the selected points is an inlet or point source. Please select again.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")
                        If Marshal.IsComObject(pFeatureCursor) Then Marshal.ReleaseComObject(pFeatureCursor)
                        pFeatSel.Clear()
                        pActiveView.Refresh()
                        Exit Sub
                    End If
                    pFeature = pFeatureCursor.NextFeature()
                End While
                If Marshal.IsComObject(pFeatureCursor) Then Marshal.ReleaseComObject(pFeatureCursor)
                ' The count covers every selected row, all of which passed the type check above.
                MsgBox(CStr(selSet.Count) & " outlets selected.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")
            End If
            pActiveView.Refresh()
            m_pFeedbackEnv = Nothing
            m_bIsMouseDown = False
        Else
            Exit Sub
        End If

        ' Without Shift the tool deactivates after one use and the main form is restored. Holding
        ' Shift keeps the tool active for further selections.
        If Shift = 0 Then
            DeactivateTool()
            frmMain.DefInstance.WindowState = FormWindowState.Normal
        End If
        Exit Sub
' Any error resets the drag state, clears the selection and deactivates the tool, so the next use
' starts clean.
L0:
        m_pFeedbackEnv = Nothing
        m_bIsMouseDown = False
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, m_pEditLayer, Nothing)
        pFeatSel.Clear()
        pActiveView.Refresh()

        DeactivateTool()
        MsgBox("Select point again", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
    End Sub


    Private Sub DeactivateTool()
        m_pApp.CurrentTool = Nothing
        m_pFeedbackEnv = Nothing
        m_bIsMouseDown = False
    End Sub

    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh

    End Sub
End Class

<ComClass("B8EAA515-F954-453F-85DC-6A8C56AFA6D4", "75E9B0F0-5682-4B38-A0C8-975A0D04FDC4", "559E1E8F-861C-49DC-90C5-F36CF526BE22"), _
 ProgId("SWAT_WD.ToolBar")> Partial Public Class ToolBar
    Implements ESRI.ArcGIS.SystemUI.IToolBarDef

    Public ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            IToolBarDef_Caption = COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            ' This must match the single position (0) handled in IToolBarDef_GetItemInfo.
            IToolBarDef_ItemCount = 1
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            IToolBarDef_Name = "Toolbar"
        End Get
    End Property

    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_WD.SWMenu"
                itemDef.Group = False
        End Select
    End Sub

End Class
