' Helpers for an ArcMap watershed extension: they fill a threshold combo box from DEM dimensions,
' write an elevation report, clear graphics and remove land-use and HRU layers and tables, reset
' the project progress record, and build sorted table views. cbo_udWSD builds an array of values
' and hands it to cbo_additem. TopographicReport writes a text report and, for the full output,
' also writes a CSV. It then imports that CSV into a geodatabase table through the Jet text
' driver. Several routines share module-level state: the gxerl marker that error handlers report,
' the project paths m_wsnProject, m_wsnOutGDB and strAppPath, the bWshdDone flag and the labels on
' frmMainForm.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
' ArcGIS control libraries
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Imports System.Math

Module mSWMain

    ''' <summary>
    ''' Inserts each array element at position i, so the new entries come first in array order and
    ''' any items already in the list move after them. The text is then set to the list entry at
    ''' index iItemSelection, which is 0 when the argument is omitted.
    ''' </summary>
    Public Sub cbo_additem(ByRef cbo As System.Windows.Forms.ComboBox, ByRef items As Object, Optional ByRef iItemSelection As Short = Nothing)

        'Purpose: a) load combobox based on values in text variable: strSplitData
        '         b) set text in combobox

        Dim n As Short

        'load combo based on whatever has been pass thru->Array: items 
        n = UBound(items) - LBound(items)
        ' Counts from 0 up to UBound minus LBound, so every element is read for the zero-based
        ' arrays cbo_udWSD passes in.
        For i = 0 To n
            'add items to combobox
            cbo.Items.Insert(i, items(i))
        Next i

        'sets combo's text to the (parameter) item (iItemNumber) of the passed array "items" 
        cbo.Text = VB6.GetItemString(cbo, iItemSelection)

    End Sub

    ''' <summary>
    ''' The threshold choices run from 5 up to half the smaller raster dimension. For 100 columns by
    ''' 80 rows, maxValue is 40, the array holds 36 entries (5 through 40), and the selected text is
    ''' "10".
    ''' </summary>
    Public Sub cbo_udWSD(ByRef cbo As System.Windows.Forms.ComboBox, ByRef pRaster As IRaster)

        'PURPOSE: Set min. and max. values for watershed delineation threshold combobox
        '         based on target watershed size

        Dim lRowCount As Integer
        Dim lColCount As Integer
        Dim maxValue As Short
        Dim counterValue As Short
        Dim aryCboVal() As Short

        On Error GoTo ErrHandler
        ' gxerl marks how far the routine got, so ErrHandler can report the stage together with
        ' the module and routine names.
        gxerl = "1"
        ' When no DEM is given, the combo box is left untouched.
        If pRaster Is Nothing Then
            MsgBox("target dem is missing", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        End If


        'verify DEM's
        lColCount = ras_ColCount(pRaster)
        lRowCount = ras_RowCount(pRaster)
        counterValue = 5
        ' The smaller of the two dimensions is used. Assigning the Double result to a Short rounds
        ' to the nearest whole number, with halves going to the even value, so 81 rows gives 40
        ' and 83 rows gives 42.
        If lColCount > lRowCount Then
            maxValue = (CDbl(lRowCount) / 2)
        Else
            maxValue = (CDbl(lColCount) / 2)
        End If
        gxerl = "2"
        'dimension array based on # items and assign value 
        ReDim aryCboVal((maxValue - counterValue))
        ' Entry i holds 5 + i, so the array runs without gaps from counterValue to maxValue.
        For i = 0 To (maxValue - counterValue)
            aryCboVal(i) = counterValue + i
        Next i
        gxerl = "3"
        ' counterValue is passed as a list index, not as a value, so the shown text is the sixth
        ' entry, which is 10.
        cbo_additem(cbo, aryCboVal, counterValue)
        Exit Sub

ErrHandler:
        ' All failures end up here, and the combo box may already be partly filled.
        ErrHandler(Err.Number, Err.Description, "mSWMain", "cbo_udWSD", gxerl)

    End Sub

    ''' <summary>
    ''' Writes TopoRep.txt to the workspace text folder with whole-DEM statistics and an elevation
    ''' distribution. Unless bShortOutput is True, it then writes the same block for each value in
    ''' pWsRasterGDS's table, using DEM cells of that value inside the extent of the GRIDCODE
    ''' polygon that matches it. Every elevation is multiplied by dblZfactor. The cumulative percent
    ''' adds each row's count to a running total before dividing by the table total. With counts 30
    ''' and 70, the cumulative column shows 30 then 100 and the per-row column shows 30 then 70. The
    ''' function returns True only when it reaches the end.
    ''' </summary>
    Public Function TopographicReport(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef bShortOutput As Boolean, ByRef pClipDEMGDS As IGeoDataset, ByRef pWsRasterGDS As IRasterDataset, ByRef pWsFL As IFeatureLayer, ByRef pSWws As SWWorkspace, ByRef dblZfactor As Double) As Boolean
1:      Dim strElev As String
2:      Dim intSub As Short
3:      Dim lCount, intCount, intSize, lPixelCount, iSubCount, intElevMax, intElev, intElevMin, intTotPixels, intRowValue, intCounter, lSubElevCount As Integer
4:      Dim pFCursor As ICursor
5:      Dim pRow As IRow
6:      Dim pSubRow As IRow
7:      Dim sglPctWS As Single
8:      Dim sglPctSub As Single
9:      Dim pFileHandler As New SWTxtFileHandler 'Instantiate file handler
10:     Dim strPath As String
11:     Dim bHasVAT As Boolean
12:     Dim pTable As ITable
13:     Dim pRaTable As ITable
14:     Dim pTableCursor As ICursor
15:     Dim pRaLayer As IRasterLayer
16:     Dim pRsterLayer As IRasterLayer
17:     Dim pTableSort As ITableSort = New TableSortClass
18:     Dim oRst As OleDb.OleDbCommand, oRst1 As OleDb.OleDbConnection, strConstr As String
19:     Dim pValue As New Scripting.Dictionary
20:     Dim pRaEnv As IRasterAnalysisEnvironment
21:     Dim pExtractionOp As IExtractionOp
22:     Dim pExtFeatureCl As IExtractionOp
23:     Dim pExtrGDS As IGeoDataset
24:     Dim pDEMGDS As IGeoDataset
25:     Dim pWsFeature As IFeature
26:     Dim pFCurs As IFeatureCursor
27:     Dim pMathOp As IMathOp
28:     Dim pStatusBar As IStatusBar
29:     Dim pStepPro As IStepProgressor
30:     Dim pRaBand As IRasterBand
31:     Dim pRaBandCol As IRasterBandCollection
32:     Dim pRaStats As IRasterStatistics
33:     Dim pDes As IRasterDescriptor
34:     Dim pQueryFilterGrid As IQueryFilter = New QueryFilter
35:
36:     Dim pQueryFilterWS As IQueryFilter = New QueryFilter
37:
38:     On Error GoTo ErrorHandler
39:
40:
41:     pExtractionOp = New RasterExtractionOp
42:
43:
44:     pMathOp = New RasterMathOps
45:
46:
47:     '' Creating pStatusbar From Application
48:     pStatusBar = pApp.StatusBar
49:
50:     ''creating the progressor
51:     pStepPro = pStatusBar.ProgressBar
52:     pStepPro.MinRange = 0
53:
54:     iSubCount = 0
55:     'determine the max and min elev by the fact that DEM value field is elev
56:     pDEMGDS = pMathOp.Int(pClipDEMGDS)
        ' pDEMGDS is the integer version of the clipped DEM, because only an integer raster gives
        ' a value table with Value and Count fields.
        pRaBandCol = cvs_gds2rds(pDEMGDS)
        pRaBand = pRaBandCol.Item(0)
        ' HasTable sets bHasVAT through its argument instead of returning it.
        pRaBand.HasTable(bHasVAT)
        ' Leaving here returns False, and no report file has been created yet.
        If bHasVAT = False Then
            MsgBox("DEM does not have a VAT ... topographic report will not run.", MsgBoxStyle.Information, "ArcSWAT")
            pRaBand = Nothing
            pRaBandCol = Nothing
            Exit Function
        End If
57:     gxerl = "0.1"
58:     pRaStats = ras_Statistics(pDEMGDS)
59:     gxerl = "0.2"
60:     pTable = cvs_r2rl(pDEMGDS)
61:     gxerl = "0.3"
62:     If pTable Is Nothing Then
63:         MsgBox("DEM does not have a VAT ... topographic report will not run.", MsgBoxStyle.Information, "ArcSWAT")
64:         Exit Function
65:     End If
66:     pFCursor = pTable.Search(Nothing, False) 'set cursors so can loop thru features in VAT, row by row
67:     'start the report
68:     gxerl = "1"
69:     strPath = pSWws.wsn(SWWorkspace.mxeSWDir.mxeSWDirText)
70:     ws_deletefile(pApp, strPath, "TopoRep.txt")
71:     pFileHandler.OpenTextFile(strPath, "TopoRep.txt", SWTxtFileHandler.FileOpen_Renamed.vbWrite)
72:
73:     gxerl = "2"
74:     intSub = pFileHandler.FileNumber
75:     PrintLine(intSub, "-----------------------------------------------------------------------------------------------------------------------------" & vbCrLf)
76:     PrintLine(intSub, "Elevation report for the  watershed" & Space(5) & TimeOfDay.ToString & Space(5) & Today.ToString & vbCrLf)
77:     PrintLine(intSub, "-----------------------------------------------------------------------------------------------------------------------------" & vbCrLf & vbCrLf)
78:     PrintLine(intSub, "Statistics:: All elevations reported in meters")
79:     PrintLine(intSub, "-----------" & vbCrLf)
80:     PrintLine(intSub, Space(2) & "Min.    Elevation:" & Str(pRaStats.Minimum * dblZfactor))
81:     PrintLine(intSub, Space(2) & "Max.    Elevation:" & Str(pRaStats.Maximum * dblZfactor))
82:     PrintLine(intSub, Space(2) & "Mean.   Elevation:" & Str(pRaStats.Mean * dblZfactor))
83:     PrintLine(intSub, Space(2) & "Std.    Deviation:" & Str(pRaStats.StandardDeviation * dblZfactor) & vbCrLf)
84:     PrintLine(intSub, "                    Elevation          % Area Below Elevation         % Area Watershed" & vbCrLf)
85:     'use a loop - total # of pixels in a raster needed before we can print percentage
86:     intTotPixels = 0
87:     pRow = pFCursor.NextRow()
88:     intCount = pRow.Fields.FindField("Count")
89:     intSize = pRow.Fields.FindField("Value")
90:     Do Until pRow Is Nothing
91:         lCount = pRow.Value(intCount)
92:         intTotPixels = intTotPixels + lCount
93:         pRow = pFCursor.NextRow
94:     Loop
95:     'reset search cursor again (no other way to reset)
96:     pFCursor = pTable.Search(Nothing, False)
97:     pRow = pFCursor.NextRow()
98:     lPixelCount = 0 'reset pixel count
99:     Do Until pRow Is Nothing
100:        lCount = pRow.Value(intCount)
101:        lPixelCount = lPixelCount + lCount
102:        If pRow.Value(intSize) = 0 Then
103:            strElev = "0   "
104:        Else
105:            strElev = VB6.Format(pRow.Value(intSize) * dblZfactor, "####")
106:        End If
107:
108:        sglPctWS = VB6.Format(CDbl(lPixelCount) / CDbl(intTotPixels) * 100, "000.00")
109:        sglPctSub = VB6.Format(CDbl(lCount) / CDbl(intTotPixels) * 100, "000.00")
110:        PrintLine(intSub, Space(20) & strElev & Space(20) & Str(sglPctWS) & Space(5 - Len(Trim(CStr(sglPctWS)))) & Space(20) & Str(sglPctSub))
111:        pRow = pFCursor.NextRow
112:    Loop
113:    PrintLine(intSub, "-----------------------------------------------------------------------------------------------------------------------------" & vbCrLf)
114:
115:
116:
117:
118:
119:
120:
121:
122:
123:
124:
125:
126:
127:
128:    'please, don't move this block of code
129:    pRaLayer = cvs_rds2rl(pWsRasterGDS)
130:    pRaTable = pRaLayer
131:    lSubElevCount = pRaTable.RowCount(Nothing)
132:    pTableCursor = pRaTable.Search(Nothing, False)
133:    pSubRow = pTableCursor.NextRow
134:
135:    pExtFeatureCl = New RasterExtractionOp
136:    intRowValue = pSubRow.Fields.FindField("Value")
        ' These field indexes are found once and reused for every subbasin feature, so the layer
        ' must have ElevMin, ElevMax and Elev fields.
        intElevMin = pWsFL.FeatureClass.Fields.FindField("ElevMin")
        intElevMax = pWsFL.FeatureClass.Fields.FindField("ElevMax")
        intElev = pWsFL.FeatureClass.Fields.FindField("Elev")
137:    intCounter = 1
138:    If bShortOutput = False Then
            ' The full output also writes one CSV row per elevation value per subbasin. Setting
            ' strConstr also tells the error handler that file 10 may be open.
            strConstr = strPath & "\ElevCsv.txt"
            ' File number 10 is fixed and kept apart from intSub, the report file number the file
            ' handler assigns.
            FileOpen(10, strConstr, OpenMode.Output)
139:        Do Until pSubRow Is Nothing
141:            pStepPro.Message = "Processing..." & Str(intCounter) & " of " & Str(lSubElevCount) & vbCrLf & "Topographic Report: Subbasin ID=" & Str((pSubRow.Value(intRowValue))) & " ..."
142:            pStepPro.Position = 0 ''setting progressor_stepPosition's position
143:            gxerl = "pExtrGDS=..."
144:
145:
146:            pDes = New RasterDescriptor
147:            pQueryFilterGrid.WhereClause = "Value = " & pSubRow.Value(intRowValue)
148:            pDes.Create((pWsRasterGDS.CreateDefaultRaster), pQueryFilterGrid, "Value")
149:
150:
151:            pQueryFilterWS.WhereClause = "GRIDCODE = " & pSubRow.Value(intRowValue)
152:            pFCurs = pWsFL.FeatureClass.Search(pQueryFilterWS, False)
153:            pWsFeature = pFCurs.NextFeature
154:
155:            pRaEnv = pExtractionOp
156:            pRaEnv.SetExtent(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, pWsFeature.Extent)
157:            pRaEnv.SetAsNewDefaultEnvironment()
158:
159:
160:            pExtrGDS = pExtractionOp.Raster(pClipDEMGDS, pDes)
161:            pDEMGDS = pMathOp.Int(pExtrGDS)
162:            pRaStats = ras_Statistics(pDEMGDS)
163:            PrintLine(intSub, "-----------------------------------------------------------------------------------------------------------------------------" & vbCrLf)
164:            PrintLine(intSub, "Subbasin #" & Str(pSubRow.Value(intRowValue)) & vbCrLf)
165:            PrintLine(intSub, "Statistics: All elevations reported in meters")
166:            PrintLine(intSub, "-----------" & vbCrLf)
167:            PrintLine(intSub, Space(2) & "Min.    Elevation:" & Str(pRaStats.Minimum * dblZfactor))
168:            PrintLine(intSub, Space(2) & "Max.    Elevation:" & Str(pRaStats.Maximum * dblZfactor))
169:            PrintLine(intSub, Space(2) & "Mean.   Elevation:" & Str(pRaStats.Mean * dblZfactor))
170:            PrintLine(intSub, Space(2) & "Std.    Deviation:" & Str(pRaStats.StandardDeviation * dblZfactor) & vbCrLf)
171:            PrintLine(intSub, "                    Elevation          % Area Below Elevation         % Area Subbasin" & vbCrLf)
172:            'lCount is the pixel count
173:            pStepPro.Message = "Processing..." & Str(intCounter) & " of " & Str(lSubElevCount) & vbCrLf & "Topographic Report: Subbasin ID=" & Str((pSubRow.Value(intRowValue))) & " ..."
174:            pStepPro.Position = 40
175:            pWsFeature.Value(intElevMin) = pRaStats.Minimum * dblZfactor
                ' The polygon whose GRIDCODE matches the subbasin value receives its scaled
                ' minimum, maximum and mean.
                pWsFeature.Value(intElevMax) = pRaStats.Maximum * dblZfactor
                pWsFeature.Value(intElev) = pRaStats.Mean * dblZfactor
                ' Store writes the three values back to the feature class.
                pWsFeature.Store()
176:            pRsterLayer = cvs_r2rl(pDEMGDS)
177:            pTable = pRsterLayer
178:
179:            pFCursor = pTable.Search(Nothing, False)
180:            intTotPixels = 0
181:            pRow = pFCursor.NextRow
182:            Do Until pRow Is Nothing
183:                lCount = pRow.Value(intCount)
184:                pRow = pFCursor.NextRow
185:                intTotPixels = intTotPixels + lCount
186:            Loop
187:            pFCursor = pTable.Search(Nothing, False)
188:            pRow = pFCursor.NextRow()
189:            lPixelCount = 0 '   reset for each subbasin
190:            pStepPro.Message = "Processing..." & Str(intCounter) & " of " & Str(lSubElevCount) & vbCrLf & "Topographic Report: Subbasin ID=" & Str((pSubRow.Value(intRowValue))) & " ..."
191:            pStepPro.Position = 80
192:            ''Loop per record
193:            Do Until pRow Is Nothing
194:                lCount = pRow.Value(intCount)
195:                lPixelCount = lPixelCount + lCount
196:                If pRow.Value(intSize) = 0 Then
197:                    strElev = "0   "
198:                Else
199:                    strElev = VB6.Format(pRow.Value(intSize) * dblZfactor, "####")
200:                End If
201:
202:                sglPctWS = VB6.Format(CDbl(lPixelCount) / CDbl(intTotPixels) * 100, "000.00")
203:                sglPctSub = VB6.Format(CDbl(lCount) / CDbl(intTotPixels) * 100, "000.00")
204:                PrintLine(intSub, Space(20) & strElev & Space(20) & Str(sglPctWS) & Space(5 - Len(Trim(CStr(sglPctWS)))) & Space(20) & Str(sglPctSub))
                    ' Each row holds the subbasin value, the elevation text, the cumulative
                    ' percent and the row percent. With a zfactor of 1 and counts 30 and 70,
                    ' subbasin 4 writes "4, 100, 30, 30" and then "4, 101, 100, 70".
                    PrintLine(10, pSubRow.Value(intRowValue) & ", " & strElev & ", " & sglPctWS & ", " & sglPctSub)
205:                pRow = pFCursor.NextRow
206:            Loop
207:            pStepPro.Message = "Processing..." & Str(intCounter) & " of " & Str(lSubElevCount) & vbCrLf & "Topographic Report: Subbasin ID=" & Str((pSubRow.Value(intRowValue))) & " ..."
208:            pStepPro.Position = 100 ''setting progressor_stepPosition's position
209:            'Get ready for next extraction
210:            pSubRow = pTableCursor.NextRow()
211:            intCounter = intCounter + 1
212:
213:            pRaEnv.RestoreToPreviousDefaultEnvironment()
214:            pFCursor = Nothing
215:            pFCurs = Nothing
216:            System.GC.Collect()
217:        Loop

            ' The CSV has to be closed before the Jet driver reads it.
            FileClose(10)

            ' schema.ini is always replaced by a fresh copy of schemaElev.ini. The Jet text driver
            ' reads it from the folder it is given, and with HDR=No the column names SUB and ELEV
            ' used in the query come only from that file.
            If System.IO.File.Exists(m_wsnProject & "\Watershed\text\schema.ini") = True Then
                System.IO.File.Delete(m_wsnProject & "\Watershed\text\schema.ini")
                System.IO.File.Copy(strAppPath & "Databases\schemaElev.ini", m_wsnProject & "\Watershed\text\schema.ini")
            Else
                System.IO.File.Copy(strAppPath & "Databases\schemaElev.ini", m_wsnProject & "\Watershed\text\schema.ini")
            End If

            ' The data source is a folder, and each text file in it acts as a table.
            oRst1 = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnProject & "\Watershed\text\" & ";Extended Properties='text;HDR=No;FMT=Delimited'")
            oRst1.Open()

            ' SELECT INTO builds the SubElevPct table inside the m_wsnOutGDB database, sorted by
            ' subbasin and then elevation. Single quotes in the path are doubled so the IN clause
            ' stays a valid string literal.
            oRst = New OleDb.OleDbCommand("SELECT * INTO SubElevPct IN '" & Replace(m_wsnOutGDB, "'", "''") & "' FROM ElevCsv.txt ORDER BY SUB ASC, ELEV ASC;", oRst1)
            oRst.ExecuteNonQuery()
            ' The command is disposed and the connection closed right away, so they do not keep
            ' their hold on the files.
            oRst.Dispose()
            oRst1.Close()
        End If
218:    PrintLine(intSub, "-----------------------------------------------------------------------------------------------------------------------------" & vbCrLf)
219:    pFileHandler.CloseTextFile()
        ' Zero marks the report file as closed, so the error handler will not close it again.
        intSub = 0
220:    'clean up
221:    pRaTable = Nothing
222:    pTableCursor = Nothing
223:    pStepPro.Hide()
224:    pStepPro = Nothing
225:    System.GC.Collect() 'release all network locks
226:
227:
        ' The result is set only here, so every earlier exit returns False.
        TopographicReport = True
228:    Exit Function
' Cleanup follows the same flags the main path sets, so resources are released no matter which
' stage failed.
ErrorHandler:
        ' The VAT row count is added to the message only when pTable was set.
        If pTable Is Nothing Then
            MsgBox("Topographic Report:" & Err.Description & ", " & Err.Erl)
        Else
            MsgBox("Topographic Report:" & Err.Description & ", " & Err.Erl & " " & pTable.RowCount(Nothing))
        End If
        ' A non-empty strConstr means the full-output branch started and file 10 may be open.
        If strConstr <> "" Then FileClose(10)
        ' The report file is closed only if it was opened and not yet closed.
        If intSub <> 0 Then pFileHandler.CloseTextFile()
        If oRst1 IsNot Nothing Then oRst1.Close()
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes every graphic element in the focus map, not only label graphics, and then redraws
    ''' the view.
    ''' </summary>
    Public Sub deleteLabelFeatures(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pGraphicsCont As ESRI.ArcGIS.Carto.IGraphicsContainer
        Dim pActiveView As ESRI.ArcGIS.Carto.IActiveView

        pMxDoc = pApp.Document
        ' The same map object is used through two interfaces, one to delete elements and one to
        ' redraw.
        pGraphicsCont = pMxDoc.FocusMap
        pActiveView = pMxDoc.FocusMap
        pGraphicsCont.DeleteAllElements()
        pActiveView.Refresh()
        ' After the full Refresh, the graphics draw phase is also redrawn over the whole view.
        pActiveView.PartialRefresh(Carto.esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Removes map layers whose names start with the SwatLandUse, SwatSoil, LandSlope, LandUse or
    ''' LandSoil prefixes, or equal PolyHru. It also removes the uncomb, luso and hrus standalone
    ''' tables, and deletes the SplitHrus and LuExempt tables from pWs2. Because pWs and pWs2 are
    ''' passed ByRef, the caller's variables come back as Nothing unless the routine exits early.
    ''' </summary>
    Public Sub RemoveLuLayers(ByRef pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument, ByRef pWs As ESRI.ArcGIS.Geodatabase.IWorkspace, ByRef pWs2 As ESRI.ArcGIS.Geodatabase.IWorkspace)
        Dim i As Integer
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pEnumLayer As ESRI.ArcGIS.Carto.IEnumLayer
        Dim pDs As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pEnumDs As ESRI.ArcGIS.Geodatabase.IEnumDataset
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer
        On Error GoTo ErrHandler
        pMap = pMxDoc.FocusMap
        If pMap.LayerCount > 0 Then
            'remove previous SwatLandUse & SwatSoil layers
            pEnumLayer = pMap.Layers(Nothing, True)
            ' The layer enumeration is recursive, so layers inside group layers are checked too.
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            Do While Not pLayer Is Nothing
                ' Each length passed to Left equals the prefix length, so any name that starts
                ' with the prefix matches. For example, "LandUse2" is removed by the LandUse test.
                If Left(pLayer.Name, 11) = "SwatLandUse" Then
                    pMap.DeleteLayer(pLayer)
                ElseIf Left(pLayer.Name, 8) = "SwatSoil" Then
                    pMap.DeleteLayer(pLayer)
                ElseIf Left(pLayer.Name, 9) = "LandSlope" Then
                    pMap.DeleteLayer(pLayer)
                ElseIf Left(pLayer.Name, 7) = "LandUse" Then
                    pMap.DeleteLayer(pLayer)
                ElseIf Left(pLayer.Name, 8) = "LandSoil" Then
                    pMap.DeleteLayer(pLayer)
                ElseIf pLayer.Name = "PolyHru" Then
                    pMap.DeleteLayer(pLayer)
                End If
                pLayer = pEnumLayer.Next
            Loop

        End If

        'Remove standalone tables that may be in TOC
        Dim pSTabColl As ESRI.ArcGIS.Carto.IStandaloneTableCollection
        pSTabColl = pMxDoc.FocusMap
        Dim pStTable As ESRI.ArcGIS.Carto.IStandaloneTable
        ' A removal shifts the later tables down one position, so the index restarts at 0. The
        ' loop ends only after a full pass that finds no match.
        i = 0
        While (i < pSTabColl.StandaloneTableCount)
            pStTable = pSTabColl.StandaloneTable(i)
            If pSTabColl.StandaloneTable(i).Name = "uncomb" Or pSTabColl.StandaloneTable(i).Name = "luso" Or pSTabColl.StandaloneTable(i).Name = "hrus" Then
                pSTabColl.RemoveStandaloneTable(pStTable)
                i = 0
            Else
                i = i + 1
            End If
        End While

        'Remove old existing split HRU and exempt land use tables
        If pWs Is Nothing Then Exit Sub
        If pWs2 Is Nothing Then Exit Sub
        pEnumDs = pWs2.Datasets(esriDatasetType.esriDTTable)
        If pEnumDs Is Nothing Then Exit Sub

        pDs = pEnumDs.Next()
        Do While Not pDs Is Nothing
            ' Tables that cannot be deleted, for example because they are locked, are skipped
            ' without an error.
            If (pDs.Name = "SplitHrus" Or pDs.Name = "LuExempt") And pDs.CanDelete Then
                pDs.Delete()
            End If
            pDs = pEnumDs.Next()
        Loop
        pEnumDs = Nothing
        pWs = Nothing
        pWs2 = Nothing
        pDs = Nothing


' A normal run also falls through into this block, so the references are cleared on both paths.
ErrHandler:
        pWs = Nothing
        pWs2 = Nothing
        pDs = Nothing
        pEnumDs = Nothing
    End Sub

    ''' <summary>
    ''' Only the first row the cursor returns is changed. The routine has no error handler, so an
    ''' empty table or a missing field raises the error to the caller.
    ''' </summary>
    Public Sub ResetMasterProgress_NewReclass(ByRef strDbase As String)
        '*** This function resets records in the project MasterProgress table as follows: 
        '*** NumLuClasses = 0, SoilOption = "", DoneWSDDel, DoneSoilLand, DoneWeather, DoneModelSetup = 0 ****
        Dim pFWS As IFeatureWorkspace
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow
        'set the workspace to the feature workspace
        pFWS = ws_OpenAccessDatabase(strDbase)
        'Open MasterProgress table
        pTable = pFWS.OpenTable("MasterProgress")
        pCursor = pTable.Search(Nothing, False)
        pRow = pCursor.NextRow
        ' FindField is called on the table for each column, and its index is valid for the row
        ' that table returned.
        pRow.Value(pTable.FindField("NumLuClasses")) = 0
        pRow.Value(pTable.FindField("SoilOption")) = ""
        pRow.Value(pTable.FindField("DoneWSDDel")) = 0
        pRow.Value(pTable.FindField("DoneSoilLand")) = 0
        pRow.Value(pTable.FindField("DoneWeather")) = 0
        pRow.Value(pTable.FindField("DoneModelSetup")) = 0
        pRow.Store()
        ' Along with the stored record, the in-memory watershed flag and the form's count labels
        ' are also reset.
        bWshdDone = False
        'subbasin & numbers of outlets labels in form
        frmMainForm.lblSubs.Text = "Number of Subbasins: "
        frmMainForm.lblOutlets.Text = "Number of Outlets:"
        pCursor = Nothing
        pRow = Nothing
        pTable = Nothing
        pFWS = Nothing
    End Sub

    ''' <summary>
    ''' The sort is built on a single field, and Sort fills in the order right away. Callers read
    ''' the result from the returned ITableSort, for example through its Rows cursor. On error a
    ''' message box is shown and Nothing is returned.
    ''' </summary>
    Public Function pSortedTable(ByVal pTable As ITable, ByVal sFieldName As String, ByVal bAscending As Boolean, ByVal bCaseSensitive As Boolean, Optional ByVal pQueryFilter As IQueryFilter = Nothing) As ITableSort
        'example excerpt:
        ' Dim pSrtTable As ITableSort
        ' Set pSrtTable = pSortedTable(pDataTable, "SLP_Class", True, False)

        On Error GoTo ErrHandler

        Dim pTableSort As ITableSort

        pTableSort = New TableSortClass

        With pTableSort
            .Fields = sFieldName
            .Ascending(sFieldName) = bAscending
            .CaseSensitive(sFieldName) = bCaseSensitive
            '---as needed
            If pQueryFilter Is Nothing = False Then .QueryFilter = pQueryFilter

            .Table = pTable
        End With

        ' Passing Nothing sorts without a progress tracker.
        pTableSort.Sort(Nothing)
        pSortedTable = pTableSort
        Exit Function

ErrHandler:
        MsgBox(Err.Description)
    End Function
End Module
