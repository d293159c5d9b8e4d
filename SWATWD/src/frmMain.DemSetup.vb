' Loads a DEM for a new watershed setup, either from a raster file on disk or from a raster layer
' already in the map, copies it into the project's grid workspace as a GRID dataset and adds the
' copy as the "SourceDEM" layer. Before loading, it clears any earlier delineation, land use and
' watershed layers, resets the related form fields and persisted values, and keeps the main form
' hidden while the selection dialogs are open. After GetDEMParams accepts the DEM, it makes sure
' the hydrology feature dataset exists, applies a stretch renderer, enables the next processing
' steps and persists the DEM path. The other handlers open the map-info form and clear the mask
' path when its checkbox is unchecked.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Subroutine Name: cmdOpenDem_Click
    'Call: frmmain.Click
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdOpenDem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenDem.Click
        ' Any runtime error jumps to the handler at the end, which reports the error and shows the
        ' main form again, so a failure never leaves the form hidden.
        On Error GoTo ErrHandler
        Dim gridwspn As String
        ' The grid workspace path is read once here and is used to build a unique output name in
        ' both load branches.
        gridwspn = m_pGridWS.PathName

        ' A set stream-definition dirty flag means a delineation already exists, so the user must
        ' confirm before its geodatabase contents are deleted; Cancel returns with nothing
        ' changed.
        If gxdic.Item(mxePST.ePST_dirtyStrDef) Then
            Dim msgPrompt = MsgBox("If you proceed, the previous watershed delineation will be removed." & vbCrLf & "Continue?", MsgBoxStyle.OkCancel, "ArcSWAT")
            Select Case msgPrompt
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
            ' Feature classes are deleted first, then the feature dataset that held them.
            Call m_pWS.deleteDSinAccess(SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
            'remove the previous feature dataset
            Call m_pWS.deleteDSinFDS()
            'remove SWAT layers, files except for dem and its project
            Call m_pMap.DeleteLayer(m_sdemrl)
            Call deleteLabelFeatures(m_pApp)
            Call RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mxeWSType.mxeWSTypeRaster), ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mxeWSType.mxeWSTypeFGDB))
            frmMainForm.cmdFlowDirAndAcc.Enabled = False
            ' Resets the procedure controls so that only the first flag is enabled.
            Call EnableProcedure(True, False, False, False, False, False, False, False, False, False, False)

            ' Both dirty flags are cleared so that later steps start from a clean state for the
            ' new DEM.
            Call persistvar(gxdic, mxePST.ePST_dirtyFlowDirAcc, False)
            Call persistvar(gxdic, mxePST.ePST_dirtyStrDef, False)
        Else
            ' With no delineation but a DEM loaded earlier, the old layer is removed and
            ' disconnected, and the COM objects behind m_sdemrl and m_sdemgds are released before
            ' the fields are cleared.
            If gxdic.Item(mxePST.ePST_txtDemPath) <> "" Then
                m_pMap.DeleteLayer(m_sdemrl)
                Dim dataLayer As IDataLayer2
                dataLayer = m_sdemrl
                dataLayer.Disconnect()
                If System.Runtime.InteropServices.Marshal.IsComObject(m_sdemrl) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_sdemrl)
                m_sdemrl = Nothing
                If System.Runtime.InteropServices.Marshal.IsComObject(m_sdemgds) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_sdemgds)
                m_sdemgds = Nothing

                frmMainForm.cmdFlowDirAndAcc.Enabled = False
                Call EnableProcedure(True, False, False, False, False, False, False, False, False, False, False)

                Call persistvar(gxdic, mxePST.ePST_dirtyFlowDirAcc, False)
                Call persistvar(gxdic, mxePST.ePST_dirtyStrDef, False)
            End If
        End If
        ' This runs on both paths: watershed layers are removed and bWshdDone is reset, whatever
        ' the dirty state was.
        Call RemoveWshdLayers()
        bWshdDone = False

        ' In the dirty branch this is a second call to RemoveLuLayers, made with the same
        ' workspaces.
        Call RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mxeWSType.mxeWSTypeRaster), ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mxeWSType.mxeWSTypeFGDB))
        Me.txtMask.Text = ""
        chkMask.CheckState = System.Windows.Forms.CheckState.Unchecked

        Me.txtBurnIn.Text = ""
        chkBurnIn.CheckState = System.Windows.Forms.CheckState.Unchecked

        Me.txtThresholdArea.Text = ""
        Me.lblArea.Text = "Area:"
        Me.txtUserWs.Text = ""
        Me.txtUserSt.Text = ""
        Me.optStreamDef(0).Checked = True

        ' The persisted mask path, threshold and outlet and subbasin counts are reset so they
        ' match the controls just cleared.
        Call persistvar(gxdic, mxePST.ePST_txtMaskPath, "")
        Call persistvar(gxdic, mxePST.ePST_txtThresholdArea, "")
        Call persistvar(gxdic, mxePST.ePST_ntmNumOutlets, 0)
        Call persistvar(gxdic, mxePST.ePST_ntmNumSubs, 0)

        lblOutlets.Text = "Number of Outlets: "
        lblSubs.Text = "Number of Subbasins: "

        ' The form stays hidden while dialogs are shown, and every exit path below shows it again.
        Call frmMainForm.Hide()

        ' The shared dialog reads which button opened it, and its choice comes back in
        ' gxe_loadDataSelected: disk, table of contents, or anything else, which is treated as a
        ' cancel.
        gxe_btnIDClicked = mxeBTN.mxeBTN_openDem
        Call dialogBoxSetting(mxeDlg.mxeDlg_openDataset, "Open DEM", "Select Option", mxeListBox.mxeListBox_selectSingle)
        ' Shown modally, so gxe_loadDataSelected is set before the next line reads it.
        Call VB6.ShowForm(frmDialogBox.DefInstance, 1, Me)
        If gxe_loadDataSelected = mxeDataLoad.mxeDataLoad_disk Then
            Dim myGxdialog As IGxDialog
            Dim myEnumGx As IEnumGxObject
            Dim gxDiskFilter As IGxObjectFilter
            Dim gxfilename As IGxObject
            myGxdialog = New GxDialog
            gxDiskFilter = New GxFilterRasterDatasets
            myGxdialog.ObjectFilter = gxDiskFilter

            ' If the user cancels the dialog, myEnumGx holds no object, gxfilename stays Nothing,
            ' and the sub returns with the form shown.
            Call myGxdialog.DoModalOpen(frmMainForm.Handle.ToInt32, myEnumGx)

            If Not myEnumGx Is Nothing Then gxfilename = myEnumGx.Next

            If gxfilename Is Nothing Then
                cmdFlowDirAndAcc.Enabled = False
                Call frmMainForm.Show()
                Exit Sub
            End If

            Dim dirstr As String
            Dim demfile As String
            Dim OutDatasetName As String
            Dim demgds As IGeoDataset
            Dim pdemrds As IRasterDataset

            ' The parent's full name gives the containing folder or workspace, and Name gives the
            ' dataset inside it, which is the pair ras_openrds takes.
            dirstr = gxfilename.Parent.FullName
            demfile = gxfilename.Name

            pdemrds = ras_openrds(dirstr, demfile, False)
            demgds = pdemrds.CreateDefaultRaster
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' ws_uniqueFilename derives a name from "SourceDem" that is not already taken. Because
            ' GRID datasets are folders, any folder left at that path is deleted first. The path
            ' is a plain concatenation, so PathName must end with a separator for the check to
            ' match.
            OutDatasetName = "SourceDem"
            OutDatasetName = ws_uniqueFilename(gridwspn, OutDatasetName, "")
            If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & OutDatasetName) Then
                Call My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & OutDatasetName, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            Dim pSaveAs As ISaveAs
            pSaveAs = demgds
            ' SaveAs returns the new copy, so from here m_sdemgds refers to the project's GRID
            ' copy and not to the source raster.
            m_sdemgds = pSaveAs.SaveAs(OutDatasetName, m_pGridWS, "GRID")

            m_sdemrl = lyr_create(m_pApp, m_sdemgds, "SourceDEM", True, False)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            ' On rejection the new layer is removed and the map's spatial reference is cleared, so
            ' the map does not keep the rejected DEM's coordinate system; the form comes back for
            ' another DEM.
            If Not GetDEMParams(m_sdemrl) Then
                m_pMxDoc.FocusMap.DeleteLayer(m_sdemrl)
                m_pMxDoc.FocusMap.SpatialReference = Nothing
                Call frmMainForm.Show()
                Exit Sub
            End If
            txtDemPath.Text = lyr_dataSource(m_sdemrl, mxeDTNameType.mxeDTNameTypeFullName)
            ' Only the disk branch calls GetRasterEnvExtent for the new layer.
            Call GetRasterEnvExtent(m_sdemrl)

            frmMapInfo.DefInstance.Close()

        ElseIf gxe_loadDataSelected = mxeDataLoad.mxeDataLoad_TOC Then
            ' The dialog lists the map's raster layers and returns the pick in gx_pSelLayer, which
            ' is Nothing if none was chosen.
            Call dialogBoxSetting(mxeDlg.mxeDlg_showRasLyrs, "DEM", "Select DEM layer", mxeListBox.mxeListBox_selectSingle)
            Call frmDialogBox.DefInstance.ShowDialog()
            If Not gx_pSelLayer Is Nothing Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Dim layer As IRasterLayer
                Dim pSaveAs As ISaveAs
                Dim OutDatasetName As String
                layer = gx_pSelLayer
                ' The layer's raster is copied into the grid workspace the same way as in the disk
                ' branch, and the original layer is then removed from the map so only SourceDEM
                ' remains.
                m_sdemgds = layer.Raster
                OutDatasetName = "SourceDem"
                OutDatasetName = ws_uniqueFilename(gridwspn, OutDatasetName, "")
                If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & OutDatasetName) Then
                    Call My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & OutDatasetName, FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
                pSaveAs = m_sdemgds
                m_sdemgds = pSaveAs.SaveAs(OutDatasetName, m_pGridWS, "GRID")
                m_sdemrl = lyr_create(m_pApp, m_sdemgds, "SourceDEM", True, False)
                Call m_pMap.DeleteLayer(gx_pSelLayer)
                layer = Nothing

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                txtDemPath.Text = lyr_dataSource(m_sdemrl, mxeDTNameType.mxeDTNameTypeFullName)

                frmMapInfo.DefInstance.Close()
            Else
                cmdMapInfo.Enabled = False
                Call frmMainForm.Show()
                Exit Sub
            End If
            ' Here GetDEMParams runs after the path is already shown. A rejection undoes the layer
            ' and the spatial reference, as in the disk branch.
            If Not GetDEMParams(m_sdemrl) Then
                m_pMxDoc.FocusMap.DeleteLayer(m_sdemrl)
                m_pMxDoc.FocusMap.SpatialReference = Nothing
                Call frmMainForm.Show()
                Exit Sub
            End If
        Else
            ' Any other dialog result counts as a cancel.
            Call frmMainForm.Show()
            Exit Sub
        End If

        m_pMxDoc.ActiveView.Refresh()
        m_pMxDoc.UpdateContents()

        ' The text "Open DEM Grid" is taken to mean that no DEM is loaded, so map info stays
        ' disabled.
        If txtDemPath.Text = "Open DEM Grid" Then
            cmdMapInfo.Enabled = False
            Call frmMainForm.Show()
            Exit Sub
        Else
            cmdMapInfo.Enabled = True
        End If

        ' The hydrology feature dataset is only set up when not yet held: it is opened if it
        ' already exists in the file geodatabase, and otherwise created with m_pSR.
        If m_pHydroFDS Is Nothing Then
            If m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_FDSN, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureDataset) Is Nothing Then
                m_pHydroFDS = m_pWS.createFeaturedataset(m_pSR)
            Else
                m_pHydroFDS = m_pWS.connect2gdb(SWWorkspace.mxeSWGDBType.mxeSWGDBTypeFeature).OpenFeatureDataset(m_pWS.dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_FDSN))
            End If
        End If

        Dim dmRR As IRasterRenderer
        ' The stretch renderer is built from the raster dataset behind the new SourceDEM layer.
        dmRR = StretchRenderer(cvs_rl2rds(m_sdemrl))
        m_sdemrl.Renderer = dmRR

        Me.optStreamDef(0).Enabled = True
        Me.optStreamDef(1).Enabled = True


        cmdOpenWs.Enabled = False
        cmdOpenSt.Enabled = False
        ' Enables the first three procedure flags; the user watershed and stream buttons stay
        ' disabled.
        Call EnableProcedure(True, True, True, False, False, False, False, False, False, False, False)

        ' The path is persisted only after every step above has succeeded. Cancel and error paths
        ' leave ePST_txtDemPath unchanged.
        Call persistvar(gxdic, mxePST.ePST_txtDemPath, txtDemPath.Text)

        Call frmMainForm.Show()
        Exit Sub
ErrHandler:
        ' Passes the error number, description, form name and routine name, with gxerl, to the
        ' shared ErrHandler routine.
        Call ErrHandler(Err.Number, Err.Description, "frmmain", "cmdOpenDem", gxerl)
        Call frmMainForm.Show()
    End Sub

    Private Sub chkMask_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMask.CheckStateChanged
        ' Unchecking clears the mask path, while checking leaves the text box as it is.
        If chkMask.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            txtMask.Text = ""
        End If
    End Sub

    Private Sub cmdMapInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMapInfo.Click
        On Error GoTo ErrHandler
        Call frmMainForm.Hide()
        ' init receives the application before the form is shown, so the form is set up each time
        ' it opens.
        Call frmMapInfo.DefInstance.init(m_pApp)
        Call frmMapInfo.DefInstance.Show()
        Exit Sub
ErrHandler:
        ' Errors here only show a message box, and the main form stays hidden.
        MsgBox(Err.Description, , "Error Number: " & CStr(Err.Number))
    End Sub

End Class
