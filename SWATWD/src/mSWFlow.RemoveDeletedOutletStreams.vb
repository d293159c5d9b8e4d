Partial Module mSWFlow

    ''' <summary>
    ''' Removes headwater reaches that carry no outlet point. Stamps each reach with its subbasin,
    ''' downstream subbasin and outlet path length. Then merges each subbasin's stamped reaches into
    ''' one reach whose nodes are subbasin numbers. Returns False after reporting any error.
    ''' </summary>
    Public Function RemoveDeletedOutletStreams2(ByRef pHEFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pMPFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pWSDFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByVal strDatabase As String, ByVal dblXYUnit As Double) As Boolean
        'called from btnWshd_Click when the abbr. delineation method is selected

        'this function does a couple things. First, it removes reaches that lead to nowhere (i.e. if there is
        'a dam or reservoir that halts the reach, it deletes it within this function)
        'it also makes minor outlet reaches more efficient routing reaches so that small watersheds 
        'don't create extra routing reaches because of a few numerical precision differences in location

        On Error GoTo errHandler

        Dim bAllDone As Boolean
        Dim lCurrSubasin As Integer
        Dim lCurrOutlet As Integer
        Dim lCurrFromNd As Integer
        Dim lCurrToNd As Integer
        Dim lStreamToNd As Integer
        Dim lCurrArc As Integer
        Dim lGridField As Integer
        Dim lFromNodeField As Integer
        Dim lToNodeField As Integer
        Dim lShapeLengthField As Integer
        Dim lPointIDField As Integer
        Dim pHEFGC As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pHEFGC2 As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pMPFGC As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pWSDFGC As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pHEF2, pHEF3, pMPFtemp, pCatchF As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pCurve As ESRI.ArcGIS.Geometry.ICurve
        Dim dblLength As Double
        Dim pMPQF As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim lPRField As Integer
        Dim lSrc1 As Integer
        Dim lSrc2 As Integer
        Dim lLen2Field As Integer

        ' Field indexes are read from the first reach, so an empty reach layer fails here and goes
        ' to errHandler.
        pHEFGC = pHEFL.Search(Nothing, False)
        pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
        pHEF2 = pHEFGC.NextFeature
        lGridField = pHEF2.Fields.FindField("ArcID")
        lFromNodeField = pHEF2.Fields.FindField("FROM_NODE")
        lToNodeField = pHEF2.Fields.FindField("TO_NODE")
        lShapeLengthField = pHEF2.Fields.FindField("GRID_CODE")
        lPRField = pHEF2.Fields.FindField("Subbasin")
        lSrc1 = pHEF2.Fields.FindField("SubbasinR")
        lLen2Field = pHEF2.Fields.FindField("Len2")
        'first delete all of the features that lead to nothing.
        'do this by selecting all of those features that have a FROM_NODE = TO_NODE of another feature.
        Do Until pHEF2 Is Nothing
            lCurrFromNd = pHEF2.Value(lFromNodeField)
            lStreamToNd = pHEF2.Value(lToNodeField)
            lCurrArc = pHEF2.Value(lGridField)

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            ' No reach ends where this one starts, so nothing flows into it. It is deleted only if
            ' no outlet point has POINTID equal to its ArcID.
            pQF.WhereClause = "TO_NODE = " & lCurrFromNd
            pHEFGC2 = pHEFL.Search(pQF, False)

            If pHEFGC2.NextFeature Is Nothing Then 'no more
                ' Str puts a leading space before positive numbers; the where clause accepts it.
                pMPQF.WhereClause = "POINTID=" & Str(pHEF2.Value(lGridField))
                pMPFGC = pMPFL.Search(pMPQF, False)
                pMPFtemp = pMPFGC.NextFeature
                If pMPFtemp Is Nothing Then
                    pHEF2.Delete()
                End If
            End If
            pHEFGC2 = Nothing
            pMPFGC = Nothing
            ' Dropping the per-reach cursors and collecting lets their COM objects be released
            ' before the next search.
            System.GC.Collect()
            pHEF2 = pHEFGC.NextFeature

        Loop

        'Next creates more efficient routing network from MPF layer for minor stream segments (these are created by these points
        'not"snapping" to the stream network, because there are slight differences (due to numerical precision compared to Delineate
        'tool) in the location of the outlet)
        'first, we need to find the outlet point with the downstream most stream segment and the outlet point whose path flows downstream
        'the furthest. We want to find these points for each watershed. We'll for these from the MPF layer

        pWSDFGC = pWSDFL.Search(Nothing, False)
        pCatchF = pWSDFGC.NextFeature
        lPointIDField = pMPFL.FeatureClass.Fields.FindField("POINTID")
        Dim bInList As Boolean
        Dim curOutletPoint As ESRI.ArcGIS.Geometry.IPoint
        Dim pPolyline As ESRI.ArcGIS.Geometry.IPolyline
        Dim pEnumGeom As ESRI.ArcGIS.Geometry.IEnumGeometry
        Dim pNewGeom As ESRI.ArcGIS.Geometry.IGeometry
        Dim pGeomBag As ESRI.ArcGIS.Geometry.IGeometryBag
        Dim pGeomCol As ESRI.ArcGIS.Geometry.IGeometryCollection
        Dim pNewFeature As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pTopo As ESRI.ArcGIS.Geometry.ITopologicalOperator
        Dim pSpatialFilter As ESRI.ArcGIS.Geodatabase.ISpatialFilter
        Dim pPseudoPourPointF As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pCatchFS As ESRI.ArcGIS.Geodatabase.IFeatureCursor


        Do Until pCatchF Is Nothing
            lCurrSubasin = pCatchF.Value(pCatchF.Fields.FindField("GRIDCODE"))

            pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            ' The outlet point is the first point in the subbasin whose TYPE is not 'D' or 'P'.
            ' Its POINTID is the ArcID of the outlet reach. If no such point exists, this read
            ' fails into errHandler.
            pMPQF.WhereClause = "GRID_CODE=" & lCurrSubasin & " AND TYPE <> 'D' AND TYPE <> 'P'"
            pMPFGC = pMPFL.Search(pMPQF, False)
            pMPFtemp = pMPFGC.NextFeature
            lCurrOutlet = pMPFtemp.Value(lPointIDField)


            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pQF.WhereClause = "ARCID = " & lCurrOutlet
            pHEFGC = pHEFL.Search(pQF, False)
            pHEF2 = pHEFGC.NextFeature
            lCurrToNd = pHEF2.Value(lToNodeField)
            lCurrFromNd = pHEF2.Value(lFromNodeField)
            dblLength = 0

            'loop through each adding stream segment going upstream until the current stream segment is associated
            'with an outlet point.
            pCurve = pHEF2.Shape
            ' The length is scaled by dblXYUnit. Example: an outlet reach of 300 units plus two
            ' upstream reaches of 150 and 50, with dblXYUnit = 1, gives 500.
            dblLength = pCurve.Length * dblXYUnit
            bAllDone = False

            ' The walk follows only the first reach the cursor returns whose TO_NODE matches, so
            ' at a confluence one branch is measured. It stops at a headwater, or before a reach
            ' that carries an outlet point. That reach's length is not added.
            Do Until bAllDone = True
                pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
                pQF.WhereClause = "TO_NODE = " & lCurrFromNd
                pHEFGC = pHEFL.Search(pQF, False)
                pHEF2 = pHEFGC.NextFeature
                If pHEF2 Is Nothing Then
                    bAllDone = True
                Else
                    lCurrFromNd = pHEF2.Value(lFromNodeField)
                    lCurrArc = pHEF2.Value(lGridField)

                    pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
                    pMPQF.WhereClause = "POINTID = " & lCurrArc
                    pMPFGC = pMPFL.Search(pMPQF, False)
                    pMPFtemp = pMPFGC.NextFeature
                    If Not pMPFtemp Is Nothing Then
                        bAllDone = True
                    Else
                        pCurve = pHEF2.Shape
                        dblLength = dblLength + pCurve.Length * dblXYUnit 'add to the length variable
                        bAllDone = False
                    End If
                End If
            Loop
            'once we have the most upstream reach ID, use the TO_NODE of the outlet reach to find the stream that it flows into

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pQF.WhereClause = "ARCID = " & lCurrOutlet
            pHEFGC = pHEFL.Search(pQF, False)
            pHEF2 = pHEFGC.NextFeature
            ' pHEF2 was overwritten by the upstream walk, so the outlet reach is fetched again to
            ' get its TO_NODE.
            lCurrToNd = pHEF2.Value(lToNodeField)
            lCurrFromNd = pHEF2.Value(lFromNodeField)

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pQF.WhereClause = "FROM_NODE = " & lCurrToNd
            pHEFGC = pHEFL.Search(pQF, False)
            pHEF2 = pHEFGC.NextFeature
            If Not pHEF2 Is Nothing Then 'note: this being something simply means it accrues upstream of the outlet which may be further than the FROM_NODE
                lCurrArc = pHEF2.Value(lGridField)
                curOutletPoint = New ESRI.ArcGIS.Geometry.Point
                pPolyline = pHEF2.Shape
                ' The point is taken 60% of the way along the downstream reach, measured as a
                ' ratio, away from its start node on the subbasin boundary, so the Within test
                ' below can place it inside one subbasin polygon.
                pPolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriExtendTangents, 0.6, True, curOutletPoint)
                pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter
                With pSpatialFilter
                    .Geometry = curOutletPoint
                    .GeometryField = "SHAPE"
                    .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelWithin
                End With
                pCatchFS = pWSDFL.Search(pSpatialFilter, False)
                pPseudoPourPointF = pCatchFS.NextFeature()
                ' GRIDCODE is looked up through pCatchF's fields; this works because both features
                ' come from the same watershed layer. If no polygon contains the point,
                ' NextFeature returns Nothing and this read jumps to errHandler.
                lSrc2 = pPseudoPourPointF.Value(pCatchF.Fields.FindField("GRIDCODE"))
            Else
                ' 0 marks a subbasin with no downstream reach. It ends up in TO_NODE and SubbasinR
                ' of its routing reach.
                lSrc2 = 0
            End If

            pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter
            With pSpatialFilter
                ' Only reaches whose interior meets this polygon's interior are picked; a reach
                ' that only touches it at a boundary node is not. A reach lying in several
                ' polygons keeps the values of the last subbasin processed.
                .Geometry = pCatchF.Shape
                .GeometryField = "SHAPE"
                .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelRelation
                .SpatialRelDescription = "T********"
            End With
            pHEFGC = pHEFL.Search(pSpatialFilter, False)
            pHEF2 = pHEFGC.NextFeature
            pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pMPQF.WhereClause = "Type <> 'P' and Type <> 'D'"
            ' loop through every feature.  
            While Not pHEF2 Is Nothing
                pMPFGC = pMPFL.Search(pMPQF, False)
                pMPFtemp = pMPFGC.NextFeature
                ' Is this stream segment the outlet of another point?
                bInList = True
                While Not pMPFtemp Is Nothing
                    ' A reach is skipped only when it is the outlet reach of another subbasin's
                    ' point. The current subbasin's own outlet reach is still stamped, so pass
                    ' three can read its SubbasinR. Every point is scanned for every reach.
                    If pMPFtemp.Value(lPointIDField) <> lCurrOutlet Then
                        If pHEF2.Value(lGridField) = pMPFtemp.Value(lPointIDField) Then
                            bInList = False
                            Exit While
                        End If
                    End If
                    pMPFtemp = pMPFGC.NextFeature
                End While
                ' Keep it unless list contains it
                If bInList Then
                    pHEF2.Value(lPRField) = lCurrSubasin
                    pHEF2.Value(lSrc1) = lSrc2
                    ' All stamped reaches of a subbasin get the same Len2: the outlet path length,
                    ' not their own length.
                    pHEF2.Value(lLen2Field) = dblLength
                    pHEF2.Store()
                End If
                pHEF2 = pHEFGC.NextFeature
            End While

            pCatchF = pWSDFGC.NextFeature
            pMPFGC = Nothing
            pHEFGC = Nothing
            pCatchFS = Nothing
            System.GC.Collect()
        Loop

        pWSDFGC = pWSDFL.Search(Nothing, False)
        pCatchF = pWSDFGC.NextFeature
        ' Assign upstream subbasin for each outlet
        Do Until pCatchF Is Nothing

            lCurrSubasin = pCatchF.Value(pCatchF.Fields.FindField("GRIDCODE")) 'get the subbasin of the polygon feature

            'find the last "travel path" segment for the particular subbasin, then get the "from node" value and find what subbasin 
            ' associates with that from node
            ' then find the length of travel (current subasin)
            ' get subbasion id
            pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            ' As in the second pass, the first point with this GRID_CODE whose TYPE is not 'D'
            ' or 'P' is used.
            pMPQF.WhereClause = "GRID_CODE=" & lCurrSubasin & " AND TYPE <> 'D' AND TYPE <> 'P'"

            pMPFGC = pMPFL.Search(pMPQF, False)
            pMPFtemp = pMPFGC.NextFeature 'get the first point feature
            lCurrOutlet = pMPFtemp.Value(lPointIDField) 'get the POINTID of the outlet point

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pQF.WhereClause = "ARCID = " & lCurrOutlet
            pHEFGC = pHEFL.Search(pQF, False)
            pHEF2 = pHEFGC.NextFeature
            lCurrToNd = pHEF2.Value(lToNodeField)
            lCurrArc = pHEF2.Value(lGridField)
            ' SubbasinR here is the value the second pass wrote onto the outlet reach.
            lSrc2 = pHEF2.Value(lSrc1)
            lCurrFromNd = pHEF2.Value(lFromNodeField)
            dblLength = CDbl(pHEF2.Value(lLen2Field))

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            ' This finds the other reaches that the second pass stamped with this subbasin and the
            ' same downstream subbasin. These are merged with the outlet reach into one routing
            ' reach.
            pQF.WhereClause = "Subbasin = " & lCurrSubasin & " AND SubbasinR = " & lSrc2 & " AND ARCID <> " & lCurrArc
            pHEFGC2 = pHEFL.Search(pQF, False)
            pHEF3 = pHEFGC2.NextFeature

            If Not pHEF3 Is Nothing Then
                pGeomCol = New ESRI.ArcGIS.Geometry.GeometryBag
                pNewGeom = pHEF2.ShapeCopy

                ' The bag also holds a copy of the outlet shape. The union then starts from
                ' pNewGeom, another copy of the outlet.
                pGeomCol.AddGeometry(pHEF2.ShapeCopy) ' code for multiple pour points
                While Not pHEF3 Is Nothing
                    pGeomCol.AddGeometry(pHEF3.ShapeCopy)
                    pHEF3 = pHEFGC2.NextFeature()
                End While
                pGeomBag = pGeomCol
                pEnumGeom = pGeomBag
                pTopo = pNewGeom
                pTopo.ConstructUnion(pEnumGeom) 'joins them into one geom
                pNewFeature = pHEFL.FeatureClass.CreateFeature
                pNewFeature.Shape = pTopo
                pNewFeature.Store()
                ' The merged reach keeps the outlet's ArcID, so the outlet point's POINTID still
                ' matches a reach after the originals are deleted.
                pNewFeature.Value(lGridField) = lCurrArc
                ' From here on, FROM_NODE and TO_NODE hold subbasin numbers instead of node ids.
                ' Example: subbasin 7 draining into 3 becomes FROM_NODE 7, TO_NODE 3.
                pNewFeature.Value(lFromNodeField) = lCurrSubasin
                pNewFeature.Value(lToNodeField) = lSrc2
                ' lShapeLengthField is the GRID_CODE index, so GRID_CODE is set to the subbasin
                ' number.
                pNewFeature.Value(lShapeLengthField) = lCurrSubasin
                pNewFeature.Value(lPRField) = lCurrSubasin
                pNewFeature.Value(lSrc1) = lSrc2
                ' This is the field positioned right after SubbasinR in the table.
                pNewFeature.Value(lSrc1 + 1) = 0
                pNewFeature.Value(lLen2Field) = dblLength
                pNewFeature.Store()
                pHEFGC = Nothing
                pHEF2.Delete()
                ' The query is run again because the first cursor was used up building the bag. It
                ' excludes the outlet's ArcID, so the new merged feature is not deleted.
                pHEFGC2 = pHEFL.Search(pQF, False)
                pHEF3 = pHEFGC2.NextFeature
                While Not pHEF3 Is Nothing
                    pHEF3.Delete()
                    pHEF3 = pHEFGC2.NextFeature()
                End While
                pHEFGC2 = Nothing
            Else
                ' With only the outlet reach in the subbasin, nothing is merged. Its nodes are
                ' renumbered to subbasin ids, the same as for a merged reach.
                pHEF2.Value(lToNodeField) = lSrc2
                pHEF2.Value(lFromNodeField) = lCurrSubasin
                pHEF2.Store()
                pMPFGC = Nothing
                pHEFGC = Nothing
                pHEFGC2 = Nothing
            End If

            System.GC.Collect()
            pCatchF = pWSDFGC.NextFeature
        Loop
        Return True

errHandler:
        ' Any runtime error comes here, including an empty reach layer or a subbasin with no
        ' matching point, reach or containing polygon. The second message names only the
        ' outlet-on-boundary cause. Edits stored before the error stay in the layers.
        MsgBox(Err.Description & " Curr Sub Grid Code: " & lCurrSubasin, vbExclamation, "ArcSWAT")
        MsgBox("The watershed with GRIDCODE =  " & lCurrSubasin & " does not have an outlet within it. This is likely becase the outlet falls on a the edge of the watershed boundary. Please redefine the outlet for watershed with GRIDCODE = " & lCurrSubasin & " by moving it slightly upstream of its current location.", MsgBoxStyle.Information, "ArcSWAT")
        pMPFGC = Nothing
        pHEFGC = Nothing
        pHEFGC2 = Nothing
        Return False

    End Function

    ''' <summary>
    ''' This performs the same steps as RemoveDeletedOutletStreams2. A change to either one needs
    ''' the same change in the other.
    ''' </summary>
    Public Function RemoveDeletedOutletStreams(ByRef pHEFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pMPFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pWSDFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByVal strDatabase As String, ByVal dblXYUnit As Double) As Boolean
        'called from btnWshd_Click when the abbr. delineation method is selected

        'this function does a couple things. First, it removes reaches that lead to nowhere (i.e. if there is
        'a dam or reservoir that halts the reach, it deletes it within this function)
        'it also makes minor outlet reaches more efficient routing reaches so that small watersheds 
        'don't create extra routing reaches because of a few numerical precision differences in location

        On Error GoTo errHandler
        Dim bAllDone As Boolean
        Dim lCurrSubasin As Integer
        Dim lCurrOutlet As Integer
        Dim lCurrFromNd As Integer
        Dim lCurrToNd As Integer
        Dim lStreamToNd As Integer
        Dim lCurrArc As Integer
        Dim lGridField As Integer
        Dim lFromNodeField As Integer
        Dim lToNodeField As Integer
        Dim lShapeLengthField As Integer
        Dim lPointIDField As Integer
        Dim pHEFGC As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pHEFGC2 As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pMPFGC As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pWSDFGC As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pHEF2, pHEF3, pMPFtemp, pCatchF As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pCurve As ESRI.ArcGIS.Geometry.ICurve
        Dim dblLength As Double
        Dim pMPQF As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim lPRField As Integer
        Dim lSrc1 As Integer
        Dim lSrc2 As Integer
        Dim lLen2Field As Integer

        ' Field indexes are read from the first reach, so an empty reach layer goes straight to
        ' errHandler.
        pHEFGC = pHEFL.Search(Nothing, False)
        pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
        pHEF2 = pHEFGC.NextFeature
        lGridField = pHEF2.Fields.FindField("ArcID")
        lFromNodeField = pHEF2.Fields.FindField("FROM_NODE")
        lToNodeField = pHEF2.Fields.FindField("TO_NODE")
        lShapeLengthField = pHEF2.Fields.FindField("GRID_CODE")
        lPRField = pHEF2.Fields.FindField("Subbasin")
        lSrc1 = pHEF2.Fields.FindField("SubbasinR")
        lLen2Field = pHEF2.Fields.FindField("Len2")
        'first delete all of the features that lead to nothing.
        'do this by selecting all of those features that have a FROM_NODE = TO_NODE of another feature.
        Do Until pHEF2 Is Nothing
            lCurrFromNd = pHEF2.Value(lFromNodeField)
            lStreamToNd = pHEF2.Value(lToNodeField)
            lCurrArc = pHEF2.Value(lGridField)

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            ' Nothing flows into this reach. It is deleted only if no outlet point has POINTID
            ' equal to its ArcID.
            pQF.WhereClause = "TO_NODE = " & lCurrFromNd
            pHEFGC2 = pHEFL.Search(pQF, False)

            If pHEFGC2.NextFeature Is Nothing Then 'no more
                pMPQF.WhereClause = "POINTID=" & Str(pHEF2.Value(lGridField))
                pMPFGC = pMPFL.Search(pMPQF, False)
                pMPFtemp = pMPFGC.NextFeature
                If pMPFtemp Is Nothing Then
                    pHEF2.Delete()
                End If
            End If
            pHEFGC2 = Nothing
            pMPFGC = Nothing
            System.GC.Collect()
            pHEF2 = pHEFGC.NextFeature

        Loop

        'Next creates more efficient routing network from MPF layer for minor stream segments (these are created by these points
        'not"snapping" to the stream network, because there are slight differences (due to numerical precision compared to Delineate
        'tool) in the location of the outlet)
        'first, we need to find the outlet point with the downstream most stream segment and the outlet point whose path flows downstream
        'the furthest. We want to find these points for each watershed. We'll for these from the MPF layer

        pWSDFGC = pWSDFL.Search(Nothing, False)
        pCatchF = pWSDFGC.NextFeature
        lPointIDField = pMPFL.FeatureClass.Fields.FindField("POINTID")
        Dim bInList As Boolean
        Dim curOutletPoint As ESRI.ArcGIS.Geometry.IPoint
        Dim pPolyline As ESRI.ArcGIS.Geometry.IPolyline
        Dim pEnumGeom As ESRI.ArcGIS.Geometry.IEnumGeometry
        Dim pNewGeom As ESRI.ArcGIS.Geometry.IGeometry
        Dim pGeomBag As ESRI.ArcGIS.Geometry.IGeometryBag
        Dim pGeomCol As ESRI.ArcGIS.Geometry.IGeometryCollection
        Dim pNewFeature As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pTopo As ESRI.ArcGIS.Geometry.ITopologicalOperator
        Dim pSpatialFilter As ESRI.ArcGIS.Geodatabase.ISpatialFilter
        Dim pPseudoPourPointF As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pCatchFS As ESRI.ArcGIS.Geodatabase.IFeatureCursor


        Do Until pCatchF Is Nothing
            lCurrSubasin = pCatchF.Value(pCatchF.Fields.FindField("GRIDCODE"))

            pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            ' The outlet point is the first point in the subbasin with TYPE not 'D' or 'P'. Its
            ' POINTID is the outlet reach's ArcID.
            pMPQF.WhereClause = "GRID_CODE=" & lCurrSubasin & " AND TYPE <> 'D' AND TYPE <> 'P'"
            pMPFGC = pMPFL.Search(pMPQF, False)
            pMPFtemp = pMPFGC.NextFeature
            lCurrOutlet = pMPFtemp.Value(lPointIDField)


            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pQF.WhereClause = "ARCID = " & lCurrOutlet
            pHEFGC = pHEFL.Search(pQF, False)
            pHEF2 = pHEFGC.NextFeature
            lCurrToNd = pHEF2.Value(lToNodeField)
            lCurrFromNd = pHEF2.Value(lFromNodeField)
            dblLength = 0

            'loop through each adding stream segment going upstream until the current stream segment is associated
            'with an outlet point.
            pCurve = pHEF2.Shape
            dblLength = pCurve.Length * dblXYUnit
            bAllDone = False

            ' The walk follows only the first matching upstream reach. It stops at a headwater or
            ' before a reach that has an outlet point.
            Do Until bAllDone = True
                pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
                pQF.WhereClause = "TO_NODE = " & lCurrFromNd
                pHEFGC = pHEFL.Search(pQF, False)
                pHEF2 = pHEFGC.NextFeature
                If pHEF2 Is Nothing Then
                    bAllDone = True
                Else
                    lCurrFromNd = pHEF2.Value(lFromNodeField)
                    lCurrArc = pHEF2.Value(lGridField)

                    pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
                    pMPQF.WhereClause = "POINTID = " & lCurrArc
                    pMPFGC = pMPFL.Search(pMPQF, False)
                    pMPFtemp = pMPFGC.NextFeature
                    If Not pMPFtemp Is Nothing Then
                        bAllDone = True
                    Else
                        pCurve = pHEF2.Shape
                        dblLength = dblLength + pCurve.Length * dblXYUnit 'add to the length variable
                        bAllDone = False
                    End If
                End If
            Loop
            'once we have the most upstream reach ID, use the TO_NODE of the outlet reach to find the stream that it flows into

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pQF.WhereClause = "ARCID = " & lCurrOutlet
            pHEFGC = pHEFL.Search(pQF, False)
            pHEF2 = pHEFGC.NextFeature
            lCurrToNd = pHEF2.Value(lToNodeField)
            lCurrFromNd = pHEF2.Value(lFromNodeField)

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pQF.WhereClause = "FROM_NODE = " & lCurrToNd
            pHEFGC = pHEFL.Search(pQF, False)
            pHEF2 = pHEFGC.NextFeature
            If Not pHEF2 Is Nothing Then 'note: this being something simply means it accrues upstream of the outlet which may be further than the FROM_NODE
                lCurrArc = pHEF2.Value(lGridField)
                curOutletPoint = New ESRI.ArcGIS.Geometry.Point
                pPolyline = pHEF2.Shape
                ' The point is taken 60% of the way along the downstream reach, away from its
                ' start node on the boundary, so the Within test can place it inside one subbasin
                ' polygon.
                pPolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriExtendTangents, 0.6, True, curOutletPoint)
                pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter
                With pSpatialFilter
                    .Geometry = curOutletPoint
                    .GeometryField = "SHAPE"
                    .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelWithin
                End With
                pCatchFS = pWSDFL.Search(pSpatialFilter, False)
                pPseudoPourPointF = pCatchFS.NextFeature()
                ' If no polygon contains the point, this read fails into errHandler.
                lSrc2 = pPseudoPourPointF.Value(pCatchF.Fields.FindField("GRIDCODE"))
            Else
                lSrc2 = 0
            End If

            pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter
            With pSpatialFilter
                ' A reach lying in several polygons keeps the values of the last subbasin
                ' processed.
                .Geometry = pCatchF.Shape
                .GeometryField = "SHAPE"
                .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelRelation
                .SpatialRelDescription = "T********"
            End With
            pHEFGC = pHEFL.Search(pSpatialFilter, False)
            pHEF2 = pHEFGC.NextFeature
            pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pMPQF.WhereClause = "Type <> 'P' and Type <> 'D'"
            ' loop through every feature.  
            While Not pHEF2 Is Nothing
                pMPFGC = pMPFL.Search(pMPQF, False)
                pMPFtemp = pMPFGC.NextFeature
                ' Is this stream segment the outlet of another point?
                bInList = True
                While Not pMPFtemp Is Nothing
                    ' The current subbasin's own outlet reach is still stamped, so pass three can
                    ' read its SubbasinR.
                    If pMPFtemp.Value(lPointIDField) <> lCurrOutlet Then
                        If pHEF2.Value(lGridField) = pMPFtemp.Value(lPointIDField) Then
                            bInList = False
                            Exit While
                        End If
                    End If
                    pMPFtemp = pMPFGC.NextFeature
                End While
                ' Keep it unless list contains it
                If bInList Then
                    pHEF2.Value(lPRField) = lCurrSubasin
                    pHEF2.Value(lSrc1) = lSrc2
                    pHEF2.Value(lLen2Field) = dblLength
                    pHEF2.Store()
                End If
                pHEF2 = pHEFGC.NextFeature
            End While

            pCatchF = pWSDFGC.NextFeature
            pMPFGC = Nothing
            pHEFGC = Nothing
            pCatchFS = Nothing
            System.GC.Collect()
        Loop

        pWSDFGC = pWSDFL.Search(Nothing, False)
        pCatchF = pWSDFGC.NextFeature
        ' Assign upstream subbasin for each outlet
        Do Until pCatchF Is Nothing

            lCurrSubasin = pCatchF.Value(pCatchF.Fields.FindField("GRIDCODE")) 'get the subbasin of the polygon feature

            'find the last "travel path" segment for the particular subbasin, then get the "from node" value and find what subbasin 
            ' associates with that from node
            ' then find the length of travel (current subasin)
            ' get subbasion id
            pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            ' TYPE is filtered here, as in the second pass.
            pMPQF.WhereClause = "GRID_CODE=" & lCurrSubasin & " AND TYPE <> 'D' AND TYPE <> 'P'"

            pMPFGC = pMPFL.Search(pMPQF, False)
            pMPFtemp = pMPFGC.NextFeature 'get the first point feature
            lCurrOutlet = pMPFtemp.Value(lPointIDField) 'get the POINTID of the outlet point

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pQF.WhereClause = "ARCID = " & lCurrOutlet
            pHEFGC = pHEFL.Search(pQF, False)
            pHEF2 = pHEFGC.NextFeature
            lCurrToNd = pHEF2.Value(lToNodeField)
            lCurrArc = pHEF2.Value(lGridField)
            lSrc2 = pHEF2.Value(lSrc1)
            lCurrFromNd = pHEF2.Value(lFromNodeField)
            dblLength = CDbl(pHEF2.Value(lLen2Field))

            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            pQF.WhereClause = "Subbasin = " & lCurrSubasin & " AND SubbasinR = " & lSrc2 & " AND ARCID <> " & lCurrArc
            pHEFGC2 = pHEFL.Search(pQF, False)
            pHEF3 = pHEFGC2.NextFeature

            If Not pHEF3 Is Nothing Then
                pGeomCol = New ESRI.ArcGIS.Geometry.GeometryBag
                pNewGeom = pHEF2.ShapeCopy

                pGeomCol.AddGeometry(pHEF2.ShapeCopy) ' code for multiple pour points
                While Not pHEF3 Is Nothing
                    pGeomCol.AddGeometry(pHEF3.ShapeCopy)
                    pHEF3 = pHEFGC2.NextFeature()
                End While
                pGeomBag = pGeomCol
                pEnumGeom = pGeomBag
                pTopo = pNewGeom
                pTopo.ConstructUnion(pEnumGeom) 'joins them into one geom
                pNewFeature = pHEFL.FeatureClass.CreateFeature
                pNewFeature.Shape = pTopo
                pNewFeature.Store()
                ' The merged reach keeps the outlet's ArcID, and its nodes become subbasin
                ' numbers.
                pNewFeature.Value(lGridField) = lCurrArc
                pNewFeature.Value(lFromNodeField) = lCurrSubasin
                pNewFeature.Value(lToNodeField) = lSrc2
                pNewFeature.Value(lShapeLengthField) = lCurrSubasin
                pNewFeature.Value(lPRField) = lCurrSubasin
                pNewFeature.Value(lSrc1) = lSrc2
                ' This is the field positioned right after SubbasinR.
                pNewFeature.Value(lSrc1 + 1) = 0
                pNewFeature.Value(lLen2Field) = dblLength
                pNewFeature.Store()
                pHEFGC = Nothing
                pHEF2.Delete()
                ' The query is rerun because the first cursor was used up. The outlet's ArcID is
                ' excluded, so the merged feature survives.
                pHEFGC2 = pHEFL.Search(pQF, False)
                pHEF3 = pHEFGC2.NextFeature
                While Not pHEF3 Is Nothing
                    pHEF3.Delete()
                    pHEF3 = pHEFGC2.NextFeature()
                End While
                pHEFGC2 = Nothing
            Else
                pHEF2.Value(lToNodeField) = lSrc2
                pHEF2.Value(lFromNodeField) = lCurrSubasin
                pHEF2.Store()
                pMPFGC = Nothing
                pHEFGC = Nothing
                pHEFGC2 = Nothing
            End If

            System.GC.Collect()
            pCatchF = pWSDFGC.NextFeature
        Loop
        Return True

errHandler:
        ' Any runtime error lands here. Edits stored before the error stay in the layers.
        MsgBox(Err.Description & " Curr Sub Grid Code: " & lCurrSubasin, vbExclamation, "ArcSWAT")
        MsgBox("The watershed with GRIDCODE =  " & lCurrSubasin & " does not have an outlet within it. This is likely becase the outlet falls on a the edge of the watershed boundary. Please redefine the outlet for watershed with GRIDCODE = " & lCurrSubasin & " by moving it slightly upstream of its current location.", MsgBoxStyle.Information, "ArcSWAT")
        pMPFGC = Nothing
        pHEFGC = Nothing
        pHEFGC2 = Nothing
        Return False

    End Function


End Module
