' Drives the watershed-delineation form's link to ArcMap: reservoir buttons hide the form, get the
' ArcMap editor, start an edit session on the point layer m_pMPFL, switch to an edit tool by its
' UID, and hand the session to a new SWEditor set to add or delete. Option, check box and text box
' handlers keep the controls in step and store chosen paths in gxdic through persistvar.
' EnableProcedure maps one flag per workflow step onto the form's controls and treats the
' predefined-streams option differently. GetDEMParams first requires a projected coordinate system
' and only then reads cell size, units and grid size into form fields. RemoveWshdLayers deletes
' the layers the form holds from the map, plus any layer whose name starts with "LongestPath".
#Region "Imports"
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports stdole
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
#End Region

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    'ArcMap tool controllers

    Private Sub ActivateTool(ByRef value As String)
        Dim pCmdItem As ICommandItem
        Dim tmpUID As UID
        tmpUID = New UID
        ' Clears the current tool first, so the command item found below replaces whatever tool
        ' was active.
        mSWGlobal.m_pApp.CurrentTool = Nothing
        tmpUID.Value = value
        ' Looks up the command item for the UID in the document's command bars; that item becomes
        ' the current tool.
        pCmdItem = mSWGlobal.m_pApp.Document.CommandBars.Find(tmpUID, False, False)
        mSWGlobal.m_pApp.CurrentTool = pCmdItem
        pCmdItem = Nothing
        tmpUID = Nothing
    End Sub
    Private Sub DeactivateTool()
        mSWGlobal.m_pApp.CurrentTool = Nothing
    End Sub

    ''' <summary>
    ''' Starts a session for adding reservoir points; the form stays hidden while the user clicks on
    ''' the map.
    ''' </summary>
    Private Sub cmdResvAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResvAdd.Click
        Dim pHEFL As IFeatureLayer
        Dim pMPFL As IFeatureLayer
        Dim bStartEdit As Boolean
        Dim editSketch As IEditSketch
        Dim tmpUID As UID


        On Error GoTo ErrHandler
        MsgBox("Left click to add a reservoir ... right click to stop editing and save points.", MsgBoxStyle.Information, "ArcSWAT")
        ' Resets valResAdded and valResCnt so this session's tally of added reservoirs starts from
        ' zero.
        valResAdded.Initialize()
        valResCnt = 0
        mSWGlobal.frmMainForm.Hide()
        ' Records which button began the session; other handlers, such as
        ' optStreamDef_CheckedChanged, branch on gxe_btnIDClicked.
        gxe_btnIDClicked = mxeBTN.mxeBTN_AddResrv

        m_pEditor = Nothing
        tmpUID = New UIDClass
        pHEFL = m_pHEFL
        pMPFL = m_pMPFL
        m_pEditor = mAGUtil.Editor_GetEditor(mSWGlobal.m_pApp)

        ' Edits go to the point layer m_pMPFL. If the session cannot start, the handler exits here
        ' and skips the rest of the setup.
        bStartEdit = mAGUtil.Editor_StartEditing(pMPFL, esriGeometryType.esriGeometryPoint, m_pEditor, mSWGlobal.m_pApp)
        If bStartEdit = False Then
            Exit Sub
        End If

        ' The editor is cast to IEditSketch so the sketch geometry can be set to point, matching
        ' the layer.
        editSketch = m_pEditor
        mAGUtil.Editor_SetSketchLayer(m_pEditor, pMPFL)
        editSketch.GeometryType = esriGeometryType.esriGeometryPoint

        ' The PointFeatureTool UID picks the point creation tool, so each left click on the map
        ' makes a point.
        tmpUID.Value = "esriEditor.PointFeatureTool"

        mAGUtil.Editor_ExecuteTool(mSWGlobal.m_pApp, tmpUID)

        ' A fresh SWEditor wraps the running session. Its init property receives the editor, then
        ' App, EditLayer and EditType tell it which layer and which kind of edit it handles.
        m_pCEditor = New SWEditor
        m_pCEditor.init(mSWGlobal.m_pApp) = m_pEditor

        m_pCEditor.App = mSWGlobal.m_pApp
        m_pCEditor.EditLayer = pMPFL
        m_pCEditor.EditType = SWEditor.mxEDITTYPE.eADD_mxEDITTYPE

        ' Removal is enabled once a session that can create reservoir points exists; bolResAdded
        ' marks that one was started.
        cmdResvRemove.Enabled = True

        pMPFL = Nothing
        pHEFL = Nothing
        tmpUID = Nothing
        bolResAdded = True
        Exit Sub
' The form was hidden before the error, so it is shown again after the message.
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Add points")
        mSWGlobal.frmMainForm.Show()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Sets up a point session with the generic sketch tool, stops it without saving, then runs the
    ''' same setup a second time.
    ''' </summary>
    Private Sub cmdResvAdd_ClickOLD(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim pMPFL As IFeatureLayer
        Dim bStartEdit As Boolean
        Dim editSketch As IEditSketch
        Dim tmpUID As UID


        On Error GoTo ErrHandler
        Me.Hide()
        gxe_btnIDClicked = mxeBTN.mxeBTN_AddResrv


        m_pEditor = Nothing
        tmpUID = New UIDClass
        pMPFL = m_pMPFL
        m_pEditor = mAGUtil.Editor_GetEditor(mSWGlobal.m_pApp)

        bStartEdit = mAGUtil.Editor_StartEditing(pMPFL, esriGeometryType.esriGeometryPoint, m_pEditor, mSWGlobal.m_pApp)
        If bStartEdit = False Then
            Exit Sub
        End If
        editSketch = m_pEditor
        mAGUtil.Editor_SetSketchLayer(m_pEditor, pMPFL)
        editSketch.GeometryType = esriGeometryType.esriGeometryPoint

        tmpUID.Value = "esriEditor.SketchTool"

        mAGUtil.Editor_ExecuteTool(mSWGlobal.m_pApp, tmpUID)
        m_pCEditor = New SWEditor
        m_pCEditor.init(mSWGlobal.m_pApp) = m_pEditor

        m_pCEditor.App = mSWGlobal.m_pApp
        m_pCEditor.EditLayer = pMPFL
        m_pCEditor.EditType = SWEditor.mxEDITTYPE.eADD_mxEDITTYPE

        pMPFL = Nothing

        ' Closes the first session without saving before the identical setup below.
        bStartEdit = mAGUtil.Editor_StopEditing(mSWGlobal.m_pMap, False, False)
        m_pEditor = Nothing

        pMPFL = m_pMPFL
        m_pEditor = mAGUtil.Editor_GetEditor(mSWGlobal.m_pApp)
        bStartEdit = mAGUtil.Editor_StartEditing(pMPFL, esriGeometryType.esriGeometryPoint, m_pEditor, mSWGlobal.m_pApp)
        If bStartEdit = False Then
            Exit Sub
        End If
        editSketch = m_pEditor
        mAGUtil.Editor_SetSketchLayer(m_pEditor, pMPFL)
        editSketch.GeometryType = esriGeometryType.esriGeometryPoint

        tmpUID.Value = "esriEditor.SketchTool"

        mAGUtil.Editor_ExecuteTool(mSWGlobal.m_pApp, tmpUID)
        m_pCEditor = New SWEditor
        m_pCEditor.init(mSWGlobal.m_pApp) = m_pEditor

        m_pCEditor.App = mSWGlobal.m_pApp
        m_pCEditor.EditLayer = pMPFL
        m_pCEditor.EditType = SWEditor.mxEDITTYPE.eADD_mxEDITTYPE

        tmpUID = Nothing
        pMPFL = Nothing
        cmdResvRemove.Enabled = True


        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Starts a session for deleting reservoir points; the user picks points with the edit tool.
    ''' </summary>
    Private Sub cmdResvRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResvRemove.Click
        Dim pSFMPL As IFeatureSelection
        Dim bStartEdit As Boolean
        Dim tmpUID As UID


        On Error GoTo ErrHandler
        Me.Hide()
        MsgBox("Select reservoir(s) with cursor ... right click to stop editing and save.", MsgBoxStyle.Information, "ArcSWAT")
        gxe_btnIDClicked = mxeBTN.mxeBTN_remResrv

        tmpUID = New UIDClass
        m_pEditor = Nothing
        ' The layer is cast to IFeatureSelection so its selection can be cleared.
        pSFMPL = m_pMPFL
        ' The selection is cleared before the session starts and again after the tool is active,
        ' so deletions apply only to points picked afterwards.
        pSFMPL.Clear()

        m_pCEditor = New SWEditor

        m_pEditor = mAGUtil.Editor_GetEditor(mSWGlobal.m_pApp)
        bStartEdit = mAGUtil.Editor_StartEditing(m_pMPFL, esriGeometryType.esriGeometryPoint, m_pEditor, mSWGlobal.m_pApp)
        If bStartEdit = False Then
            Exit Sub
        End If
        tmpUID.Value = "esriEditor.EditTool"
        mAGUtil.Editor_ExecuteTool(mSWGlobal.m_pApp, tmpUID)
        pSFMPL.Clear()

        ' The editor is passed to the SWEditor only after the session has started. EditType is set
        ' to delete so the wrapper treats the picked points as removals.
        m_pCEditor.init(mSWGlobal.m_pApp) = m_pEditor

        m_pCEditor.EditLayer = m_pMPFL
        m_pCEditor.App = mSWGlobal.m_pApp
        m_pCEditor.EditType = SWEditor.mxEDITTYPE.eDELETE_mxEDITTYPE
        pSFMPL = Nothing
        tmpUID = Nothing
        bolResDeleted = True
        Exit Sub
' Reports the error and shows the form again, since it was hidden when the handler began.
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)
        Me.Show()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Calls the editor's StopEditing only when the session has edits; bSaveEdit chooses between
    ''' saving and discarding. With no edits the session is left as it is.
    ''' </summary>
    Public Sub StopEditing(ByRef bSaveEdit As Boolean)

        If m_pEditor.HasEdits = True Then
            m_pEditor.StopEditing(bSaveEdit)
        End If


    End Sub
    ''' <summary>
    ''' optStreamDef is a control array. Index 0 means streams are derived from the DEM, and index 1
    ''' means predefined watersheds and streams. Each branch unchecks the other option and enables
    ''' only its own group.
    ''' </summary>
    Private Sub optStreamDef_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optStreamDef.CheckedChanged
        If eventSender.Checked Then
            Dim Index As Short = optStreamDef.GetIndex(eventSender)
            optStreamDef(Index).Checked = True

            If Index = 0 Then
                grpDemBased.Enabled = True
                cmdFlowDirAndAcc.Enabled = True
                grpPreDef.Enabled = False
                txtThresholdArea.Enabled = True
                optStreamDef(1).Checked = False
                ' Switching to the DEM-based option clears the predefined watershed and stream
                ' paths, both in the text boxes and in gxdic.
                txtUserWs.Text = ""
                txtUserWs.Enabled = False
                cmdOpenWs.Enabled = False
                txtUserSt.Text = ""
                txtUserSt.Enabled = False
                cmdOpenSt.Enabled = False
                persistvar(gxdic, mxePST.ePST_txtUserWshds, "")
                persistvar(gxdic, mxePST.ePST_txtUsersStreams, "")
                ' cmdStream is re-enabled only if the last step run was flow direction and
                ' accumulation, the step stream definition depends on.
                If gxe_btnIDClicked = mxeBTN.mxeBTN_flowdirAcc Then
                    cmdStream.Enabled = True
                End If
                chkSkipLongPath.Enabled = True
                chkSkipLongPath.Checked = False
            Else
                grpDemBased.Enabled = False
                cmdFlowDirAndAcc.Enabled = False
                grpPreDef.Enabled = True
                txtThresholdArea.Enabled = False
                optStreamDef(0).Checked = False
                txtUserWs.Enabled = True
                cmdOpenWs.Enabled = True
                cmdStream.Enabled = False
                ' With predefined streams, chkSkipLongPath stays checked. The user may uncheck it
                ' only when m_bolLFP is True.
                If m_bolLFP = False Then
                    chkSkipLongPath.Enabled = False
                    chkSkipLongPath.Checked = True
                Else

                    chkSkipLongPath.Enabled = True
                    chkSkipLongPath.Checked = True
                End If

            End If
        End If
    End Sub
    Private Sub txtMask_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMask.TextChanged
        ' Empty text unchecks chkMask but writes nothing to gxdic, so an earlier mask path stays
        ' stored there.
        If txtMask.Text = "" Then
            frmMainForm.chkMask.CheckState = CheckState.Unchecked
        Else
            frmMainForm.chkMask.CheckState = CheckState.Checked
            persistvar(gxdic, mxePST.ePST_txtMaskPath, (txtMask.Text))
        End If

    End Sub
    ''' <summary>
    ''' Splits the typed path into directory and dataset name, and stores the default raster in
    ''' m_sdemgds when the dataset opens. The "Open DEM Grid" prompt text is skipped.
    ''' </summary>
    Private Sub txtDemPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDemPath.TextChanged
        Dim sTmpDir As String
        Dim sTmpDem As String
        Dim pFSO As Scripting.FileSystemObject
        On Error GoTo ErrHandler
        pFSO = New Scripting.FileSystemObject
        If Not IsNothing(txtDemPath.Text) And txtDemPath.Text <> "Open DEM Grid" Then
            sTmpDir = mAGUtil.ws_fileDir((txtDemPath.Text))
            sTmpDem = mAGUtil.ws_filename(txtDemPath.Text, False)
            If Not mAGUtil.ws_opendataset(sTmpDir, sTmpDem) Is Nothing Then
                Me.m_sdemgds = mAGUtil.ras_openrds(sTmpDir, sTmpDem, False).CreateDefaultRaster
            End If
        End If
        ' Any non-empty text enables cmdMapInfo, including the "Open DEM Grid" prompt.
        If txtDemPath.Text <> "" Then
            cmdMapInfo.Enabled = True
        End If

        Exit Sub
ErrHandler:
        ' Errors go to the shared handler with a module and procedure label instead of a message
        ' box.
        mErrorHandler.ErrHandler(Err.Number, Err.Description, "WatershedDelineation", "txtDemPath_Change", Nothing)

    End Sub
    ''' <summary>
    ''' Each flag enables one workflow step. For example, with option 1 checked, bAddPoint True and
    ''' bSubbasinParamCalc False, point source and cmdAdd are enabled, outlet, inlet, select and
    ''' delineate are disabled, and cmdCalSubbainParam is still enabled because it follows
    ''' bAddPoint.
    ''' </summary>
    Public Sub EnableProcedure(ByRef bOpenDEM As Boolean, ByRef bMapInfo As Boolean, ByRef bFlowDirAcc As Boolean, ByRef bStreamDef As Boolean, ByRef bAddPoint As Boolean, ByRef bEditPoint As Boolean, ByRef bSelect As Boolean, ByRef bWatershedDel As Boolean, ByRef bSubbasinParamCalc As Boolean, ByRef eAddResv As Boolean, ByRef eEditResv As Boolean)
        txtDemPath.Enabled = bOpenDEM
        cmdOpenDem.Enabled = bOpenDEM
        cmdMapInfo.Enabled = bMapInfo
        cmdOpenMask.Enabled = bMapInfo
        cmdOpenBurnIn.Enabled = bMapInfo
        chkMask.Enabled = bMapInfo
        chkBurnIn.Enabled = bMapInfo
        txtMask.Enabled = bMapInfo
        txtBurnIn.Enabled = bMapInfo
        optStreamDef(0).Enabled = bMapInfo
        optStreamDef(1).Enabled = bMapInfo
        cmdFlowDirAndAcc.Enabled = bFlowDirAcc
        ' The threshold box and the option groups depend on which stream option is checked, not
        ' only on the flags. A group is only ever enabled here, never disabled.
        If optStreamDef(0).Checked Then
            txtThresholdArea.Enabled = bStreamDef
            If bMapInfo Then
                grpDemBased.Enabled = True
            End If
        Else
            txtThresholdArea.Enabled = False
            If bMapInfo Then
                grpPreDef.Enabled = True
            End If
        End If

        cmdStream.Enabled = bStreamDef
        If optStreamDef(0).Checked Then
            cmdOpenTable.Enabled = bAddPoint
            txtAddByTable.Enabled = bAddPoint
            optOutlet.Enabled = bAddPoint
            optInlet.Enabled = bAddPoint
            optPntSource.Enabled = bAddPoint
            ' A True bAddPoint also selects outlet as the default point type, and a False value
            ' unchecks it.
            optOutlet.Checked = bAddPoint
            cmdAdd.Enabled = bAddPoint
            cmdRemove.Enabled = bEditPoint
            cmdRedefine.Enabled = bEditPoint
        Else
            cmdOpenTable.Enabled = False
            txtAddByTable.Enabled = False
            optOutlet.Enabled = False
            optInlet.Enabled = False
            optPntSource.Enabled = bAddPoint
            ' With predefined streams, point source is the only point type offered, and it is
            ' checked whenever points can be added.
            optPntSource.Checked = bAddPoint
            cmdAdd.Enabled = bAddPoint
            cmdRemove.Enabled = bEditPoint
            cmdRedefine.Enabled = False
        End If
        If optStreamDef(0).Checked Then
            cmdSelect.Enabled = bSelect
            cmdUndo.Enabled = bWatershedDel
            cmdDelineateWatershed.Enabled = bWatershedDel
        Else
            cmdSelect.Enabled = False
            cmdUndo.Enabled = False
            cmdDelineateWatershed.Enabled = False
        End If
        If optStreamDef(0).Checked Then
            cmdCalSubbainParam.Enabled = bSubbasinParamCalc
        Else
            If bAddPoint Then
                cmdCalSubbainParam.Enabled = True
            Else
                cmdCalSubbainParam.Enabled = False
            End If
        End If
        cmdResvAdd.Enabled = eAddResv
        cmdResvRemove.Enabled = eEditResv


    End Sub
    Public Function GetDEMParams(ByRef pDEMRL As IRasterLayer) As Boolean
        'This sub gets raster properties as module level variables
        If Me.GetSpatialReference(pDEMRL) = True Then
            Me.GetRasterProps(pDEMRL)
            GetDEMParams = True
            Exit Function
        Else
            GetDEMParams = False
            Exit Function
        End If
    End Function
    Public Sub GetRasterProps(ByRef pRL As IRasterLayer)

        ' Keeps the layer's area of interest as the form's envelope.
        m_pEnv = pRL.AreaOfInterest

        ' Example: a raw cell size of 100 with an XY factor of 0.3048 becomes 30.48, and the cell
        ' area becomes 30.48^2 / 10000 ≈ 0.0929.
        Me.m_dblCellsize = mAGUtil.ras_cellSize(pRL.Raster)
        Me.m_dblXYUnit = mAGUtil.unit_XYFactor(pRL)
        Me.m_dblZUnit = mAGUtil.unit_ZFactor(mSWGlobal.m_pApp, pRL.Raster)
        Me.m_lColCount = mAGUtil.ras_ColCount(pRL.Raster)
        Me.m_lRowCount = mAGUtil.ras_RowCount(pRL.Raster)

        'Update m_dblCellsize to appropriate unit projection
        m_dblCellsize *= Me.m_dblXYUnit
        'Get cell area in hectares, UplandArea = cellsize (sq. m.) * Number of subbasins / 10000 (sq. m. per ha.)
        m_dblCellArea = (m_dblCellsize ^ 2) / 10000


    End Sub
    Public Function GetSpatialReference(ByRef pRL As IRasterLayer) As Boolean
        On Error GoTo ErrHandler
        ' A Nothing reference and geographic or unknown systems each show a message and return
        ' False; a projected system is accepted.
        Me.m_pSR = mAGUtil.lyr_SpatRef(pRL)
        Dim pEnv As IEnvelope = pRL.AreaOfInterest
        If Me.m_pSR Is Nothing Then
            MsgBox("Dataset must have a projected coordinate system. The current coordinate system is undefined. Please define a projected coordinate system for your DEM dataset using ArcToolbox before proceeding.", MsgBoxStyle.Exclamation, "ArcSWAT")
            Return False
        ElseIf TypeOf Me.m_pSR Is IProjectedCoordinateSystem Then
            ' Sets the XY domain of the spatial reference to the extent of the DEM's area of
            ' interest before it is cached.
            m_pSR.SetDomain(pEnv.XMin, pEnv.XMax, pEnv.YMin, pEnv.YMax)
            Me.m_pPCS = Me.m_pSR
            ' Caches both the projected system and its underlying geographic system for later use
            ' by the form.
            Me.m_pGCS = Me.m_pPCS.GeographicCoordinateSystem
        ElseIf TypeOf m_pSR Is IGeographicCoordinateSystem Then
            MsgBox("Dataset must have a projected coordinate system. The current coordinate system is geographic. Please define a projected coordinate system for your DEM dataset using ArcToolbox before proceeding.", MsgBoxStyle.Exclamation, "ArcSWAT")
            Return False
        ElseIf TypeOf m_pSR Is IUnknownCoordinateSystem Then
            MsgBox("Dataset must have a projected coordinate system. The current coordinate system is unknown. Please define a projected coordinate system for your DEM dataset using ArcToolbox before proceeding.", MsgBoxStyle.Exclamation, "ArcSWAT")
            Return False
        End If
        Return True

' Reached only through On Error, because Return True above leaves before this label.
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)
        Return False
    End Function
    ''' <summary>
    ''' Makes point source exclusive of the inlet and outlet options by unchecking them itself.
    ''' </summary>
    Private Sub optPntSource_CheckedChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles optPntSource.CheckedChanged
        If eventSender.Checked Then
            optInlet.Checked = False
            optOutlet.Checked = False
            optPntSource.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Deletes each held layer that is set; the fields keep their references after the layers leave
    ''' the map.
    ''' </summary>
    Private Sub RemoveWshdLayers()

        Dim pEnumLayer As IEnumLayer

        If Not m_sdemrl Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_sdemrl)
        End If

        If Not m_maskrl Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_maskrl)
        End If

        If Not m_dsrl Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_dsrl)
        End If


        If Not m_tdemrl Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_tdemrl)
        End If

        If Not m_burndemrl Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_burndemrl)
        End If

        If Not m_farl Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_farl)
        End If

        If Not m_pWSDFL Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_pWSDFL)
        End If

        If Not m_pHJFL Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_pHJFL)
        End If

        If Not m_pHEFL Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_pHEFL)
        End If

        If Not m_pBSNFL Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_pBSNFL)
        End If

        If Not m_pMPFL Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_pMPFL)
        End If
        'Remove m_pMPSWATFL from the map 
        'This is a substitude for m_pMPFL when creating subbasins 

        If Not m_pMPSWATFL Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_pMPSWATFL)
        End If

        If Not m_pDSFL Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_pDSFL)
        End If

        If Not m_pMaskFL Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_pMaskFL)
        End If

        If Not m_pUDWSDFL Is Nothing Then
            mSWGlobal.m_pMap.DeleteLayer(m_pUDWSDFL)
        End If

        If mSWGlobal.m_pMap.LayerCount >= 1 Then
            ' Nothing as the filter with True enumerates every layer, including those nested in
            ' group layers.
            pEnumLayer = mSWGlobal.m_pMap.Layers(Nothing, True)
            pEnumLayer.Reset()
            Dim pLayer As ILayer
            pLayer = pEnumLayer.Next
            Do Until pLayer Is Nothing
                ' Any layer whose name starts with the 11 characters "LongestPath" is deleted,
                ' whichever step added it.
                If Strings.Left(pLayer.Name, 11) = "LongestPath" Then
                    Call mSWGlobal.m_pMap.DeleteLayer(pLayer)
                End If
                pLayer = pEnumLayer.Next
            Loop
        End If

    End Sub

    Private Sub chkBurnIn_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBurnIn.CheckStateChanged
        ' Clearing the text fires txtBurnIn_TextChanged, which leaves the check box unchecked and
        ' stores nothing.
        If chkBurnIn.CheckState = CheckState.Unchecked Then
            txtBurnIn.Text = ""
        End If
    End Sub

    Private Sub txtBurnIn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBurnIn.TextChanged
        ' Mirrors the mask box: empty text unchecks chkBurnIn, and any other text checks it and
        ' stores the path in gxdic.
        If txtBurnIn.Text = "" Then
            frmMainForm.chkBurnIn.CheckState = CheckState.Unchecked
        Else
            frmMainForm.chkBurnIn.CheckState = CheckState.Checked
            persistvar(gxdic, mxePST.ePST_txtBurnInPath, txtBurnIn.Text)
        End If
    End Sub

    ''' <summary>
    ''' Handles the Enter event of grpPreDef and does nothing.
    ''' </summary>
    Private Sub Frame7_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grpPreDef.Enter

    End Sub

End Class
