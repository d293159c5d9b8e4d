' Loads a land use or soil dataset and prepares it for lookup on frmLuSoils, following one of
' three option buttons: a layer already in the map (handed to the frmChoose0_a dialog), one or
' more datasets picked from disk, or the statsgo_grd raster from a soils database under
' strSWATAppPath. Raster input is clipped to the watershed feature class sWshdShpName, saved as a
' GRID named sLandName in sTablesLocation and added to the map; vector input is checked, merged
' when several are picked and passed to the frmChoose0_a_1 dialog. For the disk and soils-grid
' choices a common tail then builds the grid's raster table, lists its fields in a combo, writes
' output tables and joins a lookup table to the map layer named sLandName. The work runs through
' module-level state shared with LUGridShp and mSwatUtil (inputArray, AttTablesArray, arrayFields,
' pGeneralRaster, sCaseType, bFlag2), which is reset at the start and partly cleared at the end.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesRaster

''' <summary>
''' Option Strict Off at the top lets the handler assign one ArcObjects interface variable to
''' another (an IRaster to an IRasterBandCollection, a layer to an ITable, an opened name to an
''' IRasterDataset) with no cast; each such assignment is checked only at run time, and a mismatch
''' raises an error that ends in PROC_ERR.
''' </summary>
Public Class frmChoose0
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Only the designer setup runs here; every data operation waits for the Open button.
	''' </summary>
	Public Sub New()
		MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.

    End Sub
#End Region
	''' <summary>
	''' Picks a branch by the checked option button; bFlag2 records whether the shared tail after
	''' the branches must run, and it is False only for the map-layer branch. Any error in a branch
	''' or in the tail jumps to PROC_ERR, so work already done (saved grids, filled arrays, changed
	''' labels) stays as it is.
	''' </summary>
	Private Sub cmdOpen2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen2.Click
1:      On Error GoTo PROC_ERR

2:      Dim pRasLayer As IRasterLayer
3:      Dim pTable As ITable

4:      bPGDBdisk = False
5:
6:      LULSvariables.inputArray = New ESRI.ArcGIS.esriSystem.ArrayClass
7:      LULSvariables.AttTablesArray = New ESRI.ArcGIS.esriSystem.ArrayClass
8:      bResample = False

        ' i counts the datasets picked in the disk branch and is incremented before each name is
        ' stored, so strArray holds names from index 1 up to 50 and element 0 stays empty;
        ' CovDisk, Shpdisk and MergeGrids get that count, and the tail later reuses i as a layer
        ' index.
        Dim i, j, pCount As Integer
        Dim pTable0 As ITable
        Dim pField As IField
        Dim pRaster As ESRI.ArcGIS.Geodatabase.IRaster
        Dim pRasterDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset
        Dim pFieldName As String
        Dim pRasterBandCollection As IRasterBandCollection
        Dim pRaster2 As ESRI.ArcGIS.Geodatabase.IRaster
        Dim pRasterBand As IRasterBand
        Dim pWorkspaceFactory2 As IWorkspaceFactory
        Dim pTable2 As ITable
        Dim pArray As IArray
        Dim pRasWorkspace As IRasterWorkspace
        Dim pMxDoc As IMxDocument
        Dim pWorkspaceFactory3 As IWorkspaceFactory
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pWorkspace As IWorkspace
        ' pFileLocation only carries a text describing a file's role, passed to DeleteExistentFile
        ' along with the file to remove.
        Dim OutputLocationDisk, pFileLocation As String
        Dim k As Integer
9:      Dim strArray(50) As String

10:     If optView.Checked Then 'Load Lu Layer from map
11:         bFlag2 = False
12:         frmChoose0aForm = New frmChoose0_a
13:         frmChoose0aForm.ShowDialog()
            ' Enabled once the map-layer dialog closes; bFlag2 is False on this branch, so the
            ' tail after the branches is skipped.
            LULSvariables.frmLuSoils.cmdLookUpLS.Enabled = True
14:
        ElseIf optDisk.Checked Then  'Open file(s) from disk
15:         bFlag2 = True

            Dim Msg, Style, Title, Result2 As Object
            Dim pGxDialog As IGxDialog
            Dim pEnum As IEnumGxObject
            Dim pGxObject As IGxObject
            Dim boolResult As Boolean
            Dim CoverageName As String
            Dim pGxObjectFilterCollection As IGxObjectFilterCollection
            ' Four filters go into the dialog with the raster one as default; the Name of the
            ' filter active when the dialog closes becomes CoverageType, which every picked item
            ' must match.
            Dim pGxFilterCoverage As IGxObjectFilter
            Dim pGxFilterFC As IGxObjectFilter
            Dim pGxFilterPolygonFC As IGxObjectFilter
            Dim pGxFilterGrid As IGxObjectFilter
            Dim CaseType As String
            ' bolFlagFC is reset for each item and set only for a polygon feature class; it then
            ' makes the stored name the item's parent name and CoverageName the grandparent's full
            ' name, replacing the dialog's final location.
            Dim bolFlagFC As Boolean
            ' Each item's Category is mapped to a plural form and compared with CoverageType; for
            ' example, with a filter named "Raster Datasets", an item of category "Raster Dataset"
            ' becomes "Raster Datasets" and passes, while a "Shapefile" item becomes "Polygon
            ' Feature Classes" and stops the method with the type error. An unlisted category
            ' keeps its own name and passes only if it equals the filter name.
            Dim CoverageType As String
16:
17:
18:         Msg = "Is the grid or the shapefile projected?" & Chr(13) & "(It should be projected before continuing)"
19:         Style = MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation
20:         Title = "Before opening the files..."
21:         Result2 = MsgBox(Msg, Style, Title)
22:
23:         If Result2 = MsgBoxResult.Yes Then
24:
            Else
25:             MsgBox("Please go back and project the grid or shapefile before continuing.", MsgBoxStyle.Information, "ArcSWAT")
26:             Me.Hide()
27:             Me.Close()
28:             Exit Sub
29:
            End If
30:
31:
32:         pGxDialog = New GxDialogClass
33:
34:
35:
36:
37:
38:
39:
40:
41:
43:
44:
45:
46:
47:
48:
49:
50:
51:
52:         pGxFilterCoverage = New GxFilterCoveragesClass
53:         pGxFilterFC = New GxFilterPGDBFeatureClassesClass
54:         pGxFilterPolygonFC = New GxFilterPolygonFeatureClassesClass
55:         pGxFilterGrid = New GxFilterRasterDatasetsClass
56:
57:
58:         pGxObjectFilterCollection = pGxDialog
59:
            'first remove all filters
60:         pGxObjectFilterCollection.RemoveAllFilters()
            'add the filters, the grid filter as the default one shown
61:         pGxObjectFilterCollection.AddFilter(pGxFilterGrid, True)
62:         pGxObjectFilterCollection.AddFilter(pGxFilterPolygonFC, False)
63:         pGxObjectFilterCollection.AddFilter(pGxFilterFC, False)
64:         pGxObjectFilterCollection.AddFilter(pGxFilterCoverage, False)
65:
66:
67:         With pGxDialog
68:             .Title = "Select the file(s)"
69:             .ButtonCaption = "Select"
70:             .AllowMultiSelect = True
71:             .RememberLocation = True
72:
            End With
73:
74:
75:
76:
77:         boolResult = pGxDialog.DoModalOpen(0, pEnum)
78:
79:
80:         CoverageName = pGxDialog.FinalLocation.FullName
81:
82:         If boolResult = False Then Exit Sub
83:
84:
85:
            'Loop through selected files
86:         pEnum.Reset()
87:
88:
89:
90:
91:
            'get the name of the filter (good for conditioning)
92:         CoverageType = pGxDialog.ObjectFilter.Name
93:
94:
95:
96:
97:         i = 0
98:         Do
99:
                'Get next dataset
100:            pGxObject = pEnum.Next
101:            If pGxObject Is Nothing Then
102:                Exit Do
104:
                End If
105:
106:            i = i + 1
107:            CaseType = pGxObject.Category
108:
109:
110:            bolFlagFC = False
111:            Select Case CaseType
                    ' Category names are turned into the plural filter names so the same-type test
                    ' after the Select can compare them.
                    Case "Coverage"
113:                    CaseType = "Coverages"
114:
115:
                    Case "Shapefile"
116:                    CaseType = "Polygon Feature Classes"
117:
118:
                    ' Each raster is wrapped in a temporary layer so CheckVAT can inspect it; a
                    ' False result quits without a message. pGeneralRaster is overwritten for
                    ' every raster item, so after the loop it holds the default raster of the last
                    ' one picked. For "landsoil" each raster layer is also appended to
                    ' AttTablesArray.
                    Case "Raster Dataset"
119:                    Dim pRasterDataset2 As IRasterDataset
120:                    CaseType = "Raster Datasets"
121:
122:                    pRasterDataset2 = pGxObject.InternalObjectName.Open
123:
124:                    Dim pRasterLayer2 As IRasterLayer = New RasterLayerClass
125:                    pRasterLayer2.CreateFromDataset(pRasterDataset2)
                        'CheckVAT verifies if the table has more than 256 attributes
                        'and it exists.  If the vat has more than 256 attributes
                        'the grid used to join tables is going to be converted to grid format
126:
127:
128:                    Dim bVAT As Boolean = LUGridShp.CheckVAT(pRasterLayer2)
129:
130:                    If bVAT = False Then Exit Sub
131:                    pGeneralRaster = pRasterDataset2.CreateDefaultRaster
132:
133:                    If sCaseType = "landsoil" Then
134:
135:                        pTable0 = pRasterLayer2
136:
137:                        AttTablesArray.Add(pTable0)
138:
                        End If
139:
                    ' Personal geodatabase rasters go through the same steps as plain raster
                    ' datasets; each Case block is its own scope, which is why the same local
                    ' names can be declared again here.
                    Case "Personal Geodatabase Raster Dataset"
                        CaseType = "Raster Datasets"
                        Dim pRasterDataset3 As IRasterDataset
                        pRasterDataset3 = pGxObject.InternalObjectName.Open
                        Dim pRasterLayer3 As IRasterLayer = New RasterLayerClass
                        pRasterLayer3.CreateFromDataset(pRasterDataset3)
                        Dim bVAT As Boolean = LUGridShp.CheckVAT(pRasterLayer3)
                        If bVAT = False Then Exit Sub
                        pGeneralRaster = pRasterDataset3.CreateDefaultRaster
                        If sCaseType = "landsoil" Then
                            pTable0 = pRasterLayer3
                            AttTablesArray.Add(pTable0)
                        End If

                    ' File geodatabase rasters also map to "Raster Datasets", so they can be mixed
                    ' with other raster items under a raster filter.
                    Case "File Geodatabase Raster Dataset"
                        CaseType = "Raster Datasets"
                        Dim pRasterDataset3 As IRasterDataset
                        pRasterDataset3 = pGxObject.InternalObjectName.Open
                        Dim pRasterLayer3 As IRasterLayer = New RasterLayerClass
                        pRasterLayer3.CreateFromDataset(pRasterDataset3)
                        Dim bVAT As Boolean = LUGridShp.CheckVAT(pRasterLayer3)
                        If bVAT = False Then Exit Sub
                        pGeneralRaster = pRasterDataset3.CreateDefaultRaster
                        If sCaseType = "landsoil" Then
                            pTable0 = pRasterLayer3
                            AttTablesArray.Add(pTable0)
                        End If
140:
141:
                    ' Overwriting CoverageType as well as CaseType makes the same-type test pass
                    ' for this item whatever filter was active, and routes the whole selection to
                    ' the "Coverages" handling after the loop.
                    Case "Polygon Feature Class"
142:
143:                    CoverageType = "Coverages"
144:                    CaseType = "Coverages"
145:                    bolFlagFC = True
146:
147:
                    ' Both names are set to "PGDBFC", so the type test passes and after the loop
                    ' the "PGDBFC" case runs, which neither reads from disk nor rebuilds
                    ' inputArray; that is why each feature class is opened, wrapped in a layer and
                    ' added to inputArray here. arrayFields is recomputed after every item and an
                    ' empty result quits the method. For "landsoil", AttTablesArray becomes the
                    ' same array object as inputArray, not a copy.
                    Case "Personal Geodatabase Feature Class"
148:                    bPGDBdisk = True
149:                    CaseType = "PGDBFC"
150:                    CoverageType = "PGDBFC"

                        ' pPolygonFeatClass and pMergeFClass are both left pointing at the last
                        ' geodatabase feature class picked.
                        Dim pFeatureCls As IFeatureClass
151:                    pFeatureCls = pGxObject.InternalObjectName.Open
152:                    Dim pFeatureLayer As IFeatureLayer = New FeatureLayerClass
153:                    pFeatureLayer.FeatureClass = pFeatureCls
154:                    Dim pTable3 As ITable
155:                    pTable3 = pFeatureLayer
156:
157:                    inputArray.Add(pTable3)
158:                    pPolygonFeatClass = pFeatureCls
159:                    pMergeFClass = pPolygonFeatClass
160:                    arrayFields = mSwatUtil.CheckAndAddFieldsToArray(inputArray)
161:                    If arrayFields Is Nothing OrElse arrayFields.Count = 0 Then Exit Sub
162:
163:                    If sCaseType = "landsoil" Then
164:                        AttTablesArray = inputArray
165:
                        End If
166:
167:
                End Select
168:
169:
170:            If CaseType = CoverageType Then
171:                strArray(i) = pGxObject.BaseName
172:
173:
174:
                Else
175:                MsgBox("You have to choose datasets of the same type", MsgBoxStyle.Critical, "ERROR")
176:                Exit Sub
177:
                End If
178:
179:            If bolFlagFC = True Then
180:                strArray(i) = pGxObject.Parent.BaseName
181:                CoverageName = pGxObject.Parent.Parent.FullName
182:
183:
                End If
184:
185:
            Loop
186:
187:
188:        pGxDialog = Nothing
189:
190:
            'get the string for a specific known name
191:        Select Case CoverageType
                ' The field test reads inputArray after CovDisk has run with the folder, the names
                ' and the count. A merge happens only for more than one dataset, after any earlier
                ' merge output in sMergesLocation is handed to DeleteExistentFile; the
                ' frmChoose0_a_1 dialog is shown only when fields exist and the module-level
                ' Counter is above zero. Because And is used, both sides are always evaluated.
                Case "Coverages"
194:
195:
196:                LUGridShp.CovDisk(CoverageName, strArray, i)
197:                arrayFields = mSwatUtil.CheckAndAddFieldsToArray(inputArray)
198:                If arrayFields Is Nothing OrElse arrayFields.Count = 0 Then Exit Sub
199:
200:
201:                If sCaseType = "landsoil" Then
202:                    AttTablesArray = inputArray
203:
                    End If
204:
205:                If arrayFields.Count > 0 And Counter > 0 Then
206:                    If i > 1 Then
207:                        pFileLocation = "This file is used for storing the result of merging shapefiles"
208:                        mSwatUtil.DeleteExistentFile(sMergesLocation, sMergedShpName, "IFeatureLayer", pFileLocation)
209:
210:
211:                        LUGridShp.MergeShp(inputArray)
212:
                        Else
213:
214:
                        End If
215:                    frmChoose0a1Form = New frmChoose0_a_1
216:                    frmChoose0a1Form.ShowDialog()
217:
218:
219:
                    Else
220:
                    End If
221:
222:
223:
224:
                ' Shapefiles follow the same steps as coverages, with Shpdisk reading them instead
                ' of CovDisk.
                Case "Polygon Feature Classes"
225:
226:
227:                LUGridShp.Shpdisk(CoverageName, strArray, i)
228:                arrayFields = mSwatUtil.CheckAndAddFieldsToArray(inputArray)
229:                If arrayFields Is Nothing OrElse arrayFields.Count = 0 Then Exit Sub
230:
231:
232:                If sCaseType = "landsoil" Then
233:                    AttTablesArray = inputArray
234:
                    End If
235:
236:                If arrayFields.Count > 0 And Counter > 0 Then
237:                    If i > 1 Then
238:                        pFileLocation = "This file is used for storing the result of merging shapefiles"
239:                        mSwatUtil.DeleteExistentFile(sMergesLocation, sMergedShpName, "IFeatureLayer", pFileLocation)
240:
241:
242:                        LUGridShp.MergeShp(inputArray)
243:
                        Else
244:
245:
                        End If
246:                    frmChoose0a1Form = New frmChoose0_a_1
247:                    frmChoose0a1Form.ShowDialog()
248:
249:
250:
                    Else
251:
                    End If
252:
253:
254:
                ' With several grids the earlier merged grid is handed to DeleteExistentFile
                ' first; MergeGrids is called even for a single grid. Clipping then uses
                ' pGeneralRaster as it stands when MergeGrids returns.
                Case "Raster Datasets"
255:
256:                If i > 1 Then
257:                    pFileLocation = "This file is used for storing the result of merging grids"
258:                    mSwatUtil.DeleteExistentFile(sMergesLocation, sMergedGridsName, "IRasterDataset", pFileLocation)
259:
                    Else
260:
261:
                    End If
262:
263:
264:                LUGridShp.MergeGrids(CoverageName, strArray, i)
265:
266:
267:
268:
269:
270:
271:
272:
273:
274:
275:
276:
277:
278:
279:
280:
281:
282:
283:
284:
285:
286:
287:
288:
289:
290:
291:
292:
293:
294:
295:
296:
297:
298:
299:
300:
                    ' The watershed feature class sWshdShpName in the output geodatabase
                    ' m_wsnOutGDB is the clip boundary; if ClipRaster returns Nothing the method
                    ' ends without a message and the tail does not run.
                    Dim pWorkspaceFactory As IWorkspaceFactory
                    Dim pGDBWorkspace As IWorkspace
                    Dim pFeatWorkspace As IFeatureWorkspace
                    Dim pFeatureClass As IFeatureClass
                    Dim pGeoDataset1, pGeoDataset As IGeoDataset
                    Dim bResult As Boolean
301:                pGDBWorkspace = mSwatUtil.openAccessWorkspace(m_wsnOutGDB)
302:
303:                pFeatWorkspace = pGDBWorkspace
304:
305:
306:
307:
308:
309:                pFeatureClass = pFeatWorkspace.OpenFeatureClass(sWshdShpName)
310:
311:
312:
313:
314:                pGeoDataset1 = pFeatureClass
315:
316:
317:
318:                pGeoDataset = pGeneralRaster
319:                bResult = True
320:
321:                If bResult = False Then Exit Sub
322:
323:                pRaster = LUGridShp.ClipRaster(pGeneralRaster, pGeoDataset1) 'INSERTED FOR VERSION 1.1.1
324:                If pRaster Is Nothing Then
325:
326:                    Exit Sub
327:
                    Else
328:
329:
                    End If
330:
331:
332:
333:
334:
335:
336:
337:
                    ' The clipped raster is written as a GRID named sLandName in sTablesLocation,
                    ' after any existing one of that name is passed to DeleteExistentFile; it is
                    ' then reopened by name and added as a layer, which the tail later finds by
                    ' that name.
                    Dim pRasterDatasetOut As IRasterDataset
                    Dim pDataset As IDataset
                    Dim pRasWrkspace As IRasterWorkspace
                    Dim pRasterBandCol As IRasterBandCollection
338:                OutputLocationDisk = sTablesLocation
339:
340:
341:
342:                pWorkspaceFactory = New RasterWorkspaceFactory
343:                pRasWrkspace = pWorkspaceFactory.OpenFromFile(OutputLocationDisk, 0)
344:
345:
346:                pRasterBandCol = pRaster
347:
348:
349:                pFileLocation = "This file is used for storing the primary Land Use / Land Soil grid"
351:                mSwatUtil.DeleteExistentFile(sTablesLocation, sLandName, "IRasterDataset", pFileLocation)
353:
354:                pRasterDatasetOut = pRasterBandCol.SaveAs(sLandName, pRasWrkspace, "GRID")
361:
362:
363:
364:
365:
366:
367:
368:
369:                Dim pRasterLayer As IRasterLayer = New RasterLayerClass
370:                pDataset = pRasWrkspace.OpenRasterDataset(sLandName)
371:                pRasterLayer.CreateFromDataset(pDataset)
372:
373:
377:
                    ' The layer goes into the document held by m_pApp.
                    Dim pMxApp As IMxDocument
378:                pMxApp = m_pApp.Document
379:                pMxApp.AddLayer(pRasterLayer)
380:
381:
                ' Here inputArray and arrayFields come from the loop, since no disk reader runs
                ' for this type; Counter and the count i decide the merge and the dialog as in the
                ' other vector cases.
                Case "PGDBFC"
382:
383:                If arrayFields.Count > 0 And Counter > 0 Then
384:                    If i > 1 Then
385:                        pFileLocation = "This file is used for storing the result of merging shapefiles"
386:                        mSwatUtil.DeleteExistentFile(sMergesLocation, sMergedShpName, "IFeatureLayer", pFileLocation)
387:                        LUGridShp.MergeShp(inputArray)
388:
                        Else
389:
390:
                        End If
391:                    frmChoose0a1Form = New frmChoose0_a_1
392:                    frmChoose0a1Form.ShowDialog()
393:
394:
                    Else
395:
                    End If
396:
397:
            End Select

            ' Disk selections end with the lookup button enabled, as the map branch does; the
            ' soils-grid branch disables it at its end.
            LULSvariables.frmLuSoils.cmdLookUpLS.Enabled = True
398:
        ElseIf optStatsgo.Checked Then

            'Load StateSGO (US_statsgo_grd) datasets and bypass the use of merge and join subs
            bFlag2 = True

            ' The soils grid is opened from SWAT_US_Soils.mdb in the Databases folder under
            ' strSWATAppPath, and a missing file raises an error handled by PROC_ERR. Its layer is
            ' always added to AttTablesArray, whatever sCaseType is, and bFlag2 is True so the
            ' tail runs.
            Dim pWsFact As IWorkspaceFactory
            Dim pRasWs As IRasterWorkspaceEx
            Dim pName As IDataset
            pWsFact = New AccessWorkspaceFactory
            Dim pPropSet As IPropertySet

            pPropSet = pWsFact.ReadConnectionPropertiesFromFile(strSWATAppPath & "\Databases\SWAT_US_Soils.mdb")
            Dim pGDBWorkspace As IWorkspace
            pGDBWorkspace = pWsFact.Open(pPropSet, 0)

            pRasWs = pGDBWorkspace
            Dim pStatsgoDataset As IRasterDataset
            pStatsgoDataset = pRasWs.OpenRasterDataset("statsgo_grd")

            Dim pRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer = New ESRI.ArcGIS.Carto.RasterLayerClass
            pRasterLayer.CreateFromDataset(pStatsgoDataset)
            pTable0 = pRasterLayer
            AttTablesArray.Add(pTable0)
            pGeneralRaster = pStatsgoDataset.CreateDefaultRaster

            ' pGDBWorkspace is reused for the output geodatabase, whose watershed feature class
            ' sWshdShpName bounds the clip.
            pGDBWorkspace = mSwatUtil.openAccessWorkspace(m_wsnOutGDB)
            Dim pFeatWorkspace As IFeatureWorkspace
            pFeatWorkspace = pGDBWorkspace
            Dim pFeatureClass As IFeatureClass
            pFeatureClass = pFeatWorkspace.OpenFeatureClass(sWshdShpName)

            Dim pGeoDataset, pGeoDataset2 As IGeoDataset

            pGeoDataset = pFeatureClass
            pGeoDataset2 = pGeneralRaster

            Dim bResult As Boolean
            bResult = True
            If bResult = False Then Exit Sub

            pRaster = LUGridShp.ClipRaster(pGeneralRaster, pGeoDataset) 'INSERTED FOR VERSION 1.1.1

            ' A Nothing result from ClipRaster ends the method quietly, before any grid is saved.
            If pRaster Is Nothing Then
                Exit Sub
            End If

            Dim pRasterBandCol As IRasterBandCollection
            Dim pWorkspaceFactory As IWorkspaceFactory
            Dim pRasWrkspace As IRasterWorkspace

            OutputLocationDisk = sTablesLocation

            pWorkspaceFactory = New RasterWorkspaceFactory
            pRasWrkspace = pWorkspaceFactory.OpenFromFile(OutputLocationDisk, 0)

            Dim pRasterDataset2 As IRasterDataset

            pRasterBandCol = pRaster
            pFileLocation = "This file is used for storing the primary Land Use / Land Soil grid"
            ' As in the disk raster case, any grid already named sLandName is passed to
            ' DeleteExistentFile before SaveAs writes the clipped raster in GRID format to
            ' sTablesLocation.
            mSwatUtil.DeleteExistentFile(sTablesLocation, sLandName, "IRasterDataset", pFileLocation)
            pRasterDataset2 = pRasterBandCol.SaveAs(sLandName, pRasWrkspace, "GRID")

            Dim pRasLay As IRasterLayer = New RasterLayerClass
            ' Reopening the saved dataset by name gives a layer built from the file just written;
            ' the tail looks this layer up by name.
            pName = pRasWrkspace.OpenRasterDataset(sLandName)
            pRasLay.CreateFromDataset(pName)

            Dim pMxDocument As IMxDocument
            pMxDocument = m_pApp.Document
            pMxDocument.AddLayer(pRasLay)
399:
        End If
400:
401:    Me.Hide()
402:    Me.Close()
403:
404:
405:    If bFlag2 = False Then Exit Sub 'Coverage or shape is already open in ArcView
406:    Select Case sCaseType
            ' The label text is sTablesLocation and sLandName joined with no separator, so it
            ' reads as a full path only when sTablesLocation ends with one; the same joined path
            ' goes to BuildRasterTable below. Only the land use choice also copies it to g_LUPath.
            Case "landuse"
408:            LULSvariables.frmLuSoils.lblLUGrid.Text = sTablesLocation & sLandName
409:            g_LUPath = LULSvariables.frmLuSoils.lblLUGrid.Text
410:
            ' Soil input sets only its own label; g_LUPath is left unchanged.
            Case "landsoil"
411:            LULSvariables.frmLuSoils.lblSoilsGrid.Text = sTablesLocation & sLandName
412:
        End Select
413:
414:
415:
416:
417:    pWorkspaceFactory2 = New RasterWorkspaceFactory
418:    pRasWorkspace = pWorkspaceFactory2.OpenFromFile(sTablesLocation, 0)
419:
420:    pRasterDataset = pRasWorkspace.OpenRasterDataset(sLandName)
        ' The raster table is built before band 0 of the saved grid is read, and its attribute
        ' table becomes the single table whose fields fill the combo; pCount is that field count
        ' minus one.
        mSwatUtil.BuildRasterTable(sTablesLocation & sLandName)
421:
422:
423:
424:
425:
426:
427:    pRaster2 = pRasterDataset.CreateDefaultRaster
428:    pRasterBandCollection = pRaster2
429:    pRasterBand = pRasterBandCollection.Item(0)
430:    pTable2 = pRasterBand.AttributeTable
431:
432:
433:
434:
435:    pArray = New ESRI.ArcGIS.esriSystem.ArrayClass
436:    pArray.Add(pTable2)
437:    arrayFields = mSwatUtil.CheckAndAddFieldsToArray(pArray)
438:
439:    pCount = CInt(arrayFields.Count) - 1
440:
441:
442:
443:
444:
445:
446:
447:    Select Case sCaseType
            ' The comparison with "count" ignores case, so a field aliased "Count" is not
            ' listed. With no fields, pCount is -1 and
            ' the loop does not run.
            Case "landuse"
449:            LULSvariables.frmLuSoils.cmbGFields.Items.Clear()
450:            For k = 0 To pCount
451:                pField = arrayFields.Element(k)
452:                pFieldName = pField.AliasName
453:                If LCase(pFieldName) <> "count" Then
454:                    LULSvariables.frmLuSoils.cmbGFields.Items.Add(CStr(pFieldName))
455:
                    End If
456:
                Next
457:
            ' The same listing for soils goes into the second combo.
            Case "landsoil"
458:            LULSvariables.frmLuSoils.cmbGFields2.Items.Clear()
459:            For k = 0 To pCount
460:                pField = arrayFields.Element(k)
461:                pFieldName = pField.AliasName
462:                If LCase(pFieldName) <> "count" Then
463:                    LULSvariables.frmLuSoils.cmbGFields2.Items.Add(CStr(pFieldName))
464:
                    End If
465:
                Next
466:
        End Select
467:
468:
469:
470:    LUGridShp.CreateOutPutFilesDbase(sTablesLocation, pTable2)
471:
472:
473:    pMxDoc = m_pApp.Document
474:
475:    j = pMxDoc.FocusMap.LayerCount - 1
476:    For i = 0 To j
477:        If pMxDoc.FocusMap.Layer(i).Name = sLandName Then
478:            pRasLayer = pMxDoc.FocusMap.Layer(i)
479:
            End If
480:
        Next
481:
482:
483:
485:
487:
488:
489:
490:
491:    pWorkspaceFactory3 = New ShapefileWorkspaceFactory
492:
493:    pWorkspace = pWorkspaceFactory3.OpenFromFile(sTablesLocation, 0)
495:
496:    pFeatureWorkspace = pWorkspace
497:
498:
499:
500:    Select Case sCaseType
            ' The join table comes from a shapefile workspace at sTablesLocation, named by
            ' sTableLUJoinName or sTableLSJoinName. It is joined on ObjectID to pRasLayer, the
            ' last focus-map layer whose name equals sLandName, since later matches overwrite
            ' earlier ones. If sCaseType is neither value, pTable stays unset.
            Case "landuse"
502:            pTable = pFeatureWorkspace.OpenTable(sTableLUJoinName)
503:
            Case "landsoil"
504:            pTable = pFeatureWorkspace.OpenTable(sTableLSJoinName)
505:
        End Select
506:
507:
508:
509:    mSwatUtil.JoinTables(pRasLayer, pTable, "ObjectID")
510:
511:    pMxDoc.UpdateContents()
512:
513:
514:
515:    System.Windows.Forms.Cursor.Current = Cursors.Default
516:
517:
518:    pGeneralRaster = Nothing
519:    inputArray = Nothing
520:    arrayFields = Nothing
521:    pTable = Nothing
522:    If optStatsgo.Checked Then
            ' For the soils grid the soils combo is set to "Value" and cmdOK6_Click on frmLuSoils
            ' is called directly, as if clicked, before optStatsgo and the "Stmuid" field are
            ' chosen.
            LULSvariables.frmLuSoils.cmbGFields2.Text = "Value"
            LULSvariables.frmLuSoils.cmdOK6_Click(Nothing, Nothing)
            LULSvariables.frmLuSoils.optStatsgo.Checked = True
            LULSvariables.frmLuSoils.cboSTATSGO.Text = "Stmuid"
            Dim tempString As String = ""
            Dim strAliasName As String
            Dim pSoilsWorkspace As IWorkspace
            Dim pSoilsFeatureWorkspace As IFeatureWorkspace

            ' pSWTable, shared module state, is loaded from Stats_grd_lu in the same soils
            ' database.
            pSoilsWorkspace = mSwatUtil.openAccessWorkspace(strSWATAppPath & "\Databases\SWAT_US_Soils.mdb")
            pSoilsFeatureWorkspace = pSoilsWorkspace
            pSWTable = pSoilsFeatureWorkspace.OpenTable("Stats_grd_lu")

            ' The lookup field depends on the layout: with OBJECTID first, a 3-field table takes
            ' its alias from field 2 and a 4-field table also puts field 3's alias in tempString;
            ' without it, each index moves down by one. For example, fields OBJECTID, STMUID, X
            ' make strAliasName the alias of X. Any other count shows a message, but the method
            ' carries on.
            Dim strField As String = pSWTable.Fields.Field(0).Name
            ' Row 0 of FlexGridSoils is not visited; the loop below runs from row 1 to Rows-1.
            Dim rowCount As Integer = LULSvariables.frmLuSoils.FlexGridSoils.Rows - 1
            Dim fieldNum As Integer = pSWTable.Fields.FieldCount

            If strField = "OBJECTID" Then
                If fieldNum = 3 Then
                    strAliasName = pSWTable.Fields.Field(2).AliasName
                ElseIf fieldNum = 4 Then
                    strAliasName = pSWTable.Fields.Field(2).AliasName
                    tempString = pSWTable.Fields.Field(3).AliasName
                Else
                    MsgBox("Invalid dimension of table", MsgBoxStyle.Critical, "ERROR")
                End If
            Else
                If fieldNum = 2 Then
                    strAliasName = pSWTable.Fields.Field(1).AliasName
                ElseIf fieldNum = 3 Then
                    strAliasName = pSWTable.Fields.Field(1).AliasName
                    tempString = pSWTable.Fields.Field(2).AliasName
                Else
                    MsgBox("Invalid dimension of table", MsgBoxStyle.Critical, "ERROR")
                End If
            End If

            Dim intIndexStmuid As Integer = pSWTable.FindField("STMUID")
            Dim intIndexValue As Integer = -1

            ' On Error GoTo PROC_ERR below restores the handler set at the top, so an error raised
            ' after that point in the method is reported by PROC_ERR.
            On Error Resume Next
            intIndexValue = pSWTable.FindField("VALUE")
            On Error GoTo PROC_ERR
            ' FindField gives -1 for a missing name, so VALUE_ is tried only when VALUE is absent.
            If intIndexValue = -1 Then
                intIndexValue = pSWTable.FindField("VALUE_")
            End If

            Dim pStatusBar As IStatusBar
            pStatusBar = m_pApp.StatusBar

            Dim stmuid As Integer

            ' Column 0 of each row is converted with CInt and used as the key into htGridStmuid;
            ' the stored value must be exactly five characters long to be copied into column 2.
            ' For example, "12345" is copied, while "1234" or "123456" shows "Wrong format!" and
            ' ends the method, leaving later rows unfilled. A non-numeric column 0 makes CInt fail
            ' and jumps to PROC_ERR.
            For i = 1 To rowCount
                stmuid = CInt(LULSvariables.frmLuSoils.FlexGridSoils.TextMatrix(i, 0))
                If Len(htGridStmuid.Item(stmuid)) > 5 Or Len(htGridStmuid.Item(stmuid)) < 5 Then
                    MsgBox("Wrong format!", MsgBoxStyle.Critical, "ERROR")
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    Exit Sub
                Else
                    LULSvariables.frmLuSoils.FlexGridSoils.TextMatrix(i, 2) = CStr(htGridStmuid.Item(stmuid))
                End If

                ' For each row the status bar shows text such as "Reading row 3 of 10", and it is
                ' cleared after the loop.
                pStatusBar.Message(0) = "Reading row " & i & " of " & rowCount
            Next
            pStatusBar.Message(0) = ""

            LULSvariables.frmLuSoils.Show()

            Dim pcursor As ICursor
            pcursor = Nothing
            System.GC.Collect()
            ' Unlike the map and disk choices, the soils-grid branch leaves cmdLookUpLS disabled.
            LULSvariables.frmLuSoils.cmdLookUpLS.Enabled = False
        End If
524:    Exit Sub
' The message names the routine and adds Err.Erl, the last numeric statement label passed before
' the error (0 if none); nothing done before the error is undone.
PROC_ERR: MsgBox(Err.Description & " in frmChoose0.cmdOPen2 " & Err.Erl, MsgBoxStyle.Exclamation, "ArcSWAT")
	End Sub
End Class
