' Moves selected point features of a source layer onto features of a target layer inside an ArcMap
' edit session. It also identifies what lies under points. The four batch functions share one
' path: find the editor extension, pass the source layer to Editor_StartEditing, set up snapping,
' select the source points, fetch the edit selection, then snap each point inside one edit
' operation and save. Each returns a selection set of the OIDs that moved. The identify functions
' read each point through the layer's IIdentify and use only the first object found.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Controls

Partial Module mAGUtil

    ''' <summary>
    ''' Snaps every point that pPntQFlt selects from pSrcePntFL onto features of pTargetFL, using
    ''' one FeatureSnap agent with the given hit type and a tolerance in map units. Points that do
    ''' not snap stay where they were. The result is the source layer's selection set filled with
    ''' the OIDs of the snapped points, or Nothing when the query selects nothing.
    ''' </summary>
    Public Function BatchSnapping(ByRef pApp As IApplication, ByRef pSrcePntFL As IFeatureLayer, ByRef pPntQFlt As IQueryFilter, _
                                          ByRef pTargetFL As IFeatureLayer, ByRef eHitType As esriGeometryHitPartType, Optional ByRef dblSnapTolerance As Double = 0.0) As ISelectionSet
        ' With On Error Resume Next, a failing call is skipped and the next line runs, so one bad
        ' point does not stop the loop or the save at the end.
        On Error Resume Next

        Dim pEditor As IEditor
        Dim pFeatSnapAgent As IFeatureSnapAgent
        Dim pMxDoc As IMxDocument
        Dim pFeature As IFeature
        Dim pSnapPnt As IPoint
        Dim pFeatSel As IFeatureSelection
        Dim pNetFeat As INetworkFeature
        Dim pEditLayers As IEditLayers
        Dim pEnumFeat As IEnumFeature
        Dim iCnt As Short
        Dim iSnapCnt As Short
        Dim pFsnapAgent As IFeatureSnapAgent
        Dim pSelSet As ISelectionSet
        Dim pSnapEnv As ISnapEnvironment
        Dim pSnapWindow As ISnappingWindow
        Dim pTargetFeatSel As IFeatureSelection
        Dim pEditorUID As New UID

        ' The editor extension is found by this ProgID, and every later editing and snapping call
        ' goes through the interfaces of this one object.
        pEditorUID.Value = "esriEditor.editor"
        pEditor = CType(pApp.FindExtensionByCLSID(pEditorUID), IEditor)

        pSnapEnv = CType(pEditor, ISnapEnvironment)
        ' The source layer is passed to Editor_StartEditing first, and only afterwards are the
        ' snap settings applied to the same editor object.
        Editor_StartEditing(pSrcePntFL, esriGeometryType.esriGeometryPoint, pEditor, pApp)

        pSnapEnv = pEditor
        pEditLayers = pEditor
        ' Making the target the current edit layer lets the snap agent read its feature class back
        ' from CurrentLayer.
        pEditLayers.SetCurrentLayer(pTargetFL, 0)
        ' Clearing all agents before adding one leaves the environment with exactly this
        ' FeatureSnap agent. Because the tolerance is in map units, a value of 50 means 50 map
        ' units around each point.
        pSnapEnv.ClearSnapAgents()
        pFeatSnapAgent = New FeatureSnap
        pFeatSnapAgent.FeatureClass = pEditLayers.CurrentLayer.FeatureClass
        pFeatSnapAgent.HitType = eHitType
        pSnapEnv.AddSnapAgent(pFeatSnapAgent)
        pSnapEnv.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapToleranceMapUnits
        pSnapEnv.SnapTolerance = dblSnapTolerance

        pFeatSel = pSrcePntFL
        pTargetFeatSel = pTargetFL
        pTargetFeatSel.Clear()
        ' esriSelectionResultNew replaces any earlier selection on the source layer, so only
        ' features matching pPntQFlt are processed.
        pFeatSel.SelectFeatures(pPntQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
        ' When nothing is selected, editing stops without saving and the function returns Nothing,
        ' because its result has not been assigned yet.
        If pEditor.SelectionCount = 0 Then
            pEditor.StopEditing(False)
            Exit Function
        End If

        ' The edit selection is fetched before the source selection is cleared. The emptied
        ' selection set then becomes the result container, so it ends up holding only the OIDs of
        ' points that snapped. For example, 10 selected points with 7 snapped return a set of 7
        ' OIDs.
        pEnumFeat = pEditor.EditSelection
        iSnapCnt = 0
        iCnt = 0
        pFeature = pEnumFeat.Next

        pFeatSel.Clear()
        pSelSet = pFeatSel.SelectionSet
        ' All moves sit in one edit operation named "Bulk move", so they form a single undoable
        ' step that StopEditing(True) then saves.
        pEditor.StartOperation()
        Do Until pFeature Is Nothing
            iCnt = iCnt + 1
            ' Only point geometries are snapped; any other shape in the edit selection is passed
            ' over unchanged.
            If pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                pSnapPnt = New Point
                ' ShapeCopy gives a separate geometry, so SnapPoint can move it in place without
                ' touching the feature until the snapped point is assigned back to Shape and
                ' stored.
                pSnapPnt = pFeature.ShapeCopy
                ' SnapPoint returns True when the agent moved the point within the tolerance. On
                ' False, the feature keeps its original position in this function.
                If pSnapEnv.SnapPoint(pSnapPnt) = True Then
                    pFeature.Shape = pSnapPnt
                    iSnapCnt = iSnapCnt + 1
                    pFeature.Store()
                    pSelSet.Add(pFeature.OID)
                    ' For simple-edge features, Connect rebuilds network connectivity at the new
                    ' location.
                    If pFeature.FeatureType = esriFeatureType.esriFTSimpleEdge Then
                        pNetFeat = pFeature
                        pNetFeat.Connect()
                    End If
                End If
                pSnapPnt = Nothing
            End If
            pFeature = pEnumFeat.Next()
        Loop

        pEditor.StopOperation("Bulk move")
        pEditor.StopEditing(True)
        ' The map is redrawn only when at least one point moved. The counters are Short, so they
        ' count up to 32,767 features.
        If iSnapCnt > 0 Then
            pMxDoc = pApp.Document
            pMxDoc.ActiveView.Refresh()
        End If

        BatchSnapping = pSelSet

        pMxDoc = Nothing
        pEditor = Nothing
        pSnapEnv = Nothing
        pSnapPnt = Nothing
        pFeature = Nothing
        pEnumFeat = Nothing
        pNetFeat = Nothing
        pEditorUID = Nothing
        pTargetFeatSel = Nothing
        pEditLayers = Nothing
        pFeatSnapAgent = Nothing
        pSnapWindow = Nothing
        pFsnapAgent = Nothing
    End Function

    ''' <summary>
    ''' Works like BatchSnapping, except that snapping is set up through Editor_SetSnapAgent with
    ''' boundary hits and a tolerance of 1,000,000 map units. Each selected point that fails to snap
    ''' is deleted. After the call, the shared counter g_valSnapCnt holds the number of points
    ''' moved.
    ''' </summary>
    Public Function BatchSnappingToPoints(ByRef pApp As IApplication, ByRef pSrcePntFL As IFeatureLayer, ByRef pPntQFlt As IQueryFilter, _
                                          ByRef pTargetFL As IFeatureLayer, ByRef eHitType As esriGeometryHitPartType, Optional ByRef dblSnapTolerance As Double = 0.0) As ISelectionSet
        On Error Resume Next

        Dim pEditor As IEditor
        Dim pFeatSnapAgent As IFeatureSnapAgent2
        Dim pMxDoc As IMxDocument
        Dim pFeature As IFeature
        Dim pSnapPnt As IPoint
        Dim pFeatSel As IFeatureSelection
        Dim pNetFeat As INetworkFeature
        Dim pEditLayers As IEditLayers
        Dim pEnumFeat As IEnumFeature
        Dim iCnt As Short
        Dim pFsnapAgent As IFeatureSnapAgent
        Dim pSelSet As ISelectionSet
        Dim pSnapEnv As ISnapEnvironment3
        Dim pSnappingEnv As ISnappingEnvironment
        Dim pSnapWindow As ISnappingWindow
        Dim pEditorUID As New UID

        ' The snapping extension is disabled and the editor is switched to classic snapping, so
        ' SnapPoint below runs through the editor's classic snap agents rather than the snapping
        ' environment.
        pSnappingEnv = TryCast(pApp.FindExtensionByName("ESRI Snapping"), ISnappingEnvironment)
        pSnappingEnv.Enabled = False

        pEditorUID.Value = "esriEditor.editor"
        pEditor = CType(pApp.FindExtensionByCLSID(pEditorUID), IEditor)
        pSnapEnv = CType(pEditor, ISnapEnvironment3)
        Dim pEdit As IEditProperties4
        pEdit = CType(pEditor, IEditProperties4)
        pEdit.ClassicSnapping = True

        Editor_StartEditing(pSrcePntFL, esriGeometryType.esriGeometryPoint, pEditor, pApp)

        ' The agent is set up with m_pApp rather than the pApp argument, with a fixed boundary hit
        ' type, and with a tolerance of 1,000,000 map units.
        Editor_SetSnapAgent(m_pApp, pEditor, pTargetFL, esriGeometryHitPartType.esriGeometryPartBoundary, esriSnapToleranceUnits.esriSnapToleranceMapUnits, 1000000)

        pFeatSel = pSrcePntFL
        Dim pTargetFeatSel As IFeatureSelection
        pTargetFeatSel = pTargetFL
        pTargetFeatSel.Clear()
        pFeatSel.SelectFeatures(pPntQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
        If pEditor.SelectionCount = 0 Then
            pEditor.StopEditing(False)
            Exit Function
        End If

        pEnumFeat = pEditor.EditSelection
        ' g_valSnapCnt is shared state reset on each call, and callers can read it afterwards. For
        ' example, 12 selected points with 9 snapped leave it at 9, and the other 3 points are
        ' deleted.
        g_valSnapCnt = 0
        iCnt = 0
        pFeature = pEnumFeat.Next

        pFeatSel.Clear()
        pSelSet = pFeatSel.SelectionSet
        pEditor.StartOperation()
        Do Until pFeature Is Nothing
            iCnt = iCnt + 1
            If pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                pSnapPnt = New Point
                pSnapPnt = pFeature.ShapeCopy
                If pSnapEnv.SnapPoint(pSnapPnt) = True Then
                    pFeature.Shape = pSnapPnt
                    g_valSnapCnt = g_valSnapCnt + 1
                    pFeature.Store()
                    pSelSet.Add(pFeature.OID)
                    If pFeature.FeatureType = esriFeatureType.esriFTSimpleEdge Then
                        pNetFeat = pFeature
                        pNetFeat.Connect()
                    End If
                Else
                    ' A point that cannot be snapped is deleted inside the same edit operation.
                    ' After saving, only the snapped points of this selection remain in the source
                    ' layer.
                    pFeature.Delete()
                End If
                pSnapPnt = Nothing
            End If
            pFeature = pEnumFeat.Next()
        Loop

        pEditor.StopOperation("Bulk move")
        pEditor.StopEditing(True)
        ' The refresh depends on the shared counter, which this call has just reset and filled.
        If g_valSnapCnt > 0 Then
            pMxDoc = pApp.Document
            pMxDoc.ActiveView.Refresh()
        End If

        BatchSnappingToPoints = pSelSet
        ' Clean up references
        pMxDoc = Nothing
        pEditor = Nothing
        pSnapEnv = Nothing
        pSnapPnt = Nothing
        pFeature = Nothing
        pEnumFeat = Nothing
        pNetFeat = Nothing
        pEditorUID = Nothing
        pTargetFeatSel = Nothing
        pEditLayers = Nothing
        pFeatSnapAgent = Nothing
        pSnapWindow = Nothing
        pFsnapAgent = Nothing
    End Function

    ''' <summary>
    ''' Variant that snaps through the snapping environment's PointSnapper, using vertex snapping
    ''' and a tolerance of 1,000,000, instead of editor snap agents. Unsnapped points are deleted,
    ''' and g_valSnapCnt counts the ones that moved.
    ''' </summary>
    Public Function BatchSnappingToPoints2(ByRef pApp As IApplication, ByRef pSrcePntFL As IFeatureLayer, ByRef pPntQFlt As IQueryFilter, _
                                      ByRef pTargetFL As IFeatureLayer, ByRef eHitType As esriGeometryHitPartType, Optional ByRef dblSnapTolerance As Double = 0.0) As ISelectionSet
        On Error Resume Next
        Dim pEditor As IEditor
        Dim pFeatSnapAgent As IFeatureSnapAgent2
        Dim pMxDoc As IMxDocument
        Dim pFeature As IFeature
        Dim pSnapPnt As IPoint
        Dim pFeatSel As IFeatureSelection
        Dim pNetFeat As INetworkFeature
        Dim pEditLayers As IEditLayers
        Dim pEnumFeat As IEnumFeature
        Dim iCnt As Short
        Dim pPointSnapper As IPointSnapper
        Dim pSnapResult As ISnappingResult
        Dim pFsnapAgent As IFeatureSnapAgent
        Dim pSelSet As ISelectionSet
        Dim pSnapEnv As ISnapEnvironment3
        Dim pSnappingEnv As ISnappingEnvironment
        Dim pSnapWindow As ISnappingWindow
        Dim pEditorUID As New UID

        pSnappingEnv = TryCast(pApp.FindExtensionByName("ESRI Snapping"), ISnappingEnvironment)
        ' The snapping extension is enabled here, the opposite of BatchSnappingToPoints, because
        ' its PointSnapper does the work. These application-wide settings are left as changed when
        ' the function returns.
        pSnappingEnv.Enabled = True
        pPointSnapper = pSnappingEnv.PointSnapper

        ' esriSnappingTypeVertex limits snap candidates to vertices, so points move onto vertices
        ' of target features rather than onto their edges.
        pSnappingEnv.SnappingType = esriSnappingType.esriSnappingTypeVertex
        pSnappingEnv.Tolerance = 1000000
        Dim eSet As ESRI.ArcGIS.esriSystem.ISet
        pPointSnapper.ExcludedLayers(eSet)
        eSet.Add(pSrcePntFL)

        pEditorUID.Value = "esriEditor.editor"
        pEditor = CType(pApp.FindExtensionByCLSID(pEditorUID), IEditor)

        ' Unlike the other batch functions, this one adds no snap agent and sets no current layer
        ' on the editor.
        Editor_StartEditing(pSrcePntFL, esriGeometryType.esriGeometryPoint, pEditor, pApp)


        pFeatSel = pSrcePntFL
        Dim pTargetFeatSel As IFeatureSelection
        pTargetFeatSel = pTargetFL
        pTargetFeatSel.Clear()
        pFeatSel.SelectFeatures(pPntQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)

        If pEditor.SelectionCount = 0 Then
            pEditor.StopEditing(False)
            Exit Function
        End If

        pEnumFeat = pEditor.EditSelection
        g_valSnapCnt = 0
        iCnt = 0
        pFeature = pEnumFeat.Next

        pFeatSel.Clear()
        pSelSet = pFeatSel.SelectionSet

        pEditor.StartOperation()
        Do Until pFeature Is Nothing
            iCnt = iCnt + 1
            If pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                pSnapPnt = New Point
                pSnapPnt = pFeature.ShapeCopy
                ' Snap returns Nothing when no candidate is found within the environment's
                ' settings. Otherwise the result's Location becomes the feature's new shape.
                pSnapResult = pPointSnapper.Snap(pSnapPnt)
                If Not (pSnapResult Is Nothing) Then
                    pFeature.Shape = pSnapResult.Location
                    g_valSnapCnt = g_valSnapCnt + 1
                    pFeature.Store()
                    pSelSet.Add(pFeature.OID)
                    If pFeature.FeatureType = esriFeatureType.esriFTSimpleEdge Then
                        pNetFeat = pFeature
                        pNetFeat.Connect()
                    End If
                Else
                    pFeature.Delete()
                End If
                pSnapPnt = Nothing
            End If
            pFeature = pEnumFeat.Next()
        Loop

        ' The deletions and moves are committed together as one operation and then saved.
        pEditor.StopOperation("Bulk move")
        pEditor.StopEditing(True)
        If g_valSnapCnt > 0 Then
            pMxDoc = pApp.Document
            pMxDoc.ActiveView.Refresh()
        End If

        BatchSnappingToPoints2 = pSelSet

        pMxDoc = Nothing
        pEditor = Nothing
        pSnapEnv = Nothing
        pSnapPnt = Nothing
        pFeature = Nothing
        pEnumFeat = Nothing
        pNetFeat = Nothing
        pEditorUID = Nothing
        pTargetFeatSel = Nothing
        pEditLayers = Nothing
        pFeatSnapAgent = Nothing
        pSnapWindow = Nothing
        pFsnapAgent = Nothing
    End Function

    ''' <summary>
    ''' Same as BatchSnapping, except that the points to move come from the given selection set
    ''' pPntSelset rather than a query filter. Points that fail to snap are kept unchanged.
    ''' </summary>
    Public Function BatchSnapping2(ByRef pApp As IApplication, ByRef pSrcePntFL As IFeatureLayer, ByRef pPntSelset As ISelectionSet, _
                                          ByRef pTargetFL As IFeatureLayer, ByRef eHitType As esriGeometryHitPartType, Optional ByRef dblSnapTolerance As Double = 0.0) As ISelectionSet
        On Error Resume Next

        Dim pEditor As IEditor
        Dim pFeatSnapAgent As IFeatureSnapAgent
        Dim pMxDoc As IMxDocument
        Dim pFeature As IFeature
        Dim pSnapPnt As IPoint
        Dim pFeatSel As IFeatureSelection
        Dim pNetFeat As INetworkFeature
        Dim pEditLayers As IEditLayers
        Dim pEnumFeat As IEnumFeature
        Dim iCnt As Short
        Dim iSnapCnt As Short
        Dim pFsnapAgent As IFeatureSnapAgent
        Dim pSelSet As ISelectionSet
        Dim pSnapEnv As ISnapEnvironment
        Dim pSnapWindow As ISnappingWindow
        Dim pTargetFeatSel As IFeatureSelection
        Dim pEditorUID As New UID

        pEditorUID.Value = "esriEditor.editor"
        pEditor = CType(pApp.FindExtensionByCLSID(pEditorUID), IEditor)

        pSnapEnv = CType(pEditor, ISnapEnvironment)
        Editor_StartEditing(pSrcePntFL, esriGeometryType.esriGeometryPoint, pEditor, pApp)

        pSnapEnv = pEditor
        pEditLayers = pEditor
        pEditLayers.SetCurrentLayer(pTargetFL, 0)
        pSnapEnv.ClearSnapAgents()
        pFeatSnapAgent = New FeatureSnap
        pFeatSnapAgent.FeatureClass = pEditLayers.CurrentLayer.FeatureClass
        pFeatSnapAgent.HitType = eHitType
        pSnapEnv.AddSnapAgent(pFeatSnapAgent)
        pSnapEnv.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapToleranceMapUnits
        pSnapEnv.SnapTolerance = dblSnapTolerance

        pFeatSel = pSrcePntFL
        pTargetFeatSel = pTargetFL
        pTargetFeatSel.Clear()
        ' The source layer's selection is replaced by pPntSelset, and SelectionChanged raises the
        ' change notification before the editor's selection count is read.
        pFeatSel.SelectionSet = pPntSelset
        pFeatSel.SelectionChanged()
        If pEditor.SelectionCount = 0 Then
            pEditor.StopEditing(False)
            Exit Function
        End If

        pEnumFeat = pEditor.EditSelection
        iSnapCnt = 0
        iCnt = 0
        pFeature = pEnumFeat.Next

        pFeatSel.Clear()
        pSelSet = pFeatSel.SelectionSet
        pEditor.StartOperation()
        Do Until pFeature Is Nothing
            iCnt = iCnt + 1
            If pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                pSnapPnt = New Point
                pSnapPnt = pFeature.ShapeCopy
                If pSnapEnv.SnapPoint(pSnapPnt) = True Then
                    pFeature.Shape = pSnapPnt
                    iSnapCnt = iSnapCnt + 1
                    pFeature.Store()
                    pSelSet.Add(pFeature.OID)
                    If pFeature.FeatureType = esriFeatureType.esriFTSimpleEdge Then
                        pNetFeat = pFeature
                        pNetFeat.Connect()
                    End If
                End If
                pSnapPnt = Nothing
            End If
            pFeature = pEnumFeat.Next()
        Loop

        pEditor.StopOperation("Bulk move")
        pEditor.StopEditing(True)
        If iSnapCnt > 0 Then
            pMxDoc = pApp.Document
            pMxDoc.ActiveView.Refresh()
        End If

        BatchSnapping2 = pSelSet

        pMxDoc = Nothing
        pEditor = Nothing
        pSnapEnv = Nothing
        pSnapPnt = Nothing
        pFeature = Nothing
        pEnumFeat = Nothing
        pNetFeat = Nothing
        pEditorUID = Nothing
        pTargetFeatSel = Nothing
        pEditLayers = Nothing
        pFeatSnapAgent = Nothing
        pSnapWindow = Nothing
        pFsnapAgent = Nothing
    End Function

    '////////////////////////////////////////////////////////////////////////////////////////
    'Purpose:   This function is to identify the objects of the input layer under each
    '           point of a point selection set and return them in an array.
    'Inputs:    layer
    '           point selection set
    'Return:    Array of the identified rows or raster identify objects
    'Caution:
    '////////////////////////////////////////////////////////////////////////////////////////
    Public Function ExtractObjFromPoint(ByRef pLayer As ILayer, ByRef pPntSelset As ISelectionSet) As IArray
        ' Any error shows its description in a message box, and the function then returns Nothing
        ' rather than a partly filled array.
        On Error GoTo ErrorHandler
        Dim pFcursor As IFeatureCursor = Nothing
        Dim pFeature As IFeature
        Dim pIdentify As IIdentify
        Dim pIdentifyObjs As IArray
        Dim pIdentify2Obj As IIdentifyObj
        Dim pRowIdentifyObj As IRowIdentifyObject
        Dim pFeatureIdentifyObj As IFeatureIdentifyObj
        Dim pRasterIdentifyObj As IRasterIdentifyObj
        Dim pIdentifyObjects As IArray
        Dim pPoint As IPoint

        pIdentify = pLayer
        pIdentifyObjects = New esriSystem.Array
        ' Recycling is False, so each feature fetched from the cursor is a separate object.
        pPntSelset.Search(Nothing, False, pFcursor)
        pFeature = pFcursor.NextFeature

        ' The loop runs pPntSelset.Count times, so an empty set gives an empty array. Each pass
        ' reads the shape of the current cursor feature as a point; a non-point shape raises an
        ' error that goes to the handler.
        For i = 0 To pPntSelset.Count - 1
            pPoint = pFeature.Shape
            pIdentifyObjs = pIdentify.Identify(pPoint)
            If Not pIdentifyObjs Is Nothing Then
                ' Only the first identified object per point is used. A feature hit adds its row,
                ' and a raster hit adds the raster identify object itself. For example, three
                ' points, two over features and one over a raster, give two IRow entries and one
                ' IRasterIdentifyObj.
                If TypeOf pIdentifyObjs.Element(0) Is IFeatureIdentifyObj Then
                    pFeatureIdentifyObj = pIdentifyObjs.Element(0)
                    pRowIdentifyObj = pFeatureIdentifyObj
                    pIdentifyObjects.Add(pRowIdentifyObj.Row)
                ElseIf TypeOf pIdentifyObjs.Element(0) Is IRasterIdentifyObj Then
                    pRasterIdentifyObj = pIdentifyObjs.Element(0)
                    pIdentify2Obj = pRasterIdentifyObj
                    pIdentifyObjects.Add(pRasterIdentifyObj)
                Else
                    ' Any other identify type shows a message for that point and adds nothing, so
                    ' the array can be shorter than the point count.
                    MsgBox("No feature identified.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ArcSWAT")
                End If
            End If
            pFeature = pFcursor.NextFeature
        Next

        pFcursor = Nothing
        Call System.GC.Collect()

        ExtractObjFromPoint = pIdentifyObjects
        pIdentifyObjects = Nothing
        Exit Function
ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function


    '////////////////////////////////////////////////////////////////////////////////////////
    'Purpose:   This function is to extract a feature from one point, input layer and
    '           point, and return the feature, only if this point is within a feature of
    '           the input layer.
    'Inputs:    layer
    '           point
    'Return:    Feature, if the point is within a feature of the layer
    'Caution:
    '////////////////////////////////////////////////////////////////////////////////////////
    Public Function ExtractFeatureFromOnePoint(ByRef pFLayer As IFeatureLayer, ByRef pPnt As IPoint) As IFeature
        ' When Identify finds nothing, or the first hit is not a feature, the function returns
        ' Nothing because its return value is never assigned. Errors show a message and also
        ' return Nothing.
        On Error GoTo ErrorHandler
        Dim pIdentify As IIdentify
        Dim pIdentifyObjs As IArray
        Dim pFeatureIdentifyObj As IFeatureIdentifyObj
        Dim pRowIdentifyObj As IRowIdentifyObject

        pIdentify = pFLayer
        pIdentifyObjs = pIdentify.Identify(pPnt)
        If Not (pIdentifyObjs Is Nothing) Then
            ' Only the first identified object is checked, so where features overlap, the one
            ' Identify lists first is returned.
            If TypeOf pIdentifyObjs.Element(0) Is IFeatureIdentifyObj Then
                pFeatureIdentifyObj = pIdentifyObjs.Element(0)
                pRowIdentifyObj = pFeatureIdentifyObj
                ExtractFeatureFromOnePoint = pRowIdentifyObj.Row
            End If
        End If

        pFeatureIdentifyObj = Nothing
        pIdentify = Nothing
        pIdentifyObjs = Nothing
        pRowIdentifyObj = Nothing
        Exit Function
ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function


    '////////////////////////////////////////////////////////////////////////////////////////
    'Purpose:  Obtain the line feature of the input feature layer near the point
    'Inputs:    layer
    '           point
    '           distance
    'Return:    Feature, if one is found near the point
    'Caution:
    '////////////////////////////////////////////////////////////////////////////////////////
    Public Function ExtractFeatureFromOnePointBuff(ByRef pFLayer As IFeatureLayer, ByRef pPnt As IPoint, ByVal dDistance As Double) As IFeature
        On Error GoTo ErrorHandler
        Dim pIdentifyObjs As esriSystem.IArray
        Dim pFeatureIdentifyObj As IFeatureIdentifyObj
        Dim pIdentify As IIdentify
        Dim pRowIdentifyObj As IRowIdentifyObject
        Dim pFeature As IFeature

        ' The search is handed to GetLineFeatureNearPoint with the layer's feature class and
        ' dDistance. When it finds nothing, the return value stays Nothing.
        pFeature = GetLineFeatureNearPoint(pFLayer.FeatureClass, pPnt, dDistance)
        If Not (pFeature Is Nothing) Then
            ExtractFeatureFromOnePointBuff = pFeature

        End If

        pFeatureIdentifyObj = Nothing
        pIdentify = Nothing
        pIdentifyObjs = Nothing
        pRowIdentifyObj = Nothing
        Exit Function
ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

    '////////////////////////////////////////////////////////////////////////////////////////
    'Purpose:   This function is to select the features of the input layer that lie
    '           under the points of a point selection set.
    'Inputs:    layer
    '           point selection set
    'Return:    Selection set of the identified features of the layer
    'Caution:
    '////////////////////////////////////////////////////////////////////////////////////////
    Public Function GetSelectionsetFromPoint(ByRef pFLayer As IFeatureLayer, ByRef pPntSelset As ISelectionSet) As ISelectionSet
        On Error GoTo ErrorHandler
        Dim pIdentifyObjArray As IArray
        Dim pFeature As IFeature
        Dim pPoint As IPoint
        Dim pFcursor As IFeatureCursor
        Dim pIdentify As IIdentify
        Dim pFeatureIdentifyObj As IFeatureIdentifyObj
        Dim pFeatureSelection As IFeatureSelection
        Dim pRowIdentifyObj As IRowIdentifyObject
        Dim pQfilt As IQueryFilter
        Dim pRasterIdentifyObj As IRasterIdentifyObj
        Dim pIdentify2Obj As IIdentifyObj
        Dim pNewSelSet As ISelectionSet
        Dim pIdentifyObjArray2 As IArray
        Dim pIDRow As IRow


        pIdentifyObjArray2 = New esriSystem.Array
        pIdentify = pFLayer
        pFeatureSelection = pFLayer
        ' The layer's selection is cleared first, so the returned set holds only features found
        ' under the given points.
        pFeatureSelection.Clear()

        pPntSelset.Search(Nothing, False, pFcursor)
        pFeature = pFcursor.NextFeature

        For i = 0 To pPntSelset.Count - 1  'The intend is to avoid when the selset is nothing
            pPoint = pFeature.Shape
            pIdentifyObjArray = pIdentify.Identify(pPoint)
            If Not pIdentifyObjArray Is Nothing Then
                If TypeOf pIdentifyObjArray.Element(0) Is IFeatureIdentifyObj Then
                    pFeatureIdentifyObj = pIdentifyObjArray.Element(0)
                    pRowIdentifyObj = pFeatureIdentifyObj
                    ' The first field of the identified row supplies the keyID value in the where
                    ' clause. Str puts a leading space before a positive number, so a value of 42
                    ' gives "keyID= 42".
                    pQfilt = Qry_GetQueryFilter("keyID" & "=" & Str(pRowIdentifyObj.Row.Value(0)), "*")
                    ' esriSelectionResultAdd adds matches point by point. A feature under two
                    ' points is still selected once, because a selection set holds each OID a
                    ' single time.
                    pFeatureSelection.SelectFeatures(pQfilt, esriSelectionResultEnum.esriSelectionResultAdd, False)
                ElseIf TypeOf pIdentifyObjArray.Element(0) Is IRasterIdentifyObj Then
                    ' Raster hits are skipped silently, while other identify types show a message.
                    ' Both jump to ResumeLoop so that the cursor still advances.
                    GoTo ResumeLoop
                Else
                    MsgBox("No feature identified.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ArcSWAT")
                    GoTo ResumeLoop
                End If
            End If
ResumeLoop:
            pFeature = pFcursor.NextFeature
        Next

        ' The result is the layer's selection set after all points have added their matches.
        pNewSelSet = pFeatureSelection.SelectionSet
        GetSelectionsetFromPoint = pNewSelSet
        pIdentifyObjArray2 = Nothing
        pIdentifyObjArray = Nothing
        pFeature = Nothing
        pFcursor = Nothing
        pIdentify = Nothing
        pRowIdentifyObj = Nothing
        pRasterIdentifyObj = Nothing
        pIdentifyObjArray2 = Nothing
        pPoint = Nothing
        pIdentifyObjArray = Nothing
        pFeatureIdentifyObj = Nothing
        pIDRow = Nothing
        pIdentify2Obj = Nothing
        pNewSelSet = Nothing
        pFeatureSelection = Nothing
        pQfilt = Nothing
        System.GC.Collect()
        Exit Function
ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

End Module
