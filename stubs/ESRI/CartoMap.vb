' Stand-in for ArcObjects (ESRI.ArcGIS.Carto): the map (the host's focus map): its layers
' (index 0 on top), selection, spatial reference, graphics, standalone tables and a screen display
' whose pixels map onto the union of the layers' extents.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display

Namespace ESRI.ArcGIS.Carto

    Public Class Map
        Implements IMap, IBasicMap, IActiveView, IGraphicsContainer, IGraphicsContainerSelect, IStandaloneTableCollection

        ''' <summary>The UID value (IGeoFeatureLayer's interface ID) that Layers takes to list only feature layers.</summary>
        Private Const IID_IGeoFeatureLayer As String = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"

        ''' <summary>The layers, index 0 on top.</summary>
        Public ReadOnly LayerList As New List(Of Object)
        Private ReadOnly m_Tables As New List(Of Object)
        Private ReadOnly m_Elements As New List(Of Object)
        Private ReadOnly m_SelectedElements As New List(Of Object)
        Private ReadOnly m_Display As New ScreenDisplay
        Private m_Extent As IEnvelope

        Public Property Name() As Object = "Layers" Implements IMap.Name
        ''' <summary>The map's spatial reference: the first layer added with one gives it.</summary>
        Public Property SpatialReference() As Object Implements IMap.SpatialReference

        ''' <summary>Raised by Refresh and PartialRefresh, so the host can redraw.</summary>
        Public Event Refreshed As EventHandler

        ''' <summary>Adds a layer on top.</summary>
        Public Sub AddLayer(Optional ByVal layer As Object = Nothing) Implements IMap.AddLayer
            If layer Is Nothing Then Return
            LayerList.Insert(0, layer)
            If SpatialReference Is Nothing AndAlso TypeOf layer Is IGeoDataset Then
                Try
                    SpatialReference = CType(layer, IGeoDataset).SpatialReference
                Catch ex As Exception
                End Try
            End If
        End Sub

        Public Sub DeleteLayer(Optional ByVal layer As Object = Nothing) Implements IMap.DeleteLayer
            LayerList.Remove(layer)
        End Sub

        ''' <summary>Moves the layer to index toIndex.</summary>
        Public Sub MoveLayer(Optional ByVal layer As Object = Nothing, Optional ByVal toIndex As Object = Nothing) Implements IMap.MoveLayer
            If Not LayerList.Remove(layer) Then Return
            LayerList.Insert(Math.Max(0, Math.Min(CInt(toIndex), LayerList.Count)), layer)
        End Sub

        Public Function Layer(Optional ByVal index As Object = Nothing) As ILayer Implements IMap.Layer, IBasicMap.Layer
            Return LayerList(CInt(index))
        End Function

        Public ReadOnly Property LayerCount() As Integer Implements IMap.LayerCount, IBasicMap.LayerCount
            Get
                Return LayerList.Count
            End Get
        End Property

        ''' <summary>The layers (recursive = also those inside group layers); uid, a UID, may ask for the
        ''' feature layers only.</summary>
        Public Function Layers(Optional ByVal uid As Object = Nothing, Optional ByVal recursive As Object = Nothing) As Object Implements IMap.Layers
            Dim bRecursive As Boolean = recursive IsNot Nothing AndAlso CBool(recursive)
            Dim bFeatureOnly As Boolean = uid IsNot Nothing AndAlso String.Equals(CStr(CType(uid, IUID).Value), IID_IGeoFeatureLayer, StringComparison.OrdinalIgnoreCase)
            Dim list As New List(Of Object)
            For Each pLayer As Object In AllLayers(bRecursive)
                If Not bFeatureOnly OrElse TypeOf pLayer Is IGeoFeatureLayer Then list.Add(pLayer)
            Next
            Return New EnumLayer(list)
        End Function

        ''' <summary>The layers, top first; with bRecursive also the layers of group layers after each group.</summary>
        Public Function AllLayers(ByVal bRecursive As Boolean) As List(Of Object)
            Dim list As New List(Of Object)
            For Each pLayer As Object In LayerList
                AddTo(list, pLayer, bRecursive)
            Next
            Return list
        End Function

        Private Shared Sub AddTo(ByVal list As List(Of Object), ByVal pLayer As Object, ByVal bRecursive As Boolean)
            list.Add(pLayer)
            If bRecursive AndAlso TypeOf pLayer Is ICompositeLayer Then
                Dim pComp As ICompositeLayer = CType(pLayer, ICompositeLayer)
                For i As Integer = 0 To CInt(pComp.Count) - 1
                    AddTo(list, pComp.Layer(i), True)
                Next
            End If
        End Sub

        ' Selection

        Public Sub ClearSelection() Implements IMap.ClearSelection
            For Each pLayer As Object In AllLayers(True)
                If TypeOf pLayer Is IFeatureSelection Then CType(pLayer, IFeatureSelection).Clear()
            Next
        End Sub

        ''' <summary>The selected features of all feature layers.</summary>
        Public ReadOnly Property FeatureSelection() As Object Implements IMap.FeatureSelection
            Get
                Dim features As New List(Of Object)
                For Each pLayer As Object In AllLayers(True)
                    If Not TypeOf pLayer Is FeatureLayer OrElse Not CType(pLayer, FeatureLayer).HasSelection Then Continue For
                    Dim pCursor As ICursor = Nothing
                    CType(CType(pLayer, FeatureLayer).SelectionSet, ISelectionSet).Search(Nothing, False, pCursor)
                    Dim pRow As IRow = pCursor.NextRow()
                    While pRow IsNot Nothing
                        features.Add(pRow)
                        pRow = pCursor.NextRow()
                    End While
                Next
                Return New EnumFeature(features)
            End Get
        End Property

        Public ReadOnly Property SelectionCount() As Object Implements IMap.SelectionCount
            Get
                Dim n As Integer = 0
                For Each pLayer As Object In AllLayers(True)
                    If TypeOf pLayer Is FeatureLayer AndAlso CType(pLayer, FeatureLayer).HasSelection Then n += CType(CType(pLayer, FeatureLayer).SelectionSet, ISelectionSet).Count
                Next
                Return n
            End Get
        End Property

        ''' <summary>Selects in each selectable feature layer the features that meet the shape (an
        ''' envelope, a polygon, or a point taken with a tolerance of 3 pixels), combined as the
        ''' selectionEnvironment says; justOne = only one feature.</summary>
        Public Sub SelectByShape(Optional ByVal shape As Object = Nothing, Optional ByVal selectionEnvironment As Object = Nothing, Optional ByVal justOne As Object = Nothing) Implements IMap.SelectByShape
            Dim pShape As Object = shape
            If TypeOf shape Is IPoint Then
                Dim pPoint As IPoint = CType(shape, IPoint)
                Dim dTol As Double = CType(ScreenDisplay(), ScreenDisplay).DisplayTransformation.FromPoints(3)
                Dim pEnv As IEnvelope = New Envelope
                pEnv.PutCoords(CDbl(pPoint.X) - dTol, CDbl(pPoint.Y) - dTol, CDbl(pPoint.X) + dTol, CDbl(pPoint.Y) + dTol)
                pShape = pEnv
            End If
            Dim eResult As esriSelectionResultEnum = esriSelectionResultEnum.esriSelectionResultNew
            If TypeOf selectionEnvironment Is ISelectionEnvironment Then eResult = CType(CType(selectionEnvironment, ISelectionEnvironment).CombinationMethod, esriSelectionResultEnum)
            For Each pLayer As Object In AllLayers(True)
                If Not TypeOf pLayer Is FeatureLayer Then Continue For
                Dim pFL As FeatureLayer = CType(pLayer, FeatureLayer)
                If pFL.FeatureClass Is Nothing OrElse Not CBool(pFL.Selectable) Then Continue For
                Dim pFilter As ISpatialFilter = New SpatialFilter
                pFilter.Geometry = pShape
                pFilter.GeometryField = pFL.FeatureClass.ShapeFieldName
                pFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                pFL.SelectFeatures(pFilter, eResult, justOne)
            Next
        End Sub

        ' Page and view

        Public Sub GetPageSize(Optional ByVal widthInches As Object = Nothing, Optional ByVal heightInches As Object = Nothing) Implements IMap.GetPageSize
        End Sub

        ''' <summary>The union of the layers' extents; Nothing for a map with no data.</summary>
        Public ReadOnly Property FullExtent() As Object Implements IActiveView.FullExtent
            Get
                Return LayerExtent.OfAll(LayerList)
            End Get
        End Property

        ''' <summary>The extent shown: the full extent unless one was set.</summary>
        Public Property Extent() As Object Implements IActiveView.Extent
            Get
                If m_Extent IsNot Nothing Then Return m_Extent
                Return FullExtent
            End Get
            Set(ByVal value As Object)
                m_Extent = CType(value, IEnvelope)
            End Set
        End Property

        ''' <summary>The display; its transformation maps the device's pixels onto the extent shown.</summary>
        Public Function ScreenDisplay() As Object Implements IActiveView.ScreenDisplay
            m_Display.DisplayTransformation.VisibleBounds = CType(Extent, IEnvelope)
            Return m_Display
        End Function

        ''' <summary>The display as it is, its bounds not brought up to the map's extent (for the host).</summary>
        Public ReadOnly Property Display() As ScreenDisplay
            Get
                Return m_Display
            End Get
        End Property

        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent Refreshed(Me, EventArgs.Empty)
        End Sub

        Public Sub PartialRefresh(Optional ByVal phase As Object = Nothing, Optional ByVal data As Object = Nothing, Optional ByVal envelope As Object = Nothing) Implements IActiveView.PartialRefresh
            RaiseEvent Refreshed(Me, EventArgs.Empty)
        End Sub

        Public Sub ContentsChanged() Implements IActiveView.ContentsChanged
            RaiseEvent Refreshed(Me, EventArgs.Empty)
        End Sub

        ' Graphics

        Public ReadOnly Property Elements() As List(Of Object)
            Get
                Return m_Elements
            End Get
        End Property

        Public Sub AddElement(Optional ByVal element As Object = Nothing, Optional ByVal zorder As Object = Nothing) Implements IGraphicsContainer.AddElement
            m_Elements.Add(element)
        End Sub

        Public Sub DeleteAllElements() Implements IGraphicsContainer.DeleteAllElements
            m_Elements.Clear()
            m_SelectedElements.Clear()
        End Sub

        ''' <summary>A map has no frames of its own.</summary>
        Public Function FindFrame(Optional ByVal frameObject As Object = Nothing) As Object Implements IGraphicsContainer.FindFrame
            Return Nothing
        End Function

        Public Sub SelectElement(Optional ByVal element As Object = Nothing) Implements IGraphicsContainerSelect.SelectElement
            If Not m_SelectedElements.Contains(element) Then m_SelectedElements.Add(element)
        End Sub

        Public Function SelectedElements() As Object Implements IGraphicsContainerSelect.SelectedElements
            Return New EnumElement(m_SelectedElements)
        End Function

        ' Standalone tables

        Public Sub AddStandaloneTable(Optional ByVal table As Object = Nothing) Implements IStandaloneTableCollection.AddStandaloneTable
            m_Tables.Add(table)
        End Sub

        Public Sub RemoveStandaloneTable(Optional ByVal table As Object = Nothing) Implements IStandaloneTableCollection.RemoveStandaloneTable
            m_Tables.Remove(table)
        End Sub

        Public Function StandaloneTable(Optional ByVal index As Object = Nothing) As Object Implements IStandaloneTableCollection.StandaloneTable
            Return m_Tables(CInt(index))
        End Function

        Public Function StandaloneTableCount() As Object Implements IStandaloneTableCollection.StandaloneTableCount
            Return m_Tables.Count
        End Function

        ''' <summary>Empties the map: no layers, tables, graphics or spatial reference.</summary>
        Public Sub Clear()
            LayerList.Clear()
            m_Tables.Clear()
            m_Elements.Clear()
            m_SelectedElements.Clear()
            m_Extent = Nothing
            SpatialReference = Nothing
        End Sub

        ''' <summary>A layer's name as the table of contents shows it.</summary>
        Public Shared Function LayerName(ByVal pLayer As Object) As String
            If TypeOf pLayer Is ILayer Then Return CType(pLayer, ILayer).Name
            Return pLayer.GetType().Name
        End Function
    End Class

    Public Class MapClass
        Inherits Map
    End Class

    ''' <summary>Layers, one by one; Nothing after the last.</summary>
    Public Class EnumLayer
        Implements IEnumLayer
        Private ReadOnly m_Layers As List(Of Object)
        Private m_Pos As Integer
        Public Sub New(ByVal layers As IEnumerable(Of Object))
            m_Layers = New List(Of Object)(layers)
        End Sub
        Public Function [Next]() As Object Implements IEnumLayer.Next
            If m_Pos >= m_Layers.Count Then Return Nothing
            m_Pos += 1
            Return m_Layers(m_Pos - 1)
        End Function
        Public Sub Reset() Implements IEnumLayer.Reset
            m_Pos = 0
        End Sub
    End Class

    ''' <summary>Features, one by one; Nothing after the last.</summary>
    Public Class EnumFeature
        Implements IEnumFeature, IEnumFeatureSetup
        Private ReadOnly m_Features As List(Of Object)
        Private m_Pos As Integer
        Public Property AllFields() As Object = True Implements IEnumFeatureSetup.AllFields
        Public Sub New(ByVal features As List(Of Object))
            m_Features = features
        End Sub
        Public Function [Next]() As Object Implements IEnumFeature.Next
            If m_Pos >= m_Features.Count Then Return Nothing
            m_Pos += 1
            Return m_Features(m_Pos - 1)
        End Function
    End Class

End Namespace
