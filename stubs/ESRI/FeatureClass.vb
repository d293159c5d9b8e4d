' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): feature classes, features, spatial filters,
' geometry definitions and feature datasets. A feature class is a table (Tables.vb) with a shape
' column holding WKB; spatial filters are evaluated with NetTopologySuite relations.

Imports NetTopologySuite.IO
Imports NG = NetTopologySuite.Geometries
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A table whose rows have a shape: a feature class of a geodatabase or a shapefile.</summary>
    Public Class FeatureClass
        Inherits Table
        Implements IFeatureClass, IGeoDataset, IFeatureClassEdit, IGeoDatasetSchemaEdit

        Friend ReadOnly m_ShapeField As String
        Friend ReadOnly m_ShapeType As esriGeometryType
        Friend m_Prj As String
        Friend ReadOnly m_DatasetName As String
        Private m_SR As ISpatialReference

        Friend Sub New(ByVal store As SqlStore, ByVal workspace As IWorkspace, ByVal name As String, ByVal shapeField As String, ByVal shapeType As esriGeometryType, ByVal prj As String, ByVal datasetName As String)
            MyBase.New(store, workspace, name)
            m_ShapeField = shapeField
            m_ShapeType = shapeType
            m_Prj = prj
            m_DatasetName = datasetName
        End Sub

        ''' <summary>The spatial reference kept as .prj text.</summary>
        Friend ReadOnly Property SpatialRef() As ISpatialReference
            Get
                If m_SR Is Nothing Then m_SR = GeometryConvert.SpatialReferenceFromPrj(m_Prj)
                Return m_SR
            End Get
        End Property

        Friend ReadOnly Property ShapeIndex() As Integer
            Get
                Return FindField(m_ShapeField)
            End Get
        End Property

        Friend Overrides Function LoadFields() As Fields
            Dim pFields As Fields = MyBase.LoadFields()
            Dim i As Integer = pFields.FindField(m_ShapeField)
            If i >= 0 Then CType(pFields.Field(i), Field).GeometryDef = New GeometryDef(m_ShapeType, SpatialRef)
            Return pFields
        End Function

        Friend Overrides Function NewRow(ByVal values As Object()) As Row
            Return New Feature(Me, values)
        End Function

        ''' <summary>The rows the where clause takes, then (for a spatial filter) those whose shape has the relation asked for with the filter's geometry.</summary>
        Friend Overrides Function ReadRows(ByVal queryFilter As IQueryFilter) As List(Of Object())
            Dim rows As List(Of Object()) = MyBase.ReadRows(queryFilter)
            Dim pFilter As ISpatialFilter = TryCast(queryFilter, ISpatialFilter)
            If pFilter Is Nothing OrElse pFilter.Geometry Is Nothing Then Return rows
            Dim q As NG.Geometry = GeometryConvert.ToNts(pFilter.Geometry)
            Dim iShape As Integer = ShapeIndex
            Dim result As New List(Of Object())
            For Each r As Object() In rows
                If Not TypeOf r(iShape) Is Byte() Then Continue For
                Dim g As NG.Geometry = New WKBReader().Read(CType(r(iShape), Byte()))
                Dim bTake As Boolean
                Select Case pFilter.SpatialRel
                    Case esriSpatialRelEnum.esriSpatialRelContains : bTake = q.Contains(g)
                    Case esriSpatialRelEnum.esriSpatialRelWithin : bTake = q.Within(g)
                    Case esriSpatialRelEnum.esriSpatialRelRelation : bTake = q.Relate(g, pFilter.SpatialRelDescription)
                    ' Touches, Crosses, Overlaps and the envelope and index relations all end up
                    ' here and are tested as plain intersection in this stub, unlike ArcObjects,
                    ' where each relation has its own test. For example, under
                    ' esriSpatialRelTouches a line crossing a polygon is taken as well as a line
                    ' that only touches its edge.
                    Case Else : bTake = q.Intersects(g)
                End Select
                If bTake Then result.Add(r)
            Next
            Return result
        End Function

        Friend Overrides Function FromStore(ByVal index As Integer, ByVal value As Object) As Object
            If index = ShapeIndex Then Return value
            Return MyBase.FromStore(index, value)
        End Function

        ''' <summary>Shapes are kept as WKB.</summary>
        Friend Overrides Function ToStore(ByVal index As Integer, ByVal value As Object) As Object
            If index <> ShapeIndex Then Return MyBase.ToStore(index, value)
            If TypeOf value Is IGeometry Then
                Dim g As NG.Geometry = GeometryConvert.ToNts(CType(value, IGeometry))
                If g Is Nothing OrElse g.IsEmpty Then Return DBNull.Value
                Return New WKBWriter().Write(g)
            End If
            If value Is Nothing Then Return DBNull.Value
            Return value
        End Function

        ''' <summary>As a table, and the shape of a feature given as buffer when the shape fields are named apart.</summary>
        Friend Overrides Sub CopyValues(ByVal pRow As Row, ByVal buffer As Object)
            MyBase.CopyValues(pRow, buffer)
            If TypeOf buffer Is IFeatureBuffer Then pRow.Value(ShapeIndex) = CType(buffer, IFeatureBuffer).Shape
        End Sub

        Public Overrides ReadOnly Property FullName() As IName
            Get
                Dim pName As New FeatureClassName
                pName.Name = m_Name
                pName.WorkspaceName = CType(CType(m_Workspace, IDataset).FullName, IWorkspaceName)
                pName.ShapeFieldName = m_ShapeField
                pName.ShapeType = m_ShapeType
                If m_DatasetName <> "" Then
                    Dim pDSName As New FeatureDatasetName
                    pDSName.Name = m_DatasetName
                    pDSName.WorkspaceName = pName.WorkspaceName
                    pName.FeatureDatasetName = pDSName
                End If
                Return pName
            End Get
        End Property

        Public Overrides ReadOnly Property Type() As esriDatasetType
            Get
                Return esriDatasetType.esriDTFeatureClass
            End Get
        End Property

        Private Sub IFeatureClass_AddField(ByVal field As IField) Implements IFeatureClass.AddField
            AddField(field)
        End Sub
        Private Sub IFeatureClass_DeleteField(ByVal field As IField) Implements IFeatureClass.DeleteField
            DeleteField(field)
        End Sub
        Private ReadOnly Property IFeatureClass_Fields() As IFields Implements IFeatureClass.Fields
            Get
                Return Fields
            End Get
        End Property
        Private Function IFeatureClass_FindField(ByVal name As String) As Integer Implements IFeatureClass.FindField
            Return FindField(name)
        End Function

        ''' <summary>A new feature, already added (with no values) so that it has its object ID.</summary>
        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Dim pFeature As Row = NewRow(Nothing)
            pFeature.Store()
            Return CType(pFeature, IFeature)
        End Function

        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return CType(NewRow(Nothing), IFeatureBuffer)
        End Function

        Public Function FeatureCount(ByVal queryFilter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            Return RowCount(queryFilter)
        End Function

        Public ReadOnly Property FeatureDataset() As IFeatureDataset Implements IFeatureClass.FeatureDataset
            Get
                If m_DatasetName = "" Then Return Nothing
                Return CType(m_Workspace, IFeatureWorkspace).OpenFeatureDataset(m_DatasetName)
            End Get
        End Property

        Public Function GetFeature(ByVal OID As Integer) As IFeature Implements IFeatureClass.GetFeature
            Return CType(GetRow(OID), IFeature)
        End Function

        Private Function IFeatureClass_Insert(ByVal useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return CType(Insert(useBuffering), IFeatureCursor)
        End Function

        ''' <summary>Public, so that a late-bound call on the class finds it too.</summary>
        Public Shadows ReadOnly Property OIDFieldName() As String Implements IFeatureClass.OIDFieldName
            Get
                Return MyBase.OIDFieldName
            End Get
        End Property

        Private Function IFeatureClass_Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return CType(Search(queryFilter, recycling), IFeatureCursor)
        End Function

        Private Function IFeatureClass_Select(ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements IFeatureClass.Select
            Return [Select](queryFilter, selType, selOption, selectionContainer)
        End Function

        Public ReadOnly Property ShapeFieldName() As String Implements IFeatureClass.ShapeFieldName
            Get
                Return m_ShapeField
            End Get
        End Property

        Public ReadOnly Property ShapeType() As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return m_ShapeType
            End Get
        End Property

        Private Function IFeatureClass_Update(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Update
            Return CType(Update(queryFilter, recycling), IFeatureCursor)
        End Function

        ''' <summary>Attribute indexes are not kept (queries read every row).</summary>
        Public Sub AddIndex(ByVal index As IIndex) Implements IFeatureClass.AddIndex
        End Sub

        ''' <summary>The envelope of all features.</summary>
        Public ReadOnly Property GeoExtent() As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim pLayer As New ESRI.ArcGIS.Carto.FeatureLayer
                pLayer.FeatureClass = Me
                Return ESRI.ArcGIS.Carto.LayerExtent.Of(pLayer)
            End Get
        End Property

        ''' <summary>The alias of a feature class here is its name.</summary>
        Public ReadOnly Property AliasName() As String Implements IFeatureClass.AliasName
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return SpatialRef
            End Get
        End Property

        Public ReadOnly Property CanAlterSpatialReference() As Object Implements IGeoDatasetSchemaEdit.CanAlterSpatialReference
            Get
                Return True
            End Get
        End Property

        ''' <summary>Gives the feature class another spatial reference (its coordinates are kept).</summary>
        Public Sub AlterSpatialReference(Optional ByVal spatialReference As Object = Nothing) Implements IGeoDatasetSchemaEdit.AlterSpatialReference
            m_Prj = GeometryConvert.PrjOf(CType(spatialReference, ISpatialReference))
            m_SR = Nothing
            m_Store.SetPrj(m_Name, m_Prj)
        End Sub
    End Class

    ''' <summary>A feature: a row of a feature class whose shape is read from WKB when first asked for.</summary>
    Public Class Feature
        Inherits Row
        Implements IFeature, IObject, IFeatureBuffer, IFeatureEdit

        Private ReadOnly m_Class As FeatureClass

        Friend Sub New(ByVal featureClass As FeatureClass, ByVal values As Object())
            MyBase.New(featureClass, values)
            m_Class = featureClass
        End Sub

        Public Overrides Property Value(ByVal index As Integer) As Object
            Get
                Dim v As Object = MyBase.Value(index)
                If TypeOf v Is Byte() AndAlso index = m_Class.ShapeIndex Then
                    v = GeometryConvert.FromNts(New WKBReader().Read(CType(v, Byte())), m_Class.SpatialRef)
                    MyBase.Value(index) = v
                End If
                Return v
            End Get
            Set(ByVal value As Object)
                MyBase.Value(index) = value
                If index = m_Class.ShapeIndex AndAlso TypeOf m_Class.Workspace Is DataSourcesGDB.AccessWorkspace Then Measure(value)
            End Set
        End Property

        ''' <summary>Keeps a geodatabase feature's Shape_Length and Shape_Area (when its class has
        ''' them) in step with its shape.</summary>
        Private Sub Measure(ByVal value As Object)
            Dim iLength As Integer = m_Class.FindField("Shape_Length")
            Dim iArea As Integer = m_Class.FindField("Shape_Area")
            If iLength < 0 AndAlso iArea < 0 Then Return
            Dim g As NG.Geometry = Nothing
            If TypeOf value Is IGeometry Then g = GeometryConvert.ToNts(CType(value, IGeometry))
            If TypeOf value Is Byte() Then g = New WKBReader().Read(CType(value, Byte()))
            If iLength >= 0 Then MyBase.Value(iLength) = If(g Is Nothing, CObj(DBNull.Value), g.Length)
            If iArea >= 0 Then MyBase.Value(iArea) = If(g Is Nothing, CObj(DBNull.Value), g.Area)
        End Sub

        Private Property IFeature_Value(ByVal index As Integer) As Object Implements IFeature.Value, IObject.Value, IFeatureBuffer.Value
            Get
                Return Value(index)
            End Get
            Set(ByVal value As Object)
                Me.Value(index) = value
            End Set
        End Property

        Private ReadOnly Property IFeature_Fields() As IFields Implements IFeature.Fields, IObject.Fields, IFeatureBuffer.Fields
            Get
                Return Fields
            End Get
        End Property

        Private ReadOnly Property IFeature_OID() As Integer Implements IFeature.OID, IObject.OID
            Get
                Return OID
            End Get
        End Property

        Private Sub IFeature_Store() Implements IFeature.Store, IObject.Store
            Store()
        End Sub

        Private Sub IFeature_Delete() Implements IFeature.Delete, IObject.Delete
            Delete()
        End Sub

        Public ReadOnly Property [Class]() As Object Implements IFeature.Class, IObject.Class
            Get
                Return m_Class
            End Get
        End Property

        Public ReadOnly Property FeatureType() As esriFeatureType Implements IFeature.FeatureType
            Get
                ' Every feature reports a simple feature type here, whatever its class holds. In
                ' ArcObjects, annotation, dimension and network features report their own feature
                ' type.
                Return esriFeatureType.esriFTSimple
            End Get
        End Property

        ''' <summary>The shape (Nothing when the feature has none); the same object each time.</summary>
        Public Property Shape() As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
            Get
                Return TryCast(Value(m_Class.ShapeIndex), IGeometry)
            End Get
            Set(ByVal value As IGeometry)
                Me.Value(m_Class.ShapeIndex) = value
            End Set
        End Property

        Public ReadOnly Property ShapeCopy() As IGeometry Implements IFeature.ShapeCopy
            Get
                If Shape Is Nothing Then Return Nothing
                Return GeometryConvert.FromNts(GeometryConvert.ToNts(Shape).Copy(), m_Class.SpatialRef)
            End Get
        End Property

        Public ReadOnly Property Extent() As IEnvelope Implements IFeature.Extent
            Get
                If Shape Is Nothing Then Return Nothing
                Dim env As NG.Envelope = GeometryConvert.ToNts(Shape).EnvelopeInternal
                Dim pEnvelope As IEnvelope = New Envelope
                pEnvelope.PutCoords(env.MinX, env.MinY, env.MaxX, env.MaxY)
                Return pEnvelope
            End Get
        End Property

        ''' <summary>Splits a line at the point of it nearest to point: this feature keeps the first part, a new feature with the same values gets the rest.</summary>
        Public Function Split(ByVal point As IGeometry) As Object Implements IFeatureEdit.Split
            Dim pSet As New [Set]
            pSet.Add(Me)
            Dim g As NG.Geometry = GeometryConvert.ToNts(Shape)
            ' This stub splits only lines: a polygon or point feature comes back alone and
            ' unchanged. ArcObjects also splits polygons when it is given a polyline.
            If Not TypeOf g Is NG.ILineal Then Return pSet
            Dim pLine As New NetTopologySuite.LinearReferencing.LengthIndexedLine(g)
            Dim dAt As Double = pLine.Project(GeometryConvert.ToNts(point).Coordinate)
            If dAt <= pLine.StartIndex OrElse dAt >= pLine.EndIndex Then Return pSet
            Dim pNew As IFeature = CType(m_Class.CreateFeature(), IFeature)
            m_Class.CopyValues(CType(pNew, Row), Me)
            pNew.Shape = GeometryConvert.FromNts(pLine.ExtractLine(dAt, pLine.EndIndex), m_Class.SpatialRef)
            pNew.Store()
            Shape = GeometryConvert.FromNts(pLine.ExtractLine(pLine.StartIndex, dAt), m_Class.SpatialRef)
            Store()
            pSet.Add(pNew)
            Return pSet
        End Function
    End Class

    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter
        Public Property Geometry() As IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField() As String = "" Implements ISpatialFilter.GeometryField
        Public Property SpatialRel() As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
        Public Property SpatialRelDescription() As String = "" Implements ISpatialFilter.SpatialRelDescription
    End Class

    ''' <summary>The geometry type and spatial reference of a shape field.</summary>
    Public Class GeometryDef
        Implements IGeometryDef, IGeometryDefEdit
        Private ReadOnly m_GridSizes As New Dictionary(Of Integer, Object)

        Public Sub New()
        End Sub

        Friend Sub New(ByVal eType As esriGeometryType, ByVal pSR As ISpatialReference)
            GeometryType = eType
            SpatialReference = pSR
        End Sub

        Public Property AvgNumPoints() As Object Implements IGeometryDefEdit.AvgNumPoints
        Public Property GeometryType() As Object = esriGeometryType.esriGeometryPolygon Implements IGeometryDefEdit.GeometryType
        Public Property GridCount() As Object Implements IGeometryDefEdit.GridCount
        Public Property GridSize(Optional ByVal index As Object = Nothing) As Object Implements IGeometryDefEdit.GridSize
            Get
                Dim v As Object = Nothing
                m_GridSizes.TryGetValue(CInt(If(index, 0)), v)
                Return v
            End Get
            Set(ByVal value As Object)
                m_GridSizes(CInt(If(index, 0))) = value
            End Set
        End Property
        Public Property HasM() As Object = False Implements IGeometryDefEdit.HasM
        Public Property HasZ() As Object = False Implements IGeometryDefEdit.HasZ
        Public Property SpatialReference() As Object Implements IGeometryDefEdit.SpatialReference
        Private ReadOnly Property IGeometryDef_GeometryType() As Object Implements IGeometryDef.GeometryType
            Get
                Return GeometryType
            End Get
        End Property
        Private ReadOnly Property IGeometryDef_SpatialReference() As Object Implements IGeometryDef.SpatialReference
            Get
                Return SpatialReference
            End Get
        End Property

        ''' <summary>The geometry type a geometry definition names.</summary>
        Friend Shared Function ShapeTypeOf(ByVal pDef As Object) As esriGeometryType
            If TypeOf pDef Is IGeometryDef Then Return CType(CType(pDef, IGeometryDef).GeometryType, esriGeometryType)
            Return CType(CType(pDef, IGeometryDefEdit).GeometryType, esriGeometryType)
        End Function

        ''' <summary>The spatial reference a geometry definition names (Nothing when none).</summary>
        Friend Shared Function SpatialReferenceOf(ByVal pDef As Object) As ISpatialReference
            If TypeOf pDef Is IGeometryDef Then Return TryCast(CType(pDef, IGeometryDef).SpatialReference, ISpatialReference)
            Return TryCast(CType(pDef, IGeometryDefEdit).SpatialReference, ISpatialReference)
        End Function
    End Class

    ''' <summary>A feature dataset of a personal geodatabase: a named group of feature classes sharing one spatial reference, recorded in the catalogue.</summary>
    Public Class FeatureDataset
        Implements IFeatureDataset, IDataset, IGeoDataset, IFeatureClassContainer, ISchemaLock
        Private ReadOnly m_Workspace As DataSourcesGDB.AccessWorkspace
        Private m_Name As String
        Private ReadOnly m_Prj As String

        Friend Sub New(ByVal workspace As DataSourcesGDB.AccessWorkspace, ByVal name As String, ByVal prj As String)
            m_Workspace = workspace
            m_Name = name
            m_Prj = prj
        End Sub

        Public Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass Implements IFeatureDataset.CreateFeatureClass
            ' This stub ignores the class ID, extension class ID, feature type and configuration
            ' keyword, so the new class is always a simple feature class. ArcObjects uses these
            ' arguments to choose the class behaviour and its storage.
            Return m_Workspace.CreateFeatureClassIn(m_Name, m_Prj, name, fields, shapeFieldName)
        End Function

        Public ReadOnly Property Subsets() As IEnumDataset Implements IFeatureDataset.Subsets
            Get
                Return New EnumDataset(m_Workspace.FeatureClassesIn(m_Name))
            End Get
        End Property

        Public ReadOnly Property [Class](ByVal index As Integer) As IFeatureClass Implements IFeatureClassContainer.Class
            Get
                Return CType(m_Workspace.FeatureClassesIn(m_Name)(index), IFeatureClass)
            End Get
        End Property

        Public ReadOnly Property ClassCount() As Integer Implements IFeatureClassContainer.ClassCount
            Get
                Return m_Workspace.FeatureClassesIn(m_Name).Count
            End Get
        End Property

        Public ReadOnly Property Workspace() As IWorkspace Implements IFeatureDataset.Workspace, IDataset.Workspace
            Get
                Return m_Workspace
            End Get
        End Property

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
        ''' <summary>Deletes the feature classes of the dataset, then the dataset.</summary>
        Public Sub Delete() Implements IDataset.Delete
            For Each pDS As IDataset In m_Workspace.FeatureClassesIn(m_Name)
                pDS.Delete()
            Next
            m_Workspace.DropFeatureDataset(m_Name)
        End Sub
        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Dim pName As New FeatureDatasetName
                pName.Name = m_Name
                pName.WorkspaceName = CType(m_Workspace.FullName, IWorkspaceName)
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
                Return esriDatasetType.esriDTFeatureDataset
            End Get
        End Property
        Public Sub Rename(ByVal name As String) Implements IDataset.Rename
            m_Workspace.RenameFeatureDataset(m_Name, name)
            m_Name = name
        End Sub
        ''' <summary>A feature dataset keeps no extent of its own here.</summary>
        Public ReadOnly Property GeoExtent() As IEnvelope Implements IGeoDataset.Extent
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return GeometryConvert.SpatialReferenceFromPrj(m_Prj)
            End Get
        End Property
        ''' <summary>Schema locks are not kept.</summary>
        Public Sub ChangeSchemaLock(ByVal schemaLock As esriSchemaLock) Implements ISchemaLock.ChangeSchemaLock
        End Sub
    End Class

    ''' <summary>The name of a feature class; Open opens it in its workspace.</summary>
    Public Class FeatureClassName
        Implements IDatasetName, IFeatureClassName, IName
        Public Property Name() As String Implements IDatasetName.Name
        Public Property WorkspaceName() As IWorkspaceName Implements IDatasetName.WorkspaceName
        Public Property FeatureType() As esriFeatureType = esriFeatureType.esriFTSimple Implements IFeatureClassName.FeatureType
        Public Property ShapeFieldName() As String = "Shape" Implements IFeatureClassName.ShapeFieldName
        Public Property ShapeType() As esriGeometryType Implements IFeatureClassName.ShapeType
        Public Property FeatureDatasetName() As IDatasetName Implements IFeatureClassName.FeatureDatasetName
        Public ReadOnly Property Category() As String Implements IDatasetName.Category
            Get
                If WorkspaceName.Type = esriWorkspaceType.esriFileSystemWorkspace Then Return "Shapefile Feature Class"
                Return "Personal Geodatabase Feature Class"
            End Get
        End Property
        Public ReadOnly Property NameString() As Object Implements IName.NameString
            Get
                Return WorkspaceName.PathName & "\" & Name
            End Get
        End Property
        Public Function Open() As Object Implements IName.Open
            Return CType(CType(WorkspaceName, IName).Open(), IFeatureWorkspace).OpenFeatureClass(Name)
        End Function
    End Class

    Public Class FeatureDatasetName
        Implements IDatasetName, IFeatureDatasetName, IName
        Public Property Name() As String Implements IDatasetName.Name
        Public Property WorkspaceName() As IWorkspaceName Implements IDatasetName.WorkspaceName
        Public ReadOnly Property Category() As String Implements IDatasetName.Category
            Get
                Return "Personal Geodatabase Feature Dataset"
            End Get
        End Property
        Public ReadOnly Property NameString() As Object Implements IName.NameString
            Get
                Return WorkspaceName.PathName & "\" & Name
            End Get
        End Property
        Public Function Open() As Object Implements IName.Open
            Return CType(CType(WorkspaceName, IName).Open(), IFeatureWorkspace).OpenFeatureDataset(Name)
        End Function
    End Class

End Namespace
