' Builds a stream-reach network from flow-direction and flow-accumulation rasters with Spatial
' Analyst geoprocessing tools, stores it in the project's output geodatabase, and copies grid
' codes between feature layers. Both stream builders run one chain: threshold the accumulation
' grid, number the links, offset the numbers by 256, convert them to polylines, add empty
' attribute fields, then copy the shapefile in as SDREACH and reopen it through SWWorkspace.
' Intermediate outputs sit in the project's Watershed\Temp folder, which is set as the
' geoprocessor workspace, so later tools find earlier outputs by bare name. Other routines add
' reach fields with an index, and transfer grid codes between layers.
Option Explicit
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry

Partial Module mSWFlow
    ''' <summary>
    ''' The Long argument is narrowed with CInt, so a value beyond the Int32 range raises an
    ''' overflow error instead of sleeping.
    ''' </summary>
    Sub Sleep(ByVal dwMilliseconds As Long)
        System.Threading.Thread.Sleep(CInt(dwMilliseconds))
    End Sub


    ''' <summary>
    ''' Takes raster names resolved by the geoprocessor, not datasets. Returns the SDREACH feature
    ''' class, or Nothing when the geodatabase copy reports False or any step raises. The offset
    ''' stream-link raster is handed back through pOutStreamLinkGDS.
    ''' </summary>
    Function createStream2(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef strFdrName As String, ByRef strFacName As String, _
                         ByRef Threshold As Integer, _
                          ByRef pOutStreamLinkGDS As IGeoDataset, ByRef pWS As SWWorkspace, ByRef pGridWs As IWorkspace) As IFeatureClass

        On Error GoTo ErrHandler
        Dim pRasWS As IRasterWorkspace
        Dim pMathOp As IMathOp
        Dim pDS As IDataset
        Dim pRDS As IRasterDataset
        Dim gpProcess As Geoprocessor.Geoprocessor
        Dim wks As String
        ' wks is joined directly to the raster name below, so the workspace path must end with a
        ' separator for the Plus output and the later OpenRasterDataset call to refer to the same
        ' raster.
        wks = pGridWs.PathName
        pRasWS = pGridWs
        gpProcess = New Geoprocessor.Geoprocessor

        Dim pFill As New SpatialAnalystTools.ExtractByAttributes
        pFill.in_raster = (strFacName)
        pFill.out_raster = "StlTemp"
        ' Cells whose accumulation is at or above Threshold keep their value and all others become
        ' NoData; a Threshold of 500 gives the clause "value >= 500".
        pFill.where_clause = "value >= " & Threshold
        ' Set before the first Execute so StlTemp, Stl2Temp and StreamLines.shp are written to and
        ' read from the Temp folder by name.
        gpProcess.SetEnvironmentValue("workspace", m_wsnProject & "\Watershed\Temp")
        gpProcess.SetEnvironmentValue("scratchworkspace", m_wsnProject & "\Watershed\Temp")
        gpProcess.AddOutputsToMap = False
        ' Lets repeated runs replace the fixed-name temporary outputs instead of failing on them.
        gpProcess.OverwriteOutput = True
        gpProcess.Execute(pFill, Nothing)

        ' Gives each stream segment between junctions its own value, tracing the thresholded cells
        ' along the flow-direction grid.
        Dim pStLink As New SpatialAnalystTools.StreamLink
        pStLink.in_flow_direction_raster = (strFdrName)
        pStLink.in_stream_raster = "StlTemp"
        pStLink.out_raster = "Stl2Temp"
        gpProcess.Execute(pStLink, Nothing)

        Dim pPlus As New SpatialAnalystTools.Plus
        pPlus.in_raster_or_constant1 = "Stl2Temp"
        ' Every link number is raised by 256, so link 1 becomes 257 and link 12 becomes 268.
        pPlus.in_raster_or_constant2 = 256
        Dim strName As String = "StreamLink"
        Dim strName2 As String = ""
        ' The name returned here is used both for the Plus output path and for reopening the
        ' raster, so the two stay in step.
        strName = ws_uniqueFilename(wks, strName, strName2)
        pPlus.out_raster = wks & strName
        gpProcess.Execute(pPlus, Nothing)

        pOutStreamLinkGDS = pRasWS.OpenRasterDataset(strName).CreateDefaultRaster

        Dim pStF As New SpatialAnalystTools.StreamToFeature
        pStF.in_flow_direction_raster = (strFdrName)
        pStF.in_stream_raster = wks & strName
        pStF.simplify = False
        ' With simplify off, the polylines follow the raster cell steps; the shapefile goes to the
        ' Temp workspace.
        pStF.out_polyline_features = "StreamLines.shp"
        gpProcess.Execute(pStF, Nothing)

        ' Subbasin, SubbasinR, AreaC and Len2 are added to the shapefile, all nullable and left
        ' empty, so they arrive with the geometry when it is copied to SDREACH.
        Dim fAddField As New DataManagementTools.AddField
        fAddField.in_table = "StreamLines.shp"
        fAddField.field_name = "Subbasin"
        fAddField.field_type = "Integer"
        fAddField.field_length = 5
        fAddField.field_is_nullable = True
        gpProcess.Execute(fAddField, Nothing)

        fAddField = New DataManagementTools.AddField
        fAddField.in_table = "StreamLines.shp"
        fAddField.field_name = "SubbasinR"
        fAddField.field_type = "Integer"
        fAddField.field_length = 5
        fAddField.field_is_nullable = True
        gpProcess.Execute(fAddField, Nothing)

        '05/13/2010 Add area calculation field
        fAddField = New DataManagementTools.AddField
        fAddField.in_table = "StreamLines.shp"
        fAddField.field_name = "AreaC"
        fAddField.field_type = "Double"
        fAddField.field_length = 10
        fAddField.field_is_nullable = True
        gpProcess.Execute(fAddField, Nothing)

        '08/14/2015 Use reach length
        fAddField = New DataManagementTools.AddField
        fAddField.in_table = "StreamLines.shp"
        fAddField.field_name = "Len2"
        fAddField.field_type = "Double"
        fAddField.field_length = 10
        fAddField.field_is_nullable = True
        gpProcess.Execute(fAddField, Nothing)

        ' Drops the geoprocessor and forces collection so its COM references are finalized before
        ' the shapefile is read for the copy.
        gpProcess = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        pFill = Nothing
        pStLink = Nothing
        pPlus = Nothing
        pStF = Nothing
        fAddField = Nothing


        ' Only a True result from the copy leads to opening SDREACH; on False the function returns
        ' Nothing although the status message below is still shown.
        If FeatureClass2FeatureClass(m_wsnProject & "\Watershed\Temp\StreamLines.shp", m_wsnOutGDB, "SDREACH") = True Then
            'Copy Stream2FeatureGDS from temp directory to project's database 
            createStream2 = pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
        Else
            'Do nothing
        End If

        pApp.StatusBar.Message(0) = "streams created..."

        Exit Function

' After the error is reported, the function returns whatever value it held, which is Nothing
' unless the error came after the open.
ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mSWFlow", "createStream", Nothing)
        Exit Function
    End Function

    ''' <summary>
    ''' Same chain as createStream2, but it starts from raster datasets and derives each tool input
    ''' path from the dataset's workspace path joined to its name.
    ''' </summary>
    Function createStream(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pFlowDirGDS As IGeoDataset, ByRef pFlowAccGDS As IGeoDataset, _
                           ByRef Threshold As Integer, _
                          ByRef pOutStreamLinkGDS As IGeoDataset, ByRef pWS As SWWorkspace, ByRef pGridWs As IWorkspace) As IFeatureClass

        On Error GoTo ErrHandler
        Dim pRasWS As IRasterWorkspace
        Dim pMathOp As IMathOp
        Dim pDS As IDataset
        Dim pRDS As IRasterDataset
        Dim wks As String

        wks = pGridWs.PathName
        pRasWS = pGridWs

        ' The path is built by plain concatenation, so it relies on the workspace path ending in a
        ' separator.
        pRDS = cvs_gds2rds(pFlowAccGDS)
        pDS = pRDS
        Dim sFlowAcc As String = pDS.Workspace.PathName & pDS.Name

        pRDS = cvs_gds2rds(pFlowDirGDS)
        pDS = pRDS
        Dim sFlowDir As String = pDS.Workspace.PathName & pDS.Name

        Dim gpProcess As Geoprocessor.Geoprocessor
        gpProcess = New Geoprocessor.Geoprocessor

        ' From here on the steps, names and temp outputs match createStream2, so a run of either
        ' replaces the other's temporary files.
        Dim pFill As New SpatialAnalystTools.ExtractByAttributes
        pFill.in_raster = (sFlowAcc)
        pFill.out_raster = "StlTemp"
        pFill.where_clause = "value >= " & Threshold
        gpProcess.SetEnvironmentValue("workspace", m_wsnProject & "\Watershed\Temp")
        gpProcess.SetEnvironmentValue("scratchworkspace", m_wsnProject & "\Watershed\Temp")
        gpProcess.AddOutputsToMap = False
        gpProcess.OverwriteOutput = True
        gpProcess.Execute(pFill, Nothing)

        Dim pStLink As New SpatialAnalystTools.StreamLink
        pStLink.in_flow_direction_raster = (sFlowDir)
        pStLink.in_stream_raster = "StlTemp"
        pStLink.out_raster = "Stl2Temp"
        gpProcess.Execute(pStLink, Nothing)

        Dim pPlus As New SpatialAnalystTools.Plus
        pPlus.in_raster_or_constant1 = "Stl2Temp"
        ' The same +256 offset as createStream2, so both builders produce link numbers in one
        ' range.
        pPlus.in_raster_or_constant2 = 256
        Dim strName As String = "StreamLink"
        Dim strName2 As String = ""
        strName = ws_uniqueFilename(wks, strName, strName2)
        pPlus.out_raster = wks & strName
        gpProcess.Execute(pPlus, Nothing)

        pOutStreamLinkGDS = pRasWS.OpenRasterDataset(strName).CreateDefaultRaster

        Dim pStF As New SpatialAnalystTools.StreamToFeature
        pStF.in_flow_direction_raster = (sFlowDir)
        pStF.in_stream_raster = wks & strName
        pStF.simplify = False
        pStF.out_polyline_features = "StreamLines.shp"
        gpProcess.Execute(pStF, Nothing)

        Dim fAddField As New DataManagementTools.AddField
        fAddField.in_table = "StreamLines.shp"
        fAddField.field_name = "Subbasin"
        fAddField.field_type = "Integer"
        fAddField.field_length = 5
        fAddField.field_is_nullable = True
        gpProcess.Execute(fAddField, Nothing)

        fAddField = New DataManagementTools.AddField
        fAddField.in_table = "StreamLines.shp"
        fAddField.field_name = "SubbasinR"
        fAddField.field_type = "Integer"
        fAddField.field_length = 5
        fAddField.field_is_nullable = True
        gpProcess.Execute(fAddField, Nothing)

        '05/13/2010 Add area calculation field
        fAddField = New DataManagementTools.AddField
        fAddField.in_table = "StreamLines.shp"
        fAddField.field_name = "AreaC"
        fAddField.field_type = "Double"
        fAddField.field_length = 10
        fAddField.field_is_nullable = True
        gpProcess.Execute(fAddField, Nothing)

        '08/14/2015 Use reach length
        fAddField = New DataManagementTools.AddField
        fAddField.in_table = "StreamLines.shp"
        fAddField.field_name = "Len2"
        fAddField.field_type = "Double"
        fAddField.field_length = 10
        fAddField.field_is_nullable = True
        gpProcess.Execute(fAddField, Nothing)

        ' Forces release of geoprocessor references before the Temp shapefile is copied into the
        ' geodatabase.
        gpProcess = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        pFill = Nothing
        pStLink = Nothing
        pPlus = Nothing
        pStF = Nothing
        fAddField = Nothing


        ' On success the result is reopened through SWWorkspace rather than from the shapefile
        ' path.
        If FeatureClass2FeatureClass(m_wsnProject & "\Watershed\Temp\StreamLines.shp", m_wsnOutGDB, "SDREACH") = True Then
            'Copy Stream2FeatureGDS from temp directory to project's database 
            createStream = pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
        Else
            'Do nothing
        End If

        pApp.StatusBar.Message(0) = "streams created..."

        Exit Function

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mSWFlow", "createStream", Nothing)
        Exit Function
    End Function

    ''' <summary>
    ''' Restricts a stream-link raster to the mask's extent without changing link values: the mask
    ''' divided by itself is 1 on cells with nonzero data and NoData where the mask is NoData, so
    ''' link 260 over mask value 7 gives 7/7 = 1 and then 260/1 = 260.
    ''' </summary>
    Function createNewStreamlink(ByRef pSLGDS As IGeoDataset, ByRef pMaskSLGDS As IGeoDataset, ByRef sWorkspaceName As String, ByRef pRasEnv As IRaster) As IGeoDataset

        createNewStreamlink = Nothing

        Dim uValueGDS As IGeoDataset
        Dim pMathOp As IMathOp, pRAEnv As IRasterAnalysisEnvironment
        pMathOp = setRAOperator(mxeSAOp.mxeSAOpMath, pRAEnv, pRasEnv, Nothing)
        uValueGDS = pMathOp.Divide(pMaskSLGDS, pMaskSLGDS)
        createNewStreamlink = pMathOp.Divide(pSLGDS, uValueGDS)

        Exit Function

    End Function

    ''' <summary>
    ''' Adds five single-precision reach fields and an attribute index named SubIndex on SUBBASIN.
    ''' SUBBASIN must already exist, because FindField returns -1 when it is missing and the field
    ''' lookup then raises with no handler here.
    ''' </summary>
    Sub AddField(ByRef pFL As IFeatureLayer)
        Dim pFlds As IFields
        Dim pFldsEdit As IFieldsEdit
        Dim pFCEdit As IFeatureClassEdit
        Dim pFC As IFeatureClass
        pFC = pFL.FeatureClass

        Call Table_AddField(pFC, "Slo2", True, esriFieldType.esriFieldTypeSingle, 0, 0, 10)
        Call Table_AddField(pFC, "Wid2", True, esriFieldType.esriFieldTypeSingle, 0, 0, 10)
        Call Table_AddField(pFC, "Dep2", True, esriFieldType.esriFieldTypeSingle, 0, 0, 10)
        Call Table_AddField(pFC, "MinEl", True, esriFieldType.esriFieldTypeSingle, 0, 0, 10)
        Call Table_AddField(pFC, "MaxEl", True, esriFieldType.esriFieldTypeSingle, 0, 0, 10)

        Dim i As Integer

        pFlds = New ESRI.ArcGIS.Geodatabase.Fields
        pFldsEdit = pFlds
        ' The collection has to be sized before Field(0) can be assigned.
        pFldsEdit.FieldCount = 1

        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        pField = pFC.Fields.Field(pFC.FindField("SUBBASIN"))
        pFldsEdit.Field(0) = pField

        Dim pIdx As IIndex
        Dim pIdxEdit As IIndexEdit
        pIdx = New ESRI.ArcGIS.Geodatabase.Index
        pIdxEdit = pIdx
        pIdxEdit.Fields = pFlds
        pIdxEdit.Name = "SubIndex"
        pFC.AddIndex(pIdx)
        pFC = Nothing
    End Sub
    ''' <summary>
    ''' For every feature in the source layer, takes its shape as a point, finds a line in the
    ''' target layer within dDistance of it, and copies the sFieldName value onto that line. Source
    ''' shapes must be points, since each is assigned to an IPoint.
    ''' </summary>
    Sub SetGridCode(ByRef pSrceGridCodeFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
                      ByRef dDistance As Double, _
                    Optional ByRef sFieldName As String = "Grid_code")

        Dim pSrceFeat, pTargetFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pFeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
        Dim iFieldIndex As Integer
        Dim i As Short
        Dim qf As IQueryFilter

        qf = Nothing

        pFeatSel = pSrceGridCodeFL
        pFeatSel.Clear()
        ' A Nothing filter with a new selection selects every feature of the source layer, which
        ' is then walked through the selection set.
        pFeatSel.SelectFeatures(qf, esriSelectionResultEnum.esriSelectionResultNew, False)
        pSelSet = pFeatSel.SelectionSet
        pSelSet.Search(Nothing, False, pFeatCur)

        pSrceFeat = pFeatCur.NextFeature
        ' An empty source layer leaves the target untouched.
        If pSrceFeat Is Nothing Then Exit Sub
        ' The field index is taken once from the first feature and reused, since every row comes
        ' from the same class.
        iFieldIndex = pSrceFeat.Fields.FindField(sFieldName)

        ' The loop runs once per selected feature and advances the cursor at the end of each pass,
        ' so each source feature is visited exactly once.
        For i = 0 To pSelSet.Count - 1 Step 1
            pPoint = pSrceFeat.Shape
            pTargetFeat = GetLineFeatureNearPoint(pTargetFL.FeatureClass, pPoint, dDistance)
            ' The field is looked up by name on the target. If no line lies within dDistance,
            ' pTargetFeat is Nothing and the source feature is skipped.
            If Not pTargetFeat Is Nothing Then
                pTargetFeat.Value(pTargetFeat.Fields.FindField(sFieldName)) = pSrceFeat.Value(iFieldIndex)
                pTargetFeat.Store()
            End If
            pSrceFeat = pFeatCur.NextFeature
        Next

        pSrceFeat = Nothing
        pFeatCur = Nothing
        pPoint = Nothing
        pFeatSel = Nothing

    End Sub

    ''' <summary>
    ''' Works the other way round from SetGridCode: for each target line, takes a point near its
    ''' start, finds a source feature that the point lies within, and writes that feature's GRIDCODE
    ''' into sFieldName on the line.
    ''' </summary>
    Sub SetGridCode2(ByRef pSrceGridCodeFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
                      ByRef dDistance As Double, _
                    Optional ByRef sFieldName As String = "Grid_code")

        Dim pSrceFeat, pTargetFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pFeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
        Dim iFieldIndex As Integer
        Dim i As Short
        Dim pSFGl As Geodatabase.ISpatialFilter
        Dim pSFC As IFeatureCursor
        Dim pF As IFeature
        Dim pPolyline As IPolyline

        Dim ptargetfeatCur As IFeatureCursor = pTargetFL.Search(Nothing, False)
        pTargetFeat = ptargetfeatCur.NextFeature
        ' The target layer must hold at least one feature, because its first row is read for the
        ' field index before the loop test.
        iFieldIndex = pTargetFeat.Fields.FindField(sFieldName)

        Do Until pTargetFeat Is Nothing

            pF = pTargetFeat
            pPolyline = pF.Shape
            pPoint = New ESRI.ArcGIS.Geometry.PointClass
            ' With asRatio True the distance is a fraction of the line length, so a 10,000 m reach
            ' gives a point 12.4 m from its start.
            pPolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, 0.00124, True, pPoint)


            pSFGl = New Geodatabase.SpatialFilter
            With pSFGl
                .Geometry = pPoint
                .GeometryField = "SHAPE"
                ' Within tests the point against each source geometry, so the source features are
                ' expected to be areas that can contain it.
                .SpatialRel = esriSpatialRelEnum.esriSpatialRelWithin
            End With

            pSFC = pSrceGridCodeFL.Search(pSFGl, False)
            pSrceFeat = pSFC.NextFeature

            If Not pSrceFeat Is Nothing Then

                ' Only the first source feature found is used; the source layer needs a field
                ' named GRIDCODE, whatever sFieldName is.
                pTargetFeat.Value(iFieldIndex) = pSrceFeat.Value(pSrceFeat.Fields.FindField("GRIDCODE"))
                ' The target cursor is non-recycling, so each row is its own object and can be
                ' stored while the cursor moves on.
                pTargetFeat.Store()

            End If

            pTargetFeat = ptargetfeatCur.NextFeature
            pSFC = Nothing

            ' Forces release of the spatial-query cursor dropped just above before the next line
            ' is queried.
            GC.Collect()
        Loop


        pTargetFeat = Nothing
        ptargetfeatCur = Nothing
        pF = Nothing
        pSFGl = Nothing
        GC.Collect()


    End Sub


End Module
