' The stand-in of ArcMap (the start): the one document, its focus map and the map's layers.

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

Public Class ArcMapDocument
    Implements IDocument
    Implements IMxDocument

    Private ReadOnly m_App As ArcMapApplication
    Private ReadOnly m_CommandBars As ArcMapCommandBars
    Public ReadOnly Map As New ArcMapMap
    ''' <summary>The .mxd the document was opened from or saved to; "" for none.</summary>
    Public Path As String = ""
    Private m_RelativePaths As Object = False

    Public Sub New(ByVal app As ArcMapApplication)
        m_App = app
        m_CommandBars = New ArcMapCommandBars(app)
    End Sub

    ''' <summary>Empties the document: no layers, no file.</summary>
    Public Sub Clear()
        Map.LayerList.Clear()
        Path = ""
    End Sub

    Public ReadOnly Property Title() As String Implements IDocument.Title
        Get
            If Path = "" Then Return "Untitled"
            Return System.IO.Path.GetFileName(Path)
        End Get
    End Property

    Public ReadOnly Property CommandBars() As Object Implements IDocument.CommandBars
        Get
            Return m_CommandBars
        End Get
    End Property

    Public ReadOnly Property ActivatedView() As Object Implements IMxDocument.ActivatedView
        Get
            Return Map
        End Get
    End Property

    Public ReadOnly Property ActiveView() As Object Implements IMxDocument.ActiveView
        Get
            Return Map
        End Get
    End Property

    Public ReadOnly Property FocusMap() As Object Implements IMxDocument.FocusMap
        Get
            Return Map
        End Get
    End Property

    Public ReadOnly Property PageLayout() As Object
        Get
            Return Map
        End Get
    End Property

    Public Property RelativePaths() As Object Implements IMxDocument.RelativePaths
        Get
            Return m_RelativePaths
        End Get
        Set(ByVal value As Object)
            m_RelativePaths = value
        End Set
    End Property

    Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        If m_App.Form IsNot Nothing Then m_App.Form.RefreshContents()
    End Sub

    Public Sub AddLayer(ByVal layer As Object)
        Map.AddLayer(layer)
        UpdateContents()
    End Sub

End Class

''' <summary>The focus map: its name, its layers (index 0 on top) and an extent that may be Nothing.</summary>
Public Class ArcMapMap
    Implements IMap
    Implements IActiveView

    Public ReadOnly LayerList As New List(Of Object)
    Public Property Name As String = "Layers"
    ''' <summary>An envelope (XMin, XMax, YMin, YMax) that the map panel's pixels map to, or Nothing.</summary>
    Public Property Extent As Object
    Private m_SpatialReference As Object

    Public Sub AddLayer(Optional ByVal p1 As Object = Nothing) Implements IMap.AddLayer
        If p1 IsNot Nothing Then LayerList.Insert(0, p1)
    End Sub

    Public Sub ClearSelection() Implements IMap.ClearSelection
    End Sub

    Public Sub DeleteLayer(Optional ByVal p1 As Object = Nothing) Implements IMap.DeleteLayer
        LayerList.Remove(p1)
    End Sub

    Public ReadOnly Property FeatureSelection() As Object Implements IMap.FeatureSelection
        Get
            Return Nothing
        End Get
    End Property

    Public Function Layer(Optional ByVal p1 As Object = Nothing) As Object Implements IMap.Layer
        Return LayerList(CInt(p1))
    End Function

    Public ReadOnly Property LayerCount() As Object Implements IMap.LayerCount
        Get
            Return LayerList.Count
        End Get
    End Property

    Public Function Layers(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing) As Object Implements IMap.Layers
        Return New ArcMapEnumLayer(LayerList)
    End Function

    Public ReadOnly Property SpatialReference() As Object Implements IMap.SpatialReference
        Get
            Return m_SpatialReference
        End Get
    End Property

    Public Sub PartialRefresh(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing) Implements IActiveView.PartialRefresh
    End Sub

    Public Sub Refresh() Implements IActiveView.Refresh
    End Sub

    ''' <summary>A layer's name as the table of contents shows it.</summary>
    Public Shared Function LayerName(ByVal layer As Object) As String
        Try
            If TypeOf layer Is ILayer Then Return CStr(CType(layer, ILayer).Name)
            Return CStr(layer.Name)
        Catch ex As Exception
            Return layer.GetType().Name
        End Try
    End Function

End Class

''' <summary>The layers of the map, one by one.</summary>
Public Class ArcMapEnumLayer
    Implements IEnumLayer

    Private ReadOnly m_Layers As List(Of Object)
    Private m_Pos As Integer

    Public Sub New(ByVal layers As List(Of Object))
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

''' <summary>A layer read back from a .mxd: only its name.</summary>
Public Class ArcMapNamedLayer
    Implements ILayer

    Private ReadOnly m_Name As String

    Public Sub New(ByVal name As String)
        m_Name = name
    End Sub

    Public ReadOnly Property Name() As Object Implements ILayer.Name
        Get
            Return m_Name
        End Get
    End Property

End Class
