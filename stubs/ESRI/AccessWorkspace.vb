' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesGDB): the personal geodatabase (.mdb) workspace,
' kept as an SQLite file: tables and feature classes are tables of the file (the same file the
' OleDb replacement opens), shapes are WKB in a BLOB column, and the catalogue tables
' GDB_FeatureClasses and GDB_FeatureDatasets record each feature class's shape field, shape type,
' spatial reference (.prj text) and feature dataset. Rasters are kept by RasterStore.

Imports System.Data
Imports System.IO
Imports Mono.Data.Sqlite
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster

Namespace ESRI.ArcGIS.DataSourcesGDB

    <System.Runtime.InteropServices.ProgId("esriDataSourcesGDB.AccessWorkspaceFactory")>
    Public Class AccessWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>Creates an empty geodatabase sDir\sName(.mdb) and returns its name.</summary>
        Public Function Create(ByVal sDir As String, ByVal sName As String, ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            If Not sName.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) Then sName &= ".mdb"
            Dim sPath As String = sDir.TrimEnd("\"c, "/"c) & "\" & sName
            If File.Exists(AccessWorkspace.LocalPath(sPath)) Then Throw New IOException("The geodatabase " & sPath & " already exists.")
            Using cn As New SqliteConnection("Data Source=" & AccessWorkspace.LocalPath(sPath))
                cn.Open()
                Using cmd As New SqliteCommand("CREATE TABLE GDB_Items (Name TEXT)", cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Dim pName As New WorkspaceName
            pName.PathName = sPath
            Return pName
        End Function

        ''' <summary>A workspace's connection properties from its path (DATABASE).</summary>
        Public Function ReadConnectionPropertiesFromFile(ByVal fileName As String) As IPropertySet Implements IWorkspaceFactory.ReadConnectionPropertiesFromFile
            Dim pPropertySet As IPropertySet = New PropertySet
            pPropertySet.SetProperty("DATABASE", fileName)
            Return pPropertySet
        End Function

        Public Function IsWorkspace(ByVal fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Dim sPath As String = AccessWorkspace.LocalPath(fileName)
            If Not File.Exists(sPath) Then Return False
            Using fs As FileStream = File.OpenRead(sPath)
                Dim header(15) As Byte
                ' Only a file that begins with the SQLite header counts as a geodatabase here, so
                ' a real Access .mdb file gives False, unlike ArcObjects, where a personal
                ' geodatabase is a Jet database.
                Return fs.Read(header, 0, 16) = 16 AndAlso Text.Encoding.ASCII.GetString(header, 0, 15) = "SQLite format 3"
            End Using
        End Function

        Public Function Open(ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Return OpenFromFile(CType(connectionProperties, IPropertySet).GetProperty("DATABASE"), hWnd)
        End Function

        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If Not IsWorkspace(fileName) Then Throw New IOException("Not a personal geodatabase: " & fileName)
            Return New AccessWorkspace(fileName)
        End Function
    End Class

    Public Class AccessWorkspaceFactoryClass
        Inherits AccessWorkspaceFactory
    End Class

    ''' <summary>The tables of an .mdb file; dropping or renaming a feature class also updates the catalogue.</summary>
    Friend Class MdbStore
        Inherits SqlStore
        Private ReadOnly m_Path As String

        Friend Sub New(ByVal sPath As String)
            m_Path = sPath
        End Sub

        Protected Overrides Function Open() As SqliteConnection
            Dim cn As New SqliteConnection("Data Source=" & m_Path)
            cn.Open()
            Return cn
        End Function

        Friend Overrides Sub DropTable(ByVal sName As String)
            MyBase.DropTable(sName)
            If TableNamed("GDB_FeatureClasses") IsNot Nothing Then Execute("", "DELETE FROM GDB_FeatureClasses WHERE Name = @p0", sName)
        End Sub

        Friend Overrides Sub SetPrj(ByVal sTable As String, ByVal sPrj As String)
            Execute("", "UPDATE GDB_FeatureClasses SET Prj = @p0 WHERE Name = @p1", sPrj, sTable)
        End Sub

        Friend Overrides Sub RenameTable(ByVal sOld As String, ByVal sNew As String)
            MyBase.RenameTable(sOld, sNew)
            If TableNamed("GDB_FeatureClasses") IsNot Nothing Then Execute("", "UPDATE GDB_FeatureClasses SET Name = @p0 WHERE Name = @p1", sNew, sOld)
        End Sub
    End Class

    ''' <summary>The edit session of a workspace kept in a file or folder: it only records that it is
    ''' open (a session belongs to the file, not to one open workspace); every write goes straight
    ''' to the file.</summary>
    Public MustInherit Class FileWorkspaceEdit
        Implements IWorkspaceEdit

        Private Shared ReadOnly s_Editing As New HashSet(Of String)

        ''' <summary>The local path of the workspace's file or folder.</summary>
        Protected MustOverride ReadOnly Property EditKey() As String

        ''' <summary>
        ''' withUndoRedo is ignored and no undo or redo stack is kept, unlike ArcObjects, where a
        ''' session started with it true can undo and redo its edit operations.
        ''' </summary>
        Public Sub StartEditing(ByVal withUndoRedo As Boolean) Implements IWorkspaceEdit.StartEditing
            s_Editing.Add(EditKey)
        End Sub
        ''' <summary>
        ''' saveEdits is ignored: the writes made during the session are already in the file, so
        ''' StopEditing(False) keeps them, unlike ArcObjects, which throws the session's edits away.
        ''' </summary>
        Public Sub StopEditing(ByVal saveEdits As Boolean) Implements IWorkspaceEdit.StopEditing
            s_Editing.Remove(EditKey)
        End Sub
        Public Sub StartEditOperation() Implements IWorkspaceEdit.StartEditOperation
        End Sub
        Public Sub StopEditOperation() Implements IWorkspaceEdit.StopEditOperation
        End Sub
        ''' <summary>
        ''' The body is empty, so an aborted operation's writes stay in the file, unlike ArcObjects,
        ''' which rolls back the edits made since StartEditOperation.
        ''' </summary>
        Public Sub AbortEditOperation() Implements IWorkspaceEdit.AbortEditOperation
        End Sub
        ''' <summary>
        ''' Always False in this stub, even after writes, where ArcObjects reports True once the
        ''' session holds edits that have not been saved.
        ''' </summary>
        Public Sub HasEdits(ByRef hasEdits As Boolean) Implements IWorkspaceEdit.HasEdits
            hasEdits = False
        End Sub
        Public Sub HasRedos(ByRef hasRedos As Boolean) Implements IWorkspaceEdit.HasRedos
            hasRedos = False
        End Sub
        Public Sub HasUndos(ByRef hasUndos As Boolean) Implements IWorkspaceEdit.HasUndos
            hasUndos = False
        End Sub
        Public ReadOnly Property IsBeingEdited() As Boolean Implements IWorkspaceEdit.IsBeingEdited
            Get
                Return s_Editing.Contains(EditKey)
            End Get
        End Property
    End Class

    ''' <summary>An open personal geodatabase.</summary>
    Public Class AccessWorkspace
        Inherits FileWorkspaceEdit
        Implements IWorkspace, IFeatureWorkspace, IWorkspace2, IDataset, IRasterWorkspaceEx

        Private ReadOnly m_Path As String
        Friend ReadOnly m_Store As MdbStore

        Protected Overrides ReadOnly Property EditKey() As String
            Get
                Return LocalPath(m_Path)
            End Get
        End Property

        ''' <summary>sPath is kept as the code gave it (PathName gives it back); files are reached through LocalPath.</summary>
        Friend Sub New(ByVal sPath As String)
            m_Path = sPath
            m_Store = New MdbStore(LocalPath(sPath))
        End Sub

        ''' <summary>The code writes Windows paths; SQLite needs this system's separators.</summary>
        Public Shared Function LocalPath(ByVal sPath As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then Return sPath.Replace("\"c, "/"c)
            Return sPath
        End Function

        Friend Sub Execute(ByVal sql As String, ByVal ParamArray args As Object())
            m_Store.Execute("", sql, args)
        End Sub

        Friend Function Query(ByVal sql As String, ByVal ParamArray args As Object()) As List(Of Object())
            Return m_Store.Query(sql, args)
        End Function

        ''' <summary>The catalogue row (Name, FeatureDataset, ShapeField, ShapeType, Prj) of feature class sName, or Nothing.</summary>
        Private Function FeatureClassEntry(ByVal sName As String) As Object()
            If m_Store.TableNamed("GDB_FeatureClasses") Is Nothing Then Return Nothing
            Dim rows As List(Of Object()) = Query("SELECT Name, FeatureDataset, ShapeField, ShapeType, Prj FROM GDB_FeatureClasses WHERE Name = @p0", sName)
            If rows.Count = 0 Then Return Nothing
            Return rows(0)
        End Function

        ''' <summary>The catalogue rows (Name, Prj) of the feature datasets.</summary>
        Private Function FeatureDatasetEntries() As List(Of Object())
            If m_Store.TableNamed("GDB_FeatureDatasets") Is Nothing Then Return New List(Of Object())
            Return Query("SELECT Name, Prj FROM GDB_FeatureDatasets ORDER BY Name")
        End Function

        Private Sub EnsureCatalogue()
            Execute("CREATE TABLE IF NOT EXISTS GDB_FeatureClasses (Name TEXT COLLATE NOCASE, FeatureDataset TEXT COLLATE NOCASE, ShapeField TEXT, ShapeType INTEGER, Prj TEXT)")
            Execute("CREATE TABLE IF NOT EXISTS GDB_FeatureDatasets (Name TEXT COLLATE NOCASE, Prj TEXT)")
        End Sub

        Private Function FeatureClassOf(ByVal entry As Object()) As FeatureClass
            Return New FeatureClass(m_Store, Me, CStr(entry(0)), CStr(entry(2)), CType(CInt(entry(3)), esriGeometryType), If(TypeOf entry(4) Is String, CStr(entry(4)), ""), If(TypeOf entry(1) Is String, CStr(entry(1)), ""))
        End Function

        ''' <summary>The feature classes of feature dataset sDataset ("" for those outside any dataset).</summary>
        Friend Function FeatureClassesIn(ByVal sDataset As String) As List(Of IDataset)
            Dim items As New List(Of IDataset)
            If m_Store.TableNamed("GDB_FeatureClasses") Is Nothing Then Return items
            For Each r As Object() In Query("SELECT Name, FeatureDataset, ShapeField, ShapeType, Prj FROM GDB_FeatureClasses WHERE COALESCE(FeatureDataset, '') = @p0 ORDER BY Name", sDataset)
                items.Add(FeatureClassOf(r))
            Next
            Return items
        End Function

        Public Function NameExists(ByVal type As esriDatasetType, ByVal name As String) As Boolean Implements IWorkspace2.NameExists
            Select Case type
                Case esriDatasetType.esriDTFeatureClass
                    Return FeatureClassEntry(name) IsNot Nothing
                Case esriDatasetType.esriDTFeatureDataset
                    Return FeatureDatasetEntries().Exists(Function(r) String.Equals(CStr(r(0)), name, StringComparison.OrdinalIgnoreCase))
                Case esriDatasetType.esriDTRasterDataset
                    Return RasterStore.NamesInMdb(m_Path).Exists(Function(s) String.Equals(s, name, StringComparison.OrdinalIgnoreCase))
            End Select
            Return m_Store.TableNamed(name) IsNot Nothing
        End Function

        ''' <summary>
        ''' CLSID, EXTCLSID and configKeyword are ignored here; the table is a plain SQLite table
        ''' built from the fields alone.
        ''' </summary>
        Public Function CreateTable(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal configKeyword As String) As ITable Implements IFeatureWorkspace.CreateTable
            If m_Store.TableNamed(name) IsNot Nothing Then Throw New ArgumentException("The table " & name & " already exists.")
            Dim cols As New List(Of String)
            For i As Integer = 0 To fields.FieldCount - 1
                cols.Add(SqlStore.ColumnDef(fields.Field(i)))
            Next
            Execute("CREATE TABLE [" & name & "] (" & String.Join(", ", cols) & ")")
            Return New Table(m_Store, Me, name)
        End Function

        Public Function OpenTable(ByVal name As String) As ITable Implements IFeatureWorkspace.OpenTable
            Dim entry As Object() = FeatureClassEntry(name)
            If entry IsNot Nothing Then Return FeatureClassOf(entry)
            Dim sName As String = m_Store.TableNamed(name)
            If sName Is Nothing Then Throw New ArgumentException("The table " & name & " was not found in " & m_Path)
            Return New Table(m_Store, Me, sName)
        End Function

        ''' <summary>
        ''' CLSID, EXTCLSID, featureType and configKeyword are dropped here, so every feature class
        ''' is created the same way whatever feature type is asked for, unlike ArcObjects, which
        ''' uses featureType to make annotation or dimension classes.
        ''' </summary>
        Public Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal featureType As Object, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Return CreateFeatureClassIn("", "", name, fields, shapeFieldName)
        End Function

        ''' <summary>
        ''' Creates feature class sName (in feature dataset sDataset, whose spatial reference sDatasetPrj
        ''' it takes, or outside any dataset when sDataset is ""): an OBJECTID column when the fields
        ''' have no object ID (a shapefile's FID becomes OBJECTID), the shape column, the fields, and
        ''' its catalogue row.
        ''' </summary>
        Friend Function CreateFeatureClassIn(ByVal sDataset As String, ByVal sDatasetPrj As String, ByVal sName As String, ByVal fields As IFields, ByVal shapeFieldName As String) As IFeatureClass
            If m_Store.TableNamed(sName) IsNot Nothing Then Throw New ArgumentException("The feature class " & sName & " already exists.")
            Dim cols As New List(Of String)
            Dim sShapeField As String = shapeFieldName
            Dim eShapeType As esriGeometryType = esriGeometryType.esriGeometryPolygon
            Dim sPrj As String = sDatasetPrj
            Dim bHasOID As Boolean = False
            For i As Integer = 0 To fields.FieldCount - 1
                Dim pField As IField = fields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeOID Then
                    bHasOID = True
                    If String.Equals(pField.Name, "FID", StringComparison.OrdinalIgnoreCase) Then
                        Dim pOID As New Field
                        pOID.Name = "OBJECTID"
                        pOID.Type = esriFieldType.esriFieldTypeOID
                        pField = pOID
                    End If
                End If
                If pField.Type = esriFieldType.esriFieldTypeGeometry Then
                    sShapeField = pField.Name
                    If pField.GeometryDef IsNot Nothing Then
                        eShapeType = GeometryDef.ShapeTypeOf(pField.GeometryDef)
                        If sDataset = "" Then sPrj = GeometryConvert.PrjOf(GeometryDef.SpatialReferenceOf(pField.GeometryDef))
                    End If
                End If
                cols.Add(SqlStore.ColumnDef(pField))
            Next
            If Not bHasOID Then cols.Insert(0, "[OBJECTID] INTEGER PRIMARY KEY AUTOINCREMENT")
            ' The geodatabase measures lines and polygons itself.
            If (eShapeType = esriGeometryType.esriGeometryPolyline OrElse eShapeType = esriGeometryType.esriGeometryPolygon) AndAlso fields.FindField("Shape_Length") < 0 Then cols.Add("[Shape_Length] DOUBLE")
            If eShapeType = esriGeometryType.esriGeometryPolygon AndAlso fields.FindField("Shape_Area") < 0 Then cols.Add("[Shape_Area] DOUBLE")
            EnsureCatalogue()
            Execute("CREATE TABLE [" & sName & "] (" & String.Join(", ", cols) & ")")
            Execute("INSERT INTO GDB_FeatureClasses (Name, FeatureDataset, ShapeField, ShapeType, Prj) VALUES (@p0, @p1, @p2, @p3, @p4)", sName, sDataset, sShapeField, CInt(eShapeType), sPrj)
            Return OpenFeatureClass(sName)
        End Function

        Public Function OpenFeatureClass(ByVal name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Dim entry As Object() = FeatureClassEntry(name)
            If entry Is Nothing Then Throw New ArgumentException("The feature class " & name & " was not found in " & m_Path)
            Return FeatureClassOf(entry)
        End Function

        Public Function CreateFeatureDataset(ByVal name As String, ByVal spatialReference As ISpatialReference) As IFeatureDataset Implements IFeatureWorkspace.CreateFeatureDataset
            If NameExists(esriDatasetType.esriDTFeatureDataset, name) Then Throw New ArgumentException("The feature dataset " & name & " already exists.")
            EnsureCatalogue()
            Execute("INSERT INTO GDB_FeatureDatasets (Name, Prj) VALUES (@p0, @p1)", name, GeometryConvert.PrjOf(spatialReference))
            Return OpenFeatureDataset(name)
        End Function

        Public Function OpenFeatureDataset(ByVal name As String) As IFeatureDataset Implements IFeatureWorkspace.OpenFeatureDataset
            For Each r As Object() In FeatureDatasetEntries()
                If String.Equals(CStr(r(0)), name, StringComparison.OrdinalIgnoreCase) Then Return New FeatureDataset(Me, CStr(r(0)), If(TypeOf r(1) Is String, CStr(r(1)), ""))
            Next
            Throw New ArgumentException("The feature dataset " & name & " was not found in " & m_Path)
        End Function

        ''' <summary>Removes feature dataset sName from the catalogue (its feature classes are deleted by the caller).</summary>
        Friend Sub DropFeatureDataset(ByVal sName As String)
            Execute("DELETE FROM GDB_FeatureDatasets WHERE Name = @p0", sName)
        End Sub

        Friend Sub RenameFeatureDataset(ByVal sOld As String, ByVal sNew As String)
            Execute("UPDATE GDB_FeatureDatasets SET Name = @p0 WHERE Name = @p1", sNew, sOld)
            Execute("UPDATE GDB_FeatureClasses SET FeatureDataset = @p0 WHERE FeatureDataset = @p1", sNew, sOld)
        End Sub

        ''' <summary>Tables, feature classes outside feature datasets, feature datasets and rasters of the geodatabase.</summary>
        Public Function Datasets(ByVal datasetType As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Dim items As New List(Of IDataset)
            Dim bAny As Boolean = datasetType = esriDatasetType.esriDTAny
            If bAny OrElse datasetType = esriDatasetType.esriDTFeatureDataset Then
                For Each r As Object() In FeatureDatasetEntries()
                    items.Add(New FeatureDataset(Me, CStr(r(0)), If(TypeOf r(1) Is String, CStr(r(1)), "")))
                Next
            End If
            If bAny OrElse datasetType = esriDatasetType.esriDTFeatureClass Then items.AddRange(FeatureClassesIn(""))
            If bAny OrElse datasetType = esriDatasetType.esriDTTable Then
                For Each r As Object() In Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite_%' AND name NOT LIKE 'GDB_%' ORDER BY name")
                    If FeatureClassEntry(CStr(r(0))) Is Nothing Then items.Add(New Table(m_Store, Me, CStr(r(0))))
                Next
            End If
            If bAny OrElse datasetType = esriDatasetType.esriDTRasterDataset Then
                For Each sName As String In RasterStore.NamesInMdb(m_Path)
                    items.Add(CType(RasterStore.OpenFromMdb(m_Path, sName), Object))
                Next
            End If
            Return New EnumDataset(items)
        End Function

        ''' <summary>The raster sName kept in this geodatabase (RasterStore).</summary>
        Public Function OpenRasterDataset(Optional ByVal name As Object = Nothing) As Object Implements IRasterWorkspaceEx.OpenRasterDataset
            Dim pDataset As RasterDataset = RasterStore.OpenFromMdb(m_Path, CStr(name))
            If pDataset Is Nothing Then Throw New ArgumentException("The raster " & CStr(name) & " was not found in " & m_Path)
            Return pDataset
        End Function

        ''' <summary>The names of the datasets of a type.</summary>
        Public Function DatasetNames(ByVal datasetType As esriDatasetType) As IEnumDatasetName Implements IWorkspace.DatasetNames
            Return New EnumDatasetName(CType(Me, IWorkspace).Datasets(datasetType))
        End Function

        Public ReadOnly Property PathName() As String Implements IWorkspace.PathName
            Get
                Return m_Path
            End Get
        End Property

        Public Function ConnectionProperties() As IPropertySet Implements IWorkspace.ConnectionProperties
            Dim pPropSet As New PropertySet
            pPropSet.SetProperty("DATABASE", m_Path)
            Return pPropSet
        End Function

        Public ReadOnly Property BrowseName() As String Implements IDataset.BrowseName
            Get
                Return IO.Path.GetFileName(LocalPath(m_Path))
            End Get
        End Property
        Public ReadOnly Property CanDelete() As Boolean Implements IDataset.CanDelete
            Get
                Return True
            End Get
        End Property
        Public Sub Delete() Implements IDataset.Delete
            SqliteConnection.ClearAllPools()
            File.Delete(LocalPath(m_Path))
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
                Return IO.Path.GetFileNameWithoutExtension(LocalPath(m_Path))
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
        Public Sub Rename(ByVal name As String) Implements IDataset.Rename
            Throw New NotSupportedException("A geodatabase is renamed as a file.")
        End Sub
    End Class

End Namespace
