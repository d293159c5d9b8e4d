Partial Module mUtil
    ''TABLE
    ''=============================================================
    Public Sub Table_AddFieldToTable(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer, ByRef sFieldName As String, ByRef isN As Boolean, _
                                     ByRef FieldType As ESRI.ArcGIS.Geodatabase.esriFieldType, ByRef FieldLength As Short, _
                                     Optional ByRef FieldPrecision As Short = 0, Optional ByRef FieldScale As Short = 0)
        ' Any failure is reported in a message box and the sub returns without raising.
        On Error GoTo ErrHandler
        'Adds field to a table and constructs a field object

        Dim oField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
        With oField
            .Name = sFieldName
            .IsNullable = isN
            .Type = FieldType
            .Length = FieldLength
            ' Precision and scale are set only when positive, so the default 0 keeps the field
            ' type's own defaults.
            If FieldPrecision > 0 Then .Precision = FieldPrecision
            If FieldScale > 0 Then .Scale = FieldScale
        End With

        Dim pField As ESRI.ArcGIS.Geodatabase.IField = oField

        If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then

            Dim ftLayer As ESRI.ArcGIS.Carto.IFeatureLayer = pLayer
            Dim pFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
            pFCursor = ftLayer.Search(Nothing, False)

            Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
            pFeature = pFCursor.NextFeature

            ' FindField returns -1 when the name is absent. An existing name shows a message and
            ' returns without adding anything.
            If pFCursor.Fields.FindField(sFieldName) <> -1 Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pFCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFCursor)
                MsgBox(sFieldName & " table arleady exists")
                Exit Sub
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(pFCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFCursor)

            ftLayer = pLayer
            ' The feature layer is used as an ITable so the field is added to its underlying
            ' table.
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = ftLayer
            pTable.AddField(pField)
        ElseIf TypeOf pLayer Is ESRI.ArcGIS.Carto.IRasterLayer Then
            Dim rLayer As ESRI.ArcGIS.Carto.IRasterLayer = pLayer
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = CType(rLayer.Raster, ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection).Item(0).AttributeTable
            pTable.AddField(pField)
        Else
            ' Layers that are neither feature nor raster layers are left unchanged, with no
            ' message.
            Exit Sub
        End If

        ' Exit Sub keeps a successful run from falling into the error handler.
        Exit Sub

ErrHandler:
        MsgBox("AddFieldToTable: " & Err.Description)

    End Sub

    ''' <summary>
    ''' Builds a field set holding an OID field followed by a Shape field. The geometry definition
    ''' carries the shape type, the M and Z flags and the spatial reference.
    ''' </summary>
    Public Function Table_CreateBasicFields(ByRef ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType, ByRef hasM As Boolean, _
                                 ByRef hasZ As Boolean, ByRef pSpaRef As ESRI.ArcGIS.Geometry.ISpatialReference) As ESRI.ArcGIS.Geodatabase.IFields
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        pFields = New ESRI.ArcGIS.Geodatabase.Fields
        Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        pFieldsEdit = pFields

        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        pField = New ESRI.ArcGIS.Geodatabase.Field
        Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
        pFieldEdit = pField

        'Geometry Definition
        Dim pGeomDef As ESRI.ArcGIS.Geodatabase.IGeometryDefEdit
        pGeomDef = New ESRI.ArcGIS.Geodatabase.GeometryDef

        With pGeomDef
            .GeometryType = ShapeType
            .HasM = hasM
            .HasZ = hasZ
            .SpatialReference = pSpaRef
        End With
        'ObjectID Field
        pFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
        With pFieldEdit
            .Name = "OID"
            .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
        End With
        pFieldsEdit.AddField(pFieldEdit)
        'Shape
        pFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
        With pFieldEdit
            .Name = "Shape"
            .IsNullable = True
            .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
            .GeometryDef = pGeomDef
        End With
        pFieldsEdit.AddField(pFieldEdit)

        Return pFields
    End Function

    Public Function Table_CreateTable(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pInTab As ESRI.ArcGIS.Geodatabase.ITable, _
                                      ByRef pInCur As ESRI.ArcGIS.Geodatabase.ICursor, _
                                      ByRef sOutPath As String, ByRef sOutName As String, _
                                      ByRef bShowTOC As Boolean, Optional ByRef bOverwrite As Boolean = True) As ESRI.ArcGIS.Geodatabase.ITable
        On Error GoTo ErrHandler

        '-----------------------------
        'Copy Table
        '-----------------------------
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pMxDoc = pApp.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pMxDoc.FocusMap

        'Use dataset object for Name object
        Dim pInDS As ESRI.ArcGIS.Geodatabase.IDataset
        pInDS = pInTab
        Dim pInDsNm As ESRI.ArcGIS.Geodatabase.IDatasetName
        pInDsNm = pInDS.FullName

        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        pFields = pInTab.Fields

        'Set up feature workspace to build output to
        Dim pFWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pWsF As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
        Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
        Dim pWsName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        Dim pWsDS As ESRI.ArcGIS.Geodatabase.IDataset

        'Set Workspace
        pWsF = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
        ' sOutPath must be a folder, since it is opened by the shapefile workspace factory.
        pWorkspace = pWsF.OpenFromFile(sOutPath, 0)

        'Create output workspace
        pFWS = pWorkspace
        pWsDS = pWorkspace
        pWsName = pWsDS.FullName

        'create a new TableName object
        Dim pOutTabNm As ESRI.ArcGIS.Geodatabase.IDatasetName
        pOutTabNm = New ESRI.ArcGIS.Geodatabase.TableName
        pOutTabNm.Name = sOutName
        pOutTabNm.WorkspaceName = pWsName


        'Determine if file exists, if so delete if desired
        Dim pEnumDS As ESRI.ArcGIS.Geodatabase.IEnumDataset = pWorkspace.Datasets(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTTable)
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset = pEnumDS.Next

        Do Until pDataset Is Nothing
            ' Only the first dataset with the same name is handled. With bOverwrite it is deleted;
            ' otherwise the output takes the name returned by WS_GetUniqueFileName.
            If pDataset.Name = pOutTabNm.Name Then
                If bOverwrite = True Then
                    pDataset.Delete()
                Else
                    pOutTabNm.Name = WS_GetUniqueFileName(sOutPath, sOutName, "")
                End If

                Exit Do
            End If
            pDataset = pEnumDS.Next
        Loop

        'create the new table
        pFWS.CreateTable(pOutTabNm.Name, pFields, Nothing, Nothing, "")
        Dim pNewST As ESRI.ArcGIS.Carto.IStandaloneTable = New ESRI.ArcGIS.Carto.StandaloneTable
        pNewST.Table = pFWS.OpenTable(pOutTabNm.Name)

        Dim pNewTable As ESRI.ArcGIS.Geodatabase.ITable = pNewST.Table

        Dim pNewFields As ESRI.ArcGIS.Geodatabase.IFields
        pNewFields = pNewTable.Fields

        'copy data from other field to new field
        Dim pInsertCur As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        Dim pRowBuffer As ESRI.ArcGIS.Geodatabase.IRowBuffer
        Dim i, j As Integer

        pInsertCur = pNewTable.Insert(True)
        ' One row buffer is reused for every inserted row. A field not assigned for the current
        ' row keeps the value the previous row put there.
        pRowBuffer = pNewTable.CreateRowBuffer()
        ' The loop count comes from pInTab.RowCount(Nothing), not from the cursor. Rows the cursor
        ' no longer returns come back as Nothing and are skipped.
        For j = 0 To pInTab.RowCount(Nothing) - 1
            'Get row from the cursor
            pRow = pInCur.NextRow

            If Not pRow Is Nothing Then
                ' Values are copied by field position starting at 1, with index 0 left out. The
                ' output fields must keep the input's order, which holds here because the table is
                ' created from pInTab.Fields.
                For i = 1 To pNewFields.FieldCount - 1
                    If Not IsNothing(pRow.Value(i)) Then
                        ' Editability is read from the input fields, which share positions with
                        ' the new table's fields.
                        If pFields.Field(i).Editable Then
                            pRowBuffer.Value(i) = pRow.Value(i)
                        End If
                    End If
                Next

                pInsertCur.InsertRow(pRowBuffer)
            End If 'pRow nothing
        Next
        pInsertCur.Flush()
        If System.Runtime.InteropServices.Marshal.IsComObject(pInsertCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pInsertCur)

        If bShowTOC = True Then
            'Add dataset to map
            Dim pName As ESRI.ArcGIS.esriSystem.IName
            ' The table is reopened through its name object and added to the focus map as a
            ' standalone table. UpdateContents then refreshes the table of contents.
            pName = pOutTabNm
            Dim pNewTable2 As ESRI.ArcGIS.Geodatabase.ITable
            pNewTable2 = pName.Open()
            Dim pNewSTAdd As ESRI.ArcGIS.Carto.IStandaloneTable = New ESRI.ArcGIS.Carto.StandaloneTable
            pNewSTAdd.Table = pNewTable2

            Dim pSTCol As ESRI.ArcGIS.Carto.IStandaloneTableCollection
            pSTCol = pMap
            pSTCol.AddStandaloneTable(pNewSTAdd)
            pMxDoc.UpdateContents()
        End If

        Return pNewTable

' On error the message is shown and the function returns Nothing.
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Information, "CreateTable")

    End Function

    ''SELECT
    ''==========================================================
    Public Function CreateQueryFilter(ByRef sSubFields As String) As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pQFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
        With pQFlt
            ' Only SubFields is set and the where clause is left empty, so a query with this
            ' filter matches all rows.
            .SubFields = sSubFields
        End With

        CreateQueryFilter = pQFlt

    End Function

    Public Function Table_CreateTable2(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer) As ESRI.ArcGIS.Geodatabase.ITable

        ' Feature layers return their feature class as the table. Raster layers return the result
        ' of conv_RasterLayerToRasterDataset, and any other layer returns Nothing.
        If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            Dim ftLayer As ESRI.ArcGIS.Carto.IFeatureLayer = pLayer
            Dim pFtCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
            pFtCls = ftLayer.FeatureClass

            Table_CreateTable2 = pFtCls
        ElseIf TypeOf pLayer Is ESRI.ArcGIS.Carto.IRasterLayer Then

            Dim rLayer As ESRI.ArcGIS.Carto.IRasterLayer = pLayer
            Dim pRstDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset
            pRstDataset = mUtil.conv_RasterLayerToRasterDataset(rLayer)

            Table_CreateTable2 = pRstDataset
        Else

        End If

    End Function

    Public Sub Sel_LoopThruSelection(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pMxDoc = pApp.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pMxDoc.FocusMap

        Dim pEnumFeat As ESRI.ArcGIS.Geodatabase.IEnumFeature
        pEnumFeat = pMap.FeatureSelection
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        pFeat = pEnumFeat.Next
        Do Until pFeat Is Nothing
            'Code at each feature selection
            '-------------------------------
            pFeat = pEnumFeat.Next
        Loop

    End Sub


    Public Sub Sel_LoopThruSelection2(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pMxDoc = pApp.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pMxDoc.FocusMap

        Dim pEnumFeature As ESRI.ArcGIS.Geodatabase.IEnumFeature
        pEnumFeature = pMap.FeatureSelection
        Dim pEnumFeatureSetup As ESRI.ArcGIS.Geodatabase.IEnumFeatureSetup
        pEnumFeatureSetup = pEnumFeature
        ' AllFields makes each enumerated feature carry all its field values.
        pEnumFeatureSetup.AllFields = True
        Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
        pFeature = pEnumFeature.Next
        Do Until pFeature Is Nothing
            'Code at each feature selection
            '-------------------------------
            pFeature = pEnumFeature.Next
        Loop


    End Sub

    Public Function Sel_GetQueriedFeatureSelectionSet(ByRef pGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset, _
                                                      ByRef pQFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter, _
                                                      ByRef eSelResult As ESRI.ArcGIS.Carto.esriSelectionResultEnum, ByRef justOne As Boolean, _
                                                      Optional ByRef QF_where As String = "", Optional ByRef pSelContainer As ESRI.ArcGIS.Geodatabase.IWorkspace = Nothing) As ESRI.ArcGIS.Geodatabase.ISelectionSet
        'Reference: ms-help://MS.MSDNQTR.v90.en/MS.MSDN.v90/MS.ArcGISArcMapUITx.v1033.en/arcmap/ArcGISArcMapUITx_HV00440032.htm
        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pTab As ESRI.ArcGIS.Geodatabase.ITable
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pQFlt1 As ESRI.ArcGIS.Geodatabase.IQueryFilter

        'If ArcObjects gave a null pQFlt, then make one
        If pQFlt Is Nothing Then
            pQFlt1 = New ESRI.ArcGIS.Geodatabase.QueryFilter
        Else
            pQFlt1 = pQFlt
        End If

        'Error check
        If QF_where = "" Then
        Else
            ' pQFlt1 refers to the caller's filter object, so a non-empty QF_where also overwrites
            ' the caller's WhereClause. An empty QF_where keeps the clause the filter already has.
            pQFlt1.WhereClause = QF_where
        End If


        ''start with native selectfeatures process to make sure all subroutines are done right
        If TypeOf pGDS Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            pFeatSel = pGDS
        ElseIf TypeOf pGDS Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            Dim pFtCls As ESRI.ArcGIS.Geodatabase.IFeatureClass = pGDS
            pFLayer = mUtil.conv_FeatureClassToFeatureLayer(pFtCls)
            pGDS = pFtCls
            pFeatSel = pFLayer
        ElseIf TypeOf pGDS Is ESRI.ArcGIS.Geodatabase.ITable Then
            pTab = pGDS

            If justOne = True Then
                'If justOne, then the first feature only will be returned
                pSelSet = pTab.Select(pQFlt1, ESRI.ArcGIS.Geodatabase.esriSelectionType.esriSelectionTypeHybrid, ESRI.ArcGIS.Geodatabase.esriSelectionOption.esriSelectionOptionOnlyOne, pSelContainer)
            Else
                pSelSet = pTab.Select(pQFlt1, ESRI.ArcGIS.Geodatabase.esriSelectionType.esriSelectionTypeHybrid, ESRI.ArcGIS.Geodatabase.esriSelectionOption.esriSelectionOptionNormal, pSelContainer)
            End If

            Return pSelSet
        End If

        ' eSelResult combines the matches with the layer's existing selection. The set returned
        ' below is the layer's whole resulting selection, not only the new matches.
        pFeatSel.SelectFeatures(pQFlt1, eSelResult, justOne) 'we don't need to return a cursor in this case.., 


        Sel_GetQueriedFeatureSelectionSet = pFeatSel.SelectionSet

        pFeatSel = Nothing

    End Function

    Public Function Sel_UpdateFeatureSelection(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
                                               ByRef pDS As ESRI.ArcGIS.Geodatabase.IDataset, ByRef pQFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter, _
                                               Optional ByRef isSelectNonSelected As Boolean = False) As ESRI.ArcGIS.Geodatabase.ISelectionSet

        'isSelectNonSelected means to select all features except those qualifying for the query

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pMxDoc = pApp.Document
        Dim pActiveV As ESRI.ArcGIS.Carto.IActiveView
        pActiveV = pMxDoc.ActivatedView
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFDSet As ESRI.ArcGIS.Geodatabase.IFeatureDataset
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pTab As ESRI.ArcGIS.Geodatabase.ITable

        If TypeOf pDS Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            pFLayer = pDS
            pFClass = pFLayer.FeatureClass
        ElseIf TypeOf pDS Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            pFClass = pDS
            pFLayer = mUtil.conv_FeatureClassToFeatureLayer(pFClass)
        ElseIf TypeOf pDS Is ESRI.ArcGIS.Geodatabase.IFeatureDataset Then
            pFDSet = pDS
            pFClass = mUtil.conv_FeatureDatasetToFeatureClass(pFDSet)
            pFLayer = mUtil.conv_FeatureClassToFeatureLayer(pFClass)
        ElseIf TypeOf pDS Is ESRI.ArcGIS.Geodatabase.ITable Then
            pTab = pDS
            Dim pTabSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
            pTabSelSet = pTab.Select(pQFlt, ESRI.ArcGIS.Geodatabase.esriSelectionType.esriSelectionTypeHybrid, ESRI.ArcGIS.Geodatabase.esriSelectionOption.esriSelectionOptionNormal, WS_ScratchWorkspace)
            If isSelectNonSelected Then pTabSelSet = Sel_SwitchSelection2(pTab, pTabSelSet)
            Return pTabSelSet
        End If
        pFeatSel = pFLayer
        ' The existing selection is cleared first so that only this query's result remains.
        pFeatSel.Clear()

        ' Selecting everything and then subtracting the matches leaves the complement. Example: 10
        ' features with 3 matching leaves 7 selected.
        If isSelectNonSelected = True Then
            pFeatSel.SelectFeatures(Nothing, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)
            pFeatSel.SelectFeatures(pQFlt, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultSubtract, False)
        Else
            pFeatSel.SelectFeatures(pQFlt, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)
        End If

        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        pSelSet = pFeatSel.SelectionSet

        ' Refresh redraws the view so the new selection shows.
        pActiveV.Refresh()
        Return pSelSet

    End Function

    Public Function Sel_SwitchSelection(ByVal pSrceFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
            ByVal pSubtractSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet) As ESRI.ArcGIS.Geodatabase.ISelectionSet

        'Purpose: Return _only_ the features that are _not_ part of the input selection just passed with pSubtractSelSet
        'pSubtrasctSelSet can be from other Features, just as long as uses the same OID values (leftmost column)
        'here from: http://edndoc.esri.com/arcobjects/9.1/NET/4487e770-ec63-4ec9-b741-4633b48b5c6a.htm

        'First, select everything in the source FeatureLayer
        'Then remove the PK contained in the selection set just passed
        Dim I As Integer
        Dim pEnumIDs As ESRI.ArcGIS.Geodatabase.IEnumIDs

        Dim pFtSel As ESRI.ArcGIS.Carto.IFeatureSelection = pSrceFL
        pEnumIDs = pSubtractSelSet.IDs

        'Select all the features
        pFtSel.SelectFeatures(Nothing, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)
        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet = pFtSel.SelectionSet

        'Loop through the enumeration
        Dim iPK As Integer
        ' Stops when IEnumIDs.Next returns -1 or after Count IDs have been removed. Example:
        ' features 1 to 5 minus IDs {2,4} leaves {1,3,5}. IDs not present in the layer change
        ' nothing.
        Do
            iPK = pEnumIDs.Next
            If iPK = -1 Then Exit Do
            pSelSet.RemoveList(1, iPK)
            I = I + 1
            If I = pSubtractSelSet.Count Then Exit Do
        Loop

        Return pSelSet

    End Function

    Public Function Sel_SwitchSelection2(ByRef pTab As ESRI.ArcGIS.Geodatabase.ITable, _
            ByRef pSubtractSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet) As ESRI.ArcGIS.Geodatabase.ISelectionSet

        'Purpose: Return and activate _only_ the features that are _not_ part of the input selection just passed with pSubtractSelSet
        'pSubtrasctSelSet can be from other Features, just as long as uses the same OID values (leftmost column)
        'here from: http://edndoc.esri.com/arcobjects/9.1/NET/4487e770-ec63-4ec9-b741-4633b48b5c6a.htm

        'First, select everything in the source FeatureLayer
        'Then remove the PK contained in the selection set just passed
        Dim I As Integer
        Dim pEnumIDs As ESRI.ArcGIS.Geodatabase.IEnumIDs

        pEnumIDs = pSubtractSelSet.IDs

        'Select all the features
        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet = pTab.Select(Nothing, ESRI.ArcGIS.Geodatabase.esriSelectionType.esriSelectionTypeIDSet, ESRI.ArcGIS.Geodatabase.esriSelectionOption.esriSelectionOptionNormal, WS_ScratchWorkspace())

        'Loop through the enumeration
        Dim iPK As Integer
        Do
            iPK = pEnumIDs.Next
            If iPK = -1 Then Exit Do
            pSelSet.RemoveList(1, iPK)
            I = I + 1
            If I = pSubtractSelSet.Count Then Exit Do
        Loop

        Return pSelSet

    End Function

    Public Function Sel_ListIDs(ByRef pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet) As String
        'Prints the OIDs of a selection set
        Dim I As Integer
        Dim pEnumIDX As ESRI.ArcGIS.Geodatabase.IEnumIDs
        pEnumIDX = pSelectionSet.IDs

        Dim pList As String = ""

        For I = 0 To pSelectionSet.Count - 1
            ' Each ID is preceded by a space. Example: IDs 3 and 7 give " 3 7", and an empty set
            ' gives "".
            pList = pList & " " & pEnumIDX.Next
        Next

        Return pList

    End Function

    Public Sub Sel_QuerySelectedFeatures(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        'The following code is from ArcObjects book, and used as part of the ObjectInspector
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pEnumLayer As ESRI.ArcGIS.Carto.IEnumLayer
        Dim pFc As ESRI.ArcGIS.Geodatabase.IFeatureCursor

        'all feature layers
        Dim pCLSID As ESRI.ArcGIS.esriSystem.UID
        pCLSID = New ESRI.ArcGIS.esriSystem.UID
        pCLSID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        ' Only layers matching this UID are returned. True includes layers nested inside group
        ' layers.
        pEnumLayer = pMap.Layers(pCLSID, True)

        pEnumLayer.Reset()


        'Loop through the feature layers
        '--------------------------------
        pFLayer = pEnumLayer.Next()
        Do Until pFLayer Is Nothing

            Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection
            Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
            pFeatSel = pFLayer
            pSelSet = pFeatSel.SelectionSet

            ' A Nothing filter returns every selected feature, and recycling is off so each
            ' feature is a separate object.
            pSelSet.Search(Nothing, False, pFc)
            Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
            pFeature = pFc.NextFeature()

            Do Until pFeature Is Nothing

                'Go through selected feature list

                pFeature = pFc.NextFeature()
            Loop

            pFLayer = pEnumLayer.Next()

        Loop

    End Sub

    Public Sub Sel_QueryGetOnlyOneFeatureLayerSelected(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef strFLName As String)

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pEnumLayer As ESRI.ArcGIS.Carto.IEnumLayer
        Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        ' Only top-level layers are visited. Every feature layer whose name differs has its
        ' selection cleared, and all layers named strFLName keep theirs.
        For i = 0 To pMap.LayerCount - 1
            If strFLName <> pMap.Layer(i).Name Then
                If TypeOf (pMap.Layer(i)) Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                    pFeatSel = pMap.Layer(i)
                    pFeatSel.Clear()
                End If
            End If
        Next

        pMxDoc = Nothing
        pEnumLayer = Nothing
        pFeatSel = Nothing
        pMap = Nothing

    End Sub


    ''UNITS
    ''===========================================================
    Public Function Unit_ZFactor(ByRef eUnit As mshGEO_UNIT)
        'Z factor = BaseUnits/ZUnit
        'This does not use ArcObjects
        Select Case eUnit
            ' Factors are meters per unit. Example: a Z value in feet times 0.3048 gives meters.
            Case mshGEO_UNIT.eCENTIMETERS : Unit_ZFactor = 0.01
            Case mshGEO_UNIT.eFEET_mshGEO_UNIT : Unit_ZFactor = 0.3048
            Case mshGEO_UNIT.eINCHES_mshGEO_UNIT : Unit_ZFactor = 0.0254
            Case mshGEO_UNIT.eYARDS_mshGEO_UNIT : Unit_ZFactor = 0.9144
        End Select

    End Function

    Public Function unit_GetMapUnitConversionFactor(ByRef pMap As ESRI.ArcGIS.Carto.IMap) As Double
        'this function gets a conversion factor out of the map units, unless it is another kind of
        'measure (not conversion units type), in which case it returns zero.  This is used by custom
        'measuring to get the proper units of the map.
        Dim pUnknownCoord As ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem
        Dim pMapSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference2
        Dim pProjectedCoord As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem2
        Dim pGeoCoord As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem
        Dim pAngUnit As ESRI.ArcGIS.Geometry.IAngularUnit, pMapUnit As ESRI.ArcGIS.Geometry.ILinearUnit


        pMapSpatialRef = pMap.SpatialReference                              'Here i call ispatialrefference2 that better inherits then ispatialreference for this application.
        ' Only a projected map yields a factor. Geographic and unknown systems return 0, so a
        ' result of 0 means the map is not projected.
        If TypeOf pMapSpatialRef Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem2 Then   'we are in a projected map of some kind

            pProjectedCoord = pMapSpatialRef
            pMapUnit = pProjectedCoord.CoordinateUnit
            unit_GetMapUnitConversionFactor = pMapUnit.MetersPerUnit
            ' For a linear unit this is meters per unit. Example: 0.3048 for international feet, 1
            ' for meters.
            unit_GetMapUnitConversionFactor = pMapUnit.ConversionFactor

        Else 'we must be in a gographic coordinate system or unknown, so we use degrees as a measure approximation for now.

            unit_GetMapUnitConversionFactor = 0


        End If


    End Function

    Public Function unit_CalcZFactor(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset) As Double
        'Use to scale threeD display so I will need to be given the Dataset of Surface to relate it to the world 3D.

        'This works for for feature dataset, featureclass, table and their containers FC, FDS, as well as Raster, and RasterBand.
        'REtruns the ratio of Z to base units from the coordinate system, or from the Map (if no coord system) returns zero if no Zs in use.
        'this function will fail on anything but the map and stuff out of the project table- not good with other child of iDataset connections.

        Dim pSpRef As ESRI.ArcGIS.Geometry.ISpatialReference = pGDS.SpatialReference
        Dim pPCS As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem, pProjectedUnit As ESRI.ArcGIS.Geometry.ILinearUnit
        Dim pzUnit As ESRI.ArcGIS.Geometry.ILinearUnit
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap


        If Not pSpRef Is Nothing Then
            'is valid spatial ref, but may not have Z.
            pzUnit = pSpRef.ZCoordinateUnit 'is this the Z-Base ratio we need or...?
            If Not pzUnit Is Nothing Then 'this coordinate system has a Z unit for the surfaces

                If TypeOf pSpRef Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
                    pPCS = pSpRef
                    pProjectedUnit = pPCS.CoordinateUnit
                    'return factor to go from one Z unit to the Base unit used in the projected coordinate system
                    unit_CalcZFactor = pzUnit.ConversionFactor / pProjectedUnit.ConversionFactor
                End If
            End If
        Else 'no spatial ref found - try to use the Map as a base unit source.- not sure if this is correct but perhapes some way to get the Z factor out.
            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap

            ' This falls back to the map's XY meters-per-unit factor, not a Z-to-XY ratio. It is 0
            ' for an unprojected map.
            unit_CalcZFactor = unit_GetMapUnitConversionFactor(pMap)
        End If


    End Function

    Public Function unit_XYFactor(ByRef pGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset) As Double
        'This works for for feature dataset, featureclass, table and their containers FC, FDS, as well as Raster, and RasterBand.
        'REtruns the ratio of Z to base units from the coordinate system, or from the Map (if no coord system) returns zero if no Zs in use.
        'this function will fail on anything but the map and stuff out of the project table- not good with other child of iDataset connections.

        Dim pGCS As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem, pAngUnit As ESRI.ArcGIS.Geometry.IAngularUnit
        Dim pSpRef As ESRI.ArcGIS.Geometry.ISpatialReference = pGDS.SpatialReference, pProjectedUnit As ESRI.ArcGIS.Geometry.ILinearUnit
        Dim pzUnit As ESRI.ArcGIS.Geometry.ILinearUnit, pPCS As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem
        Dim pUnknownSys As ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem

        pzUnit = pSpRef.ZCoordinateUnit
        If TypeOf pSpRef Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
            pPCS = pSpRef
            pProjectedUnit = pPCS.CoordinateUnit
            'return factor to go from one Z unit to the Base unit used in the projected coordinate system
            unit_XYFactor = pProjectedUnit.ConversionFactor '  / Not sure about this formula. 
        ElseIf TypeOf pSpRef Is ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem Then
            pGCS = pSpRef
            pAngUnit = pGCS.CoordinateUnit

            'geographic coordinate system: use the angular unit conversion factor
            unit_XYFactor = pAngUnit.ConversionFactor
        ElseIf TypeOf pSpRef Is ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem Then
            pUnknownSys = pSpRef
            ' Unknown systems give 0, and any other type also leaves the default 0.
            unit_XYFactor = 0
        End If


    End Function

    Public Function unit_XYFactor2(ByRef pSR As ESRI.ArcGIS.Geometry.ISpatialReference) As Double
        'This works for for FC, FDS.
        'returns the ratio of Z to base units from the coordinate system, .
        'this function will fail for objs like map or atability, but can be modified to do so.
        Dim pGCS As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem, pAngUnit As ESRI.ArcGIS.Geometry.IAngularUnit
        Dim pPCS As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem, pLinUnit As ESRI.ArcGIS.Geometry.ILinearUnit
        Dim pUnknownSys As ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem
        Dim pzUnit As ESRI.ArcGIS.Geometry.ILinearUnit = pSR.ZCoordinateUnit  'used to convert the z Values, not x and y.

        If TypeOf pSR Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
            pPCS = pSR
            pLinUnit = pPCS.CoordinateUnit
            ' This version uses MetersPerUnit, while unit_XYFactor uses ConversionFactor. Types
            ' other than the three tested fall through and return 0.
            Return pLinUnit.MetersPerUnit
        ElseIf TypeOf pSR Is ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem Then
            pGCS = pSR
            pAngUnit = pGCS.CoordinateUnit
            Return pAngUnit.ConversionFactor
        ElseIf TypeOf pSR Is ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem Then
            pUnknownSys = pSR
            Return 0
        End If

    End Function

End Module
