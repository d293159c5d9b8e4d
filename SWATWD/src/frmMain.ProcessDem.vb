' Validates the stream threshold area typed by the user and turns it into a cell count, and
' preprocesses the source DEM into hydrologic rasters. ProcessDEM first drops previously built
' flow rasters and layers when the dirty flag in gxdic is set. It then builds a target DEM, either
' extracted by the mask layer or from the whole source DEM. Next it fills it and derives flow
' direction and flow accumulation, saving each result as a GRID in m_pGridWS. The steps must run
' in that order because each one consumes the previous output, and progress is reported through
' the shared gxPrg and gxStep.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto

Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.SpatialAnalystTools

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rejects empty, non-positive or too-large values by setting e.Cancel, which keeps focus in
    ''' the box. Accepted values are persisted and converted to a cell threshold. When cmdStream is
    ''' disabled, no validation is done and the label is cleared.
    ''' </summary>
    Private Sub txtThresholdArea_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtThresholdArea.Validating

        Dim CancelEdit As Boolean
        Dim numarea As Integer

        On Error GoTo errHand

        If Not cmdStream.Enabled Then
            lblThresholdCellNum.Text = ""
            Exit Sub
        End If

        ' Val yields 0 for non-numeric text, so such text is rejected here as well.
        CancelEdit = txtThresholdArea.Text = "" Or Val(txtThresholdArea.Text) <= 0

        ' A value too large for Integer raises an overflow that On Error routes to errHand instead
        ' of the message box.
        numarea = Val(txtThresholdArea.Text)

        ' The upper bound is the total accumulation area stored in gxdic.
        If CancelEdit Or numarea > CLng(gxdic.Item(mxePST.ePST_propTotalAccArea)) Then
            MsgBox(("Input correct value!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
            e.Cancel = True
        Else

            If Val(txtThresholdArea.Text) > 0 Then
                cmdStream.Enabled = True
            End If

            ' The area is divided by the cell area and rounded to whole cells, e.g. 500 / 0.09 ≈
            ' 5555.6 gives 5556.
            lblThresholdCellNum.Text = CStr(CInt(CSng(txtThresholdArea.Text) / m_dblCellArea))
            persistvar(gxdic, mxePST.ePST_txtThresholdArea, txtThresholdArea.Text)
            ' The label text is converted implicitly, which Option Strict Off allows.
            m_lngThreshold = lblThresholdCellNum.Text

        End If
        Exit Sub

errHand:
        ErrHandler(Err.Number, Err.Description, "WatershedDelineation", "txtThresholdArea_change", gxerl)
    End Sub

    ''' <summary>
    ''' Builds the target, filled, flow direction and flow accumulation rasters, keeping them in the
    ''' m_ fields for later delineation steps.
    ''' </summary>
    Private Sub ProcessDEM()

        Dim pDR As IRasterWorkspace
        Dim pDL2 As IDataLayer2
        Dim pSaveAs As ISaveAs
        Dim pGDS As IGeoDataset
        Dim pSAOp As IMathOp
        Dim layerName As String
        Dim outputPath As String
        Dim pEditor As IEditor

        pDR = m_pGridWS
        With gxdic
            ' Disconnects the old layers and releases the COM references right away, rather than
            ' waiting for garbage collection, so the stale rasters are gone before new ones are
            ' built.
            If CBool(.Item(mxePST.ePST_dirtyFlowDirAcc)) Then
                If m_farl IsNot Nothing Then
                    pDL2 = m_farl
                    pDL2.Disconnect()
                    If Marshal.IsComObject(m_farl) Then Marshal.ReleaseComObject(m_farl)
                    m_farl = Nothing
                End If
                If m_pFAgds IsNot Nothing Then
                    If Marshal.IsComObject(m_pFAgds) Then Marshal.ReleaseComObject(m_pFAgds)
                    m_pFAgds = Nothing
                End If
                If m_pFDgds IsNot Nothing Then
                    If Marshal.IsComObject(m_pFDgds) Then Marshal.ReleaseComObject(m_pFDgds)
                    m_pFDgds = Nothing
                End If
                If m_pFGgds IsNot Nothing Then
                    If Marshal.IsComObject(m_pFGgds) Then Marshal.ReleaseComObject(m_pFGgds)
                    m_pFGgds = Nothing
                End If
                If m_tdemrl IsNot Nothing Then
                    pDL2 = m_tdemrl
                    pDL2.Disconnect()
                    If Marshal.IsComObject(m_tdemrl) Then Marshal.ReleaseComObject(m_tdemrl)
                    m_tdemrl = Nothing
                End If
                If m_tdemgds IsNot Nothing Then
                    If Marshal.IsComObject(m_tdemgds) Then Marshal.ReleaseComObject(m_tdemgds)
                    m_tdemgds = Nothing
                End If
            End If
        End With

        Cursor.Current = Cursors.WaitCursor
        ' The progressor is set up for 8 steps, and gxStep is advanced after each stage.
        gxPrg = setupProgressor(m_pApp, 8)
        gxPauseTime = 0.001
        gxStep = 1
        m_pConvOp = setRAOperator(mxeSAOp.mxeSAOpCVS, m_pRAEnv, m_sdemgds, Nothing)
        m_pEnv = m_sdemrl.AreaOfInterest
        ' An open edit session from the mask form is stopped with its edits saved and the form is
        ' closed before the mask is used.
        If frmMask.DefInstance.GetEditor IsNot Nothing Then
            MsgBox("frmmask will be terminated.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
            pEditor = frmMask.DefInstance.GetEditor
            pEditor.StopEditing(True)
            pEditor = Nothing
            frmMask.DefInstance.Close()
        End If

        onProcessing(gxPrg, gxStep, "Checking mask ....", 0.0001)
        gxStep = gxStep + 1

        pSAOp = New RasterMathOps
        ' The mask branch runs only when the box is checked and a mask path is given.
        If chkMask.CheckState = CheckState.Checked AndAlso txtMask.Text <> "" Then
            If txtMask.Text <> "" Then
                'If check mask checkbox is checked, the extraction is based on the mask layer
                If m_maskrl Is Nothing Then
                    'change gxdic as well in case that layer was removed from the map.
                    MsgBox("Mask layer does not exist with name of " & gxdic.Item(mxePST.ePST_txtMaskPath) & vbCrLf & _
                           ". It will be set again.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
                    ' The layer is looked up again from the stored path, and the run stops; the
                    ' user has to start processing again.
                    m_maskrl = lyr_findByName(m_pApp, _
                                                            ws_fileDir(gxdic.Item(mxePST.ePST_txtMaskPath)), _
                                                            ws_filename(gxdic.Item(mxePST.ePST_txtMaskPath), False), False)
                    Me.WindowState = FormWindowState.Normal
                    Exit Sub
                End If

                '20130311 after change mask, the extraction result changes. It should take the whole extent of both DEMs.
                m_pExtrOp = setRAOperator(mxeSAOp.mxeSAOpExtr, m_pRAEnv, m_sdemgds, Nothing)
                ' The analysis extent is set from both the DEM and mask areas of interest, aligned
                ' to the DEM cell size.
                m_pRAEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, _
                                   optimizeExtent(m_sdemrl.AreaOfInterest, m_maskrl.AreaOfInterest, ras_cellSize(m_sdemgds)))
                ' The double negation keeps the extracted values while producing a new raster from
                ' the extraction result.
                m_tdemgds = pSAOp.Negate(pSAOp.Negate(m_pExtrOp.Raster(m_sdemrl.Raster, m_maskrl.Raster)))
                m_tdemrl = lyr_create(m_pApp, m_tdemgds, "targetdem", False, False)
            End If
            '20130314 if mask is changed again
            m_pRAEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, m_tdemrl.AreaOfInterest)
        Else
            'If Check mask is unchecked, the extraction is of Entire layer
            m_tdemgds = pSAOp.Float(m_sdemrl.Raster)
            m_tdemrl = lyr_create(m_pApp, m_tdemgds, "targetdem", False, False)
        End If


        'change original SDEM.tif to TargetDEM.tif
        m_pHydroOp = setRAOperator(mxeSAOp.mxeSAOpHydro, m_pRAEnv, m_tdemgds, Nothing)
        ' Processing stops if GetDEMParams reports failure for the target DEM.
        If Not GetDEMParams(m_tdemrl) Then Exit Sub
        ' The hydro feature dataset is resolved only once: it is opened if it exists in the file
        ' geodatabase, otherwise created with m_pSR.
        If m_pHydroFDS Is Nothing Then
            If m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_FDSN, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureDataset) Is Nothing Then
                m_pHydroFDS = m_pWS.createFeaturedataset(m_pSR)
            Else
                m_pHydroFDS = m_pWS.connect2gdb(SWWorkspace.mxeSWGDBType.mxeSWGDBTypeFeature).OpenFeatureDataset(m_pWS.dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_FDSN))
            End If
        End If

        outputPath = m_pGridWS.PathName
        ' fill
        onProcessing(gxPrg, gxStep, "Filling dem ....", 0.0001)
        gxStep = gxStep + 1
        ' Fill removes sinks. Each output gets a unique name in the grid folder so that existing
        ' grids are not overwritten.
        m_pFGgds = m_pHydroOp.Fill(m_tdemgds)
        layerName = "FillDem"
        layerName = ws_uniqueFilename(outputPath, layerName, "")
        pSaveAs = m_pFGgds
        m_pFGgds = pSaveAs.SaveAs(layerName, m_pGridWS, "GRID")

        ' flowdir
        onProcessing(gxPrg, gxStep, "Calculating flow direction ....", 0.0001)
        gxStep = gxStep + 1
        ' No drop raster is created, and flow at the edges is forced outward.
        pGDS = m_pHydroOp.FlowDirection(m_pFGgds, False, True)
        layerName = "FlowDir"
        layerName = ws_uniqueFilename(outputPath, layerName, "")
        pSaveAs = pGDS
        pGDS = pSaveAs.SaveAs(layerName, m_pGridWS, "GRID")
        ' The raster is reopened from the saved dataset by name, so the field refers to the
        ' persisted grid.
        m_pFDgds = pDR.OpenRasterDataset(layerName).CreateDefaultRaster

        ' flow acc
        onProcessing(gxPrg, gxStep, "Calculating flow accumulation ....", 0.0001)
        gxStep = gxStep + 1
        ' Accumulation values are truncated to integers before saving.
        pGDS = pSAOp.Int(m_pHydroOp.FlowAccumulation(m_pFDgds))
        layerName = "FlowAcc"
        layerName = ws_uniqueFilename(outputPath, layerName, "")
        pSaveAs = pGDS
        pGDS = pSaveAs.SaveAs(layerName, m_pGridWS, "GRID")
        m_pFAgds = pDR.OpenRasterDataset(layerName).CreateDefaultRaster
        ' The "fac" layer wraps the saved accumulation grid.
        m_farl = lyr_create(m_pApp, m_pFAgds, "fac", False, False)

        onProcessing(gxPrg, gxStep, "Saving dem ....", 0.0001)
        ' save flow down path to target dem
        layerName = "TargetDEM"
        layerName = ws_uniqueFilename(outputPath, layerName, "")
        pSaveAs = m_tdemgds
        m_tdemgds = pSaveAs.SaveAs(layerName, m_pGridWS, "GRID")
        m_tdemgds = pDR.OpenRasterDataset(layerName).CreateDefaultRaster
        m_tdemrl = lyr_create(m_pApp, m_tdemgds, "TargetDEM", False, False)
        ' Advances the step counter after the final save stage.
        gxStep = gxStep + 1

    End Sub

End Class
