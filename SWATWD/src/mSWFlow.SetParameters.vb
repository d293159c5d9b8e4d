' Derives SWAT reach parameters in two passes over every feature of the reach layer. The first
' pass looks up each reach's outlet point, collects all reaches upstream of it, and sums their
' subbasin areas into AREAC. From that area it derives channel width and depth, samples the DEM
' near both ends for MaxEl and MinEl, and writes length and percent slope. The second pass
' revisits multipart reaches, replaces Len2 with an upstream-area-weighted traced path length, and
' recomputes the slope. It then copies length and slope into any subbasin whose Len1 is still
' zero. mSWGlobal.gxerl holds a breadcrumb of the current step for the error handler.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Partial Module mSWFlow
    Public Function SetParameters(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pDEMRL As ESRI.ArcGIS.Carto.IRasterLayer, ByRef pHEFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pMPFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pWSDFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef dblXYFactor As Double, ByRef dblZFactor As Double, ByRef dblCellSize As Double, ByRef bInlandExist As Boolean, ByRef pWS As SWWorkspace) As Integer
        On Error GoTo ErrorHandler

        Dim pSbProQFilter As IQueryFilter = New QueryFilter
        Dim pGCS As IGeographicCoordinateSystem
        Dim pSbProF As IFeature, pSbProCur As IFeatureCursor
        Dim pOutletF As IFeature
        Dim pHEQFilter As IQueryFilter = New QueryFilter
        Dim pSBQueryFilter As IQueryFilter, pQFLT As IQueryFilter
        pSBQueryFilter = New QueryFilter
        pQFLT = New QueryFilter

        Dim pCHEFL As IFeatureLayer, pSBFL As IFeatureLayer
        If bInlandExist Then
            ' With inland features present, the upstream search and subbasin lookups use the reach
            ' and watershed feature classes opened from the file geodatabase workspace; otherwise
            ' they use the layers passed in.
            pCHEFL = mAGUtil.cvs_fc2fl(pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFCREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass))
            pSBFL = mAGUtil.cvs_fc2fl(pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFCWSD, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass))
        Else
            pCHEFL = pHEFL
            pSBFL = pWSDFL
        End If

        Dim intHEFCount As Integer, pStFs As IFields
        intHEFCount = pHEFL.FeatureClass.FeatureCount(Nothing)
        pStFs = pHEFL.FeatureClass.Fields
        Dim iPointID As Integer, iGridCode As Integer, fromcode As Integer, tocode As Integer, iSub As Integer, iSubR As Integer, iAreaC As Integer, iLen2 As Integer, iSlo1 As Integer, iWid2 As Object, iDep2 As Object, iMinEl As Integer, iMaxEl As Integer
        ' These field indexes are read and written late-bound on each feature; iSlo1 points at the
        ' Slo2 field, and a missing field gives -1 from FindField.
        iPointID = pStFs.FindField("ARCID")
        iGridCode = pStFs.FindField("GRID_CODE")
        fromcode = pStFs.FindField("FROM_NODE")
        tocode = pStFs.FindField("TO_NODE")
        iSub = pStFs.FindField("Subbasin")
        iSubR = pStFs.FindField("SubbasinR")
        iAreaC = pStFs.FindField("AREAC")
        iLen2 = pStFs.FindField("Len2")
        iSlo1 = pStFs.FindField("Slo2")
        iWid2 = pStFs.FindField("Wid2")
        iDep2 = pStFs.FindField("Dep2")
        iMinEl = pStFs.FindField("MinEl")
        iMaxEl = pStFs.FindField("MaxEl")
        pStFs = Nothing

        Dim pSBFGridCodeF As Integer, pSBFAreaC As Integer, pSBFLenF As Integer, pSBFSlope As Integer
        ' Shape_AREA is in squared map units, so it is scaled by dblXYFactor squared before the
        ' hectare conversion below.
        pSBFGridCodeF = pSBFL.FeatureClass.Fields.FindField("GRIDCODE")
        pSBFAreaC = pSBFL.FeatureClass.Fields.FindField("Shape_AREA")
        pSBFLenF = pSBFL.FeatureClass.Fields.FindField("Len1")
        pSBFSlope = pSBFL.FeatureClass.Fields.FindField("Csl")

        Dim iTmpCount As Object
        iTmpCount = 1
        Dim pHEFCur As IFeatureCursor, pHEF As IFeature
        ' A non-recycling cursor gives each NextFeature its own object, so a reach can be edited
        ' and stored while the loop continues.
        pHEFCur = pHEFL.Search(Nothing, False)
        pHEF = pHEFCur.NextFeature

        'define the progress bar
        Dim pStatusBar As ESRI.ArcGIS.esriSystem.IStatusBar
        Dim pProgressBar As ESRI.ArcGIS.esriSystem.IStepProgressor
        pStatusBar = pApp.StatusBar
        pProgressBar = pStatusBar.ProgressBar
        Dim pTb As ESRI.ArcGIS.Geodatabase.ITable
        pTb = pHEFL.FeatureClass
        ' The second pass reuses this range and only resets the position.
        pProgressBar.MaxRange = pTb.RowCount(Nothing)
        pProgressBar.StepValue = 1


        Dim pSelSet As ISelectionSet, pArea As IArea
        Dim pFlowCurve As ICurve, pHESEmumVtx As IEnumVertex
        Dim pUnionePoly As IGeometry
        Dim pLPolys() As IPolygon, pSbEnusegment As IEnumSegment
        Dim pHESEm As IEnumVertex
        Dim pHESeg As ISegment, pSbSeg As ISegment
        Dim pLPCurve As IPolycurve, pLPoint As IPoint
        Dim pSBF As IFeature, pSBFCur As IFeatureCursor
        Dim dblArea As Double, n As Integer, i As Integer
        Dim dblTotLength As Double, dblTotSlope As Double
        Dim pHEPtColl As IPointCollection, pSBEmumVtx As IEnumVertex
        Dim pSBPtColl As IPointCollection, pSBEm As IEnumVertex
        Dim pMPFCur As IFeatureCursor, pMPF As IFeature, pMPPt As IPoint
        Dim pSubbasinFCur As IFeatureCursor
        Dim pSubbasinF As IFeature
        Dim pSelecSubFeatures As IFeatureSelection
        Dim pHERFCur As IFeatureCursor


        While Not pHEF Is Nothing
            pStatusBar.Message(0) = "Calculating reach " & iTmpCount & " of " & pProgressBar.MaxRange & " ..."
            pStatusBar.StepProgressBar()

            If iTmpCount = 10 Then
                iTmpCount = iTmpCount
            End If


            '1. Get the total area for the reach:
            dblArea = 0
            ' The reach's ARCID is matched to the outlet layer's POINTID; Str puts a leading space
            ' before positive numbers, which the SQL clause accepts.
            pQFLT.WhereClause = "POINTID=" & Str(pHEF.Value(iPointID))
            mSWGlobal.gxerl = "set pMPFCur=pMPFL.Search(pMPQFlt, False)"
            pMPFCur = pMPFL.Search(pQFLT, False)
            mSWGlobal.gxerl = "Set pMPF = pMPFCur.NextFeature"
            pMPF = pMPFCur.NextFeature
            ' A reach without an outlet keeps its old AREAC, elevations and slope, but the second
            ' pass still visits it.
            If pMPF Is Nothing Then
                MsgBox("No outlet is found...", MsgBoxStyle.Exclamation, "ArcSWAT")
                iTmpCount = iTmpCount + 1
                pHEF = pHEFCur.NextFeature
                Continue While
            End If
            pMPPt = pMPF.Shape
            mSWGlobal.gxerl = "Set pHE1SelSet = ExtractUpstreamFromOutlet2(pMPPt, pCHEFL, dblCellsize/100 )"
            ' The snapping tolerance is one hundredth of a cell, e.g. 0.3 for a 30-unit cell.
            pSelSet = ExtractUpstreamFromOutlet2(pMPPt, pCHEFL, dblCellSize / 100)

            pSelSet.Search(Nothing, False, pSubbasinFCur)
            pSubbasinF = pSubbasinFCur.NextFeature
            While Not pSubbasinF Is Nothing
                ' Each upstream reach's GRID_CODE selects its subbasin, and only the first match
                ' is summed; e.g. Shape_AREA 2,000,000 with an XY factor of 1 adds 200 ha.
                pSBQueryFilter.WhereClause = "GRIDCODE=" & Str(pSubbasinF.Value(iGridCode))
                pSBFCur = pSBFL.Search(pSBQueryFilter, False)
                pSBF = pSBFCur.NextFeature
                mSWGlobal.gxerl = 5
                dblArea = dblArea + (pSBF.Value(pSBFAreaC) * dblXYFactor ^ 2) / 10000       'covert to ha
                pSubbasinF = pSubbasinFCur.NextFeature

                pSBFCur = Nothing
                ' Forcing a collection lets the dropped COM cursor be released before the next
                ' query.
                System.GC.Collect()
            End While

            mSWGlobal.gxerl = 6
            pHEF.Value(iAreaC) = dblArea
            ' dblArea * 0.01 turns hectares into km²; for 200 ha, width is 1.29 * 2^0.6 ≈ 1.96 and
            ' depth is 0.13 * 2^0.4 ≈ 0.17.
            pHEF.Value(iWid2) = 1.29 * ((dblArea * 0.01) ^ 0.6)
            pHEF.Value(iDep2) = 0.13 * ((dblArea * 0.01) ^ 0.4)
            dblArea = pHEF.Value(iAreaC)
            mSWGlobal.gxerl = "Set pHEPtColl=PHEF.ShapeCopy"
            pHEPtColl = pHEF.ShapeCopy
            mSWGlobal.gxerl = "Set pHEEmVtx= pHEPtColl.EnumVertices"
            pHESEmumVtx = pHEPtColl.EnumVertices
            Dim iVertexID As Integer
            ' Pass 0 samples near the start of the line and pass 1 near its end.
            For iVertexID = 0 To 1
                pHESEmumVtx.Next(pLPoint, 0, 0)
                mSWGlobal.gxerl = "rastervalue=ExtractRasterValueFromOnePoints..."

                Dim pledpt As IPoint
                pledpt = New ESRI.ArcGIS.Geometry.Point
                Dim porline As IPolyline
                porline = pHEF.ShapeCopy
                If iVertexID = 0 Then
                    ' The DEM is read one tenth of a cell inside each end, as an absolute
                    ' distance; with a 30-unit cell on a 1000-unit line it samples at 3 and at
                    ' 997.
                    porline.QueryPoint(esriSegmentExtension.esriExtendTangents, 0.1 * dblCellSize, False, pledpt)
                Else
                    porline.QueryPoint(esriSegmentExtension.esriExtendTangents, porline.Length - 0.1 * dblCellSize, False, pledpt)
                End If

                Dim pOneRasterValue As Object, intAdj As Short

                pOneRasterValue = mAGUtil.ExtractRasterValueFromOnePoint(pDEMRL, pledpt)
                intAdj = 0
                ' On NoData, searchingDemData is retried with intAdj 1 to 4; if all four fail, a
                ' message is shown and the non-numeric result leaves the elevation field
                ' unwritten.
                While pOneRasterValue = "NoData"
                    intAdj = intAdj + 1
                    pOneRasterValue = searchingDemData(pDEMRL, pledpt, dblCellSize, intAdj)
                    If intAdj = 4 Then
                        If pOneRasterValue = "NoData" Then MsgBox("No dem value is found..", MsgBoxStyle.Exclamation, "ArcSWAT")
                        Exit While
                    End If
                End While
                ' The start value becomes MaxEl and the end value MinEl, each scaled by
                ' dblZFactor.
                If iVertexID = 0 AndAlso IsNumeric(pOneRasterValue) Then
                    pHEF.Value(iMaxEl) = pOneRasterValue * dblZFactor
                ElseIf iVertexID = 1 AndAlso IsNumeric(pOneRasterValue) Then
                    pHEF.Value(iMinEl) = pOneRasterValue * dblZFactor
                End If
                pHESEmumVtx.ResetToEnd()
            Next

            '2. Get the slope
            '2.1 get the length
            Dim pFlowline As IPolyline
            pFlowline = pHEF.Shape

            ' Len2 is the shape length converted by dblXYFactor.
            pHEF.Value(iLen2) = pFlowline.Length * dblXYFactor

            ' Slope is a percentage, e.g. MaxEl 120, MinEl 100 and Len2 1000 give 2; a zero or
            ' negative result is floored at 0.1.
            pHEF.Value(iSlo1) = (((pHEF.Value(iMaxEl)) - (pHEF.Value(iMinEl))) / pHEF.Value(iLen2)) * 100
            If pHEF.Value(iSlo1) <= 0 Then
                pHEF.Value(iSlo1) = 0.1
            End If

            pLPoint = Nothing
            pHEPtColl = Nothing
            pMPPt = Nothing
            pHESEmumVtx = Nothing

            pHEF.Store()
            iTmpCount = iTmpCount + 1
            pHEF = pHEFCur.NextFeature
            pSbProCur = Nothing
            System.GC.Collect()
        End While

        ' A fresh cursor restarts at the first reach for the length check.
        pHEFCur = pHEFL.Search(Nothing, False)
        pHEF = pHEFCur.NextFeature
        pProgressBar.Position = 0
        iTmpCount = 1
        While Not pHEF Is Nothing
            pStatusBar.Message(0) = "Checking reach length " & iTmpCount & " of " & pProgressBar.MaxRange & " ..."
            pStatusBar.StepProgressBar()

            ' The reach's own subbasin is fetched here because its Len1 and Csl may be filled at
            ' the end of this pass.
            pSBQueryFilter.WhereClause = "GRIDCODE=" & Str(pHEF.Value(iGridCode))
            pSBFCur = pSBFL.Search(pSBQueryFilter, False)
            pSBF = pSBFCur.NextFeature
            Dim pFlowGeodbCollection As IGeometryCollection
            Dim pSbGeoColl As IGeometryCollection
            Dim pFlowPath As IPath, pSBPath As IPath
            Dim pFrompoint As IPoint, ptspfrompoint As IPoint, ptspsbfrompoint As IPoint
            Dim pSBBagPtColl As IPointCollection
            pFlowGeodbCollection = pHEF.ShapeCopy
            ' Single-part reaches keep their first-pass length and slope.
            If pFlowGeodbCollection.GeometryCount = 1 Then
                'a single path has no flow direction to resolve
            Else
                If pHEF.Value(fromcode) = 43 Then
                    i = i
                End If
                pSBBagPtColl = New Multipoint
                Dim pSBPointCol As IPointCollection, pSBIDPtCol As IPointIDAware
                Dim pFrptCol As IPointCollection, pIDPtCol As IPointIDAware
                Dim ptspid As IPoint, ptspsbfrid As IPoint
                Dim sBBagFrPtColl As IPointCollection, sBBagNextFrPtColl As IPointCollection
                Dim pFrBagPtColl, pNextBagFrPtColl As IPointCollection
                pNextBagFrPtColl = New Multipoint
                Dim pFrompointID As New Hashtable
                Dim pLinePathLenID As New Hashtable
                Dim pLinePathID As New Hashtable
                Dim ptsptid As IPoint, pFlPathID As IPath, pFirstPath As IPath
                Dim dblFlowlength As Double
                ' Every part is indexed by its part number: its to-point goes into pSBBagPtColl
                ' and its from-point into pNextBagFrPtColl, and pFrompointID maps that number to
                ' the part so tracing can jump from a point match to the next path.
                For n = 0 To pFlowGeodbCollection.GeometryCount - 1
                    pFlowPath = pFlowGeodbCollection.Geometry(n)
                    ptsptid = pFlowPath.ToPoint
                    pIDPtCol = ptsptid
                    pIDPtCol.PointIDAware = True
                    ptsptid.ID = n
                    pLinePathLenID.Add(ptsptid.ID, pFlowPath)
                    pSBBagPtColl.AddPoint(ptsptid)


                    ptspfrompoint = pFlowPath.FromPoint
                    pIDPtCol = ptspfrompoint
                    pIDPtCol.PointIDAware = True
                    ptspfrompoint.ID = n
                    pFrompointID.Add(ptspfrompoint.ID, pFlowPath)
                    pNextBagFrPtColl.AddPoint(ptspfrompoint)
                Next 'n

                Dim ii As Integer
                Dim sbRelationOperator As IRelationalOperator
                Dim relOperator As IRelationalOperator
                Dim IsDone2 As Boolean
                Dim dblFlLen As Double
                Dim pNewFlowGeom As IPath
                Dim lengthRatio As Double
                ' For each part, the inner loop only ever examines the first to-point before
                ' exiting. If the part's from-point equals it, no length is recorded. Otherwise
                ' the part is walked downstream by repeatedly finding a part whose from-point
                ' equals the current to-point, summing lengths in map units until no match
                ' remains, and the total is stored in pLinePathID under the part number.
                For ii = 0 To pFlowGeodbCollection.GeometryCount - 1
                    pFlowPath = pFlowGeodbCollection.Geometry(ii)
                    ptspfrompoint = pFlowPath.FromPoint
                    sbRelationOperator = ptspfrompoint

                    For n = 0 To pSBBagPtColl.PointCount - 1
                        ptspid = pSBBagPtColl.Point(n)
                        If sbRelationOperator.Equals(ptspid) Then
                            Exit For
                        Else
                            IsDone2 = False
                            dblFlLen = 0
                            pNewFlowGeom = pFlowPath
                            Do While IsDone2 = False
                                dblFlLen = dblFlLen + pNewFlowGeom.Length
                                ptspid = pNewFlowGeom.ToPoint
                                sbRelationOperator = ptspid
                                For i = 0 To pNextBagFrPtColl.PointCount - 1
                                    ptspfrompoint = pNextBagFrPtColl.Point(i)
                                    If sbRelationOperator.Equals(ptspfrompoint) Then
                                        pNewFlowGeom = pFrompointID(i)
                                        Exit For
                                    End If
                                Next
                                ' The For loop leaves i one past the last index only when no
                                ' from-point matched, which ends the walk.
                                If i = pNextBagFrPtColl.PointCount Then
                                    IsDone2 = True
                                End If
                            Loop
                            pLinePathID.Add(ii, dblFlLen)
                            Exit For
                        End If
                    Next
                Next

                Dim pTlSubF() As IFeature

                Dim pFrQueryFilter As IQueryFilter
                pFrQueryFilter = New QueryFilter
                ' Upstream reaches are those whose TO_NODE equals this reach's FROM_NODE.
                pFrQueryFilter.WhereClause = "TO_NODE=" & pHEF.Value(fromcode)
                Dim pEnuHERF As IFeature
                pHERFCur = pHEFL.Search(pFrQueryFilter, False)
                Dim n1 As Integer, tpath As IPath
                pEnuHERF = pHERFCur.NextFeature
                Dim pTlHERF As New Hashtable, dblLenSum As Double
                dblLenSum = 0
                While Not pEnuHERF Is Nothing
                    'Legal features are found search their area
                    For n = 0 To pNextBagFrPtColl.PointCount - 1
                        ptspfrompoint = pNextBagFrPtColl.Point(n)
                        relOperator = ptspfrompoint
                        ' Each upstream reach is tied to the first part whose from-point
                        ' touches it and weighted by its AREAC. dblLenSum is therefore a sum
                        ' of areas. If two upstream reaches touch the same part, their areas
                        ' are added together under that part's key.
                        If relOperator.Touches(pEnuHERF.ShapeCopy) Then
                            pTlHERF(n) = If(pTlHERF.ContainsKey(n), pTlHERF(n), 0) + pEnuHERF.Value(iAreaC)
                            dblLenSum = dblLenSum + pEnuHERF.Value(iAreaC)
                            Exit For
                        End If
                    Next
                    pEnuHERF = pHERFCur.NextFeature
                End While
                Dim toLength As Double, toLengthRatio As Double
                toLengthRatio = 0
                Dim dicmeterator As IDictionaryEnumerator, dicItem As DictionaryEntry
                dicmeterator = pTlHERF.GetEnumerator
                While dicmeterator.MoveNext
                    dicItem = dicmeterator.Current
                    ' Each part's traced length is weighted by its share of upstream area; e.g.
                    ' areas 300 and 100 on parts with traced lengths 500 and 200 give 0.75*500 +
                    ' 0.25*200 = 425. A part with no recorded length contributes zero, and no
                    ' upstream reaches leave the ratio at 0.
                    toLengthRatio = toLengthRatio + ((dicItem.Value / dblLenSum) * pLinePathID(dicItem.Key))

                End While
                ' A positive traced length replaces the first-pass length. The slope is then recomputed from the
                ' same elevations, with the same 0.1 floor.
                If toLengthRatio > 0 Then
                    pHEF.Value(iLen2) = toLengthRatio
                End If
                pHEF.Value(iSlo1) = (((pHEF.Value(iMaxEl)) - (pHEF.Value(iMinEl))) / pHEF.Value(iLen2)) * 100
                If pHEF.Value(iSlo1) <= 0 Then
                    pHEF.Value(iSlo1) = 0.1
                End If
                pHEF.Store()
            End If
            ' The upstream cursor is released explicitly so its COM reference does not outlive
            ' this iteration.
            If Not pHERFCur Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pHERFCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pHERFCur)
                pHERFCur = Nothing
                System.GC.Collect()
            End If

            ' A subbasin whose Len1 is still zero takes this reach's final length and slope;
            ' existing non-zero values are left alone.
            If pSBF.Value(pSBFLenF) = 0 Then
                pSBF.Value(pSBFLenF) = pHEF.Value(iLen2)
                pSBF.Value(pSBFSlope) = pHEF.Value(iSlo1)
                pSBF.Store()
            End If
            If Not pSBFCur Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pSBFCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pSBFCur)
                pSBFCur = Nothing
                System.GC.Collect()
            End If
            pHEF = pHEFCur.NextFeature
            iTmpCount = iTmpCount + 1
        End While

CleanUp:
        pSbProCur = Nothing
        pSbProF = Nothing
        pSbProQFilter = Nothing
        pGCS = Nothing
        pCHEFL = Nothing
        pSubbasinF = Nothing
        pSubbasinFCur = Nothing
        pHEF = Nothing
        pHEFCur = Nothing
        pArea = Nothing
        pFlowCurve = Nothing
        pSelecSubFeatures = Nothing
        pSBFL = Nothing
        pSBFCur = Nothing
        pSBF = Nothing
        pMPF = Nothing
        pOutletF = Nothing
        pMPFCur = Nothing
        pQFLT = Nothing
        pMPPt = Nothing
        Exit Function

ErrorHandler:
        ' The breadcrumb and the last subbasin where clause are passed along to locate the failing
        ' step.
        mErrorHandler.ErrHandler(Err.Number, Err.Description, "mSWFlow", "Setparameters", mSWGlobal.gxerl & " " & pSBQueryFilter.WhereClause)
        ' Storing the current reach keeps any field values already set on it before the failure.
        If Not pHEF Is Nothing Then pHEF.Store()
        Resume CleanUp
    End Function

End Module
