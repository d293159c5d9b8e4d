' Runs the subbasin-parameter step of watershed delineation. When the second stream-definition
' option is chosen, it first turns the watershed polygons into a GRID and clips the DEM to them.
' It then computes subbasin and reach parameters and exports the watershed, reach, outlet and
' monitoring-point feature classes into the project geodatabase. It links these by outlet IDs,
' writes a topographic report and shapefiles, and deletes intermediate datasets. The form-level
' layers and rasters (m_pWSDFL, m_pHEFL, m_pMPFL, the DEM grids) must already be set by earlier
' steps, and they are reassigned here to the exported layers. After the size check, every exit
' passes through ExitSub, where selections are cleared and DatasetCleanUp is called.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.Geoprocessor
Imports Microsoft.VisualBasic.FileIO
Imports ESRI.ArcGIS.GeoAnalyst

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The numeric labels on the lines below feed Err.Erl in errhand. Several calls depend on their
    ''' order: the export steps delete and replace the layer fields, so anything after an export
    ''' works on the new layer. The SetParameters2 result decides whether the later export and
    ''' cleanup steps run.
    ''' </summary>
    Private Sub cmdCalSubbainParam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalSubbainParam.Click

        '####################################################################################################
        '### name: cmdCalSubbainParam_Click
        '### desc: Calculate reach, subbasin, and outlet parameters
        '### doing Setting Attribute here rather than clicking Define Outlet button
        '####################################################################################################
        Dim bReturn As Boolean
1:          On Error GoTo errhand

        Dim pCursor As ICursor
        Dim dataset As IDataset
        ' Receives the feature class returned by each export call in turn; each one is wrapped in
        ' a new layer at once.
        Dim m_pFCls As IFeatureClass
        ' One selection handle reused for several layers: the watershed layer, then the outlet
        ' point layer, then each layer cleared at ExitSub.
        Dim m_pWSDFSel As IFeatureSelection
        ' Set to the workspace from ws_OpenAccessDatabase on m_wsnOutGDB, which holds the
        ' MasterProgress table.
        Dim m_pWksFact As IFeatureWorkspace
        Dim m_pTable As ITable

        ' Used only for the exterior-outlet shapefile filter near the end; pQFilt serves every
        ' other query.
        Dim pQF As QueryFilter
        ' Reassigned and given new where clauses several times, so each use sets its own clause
        ' before the call.
        Dim pQFilt As IQueryFilter
        Dim pRow As IRow

        ' Copy of the grid workspace path, taken once and passed to ws_uniqueFilename for the
        ' Watershed and ClipDem names.
        Dim m_sGridPath As String

        Dim pSaveAs As ISaveAs
        ' Square of m_dblXYUnit; for example, a factor of 3 gives 9.
        Dim m_dblAreaWD As Double
        ' Selection of the outlet points of types T, W, L or O, so that only those go into the
        ' outlet export.
        Dim pSelSet As ISelectionSet

        ' Feature layer over the reach feature class chosen by m_bInlandExist, handed to
        ' UpdateSubbasinCode.
        Dim pTempLyr As ILayer

        ' Byte length divided by 1,048,576 gives MB as a Double, then rounded into Int64; a
        ' 1,600,000,000-byte file gives about 1525.9, stored as 1526.
        Dim FileSize As System.Int64 = My.Computer.FileSystem.GetFileInfo(m_wsnOutGDB).Length / (1024 * 1024)
        ' The prompt appears at 1500 MB or more; below that the step goes ahead without asking.
        If FileSize >= 1500 Then
            If MsgBox("Your SWAT project database is " & FileSize & " MB in size. It is suggested that you compact the database before proceeding with this operation. Would you like to stop and manually compact?", MsgBoxStyle.YesNo, "ArcSWAT") = MsgBoxResult.Yes Then
                ' Leaves before any work, progressor or error handler is used, so ExitSub and
                ' DatasetCleanUp do not run on this path.
                Return
            End If
        End If
2:
3:
4:
5:
6:
7:          m_sGridPath = m_pGridWS.PathName
8:
9:
10:
11:
12:         GC.Collect()
13:
14:
15:         RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mxeWSType.mxeWSTypeRaster), ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mxeWSType.mxeWSTypeFGDB))
17:
18:
19:         ResetMasterProgress_NewReclass(m_wsnOutGDB)
20:
21:
22:         lblOutlets.Text = "Number of Outlets: " & gxdic.Item((mxePST.ePST_ntmNumOutlets))
23:         lblSubs.Text = "Number of Subbasins: " & gxdic.Item((mxePST.ePST_ntmNumSubs))
24:
25:
26:
27:         'Instantiate QueryFilter
28:         pQFilt = New QueryFilter
29:
30:
31:
32:
33:
34:
35:
36:         'Setup RasterAnalysisOps
37:         If m_tdemgds Is Nothing Then
38:             m_pHydroOp = setRAOperator(mxeSAOp.mxeSAOpHydro, m_pRAEnv, m_sdemgds, m_pGridWS)
39:             m_pConvOp = setRAOperator(mxeSAOp.mxeSAOpCVS, m_pRAEnv, m_sdemgds, m_pGridWS)
40:
        Else
41:             m_pHydroOp = setRAOperator(mxeSAOp.mxeSAOpHydro, m_pRAEnv, m_tdemgds, m_pGridWS)
42:             m_pConvOp = setRAOperator(mxeSAOp.mxeSAOpCVS, m_pRAEnv, m_tdemgds, m_pGridWS)
43:
        End If
44:
45:
46:         gxPrg = setupProgressor(m_pApp, 14)
47:         gxPauseTime = 0.01
48:         gxStep = 1
49:
50:
51:         If optStreamDef(1).Checked Then
            '//perform drainage-enforcement routines
            If chkSkipLongPath.Checked = False Then
                ' DEM processing is skipped when the checkbox is set; the same checkbox later
                ' decides whether m_pFDgds is passed to SetParameters.
                ProcessDEM()
            End If

            '//add drainage lines from upstream point sources
            If chkAllPntSrc.Checked Then
                'all points are added at reach based extraction
                AddPntSrcsToAll("WDREACH", "User")
            End If
52:
53:             Table_AddField(m_pHEFL.FeatureClass, "AreaC", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
54:             Table_AddField(m_pHEFL.FeatureClass, "Len2", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
55:
56:
57:             onProcessing(gxPrg, gxStep, "Setting outlet attributes...", 0.0001)
58:             pQFilt = New QueryFilter
59:             pQFilt.WhereClause = "Type = " & "'P'" & " or " & "Type = " & "'D'"
60:             SetPointIDfromStreamArcID2(m_pHEFL, m_pMPFL, pQFilt, m_dblCellsize / 100)
61:             mSWPoints.SetGridCode(m_pWSDFL, m_pMPFL, pQFilt)
            ' Runs after the P and D points have their stream IDs and grid codes, so the point
            ' sources left are those already tied to reaches and subbasins.
            DeleteUnnecessaryPointSourcePoints(m_pHEFL, m_pMPFL, m_pWSDFL)
62:
63:
64:             'Set the extent for the layers
            ' The descriptor reads the watershed polygons through their GRIDCODE field, so the
            ' raster made from it stores each subbasin's grid code in its cells. It also sets the
            ' extent used below.
            Dim pFCDesc As IFeatureClassDescriptor
65:             pFCDesc = New FeatureClassDescriptor
66:             pFCDesc.Create(m_pWSDFL.FeatureClass, Nothing, "GRIDCODE")
67:
68:
69:
70:             If Not m_tdemgds Is Nothing Then
71:                 m_pRAEnv.SetCellSize(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, m_tdemgds)
72:                 m_pRAEnv.SetExtent(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, pFCDesc, m_tdemgds)
73:
            Else
74:                 m_pRAEnv.SetCellSize(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, m_sdemgds)
75:                 m_pRAEnv.SetExtent(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, pFCDesc, m_sdemgds)
76:
            End If
77:             'Convert the FCs to GRIDs
78:             m_pRAEnv.OutWorkspace = m_pGridWS
79:             m_pRAEnv.SetAsNewDefaultEnvironment()
            ' The operators are built again after the new default environment is set, so they use
            ' the watershed extent and DEM cell size, not the settings in place when they were
            ' first made.
            If m_tdemgds Is Nothing Then
                m_pHydroOp = setRAOperator(mxeSAOp.mxeSAOpHydro, m_pRAEnv, m_sdemgds, m_pGridWS)
                m_pConvOp = setRAOperator(mxeSAOp.mxeSAOpCVS, m_pRAEnv, m_sdemgds, m_pGridWS)
            Else
                m_pHydroOp = setRAOperator(mxeSAOp.mxeSAOpHydro, m_pRAEnv, m_tdemgds, m_pGridWS)
                m_pConvOp = setRAOperator(mxeSAOp.mxeSAOpCVS, m_pRAEnv, m_tdemgds, m_pGridWS)
            End If
81:
82:
83:             onProcessing(gxPrg, gxStep, "Creating watershed grids...", 0.0001)
84:             gxStep = gxStep + 1
85:             '//Convert Watershed features to a Grid
86:             m_pWSDFSel = m_pWSDFL
87:             m_pWSDFSel.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
88:
89:
90:
91:
92:
            ' Reused for both the Watershed and ClipDem grid names.
            Dim sName As String
93:             sName = "Watershed"
94:             sName = ws_uniqueFilename(m_sGridPath, sName, "")
            ' Any folder already at the path built from the workspace path and this name is
            ' removed with its contents, so the GRID write does not run into an existing
            ' directory.
            If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & sName) Then
                My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & sName, DeleteDirectoryOption.DeleteAllContents)
            End If
            ' The watershed raster is written as an ESRI GRID, given a raster table, and kept in
            ' m_pWSDGDS as its default raster. It is used by SetParameters and, after conversion,
            ' by the topographic report.
            Dim ras_out As ESRI.ArcGIS.Geodatabase.IRasterDataset
95:             ras_out = m_pConvOp.ToRasterDataset(pFCDesc, "GRID", m_pGridWS, sName)
            ' Builds the attribute table of the new GRID on disk, before its default raster is
            ' taken.
            BuildRasterTable(m_pGridWS.PathName & sName)
96:             m_pWSDGDS = ras_out.CreateDefaultRaster()
97:
98:             ras_out = Nothing
99:             m_pConvOp = Nothing
100:
101:            '//extract DEM grid based on the subbasin boundary
102:            onProcessing(gxPrg, gxStep, "Clipping DEM based on basin", 0.0001)
103:            gxStep = gxStep + 1
104:
105:            m_pExtrOp = New RasterExtractionOp
106:            m_pRAEnv.OutWorkspace = ras_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mxeRWSType.mxeRWSTypeRaster, False)
107:
108:
109:            m_pClipDEMGDS = m_pExtrOp.Raster(m_sdemgds, m_pWSDFL.FeatureClass)
110:
111:            sName = "ClipDem"
112:            sName = ws_uniqueFilename(m_sGridPath, sName, "")
            ' Clears a leftover ClipDem folder in the same way before SaveAs writes the clipped
            ' DEM, which was cut from m_sdemgds using the watershed polygons.
            If My.Computer.FileSystem.DirectoryExists(m_pGridWS.PathName & sName) Then
                My.Computer.FileSystem.DeleteDirectory(m_pGridWS.PathName & sName, DeleteDirectoryOption.DeleteAllContents)
            End If
113:            pSaveAs = m_pClipDEMGDS
114:            m_pClipDEMGDS = pSaveAs.SaveAs(sName, m_pGridWS, "GRID")
115:
116:
117:            m_pRAEnv.RestoreToPreviousDefaultEnvironment()
118:            'Modify Master progress for watershed and clipdem grid
119:            m_pWksFact = ws_OpenAccessDatabase(m_wsnOutGDB)
120:            m_pTable = m_pWksFact.OpenTable("MasterProgress")
121:            pCursor = m_pTable.Search(Nothing, False)
122:            pRow = pCursor.NextRow
123:            pRow.Value(m_pTable.FindField("WshdGrid")) = m_dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_RWSD)
124:            pRow.Value(m_pTable.FindField("ClipDemGrid")) = m_dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_RCLIPDEM)
125:            pRow.Store()
            ' Frees the COM cursor once the first MasterProgress row has stored the watershed and
            ' clipped-DEM dataset names. Only that first row is read; if the table is empty, pRow
            ' is Nothing and the write raises an error that goes to errhand.
            If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
            ' Drops the managed reference too, so pCursor can be reused for the second
            ' MasterProgress update.
            pCursor = Nothing
126:
127:
        End If
128:
129:        '//sync the zfactor with zUnit in Reach attribute state
130:        If gxdic.Item(mxePST.ePST_propZfactor) > 0 Then
131:            m_dblZUnit = gxdic.Item(mxePST.ePST_propZfactor)
132:
        End If
133:
134:        GC.Collect()
135:
136:        Cursor.Current = Cursors.WaitCursor
137:
138:        m_pApp.CurrentTool = Nothing
139:
140:
141:        m_dblAreaWD = m_dblXYUnit ^ 2
142:
143:        '// Set the parameter values to the layers
144:
145:        m_pApp.StatusBar.Message(0) = "Adding fields to watershed.."
146:        mSWSubbasins.AddField(m_pWSDFL)
147:
149:        If chkSkipLongPath.Checked = True Then
150:            mSWSubbasins.SetParameters(m_pApp, m_pHEFL, m_sdemrl, Nothing, m_pMPFL, m_pWSDFL, m_pWS, m_dblXYUnit, m_dblZUnit, m_dblCellsize, m_pWSDGDS)
        Else
153:            mSWSubbasins.SetParameters(m_pApp, m_pHEFL, m_sdemrl, m_pFDgds, m_pMPFL, m_pWSDFL, m_pWS, m_dblXYUnit, m_dblZUnit, m_dblCellsize, m_pWSDGDS)
154:
        End If
155:
156:
157:        '//Add field to the hydroedge FeatureClass
158:        m_pApp.StatusBar.Message(0) = "Adding fields to hydroedge.."
159:        mSWFlow.AddField(m_pHEFL)
160:
161:
162:        '//if SetParameters2 returns False the subbasin/Reach parameter set up is not successfully done
163:        m_pApp.StatusBar.Message(0) = "Calculating hydroEdge parameters..."
164:        If SetParameters2(m_pApp, m_sdemrl, m_pHEFL, m_pMPFL, m_pWSDFL, m_dblXYUnit, m_dblZUnit, m_dblCellsize, m_bInlandExist, m_pWS) = False Then
165:            bReturn = True
166:            GoTo ExitSub
167:
        End If
168:
169:        '//Exporting to ArcHydro
170:
171:        m_pApp.StatusBar.Message(0) = "Exporting watershed featurclass into ArcHydro..."
172:        m_pFCls = m_pWS.exportShape2ArcHydro(m_pWSDFL, Nothing, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFWSD, 300000)
173:        m_pMap.DeleteLayer(m_pWSDFL)
174:        m_pWSDFL = m_pWS.createlayer(m_pFCls, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFWSD, True)
175:
176:        '//export Reach feature
177:
178:        m_pApp.StatusBar.Message(0) = "Exporing HydroEdge featureclass into ArcHydro"
179:        m_pFCls = m_pWS.exportShape2ArcHydro(m_pHEFL, Nothing, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFREACH, 200000)
180:        m_pMap.DeleteLayer(m_pHEFL)
181:        m_pHEFL = m_pWS.createlayer(m_pFCls, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFREACH, True)
182:
183:        'export outlets
184:        m_pApp.StatusBar.Message(0) = "Exporing Hydrojunction featureclass into ArcHydro"
185:        pQFilt.WhereClause = "Type = " & "'T'" & " or Type = " & "'W'" & " or Type = " & "'L'" & " or Type = " & "'O'"
186:        m_pWSDFSel = m_pMPFL
187:        m_pWSDFSel.SelectFeatures(pQFilt, esriSelectionResultEnum.esriSelectionResultNew, False)
188:        pSelSet = m_pWSDFSel.SelectionSet
189:        m_pFCls = m_pWS.exportShape2ArcHydro(m_pMPFL, pSelSet, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFOUTLET, 100000)
190:        m_pMap.DeleteLayer(m_pMPFL)
191:        m_pHJFL = m_pWS.createlayer(m_pFCls, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFOUTLET, True)
192:
193:        On Error Resume Next
194:        Rend_CreateAndApplyUVRenderer(m_pApp, m_pMPFL, "type")
195:        'format MonitoringPoint.lyr
196:        Rend_ApplyLyrFile(m_pApp, m_pMPFL, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")
197:        m_pMxDoc.UpdateContents()
        ' From here on, errors go to errhand again. Only the renderer steps above are
        ' best-effort.
        On Error GoTo errhand
198:
199:
200:        m_pApp.StatusBar.Message(0) = "Updating featureclasses"
201:
202:
203:        Table_AddField((m_pMPFL.FeatureClass), "Subbasin", True, esriFieldType.esriFieldTypeInteger, 5, 0, 0)
204:
205:        '//set the watershed/subbasin
206:
207:
208:        If m_bInlandExist = True Then 'flowdirection need to be changed
209:            pTempLyr = cvs_fc2fl(m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFCREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass))
210:
        Else 'No inland flag
211:            pTempLyr = cvs_fc2fl(m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass))
212:
        End If
213:
214:        UpdateSubbasinCode(m_pApp, m_pMPFL, pTempLyr)
215:
216:
217:        m_pFCls = m_pWS.export2ArcHydro(m_pMPFL, Nothing, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFMP, 400000)
218:        m_pMap.DeleteLayer(m_pMPFL)
219:        m_pMPFL = m_pWS.createlayer(m_pFCls, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFMP, True)
220:
221:        '//set the Outlets LinkNoIN Feature ID
222:        Table_AddField((m_pMPFL.FeatureClass), "OutletID", True, esriFieldType.esriFieldTypeInteger, 6, 0, 0)
223:        SetFieldValue((m_pMPFL.FeatureClass), "OutletID", "Type='L' or Type='T' or Type='O'", (m_pHJFL.FeatureClass), "HydroID", "GRID_CODE", "GRID_CODE")
224:        Table_AddField((m_pHEFL.FeatureClass), "OutletID", True, esriFieldType.esriFieldTypeInteger, 6, 0, 0)
225:        SetFieldValue((m_pHEFL.FeatureClass), "OutletID", "", (m_pHJFL.FeatureClass), "HydroID", "GRID_CODE", "GRID_CODE")
226:        Table_AddField((m_pWSDFL.FeatureClass), "OutletID", True, esriFieldType.esriFieldTypeInteger, 6, 0, 0)
227:        SetFieldValue((m_pWSDFL.FeatureClass), "OutletID", "", (m_pHJFL.FeatureClass), "HydroID", "GRIDCODE", "GRID_CODE")
228:
229:
230:        ZoomToExtent(m_pApp, m_pWSDFL)
231:
232:
233:        GC.Collect()
234:        m_pWSDGDS = cvs_gds2rds(m_pWSDGDS)
235:        If chkTopoRpt.Checked = True Then
236:            TopographicReport(m_pApp, True, m_pClipDEMGDS, m_pWSDGDS, m_pWSDFL, m_pWS, m_dblZUnit)
237:
        Else
238:            TopographicReport(m_pApp, False, m_pClipDEMGDS, m_pWSDGDS, m_pWSDFL, m_pWS, m_dblZUnit)
239:
        End If
240:
241:        '//export shape files
242:        ExportShapefile(m_pMPFL, m_wsnProject + "\Watershed\Shapes", "monitoring_points1", m_pApp)
243:        ExportShapefile(m_pWSDFL, m_wsnProject + "\Watershed\Shapes", "subs1", m_pApp)
244:        ExportShapefile(m_pHEFL, m_wsnProject + "\Watershed\Shapes", "riv1", m_pApp)
245:        'Export only the exterior outlets
246:        pQF = New QueryFilter
247:        pQF.WhereClause = "Type = 'O' or Type = 'L' or Type = 'T'"
248:        Call ExportShapefileSelection(m_pMPFL, pQF, m_wsnProject + "\Watershed\Shapes", "outlets1", m_pApp)
249:
250:        'reload default colors
251:        Rend_ApplyLyrFile(m_pApp, m_pMPFL, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")
252:
253:        Rend_ApplyLyrFile(m_pApp, m_pHJFL, "Type", strAppPath & "LayerFiles\Outlet.lyr")
254:
255:        Rend_ApplyLyrFile(m_pApp, m_pHEFL, "Type", strAppPath & "LayerFiles\Reach.lyr")
256:
257:        Rend_ApplyLyrFile(m_pApp, m_pWSDFL, "Type", strAppPath & "LayerFiles\Watershed.lyr")
258:
259:        If Not m_pILFL Is Nothing Then
260:            Rend_ApplyLyrFile(m_pApp, m_pILFL, "Type", strAppPath & "LayerFiles\Inland.lyr")
261:
        End If
262:
263:
264:        m_pMxDoc.UpdateContents()
265:
266:        'Delete Layers
267:
268:
269:
270:        dataset = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
271:        ws_deletedataset(m_pApp, dataset)
272:        dataset = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFOUTLET, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
273:        ws_deletedataset(m_pApp, dataset)
274:        dataset = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFCREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
275:        ws_deletedataset(m_pApp, dataset)
276:        dataset = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFCWSD, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
277:        ws_deletedataset(m_pApp, dataset)
278:
279:
280:        dataset = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFNOUTLET, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
281:        ws_deletedataset(m_pApp, dataset)
282:        dataset = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFOUTLET, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
283:        ws_deletedataset(m_pApp, dataset)
284:        dataset = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
285:        ws_deletedataset(m_pApp, dataset)
286:        dataset = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFWSD, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
287:        ws_deletedataset(m_pApp, dataset)
288:
289:
290:        If optStreamDef(1).Checked = True Then
291:            cmdStream.Enabled = False
292:
        End If
293:        'Subbasin parameter calculating task is done so activate Reservoir Add tool
294:        cmdResvAdd.Enabled = True
295:        'subparm is done so Disable Subbasin button till delete the Subbasin parameters
296:        cmdCalSubbainParam.Enabled = False
297:        cmdSelect.Enabled = False
298:
299:
300:        persistvar(gxdic, mxePST.ePST_dirtyWSDParams, True)
301:        m_pMap.MoveLayer(m_pMPFL, 0)
302:        ws_deletefile(m_pApp, m_wsnOutGDB, "IUNewOutlet")
303:
304:        'modifying master progress
305:        m_pWksFact = ws_OpenAccessDatabase(m_wsnOutGDB)
306:        m_pTable = m_pWksFact.OpenTable("MasterProgress")
307:        pCursor = m_pTable.Search(Nothing, False)
308:        pRow = pCursor.NextRow
309:        pRow.Value(m_pTable.FindField("DoneWSDDel")) = 1
310:        pRow.Store()
        ' Frees the cursor after DoneWSDDel is set to 1 in the first MasterProgress row, in the
        ' same way as the earlier update.
        If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        pCursor = Nothing
311:
312:        bWshdDone = True
        ' Both flags are set only on the full success path; the SetParameters2 failure path and
        ' errhand jump past them.
        bolSubParms = True
313:
314:        Cursor.Current = Cursors.Default
315:        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
316:        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

' Reached in three ways: falling through after success, SetParameters2 returning False, and
' errhand. bReturn tells them apart.
ExitSub:
        'clear any selection
        m_pWSDFSel = m_pMPFL
        ' Each layer is cast to its selection interface and cleared, including the outlet
        ' selection made for the hydrojunction export.
        m_pWSDFSel.Clear()
        m_pWSDFSel = m_pHEFL
        m_pWSDFSel.Clear()
        m_pWSDFSel = m_pWSDFL
        m_pWSDFSel.Clear()

        ' bReturn starts False and is set True only on the SetParameters2 failure and in errhand,
        ' so the success message shows only after a full run.
        If bReturn = False Then
            Call MsgBox("Subbasin parameter calculation successfully done.", MsgBoxStyle.Information, "ArcSWAT")
            ' The hydrojunction layer's selection is cleared only on this branch.
            m_pWSDFSel = m_pHJFL
            m_pWSDFSel.Clear()
            ' Records the subbasin-parameter button as the last completed step.
            gxe_btnIDClicked = mxeBTN.mxeBTN_SBNParamsCalc
        End If

        ' Runs on all three ExitSub paths, success or failure.
        Call DatasetCleanUp()
        ' Stops the flow from falling into errhand.
        Exit Sub

' Err.Erl gives the last numeric label run before the error. A failure on an unlabeled line, such
' as the directory delete after label 94, is therefore reported as 94.
errhand:
        Call MsgBox("Error: " & Err.Description & vbLf & "Error at line number: " & Err.Erl & vbLf & "Error in cmdCalSubbasinParam", MsgBoxStyle.Information, "ArcSWAT")
        Call MsgBox("Calculation of watershed parameters is failed.", MsgBoxStyle.Exclamation, "ArcSWAT")
        ' Marks failure so ExitSub skips the success message and the hydrojunction selection
        ' clear.
        bReturn = True
        ' Sends failures through the same selection clearing and DatasetCleanUp as the normal
        ' exit.
        GoTo ExitSub

    End Sub

End Class
