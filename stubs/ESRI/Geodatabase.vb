' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): only the types and members the parts use.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IEnumIDs
        Function [Next]() As Integer
        Sub Reset()
    End Interface

    Public Class FeatureClassName
    End Class

    Public Class GeometryDef
    End Class

    Public Class TableSort
    End Class

    Public Class WorkspaceNameClass
        Inherits WorkspaceName
    End Class

    Public Enum esriDatasetType
        esriDTAny = 0
        esriDTFeatureClass = 1
        esriDTFeatureDataset = 2
        esriDTRasterDataset = 3
        esriDTTable = 4
        esriDTContainer = 5
    End Enum

    Public Enum esriFeatureType
        esriFTAnnotation = 0
        esriFTComplexEdge = 1
        esriFTComplexJunction = 2
        esriFTSimple = 3
        esriFTSimpleEdge = 4
        esriFTSimpleJunction = 5
    End Enum

    Public Enum esriFieldType
        esriFieldTypeDate = 0
        esriFieldTypeDouble = 1
        esriFieldTypeGeometry = 2
        esriFieldTypeInteger = 3
        esriFieldTypeOID = 4
        esriFieldTypeSingle = 5
        esriFieldTypeSmallInteger = 6
        esriFieldTypeString = 7
    End Enum

    Public Enum esriSelectionOption
        esriSelectionOptionNormal = 0
        esriSelectionOptionOnlyOne = 1
    End Enum

    Public Enum esriSelectionType
        esriSelectionTypeHybrid = 0
        esriSelectionTypeIDSet = 1
        esriSelectionTypeSnapshot = 2
    End Enum

    Public Enum rstPixelType
        PT_UCHAR = 0
        PT_CHAR = 1
        PT_FLOAT = 2
        PT_DOUBLE = 3
    End Enum

    Public Interface ICursor
        ReadOnly Property Fields() As IFields
        Sub InsertRow(ByVal buffer As IRow)
        Function NextRow() As IRow
    End Interface

    Public Interface IDatabaseCompact
        ReadOnly Property CanCompact() As Object
        Sub Compact()
    End Interface

    Public Interface IDataset
        ReadOnly Property BrowseName() As String
        ReadOnly Property CanDelete() As Boolean
        Sub Delete()
        ReadOnly Property FullName() As IName
        ReadOnly Property Name() As String
        ReadOnly Property Type() As esriDatasetType
        ReadOnly Property Workspace() As IWorkspace
    End Interface

    Public Interface IDatasetName
        Property Name() As String
        Property WorkspaceName() As IWorkspaceName
    End Interface

    Public Interface IEnumDataset
        Function [Next]() As IDataset
        Sub Reset()
    End Interface

    Public Interface IEnumFeature
        Function [Next]() As Object
    End Interface

    Public Interface IEnumFeatureSetup
        Property AllFields() As Object
    End Interface

    Public Interface IFeature
        ReadOnly Property [Class]() As Object
        ReadOnly Property FeatureType() As Object
        ReadOnly Property Fields() As Object
        ReadOnly Property OID() As Object
        Property Shape() As Object
        ReadOnly Property ShapeCopy() As Object
        Sub Store()
        Property Value(Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface IFeatureBuffer
        Property Shape() As Object
    End Interface

    Public Interface IFeatureClass
        Sub AddField(Optional ByVal p1 As Object = Nothing)
        ReadOnly Property CreateFeature() As Object
        ReadOnly Property CreateFeatureBuffer() As Object
        Sub DeleteField(Optional ByVal p1 As Object = Nothing)
        Function FeatureCount(Optional ByVal p1 As Object = Nothing) As Object
        ReadOnly Property FeatureDataset() As Object
        ReadOnly Property Fields() As Object
        Function FindField(Optional ByVal p1 As Object = Nothing) As Object
        Function Insert(Optional ByVal p1 As Object = Nothing) As Object
        Function Search(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing) As Object
        ReadOnly Property ShapeFieldName() As Object
        ReadOnly Property ShapeType() As Object
        Function Update(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing) As Object
    End Interface

    Public Interface IFeatureClassContainer
        Function [Class](Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface IFeatureClassName
        Property FeatureType() As Object
        Property ShapeFieldName() As Object
        Property ShapeType() As Object
    End Interface

    Public Interface IFeatureCursor
        ReadOnly Property Fields() As Object
        Sub InsertFeature(Optional ByVal p1 As Object = Nothing)
        Function NextFeature() As Object
    End Interface

    Public Interface IFeatureDataset
        Function CreateFeatureClass(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing, Optional ByVal p5 As Object = Nothing, Optional ByVal p6 As Object = Nothing, Optional ByVal p7 As Object = Nothing) As Object
        ReadOnly Property Subsets() As Object
        ReadOnly Property Workspace() As Object
    End Interface

    Public Interface IFeatureWorkspace
        Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal featureType As Object, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass
        Function CreateTable(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal configKeyword As String) As ITable
        Function OpenFeatureClass(ByVal name As String) As IFeatureClass
        Function OpenFeatureDataset(ByVal name As String) As IFeatureDataset
        Function OpenTable(ByVal name As String) As ITable
    End Interface

    Public Interface IField
        ReadOnly Property AliasName() As String
        ReadOnly Property Editable() As Boolean
        ReadOnly Property GeometryDef() As Object
        ReadOnly Property Length() As Integer
        ReadOnly Property Name() As String
        ReadOnly Property Type() As esriFieldType
    End Interface

    Public Interface IFieldEdit
        Property AliasName() As String
        Property Editable() As Boolean
        Property GeometryDef() As Object
        Property IsNullable() As Boolean
        Property Length() As Integer
        Property Name() As String
        Property Precision() As Integer
        Property Scale() As Integer
        Property Type() As esriFieldType
    End Interface

    Public Interface IFields
        Function Field(ByVal index As Integer) As IField
        ReadOnly Property FieldCount() As Integer
        Function FindField(ByVal name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Sub AddField(ByVal field As IField)
        Property Field(ByVal index As Integer) As IField
        Property FieldCount() As Integer
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference() As Object
    End Interface

    Public Interface IGeoDatasetSchemaEdit
        Sub AlterSpatialReference(Optional ByVal p1 As Object = Nothing)
        ReadOnly Property CanAlterSpatialReference() As Object
    End Interface

    Public Interface IGeoFeatureClass
    End Interface

    Public Interface IGeometryDef
    End Interface

    Public Interface IGeometryDefEdit
        Property AvgNumPoints() As Object
        Property GeometryType() As Object
        Property GridCount() As Object
        Property GridSize(Optional ByVal p1 As Object = Nothing) As Object
        Property HasM() As Object
        Property HasZ() As Object
        Property SpatialReference() As Object
    End Interface

    Public Interface INetworkFeature
        Sub Connect()
    End Interface

    Public Interface IPixelBlock
        Function SafeArray(Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface IPnt
        Sub SetCoords(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        Property X() As Object
        Property Y() As Object
    End Interface

    Public Interface IQueryFilter
        Property SubFields() As String
        Property WhereClause() As String
    End Interface

    Public Interface IRaster
    End Interface

    Public Interface IRasterDataset
        ReadOnly Property CanCopy() As Object
        Sub Copy(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        ReadOnly Property CreateDefaultRaster() As Object
    End Interface

    Public Interface IRow
        ReadOnly Property Fields() As IFields
        Sub Store()
        Property Value(ByVal index As Integer) As Object
    End Interface

    Public Interface IRowBuffer
        Property Value(Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface IScratchWorkspaceFactory
        ReadOnly Property CreateNewScratchWorkspace() As Object
    End Interface

    Public Interface ISelectionSet
        Sub Add(ByVal OID As Integer)
        ReadOnly Property Count() As Integer
        ReadOnly Property IDs() As IEnumIDs
        Sub Refresh()
        Sub RemoveList(ByVal count As Integer, ByVal OIDList As Object)
        Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As ICursor)
    End Interface

    Public Interface ITable
        Sub AddField(ByVal field As IField)
        ReadOnly Property CreateRow() As IRow
        Function CreateRowBuffer() As IRow
        Sub DeleteSearchedRows(ByVal queryFilter As IQueryFilter)
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal name As String) As Integer
        Function GetRow(ByVal OID As Integer) As IRow
        Function Insert(ByVal useBuffering As Boolean) As ICursor
        Function RowCount(ByVal queryFilter As IQueryFilter) As Integer
        Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor
        Function [Select](ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet
    End Interface

    ''' <summary>The accessor form of ITableSort's parameterized properties, as the code also calls them.</summary>
    Public Interface ITableSortSetters
        Sub set_Ascending(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        Sub set_CaseSensitive(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
    End Interface

    Public Interface ITableSort
        Inherits ITableSortSetters
        Property Ascending(ByVal p1 As Object) As Object
        Property CaseSensitive(ByVal p1 As Object) As Object
        Property Fields() As Object
        Property QueryFilter() As Object
        ReadOnly Property Rows() As Object
        Sub Sort(Optional ByVal p1 As Object = Nothing)
        Property Table() As Object
    End Interface

    Public Interface IWorkspace
        Function Datasets(ByVal datasetType As esriDatasetType) As IEnumDataset
        ReadOnly Property PathName() As String
    End Interface

    Public Interface IWorkspace2
        Function NameExists(ByVal type As esriDatasetType, ByVal name As String) As Boolean
    End Interface

    Public Interface IWorkspaceEdit
        Sub HasEdits(Optional ByVal p1 As Object = Nothing)
        Sub HasRedos(Optional ByVal p1 As Object = Nothing)
        Sub HasUndos(Optional ByVal p1 As Object = Nothing)
        ReadOnly Property IsBeingEdited() As Object
        Sub StopEditing(Optional ByVal p1 As Object = Nothing)
    End Interface

    Public Interface IWorkspaceFactory
        Function IsWorkspace(ByVal fileName As String) As Boolean
        Function Open(ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspace
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
    End Interface

    Public Interface IWorkspaceName
        ReadOnly Property BrowseName() As String
        Property ConnectionProperties() As Object
        Property PathName() As String
        Property WorkspaceFactoryProgID() As String
    End Interface

End Namespace
