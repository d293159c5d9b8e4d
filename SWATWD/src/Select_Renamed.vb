' Provides an ArcMap tool that selects monitoring-point features, either by dragging a rectangle
' or by clicking a point. It then does one of two things to the selection, depending on a global
' button flag. It either rewrites each point's "Type" code between outlet and inlet values, or
' checks that every point may serve as an outlet. OnMouseDown stores the start point and a new
' selection environment. OnMouseMove starts a rubber-band envelope on the first movement only.
' OnMouseUp treats an existing envelope as a drag and otherwise does a radius search around the
' click. The handlers share the drag state in m_bIsMouseDown, m_pFeedbackEnv and m_pPoint.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display

<ComClass("056E5EA9-D58F-4627-9CAE-6FAF60377C59", "F2ABFCD5-3A3C-42EB-8796-48F76C4E10B7", "09285CF6-E66C-4FAF-9A04-2AFA436E02F0")> _
<ProgId("SWAT_WD.Select_Renamed")> Public Class Select_Renamed
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Implements ESRI.ArcGIS.SystemUI.ITool

    Const COMMAND_CAPTION As String = "Select Features"

#Region "Component Category Registration"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register the funtions in the ESRI Commands category.
        MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister the functions 
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    'member variables
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' Remains Nothing until the first mouse move after a press, so its presence tells OnMouseUp
    ''' whether the user dragged or only clicked.
    ''' </summary>
    Private m_pFeedbackEnv As INewEnvelopeFeedback
    ''' <summary>
    ''' Holds the map point of the press, then is overwritten by every move, so after a plain click
    ''' it is the centre of the radius search.
    ''' </summary>
    Private m_pPoint As IPoint
    ''' <summary>
    ''' Read from the main form on every press; its selection is cleared, read, and its rows edited
    ''' in OnMouseUp.
    ''' </summary>
    Private m_pEditLayer As IFeatureLayer
    ''' <summary>
    ''' Recreated on every press; OnMouseUp sets only CombinationMethod before selecting by
    ''' envelope.
    ''' </summary>
    Private m_pSelEnv As ISelectionEnvironment

    ''' <summary>
    ''' Drops the COM references held in the fields; the mouse-down flag is left as is.
    ''' </summary>
    Public Sub Class_Terminate_Renamed()
        m_pApp = Nothing
        m_pFeedbackEnv = Nothing
        m_pPoint = Nothing
        m_pEditLayer = Nothing 'IFeatureLayer
        m_pSelEnv = Nothing
    End Sub

    'required overridden properties of the ICommand interface
    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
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
        End Get
    End Property
    Public ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ICommand_Enabled = True
        End Get
    End Property
    Public ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    Public ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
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

        'does not do anything
    End Sub
    ''' <summary>
    ''' The hook is the host application; every mouse handler reaches the map document through
    ''' m_pApp, so this must run before any mouse event.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub
    'required overridden properties of the ITool interface
    Public ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            ' Builds the cursor from the third image in the main form's image list; GetHicon makes
            ' a new icon handle on every read.
            ITool_Cursor = CType(frmMainForm.ImageList1.Images(2), Bitmap).GetHicon().ToInt32()
        End Get
    End Property

    ''' <summary>
    ''' Returning True allows ArcMap to switch tools; DeactivateTool also clears the drag state so
    ''' an unfinished drag cannot affect the next use.
    ''' </summary>
    Private Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        'called when current tool is about to be replaced
        'do cleanup here if needed
        ITool_Deactivate = True
        DeactivateTool()
    End Function

    Private Function ITool_OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
    End Function

    Private Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
        'n/a
    End Sub

    Private Sub ITool_OnKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown
        'n/a
    End Sub

    Private Sub ITool_OnKeyUp(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
        'n/a
    End Sub
    ''' <summary>
    ''' Set on a left or any press and cleared on every completed release path; OnMouseMove draws
    ''' nothing while it is False.
    ''' </summary>
    Private m_bIsMouseDown As Boolean

    Private Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        Dim pMxDocument As IMxDocument
        Dim pActiveView As IActiveView
        pMxDocument = m_pApp.Document
        pActiveView = pMxDocument.FocusMap
        m_pSelEnv = New SelectionEnvironment

        m_pEditLayer = mSWGlobal.frmMainForm.MonitoringPoint

        ' Converts screen pixels to map coordinates; this point anchors the envelope if a drag
        ' follows.
        m_pPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)

        m_bIsMouseDown = True
        ' Clearing the feedback here means a press and release with no movement takes the
        ' point-search branch in OnMouseUp.
        m_pFeedbackEnv = Nothing

    End Sub

    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        On Error GoTo ErrorHandler
        Dim pMxDocument As IMxDocument
        Dim pActiveView As IActiveView

        If Not m_bIsMouseDown Then Exit Sub

        pMxDocument = m_pApp.Document
        pActiveView = pMxDocument.FocusMap

        ' The envelope is created lazily on the first move and anchored at the press point, so a
        ' click without movement never creates one.
        If m_pFeedbackEnv Is Nothing Then
            m_pFeedbackEnv = New NewEnvelopeFeedback
            m_pFeedbackEnv.Display = pActiveView.ScreenDisplay
            m_pFeedbackEnv.Start(m_pPoint)
        End If

        ' From here on m_pPoint tracks the cursor and no longer holds the press location.
        m_pPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
        m_pFeedbackEnv.MoveTo(m_pPoint)

        pMxDocument = Nothing
        pActiveView = Nothing
        Exit Sub
ErrorHandler:
        MsgBox("An error has occured within the Zoom Out Tool" & vbCr & vbCr & "Error Details : " & Err.Description, MsgBoxStyle.Exclamation, "Error")

    End Sub

    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
        On Error GoTo ErrorHandler
        Dim pResponse As Integer
        Dim cache_srchRadius As Double
        Dim srchRadius As Double

        Dim pFeatureSelection As IFeatureSelection
        Dim pFeatureCursor As IFeatureCursor
        Dim pEnvelope As IEnvelope
        Dim pSel1 As ISelectionSet
        Dim pRow As IRow
        Dim pActiveView As IActiveView
        Dim pMxDocument As IMxDocument
        Dim fldIndx_Type As Integer
        Dim outletTypeAtThisLocation As String

        Dim outletType As String
        Dim msgboxvar As Object = Nothing
        Dim valid_redefine As Boolean

        ' Only the left button (1) is handled; other buttons return without resetting the drag
        ' state.
        If Button = 1 Then
            Dim pSelSet As IArray
            pSelSet = New ESRI.ArcGIS.esriSystem.Array

            ' Implicit conversion under Option Strict Off; the edit layer must also implement
            ' IFeatureSelection or this raises and goes to ErrorHandler.
            pFeatureSelection = m_pEditLayer

            pMxDocument = m_pApp.Document
            pActiveView = pMxDocument.FocusMap

            ' Shift 0 means replace the selection; this partial refresh erases the old selection
            ' drawing first.
            If Shift = 0 Then
                pActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
            End If

            If Not m_pFeedbackEnv Is Nothing Then

                'If shift is zero then create new selection set
                'If shift is 1 then add to current selection set
                pEnvelope = m_pFeedbackEnv.Stop()

                ' Shift 0 starts a new map selection, any other Shift value adds to the current
                ' one; SelectByShape acts on the whole focus map, not just the edit layer.
                If Shift = 0 Then
                    m_pSelEnv.CombinationMethod = esriSelectionResultEnum.esriSelectionResultNew
                    pMxDocument.FocusMap.SelectByShape(pEnvelope, m_pSelEnv, False)
                Else
                    m_pSelEnv.CombinationMethod = esriSelectionResultEnum.esriSelectionResultAdd
                    pMxDocument.FocusMap.SelectByShape(pEnvelope, m_pSelEnv, False)
                End If


                pActiveView.Refresh()


                ' Called with the edit layer's name after the map-wide selection; every later step
                ' reads the selection only from m_pEditLayer.
                sel_QueryGetOnlyOneFeatureLayerSelected(m_pApp, m_pEditLayer.Name)

                pActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

            Else

                ' Click path: Shift 1 keeps the existing selection and only redraws, while any
                ' other Shift value clears the edit layer's selection first.
                If Shift = 1 Then
                    pActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

                Else
                    pFeatureSelection.Clear()

                End If

                ' The tolerance flag passed to SelectByShape is True for a plain click and False
                ' when Shift is 1.
                Dim chkAddMoreTolerance As Boolean
                If Shift = 1 Then
                    chkAddMoreTolerance = False
                Else
                    chkAddMoreTolerance = True
                End If


                ' The search radius is the DEM cell size, and both radius arguments start equal;
                ' for example, a cell size of 30 passes 30 for both.
                cache_srchRadius = mSWGlobal.frmMainForm.DemCellSize
                srchRadius = cache_srchRadius

                SelectByShape(m_pApp, m_pEditLayer, m_pPoint, srchRadius, cache_srchRadius, chkAddMoreTolerance)

                pActiveView.Refresh()
                pFeatureSelection = m_pEditLayer
                ' An empty result resets the drag state and disables Delineate and Undo. The tool
                ' stays active so the user can click again.
                If pFeatureSelection.SelectionSet.Count = 0 Then
                    m_pFeedbackEnv = Nothing
                    m_bIsMouseDown = False
                    MsgBox("None is selected", MsgBoxStyle.Exclamation, "ArcSWAT")

                    mSWGlobal.frmMainForm.cmdDelineateWatershed.Enabled = False
                    mSWGlobal.frmMainForm.cmdUndo.Enabled = False
                    Exit Sub
                End If
            End If
            ' Refreshes the selection set so the count and searches below see the newly selected
            ' rows.
            pFeatureSelection.SelectionSet.Refresh()

            If Shift = 0 Then
                pActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGeoSelection, m_pEditLayer, Nothing)
            End If

            ' The global button flag chooses the mode: redefine rewrites Type codes, select checks
            ' the selection before delineation.
            If gxe_btnIDClicked = mxeBTN.mxeBTN_redefine Then

                pSel1 = pFeatureSelection.SelectionSet

                ' Reads only the first row to find the Type field index and choose the prompt; an
                ' empty selection leaves pRow Nothing, and the field lookup then lands in
                ' ErrorHandler.
                pSel1.Search(Nothing, False, pFeatureCursor)
                pRow = pFeatureCursor.NextFeature
                If Marshal.IsComObject(pFeatureCursor) Then Marshal.ReleaseComObject(pFeatureCursor)

                fldIndx_Type = pRow.Fields.FindField("Type")

                outletTypeAtThisLocation = pRow.Value(fldIndx_Type)
                If pSel1.Count = 1 Then
                    If outletTypeAtThisLocation = "L" Or outletTypeAtThisLocation = "O" Or outletTypeAtThisLocation = "T" Or outletTypeAtThisLocation = "M" Then
                        pResponse = MsgBox("Switch to Inlet of discharging Watershed", MsgBoxStyle.OkCancel, "Redefine Subbasin Outlet")
                        If pResponse = MsgBoxResult.Cancel Then
                            pActiveView.Refresh()
                            m_pFeedbackEnv = Nothing
                            m_bIsMouseDown = False
                            pFeatureSelection.Clear()
                            Exit Sub
                        Else
                            outletType = "W"
                        End If

                    ElseIf outletTypeAtThisLocation = "P" Or outletTypeAtThisLocation = "D" Or outletTypeAtThisLocation = "S" Then

                        If outletTypeAtThisLocation = "P" Or outletTypeAtThisLocation = "D" Then
                            msgboxvar = "Point source of discharge"
                        Else
                            msgboxvar = "Permit Compliance System"
                        End If
                        ' The caption names the refused kind: P or D give the point-source
                        ' caption, S gives the permit-compliance caption.
                        MsgBox("Not possible to redefine this type of location", MsgBoxStyle.Critical, msgboxvar)
                        pFeatureSelection.Clear()
                        pActiveView.Refresh()
                        m_pFeedbackEnv = Nothing
                        m_bIsMouseDown = False
                        Exit Sub

                    ElseIf outletTypeAtThisLocation = "I" Or outletTypeAtThisLocation = "W" Then

                        pResponse = MsgBox("Switch to Subbasin Outlet", MsgBoxStyle.OkCancel, "Inlet of discharging watershed")
                        If pResponse = MsgBoxResult.Cancel Then
                            pActiveView.Refresh()
                            m_pFeedbackEnv = Nothing
                            m_bIsMouseDown = False
                            pFeatureSelection.Clear()
                            Exit Sub
                        Else
                            outletType = "T"
                        End If
                    End If

                ElseIf pSel1.Count > 1 Then
                    ' With several points, a modal dialog asks for the target; its choice is read
                    ' from gxe_redefineSelected after ShowDialog returns, and anything but inlet
                    ' or outlet cancels.
                    dialogBoxSetting(mxeDlg.mxeDlg_redefine, "Redefine location", "Switch all the selected locations to:", mxeListBox.mxeListBox_selectSingle)
                    frmDialogBox.DefInstance.ShowDialog()

                    If gxe_redefineSelected = mxeRedefine.mxeRedefine_Inlet Then
                        outletType = "W"
                    ElseIf gxe_redefineSelected = mxeRedefine.mxeRedefine_Outlet Then
                        outletType = "T"
                    Else
                        pFeatureSelection.Clear()
                        m_pFeedbackEnv = Nothing
                        m_bIsMouseDown = False
                        mSWGlobal.frmMainForm.WindowState = System.Windows.Forms.FormWindowState.Normal
                        Exit Sub
                    End If

                Else
                    MsgBox("None is selected", MsgBoxStyle.Exclamation, "ArcSWAT")
                    pActiveView.Refresh()
                    m_pFeedbackEnv = Nothing
                    m_bIsMouseDown = False
                    Exit Sub
                End If

                ' A second cursor walks every selected row and writes the chosen code. Rows coded
                ' P, D or S are skipped and clear valid_redefine. Store commits each row
                ' separately.
                valid_redefine = True
                pSel1.Search(Nothing, False, pFeatureCursor)
                pRow = pFeatureCursor.NextFeature

                While Not pRow Is Nothing

                    outletTypeAtThisLocation = pRow.Value(fldIndx_Type)
                    'no permitir mudanca nesse tipo de variavel:
                    '"P" = point source of discharge
                    '"S" = Permit compliance system
                    '"D" = DWC
                    If outletTypeAtThisLocation = "P" Or outletTypeAtThisLocation = "D" Or outletTypeAtThisLocation = "S" Then
                        valid_redefine = False
                    Else
                        pRow.Value(fldIndx_Type) = outletType
                        pRow.Store()
                    End If
                    pRow = pFeatureCursor.NextFeature
                End While
                If Marshal.IsComObject(pFeatureCursor) Then Marshal.ReleaseComObject(pFeatureCursor)

                If Not valid_redefine Then
                    MsgBox("At least one of the selected location was not redefined" & vbCr & "Permit Compliance System or Point source of discharge", MsgBoxStyle.Exclamation, "ArcSWAT")
                End If

                pFeatureSelection.Clear()


                ' Renders the layer again by Type so the changed codes show their symbols, then
                ' applies the layer file's symbology; UpdateContents redraws the table of
                ' contents.
                Rend_CreateAndApplyUVRenderer(m_pApp, m_pEditLayer, "Type")
                Rend_ApplyLyrFile(m_pApp, m_pEditLayer, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")
                pMxDocument.UpdateContents()

            ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_select Then

                pSel1 = pFeatureSelection.SelectionSet

                pSel1.Search(Nothing, False, pFeatureCursor)
                pRow = pFeatureCursor.NextFeature()

                fldIndx_Type = pRow.Fields.FindField("Type")

                outletTypeAtThisLocation = pRow.Value(fldIndx_Type)

                While Not pRow Is Nothing
                    outletTypeAtThisLocation = pRow.Value(fldIndx_Type)
                    If outletTypeAtThisLocation = "P" Or outletTypeAtThisLocation = "D" Or outletTypeAtThisLocation = "I" Or outletTypeAtThisLocation = "W" Then
                        '"P" = point source of discharge
                        '"D" = DWC
                        '"I" = Inlet to watershed
                        MsgBox("At least one of the selected points is an inlet or point source. Please select again.", MsgBoxStyle.Information, "ArcSWAT")
                        If Marshal.IsComObject(pFeatureCursor) Then Marshal.ReleaseComObject(pFeatureCursor)
                        pFeatureSelection.Clear()
                        pActiveView.Refresh()
                        Exit Sub
                    End If
                    pRow = pFeatureCursor.NextFeature
                End While
                If Marshal.IsComObject(pFeatureCursor) Then Marshal.ReleaseComObject(pFeatureCursor)
                ' Delineate and Undo are enabled only after every selected point passes the check.
                mSWGlobal.frmMainForm.cmdDelineateWatershed.Enabled = True
                mSWGlobal.frmMainForm.cmdUndo.Enabled = True
                MsgBox(CStr(pSel1.Count) + " outlets selected.", MsgBoxStyle.Information, "ArcSWAT")

            End If
            pActiveView.Refresh()
            m_pFeedbackEnv = Nothing
            m_bIsMouseDown = False
        Else
            Exit Sub
        End If
        ' A plain release ends the tool and restores the main form; a shift release keeps the tool
        ' active so more points can be added.
        If Shift = 0 Then
            DeactivateTool()
            mSWGlobal.frmMainForm.WindowState = System.Windows.Forms.FormWindowState.Normal
        End If
        Exit Sub
' Any runtime error ends here. It resets the drag state, clears and redraws the selection,
' deactivates the tool and disables Delineate and Undo.
ErrorHandler:
        m_pFeedbackEnv = Nothing
        m_bIsMouseDown = False

        pActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGeoSelection, m_pEditLayer, Nothing)
        pFeatureSelection.Clear()
        pActiveView.Refresh()
        DeactivateTool()
        MsgBox("Select point again", MsgBoxStyle.Exclamation, "ArcSWAT")
        mSWGlobal.frmMainForm.cmdDelineateWatershed.Enabled = False
        mSWGlobal.frmMainForm.cmdUndo.Enabled = False
    End Sub

    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
        'n/a
    End Sub

    ''' <summary>
    ''' Setting CurrentTool to Nothing makes ArcMap drop this tool; the drag state is cleared so a
    ''' later activation starts fresh.
    ''' </summary>
    Private Sub DeactivateTool()
        m_pApp.CurrentTool = Nothing
        m_pFeedbackEnv = Nothing
        m_bIsMouseDown = False
    End Sub
End Class
