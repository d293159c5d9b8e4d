' Helpers for an ArcMap session: finding and driving the editor extension and its commands,
' starting and stopping edit sessions on the workspaces behind map layers, editing the current
' sketch, and finding, creating, adding and removing layers in the focus map. Most routines fetch
' the document and focus map from the IApplication on each call and share no state between calls.
' Editor_StopEditing depends on Editor_CheckWorkspaceEdit and Editor_CheckStopEdits, which recurse
' through group layers to reach each feature layer's workspace. The layer lookups all rely on
' Layer_Find, which matches top-level layer names ignoring case.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry


Partial Module mUtil
#Region "Editor Function and Sub"
    ''' <summary>
    ''' Asks the user for a snap agent name and a hit type, then sets that hit type on the first
    ''' snap agent in the editor's snap environment whose name matches ignoring case. The snapping
    ''' window is shown during the change, and its contents are refreshed so it reflects the new
    ''' setting.
    ''' </summary>
    Public Sub Editor_SetSnapping(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        Dim i As Int16
        Dim pUID As New UID
        Dim pEditor As IEditor
        pUID.Value = "esriEditor.Editor"
        ' The editor extension is looked up by its ProgID, and the same UID object is then reused
        ' to find the snapping command on the command bars.
        pEditor = pApp.FindExtensionByCLSID(pUID)
        Dim pSnapEnv As ISnapEnvironment
        pSnapEnv = pEditor

        pUID.Value = "esriEditor.SnappingCommand"
        Dim pSnappingDialog As ISnappingWindow

        pSnappingDialog = pApp.Document.CommandBars.Find(pUID).Command

        Dim pSnapAgent As IFeatureSnapAgent
        Dim strLayerName As String = InputBox("Feature Class")
        ' The answer is converted with CShort, so the user must type the numeric value of the
        ' hit-type flags, not a name.
        Dim intHitType As ESRI.ArcGIS.Geometry.esriGeometryHitPartType = CShort(InputBox("HitType"))
        pSnappingDialog.Show()

        For i = 0 To pSnapEnv.SnapAgentCount - 1 Step 1
            If UCase(strLayerName) = UCase(pSnapEnv.SnapAgent(i).Name) Then
                ' Only None, Vertex, Boundary, Endpoint and the OR combinations of the last three
                ' are accepted; for example Endpoint Or Vertex matches one of the listed cases.
                ' Any other value makes the routine return at the first matching agent without
                ' changing it.
                Select Case intHitType
                    Case esriGeometryHitPartType.esriGeometryPartNone, esriGeometryHitPartType.esriGeometryPartVertex, _
                    esriGeometryHitPartType.esriGeometryPartBoundary, _
                    esriGeometryHitPartType.esriGeometryPartVertex Or esriGeometryHitPartType.esriGeometryPartBoundary, _
                    esriGeometryHitPartType.esriGeometryPartEndpoint, _
                    esriGeometryHitPartType.esriGeometryPartEndpoint Or esriGeometryHitPartType.esriGeometryPartVertex, _
                    esriGeometryHitPartType.esriGeometryPartEndpoint Or esriGeometryHitPartType.esriGeometryPartBoundary, _
                    esriGeometryHitPartType.esriGeometryPartEndpoint Or esriGeometryHitPartType.esriGeometryPartVertex Or esriGeometryHitPartType.esriGeometryPartBoundary

                        pSnapAgent = pSnapEnv.SnapAgent(i)
                        pSnapAgent.HitType = intHitType
                        pSnappingDialog.RefreshContents()
                        ' Stops at the first matching agent, so when several agents share a name
                        ' only the first is changed.
                        Exit For
                    Case Else
                        Exit Sub
                End Select
            End If
        Next i
        pSnappingDialog.Hide()
    End Sub

    ''' <summary>
    ''' Runs the command item whose UID matches pID on the application's command bars, just as if
    ''' the user had clicked it.
    ''' </summary>
    Public Sub Editor_ExecuteTool(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pID As ESRI.ArcGIS.esriSystem.IUID)
        Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem
        pCmdItem = pApp.Document.CommandBars.Find(pID)
        pCmdItem.Execute()
        pCmdItem = Nothing
    End Sub
    ''' <summary>
    ''' Deletes the command item with the given UID from the application's command bars.
    ''' </summary>
    Public Sub Editor_DeleteTool(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pID As ESRI.ArcGIS.esriSystem.IUID)
        Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem
        pCmdItem = pApp.Document.CommandBars.Find(pID)
        pCmdItem.Delete()
        pCmdItem = Nothing
    End Sub
    ''' <summary>
    ''' Returns the editor extension found by its ProgID, or Nothing when the application has no
    ''' such extension loaded.
    ''' </summary>
    Public Function Editor_GetEditor(ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As ESRI.ArcGIS.Editor.IEditor
        Dim pID As UID
        Dim pEditor As IEditor
        pID = New UID
        pID.Value = "esriEditor.Editor"
        pEditor = pApp.FindExtensionByCLSID(pID)
        If pEditor Is Nothing Then
            Editor_GetEditor = Nothing
        Else
            Editor_GetEditor = pEditor
        End If
        pEditor = Nothing
    End Function

    ''' <summary>
    ''' Returns True when an edit session is already active, without checking the layer or the
    ''' geometry type. Otherwise it starts editing the layer's workspace only when the layer's
    ''' geometry type equals geomType, and returns False after a message in every other case.
    ''' </summary>
    Public Function Editor_StartEditing(ByRef pFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef geomType As ESRI.ArcGIS.Geometry.esriGeometryType, ByRef pEditor As IEditor, ByRef pApp As IApplication) As Boolean
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pFeatureClass As IFeatureClass
        Dim pGeoDS As IDataset
        Dim pFeatCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim pGeom As IGeometry
        Dim eLayerGeomType As ESRI.ArcGIS.Geometry.esriGeometryType
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        If pEditor.EditState <> esriEditState.esriStateNotEditing Then
            'something have been editing 
            Editor_StartEditing = True
        Else
            ' The parameter is already typed as IFeatureLayer, so this test fails only when pFL is
            ' Nothing, because TypeOf on Nothing is False.
            If TypeOf pFL Is IFeatureLayer Then
                pFeatureClass = pFL.FeatureClass
                pFeatCursor = pFL.Search(Nothing, False)
                ' The geometry type is taken from the first feature's shape when the layer has
                ' one, and from the class's declared ShapeType when the layer is empty.
                pFeature = pFeatCursor.NextFeature
                If pFeature Is Nothing Then
                    eLayerGeomType = pFeatureClass.ShapeType
                Else
                    pGeom = pFeature.Shape
                    eLayerGeomType = pGeom.GeometryType
                End If
                ' The COM cursor is released at once instead of waiting for garbage collection, so
                ' the resources it holds on the data are freed before the edit session opens.
                If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeatCursor)
                pFeatCursor = Nothing
                pFeature = Nothing
                ' For example, a polyline layer passed with geomType esriGeometryPolygon shows the
                ' geometry message and returns False.
                If eLayerGeomType = geomType Then
                    pGeoDS = pFL.FeatureClass
                    ' Editing starts on the whole workspace, so every class stored in that
                    ' workspace becomes editable, not only this layer.
                    pEditor.StartEditing((pGeoDS.Workspace))
                    Editor_StartEditing = True
                Else
                    MsgBox("This is not pertinent geometric type", MsgBoxStyle.Critical)
                    Editor_StartEditing = False
                End If
            Else
                MsgBox("This is not featurelayer", MsgBoxStyle.Critical)
                Editor_StartEditing = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Answers one question about the workspace behind a layer, chosen by check: "IsBeingEdited",
    ''' "hasEdits", "hasUndos" or "hasRedos". Any other string, a layer that is neither a group nor
    ''' a geo-feature layer, and any error all give False.
    ''' </summary>
    Public Function Editor_CheckWorkspaceEdit(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer, ByRef check As String) As Boolean
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim bHasEdits As Boolean
        Dim pGroupLayer As ICompositeLayer
        Dim pGeoDS As IDataset
        Dim pFl As IFeatureLayer
        Dim pWkspcEdit As IWorkspaceEdit

        If TypeOf pLayer Is IGroupLayer Then
            pGroupLayer = pLayer
            For i = 0 To pGroupLayer.Count - 1
                ' A group layer is True as soon as any child, searched depth-first, answers True;
                ' the remaining children are not checked.
                If Editor_CheckWorkspaceEdit(pGroupLayer.Layer(i), check) Then
                    Editor_CheckWorkspaceEdit = True
                    Exit For
                End If
            Next i
        ElseIf TypeOf pLayer Is IGeoFeatureLayer Then
            pFl = pLayer
            If pFl.FeatureClass Is Nothing Then Exit Function
            pGeoDS = pFl.FeatureClass
            If pGeoDS Is Nothing Then Exit Function


            ' Only feature classes and feature datasets are queried, because their Workspace can
            ' be treated as IWorkspaceEdit.
            If (pGeoDS.Type = esriDatasetType.esriDTFeatureClass) Or (pGeoDS.Type = esriDatasetType.esriDTFeatureDataset) Then

                pWkspcEdit = pGeoDS.Workspace
                Select Case check
                    Case "IsBeingEdited"
                        If pWkspcEdit.IsBeingEdited Then Editor_CheckWorkspaceEdit = True
                    Case "hasEdits"
                        ' HasEdits, HasUndos and HasRedos return their answer through the ByRef
                        ' argument, so the same flag is reused for all three.
                        pWkspcEdit.HasEdits(bHasEdits)
                        If bHasEdits Then Editor_CheckWorkspaceEdit = True
                    Case "hasUndos"
                        pWkspcEdit.HasUndos(bHasEdits)
                        If bHasEdits Then Editor_CheckWorkspaceEdit = True
                    Case "hasRedos"
                        pWkspcEdit.HasRedos(bHasEdits)
                        If bHasEdits Then Editor_CheckWorkspaceEdit = True
                End Select
            End If
        End If
        Exit Function
ErrorHandler:
        Exit Function
    End Function
    ''' <summary>
    ''' Stops the edit session on the workspace behind a layer, or behind each feature layer inside
    ''' a group, saving edits when saveEdits is True and discarding them otherwise. Errors are
    ''' raised again to the caller.
    ''' </summary>
    Private Function Editor_CheckStopEdits(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer, ByRef saveEdits As Boolean) As Boolean
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim pGroupLayer As ICompositeLayer
        Dim pGeoDS As IDataset
        Dim pFl As IFeatureLayer
        Dim pWkspcEdit As IWorkspaceEdit

        If TypeOf pLayer Is IGroupLayer Then
            pGroupLayer = pLayer
            For i = 0 To pGroupLayer.Count - 1
                ' Every child of a group is visited, so several workspaces can be stopped in one
                ' call. When layers share a workspace, the first one stops it and the later ones
                ' see IsBeingEdited as False and skip it.
                If Editor_CheckStopEdits(pGroupLayer.Layer(i), saveEdits) Then
                    Editor_CheckStopEdits = True
                End If
            Next i
        ElseIf TypeOf pLayer Is IGeoFeatureLayer Then
            pFl = pLayer
            If pFl.FeatureClass Is Nothing Then Exit Function
            pGeoDS = pFl.FeatureClass
            If pGeoDS Is Nothing Then Exit Function

            If (pGeoDS.Type = esriDatasetType.esriDTFeatureClass) Or _
                    (pGeoDS.Type = esriDatasetType.esriDTFeatureDataset) Then
                pWkspcEdit = pGeoDS.Workspace
                If pWkspcEdit.IsBeingEdited Then
                    pWkspcEdit.StopEditing(saveEdits)
                End If
            End If
        End If
        Exit Function
ErrorHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Ends editing on every workspace reached through the map's top-level layers, then clears the
    ''' selection and refreshes the view. It returns True on success and False when the map is
    ''' Nothing, the user cancels, the map has no layers, or an error occurs.
    ''' </summary>
    Public Function Editor_StopEditing(ByRef pMap As ESRI.ArcGIS.Carto.IMap, ByRef saveEdits As Boolean, ByRef warnUser As Boolean) As Boolean
        On Error GoTo ErrorHandler
        Dim i As Int16
        Dim pActiveview As IActiveView
        Dim lEditOption As Integer
        Dim pLayer As ILayer
        Dim bAnyEdits As Boolean
        Dim sCheck As String
        If pMap Is Nothing Then Exit Function

        'check if any layer has been edited
        If warnUser Then
            ' Stops at the first top-level layer, group layers included, whose workspace reports
            ' unsaved edits.
            For i = 0 To pMap.LayerCount - 1
                pLayer = pMap.Layer(i)
                sCheck = "hasEdits"
                If Editor_CheckWorkspaceEdit(pLayer, sCheck) Then
                    bAnyEdits = True
                    Exit For
                End If
            Next

            'If bAnyEdits is true, prompt to save edits on exit
            If Not bAnyEdits Then
                ' With nothing to save, the session is closed without saving and the user is not
                ' asked.
                lEditOption = vbNo
            Else
                lEditOption = MsgBox("Do you want to save your edits?", vbOKCancel Or vbQuestion Or vbAbortRetryIgnore, "Question Dialog")
            End If

            'user cancels edit session
            If lEditOption = vbCancel Then Exit Function

        Else
            ' Without a prompt the caller's saveEdits flag decides directly.
            If saveEdits = True Then
                lEditOption = vbYes
            Else
                lEditOption = vbNo
            End If
        End If

        'No Layers in map. Exit Subroutine
        If pMap.LayerCount < 1 Then Exit Function

        'turn off editing in each of the layers
        For i = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(i)
            ' Edits are saved only when the answer is vbYes; any other answer that reaches this
            ' point stops the sessions without saving.
            Editor_CheckStopEdits(pLayer, (lEditOption = vbYes))
        Next

        pMap.ClearSelection()
        pActiveview = pMap
        pActiveview.Refresh()
        Editor_StopEditing = True
        Exit Function
ErrorHandler:
        ' Erl gives the line number of the failing statement, so the label recorded in the log can
        ' point to where the error happened.
        HandleError(True, "StopEditing " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, 0, 0, 0, 0)
        Exit Function
    End Function

    ''' <summary>
    ''' Takes the sketch's last point, moves it 50 map units up and to the right, adds it to the
    ''' sketch and finishes the sketch. For example, a last point at (1000, 2000) is added at (1050,
    ''' 2050). Nothing happens when the sketch has no points.
    ''' </summary>
    Public Sub Editor_AddPoint(ByRef pEditor As IEditor)
        Dim pSketch As IEditSketch
        Dim t As Integer
        Dim pPt As IPoint

        pSketch = pEditor
        pPt = pSketch.LastPoint
        If pPt Is Nothing Then Exit Sub

        'Change the X/Y coordinates so you can see the newly added point.
        pPt.PutCoords(pPt.X + 50, pPt.Y + 50)
        'if you add a point it must be part of another point
        'adding a point twice will cause errors!!!
        pSketch.AddPoint(pPt, True)
        ' Finishing the sketch hands the geometry to the current edit task, which ends the sketch.
        pSketch.FinishSketch()
    End Sub

    ''' <summary>
    ''' Removes the sketch's current vertex inside a sketch operation, so the removal appears in the
    ''' undo list as "Delete Vertex".
    ''' </summary>
    Public Sub Editor_DeleteEditSketchVertex(ByRef pEditor As IEditor)
        Dim pSketch As IEditSketch
        Dim lVertex As Integer
        Dim pSketchOperation As ISketchOperation
        Dim pPtColl As IPointCollection
        pSketch = pEditor
        lVertex = pSketch.Vertex
        ' A Vertex value of -1 means no vertex is current, so there is nothing to delete.
        If lVertex = -1 Then Exit Sub
        pSketchOperation = New SketchOperation
        pSketchOperation.MenuString = "Delete Vertex"
        ' The operation must start before the geometry changes and finish after it, so that the
        ' change is recorded as a single undo step.
        pSketchOperation.Start(pEditor)
        pPtColl = pSketch.Geometry
        'Remove point form the point collection
        pPtColl.RemovePoints(lVertex, 1)
        pSketch.RefreshSketch()
        ' The sketch's envelope after the removal is passed as the area to redraw.
        pSketchOperation.Finish(pSketch.Geometry.Envelope)
    End Sub
#End Region

    ''' <summary>
    ''' Builds a new WGS 1984 geographic coordinate system from the spatial reference factory each
    ''' time it is called.
    ''' </summary>
    Public Function Prj_getGeoGCP() As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem
        Dim pGCS As IGeographicCoordinateSystem
        Dim pSpatRefFact As ISpatialReferenceFactory2
        '** Creating WGS84 Lat/Long Geographic Coordinate System
        pSpatRefFact = New SpatialReferenceEnvironment
        pGCS = pSpatRefFact.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
        Prj_getGeoGCP = pGCS
        pSpatRefFact = Nothing
        pGCS = Nothing
    End Function

    ''' <summary>
    ''' Returns the first top-level layer of the focus map whose name matches LayerName ignoring
    ''' case. It returns Nothing when no application is given or no layer matches.
    ''' </summary>
    Public Function Layer_GetByName1(ByRef LayerName As String, Optional ByRef pApp As ESRI.ArcGIS.Framework.IApplication = Nothing) As ESRI.ArcGIS.Carto.ILayer
        Dim pMxDoc As IMxDocument
        Dim pBaseMap As IBasicMap
        Dim pMap As IMap
        Dim lLayerNum As Integer
        If pApp Is Nothing Then Exit Function
        pMxDoc = pApp.Document
        pBaseMap = pMxDoc.FocusMap
        pMap = pBaseMap
        lLayerNum = Layer_Find(pMap, LayerName)
        pBaseMap = pMap
        Select Case lLayerNum
            ' No match leaves the result at Nothing.
            Case -1
            Case Else
                Layer_GetByName1 = pBaseMap.Layer(lLayerNum)
        End Select
        pMxDoc = Nothing
        pBaseMap = Nothing
    End Function
    ''' <summary>
    ''' Same lookup as Layer_GetByName1 but on a map supplied by the caller; returns Nothing when no
    ''' layer matches.
    ''' </summary>
    Public Function Layer_GetByName2(ByRef pMap As ESRI.ArcGIS.Carto.IMap, ByRef sLayerName As String) As ESRI.ArcGIS.Carto.ILayer
        Dim lLayerNum As Integer
        lLayerNum = Layer_Find(pMap, sLayerName)
        If lLayerNum <> -1 Then Layer_GetByName2 = pMap.Layer(lLayerNum)
    End Function
    ''' <summary>
    ''' Returns the index of the first top-level layer whose name equals sLayerName ignoring case,
    ''' or -1 when none does. For example, with layers "Rivers" and "Soils", searching for "soils"
    ''' returns 1. Layers inside groups are not searched.
    ''' </summary>
    Public Function Layer_Find(ByRef pMap As ESRI.ArcGIS.Carto.IMap, ByRef sLayerName As String) As Integer
        On Error GoTo ErrorHandler
        Dim i As Int16
        Dim pLayer As ILayer
        For i = 0 To pMap.LayerCount - 1 Step 1
            pLayer = pMap.Layer(i)
            If UCase(pLayer.Name) = UCase(sLayerName) Then
                Layer_Find = i
                Exit Function
            End If
        Next i
        Layer_Find = -1
        Exit Function
ErrorHandler:
        ' Any error is shown to the user and reported as not found.
        MsgBox("Find:  " & Err.Description)
        Layer_Find = -1
        Exit Function
    End Function
    ''' <summary>
    ''' Wraps a dataset in a new layer by its runtime type and, when bAdd is True, adds it to the
    ''' focus map. sName is passed ByRef, so when bNewName is True the caller's variable receives
    ''' the unique name actually used.
    ''' </summary>
    Public Function Layer_Create(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset, ByRef sName As String, Optional ByRef bAdd As Boolean = True, Optional ByRef bNewName As Boolean = True) As ESRI.ArcGIS.Carto.ILayer
        On Error GoTo ErrorHandler
        Dim pMxDoc As IMxDocument
        Dim pLayer As ILayer
        Dim pFeatLayer As IFeatureLayer
        Dim pRaster As IRaster
        Dim pRasterDataset As IRasterDataset
        Dim pRasterLayer As IRasterLayer
        Dim pActiveView As IActiveView
        Dim pMap As IMap
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pActiveView = pMxDoc.ActiveView

        If bNewName Then
            sName = Layer_GetUniqueLayerName(sName, pApp)
        End If

        ' Branches are tested in order and the first match wins, so an object that implements more
        ' than one of these interfaces takes the earliest branch.
        If TypeOf pGeoDataset Is IRasterDataset Then
            pRasterDataset = pGeoDataset
            pRaster = pRasterDataset.CreateDefaultRaster
            pRasterLayer = New RasterLayer
            pRasterLayer.CreateFromRaster(pRaster)
            pRasterLayer.Name = sName
            If bAdd Then pMap.AddLayer(pRasterLayer)
            Layer_Create = pRasterLayer
        ElseIf TypeOf pGeoDataset Is IFeatureLayer Then
            If bAdd Then pMap.AddLayer(pGeoDataset)
            Layer_Create = pGeoDataset
        ElseIf TypeOf pGeoDataset Is IRaster Then
            pRasterLayer = New RasterLayer
            pRaster = pGeoDataset
            pRasterLayer.CreateFromRaster(pRaster)
            pRasterLayer.Name = sName
            If bAdd Then pMap.AddLayer(pRasterLayer)
            Layer_Create = pRasterLayer
        ElseIf TypeOf pGeoDataset Is IFeatureClass Then
            pFeatLayer = New FeatureLayer
            pFeatLayer.FeatureClass = pGeoDataset
            pFeatLayer.Name = sName
            If bAdd Then pMap.AddLayer(pFeatLayer)
            Layer_Create = pFeatLayer
        End If
        Exit Function
ErrorHandler:
        ' On failure the message is shown and Nothing is returned.
        MsgBox("Failed to create Layer." & Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Like Layer_Create, but the layer is always added to the focus map and the view is refreshed.
    ''' It also accepts feature datasets, whose feature class comes from
    ''' conv_FeatureDatasetToFeatureClass, and it renames a layer that is passed in.
    ''' </summary>
    Public Function Layer_Add2(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset, ByRef sName As String, Optional ByRef bNewName As Boolean = True) As ESRI.ArcGIS.Carto.ILayer
        On Error GoTo ErrorHandler
        Dim pMxDoc As IMxDocument
        Dim pLayer As ILayer
        Dim pFeatLayer As IFeatureLayer
        Dim pMap As IMap
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureDataset As IFeatureDataset
        Dim pRaster As IRaster
        Dim pRasterDataset As IRasterDataset
        Dim pRasterLayer As IRasterLayer
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        If bNewName Then
            sName = Layer_GetUniqueLayerName(sName, pApp)
        End If
        If TypeOf pGeoDataset Is IRasterDataset Then
            pRasterDataset = pGeoDataset
            pRaster = pRasterDataset.CreateDefaultRaster
            pRasterLayer = New RasterLayer
            pRasterLayer.CreateFromRaster(pRaster)
            ' The layer created from the raster just above is replaced by the one built by
            ' conv_RasterToRasterLayer.
            pRasterLayer = conv_RasterToRasterLayer(pRaster)
            pRasterLayer.Name = sName
            pMap.AddLayer(pRasterLayer)
            Layer_Add2 = pRasterLayer
        ElseIf TypeOf pGeoDataset Is IRaster Then
            pRasterLayer = New RasterLayer
            pRaster = pGeoDataset
            pRasterLayer = conv_RasterToRasterLayer(pRaster)
            pGeoDataset = pRaster
            pRasterLayer.Name = sName
            pMap.AddLayer(pRasterLayer)
            Layer_Add2 = pRasterLayer
        ElseIf TypeOf pGeoDataset Is IFeatureDataset Then
            pFeatureDataset = pGeoDataset
            pFeatureClass = conv_FeatureDatasetToFeatureClass(pFeatureDataset)
            pFeatLayer = New FeatureLayer
            pFeatLayer.FeatureClass = pFeatureClass
            pFeatLayer.Name = sName
            pMap.AddLayer(pFeatLayer)
            Layer_Add2 = pFeatLayer
        ElseIf TypeOf pGeoDataset Is IFeatureLayer Then
            pFeatLayer = pGeoDataset
            pFeatLayer.Name = sName
            pMap.AddLayer(pFeatLayer)
            Layer_Add2 = pFeatLayer
        ElseIf TypeOf pGeoDataset Is IFeatureClass Then
            pFeatLayer = New FeatureLayer
            pFeatLayer.FeatureClass = pGeoDataset
            pFeatLayer.Name = sName
            pMap.AddLayer(pFeatLayer)
            Layer_Add2 = pFeatLayer
        ElseIf TypeOf pGeoDataset Is ITable Then
            MsgBox("Table")
        Else
            MsgBox("No input data")
        End If
        'refresh the active view
        pMxDoc.ActiveView.Refresh()
        Exit Function
ErrorHandler:
        MsgBox("Failed to add layer." & Err.Description)
        Exit Function
    End Function


    ''' <summary>
    ''' Reads one property of a layer's data source, selected by eDataSource. The layer must
    ''' implement IDataLayer2, and its data source name must implement IDatasetName.
    ''' </summary>
    Public Function Layer_GetDataSource(ByRef pL As ESRI.ArcGIS.Carto.ILayer, ByRef eDataSource As mCommon.mshLAYER_DATASOURCE) As String
        Dim pDS As ESRI.ArcGIS.Geodatabase.IDatasetName
        Dim pLayerDS As ESRI.ArcGIS.Carto.IDataLayer2
        Dim pName As ESRI.ArcGIS.esriSystem.IName
        Dim pWSName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        pLayerDS = pL
        pName = pLayerDS.DataSourceName
        pDS = pName
        'for Workspace Name
        pWSName = pDS.WorkspaceName
        Select Case eDataSource
            ' The path falls back in order: the workspace path, then the full name string, then
            ' the workspace browse name. For example, a workspace with an empty PathName and an
            ' empty NameString yields its BrowseName.
            Case mCommon.mshLAYER_DATASOURCE.ePathName
                Layer_GetDataSource = pWSName.PathName
                If pWSName.PathName = "" Then
                    Layer_GetDataSource = pName.NameString
                    If pName.NameString = "" Then
                        Layer_GetDataSource = pDS.WorkspaceName.BrowseName
                    End If
                End If
            Case mCommon.mshLAYER_DATASOURCE.eBrowseName
                Layer_GetDataSource = pWSName.BrowseName
            Case mCommon.mshLAYER_DATASOURCE.eDataSetName
                Layer_GetDataSource = pDS.Name
            ' Only raster and feature layers get a type label; other layers return Nothing.
            Case mCommon.mshLAYER_DATASOURCE.eDataType
                If TypeOf pL Is IRasterLayer Then
                    Layer_GetDataSource = "RasterLayer"
                ElseIf TypeOf pL Is IFeatureLayer Then
                    Layer_GetDataSource = "FeatureLayer"
                End If
        End Select
        pLayerDS = Nothing
        pName = Nothing
        pDS = Nothing
        pLayerDS = Nothing
        pWSName = Nothing
    End Function
    ''' <summary>
    ''' Returns the first top-level raster layer whose dataset name matches DatasetName ignoring
    ''' case, or Nothing when none matches.
    ''' </summary>
    Public Function Layer_FindRasterLayerByDS(ByRef DatasetName As String, ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As ESRI.ArcGIS.Carto.IRasterLayer
        On Error GoTo ErrorHandler
        Dim i As Int16
        Dim pDS As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pLayer As ILayer
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        Dim pRL As IRasterLayer
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        With pMap
            For i = 0 To .LayerCount - 1 Step 1
                If TypeOf .Layer(i) Is IRasterLayer Then
                    pRL = .Layer(i)
                    ' The raster layer is used through its IDataset interface to read the dataset
                    ' name.
                    pDS = pRL
                    If UCase(pDS.Name) = UCase(DatasetName) Then
                        Layer_FindRasterLayerByDS = pRL
                        Exit For
                    End If
                End If
            Next i
        End With
        pMxDoc = Nothing
        pMap = Nothing
        pRL = Nothing
        pDS = Nothing
        Exit Function
ErrorHandler:
        ' The error is raised again with the routine name added to its description, so the caller
        ' can see where it came from.
        Err.Raise(Err.Number, Err.Source, "Error in routine: FindRasterLayerByDS" & vbCrLf & Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Removes every top-level layer of the focus map whose Valid property is False, for example a
    ''' layer whose data source can no longer be found. The function sets no return value.
    ''' </summary>
    Public Function Layer_deleteInvalidLayer(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        Dim i As Integer
        Dim pMxDoc As IMxDocument
        Dim pFC As IFeatureClass
        Dim pMap As IMap
        Dim newId As Int32
        Dim pDict As Scripting.IDictionary
        Dim pLayer As ILayer
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        ' The dictionary is used through Scripting.IDictionary, with consecutive integer keys
        ' starting at 0.
        pDict = CreateObject("Scripting.Dictionary")
        'Step 1
        For i = 0 To pMap.LayerCount - 1
            If pMap.Layer(i).Valid = False Then
                ' newId starts at its default of 0, so the keys run 0, 1, 2… and match the index
                ' loop in step 2. For example, invalid layers at positions 0 and 2 are stored
                ' under keys 0 and 1.
                pDict.Add(newId, pMap.Layer(i))
                newId = newId + 1
            End If
        Next i
        'step 2
        For i = 0 To pDict.Count - 1
            pLayer = pDict.Item(i)
            pMap.DeleteLayer(pLayer)
        Next i
    End Function
End Module
