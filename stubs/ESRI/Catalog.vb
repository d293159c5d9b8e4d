' Stand-in for ArcObjects (ESRI.ArcGIS.Catalog): catalog items named by their full path (in the
' Windows form the parts work with), the filters of the catalog dialog, layer files and the catalog.
' A dataset item opens its data through the workspace factories: a name in a .mdb through the
' Access factory, a .shp or .dbf through the shapefile factory, a .txt or .csv as a table of its lines,
' anything else as a grid through the raster factory.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster

Namespace ESRI.ArcGIS.Catalog

    Public Interface IGxObject
        ReadOnly Property FullName() As String
        ReadOnly Property Name() As String
        ReadOnly Property BaseName() As String
        Function Parent() As Object
        ReadOnly Property Category() As String
        ReadOnly Property InternalObjectName() As IName
    End Interface

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
        Sub Reset()
    End Interface

    Public Interface IGxObjectContainer
    End Interface

    Public Interface IGxCatalog
        Function GetObjectFromFullName(Optional ByVal name As Object = Nothing, Optional ByRef numFound As Object = Nothing) As Object
    End Interface

    Public Interface IGxDatabase
        ReadOnly Property Workspace() As Object
    End Interface

    Public Interface IGxDataset
        ReadOnly Property Dataset() As Object
        ReadOnly Property DatasetName() As Object
    End Interface

    Public Interface IGxFile
        Property Path() As Object
        Sub Save()
    End Interface

    Public Interface IGxLayer
        Function Layer() As Object
    End Interface

    ''' <summary>What a catalog dialog lets the user choose.</summary>
    Public Interface IGxObjectFilter
        ReadOnly Property Description() As String
        ReadOnly Property Name() As String
        Function CanChooseObject(ByVal fullName As String) As Boolean
    End Interface

    ''' <summary>The filters of a catalog dialog that offers more than one.</summary>
    Public Interface IGxObjectFilterCollection
        Sub AddFilter(ByVal filter As IGxObjectFilter, ByVal defaultFilter As Boolean)
        Sub RemoveAllFilters()
    End Interface

    ''' <summary>A catalog item named by its full path, in the Windows form the parts work with.</summary>
    Public Class GxObject
        Implements IGxObject
        Private ReadOnly m_FullName As String
        Public Sub New(ByVal fullName As String)
            m_FullName = fullName.Replace("/"c, "\"c).TrimEnd("\"c)
        End Sub
        Public ReadOnly Property FullName() As String Implements IGxObject.FullName
            Get
                Return m_FullName
            End Get
        End Property
        Public ReadOnly Property Name() As String Implements IGxObject.Name
            Get
                Return m_FullName.Substring(m_FullName.LastIndexOf("\"c) + 1)
            End Get
        End Property
        Public ReadOnly Property BaseName() As String Implements IGxObject.BaseName
            Get
                Return IO.Path.GetFileNameWithoutExtension(Name)
            End Get
        End Property
        Friend Shared Function LocalPath(ByVal sPath As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then Return sPath.Replace("\"c, "/"c)
            Return sPath
        End Function
        ''' <summary>The folder (or geodatabase) holding the item.</summary>
        Public Function Parent() As Object Implements IGxObject.Parent
            Dim i As Integer = m_FullName.LastIndexOf("\"c)
            If i < 0 Then Return Nothing
            Return New GxObject(m_FullName.Substring(0, i))
        End Function

        ''' <summary>The kind of item, as the catalog names it.</summary>
        Public ReadOnly Property Category() As String Implements IGxObject.Category
            Get
                ' The category is worked out here only from the extension and from whether the
                ' path opens as a dataset, so a path that opens as nothing, even one that does not
                ' exist, reports Folder; ArcObjects reports the category of the item actually
                ' found.
                Dim sExt As String = IO.Path.GetExtension(m_FullName).ToLowerInvariant()
                If sExt = ".shp" Then Return "Shapefile"
                If sExt = ".dbf" Then Return "dBASE Table"
                If sExt = ".txt" OrElse sExt = ".csv" Then Return "Text File"
                If sExt = ".mdb" Then Return "Personal Geodatabase"
                Dim pDataset As Object = GxDatasets.TryOpen(m_FullName)
                Dim bInMdb As Boolean = IO.Path.GetDirectoryName(LocalPath(m_FullName)).EndsWith(".mdb", StringComparison.OrdinalIgnoreCase)
                If TypeOf pDataset Is IRasterDataset Then Return If(bInMdb, "Personal Geodatabase Raster Dataset", "Raster Dataset")
                If TypeOf pDataset Is IFeatureClass Then Return If(bInMdb, "Personal Geodatabase Feature Class", "Feature Class")
                If TypeOf pDataset Is ITable Then Return If(bInMdb, "Personal Geodatabase Table", "Table")
                Return "Folder"
            End Get
        End Property

        ''' <summary>The name that opens the item's data.</summary>
        Public ReadOnly Property InternalObjectName() As IName Implements IGxObject.InternalObjectName
            Get
                Return New GxObjectName(m_FullName)
            End Get
        End Property
    End Class

    ''' <summary>The name of a catalog item: Open gives its dataset.</summary>
    Public Class GxObjectName
        Implements IName
        Private ReadOnly m_FullName As String
        Friend Sub New(ByVal fullName As String)
            m_FullName = fullName
        End Sub
        Public ReadOnly Property NameString() As Object Implements IName.NameString
            Get
                Return m_FullName
            End Get
        End Property
        Public Function Open() As Object Implements IName.Open
            Return GxDatasets.Open(m_FullName)
        End Function
    End Class

    ''' <summary>A dataset item: a grid, a shapefile, a dBASE table, or a feature class, table or
    ''' raster in a .mdb.</summary>
    Public Class GxDataset
        Inherits GxObject
        Implements IGxDataset
        Public Sub New(ByVal fullName As String)
            MyBase.New(fullName)
        End Sub
        Public ReadOnly Property Dataset() As Object Implements IGxDataset.Dataset
            Get
                Return GxDatasets.Open(FullName)
            End Get
        End Property
        Public ReadOnly Property DatasetName() As Object Implements IGxDataset.DatasetName
            Get
                Return CType(Dataset, IDataset).FullName
            End Get
        End Property
    End Class

    ''' <summary>Opening the data a catalog path names.</summary>
    Friend Module GxDatasets
        ''' <summary>The dataset at the path; an error when there is none.</summary>
        Public Function Open(ByVal sFullName As String) As Object
            Dim i As Integer = sFullName.LastIndexOf("\"c)
            Dim sFolder As String = sFullName.Substring(0, Math.Max(0, i))
            Dim sName As String = sFullName.Substring(i + 1)
            Dim sExt As String = IO.Path.GetExtension(sName).ToLowerInvariant()
            If sFolder.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) Then
                Dim pFactory As IWorkspaceFactory = New AccessWorkspaceFactory
                Dim pWorkspace As IWorkspace = pFactory.OpenFromFile(sFolder, 0)
                If RasterStore.NamesInMdb(GxObject.LocalPath(sFolder)).Contains(sName) Then Return CType(pWorkspace, IRasterWorkspaceEx).OpenRasterDataset(sName)
                Try
                    Return CType(pWorkspace, IFeatureWorkspace).OpenFeatureClass(sName)
                Catch ex As Exception
                    Return CType(pWorkspace, IFeatureWorkspace).OpenTable(sName)
                End Try
            End If
            If sExt = ".txt" OrElse sExt = ".csv" Then Return TextTable(GxObject.LocalPath(sFullName))
            If sExt = ".shp" OrElse sExt = ".dbf" Then
                Dim pFactory As IWorkspaceFactory = New ShapefileWorkspaceFactory
                Dim pWorkspace As IFeatureWorkspace = CType(pFactory.OpenFromFile(sFolder, 0), IFeatureWorkspace)
                If sExt = ".shp" Then Return pWorkspace.OpenFeatureClass(IO.Path.GetFileNameWithoutExtension(sName))
                Return pWorkspace.OpenTable(IO.Path.GetFileNameWithoutExtension(sName))
            End If
            Dim pRasterFactory As IWorkspaceFactory = New RasterWorkspaceFactory
            Return CType(pRasterFactory.OpenFromFile(sFolder, 0), IRasterWorkspace).OpenRasterDataset(sName)
        End Function

        ''' <summary>A comma-separated text file with a header line of field names, as a table
        ''' (its rows copied into a scratch table, every field text; no object ID field, the header's fields alone).</summary>
        Private Function TextTable(ByVal sFile As String) As ITable
            Dim lines As String() = IO.File.ReadAllLines(sFile)
            Dim names As String() = lines(0).Split(","c)
            Dim cols As New List(Of String)
            For Each sName As String In names
                ' Every column becomes TEXT(255) here, whereas ArcGIS reads numeric columns of a
                ' text file as numbers.
                cols.Add("[" & sName.Trim() & "] TEXT(255)")
            Next
            Dim rows As New List(Of Object())
            For i As Integer = 1 To lines.Length - 1
                If lines(i).Trim() = "" Then Continue For
                ' Lines are split on every comma, quotes included, so a quoted value holding a
                ' comma spreads over several fields here, unlike ArcGIS, which keeps quoted values
                ' whole.
                Dim parts As String() = lines(i).Split(","c)
                Dim values(names.Length - 1) As Object
                For k As Integer = 0 To names.Length - 1
                    values(k) = If(k < parts.Length, CObj(parts(k).Trim()), DBNull.Value)
                Next
                rows.Add(values)
            Next
            Return RasterStore.ScratchTable(IO.Path.GetFileNameWithoutExtension(sFile), String.Join(", ", cols), rows, 1, False)
        End Function

        ''' <summary>The dataset at the path, or Nothing.</summary>
        Public Function TryOpen(ByVal sFullName As String) As Object
            Try
                Return Open(sFullName.Replace("/"c, "\"c).TrimEnd("\"c))
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Module

    ''' <summary>A filter that picks datasets: the dialog gives GxDataset items for it.</summary>
    Public MustInherit Class GxDatasetFilter
        Implements IGxObjectFilter
        Public MustOverride ReadOnly Property Description() As String Implements IGxObjectFilter.Description
        Public Overridable ReadOnly Property Name() As String Implements IGxObjectFilter.Name
            Get
                Return Description
            End Get
        End Property
        Public MustOverride Function CanChooseObject(ByVal fullName As String) As Boolean Implements IGxObjectFilter.CanChooseObject

        ''' <summary>Whether the path names a feature class of the shape type (any type for esriGeometryAny).</summary>
        Protected Shared Function IsFeatureClass(ByVal fullName As String, ByVal eType As esriGeometryType) As Boolean
            Dim pFC As IFeatureClass = TryCast(GxDatasets.TryOpen(fullName), IFeatureClass)
            If pFC Is Nothing Then Return False
            Return eType = esriGeometryType.esriGeometryAny OrElse CInt(pFC.ShapeType) = CInt(eType)
        End Function
    End Class

    Public Class GxFilterRasterDatasets
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Raster datasets"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Return TypeOf GxDatasets.TryOpen(fullName) Is IRasterDataset
        End Function
    End Class

    Public Class GxFilterRasterDatasetsClass
        Inherits GxFilterRasterDatasets
    End Class

    ''' <summary>The catalog's names of the filters, as the dialog reports the one chosen.</summary>
    Partial Public Class GxFilterRasterDatasets
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "Raster Datasets"
            End Get
        End Property
    End Class

    Partial Public Class GxFilterPolygonFeatureClasses
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "Polygon Feature Classes"
            End Get
        End Property
    End Class

    ''' <summary>Tables: dBASE files, tables in a .mdb, text files.</summary>
    Public Class GxFilterTables
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Tables"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Dim o As Object = GxDatasets.TryOpen(fullName)
            Return TypeOf o Is ITable AndAlso Not TypeOf o Is IFeatureClass
        End Function
    End Class

    Public Class GxFilterTablesClass
        Inherits GxFilterTables
    End Class

    ''' <summary>Text files (.txt, .csv).</summary>
    Public Class GxFilterTextFiles
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Text files"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Dim sExt As String = IO.Path.GetExtension(fullName).ToLowerInvariant()
            Return (sExt = ".txt" OrElse sExt = ".csv") AndAlso IO.File.Exists(GxObject.LocalPath(fullName.Replace("/"c, "\"c)))
        End Function
    End Class

    Public Class GxFilterTextFilesClass
        Inherits GxFilterTextFiles
    End Class

    ''' <summary>Tables in a personal geodatabase.</summary>
    Public Class GxFilterPGDBTables
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Personal Geodatabase tables"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Dim o As Object = GxDatasets.TryOpen(fullName)
            Return fullName.Replace("/"c, "\"c).ToLowerInvariant().Contains(".mdb\") AndAlso TypeOf o Is ITable AndAlso Not TypeOf o Is IFeatureClass
        End Function
    End Class

    Public Class GxFilterPGDBTablesClass
        Inherits GxFilterPGDBTables
    End Class

    ''' <summary>Feature classes in a personal geodatabase.</summary>
    Public Class GxFilterPGDBFeatureClasses
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Personal Geodatabase feature classes"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Return fullName.Replace("/"c, "\"c).ToLowerInvariant().Contains(".mdb\") AndAlso IsFeatureClass(fullName, esriGeometryType.esriGeometryAny)
        End Function
    End Class

    Public Class GxFilterPGDBFeatureClassesClass
        Inherits GxFilterPGDBFeatureClasses
    End Class

    ''' <summary>Coverages: there are none here, so none can be chosen.</summary>
    Public Class GxFilterCoverages
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Coverages"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Return False
        End Function
    End Class

    Public Class GxFilterCoveragesClass
        Inherits GxFilterCoverages
    End Class

    Public Class GxFilterShapefiles
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Shapefiles"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Return fullName.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) AndAlso IsFeatureClass(fullName, esriGeometryType.esriGeometryAny)
        End Function
    End Class

    Public Class GxFilterShapefilesClass
        Inherits GxFilterShapefiles
    End Class

    Public Class GxFilterPointFeatureClasses
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Point feature classes"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Return IsFeatureClass(fullName, esriGeometryType.esriGeometryPoint)
        End Function
    End Class

    Public Class GxFilterPointFeatureClassesClass
        Inherits GxFilterPointFeatureClasses
    End Class

    Public Class GxFilterPolygonFeatureClasses
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Polygon feature classes"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Return IsFeatureClass(fullName, esriGeometryType.esriGeometryPolygon)
        End Function
    End Class

    Public Class GxFilterPolygonFeatureClassesClass
        Inherits GxFilterPolygonFeatureClasses
    End Class

    Public Class GxFilterPolylineFeatureClasses
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Polyline feature classes"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Return IsFeatureClass(fullName, esriGeometryType.esriGeometryPolyline)
        End Function
    End Class

    Public Class GxFilterPolylineFeatureClassesClass
        Inherits GxFilterPolylineFeatureClasses
    End Class

    Public Class GxFilterdBASEFiles
        Inherits GxDatasetFilter
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "dBASE tables"
            End Get
        End Property
        Public Overrides Function CanChooseObject(ByVal fullName As String) As Boolean
            Return fullName.EndsWith(".dbf", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(GxObject.LocalPath(fullName))
        End Function
    End Class

    Public Class GxFilterPersonalGeodatabases
        Implements IGxObjectFilter
        Public ReadOnly Property Name() As String Implements IGxObjectFilter.Name
            Get
                Return Description
            End Get
        End Property
        Public ReadOnly Property Description() As String Implements IGxObjectFilter.Description
            Get
                Return "Personal Geodatabases"
            End Get
        End Property
        Public Function CanChooseObject(ByVal fullName As String) As Boolean Implements IGxObjectFilter.CanChooseObject
            Return fullName.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(GxObject.LocalPath(fullName))
        End Function
    End Class

    Public Class GxFilterPersonalGeodatabasesClass
        Inherits GxFilterPersonalGeodatabases
    End Class

    Public Class GxFilterContainersClass
        Implements IGxObjectFilter
        Public ReadOnly Property Name() As String Implements IGxObjectFilter.Name
            Get
                Return Description
            End Get
        End Property
        Public ReadOnly Property Description() As String Implements IGxObjectFilter.Description
            Get
                Return "Folders"
            End Get
        End Property
        Public Function CanChooseObject(ByVal fullName As String) As Boolean Implements IGxObjectFilter.CanChooseObject
            Return IO.Directory.Exists(GxObject.LocalPath(fullName))
        End Function
    End Class

    Public Class GxFilterLayers
        Implements IGxObjectFilter
        Public ReadOnly Property Name() As String Implements IGxObjectFilter.Name
            Get
                Return Description
            End Get
        End Property
        Public ReadOnly Property Description() As String Implements IGxObjectFilter.Description
            Get
                Return "Layer files"
            End Get
        End Property
        Public Function CanChooseObject(ByVal fullName As String) As Boolean Implements IGxObjectFilter.CanChooseObject
            Return fullName.EndsWith(".lyr", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(GxObject.LocalPath(fullName))
        End Function
    End Class

    ''' <summary>A layer file (.lyr). The layer files here are blank placeholders that hold no
    ''' symbology: the layer read from one is a feature layer named after the file, with an empty
    ''' unique value renderer (the parts take its renderer for their own layers).</summary>
    Public Class GxLayer
        Implements IGxLayer, IGxFile
        Private m_Path As String = ""
        Private m_Layer As Object

        ''' <summary>Setting the path reads the file; Nothing is read from a missing file.</summary>
        Public Property Path() As Object Implements IGxFile.Path
            Get
                Return m_Path
            End Get
            Set(ByVal value As Object)
                m_Path = CStr(value)
                m_Layer = Nothing
                If IO.File.Exists(GxObject.LocalPath(m_Path)) Then
                    Dim pLayer As New FeatureLayer
                    pLayer.Name = IO.Path.GetFileNameWithoutExtension(GxObject.LocalPath(m_Path))
                    pLayer.Renderer = New UniqueValueRenderer
                    m_Layer = pLayer
                End If
            End Set
        End Property

        Public Function Layer() As Object Implements IGxLayer.Layer
            Return m_Layer
        End Function

        ''' <summary>Writes the (blank) layer file at the path.</summary>
        Public Sub Save() Implements IGxFile.Save
            IO.File.WriteAllText(GxObject.LocalPath(m_Path), "")
        End Sub
    End Class

    Public Class GxLayerClass
        Inherits GxLayer
    End Class

    ''' <summary>A personal geodatabase item.</summary>
    Public Class GxDatabase
        Inherits GxObject
        Implements IGxDatabase
        Public Sub New(ByVal fullName As String)
            MyBase.New(fullName)
        End Sub
        Public ReadOnly Property Workspace() As Object Implements IGxDatabase.Workspace
            Get
                Dim pFactory As IWorkspaceFactory = New AccessWorkspaceFactory
                Return pFactory.OpenFromFile(FullName, 0)
            End Get
        End Property
    End Class

    ''' <summary>The catalog: gives the item of a full path (numFound gets the number found).</summary>
    Public Class GxCatalog
        Implements IGxCatalog
        Public Function GetObjectFromFullName(Optional ByVal name As Object = Nothing, Optional ByRef numFound As Object = Nothing) As Object Implements IGxCatalog.GetObjectFromFullName
            Dim sPath As String = CStr(name)
            If sPath.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(GxObject.LocalPath(sPath)) Then
                numFound = 1
                Return New GxDatabase(sPath)
            End If
            If GxDatasets.TryOpen(sPath) IsNot Nothing Then
                numFound = 1
                Return New GxDataset(sPath)
            End If
            ' Folders, layer files and text-free paths that open as nothing give Nothing with
            ' numFound 0 in this stub, while the ArcObjects catalog also returns items for folders
            ' and other files it recognizes.
            numFound = 0
            Return Nothing
        End Function
    End Class

    Public Class EnumGxObject
        Implements IEnumGxObject
        Private ReadOnly m_Items As New List(Of IGxObject)
        Private m_Pos As Integer
        Public Sub Add(ByVal item As IGxObject)
            m_Items.Add(item)
        End Sub
        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            If m_Pos >= m_Items.Count Then Return Nothing
            m_Pos += 1
            Return m_Items(m_Pos - 1)
        End Function
        Public Sub Reset() Implements IEnumGxObject.Reset
            m_Pos = 0
        End Sub
    End Class

End Namespace
