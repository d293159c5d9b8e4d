' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): tables, rows, cursors, fields, selections and
' names of a personal geodatabase, kept as tables of an SQLite file (the same file the OleDb
' replacement opens).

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
    End Class

    Public Class QueryFilter
        Implements IQueryFilter
        Public Property SubFields() As String = "*" Implements IQueryFilter.SubFields
        Public Property WhereClause() As String = "" Implements IQueryFilter.WhereClause
    End Class

    Public Class WorkspaceName
        Implements IWorkspaceName, IName
        Public ReadOnly Property BrowseName() As String Implements IWorkspaceName.BrowseName
            Get
                Return Path.GetFileName(PathName)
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
        Public Function Open() As Object Implements IName.Open
            Return New DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(PathName, 0)
        End Function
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
    End Class

    ''' <summary>A table of an SQLite-backed workspace.</summary>
    Public Class Table
        Implements ITable, IDataset
        Friend ReadOnly m_Workspace As DataSourcesGDB.AccessWorkspace
        Private ReadOnly m_Name As String
        Private m_Fields As Fields

        Friend Sub New(ByVal workspace As DataSourcesGDB.AccessWorkspace, ByVal name As String)
            m_Workspace = workspace
            m_Name = name
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ITable.Fields
            Get
                If m_Fields Is Nothing Then m_Fields = m_Workspace.ReadFields(m_Name)
                Return m_Fields
            End Get
        End Property

        Friend ReadOnly Property OIDFieldName() As String
            Get
                For i As Integer = 0 To Fields.FieldCount - 1
                    If Fields.Field(i).Type = esriFieldType.esriFieldTypeOID Then Return Fields.Field(i).Name
                Next
                Return "rowid"
            End Get
        End Property

        Public Function FindField(ByVal name As String) As Integer Implements ITable.FindField
            Return Fields.FindField(name)
        End Function

        Public Sub AddField(ByVal field As IField) Implements ITable.AddField
            m_Workspace.Execute("ALTER TABLE [" & m_Name & "] ADD COLUMN " & DataSourcesGDB.AccessWorkspace.ColumnDef(field))
            m_Fields = Nothing
        End Sub

        Public ReadOnly Property CreateRow() As IRow Implements ITable.CreateRow
            Get
                Return New Row(Me, Nothing)
            End Get
        End Property

        Public Function CreateRowBuffer() As IRow Implements ITable.CreateRowBuffer
            Return New Row(Me, Nothing)
        End Function

        Friend Function Where(ByVal queryFilter As IQueryFilter) As String
            If queryFilter Is Nothing OrElse String.IsNullOrEmpty(queryFilter.WhereClause) Then Return ""
            Return " WHERE " & queryFilter.WhereClause
        End Function

        Public Sub DeleteSearchedRows(ByVal queryFilter As IQueryFilter) Implements ITable.DeleteSearchedRows
            m_Workspace.Execute("DELETE FROM [" & m_Name & "]" & Where(queryFilter))
        End Sub

        Public Function GetRow(ByVal OID As Integer) As IRow Implements ITable.GetRow
            Dim rows As List(Of Object()) = m_Workspace.Query("SELECT * FROM [" & m_Name & "] WHERE [" & OIDFieldName & "] = @p0", OID)
            If rows.Count = 0 Then Throw New ArgumentException("No row with OID " & OID & " in " & m_Name)
            Return New Row(Me, rows(0))
        End Function

        Public Function Insert(ByVal useBuffering As Boolean) As ICursor Implements ITable.Insert
            Return New Cursor(Me, New List(Of Object()))
        End Function

        Public Function RowCount(ByVal queryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return CInt(m_Workspace.Query("SELECT COUNT(*) FROM [" & m_Name & "]" & Where(queryFilter))(0)(0))
        End Function

        Public Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Search
            Return New Cursor(Me, m_Workspace.Query("SELECT * FROM [" & m_Name & "]" & Where(queryFilter)))
        End Function

        Public Function [Select](ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements ITable.Select
            Dim pSelSet As New SelectionSet(Me)
            For Each r As Object() In m_Workspace.Query("SELECT [" & OIDFieldName & "] FROM [" & m_Name & "]" & Where(queryFilter))
                pSelSet.Add(CInt(r(0)))
                If selOption = esriSelectionOption.esriSelectionOptionOnlyOne Then Exit For
            Next
            Return pSelSet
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
            m_Workspace.Execute("DROP TABLE [" & m_Name & "]")
        End Sub
        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Dim pName As New TableName
                pName.Name = m_Name
                pName.WorkspaceName = m_Workspace.FullName
                Return pName
            End Get
        End Property
        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property Type() As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTTable
            End Get
        End Property
        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return m_Workspace
            End Get
        End Property
    End Class

    ''' <summary>A row of a table; a new row (no values read) is inserted by Store.</summary>
    Public Class Row
        Implements IRow
        Private ReadOnly m_Table As Table
        Private ReadOnly m_Values As Object()
        Private m_IsNew As Boolean

        Friend Sub New(ByVal table As Table, ByVal values As Object())
            m_Table = table
            m_IsNew = values Is Nothing
            m_Values = If(values, New Object(table.Fields.FieldCount - 1) {})
        End Sub

        Public ReadOnly Property Fields() As IFields Implements IRow.Fields
            Get
                Return m_Table.Fields
            End Get
        End Property

        Public Property Value(ByVal index As Integer) As Object Implements IRow.Value
            Get
                Return m_Values(index)
            End Get
            Set(ByVal value As Object)
                m_Values(index) = value
            End Set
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
                args.Add(m_Values(i))
            Next
            If m_IsNew Then
                Dim ps As New List(Of String)
                For i As Integer = 0 To args.Count - 1
                    ps.Add("@p" & i)
                Next
                m_Table.m_Workspace.Execute("INSERT INTO [" & m_Table.Name & "] (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", ps) & ")", args.ToArray())
                If iOID >= 0 Then m_Values(iOID) = CInt(m_Table.m_Workspace.Query("SELECT last_insert_rowid()")(0)(0))
                m_IsNew = False
            Else
                Dim sets As New List(Of String)
                For i As Integer = 0 To names.Count - 1
                    sets.Add(names(i) & " = @p" & i)
                Next
                args.Add(m_Values(iOID))
                m_Table.m_Workspace.Execute("UPDATE [" & m_Table.Name & "] SET " & String.Join(", ", sets) & " WHERE [" & m_Table.OIDFieldName & "] = @p" & names.Count, args.ToArray())
            End If
        End Sub
    End Class

    Public Class Cursor
        Implements ICursor
        Private ReadOnly m_Table As Table
        Private ReadOnly m_Rows As List(Of Object())
        Private m_Pos As Integer

        Friend Sub New(ByVal table As Table, ByVal rows As List(Of Object()))
            m_Table = table
            m_Rows = rows
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ICursor.Fields
            Get
                Return m_Table.Fields
            End Get
        End Property

        Public Function NextRow() As IRow Implements ICursor.NextRow
            If m_Pos >= m_Rows.Count Then Return Nothing
            m_Pos += 1
            Return New Row(m_Table, m_Rows(m_Pos - 1))
        End Function

        Public Sub InsertRow(ByVal buffer As IRow) Implements ICursor.InsertRow
            Dim pRow As New Row(m_Table, Nothing)
            For i As Integer = 0 To m_Table.Fields.FieldCount - 1
                pRow.Value(i) = buffer.Value(i)
            Next
            pRow.Store()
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
        Public Sub RemoveList(ByVal count As Integer, ByVal OIDList As Object) Implements ISelectionSet.RemoveList
            For i As Integer = 0 To count - 1
                m_IDs.Remove(CInt(OIDList(i)))
            Next
        End Sub
        Public Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As ICursor) Implements ISelectionSet.Search
            Dim rows As New List(Of Object())
            Dim iOID As Integer = m_Table.FindField(m_Table.OIDFieldName)
            Dim pCursor As ICursor = m_Table.Search(queryFilter, recycling)
            Dim pRow As Row = pCursor.NextRow
            While pRow IsNot Nothing
                If m_IDs.Contains(CInt(pRow.Value(iOID))) Then rows.Add(pRow.Values)
                pRow = pCursor.NextRow
            End While
            cursor = New Cursor(m_Table, rows)
        End Sub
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
