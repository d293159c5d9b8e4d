' Computes channel parameters for every reach of a stream network and writes them to the reach
' features, then copies the reach length and slope into the matching watershed polygons where
' those are still zero. Reach rows sorted by subbasin feed hashtables that map each subbasin to
' its downstream subbasin and to its own area. Those tables classify each subbasin and accumulate
' drainage area downstream. One cursor pass then stores area, width, depth, DEM elevations, length
' and slope. An optional second pass replaces the length of multi-part reaches with an
' area-weighted traced path length and recomputes slope. The function returns True on success and
' False on a connectivity loop or any trapped error.
#Region "Imports statements"
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.Display
#End Region

Partial Module mSWFlow

#Region "SetParameters2"
    Public Function SetParameters2(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
                                   ByRef pDEMRL As ESRI.ArcGIS.Carto.IRasterLayer, _
                                   ByRef pHEFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
                                   ByRef pMPFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
                                   ByRef pWSDFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
                                   ByRef dblXYFactor As Double, _
                                   ByRef dblZFactor As Double, _
                                   ByRef dblCellSize As Double, _
                                   ByRef bInlandExist As Boolean, _
                                   ByRef pWS As SWWorkspace) As Boolean
        ' Any runtime error jumps to ShowError, which reports it, stores the current reach feature
        ' and returns False.
        On Error GoTo ShowError

        Dim tmpPtField As Integer

        Dim pHEFCursor As IFeatureCursor

        Dim SearchDone As Boolean
        Dim i2 As Short

        Dim i As Integer
        Dim j As Integer
        Dim j2 As Integer
        Dim k1 As Integer
        Dim NumSubs As Integer
        Dim BasAreaInd As Integer
        Dim HruSlpInd As Integer
        Dim HruLenInd As Integer
        Dim HRUWidthIndex As Object
        Dim HRUDepthIndex As Object
        Dim OutletInd As Integer
        Dim MinElevInd As Integer
        Dim FromNodeInd As Integer
        Dim ToNodeInd As Integer
        Dim MaxElevInd As Integer
        Dim BasInd As Integer
        Dim AreaInd As Integer
        Dim WSDGridInd As Integer
        Dim WSDAreaInd As Integer
        Dim SlpLenIndex As Integer
        Dim SlpIndex As Integer
        Dim tmpDbl As Double
        Dim tmpDbl2 As Double
        Dim WSDDictReached As System.Collections.Hashtable
        Dim WSDDictElev As System.Collections.Hashtable
        Dim SBDictArea As System.Collections.Hashtable
        Dim SBDictOrig As System.Collections.Hashtable
        Dim ReachNum As Object
        Dim ArcKey As Object
        Dim WSDDictReach As System.Collections.Hashtable
        Dim tmpElev As Object
        Dim pPath As ESRI.ArcGIS.Geometry.IPath
        Dim pEnumVertex As ESRI.ArcGIS.Geometry.IEnumVertex
        Dim pArea As ESRI.ArcGIS.Geometry.IArea
        Dim pSplitCurve As ESRI.ArcGIS.Geometry.ICurve
        Dim pInFeat As IFeature
        Dim pNewFeatCursor As IFeatureCursor
        Dim pInGeomColl As IGeometryCollection
        Dim pCursor As ICursor
        Dim pTableSort As ITableSort
        Dim pQFilt2 As IQueryFilter
        Dim SearchCursor As IFeatureCursor
        Dim pSearchFeature As IFeature
        Dim pHEFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pWSDLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeterSelect As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pPurgeFeature As IFeature
        Dim ReachHRUFlag As System.Collections.Hashtable
        Dim pMPFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pHEFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pMPFCursor As IFeatureCursor
        Dim pClone2 As IPointIDAware
        Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
        Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
        Dim pGCS As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem
        Dim pElev As Object
        Dim pReply As Object
        Dim pStPt As ESRI.ArcGIS.Geometry.IPoint
        Dim pGeomColl As ESRI.ArcGIS.Geometry.IGeometryCollection
        Dim pMinElev As Double
        Dim pMaxElev As Double
        Dim pHREFDictTo As System.Collections.Hashtable
        Dim ArcCountTo As Integer
        Dim pPath2 As ESRI.ArcGIS.Geometry.IPath
        Dim HREArcCol As System.Collections.Hashtable
        Dim pPathArc As System.Collections.Hashtable
        Dim pInArcColl As System.Collections.Hashtable
        Dim pToPtColl As ESRI.ArcGIS.Geometry.IPointCollection
        Dim pMPtColl As ESRI.ArcGIS.Geometry.IPointCollection
        Dim pRelationalOperator As ESRI.ArcGIS.Geometry.IRelationalOperator
        Dim pTotalArea As Double
        Dim pPoint2 As ESRI.ArcGIS.Geometry.IPoint
        Dim frac As Double
        Dim pFeature1 As ESRI.ArcGIS.Geodatabase.IFeature
        Dim newarea As Double
        Dim pArea1 As Double
        Dim pHentity As System.Collections.DictionaryEntry
        Dim pProgBar As ESRI.ArcGIS.esriSystem.IStepProgressor
        Dim pMPoint As ESRI.ArcGIS.Geometry.IPoint
        Dim pLine As ESRI.ArcGIS.Geometry.IPolyline
        Dim pHERow As ESRI.ArcGIS.Geodatabase.IRow
        Dim pHEFCWSDCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pDEMQFilterWSD As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pStatusBar As ESRI.ArcGIS.esriSystem.IStatusBar
        Dim pWSDFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pDEMQFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
        pDEMQFilterWSD = New ESRI.ArcGIS.Geodatabase.QueryFilter
        pQFilt2 = New ESRI.ArcGIS.Geodatabase.QueryFilter
        Dim pHREFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pDEMPt As ESRI.ArcGIS.Geometry.IPoint
        Dim ArcLenValues As Double
        Dim pInPtColl As ESRI.ArcGIS.Geometry.IPointCollection
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable

        Dim pWSDQFilter As IQueryFilter

        'SET UP DATA ACCESS OBJECTS FOR FEATURE DATA SETS 
        If bInlandExist Then
            ' With inland data present, the reach and watershed layers come from the file
            ' geodatabase; otherwise the passed layers are used. Field indexes are still looked up
            ' on pHEFL and pWSDFL, so the opened classes must share their field order.
            pHEFLayer = cvs_fc2fl(pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFCREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass))
            pWSDLayer = cvs_fc2fl(pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFCWSD, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass))
        Else
            pHEFLayer = pHEFL
            pWSDLayer = pWSDFL
        End If
        NumSubs = pHEFL.FeatureClass.FeatureCount(Nothing)

        'FIND THE INDEXES FOR FEILD NAME IN HUC13LAYERFC 
        tmpPtField = pHEFL.FeatureClass.Fields.FindField("ARCID")
        BasAreaInd = pHEFL.FeatureClass.Fields.FindField("GRID_CODE")
        FromNodeInd = pHEFL.FeatureClass.Fields.FindField("FROM_NODE")
        ToNodeInd = pHEFL.FeatureClass.Fields.FindField("TO_NODE")
        BasInd = pHEFL.FeatureClass.Fields.FindField("Subbasin")
        OutletInd = pHEFL.FeatureClass.Fields.FindField("SubbasinR")
        AreaInd = pHEFL.FeatureClass.Fields.FindField("AREAC")
        HruLenInd = pHEFL.FeatureClass.Fields.FindField("Len2")
        HruSlpInd = pHEFL.FeatureClass.Fields.FindField("Slo2")
        HRUWidthIndex = pHEFL.FeatureClass.Fields.FindField("Wid2")
        HRUDepthIndex = pHEFL.FeatureClass.Fields.FindField("Dep2")
        MinElevInd = pHEFL.FeatureClass.Fields.FindField("MinEl")
        MaxElevInd = pHEFL.FeatureClass.Fields.FindField("MaxEl")
        'FIND THE INDEXES FOR FEILD NAMES IN WSDLAYERFC 
        WSDGridInd = pWSDLayer.FeatureClass.Fields.FindField("GRIDCODE")
        WSDAreaInd = pWSDLayer.FeatureClass.Fields.FindField("Shape_AREA")
        SlpLenIndex = pWSDFL.FeatureClass.Fields.FindField("Len1")
        SlpIndex = pWSDFL.FeatureClass.Fields.FindField("Csl")

        SBDictOrig = New System.Collections.Hashtable
        WSDDictElev = New System.Collections.Hashtable
        WSDDictReach = New System.Collections.Hashtable
        WSDDictReached = New System.Collections.Hashtable
        SBDictArea = New System.Collections.Hashtable
        ReachHRUFlag = New System.Collections.Hashtable

        'Check if basins have HRU with outlet
        pTableSort = mSWMain.pSortedTable(pHEFLayer.FeatureClass, "SUBBASIN", True, False, Nothing)
        pCursor = pTableSort.Rows
        pHERow = pCursor.NextRow
        Do Until pHERow Is Nothing
            ' Hashtable.Add throws on a repeated key, so a second row with the same Subbasin value
            ' ends in the error handler.
            SBDictOrig.Add(pHERow.Value(BasInd), pHERow.Value(OutletInd))
            WSDDictReached.Add(pHERow.Value(BasInd), 0) 'Not reached subbasin proposed reaching
            ' The keys gathered here are every positive downstream subbasin, meaning subbasins
            ' that receive flow; the "0" value is only a placeholder.
            If Not (WSDDictElev.ContainsKey(pHERow.Value(OutletInd))) And (pHERow.Value(OutletInd) > 0) Then
                WSDDictElev.Add(pHERow.Value(OutletInd), "0")
            End If

            'Find total area for subbasin
            pDEMQFilterWSD.WhereClause = "GRIDCODE=" & Str(pHERow.Value(BasInd))
            ' The subbasin's own area is taken from the first watershed polygon whose GRIDCODE
            ' equals the subbasin number.
            SearchCursor = pWSDLayer.Search(pDEMQFilterWSD, False)
            pSearchFeature = SearchCursor.NextFeature
            ' Shape_AREA times the squared XY factor over 10000 gives hectares when the factor
            ' yields metres, e.g. 2,500,000 m² with factor 1 stores 250.
            SBDictArea.Add(pHERow.Value(BasInd), pSearchFeature.Value(WSDAreaInd) * dblXYFactor ^ 2 / 10000)

            pHERow = pCursor.NextRow
            If Not (SearchCursor Is Nothing) Then
                ' The cursor is released explicitly each iteration so the geodatabase cursor is
                ' freed at once rather than when the .NET finalizer runs.
                If Runtime.InteropServices.Marshal.IsComObject(SearchCursor) Then Runtime.InteropServices.Marshal.ReleaseComObject(SearchCursor)
                SearchCursor = Nothing
                GC.Collect()
            End If

        Loop

        'Set reaching table for reached subbasins
        For Each ArcKey In SBDictOrig.Keys
            ' Order sets precedence: SubbasinR 0 marks an outlet ("2"), then a subbasin something
            ' drains into ("0"), and everything else is a headwater with no inflow ("1").
            If SBDictOrig(ArcKey) = 0 Then
                WSDDictReach.Add(ArcKey, "2") 'Outlet subbasin
            End If
            If (WSDDictElev.ContainsKey(ArcKey)) AndAlso Not (WSDDictReach.ContainsKey(ArcKey)) Then
                WSDDictReach.Add(ArcKey, "0") 'Inflow subbasin
            End If
            If Not (WSDDictReach.ContainsKey(ArcKey)) Then
                WSDDictReach.Add(ArcKey, "1") 'Standalone subbasin
            End If
        Next

        'Find total drainage area for each subbasin
        For Each ReachNum In SBDictOrig.Keys
            ' Only headwaters start a walk. Each walk adds an area downstream hop by hop until it
            ' reaches an outlet.
            k1 = 0
            If WSDDictReach(ReachNum) = "1" Then
                pReply = ReachNum
                pArea1 = SBDictArea(pReply)
                ' Example: A(10)→B(5)→C(3, outlet), D(4)→B. Walking from A gives B=15, C=18.
                ' Walking from D gives B=19, and since B is already marked, it carries only 4, so
                ' C=22, the correct total.
                Do While WSDDictReach(pReply) <> "2"
                    ' On a subbasin's first visit, the carried amount becomes its whole
                    ' accumulated area. On later visits only the headwater's original amount is
                    ' passed on, which prevents double counting.
                    If WSDDictReached(pReply) = "0" Then
                        pArea1 = SBDictArea(pReply)
                        WSDDictReached(pReply) = 1
                    End If
                    newarea = SBDictArea(SBDictOrig(pReply)) + pArea1
                    SBDictArea(SBDictOrig(pReply)) = newarea
                    pReply = SBDictOrig(pReply)
                    k1 = k1 + 1
                    ' A walk longer than one million hops means the downstream links form a loop
                    ' or never reach an outlet, so the function stops with False.
                    If k1 > 1000000 Then
                        'There is unconnected sequence of reach !
                        MsgBox("Incorrect connectivity downstream from subbasin " & Str(pReply) & ". Reach parameter calculation will end.", MsgBoxStyle.Information, "ArcSWAT")
                        Return False
                    End If
                Loop
            End If
        Next

        'Store subbasin reach parameters; AREA,LEN1,CSL,WID1,DEP1 in appropriate fields and Precalculate Length, Slope, Width, Depth.
        tmpElev = 1
        pHEFCursor = pHEFL.Search(Nothing, False)
        pHEFeat = pHEFCursor.NextFeature
        pStatusBar = pApp.StatusBar
        pProgBar = pStatusBar.ProgressBar
        pTable = pHEFL.FeatureClass
        pProgBar.MinRange = 0
        pProgBar.MaxRange = pTable.RowCount(Nothing)
        pProgBar.StepValue = 1
        Do While Not (pHEFeat Is Nothing)
            'Enumerate the Reach
            pStatusBar.Message(0) = "Calculating reach " & tmpElev & " of " & pProgBar.MaxRange.ToString & " ..."
            pStatusBar.StepProgressBar()
            ' The accumulated area is looked up by the feature's Subbasin value, so each reach
            ' receives its subbasin's total drainage area.
            tmpDbl = SBDictArea(pHEFeat.Value(BasInd)) 'Area stored in hectares
            pHEFeat.Value(AreaInd) = tmpDbl
            ' With area in hectares, area×0.01 is km². For example, 2500 ha gives 25 km², width
            ' 1.29×25^0.6≈8.90 and depth 0.13×25^0.4≈0.47.
            pHEFeat.Value(HRUWidthIndex) = 1.29 * ((tmpDbl * 0.01) ^ 0.6) '1.29 * (AREA / 100) ^ 0.6
            pHEFeat.Value(HRUDepthIndex) = 0.13 * ((tmpDbl * 0.01) ^ 0.4) '0.13 * (AREA / 100)^ 0.4
            tmpDbl = pHEFeat.Value(AreaInd)
            'Changed for ver 631
            gxerl = "Set pHEPtColl=PHEF.ShapeCopy"
            pInPtColl = pHEFeat.ShapeCopy
            pDEMPt = New ESRI.ArcGIS.Geometry.Point
            pGeomColl = pHEFeat.ShapeCopy
            ' Sentinels chosen so the first sampled elevation replaces both.
            pMinElev = 9999999
            pMaxElev = -999999
            For i = 0 To pGeomColl.GeometryCount - 1
                pPath = pGeomColl.Geometry(i)
                ' Each part is sampled 0.1 cell inside its start, and later inside its end, so the
                ' point lands in the reach's own cell; with a 30-unit cell that is 3 units in.
                pPath.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriExtendAtFrom, 0.1 * dblCellSize, False, pDEMPt)
                pElev = ExtractRasterValueFromOnePoint(pDEMRL, pDEMPt)
                i2 = 0
                ' On NoData, searchingDemData is retried with an increasing step i2; after the
                ' fourth try the loop ends, warning if still NoData.
                Do While pElev = "NoData"
                    i2 = i2 + 1
                    pElev = searchingDemData(pDEMRL, pDEMPt, dblCellSize, i2)
                    If i2 = 4 Then
                        If pElev = "NoData" Then MsgBox("No dem value is found..", MsgBoxStyle.Exclamation, "ArcSWAT")
                        Exit Do
                    End If
                Loop
                If pElev < pMinElev Then pMinElev = pElev
                If pElev > pMaxElev Then pMaxElev = pElev
                pPath.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriExtendAtFrom, pPath.Length - 0.1 * dblCellSize, False, pDEMPt)
                pElev = ExtractRasterValueFromOnePoint(pDEMRL, pDEMPt)
                i2 = 0
                Do While pElev = "NoData"
                    i2 = i2 + 1
                    pElev = searchingDemData(pDEMRL, pDEMPt, dblCellSize, i2)
                    If i2 = 4 Then
                        If pElev = "NoData" Then MsgBox("No dem value is found..", MsgBoxStyle.Exclamation, "ArcSWAT")
                        Exit Do
                    End If
                Loop
                If pElev < pMinElev Then pMinElev = pElev
                If pElev > pMaxElev Then pMaxElev = pElev
            Next
            ' The Z factor is applied once, after the min/max comparison in raw DEM units.
            pHEFeat.Value(MaxElevInd) = pMaxElev * dblZFactor
            pHEFeat.Value(MinElevInd) = pMinElev * dblZFactor

            pLine = pHEFeat.Shape
            pHEFeat.Value(HruLenInd) = (pLine.Length * dblXYFactor)
            ' Slope is in percent: for example max 120, min 100 and length 4000 gives
            ' (20/4000)×100 = 0.5.
            pHEFeat.Value(HruSlpInd) = ((pHEFeat.Value(MaxElevInd) - pHEFeat.Value(MinElevInd)) / (pHEFeat.Value(HruLenInd))) * 100
            'Deal with Flat channel to simulate subsurface flow
            'Currently at least 0.1 percent is assigned to every channel
            If pHEFeat.Value(HruSlpInd) <= 0 Then
                pHEFeat.Value(HruSlpInd) = 0.1
            End If
            pStPt = Nothing
            pInPtColl = Nothing
            pMPoint = Nothing
            pEnumVertex = Nothing
            pHEFeat.Store()
            tmpElev = tmpElev + 1
            pHEFeat = pHEFCursor.NextFeature
            pHEFCWSDCursor = Nothing
            System.GC.Collect()
        Loop

        'Set-up cursor
        If Not pHEFCursor Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(pHEFCursor) Then
            Runtime.InteropServices.Marshal.ReleaseComObject(pHEFCursor)
        End If
        ' A new cursor restarts from the first reach for the second pass, and the progress bar is
        ' reset to match.
        pHEFCursor = pHEFL.Search(Nothing, False)
        pHEFeat = pHEFCursor.NextFeature
        pProgBar.Position = 0

        'Find longest flowpath for reaches that have more than one inlets
        tmpElev = 1
        ' The whole second pass, including the watershed Len1/Csl update below, runs only when the
        ' skip box is unchecked.
        If frmMainForm.chkSkipStrCheck.Checked = False Then
            Do While Not (pHEFeat Is Nothing)
                'Enumerate the Reach
                pStatusBar.Message(0) = "Checking reach length " & tmpElev & " of " & pProgBar.MaxRange.ToString & " ..."
                pStatusBar.StepProgressBar()
                pInGeomColl = pHEFeat.ShapeCopy
                ' A single-part reach keeps the first-pass length and slope and goes straight to
                ' the watershed update.
                If pInGeomColl.GeometryCount = 1 Then
                    'Not inlets into this reach 
                    GoTo NCont
                End If
                pToPtColl = New ESRI.ArcGIS.Geometry.Multipoint
                pMPtColl = New ESRI.ArcGIS.Geometry.Multipoint
                pInArcColl = New System.Collections.Hashtable
                pPathArc = New System.Collections.Hashtable
                HREArcCol = New System.Collections.Hashtable
                ' Each part's end and start points get the part index as ID. The multipoint
                ' position and hashtable key then equal that index, which the lookup at
                ' pInArcColl(j2) relies on.
                For i = 0 To pInGeomColl.GeometryCount - 1
                    pPath = pInGeomColl.Geometry(i)
                    pPoint = pPath.ToPoint
                    pClone2 = pPoint
                    pClone2.PointIDAware = True
                    pPoint.ID = i
                    pPathArc.Add(pPoint.ID, pPath)
                    pToPtColl.AddPoint(pPoint)
                    pPoint2 = pPath.FromPoint
                    pClone2 = pPoint2
                    pClone2.PointIDAware = True
                    pPoint2.ID = i
                    pInArcColl.Add(pPoint2.ID, pPath)
                    pMPtColl.AddPoint(pPoint2)
                Next

                ArcCountTo = 0 'Count of upstream subbasins
                For i = 0 To pInGeomColl.GeometryCount - 1
                    pPath = pInGeomColl.Geometry(i)
                    pPoint2 = pPath.FromPoint
                    pRelationalOperator = pPoint2
                    ' Both branches exit after the first to-point. A part whose start equals that
                    ' point is skipped, and every other part is traced.
                    For j = 0 To pToPtColl.PointCount - 1
                        pPoint = pToPtColl.Point(j)
                        If pRelationalOperator.Equals(pPoint) Then
                            Exit For
                        Else
                            ' Tracing follows end-to-start matches between parts and sums their
                            ' lengths. For example, P0 (100) ending where P2 (50) starts, with
                            ' P2's end matching no start, stores 150 for part 0.
                            SearchDone = False
                            ArcLenValues = 0
                            pPath2 = pPath
                            ArcCountTo = 0
                            'Recurrent search for contiguous link
                            Do While Not SearchDone
                                ArcCountTo = ArcCountTo + 1
                                ArcLenValues = ArcLenValues + pPath2.Length
                                pPoint = pPath2.ToPoint
                                pRelationalOperator = pPoint
                                For j2 = 0 To pMPtColl.PointCount - 1
                                    pPoint2 = pMPtColl.Point(j2)
                                    If pRelationalOperator.Equals(pPoint2) Then
                                        pPath2 = pInArcColl(j2)
                                        Exit For
                                    End If
                                Next
                                ' After a For loop finishes without Exit For, j2 equals
                                ' PointCount, which signals that no part continues the chain.
                                If j2 = pMPtColl.PointCount Then
                                    SearchDone = True
                                End If
                                ' More hops than twice the part count indicates a cycle among the
                                ' parts. The reach then falls back to its full shape length and
                                ' the weighting is skipped.
                                If ArcCountTo > pToPtColl.PointCount * 2 Then
                                    pLine = pHEFeat.Shape
                                    pHEFeat.Value(HruLenInd) = (pLine.Length * dblXYFactor)
                                    GoTo NextReach
                                End If
                            Loop
                            'Associate accumulated length with ToNode
                            HREArcCol.Add(i, ArcLenValues)
                            Exit For
                        End If
                    Next
                Next

                pWSDQFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
                ' Upstream reaches are those whose TO_NODE equals this reach's FROM_NODE.
                pWSDQFilter.WhereClause = "TO_NODE=" & pHEFeat.Value(FromNodeInd)
                pHREFCursor = pHEFL.Search(pWSDQFilter, False)
                pFeature1 = pHREFCursor.NextFeature
                pHREFDictTo = New System.Collections.Hashtable 'Contains inlet arcs
                pTotalArea = 0 'Used to compute regular length along confluence
                Do Until pFeature1 Is Nothing
                    For i = 0 To pMPtColl.PointCount - 1
                        pPoint2 = pMPtColl.Point(i)
                        pRelationalOperator = pPoint2
                        ' A point touches a line only at the line's endpoints. Each upstream
                        ' reach's AREAC is credited to the first part start it ends on.
                        If pRelationalOperator.Touches(pFeature1.ShapeCopy) Then
                            If pHREFDictTo.ContainsKey(i) Then
                                pHREFDictTo.Item(i) = pHREFDictTo.Item(i) + pFeature1.Value(AreaInd)
                            Else
                                pHREFDictTo.Add(i, pFeature1.Value(AreaInd))
                            End If
                            pTotalArea = pTotalArea + pFeature1.Value(AreaInd)
                            Exit For
                        End If
                    Next
                    pFeature1 = pHREFCursor.NextFeature
                Loop

                frac = 0
                For Each pHentity In pHREFDictTo
                    ' The area-weighted mean of traced lengths. For example, inlet areas 300 and
                    ' 100 with lengths 150 and 80 give 0.75×150+0.25×80 = 132.5.
                    frac = frac + ((pHentity.Value / pTotalArea) * HREArcCol(pHentity.Key))
                Next
                tmpDbl2 = 0
                If frac > 0 Then
                    'Compute contiguous length
                    pHEFeat.Value(HruLenInd) = (frac * dblXYFactor)
                Else
                    'No contigous reach exist
                    'USe long length
                    For Each pHentity In HREArcCol
                        ' When no weighting applies, the longest traced path becomes the reach
                        ' length.
                        If pHentity.Value > tmpDbl2 Then tmpDbl2 = pHentity.Value
                    Next
                    pHEFeat.Value(HruLenInd) = (tmpDbl2 * dblXYFactor)
                End If
NextReach:
                'Precalculate Slope
                pHEFeat.Value(HruSlpInd) = ((pHEFeat.Value(MaxElevInd) - pHEFeat.Value(MinElevInd)) / (pHEFeat.Value(HruLenInd))) * 100

                'Deal with Flat channel to simulate subsurface flow
                'Currently at least 0.1 percent is assigned to every channel
                If pHEFeat.Value(HruSlpInd) <= 0 Then
                    pHEFeat.Value(HruSlpInd) = 0.1
                End If

                pHEFeat.Store()

                'To update the slope length and channel slope  in the WSD layer

NCont:
                ' Single-part reaches reach this point with no query cursor open, so the release
                ' is guarded.
                If Not pHREFCursor Is Nothing Then
                    If Runtime.InteropServices.Marshal.IsComObject(pHREFCursor) Then Runtime.InteropServices.Marshal.ReleaseComObject(pHREFCursor)
                    pHREFCursor = Nothing
                    GC.Collect()
                End If

                ' The watershed polygon is matched through the reach's GRID_CODE. Len1 and Csl are
                ' filled from the reach only where Len1 is still 0, so existing values are kept.
                pDEMQFilterWSD.WhereClause = "GRIDCODE=" & Str(pHEFeat.Value(BasAreaInd))
                SearchCursor = pWSDFL.Search(pDEMQFilterWSD, False)
                pSearchFeature = SearchCursor.NextFeature
                If pSearchFeature.Value(SlpLenIndex) = 0 Then
                    pSearchFeature.Value(SlpLenIndex) = pHEFeat.Value(HruLenInd)
                    pSearchFeature.Value(SlpIndex) = pHEFeat.Value(HruSlpInd)
                    pSearchFeature.Store()
                End If

                If Not (SearchCursor Is Nothing) Then
                    If Runtime.InteropServices.Marshal.IsComObject(SearchCursor) Then Runtime.InteropServices.Marshal.ReleaseComObject(SearchCursor)
                    SearchCursor = Nothing
                    GC.Collect()
                End If

                pHEFeat = pHEFCursor.NextFeature
                tmpElev = tmpElev + 1
            Loop
        End If

        ' Clearing the references and releasing the main cursor drops the COM objects held by this
        ' run before success is reported.
        pHEFCWSDCursor = Nothing
        pWSDFeat = Nothing
        pQueryFilter = Nothing
        pGCS = Nothing
        pHEFLayer = Nothing
        pInFeat = Nothing
        pNewFeatCursor = Nothing
        pHEFeat = Nothing
        If Not pHEFCursor Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(pHEFCursor) Then
            Runtime.InteropServices.Marshal.ReleaseComObject(pHEFCursor)
        End If
        pHEFCursor = Nothing
        pArea = Nothing
        pSplitCurve = Nothing
        pFeterSelect = Nothing
        pWSDLayer = Nothing
        SearchCursor = Nothing
        pSearchFeature = Nothing
        pPurgeFeature = Nothing
        pMPFeat = Nothing
        pMPFCursor = Nothing
        pQFilt2 = Nothing
        pMPoint = Nothing
        Return True

ShowError:
        ' The report adds the last recorded step and the last watershed filter so the failing
        ' subbasin can be identified.
        mErrorHandler.ErrHandler(Err.Number, Err.Description, "mSWFlow", "Setparameters", gxerl & " " & pDEMQFilterWSD.WhereClause)
        ' The current reach is stored so edits made before the error are saved.
        If Not pHEFeat Is Nothing Then
            pHEFeat.Store()
        End If
        Return False

    End Function
#End Region

End Module
