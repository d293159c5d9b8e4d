Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster

''' <summary>
''' Outlet, inlet and point source work on the MonitoringPoint layer. Type codes: L, O, T, M
''' outlets; W, I inlets; P, D point sources; R reservoir. A point's POINTID holds the ARCID of
''' the reach it lies on.
''' </summary>
Module mSWPoints

    ''' <summary>
    ''' Returns the first line feature of pFC within dDistance of the point, or Nothing.
    ''' </summary>
    Public Function GetLineFeatureNearPoint(ByRef pFC As IFeatureClass, ByRef pPnt As IPoint, ByVal dDistance As Double) As IFeature
        Dim pTopoOp As ITopologicalOperator
        Dim pSpatialFilter As ISpatialFilter

        pTopoOp = pPnt
        pSpatialFilter = New SpatialFilter
        With pSpatialFilter
            .Geometry = pTopoOp.Buffer(dDistance)
            .GeometryField = pFC.ShapeFieldName
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        End With
        GetLineFeatureNearPoint = pFC.Search(pSpatialFilter, False).NextFeature

        pSpatialFilter = Nothing
        pTopoOp = Nothing
    End Function

    ''' <summary>
    ''' Selects the features of pFL inside the envelope dblDistX by dblDistY on each side of the
    ''' point. bNewSelection True replaces the layer's selection, False adds to it.
    ''' </summary>
    Public Sub SelectByShape(ByRef pApp As IApplication, ByRef pFL As IFeatureLayer, ByRef pPnt As IPoint, _
                             ByVal dblDistX As Double, ByVal dblDistY As Double, ByVal bNewSelection As Boolean)
        Dim pEnv As IEnvelope
        Dim pSpatialFilter As ISpatialFilter
        Dim pFeatSel As IFeatureSelection

        pEnv = New Envelope
        With pEnv
            .XMin = pPnt.X - dblDistX
            .XMax = pPnt.X + dblDistX
            .YMin = pPnt.Y - dblDistY
            .YMax = pPnt.Y + dblDistY
        End With

        pSpatialFilter = New SpatialFilter
        With pSpatialFilter
            .Geometry = pEnv
            .GeometryField = pFL.FeatureClass.ShapeFieldName
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        End With

        pFeatSel = pFL
        If bNewSelection Then
            pFeatSel.SelectFeatures(pSpatialFilter, esriSelectionResultEnum.esriSelectionResultNew, False)
        Else
            pFeatSel.SelectFeatures(pSpatialFilter, esriSelectionResultEnum.esriSelectionResultAdd, False)
        End If

        pFeatSel = Nothing
        pSpatialFilter = Nothing
        pEnv = Nothing
    End Sub

    ''' <summary>
    ''' Adds the outlet fields in WDOUTLET's order (POINTID, GRID_CODE, Xpr, Ypr, Lat, Long_, Elev, Name,
    ''' Type); fields that exist are left as they are.
    ''' </summary>
    Public Sub AddField(ByRef pFL As IFeatureLayer)
        Dim pFCls As IFeatureClass
        pFCls = pFL.FeatureClass
        Call Table_AddField(pFCls, "POINTID", True, esriFieldType.esriFieldTypeInteger, 10, 0, 0)
        Call Table_AddField(pFCls, "GRID_CODE", True, esriFieldType.esriFieldTypeInteger, 10, 0, 0)
        Call Table_AddField(pFCls, "Xpr", True, esriFieldType.esriFieldTypeDouble, 15, 0, 0)
        Call Table_AddField(pFCls, "Ypr", True, esriFieldType.esriFieldTypeDouble, 15, 0, 0)
        Call Table_AddField(pFCls, "Lat", True, esriFieldType.esriFieldTypeDouble, 15, 0, 0)
        Call Table_AddField(pFCls, "Long_", True, esriFieldType.esriFieldTypeDouble, 15, 0, 0)
        Call Table_AddField(pFCls, "Elev", True, esriFieldType.esriFieldTypeDouble, 15, 0, 0)
        Call Table_AddField(pFCls, "Name", True, esriFieldType.esriFieldTypeString, 24, 0, 0)
        Call Table_AddField(pFCls, "Type", True, esriFieldType.esriFieldTypeString, 5, 0, 0)
    End Sub

    ''' <summary>
    ''' Builds the outlet points of the stream network, one per stream link: the cell of the link
    ''' with the highest flow accumulation. The points go into SDOUTLET of the project geodatabase
    ''' (fields as WDOUTLET, Type "L", GRID_CODE = link value) and are returned as the
    ''' MonitoringPoint layer.
    ''' </summary>
    Public Function create2(ByRef pApp As IApplication, ByRef pStreamLinkGDS As IGeoDataset, ByRef strFlowAccPath As String, ByRef pWS As SWWorkspace) As IFeatureLayer
        On Error GoTo ErrHandler
        Dim pRasBandCol As IRasterBandCollection
        Dim pSLRawPixels As IRawPixels
        Dim pFARawPixels As IRawPixels
        Dim pSLProps As IRasterProps
        Dim pFAProps As IRasterProps
        Dim pSLBlock As IPixelBlock
        Dim pFABlock As IPixelBlock
        Dim pPnt As IPnt
        Dim pFlowAccR As IRaster
        Dim pLinkMax As System.Collections.Hashtable
        Dim pEntry As System.Collections.DictionaryEntry
        Dim vLink As Object
        Dim vAcc As Object
        Dim dblCellX, dblCellY, dblFACellX, dblFACellY, dblX, dblY As Double
        Dim iCol, iRow, iFACol, iFARow As Integer
        Dim pFWS As IFeatureWorkspace
        Dim pFC As IFeatureClass
        Dim pFeat As IFeature
        Dim pPoint As IPoint

        pApp.StatusBar.Message(0) = "Creating outlets..."

        'stream link grid
        pRasBandCol = pStreamLinkGDS
        pSLRawPixels = pRasBandCol.Item(0)
        pSLProps = pRasBandCol.Item(0)
        pPnt = New DblPnt
        pPnt.SetCoords(pSLProps.Width, pSLProps.Height)
        pSLBlock = pSLRawPixels.CreatePixelBlock(pPnt)

        'flow accumulation grid
        pFlowAccR = cvs_rds2r(ras_openrds(ws_fileDir(strFlowAccPath), ws_filename(strFlowAccPath)))
        pRasBandCol = pFlowAccR
        pFARawPixels = pRasBandCol.Item(0)
        pFAProps = pRasBandCol.Item(0)
        pPnt = New DblPnt
        pPnt.SetCoords(pFAProps.Width, pFAProps.Height)
        pFABlock = pFARawPixels.CreatePixelBlock(pPnt)

        pPnt = New DblPnt
        pPnt.SetCoords(0, 0)
        pSLRawPixels.Read(pPnt, pSLBlock)
        pFARawPixels.Read(pPnt, pFABlock)

        dblCellX = (pSLProps.Extent.XMax - pSLProps.Extent.XMin) / pSLProps.Width
        dblCellY = (pSLProps.Extent.YMax - pSLProps.Extent.YMin) / pSLProps.Height
        dblFACellX = (pFAProps.Extent.XMax - pFAProps.Extent.XMin) / pFAProps.Width
        dblFACellY = (pFAProps.Extent.YMax - pFAProps.Extent.YMin) / pFAProps.Height

        ' Link value -> {highest accumulation, x, y} of its cell centres. The accumulation cell is
        ' found from the centre's coordinates, so the two grids may differ in extent.
        pLinkMax = New System.Collections.Hashtable
        For iRow = 0 To pSLProps.Height - 1
            For iCol = 0 To pSLProps.Width - 1
                vLink = pSLBlock.GetVal(0, iCol, iRow)
                If vLink <> pSLProps.NoDataValue Then
                    dblX = pSLProps.Extent.XMin + (iCol + 0.5) * dblCellX
                    dblY = pSLProps.Extent.YMax - (iRow + 0.5) * dblCellY
                    iFACol = CInt(Fix((dblX - pFAProps.Extent.XMin) / dblFACellX))
                    iFARow = CInt(Fix((pFAProps.Extent.YMax - dblY) / dblFACellY))
                    If iFACol >= 0 And iFACol < pFAProps.Width And iFARow >= 0 And iFARow < pFAProps.Height Then
                        vAcc = pFABlock.GetVal(0, iFACol, iFARow)
                        If vAcc <> pFAProps.NoDataValue Then
                            If Not pLinkMax.ContainsKey(CInt(vLink)) Then
                                pLinkMax.Add(CInt(vLink), New Double() {CDbl(vAcc), dblX, dblY})
                            ElseIf CDbl(vAcc) > pLinkMax(CInt(vLink))(0) Then
                                pLinkMax(CInt(vLink)) = New Double() {CDbl(vAcc), dblX, dblY}
                            End If
                        End If
                    End If
                End If
            Next
        Next

        'outlet feature class, same fields as WDOUTLET
        pWS.delete(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFOUTLET)
        pFWS = pWS.workspace(SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB)
        pFC = pFWS.CreateFeatureClass(pWS(SWWorkspace.mxeSWDSN.mxeSWDSN_SDFOUTLET), _
                                      Table_CreateBasicFields(esriGeometryType.esriGeometryPoint, False, False, pStreamLinkGDS.SpatialReference), _
                                      Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        create2 = pWS.createlayer(pFC, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFMP, True)
        AddField(create2)

        For Each pEntry In pLinkMax
            pPoint = New ESRI.ArcGIS.Geometry.Point
            pPoint.PutCoords(pEntry.Value(1), pEntry.Value(2))
            pFeat = pFC.CreateFeature
            pFeat.Shape = pPoint
            pFeat.Value(pFeat.Fields.FindField("GRID_CODE")) = pEntry.Key
            pFeat.Value(pFeat.Fields.FindField("Xpr")) = pPoint.X
            pFeat.Value(pFeat.Fields.FindField("Ypr")) = pPoint.Y
            pFeat.Value(pFeat.Fields.FindField("Type")) = "L"
            pFeat.Store()
        Next

        pSLBlock = Nothing
        pFABlock = Nothing
        pFlowAccR = Nothing
        pLinkMax = Nothing
        pFeat = Nothing
        pFC = Nothing
        Exit Function

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mSWPoints", "create2", Nothing)
    End Function

    ''' <summary>
    ''' Writes the point coordinates: Xpr and Ypr as stored, Lat and Long_ projected into pGCS.
    ''' bAllPoints False only fills points whose Lat is still empty.
    ''' </summary>
    Public Sub SetParameters(ByRef pMPFL As IFeatureLayer, ByRef pGCS As IGeographicCoordinateSystem, ByVal bAllPoints As Boolean)
        On Error GoTo ErrHandler
        Dim pQF As IQueryFilter
        Dim pFCur As IFeatureCursor
        Dim pMPF As IFeature
        Dim pPnt As IPoint
        Dim pPntGeog As IPoint
        Dim iXpr, iYpr, iLat, iLong As Integer

        iXpr = pMPFL.FeatureClass.FindField("Xpr")
        iYpr = pMPFL.FeatureClass.FindField("Ypr")
        iLat = pMPFL.FeatureClass.FindField("Lat")
        iLong = pMPFL.FeatureClass.FindField("Long_")
        pQF = New QueryFilter
        If Not bAllPoints Then pQF.WhereClause = "Lat IS NULL"

        pFCur = pMPFL.Search(pQF, False)
        pMPF = pFCur.NextFeature
        Do Until pMPF Is Nothing
            pPnt = pMPF.Shape
            pPntGeog = pMPF.ShapeCopy
            pPntGeog.Project(pGCS)
            pMPF.Value(iXpr) = pPnt.X
            pMPF.Value(iYpr) = pPnt.Y
            pMPF.Value(iLat) = pPntGeog.Y
            pMPF.Value(iLong) = pPntGeog.X
            pMPF.Store()
            pMPF = pFCur.NextFeature
        Loop

        pFCur = Nothing
        pMPF = Nothing
        Exit Sub

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mSWPoints", "SetParameters", Nothing)
    End Sub

    ''' <summary>
    ''' Writes into GRID_CODE of each point (of pQFilt; Nothing for all) the GRIDCODE of the
    ''' subbasin polygon it lies in. Points in no polygon keep their value. False on an error.
    ''' </summary>
    Public Function SetGridCode(ByRef pWSDFL As IFeatureLayer, ByRef pMPFL As IFeatureLayer, ByRef pQFilt As IQueryFilter) As Boolean
        On Error GoTo ErrHandler
        Dim pFCur As IFeatureCursor
        Dim pMPF As IFeature
        Dim pWSDF As IFeature
        Dim pPnt As IPoint
        Dim iGridCode As Integer

        iGridCode = pMPFL.FeatureClass.FindField("GRID_CODE")
        pFCur = pMPFL.Search(pQFilt, False)
        pMPF = pFCur.NextFeature
        Do Until pMPF Is Nothing
            pPnt = pMPF.Shape
            pWSDF = ExtractFeatureFromOnePoint(pWSDFL, pPnt)
            If Not pWSDF Is Nothing Then
                pMPF.Value(iGridCode) = pWSDF.Value(pWSDF.Fields.FindField("GRIDCODE"))
                pMPF.Store()
            End If
            pMPF = pFCur.NextFeature
        Loop
        SetGridCode = True

        pFCur = Nothing
        pWSDF = Nothing
        pMPF = Nothing
        Exit Function

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mSWPoints", "SetGridCode", Nothing)
        SetGridCode = False
    End Function

    ''' <summary>
    ''' Writes into POINTID of each point (of pQFilt; Nothing for all) the ARCID of the reach
    ''' within dDistance of it. Points with no reach that close keep their POINTID.
    ''' </summary>
    Public Sub SetPointIDfromStreamArcID2(ByRef pHEFL As IFeatureLayer, ByRef pMPFL As IFeatureLayer, ByRef pQFilt As IQueryFilter, ByVal dDistance As Double)
        Dim pFCur As IFeatureCursor
        Dim pMPF As IFeature
        Dim pHEF As IFeature
        Dim pPnt As IPoint
        Dim iPointID As Integer

        iPointID = pMPFL.FeatureClass.FindField("POINTID")
        pFCur = pMPFL.Search(pQFilt, False)
        pMPF = pFCur.NextFeature
        Do Until pMPF Is Nothing
            pPnt = pMPF.Shape
            pHEF = GetLineFeatureNearPoint(pHEFL.FeatureClass, pPnt, dDistance)
            If Not pHEF Is Nothing Then
                pMPF.Value(iPointID) = pHEF.Value(pHEF.Fields.FindField("ARCID"))
                pMPF.Store()
            End If
            pMPF = pFCur.NextFeature
        Loop

        pFCur = Nothing
        pHEF = Nothing
        pMPF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the points of pMPSelSet that lie on none of the remaining reaches of pHEFL (no
    ''' reach within dDistance).
    ''' </summary>
    Public Sub DeleteUnnecessaryPoints2(ByRef pMPFL As IFeatureLayer, ByRef pMPSelSet As ISelectionSet, ByRef pHEFL As IFeatureLayer, ByVal dDistance As Double)
        Dim pFCur As IFeatureCursor
        Dim pMPF As IFeature
        Dim pPnt As IPoint

        pMPSelSet.Search(Nothing, False, pFCur)
        pMPF = pFCur.NextFeature
        Do Until pMPF Is Nothing
            pPnt = pMPF.Shape
            If GetLineFeatureNearPoint(pHEFL.FeatureClass, pPnt, dDistance) Is Nothing Then
                pMPF.Delete()
            End If
            pMPF = pFCur.NextFeature
        Loop

        pFCur = Nothing
        pMPF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the inlets (W, I) that another inlet makes redundant: one lying downstream of it
    ''' on the reach network (from a reach's TO_NODE to the reach with that FROM_NODE), or one
    ''' found first on the same reach. Runs after POINTID holds the ARCID of each inlet's reach.
    ''' </summary>
    Public Sub DeleteUnnecessaryInletPoints(ByRef pMPFL As IFeatureLayer, ByRef pHEFL As IFeatureLayer)
        Dim htToNode As System.Collections.Hashtable
        Dim htDownArc As System.Collections.Hashtable
        Dim htInlet As System.Collections.Hashtable
        Dim pQF As IQueryFilter
        Dim pFCur As IFeatureCursor
        Dim pInletF As IFeature
        Dim iPointID As Integer
        Dim lArc As Integer
        Dim bDelete As Boolean

        htToNode = GetFieldTable(pHEFL, "ARCID", "TO_NODE")
        htDownArc = GetFieldTable(pHEFL, "FROM_NODE", "ARCID")
        iPointID = pMPFL.FeatureClass.FindField("POINTID")
        pQF = New QueryFilter
        pQF.WhereClause = "Type = 'W' or Type = 'I'"

        'reach -> first inlet on it
        htInlet = New System.Collections.Hashtable
        pFCur = pMPFL.Search(pQF, False)
        pInletF = pFCur.NextFeature
        Do Until pInletF Is Nothing
            If Not htInlet.ContainsKey(CInt(pInletF.Value(iPointID))) Then htInlet.Add(CInt(pInletF.Value(iPointID)), pInletF.OID)
            pInletF = pFCur.NextFeature
        Loop

        pFCur = pMPFL.Search(pQF, False)
        pInletF = pFCur.NextFeature
        Do Until pInletF Is Nothing
            lArc = CInt(pInletF.Value(iPointID))
            bDelete = (htInlet(lArc) <> pInletF.OID)
            Do Until bDelete Or Not htToNode.ContainsKey(lArc)
                If Not htDownArc.ContainsKey(CInt(htToNode(lArc))) Then Exit Do
                lArc = CInt(htDownArc(CInt(htToNode(lArc))))
                If htInlet.ContainsKey(lArc) Then bDelete = True
            Loop
            If bDelete Then pInletF.Delete()
            pInletF = pFCur.NextFeature
        Loop

        pFCur = Nothing
        pInletF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the point sources (P, D) whose GRID_CODE names no subbasin of pWSDFL (GRIDCODE) or
    ''' no reach of pHEFL (GRID_CODE). GRID_CODE must be set on them first.
    ''' </summary>
    Public Sub DeleteUnnecessaryPointSourcePoints(ByRef pHEFL As IFeatureLayer, ByRef pMPFL As IFeatureLayer, ByRef pWSDFL As IFeatureLayer)
        Dim htSub As System.Collections.Hashtable
        Dim htReach As System.Collections.Hashtable
        Dim pQF As IQueryFilter
        Dim pFCur As IFeatureCursor
        Dim pMPF As IFeature
        Dim vGridCode As Object
        Dim iGridCode As Integer

        htSub = GetFieldTable(pWSDFL, "GRIDCODE", "GRIDCODE")
        htReach = GetFieldTable(pHEFL, "GRID_CODE", "GRID_CODE")
        iGridCode = pMPFL.FeatureClass.FindField("GRID_CODE")
        pQF = New QueryFilter
        pQF.WhereClause = "Type = 'P' or Type = 'D'"

        pFCur = pMPFL.Search(pQF, False)
        pMPF = pFCur.NextFeature
        Do Until pMPF Is Nothing
            vGridCode = pMPF.Value(iGridCode)
            If IsDBNull(vGridCode) OrElse Not htSub.ContainsKey(CInt(vGridCode)) OrElse Not htReach.ContainsKey(CInt(vGridCode)) Then
                pMPF.Delete()
            End If
            pMPF = pFCur.NextFeature
        Loop

        pFCur = Nothing
        pMPF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the point sources (P, D) that lie in no subbasin polygon of pWSDFL, or in one whose
    ''' GRIDCODE has no reach in pHEFL (GRID_CODE). The subbasin is found by location, so points
    ''' added after the grid codes were set are judged too.
    ''' </summary>
    Public Sub DeleteUnnecessaryPointSourcePoints2(ByRef pHEFL As IFeatureLayer, ByRef pMPFL As IFeatureLayer, ByRef pWSDFL As IFeatureLayer)
        Dim htReach As System.Collections.Hashtable
        Dim pQF As IQueryFilter
        Dim pFCur As IFeatureCursor
        Dim pMPF As IFeature
        Dim pWSDF As IFeature
        Dim pPnt As IPoint

        htReach = GetFieldTable(pHEFL, "GRID_CODE", "GRID_CODE")
        pQF = New QueryFilter
        pQF.WhereClause = "Type = 'P' or Type = 'D'"

        pFCur = pMPFL.Search(pQF, False)
        pMPF = pFCur.NextFeature
        Do Until pMPF Is Nothing
            pPnt = pMPF.Shape
            pWSDF = ExtractFeatureFromOnePoint(pWSDFL, pPnt)
            If pWSDF Is Nothing Then
                pMPF.Delete()
            ElseIf Not htReach.ContainsKey(CInt(pWSDF.Value(pWSDF.Fields.FindField("GRIDCODE")))) Then
                pMPF.Delete()
            End If
            pMPF = pFCur.NextFeature
        Loop

        pFCur = Nothing
        pWSDF = Nothing
        pMPF = Nothing
    End Sub

    ''' <summary>
    ''' Returns the points of pMPFL that pQF selects as one point collection.
    ''' </summary>
    Public Function GetInOutPoint(ByRef pMPFL As IFeatureLayer, ByRef pQF As IQueryFilter) As IPointCollection
        Dim pPntColl As IPointCollection
        Dim pFCur As IFeatureCursor
        Dim pMPF As IFeature

        pPntColl = New Multipoint
        pFCur = pMPFL.Search(pQF, False)
        pMPF = pFCur.NextFeature
        Do Until pMPF Is Nothing
            pPntColl.AddPoint(pMPF.ShapeCopy)
            pMPF = pFCur.NextFeature
        Loop
        GetInOutPoint = pPntColl

        pFCur = Nothing
        pMPF = Nothing
    End Function

    ''' <summary>
    ''' Fills Subbasin of each point from the reach layer: an inlet (W, I) gets the SubbasinR of
    ''' its reach (ARCID = POINTID), the subbasin it discharges into; any other point gets the
    ''' Subbasin of a reach with its GRID_CODE. Points with no such reach keep their value.
    ''' </summary>
    Public Sub UpdateSubbasinCode(ByRef pApp As IApplication, ByRef pMPFL As IFeatureLayer, ByRef pReachLyr As ILayer)
        On Error GoTo ErrHandler
        Dim htSubbasinR As System.Collections.Hashtable
        Dim htSubbasin As System.Collections.Hashtable
        Dim pReachFL As IFeatureLayer
        Dim pFCur As IFeatureCursor
        Dim pMPF As IFeature
        Dim iType, iPointID, iGridCode, iSubbasin As Integer

        pApp.StatusBar.Message(0) = "Updating subbasin codes of the points..."
        pReachFL = pReachLyr
        htSubbasinR = GetFieldTable(pReachFL, "ARCID", "SubbasinR")
        htSubbasin = GetFieldTable(pReachFL, "GRID_CODE", "Subbasin")
        iType = pMPFL.FeatureClass.FindField("Type")
        iPointID = pMPFL.FeatureClass.FindField("POINTID")
        iGridCode = pMPFL.FeatureClass.FindField("GRID_CODE")
        iSubbasin = pMPFL.FeatureClass.FindField("Subbasin")

        pFCur = pMPFL.Search(Nothing, False)
        pMPF = pFCur.NextFeature
        Do Until pMPF Is Nothing
            If pMPF.Value(iType) = "W" Or pMPF.Value(iType) = "I" Then
                If htSubbasinR.ContainsKey(CInt(pMPF.Value(iPointID))) Then
                    pMPF.Value(iSubbasin) = htSubbasinR(CInt(pMPF.Value(iPointID)))
                    pMPF.Store()
                End If
            ElseIf htSubbasin.ContainsKey(CInt(pMPF.Value(iGridCode))) Then
                pMPF.Value(iSubbasin) = htSubbasin(CInt(pMPF.Value(iGridCode)))
                pMPF.Store()
            End If
            pMPF = pFCur.NextFeature
        Loop

        pFCur = Nothing
        pMPF = Nothing
        Exit Sub

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mSWPoints", "UpdateSubbasinCode", Nothing)
    End Sub

    ''' <summary>
    ''' Removes the temporary datasets of the delineation: TMP, TMPWSD, TMPBSN1 and TMPBSN2 from
    ''' the project geodatabase and the Shapes folder, and what the stream definition leaves in
    ''' Watershed\Temp (StlTemp, Stl2Temp, StreamLines).
    ''' </summary>
    Public Sub DatasetCleanUp()
        On Error GoTo ErrHandler
        Dim strName As String

        For Each strName In New String() {m_dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_TMP), m_dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_TMPWSD), _
                                          m_dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_TMPBSN1), m_dsn(SWWorkspace.mxeSWDSN.mxeSWDSN_TMPBSN2)}
            ws_deletefile(m_pApp, m_wsnOutGDB, strName)
            ws_deletefile(m_pApp, m_wsnProject & "\Watershed\Shapes", strName)
        Next
        For Each strName In New String() {"StlTemp", "Stl2Temp", "StreamLines"}
            ws_deletefile(m_pApp, m_wsnProject & "\Watershed\Temp", strName)
        Next
        System.GC.Collect()
        Exit Sub

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mSWPoints", "DatasetCleanUp", Nothing)
    End Sub

    ''' <summary>
    ''' Value of sKeyField (as Integer) -> value of sValueField, over all features of the layer.
    ''' The first feature of a key counts; features with an empty key are left out.
    ''' </summary>
    Private Function GetFieldTable(ByRef pFL As IFeatureLayer, ByVal sKeyField As String, ByVal sValueField As String) As System.Collections.Hashtable
        Dim htTable As System.Collections.Hashtable
        Dim pFCur As IFeatureCursor
        Dim pFeat As IFeature
        Dim iKey, iValue As Integer

        htTable = New System.Collections.Hashtable
        iKey = pFL.FeatureClass.FindField(sKeyField)
        iValue = pFL.FeatureClass.FindField(sValueField)
        pFCur = pFL.Search(Nothing, False)
        pFeat = pFCur.NextFeature
        Do Until pFeat Is Nothing
            If Not IsDBNull(pFeat.Value(iKey)) Then
                If Not htTable.ContainsKey(CInt(pFeat.Value(iKey))) Then htTable.Add(CInt(pFeat.Value(iKey)), pFeat.Value(iValue))
            End If
            pFeat = pFCur.NextFeature
        Loop
        GetFieldTable = htTable

        pFCur = Nothing
        pFeat = Nothing
    End Function

End Module
