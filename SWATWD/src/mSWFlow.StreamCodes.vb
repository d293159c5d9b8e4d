' These routines trace and encode stream paths on rasters and line layers for the watershed
' workflow. They sample a DEM half a cell away from a point, split stream lines at selected point
' features, and build a longest-flow-path raster from flow direction, outlet and watershed grids,
' then convert it to a shapefile. They also relabel stream cells by walking D8 flow directions
' from a pour point. The raster routines read and write under the project's Watershed folders, so
' they rely on the module's project path and on the main form's shape workspace being set first.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst

Partial Module mSWFlow

    ''' <summary>
    ''' Returns the DEM value half a cell from pPnt. iCounter 1 moves north, 2 south and 3 east; any
    ''' other value moves west. The shift goes through movePoint, and the value comes from sampling
    ''' the DEM at the new point.
    ''' </summary>
    Public Function searchingDemData(ByRef pDEMRL As IRasterLayer, ByRef pPnt As ESRI.ArcGIS.Geometry.IPoint, ByRef dblCellSize As Object, ByRef iCounter As Short) As Object
        Dim disx As Object
        Dim disy As Object
        Dim pNewPnt As IPoint = New PointClass

        ' Example: with dblCellSize 30 and iCounter 3, disx is 15 and disy is 0, so the sample is
        ' taken 15 map units east of pPnt.
        If iCounter = 1 Then
            disx = 0
            disy = dblCellSize / 2
        ElseIf iCounter = 2 Then
            disx = 0
            disy = -dblCellSize / 2
        ElseIf iCounter = 3 Then
            disx = dblCellSize / 2
            disy = 0
        Else
            disx = -dblCellSize / 2
            disy = 0
        End If
        pNewPnt = movePoint(pPnt, disx, disy)
        searchingDemData = mAGUtil.ExtractRasterValueFromOnePoint(pDEMRL, pNewPnt)
        pNewPnt = Nothing
    End Function

    ''' <summary>
    ''' Builds a new point offset by disx and disy and leaves pPnt unchanged. The offsets are
    ''' late-bound Objects, so any numeric value is added.
    ''' </summary>
    Public Function movePoint(ByRef pPnt As ESRI.ArcGIS.Geometry.IPoint, ByRef disx As Object, ByRef disy As Object) As ESRI.ArcGIS.Geometry.IPoint
        Dim pNewPnt As ESRI.ArcGIS.Geometry.IPoint = New PointClass
        pNewPnt.X = pPnt.X + disx
        pNewPnt.Y = pPnt.Y + disy
        movePoint = pNewPnt
    End Function

    ''' <summary>
    ''' Splits the features of pLineFL at point features of pPntFL whose Type is T, M or O. It
    ''' replaces the point layer's current selection with those points as a side effect.
    ''' </summary>
    Public Sub SetStreamGridCode(ByRef pLineFL As IFeatureLayer, ByRef pPntFL As IFeatureLayer)
        ' With Resume Next, a failing split or lookup is passed over and the loops carry on, so no
        ' error reaches the caller.
        On Error Resume Next
        Dim pFeature As IFeature
        Dim pFeatureCursor As IFeatureCursor
        Dim pNewFeature As IFeature
        Dim pFeatureCursor1 As IFeatureCursor
        Dim pFeature1 As IFeature
        Dim pFeatureEdit As IFeatureEdit
        Dim pOutputSelectionSet As ISelectionSet
        Dim pPointSelectionSet As ISelectionSet
        Dim pPoint As IPoint
        Dim pQFilter As IQueryFilter = New QueryFilterClass
        pQFilter.WhereClause = "Type='T' or type= 'M' or type = 'O'"

        Dim pFeatureSelection As IFeatureSelection
        pFeatureSelection = pPntFL
        ' Clearing first makes the point selection hold only the filtered points, not ones the
        ' user picked earlier.
        pFeatureSelection.Clear()
        pFeatureSelection.SelectFeatures(pQFilter, esriSelectionResultEnum.esriSelectionResultNew, False)

        pPointSelectionSet = pFeatureSelection.SelectionSet
        pPointSelectionSet.Search(Nothing, False, pFeatureCursor1)

        pFeature1 = pFeatureCursor1.NextFeature

        Do While Not pFeature1 Is Nothing
            ' The line selection is derived from the whole point selection set, not from pFeature1
            ' alone. It is rebuilt on every pass of the outer loop.
            pOutputSelectionSet = mAGUtil.GetSelectionsetFromPoint(pLineFL, pPointSelectionSet)
            pOutputSelectionSet.Search(Nothing, False, pFeatureCursor)
            pNewFeature = pFeatureCursor.NextFeature
            Do While Not pNewFeature Is Nothing
                pFeatureEdit = pNewFeature
                pPoint = pFeature1.Shape
                ' Each line in that set is split at the current point's shape, so one line can be
                ' cut several times as the outer loop advances.
                pFeatureEdit.Split((pPoint))
                pNewFeature = pFeatureCursor.NextFeature
            Loop
            pFeature1 = pFeatureCursor1.NextFeature
        Loop
        pPoint = Nothing
        pFeature1 = Nothing
        pFeatureSelection = Nothing
        pFeatureCursor1 = Nothing
        pNewFeature = Nothing
        pFeatureEdit = Nothing
        pOutputSelectionSet = Nothing
        pQFilter = Nothing
    End Sub

    '*******************************************
    Public Function LongestFlowLength2(ByRef pApp As IApplication, ByRef pFlowDirGDS As IGeoDataset, ByRef pOutletGDS As IGeoDataset, ByRef pWatershedGDS As IGeoDataset) As IGeoDataset
        ' LongestFlowLength: Calculate the longest flowlength to the point of the watershed
        '
        '***********************************************************************
        ' ARGUMENTS DESCRIPTION:
        ' pApp          - (input) Applicaiton object which represents the SWAT-GIS
        '
        ' pFlowDirGDS   - (input) Flow Direction Grid dataset
        ' pOutletGDS    - (input) Outlet (Pour points) grid dataset
        ' pWatershedGDS - (input) Watershed grid dataset
        '***********************************************************************
        Dim pExtractionByAttributes As ESRI.ArcGIS.SpatialAnalystTools.ExtractByAttributes

        Dim pGPTemp As ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim pTempGDS As IGeoDataset
        Dim pDEMGDS As IGeoDataset
        Dim pNewPourPointGDS As IGeoDataset
        Dim pZonalStatisticGDS As IGeoDataset
        Dim pZonalStatistic2GDS As IGeoDataset
        Dim pExtractionByAttributeGDS As IGeoDataset
        Dim pConditionalOp As IConditionalOp
        Dim pExtractionOp As IExtractionOp
        Dim pHydrologyOp As IHydrologyOp
        Dim pLogicalOp As ILogicalOp
        Dim pMathSupportOp As IMathSupportOp
        Dim pRasterDescriptor As IRasterDescriptor
        Dim pFCL As IFeatureClass

        Dim pDistanceToWatershedGDS As IGeoDataset
        Dim pFlowLength1GDS As IGeoDataset
        Dim pNewFlowDirGDS As IGeoDataset
        Dim pFlowLength2GDS As IGeoDataset
        Dim pNewFlowLengthGDS As IGeoDataset
        Dim pDistToOutletGDS As IGeoDataset
        Dim pQFilter As IQueryFilter
        pQFilter = New QueryFilterClass
        pHydrologyOp = New RasterHydrologyOp
        Dim pZonalOp As IZonalOp = New RasterZonalOp
        pLogicalOp = New RasterMathOps
        pMathSupportOp = New RasterMathSupportOp

        ' Two flow-length grids are computed with the flag True and False. Only the first feeds
        ' the later steps.
        pFlowLength1GDS = pHydrologyOp.FlowLength(pFlowDirGDS, True)
        pFlowLength2GDS = pHydrologyOp.FlowLength(pFlowDirGDS, False)
        ' The minority value of the first flow length within each watershed zone is the per-zone
        ' baseline that is subtracted next.
        pZonalStatisticGDS = pZonalOp.ZonalStatistics(pWatershedGDS, pFlowLength1GDS, esriGeoAnalysisStatisticsEnum.esriGeoAnalysisStatsMinority, True)
        pDistToOutletGDS = Op_math(pApp, pMathSupportOp, pFlowLength1GDS, pZonalStatisticGDS, mxeMathOp.mxeMathOpSub, False, 1.0#, True)

        ' get setting up a user defined yet undefined flow direction for the outlet stream
        Dim pIsNull As IGeoDataset = pLogicalOp.IsNull(pOutletGDS)

        ' IsNull gives 1 off the outlet cells and 0 on them. Dividing flow direction by it keeps
        ' directions unchanged elsewhere and turns outlet cells into NoData, so flow paths stop at
        ' the outlets.
        pNewFlowDirGDS = Op_math(pApp, pMathSupportOp, pFlowDirGDS, pIsNull, mxeMathOp.mxeMathOpDiv, False, 1.0#, True)
        pNewFlowLengthGDS = pHydrologyOp.FlowLength(pNewFlowDirGDS, False)
        ' The summed grid holds each cell's distance measure for the path through its watershed
        ' outlet. Its per-zone maximum marks the longest path.
        pDistanceToWatershedGDS = Op_math(pApp, pMathSupportOp, pDistToOutletGDS, pNewFlowLengthGDS, mxeMathOp.mxeMathOpAdd, False, 1.0#, True)

        pZonalStatistic2GDS = pZonalOp.ZonalStatistics(pWatershedGDS, pDistanceToWatershedGDS, esriGeoAnalysisStatisticsEnum.esriGeoAnalysisStatsMaximum, True)

        ' Example: if a zone's maximum is 10000, the threshold becomes 9990. A cell at 9995 gives
        ' 5 in the subtraction and is kept; a cell at 9000 gives -990 and is dropped.
        pTempGDS = mAGUtil.ras_makeConstantRaster(0.999, False, pFlowDirGDS, Nothing)
        Dim pNewGDS As IGeoDataset
        pNewGDS = Op_math(pApp, pMathSupportOp, pTempGDS, pZonalStatistic2GDS, mxeMathOp.mxeMathOpMult, False, 1.0#, True)

        pExtractionByAttributeGDS = Op_math(pApp, pMathSupportOp, pDistanceToWatershedGDS, pNewGDS, mxeMathOp.mxeMathOpSub, False, 1.0#, True)

        pExtractionOp = New RasterExtractionOp
        pRasterDescriptor = New RasterDescriptor

        pGPTemp = New ESRI.ArcGIS.Geoprocessor.Geoprocessor

        pExtractionByAttributes = New ESRI.ArcGIS.SpatialAnalystTools.ExtractByAttributes
        ' Overwrite is on so that repeated runs can replace earlier outputs in the Temp workspace.
        pGPTemp.OverwriteOutput = True
        pGPTemp.SetEnvironmentValue("workspace", m_wsnProject & "\Watershed\Temp")
        pGPTemp.SetEnvironmentValue("scratchworkspace", m_wsnProject & "\Watershed\Temp")

        Dim pExtractRaster As IRaster
        pExtractRaster = pExtractionByAttributeGDS

        Dim pExtractNewRaster As IRaster
        pExtractNewRaster = New Raster
        pExtractionByAttributes.in_raster = pExtractRaster
        ' Keeps only the non-negative differences, which are the cells within 0.1 percent of their
        ' zone's longest distance.
        pExtractionByAttributes.where_clause = "VALUE >= 0"
        pGPTemp.AddOutputsToMap = False
        pGPTemp.Execute(pExtractionByAttributes, Nothing)


        Dim pExtractRasterDataSet As IRasterDataset3
        ' The folder is taken as everything up to and including the last backslash of the tool's
        ' output path. ws_filename supplies the dataset name.
        Dim sFolder As String = Mid(pExtractionByAttributes.out_raster, 1, InStrRev(pExtractionByAttributes.out_raster, "\"))

        Dim pNewGDS1 As IGeoDataset
        pExtractRasterDataSet = mAGUtil.ras_openrds(sFolder, ws_filename(pExtractionByAttributes.out_raster, False), False)
        ' The Int operation turns the extracted values into integers before they are converted to
        ' line features.
        pNewGDS1 = Op_math(pApp, pMathSupportOp, pExtractRasterDataSet, Nothing, mxeMathOp.mxeMathOpInt, False, 1.0#, True)

        Dim pDoc As IMxDocument = pApp.Document
        Dim pRL2 As IRasterLayer = New RasterLayer

        ' The LFP layer stays in the map only while the path is converted, and it is removed again
        ' below.
        pRL2.CreateFromRaster(pNewGDS1)
        pRL2.Name = "LFP"
        pDoc.FocusMap.AddLayer(pRL2)
        pDoc.ActiveView.Refresh()

        Dim pTempRasterDataset As IRasterDataset
        pTempRasterDataset = cvs_gds2rds(pNewGDS1)
        Dim pRasterDatasetStr As String = pTempRasterDataset.CompleteName
        pTempRasterDataset = cvs_gds2rds(pFlowDirGDS)
        Dim pFlowDirDatasetStr As String = pTempRasterDataset.CompleteName
        Dim pFeatureWorkspace As IFeatureWorkspace = frmMainForm.m_pShapeWS
        ' Stream-to-feature conversion uses the full names of the integer path raster and the flow
        ' direction raster. It writes LFP.shp under Watershed\Shapes.
        If StreamToFeature(pRasterDatasetStr, pFlowDirDatasetStr, m_wsnProject & "\Watershed\Shapes\LFP.shp") = False Then
            LongestFlowLength2 = Nothing

        Else
            ' On success the new shapefile is opened from the main form's shape workspace and
            ' returned. On failure the function returns Nothing.
            LongestFlowLength2 = pFeatureWorkspace.OpenFeatureClass("lfp.shp")
        End If

        pDoc.FocusMap.DeleteLayer(pRL2)
        pDoc.ActiveView.Refresh()
        pHydrologyOp = Nothing
        pZonalOp = Nothing
        pLogicalOp = Nothing
        pConditionalOp = Nothing
        pFlowLength1GDS = Nothing
        pFlowLength2GDS = Nothing
        pZonalStatisticGDS = Nothing
        pDistToOutletGDS = Nothing
        pIsNull = Nothing
        pNewFlowDirGDS = Nothing
        pNewFlowLengthGDS = Nothing
        pDistanceToWatershedGDS = Nothing
        pZonalStatistic2GDS = Nothing
        pExtractionByAttributeGDS = Nothing
        pTempGDS = Nothing
        pNewGDS = Nothing
        pDEMGDS = Nothing
        pNewPourPointGDS = Nothing
        pNewGDS1 = Nothing
        pQFilter = Nothing
        pFCL = Nothing
        pGPTemp = Nothing
        ' Forcing a collection and waiting for finalizers releases the COM objects dropped above
        ' before the function returns.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

    End Function


    ''' <summary>
    ''' Walks downstream from point over the flow direction grid FDR and rewrites cells of the
    ''' Streams grid with the code numSegs + i. It then counts the code down each time the walk
    ''' meets a cell already holding the current code.
    ''' </summary>
    Public Sub AddStream(ByRef point As ESRI.ArcGIS.Geometry.IPoint, ByRef FDR As ESRI.ArcGIS.Geodatabase.IRaster, ByRef Streams As ESRI.ArcGIS.Geodatabase.IRaster, ByVal i As Integer)
        On Error GoTo errorHandler
        gxerl = "1"
        Dim j, k As Integer
        Dim bPourPointOutOfStreams As Boolean
        Dim numSegs As Integer
        Dim m As Integer
        Dim rastBand As IRasterBand
        Dim rastBandCol As IRasterBandCollection
        Dim pixelBlock As IPixelBlock
        Dim rasterProps As IRasterProps
        Dim rawPix As IRawPixels
        ' Only band 0 of each raster is used. Both grids are read whole into pixel blocks of width
        ' by height starting at pixel 0,0, which assumes they share size and alignment.
        rastBandCol = FDR
        rastBand = rastBandCol.Item(0)
        rasterProps = rastBand
        rawPix = rastBand
        gxerl = "2"

        Dim pnt As IPnt
        Dim rastBand2 As IRasterBand
        Dim rastBandCol2 As IRasterBandCollection
        Dim pixelBlock2 As IPixelBlock
        Dim rawPix2 As IRawPixels
        Dim k1 As Integer
        Dim pblockVals As Object
        Dim strVal As Object, curVal As Object, newCount As Object
        Dim newSeg As Boolean
        Dim nStep As Integer
        Dim extent As ESRI.ArcGIS.Geometry.IEnvelope
        rastBandCol2 = Streams
        rastBand2 = rastBandCol2.Item(0)
        rawPix2 = rastBand2
        gxerl = "3"

        pnt = New ESRI.ArcGIS.DataSourcesRaster.DblPnt
        pnt.SetCoords(rasterProps.Width, rasterProps.Height)
        pixelBlock = rawPix.CreatePixelBlock(pnt)
        pixelBlock2 = rawPix2.CreatePixelBlock(pnt)
        numSegs = rastBand2.AttributeTable.RowCount(Nothing)

        pnt.X = 0
        pnt.Y = 0

        gxerl = "4"
        rawPix.Read(pnt, pixelBlock)
        rawPix2.Read(pnt, pixelBlock2)
        pblockVals = (pixelBlock2.SafeArray(0))

        gxerl = "5"
        ' '' enter point onto helical path to stream
        extent = rasterProps.Extent
        ' Converts map coordinates to column and row. Example: with an extent of 0 to 1000, a
        ' width of 100 and X of 455, j is 45. With Y of 120 and a height of 100, k is 12 and
        ' becomes row 87 after the flip below.
        j = Fix((point.X - extent.XMin) / (extent.XMax - extent.XMin) * rasterProps.Width)
        k = Fix((point.Y - extent.YMin) / (extent.YMax - extent.YMin) * rasterProps.Height)
        ' Pixel rows count from the top, while the fraction above counts from the bottom, so the
        ' row is mirrored.
        k = rasterProps.Height - k - 1
        extent = Nothing

        bPourPointOutOfStreams = True
        ' The walk starts only if the point falls inside the raster on a cell that has a flow
        ' direction.
        If j < rasterProps.Width And j >= 0 And k < rasterProps.Height And k >= 0 Then
            If pixelBlock.GetVal(0, j, k) <> rasterProps.NoDataValue Then
                bPourPointOutOfStreams = False
            End If
        End If
        gxerl = "6"
        strVal = pixelBlock2.GetVal(0, j, k)

        ' Example: a table of 20 rows with i equal to 3 gives the code 23.
        newCount = numSegs + i

        newSeg = False

        Do While Not bPourPointOutOfStreams

            ' These are D8 codes with rows growing southward: 1 east, 2 southeast, 4 south, 8
            ' southwest, 16 west, 32 northwest, 64 north and 128 northeast.
            Select Case (pixelBlock.GetVal(0, j, k))

                Case 1
                    j = j + 1

                Case 2
                    j = j + 1
                    k = k + 1

                Case 4
                    k = k + 1

                Case 8
                    k = k + 1
                    j = j - 1

                Case 16
                    j = j - 1

                Case 32
                    j = j - 1
                    k = k - 1

                Case 64
                    k = k - 1

                Case 128
                    j = j + 1
                    k = k - 1

                Case Else
                    ' A sink or an undefined direction leads nowhere, so the walk ends.
                    Exit Do

            End Select

            ' m counts the steps taken since the last start. Leaving the raster or reaching NoData
            ' leaves the flag True, which ends the loop.
            m = m + 1
            bPourPointOutOfStreams = True
            If j < rasterProps.Width And j >= 0 And k < rasterProps.Height And k >= 0 Then
                If (pixelBlock.GetVal(0, j, k)) <> rasterProps.NoDataValue Then
                    curVal = pixelBlock2.GetVal(0, j, k)
                    If curVal <> strVal Then
                        ' When the cell already holds the current code, the walk restarts at the
                        ' pour point. It records in k1 the steps taken and moves on to the next
                        ' lower code.
                        If curVal = Val(newCount) Then
                            ' if found a stream outlet with the correct order number, then stop searching for
                            ' an outlet for this stream
                            j = Fix((point.X - rasterProps.Extent.XMin) / (rasterProps.Extent.XMax - rasterProps.Extent.XMin) * rasterProps.Width)
                            k = Fix((point.Y - rasterProps.Extent.YMin) / (rasterProps.Extent.YMax - rasterProps.Extent.YMin) * rasterProps.Height)
                            k = rasterProps.Height - k - 1
                            k1 = m
                            m = 0
                            strVal = newCount
                            newCount = newCount - 1
                            bPourPointOutOfStreams = False
                            newSeg = True

                        Else
                            bPourPointOutOfStreams = True
                        End If

                    Else
                        ' After a restart the walk retraces the same path and stops once it has
                        ' taken k1 steps again, so it relabels only the cells before the matching
                        ' one.
                        If newSeg = True Then
                            If m = k1 Then
                                Exit Do
                            End If
                        End If


                        ' The start cell itself is never rewritten, because writing happens only
                        ' after a move.
                        pblockVals(j, k) = newCount

                        bPourPointOutOfStreams = False

                    End If

                End If
            End If
            nStep = nStep + 1
        Loop
        ' The changed values are written back in one block at pixel 0,0, which is why the whole
        ' grid was read.
        pixelBlock2.SafeArray(0) = pblockVals
        rawPix2.Write(pnt, pixelBlock2)

        rastBand = Nothing
        rastBandCol = Nothing
        rasterProps = Nothing
        rawPix = Nothing
        pixelBlock = Nothing

        rastBand2 = Nothing
        rastBandCol2 = Nothing
        rawPix2 = Nothing
        pixelBlock2 = Nothing
        pblockVals = Nothing
        pnt = Nothing
        curVal = Nothing


        Exit Sub
errorHandler:
        ' gxerl holds the last stage marker reached, so the error report shows how far the routine
        ' got.
        ErrHandler(Err.Number, Err.Description, "mSWFlow", "Addstream", gxerl)
    End Sub

End Module
