' Helpers for ArcObjects raster, geometry and attribute-table work. They read raster band tables,
' statistics and properties, buffer a feature's shape in place, and export a dataset or selection
' to a new table. They also turn field values into layer selections or Object arrays, and add,
' delete, edit or bulk-set fields. Most raster routines cast the raster to IRasterBandCollection
' and work with band 0 only. The selection builders clear the layer's selection first, then add
' object IDs found by one equality query per value, so the layer's visible selection is replaced.
' The value readers size an Object array from a row or selection count and fill it by walking a
' cursor in step with an index.
Option Strict Off
Option Explicit On

Imports System.Configuration.Install
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Editor

Partial Module mUtil
#Region " Part 4: raster operation "

#Region "Raster operation"
    ''' <summary>
    ''' Shows in a message box the value of sFieldName in the attribute table of the raster's first
    ''' band. RowIndex is handed to GetRow as the row's ID. If band 0 has no attribute table,
    ''' nothing is shown.
    ''' </summary>
    Public Sub Raster_AccessValueOfRasterTable(ByRef pRaster As IRaster, ByRef sFieldName As String, ByRef RowIndex As Short)
        Dim bHasTable As Boolean
        Dim iColumnIndex As Short
        Dim pRasterBandCollection As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        pRasterBandCollection = CType(pRaster, IRasterBandCollection)
        pRasterBand = pRasterBandCollection.Item(0)

        Dim pRow As IRow
        Dim pTable As ITable
        ' HasTable gives its answer through the ByRef argument, not as a return value, so
        ' bHasTable must be read after the call.
        pRasterBand.HasTable(bHasTable)
        If bHasTable = True Then
            pTable = pRasterBand.AttributeTable
            iColumnIndex = pTable.FindField(sFieldName)
            pRow = pTable.GetRow(RowIndex)

            MsgBox(pRow.Value(iColumnIndex))
        End If
    End Sub

    ''' <summary>
    ''' Points the zonal operator's output workspace at the raster workspace in folder sPath, so
    ''' rasters the operator produces later are written there. Call it before running the zonal
    ''' operation.
    ''' </summary>
    Public Sub Raster_ZoneOpoutput(ByRef pZoneOp As IZonalOp, ByRef sPath As String)
        Dim pRAEnv As IRasterAnalysisEnvironment
        Dim pWorkSpace As IWorkspace
        Dim pWorkspaceFact As IWorkspaceFactory
        ' With Option Strict Off this assignment is a runtime interface query, so the zonal
        ' operator object must also implement IRasterAnalysisEnvironment.
        pRAEnv = pZoneOp
        pWorkspaceFact = New RasterWorkspaceFactory
        pWorkSpace = pWorkspaceFact.OpenFromFile(sPath, 0)

        pRAEnv.OutWorkspace = pWorkSpace
    End Sub

    ''' <summary>
    ''' Returns the statistics of band 0 only, so other bands of a multiband raster are ignored.
    ''' Clearing the locals afterwards does not affect the returned reference.
    ''' </summary>
    Public Function Raster_getStatistics(ByRef pRaster As IRaster) As IRasterStatistics
        Dim pRasterBandCollection As IRasterBandCollection
        Dim pRasterBand As IRasterBand

        pRasterBandCollection = pRaster
        pRasterBand = pRasterBandCollection.Item(0)
        Dim pRasterStatistics As IRasterStatistics
        pRasterStatistics = pRasterBand.Statistics
        pRasterBandCollection = Nothing
        pRasterBand = Nothing
        Raster_getStatistics = pRasterStatistics
    End Function
    ''' <summary>
    ''' Goes from band 0 of the raster to its raster dataset, then takes band 0 of that dataset, so
    ''' the returned properties are read from the dataset's own band.
    ''' </summary>
    Public Function Raster_getProps(ByRef pRaster As IRaster) As IRasterProps
        Dim pRasterBandCollection As IRasterBandCollection
        Dim pRasterBand As IRasterBand

        pRasterBandCollection = pRaster
        pRasterBand = pRasterBandCollection.Item(0)

        Dim pRasterDataset As IRasterDataset
        pRasterDataset = pRasterBand.RasterDataset
        pRasterBandCollection = pRasterDataset
        pRasterBand = pRasterBandCollection.Item(0)

        Dim pRasterProps As IRasterProps
        ' The band object is cast to IRasterProps by a runtime interface query, which Option
        ' Strict Off allows.
        pRasterProps = pRasterBand

        pRasterDataset = Nothing
        pRasterBandCollection = Nothing
        pRasterBand = Nothing
        Raster_getProps = pRasterProps


    End Function
    Public Function Raster_GetCursor(ByRef pGeoDataset As IGeoDataset) As ICursor
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRasterDataset As IRasterDataset

        pTable = pGeoDataset
        pCursor = pTable


    End Function


#End Region

#End Region

#Region " Selection"


#Region "Feature operation"


    ''' <summary>
    ''' Replaces the feature's shape with a buffer of dblBufferValue in map units and stores it.
    ''' eFType picks what is written back: a buffer polygon for points and polygons, and the
    ''' buffer's outline as a polyline for polylines. Any other eFType leaves the shape as it was,
    ''' but Store still runs. eFType should match the geometry type the feature class accepts.
    ''' </summary>
    Public Function Sel_SetFeatureBuffer(ByRef pFeature As IFeature, ByRef dblBufferValue As Double, ByRef eFType As esriGeometryType) As IFeature

        Dim pTopoOp As ITopologicalOperator
        Dim pPoint As IPoint
        Dim pPolygon As IPolygon
        Dim pPolyline As IPolyline
        pTopoOp = pFeature.Shape
        If eFType = esriGeometryType.esriGeometryPoint Then
            pPoint = New Point
            pPolygon = pTopoOp.Buffer(dblBufferValue)
            pFeature.Shape = pPolygon
        ElseIf eFType = esriGeometryType.esriGeometryPolygon Then
            pPolygon = New Polygon
            pPolygon = pTopoOp.Buffer(dblBufferValue)
            pFeature.Shape = pPolygon
        ElseIf eFType = esriGeometryType.esriGeometryPolyline Then
            pPolyline = New Polyline
            pPolyline = CType(pTopoOp.Buffer(dblBufferValue), ITopologicalOperator).Boundary
            pFeature.Shape = pPolyline
        End If
        ' Store commits the new shape to the data source; the same feature object is then returned
        ' to the caller.
        pFeature.Store()
        Sel_SetFeatureBuffer = pFeature
    End Function


#End Region


#Region "Table Operation"
    ''' <summary>
    ''' Exports pInputDataset to a new table in workspace sOutPathName and reopens it through
    ''' WS_OpenDataset. When pSelset is given, only its rows are exported. The output name comes
    ''' from WS_GetUniqueFileName, not directly from sOutDatasetName. The workspace factory is
    ''' chosen by ProIDType.
    ''' </summary>
    Public Function Table_ExportToTable(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
                                       ByRef pInputDataset As IDataset, _
                                       ByRef sOutPathName As String, _
                                       ByRef sOutDatasetName As String, _
                                       ByRef pSelset As ISelectionSet, _
                                       ByRef ProIDType As mshWS_PROGIDTYPE) As ITable

        On Error GoTo ErrHandler
        Dim pInDS As IDataset
        pInDS = pInputDataset
        Dim pInDsName As IDatasetName
        pInDsName = pInDS.FullName
        Dim pOutWSFct As IWorkspaceFactory
        ' Only these two ProIDType values assign a factory. With any other value pOutWSFct stays
        ' Nothing, and the OpenFromFile call below raises an error that jumps to ErrHandler.
        If ProIDType = mshWS_PROGIDTYPE.eAccessworkspacefactory Then
            pOutWSFct = New AccessWorkspaceFactory
        ElseIf ProIDType = mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory Then

            pOutWSFct = New ShapefileWorkspaceFactory
        End If

        Dim eop As IExportOperation

        Dim outWS As IWorkspace
        Dim outDS As IDataset
        Dim pOutWSName As IWorkspaceName
        outWS = pOutWSFct.OpenFromFile(sOutPathName, 0)
        outDS = outWS
        pOutWSName = outDS.FullName

        Dim outFCName As IDatasetName
        ' The output name object is a TableName, so the result is a stand-alone table even when
        ' the input is a feature class.
        outFCName = New TableName
        Dim pOutDSName As IDatasetName
        pOutDSName = outFCName
        pOutDSName.Name = WS_GetUniqueFileName(sOutPathName, sOutDatasetName, "")
        outFCName.WorkspaceName = pOutWSName

        eop = New ExportOperation
        ' The query filter is Nothing, so the selection set alone limits which rows are exported.
        ' The application's window handle is passed as the parent window.
        eop.ExportTable(pInDsName, Nothing, pSelset, outFCName, pApp.hWnd)
        ' Return leaves before ErrHandler on success; the new table is looked up again by path and
        ' the name actually used.
        Return WS_OpenDataset(sOutPathName, outFCName.Name)
' Reached only after an error: the number and description are shown, and the function returns
' Nothing.
ErrHandler:
        MsgBox(Err.Number & " " & Err.Description)
    End Function

    ''' <summary>
    ''' Returns an Object array with the value of sFieldName for each selected feature, in
    ''' selection-cursor order; three selected features give indices 0 to 2. With no selection it
    ''' shows a prompt and returns Nothing.
    ''' </summary>
    Public Function Table_GetValueFromSelectedFeature(ByRef pTargetLayer As IFeatureLayer, _
                                                      ByRef sFieldName As String) As Object

        Dim pFeatCur As IFeatureCursor
        Dim pFeat As IFeature

        Dim pFeatSel As IFeatureSelection
        pFeatSel = pTargetLayer
        Dim pSelectionSet As ISelectionSet
        pSelectionSet = pFeatSel.SelectionSet
        pSelectionSet.Search(Nothing, False, pFeatCur)
        pFeat = pFeatCur.NextFeature


        Dim h As Short
        If pSelectionSet.Count = 0 Then
            MsgBox("Select point")
            Exit Function
        Else
            Dim v_Value As Object
            ReDim v_Value(0 To pSelectionSet.Count - 1)

            For h = 0 To pSelectionSet.Count - 1
                ' FindField is repeated for every feature, but all features come from one class,
                ' so the index found is the same each time.
                v_Value(h) = pFeat.Value(pFeat.Fields.FindField(sFieldName))
                pFeat = pFeatCur.NextFeature
            Next

            Table_GetValueFromSelectedFeature = v_Value
        End If

    End Function
    ''' <summary>
    ''' Returns the first feature matching pQFlt, or Nothing when none match; any further matches
    ''' are ignored.
    ''' </summary>
    Public Function Table_GetQueriedOneFeature(ByRef pTargetFL As IFeatureLayer, ByRef pQFlt As IQueryFilter) As IFeature
        ' This function is used to search any feature in one layer which satisfied the query result

        Dim pFeatCur As IFeatureCursor
        Dim pFeat As IFeature

        pFeatCur = pTargetFL.Search(pQFlt, False)
        pFeat = pFeatCur.NextFeature

        Table_GetQueriedOneFeature = pFeat
        pFeatCur = Nothing

    End Function

    ''' <summary>
    ''' Replaces the layer's selection with every feature whose sFieldName equals one of the values
    ''' in vFieldValuesForQuery, using one query per value. Str does not quote and puts a leading
    ''' space before non-negative numbers, so the value 5 becomes the clause "FIELD= 5", which fits
    ''' numeric fields.
    ''' </summary>
    Public Function Table_GetQueriedSelSet(ByRef pTargetFL As IFeatureLayer, _
                                           ByRef vFieldValuesForQuery As Object, _
                                           ByRef sFieldName As String) As ISelectionSet

        ' pTargetFL is the layer waiting for resault which is get from array -- vFieldValuesForQuery
        Dim pTargetFC As IFeatureClass
        Dim pQueryFilter As IQueryFilter
        Dim pFeatCur As IFeatureCursor
        Dim pFeatSel As IFeatureSelection
        pQueryFilter = New QueryFilter
        pFeatCur = pTargetFL.Search(Nothing, False)
        pTargetFC = pTargetFL.FeatureClass

        pFeatSel = pTargetFL
        pFeatSel.Clear()
        Dim pAtrRow As IRow
        Dim pTagSelection As ISelectionSet
        pTagSelection = pFeatSel.SelectionSet
        Dim iNUM As Short
        ' iNUM is the upper bound minus the lower bound, and the loop indexes from 0, so the array
        ' is expected to be zero-based. An array of 0 to 4 gives iNUM 4 and five queries.
        iNUM = UBound(vFieldValuesForQuery) - LBound(vFieldValuesForQuery)
        For i = 0 To iNUM
            pQueryFilter.WhereClause = sFieldName & "=" & Str(vFieldValuesForQuery(i))
            pFeatCur = pTargetFC.Search(pQueryFilter, False)

            pAtrRow = pFeatCur.NextFeature
            While Not pAtrRow Is Nothing
                ' Value(0) is added as the object ID, so the first field of the class is expected
                ' to be the OID field.
                pTagSelection.Add(pAtrRow.Value(0))
                pAtrRow = pFeatCur.NextFeature

            End While
        Next
        Table_GetQueriedSelSet = pTagSelection
        ' The returned reference is the same selection object, so refreshing it after the
        ' assignment still updates what the caller receives.
        pTagSelection.Refresh()

    End Function
    ''' <summary>
    ''' Selects target-layer features whose sTargetFieldName equals the sQryFieldName value of any
    ''' feature in pQrySelSet, collecting the results from all query features. The target layer's
    ''' selection is cleared first and returned as the result. The query field must be numeric for
    ''' the unquoted clause to work.
    ''' </summary>
    Public Function Table_GetQueriedSelSet2(ByRef pTargetFL As IFeatureLayer, _
                                           ByRef sTargetFieldName As String, _
                                           ByRef pQrySelSet As ISelectionSet, _
                                           ByRef sQryFieldName As String) As ISelectionSet

        'pTargetFl is the layer waiting for resault which is get from the features of pQrySelSet
        ' pQrySelSet is the SelsetSet of  the query layer.
        Dim pTargetFC As IFeatureClass
        Dim pQueryFilter As IQueryFilter
        Dim pFeatCur As IFeatureCursor
        Dim pFeat As IFeature
        Dim pFeatSel As IFeatureSelection
        Dim i As Integer
        pQueryFilter = New QueryFilter
        pFeatCur = pTargetFL.Search(Nothing, False)
        pTargetFC = pTargetFL.FeatureClass

        pFeatSel = pTargetFL
        pFeatSel.Clear()
        Dim pQryFeat As IFeature
        Dim pQryFeatCur As IFeatureCursor
        Dim pAtrRow As IRow
        Dim pTagSelection As ISelectionSet
        pTagSelection = pFeatSel.SelectionSet
        pQrySelSet.Search(Nothing, False, pQryFeatCur)
        pQryFeat = pQryFeatCur.NextFeature

        ' The field index is read from the first feature before the loop; an empty pQrySelSet
        ' gives an empty result. The same index is then used for every feature in the set.
        If Not pQryFeat Is Nothing Then i = pQryFeat.Fields.FindField(sQryFieldName)
        While Not pQryFeat Is Nothing
            ' A query feature whose field holds 12 produces a clause such as "ID= 12", so every
            ' target feature with that value is added.
            pQueryFilter.WhereClause = sTargetFieldName & "=" & Str(pQryFeat.Value(i))
            pFeatCur = pTargetFC.Search(pQueryFilter, False)

            pAtrRow = pFeatCur.NextFeature
            While Not pAtrRow Is Nothing
                ' As in the other builders, field 0 of the target class supplies the object ID
                ' added to the selection.
                pTagSelection.Add(pAtrRow.Value(0))
                pAtrRow = pFeatCur.NextFeature

            End While
            pQryFeat = pQryFeatCur.NextFeature
        End While
        Table_GetQueriedSelSet2 = pTagSelection
        pTagSelection.Refresh()
        ' The locals are cleared after the result is assigned, so only the caller's reference to
        ' the selection remains.
        pFeat = Nothing
        pFeatCur = Nothing
        pTagSelection = Nothing
        pAtrRow = Nothing
        pFeatSel = Nothing
        pQueryFilter = Nothing
        pTargetFC = Nothing
        pQryFeatCur = Nothing
        pQryFeat = Nothing

    End Function


    ''' <summary>
    ''' Same steps as Table_GetQueriedSelSet: clear the layer selection, run one numeric equality
    ''' query per element of the zero-based array, add the OID from field 0 of each match, and
    ''' return the refreshed layer selection.
    ''' </summary>
    Public Function Table_GetQueriedSelSetFromFeatureLayer(ByRef pTargetFL As IFeatureLayer, _
                                                          ByRef vFieldValuesForQuery As Object, _
                                                          ByRef sFieldName As String) As ISelectionSet
        Dim pTargetFC As IFeatureClass
        Dim pQueryFilter As IQueryFilter
        Dim pFeatCur As IFeatureCursor
        Dim pFeatSel As IFeatureSelection

        pQueryFilter = New QueryFilter
        pFeatCur = pTargetFL.Search(Nothing, False)
        pTargetFC = pTargetFL.FeatureClass

        pFeatSel = pTargetFL
        pFeatSel.Clear()
        Dim pAtrRow As IRow
        Dim pTagSelection As ISelectionSet
        pTagSelection = pFeatSel.SelectionSet
        Dim iNUM As Short
        iNUM = UBound(vFieldValuesForQuery) - LBound(vFieldValuesForQuery)
        For i = 0 To iNUM
            pQueryFilter.WhereClause = sFieldName & "=" & Str(vFieldValuesForQuery(i))
            pFeatCur = pTargetFC.Search(pQueryFilter, False)

            pAtrRow = pFeatCur.NextFeature
            While Not pAtrRow Is Nothing
                pTagSelection.Add(pAtrRow.Value(0))
                pAtrRow = pFeatCur.NextFeature

            End While
        Next
        Table_GetQueriedSelSetFromFeatureLayer = pTagSelection
        pTagSelection.Refresh()

    End Function

    ' This function get the values out of a field and put them into array
    ' and then store them into v_value variant
    ' The Table_GetFieldValues and Table_ReadFieldData have the same working mechanism
    ' One is get the field value within a query filter or SQL. It is more efficient
    ' The other is reading it out from the layer or table. Usually you must use seach function of cursor

    Public Function Table_GetFieldValues(ByRef pFL As IFeatureLayer, ByRef pQFlt As IQueryFilter, _
                                         ByRef sKeyFieldName As String) As Object

        'This function is used to get values from a series specific feature based on any filtering condition
        ' This function only support one FC based feature layer
        Dim pFeatSl As IFeatureSelection
        Dim pSS As ISelectionSet
        Dim pFeatCur As IFeatureCursor
        Dim pFeat As IFeature
        Dim v_Value As Object
        Dim iIndex As Integer
        Dim iCounter As Short
        Dim iLoop As Integer
        Dim fieldIndex As Integer
        pFeatSl = pFL
        ' SelectFeatures replaces the layer's selection with the filter's result only to get a
        ' count. The values are then read by a separate Search with the same filter, so both must
        ' return the same rows.
        pFeatSl.SelectFeatures(pQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
        pSS = pFeatSl.SelectionSet
        ' iCounter is the count minus one; with no match it is -1 and the function exits returning
        ' Nothing. Four matches give iCounter 3 and an array of 0 to 3.
        iCounter = pSS.Count - 1
        pFeatCur = pFL.Search(pQFlt, False)
        pFeat = pFeatCur.NextFeature
        If iCounter = -1 Then
            Exit Function
        End If
        ReDim v_Value(0 To iCounter)
        iIndex = 0

        For iLoop = 0 To iCounter
            ' If the cursor ends before iCounter rows, reading stops and the remaining array slots
            ' are left empty.
            If Not pFeat Is Nothing Then
                fieldIndex = pFeat.Fields.FindField(sKeyFieldName)
                v_Value(iIndex) = pFeat.Value(fieldIndex)
                iIndex = iIndex + 1

            End If
            pFeat = pFeatCur.NextFeature
        Next
        If iCounter = -1 Then
            Exit Function
        End If
        Table_GetFieldValues = v_Value
        pFeatCur = Nothing
        pSS = Nothing
        pFeatSl = Nothing

    End Function

    ''' <summary>
    ''' Reads sFieldName into a zero-based Object array, either for every feature of the layer's
    ''' class (bSelected False) or for the layer's current selection (True). The unselected branch
    ''' searches the feature class directly, so a layer definition query is not applied. At least
    ''' one row is expected, because the field index is read from the first feature.
    ''' </summary>
    Public Function Table_ReadFieldData(ByRef pFL As IFeatureLayer, ByRef sFieldName As String, _
                                        ByRef bSelected As Boolean) As Object
        Dim pFeatCls As IFeatureClass
        Dim i As Integer
        Dim iUpperBound As Integer
        Dim pFeatCur As IFeatureCursor
        Dim pSelFeatCur As IFeatureSelection
        Dim pSS As ISelectionSet
        Dim pFeat As IFeature
        Dim v_Value As Object
        Dim iIndex As Integer
        Dim pTab As ITable
        pFeatCls = pFL.FeatureClass
        If bSelected = False Then
            pFeatCur = pFeatCls.Search(Nothing, False)
            pFeat = pFeatCur.NextFeature
            pTab = pFeatCls
            ' RowCount(Nothing) counts every row in the class, so the array size matches a full
            ' unfiltered cursor.
            iUpperBound = pTab.RowCount(Nothing) - 1
            ReDim v_Value(0 To iUpperBound)
            iIndex = pFeat.Fields.FindField(sFieldName)
            For i = 0 To iUpperBound
                v_Value(i) = pFeat.Value(iIndex)
                pFeat = pFeatCur.NextFeature
            Next
        Else

            pSelFeatCur = pFL
            pSS = pSelFeatCur.SelectionSet
            pSS.Search(Nothing, False, pFeatCur)
            pFeat = pFeatCur.NextFeature
            ' The selection count sizes the array, and the selection cursor supplies exactly those
            ' rows.
            iUpperBound = pSS.Count - 1
            ReDim v_Value(0 To iUpperBound)
            iIndex = pFeat.Fields.FindField(sFieldName)

            For i = 0 To iUpperBound
                v_Value(i) = pFeat.Value(iIndex)
                pFeat = pFeatCur.NextFeature
            Next

        End If
        Table_ReadFieldData = v_Value
    End Function


    ''' <summary>
    ''' Changes the name, editability, nullability, length and type of an existing field of pFC
    ''' through IFieldEdit, applying precision and scale only when they are above zero.
    ''' </summary>
    Public Sub Table_EditFieldProp(ByRef pFC As IFeatureClass, _
                            ByRef sFieldName As String, _
                            ByRef isEditable As Boolean, _
                            ByRef isNullable As Boolean, _
                            ByRef FieldType As ESRI.ArcGIS.Geodatabase.esriFieldType, _
                            ByRef iLength As Short, Optional ByRef sNewFieldName As String = "", _
                            Optional ByRef iScale As Short = 0, _
                            Optional ByRef iPrecision As Short = 0)


        Dim pTab As ITable
        pTab = pFC
        Dim pFCur As IFeatureCursor
        pFCur = pFC.Update(Nothing, False)
        ' The update cursor is released through Marshal.ReleaseComObject right after being opened
        ' and is never used for reading or writing.
        If Marshal.IsComObject(pFCur) Then Marshal.ReleaseComObject(pFCur)
        Dim pFlds As IFields
        pFlds = pFC.Fields
        Dim pFld As IFieldEdit
        pFld = pFlds.Field(pFlds.FindField(sFieldName))
        With pFld
            ' An empty sNewFieldName keeps the field's current name.
            If Len(sNewFieldName) > 0 Then
                .Name = sNewFieldName
            End If
            .Editable = isEditable
            .IsNullable = isNullable
            .Length = iLength
            .Type = FieldType
            ' A zero precision or scale leaves the field's existing value untouched.
            If iPrecision > 0 Then
                .Precision = iPrecision

            End If
            If iScale > 0 Then
                .Scale = iScale

            End If

        End With

    End Sub
    Public Sub Table_DeleteField(ByRef pFeatureCls As IFeatureClass, _
                                 ByRef sFieldName As String, _
                           ByRef isN As Boolean, _
                           ByRef FieldType As esriFieldType, _
                           ByRef FieldLength As Double, _
                           ByRef FieldPrecision As Short, _
                             ByRef FieldScale As Short)
        ' Deletes field sFieldName from pFeatureCls, found by name. Any error is reported in a
        ' message box and the sub returns.
        On Error GoTo ErrHandler
        ' Create a new field object.
        Dim objNewField As IFieldEdit
        objNewField = New Field
        With objNewField
            .Name = sFieldName
            .IsNullable = isN
            .Type = FieldType
            .Length = FieldLength
            If FieldPrecision > 0 Then
                .Precision = FieldPrecision

            End If
            If FieldScale > 0 Then
                .Scale = FieldScale

            End If

        End With
        Dim pF As IField
        ' The field is fetched from the class's own Fields collection, so the field must already
        ' exist under sFieldName.
        pF = pFeatureCls.Fields.Field(pFeatureCls.Fields.FindField(sFieldName))
        ' Delete the field from the feature class.
        pFeatureCls.DeleteField(pF)

        Exit Sub
ErrHandler:
        MsgBox("dbmUtil.AddField: " & Err.Description)
    End Sub


    ' This suboutine setting the table cursor and feature cursor
    ' The feature layer acting as an intermediary
    Public Sub setting(ByRef pFL As IFeatureLayer, _
                           ByRef pQFlt As IQueryFilter, _
                           ByRef pFC As IFeatureClass, _
                           ByRef pFCur As IFeatureCursor, _
                           ByRef pTab As ITable)
        ' Hands back three results through ByRef: the layer's feature class, a search cursor over
        ' pQFlt, and the same class viewed as ITable. The caller owns the cursor.
        pFC = pFL.FeatureClass
        pFCur = pFC.Search(pQFlt, False)
        pTab = pFC
    End Sub

    ''' <summary>
    ''' Writes vValue into sFieldName for every feature matching pQFlt, calling Store on each one; a
    ''' Nothing filter updates every feature in the class.
    ''' </summary>
    Public Sub Table_setValue(ByRef pFC As IFeatureClass, _
                            ByRef pQFlt As IQueryFilter, _
                            ByRef sFieldName As String, _
                            ByRef vValue As Object)

        Dim pFCur As IFeatureCursor
        Dim pFeat As IFeature
        pFCur = pFC.Search(pQFlt, False)
        Dim i As Integer
        pFeat = pFCur.NextFeature
        While Not pFeat Is Nothing
            ' The index is looked up per feature, but every feature comes from pFC, so it is the
            ' same for each.
            i = pFeat.Fields.FindField(sFieldName)
            pFeat.Value(i) = vValue
            pFeat.Store()
            pFeat = pFCur.NextFeature
        End While

    End Sub

    ''' <summary>
    ''' Builds a field from the given properties and adds it only if the class has no field by that
    ''' name yet. An existing field is left unchanged, with no message. A zero precision or scale
    ''' leaves the field object's defaults in place.
    ''' </summary>
    Public Sub Table_AddField(ByRef pFeatureCls As IFeatureClass, _
                           ByRef sFieldName As String, _
                           ByRef isN As Boolean, _
                           ByRef FieldType As esriFieldType, _
                           ByRef FieldLength As Short, _
                             Optional ByRef FieldPrecision As Short = 0, _
                             Optional ByRef FieldScale As Short = 0)
        On Error GoTo ErrHandler
        ' Create a new field object.
        Dim objNewField As IFieldEdit
        objNewField = New Field
        With objNewField
            .Name = sFieldName
            .IsNullable = isN
            .Type = FieldType
            .Length = FieldLength
            If FieldPrecision > 0 Then
                .Precision = FieldPrecision

            End If
            If FieldScale > 0 Then
                .Scale = FieldScale

            End If

        End With
        Dim pField As IField
        pField = objNewField

        Dim iFldIndex As Integer
        iFldIndex = pFeatureCls.Fields.FindField(sFieldName)
        ' FindField returns -1 when the name is absent, which is the only case where the field is
        ' added.
        If iFldIndex = -1 Then
            ' Add the new field to the feature class fields collection.
            pFeatureCls.AddField(pField)
        End If

        Exit Sub
' Errors raised while building or adding the field are shown in a message box, and the sub then
' ends.
ErrHandler:
        MsgBox("hmUtil.AddField: " & Err.Description)
    End Sub
#End Region

#End Region
End Module
