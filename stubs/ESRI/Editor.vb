' Stand-in for ArcObjects (ESRI.ArcGIS.Editor): only the types and members the parts use.

Namespace ESRI.ArcGIS.Editor

    Public Class FeatureSnap
    End Class

    Public Class SketchOperation
    End Class

    Public Enum esriEditState
        esriStateNotEditing = 0
    End Enum

    Public Enum esriSnapToleranceUnits
        esriSnapToleranceMapUnits = 0
    End Enum

    Public Interface IEditLayers
        ReadOnly Property CurrentLayer() As Object
        Sub SetCurrentLayer(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
    End Interface

    Public Interface IEditor
        ReadOnly Property EditSelection() As Object
        ReadOnly Property EditState() As Object
        ReadOnly Property SelectionCount() As Object
        Sub StartEditing(Optional ByVal p1 As Object = Nothing)
        Sub StartOperation()
        Sub StopEditing(Optional ByVal p1 As Object = Nothing)
        Sub StopOperation(Optional ByVal p1 As Object = Nothing)
    End Interface

    Public Interface IEditSketch
        Sub AddPoint(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
        Sub FinishSketch()
        ReadOnly Property Geometry() As Object
        ReadOnly Property LastPoint() As Object
        Sub RefreshSketch()
        ReadOnly Property Vertex() As Object
    End Interface

    Public Interface IFeatureSnapAgent
        Property FeatureClass() As Object
        Property HitType() As Object
    End Interface

    Public Interface ISketchOperation
        Sub Finish(Optional ByVal p1 As Object = Nothing)
        Property MenuString() As Object
        Sub Start(Optional ByVal p1 As Object = Nothing)
    End Interface

    Public Interface ISnapAgent
        ReadOnly Property Name() As Object
    End Interface

    Public Interface ISnapEnvironment
        Sub AddSnapAgent(Optional ByVal p1 As Object = Nothing)
        Sub ClearSnapAgents()
        Function SnapAgent(Optional ByVal p1 As Object = Nothing) As Object
        ReadOnly Property SnapAgentCount() As Object
        Function SnapPoint(Optional ByVal p1 As Object = Nothing) As Object
        Property SnapTolerance() As Object
        Property SnapToleranceUnits() As Object
    End Interface

    Public Interface ISnappingWindow
        Sub Hide()
        Sub RefreshContents()
        Sub Show()
    End Interface

End Namespace
