' Handles two events of the main form: closing, which hides the form and cancels the close, and
' the flow direction/accumulation button, which builds the DEM rasters the later delineation steps
' use. The button handler first discards any earlier delineation when the persisted flow-dir/acc
' flag says one exists. It then derives a target DEM from the source DEM, optionally extracted by
' a mask and burned in through BurnDem. It fills that DEM, computes flow direction and integer
' flow accumulation, and saves each as a GRID in the grid workspace. Finally it derives a default
' stream threshold from the maximum accumulation and resets the persisted dirty flags, with
' results passed between steps through form fields and gxdic.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.Win32

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "variables declareation"

    'local process objects

#End Region

    ''' <summary>
    ''' Hides the help window and the form instead of letting it close, so the form instance and its
    ''' state stay available for reuse.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Cancel is a Short copied from the Boolean, relying on Option Strict Off conversions;
        ' True is stored as -1 and converts back to True at EventExitSub.
        Dim Cancel As Short = eventArgs.Cancel
        If Not helpwin Is Nothing Then
            helpwin.Hide()
            helpwin = Nothing
        End If

        Call GC.Collect() 'clean up the memory
        On Error GoTo ErrorHandler
        Me.Hide()
        ' Cancelling the close event is what keeps the form alive after Hide.
        Cancel = True

        GoTo EventExitSub
ErrorHandler:
        Call ErrHandler(Err.Number, Err.Description, "WatershedDelineation", _
        "From_QueryUnload", Nothing)
' Reached both normally and after ErrHandler; if an error occurs before Cancel = True, the
' original Cancel value is written back and the close proceeds.
EventExitSub:
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Builds target DEM, filled DEM, flow direction and flow accumulation rasters, then seeds the
    ''' threshold controls and resets the downstream dirty flags.
    ''' </summary>
    Private Sub cmdFlowDirAndAcc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFlowDirAndAcc.Click
        Dim pTempRD As ESRI.ArcGIS.Geodatabase.IRasterDataset
        Dim pTempGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pDatLyr As ESRI.ArcGIS.Carto.IDataLayer2

        Dim pEdr As ESRI.ArcGIS.Editor.IEditor
        Dim pMO As ESRI.ArcGIS.SpatialAnalyst.IMathOp
        Dim pRastWksp As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace = m_pGridWS
        ' Land-use layers are removed before any DEM products are rebuilt.
        Call RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWAT_WD.SWWorkspace.mxeSWDir.mxeSWDirGrid), mxeWSType.mxeWSTypeRaster), _
            ws_openWorkspace(m_pWS.wsn(SWAT_WD.SWWorkspace.mxeSWDir.mxeSWDirFGDB), mxeWSType.mxeWSTypeFGDB))
        Call ResetMasterProgress_NewReclass(m_wsnOutGDB)
        bWshdDone = False 'assume for now

        ' The flag is set True at the end of a successful run, so a second click lands here and
        ' must tear down the previous results before recomputing.
        If gxdic.Item(mxePST.ePST_dirtyFlowDirAcc) Then
            'the dem has been changed, delete all layers depending on it
            gxMsgRet = MsgBox("If you proceed, the previous watershed delineation will be removed." _
            & vbCrLf & "Continue?", MsgBoxStyle.OkCancel, "ArcSWAT")
            If gxMsgRet = MsgBoxResult.Cancel Then Exit Sub
            ' Feature classes in the file geodatabase and in its feature dataset are deleted
            ' first; the layers and rasters below are then disconnected and their COM references
            ' released.
            m_pWS.deleteDSinAccess(SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
            m_pWS.deleteDSinFDS()
            If Not m_farl Is Nothing Then
                pDatLyr = m_farl
                pDatLyr.Disconnect()
                If System.Runtime.InteropServices.Marshal.IsComObject(m_farl) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_farl)
                m_farl = Nothing
            End If
            If Not m_pFAgds Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(m_pFAgds) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_pFAgds)
                m_pFAgds = Nothing
            End If
            If Not m_pFDgds Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(m_pFDgds) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_pFDgds)
                m_pFDgds = Nothing
            End If
            If Not m_pFGgds Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(m_pFGgds) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_pFGgds)
                m_pFGgds = Nothing
            End If

            ' The target DEM layer and raster are released too, because they are rebuilt from the
            ' source DEM below.
            If Not m_tdemrl Is Nothing Then
                pDatLyr = m_tdemrl
                pDatLyr.Disconnect()
                If System.Runtime.InteropServices.Marshal.IsComObject(m_tdemrl) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_tdemrl)
                m_tdemrl = Nothing
            End If
            If Not m_tdemgds Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(m_tdemgds) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_tdemgds)
                m_tdemgds = Nothing
            End If

            'delete labelpoint featureclass
            Call deleteLabelFeatures(m_pApp)

            ' Stream definition must be redone after the DEM products are rebuilt.
            Call persistvar(gxdic, mxePST.ePST_dirtyStrDef, False) 'assume for now

            Call EnableProcedure(True, True, True, True, False, _
                                   False, _
                                   False, False, False, False, False)

            ' Clearing m_pHydroFDS makes the feature dataset be reopened or recreated further
            ' down.
            m_pClipDEMGDS = Nothing
            m_pHydroFDS = Nothing
        End If

        'set intersction enabling-state
        Call lyr_deleteInvalidLayer(m_pApp)
        Call persistvar(gxdic, mxePST.ePST_eventPointAdded, False)

        m_pActView.Refresh()

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' Eight steps, matching the eight onProcessing calls from "Checking mask" to "DEM grid
        ' processing finished".
        gxPrg = setupProgressor(m_pApp, 8)
        gxPauseTime = 0.001
        gxStep = 1
        m_pConvOp = setRAOperator(mxeSAOp.mxeSAOpCVS, m_pRAEnv, m_sdemgds, Nothing) 'setup RA operator 
        m_pEnv = m_sdemrl.AreaOfInterest
        '1=check masking dem subset
        If Not frmMask.DefInstance.GetEditor Is Nothing Then 'redefine mask 1
            ' An active edit session on the mask form is stopped with edits saved, and that form
            ' is closed so the mask cannot change during processing.
            MsgBox("frmmask will be terminated.", MsgBoxStyle.Exclamation, "ArcSWAT")
            pEdr = frmMask.DefInstance.GetEditor
            pEdr.StopEditing(True)
            pEdr = Nothing
            Call frmMask.DefInstance.Close()
        End If

        onProcessing(gxPrg, gxStep, "Checking mask ....", 0.0001)
        gxStep = gxStep + 1
        pMO = New ESRI.ArcGIS.SpatialAnalyst.RasterMathOpsClass
        ' A mask is used only when the box is checked and a path is present; the inner text check
        ' repeats this condition.
        If chkMask.CheckState = System.Windows.Forms.CheckState.Checked AndAlso txtMask.Text <> "" Then 'use mask to extract subarea and burn-in
            If txtMask.Text <> "" Then ' if mask has value 
                If Not m_maskrl Is Nothing Then 'check the mask layer for existing?
                    m_pExtrOp = setRAOperator(mxeSAOp.mxeSAOpExtr, m_pRAEnv, m_sdemgds, m_pTempWS)

                    'set environment different in this case ???
                    m_pRAEnv.SetExtent(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvIntersectionOf, optimizeExtent(m_sdemrl.AreaOfInterest, m_maskrl.AreaOfInterest, ras_cellSize(m_sdemgds)))
                    ' The extracted raster is negated twice, which returns the original values as
                    ' a new raster from the math operator.
                    m_tdemgds = pMO.Negate(pMO.Negate(m_pExtrOp.Raster(m_sdemrl.Raster, m_maskrl.Raster)))
                    m_tdemrl = lyr_create(m_pApp, m_tdemgds, "targetdem", False, False)
                Else
                    MsgBox("Mask layer does not exist with name of " _
                    & gxdic.Item(mxePST.ePST_txtMaskPath) & vbCrLf & ". It will be set again.", MsgBoxStyle.Exclamation, "ArcSWAT")
                    'set mask dem layer to be the main form layer
                    m_maskrl = lyr_findByName(m_pApp, ws_fileDir(gxdic.Item(mxePST.ePST_txtMaskPath)), ws_filename(gxdic.Item(mxePST.ePST_txtMaskPath), False), False)
                    ' When the mask layer is missing, the handler re-finds it from the persisted
                    ' path and exits, so the user must click again.
                    WindowState = System.Windows.Forms.FormWindowState.Normal
                    Exit Sub
                End If
            End If
            'set extent parameter here for flow accumulation
            m_pRAEnv.SetExtent(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvIntersectionOf, m_tdemrl.AreaOfInterest)

        Else 'not using mask
            ' Without a mask, the whole source DEM is converted to floating point to become the
            ' target DEM.
            m_tdemgds = pMO.Float(m_sdemrl.Raster)
            m_tdemrl = lyr_create(m_pApp, m_tdemgds, "targetdem", False, False) 'set the layer
        End If

        'burn-in process
        onProcessing(gxPrg, gxStep, "Checking burnin ....", 0.0001)
        gxStep = gxStep + 1
        ' Burn-in replaces both the target layer and its raster, so all later steps see the burned
        ' DEM.
        If chkBurnIn.CheckState = System.Windows.Forms.CheckState.Checked Then
            m_tdemrl = BurnDem(m_pApp, m_tdemgds, m_dsrl)
            m_tdemgds = m_tdemrl.Raster
        End If

        'setup hydrology operator
        If Not pTempRD Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(pTempRD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pTempRD)
            pTempRD = Nothing
        End If
        ' The hydrology operator is built on the final target DEM after mask and burn-in.
        m_pHydroOp = setRAOperator(mxeSAOp.mxeSAOpHydro, m_pRAEnv, m_tdemgds, Nothing)
        Dim sFileDir As String

        'check target dem
        If GetDEMParams(m_tdemrl) = False Then Exit Sub

        'setup flow direction
        If m_pHydroFDS Is Nothing Then
            ' Reuses the existing hydrology feature dataset in the file geodatabase if it opens,
            ' otherwise creates one with m_pSR.
            If m_pWS.opends(SWAT_WD.SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_FDSN, SWAT_WD.SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureDataset) Is Nothing Then
                m_pHydroFDS = m_pWS.createFeaturedataset(m_pSR)
            Else
                m_pHydroFDS = m_pWS.connect2gdb(SWWorkspace.mxeSWGDBType.mxeSWGDBTypeFeature).OpenFeatureDataset(m_pWS.dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_FDSN))
            End If
        End If

        ' File names are appended to PathName with no separator, so the path is expected to end
        ' with one.
        sFileDir = m_pGridWS.PathName

        'processing flow direction
        onProcessing(gxPrg, gxStep, "Filling dem ....", 0.0001)
        gxStep = gxStep + 1 'refill the DEM
        m_pFGgds = m_pHydroOp.Fill(m_tdemgds) 'refile the DEM

        Dim strFileName As String
        strFileName = "FillDem"
        strFileName = ws_uniqueFilename(sFileDir, strFileName, "")
        ' A GRID is stored as a directory, so any directory with the chosen name is deleted before
        ' SaveAs writes there.
        If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & strFileName) Then
            My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & strFileName, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        m_pFGgds = CType(m_pFGgds, ESRI.ArcGIS.Geodatabase.ISaveAs).SaveAs(strFileName, m_pGridWS, "GRID")

        onProcessing(gxPrg, gxStep, "Calculating flow direction ....", 0.0001)
        gxStep = gxStep + 1
        ' Flow direction is computed from the saved filled DEM, not from the unfilled target DEM.
        pTempGDS = m_pHydroOp.FlowDirection(m_pFGgds, False, True)

        strFileName = "FlowDir"
        strFileName = ws_uniqueFilename(sFileDir, strFileName, "")
        If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & strFileName) Then
            My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & strFileName, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        pTempGDS = CType(pTempGDS, ESRI.ArcGIS.Geodatabase.ISaveAs).SaveAs(strFileName, m_pGridWS, "GRID")
        ' Reopening the saved dataset makes later steps read the persisted GRID instead of the
        ' in-memory result.
        m_pFDgds = pRastWksp.OpenRasterDataset(strFileName).CreateDefaultRaster

        'processing flow acc
        onProcessing(gxPrg, gxStep, "Calculating flow accumulation ....", 0.0001)
        gxStep = gxStep + 1
        ' Accumulation is truncated to integer before saving.
        pTempGDS = pMO.Int(m_pHydroOp.FlowAccumulation(m_pFDgds))

        strFileName = "FlowAcc"
        strFileName = ws_uniqueFilename(sFileDir, strFileName, "")
        If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & strFileName) Then
            My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & strFileName, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        pTempGDS = CType(pTempGDS, ESRI.ArcGIS.Geodatabase.ISaveAs).SaveAs(strFileName, m_pGridWS, "GRID")
        m_pFAgds = pRastWksp.OpenRasterDataset(strFileName).CreateDefaultRaster


        'open flow accumulation raster?
        m_farl = lyr_create(m_pApp, m_pFAgds, "fac", False, False)
        ' The statistics' Maximum is the largest accumulation count, which is taken as the
        ' outlet's cell count.
        Dim pRasSta As ESRI.ArcGIS.DataSourcesRaster.IRasterStatistics = ras_Statistics(m_pFAgds)

        'setup threshold

        onProcessing(gxPrg, gxStep, "Setting up threshold value ....", 0.0001)
        gxStep = gxStep + 1
        ' Total area is cell area times max count; for example 1,000,000 cells at 900 per cell
        ' gives 900,000,000.
        Call persistvar(gxdic, mxePST.ePST_propTotalAccArea, m_dblCellArea * pRasSta.Maximum)

        onProcessing(gxPrg, gxStep, "Saving dem ....", 0.0001)
        'save target dem
        strFileName = "TargetDEM"
        strFileName = ws_uniqueFilename(sFileDir, strFileName, "")
        If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & strFileName) Then
            My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & strFileName, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        ' The target DEM is saved and reopened so the "TargetDEM" layer points at the persisted
        ' GRID.
        m_tdemgds = CType(m_tdemgds, ESRI.ArcGIS.Geodatabase.ISaveAs).SaveAs(strFileName, m_pGridWS, "GRID")
        m_tdemgds = pRastWksp.OpenRasterDataset(strFileName).CreateDefaultRaster
        m_tdemrl = lyr_create(m_pApp, m_tdemgds, "TargetDEM", False, False)

        gxStep = gxStep + 1
        'changed some persistent variables' value
        'have generated thre target dem layer
        Call EnableProcedure(True, True, True, True, False, False, False, False, False, False, False)

        ' The default threshold is 2% of the total area, and the cell count is that area divided
        ' by cell area; 900,000,000 gives 18,000,000 and 20,000 cells.
        txtThresholdArea.Text = CDbl(gxdic.Item(mxePST.ePST_propTotalAccArea)) * 0.02
        lblThresholdCellNum.Text = CInt(CSng(txtThresholdArea.Text) / m_dblCellArea)
        'the m_lngThreshold is updated in either the cmdFlowDirAndAcc_Click or txtArea_TextChanged events
        'depending on which was activated first
        Call persistvar(gxdic, mxePST.ePST_txtThresholdArea, txtThresholdArea.Text)


        m_lngThreshold = CInt(lblThresholdCellNum.Text)
        ' The allowed range is 0.5% to 100% of the total area, e.g. "Area: (4500000 - 900000000)".
        lblArea.Text = "Area: (" & CLng(gxdic.Item(mxePST.ePST_propTotalAccArea) * 0.005) & " - " & CLng(gxdic.Item(mxePST.ePST_propTotalAccArea)) & ")"
        
        'update the disable state here
        Call persistvar(gxdic, mxePST.ePST_dirtyFlowDirAcc, True)
        ' Flow dir/acc is marked done (checked at the start of the next click) while stream
        ' definition, delineation and parameters are marked not yet done.
        Call persistvar(gxdic, mxePST.ePST_dirtyStrDef, False)
        Call persistvar(gxdic, mxePST.ePST_dirtyWSDDelin, False)
        Call persistvar(gxdic, mxePST.ePST_dirtyWSDParams, False)

        ' Records this button as the last procedure run and enables stream definition with its
        ' first option selected.
        gxe_btnIDClicked = mxeBTN.mxeBTN_flowdirAcc
        optStreamDef(0).Enabled = True
        optStreamDef(1).Enabled = True
        optStreamDef(0).Checked = True

        onProcessing(gxPrg, gxStep, "DEM grid processing finished ....", 0.0001)
        gxStep = gxStep + 1
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox("End of DEM grid preprocessing.", MsgBoxStyle.Information, "ArcSWAT")
        ' The map document is saved so the new layers and persisted variables are kept.
        Call m_pApp.SaveDocument()

        pRasSta = Nothing
        m_pActView.Refresh()
        gxPrg.Hide()
        gxPrg = Nothing
    End Sub

End Class
