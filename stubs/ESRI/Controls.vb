' Stand-in for ArcObjects (ESRI.ArcGIS.Controls): the snapping extension (the host starts one). It
' holds its settings; its point snapper finds nothing: the editor's classic snap agents do the
' snapping here.

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Controls

    Public Enum esriSnappingType
        esriSnappingTypeNone = 0
        esriSnappingTypeVertex = 2
    End Enum

    Public Interface IPointSnapper
        Sub ExcludedLayers(ByRef layerSet As Object)
        Function Snap(Optional ByVal point As Object = Nothing) As Object
    End Interface

    Public Interface ISnappingEnvironment
        Property Enabled() As Object
        Function PointSnapper() As Object
        Property SnappingType() As Object
        Property Tolerance() As Object
    End Interface

    Public Interface ISnappingResult
        Function Location() As Object
    End Interface

    <ProgId("esriControls.Snapping")>
    Public Class SnappingEnvironment
        Implements IExtension, ISnappingEnvironment

        Private ReadOnly m_Snapper As New PointSnapper

        Public Property Enabled() As Object = True Implements ISnappingEnvironment.Enabled
        Public Property SnappingType() As Object = esriSnappingType.esriSnappingTypeVertex Implements ISnappingEnvironment.SnappingType
        Public Property Tolerance() As Object = 10 Implements ISnappingEnvironment.Tolerance

        Public ReadOnly Property Name() As String Implements IExtension.Name
            Get
                Return "ESRI Snapping"
            End Get
        End Property

        Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        End Sub

        Public Sub Shutdown() Implements IExtension.Shutdown
        End Sub

        Public Function PointSnapper() As Object Implements ISnappingEnvironment.PointSnapper
            Return m_Snapper
        End Function
    End Class

    ''' <summary>Holds the layers it leaves out; Snap finds nothing.</summary>
    Public Class PointSnapper
        Implements IPointSnapper
        Private ReadOnly m_Excluded As ISet = New ESRI.ArcGIS.esriSystem.Set

        ''' <summary>Gives the set of excluded layers in layerSet.</summary>
        Public Sub ExcludedLayers(ByRef layerSet As Object) Implements IPointSnapper.ExcludedLayers
            layerSet = m_Excluded
        End Sub

        ''' <summary>
        ''' The point is ignored and Nothing comes back every time, whereas ArcObjects returns an
        ''' ISnappingResult when something lies within the tolerance.
        ''' </summary>
        Public Function Snap(Optional ByVal point As Object = Nothing) As Object Implements IPointSnapper.Snap
            Return Nothing
        End Function
    End Class

End Namespace
