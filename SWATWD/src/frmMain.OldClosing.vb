' Runs a shutdown sequence that tidies the scratch grid workspace holding the watershed rasters,
' then copies those rasters into a raster geodatabase. For each of ten base names it asks
' mAGUtil.ws_uniqueFilename for a name in the grid workspace path and reads a numeric suffix from
' the result. When that suffix's last digit is above 1, it deletes the base grid and the lower
' numbered copies and renames the highest copy to the base name. The form fields holding each
' raster (m_*gds) and its map layer (m_*rl) are released before the grid is deleted and rebuilt
' from the surviving dataset afterwards. The export phase repeats that release, copy, delete and
' rebuild pattern with ISaveAs into m_pRGDBWS, under a progress dialog and a wait cursor.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.DataManagementTools
Imports System.IO
Imports ESRI.ArcGIS.esriSystem

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'OBSOLETE generic close sub
    Private Sub OnClosingOLD()
        '3.3 SCRATCH WORKSPACE DATASET DELETION ROUTINE
        '3.3.1 DELETE SOURCE DEM IF IT EXISTS AND RECREATE IF NECESSARY
        '3.3.2 DELETE MASK IF IT EXISTS AND RECREATE IF NECESSARY
        '3.3.3 DELETE FILLDEM IF IT EXISTS AND RECREATE IF NECESSARY
        '3.3.4 DELETE FLOWDIR IF IT EXISTS AND RECREATE IF NECESSARY
        '3.3.5 DELETE FLOWACC IF IT EXISTS AND RECREATE IF NECESSARY
        '3.3.6 DELETE TARGETDEM IF IT EXISTS AND RECREATE IF NECESSARY
        '3.3.7 DELETE STREAMLINK IF IT EXISTS AND RECREATE IF NECESSARY
        '3.3.8 DELETE WATERSHED IF IT EXISTS AND RECREATE IF NECESSARY

        Dim boolCleanupArray(10) As Boolean, intSWATRasterIndex As Integer, iDat As Integer

        ' pDsetLyr is reused for every layer so each one can be disconnected through IDataLayer2
        ' before its raster is deleted; pDs is reused for every IDataset delete or rename.
        Dim pDsetLyr As IDataLayer2, pDs As IDataset

        Dim pProDlg As IProgressDialog2, pProDlgFact As IProgressDialogFactory
        ' Assigning m_pGridWS to an IRasterWorkspace variable casts the scratch grid workspace, so
        ' every OpenRasterDataset call below opens grids from that workspace by name.
        Dim pRasDs As IRasterDataset, pRasWS As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace = m_pGridWS
        Dim pSaveA As ISaveAs, pGeoDs As IGeoDataset, pOutRasDs As IRasterDataset
        Dim pTrackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel, strSplitString As String
        Dim strWSLPath As String

        ' The workspace path is what ws_uniqueFilename is given for every raster name below, so
        ' all the suffix checks look in the same folder.
        strWSLPath = m_pGridWS.PathName

        ' Starts every cleanup flag at True; a flag is set to False later when ws_uniqueFilename
        ' hands back the bare base name for that raster.
        For iDat = 0 To 9
            boolCleanupArray(iDat) = True
        Next iDat

        ''INITIALIZE PROGRESS DIALOGUE TO INFORM USER OF PROGRESS
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The cancel tracker is only needed to build the dialog; cancelling is switched off just
        ' below, so the run always goes on to the end once it starts.
        pTrackCancel = New ESRI.ArcGIS.Display.CancelTracker
        pProDlgFact = New ESRI.ArcGIS.Framework.ProgressDialogFactory
        pProDlg = pProDlgFact.Create(pTrackCancel, m_pApp.hWnd)
        ' With cancel disabled the user cannot stop the run halfway, which could otherwise leave a
        ' grid deleted but not yet renamed.
        pProDlg.CancelEnabled = False
        pProDlg.Title = "Watershed Delineation Shutdown"
        pProDlg.Description = "Cleaning temporary grids ..."
        pProDlg.Animation = esriProgressAnimationTypes.esriProgressSpinner
        ''SOURCEDEM
        strSplitString = "SourceDEM"
        ' The returned name is read as the base name followed by a number. For example,
        ' "SourceDEM3" gives Mid(…,10) = "3", so the index is 2.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        ' An unchanged name means no numbered copy was reported for this raster.
        If strSplitString = "SourceDEM" Then boolCleanupArray(0) = False
        ' The offset 10 is the length of "SourceDEM" plus one, so Mid keeps just the digits. A
        ' bare name gives Val("") = 0 and an index of -1. Each section below uses its own name
        ' length plus one in the same way.
        intSWATRasterIndex = Val(Mid(strSplitString, 10)) - 1
        ' Only the last character is tested. A suffix ending in 0 or 1, or no suffix at all, skips
        ' the reshuffle. For "SourceDEM3" the test is 3 > 1, so the branch runs.
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            m_pMap.DeleteLayer(m_sdemrl)
            ' The layer is removed from the map, disconnected and its COM wrapper released, and
            ' the cached raster is released too. This happens before Delete so that nothing in the
            ' form still points at the grid being removed.
            pDsetLyr = m_sdemrl
            pDsetLyr.Disconnect()
            If Marshal.IsComObject(m_sdemrl) Then Marshal.ReleaseComObject(m_sdemrl)
            m_sdemrl = Nothing
            If Marshal.IsComObject(m_sdemgds) Then Marshal.ReleaseComObject(m_sdemgds)
            m_sdemgds = Nothing
            ' Deletes the current base grid first, so the name is free for the rename below.
            pDs = pRasWS.OpenRasterDataset("SourceDem")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                pDs = pRasWS.OpenRasterDataset("SourceDem" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            ' The highest remaining copy takes over the base name. The raster field and the layer
            ' are then rebuilt from it, and the layer is moved back to the top of the map.
            pDs = pRasWS.OpenRasterDataset("SourceDem" & CStr(intSWATRasterIndex))
            pDs.Rename("SourceDem")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_sdemgds = pRasWS.OpenRasterDataset("SourceDem").CreateDefaultRaster
            ''ADD NEW SOURCEDEM
            m_sdemrl = mAGUtil.lyr_create(m_pApp, m_sdemgds, "SourceDEM", True, False)
            m_pMap.MoveLayer(m_sdemrl, 0)
        End If
        ''MASK
        strSplitString = "Mask"
        ' Same steps as SourceDEM. "Mask" has four letters, so the digits start at position 5.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        If strSplitString = "Mask" Then boolCleanupArray(1) = False
        intSWATRasterIndex = Val(Mid(strSplitString, 5)) - 1
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            m_pMap.DeleteLayer(m_maskrl)
            ' Only the layer object is cached for Mask, so only the layer is disconnected and
            ' released before the grid is deleted.
            pDsetLyr = m_maskrl
            pDsetLyr.Disconnect()
            If Marshal.IsComObject(m_maskrl) Then Marshal.ReleaseComObject(m_maskrl)
            m_maskrl = Nothing
            ' Deletes the base Mask grid so the highest numbered copy can be renamed onto it.
            pDs = pRasWS.OpenRasterDataset("Mask")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                ' Deletes Mask1 up to Mask(index-1). The copy numbered index survives and is
                ' renamed below.
                pDs = pRasWS.OpenRasterDataset("Mask" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            pDs = pRasWS.OpenRasterDataset("Mask" & CStr(intSWATRasterIndex))
            pDs.Rename("Mask")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            pGeoDs = pRasWS.OpenRasterDataset("Mask")
            ''ADD NEW MASK
            m_maskrl = mAGUtil.lyr_create(m_pApp, pGeoDs, "Mask", True, False)
            ' The rebuilt Mask layer goes to index 1, just under SourceDEM, which was moved to
            ' index 0 earlier.
            m_pMap.MoveLayer(m_maskrl, 1)
        End If
        ''FILL DEM
        strSplitString = "FillDem"
        ' FillDem has no map layer, so only the cached raster field has to be released before the
        ' grid is deleted.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        If strSplitString = "FillDem" Then boolCleanupArray(2) = False
        intSWATRasterIndex = Val(Mid(strSplitString, 8)) - 1
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            If Marshal.IsComObject(m_pFGgds) Then Marshal.ReleaseComObject(m_pFGgds)
            m_pFGgds = Nothing
            pDs = pRasWS.OpenRasterDataset("FillDem")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                pDs = pRasWS.OpenRasterDataset("FillDem" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            ' Renames the highest FillDem copy and rebuilds m_pFGgds from it. A missing copy makes
            ' OpenRasterDataset throw, which ends the whole routine at this point.
            pDs = pRasWS.OpenRasterDataset("FillDem" & CStr(intSWATRasterIndex))
            pDs.Rename("FillDem")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pFGgds = pRasWS.OpenRasterDataset("FillDem").CreateDefaultRaster
        End If
        ''FLOWDIR
        strSplitString = "FlowDir"
        ' FlowDir follows the same pattern as FillDem: there is no layer, and m_pFDgds is released
        ' and then rebuilt.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        If strSplitString = "FlowDir" Then boolCleanupArray(3) = False
        intSWATRasterIndex = Val(Mid(strSplitString, 8)) - 1
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            If Marshal.IsComObject(m_pFDgds) Then Marshal.ReleaseComObject(m_pFDgds)
            m_pFDgds = Nothing
            pDs = pRasWS.OpenRasterDataset("FlowDir")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                pDs = pRasWS.OpenRasterDataset("FlowDir" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            pDs = pRasWS.OpenRasterDataset("FlowDir" & CStr(intSWATRasterIndex))
            pDs.Rename("FlowDir")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pFDgds = pRasWS.OpenRasterDataset("FlowDir").CreateDefaultRaster
        End If
        ''FLOWACC
        strSplitString = "FlowAcc"
        ' FlowAcc holds both a layer (m_farl) and a raster (m_pFAgds). Both are released before
        ' the delete and recreated afterwards.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        If strSplitString = "FlowAcc" Then boolCleanupArray(4) = False
        intSWATRasterIndex = Val(Mid(strSplitString, 8)) - 1
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            pDsetLyr = m_farl
            pDsetLyr.Disconnect()
            If Marshal.IsComObject(m_farl) Then Marshal.ReleaseComObject(m_farl)
            m_farl = Nothing
            If Marshal.IsComObject(m_pFAgds) Then Marshal.ReleaseComObject(m_pFAgds)
            m_pFAgds = Nothing
            pDs = pRasWS.OpenRasterDataset("FlowAcc")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                pDs = pRasWS.OpenRasterDataset("FlowAcc" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            ' After the rename, m_pFAgds is reopened from the base name and a fresh "fac" layer is
            ' built on it.
            pDs = pRasWS.OpenRasterDataset("FlowAcc" & CStr(intSWATRasterIndex))
            pDs.Rename("FlowAcc")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pFAgds = pRasWS.OpenRasterDataset("FlowAcc").CreateDefaultRaster
            'REDEFINE LAYER
            m_farl = mAGUtil.lyr_create(m_pApp, m_pFAgds, "fac", False, False)
        End If
        ''TARGETDEM
        strSplitString = "TargetDem"
        ' TargetDem is handled like FlowAcc: its layer and raster fields are dropped before the
        ' delete and rebuilt after the rename.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        If strSplitString = "TargetDem" Then boolCleanupArray(5) = False
        intSWATRasterIndex = Val(Mid(strSplitString, 10)) - 1
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            pDsetLyr = m_tdemrl
            pDsetLyr.Disconnect()
            If Marshal.IsComObject(m_tdemrl) Then Marshal.ReleaseComObject(m_tdemrl)
            m_tdemrl = Nothing
            If Marshal.IsComObject(m_tdemgds) Then Marshal.ReleaseComObject(m_tdemgds)
            m_tdemgds = Nothing
            pDs = pRasWS.OpenRasterDataset("TargetDem")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                pDs = pRasWS.OpenRasterDataset("TargetDem" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            pDs = pRasWS.OpenRasterDataset("TargetDem" & CStr(intSWATRasterIndex))
            pDs.Rename("TargetDem")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_tdemgds = pRasWS.OpenRasterDataset("TargetDem").CreateDefaultRaster
            'REDEFINE LAYER
            m_tdemrl = mAGUtil.lyr_create(m_pApp, m_tdemgds, "TargetDEM", False, False)
        End If
        ''STREAMLINK
        strSplitString = "StreamLink"
        ' StreamLink keeps only a raster field, m_pSLgds, which is released and then reopened
        ' after the rename.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        If strSplitString = "StreamLink" Then boolCleanupArray(6) = False
        intSWATRasterIndex = Val(Mid(strSplitString, 11)) - 1
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            If Marshal.IsComObject(m_pSLgds) Then Marshal.ReleaseComObject(m_pSLgds)
            m_pSLgds = Nothing
            pDs = pRasWS.OpenRasterDataset("StreamLink")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                pDs = pRasWS.OpenRasterDataset("StreamLink" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            pDs = pRasWS.OpenRasterDataset("StreamLink" & CStr(intSWATRasterIndex))
            pDs.Rename("StreamLink")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pSLgds = pRasWS.OpenRasterDataset("StreamLink").CreateDefaultRaster
        End If
        ''WATERSHED
        strSplitString = "Watershed"
        ' Watershed follows the same steps. m_pWSDGDS is reopened from the renamed grid at the end
        ' of the branch.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        If strSplitString = "Watershed" Then boolCleanupArray(7) = False
        intSWATRasterIndex = Val(Mid(strSplitString, 10)) - 1
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            If Marshal.IsComObject(m_pWSDGDS) Then Marshal.ReleaseComObject(m_pWSDGDS)
            m_pSLgds = Nothing
            pDs = pRasWS.OpenRasterDataset("Watershed")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                pDs = pRasWS.OpenRasterDataset("Watershed" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            pDs = pRasWS.OpenRasterDataset("Watershed" & CStr(intSWATRasterIndex))
            pDs.Rename("Watershed")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pWSDGDS = pRasWS.OpenRasterDataset("Watershed").CreateDefaultRaster
        End If
        ''CLIPDEM
        strSplitString = "ClipDem"
        ' ClipDem follows the same steps with m_pClipDEMGDS.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        If strSplitString = "ClipDem" Then boolCleanupArray(8) = False
        intSWATRasterIndex = Val(Mid(strSplitString, 8)) - 1
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            If Marshal.IsComObject(m_pClipDEMGDS) Then Marshal.ReleaseComObject(m_pClipDEMGDS)
            m_pClipDEMGDS = Nothing
            pDs = pRasWS.OpenRasterDataset("ClipDem")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                pDs = pRasWS.OpenRasterDataset("ClipDem" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            pDs = pRasWS.OpenRasterDataset("ClipDem" & CStr(intSWATRasterIndex))
            pDs.Rename("ClipDem")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pClipDEMGDS = pRasWS.OpenRasterDataset("ClipDem").CreateDefaultRaster
        End If
        '''SLOPE
        strSplitString = "Slope"
        ' Slope has no cached raster or layer in this form, so its branch only deletes grids and
        ' renames one.
        strSplitString = mAGUtil.ws_uniqueFilename(strWSLPath, strSplitString, "")
        If strSplitString = "Slope" Then boolCleanupArray(9) = False
        intSWATRasterIndex = Val(Mid(strSplitString, 6)) - 1
        If Val(VB.Right(strSplitString, 1)) > 1 Then
            '1. Delete current file
            pDs = pRasWS.OpenRasterDataset("Slope")
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            '2. Rename all necessary files
            For iDat = 1 To intSWATRasterIndex - 1
                pDs = pRasWS.OpenRasterDataset("Slope" & CStr(iDat))
                pDs.Delete()
                If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
                pDs = Nothing
            Next iDat
            ' Nothing is reopened after this rename, because no field tracks Slope.
            pDs = pRasWS.OpenRasterDataset("Slope" & CStr(intSWATRasterIndex))
            pDs.Rename("Slope")
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
        End If

        ''Export grids to topoInput raster geodatabase
        pProDlg.Description = "Exporting grids to raster geodatabase ..."
        ' This block runs for both values of bWshdDone, so it takes no account of the watershed
        ' step's state.
        If bWshdDone = True Or bWshdDone = False Then
            '1. Delete sourcedem
            m_pWS.deleteRasterDatasets("OpenDEM")

            ' Each raster is copied with ISaveAs into m_pRGDBWS in "GDB" format, and the scratch
            ' grid is then deleted. The form's field and layer are rebuilt on the copy, so the map
            ' points at the geodatabase raster from then on.
            m_pMap.DeleteLayer(m_sdemrl)
            pDsetLyr = m_sdemrl
            pDsetLyr.Disconnect()
            If Marshal.IsComObject(m_sdemrl) Then Marshal.ReleaseComObject(m_sdemrl)
            m_sdemrl = Nothing
            If Marshal.IsComObject(m_sdemgds) Then Marshal.ReleaseComObject(m_sdemgds)
            m_sdemgds = Nothing
            ' Opens the base name left by the first phase, so this relies on that phase having
            ' renamed copies onto the base names.
            pRasDs = pRasWS.OpenRasterDataset("SourceDem")
            pSaveA = pRasDs
            ' The copy keeps the same name in the geodatabase. SaveAs returns the new dataset,
            ' which is used to rebuild m_sdemgds.
            pOutRasDs = pSaveA.SaveAs("SourceDem", m_pRGDBWS, "GDB")
            ' The source grid is deleted through the IDataset cast of the same object that was
            ' copied, after SaveAs has returned.
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_sdemgds = pOutRasDs.CreateDefaultRaster
            'REDEFINE LAYERS
            m_sdemrl = mAGUtil.lyr_create(m_pApp, m_sdemgds, "SourceDEM", True, False)
            'Add layers to map
            m_pMap.MoveLayer(m_sdemrl, m_pMap.LayerCount - 1)
            ' Only this wrapper of the output dataset is released. The raster made from it stays
            ' in m_sdemgds.
            If Marshal.IsComObject(pOutRasDs) Then Marshal.ReleaseComObject(pOutRasDs)
            pOutRasDs = Nothing

            ' The Mask layer is rebuilt directly on the geodatabase dataset and placed second from
            ' the bottom, just above SourceDEM.
            m_pMap.DeleteLayer(m_maskrl)
            pDsetLyr = m_maskrl
            pDsetLyr.Disconnect()
            If Marshal.IsComObject(m_maskrl) Then Marshal.ReleaseComObject(m_maskrl)
            m_maskrl = Nothing
            pRasDs = pRasWS.OpenRasterDataset("Mask")
            pSaveA = pRasDs
            ' Copies Mask into the geodatabase under the same name before the grid-workspace copy
            ' is deleted.
            pOutRasDs = pSaveA.SaveAs("Mask", m_pRGDBWS, "GDB")
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE LAYERS
            m_maskrl = mAGUtil.lyr_create(m_pApp, pOutRasDs, "Mask", True, False)

            'Add layers to map
            m_pMap.MoveLayer(m_maskrl, m_pMap.LayerCount - 2)
            ' Releases this wrapper of the Mask output now that the layer has been built from it.
            If Marshal.IsComObject(pOutRasDs) Then Marshal.ReleaseComObject(pOutRasDs)
            pOutRasDs = Nothing

            ' FillDem, FlowDir, StreamLink, Watershed and ClipDem have no layer here, so each one
            ' just swaps its raster field to the geodatabase copy.
            pRasDs = pRasWS.OpenRasterDataset("FillDem")
            pSaveA = pRasDs
            pOutRasDs = pSaveA.SaveAs("FillDem", m_pRGDBWS, "GDB")
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pFGgds = pOutRasDs.CreateDefaultRaster
            ' Releases the output wrapper once m_pFGgds has been created from it.
            If Marshal.IsComObject(pOutRasDs) Then Marshal.ReleaseComObject(pOutRasDs)
            pOutRasDs = Nothing

            pRasDs = pRasWS.OpenRasterDataset("FlowDir")
            pSaveA = pRasDs
            pOutRasDs = pSaveA.SaveAs("FlowDir", m_pRGDBWS, "GDB")
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pFDgds = pOutRasDs.CreateDefaultRaster
            If Marshal.IsComObject(pOutRasDs) Then Marshal.ReleaseComObject(pOutRasDs)
            pOutRasDs = Nothing

            ' The FlowAcc layer and raster are dropped before the copy, and a new "fac" layer is
            ' built on the geodatabase raster.
            pDsetLyr = m_farl
            pDsetLyr.Disconnect()
            If Marshal.IsComObject(m_farl) Then Marshal.ReleaseComObject(m_farl)
            m_farl = Nothing
            If Marshal.IsComObject(m_pFAgds) Then Marshal.ReleaseComObject(m_pFAgds)
            m_pFAgds = Nothing
            ' Copies FlowAcc into the geodatabase before the grid-workspace version is deleted.
            pRasDs = pRasWS.OpenRasterDataset("FlowAcc")
            pSaveA = pRasDs
            pOutRasDs = pSaveA.SaveAs("FlowAcc", m_pRGDBWS, "GDB")
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pFAgds = pOutRasDs.CreateDefaultRaster
            'REDEFINE LAYERS
            m_farl = mAGUtil.lyr_create(m_pApp, m_pFAgds, "fac", False, False)
            If Marshal.IsComObject(pOutRasDs) Then Marshal.ReleaseComObject(pOutRasDs)
            pOutRasDs = Nothing

            ' TargetDem gets the same treatment as FlowAcc. The TargetDEM layer is rebuilt on the
            ' geodatabase copy.
            pDsetLyr = m_tdemrl
            pDsetLyr.Disconnect()
            If Marshal.IsComObject(m_tdemrl) Then Marshal.ReleaseComObject(m_tdemrl)
            m_tdemrl = Nothing
            If Marshal.IsComObject(m_tdemgds) Then Marshal.ReleaseComObject(m_tdemgds)
            m_tdemgds = Nothing
            pRasDs = pRasWS.OpenRasterDataset("TargetDem")
            pSaveA = pRasDs
            pOutRasDs = pSaveA.SaveAs("TargetDem", m_pRGDBWS, "GDB")
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_tdemgds = pOutRasDs.CreateDefaultRaster
            'REDEFINE LAYERS
            m_tdemrl = mAGUtil.lyr_create(m_pApp, m_tdemgds, "TargetDEM", False, False)
            If Marshal.IsComObject(pOutRasDs) Then Marshal.ReleaseComObject(pOutRasDs)
            pOutRasDs = Nothing

            ' Copies StreamLink and points m_pSLgds at the geodatabase raster.
            pRasDs = pRasWS.OpenRasterDataset("StreamLink")
            pSaveA = pRasDs
            pOutRasDs = pSaveA.SaveAs("StreamLink", m_pRGDBWS, "GDB")
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pSLgds = pOutRasDs.CreateDefaultRaster
            If Marshal.IsComObject(pOutRasDs) Then Marshal.ReleaseComObject(pOutRasDs)
            pOutRasDs = Nothing

            ' Copies Watershed and points m_pWSDGDS at the geodatabase raster.
            pRasDs = pRasWS.OpenRasterDataset("Watershed")
            pSaveA = pRasDs
            pOutRasDs = pSaveA.SaveAs("Watershed", m_pRGDBWS, "GDB")
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pWSDGDS = pOutRasDs.CreateDefaultRaster
            If Marshal.IsComObject(pOutRasDs) Then Marshal.ReleaseComObject(pOutRasDs)
            pOutRasDs = Nothing

            ' Copies ClipDem and points m_pClipDEMGDS at the geodatabase raster.
            pRasDs = pRasWS.OpenRasterDataset("ClipDem")
            pSaveA = pRasDs
            pOutRasDs = pSaveA.SaveAs("ClipDem", m_pRGDBWS, "GDB")
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
            'REDEFINE DATASET
            m_pClipDEMGDS = pOutRasDs.CreateDefaultRaster
            If Marshal.IsComObject(pOutRasDs) Then Marshal.ReleaseComObject(pOutRasDs)
            pOutRasDs = Nothing

            ' Slope is copied like the others, but no field keeps the result, so only the scratch
            ' grid is deleted afterwards.
            pRasDs = pRasWS.OpenRasterDataset("Slope")
            pSaveA = pRasDs
            pDs = pSaveA.SaveAs("Slope", m_pRGDBWS, "GDB")
            pDs = pRasDs
            pDs.Delete()
            If Marshal.IsComObject(pDs) Then Marshal.ReleaseComObject(pDs)
            pDs = Nothing
        End If
        ' Redraws the map and rebuilds the table of contents, so the swapped and moved layers show
        ' up.
        m_pMxDoc.ActiveView.Refresh()
        m_pMxDoc.UpdateContents()
        ' Closes the dialog and drops its references before the normal cursor is restored.
        pProDlg.HideDialog()
        pTrackCancel = Nothing
        pProDlg = Nothing
        pProDlgFact = Nothing
        ' Restores the pointer that was set to a wait cursor at the start. An exception earlier in
        ' the routine would skip this line and the dialog cleanup above.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub


End Class
