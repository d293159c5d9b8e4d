' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): tables, rows, cursors, fields, selections and
' names. Every table is a table of an SQLite database reached by SQL: the .mdb file of a personal
' geodatabase (the same file the OleDb replacement opens), or, for a shapefile or dBASE table, an
' in-memory copy that is written back to the files after each change (ShapefileWorkspace.vb).

Imports System.Data
Imports System.IO
Imports Mono.Data.Sqlite
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geodatabase

    Public Class Field
        Implements IField, IFieldEdit
        Public Property AliasName() As String Implements IFieldEdit.AliasName
        Public Property Editable() As Boolean = True Implements IFieldEdit.Editable
        Public Property GeometryDef() As Object Implements IFieldEdit.GeometryDef
        Public Property IsNullable() As Boolean = True Implements IFieldEdit.IsNullable
        Public Property Length() As Integer Implements IFieldEdit.Length
        Public Property Name() As String Implements IFieldEdit.Name
        Public Property Precision() As Integer Implements IFieldEdit.Precision
        Public Property Scale() As Integer Implements IFieldEdit.Scale
        Public Property Type() As esriFieldType Implements IFieldEdit.Type
        Private ReadOnly Property IField_Editable() As Boolean Implements IField.Editable
            Get
                Return Editable
            End Get
        End Property
        Private ReadOnly Property IField_GeometryDef() As Object Implements IField.GeometryDef
            Get
                Return GeometryDef
            End Get
        End Property
        Private ReadOnly Property IField_AliasName() As String Implements IField.AliasName
            Get
                Return If(AliasName, Name)
            End Get
        End Property
        Private ReadOnly Property IField_Length() As Integer Implements IField.Length
            Get
                Return Length
            End Get
        End Property
        Private ReadOnly Property IField_Name() As String Implements IField.Name
            Get
                Return Name
            End Get
        End Property
        Private ReadOnly Property IField_Type() As esriFieldType Implements IField.Type
            Get
                Return Type
            End Get
        End Property
    End Class

    Public Class FieldClass
        Inherits Field
    End Class

    Public Class Fields
        Implements IFields, IFieldsEdit
        Private ReadOnly m_Fields As New List(Of IField)

        Public Sub AddField(ByVal field As IField) Implements IFieldsEdit.AddField
            m_Fields.Add(field)
        End Sub
        Public Property Field(ByVal index As Integer) As IField Implements IFieldsEdit.Field
            Get
                Return m_Fields(index)
            End Get
            Set(ByVal value As IField)
                m_Fields(index) = value
            End Set
        End Property
        Public Property FieldCount() As Integer Implements IFieldsEdit.FieldCount
            Get
                Return m_Fields.Count
            End Get
            Set(ByVal value As Integer)
                While m_Fields.Count > value
                    m_Fields.RemoveAt(m_Fields.Count - 1)
                End While
                While m_Fields.Count < value
                    m_Fields.Add(Nothing)
                End While
            End Set
        End Property
        Public Function FindField(ByVal name As String) As Integer Implements IFields.FindField
            For i As Integer = 0 To m_Fields.Count - 1
                If String.Equals(m_Fields(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            ' A joined table's fields carry their table's name ("LUArea.Areaper", "landuse.vat:Value");
            ' the bare field name finds the first of them.
            For i As Integer = 0 To m_Fields.Count - 1
                Dim s As String = m_Fields(i).Name
                If s.EndsWith("." & name, StringComparison.OrdinalIgnoreCase) OrElse s.EndsWith(":" & name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
        Private Function IFields_Field(ByVal index As Integer) As IField Implements IFields.Field
            Return m_Fields(index)
        End Function
        Private ReadOnly Property IFields_FieldCount() As Integer Implements IFields.FieldCount
            Get
                Return m_Fields.Count
            End Get
        End Property
        ''' <summary>Removes the field from this collection (a table's schema is changed through its DeleteField).</summary>
        Public Sub DeleteField(Optional ByVal field As Object = Nothing) Implements IFieldsEdit.DeleteField
            m_Fields.Remove(CType(field, IField))
        End Sub
    End Class

    Public Class QueryFilter
        Implements IQueryFilter
        Public Property SubFields() As String = "*" Implements IQueryFilter.SubFields
        Public Property WhereClause() As String = "" Implements IQueryFilter.WhereClause
    End Class

    Public Class QueryFilterClass
        Inherits QueryFilter
    End Class

    ''' <summary>
    ''' Where the rows of tables are kept: an SQLite database. The .mdb store opens the file for
    ''' each call; the shapefile store keeps one in-memory database open and writes the files back
    ''' after every change.
    ''' </summary>
    Friend MustInherit Class SqlStore

        Protected MustOverride Function Open() As SqliteConnection

        Protected Overridable Sub Close(ByVal cn As SqliteConnection)
            cn.Dispose()
        End Sub

        ''' <summary>Called after every change of table sTable ("" for a change of the catalogue).</summary>
        Protected Overridable Sub Changed(ByVal sTable As String)
        End Sub

        ''' <summary>The first object ID a new table gives out (1 in a geodatabase, 0 in a shapefile).</summary>
        Friend Overridable ReadOnly Property FirstOID() As Integer
            Get
                Return 1
            End Get
        End Property

        Private Shared Function Command(ByVal cn As SqliteConnection, ByVal sql As String, ByVal args As Object()) As SqliteCommand
            Dim cmd As New SqliteCommand(sql, cn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>Runs a statement that changes table sTable.</summary>
        Friend Sub Execute(ByVal sTable As String, ByVal sql As String, ByVal ParamArray args As Object())
            Dim cn As SqliteConnection = Open()
            Try
                Using cmd As SqliteCommand = Command(cn, sql, args)
                    cmd.ExecuteNonQuery()
                End Using
            Finally
                Close(cn)
            End Try
            Changed(sTable)
        End Sub

        ''' <summary>Inserts a row into sTable and returns its row ID.</summary>
        Friend Function Insert(ByVal sTable As String, ByVal sql As String, ByVal ParamArray args As Object()) As Long
            Dim iRowID As Long
            Dim cn As SqliteConnection = Open()
            Try
                Using cmd As SqliteCommand = Command(cn, sql, args)
                    cmd.ExecuteNonQuery()
                End Using
                Using cmd As New SqliteCommand("SELECT last_insert_rowid()", cn)
                    iRowID = CLng(cmd.ExecuteScalar())
                End Using
            Finally
                Close(cn)
            End Try
            Changed(sTable)
            Return iRowID
        End Function

        Friend Function Query(ByVal sql As String, ByVal ParamArray args As Object()) As List(Of Object())
            Dim rows As New List(Of Object())
            Dim cn As SqliteConnection = Open()
            Try
                Using cmd As SqliteCommand = Command(cn, sql, args), rd As SqliteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim values(rd.FieldCount - 1) As Object
                        For i As Integer = 0 To rd.FieldCount - 1
                            values(i) = If(rd.IsDBNull(i), DBNull.Value, rd.GetValue(i))
                        Next
                        rows.Add(values)
                    End While
                End Using
            Finally
                Close(cn)
            End Try
            Return rows
        End Function

        ''' <summary>The real name of table sName (any case), or Nothing.</summary>
        Friend Function TableNamed(ByVal sName As String) As String
            Dim rows As List(Of Object()) = Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", sName)
            If rows.Count = 0 Then Return Nothing
            Return CStr(rows(0)(0))
        End Function

        Friend Shared Function ColumnDef(ByVal pField As IField) As String
            Dim sType As String
            Select Case pField.Type
                Case esriFieldType.esriFieldTypeOID : Return "[" & pField.Name & "] INTEGER PRIMARY KEY AUTOINCREMENT"
                Case esriFieldType.esriFieldTypeString : sType = "TEXT(" & Math.Max(pField.Length, 1) & ") COLLATE NOCASE"
                Case esriFieldType.esriFieldTypeInteger : sType = "INTEGER"
                Case esriFieldType.esriFieldTypeSmallInteger : sType = "SMALLINT"
                Case esriFieldType.esriFieldTypeSingle : sType = "REAL"
                Case esriFieldType.esriFieldTypeDouble : sType = "DOUBLE"
                Case esriFieldType.esriFieldTypeDate : sType = "DATETIME"
                Case Else : sType = "BLOB"
            End Select
            Return "[" & pField.Name & "] " & sType
        End Function

        Friend Function ReadFields(ByVal sTable As String) As Fields
            Dim pFields As New Fields
            For Each r As Object() In Query("PRAGMA table_info([" & sTable & "])")
                Dim pField As New Field
                pField.Name = CStr(r(1))
                Dim sType As String = CStr(r(2)).ToUpperInvariant()
                If CLng(r(5)) > 0 AndAlso sType = "INTEGER" Then
                    pField.Type = esriFieldType.esriFieldTypeOID
                    pField.Editable = False
                ElseIf sType.StartsWith("VARCHAR") OrElse sType.StartsWith("TEXT") OrElse sType.StartsWith("CHAR") Then
                    pField.Type = esriFieldType.esriFieldTypeString
                    Dim i As Integer = sType.IndexOf("("c)
                    pField.Length = If(i > 0, CInt(Val(sType.Substring(i + 1))), 255)
                ElseIf sType = "SMALLINT" OrElse sType = "SHORT" Then
                    pField.Type = esriFieldType.esriFieldTypeSmallInteger
                ElseIf sType.Contains("INT") OrElse sType = "LONG" Then
                    pField.Type = esriFieldType.esriFieldTypeInteger
                ElseIf sType = "REAL" OrElse sType = "SINGLE" Then
                    pField.Type = esriFieldType.esriFieldTypeSingle
                ElseIf sType.StartsWith("DATE") Then
                    pField.Type = esriFieldType.esriFieldTypeDate
                ElseIf sType = "BLOB" Then
                    pField.Type = esriFieldType.esriFieldTypeGeometry
                Else
                    pField.Type = esriFieldType.esriFieldTypeDouble
                End If
                pFields.AddField(pField)
            Next
            Return pFields
        End Function

        ''' <summary>The field as the store keeps it (a dBASE file cuts names to 10 characters).</summary>
        Friend Overridable Function StoredField(ByVal pField As IField) As IField
            Return pField
        End Function

        ''' <summary>Records the spatial reference (.prj text) of feature class sTable.</summary>
        Friend Overridable Sub SetPrj(ByVal sTable As String, ByVal sPrj As String)
        End Sub

        ''' <summary>Removes table sName.</summary>
        Friend Overridable Sub DropTable(ByVal sName As String)
            Execute(sName, "DROP TABLE [" & sName & "]")
        End Sub

        ''' <summary>Gives table sOld the name sNew.</summary>
        Friend Overridable Sub RenameTable(ByVal sOld As String, ByVal sNew As String)
            Execute(sNew, "ALTER TABLE [" & sOld & "] RENAME TO [" & sNew & "]")
        End Sub
    End Class

    Public Class WorkspaceName
        Implements IWorkspaceName, IName
        Public ReadOnly Property BrowseName() As String Implements IWorkspaceName.BrowseName
            Get
                Return Path.GetFileName(DataSourcesGDB.AccessWorkspace.LocalPath(PathName).TrimEnd("/"c))
            End Get
        End Property
        Public Property ConnectionProperties() As Object Implements IWorkspaceName.ConnectionProperties
        Public Property PathName() As String Implements IWorkspaceName.PathName
        Public Property WorkspaceFactoryProgID() As String = "esriDataSourcesGDB.AccessWorkspaceFactory" Implements IWorkspaceName.WorkspaceFactoryProgID
        Public ReadOnly Property NameString() As Object Implements IName.NameString
            Get
                Return PathName
            End Get
        End Property
        ''' <summary>A folder is a shapefile workspace, a file a personal geodatabase.</summary>
        Public Function Open() As Object Implements IName.Open
            ' The factory is chosen only by whether the path is a folder, and
            ' WorkspaceFactoryProgID is never read. In ArcObjects that ProgID names the factory
            ' that opens the workspace and sets its type.
            If Type = esriWorkspaceType.esriFileSystemWorkspace Then Return New DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(PathName, 0)
            Return New DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(PathName, 0)
        End Function
        Public ReadOnly Property Type() As esriWorkspaceType Implements IWorkspaceName.Type
            Get
                If Directory.Exists(DataSourcesGDB.AccessWorkspace.LocalPath(PathName)) Then Return esriWorkspaceType.esriFileSystemWorkspace
                Return esriWorkspaceType.esriLocalDatabaseWorkspace
            End Get
        End Property
    End Class

    Public Class WorkspaceNameClass
        Inherits WorkspaceName
    End Class

    ''' <summary>The name of a table in a workspace; Open opens the table.</summary>
    Public Class TableName
        Implements IDatasetName, IName
        Public Property Name() As String Implements IDatasetName.Name
        Public Property WorkspaceName() As IWorkspaceName Implements IDatasetName.WorkspaceName
        Public ReadOnly Property NameString() As Object Implements IName.NameString
            Get
                Return WorkspaceName.PathName & "\" & Name
            End Get
        End Property
        Public Function Open() As Object Implements IName.Open
            Dim pWorkspace As IFeatureWorkspace = CType(WorkspaceName, IName).Open()
            Return pWorkspace.OpenTable(Name)
        End Function
        Public ReadOnly Property Category() As String Implements IDatasetName.Category
            Get
                If WorkspaceName.Type = esriWorkspaceType.esriFileSystemWorkspace Then Return "dBASE Table"
                Return "Personal Geodatabase Table"
            End Get
        End Property
    End Class

    ''' <summary>A table of a workspace, kept in an SQLite database (SqlStore).</summary>
    Public Class Table
        Implements ITable, IDataset, ISchemaLock, IClass
        Friend ReadOnly m_Store As SqlStore
        Friend ReadOnly m_Workspace As IWorkspace
        Friend m_Name As String
        Private m_Fields As Fields

        Friend Sub New(ByVal store As SqlStore, ByVal workspace As IWorkspace, ByVal name As String)
            m_Store = store
            m_Workspace = workspace
            m_Name = name
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ITable.Fields, IClass.Fields
            Get
                If m_Fields Is Nothing Then m_Fields = LoadFields()
                Return m_Fields
            End Get
        End Property

        Friend Overridable Function LoadFields() As Fields
            Return m_Store.ReadFields(m_Name)
        End Function

        Friend ReadOnly Property OIDFieldName() As String
            Get
                For i As Integer = 0 To Fields.FieldCount - 1
                    If Fields.Field(i).Type = esriFieldType.esriFieldTypeOID Then Return Fields.Field(i).Name
                Next
                Return "rowid"
            End Get
        End Property

        Public Function FindField(ByVal name As String) As Integer Implements ITable.FindField, IClass.FindField
            Return Fields.FindField(name)
        End Function

        Public Sub AddField(ByVal field As IField) Implements ITable.AddField, IClass.AddField
            m_Store.Execute(m_Name, "ALTER TABLE [" & m_Name & "] ADD COLUMN " & SqlStore.ColumnDef(m_Store.StoredField(field)))
            m_Fields = Nothing
        End Sub

        Public Sub DeleteField(ByVal field As IField) Implements ITable.DeleteField, IClass.DeleteField
            m_Store.Execute(m_Name, "ALTER TABLE [" & m_Name & "] DROP COLUMN [" & field.Name & "]")
            m_Fields = Nothing
        End Sub

        ''' <summary>A new row, already added (with no values) so that it has its object ID.</summary>
        Public ReadOnly Property CreateRow() As IRow Implements ITable.CreateRow
            Get
                Dim pRow As Row = NewRow(Nothing)
                pRow.Store()
                Return pRow
            End Get
        End Property

        Public Function CreateRowBuffer() As IRow Implements ITable.CreateRowBuffer
            Return NewRow(Nothing)
        End Function

        ''' <summary>A row of this table holding values (as read from the store); a new row when values is Nothing.</summary>
        Friend Overridable Function NewRow(ByVal values As Object()) As Row
            Return New Row(Me, values)
        End Function

        Friend Function Where(ByVal queryFilter As IQueryFilter) As String
            If queryFilter Is Nothing OrElse String.IsNullOrEmpty(queryFilter.WhereClause) Then Return ""
            Return " WHERE " & queryFilter.WhereClause
        End Function

        ''' <summary>The rows (as read from the store) that queryFilter takes.</summary>
        Friend Overridable Function ReadRows(ByVal queryFilter As IQueryFilter) As List(Of Object())
            If Refresh IsNot Nothing Then Refresh()
            Return m_Store.Query("SELECT * FROM [" & m_Name & "]" & Where(queryFilter))
        End Function

        Public Sub DeleteSearchedRows(ByVal queryFilter As IQueryFilter) Implements ITable.DeleteSearchedRows
            For Each r As Object() In ReadRows(queryFilter)
                NewRow(r).Delete()
            Next
        End Sub

        ''' <summary>Run before the rows are read: a join's table rebuilds its rows here from the
        ''' tables it joins, so that it shows them as they are now.</summary>
        Friend Refresh As Action

        Public Function GetRow(ByVal OID As Integer) As IRow Implements ITable.GetRow
            If Refresh IsNot Nothing Then Refresh()
            Dim rows As List(Of Object()) = m_Store.Query("SELECT * FROM [" & m_Name & "] WHERE [" & OIDFieldName & "] = @p0", OID)
            ' A missing OID throws ArgumentException in this stub. ArcObjects raises a COM error
            ' instead, which .NET sees as a COMException.
            If rows.Count = 0 Then Throw New ArgumentException("No row with OID " & OID & " in " & m_Name)
            Return NewRow(rows(0))
        End Function

        Public Function Insert(ByVal useBuffering As Boolean) As ICursor Implements ITable.Insert
            Return New Cursor(Me, New List(Of Object()))
        End Function

        Public Function RowCount(ByVal queryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return ReadRows(queryFilter).Count
        End Function

        ''' <summary>
        ''' recycling is ignored, and each NextRow builds a new row object from a copy of the values
        ''' read. An ArcObjects recycling cursor hands back one row object refilled on every call.
        ''' So a row kept from an earlier NextRow keeps its values here, where in ArcObjects it
        ''' would change.
        ''' </summary>
        Public Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Search
            Return New Cursor(Me, ReadRows(queryFilter))
        End Function

        Public Function Update(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Update
            Return New Cursor(Me, ReadRows(queryFilter))
        End Function

        ''' <summary>
        ''' selType and selectionContainer are ignored. Every selection here is a plain in-memory
        ''' list of OIDs, whatever kind ArcObjects was asked for (ID set, snapshot or huge).
        ''' </summary>
        Public Function [Select](ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements ITable.Select
            Dim pSelSet As New SelectionSet(Me)
            Dim iOID As Integer = FindField(OIDFieldName)
            If iOID < 0 Then
                For Each r As Object() In m_Store.Query("SELECT rowid FROM [" & m_Name & "]" & Where(queryFilter))
                    pSelSet.Add(CInt(r(0)))
                Next
                Return pSelSet
            End If
            For Each r As Object() In ReadRows(queryFilter)
                pSelSet.Add(CInt(r(iOID)))
                If selOption = esriSelectionOption.esriSelectionOptionOnlyOne Then Exit For
            Next
            Return pSelSet
        End Function

        ''' <summary>Inserts a new row with the values of buffer (a row or buffer of any table); returns its OID.</summary>
        Friend Function InsertCopy(ByVal buffer As Object) As Integer
            Dim pRow As Row = NewRow(Nothing)
            CopyValues(pRow, buffer)
            pRow.Store()
            Return pRow.OID
        End Function

        ''' <summary>Copies the values of buffer into pRow, field by field by name (object IDs are left out).</summary>
        Friend Overridable Sub CopyValues(ByVal pRow As Row, ByVal buffer As Object)
            Dim pBuffer As IRowBuffer = TryCast(buffer, IRowBuffer)
            Dim pSource As IFields = If(pBuffer IsNot Nothing, pBuffer.Fields, CType(buffer, IRow).Fields)
            For i As Integer = 0 To Fields.FieldCount - 1
                If Fields.Field(i).Type = esriFieldType.esriFieldTypeOID Then Continue For
                Dim j As Integer = pSource.FindField(Fields.Field(i).Name)
                If j < 0 Then j = FieldCutTo(pSource, Fields.Field(i).Name)
                If j < 0 OrElse pSource.Field(j).Type = esriFieldType.esriFieldTypeOID Then Continue For
                pRow.Value(i) = If(pBuffer IsNot Nothing, pBuffer.Value(j), CType(buffer, IRow).Value(j))
            Next
        End Sub

        ''' <summary>The field of pSource whose name, cut to 10 characters as a dBASE file keeps it, is sName; -1 when none.</summary>
        Private Shared Function FieldCutTo(ByVal pSource As IFields, ByVal sName As String) As Integer
            For j As Integer = 0 To pSource.FieldCount - 1
                Dim s As String = pSource.Field(j).Name
                If s.Length > 10 AndAlso String.Equals(s.Substring(0, 10), sName, StringComparison.OrdinalIgnoreCase) Then Return j
            Next
            Return -1
        End Function

        ''' <summary>A value read from the store, as ArcObjects gives it for the field's type.</summary>
        Friend Overridable Function FromStore(ByVal index As Integer, ByVal value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return value
            Try
                Select Case Fields.Field(index).Type
                    Case esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeInteger : Return CInt(value)
                    Case esriFieldType.esriFieldTypeSmallInteger : Return CShort(value)
                    Case esriFieldType.esriFieldTypeSingle : Return CSng(value)
                    Case esriFieldType.esriFieldTypeDouble : Return CDbl(value)
                    Case esriFieldType.esriFieldTypeString : Return CStr(value)
                End Select
            Catch ex As InvalidCastException
            End Try
            Return value
        End Function

        ''' <summary>A value as the store keeps it.</summary>
        Friend Overridable Function ToStore(ByVal index As Integer, ByVal value As Object) As Object
            Return value
        End Function

        Public ReadOnly Property BrowseName() As String Implements IDataset.BrowseName
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property CanDelete() As Boolean Implements IDataset.CanDelete
            Get
                Return True
            End Get
        End Property
        Public Sub Delete() Implements IDataset.Delete
            m_Store.DropTable(m_Name)
        End Sub
        Public Overridable ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Dim pName As New TableName
                pName.Name = m_Name
                pName.WorkspaceName = CType(CType(m_Workspace, IDataset).FullName, IWorkspaceName)
                Return pName
            End Get
        End Property
        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return m_Name
            End Get
        End Property
        Public Overridable ReadOnly Property Type() As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTTable
            End Get
        End Property
        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return m_Workspace
            End Get
        End Property
        Public Sub Rename(ByVal name As String) Implements IDataset.Rename
            m_Store.RenameTable(m_Name, name)
            m_Name = name
        End Sub
        ''' <summary>Schema locks are not kept: every change goes straight to the data.</summary>
        Public Sub ChangeSchemaLock(ByVal schemaLock As esriSchemaLock) Implements ISchemaLock.ChangeSchemaLock
        End Sub
    End Class

    ''' <summary>A row made with New RowClass: of no table, with no values.</summary>
    Public Class RowClass
        Inherits Row
        Public Sub New()
            MyBase.New(Nothing, New Object() {})
        End Sub
    End Class

    ''' <summary>A row of a table. A new row (a buffer, no values read) is inserted by Store.</summary>
    Public Class Row
        Implements IRow, IRowBuffer
        Friend ReadOnly m_Table As Table
        Friend ReadOnly m_Values As Object()
        Private m_IsNew As Boolean

        Friend Sub New(ByVal table As Table, ByVal values As Object())
            m_Table = table
            m_IsNew = values Is Nothing
            If values Is Nothing Then
                m_Values = New Object(table.Fields.FieldCount - 1) {}
            Else
                m_Values = values
                For i As Integer = 0 To values.Length - 1
                    m_Values(i) = table.FromStore(i, values(i))
                Next
            End If
        End Sub

        Public ReadOnly Property Fields() As IFields Implements IRow.Fields, IRowBuffer.Fields
            Get
                Return m_Table.Fields
            End Get
        End Property

        Public Overridable Property Value(ByVal index As Integer) As Object Implements IRow.Value, IRowBuffer.Value
            Get
                Return m_Values(index)
            End Get
            Set(ByVal value As Object)
                m_Values(index) = value
            End Set
        End Property

        Public ReadOnly Property OID() As Integer Implements IRow.OID
            Get
                Dim i As Integer = m_Table.FindField(m_Table.OIDFieldName)
                If i < 0 OrElse m_Values(i) Is Nothing OrElse TypeOf m_Values(i) Is DBNull Then Return -1
                Return CInt(m_Values(i))
            End Get
        End Property

        Friend ReadOnly Property Values() As Object()
            Get
                Return m_Values
            End Get
        End Property

        Public Sub Store() Implements IRow.Store
            Dim iOID As Integer = m_Table.Fields.FindField(m_Table.OIDFieldName)
            Dim names As New List(Of String)
            Dim args As New List(Of Object)
            For i As Integer = 0 To m_Values.Length - 1
                If i = iOID Then Continue For
                names.Add("[" & m_Table.Fields.Field(i).Name & "]")
                args.Add(m_Table.ToStore(i, m_Values(i)))
            Next
            If m_IsNew Then
                Dim ps As New List(Of String)
                For i As Integer = 0 To args.Count - 1
                    ps.Add("@p" & i)
                Next
                If iOID >= 0 Then
                    names.Add("[" & m_Table.OIDFieldName & "]")
                    ps.Add("(SELECT COALESCE(MAX([" & m_Table.OIDFieldName & "]) + 1, " & m_Table.m_Store.FirstOID & ") FROM [" & m_Table.Name & "])")
                End If
                Dim iRowID As Long = m_Table.m_Store.Insert(m_Table.Name, "INSERT INTO [" & m_Table.Name & "] (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", ps) & ")", args.ToArray())
                If iOID >= 0 Then m_Values(iOID) = CInt(iRowID)
                m_IsNew = False
            Else
                Dim sets As New List(Of String)
                For i As Integer = 0 To names.Count - 1
                    sets.Add(names(i) & " = @p" & i)
                Next
                args.Add(m_Values(iOID))
                m_Table.m_Store.Execute(m_Table.Name, "UPDATE [" & m_Table.Name & "] SET " & String.Join(", ", sets) & " WHERE [" & m_Table.OIDFieldName & "] = @p" & names.Count, args.ToArray())
            End If
        End Sub

        Public Sub Delete() Implements IRow.Delete
            m_Table.m_Store.Execute(m_Table.Name, "DELETE FROM [" & m_Table.Name & "] WHERE [" & m_Table.OIDFieldName & "] = @p0", m_Values(m_Table.FindField(m_Table.OIDFieldName)))
        End Sub
    End Class

    ''' <summary>
    ''' A search, update or insert cursor on a table or feature class. The rows are read when the
    ''' cursor is made; every change goes straight to the data.
    ''' </summary>
    Public Class Cursor
        Implements ICursor, IFeatureCursor
        Friend ReadOnly m_Table As Table
        Friend ReadOnly m_Rows As List(Of Object())
        Private m_Pos As Integer
        Private m_Current As Row

        Friend Sub New(ByVal table As Table, ByVal rows As List(Of Object()))
            m_Table = table
            m_Rows = rows
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ICursor.Fields, IFeatureCursor.Fields
            Get
                Return m_Table.Fields
            End Get
        End Property

        Public Function FindField(ByVal name As String) As Integer Implements ICursor.FindField, IFeatureCursor.FindField
            Return m_Table.FindField(name)
        End Function

        Public Function NextRow() As IRow Implements ICursor.NextRow
            If m_Pos >= m_Rows.Count Then Return Nothing
            m_Pos += 1
            m_Current = m_Table.NewRow(CType(m_Rows(m_Pos - 1).Clone(), Object()))
            Return m_Current
        End Function

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return CType(NextRow(), IFeature)
        End Function

        Public Sub InsertRow(ByVal buffer As IRow) Implements ICursor.InsertRow
            m_Table.InsertCopy(buffer)
        End Sub

        Public Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Return m_Table.InsertCopy(buffer)
        End Function

        Public Sub UpdateRow(ByVal row As IRow) Implements ICursor.UpdateRow
            row.Store()
        End Sub

        Public Sub UpdateFeature(ByVal feature As IFeature) Implements IFeatureCursor.UpdateFeature
            feature.Store()
        End Sub

        Public Sub DeleteRow() Implements ICursor.DeleteRow, IFeatureCursor.DeleteFeature
            m_Current.Delete()
        End Sub

        ''' <summary>Nothing waits in a buffer: every insert is written at once.</summary>
        Public Sub Flush() Implements ICursor.Flush, IFeatureCursor.Flush
        End Sub
    End Class

    Public Class SelectionSet
        Implements ISelectionSet, IEnumIDs
        Private ReadOnly m_Table As Table
        Private ReadOnly m_IDs As New List(Of Integer)
        Private m_Pos As Integer

        Friend Sub New(ByVal table As Table)
            m_Table = table
        End Sub

        Public Sub Add(ByVal OID As Integer) Implements ISelectionSet.Add
            If Not m_IDs.Contains(OID) Then m_IDs.Add(OID)
        End Sub
        Public ReadOnly Property Count() As Integer Implements ISelectionSet.Count
            Get
                Return m_IDs.Count
            End Get
        End Property
        ''' <summary>
        ''' IDs gives back this set itself with its position reset to the start. So two enumerations
        ''' taken from one set share a single position, and a new IDs call restarts any enumeration
        ''' already under way. In ArcObjects each call returns its own enumerator.
        ''' </summary>
        Public ReadOnly Property IDs() As IEnumIDs Implements ISelectionSet.IDs
            Get
                m_Pos = 0
                Return Me
            End Get
        End Property
        Public Function [Next]() As Integer Implements IEnumIDs.Next
            If m_Pos >= m_IDs.Count Then Return -1
            m_Pos += 1
            Return m_IDs(m_Pos - 1)
        End Function
        Public Sub Reset() Implements IEnumIDs.Reset
            m_Pos = 0
        End Sub
        Public Sub Refresh() Implements ISelectionSet.Refresh
        End Sub
        ''' <summary>Drops count IDs: OIDList is an array of them, or (as the parts pass it, the
        ''' first element of ArcObjects' ID list) a single ID.</summary>
        Public Sub RemoveList(ByVal count As Integer, ByVal OIDList As Object) Implements ISelectionSet.RemoveList
            If Not TypeOf OIDList Is System.Array Then OIDList = New Integer() {CInt(OIDList)}
            For i As Integer = 0 To count - 1
                m_IDs.Remove(CInt(OIDList(i)))
            Next
        End Sub

        ''' <summary>The rows (as read from the store) of the selection that queryFilter takes.</summary>
        Private Function SelectedRows(ByVal queryFilter As IQueryFilter) As List(Of Object())
            Dim rows As New List(Of Object())
            Dim iOID As Integer = m_Table.FindField(m_Table.OIDFieldName)
            For Each r As Object() In m_Table.ReadRows(queryFilter)
                If m_IDs.Contains(CInt(r(iOID))) Then rows.Add(r)
            Next
            Return rows
        End Function

        ''' <summary>
        ''' recycling is ignored here as in Table.Search, so the cursor makes a new row object for
        ''' every NextRow.
        ''' </summary>
        Public Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As ICursor) Implements ISelectionSet.Search
            cursor = New Cursor(m_Table, SelectedRows(queryFilter))
        End Sub

        ''' <summary>
        ''' As in Table.Select, selType and selectionContainer are ignored, and the new selection is
        ''' again a plain list of OIDs.
        ''' </summary>
        Public Function [Select](ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements ISelectionSet.Select
            Dim pSelSet As New SelectionSet(m_Table)
            Dim iOID As Integer = m_Table.FindField(m_Table.OIDFieldName)
            For Each r As Object() In SelectedRows(queryFilter)
                pSelSet.Add(CInt(r(iOID)))
                If selOption = esriSelectionOption.esriSelectionOptionOnlyOne Then Exit For
            Next
            Return pSelSet
        End Function
    End Class

    Public Class EnumDataset
        Implements IEnumDataset
        Private ReadOnly m_Items As List(Of IDataset)
        Private m_Pos As Integer
        Friend Sub New(ByVal items As List(Of IDataset))
            m_Items = items
        End Sub
        Public Function [Next]() As IDataset Implements IEnumDataset.Next
            If m_Pos >= m_Items.Count Then Return Nothing
            m_Pos += 1
            Return m_Items(m_Pos - 1)
        End Function
        Public Sub Reset() Implements IEnumDataset.Reset
            m_Pos = 0
        End Sub
    End Class

End Namespace
