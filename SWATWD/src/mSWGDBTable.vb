' Creates tables with fixed field layouts inside an Access geodatabase and finds existing tables
' by name. createTable opens the workspace, lists its tables and uses findTable to see whether the
' name is taken. It then either deletes the existing table or picks a numbered free name. Unless
' the caller passes its own fields, it asks BasicDbfFields for the layout matching one of the five
' table-name constants below. Each function routes runtime errors to the shared ErrHandler
' routine; in that case it returns Nothing.
Option Explicit On
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports Microsoft.VisualBasic
Module mSWGDBTable
    ''' <summary>
    ''' These names select a schema in BasicDbfFields. createTable also passes its requested name to
    ''' CreateTable as the last argument.
    ''' </summary>
    Public Const SW_TABLE_WSDDELIN As String = "Tab_WSDDelin"
    Public Const SW_TABLE_PRJPROPERTY As String = "Tab_PrjProperty"
    Public Const SW_TABLE_DATASTATUS As String = "Tab_DataStatus"
    Public Const SW_TABLE_ROOTDIRSETUP As String = "Tab_RootDirSetup"
    Public Const SW_TABLE_OUTPUT As String = "Tab_Output"

    Public Function createTable(ByRef sFullPath As String, _
                                ByRef TableName As String, _
                                Optional ByRef pFieldsEdit As IFieldsEdit = Nothing, _
                                Optional ByRef bOverwrite As Boolean = True _
                                ) As ITable
        On Error GoTo ErrHandler
        Dim pTab1 As ITable
        Dim pDataSet1 As IDataset, pEnumDS As IEnumDataset
        Dim pFeatWS As IFeatureWorkspace, pWS As IWorkspace
        Dim pFields As IFields
        Dim sNewName As String
        Dim i As Integer
        sNewName = TableName

        pFeatWS = mAGUtil.ws_OpenAccessDatabase(sFullPath)
        pWS = pFeatWS
        ' The table enumerator only moves forward, and findTable reads from it until a match or
        ' the end. It must therefore be reset before every search, which is why the rename loop
        ' calls Reset each time.
        pEnumDS = pWS.Datasets(esriDatasetType.esriDTTable)
        pEnumDS.Reset()
        pDataSet1 = findTable(pEnumDS, sNewName)

        ' With bOverwrite True, which is the default, any table of the same name is dropped.
        ' Otherwise a counter is appended until no table matches. For example, if "Tab_Output" and
        ' "Tab_Output0" both exist, the loop tries "Tab_Output0" (i = 0), then "Tab_Output1", and
        ' keeps the first name it does not find.
        If bOverwrite Then
            If pDataSet1 IsNot Nothing Then pDataSet1.Delete()
        Else
            If pDataSet1 IsNot Nothing Then
                Do While Not pDataSet1 Is Nothing
                    sNewName = TableName & i
                    pEnumDS.Reset()
                    pDataSet1 = findTable(pEnumDS, sNewName)
                    i = i + 1
                Loop
            End If
        End If

        ' The schema is chosen from the requested TableName, not the renamed sNewName, so
        ' "Tab_Output1" still gets the Tab_Output fields. A name matching none of the constants
        ' makes BasicDbfFields fail and return Nothing.
        If pFieldsEdit Is Nothing Then pFieldsEdit = BasicDbfFields(TableName)

        createTable = pFeatWS.CreateTable(sNewName, pFieldsEdit, Nothing, Nothing, TableName)

        Exit Function

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mSWGDBTable", "createTable", Nothing)
    End Function

    ''' <summary>
    ''' Builds a new field collection from three parallel arrays: names, esri field types and
    ''' lengths. These are held in Name, Fieldtype and Flag, and must have the same number of
    ''' entries.
    ''' </summary>
    Public Function BasicDbfFields(ByRef sTableName As String) As IFieldsEdit
        On Error GoTo ErrHandler

        Dim pFields As IFields, pFieldsEdit As IFieldsEdit
        Dim nCount As Short
        Dim sName As String, FType As Integer, nLength As Short
        Dim Flag As Object, Name As Object, Fieldtype As Object
        pFields = New Fields
        pFieldsEdit = pFields
        Select Case sTableName
            Case mSWGDBTable.SW_TABLE_WSDDELIN
                Name = New String() {"tbOpenDem", "tbMask", "tbThresholdArea", "tbBurnIn"}
                Fieldtype = New Object() {esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString}
                Flag = New Object() {50, 50, 50, 50}
                ' FieldCount is set to the number of entries so that Field(i) can be assigned by
                ' index in the loop below.
                pFieldsEdit.FieldCount = 4
            Case mSWGDBTable.SW_TABLE_PRJPROPERTY
                Name = New String() {"cboXYUnit", "cboZUnit", "tbCellSize", "tbCellArea", "tbAddByTable"}
                Fieldtype = New Object() {esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString}
                Flag = New Object() {10, 10, 10, 10, 50}
                pFieldsEdit.FieldCount = 5
            Case mSWGDBTable.SW_TABLE_DATASTATUS
                Name = New String() {"WSDTool", "FlowDirAcc", "StreamDef", "WSDDelin", "WSDParam", "ProjectSetup", "CurProc"}
                Fieldtype = New Object() {esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeInteger}
                Flag = New Object() {2, 2, 2, 2, 2, 2, 2}
                pFieldsEdit.FieldCount = 7
            Case mSWGDBTable.SW_TABLE_ROOTDIRSETUP
                Name = New String() {"Project", "Watershed", "Grid", "Shape", "Text", "TextinOut", "GDBWS", "Scenarios", "Default", "ScenDir"}
                Fieldtype = New Object() {esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, _
                                          esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, _
                                          esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString}
                Flag = New Object() {50, 50, 50, 50, 50, 50, 50, 50, 50, 50}
                pFieldsEdit.FieldCount = 10
            Case mSWGDBTable.SW_TABLE_OUTPUT
                Name = New String() {"evPntAdd", "grdStrLnk", "grdTgtDEM", "grdFDir", "grdFAcc", "grdFillDEM", "grdClipDEM", "grdWSD", "lngMxThrs"}
                Fieldtype = New Object() {esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, _
                                          esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, _
                                          esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeInteger}
                ' Lengths pair with types by position. Here the two integer fields get lengths 2
                ' and 5, and each string field gets 50.
                Flag = New Object() {2, 50, 50, 50, 50, 50, 50, 50, 5}
                pFieldsEdit.FieldCount = 9
        End Select

        ' The arrays are zero-based, so this yields the last index rather than the count. For
        ' example, four WSDDelin names give 3, and the loop fills fields 0 to 3. If the name
        ' matched no case, Name is unset, UBound raises an error and the handler runs.
        nCount = UBound(Name) - LBound(Name)
        For i = 0 To nCount
            sName = Name(i)
            FType = Fieldtype(i)
            nLength = Flag(i)
            ' Each field is created through mAGUtil.Table_createField. The False argument and the
            ' two trailing zeros are the same for every field.
            pFieldsEdit.Field(i) = mAGUtil.Table_createField(sName, False, FType, nLength, 0, 0)
        Next i

        Return pFieldsEdit

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "SMFHSStorm", "SMGDBTable_BasicDbfFields", Nothing)
    End Function

    ''' <summary>
    ''' Scans the rest of the enumerator for a dataset whose Name equals sTableName and returns the
    ''' first match, or Nothing if none is found. Because it consumes the enumerator, callers must
    ''' call Reset before searching again.
    ''' </summary>
    Public Function findTable(ByRef pEnumDS As IEnumDataset, ByRef sTableName As String) As IDataset
        On Error GoTo ErrHandler

        findTable = Nothing

        Dim pDataSet As IDataset
        pDataSet = pEnumDS.Next
        Do While Not pDataSet Is Nothing
            If pDataSet.Name = sTableName Then
                findTable = pDataSet
                Exit Function
            End If
            pDataSet = pEnumDS.Next
        Loop

        Exit Function
ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mSWGDBTable", "findTable", Nothing)
    End Function
End Module
