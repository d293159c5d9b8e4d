Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Math
Imports System.IO

Namespace SWAT_PM
Partial Module mUtil

    ''' <summary>
    ''' Returns the field's value for each selected feature, in cursor order. With no selection it
    ''' shows a message and returns Nothing.
    ''' </summary>
    Public Function Table_GetValueFromSelectedFeature(ByRef pTargetLayer As IFeatureLayer, ByRef sFieldName As String) As Object
        Dim pFeature As IFeature
        Dim pSelectionSet As ISelectionSet
        Dim pFeatCursor As IFeatureCursor, pFeatSel As IFeatureSelection

        pFeatSel = pTargetLayer
        pSelectionSet = pFeatSel.SelectionSet

        pSelectionSet.Search(Nothing, False, pFeatCursor)
        pFeature = pFeatCursor.NextFeature
        If pSelectionSet.Count = 0 Then
            MsgBox("Select point")
        Else
            Dim vArray As Object
            ' One slot per selected feature; three selected features give indices 0 to 2.
            ReDim vArray(pSelectionSet.Count - 1)
            Dim j As Short
            For j = 0 To pSelectionSet.Count - 1
                vArray(j) = pFeature.Value(pFeature.Fields.FindField(sFieldName))
                pFeature = pFeatCursor.NextFeature
            Next j
            Return vArray
        End If
    End Function

    Public Function Table_GetQueriedOneFeature(ByRef pTargetFL As IFeatureLayer, ByRef pQFlt As IQueryFilter) As IFeature
        Dim pFeatCursor As IFeatureCursor
        Dim pFeature As IFeature
        ' Returns the first feature matching the filter, or Nothing when none match. Further
        ' matches are ignored.
        pFeatCursor = pTargetFL.Search(pQFlt, False)
        pFeature = pFeatCursor.NextFeature
        pFeatCursor = Nothing

        Table_GetQueriedOneFeature = pFeature
    End Function

    ''' <summary>
    ''' Selects every feature whose sFieldName equals any of the given values, adding their OIDs to
    ''' the layer's selection set, which is returned.
    ''' </summary>
    Public Function Table_GetQueriedSelSet(ByRef pTargetFL As IFeatureLayer, ByRef vFieldValuesForQuery As Object, ByRef sFieldName As String) As ISelectionSet
        Dim pFeatCls As IFeatureClass
        Dim pQFlt As IQueryFilter
        Dim pFeatCursor As IFeatureCursor
        Dim pFeatSel As IFeatureSelection
        Dim pRow As IRow
        Dim ub As Short

        pQFlt = New QueryFilter
        pFeatCursor = pTargetFL.Search(Nothing, False)
        pFeatCls = pTargetFL.FeatureClass
        pFeatSel = pTargetFL
        ' The layer's current selection is cleared first, so the result holds only features
        ' matching the given values.
        pFeatSel.Clear()

        Dim pQrySet As ISelectionSet
        pQrySet = pFeatSel.SelectionSet

        ' ub is the element count minus one, and values are read at indices 0 to ub, so the array
        ' is expected to start at index 0. For bounds 0 to 4, ub is 4 and five values are queried.
        ub = UBound(vFieldValuesForQuery) - LBound(vFieldValuesForQuery)
        For i = 0 To ub
            ' Values are formatted with Str and not quoted, so the field must be numeric. Str(12)
            ' gives " 12", so the clause reads, for example, "ID= 12".
            pQFlt.WhereClause = sFieldName & "=" & Str(vFieldValuesForQuery(i))
            pFeatCursor = pFeatCls.Search(pQFlt, False)

            pRow = pFeatCursor.NextFeature
            Do Until pRow Is Nothing
                pQrySet.Add(pRow.Value(0)) '(0)<==>OID. The current row in the cursor is added to the selection set.
                pRow = pFeatCursor.NextFeature
            Loop
        Next i

        Table_GetQueriedSelSet = pQrySet
        pQrySet.Refresh()

    End Function

    ''' <summary>
    ''' For each feature in pQrySelSet, selects the target features whose sTargetFieldName equals
    ''' that feature's sQryFieldName value.
    ''' </summary>
    Public Function Table_GetQueriedSelSet2(ByRef pTargetFL As IFeatureLayer, ByRef sTargetFieldName As String, ByRef pQrySelSet As ISelectionSet, ByRef sQryFieldName As String) As ISelectionSet
        Dim pFeature As IFeature
        Dim ilngFldIdx As Integer
        Dim pQFlt As IQueryFilter
        Dim pFeatCls As IFeatureClass
        Dim pFeatCursor As IFeatureCursor
        Dim pFeatSel As IFeatureSelection
        Dim pRow As IRow
        Dim pQryCursor As IFeatureCursor

        pQFlt = New QueryFilter
        pFeatCursor = pTargetFL.Search(Nothing, False)
        pFeatCls = pTargetFL.FeatureClass
        pFeatSel = pTargetFL
        pFeatSel.Clear()

        Dim pQrySet As ISelectionSet
        pQrySet = pFeatSel.SelectionSet
        pQrySelSet.Search(Nothing, False, pQryCursor)
        pFeature = pQryCursor.NextFeature
        ' The field index is read from the first feature before the loop; an empty pQrySelSet
        ' gives an empty result.
        If Not pFeature Is Nothing Then ilngFldIdx = pFeature.Fields.FindField(sQryFieldName)

        Do Until pFeature Is Nothing
            pQFlt.WhereClause = sTargetFieldName & "=" & Str(pFeature.Value(ilngFldIdx))
            pFeatCursor = pFeatCls.Search(pQFlt, False)
            pRow = pFeatCursor.NextFeature
            Do Until pRow Is Nothing
                pQrySet.Add(pRow.Value(0)) '(0)<==>OID. The current row in the cursor is added to the selection set.
                pRow = pFeatCursor.NextFeature
            Loop
            pFeature = pQryCursor.NextFeature
        Loop
        Table_GetQueriedSelSet2 = pQrySet
        pQrySet.Refresh()

        pFeature = Nothing
        pFeatCursor = Nothing
        pQrySet = Nothing
        pRow = Nothing
        pFeatSel = Nothing
        pQFlt = Nothing
        pFeatCls = Nothing
        pQryCursor = Nothing
    End Function

    ''' <summary>
    ''' Same steps as Table_GetQueriedSelSet: clears the layer's selection and adds features whose
    ''' field equals any of the given values.
    ''' </summary>
    Public Function Table_GetQueriedSelSetFromFeatureLayer(ByRef pTargetFL As IFeatureLayer, ByRef vFieldValuesForQuery As Object, ByRef sFieldName As String) As ISelectionSet
        Dim pFeatCls As IFeatureClass
        Dim pQFlt As IQueryFilter
        Dim pFeatCursor As IFeatureCursor
        Dim pFeatSel As IFeatureSelection
        Dim pRow As IRow
        Dim ub As Short

        pQFlt = New QueryFilter
        pFeatCursor = pTargetFL.Search(Nothing, False)
        pFeatCls = pTargetFL.FeatureClass
        pFeatSel = pTargetFL
        pFeatSel.Clear()

        Dim pQrySet As ISelectionSet
        pQrySet = pFeatSel.SelectionSet

        ub = UBound(vFieldValuesForQuery) - LBound(vFieldValuesForQuery)
        For i = 0 To ub
            pQFlt.WhereClause = sFieldName & "=" & Str(vFieldValuesForQuery(i))
            pFeatCursor = pFeatCls.Search(pQFlt, False)

            pRow = pFeatCursor.NextFeature
            Do Until pRow Is Nothing
                pQrySet.Add(pRow.Value(0)) '(0)<==>OID. The current row in the cursor is added to the selection set.
                pRow = pFeatCursor.NextFeature
            Loop
        Next i

        Table_GetQueriedSelSetFromFeatureLayer = pQrySet
        pQrySet.Refresh()

    End Function

    Public Function Table_GetFieldValues(ByRef pFL As IFeatureLayer, ByRef pQFlt As IQueryFilter, ByRef sKeyFieldName As String) As Object
        'THIS FUNCTION IS FOR ATTRITUBE TABLE!!
        '***must use search(), not update(),
        ' because update() makes access conflict during the process
        '***NO rows in the selset: returns nothing
        'Vals from the specified field of the SELECTED ROWS in an attribute table
        Dim pFC As IFeatureClass, pSelSet As ISelectionSet
        Dim pFCur As IFeatureCursor, pFeat As IFeature, pFSel As IFeatureSelection
        Dim vArray As Object
        Dim i As Integer, m As Integer, n As Short, iKeyFldIdx As Integer

        pFSel = pFL
        ' The layer's selection is replaced by the rows matching pQFlt; the selection count sizes
        ' the array.
        pFSel.SelectFeatures(pQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
        pSelSet = pFSel.SelectionSet

        n = pSelSet.Count - 1

        ' Values come from a separate search with the same filter. If it returns fewer rows than
        ' the selection count, the trailing array slots stay empty.
        pFCur = pFL.Search(pQFlt, False)    ' //Use Search(), not Update()
        pFeat = pFCur.NextFeature

        ' When nothing matches, the function returns Nothing.
        If n = -1 Then
        Else
            ReDim vArray(n)
            i = 0
            For m = 0 To n
                If Not pFeat Is Nothing Then
                    iKeyFldIdx = pFeat.Fields.FindField(sKeyFieldName)
                    vArray(i) = pFeat.Value(iKeyFldIdx)
                    i = i + 1
                End If
                pFeat = pFCur.NextFeature
            Next m

            If n = -1 Then
            Else
                Table_GetFieldValues = vArray
            End If

            pFCur = Nothing
            pSelSet = Nothing
            pFSel = Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads one field into an array indexed by cursor position from 0. With bSelected False every
    ''' row is read and the array is sized from the row count; with True only the selection is read.
    ''' </summary>
    Public Function Table_ReadFieldData(ByRef pFL As IFeatureLayer, ByRef sFieldName As String, ByRef bSelected As Boolean) As Object
        Dim pFC As IFeatureClass, pFCur As IFeatureCursor, pFSel As IFeatureSelection
        Dim pFeat As IRow, pTab As ITable, pSelSet As ISelectionSet
        Dim ifld As Integer, irow As Integer, isize As Integer, vArray As Object

        pFC = pFL.FeatureClass
        ''OID is for the index of the array here
        If bSelected = False Then
            pFCur = pFC.Search(Nothing, False)
            pFeat = pFCur.NextFeature
            pTab = pFC
            isize = pTab.RowCount(Nothing) - 1
            ReDim vArray(isize)
            ' The field index is taken from the first row, so at least one row must exist.
            ifld = pFeat.Fields.FindField(sFieldName)
            For irow = 0 To isize
                vArray(irow) = pFeat.Value(ifld)
                pFeat = pFCur.NextFeature
            Next irow
        Else
            pFSel = pFL
            pSelSet = pFSel.SelectionSet
            pSelSet.Search(Nothing, False, pFCur)
            pFeat = pFCur.NextFeature
            isize = pSelSet.Count - 1
            ReDim vArray(isize)
            ifld = pFeat.Fields.FindField(sFieldName)
            For irow = 0 To isize
                vArray(irow) = pFeat.Value(ifld)
                pFeat = pFCur.NextFeature
            Next irow
        End If
        Table_ReadFieldData = vArray
    End Function

    'goes with hmFChangeField
    Public Sub Table_EditFieldProp(ByRef pFC As IFeatureClass, ByRef sFieldName As String, ByRef isEditable As Boolean, ByRef isNullable As Boolean, ByRef FieldType As esriFieldType, ByRef iLength As Short, Optional ByRef sNewFieldName As String = "", Optional ByRef iScale As Short = 0, Optional ByRef iPrecision As Short = 0)
        Dim pFields As IFields, i As Integer, pTab As ITable, pFCur As IFeatureCursor
        Dim pFldEdit As IFieldEdit, bCountSet As Boolean, bCancel As Boolean

        '*****MUST use these three lines! Just "pFC.Field(sindex).Editable" gives you an error.*****
        pTab = pFC
        pFCur = pFC.Update(Nothing, False)
        pFields = pFC.Fields    '//getting the editable one from fields
        pFldEdit = pFields.Field(pFields.FindField(sFieldName))

        With pFldEdit
            ' An empty new name keeps the current field name.
            If Len(sNewFieldName) > 0 Then .Name = sNewFieldName
            .Editable = isEditable
            .IsNullable = isNullable
            .Length = iLength
            .Type = FieldType
            ' A precision or scale of 0 leaves the current value unchanged.
            If iPrecision > 0 Then .Precision = iPrecision
            If iScale > 0 Then .Scale = iScale
        End With

    End Sub

    'COMMENT: SWAT currently uses this with Double FieldLength
    Public Sub Table_DeleteField(ByRef pFeatureCls As IFeatureClass, ByRef sFieldName As String, ByRef isN As Boolean, ByRef FieldType As esriFieldType, ByRef FieldLength As Double, ByRef FieldPrecision As Short, ByRef FieldScale As Short)
        ' Any error shows a message and ends the sub, so callers never receive an exception.
        On Error GoTo eh
        ' Purpose: To delete filed of feature table, e.g.
        'Call myFreqGrid.DeleteField(pFeatureCls, "PP", False, esriFieldType.esriFieldTypeDouble, 8, 15, 7)
        'AddField classes has to use esriFieldTypeDouble.  esriFieldTypeSingle result in an error
        'FieldType, FieldLength, FieldPrecision, FieldScale are ByVal

        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pTable As ITable

        pFieldEdit = New Field
        With pFieldEdit
            .Name = sFieldName
            .IsNullable = isN
            .Type = FieldType
            ' FieldLength is a Double and is converted implicitly to the integer length; 8.0
            ' becomes 8.
            .Length = FieldLength
            If FieldPrecision > 0 Then .Precision = FieldPrecision
            If FieldScale > 0 Then .Scale = FieldScale
        End With
        pField = pFeatureCls.Fields.Field(pFeatureCls.Fields.FindField(sFieldName))
        pFeatureCls.DeleteField(pField)

        Exit Sub
eh:
        MsgBox("dbmUtil.AddField: " & Err.Description)
    End Sub

    '*******************************************************
    Public Sub setting(ByRef pFL As IFeatureLayer, ByRef pQFlt As IQueryFilter, _
                       ByRef pFC As IFeatureClass, ByRef pFCur As IFeatureCursor, _
                       ByRef pTab As ITable)
        ' All three results are returned through ByRef parameters: the class, a cursor over pQFlt,
        ' and the class viewed as a table.
        pFC = pFL.FeatureClass
        pFCur = pFC.Search(pQFlt, False)
        pTab = pFC
    End Sub

    ''*******************************************************
    Public Sub Table_setValue(ByRef pFC As IFeatureClass, ByRef pQFlt As IQueryFilter, _
                              ByRef sFieldName As String, ByRef vValue As Object)

        Dim pFeat As IFeature, pFCur As IFeatureCursor
        ' Every feature matching pQFlt gets the same value, and each one is stored separately.
        pFCur = pFC.Search(pQFlt, False)
        pFeat = pFCur.NextFeature
        While Not pFeat Is Nothing
            pFeat.Value(pFeat.Fields.FindField(sFieldName)) = vValue
            pFeat.Store()
            pFeat = pFCur.NextFeature
        End While
    End Sub

    Public Sub Table_AddField(ByRef pFeatureCls As IFeatureClass, ByRef sFieldName As String, ByRef isN As Boolean, ByRef FieldType As esriFieldType, ByRef FieldLength As Short, Optional ByRef FieldPrecision As Short = 0, Optional ByRef FieldScale As Short = 0)
        'Purpose: To add new field at an featureclass
        '   - If the field with the input name already exits, just exist this function. ( ex: no overwrite)
        '   - FieldType, FieldLength, FieldPrecision, FieldScale are ByVal

        On Error GoTo eh

        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim idx As Integer

        pFieldEdit = New Field
        With pFieldEdit
            .Name = sFieldName
            .IsNullable = isN
            .Type = FieldType
            .Length = FieldLength
            ' A precision or scale of 0 leaves the field's default in place.
            If FieldPrecision > 0 Then .Precision = FieldPrecision
            If FieldScale > 0 Then .Scale = FieldScale
        End With
        pField = pFieldEdit    'Cast from the editable one(Field Edit) to IField
        ' FindField returns -1 for a missing name; an existing field is left unchanged.
        idx = pFeatureCls.Fields.FindField(sFieldName)

        If idx = -1 Then  'if index ===-1 then the field with input name does not exist
            pFeatureCls.AddField(pField)
        End If
        Exit Sub
eh:
        MsgBox("hmUtil.AddField: " & Err.Description)
    End Sub

    Public Sub Table_AddFieldToTable(ByRef pLayer As ILayer, ByRef sFieldName As String, ByRef isN As Boolean, ByRef FieldType As esriFieldType, ByRef FieldLength As Short, Optional ByRef FieldPrecision As Short = 0, Optional ByRef FieldScale As Short = 0)
        'Purpose: To add new field to a layer either be rastor layer of feature layer.
        '   - If the field with the input name already exits, just exist this function. ( ex: no overwrite)
        '   - FieldType, FieldLength, FieldPrecision, FieldScale are ByVal

        On Error GoTo eh

        Dim pFeature As IFeature
        Dim pFeatCursor As IFeatureCursor
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit

        pFieldEdit = New Field
        With pFieldEdit
            .Name = sFieldName
            .IsNullable = isN
            .Type = FieldType
            .Length = FieldLength
            If FieldPrecision > 0 Then .Precision = FieldPrecision
            If FieldScale > 0 Then .Scale = FieldScale
        End With
        pField = pFieldEdit    'Cast from the editable one(Field Edit) to IField

        Dim pFLayer As IFeatureLayer, pRLayer As IRasterLayer, pTable As ITable
        If TypeOf pLayer Is IFeatureLayer Then
            pFLayer = pLayer
            pFeatCursor = pFLayer.Search(Nothing, False)
            pFeature = pFeatCursor.NextFeature
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeatCursor)
            ' The existence check reads the fields of the feature class. Raster layers get no such
            ' check.
            If (pFLayer.FeatureClass.Fields.FindField(sFieldName) <> -1) Then
                MsgBox(sFieldName & " table arleady exists")
                Exit Sub
            End If

            pFLayer = pLayer
            ' The feature layer is used through its ITable interface, and a raster layer through
            ' its band's attribute table, so that the same AddField call serves both layer kinds.
            pTable = pFLayer
            pTable.AddField(pField)
        ElseIf TypeOf pLayer Is IRasterLayer Then
            pRLayer = pLayer
            pTable = CType(pRLayer.Raster, ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection).Item(0).AttributeTable
            pTable.AddField(pField)
        Else
            Exit Sub
        End If

        Exit Sub
eh:
        MsgBox("AddFieldToTable: " & Err.Description)
    End Sub

    ''' <summary>
    ''' The collection holds only an OID field followed by a Shape field; the shape type, M, Z and
    ''' spatial reference come from the arguments through the geometry definition.
    ''' </summary>
    Public Function Table_CreateBasicFields(ByRef ShapeType As esriGeometryType, ByRef hasM As Boolean, ByRef hasZ As Boolean, ByRef pSpaRef As ISpatialReference) As IFields
        Dim pFlds As IFields
        Dim pFldsEdit As IFieldsEdit
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        '*create the fields collection and get it sorted as needed
        pFlds = New Fields          'create a new fields collection object
        pFldsEdit = pFlds    'cast from the retrieved interface to the editable one (FieldsEdit object) so we can use it
        pField = New Field
        pFieldEdit = pField         'cast so we can use the Field created before

        '*need to add in the shape field, but do it with a geometry def object so we can specify
        '   the shape type and the coordinate system of the data
        Dim pGeoDef As IGeometryDefEdit
        pGeoDef = New GeometryDef
        With pGeoDef
            .GeometryType = ShapeType
            .HasM = hasM
            .HasZ = hasZ
            .SpatialReference = pSpaRef
        End With

        'Set field properties for Point ID
        pFieldEdit = New Field
        With pFieldEdit
            .Name = "OID"
            .Type = esriFieldType.esriFieldTypeOID
        End With
        'Add to the collection
        pFldsEdit.AddField(pFieldEdit)

        'Give field properties  to the Shape field
        pFieldEdit = New Field
        With pFieldEdit
            .Name = "Shape"
            .IsNullable = True
            .Type = esriFieldType.esriFieldTypeGeometry
            .GeometryDef = pGeoDef
        End With
        'Add to the collection
        pFldsEdit.AddField(pFieldEdit)

        'Return now
        Table_CreateBasicFields = pFldsEdit
    End Function

    '' Function: "CreateTable" is to create a basic dbf file/standalone table. -------------------------------------------------------
    Public Function Table_CreateTable(ByRef pApp As IApplication, ByRef pInTab As ITable, _
                                      ByRef pInCur As ICursor, ByRef sOutPath As String, ByRef sOutName As String, _
                                      ByRef bShowTOC As Boolean, Optional ByRef bOverwrite As Boolean = True) As ITable
        ' In ----> pApp <=================>  Your Application
        ' In ----> pInTab <================>  Your input tbl.  ex: From a feature class, pTab = pFC(dim pTab as ITable)
        ' In ----> pInCur <================>  Your input cur, ex: qrytable (dim pCur as IQueruTable)
        ' In ----> sOutPath <==============>  Your output path
        ' In ----> sOutName <==============>  Your output name
        ' In ----> bShowTOC <==============>  yes/no to show at the TOC
        ' In ----> bOverwrite <============>  yes(true)/no to overwrite
        On Error GoTo err

        ' Direction: If you find the error "The other table is being used", delete the source table out from a the App if you use it as an input

        Dim pMxDoc As IMxDocument, pMap As IMap, pDs As IDataset, pName As IDatasetName
        ' pApp.Document must be a map document, since it is cast to IMxDocument.
        pMxDoc = pApp.Document   'Cast from  Application ole object to MxDocument
        pMap = pMxDoc.FocusMap
        pDs = pInTab
        pName = pDs.FullName   'This is for input tbl


        Dim idx As Short, ic As Integer, i As Integer, ibgn As Integer, iend As Integer
        Dim pqf As IQueryFilter, fname, tname As String
        Dim pDSEnum As IEnumDataset, pFeatureClass As IFeatureClass, pFeature As IFeature
        Dim pFields As IFields, qrypFields As IFields, pNewFields As IFields
        Dim pObjClass As IObjectClass, pTable As ITable, pFeatCursor As IFeatureCursor, pCursor As ICursor
        Dim pRowBuff As IRowBuffer, pTimeFields As IFields, pRow As IRow, pFieldEdit As IFieldEdit, pField As IField
        Dim pFeatClass As IFeatureClass, pFeatureWorkspace As IFeatureWorkspace
        Dim pStandaloneTable As IStandaloneTable, pName2 As IName, pTable2 As ITable, pOutName As IDatasetName, pStandaloneTableCollection As IStandaloneTableCollection
        Dim pWSF As IWorkspaceFactory, pWS As IWorkspace, pDataset As IDataset, pWsName As IWorkspaceName, pTableName As ITableName

        qrypFields = pInTab.Fields    'Fields of the input table

        '' Form a Shapefile workspace on the fly ----------------------------------------------------------------------------------------
        pWSF = New ShapefileWorkspaceFactory
        ' The output folder is opened as a shapefile workspace, so the new standalone table is
        ' written there as a dBASE file.
        pWS = pWSF.OpenFromFile(sOutPath, 0) 'Return IWorkspace
        pFeatureWorkspace = pWS      'This is for input path.  Cast to get IFeatureWorkspace
        pDataset = pWS    'Cast to get Dataset
        pWsName = pDataset.FullName  'Get full name

        pTableName = New TableName    '  This is for Output name (general info)
        pTableName.Name = sOutName
        pTableName.WorkspaceName = pWsName

        Dim pEnumDS As IEnumDataset
        pEnumDS = pWS.Datasets(esriDatasetType.esriDTTable)

        ' Only the first table with the output name is handled. With bOverwrite it is deleted;
        ' otherwise a different name from WS_GetUniqueFileName is used from here on.
        pDataset = pEnumDS.Next      'get first dataset at the workspace
        While Not pDataset Is Nothing
            If pDataset.Name = pTableName.Name Then
                If bOverwrite = True Then
                    pDataset.Delete()
                Else
                    pTableName.Name = WS_GetUniqueFileName(sOutPath, sOutName, "")
                End If
                Exit While
            End If
            pDataset = pEnumDS.Next
        End While

        ' The new table takes its schema from the input table's fields.
        pFeatureWorkspace.CreateTable(pTableName.Name, qrypFields, Nothing, Nothing, "")  'This step is required
        pStandaloneTable = New StandaloneTable
        pStandaloneTable.Table = pFeatureWorkspace.OpenTable(pTableName.Name)      '' Create a Output table here

        '' Handling the Input and Output tables together just like ESRI's way -----------------------------------------------------------
        pTable = pStandaloneTable.Table    'Output table
        pFields = pTable.Fields     'Retrieve its fields
        pCursor = pTable.Insert(True)  'Create an insert cursor for insert rows
        pRowBuff = pTable.CreateRowBuffer     'Initialize a new row buffer. in Oputput pTable

        ' The loop count comes from the row count of pInTab, but rows are read from pInCur. Cursor
        ' rows beyond that count are never read, and a cursor that ends early just leaves the
        ' remaining passes empty.
        For i = 0 To pInTab.RowCount(Nothing) - 1     '  How many records input one has
            pRow = pInCur.NextRow
            If Not pRow Is Nothing Then
                ' Field 0 is skipped and the copy starts at index 1. The same index is used on
                ' input and output fields, so both must list their fields in the same order; this
                ' holds because the output table was created from the input table's fields.
                idx = 1
                Do While idx <> pFields.FieldCount     '  How many fields at each row
                    If Not IsNothing(pRow.Value(idx)) Then
                        ' Only fields marked editable in the input table are copied; the insert
                        ' cursor fills the others itself.
                        If qrypFields.Field(idx).Editable = True Then
                            pRowBuff.Value(idx) = pRow.Value(idx)
                        End If
                    End If
                    idx = idx + 1
                Loop
                ' The same row buffer is reused for every row, so a field skipped for one row
                ' keeps the value written for the previous row.
                pCursor.InsertRow(pRowBuff)    'One row 's all field values are set thru this;   pRowBuff.Value(idx) = pRow.Value(idx)
            End If
        Next
        pCursor.Flush()
        If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        pCursor = Nothing

        If bShowTOC = True Then     'Without this the output standalone table is not visible in TOC

            ' The table is reopened by name and wrapped in a new StandaloneTable before it is
            ' added to the focus map.
            pName2 = pTableName
            pTable2 = pName2.Open
            pStandaloneTable = New StandaloneTable
            pStandaloneTable.Table = pTable2
            pStandaloneTableCollection = pMap
            pStandaloneTableCollection.AddStandaloneTable(pStandaloneTable)

            pMxDoc.UpdateContents()
        End If
        Return pFeatureWorkspace.OpenTable(pTableName.Name)
' Any error shows a message and the function returns Nothing.
err:
        MsgBox(Err.Description, MsgBoxStyle.Information, "CreateTable")
        Exit Function
    End Function

    Public Function CreateQueryFilter(ByRef sSubFields As String) As IQueryFilter
        'Purpose: Creates a query filter with fields
        'ex: pQFlt = hmUtil ::: CreateQueryFilter("YY, PERIOD")

        Dim pQFlt As IQueryFilter
        pQFlt = New QueryFilter
        With pQFlt
            ' Only SubFields is set. The comma-separated list limits which fields a cursor built
            ' with this filter fetches.
            .SubFields = sSubFields
        End With
        CreateQueryFilter = pQFlt
    End Function

End Module
End Namespace
