' Stand-in for ArcObjects (ESRI.ArcGIS.Carto): feature layers, raster layers and standalone
' tables. A layer holds its settings (name, renderer, selection) and reaches its data only through
' the data's interfaces (IFeatureClass, ITable, IDataset, IRaster, IRasterDataset); nothing is drawn.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster

Namespace ESRI.ArcGIS.Carto

    ''' <summary>What feature and raster layers share: their display table (the layer's own table,
    ''' which the layer implements as ITable, with the fields of the table joined to it) and the join kept on it.</summary>
    Public MustInherit Class JoinableLayer
        Implements IDisplayTable, IDisplayRelationshipClass, ITable

        Private m_RelClass As IRelationshipClass
        Private m_JoinType As esriJoinType

        ''' <summary>The table of the layer as it is shown: its own table, or with a join the joined table.</summary>
        Public ReadOnly Property DisplayTable() As ITable Implements IDisplayTable.DisplayTable
            Get
                If m_RelClass Is Nothing Then Return CType(Me, ITable)
                Return JoinedTable.Of(m_RelClass, m_JoinType)
            End Get
        End Property

        ''' <summary>Keeps the join (Nothing removes it).</summary>
        Public Sub DisplayRelationshipClass(ByVal relClass As IRelationshipClass, ByVal joinType As esriJoinType) Implements IDisplayRelationshipClass.DisplayRelationshipClass
            m_RelClass = relClass
            m_JoinType = joinType
        End Sub

        Public ReadOnly Property RelationshipClass() As IRelationshipClass Implements IDisplayRelationshipClass.RelationshipClass
            Get
                Return m_RelClass
            End Get
        End Property

        Public ReadOnly Property JoinType() As esriJoinType Implements IDisplayRelationshipClass.JoinType
            Get
                Return m_JoinType
            End Get
        End Property

        ''' <summary>The layer's own table (a feature class, a raster's attribute table), which the
        ''' layer's ITable stands for.</summary>
        Protected MustOverride ReadOnly Property LayerTable() As ITable

        Private Sub ITable_AddField(ByVal field As IField) Implements ITable.AddField
            LayerTable.AddField(field)
        End Sub
        Private ReadOnly Property ITable_CreateRow() As IRow Implements ITable.CreateRow
            Get
                Return LayerTable.CreateRow
            End Get
        End Property
        Private Function ITable_CreateRowBuffer() As IRow Implements ITable.CreateRowBuffer
            Return LayerTable.CreateRowBuffer()
        End Function
        Private Sub ITable_DeleteField(ByVal field As IField) Implements ITable.DeleteField
            LayerTable.DeleteField(field)
        End Sub
        Private Function ITable_Update(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Update
            Return LayerTable.Update(queryFilter, recycling)
        End Function
        Private Sub ITable_DeleteSearchedRows(ByVal queryFilter As IQueryFilter) Implements ITable.DeleteSearchedRows
            LayerTable.DeleteSearchedRows(queryFilter)
        End Sub
        Private ReadOnly Property ITable_Fields() As IFields Implements ITable.Fields
            Get
                Return LayerTable.Fields
            End Get
        End Property
        Private Function ITable_FindField(ByVal name As String) As Integer Implements ITable.FindField
            Return LayerTable.FindField(name)
        End Function
        Private Function ITable_GetRow(ByVal OID As Integer) As IRow Implements ITable.GetRow
            Return LayerTable.GetRow(OID)
        End Function
        Private Function ITable_Insert(ByVal useBuffering As Boolean) As ICursor Implements ITable.Insert
            Return LayerTable.Insert(useBuffering)
        End Function
        Private Function ITable_RowCount(ByVal queryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return LayerTable.RowCount(queryFilter)
        End Function
        Private Function ITable_Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Search
            Return LayerTable.Search(queryFilter, recycling)
        End Function
        Private Function ITable_Select(ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements ITable.Select
            Return LayerTable.Select(queryFilter, selType, selOption, selectionContainer)
        End Function
    End Class

    ''' <summary>A layer of a feature class: its selection is a selection set of the class.</summary>
    Public Class FeatureLayer
        Inherits JoinableLayer
        Implements ILayer, IFeatureLayer, IGeoFeatureLayer, IFeatureSelection, IDataLayer, IDataLayer2,
            IFeatureLayerDefinition, IIdentify, IGeoDataset, IDataset


        Private m_FeatureClass As Object
        Private m_Name As String = ""
        Private m_SelectionSet As ISelectionSet

        Public Property Visible() As Object = True Implements ILayer.Visible
        Public Property Selectable() As Object = True Implements IFeatureLayer.Selectable
        Public Property Renderer() As Object = New SimpleRenderer Implements IGeoFeatureLayer.Renderer
        Public Property DisplayField() As Object = "" Implements IGeoFeatureLayer.DisplayField
        Public Property RendererPropertyPageClassID() As Object Implements IGeoFeatureLayer.RendererPropertyPageClassID
        ''' <summary>
        ''' Stored but never read here: Search and SelectFeatures reach every feature of the class,
        ''' while an ArcObjects feature layer limits them to the features that meet its definition
        ''' query.
        ''' </summary>
        Public Property DefinitionExpression() As Object = "" Implements IFeatureLayerDefinition.DefinitionExpression

        ''' <summary>The layer's name; a layer given a class and no name takes the class's name.</summary>
        Public Property Name() As String Implements ILayer.Name, IFeatureLayer.Name
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass
            Get
                Return m_FeatureClass
            End Get
            Set(ByVal value As IFeatureClass)
                m_FeatureClass = value
                m_SelectionSet = Nothing
                If m_Name = "" AndAlso TypeOf value Is IDataset Then m_Name = CType(value, IDataset).Name
            End Set
        End Property

        ''' <summary>Whether the layer has its data.</summary>
        Public ReadOnly Property Valid() As Object Implements ILayer.Valid
            Get
                Return m_FeatureClass IsNot Nothing
            End Get
        End Property

        Private Function IGeoFeatureLayer_FeatureClass() As Object Implements IGeoFeatureLayer.FeatureClass
            Return m_FeatureClass
        End Function

        ''' <summary>
        ''' Returns the bare feature class even when a join is kept, whereas in ArcObjects the
        ''' display feature class of a joined layer carries the joined fields.
        ''' </summary>
        Public Function DisplayFeatureClass() As Object Implements IGeoFeatureLayer.DisplayFeatureClass
            Return m_FeatureClass
        End Function

        Public Function Search(Optional ByVal queryFilter As Object = Nothing, Optional ByVal recycling As Object = Nothing) As Object Implements IFeatureLayer.Search
            Return CType(m_FeatureClass, IFeatureClass).Search(queryFilter, If(recycling, False))
        End Function

        ''' <summary>The envelope of all features.</summary>
        Public Function AreaOfInterest() As Object Implements ILayer.AreaOfInterest
            Return LayerExtent.Of(Me)
        End Function

        ' IFeatureSelection

        ''' <summary>Selects the features that filter (a query or spatial filter; Nothing = all) finds
        ''' through the class's Select, combined with the current selection by method
        ''' (esriSelectionResultEnum); justOne = only one.</summary>
        Public Sub SelectFeatures(Optional ByVal filter As Object = Nothing, Optional ByVal method As Object = Nothing, Optional ByVal justOne As Object = Nothing) Implements IFeatureSelection.SelectFeatures
            Dim eOption As esriSelectionOption = esriSelectionOption.esriSelectionOptionNormal
            If justOne IsNot Nothing AndAlso CBool(justOne) Then eOption = esriSelectionOption.esriSelectionOptionOnlyOne
            Dim pNew As ISelectionSet = CType(m_FeatureClass, ITable).Select(CType(filter, IQueryFilter), esriSelectionType.esriSelectionTypeHybrid, eOption, Nothing)
            Dim eResult As esriSelectionResultEnum = esriSelectionResultEnum.esriSelectionResultNew
            If method IsNot Nothing Then eResult = CType(method, esriSelectionResultEnum)
            Select Case eResult
                Case esriSelectionResultEnum.esriSelectionResultAdd
                    Dim pSel As ISelectionSet = CType(SelectionSet, ISelectionSet)
                    For Each lID As Integer In IDsOf(pNew)
                        pSel.Add(lID)
                    Next
                Case esriSelectionResultEnum.esriSelectionResultSubtract
                    Dim pSel As ISelectionSet = CType(SelectionSet, ISelectionSet)
                    Dim lIDs As List(Of Integer) = IDsOf(pNew)
                    pSel.RemoveList(lIDs.Count, lIDs.ToArray())
                Case esriSelectionResultEnum.esriSelectionResultAnd
                    Dim lKeep As List(Of Integer) = IDsOf(CType(SelectionSet, ISelectionSet))
                    Dim lDrop As New List(Of Integer)
                    For Each lID As Integer In IDsOf(pNew)
                        If Not lKeep.Contains(lID) Then lDrop.Add(lID)
                    Next
                    pNew.RemoveList(lDrop.Count, lDrop.ToArray())
                    m_SelectionSet = pNew
                Case esriSelectionResultEnum.esriSelectionResultXOR
                    Dim pSel As ISelectionSet = CType(SelectionSet, ISelectionSet)
                    Dim lHad As List(Of Integer) = IDsOf(pSel)
                    For Each lID As Integer In IDsOf(pNew)
                        If lHad.Contains(lID) Then pSel.RemoveList(1, {lID}) Else pSel.Add(lID)
                    Next
                Case Else
                    m_SelectionSet = pNew
            End Select
        End Sub

        ''' <summary>Adds one feature to the selection.</summary>
        Public Sub Add(Optional ByVal feature As Object = Nothing) Implements IFeatureSelection.Add
            CType(SelectionSet, ISelectionSet).Add(CInt(CType(feature, IFeature).OID))
        End Sub

        ''' <summary>Empties the selection.</summary>
        Public Sub Clear() Implements IFeatureSelection.Clear
            m_SelectionSet = Nothing
        End Sub

        ''' <summary>Tells that the selection changed; nothing is drawn, so nothing to do.</summary>
        Public Sub SelectionChanged() Implements IFeatureSelection.SelectionChanged
        End Sub

        ''' <summary>The selected features (an empty set when none is selected).</summary>
        Public Property SelectionSet() As Object Implements IFeatureSelection.SelectionSet
            Get
                If m_SelectionSet Is Nothing AndAlso m_FeatureClass IsNot Nothing Then
                    m_SelectionSet = CType(m_FeatureClass, ITable).Select(Nothing, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, Nothing)
                    Dim lIDs As List(Of Integer) = IDsOf(m_SelectionSet)
                    m_SelectionSet.RemoveList(lIDs.Count, lIDs.ToArray())
                End If
                Return m_SelectionSet
            End Get
            Set(ByVal value As Object)
                m_SelectionSet = CType(value, ISelectionSet)
            End Set
        End Property

        ''' <summary>Whether any feature is selected.</summary>
        Public ReadOnly Property HasSelection() As Boolean
            Get
                Return m_SelectionSet IsNot Nothing AndAlso m_SelectionSet.Count > 0
            End Get
        End Property

        ''' <summary>The OIDs of a selection set.</summary>
        Public Shared Function IDsOf(ByVal pSel As ISelectionSet) As List(Of Integer)
            Dim lIDs As New List(Of Integer)
            Dim pIDs As IEnumIDs = pSel.IDs
            pIDs.Reset()
            Dim lID As Integer = pIDs.Next()
            While lID <> -1
                lIDs.Add(lID)
                lID = pIDs.Next()
            End While
            Return lIDs
        End Function

        ' IDataLayer, IDataLayer2

        ''' <summary>The name of the class (an IDatasetName with its workspace name).</summary>
        Public ReadOnly Property DataSourceName() As Object Implements IDataLayer2.DataSourceName
            Get
                If TypeOf m_FeatureClass Is IDataset Then Return CType(m_FeatureClass, IDataset).FullName
                Return Nothing
            End Get
        End Property

        Private Function IDataLayer_DataSourceName() As Object Implements IDataLayer.DataSourceName
            Return DataSourceName
        End Function

        ''' <summary>Nothing to release: the data is not held open.</summary>
        Public Sub Disconnect() Implements IDataLayer2.Disconnect
        End Sub

        ''' <summary>The features whose shape holds the point (geom), nearest first; within one
        ''' hundredth of the layer's width for points and lines. Nothing when none.</summary>
        Public Function Identify(Optional ByVal geom As Object = Nothing) As Object Implements IIdentify.Identify
            Dim pPoint As NetTopologySuite.Geometries.Geometry = GeometryConvert.ToNts(CType(geom, IGeometry))
            Dim pExtent As IEnvelope = CType(AreaOfInterest(), IEnvelope)
            Dim dTol As Double = 0
            If pExtent IsNot Nothing Then dTol = Math.Max(CDbl(pExtent.XMax) - CDbl(pExtent.XMin), CDbl(pExtent.YMax) - CDbl(pExtent.YMin)) / 100
            Dim hits As New SortedList(Of Double, List(Of Object))
            Dim pCursor As IFeatureCursor = CType(Search(Nothing, False), IFeatureCursor)
            Dim pFeature As IFeature = pCursor.NextFeature
            While pFeature IsNot Nothing
                If pFeature.Shape IsNot Nothing Then
                    Dim g As NetTopologySuite.Geometries.Geometry = GeometryConvert.ToNts(pFeature.Shape)
                    Dim d As Double = g.Distance(pPoint)
                    If d = 0 OrElse (g.Dimension <> NetTopologySuite.Geometries.Dimension.Surface AndAlso d <= dTol) Then
                        If Not hits.ContainsKey(d) Then hits(d) = New List(Of Object)
                        hits(d).Add(New FeatureIdentifyObj(pFeature))
                    End If
                End If
                pFeature = pCursor.NextFeature
            End While
            If hits.Count = 0 Then Return Nothing
            Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
            For Each l As List(Of Object) In hits.Values
                For Each o As Object In l
                    pArray.Add(o)
                Next
            Next
            Return pArray
        End Function

        ' IGeoDataset

        Public ReadOnly Property Extent() As IEnvelope Implements IGeoDataset.Extent
            Get
                Return LayerExtent.Of(Me)
            End Get
        End Property

        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(m_FeatureClass, IGeoDataset).SpatialReference
            End Get
        End Property

        ' IDataset: the layer's class

        Private ReadOnly Property ClassDataset() As IDataset
            Get
                Return CType(m_FeatureClass, IDataset)
            End Get
        End Property
        Private ReadOnly Property IDataset_BrowseName() As String Implements IDataset.BrowseName
            Get
                Return ClassDataset.BrowseName
            End Get
        End Property
        Private ReadOnly Property IDataset_CanDelete() As Boolean Implements IDataset.CanDelete
            Get
                Return ClassDataset.CanDelete
            End Get
        End Property
        Private Sub IDataset_Delete() Implements IDataset.Delete
            ClassDataset.Delete()
        End Sub
        Private ReadOnly Property IDataset_FullName() As IName Implements IDataset.FullName
            Get
                Return ClassDataset.FullName
            End Get
        End Property
        Private ReadOnly Property IDataset_Name() As String Implements IDataset.Name
            Get
                Return ClassDataset.Name
            End Get
        End Property
        Private ReadOnly Property IDataset_Type() As esriDatasetType Implements IDataset.Type
            Get
                Return ClassDataset.Type
            End Get
        End Property
        Private ReadOnly Property IDataset_Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return ClassDataset.Workspace
            End Get
        End Property
        Private Sub IDataset_Rename(ByVal name As String) Implements IDataset.Rename
            ClassDataset.Rename(name)
        End Sub

        ' ITable: the layer's class

        Protected Overrides ReadOnly Property LayerTable() As ITable
            Get
                Return CType(m_FeatureClass, ITable)
            End Get
        End Property
    End Class

    Public Class FeatureLayerClass
        Inherits FeatureLayer
    End Class

    ''' <summary>What Identify finds on a feature layer: the feature (its row).</summary>
    Public Class FeatureIdentifyObj
        Implements IFeatureIdentifyObj, IRowIdentifyObject, IIdentifyObj
        Private ReadOnly m_Feature As IFeature
        Public Sub New(ByVal pFeature As IFeature)
            m_Feature = pFeature
        End Sub
        Public ReadOnly Property Row() As Object Implements IRowIdentifyObject.Row
            Get
                Return m_Feature
            End Get
        End Property
        Public ReadOnly Property Name() As Object Implements IIdentifyObj.Name
            Get
                Return CStr(m_Feature.OID)
            End Get
        End Property
    End Class

    ''' <summary>What Identify finds on a raster layer: the cell's value as text ("NoData" for none).</summary>
    Public Class RasterIdentifyObj
        Implements IRasterIdentifyObj, IIdentifyObj
        Private ReadOnly m_Value As String
        Public Sub New(ByVal sValue As String)
            m_Value = sValue
        End Sub
        Public ReadOnly Property Name() As Object Implements IRasterIdentifyObj.Name, IIdentifyObj.Name
            Get
                Return m_Value
            End Get
        End Property
        Public Function MapTip() As Object Implements IRasterIdentifyObj.MapTip
            Return m_Value
        End Function
    End Class

    ''' <summary>A layer of a raster (and of the dataset it was made from, when there is one).</summary>
    Public Class RasterLayer
        Inherits JoinableLayer
        Implements ILayer, IRasterLayer, IDataLayer, IDataLayer2, IIdentify, IGeoDataset, IDataset


        Private m_Raster As Object
        Private m_Dataset As Object
        Private m_Name As String = ""

        Public Property Visible() As Object = True Implements ILayer.Visible
        ''' <summary>
        ''' Stays Nothing until assigned, while an ArcObjects raster layer built by
        ''' CreateFromDataset, CreateFromRaster or CreateFromFilePath gets a default renderer.
        ''' </summary>
        Public Property Renderer() As Object Implements IRasterLayer.Renderer

        Public Property Name() As String Implements ILayer.Name, IRasterLayer.Name
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        ''' <summary>The layer shows the dataset's default raster; its name is the dataset's.</summary>
        Public Sub CreateFromDataset(Optional ByVal rasterDataset As Object = Nothing) Implements IRasterLayer.CreateFromDataset
            m_Dataset = rasterDataset
            m_Raster = CType(rasterDataset, IRasterDataset).CreateDefaultRaster
            If TypeOf rasterDataset Is IDataset Then m_Name = CType(rasterDataset, IDataset).Name
        End Sub

        ''' <summary>The layer shows the raster; its dataset is the one of the raster's first band, if any.</summary>
        Public Sub CreateFromRaster(Optional ByVal raster As Object = Nothing) Implements IRasterLayer.CreateFromRaster
            m_Raster = raster
            m_Dataset = Nothing
            Try
                If TypeOf raster Is IRasterBandCollection Then m_Dataset = CType(CType(raster, IRasterBandCollection).Item(0), IRasterBand).RasterDataset
            Catch ex As Exception
                m_Dataset = Nothing
            End Try
            If m_Name = "" AndAlso TypeOf m_Dataset Is IDataset Then m_Name = CType(m_Dataset, IDataset).Name
        End Sub

        ''' <summary>Opens the grid at the path (a folder workspace and a name in it).</summary>
        Public Sub CreateFromFilePath(Optional ByVal path As Object = Nothing) Implements IRasterLayer.CreateFromFilePath
            Dim sPath As String = CStr(path).Replace("/"c, "\"c).TrimEnd("\"c)
            Dim iSep As Integer = sPath.LastIndexOf("\"c)
            Dim pFactory As IWorkspaceFactory = New RasterWorkspaceFactory
            Dim pWorkspace As IRasterWorkspace = CType(pFactory.OpenFromFile(sPath.Substring(0, Math.Max(0, iSep)), 0), IRasterWorkspace)
            CreateFromDataset(pWorkspace.OpenRasterDataset(sPath.Substring(iSep + 1)))
        End Sub

        ''' <summary>Whether the layer has its data.</summary>
        Public ReadOnly Property Valid() As Object Implements ILayer.Valid
            Get
                Return m_Raster IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property Raster() As Object Implements IRasterLayer.Raster
            Get
                Return m_Raster
            End Get
        End Property

        ''' <summary>The dataset's full path (workspace path and name); "" for a raster with no dataset.</summary>
        Public ReadOnly Property FilePath() As Object Implements IRasterLayer.FilePath
            Get
                If Not TypeOf m_Dataset Is IDataset Then Return ""
                Dim pDS As IDataset = CType(m_Dataset, IDataset)
                Return pDS.Workspace.PathName.TrimEnd("\"c) & "\" & pDS.Name
            End Get
        End Property

        Public ReadOnly Property RowCount() As Object Implements IRasterLayer.RowCount
            Get
                Return CType(m_Raster, IRasterProps).Height
            End Get
        End Property

        Public ReadOnly Property ColumnCount() As Object Implements IRasterLayer.ColumnCount
            Get
                Return CType(m_Raster, IRasterProps).Width
            End Get
        End Property

        Public Function AreaOfInterest() As Object Implements ILayer.AreaOfInterest, IRasterLayer.AreaOfInterest
            Return LayerExtent.Of(Me)
        End Function

        Public ReadOnly Property DataSourceName() As Object Implements IDataLayer2.DataSourceName
            Get
                If TypeOf m_Dataset Is IDataset Then Return CType(m_Dataset, IDataset).FullName
                Return Nothing
            End Get
        End Property

        Private Function IDataLayer_DataSourceName() As Object Implements IDataLayer.DataSourceName
            Return DataSourceName
        End Function

        ''' <summary>Nothing to release: the cells are held in memory.</summary>
        Public Sub Disconnect() Implements IDataLayer2.Disconnect
        End Sub

        ''' <summary>The value of the cell under the point; Nothing outside the raster.</summary>
        Public Function Identify(Optional ByVal geom As Object = Nothing) As Object Implements IIdentify.Identify
            Dim pPoint As IPoint = CType(geom, IPoint)
            Dim pGrid As GridData = RasterStore.GridOf(m_Raster)
            Dim r As Integer = pGrid.RowOf(CDbl(pPoint.Y)), c As Integer = pGrid.ColOf(CDbl(pPoint.X))
            If Not pGrid.Inside(r, c) Then Return Nothing
            Dim v As Double = pGrid.Values(r, c)
            Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
            pArray.Add(New RasterIdentifyObj(If(Double.IsNaN(v), "NoData", v.ToString(Globalization.CultureInfo.InvariantCulture))))
            Return pArray
        End Function

        Public ReadOnly Property Extent() As IEnvelope Implements IGeoDataset.Extent
            Get
                Return LayerExtent.Of(Me)
            End Get
        End Property

        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(m_Raster, IRasterProps).SpatialReference
            End Get
        End Property

        ' IDataset: the layer's dataset

        Private ReadOnly Property RasterDatasetOf() As IDataset
            Get
                Return CType(m_Dataset, IDataset)
            End Get
        End Property
        Private ReadOnly Property IDataset_BrowseName() As String Implements IDataset.BrowseName
            Get
                Return RasterDatasetOf.BrowseName
            End Get
        End Property
        Private ReadOnly Property IDataset_CanDelete() As Boolean Implements IDataset.CanDelete
            Get
                Return RasterDatasetOf.CanDelete
            End Get
        End Property
        Private Sub IDataset_Delete() Implements IDataset.Delete
            RasterDatasetOf.Delete()
        End Sub
        Private ReadOnly Property IDataset_FullName() As IName Implements IDataset.FullName
            Get
                Return RasterDatasetOf.FullName
            End Get
        End Property
        Private ReadOnly Property IDataset_Name() As String Implements IDataset.Name
            Get
                Return RasterDatasetOf.Name
            End Get
        End Property
        Private ReadOnly Property IDataset_Type() As esriDatasetType Implements IDataset.Type
            Get
                Return RasterDatasetOf.Type
            End Get
        End Property
        Private ReadOnly Property IDataset_Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return RasterDatasetOf.Workspace
            End Get
        End Property
        Private Sub IDataset_Rename(ByVal name As String) Implements IDataset.Rename
            RasterDatasetOf.Rename(name)
        End Sub

        ' ITable: the raster's attribute table (Value, Count), made when first asked for

        Private m_Table As ITable
        Protected Overrides ReadOnly Property LayerTable() As ITable
            Get
                If m_Table Is Nothing Then m_Table = RasterStore.AttributeTableOf(RasterStore.GridOf(m_Raster))
                Return m_Table
            End Get
        End Property
    End Class

    Public Class RasterLayerClass
        Inherits RasterLayer
    End Class

    ''' <summary>A table shown in the map's table of contents.</summary>
    Public Class StandaloneTable
        Implements IStandaloneTable
        Private m_Table As Object
        Private m_Name As String = ""
        Public Property Table() As Object Implements IStandaloneTable.Table
            Get
                Return m_Table
            End Get
            Set(ByVal value As Object)
                m_Table = value
                If m_Name = "" AndAlso TypeOf value Is IDataset Then m_Name = CType(value, IDataset).Name
            End Set
        End Property
        Public Property Name() As Object Implements IStandaloneTable.Name
            Get
                Return m_Name
            End Get
            Set(ByVal value As Object)
                m_Name = CStr(value)
            End Set
        End Property
    End Class

    ''' <summary>The extents of layers.</summary>
    Public Module LayerExtent

        ''' <summary>The envelope of a layer's data (all features, or the raster's cells); Nothing
        ''' when it has none.</summary>
        Public Function [Of](ByVal pLayer As Object) As IEnvelope
            Dim e As NetTopologySuite.Geometries.Envelope = NtsOf(pLayer)
            If e Is Nothing OrElse e.IsNull Then Return Nothing
            Dim pEnv As IEnvelope = New Envelope
            pEnv.PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
            Return pEnv
        End Function

        ''' <summary>The union of the layers' extents; Nothing when none has one.</summary>
        Public Function OfAll(ByVal layers As IEnumerable(Of Object)) As IEnvelope
            Dim e As New NetTopologySuite.Geometries.Envelope
            For Each pLayer As Object In layers
                Try
                    Dim l As NetTopologySuite.Geometries.Envelope = NtsOf(pLayer)
                    If l IsNot Nothing Then e.ExpandToInclude(l)
                Catch ex As Exception
                End Try
            Next
            If e.IsNull Then Return Nothing
            Dim pEnv As IEnvelope = New Envelope
            pEnv.PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
            Return pEnv
        End Function

        Private Function NtsOf(ByVal pLayer As Object) As NetTopologySuite.Geometries.Envelope
            If TypeOf pLayer Is RasterLayer Then
                Dim pRaster As Object = CType(pLayer, RasterLayer).Raster
                If pRaster Is Nothing Then Return Nothing
                Dim g As GridData = RasterStore.GridOf(pRaster)
                Return New NetTopologySuite.Geometries.Envelope(g.XLL, g.XMax, g.YLL, g.YMax)
            End If
            If TypeOf pLayer Is FeatureLayer Then
                Dim pFL As FeatureLayer = CType(pLayer, FeatureLayer)
                If pFL.FeatureClass Is Nothing Then Return Nothing
                Dim e As New NetTopologySuite.Geometries.Envelope
                Dim pCursor As IFeatureCursor = CType(pFL.Search(Nothing, False), IFeatureCursor)
                Dim pFeature As IFeature = pCursor.NextFeature
                While pFeature IsNot Nothing
                    If pFeature.Shape IsNot Nothing Then e.ExpandToInclude(GeometryConvert.ToNts(pFeature.Shape).EnvelopeInternal)
                    pFeature = pCursor.NextFeature
                End While
                Return e
            End If
            If TypeOf pLayer Is ICompositeLayer Then
                Dim pComp As ICompositeLayer = CType(pLayer, ICompositeLayer)
                Dim e As New NetTopologySuite.Geometries.Envelope
                For i As Integer = 0 To CInt(pComp.Count) - 1
                    Dim l As NetTopologySuite.Geometries.Envelope = NtsOf(pComp.Layer(i))
                    If l IsNot Nothing Then e.ExpandToInclude(l)
                Next
                Return e
            End If
            Return Nothing
        End Function

    End Module

End Namespace
