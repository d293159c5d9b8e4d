' Runs watershed delineation from the outlet points selected on the map and rebuilds every derived
' layer and grid for the SWAT project. The method first checks the database size and records the
' selected points. It then copies the outlet and reach layers, and rebuilds the stream network
' when event points were added. Next it prunes streams and points to those tied to the selection,
' and separates inland (W/I) points with their reaches and polygons. After that it builds
' watershed polygons, a basin polygon, a watershed grid and a clipped DEM, and records the grid
' names in MasterProgress. The form-level layers m_pMPFL (points), m_pHEFL (reaches) and m_pWSDFL
' (watersheds) are replaced step by step, so each step depends on the layers left by the one
' before. Any run-time error jumps to ErrHandler, which reports it and then falls into the shared
' cleanup at Out.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.GeoAnalyst

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Project from whole watershed"

    'SUB: delineate watershed
    Private Sub cmdDelineateWatershed_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdDelineateWatershed.Click
        ' Checked together with m_bInlandExist to decide whether the inland reach cleanup runs; it
        ' is False unless assigned.
        Dim boolEventFlag As Boolean
        ' Set only by the error handler, so the success message at the end is shown only when no
        ' error occurred.
        Dim isErrMsg As Boolean
        Dim pFCur As IFeatureCursor
        Dim intLayerCount As Integer
        Dim pDataSet As IDataset
        Dim pFeatLayer1 As IFeatureLayer
        Dim pFc As IFeatureClass
        Dim pCalc As ICalculator
        Dim Cursor As ICursor
        Dim pEnumL As IEnumLayer
        Dim pFeature As IFeature
        Dim pFeatureClass As IFeatureClass
        Dim pFeatCursor As IFeatureCursor
        Dim pFcDesc As IFeatureClassDescriptor
        Dim pLayer As ILayer
        Dim pSelection As IFeatureSelection
        Dim pFWkSpace As IFeatureWorkspace
        Dim pGeoDS As IGeoDataset
        Dim pInFC As IFeatureClass
        Dim pInLayer As IFeatureLayer
        Dim pSelectionSet As ISelectionSet
        Dim pFeatClass As IFeatureClass
        Dim pMultiPnt As IMultipoint
        Dim pPnt As IPoint
        Dim pPntColl As IPointCollection
        Dim pSLayer As ILayer
        Dim pFeat2 As IFeature
        Dim pFeatClass2 As IFeatureClass
        Dim pInFL2 As IFeatureLayer
        Dim pFSelect As IFeatureSelection
        Dim pQf2 As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pSSet As ISelectionSet
        Dim pTable As ITable
        Dim pInPoint As IPoint
        Dim pInPointColl As IPointCollection
        Dim pQF As IQueryFilter
        Dim pRow As IRow
        Dim pRasterWorkspace As IRasterWorkspace
        Dim pSaveAs As ISaveAs
        Dim pSelectionQ As ISelectionSet
        Dim pCursor As ICursor
        Dim pFeatureClass2 As IFeatureClass
        Dim pFeatureLayer2 As IFeatureLayer
        Dim pRasterLayer As IRasterLayer
        Dim sName As String
        Dim sWS As String
        Dim iMB As Long

        On Error GoTo ErrHandler
        ' Converts the database file size from bytes to megabytes; assigning to a Long rounds the
        ' quotient, e.g. 1,610,612,736 bytes / 1048576 = 1536 MB, which triggers the prompt.
        iMB = My.Computer.FileSystem.GetFileInfo(m_wsnOutGDB).Length / 1048576
        ' At 1500 MB or more the user may stop; answering Yes exits before any layer or dataset
        ' has been touched.
        If iMB >= 1500 Then
            If MsgBox("Your SWAT project database is " & iMB & " MB in size. It is suggested that you compact the database before proceeding with this operation. Would you like to stop and manually compact?", MsgBoxStyle.YesNo, "ArcSWAT") = MsgBoxResult.Yes Then Exit Sub
        End If

        ' Forces a collection so unreferenced wrappers around ArcObjects are collected before
        ' datasets are deleted or overwritten below.
        GC.Collect()

        pRasterWorkspace = CType(m_pGridWS, IRasterWorkspace)

        ' Grid workspace path used when generating unique names for the saved grids.
        sWS = m_pGridWS.PathName

        pQF = New QueryFilter
        pQf2 = New QueryFilter
        pFSelect = CType(m_pMPFL, IFeatureSelection)
        pSelectionSet = pFSelect.SelectionSet
        ' The cursor over the selected outlets is read before m_pMPFL is replaced, while it still
        ' points at the original layer.
        pSelectionSet.Search(Nothing, False, pFCur)

        ' With no selected outlet nothing has been changed yet, so the method can simply return.
        If pSelectionSet.Count = 0 Then
            Call MsgBox("Select outlet point.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        End If

        m_pMxDoc = CType(m_pApp.Document, IMxDocument)
        Call RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mxeWSType.mxeWSTypeRaster), ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mxeWSType.mxeWSTypeFGDB))

        m_pMap.DeleteLayer(m_pHEFL)
        ' The previous watershed grid and clipped DEM are released and cleared because both are
        ' rebuilt near the end of this run.
        If Not m_pWSDGDS Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(m_pWSDGDS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_pWSDGDS)
            m_pWSDGDS = Nothing
        End If

        If Not m_pClipDEMGDS Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(m_pClipDEMGDS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_pClipDEMGDS)
            m_pClipDEMGDS = Nothing
        End If

        ' Marks the watershed as not done and flags the delineation step as dirty in the persisted
        ' settings.
        bWshdDone = False
        gxe_btnIDClicked = mxeBTN.mxeBTN_wsdDelin
        persistvar(gxdic, mxePST.ePST_dirtyWSDDelin, True)

        m_pApp.CurrentTool = Nothing
        m_pCEditor = Nothing

        ' Progressor sized for 14 steps; gxStep advances after each message, and the final call
        ' passes 14 directly, so the bar ends at its last step whether or not the inland step ran.
        gxPrg = setupProgressor(m_pApp, 14)
        gxPauseTime = 0.01
        gxStep = 1
        ' Reset here and recomputed once the point layer has been pruned.
        m_bInlandExist = False

        pMultiPnt = New Multipoint
        Dim OutFeat2 As IFeature
        Dim iPnt As Integer

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        m_pHydroOp = setRAOperator(mxeSAOp.mxeSAOpHydro, m_pRAEnv, m_pFAgds, m_pGridWS)
        ' m_pConvOp is later pointed at m_pRAEnv for rasterization and then set to Nothing.
        m_pConvOp = setRAOperator(mxeSAOp.mxeSAOpCVS, m_pRAEnv, m_pFAgds, m_pGridWS)

        onProcessing(gxPrg, gxStep, "Checking the selected outlets...", 0.0001)
        gxStep += 1
        ' One slot per selected outlet, e.g. 3 selected points give indices 0 to 2; iPnt starts at
        ' 0 and the loop stores each POINTID in cursor order.
        ReDim gxSelPntIDs(pSelectionSet.Count - 1)
        OutFeat2 = pFCur.NextFeature
        Do While Not OutFeat2 Is Nothing
            gxSelPntIDs(iPnt) = OutFeat2.Value(OutFeat2.Fields.FindField("POINTID"))
            OutFeat2 = pFCur.NextFeature
            iPnt += 1
        Loop
        ' A new outlet feature class is made from the current outlet layer and the map layer is
        ' swapped for one on it; the reach layer follows the same pattern next.
        pFeatClass = CType(m_pWS.createFeatureclass(m_pMPFL, Nothing, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFOUTLET), IFeatureClass)
        m_pMap.DeleteLayer(m_pMPFL)
        m_pMPFL = CType(m_pWS.createlayer(pFeatClass, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFMP), IFeatureLayer)
        pFeatClass = CType(m_pWS.createFeatureclass(m_pHEFL, Nothing, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH), IFeatureClass)
        m_pMap.DeleteLayer(m_pHEFL)
        m_pHEFL = CType(m_pWS.createlayer(pFeatClass, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFREACH), IFeatureLayer)
        onProcessing(gxPrg, gxStep, "Checking the selected outlets...", 0.0001)
        gxStep += 1

        ' When event points were added, each W/T/O/I point is passed to AddStreamNewUnMod with the
        ' flow-direction and stream-link grids and a running id of 1, 2, 3 and so on, and the
        ' reach network is then rebuilt from the resulting stream grid.
        If gxdic(mxePST.ePST_eventPointAdded) Then
            pQF.WhereClause = "TYPE='W' or TYPE='T' or TYPE='O' or TYPE='I'"
            pFeatCursor = m_pMPFL.Search(pQF, False)
            OutFeat2 = pFeatCursor.NextFeature
            Dim monptid As Integer = 0
            Dim pPoint As IPoint

            Do Until OutFeat2 Is Nothing

                monptid += 1
                pPoint = CType(OutFeat2.Shape, IPoint)
                AddStreamNewUnMod(pPoint, m_pFDgds, m_pSLgds, monptid)
                OutFeat2 = pFeatCursor.NextFeature
            Loop
            sName = "StreamLink"
            ' Any directory already at the workspace path plus the unique name is deleted before
            ' SaveAs writes the grid there.
            sName = ws_uniqueFilename(sWS, sName)
            If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & sName) Then
                My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & sName, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If

            pSaveAs = CType(m_pSLgds, ISaveAs)
            ' The stream-link grid is saved as a GRID and then reopened from the workspace with
            ' pauses between, so later steps read the saved dataset.
            m_pSLgds = pSaveAs.SaveAs(sName, m_pGridWS, "GRID")

            Call Sleep(3000)
            m_pSLgds = CType(pRasterWorkspace.OpenRasterDataset(sName).CreateDefaultRaster(), IGeoDataset)

            Call Sleep(3000)
            Dim pRasterDataset As IRasterDataset
            Dim strStreamFile As String
            Dim strDemFile As String

            ' The complete names of the saved stream grid and of the flow-direction grid are
            ' handed to StreamToFeature, which writes WDREACH.shp; a False result returns at once
            ' without running the cleanup at Out.
            pRasterDataset = cvs_gds2rds(m_pSLgds)
            strStreamFile = pRasterDataset.CompleteName

            pRasterDataset = cvs_gds2rds(m_pFDgds)
            strDemFile = pRasterDataset.CompleteName

            If StreamToFeature(strStreamFile, _
                               strDemFile, _
                               m_pShapeWS.PathName & "\WDREACH.shp") = False Then Exit Sub

            Dim pShpFWkSpace As IFeatureWorkspace
            pShpFWkSpace = CType(m_pShapeWS, IFeatureWorkspace)

            pGeoDS = CType(pShpFWkSpace.OpenFeatureClass("wdreach.shp"), IGeoDataset)
            ' The Subbasin, SubbasinR, AreaC and Len2 fields are added to the shapefile before it
            ' is copied into the project geodatabase.
            Call Table_AddField(pGeoDS, "Subbasin", True, esriFieldType.esriFieldTypeInteger, _
                                5, 0, 0)
            Call Table_AddField(pGeoDS, "SubbasinR", True, esriFieldType.esriFieldTypeInteger, _
                     5, 0, 0)
            Call Table_AddField(pGeoDS, "AreaC", True, esriFieldType.esriFieldTypeDouble, _
                     10, 0, 0)
            Call Table_AddField(pGeoDS, "Len2", True, esriFieldType.esriFieldTypeDouble, _
                                10, 0, 0)

            pInLayer = cvs_fc2fl(pGeoDS)

            pSelection = CType(pInLayer, IFeatureSelection)

            Dim pOldDataSet As IDataset
            pOldDataSet = CType(m_pHEFL.FeatureClass, IDataset)
            Dim pSchemaLock As ISchemaLock
            pSchemaLock = CType(m_pHEFL.FeatureClass, ISchemaLock)
            ' An exclusive schema lock is taken so the old reach feature class can be deleted
            ' after its layer is removed from the map; the lock is then lowered back to shared.
            pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            m_pMap.DeleteLayer(m_pHEFL)
            m_pHEFL = Nothing
            pOldDataSet.Delete()
            pOldDataSet = Nothing
            pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
            Dim pShpDataSet As IDataset
            pShpDataSet = CType(pGeoDS, IDataset)

            Dim pDatasetName As IDatasetName
            pDatasetName = CType(pShpDataSet.FullName, IDatasetName)
            ' The shapefile path is rebuilt from the dataset's workspace path and name; a failed
            ' copy into the geodatabase returns immediately.
            If FeatureClass2FeatureClass(pDatasetName.WorkspaceName.PathName & "\" & _
                                         pDatasetName.Name & ".shp", _
                                         m_wsnOutGDB, _
                                         "WDREACH") = False Then Exit Sub
            ' The copied reach feature class is reopened through the workspace helper and wrapped
            ' in a fresh reach layer.
            pDataSet = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, _
                                       SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, _
                                       esriDatasetType.esriDTFeatureClass)
            m_pHEFL = CType(m_pWS.createlayer(pDataSet, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFREACH), IFeatureLayer)
        End If

        onProcessing(gxPrg, gxStep, "Getting rid of unnecessray streams...", 0.0001)
        gxStep += 1
        pSelection = CType(m_pMPFL, IFeatureSelection)
        ' Reapplies the selection set captured before the layers were copied, so the upstream
        ' extraction starts from the user's chosen outlets with a tolerance of half a cell, e.g.
        ' 15 for 30-unit cells.
        pSelection.SelectionSet = pSelectionSet
        pSelectionQ = ExtractUpstreamFromOutlet(m_pMPFL, m_pHEFL, False, False, (m_dblCellsize / 2))
        pSelectionQ = sel_switch(m_pHEFL, pSelectionQ)
        DeleteUnnecessaryStream(m_pHEFL, pSelectionQ)
        onProcessing(gxPrg, gxStep, "Getting rid of unnecessaray Points...", 0.0001)
        gxStep += 1
        ' A new selection of all point features is passed on with a tolerance of one hundredth of
        ' a cell, e.g. 0.3 for 30-unit cells; the same tolerance links reaches and points in the
        ' calls that follow.
        pSelectionQ = sel_fselset(m_pMPFL, Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
        DeleteUnnecessaryPoints2(m_pMPFL, pSelectionQ, m_pHEFL, m_dblCellsize / 100)
        SetPointIDfromStreamArcID2(m_pHEFL, m_pMPFL, Nothing, m_dblCellsize / 100)
        DeleteUnnecessaryInletPoints(m_pMPFL, m_pHEFL)
        onProcessing(gxPrg, gxStep, "Creating reduced outlets and points...", 0.0001)
        gxStep += 1
        pQF.WhereClause = "Type='W'or TYPE='I'"
        If m_pMPFL.Search(pQF, False).NextFeature Is Nothing Then
            m_bInlandExist = False
        Else
            m_bInlandExist = True
        End If
        If m_bInlandExist = True Then
            Call sel_fselset(m_pMPFL, Nothing, esriSelectionResultEnum.esriSelectionResultNew, False, "Type='W' or TYPE='I'")
            ' Upstream extraction from the W/I points; the non-W/I points in the result are kept,
            ' and only if any exist is the outlet layer replaced by a copy of the switched
            ' selection.
            pSelectionSet = ExtractUpstreamFromOutlet(m_pMPFL, m_pHEFL, True, True, 2)

            pQF.WhereClause = "Type<>'W' and Type<>'I'"
            pSelectionSet = pSelectionSet.Select(pQF, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, Nothing)
            If pSelectionSet.Count > 0 Then
                pSelectionSet = sel_switch(m_pMPFL, pSelectionSet)
                pFeatClass = CType(m_pWS.createFeatureclass(m_pMPFL, pSelectionSet, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFNOUTLET), IFeatureClass)
                m_pMPFL = CType(m_pWS.createlayer(pFeatClass, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFOUTLET), IFeatureLayer)
            End If

            Call sel_fselset(m_pMPFL, Nothing, esriSelectionResultEnum.esriSelectionResultNew, False, "Type='W' or TYPE='I'")
            ' Reaches are extracted from the W/I points, switched and copied into a new reach
            ' class; the old reach dataset is deleted before the layer is rebuilt on the copy.
            pSSet = ExtractUpstreamFromOutlet(m_pMPFL, m_pHEFL, False, True, 2)

            pSSet = sel_switch(m_pHEFL, pSSet)
            pFeatClass = CType(m_pWS.createFeatureclass(m_pHEFL, pSSet, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFCREACH), IFeatureClass)
            m_pMap.DeleteLayer(m_pHEFL)
            m_pWS.delete(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH)
            m_pHEFL = CType(m_pWS.createlayer(pFeatClass, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFREACH), IFeatureLayer)

            boolEventFlag = False
        End If

        onProcessing(gxPrg, gxStep, "Creating reduced watersheds...", 0.0001)
        gxStep += 1
        ' L and M points are included here in addition to the outlet and inland types; the
        ' watershed raster extracted from them is converted to polygons in a temporary shapefile.
        pQF.WhereClause = "Type = 'T' Or Type = 'O' Or Type= 'L' Or Type= 'M' or Type= 'W' or TYPE='I'"
        pInPointColl = GetInOutPoint(m_pMPFL, pQF)
        pGeoDS = ExtractWatershedFromPoint2(m_pApp, m_pFAgds, m_pFDgds, m_pMPFL, pQF, m_pRAEnv, True, 0)
        pFeatureClass2 = CType(m_pConvOp.RasterDataToPolygonFeatureData(pGeoDS, ShapeWorkspace, m_pWS(SWWorkspace.mxeSWDSN.mxeSWDSN_TMPWSD), False), IFeatureClass)

        onProcessing(gxPrg, gxStep, "Dissolving supurious watersheds...", 0.0001)
        gxStep += 1
        ' After dissolving on GRIDCODE, the value is copied into GC, GRIDCODE is dropped and
        ' re-added as a 10-digit integer, and GC is copied back and dropped, so GRIDCODE keeps its
        ' values with the field type set here.
        DissolveGP(m_pApp, m_pFGDBWS, pFeatureClass2, "GRIDCODE", m_wsnOutGDB, "WDWATERSHED")
        pFeatureClass2 = m_pFGDBWS.OpenFeatureClass("WDWATERSHED")
        Call Table_AddField(pFeatureClass2, "GC", True, esriFieldType.esriFieldTypeInteger, 10, 0, 0)
        pCalc = New Calculator
        Cursor = pFeatureClass2.Update(Nothing, True)
        With pCalc
            .Cursor = Cursor
            .Expression = "[GRIDCODE]"
            .Field = "GC"
        End With
        pCalc.Calculate()
        ' The update cursor reference is dropped and a collection forced before each field
        ' deletion, so the cursor is not still held when the schema changes.
        Cursor = Nothing
        GC.Collect()
        Call Table_DeleteField2(pFeatureClass2, "GRIDCODE")
        Call Table_AddField(pFeatureClass2, "GRIDCODE", True, esriFieldType.esriFieldTypeInteger, 10, 0, 0)
        pCalc = New Calculator
        Cursor = pFeatureClass2.Update(Nothing, True)
        With pCalc
            .Cursor = Cursor
            .Expression = "[GC]"
            .Field = "GRIDCODE"
        End With
        pCalc.Calculate()
        Cursor = Nothing
        GC.Collect()
        Call Table_DeleteField2(pFeatureClass2, "GC")

        'Delete the WDWATERSHED if it already exists
        For i = 0 To m_pMap.LayerCount - 1
            If m_pMap.Layer(i).Name = "WDWATERSHED" Then
                m_pMap.DeleteLayer(m_pMap.Layer(i))
                Exit For
            End If
        Next

        ' The temporary polygon shapefile is deleted only after the dissolved class exists in the
        ' geodatabase.
        m_pWS.delete(SWWorkspace.mxeSWDir.mxeSWDirShape, SWWorkspace.mxeSWDSN.mxeSWDSN_TMPWSD)
        m_pWSDFL = CType(m_pWS.createlayer(pFeatureClass2, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFWSD), IFeatureLayer)

        onProcessing(gxPrg, gxStep, "Updating tables of watershed, outlets and streams...", 0.0001)
        gxStep += 1

        'set gridcode for point
        mSWSubbasins.SetGridCode2(m_pWSDFL, m_pMPFL)
        'set pointid for stream
        SetPointIDfromStreamArcID2(m_pHEFL, m_pMPFL, Nothing, m_dblCellsize / 100)
        'set gridcode for stream
        If mSWPoints.SetGridCode(m_pWSDFL, m_pMPFL, Nothing) = False Then
            Exit Sub
        End If
        ' Reach grid codes are written to the Grid_code field with the same
        ' one-hundredth-of-a-cell tolerance.
        mSWFlow.SetGridCode2(m_pWSDFL, m_pHEFL, m_dblCellsize / 100, "Grid_code")

        ' When RemoveDeletedOutletStreams returns False, the outlet layer is rebuilt from the
        ' SDFOUTLET dataset and redrawn, and the method returns here, so neither the completion
        ' message nor the cleanup at Out runs.
        If RemoveDeletedOutletStreams(m_pHEFL, m_pMPFL, m_pWSDFL, m_pApp, m_wsnOutGDB, m_dblXYUnit) = False Then
            pFeatClass = CType(m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, _
                                       SWWorkspace.mxeSWDSN.mxeSWDSN_SDFOUTLET, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, _
                                       esriDatasetType.esriDTFeatureClass), IFeatureClass)
            m_pMap.DeleteLayer(m_pMPFL)
            m_pMPFL = CType(m_pWS.createlayer(pFeatClass, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFMP), IFeatureLayer)
            m_pMap.MoveLayer(m_pHEFL, 0)
            m_pMap.MoveLayer(m_pMPFL, 0)
            m_pMap.ClearSelection()
            Rend_CreateAndApplyUVRenderer(m_pApp, m_pMPFL, "type")
            Rend_ApplyLyrFile(m_pApp, m_pMPFL, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")
            m_pMxDoc.UpdateContents()
            Exit Sub
        End If


        ' All reaches are copied into a fresh reach class, and then for each W/I point the reach
        ' found within one hundredth of a cell is deleted; if no reach is found, Delete raises an
        ' error that goes to ErrHandler.
        If m_bInlandExist = True And boolEventFlag = False Then
            pSSet = sel_fselset(m_pHEFL, Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
            pFeatClass = CType(m_pWS.createFeatureclass(m_pHEFL, pSSet, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH), IFeatureClass)
            m_pMap.DeleteLayer(m_pHEFL)
            m_pHEFL = CType(m_pWS.createlayer(pFeatClass, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFREACH), IFeatureLayer)

            pQF.WhereClause = "TYPE= 'W' or TYPE='I'"

            pFeatCursor = m_pMPFL.Search(pQF, False)
            pFeature = pFeatCursor.NextFeature()
            Do Until pFeature Is Nothing

                pInPoint = CType(pFeature.Shape, IPoint)

                'extract the stream reach for one point.
                pFeature = ExtractFeatureFromOnePointBuff(m_pHEFL, pInPoint, (m_dblCellsize / 100))

                pFeature.Delete()
                pFeature = pFeatCursor.NextFeature

            Loop
        End If

        GC.Collect()
        If (m_bInlandExist = True) Then
            onProcessing(gxPrg, gxStep, "Creating inland featureclass...", 0.0001)
            gxStep += 1
            'inland lake's boundary
            pQF.WhereClause = "Type='W' or TYPE='I'"
            ' First pass over the W/I points collects the OID of the watershed polygon under each
            ' point into an initially empty selection.
            pFeatCursor = m_pMPFL.Search(pQF, False)
            pFeat2 = pFeatCursor.NextFeature()

            pSelection = CType(m_pWSDFL, IFeatureSelection)
            pSelection.Clear()
            pSelectionQ = pSelection.SelectionSet

            Dim pExportDS As IDataset
            ' A full copy of the watershed polygons is exported before any polygon is deleted
            ' below.
            pExportDS = fc_exportds(m_pApp, m_pWSDFL.FeatureClass, m_wsnOutGDB, m_pWS(SWWorkspace.mxeSWDSN.mxeSWDSN_WDFCWSD), Nothing, mxeProgIDType.mxeProgIDTypeAccess, False)
            pExportDS = Nothing

            While Not pFeat2 Is Nothing

                pPnt = CType(pFeat2.Shape, IPoint)

                pFeature = ExtractFeatureFromOnePoint(m_pWSDFL, pPnt)
                pSelectionQ.Add(pFeature.OID)

                pFeat2 = pFeatCursor.NextFeature()

            End While
            ' The collected polygons become the inland feature class and its layer.
            pFeatClass = m_pWS.exportShape2ArcHydro(m_pWSDFL, pSelectionQ, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFIL, -1)
            m_pILFL = CType(m_pWS.createlayer(pFeatClass, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFIL, True), IFeatureLayer)

            'points that in the middle of lake
            pFeatCursor = m_pMPFL.Search(pQF, False)
            pFeat2 = pFeatCursor.NextFeature()

            While Not pFeat2 Is Nothing

                pPnt = CType(pFeat2.Shape, IPoint)
                pFeature = ExtractFeatureFromOnePoint(m_pWSDFL, pPnt)
                pFeature.Delete()

                pFeat2 = pFeatCursor.NextFeature()

            End While
        End If
        GC.Collect()
        If chkAllPntSrc.Checked Then Call AddPntSrcsToAll("WDREACH", "DEM")

        ' Point-source points are pruned against the final reaches and watersheds, after any were
        ' added for all subbasins.
        DeleteUnnecessaryPointSourcePoints2(m_pHEFL, m_pMPFL, m_pWSDFL)

        onProcessing(gxPrg, gxStep, "Creating basin feature...", 0.0001)
        gxStep += 1
        'Create basin feature class
        pFc = CType(m_pWS.createFeatureclass(m_pWSDFL, Nothing, SWWorkspace.mxeSWDSN.mxeSWDSN_TMPBSN1), IFeatureClass)
        Call Table_AddField(pFc, "disID", True, esriFieldType.esriFieldTypeInteger, _
                              10, 0, 0)
        Call Table_setValue(pFc, Nothing, "disID", 1)
        pFeatLayer1 = cvs_fc2fl(pFc)
        DissolveGP(m_pApp, m_pFGDBWS, pFc, "disID", m_wsnOutGDB, m_pWS(SWWorkspace.mxeSWDSN.mxeSWDSN_TMPBSN2))
        pFc = m_pFGDBWS.OpenFeatureClass(m_pWS(SWWorkspace.mxeSWDSN.mxeSWDSN_TMPBSN2))
        pFc = m_pWS.export2ArcHydro(pFc, Nothing, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFBSN, -1)
        m_pBSNFL = CType(m_pWS.createlayer(pFc, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFBSN, True), IFeatureLayer)

        m_pWS.delete(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_TMPBSN1)
        m_pWS.delete(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_TMPBSN2)

        intLayerCount = m_pMap.LayerCount
        ' The basin layer is placed just above the bottom layer for now and moved to the top
        ' later.
        m_pMap.MoveLayer(m_pBSNFL, intLayerCount - 2)

        GC.Collect()
        pFcDesc = New FeatureClassDescriptorClass
        ' The descriptor exposes the watershed polygons with GRIDCODE as the value field used for
        ' rasterization.
        pFcDesc.Create(m_pWSDFL.FeatureClass, Nothing, "GRIDCODE")

        ' Cell size and extent come from the flow-accumulation grid; the environment becomes the
        ' default until it is restored after the DEM clip.
        m_pRAEnv.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, m_pFAgds)
        m_pRAEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pFcDesc, m_pFAgds)
        m_pRAEnv.OutWorkspace = m_pGridWS

        m_pRAEnv.SetAsNewDefaultEnvironment()

        ' m_pConvOp is pointed at the same object as m_pRAEnv, so rasterization uses the settings
        ' just made.
        m_pConvOp = m_pRAEnv

        onProcessing(gxPrg, gxStep, "Creating watershed grids...", 0.0001)
        gxStep += 1
        pSelection = CType(m_pWSDFL, IFeatureSelection)
        ' All watershed polygons are selected before they are converted to the Watershed GRID.
        pSelection.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
        sName = "Watershed"
        sName = ws_uniqueFilename(sWS, sName)
        If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & sName) Then
            My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & sName, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        m_pWSDGDS = m_pConvOp.ToRasterDataset(pFcDesc, "GRID", m_pGridWS, sName).CreateDefaultRaster()
        m_pConvOp = Nothing

        onProcessing(gxPrg, gxStep, "Clipping DEM based on basin", 0.0001)
        gxStep += 1

        m_pExtrOp = New RasterExtractionOp

        m_pRAEnv.OutWorkspace = ras_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mxeRWSType.mxeRWSTypeRaster, False)

        ' The DEM is clipped by the basin feature class, and the result replaces the in-memory
        ' clip once it is saved as the ClipDem GRID.
        m_pClipDEMGDS = m_pExtrOp.Raster(m_sdemgds, pFc)

        'save clipdem
        sName = "ClipDem"
        sName = ws_uniqueFilename(sWS, sName)
        If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & sName) Then
            My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & sName, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        pSaveAs = CType(m_pClipDEMGDS, ISaveAs)
        m_pClipDEMGDS = pSaveAs.SaveAs(sName, m_pGridWS, "GRID")

        m_pRAEnv.RestoreToPreviousDefaultEnvironment()

        pFWkSpace = ws_OpenAccessDatabase(m_wsnOutGDB)
        ' Only the first MasterProgress row is read and updated with the watershed and clipped DEM
        ' grid names; an empty table leaves pRow as Nothing and the assignment raises an error.
        pTable = pFWkSpace.OpenTable("MasterProgress")
        pCursor = pTable.Search(Nothing, False)
        pRow = pCursor.NextRow()
        pRow.Value(pTable.FindField("WshdGrid")) = m_dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_RWSD)
        pRow.Value(pTable.FindField("ClipDemGrid")) = m_dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_RCLIPDEM)

        pRow.Store()

        onProcessing(gxPrg, 14, "Updating streams and outlets...", 0.0001)
        ' Each move puts the layer on top, so the final order from the top is points, reaches,
        ' watersheds, basin.
        m_pMap.MoveLayer(m_pBSNFL, 0)
        m_pMap.MoveLayer(m_pWSDFL, 0)

        m_pMap.MoveLayer(m_pHEFL, 0)
        m_pMap.MoveLayer(m_pMPFL, 0)


        Rend_CreateAndApplyUVRenderer(m_pApp, m_pMPFL, "type")
        Rend_ApplyLyrFile(m_pApp, m_pMPFL, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")
        Rend_ApplyLyrFile(m_pApp, m_pHEFL, "Type", strAppPath & "LayerFiles\Reach.lyr")
        Rend_ApplyLyrFile(m_pApp, m_pBSNFL, "Type", strAppPath & "LayerFiles\Basin.lyr")
        Rend_ApplyLyrFile(m_pApp, m_pWSDFL, "Type", strAppPath & "LayerFiles\Watershed.lyr")
        m_pMxDoc.UpdateContents()

        ' Parameter calculation is enabled while the editing buttons and this delineation button
        ' are disabled.
        frmCalculateParam.Enabled = True

        cmdCalSubbainParam.Enabled = True


        cmdOpenTable.Enabled = False
        cmdAdd.Enabled = False
        cmdRemove.Enabled = False
        cmdRedefine.Enabled = False
        cmdSelect.Enabled = False
        cmdUndo.Enabled = False
        cmdDelineateWatershed.Enabled = False

        ZoomToExtent(m_pApp, m_pWSDFL)

        m_pActView.Refresh()

        gxe_btnIDClicked = mxeBTN.mxeBTN_wsdDelin

        ResetMasterProgress_NewReclass(m_wsnOutGDB)

        ' set the number of subbasins and number of outlets
        pSelection = CType(m_pWSDFL, IFeatureSelection)
        ' Both labels and both persisted counts use the number of watershed polygons after all of
        ' them are selected.
        pSelection.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
        pSelectionQ = pSelection.SelectionSet
        lblSubs.Text = "Number of Subbasins: " & pSelectionQ.Count
        lblOutlets.Text = "Number of Outlets: " & pSelectionQ.Count
        persistvar(gxdic, mxePST.ePST_ntmNumSubs, pSelectionQ.Count)
        persistvar(gxdic, mxePST.ePST_ntmNumOutlets, pSelectionQ.Count)
        gxPrg.Hide()
        gxPrg = Nothing

Out:

        ' Reached after success and after an error; clearing the event flag means the next run
        ' rebuilds streams only if new points are added.
        persistvar(gxdic, mxePST.ePST_eventPointAdded, False)
        'Clear the selection
        pEnumL = m_pMap.Layers(Nothing, True)
        pEnumL.Reset()
        pLayer = pEnumL.Next
        Do Until pLayer Is Nothing
            If TypeOf pLayer Is IFeatureLayer Then
                pSLayer = pLayer
                pSelection = CType(pSLayer, IFeatureSelection)
                pSelection.Clear()
            End If
            pLayer = pEnumL.Next
        Loop

        pGeoDS = Nothing
        pDataSet = Nothing
        pSelection = Nothing
        pSelectionQ = Nothing
        pInFC = Nothing
        pInLayer = Nothing
        pFc = Nothing
        pFeatLayer1 = Nothing
        pFeat2 = Nothing
        pFeatureClass = Nothing
        pPnt = Nothing
        pPntColl = Nothing
        pMultiPnt = Nothing
        OutFeat2 = Nothing
        pFeatClass2 = Nothing
        pInFL2 = Nothing
        pFeatureClass2 = Nothing
        pFeatureLayer2 = Nothing
        pRasterLayer = Nothing
        pInPointColl = Nothing

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Me.WindowState = FormWindowState.Minimized
        Me.WindowState = FormWindowState.Normal

        ' The completion message is shown only when the error handler did not run.
        If Not isErrMsg Then MsgBox("Watershed delineation is done.", MsgBoxStyle.Information, "ArcSWAT")

        Exit Sub
ErrHandler:
        ' Reports the error, sets isErrMsg, and jumps to Out so the shared cleanup still runs.
        Call ErrHandler(Err.Number, Err.Description, "watershed delineation", "Delineate watershed", gxerl)
        MsgBox("Watershed delineaton is failed", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
        isErrMsg = True
        GoTo Out

    End Sub

#End Region


End Class
