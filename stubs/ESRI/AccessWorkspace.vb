' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesGDB): the personal geodatabase (.mdb) workspace,
' kept as an SQLite file: tables are tables of the file, the same file the OleDb replacement opens.

Imports System.Data
Imports System.IO
Imports Mono.Data.Sqlite
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesGDB

    <System.Runtime.InteropServices.ProgId("esriDataSourcesGDB.AccessWorkspaceFactory")>
    Public Class AccessWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>Creates an empty geodatabase sDir\sName(.mdb) and returns its name.</summary>
        Public Function Create(ByVal sDir As String, ByVal sName As String, ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspaceName
            If Not sName.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) Then sName &= ".mdb"
            Dim sPath As String = AccessWorkspace.LocalPath(sDir.TrimEnd("\"c, "/"c) & "/" & sName)
            If File.Exists(sPath) Then Throw New IOException("The geodatabase " & sPath & " already exists.")
            Using cn As New SqliteConnection("Data Source=" & sPath)
                cn.Open()
                Using cmd As New SqliteCommand("CREATE TABLE GDB_Items (Name TEXT)", cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Dim pName As New WorkspaceName
            pName.PathName = sPath
            Return pName
        End Function

        Public Function IsWorkspace(ByVal fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Dim sPath As String = AccessWorkspace.LocalPath(fileName)
            If Not File.Exists(sPath) Then Return False
            Using fs As FileStream = File.OpenRead(sPath)
                Dim header(15) As Byte
                Return fs.Read(header, 0, 16) = 16 AndAlso Text.Encoding.ASCII.GetString(header, 0, 15) = "SQLite format 3"
            End Using
        End Function

        Public Function Open(ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Return OpenFromFile(CType(connectionProperties, IPropertySet).GetProperty("DATABASE"), hWnd)
        End Function

        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If Not IsWorkspace(fileName) Then Throw New IOException("Not a personal geodatabase: " & fileName)
            Return New AccessWorkspace(AccessWorkspace.LocalPath(fileName))
        End Function
    End Class

    Public Class AccessWorkspaceFactoryClass
        Inherits AccessWorkspaceFactory
    End Class

    ''' <summary>An open personal geodatabase.</summary>
    Public Class AccessWorkspace
        Implements IWorkspace, IFeatureWorkspace, IWorkspace2, IDataset

        Private ReadOnly m_Path As String

        Friend Sub New(ByVal sPath As String)
            m_Path = sPath
        End Sub

        ''' <summary>The code writes Windows paths; SQLite needs this system's separators.</summary>
        Public Shared Function LocalPath(ByVal sPath As String) As String
            If Path.DirectorySeparatorChar = "/"c Then Return sPath.Replace("\"c, "/"c)
            Return sPath
        End Function

        Private Function Connect() As SqliteConnection
            Dim cn As New SqliteConnection("Data Source=" & m_Path)
            cn.Open()
            Return cn
        End Function

        Friend Sub Execute(ByVal sql As String, ByVal ParamArray args As Object())
            Using cn As SqliteConnection = Connect(), cmd As New SqliteCommand(sql, cn)
                For i As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Friend Function Query(ByVal sql As String, ByVal ParamArray args As Object()) As List(Of Object())
            Dim rows As New List(Of Object())
            Using cn As SqliteConnection = Connect(), cmd As New SqliteCommand(sql, cn)
                For i As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
                Next
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim values(rd.FieldCount - 1) As Object
                        rd.GetValues(values)
                        rows.Add(values)
                    End While
                End Using
            End Using
            Return rows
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

        Public Function NameExists(ByVal type As esriDatasetType, ByVal name As String) As Boolean Implements IWorkspace2.NameExists
            Return Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", name).Count > 0
        End Function

        Public Function CreateTable(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal configKeyword As String) As ITable Implements IFeatureWorkspace.CreateTable
            If NameExists(esriDatasetType.esriDTTable, name) Then Throw New ArgumentException("The table " & name & " already exists.")
            Dim cols As New List(Of String)
            For i As Integer = 0 To fields.FieldCount - 1
                cols.Add(ColumnDef(fields.Field(i)))
            Next
            Execute("CREATE TABLE [" & name & "] (" & String.Join(", ", cols) & ")")
            Return New Table(Me, name)
        End Function

        Public Function OpenTable(ByVal name As String) As ITable Implements IFeatureWorkspace.OpenTable
            If Not NameExists(esriDatasetType.esriDTTable, name) Then Throw New ArgumentException("The table " & name & " was not found in " & m_Path)
            Return New Table(Me, CStr(Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", name)(0)(0)))
        End Function

        Public Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal featureType As Object, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Throw New NotSupportedException("Feature classes are not kept by this stand-in yet.")
        End Function

        Public Function OpenFeatureClass(ByVal name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Throw New ArgumentException("The feature class " & name & " was not found in " & m_Path)
        End Function

        Public Function OpenFeatureDataset(ByVal name As String) As IFeatureDataset Implements IFeatureWorkspace.OpenFeatureDataset
            Throw New ArgumentException("The feature dataset " & name & " was not found in " & m_Path)
        End Function

        Public Function Datasets(ByVal datasetType As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Dim items As New List(Of IDataset)
            If datasetType = esriDatasetType.esriDTTable OrElse datasetType = esriDatasetType.esriDTAny Then
                For Each r As Object() In Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite_%' AND name <> 'GDB_Items'")
                    items.Add(New Table(Me, CStr(r(0))))
                Next
            End If
            Return New EnumDataset(items)
        End Function

        Public ReadOnly Property PathName() As String Implements IWorkspace.PathName
            Get
                Return m_Path
            End Get
        End Property

        Public ReadOnly Property BrowseName() As String Implements IDataset.BrowseName
            Get
                Return Path.GetFileName(m_Path)
            End Get
        End Property
        Public ReadOnly Property CanDelete() As Boolean Implements IDataset.CanDelete
            Get
                Return True
            End Get
        End Property
        Public Sub Delete() Implements IDataset.Delete
            SqliteConnection.ClearAllPools()
            File.Delete(m_Path)
        End Sub
        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Dim pName As New WorkspaceName
                pName.PathName = m_Path
                Return pName
            End Get
        End Property
        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return Path.GetFileNameWithoutExtension(m_Path)
            End Get
        End Property
        Public ReadOnly Property Type() As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTContainer
            End Get
        End Property
        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return Me
            End Get
        End Property
    End Class

End Namespace
