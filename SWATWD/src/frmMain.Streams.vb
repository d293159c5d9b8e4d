Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster
Imports VB = Microsoft.VisualBasic
Imports Scripting
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs stream definition in one of two ways. With optStreamDef(0) checked, streams and outlets
    ''' are built from the flow accumulation and flow direction grids. Otherwise outlets are built
    ''' from the user reaches in WDREACH. Both paths then refresh the counts, the layers and the
    ''' persisted flags.
    ''' </summary>
    Private Sub cmdStream_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStream.Click
        Dim hefc As IFeatureClass 'temp hydro network featured class
        Dim pHEDs As IDataset 'temp hydro network grid dataset
        Dim pSchemaLock As ISchemaLock
        Dim pSchemaLock2 As ISchemaLock
        Dim pPointFC As IFeatureClass
        Dim strTAcc As String
        Dim strFlowAcc As String
        Dim strTDir As String
        Dim strFlowDir As String
        Dim pMXDoc As IMxDocument
        Dim pAV As IActiveView
        Dim pGC As IGraphicsContainer
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        Dim pPath As ESRI.ArcGIS.Geometry.IPath
        Dim pRWS As IRasterWorkspace
        Dim pRDS As IRasterDataset
        Dim pField As IField
        Dim pFields As IFields
        Dim pFieldEdit As IFieldEdit
        Dim pFieldsEdit As IFieldsEdit
        Dim pFWS As IFeatureWorkspace
        Dim pPoint As IPoint
        Dim pGeoCol As IGeometryCollection
        Dim pGeoDef As IGeometryDef
        Dim pGeoDefEdit As IGeometryDefEdit
        Dim pOutletFeat As IFeature
        Dim pPtPrj As IPoint
        Dim pPtCol As IPointCollection
        Dim pPolyline As IPolyline
        Dim pInputFeatCur As IFeatureCursor
        Dim pInputFeature As IFeature
        Dim pInFC As IFeatureClass
        Dim pPRatio As IPoint
        Dim pWSF As IWorkspaceFactory
        Dim FieldName As String
        Dim pZAw As IZAware
        Dim pTable As ITable
        Dim pTable2 As ITable

        On Error GoTo ErrorHandler
        m_pMxDoc = m_pApp.Document

        ' Cancel exits here, before RemoveLuLayers removes any layer.
        If gxdic.Item(mxePST.ePST_dirtyStrDef) And optStreamDef(0).Checked Then
            gxMsgRet = MsgBox("If you proceed, the previous watershed delineation will be removed." & vbCrLf & "Continue?", MsgBoxStyle.OkCancel, "ArcSWAT")
            If gxMsgRet = vbCancel Then
                Exit Sub
            Else
                RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mxeWSType.mxeWSTypeRaster), ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mxeWSType.mxeWSTypeFGDB))
                ResetMasterProgress_NewReclass(m_wsnOutGDB)
                'delete all the featureclasses within a featuredataset except the ModelSubbasins, HRUs and outlets(WDoutlet for inlet, observed sources and also HRU based ones and MonitoringPoint for all other cases) featureclasse in case of re-do the stream definition
                m_pWS.deleteDSinAccess(SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
                m_pWS.deleteDSinFDS()
                If Not m_pSLgds Is Nothing Then
                    If System.Runtime.InteropServices.Marshal.IsComObject(m_pSLgds) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_pSLgds)
                    m_pSLgds = Nothing
                End If
                cmdCalSubbainParam.Enabled = False
                'ncessary to make it null to reset its schemalock to avoid error when save project before descretize
                m_pClipDEMGDS = Nothing
                m_pHEFL = Nothing
                m_pMPFL = Nothing
                pMXDoc = CType(m_pApp.Document, IMxDocument)
                'remove all the graphics from the display
                pGC = pMXDoc.FocusMap
                pAV = pMXDoc.FocusMap

                pGC.DeleteAllElements()
            End If
        Else
            ' When nothing is dirty, or reaches are user defined, progress is reset without
            ' asking.
            RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mxeWSType.mxeWSTypeRaster), ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mxeWSType.mxeWSTypeFGDB))
            ResetMasterProgress_NewReclass(m_wsnOutGDB)
        End If
        'remove all of the stream related layers
        If optStreamDef(0).Checked = True Then
            bWshdDone = False
            'remove all invalid layers
            lyr_deleteInvalidLayer(m_pApp)

            pMXDoc = CType(m_pApp.Document, IMxDocument)
            ' The second argument is True, so the search is recursive and a "Reach" layer inside a
            ' group layer is removed too; the match is on the exact name.
            pEnumLayer = pMXDoc.FocusMap.Layers(Nothing, True)
            pLayer = pEnumLayer.Next
            Do While Not pLayer Is Nothing
                If pLayer.Name = "Reach" Then 'remove layer
                    pMXDoc.FocusMap.DeleteLayer(pLayer)
                End If
                pLayer = pEnumLayer.Next
            Loop
            pMXDoc.ActiveView.Refresh()
        End If

        'Check reach source or observed source, this can check only when Reach segment is selected, since WD needs to be changed for change of WD option.  If Wd is different from HD, then HD is deleted when WD changes.
        '''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''Begin Watershed Delineation'''''''''''
        '''''''''''''''''''''''''''''''''''''''''''''''
        Cursor.Current = Cursors.WaitCursor

        'current event ID
        gxe_btnIDClicked = mxeBTN.mxeBTN_strDef
        'reset dirty flags
        persistvar(gxdic, mxePST.ePST_dirtyStrDef, True)        'stream layers are changed

        'setup values for StreamDefinition page
        If optStreamDef(0).Checked = True Then 'hydro delineation
            ' CType throws if the label text is not a whole number, and that error goes to
            ' ErrorHandler before any grid work starts.
            m_lngThreshold = CType(lblThresholdCellNum.Text, Integer)
        End If

        ' Released here as well because the dirty branch above may not have run, so m_pSLgds is
        ' always Nothing before createStream2 gets it.
        If Not m_pSLgds Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(m_pSLgds) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_pSLgds)
            m_pSLgds = Nothing
        End If

        'delineate watershed from hydrologic modeling
        If optStreamDef(0).Checked = True Then
            'clone flow accumulation and flow direction raster grids
            'copy grid to make it a real dataset otherwise stream link function will not work
            Cursor.Current = Cursors.WaitCursor
            pRDS = cvs_gds2rds(m_pFAgds)
            pHEDs = pRDS
            strFlowAcc = pHEDs.Name 'this name has to be 13 characters or fewer in order to work in stream module
            ' The join gives one backslash either way: "C:\g\" or "C:\g" with "fa" both become
            ' "C:\g\fa".
            If Strings.Right(pHEDs.Workspace.PathName, 1) = "\" Then
                strTAcc = pHEDs.Workspace.PathName & pHEDs.Name
            Else
                strTAcc = pHEDs.Workspace.PathName & "\" & pHEDs.Name
            End If

            pRDS = cvs_gds2rds(m_pFDgds)
            pHEDs = pRDS
            strFlowDir = pHEDs.Name 'this name has to be 13 characters or fewer in order to work in stream module
            If Strings.Right(pHEDs.Workspace.PathName, 1) = "\" Then
                strTDir = pHEDs.Workspace.PathName & pHEDs.Name
            Else
                strTDir = pHEDs.Workspace.PathName & "\" & pHEDs.Name
            End If

            hefc = createStream2(m_pApp, strTDir, strTAcc, m_lngThreshold, m_pSLgds, m_pWS, m_pGridWS)
            m_pHEFL = m_pWS.createlayer(hefc, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFREACH, True)
            'make MonitoringPoint layer/feature class
            m_pMPFL = create2(m_pApp, m_pSLgds, strTAcc, m_pWS)

            'create outlets based on stream features
            'This also needs to be run only one time
            pSchemaLock = m_pHEFL.FeatureClass
            ' Both classes hold exclusive locks only until the outlet fields, renderer and point
            ' IDs are set; they are put back to shared locks further down.
            pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            pSchemaLock2 = m_pMPFL.FeatureClass
            pSchemaLock2.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            mSWPoints.AddField(m_pMPFL) 'the add field and schema change should be combined
            mSWPoints.SetParameters(m_pMPFL, m_pGCS, True)
            Rend_CreateAndApplyUVRenderer(m_pApp, m_pMPFL, "Type") 'this is necessary, otherwise, the linked table's Type will be empty
            Rend_ApplyLyrFile(m_pApp, m_pMPFL, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")
            m_pMxDoc.UpdateContents()
            ' The tolerance scales with the cell size; a 30 m cell gives 0.3.
            SetPointIDfromStreamArcID2(m_pHEFL, m_pMPFL, Nothing, m_dblCellsize / 100) 'calculate ratio based on cellsize, since reach may have different number of points than MP
            m_pApp.StatusBar.Message(0) = "Outlets created..."

            pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
            pSchemaLock2.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)

            Call EnableProcedure(True, True, True, True, True, True, True, False, False, False, False)

            'clean up temp cloned grid
            If Not pRDS Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pRDS) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pRDS)
                pRDS = Nothing
            End If
            If Not pHEDs Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pHEDs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pHEDs)
                pHEDs = Nothing
            End If
            ' The flow grids are released and then reopened from storage below, so later snapping
            ' uses the stored datasets. If an open returns Nothing, the member stays Nothing.
            If Not m_pFAgds Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(m_pFAgds) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_pFAgds)
                m_pFAgds = Nothing
            End If
            If Not m_pFDgds Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(m_pFDgds) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_pFDgds)
                m_pFDgds = Nothing
            End If

            'create the flowacc and flowdir geodatasets again for stream snapping applications
            pRWS = m_pGridWS
            ' A path containing ".mdb" opens from m_pRGDBWS under the fixed names "FlowAcc" and
            ' "FlowDir". Any other path opens by the dataset's own name from the grid workspace.
            If InStr(strTAcc, ".mdb") > 0 Then
                pRDS = m_pRGDBWS.OpenRasterDataset("FlowAcc")
            Else
                pRDS = pRWS.OpenRasterDataset(strFlowAcc)
            End If

            If Not pRDS Is Nothing Then
                m_pFAgds = cvs_rds2r(pRDS)
            End If
            If InStr(strTDir, ".mdb") > 0 Then
                pRDS = m_pRGDBWS.OpenRasterDataset("FlowDir")
            Else
                pRDS = pRWS.OpenRasterDataset(strFlowDir)
            End If

            If Not pRDS Is Nothing Then
                m_pFDgds = cvs_rds2r(pRDS)
            End If

            pRDS = Nothing
            '''''''''''''''''''''''''''''''''''''
        Else 'based upon user defined points
            'based upon user defined points

            'first, create a point feature class for the user identified outlets
            Cursor.Current = Cursors.WaitCursor

            pWSF = New AccessWorkspaceFactory
            ' m_wsnOutGDB is opened as a personal geodatabase; WDREACH has to exist in this same
            ' workspace.
            pFWS = pWSF.OpenFromFile(m_wsnOutGDB, 0) 'access workspace name
            'check whether outlet file exists, if yes, drop it
            On Error Resume Next
            pInFC = pFWS.OpenFeatureClass("WDOUTLET")
            If Not pInFC Is Nothing Then
                ws_deletedataset(m_pApp, pInFC) 'remove the original dataset for override purpose
            End If
            ' ErrorHandler is turned back on for the rest of this sub, so errors from here on
            ' reach the cleanup under EndSub.
            On Error GoTo ErrorHandler
            'defien output outlet featureclass
            'outlets fields
            pFields = New Fields
            pFieldsEdit = pFields
            ' The count must match indices 0 to 10 below. The copy loop writes by index (2, 3, 4,
            ' 5, 10), so reordering fields changes what lands where.
            pFieldsEdit.FieldCount = 11
            '"FID", "Shape", "POINTID", "GRID_CODE", "Xpr", "Ypr", "Lat", "Long", "Elev", "Name", "Type"
            'FID
            FieldName = "FID"
            pField = New ESRI.ArcGIS.Geodatabase.Field
            pFieldEdit = CType(pField, IFieldEdit)
            With pFieldEdit
                .Length = 4
                .Precision = 0
                .Scale = 0
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeOID
            End With
            pFieldsEdit.Field(0) = pField

            'Shape
            pGeoDef = New GeometryDef
            pGeoDefEdit = pGeoDef
            With pGeoDefEdit
                .GeometryType = esriGeometryType.esriGeometryPoint
                .SpatialReference = m_pSR
            End With

            FieldName = "Shape"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeGeometry
            End With
            pFieldEdit.GeometryDef = pGeoDef
            pFieldsEdit.Field(1) = pField

            'POINTID pour grid code for now
            FieldName = "POINTID"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeInteger
            End With
            pFieldsEdit.Field(2) = pField

            'GRID_CODE
            FieldName = "GRID_CODE"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeInteger
            End With
            pFieldsEdit.Field(3) = pField

            'Xpr
            FieldName = "Xpr"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeDouble
            End With
            pFieldsEdit.Field(4) = pField

            'Ypr
            FieldName = "Ypr"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeDouble
            End With
            pFieldsEdit.Field(5) = pField

            'Lat
            FieldName = "Lat"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeDouble
            End With
            pFieldsEdit.Field(6) = pField

            'Long
            FieldName = "Long_"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeDouble
            End With
            pFieldsEdit.Field(7) = pField

            'Elev
            FieldName = "Elev"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeDouble
            End With
            pFieldsEdit.Field(8) = pField

            'Name
            FieldName = "Name"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 24 'get according to our defined fields
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(9) = pField

            'Type
            FieldName = "Type"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                ' Five characters is enough for the "L" written below.
                .Length = 5 'get according to our defined fields
                .AliasName = FieldName
                .Name = FieldName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(10) = pField

            pFWS.CreateFeatureClass("WDOUTLET", pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")

            'open the input reaches and the new outlet feature class
            pInFC = pFWS.OpenFeatureClass("WDREACH")
            pPointFC = pFWS.OpenFeatureClass("WDOUTLET")

            ' The input's columns 2 and 3 are copied as POINTID and GRID_CODE, so WDREACH must
            ' keep that field order.
            pInputFeatCur = pInFC.Search(Nothing, False)
            pInputFeature = pInputFeatCur.NextFeature
            Do Until pInputFeature Is Nothing
                pPolyline = pInputFeature.Shape
                pPoint = New ESRI.ArcGIS.Geometry.Point
                pPtCol = pPolyline
                pGeoCol = pPolyline
                ' A single-part reach gets its point 1.6 cells short of its end, measured from the
                ' start. For example, with a 30 m cell and a 500 m reach the point is at 452, 48
                ' from the end. A reach of 48 or less gets its midpoint instead.
                If pGeoCol.GeometryCount = 1 Then
                    If pPolyline.Length > 1.6 * m_dblCellsize Then
                        pPolyline.QueryPoint(esriSegmentExtension.esriExtendAtFrom, pPolyline.Length - 1.6 * m_dblCellsize, False, pPoint) 'make the point next to the outlet
                    Else
                        pPolyline.QueryPoint(esriSegmentExtension.esriExtendAtFrom, pPolyline.Length * 0.5, False, pPoint) 'make the point next to the outlet
                    End If
                Else
                    'merge multipart reach to form one polyline
                    pPtCol = New ESRI.ArcGIS.Geometry.Multipoint
                    For i = 0 To pGeoCol.GeometryCount - 1
                        pPath = pGeoCol.Geometry(i)
                        pPtCol.AddPoint(pPath.FromPoint)
                    Next
                    For i = 0 To pGeoCol.GeometryCount - 1
                        pPath = pGeoCol.Geometry(i)
                        pPRatio = pPath.ToPoint
                        For j = 0 To pPtCol.PointCount - 1
                            pPtPrj = pPtCol.Point(j) 'use projected to calculate, unprojected for writting
                            If pPRatio.X = pPtPrj.X And pPRatio.Y = pPtPrj.Y Then Exit For
                        Next
                        If j = pPtCol.PointCount Then Exit For
                    Next

                    ' pPath here is the part whose end is not the start of any other part.
                    If pPolyline.Length > 1.6 * m_dblCellsize Then
                        pPath.QueryPoint(esriSegmentExtension.esriExtendAtFrom, pPath.Length - 1.6 * m_dblCellsize, False, pPoint) 'make the point next to the outlet
                    Else
                        pPath.QueryPoint(esriSegmentExtension.esriExtendAtFrom, pPolyline.Length * 0.5, False, pPoint) 'make the point next to the outlet
                    End If
                End If
                'get rid of Z values
                pZAw = pPoint
                ' The outlet class's geometry def never sets HasZ, so Z values are dropped before
                ' the shape is stored.
                If pZAw.ZAware = True Then
                    pZAw.DropZs()
                    pZAw.ZAware = False
                End If

                pOutletFeat = pPointFC.CreateFeature()
                pOutletFeat.Shape = pPoint

                'copy values from inlet to outlet
                pOutletFeat.Value(2) = pInputFeature.Value(2) 'POINTID
                pOutletFeat.Value(3) = pInputFeature.Value(3) 'GRID_CODE
                pOutletFeat.Value(4) = pPoint.X 'Xpr
                pOutletFeat.Value(5) = pPoint.Y 'Ypr
                pOutletFeat.Value(10) = "L" 'type

                pOutletFeat.Store()
                pInputFeature = pInputFeatCur.NextFeature
            Loop
            If System.Runtime.InteropServices.Marshal.IsComObject(pInputFeatCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pInputFeatCur)
            pInputFeatCur = Nothing

            'create layer and link table for the outlets
            'create the layers which will be used in editing subbasins
            m_pMPFL = m_pWS.createlayer(pPointFC, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFOUTLET, True)
            'int layer name
            m_pMPFL.Name = "MonitoringPoint"

            Rend_ApplyLyrFile(m_pApp, m_pMPFL, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")

            Call EnableProcedure(True, True, True, True, True, True, False, False, True, False, False)
        End If

        pTable = m_pMPFL.FeatureClass 'outlet file
        If optStreamDef(0).Checked = True Then
            ' In grid mode the subbasin count is blank, because subbasins are not built yet. In
            ' reach mode it comes from m_pWSDFL and is persisted.
            lblOutlets.Text = "Number of Outlets: " & CStr(pTable.RowCount(Nothing))
            lblSubs.Text = "Number of Subbasins: "
        Else
            pTable2 = m_pWSDFL.FeatureClass
            lblOutlets.Text = "Number of Outlets: " & CStr(pTable.RowCount(Nothing))
            lblSubs.Text = "Number of Subbasins: " & CStr(pTable2.RowCount(Nothing))
            persistvar(gxdic, mxePST.ePST_ntmNumSubs, pTable2.RowCount(Nothing))
        End If
        'display watershed data
        ZoomToExtent(m_pApp, m_pHEFL)   'hydro editing network for outlets, so we zoom to this layer
        If optStreamDef(0).Checked = True Then
            Rend_ApplyLyrFile(m_pApp, m_pHEFL, "Type", strAppPath & "LayerFiles\Reach.lyr") 'reload reach layer file
        End If

        m_pMxDoc.UpdateContents()
        m_pMxDoc.ActivatedView.Refresh()
        m_pMxDoc.UpdateContents()

        'reset dirty flags
        persistvar(gxdic, mxePST.ePST_dirtyStrDef, True)        'stream layers are changed
        persistvar(gxdic, mxePST.ePST_dirtyWSDDelin, False)      'watershed delineation is changed
        persistvar(gxdic, mxePST.ePST_dirtyWSDParams, False)    'watershed parameters are potentially changed

        persistvar(gxdic, mxePST.ePST_ntmNumOutlets, pTable.RowCount(Nothing))

        Cursor.Current = Cursors.Default
        MsgBox("End of stream preprocessing.", MsgBoxStyle.Information, "ArcSWAT")
        frmMainForm.WindowState = FormWindowState.Normal
        ' This is set only on the success path; ErrorHandler falls through to EndSub without
        ' setting it.
        gx_bUpdateStreamlink = True

        GoTo EndSub
ErrorHandler:
        If Not pSchemaLock Is Nothing Then pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
        If Not pSchemaLock2 Is Nothing Then pSchemaLock2.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
        Call ErrHandler(Err.Number, Err.Description, "Watershed delineation", "streamDef", gxerl)
EndSub:
        ' Runs on both the success and the error path, so the form always ends in the Normal
        ' state.
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Setting the other two options to False fires their handlers too, but those do nothing for an
    ''' unchecked sender, so there is no loop.
    ''' </summary>
    Private Sub optInlet_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optInlet.CheckedChanged
        If eventSender.Checked Then
            optOutlet.Checked = False
            optInlet.Checked = True
            optPntSource.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors optInlet: checking this option clears optInlet and optPntSource.
    ''' </summary>
    Private Sub optOutlet_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optOutlet.CheckedChanged
        If eventSender.Checked Then
            optInlet.Checked = False
            optOutlet.Checked = True
            optPntSource.Checked = False
        End If
    End Sub

End Class
