' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesFile): a shapefile workspace, a folder whose
' shapefiles (.shp/.shx/.dbf and .prj) are feature classes and whose other dBASE files (.dbf) are
' tables. NetTopologySuite.IO.Esri.Shapefile reads a file whole into an in-memory SQLite table
' (FID, Shape as WKB, the attributes), where the code's queries run; after each change the file is
' written back whole.

Imports System.IO
Imports Mono.Data.Sqlite
Imports NetTopologySuite.IO
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NetTopologySuite.IO.Esri.Shapefiles.Writers
Imports NG = NetTopologySuite.Geometries
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>
    ''' One shapefile or dBASE table in memory. There is one store per file, shared by every open
    ''' feature class or table of it; it reads the file again when someone else has written it.
    ''' </summary>
    Friend Class ShapefileStore
        Inherits SqlStore

        Private Shared ReadOnly s_Stores As New Dictionary(Of String, ShapefileStore)
        Private m_Base As String
        Private m_Conn As SqliteConnection
        Private m_Stamp As DateTime
        Private m_ShapeType As ShapeType
        Private m_Prj As String = ""

        Private Sub New(ByVal sBase As String)
            m_Base = sBase
        End Sub

        ''' <summary>The store of the file sBase (.shp or .dbf; local path without extension).</summary>
        Friend Shared Function [Get](ByVal sBase As String) As ShapefileStore
            Dim pStore As ShapefileStore = Nothing
            If Not s_Stores.TryGetValue(sBase, pStore) Then
                pStore = New ShapefileStore(sBase)
                s_Stores(sBase) = pStore
            End If
            Return pStore
        End Function

        ''' <summary>The table name: the file name without extension.</summary>
        Friend ReadOnly Property Name() As String
            Get
                Return IO.Path.GetFileName(m_Base)
            End Get
        End Property

        Friend ReadOnly Property IsShape() As Boolean
            Get
                Return File.Exists(m_Base & ".shp")
            End Get
        End Property

        Friend ReadOnly Property GeometryType() As esriGeometryType
            Get
                Open()
                Return EsriTypeOf(m_ShapeType)
            End Get
        End Property

        Friend ReadOnly Property Prj() As String
            Get
                Open()
                Return m_Prj
            End Get
        End Property

        Friend Overrides ReadOnly Property FirstOID() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>The in-memory table, read from the file when not yet read or when the file changed since.</summary>
        Protected Overrides Function Open() As SqliteConnection
            If m_Conn Is Nothing OrElse File.GetLastWriteTimeUtc(m_Base & ".dbf") <> m_Stamp Then Load()
            Return m_Conn
        End Function

        Protected Overrides Sub Close(ByVal cn As SqliteConnection)
        End Sub

        Protected Overrides Sub Changed(ByVal sTable As String)
            Write()
        End Sub

        Private Sub Run(ByVal sql As String, ByVal ParamArray args As Object())
            Using cmd As New SqliteCommand(sql, m_Conn)
                For i As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>Reads the file into a new in-memory table.</summary>
        Private Sub Load()
            If m_Conn IsNot Nothing Then m_Conn.Dispose()
            m_Conn = New SqliteConnection("Data Source=:memory:")
            m_Conn.Open()
            Dim defs As New List(Of DbfField)
            Dim rows As New List(Of Object())
            If IsShape Then
                m_ShapeType = Shapefile.GetShapeType(m_Base & ".shp")
                Using r As Shapefiles.Readers.ShapefileReader = Shapefile.OpenRead(m_Base & ".shp")
                    defs.AddRange(r.Fields)
                    m_Prj = If(r.Projection, "")
                    Dim bDeleted As Boolean
                    While r.Read(bDeleted)
                        If bDeleted Then Continue While
                        Dim values As New List(Of Object)
                        values.Add(If(r.Geometry Is Nothing OrElse r.Geometry.IsEmpty, CObj(DBNull.Value), New WKBWriter().Write(r.Geometry)))
                        For Each f As DbfField In r.Fields
                            values.Add(FromDbf(f.Value))
                        Next
                        rows.Add(values.ToArray())
                    End While
                End Using
            Else
                Using r As New DbfReader(m_Base & ".dbf")
                    defs.AddRange(r.Fields)
                    Dim bDeleted As Boolean
                    While r.Read(bDeleted)
                        If bDeleted Then Continue While
                        Dim values As New List(Of Object)
                        For Each f As DbfField In r.Fields
                            values.Add(FromDbf(f.Value))
                        Next
                        rows.Add(values.ToArray())
                    End While
                End Using
            End If
            Dim cols As New List(Of String)
            Dim names As New List(Of String)
            Dim pOID As New Field
            pOID.Name = "FID"
            pOID.Type = esriFieldType.esriFieldTypeOID
            cols.Add(ColumnDef(pOID))
            names.Add("[FID]")
            If IsShape Then
                cols.Add("[Shape] BLOB")
                names.Add("[Shape]")
            End If
            For Each d As DbfField In defs
                cols.Add(ColumnDef(FieldOf(d)))
                names.Add("[" & d.Name & "]")
            Next
            Run("CREATE TABLE [" & Name & "] (" & String.Join(", ", cols) & ")")
            For iRow As Integer = 0 To rows.Count - 1
                Dim args As New List(Of Object)
                args.Add(iRow)
                args.AddRange(rows(iRow))
                Dim ps As New List(Of String)
                For i As Integer = 0 To args.Count - 1
                    ps.Add("@p" & i)
                Next
                Run("INSERT INTO [" & Name & "] (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", ps) & ")", args.ToArray())
            Next
            m_Stamp = File.GetLastWriteTimeUtc(m_Base & ".dbf")
        End Sub

        Private Shared Function FromDbf(ByVal v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is Decimal Then Return CDbl(v)
            If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
            Return v
        End Function

        ''' <summary>The field a dBASE field gives: text, whole number, number, date or (logical) small integer.</summary>
        Private Shared Function FieldOf(ByVal d As DbfField) As Field
            Dim pField As New Field
            pField.Name = d.Name
            pField.Length = d.Length
            Select Case d.FieldType
                Case DbfType.Character : pField.Type = esriFieldType.esriFieldTypeString
                Case DbfType.Date : pField.Type = esriFieldType.esriFieldTypeDate
                Case DbfType.Logical : pField.Type = esriFieldType.esriFieldTypeSmallInteger
                Case Else
                    If d.NumericScale = 0 AndAlso d.Length <= 10 Then pField.Type = esriFieldType.esriFieldTypeInteger Else pField.Type = esriFieldType.esriFieldTypeDouble
            End Select
            Return pField
        End Function

        ''' <summary>The dBASE field of a field (names cut to 10 characters).</summary>
        Private Shared Function DbfFieldOf(ByVal pField As IField) As DbfField
            Dim sName As String = StoredName(pField.Name)
            Select Case pField.Type
                Case esriFieldType.esriFieldTypeString : Return New DbfCharacterField(sName, Math.Min(254, Math.Max(1, pField.Length)))
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeOID : Return New DbfNumericInt32Field(sName)
                Case esriFieldType.esriFieldTypeDate : Return New DbfDateField(sName)
                Case Else : Return New DbfNumericDoubleField(sName, 19, 11)
            End Select
        End Function

        ''' <summary>Sets a dBASE field's value; a shapefile keeps no nulls, so a null number is 0 and a null text "".</summary>
        Private Shared Sub SetDbfValue(ByVal d As DbfField, ByVal v As Object)
            Dim bNull As Boolean = v Is Nothing OrElse TypeOf v Is DBNull
            If TypeOf d Is DbfCharacterField Then
                CType(d, DbfCharacterField).StringValue = If(bNull, "", CStr(v))
            ElseIf TypeOf d Is DbfNumericInt32Field Then
                CType(d, DbfNumericInt32Field).NumericValue = If(bNull, 0, CInt(v))
            ElseIf TypeOf d Is DbfDateField Then
                CType(d, DbfDateField).DateValue = If(bNull, CType(Nothing, DateTime?), CDate(v))
            Else
                CType(d, DbfNumericDoubleField).NumericValue = If(bNull, 0.0, CDbl(v))
            End If
        End Sub

        Private Shared Function StoredName(ByVal sName As String) As String
            If sName.Length > 10 Then Return sName.Substring(0, 10)
            Return sName
        End Function

        Friend Overrides Function StoredField(ByVal pField As IField) As IField
            Dim pCopy As New Field
            pCopy.Name = StoredName(pField.Name)
            pCopy.Type = pField.Type
            pCopy.Length = pField.Length
            Return pCopy
        End Function

        ''' <summary>Writes the in-memory table back to the file.</summary>
        Private Sub Write()
            Dim pFields As Fields = ReadFields(Name)
            Dim defs As New List(Of DbfField)
            Dim cols As New List(Of Integer)
            For i As Integer = 0 To pFields.FieldCount - 1
                Dim pField As IField = pFields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                defs.Add(DbfFieldOf(pField))
                cols.Add(i)
            Next
            Dim iShape As Integer = pFields.FindField("Shape")
            Dim rows As List(Of Object()) = Query("SELECT * FROM [" & Name & "] ORDER BY [FID]")
            If IsShape Then
                Dim pOptions As New ShapefileWriterOptions(m_ShapeType, defs.ToArray())
                If m_Prj <> "" Then pOptions.Projection = m_Prj
                Using w As ShapefileWriter = Shapefile.OpenWrite(m_Base & ".shp", pOptions)
                    For Each r As Object() In rows
                        If TypeOf r(iShape) Is Byte() Then w.Geometry = New WKBReader().Read(CType(r(iShape), Byte())) Else w.Geometry = EmptyOf(m_ShapeType)
                        For k As Integer = 0 To cols.Count - 1
                            SetDbfValue(defs(k), r(cols(k)))
                        Next
                        w.Write()
                    Next
                End Using
                If m_Prj = "" AndAlso File.Exists(m_Base & ".prj") Then File.Delete(m_Base & ".prj")
            Else
                Using w As New DbfWriter(m_Base & ".dbf", defs, Nothing)
                    For Each r As Object() In rows
                        For k As Integer = 0 To cols.Count - 1
                            SetDbfValue(defs(k), r(cols(k)))
                        Next
                        w.Write()
                    Next
                End Using
            End If
            m_Stamp = File.GetLastWriteTimeUtc(m_Base & ".dbf")
        End Sub

        Friend Overrides Sub SetPrj(ByVal sTable As String, ByVal sPrj As String)
            Open()
            m_Prj = sPrj
            Write()
        End Sub

        Private Shared ReadOnly s_Extensions As String() = {".shp", ".shx", ".dbf", ".prj", ".cpg", ".sbn", ".sbx", ".shp.xml"}

        ''' <summary>Deletes the files of the table.</summary>
        Friend Overrides Sub DropTable(ByVal sName As String)
            If m_Conn IsNot Nothing Then m_Conn.Dispose()
            m_Conn = Nothing
            For Each sExt As String In s_Extensions
                If File.Exists(m_Base & sExt) Then File.Delete(m_Base & sExt)
            Next
            s_Stores.Remove(m_Base)
        End Sub

        ''' <summary>Renames the files of the table.</summary>
        Friend Overrides Sub RenameTable(ByVal sOld As String, ByVal sNew As String)
            If m_Conn IsNot Nothing Then m_Conn.Dispose()
            m_Conn = Nothing
            Dim sNewBase As String = IO.Path.Combine(IO.Path.GetDirectoryName(m_Base), sNew)
            For Each sExt As String In s_Extensions
                If File.Exists(m_Base & sExt) Then File.Move(m_Base & sExt, sNewBase & sExt)
            Next
            s_Stores.Remove(m_Base)
            m_Base = sNewBase
            s_Stores(m_Base) = Me
        End Sub

        ''' <summary>
        ''' Writes an empty shapefile (bShape) or dBASE table sBase with the attribute fields of
        ''' pFields (object ID and shape fields are the file's own; a file with no attribute gets an
        ''' integer field Id, as a dBASE file needs one).
        ''' </summary>
        Friend Shared Sub CreateFiles(ByVal sBase As String, ByVal pFields As IFields, ByVal bShape As Boolean, ByVal eType As esriGeometryType, ByVal sPrj As String)
            Dim defs As New List(Of DbfField)
            For i As Integer = 0 To pFields.FieldCount - 1
                Dim pField As IField = pFields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                defs.Add(DbfFieldOf(pField))
            Next
            If defs.Count = 0 Then defs.Add(New DbfNumericInt32Field("Id"))
            If bShape Then
                Dim pOptions As New ShapefileWriterOptions(ShapeTypeOf(eType), defs.ToArray())
                If sPrj <> "" Then pOptions.Projection = sPrj
                Using w As ShapefileWriter = Shapefile.OpenWrite(sBase & ".shp", pOptions)
                End Using
            Else
                Using w As New DbfWriter(sBase & ".dbf", defs, Nothing)
                End Using
            End If
            s_Stores.Remove(sBase)
        End Sub

        Private Shared Function ShapeTypeOf(ByVal eType As esriGeometryType) As ShapeType
            Select Case eType
                Case esriGeometryType.esriGeometryPoint : Return ShapeType.Point
                Case esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryLine : Return ShapeType.PolyLine
                ' A multipoint geometry type falls to this case and gives a polygon shapefile in
                ' this stub, unlike ArcObjects, which writes a multipoint shapefile.
                Case Else : Return ShapeType.Polygon
            End Select
        End Function

        Private Shared Function EsriTypeOf(ByVal eType As ShapeType) As esriGeometryType
            Select Case eType
                Case ShapeType.PolyLine, ShapeType.PolyLineM, ShapeType.PolyLineZM : Return esriGeometryType.esriGeometryPolyline
                Case ShapeType.Polygon, ShapeType.PolygonM, ShapeType.PolygonZM : Return esriGeometryType.esriGeometryPolygon
                ' A multipoint shapefile falls to this case and is given as a point feature class
                ' in this stub, unlike ArcObjects, which gives it as multipoint.
                Case Else : Return esriGeometryType.esriGeometryPoint
            End Select
        End Function

        ''' <summary>An empty geometry of the file's shape type (written as a null shape).</summary>
        Private Shared Function EmptyOf(ByVal eType As ShapeType) As NG.Geometry
            Select Case EsriTypeOf(eType)
                Case esriGeometryType.esriGeometryPolyline : Return NG.MultiLineString.Empty
                Case esriGeometryType.esriGeometryPolygon : Return NG.MultiPolygon.Empty
                Case Else : Return NG.Point.Empty
            End Select
        End Function
    End Class

    ''' <summary>A folder of shapefiles and dBASE tables.</summary>
    Public Class ShapefileWorkspace
        Inherits DataSourcesGDB.FileWorkspaceEdit
        Implements IWorkspace, IFeatureWorkspace, IWorkspace2, IDataset

        Private ReadOnly m_Path As String

        ''' <summary>sPath is kept as the code gave it (PathName gives it back).</summary>
        Friend Sub New(ByVal sPath As String)
            m_Path = sPath.TrimEnd("\"c, "/"c)
        End Sub

        Protected Overrides ReadOnly Property EditKey() As String
            Get
                Return Folder
            End Get
        End Property

        Private ReadOnly Property Folder() As String
            Get
                Return DataSourcesGDB.AccessWorkspace.LocalPath(m_Path)
            End Get
        End Property

        ''' <summary>The file (local path without extension) named sName with extension sExt, found in any case; Nothing when none.</summary>
        Private Function FileBase(ByVal sName As String, ByVal sExt As String) As String
            If sName.EndsWith(sExt, StringComparison.OrdinalIgnoreCase) Then sName = sName.Substring(0, sName.Length - sExt.Length)
            For Each sFile As String In Directory.GetFiles(Folder)
                If String.Equals(IO.Path.GetFileName(sFile), sName & sExt, StringComparison.OrdinalIgnoreCase) Then Return sFile.Substring(0, sFile.Length - sExt.Length)
            Next
            Return Nothing
        End Function

        Private Function NewBase(ByVal sName As String, ByVal sExt As String) As String
            If sName.EndsWith(sExt, StringComparison.OrdinalIgnoreCase) Then sName = sName.Substring(0, sName.Length - sExt.Length)
            Return IO.Path.Combine(Folder, sName)
        End Function

        Private Function FeatureClassOf(ByVal sBase As String) As FeatureClass
            Dim pStore As ShapefileStore = ShapefileStore.Get(sBase)
            Return New FeatureClass(pStore, Me, pStore.Name, "Shape", pStore.GeometryType, pStore.Prj, "")
        End Function

        Public Function OpenFeatureClass(ByVal name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Dim sBase As String = FileBase(name, ".shp")
            ' A shapefile that is not in the folder throws FileNotFoundException in this stub,
            ' unlike ArcObjects, which raises a COMException.
            If sBase Is Nothing Then Throw New FileNotFoundException("The shapefile " & name & " was not found in " & m_Path)
            Return FeatureClassOf(sBase)
        End Function

        ''' <summary>A dBASE table, or a shapefile opened as its table.</summary>
        Public Function OpenTable(ByVal name As String) As ITable Implements IFeatureWorkspace.OpenTable
            Dim sBase As String = FileBase(name, ".shp")
            If sBase IsNot Nothing Then Return FeatureClassOf(sBase)
            sBase = FileBase(name, ".dbf")
            If sBase Is Nothing Then Throw New FileNotFoundException("The table " & name & " was not found in " & m_Path)
            Dim pStore As ShapefileStore = ShapefileStore.Get(sBase)
            Return New Table(pStore, Me, pStore.Name)
        End Function

        Public Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal featureType As Object, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            ' A shapefile that already exists throws IOException in this stub, unlike ArcObjects,
            ' which raises a COMException.
            If FileBase(name, ".shp") IsNot Nothing Then Throw New IOException("The shapefile " & name & " already exists in " & m_Path)
            Dim eType As esriGeometryType = esriGeometryType.esriGeometryPolygon
            Dim sPrj As String = ""
            For i As Integer = 0 To fields.FieldCount - 1
                If fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry AndAlso fields.Field(i).GeometryDef IsNot Nothing Then
                    eType = GeometryDef.ShapeTypeOf(fields.Field(i).GeometryDef)
                    sPrj = GeometryConvert.PrjOf(GeometryDef.SpatialReferenceOf(fields.Field(i).GeometryDef))
                End If
            Next
            ShapefileStore.CreateFiles(NewBase(name, ".shp"), fields, True, eType, sPrj)
            Return OpenFeatureClass(name)
        End Function

        Public Function CreateTable(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal configKeyword As String) As ITable Implements IFeatureWorkspace.CreateTable
            If FileBase(name, ".dbf") IsNot Nothing Then Throw New IOException("The table " & name & " already exists in " & m_Path)
            ShapefileStore.CreateFiles(NewBase(name, ".dbf"), fields, False, esriGeometryType.esriGeometryAny, "")
            Return OpenTable(name)
        End Function

        Public Function CreateFeatureDataset(ByVal name As String, ByVal spatialReference As ISpatialReference) As IFeatureDataset Implements IFeatureWorkspace.CreateFeatureDataset
            Throw New NotSupportedException("A shapefile workspace has no feature datasets.")
        End Function

        Public Function OpenFeatureDataset(ByVal name As String) As IFeatureDataset Implements IFeatureWorkspace.OpenFeatureDataset
            Throw New NotSupportedException("A shapefile workspace has no feature datasets.")
        End Function

        ''' <summary>The shapefiles (feature classes) and the other dBASE files (tables) of the folder.</summary>
        Public Function Datasets(ByVal datasetType As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Dim items As New List(Of IDataset)
            Dim bAny As Boolean = datasetType = esriDatasetType.esriDTAny
            Dim files As String() = Directory.GetFiles(Folder)
            System.Array.Sort(files, StringComparer.OrdinalIgnoreCase)
            For Each sFile As String In files
                Dim sExt As String = IO.Path.GetExtension(sFile).ToLowerInvariant()
                Dim sBase As String = sFile.Substring(0, sFile.Length - sExt.Length)
                If sExt = ".shp" AndAlso (bAny OrElse datasetType = esriDatasetType.esriDTFeatureClass) Then
                    items.Add(FeatureClassOf(sBase))
                ElseIf sExt = ".dbf" AndAlso FileBase(IO.Path.GetFileName(sBase), ".shp") Is Nothing AndAlso (bAny OrElse datasetType = esriDatasetType.esriDTTable) Then
                    items.Add(OpenTable(IO.Path.GetFileName(sBase)))
                End If
            Next
            Return New EnumDataset(items)
        End Function

        Public Function NameExists(ByVal type As esriDatasetType, ByVal name As String) As Boolean Implements IWorkspace2.NameExists
            If type = esriDatasetType.esriDTTable Then Return FileBase(name, ".dbf") IsNot Nothing
            Return FileBase(name, ".shp") IsNot Nothing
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
                Return IO.Path.GetFileName(Folder)
            End Get
        End Property
        Public ReadOnly Property CanDelete() As Boolean Implements IDataset.CanDelete
            Get
                Return False
            End Get
        End Property
        Public Sub Delete() Implements IDataset.Delete
            Throw New NotSupportedException("A shapefile workspace is deleted as a folder.")
        End Sub
        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Dim pName As New WorkspaceName
                pName.PathName = m_Path
                pName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory"
                Return pName
            End Get
        End Property
        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return IO.Path.GetFileName(Folder)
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
            Throw New NotSupportedException("A shapefile workspace is renamed as a folder.")
        End Sub
    End Class

End Namespace
