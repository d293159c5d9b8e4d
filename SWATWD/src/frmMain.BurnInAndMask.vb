' Sets up two inputs for watershed delineation on the main form: a burned-in stream raster and a
' mask raster, and also cleans up when the form closes. Both click handlers first remove land-use
' layers, delete feature class datasets when the stream definition is flagged dirty, and drop the
' layer they created before. They then reset the threshold, outlet and subbasin state and show
' frmDialogBox, reading the user's choice from shared globals such as gxe_dlgSelected,
' gx_pArryFLs, gx_pSelLayer and gxe_maskSelected once it closes. The chosen data is saved as a
' GRID in m_pGridWS under a name from ws_uniqueFilename, added as a layer, and its full source
' path is shown in a text box. On closing, the form releases its editor references and the current
' tool.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ADF
Imports Scripting
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geoprocessor
Imports System.Runtime.InteropServices

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Constants and Properties"
    '' raster data layer and raster reference to dem.
    '' dataset reference to dem
    '' path of Grid Directory
    '' SWWorkspace object to save file paths and access layers
    '' TOC Layer names

#End Region

#Region "UI Events"
    '' Create burned-in DEM raster data
    Private Sub cmdOpenBurnIn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenBurnIn.Click
        ' Any failure jumps to errHanler, which reports it and shows the main form again, so the
        ' form hidden on the next line is not left hidden.
        On Error GoTo errHanler
        Me.Hide()

        Dim strDataSourceName As String
        Dim pNewEnumVec As IArray
        Dim downloadEnv As IEnvelope
        Dim pNewLayer As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pNewEnumLayer As IArray
        Dim pSelectFC As IEnumGxObject
        Dim pGxObject As IGxObject
        Dim pGxDataset As IGxDataset
        Dim pRasProps As IRasterProps
        Dim pFLayers As IArray
        Dim pNewTable As ITable
        Dim pSaveAs As ISaveAs
        '' may need to do this for the output file
        Dim brn As IGeoDataset
        Dim newname As String
        ' The grid workspace path is captured once and passed to ws_uniqueFilename when the result
        ' is saved.
        Dim gt_rasterPath As String = m_pGridWS.PathName

        '' remove existing LU layers
        mSWMain.RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mAGUtil.mxeWSType.mxeWSTypeRaster), ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mAGUtil.mxeWSType.mxeWSTypeFGDB))

        ' The flag in gxdic is converted with CBool, so a stored "True" or a nonzero number
        ' triggers the delete.
        If CBool(gxdic.Item(mSWGlobal.mxePST.ePST_dirtyStrDef)) Then
            '' new/open documents, delete "Load into Access" datasets, non DEM datasets in file gdb
            m_pWS.deleteDSinAccess(SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass)
            m_pWS.deleteDSinFDS()
        End If
        '' Remove Layer
        If Not m_dsrl Is Nothing Then
            ' The earlier DigitStream layer is disconnected from its data, removed from the map
            ' and its COM wrapper released, so repeated clicks do not leave several burn-in layers
            ' in the map.
            Dim lyr As IDataLayer2 = m_dsrl
            lyr.Disconnect()
            m_pMap.DeleteLayer(m_dsrl)
            If System.Runtime.InteropServices.Marshal.IsComObject(m_dsrl) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_dsrl)
            m_dsrl = Nothing
        End If

        ' This is the default choice before the dialog opens; the RFV1 branch below runs only if
        ' the value has changed by the time it is read.
        gxe_burninSelected = mxeBurnIn.mxeBurnIn_DSN
        ' The first three steps stay enabled and the later delineation steps are turned off until
        ' they are redone.
        EnableProcedure(True, True, True, False, False, False, False, False, False, False, False)
        '' Set threshold area and stream definition
        txtThresholdArea.Text = "" : lblArea.Text = "Area:"
        '' Reset watershed Dictionary variables to default
        txtUserWs.Text = ""
        txtUserSt.Text = ""
        optStreamDef(0).Checked = True
        ' Stored values are reset so the saved threshold and outlet and subbasin counts match the
        ' cleared text boxes and labels.
        persistvar(gxdic, mxePST.ePST_txtThresholdArea, "")
        persistvar(gxdic, mxePST.ePST_ntmNumOutlets, 0)
        persistvar(gxdic, mxePST.ePST_ntmNumSubs, 0)
        lblOutlets.Text = "Number of Outlets: " : lblSubs.Text = "Number of Subbasins: "

        dialogBoxSetting(mxeDlg.mxeDlg_openDataset, "Burn In", "Select option", mxeListBox.mxeListBox_selectSingle)
        frmDialogBox.DefInstance.ShowDialog()
        ' A value of -1 means the dialog was cancelled, and the form is shown again with nothing
        ' changed after the reset above.
        If gxe_dlgSelected = -1 Then
            GoTo closeHandler
        End If

        ' pNewEnumVec collects every chosen stream layer as an ITable, and the whole array is
        ' handed to createBurnInStream.
        pNewEnumVec = New ESRI.ArcGIS.esriSystem.ArrayClass
        '' layer objects, file objests
        pFLayers = New ESRI.ArcGIS.esriSystem.ArrayClass
        pNewEnumLayer = New ESRI.ArcGIS.esriSystem.ArrayClass
        pNewEnumVec = New ESRI.ArcGIS.esriSystem.ArrayClass
        '' dataset objects
        pFLayers = New ESRI.ArcGIS.esriSystem.ArrayClass
        If gxe_loadDataSelected = mxeDataLoad.mxeDataLoad_disk Then
            ' Disk branch: each dataset the user selects has its feature class wrapped in a layer
            ' by cvs_fc2fl before it is added.
            pSelectFC = Dialogs_BrowseToSelectionset(m_pMap, mxeLyrType.mxeLyrTypeLine, "")
            If pSelectFC Is Nothing Then
                ''  "Selections cancelled"
                GoTo closeHandler
            End If
            pGxObject = pSelectFC.Next
            Do Until pGxObject Is Nothing
                pGxDataset = pGxObject
                pFC = pGxDataset.Dataset
                '' Check for FC in geodatabase
                pNewLayer = cvs_fc2fl(pFC)
                pNewTable = pNewLayer
                pNewEnumVec.Add(pNewTable)
                pGxObject = pSelectFC.Next
            Loop
        ElseIf gxe_loadDataSelected = mxeDataLoad.mxeDataLoad_TOC Then
            '' Check for reach file, version 1
            If gxe_burninSelected = mxeBurnIn.mxeBurnIn_RFV1 Then
                ' The layer is found by this exact name; -1 means no layer has it, and the user is
                ' told and the handler ends.
                Dim lid As Integer = lyr_findIndexByLayerName(m_pMap, "Reach File, V1")
                If lid <> -1 Then
                    '' Get reach file
                    pNewLayer = m_pMap.Layer(lid)
                    pNewTable = pNewLayer
                    pNewEnumVec.Add(pNewTable)
                Else
                    MsgBox("Reach File, V1 is Not found in TOC", MsgBoxStyle.Critical, "ArcSWAT")
                    GoTo closeHandler
                End If
            Else
                '' Get list of stream feature layers from TOC
                dialogBoxSetting(mxeDlg.mxeDlg_showFeatLyrs, "Burn In", "Select stream feature layer", mxeListBox.mxeListBox_selectMult)
                frmDialogBox.DefInstance.ShowDialog()
                ' The multi-select dialog leaves its result in gx_pArryFLs; Nothing is treated as
                ' no polyline layers being available.
                pFLayers = gx_pArryFLs
                If pFLayers Is Nothing Then
                    MsgBox("TOC does not contain Polyline shape featurelayers.", MsgBoxStyle.Exclamation, "ArcSWAT")
                    GoTo closeHandler
                Else
                    ' The array is emptied first so that only the layers picked in this dialog are
                    ' burned in.
                    pNewEnumVec.RemoveAll()
                    For i = 0 To pFLayers.Count - 1
                        pNewLayer = pFLayers.Element(i)
                        pNewTable = pNewLayer
                        pNewEnumVec.Add(pNewTable)
                    Next i
                End If
            End If
        End If

        pRasProps = m_sdemgds
        ' With a mask loaded and chkMask checked, the streams are limited to an extent built from
        ' the DEM and mask areas using the DEM's mean cell width; otherwise the full DEM extent is
        ' used. And evaluates both sides, so chkMask is read even when there is no mask.
        If Not frmMainForm.MaskRasterLayer Is Nothing And frmMainForm.chkMask.CheckState = CheckState.Checked Then
            ' We might want to limit the selected streams to the watershed
            downloadEnv = optimizeExtent(m_sdemrl.AreaOfInterest, m_maskrl.AreaOfInterest, pRasProps.MeanCellSize.X)
        Else
            downloadEnv = pRasProps.Extent
        End If
        ' Burn In Stream and update
        brn = mSWFlow.createBurnInStream(m_pApp, _
                                         mSWGlobal.gxe_burninSelected, _
                                         pNewEnumVec, _
                                         m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirShape), _
                                         m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirRGDB), _
                                         "DigitStream", _
                                         m_sdemgds, _
                                         downloadEnv)

        '' Save burn-in copy
        newname = ws_uniqueFilename(gt_rasterPath, "DigitStream", "")
        pSaveAs = brn
        ' brn is replaced by the dataset SaveAs returns, so the new layer points at the GRID copy
        ' in the grid workspace.
        brn = pSaveAs.SaveAs(newname, m_pGridWS, "GRID")
        ' m_dsrl keeps the layer so the next click can remove it first.
        m_dsrl = lyr_create(m_pApp, brn, "DigitStream", True, False)
        strDataSourceName = lyr_dataSource(m_dsrl, mAGUtil.mxeDTNameType.mxeDTNameTypeFullName)

        txtBurnIn.Text = strDataSourceName
        '' update the contents of the view.
        m_pMxDoc.ActiveView.Refresh()
        m_pMxDoc.UpdateContents()

        ' This records the mask step as the last one done; the stream definition options are
        ' enabled and the watershed and stream buttons disabled until delineation runs again.
        gxe_btnIDClicked = mxeBTN.mxeBTN_delinMask
        Me.optStreamDef(0).Enabled = True : Me.optStreamDef(1).Enabled = True
        Me.cmdOpenWs.Enabled = False
        Me.cmdOpenSt.Enabled = False
' Cancelled dialogs and a successful run both end here by showing the main form again.
closeHandler:
        frmMainForm.Show()
        Exit Sub
errHanler:
        ErrHandler(Err.Number, Err.Description, "WatershedDelineation", "cmdOpenBurnIn_in", gxerl)
        frmMainForm.Show()
    End Sub

    '' Choose mask to either open or create one
    Private Sub cmdOpenMask_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenMask.Click
        On Error GoTo errHanler
        Dim newMask As IGeoDataset
        Dim oldMask As IGeoDataset
        Dim pGxFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Dim pGxDailog As ESRI.ArcGIS.CatalogUI.IGxDialog
        Dim pSelectDs As IEnumGxObject
        Dim pGxObject As IGxObject
        Dim pPath, pName As String
        Dim lyr2 As IDataLayer2
        Dim fname As String
        Dim pSaveAs As ISaveAs
        Dim lyr As IRasterLayer
        Dim gt_rasterPath As String = m_pGridWS.PathName

        Dim sLayerName As String
        Dim pEnumLayer As IEnumLayer
        Dim masklayer As ILayer
        '' remove ext
        If txtMask.Text <> "" Then
            ' The text after the last backslash is taken as the layer name: for "C:\a\Mask1"
            ' (length 10) InStrRev gives 5, and Right takes 10 - 5 = 5 characters, "Mask1".
            ' Without a backslash InStrRev is 0 and the whole text is used.
            sLayerName = VB.Right(txtMask.Text, VB.Len(txtMask.Text) - InStrRev(txtMask.Text, "\"))
        End If

        '' remove existing LU layers
        RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mAGUtil.mxeWSType.mxeWSTypeRaster), ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mAGUtil.mxeWSType.mxeWSTypeFGDB))

        If CBool(gxdic.Item(mSWGlobal.mxePST.ePST_dirtyStrDef)) Then
            '' new/open documents, delete "Load into Access" datasets, non DEM datasets in file gdb
            m_pWS.deleteDSinAccess(SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass)
            m_pWS.deleteDSinFDS()
        End If

        '' Remove Layer
        If Not m_maskrl Is Nothing Then
            ' The earlier Mask layer is disconnected, removed and released, in the same way as the
            ' burn-in layer.
            lyr2 = m_maskrl
            lyr2.Disconnect()
            m_pMap.DeleteLayer(m_maskrl)
            If System.Runtime.InteropServices.Marshal.IsComObject(m_maskrl) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_maskrl)
            m_maskrl = Nothing
        End If

        ' Clearing this marks the watershed as not delineated, since a new mask invalidates the
        ' earlier result.
        bWshdDone = False
        '' Disable all delineate propegates
        EnableProcedure(True, True, True, False, False, False, False, False, False, False, False)
        '' Set threshold area and stream definition
        txtThresholdArea.Text = "" : lblArea.Text = "Area:"
        '' Reset watershed Dictionary variables to default
        txtUserWs.Text = ""
        txtUserSt.Text = ""
        optStreamDef(0).Checked = True
        persistvar(gxdic, mxePST.ePST_txtThresholdArea, "")
        persistvar(gxdic, mxePST.ePST_ntmNumOutlets, 0)
        persistvar(gxdic, mxePST.ePST_ntmNumSubs, 0)
        lblOutlets.Text = "Number of Outlets: " : lblSubs.Text = "Number of Subbasins: "

        ' Layers(Nothing, True) goes through every layer, including those inside group layers, and
        ' deletes each one whose name matches the old mask file.
        pEnumLayer = m_pMap.Layers(Nothing, True)
        pEnumLayer.Reset()
        masklayer = pEnumLayer.Next()
        '' remove mask layer
        Do Until masklayer Is Nothing
            If masklayer.Name = sLayerName Then
                m_pMap.DeleteLayer(masklayer)
            End If
            masklayer = pEnumLayer.Next()
        Loop

        frmMainForm.Hide()
        dialogBoxSetting(mxeDlg.mxeDlg_mask, "Mask", "Select Option", mxeListBox.mxeListBox_selectSingle)
        ' The dialog is shown modally with this form as owner; gxe_maskSelected holds the choice
        ' afterwards.
        VB6.ShowForm(frmDialogBox.DefInstance, VB6.FormShowConstants.Modal, Me)
        '' Use the selected Mask method
        If gxe_maskSelected = mxeMask.eDISK_mxeMask Then
            ' Disk branch: the catalog dialog lists only raster datasets, and the first selected
            ' item is opened from its parent path and name as a default raster.
            pGxDailog = New GxDialog
            pGxFilter = New GxFilterRasterDatasets
            pGxDailog.ObjectFilter = pGxFilter
            pGxDailog.DoModalOpen(frmMainForm.Handle.ToInt32, pSelectDs)
            If Not pSelectDs Is Nothing Then
                pGxObject = pSelectDs.Next()
            End If
            ' When nothing is selected, the form is shown and the handler returns before the
            ' button state and view refresh below.
            If (pGxObject Is Nothing) Then
                frmMainForm.Show()
                Exit Sub
            Else
                pPath = pGxObject.Parent.FullName()
                pName = pGxObject.Name
                oldMask = ras_openrds(pPath, pName, False).CreateDefaultRaster
            End If
            Cursor.Current = Cursors.WaitCursor
            '' save As
            fname = ws_uniqueFilename(gt_rasterPath, "Mask", "")

            ' The chosen raster is copied into the grid workspace as a GRID with a unique Mask
            ' name, so the layer uses that copy and not the source.
            pSaveAs = oldMask
            newMask = pSaveAs.SaveAs(fname, m_pGridWS, "GRID")

            m_maskrl = lyr_create(m_pApp, newMask, "Mask", True, False)
            Cursor.Current = Cursors.Default
            frmMainForm.txtMask.Text = lyr_dataSource(m_maskrl, mxeDTNameType.mxeDTNameTypeFullName)

            pGxDailog = Nothing
            pSelectDs = Nothing
            pGxFilter = Nothing
            frmMainForm.Show()
        ElseIf gxe_maskSelected = mxeMask.eMANUAL_mxeMask Then

            ' The manual option hands the work to frmMask; no mask layer or text is set here.
            Me.Hide()
            Call frmMask.DefInstance.init(m_pApp)
            frmMask.DefInstance.ShowDialog()
            '' VIEW
        ElseIf gxe_maskSelected = mxeMask.eVIEW_mxeMask Then

            dialogBoxSetting(mxeDlg.mxeDlg_showRasLyrs, "Mask", "Select Mask raster layer", mxeListBox.mxeListBox_selectSingle)
            frmDialogBox.DefInstance.ShowDialog()
            ' gx_pSelLayer is Nothing when no raster layer was chosen, and the mask stays unset.
            If Not gx_pSelLayer Is Nothing Then
                Cursor.Current = Cursors.WaitCursor
                lyr = gx_pSelLayer
                '' view as is
                newMask = lyr.Raster
                '' save As
                fname = ws_uniqueFilename(gt_rasterPath, "Mask", "")
                pSaveAs = newMask
                newMask = pSaveAs.SaveAs(fname, m_pGridWS, "GRID")
                m_maskrl = lyr_create(m_pApp, newMask, "Mask", True, False)
                ' Once the layer has been copied, the user's original layer is taken out of the
                ' map so only the Mask copy is left.
                m_pMap.DeleteLayer(gx_pSelLayer)
                Cursor.Current = Cursors.Default
                frmMainForm.txtMask.Text = lyr_dataSource(m_maskrl, mxeDTNameType.mxeDTNameTypeFullName)
            End If
            frmMainForm.Show()
        End If

        ' The remaining steps update button state and the view for every branch except an empty
        ' disk selection.
        gxe_btnIDClicked = mxeBTN.mxeBTN_delinMask

        '' update the contents of the view.
        m_pActView.Refresh()
        m_pMxDoc.UpdateContents()

        Me.optStreamDef(0).Enabled = True : Me.optStreamDef(1).Enabled = True
        Me.cmdOpenWs.Enabled = False
        Me.cmdOpenSt.Enabled = False

        ' oldMask is only set in the disk branch; both COM wrappers are released here because
        ' m_maskrl now holds the saved data.
        If Not oldMask Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(oldMask) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oldMask)
            oldMask = Nothing
        End If
        If Not newMask Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(newMask) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(newMask)
            newMask = Nothing
        End If
        Exit Sub
errHanler:
        ErrHandler(Err.Number, Err.Description, "WatershedDelineation", "cmdOpenMask", gxerl)
        frmMainForm.Show()
    End Sub

#End Region

#Region "Controls of subform frmMain1"
    ''' <summary>
    ''' Clears the six feature layer fields so the form no longer holds references to their data.
    ''' </summary>
    Public Sub MakeAllfeaturesNothing()
        '' Break their references to the data
        m_pWSDFL = Nothing
        m_pHJFL = Nothing
        m_pHEFL = Nothing
        m_pBSNFL = Nothing
        m_pILFL = Nothing
        m_pMPFL = Nothing
    End Sub

    '' The form closing
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' An error while releasing is only shown as a message, so the form still closes and the
        ' flag below is still cleared.
        Try
            If Not m_pEditor Is Nothing Then
                ' The editor's COM wrapper is released before the field is cleared, while
                ' m_pCEditor is only set to Nothing.
                If System.Runtime.InteropServices.Marshal.IsComObject(m_pEditor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_pEditor)
                m_pEditor = Nothing
            End If

            If Not m_pCEditor Is Nothing Then
                m_pCEditor = Nothing
            End If

            '' Release the current tool.
            m_pApp.CurrentTool = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try
        ' A collection is forced after the references are dropped so the released COM objects can
        ' be finalized right away.
        GC.Collect()
        ' Clearing this flag marks the watershed form as no longer open.
        bolWshdFormOpen = False
    End Sub


#End Region

End Class
