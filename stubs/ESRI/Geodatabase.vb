' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): the interfaces and enums of tables, feature
' classes, cursors, selections, names and workspaces that the parts use. The classes behind them
' are in Tables.vb, FeatureClass.vb, FeatureData.vb, AccessWorkspace.vb and ShapefileWorkspace.vb.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>
    ''' ArcObjects numbers esriSharedSchemaLock 1 and esriExclusiveSchemaLock 2. Here the exclusive
    ''' lock is 0, so only the member names, not their numbers, match the library.
    ''' </summary>
    Public Enum esriSchemaLock
        esriExclusiveSchemaLock = 0
        esriSharedSchemaLock = 1
    End Enum

    ''' <summary>
    ''' In ArcObjects esriSpatialRelIntersects is 1, esriSpatialRelWithin 7 and
    ''' esriSpatialRelContains 8, with the envelope, index, touches, overlaps and crosses tests in
    ''' between. This stub keeps four members and renumbers three of them; only
    ''' esriSpatialRelRelation keeps its value of 9.
    ''' </summary>
    Public Enum esriSpatialRelEnum
        esriSpatialRelIntersects = 0
        esriSpatialRelContains = 1
        esriSpatialRelWithin = 2
        esriSpatialRelRelation = 9
    End Enum

    Public Enum esriWorkspaceType
        esriFileSystemWorkspace = 0
        esriLocalDatabaseWorkspace = 1
        esriRemoteDatabaseWorkspace = 2
    End Enum

    Public Interface IEnumIDs
        Function [Next]() As Integer
        Sub Reset()
    End Interface

    ''' <summary>
    ''' ArcObjects starts this enumeration at 1 for esriDTAny and gives esriDTTable 10. Here the
    ''' values run 0 to 5 in another order, and most dataset types of the library are absent, so
    ''' only the names carry over.
    ''' </summary>
    Public Enum esriDatasetType
        esriDTAny = 0
        esriDTFeatureClass = 1
        esriDTFeatureDataset = 2
        esriDTRasterDataset = 3
        esriDTTable = 4
        esriDTContainer = 5
    End Enum

    ''' <summary>
    ''' esriFTSimple is 1 in ArcObjects but 3 here, and the other members are renumbered too, so
    ''' only the names match the library.
    ''' </summary>
    Public Enum esriFeatureType
        esriFTAnnotation = 0
        esriFTComplexEdge = 1
        esriFTComplexJunction = 2
        esriFTSimple = 3
        esriFTSimpleEdge = 4
        esriFTSimpleJunction = 5
    End Enum

    ''' <summary>
    ''' ArcObjects numbers these SmallInteger 0, Integer 1, Single 2, Double 3, String 4, Date 5,
    ''' OID 6 and Geometry 7, and has more types such as Blob. This stub orders them alphabetically
    ''' from 0, so a field type stored or compared as a number means something else here.
    ''' </summary>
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

    ''' <summary>
    ''' In ArcObjects InsertRow is a function that takes an IRowBuffer and returns the new row's
    ''' object ID. In this stub it is a Sub taking an IRow, so no ID comes back.
    ''' </summary>
    Public Interface ICursor
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal name As String) As Integer
        Sub InsertRow(ByVal buffer As IRow)
        Function NextRow() As IRow
        Sub UpdateRow(ByVal row As IRow)
        Sub DeleteRow()
        Sub Flush()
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
        Sub Rename(ByVal name As String)
    End Interface

    Public Interface IDatasetName
        Property Name() As String
        Property WorkspaceName() As IWorkspaceName
        ReadOnly Property Category() As String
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

    ''' <summary>A feature: a row of a feature class with a shape.</summary>
    Public Interface IFeature
        ReadOnly Property [Class]() As Object
        ReadOnly Property FeatureType() As esriFeatureType
        ReadOnly Property Fields() As IFields
        ReadOnly Property OID() As Integer
        Property Shape() As IGeometry
        ReadOnly Property ShapeCopy() As IGeometry
        Sub Store()
        Property Value(ByVal index As Integer) As Object
        Sub Delete()
        ReadOnly Property Extent() As IEnvelope
    End Interface

    Public Interface IFeatureBuffer
        ReadOnly Property Fields() As IFields
        Property Shape() As IGeometry
        Property Value(ByVal index As Integer) As Object
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property AliasName() As String
        Sub AddField(ByVal field As IField)
        Function CreateFeature() As IFeature
        Function CreateFeatureBuffer() As IFeatureBuffer
        Sub DeleteField(ByVal field As IField)
        Function FeatureCount(ByVal queryFilter As IQueryFilter) As Integer
        ReadOnly Property FeatureDataset() As IFeatureDataset
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal name As String) As Integer
        Function GetFeature(ByVal OID As Integer) As IFeature
        Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor
        ReadOnly Property OIDFieldName() As String
        Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
        Function [Select](ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet
        ReadOnly Property ShapeFieldName() As String
        ReadOnly Property ShapeType() As esriGeometryType
        Function Update(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
        Sub AddIndex(ByVal index As IIndex)
    End Interface

    Public Interface IFeatureClassContainer
        ReadOnly Property [Class](ByVal index As Integer) As IFeatureClass
        ReadOnly Property ClassCount() As Integer
    End Interface

    Public Interface IFeatureClassName
        Property FeatureType() As esriFeatureType
        Property ShapeFieldName() As String
        Property ShapeType() As esriGeometryType
        Property FeatureDatasetName() As IDatasetName
    End Interface

    Public Interface IFeatureCursor
        ReadOnly Property Fields() As IFields
        Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object
        Function NextFeature() As IFeature
        Function FindField(ByVal name As String) As Integer
        Sub Flush()
        Sub UpdateFeature(ByVal feature As IFeature)
        Sub DeleteFeature()
    End Interface

    Public Interface IFeatureDataset
        Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass
        ReadOnly Property Subsets() As IEnumDataset
        ReadOnly Property Workspace() As IWorkspace
    End Interface

    Public Interface IFeatureWorkspace
        Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal featureType As Object, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass
        Function CreateTable(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal configKeyword As String) As ITable
        Function OpenFeatureClass(ByVal name As String) As IFeatureClass
        Function OpenFeatureDataset(ByVal name As String) As IFeatureDataset
        Function OpenTable(ByVal name As String) As ITable
        Function CreateFeatureDataset(ByVal name As String, ByVal spatialReference As ISpatialReference) As IFeatureDataset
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
        Sub DeleteField(Optional ByVal field As Object = Nothing)
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference() As ISpatialReference
        ReadOnly Property Extent() As IEnvelope
    End Interface

    Public Interface IGeoDatasetSchemaEdit
        Sub AlterSpatialReference(Optional ByVal spatialReference As Object = Nothing)
        ReadOnly Property CanAlterSpatialReference() As Object
    End Interface

    Public Interface IGeoFeatureClass
    End Interface

    Public Interface IGeometryDef
        ReadOnly Property GeometryType() As Object
        ReadOnly Property SpatialReference() As Object
    End Interface

    Public Interface IGeometryDefEdit
        Property AvgNumPoints() As Object
        Property GeometryType() As Object
        Property GridCount() As Object
        Property GridSize(Optional ByVal index As Object = Nothing) As Object
        Property HasM() As Object
        Property HasZ() As Object
        Property SpatialReference() As Object
    End Interface

    Public Interface INetworkFeature
        Sub Connect()
    End Interface

    Public Interface IQueryFilter
        Property SubFields() As String
        Property WhereClause() As String
    End Interface

    Public Interface IRow
        ReadOnly Property Fields() As IFields
        ReadOnly Property OID() As Integer
        Sub Store()
        Property Value(ByVal index As Integer) As Object
        Sub Delete()
    End Interface

    Public Interface IRowBuffer
        ReadOnly Property Fields() As IFields
        Property Value(ByVal index As Integer) As Object
    End Interface

    Public Interface IScratchWorkspaceFactory
        Function CreateNewScratchWorkspace() As IWorkspace
    End Interface

    Public Interface ISelectionSet
        Sub Add(ByVal OID As Integer)
        ReadOnly Property Count() As Integer
        ReadOnly Property IDs() As IEnumIDs
        Sub Refresh()
        Sub RemoveList(ByVal count As Integer, ByVal OIDList As Object)
        Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As ICursor)
        Function [Select](ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet
    End Interface

    Public Interface ITable
        Sub AddField(ByVal field As IField)
        ''' <summary>
        ''' ArcObjects declares CreateRow as a method. Here it is a read-only property, which VB
        ''' still lets callers write as CreateRow().
        ''' </summary>
        ReadOnly Property CreateRow() As IRow
        Function CreateRowBuffer() As IRow
        Sub DeleteField(ByVal field As IField)
        Sub DeleteSearchedRows(ByVal queryFilter As IQueryFilter)
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal name As String) As Integer
        Function GetRow(ByVal OID As Integer) As IRow
        Function Insert(ByVal useBuffering As Boolean) As ICursor
        Function RowCount(ByVal queryFilter As IQueryFilter) As Integer
        Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor
        Function [Select](ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet
        Function Update(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor
    End Interface

    ''' <summary>The accessor form of ITableSort's parameterized properties, as the code also calls them.</summary>
    Public Interface ITableSortSetters
        Sub set_Ascending(ByVal field As String, ByVal value As Boolean)
        Sub set_CaseSensitive(ByVal field As String, ByVal value As Boolean)
    End Interface

    Public Interface ITableSort
        Inherits ITableSortSetters
        Property Ascending(ByVal field As String) As Boolean
        Property CaseSensitive(ByVal field As String) As Boolean
        Property Fields() As String
        Property QueryFilter() As IQueryFilter
        ReadOnly Property Rows() As ICursor
        Sub Sort(ByVal trackCancel As Object)
        Property Table() As ITable
    End Interface

    Public Interface IWorkspace
        Function Datasets(ByVal datasetType As esriDatasetType) As IEnumDataset
        Function DatasetNames(ByVal datasetType As esriDatasetType) As IEnumDatasetName
        ReadOnly Property PathName() As String
        Function ConnectionProperties() As IPropertySet
    End Interface

    Public Interface IWorkspace2
        Function NameExists(ByVal type As esriDatasetType, ByVal name As String) As Boolean
    End Interface

    ''' <summary>An edit session on a workspace; in this stand-in every write goes straight to the data.</summary>
    Public Interface IWorkspaceEdit
        Sub StartEditing(ByVal withUndoRedo As Boolean)
        Sub StopEditing(ByVal saveEdits As Boolean)
        Sub StartEditOperation()
        Sub StopEditOperation()
        Sub AbortEditOperation()
        Sub HasEdits(ByRef hasEdits As Boolean)
        Sub HasRedos(ByRef hasRedos As Boolean)
        Sub HasUndos(ByRef hasUndos As Boolean)
        ReadOnly Property IsBeingEdited() As Boolean
    End Interface

    Public Interface IWorkspaceFactory
        Function IsWorkspace(ByVal fileName As String) As Boolean
        Function ReadConnectionPropertiesFromFile(ByVal fileName As String) As IPropertySet
        Function Open(ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspace
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
        Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspaceName
    End Interface

    Public Interface IWorkspaceName
        ReadOnly Property BrowseName() As String
        Property ConnectionProperties() As Object
        Property PathName() As String
        Property WorkspaceFactoryProgID() As String
        ReadOnly Property Type() As esriWorkspaceType
    End Interface

    Public Interface IClass
        Sub AddField(ByVal field As IField)
        Sub DeleteField(ByVal field As IField)
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal name As String) As Integer
    End Interface

    Public Interface IDataStatistics
        Property Cursor() As ICursor
        Property Field() As String
        Function UniqueValues() As System.Collections.IEnumerator
    End Interface

    Public Interface IFeatureClassEdit
    End Interface

    Public Interface IFeatureDatasetName
    End Interface

    Public Interface IFeatureEdit
        Function Split(ByVal point As IGeometry) As Object
    End Interface

    Public Interface IIndex
    End Interface

    Public Interface IIndexEdit
        Property Fields() As IFields
        Property Name() As String
    End Interface

    Public Interface IObject
        ReadOnly Property [Class]() As Object
        ReadOnly Property OID() As Integer
        Sub Delete()
        ReadOnly Property Fields() As IFields
        Sub Store()
        Property Value(ByVal index As Integer) As Object
    End Interface

    Public Interface IRecord
    End Interface

    Public Interface ISchemaLock
        Sub ChangeSchemaLock(ByVal schemaLock As esriSchemaLock)
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry() As IGeometry
        Property GeometryField() As String
        Property SpatialRel() As esriSpatialRelEnum
        Property SpatialRelDescription() As String
    End Interface

End Namespace
