' Reads, writes and reshapes attribute data on ArcGIS feature classes and tables. The routines
' read one field from a feature layer into a zero-based Object array, write a single value to
' every matching feature, add, edit and delete fields, build field collections, create dBASE
' tables through the shapefile workspace factory, and copy rows into a new table that can be added
' to the map's table list. Each routine stands alone: it takes a layer, class or table and either
' returns a result or changes the schema in place. Table_DeleteField2 and Table_AddField take an
' exclusive schema lock and return it to shared on both the normal and the error path. Several
' routines drop their cursors and then force a garbage collection.
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.SystemUI
Imports System.Data
Imports OleDb
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility


Partial Module mAGUtil
    ''' <summary>
    ''' Returns the values of sKeyFieldName for features matching pQFlt as a zero-based Object
    ''' array, or Nothing when nothing matches. The selection set only gives the count. The values
    ''' come from a separate Search cursor that uses the same filter. Calling it replaces the
    ''' layer's current selection with the matching features.
    ''' </summary>
    Public Function Table_GetFieldValues(ByRef pFL As IFeatureLayer, _
                                    ByRef pQFlt As IQueryFilter, _
                                    ByRef sKeyFieldName As String) As Object
        Dim i As Integer
        Dim j As Integer
        Dim iIdx As Integer
        Dim iCount As Integer
        Dim oOut As Object

        Dim pFSel As IFeatureSelection
        Dim pSelSet As ISelectionSet
        Dim pFCur As IFeatureCursor
        Dim pFeat As IFeature

        pFSel = pFL
        ' esriSelectionResultNew discards any earlier selection on the layer, so the count below
        ' is exactly the number of matches: 5 matches give iCount = 4.
        pFSel.SelectFeatures(pQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
        pSelSet = pFSel.SelectionSet
        iCount = pSelSet.Count - 1

        ' The second pass with the same filter supplies the features in cursor order, while the
        ' array size stays fixed by the selection count.
        pFCur = pFL.Search(pQFlt, False)
        pFeat = pFCur.NextFeature

        ' iCount is -1 only for an empty selection, so no array is built in that case.
        If iCount = -1 Then
            Table_GetFieldValues = Nothing
        Else
            ReDim oOut(iCount)

            iIdx = 0
            ' A slot is filled only while the cursor still yields a feature, so if the cursor ends
            ' early the trailing slots stay Nothing.
            For j = 0 To iCount
                If Not pFeat Is Nothing Then
                    ' The index is looked up for each feature, but every feature from one cursor
                    ' shares the same field layout.
                    i = pFeat.Fields.FindField(sKeyFieldName)
                    oOut(iIdx) = pFeat.Value(i)
                    iIdx = iIdx + 1
                End If
                pFeat = pFCur.NextFeature()
            Next j

            If iCount = -1 Then
                Table_GetFieldValues = Nothing
            Else
                Table_GetFieldValues = oOut
            End If
            pFCur = Nothing
            pSelSet = Nothing
            pFSel = Nothing

            GC.Collect()
        End If
    End Function

    ''' <summary>
    ''' Reads sFieldName from every feature of the layer's class, or only from the layer's current
    ''' selection, into a zero-based Object array sized by the row or selection count. The field
    ''' index is taken from the first feature and reused for all rows, so the source must yield at
    ''' least one feature.
    ''' </summary>
    Public Function Table_ReadFieldData(ByRef pFL As IFeatureLayer, _
                            ByRef sFieldName As String, _
                            ByRef bSelected As Boolean) As Object
        Dim j As Integer
        Dim i As Integer
        Dim iFIdx As Integer
        Dim icount As Integer
        Dim dsk1_fn() As String
        Dim ds As Object

        Dim pFC As IFeatureClass
        Dim pFCur As IFeatureCursor
        Dim pFeat As IFeature
        Dim pT As ITable

        pFC = pFL.FeatureClass

        ' With bSelected False the search runs on the feature class itself with no filter, not on
        ' the layer.
        If bSelected = False Then
            ' layer self
            pFCur = pFC.Search(Nothing, False)
            pFeat = pFCur.NextFeature
            pT = pFC
            ' RowCount(Nothing) counts every row, so a class of 10 features gives slots 0 to 9.
            icount = pT.RowCount(Nothing) - 1
            ReDim ds(icount)
            iFIdx = pFeat.Fields.FindField(sFieldName)
            For j = 0 To icount
                ds(j) = pFeat.Value(iFIdx)
                pFeat = pFCur.NextFeature
            Next j

        Else
            ' only selected features
            Dim pFSel As IFeatureSelection
            Dim pSelSet As ISelectionSet
            pFSel = pFL
            pSelSet = pFSel.SelectionSet
            ' ISelectionSet.Search hands back its cursor through the pFCur argument rather than as
            ' a return value.
            pSelSet.Search(Nothing, False, pFCur)
            pFeat = pFCur.NextFeature()
            ' The size follows the selection count: 3 selected features give slots 0 to 2.
            icount = pSelSet.Count - 1

            ReDim ds(icount)
            iFIdx = pFeat.Fields.FindField(sFieldName)
            For j = 0 To icount
                ds(j) = pFeat.Value(iFIdx)
                pFeat = pFCur.NextFeature
            Next j

        End If
        Table_ReadFieldData = ds

        pFCur = Nothing
        GC.Collect()


    End Function

    ''' <summary>
    ''' Looks up an existing field by name in the class's Fields collection and sets its name,
    ''' editability, nullability, length and type through IFieldEdit. Precision and scale change
    ''' only when they are greater than 0, so the defaults of 0 leave them as they are.
    ''' </summary>
    Public Sub Table_EditFieldProp(ByRef pFC As IFeatureClass, _
                               ByRef sFieldName As String, _
                               ByRef isEditable As Boolean, _
                               ByRef isNullable As Boolean, _
                               ByRef FieldType As esriFieldType, _
                               ByRef iLength As Short, _
                               Optional ByRef sNewFieldName As String = "", _
                               Optional ByRef iScale As Short = 0, _
                               Optional ByRef iPrecision As Short = 0)
        Dim Fld As IField
        Dim FldEdit As IFieldEdit
        Dim CurL_Tb As ITable = pFC
        Dim pFCur As IFeatureCursor = pFC.Update(Nothing, False)
        Dim pFiledEditHelper As IFieldsEdit
        Dim pfs As IFields = pFC.Fields

        Fld = pfs.Field(pfs.FindField(sFieldName))

        FldEdit = Fld

        ' An empty sNewFieldName keeps the field's current name.
        If Len(sNewFieldName) > 0 Then FldEdit.Name = sNewFieldName
        FldEdit.Editable = isEditable
        FldEdit.IsNullable = isNullable
        FldEdit.Length = iLength
        FldEdit.Type = FieldType

        If iPrecision > 0 Then FldEdit.Precision = iPrecision
        If iScale > 0 Then FldEdit.Scale = iScale
        If Marshal.IsComObject(pFCur) Then Marshal.ReleaseComObject(pFCur)


        FldEdit = Nothing
    End Sub

	''' <summary>
	''' Deletes the named field from the feature class without taking a schema lock. An unknown name
	''' shows a warning and returns. Any error is shown in a message box instead of being raised to
	''' the caller.
	''' </summary>
	Public Sub Table_DeleteField(ByRef pFeatureCls As IFeatureClass, ByRef FieldName As String)
		On Error GoTo errHandler

		Dim pFields As IFields
		Dim fldIdx As Integer
		Dim pField As IField
		pFields = pFeatureCls.Fields
		fldIdx = pFields.FindField(FieldName)
		' FindField gives -1 when no field has that name.
		If fldIdx = -1 Then
			MsgBox("There is no field of which the name is " & FieldName, MsgBoxStyle.Exclamation, "ArcSWAT")
			Return
		End If
		pField = pFields.Field(fldIdx)
		Dim pFieldsE As IFieldsEdit
		pFieldsE = pFields
		pFeatureCls.DeleteField(pField)
		Exit Sub

errHandler:
		MsgBox("dbmAGUtil.AddField: " & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
	End Sub

	''' <summary>
	''' Does the same deletion as Table_DeleteField, but through IClass and under an exclusive
	''' schema lock. The lock goes back to shared on all three exits: unknown name, success and
	''' error.
	''' </summary>
	Public Sub Table_DeleteField2(ByRef pFeatureCls As IFeatureClass, ByRef FieldName As String)
		On Error GoTo errHandler

		Dim pFields As IFields
		Dim fldIdx As Integer
		Dim pField As IField
		Dim pSchemaLock As ISchemaLock
		Dim pClass As IClass
		pSchemaLock = pFeatureCls
		' Raising the lock to exclusive raises an error when other schema locks are held, and that
		' error jumps to errHandler.
		pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
		pFields = pFeatureCls.Fields
		fldIdx = pFields.FindField(FieldName)
		If fldIdx = -1 Then
			MsgBox("There is no field of which the name is " & FieldName, MsgBoxStyle.Exclamation, "ArcSWAT")
			' The lock is lowered before this early return too, so a missing field does not leave
			' the class exclusively locked.
			pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
			Return
		End If
		pField = pFields.Field(fldIdx)

		pClass = pFeatureCls
		pClass.DeleteField(pField)
		pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
		Exit Sub

errHandler:
		MsgBox("dbmAGUtil.AddField: " & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
		' pSchemaLock is Nothing only if the error came before the cast, and in that case there is
		' no lock to restore.
		If Not pSchemaLock Is Nothing Then pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
	End Sub

	''' <summary>
	''' Fills its ByRef arguments with the layer's feature class, a non-recycling search cursor over
	''' pQFlt, and the same class viewed as ITable. The caller receives the cursor unread.
	''' </summary>
	Public Sub setting(ByRef pFL As IFeatureLayer, _
                        ByRef pQFlt As IQueryFilter, _
                        ByRef pFC As IFeatureClass, _
                        ByRef pFCur As IFeatureCursor, _
                        ByRef pTab As ITable)

        pFC = pFL.FeatureClass
        pFCur = pFC.Search(pQFlt, False)
        pTab = pFC
    End Sub

    ''' <summary>
    ''' Writes one value, rowArray, into sFieldName on each feature matching pQFlt. The whole
    ''' argument is assigned to every feature and is not indexed per row.
    ''' </summary>
    Public Sub Table_setValue(ByRef pFC As IFeatureClass, _
                          ByRef pQFlt As IQueryFilter, _
                          ByRef sFieldName As String, _
                          ByRef rowArray As Object)
        Dim pFeature As IFeature
        Dim pfcur As IFeatureCursor

        ' Recycling is off, so each NextFeature returns a separate feature object that can be
        ' changed and stored.
        pfcur = pFC.Search(pQFlt, False)

        pFeature = pfcur.NextFeature
        While Not pFeature Is Nothing
            pFeature.Value(pFeature.Fields.FindField(sFieldName)) = rowArray
            ' Store writes each change back to the class one feature at a time.
            pFeature.Store()
            pFeature = pfcur.NextFeature
        End While

        pfcur = Nothing

        GC.Collect()
    End Sub

	''' <summary>
	''' Builds a field from the given properties and adds it to the class under an exclusive schema
	''' lock. Precision and scale are set only when positive. Errors are shown in a message box, and
	''' the lock is returned to shared on both paths.
	''' </summary>
	Public Sub Table_AddField(ByRef pFeatureCls As IFeatureClass, _
							ByRef sFieldName As String, _
							ByRef isN As Boolean, _
							ByRef FieldType As esriFieldType, _
							ByRef FieldLength As Short, _
							Optional ByRef FieldPrecision As Short = 0, _
							Optional ByRef FieldScale As Short = 0)
		On Error GoTo errHandler

		Dim pSLock As ISchemaLock

		Dim idx As Integer
		Dim pField As IField
		Dim pFieldEdit As IFieldEdit
		pSLock = pFeatureCls
		pSLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)

		pFieldEdit = New FieldClass
		With pFieldEdit
			.Name = sFieldName
			.IsNullable = isN
			.Type = FieldType
			.Length = FieldLength
			If FieldPrecision > 0 Then .Precision = FieldPrecision
			If FieldScale > 0 Then .Scale = FieldScale
		End With

		pField = pFieldEdit
		idx = pFeatureCls.Fields.FindField(sFieldName)
		' If a field with this name already exists, nothing is added, no error is raised, and the
		' existing field keeps its properties.
		If idx = -1 Then
			pFeatureCls.AddField(pField)
		End If

		pSLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)

		Exit Sub

errHandler:
		MsgBox("hmAGUtil.AddField: " & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
		If Not pSLock Is Nothing Then pSLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
	End Sub

	''' <summary>
	''' Adds a new field either to a feature layer's table or to the attribute table of a raster
	''' layer's first band. Any other layer type is left alone. For feature layers an existing field
	''' name is reported and nothing is added, but the raster branch does not check names.
	''' </summary>
	Public Sub Table_AddFieldToTable(ByRef pLayer As ILayer, _
                             ByRef sFieldName As String, _
                             ByRef isN As Boolean, _
                             ByRef FieldType As esriFieldType, _
                             ByRef FieldLength As Short, _
                             Optional ByRef FieldPrecision As Short = 0, _
                             Optional ByRef FieldScale As Short = 0)
		On Error GoTo errHandler

		Dim pFeat As IFeature
		Dim pFeatCur As IFeatureCursor
		Dim pField As IField

		Dim pFieldEdit As IFieldEdit
		pFieldEdit = New FieldClass

		Dim pFL As IFeatureLayer
		Dim pRstL As IRasterLayer

		' property set on field
		With pFieldEdit
			.Name = sFieldName
			.IsNullable = isN
			.Type = FieldType
			.Length = FieldLength
			If FieldPrecision > 0 Then .Precision = FieldPrecision
			If FieldScale > 0 Then .Scale = FieldScale
		End With
		pField = pFieldEdit

		If TypeOf (pLayer) Is IFeatureLayer Then
			pFL = pLayer
			pFeatCur = pFL.Search(Nothing, False)
			pFeat = pFeatCur.NextFeature
			' The check reads the feature class's fields, so an empty layer is checked too.
			If pFL.FeatureClass.Fields.FindField(sFieldName) <> -1 Then
				MsgBox(sFieldName & " table arleady exists", vbExclamation, "ArcSWAT")
				Exit Sub
			End If

			pFL = pLayer
			' The layer itself is cast to ITable, so the field is added through the layer's table
			' interface.
			Dim pTab As ITable = pFL

			pTab.AddField(pField)
		ElseIf TypeOf pLayer Is IRasterLayer Then
			pRstL = pLayer
			' Only the attribute table of band 0 receives the field.
			Dim pTable As ITable = CType(pRstL.Raster, IRasterBandCollection).Item(0).AttributeTable
			pTable.AddField(pField)
		Else
			Exit Sub
		End If

		pFeatCur = Nothing

		GC.Collect()

		Exit Sub

errHandler:
		MsgBox("AddFieldToTable: " & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
	End Sub

	''' <summary>
	''' Returns a new Fields collection with an OID field named "OID" and a nullable geometry field
	''' named "Shape". The geometry definition carries the given shape type, M and Z flags, and
	''' spatial reference.
	''' </summary>
	Public Function Table_CreateBasicFields(ByRef ShapeType As esriGeometryType, _
										ByRef hasM As Boolean, _
										ByRef hasZ As Boolean, _
										ByRef pSpaRef As ISpatialReference) As IFields
		Dim pFields As IFields
		Dim pFieldsEdit As IFieldsEdit
		pFields = New Fields
		pFieldsEdit = pFields


		' ADD OID
		Dim pField As IField
		Dim pFieldEdit As IFieldEdit
		pField = New Field
		pFieldEdit = pField


		' ADD SHAPE
		Dim pGeoDefEdit As IGeometryDefEdit
		pGeoDefEdit = New GeometryDef
		With pGeoDefEdit
			.GeometryType = ShapeType
			.HasM = hasM
			.HasZ = hasZ
			.SpatialReference = pSpaRef
		End With

		' OID is added first, so it sits at index 0 and Shape at index 1.
		pFieldEdit = New Field
		With pFieldEdit
			.Name = "OID"
			.Type = esriFieldType.esriFieldTypeOID
		End With
		pFieldsEdit.AddField(pFieldEdit)

		pFieldEdit = New Field
		With pFieldEdit
			.Name = "Shape"
			.IsNullable = True
			.Type = esriFieldType.esriFieldTypeGeometry
			.GeometryDef = pGeoDefEdit
		End With
		pFieldsEdit.AddField(pFieldEdit)


		Return pFields
	End Function

    ''' <summary>
    ''' Creates a dBASE table named strName in strFolder through the shapefile workspace factory,
    ''' first deleting any .dbf of the same name. When pFields is omitted, a single field is built
    ''' from the other arguments; when pFields is given, those arguments are ignored. Returns
    ''' Nothing if the folder is missing or any step fails.
    ''' </summary>
    Public Function Table_createDBF(ByRef strName As String, _
                                        ByRef strFolder As String, _
                                        ByRef sFieldName As String, _
                                        ByRef isN As Boolean, _
                                        ByRef FieldType As esriFieldType, _
                                        ByRef FieldLength As Short, _
                                        Optional ByRef FieldPrecision As Short = 0, _
                                        Optional ByRef FieldScale As Short = 0, _
                                        Optional ByRef pFields As IFields = Nothing) As ITable
        On Error GoTo errHandler

        Dim pFSO As Scripting.FileSystemObject
        pFSO = New Scripting.FileSystemObject

        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pFieldsEdit As IFieldsEdit
        Dim pFWS As IFeatureWorkspace
        Dim pWSF As IWorkspaceFactory

        pWSF = New ShapefileWorkspaceFactory

        pFSO = CreateObject("Scripting.FileSystemObject")
        If Not pFSO.FolderExists(strFolder) Then
            MsgBox("Folder does not exist: " & vbCr & strFolder, MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Function
        End If

        Dim strPath As String
        ' For folder "data" and name "sub" the path is data\sub.dbf, the file that CreateTable
        ' below will write.
        strPath = strFolder & "\" & strName & ".dbf"
        If pFSO.FileExists(strPath) Then
            ' The old file is removed so that CreateTable makes a fresh table under the same name.
            pFSO.DeleteFile(strPath)
        End If

        pFWS = pWSF.OpenFromFile(strFolder, 0)

        If pFields Is Nothing Then
            pFields = New ESRI.ArcGIS.Geodatabase.Fields
            pFieldsEdit = pFields
            ' FieldCount is set to 1 before Field(0) is assigned, because IFieldsEdit fills slots
            ' by index.
            pFieldsEdit.FieldCount = 1

            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Name = sFieldName
                .IsNullable = isN
                .Type = FieldType
                .Length = FieldLength
                If FieldPrecision > 0 Then .Precision = FieldPrecision
                If FieldScale > 0 Then .Scale = FieldScale
            End With
            pFieldsEdit.Field(0) = pField
        End If

        ' Both class-ID arguments are Nothing and the keyword is empty, so a plain table is
        ' created.
        Return pFWS.CreateTable(strName, pFields, Nothing, Nothing, "")

errHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a standalone IField built from the arguments and attached to no table. A precision
    ''' or scale of 0 leaves that property at its default.
    ''' </summary>
    Public Function Table_createField(ByRef sFieldName As String, _
                                         ByRef isN As Boolean, _
                                         ByRef FieldType As esriFieldType, _
                                         ByRef FieldLength As Short, _
                                         Optional ByRef FieldPrecision As Short = 0, _
                                         Optional ByRef FieldScale As Short = 0) As IField
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        pFieldEdit = New FieldClass
        With pFieldEdit
            .Name = sFieldName
            .IsNullable = isN
            .Type = FieldType
            .Length = FieldLength
            If FieldPrecision > 0 Then .Precision = FieldPrecision
            If FieldScale > 0 Then .Scale = FieldScale
        End With
        pField = pFieldEdit
        Table_createField = pField
    End Function

    ''' <summary>
    ''' Copies rows from pInCur into a new dBASE table named sOutName in sOutPath, using pInTab's
    ''' field list, and can add that table to the focus map as a standalone table. It returns the
    ''' new table opened by name. An existing table with that name is deleted when bOverwrite is
    ''' True; otherwise the name from ws_uniqueFilename is used. pInCur should start at its first
    ''' row and belong to pInTab, since the loop count comes from pInTab.RowCount.
    ''' </summary>
    Public Function Table_CreateTable(ByRef pApp As IApplication, _
                                      ByRef pInTab As ITable, _
                                      ByRef pInCur As ICursor, _
                                      ByRef sOutPath As String, _
                                      ByRef sOutName As String, _
                                      ByRef bShowTOC As Boolean, _
                                      Optional ByRef bOverwrite As Boolean = True) As ITable
        On Error GoTo errHandler

        Dim pDoc As IMxDocument
        Dim pMap As IMap
        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        Dim pDS As IDataset
        pDS = pInTab
        Dim pDSN As IDatasetName
        pDSN = pDS.FullName

        Dim pInFields As IFields
        pInFields = pInTab.Fields

        'Create Empty Table with same fields as source
        Dim pFields As IFields

        Dim pTabFWS As IFeatureWorkspace
        Dim pTab As IStandaloneTable
        Dim pTable As ITable
        Dim pFeaBuf As IRowBuffer
        Dim pFeaCur As ICursor
        Dim pWS As IWorkspace
        Dim pWF As IWorkspaceFactory
        pWF = New ShapefileWorkspaceFactory

        pWS = pWF.OpenFromFile(sOutPath, 0)
        pTabFWS = pWS

        Dim pDSwks As IDataset = pWS
        Dim pWSname As IWorkspaceName = pDSwks.FullName
        Dim pTabName As IDatasetName
        pTabName = New TableName
        pTabName.Name = sOutName
        pTabName.WorkspaceName = pWSname

        Dim pDSE As IEnumDataset
        ' Only table datasets in the output workspace are checked for a name clash.
        pDSE = pWS.Datasets(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTTable)

        Dim pDS2 As IDataset
        pDS2 = pDSE.Next
        Dim i As Integer
        Dim iFId As Short
        Dim pCurRow As IRow
        Dim pNRow As IRowBuffer

        ' The loop stops at the first match, so at most one dataset is deleted or renamed around.
        While Not pDS2 Is Nothing
            If pDS2.Name = pTabName.Name Then
                If bOverwrite = True Then
                    pDS2.Delete()
                Else
                    pTabName.Name = ws_uniqueFilename(sOutPath, sOutName, "")
                End If
                Exit While
            End If
            pDS2 = pDSE.Next
        End While

        ' The input Fields object itself serves as the output schema.
        pTabFWS.CreateTable(pTabName.Name, pInFields, Nothing, Nothing, "")

        pTab = New StandaloneTable
        pTab.Table = pTabFWS.OpenTable(pTabName.Name)

        pTable = pTab.Table
        pFields = pTable.Fields
        ' Insert(True) buffers the inserted rows. Flush below writes the rows still buffered
        ' before the cursor is released.
        pFeaCur = pTable.Insert(True)
        ' One buffer is refilled for every row, so a field not assigned for a row keeps whatever
        ' the buffer last held.
        pNRow = pTable.CreateRowBuffer
        ' The loop runs RowCount times but inserts only when the cursor returns a row. If the
        ' cursor holds fewer rows, the remaining passes do nothing.
        For i = 0 To pInTab.RowCount(Nothing) - 1
            pCurRow = pInCur.NextRow
            If Not pCurRow Is Nothing Then
                ' Copying by index relies on the output keeping pInFields' field order. Field 0
                ' and non-editable source fields are not copied.
                For iFId = 1 To pFields.FieldCount - 1
                    If Not IsNothing(pCurRow.Value(iFId)) Then
                        If pInFields.Field(iFId).Editable Then
                            pNRow.Value(iFId) = pCurRow.Value(iFId)
                        End If
                    End If
                Next iFId
                pFeaCur.InsertRow(pNRow)
            End If
        Next i
        pFeaCur.Flush()
        If Marshal.IsComObject(pFeaCur) Then Marshal.ReleaseComObject(pFeaCur)

        If bShowTOC Then
            ' The table name is opened again to get the table object that is wrapped for the map.
            Dim pName As IName = pTabName
            Dim pAddTable As ITable
            pAddTable = pName.Open

            Dim pStandTabCol As IStandaloneTableCollection
            Dim pStandTab As IStandaloneTable
            pStandTab = New StandaloneTable
            pStandTab.Table = pAddTable

            pStandTabCol = pMap
            pStandTabCol.AddStandaloneTable(pStandTab)

            ' UpdateContents refreshes the table of contents so the added table appears there.
            pDoc.UpdateContents()
        End If

        Return pTabFWS.OpenTable(pTabName.Name)

errHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
        Return Nothing
    End Function

	''' <summary>
	''' Returns a query filter with no WhereClause that fetches only the listed fields, given as a
	''' comma-separated list such as "OID,Shape".
	''' </summary>
	Public Function CreateQueryFilter(ByRef sSubFields As String) As IQueryFilter
		Dim pQF As IQueryFilter
		pQF = New QueryFilter
		With pQF
			.SubFields = sSubFields
		End With
		Return pQF
	End Function

	''' <summary>
	''' Creates nothing new. For a feature layer it returns the feature class, and for a raster
	''' layer it returns the dataset from cvs_rl2rds, each typed as ITable. Any other layer type
	''' gets Nothing.
	''' </summary>
	Public Function Table_CreateTable2(ByRef pLayer As ILayer) As ITable
		Dim pFC As IFeatureClass
		Dim pFL As IFeatureLayer
		Dim pRDs As IRasterDataset
		Dim pRL As IRasterLayer
		If TypeOf pLayer Is IFeatureLayer Then
			pFL = pLayer
			pFC = pFL.FeatureClass
			Table_CreateTable2 = pFC
		ElseIf TypeOf pLayer Is IRasterLayer Then
			pRL = pLayer
			pRDs = cvs_rl2rds(pRL)
			Table_CreateTable2 = pRDs
		Else

		End If

	End Function

    ''' <summary>
    ''' Steps through the selected features of the focus map through IEnumFeature until Next returns
    ''' Nothing. The loop body only advances the enumerator.
    ''' </summary>
    Public Sub sel_LoopThruSelection(ByRef pApp As IApplication)
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim pEnumFeat As IEnumFeature
        pEnumFeat = pMap.FeatureSelection
        Dim pFeature As IFeature
        pFeature = pEnumFeat.Next

        While Not pFeature Is Nothing
            pFeature = pEnumFeat.Next
        End While
    End Sub

    ''' <summary>
    ''' Steps through the same selection as sel_LoopThruSelection, after first switching the
    ''' enumerator to return features with all their fields.
    ''' </summary>
    Public Sub sel_LoopThruSelection2(ByRef pApp As IApplication)
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim pEnumFeat As IEnumFeature
        pEnumFeat = pMap.FeatureSelection
        Dim pEnumFeatSetup As IEnumFeatureSetup
        pEnumFeatSetup = pEnumFeat
        ' AllFields must be set before the first Next so that every returned feature is fetched
        ' with all its fields.
        pEnumFeatSetup.AllFields = True
        Dim pFeature As IFeature
        pFeature = pEnumFeat.Next

        While Not pFeature Is Nothing
            pFeature = pEnumFeat.Next
        End While
    End Sub

End Module
