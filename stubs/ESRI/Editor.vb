' Stand-in for ArcObjects (ESRI.ArcGIS.Editor): the editor extension (the host starts one) with its
' edit session on a workspace, current layer, sketch, snap agents and events, and its tools: the
' point tool creates a point feature where the map is clicked, the edit tool selects the features
' near the click.

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Editor

    ''' <summary>
    ''' Only two states exist in this stub. ArcObjects' esriEditState also has
    ''' esriStateEditingUnfocused, for a session whose map is not the focus map.
    ''' </summary>
    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
    End Enum

    Public Enum esriSnapToleranceUnits
        esriSnapToleranceMapUnits = 0
        esriSnapTolerancePixels = 1
    End Enum

    Public Interface IEditor
        ReadOnly Property EditSelection() As Object
        ReadOnly Property EditState() As Object
        ReadOnly Property SelectionCount() As Object
        Sub StartEditing(Optional ByVal workspace As Object = Nothing)
        Sub StartOperation()
        Sub StopEditing(Optional ByVal saveChanges As Object = Nothing)
        Sub StopOperation(Optional ByVal menuText As Object = Nothing)
        Sub AbortOperation()
        Function HasEdits() As Object
        Property CurrentTask() As Object
        ReadOnly Property Map() As Object
        ReadOnly Property EditWorkspace() As Object
        ReadOnly Property Display() As Object
    End Interface

    Public Interface IEditLayers
        ReadOnly Property CurrentLayer() As Object
        Sub SetCurrentLayer(Optional ByVal layer As Object = Nothing, Optional ByVal subtype As Object = Nothing)
    End Interface

    Public Interface IEditSketch
        Sub AddPoint(Optional ByVal point As Object = Nothing, Optional ByVal allowUndo As Object = Nothing)
        Sub FinishSketch()
        ReadOnly Property Geometry() As Object
        ReadOnly Property LastPoint() As Object
        Sub RefreshSketch()
        ReadOnly Property Vertex() As Object
        Property GeometryType() As Object
    End Interface

    Public Interface IEditProperties4
        Property ClassicSnapping() As Object
    End Interface

    Public Interface ISnapAgent
        ReadOnly Property Name() As Object
    End Interface

    Public Interface IFeatureSnapAgent
        Property FeatureClass() As Object
        Property HitType() As Object
    End Interface

    Public Interface IFeatureSnapAgent2
    End Interface

    Public Interface ISnapEnvironment
        Sub AddSnapAgent(Optional ByVal snapAgent As Object = Nothing)
        Sub ClearSnapAgents()
        Function SnapAgent(Optional ByVal index As Object = Nothing) As Object
        ReadOnly Property SnapAgentCount() As Object
        Function SnapPoint(Optional ByVal point As Object = Nothing) As Object
        Property SnapTolerance() As Object
        Property SnapToleranceUnits() As Object
    End Interface

    Public Interface ISnapEnvironment3
        Function SnapPoint(Optional ByVal point As Object = Nothing) As Object
    End Interface

    Public Interface ISnappingWindow
        Sub Hide()
        Sub RefreshContents()
        Sub Show()
    End Interface

    Public Interface ISketchOperation
        Sub Finish(Optional ByVal invalEnv As Object = Nothing)
        Property MenuString() As Object
        Sub Start(Optional ByVal editor As Object = Nothing)
    End Interface

    Public Delegate Sub IEditEvents_OnCreateFeatureEventHandler(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject)
    Public Delegate Sub IEditEvents_OnSelectionChangedEventHandler()
    Public Delegate Sub IEditEvents_OnStopEditingEventHandler(ByVal save As Boolean)

    ''' <summary>
    ''' Only three events are declared here. ArcObjects' IEditEvents also raises OnStartEditing,
    ''' OnChangeFeature, OnDeleteFeature and others, which no code can handle through this stub.
    ''' </summary>
    Public Interface IEditEvents_Event
        Event OnCreateFeature As IEditEvents_OnCreateFeatureEventHandler
        Event OnSelectionChanged As IEditEvents_OnSelectionChangedEventHandler
        Event OnStopEditing As IEditEvents_OnStopEditingEventHandler
    End Interface

    ''' <summary>Snaps to the features of a feature class: to their boundaries, vertices or end points
    ''' (HitType, esriGeometryHitPartType).</summary>
    Public Class FeatureSnap
        Implements IFeatureSnapAgent, IFeatureSnapAgent2, ISnapAgent
        Public Property FeatureClass() As Object Implements IFeatureSnapAgent.FeatureClass
        Public Property HitType() As Object = esriGeometryHitPartType.esriGeometryPartBoundary Implements IFeatureSnapAgent.HitType
        Public ReadOnly Property Name() As Object Implements ISnapAgent.Name
            Get
                If TypeOf FeatureClass Is IDataset Then Return CType(FeatureClass, IDataset).Name
                Return ""
            End Get
        End Property

        ''' <summary>The nearest place to (x, y) on the class's features as HitType says, and its
        ''' distance; Nothing when the class has no features.</summary>
        Friend Function Nearest(ByVal pPoint As NetTopologySuite.Geometries.Point, ByRef dDistance As Double) As NetTopologySuite.Geometries.Coordinate
            Dim best As NetTopologySuite.Geometries.Coordinate = Nothing
            dDistance = Double.MaxValue
            Dim pCursor As IFeatureCursor = CType(FeatureClass, IFeatureClass).Search(Nothing, False)
            Dim pFeature As IFeature = pCursor.NextFeature
            While pFeature IsNot Nothing
                If pFeature.Shape IsNot Nothing Then
                    Dim g As NetTopologySuite.Geometries.Geometry = GeometryConvert.ToNts(pFeature.Shape)
                    Dim candidates As New List(Of NetTopologySuite.Geometries.Coordinate)
                    Select Case CType(HitType, esriGeometryHitPartType)
                        Case esriGeometryHitPartType.esriGeometryPartVertex
                            candidates.AddRange(g.Coordinates)
                        Case esriGeometryHitPartType.esriGeometryPartEndpoint
                            For i As Integer = 0 To g.NumGeometries - 1
                                Dim part As NetTopologySuite.Geometries.Geometry = g.GetGeometryN(i)
                                If part.Coordinates.Length > 0 Then
                                    candidates.Add(part.Coordinates(0))
                                    candidates.Add(part.Coordinates(part.Coordinates.Length - 1))
                                End If
                            Next
                        Case Else
                            Dim target As NetTopologySuite.Geometries.Geometry = g
                            If g.Dimension = NetTopologySuite.Geometries.Dimension.Surface Then target = g.Boundary
                            candidates.Add(NetTopologySuite.Operation.Distance.DistanceOp.NearestPoints(target, pPoint)(0))
                    End Select
                    For Each c As NetTopologySuite.Geometries.Coordinate In candidates
                        Dim d As Double = c.Distance(pPoint.Coordinate)
                        If d < dDistance Then
                            dDistance = d
                            best = c
                        End If
                    Next
                End If
                pFeature = pCursor.NextFeature
            End While
            Return best
        End Function
    End Class

    ''' <summary>An edit operation on the sketch; it only holds its name.</summary>
    Public Class SketchOperation
        Implements ISketchOperation
        Public Property MenuString() As Object = "" Implements ISketchOperation.MenuString
        ''' <summary>
        ''' Start and Finish do nothing in this stub. In ArcObjects, Start begins an edit operation
        ''' for the sketch change and Finish ends it, so the change lands on the undo stack under
        ''' MenuString.
        ''' </summary>
        Public Sub Start(Optional ByVal editor As Object = Nothing) Implements ISketchOperation.Start
        End Sub
        Public Sub Finish(Optional ByVal invalEnv As Object = Nothing) Implements ISketchOperation.Finish
        End Sub
    End Class

    ''' <summary>The editor: one edit session at a time on one workspace (through its IWorkspaceEdit).
    ''' Its tools make the edits; it raises OnCreateFeature for a feature its point tool made,
    ''' OnSelectionChanged when its edit tool changed the selection, and OnStopEditing when the session
    ''' ends (by StopEditing, or when the workspace's session was stopped by other code).</summary>
    <ProgId("esriEditor.Editor")>
    Public Class Editor
        Implements IExtension, IEditor, IEditLayers, IEditSketch, IEditProperties4, ISnapEnvironment, ISnapEnvironment3, IEditEvents_Event

        Private m_App As IApplication
        Private m_Workspace As IWorkspace
        Private m_CurrentLayer As Object
        Private ReadOnly m_SnapAgents As New List(Of Object)
        Private ReadOnly m_Sketch As New List(Of IPoint)

        Public Event OnCreateFeature As IEditEvents_OnCreateFeatureEventHandler Implements IEditEvents_Event.OnCreateFeature
        Public Event OnSelectionChanged As IEditEvents_OnSelectionChangedEventHandler Implements IEditEvents_Event.OnSelectionChanged
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler Implements IEditEvents_Event.OnStopEditing

        Public Property ClassicSnapping() As Object = False Implements IEditProperties4.ClassicSnapping
        Public Property SnapTolerance() As Object = 10.0 Implements ISnapEnvironment.SnapTolerance
        Public Property SnapToleranceUnits() As Object = esriSnapToleranceUnits.esriSnapTolerancePixels Implements ISnapEnvironment.SnapToleranceUnits
        Public Property CurrentTask() As Object Implements IEditor.CurrentTask
        Public Property GeometryType() As Object = esriGeometryType.esriGeometryPoint Implements IEditSketch.GeometryType

        ' IExtension

        Public ReadOnly Property Name() As String Implements IExtension.Name
            Get
                Return "ESRI Object Editor"
            End Get
        End Property

        ''' <summary>initializationData is the application.</summary>
        Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
            m_App = CType(initializationData, IApplication)
        End Sub

        Public Sub Shutdown() Implements IExtension.Shutdown
        End Sub

        ' The session

        Public ReadOnly Property EditState() As Object Implements IEditor.EditState
            Get
                If m_Workspace Is Nothing Then Return esriEditState.esriStateNotEditing
                Return esriEditState.esriStateEditing
            End Get
        End Property

        Public ReadOnly Property EditWorkspace() As Object Implements IEditor.EditWorkspace
            Get
                Return m_Workspace
            End Get
        End Property

        Public ReadOnly Property Map() As Object Implements IEditor.Map
            Get
                Return CType(m_App.Document, IMxDocument).FocusMap
            End Get
        End Property

        Public ReadOnly Property Display() As Object Implements IEditor.Display
            Get
                Return CType(Map, IActiveView).ScreenDisplay
            End Get
        End Property

        ''' <summary>Starts an edit session on the workspace.</summary>
        Public Sub StartEditing(Optional ByVal workspace As Object = Nothing) Implements IEditor.StartEditing
            If m_Workspace IsNot Nothing Then Return
            Dim pWorkspaceEdit As IWorkspaceEdit = CType(workspace, IWorkspaceEdit)
            If Not pWorkspaceEdit.IsBeingEdited Then pWorkspaceEdit.StartEditing(True)
            m_Workspace = CType(workspace, IWorkspace)
            m_Sketch.Clear()
        End Sub

        ''' <summary>Ends the session, keeping the edits when saveChanges is True, and raises OnStopEditing.</summary>
        Public Sub StopEditing(Optional ByVal saveChanges As Object = Nothing) Implements IEditor.StopEditing
            If m_Workspace Is Nothing Then Return
            Dim bSave As Boolean = saveChanges Is Nothing OrElse CBool(saveChanges)
            Dim pWorkspaceEdit As IWorkspaceEdit = CType(m_Workspace, IWorkspaceEdit)
            If pWorkspaceEdit.IsBeingEdited Then pWorkspaceEdit.StopEditing(bSave)
            EndSession(bSave)
        End Sub

        Private Sub EndSession(ByVal bSave As Boolean)
            m_Workspace = Nothing
            m_Sketch.Clear()
            RaiseEvent OnStopEditing(bSave)
        End Sub

        ''' <summary>Ends the session when its workspace's session was stopped by other code.</summary>
        Public Sub NoticeWorkspace()
            If m_Workspace IsNot Nothing AndAlso Not CType(m_Workspace, IWorkspaceEdit).IsBeingEdited Then EndSession(True)
        End Sub

        Public Sub StartOperation() Implements IEditor.StartOperation
            CType(m_Workspace, IWorkspaceEdit).StartEditOperation()
        End Sub

        ''' <summary>Ends the edit operation (menuText is its name).</summary>
        Public Sub StopOperation(Optional ByVal menuText As Object = Nothing) Implements IEditor.StopOperation
            ' menuText is ignored in this stub. In ArcObjects it becomes the operation's name in
            ' the Undo and Redo menu items.
            CType(m_Workspace, IWorkspaceEdit).StopEditOperation()
        End Sub

        Public Sub AbortOperation() Implements IEditor.AbortOperation
            CType(m_Workspace, IWorkspaceEdit).AbortEditOperation()
        End Sub

        Public Function HasEdits() As Object Implements IEditor.HasEdits
            If m_Workspace Is Nothing Then Return False
            Dim bEdits As Boolean
            CType(m_Workspace, IWorkspaceEdit).HasEdits(bEdits)
            Return bEdits
        End Function

        ''' <summary>The feature layers of the map whose class is in the workspace being edited.</summary>
        Private Function EditLayers() As List(Of FeatureLayer)
            Dim list As New List(Of FeatureLayer)
            If m_Workspace Is Nothing Then Return list
            For Each pLayer As Object In CType(Map, Carto.Map).AllLayers(True)
                Dim pFL As FeatureLayer = TryCast(pLayer, FeatureLayer)
                If pFL Is Nothing OrElse Not TypeOf pFL.FeatureClass Is IDataset Then Continue For
                If String.Equals(CType(pFL.FeatureClass, IDataset).Workspace.PathName, m_Workspace.PathName, StringComparison.OrdinalIgnoreCase) Then list.Add(pFL)
            Next
            Return list
        End Function

        ''' <summary>The selected features of the layers being edited.</summary>
        Public ReadOnly Property EditSelection() As Object Implements IEditor.EditSelection
            Get
                Dim features As New List(Of Object)
                For Each pFL As FeatureLayer In EditLayers()
                    If Not pFL.HasSelection Then Continue For
                    Dim pCursor As ICursor = Nothing
                    CType(pFL.SelectionSet, ISelectionSet).Search(Nothing, False, pCursor)
                    Dim pRow As IRow = pCursor.NextRow()
                    While pRow IsNot Nothing
                        features.Add(pRow)
                        pRow = pCursor.NextRow()
                    End While
                Next
                Return New EnumFeature(features)
            End Get
        End Property

        Public ReadOnly Property SelectionCount() As Object Implements IEditor.SelectionCount
            Get
                Dim n As Integer = 0
                For Each pFL As FeatureLayer In EditLayers()
                    If pFL.HasSelection Then n += CType(pFL.SelectionSet, ISelectionSet).Count
                Next
                Return n
            End Get
        End Property

        ' IEditLayers

        Public ReadOnly Property CurrentLayer() As Object Implements IEditLayers.CurrentLayer
            Get
                Return m_CurrentLayer
            End Get
        End Property

        ''' <summary>The layer new features go to (subtype is not used).</summary>
        Public Sub SetCurrentLayer(Optional ByVal layer As Object = Nothing, Optional ByVal subtype As Object = Nothing) Implements IEditLayers.SetCurrentLayer
            m_CurrentLayer = layer
        End Sub

        ' IEditSketch: the points of the sketch; finishing a point sketch creates the feature.

        Public Sub AddPoint(Optional ByVal point As Object = Nothing, Optional ByVal allowUndo As Object = Nothing) Implements IEditSketch.AddPoint
            ' allowUndo is ignored and the point is only appended to the list. In ArcObjects,
            ' allowUndo decides whether adding the vertex can be undone.
            m_Sketch.Add(CType(point, IPoint))
        End Sub

        Public Sub FinishSketch() Implements IEditSketch.FinishSketch
            ' GeometryType and CurrentTask are ignored here: a point feature is made from the last
            ' point even for a line or polygon sketch. ArcObjects instead builds the sketch
            ' geometry of the set type and passes it to the current edit task.
            If m_Sketch.Count > 0 Then CreatePointFeature(m_Sketch(m_Sketch.Count - 1))
            m_Sketch.Clear()
        End Sub

        ''' <summary>The sketch's last point (a point sketch is its last point).</summary>
        Public ReadOnly Property Geometry() As Object Implements IEditSketch.Geometry
            Get
                Return LastPoint
            End Get
        End Property

        Public ReadOnly Property LastPoint() As Object Implements IEditSketch.LastPoint
            Get
                If m_Sketch.Count = 0 Then Return Nothing
                Return m_Sketch(m_Sketch.Count - 1)
            End Get
        End Property

        ''' <summary>
        ''' Empty in this stub, unlike ArcObjects, where RefreshSketch redraws the sketch on the
        ''' display.
        ''' </summary>
        Public Sub RefreshSketch() Implements IEditSketch.RefreshSketch
        End Sub

        ''' <summary>No vertex of the sketch is selected.</summary>
        Public ReadOnly Property Vertex() As Object Implements IEditSketch.Vertex
            Get
                Return -1
            End Get
        End Property

        ' ISnapEnvironment

        Public Sub AddSnapAgent(Optional ByVal snapAgent As Object = Nothing) Implements ISnapEnvironment.AddSnapAgent
            m_SnapAgents.Add(snapAgent)
        End Sub

        Public Sub ClearSnapAgents() Implements ISnapEnvironment.ClearSnapAgents
            m_SnapAgents.Clear()
        End Sub

        Public Function SnapAgent(Optional ByVal index As Object = Nothing) As Object Implements ISnapEnvironment.SnapAgent
            Return m_SnapAgents(CInt(index))
        End Function

        Public ReadOnly Property SnapAgentCount() As Object Implements ISnapEnvironment.SnapAgentCount
            Get
                Return m_SnapAgents.Count
            End Get
        End Property

        ''' <summary>Moves the point to the nearest place its feature snap agents find within the
        ''' snap tolerance (pixels are turned into map units through the display); True when it moved.</summary>
        Public Function SnapPoint(Optional ByVal point As Object = Nothing) As Object Implements ISnapEnvironment.SnapPoint, ISnapEnvironment3.SnapPoint
            Dim pPoint As IPoint = CType(point, IPoint)
            Dim dTol As Double = CDbl(SnapTolerance)
            If CType(SnapToleranceUnits, esriSnapToleranceUnits) = esriSnapToleranceUnits.esriSnapTolerancePixels AndAlso m_App IsNot Nothing Then
                dTol = CType(Display, ScreenDisplay).DisplayTransformation.FromPoints(dTol)
            End If
            Dim pNts As New NetTopologySuite.Geometries.Point(CDbl(pPoint.X), CDbl(pPoint.Y))
            Dim best As NetTopologySuite.Geometries.Coordinate = Nothing
            Dim dBest As Double = Double.MaxValue
            For Each pAgent As Object In m_SnapAgents
                Dim pSnap As FeatureSnap = TryCast(pAgent, FeatureSnap)
                If pSnap Is Nothing OrElse pSnap.FeatureClass Is Nothing Then Continue For
                ' ArcMap keeps an agent whose feature class was deleted since it was set: it finds nothing.
                Dim pDs As IDataset = CType(pSnap.FeatureClass, IDataset)
                If Not CType(pDs.Workspace, IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, pDs.Name) Then Continue For
                Dim d As Double
                Dim c As NetTopologySuite.Geometries.Coordinate = pSnap.Nearest(pNts, d)
                If c IsNot Nothing AndAlso d <= dTol AndAlso d < dBest Then
                    dBest = d
                    best = c
                End If
            Next
            If best Is Nothing Then Return False
            pPoint.PutCoords(best.X, best.Y)
            Return True
        End Function

        ' What the tools do

        ''' <summary>The point tool's click: a new feature of the current layer at the point (snapped
        ''' by the snap agents), made inside an edit operation; OnCreateFeature is raised with it.</summary>
        Public Sub CreatePointFeature(ByVal pPoint As IPoint)
            If m_Workspace Is Nothing OrElse Not TypeOf m_CurrentLayer Is IFeatureLayer Then Return
            SnapPoint(pPoint)
            Dim pFC As IFeatureClass = CType(m_CurrentLayer, IFeatureLayer).FeatureClass
            StartOperation()
            Dim pFeature As IFeature = pFC.CreateFeature
            pFeature.Shape = pPoint
            pFeature.Store()
            ' OnCreateFeature is raised only on this path in the stub. In ArcObjects, any feature
            ' created and stored in the edit session raises it, including ones made by other code
            ' through CreateFeature and Store.
            RaiseEvent OnCreateFeature(CType(pFeature, IObject))
            If m_Workspace IsNot Nothing Then StopOperation("Create")
            NoticeWorkspace()
        End Sub

        ''' <summary>The edit tool's click: selects, in the selectable layers being edited, the
        ''' features within dTolerance (map units) of the point (added to the selection when bAdd);
        ''' OnSelectionChanged is raised.</summary>
        Public Sub SelectAt(ByVal pPoint As IPoint, ByVal dTolerance As Double, ByVal bAdd As Boolean)
            If m_Workspace Is Nothing Then Return
            Dim pEnv As IEnvelope = New Envelope
            pEnv.PutCoords(CDbl(pPoint.X) - dTolerance, CDbl(pPoint.Y) - dTolerance, CDbl(pPoint.X) + dTolerance, CDbl(pPoint.Y) + dTolerance)
            For Each pFL As FeatureLayer In EditLayers()
                If Not CBool(pFL.Selectable) Then Continue For
                Dim pFilter As ISpatialFilter = New SpatialFilter
                pFilter.Geometry = pEnv
                pFilter.GeometryField = CType(pFL.FeatureClass, IFeatureClass).ShapeFieldName
                pFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                pFL.SelectFeatures(pFilter, If(bAdd, esriSelectionResultEnum.esriSelectionResultAdd, esriSelectionResultEnum.esriSelectionResultNew), False)
            Next
            RaiseEvent OnSelectionChanged()
            NoticeWorkspace()
        End Sub
    End Class

    Public Class EditorClass
        Inherits Editor
    End Class

    ''' <summary>The base of the editor's tools: enabled while the editor edits; the map's display
    ''' turns the pixel of a click into a map point.</summary>
    Public MustInherit Class EditorTool
        Implements ICommand, ITool

        Protected m_App As IApplication

        Protected ReadOnly Property EditorOf() As Editor
            Get
                Dim pUID As New UID
                pUID.Value = "esriEditor.Editor"
                Return TryCast(m_App.FindExtensionByCLSID(pUID), Editor)
            End Get
        End Property

        Protected Function MapPoint(ByVal X As Integer, ByVal Y As Integer) As IPoint
            Return CType(EditorOf.Display, ScreenDisplay).DisplayTransformation.ToMapPoint(X, Y)
        End Function

        Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
            Get
                Return 0
            End Get
        End Property
        Public MustOverride ReadOnly Property Caption() As String Implements ICommand.Caption
        Public ReadOnly Property Category() As String Implements ICommand.Category
            Get
                Return "Editor"
            End Get
        End Property
        Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
            Get
                Return EditorOf IsNot Nothing AndAlso CType(EditorOf.EditState, esriEditState) = esriEditState.esriStateEditing
            End Get
        End Property
        Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
            Get
                Return ""
            End Get
        End Property
        Public ReadOnly Property Message() As String Implements ICommand.Message
            Get
                Return Caption
            End Get
        End Property
        Public ReadOnly Property Name() As String Implements ICommand.Name
            Get
                Return Caption
            End Get
        End Property
        Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
            Get
                Return Caption
            End Get
        End Property
        Public Sub OnClick() Implements ICommand.OnClick
        End Sub
        Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
            m_App = CType(hook, IApplication)
        End Sub

        Public ReadOnly Property Cursor() As Integer Implements ITool.Cursor
            Get
                Return 0
            End Get
        End Property
        Public Function Deactivate() As Boolean Implements ITool.Deactivate
            Return True
        End Function
        Public Function OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements ITool.OnContextMenu
            Return False
        End Function
        Public Sub OnDblClick() Implements ITool.OnDblClick
        End Sub
        Public Sub OnKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyDown
        End Sub
        Public Sub OnKeyUp(ByVal KeyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyUp
        End Sub
        Public MustOverride Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseDown
        Public Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseMove
        End Sub
        Public Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseUp
        End Sub
        Public Sub Refresh(ByVal hDC As Integer) Implements ITool.Refresh
        End Sub
    End Class

    ''' <summary>The point tool: a left click creates a point feature in the editor's current layer.</summary>
    <ProgId("esriEditor.PointFeatureTool")>
    Public Class PointFeatureTool
        Inherits EditorTool
        Public Overrides ReadOnly Property Caption() As String
            Get
                Return "Point"
            End Get
        End Property
        Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
            If Button <> 1 OrElse Not Enabled Then Return
            EditorOf.CreatePointFeature(MapPoint(X, Y))
        End Sub
    End Class

    ''' <summary>The sketch tool: as the point tool for the point sketches the parts make.</summary>
    <ProgId("esriEditor.SketchTool")>
    Public Class SketchTool
        Inherits PointFeatureTool
        Public Overrides ReadOnly Property Caption() As String
            Get
                Return "Sketch"
            End Get
        End Property
    End Class

    ''' <summary>The edit tool: a left click selects the features within 5 pixels (Shift adds to the
    ''' selection).</summary>
    <ProgId("esriEditor.EditTool")>
    Public Class EditTool
        Inherits EditorTool
        Public Overrides ReadOnly Property Caption() As String
            Get
                Return "Edit"
            End Get
        End Property
        Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
            If Button <> 1 OrElse Not Enabled Then Return
            Dim dTol As Double = CType(EditorOf.Display, ScreenDisplay).DisplayTransformation.FromPoints(5)
            EditorOf.SelectAt(MapPoint(X, Y), dTol, (Shift And 1) <> 0)
        End Sub
    End Class

End Namespace
