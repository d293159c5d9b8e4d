' Stand-in for ArcObjects (ESRI.ArcGIS.Catalog): only the types and members the parts use.

Namespace ESRI.ArcGIS.Catalog

    Public Class GxCatalog
    End Class

    Public Class GxDataset
    End Class

    Public Class GxFilterLayers
    End Class

    Public Class GxFilterPersonalGeodatabasesClass
        Implements IGxObjectFilter
        Public ReadOnly Property Description() As String Implements IGxObjectFilter.Description
            Get
                Return "Personal Geodatabases"
            End Get
        End Property
        Public Function CanChooseObject(ByVal fullName As String) As Boolean Implements IGxObjectFilter.CanChooseObject
            Return fullName.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(GxObject.LocalPath(fullName))
        End Function
    End Class

    Public Class GxFilterPointFeatureClassesClass
    End Class

    Public Class GxFilterPolygonFeatureClassesClass
    End Class

    Public Class GxFilterPolylineFeatureClassesClass
    End Class

    Public Class GxFilterRasterDatasetsClass
    End Class

    Public Class GxFilterShapefilesClass
    End Class

    Public Class GxLayer
    End Class

    Public Class GxLayerClass
    End Class

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
        Sub Reset()
    End Interface

    Public Interface IGxCatalog
        Function GetObjectFromFullName(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing) As Object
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
    End Interface

    Public Interface IGxObject
        ReadOnly Property FullName() As String
        ReadOnly Property Name() As String
        ReadOnly Property BaseName() As String
    End Interface

    Public Interface IGxObjectContainer
    End Interface

    ''' <summary>What a catalog dialog lets the user choose.</summary>
    Public Interface IGxObjectFilter
        ReadOnly Property Description() As String
        Function CanChooseObject(ByVal fullName As String) As Boolean
    End Interface

    Public Class GxFilterContainersClass
        Implements IGxObjectFilter
        Public ReadOnly Property Description() As String Implements IGxObjectFilter.Description
            Get
                Return "Folders"
            End Get
        End Property
        Public Function CanChooseObject(ByVal fullName As String) As Boolean Implements IGxObjectFilter.CanChooseObject
            Return IO.Directory.Exists(GxObject.LocalPath(fullName))
        End Function
    End Class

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
