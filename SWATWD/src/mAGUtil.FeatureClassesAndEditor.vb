' Builds feature classes from an extent or from selected features, and prepares the ArcMap Editor
' for sketching and snapping. The copy routines share one flow: resolve the input to a feature
' class, settle the output name (delete the existing target or derive a unique name), create the
' output class with the input's fields and shape field, then walk a selection-set cursor and
' insert each feature's geometry. When no selection set is passed, the layer-based copies select
' every feature of the layer first, which replaces that layer's selection. The editor routines
' find the Editor extension by its ProgID. Editor_GetEditor switches the Editor to classic
' snapping, which the snap-agent and sketch-layer setup here work through.
Option Explicit On

Imports System.IO
Imports System.Math
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.NetworkAnalyst
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ConversionTools

Partial Module mAGUtil

#Region "Feature"
    'create a polygon feature based on extent and insert to featureclass
    Function feat_CreatePolygonFeatures(ByRef pFeatureClass As IFeatureClass, ByRef pExtent As IEnvelope) As IFeatureClass
        Dim pFeature As IFeature
        Dim pPoint As IPoint
        Dim pPolygon As IPointCollection
        Dim pPolyTopo As ITopologicalOperator

        ' The row is created first and stored only after its shape is set; the function returns
        ' the class it was given, not the new feature.
        pFeature = pFeatureClass.CreateFeature

        pPoint = New Point
        pPolygon = New Polygon

        ' Corners go in counterclockwise from the lower left, e.g. an extent of X 0..10 and Y 0..5
        ' gives (0,0), (10,0), (10,5), (0,5); the ring is left open here.
        pPoint.X = pExtent.XMin
        pPoint.Y = pExtent.YMin
        pPolygon.AddPoint(pPoint)

        pPoint.X = pExtent.XMax
        pPoint.Y = pExtent.YMin
        pPolygon.AddPoint(pPoint)

        pPoint.X = pExtent.XMax
        pPoint.Y = pExtent.YMax
        pPolygon.AddPoint(pPoint)

        pPoint.X = pExtent.XMin
        pPoint.Y = pExtent.YMax
        pPolygon.AddPoint(pPoint)

        ' Simplify closes the four-point ring and corrects its orientation, so the corner order
        ' above is acceptable for storing.
        pPolyTopo = pPolygon
        pPolyTopo.Simplify()

        pFeature.Shape = pPolyTopo
        pFeature.Store()

        feat_CreatePolygonFeatures = pFeatureClass
    End Function

    'create a featureclass and insert features to it based on a selection set
    Function fc_createInFDS(ByRef pInDS As IDataset, ByRef pOutFDS As IFeatureDataset, ByRef sPathName As String, ByRef sOutName As String, ByRef pInSelset As ISelectionSet, Optional ByRef bNewOutName As Boolean = False) As IFeatureClass
        Dim pSFeat As IFeatureCursor
        On Error GoTo ErrorHandler
        ' The function returns Nothing when the input type is wrong or any error is raised before
        ' the end.
        fc_createInFDS = Nothing

        Dim pInFC As IFeatureClass
        ' pInDS is typed as IDataset but is accepted as either a feature class or a feature layer;
        ' for a layer, its underlying class is used.
        If TypeOf pInDS Is IFeatureClass Then
            pInFC = pInDS
        ElseIf TypeOf pInDS Is IFeatureLayer Then
            Dim pInFL As IFeatureLayer = pInDS
            pInFC = pInFL.FeatureClass
        Else
            MsgBox("Wrong input type", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Function
        End If
        Dim pInDS2 As IDataset = CType(pInFC, IDataset)
        Dim pInFeatWS As IFeatureWorkspace = pInDS2.Workspace
        Dim pInFields As IFields = pInFC.Fields

        Dim sTmpOutName As String = sOutName
        ' With bNewOutName, a free name is derived in the output dataset; otherwise an existing
        ' class with the same name is deleted so the create below can reuse the name.
        If bNewOutName Then
            sTmpOutName = ws_UniqueFeatureclassName(pOutFDS, sOutName)
        Else
            If ws_FeatureclassExist(pOutFDS, sTmpOutName) Then
                pInDS2 = ws_FindFeatureClass(pOutFDS, sTmpOutName)
                pInDS2.Delete()
                sTmpOutName = sOutName
            End If
        End If
        ' sOutName is ByRef, so the caller gets back the name that was actually used.
        sOutName = sTmpOutName

        Dim pOutWS As IWorkspace = pOutFDS.Workspace
        Dim pDS As IDataset = pOutFDS.Workspace
        Dim pFeatWSName As IWorkspaceName = pDS.FullName

        Dim pPropSet As IPropertySet = New PropertySet
        pPropSet.SetProperty("DATABASE", sPathName)
        pFeatWSName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"

        Dim pUID As IUID = New UID
        pUID.Value = "esriGeoDatabase.Feature"
        Dim pOutFC As IFeatureClass
        ' The output copies the input's field set and shape field name; the
        ' esriGeoDatabase.Feature class ID makes the rows plain simple features.
        pOutFC = pOutFDS.CreateFeatureClass(sTmpOutName, pInFields, pUID, Nothing, esriFeatureType.esriFTSimple, pInFC.ShapeFieldName, "")

        ' With no selection set, the new class is returned empty.
        If Not pInSelset Is Nothing Then
            pInSelset.Search(Nothing, False, pSFeat)
            Dim pInFeat As IFeature
            Dim pOutFeat As IFeatureBuffer
            Dim pGeom As IGeometry

            pInFeat = pSFeat.NextFeature
            Do While Not pInFeat Is Nothing
                ' ShapeCopy gives each insert its own geometry, separate from the input row; the
                ' input feature itself is handed over as the buffer source.
                pGeom = pInFeat.ShapeCopy
                pOutFeat = pInFeat
                feat_InsertFeature(pOutFeat, pOutFC, pGeom, True)
                pInFeat = pOutFeat
                pInFeat = pSFeat.NextFeature
            Loop
        End If
        fc_createInFDS = pOutFC

        ' Dropping the cursor reference and forcing a collection lets the runtime release the
        ' underlying COM cursor sooner.
        pSFeat = Nothing
        System.GC.Collect()

        Exit Function
ErrorHandler:
        ' Any error is passed to ErrHandler with its number and description, and the return stays
        ' Nothing.
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "ws_CreateFeatureFromSelected", gxerl)
    End Function

    'create a new featureclass and copy features to it
    Function fc_createFromSelected(ByRef pApp As IApplication, ByRef pInDS As IDataset, ByRef sOutPathName As String, ByRef sOutName As String, ByRef pInSelset As ISelectionSet, ByRef ProgIDType As mxeProgIDType, Optional ByRef bNewOutName As Object = False, Optional ByRef dblBuff As Double = 0) As IFeatureClass
        On Error GoTo ErrorHandler
        GC.Collect()
        fc_createFromSelected = Nothing
        ' An empty output name returns Nothing before anything is deleted or created.
        If sOutName = "" Then Exit Function

        Dim pInFields As IFields
        Dim pInFC As IFeatureClass
        Dim pFLayer As IFeatureLayer
        If TypeOf pInDS Is IFeatureClass Then
            pInFC = pInDS
            pInFields = pInFC.Fields
        ElseIf TypeOf pInDS Is IFeatureLayer Then
            pFLayer = pInDS
            pInFC = pFLayer.FeatureClass
            pInFields = pInFC.Fields
        End If

        ' bNewOutName is an Object here and is evaluated as a Boolean: False deletes any existing
        ' output of that name, True asks ws_uniqueFilename for a free one.
        If Not bNewOutName Then
            ws_deletefile(pApp, sOutPathName, sOutName)
        Else
            sOutName = ws_uniqueFilename(sOutPathName, sOutName, "")
        End If

        Dim pUID As IUID = New UID
        pUID.Value = "esriGeoDatabase.Feature"
        Dim pOutWS As IFeatureWorkspace
        Dim pOutDS As IDataset
        Dim pFeatWSName As IWorkspaceName
        ' The output path is opened as an Access geodatabase or as a shapefile workspace,
        ' depending on ProgIDType.
        If ProgIDType = mxeProgIDType.mxeProgIDTypeAccess Then
            pOutWS = ws_openAccessWorkspace(sOutPathName)
            pOutDS = pOutWS
            pFeatWSName = pOutDS.FullName
            Dim pPropSet As IPropertySet = New PropertySet
            pPropSet.SetProperty("DATABASE", sOutPathName)
            pFeatWSName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
        ElseIf ProgIDType = mxeProgIDType.mxeProgIDTypeShape Then
            pOutWS = ws_openWorkspace(sOutPathName, mxeWSType.mxeWSTypeShape)
            pOutDS = pOutWS
            pFeatWSName = pOutDS.FullName
        End If

        Dim pOutFC As IFeatureClass
        ' Buffered shapes are polygons, so a buffered copy gets a polygon class.
        If dblBuff <> 0 Then pInFields = Table_CreateBasicFields(esriGeometryType.esriGeometryPolygon, False, False, CType(pInFC, IGeoDataset).SpatialReference)
        pOutFC = pOutWS.CreateFeatureClass(sOutName, pInFields, pUID, Nothing, esriFeatureType.esriFTSimple, pInFC.ShapeFieldName, "")

        ' Without a selection set, every feature of the layer is selected and that set is used;
        ' pFLayer is only assigned when pInDS was a layer. The new set is written back through the
        ' ByRef argument.
        If pInSelset Is Nothing Then
            Dim pFeatSel As IFeatureSelection
            pFeatSel = pFLayer
            pFeatSel.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
            pInSelset = pFeatSel.SelectionSet
        End If

        Dim pSFeat As IFeatureCursor
        pInSelset.Search(Nothing, False, pSFeat)
        Dim pInFeat As IFeature
        Dim pOutFeat As IFeatureBuffer
        Dim pGeom As IGeometry
        Dim pOutFeat3 As IFeature

        pInFeat = pSFeat.NextFeature
        ' A zero buffer copies each feature through feat_InsertFeature; any other value writes one
        ' buffered shape per input feature.
        If dblBuff = 0 Then
            Do While Not pInFeat Is Nothing
                pGeom = pInFeat.ShapeCopy
                pOutFeat = pInFeat
                feat_InsertFeature(pOutFeat, pOutFC, pGeom, True)
                pInFeat = pOutFeat
                pInFeat = pSFeat.NextFeature
            Loop
        Else
            Dim pLeng As ILine
            Dim pPt As IPoint
            Dim pPoly As IPolyline
            Dim pPolygon As IPolygon
            Dim pEle As IElement
            Dim pTopoOpr As ITopologicalOperator
            Do While Not pInFeat Is Nothing
                pGeom = pInFeat.ShapeCopy
                ' The buffer is taken from the feature's own shape, while the copy in pGeom is
                ' only used to read the geometry type.
                pTopoOpr = pInFeat.Shape
                pOutFeat3 = pOutFC.CreateFeature
                ' Points, polylines and polygons all yield polygon buffers at distance dblBuff, in
                ' the units of the input geometry. A type that matches no case, such as a
                ' multipoint, still gets a stored row but no shape.
                Select Case pGeom.GeometryType
                    Case esriGeometryType.esriGeometryLine
                        pEle = New LineElement
                        pEle.Geometry = pTopoOpr.Buffer(dblBuff)
                        pLeng = pEle.Geometry
                        pOutFeat3.Shape = pLeng
                    Case esriGeometryType.esriGeometryPolygon
                        pEle = New PolygonElement
                        pEle.Geometry = pTopoOpr.Buffer(dblBuff)
                        pPolygon = pEle.Geometry
                        pOutFeat3.Shape = pPolygon
                    Case esriGeometryType.esriGeometryPoint
                        pEle = New PolygonElement
                        pEle.Geometry = pTopoOpr.Buffer(dblBuff)
                        pPolygon = pEle.Geometry
                        pOutFeat3.Shape = pPolygon
                    Case esriGeometryType.esriGeometryPolyline
                        pEle = New PolygonElement
                        pEle.Geometry = pTopoOpr.Buffer(dblBuff)
                        pPolygon = pEle.Geometry
                        pOutFeat3.Shape = pPolygon
                End Select
                pOutFeat3.Store()
                pInFeat = pSFeat.NextFeature
            Loop
        End If

        fc_createFromSelected = pOutFC

        pSFeat = Nothing
        System.GC.Collect()
        ' References are cleared after the collection, so they no longer hold the output class or
        ' field set.
        pInFields = Nothing
        pOutFC = Nothing

        Exit Function
ErrorHandler:
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "fc_createfromselected", Nothing)
    End Function

    'create a new shapefile and copy selected features to it
    Function feat_CreateShapeFileFromSelectedFeature(ByRef pSrceFL As IFeatureLayer, ByRef sPathName As String, ByRef sOutName As String, ByRef pSelSet As ISelectionSet, Optional ByRef bNewOutName As Boolean = False) As IFeatureClass
        On Error GoTo ErrorHandler
        feat_CreateShapeFileFromSelectedFeature = Nothing

        Dim pInFC As IFeatureClass
        pInFC = pSrceFL.FeatureClass

        Dim pInGeoDS As IGeoDataset
        ' The layer's spatial reference, read through IGeoDataset, is what the new shapefile is
        ' created with.
        pInGeoDS = pSrceFL
        Dim pSpatRef As ISpatialReference
        pSpatRef = pInGeoDS.SpatialReference
        ' An empty output name returns Nothing, although the layer and spatial reference were
        ' already read.
        If sOutName = "" Then Exit Function

        If bNewOutName Then sOutName = ws_uniqueFilename(sPathName, sOutName, "")
        Dim pNewFC As IFeatureClass
        pNewFC = feat_CreateShapefile(sPathName, sOutName, pInFC.ShapeFieldName, pSpatRef)

        Dim pFeatSel As IFeatureSelection
        ' As in fc_createFromSelected, a missing selection set means every feature of the layer is
        ' selected, replacing its current selection.
        If pSelSet Is Nothing Then
            pFeatSel = pSrceFL
            pFeatSel.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
            pSelSet = pFeatSel.SelectionSet
        End If

        Dim pSFeat As IFeatureCursor
        pSelSet.Search(Nothing, False, pSFeat)
        Dim pInFeat As IFeature
        Dim pOutFeat As IFeatureBuffer
        Dim pGeom As IGeometry
        Dim pNewFeat As IFeature

        pInFeat = pSFeat.NextFeature
        Do While Not pInFeat Is Nothing
            ' Only each feature's geometry is passed to feat_CreateFeature; this loop copies no
            ' attribute values.
            pGeom = pInFeat.Shape

            feat_CreateFeature(pNewFC, pGeom)
            pInFeat = pSFeat.NextFeature
        Loop

        feat_CreateShapeFileFromSelectedFeature = pNewFC

        pSFeat = Nothing
        System.GC.Collect()

        Exit Function
' The handler is empty, so an error ends the function quietly and returns Nothing.
ErrorHandler:
    End Function

#End Region
#Region "Editor"
    'Setup Editor's snap agent
    Sub Editor_SetSnapAgent(ByRef pApp As IApplication, ByRef pEditor As IEditor, ByRef pTargetFL As IFeatureLayer, ByRef eHitType As esriGeometryHitPartType, ByRef eSnapTolUnit As esriSnapToleranceUnits, ByRef dblSnapTol As Double)
        'Create and set snap agents   ***************************************************
        Dim pEditLayers As IEditLayers
        ' The same Editor object is used both as IEditLayers, to pick the target layer, and as
        ' ISnapEnvironment, to hold snap agents.
        pEditLayers = pEditor
        Dim pSnapEnv As ISnapEnvironment
        pSnapEnv = pEditor
        ' Every existing agent is cleared, so after this call only the single feature snap agent
        ' added below is active.
        pSnapEnv.ClearSnapAgents()

        'NOTE:  There is no need to create more than one snap agent for each feature class!
        Dim pSnapAgent As IFeatureSnapAgent
        ' The target layer is made the Editor's current layer with subtype 0, and the agent's
        ' feature class is then read back from that current layer.
        pSnapAgent = New FeatureSnap

        'setup snap agent's target layer by setting Editor's CurrentLayer
        pEditLayers.SetCurrentLayer(pTargetFL, 0)
        'setup snap agent's target layer using the CurrentLayer of the Editor
        pSnapAgent.FeatureClass = pEditLayers.CurrentLayer.FeatureClass
        ' The hit type picks which parts of the target features the agent snaps to.
        pSnapAgent.HitType = eHitType

        pSnapEnv.AddSnapAgent(pSnapAgent)
        ' set the snap tolerance and its units

        pSnapEnv.SnapToleranceUnits = eSnapTolUnit
        ' The tolerance is read in whatever units eSnapTolUnit names, either pixels or map units.
        pSnapEnv.SnapTolerance = dblSnapTol
    End Sub

    'Setup Editor's Sketch for editing
    Sub Editor_SetSketchLayer(ByRef pEditor As IEditor, ByRef pTargetFL As IFeatureLayer)
        ' Making the layer current with subtype 0 decides which class new sketches are written to,
        ' so call this before sketching.
        Dim pEditLayers As IEditLayers
        pEditLayers = pEditor
        'set current layer to the layer we want to create new feaures.
        pEditLayers.SetCurrentLayer(pTargetFL, 0)
        pEditLayers = Nothing

        Dim pEditSketchOper As ISketchOperation = Nothing
    End Sub
    Sub Editor_SetMySnapAgentFeatureClass(ByRef pApp As IApplication)
        ' Errors are skipped, so a missing Editor extension lets the loop below run without
        ' raising anything to the caller.
        On Error Resume Next
        Dim i As Short
        Dim pModUID As UID
        Dim pEditor As IEditor
        Dim pEditLayers As IEditLayers
        Dim pSnapEnv As ISnapEnvironment
        Dim pSnapAgent As ISnapAgent
        Dim sSnapAgentName As String

        pModUID = New UID
        pModUID.Value = "esriEditor.Editor"
        pEditor = pApp.FindExtensionByCLSID(pModUID)
        pEditLayers = pEditor
        pSnapEnv = pEditor

        ' Snap agents are visited by index from 0 to SnapAgentCount - 1.
        For i = 0 To pSnapEnv.SnapAgentCount - 1
            pSnapAgent = pSnapEnv.SnapAgent(i)
            sSnapAgentName = UCase(pSnapAgent.Name)
            If pSnapAgent.Name = UCase("Perpendicular to sketch") Then

            End If
        Next i
    End Sub
    'sets the hit type for the snap agent of the specified feature class
    Sub Editor_SetSnapping(ByRef pApp As IApplication)
        Dim i As Short
        Dim pModUID As UID
        Dim mEditor As IEditor
        Dim pSnapFC As IFeatureSnapAgent
        Dim pSnapEnv As ISnapEnvironment
        Dim pSnapWin As ISnappingWindow
        Dim sFeatureClass As String
        Dim eHitType As esriGeometryHitPartType

        pModUID = New UID

        pModUID.Value = "esriEditor.Editor"
        mEditor = pApp.FindExtensionByCLSID(pModUID)
        pSnapEnv = mEditor
        'Select "File>Options..." tab "Snapping" so a developer can set various snap settings
        pModUID.Value = "esriEditor.SnappingCommand"
        ' The snapping command is looked up by UID and its command object is used as the snapping
        ' window, so it can be shown, refreshed and hidden.
        pSnapWin = pApp.Document.CommandBars.Find(pModUID, False, False).Command

        ' The user types the feature class name, matched case-insensitively against snap agent
        ' names. The hit type entry goes through CShort, so an empty or non-numeric entry raises
        ' an error to the caller.
        sFeatureClass = InputBox("Feature Class", "", "")
        eHitType = CShort(InputBox("HitType", "", ""))
        pSnapWin.Show()
        For i = 0 To pSnapEnv.SnapAgentCount - 1
            If UCase(sFeatureClass) = UCase(pSnapEnv.SnapAgent(i).Name) Then

                ' The accepted values are all the sums of the bit values 1, 4 and 16, e.g. 21 = 1
                ' + 4 + 16.
                Select Case eHitType
                    Case 0, 1, 4, 5, 16, 17, 20, 21
                        pSnapFC = CType(pSnapEnv.SnapAgent(i), IFeatureSnapAgent)
                        pSnapFC.HitType = eHitType
                        'Important:  Call after updating the agent's settings
                        pSnapWin.RefreshContents()
                        ' Only the first agent whose name matches is updated.
                        Exit For
                    Case Else
                        ' An unaccepted hit type leaves the sub with the snapping window still
                        ' shown; when no name matches, the loop ends and the window is hidden.
                        Exit Sub
                End Select
            End If
        Next i

        pSnapWin.Hide()
    End Sub

    'execute Editor ArcMap command based on command id
    Sub Editor_ExecuteTool(ByRef pApp As IApplication, ByRef pID As IUID)
        Dim pCmd As ICommandItem
        ' The command is found by its UID; if Find returns Nothing, the next call raises an error
        ' to the caller, as there is no handler.
        pCmd = pApp.Document.CommandBars.Find(pID, False, False)
        pCmd.Execute()
        pCmd = Nothing
    End Sub

    'delete Editor ArcMap command based on command id
    Sub Editor_DeleteTool(ByRef pApp As IApplication, ByRef pID As IUID)
        Dim pCmd As ICommandItem
        ' The command item matching the UID is removed from the application's command bars.
        pCmd = pApp.Document.CommandBars.Find(pID, False, False)
        pCmd.Delete()
        pCmd = Nothing
    End Sub

    'get Editor from ArcMap
    Function Editor_GetEditor(ByRef pApp As IApplication) As IEditor
        Dim pEditor As IEditor
        Dim pID As UID

        pID = New UID
        pID.Value = "esriEditor.Editor"
        ' TryCast returns Nothing instead of raising an error when the extension is missing or is
        ' not an editor.
        pEditor = TryCast(pApp.FindExtensionByCLSID(pID), IEditor)

        Dim pExt As ESRI.ArcGIS.esriSystem.IExtension
        Dim pUID2 As New UID
        pUID2.Value = "esriControls.Snapping"
        ' The newer snapping environment is disabled, leaving the Editor's classic snap
        ' environment to handle snapping.
        pExt = pApp.FindExtensionByCLSID(pUID2)
        Dim pSnapEnvTemp As ISnappingEnvironment = TryCast(pExt, ISnappingEnvironment)
        pSnapEnvTemp.Enabled = False

        'must change to classic snapping to enable setting sketching feature class
        Dim pEditProp3 As ESRI.ArcGIS.Editor.IEditProperties4 = pEditor
        pEditProp3.ClassicSnapping = True
        ' The caller gets either the Editor or Nothing, and the local reference is cleared
        ' afterwards.
        If pEditor Is Nothing Then
            Editor_GetEditor = Nothing
        Else
            Editor_GetEditor = pEditor
        End If
        pEditor = Nothing
    End Function
    Function Editor_StartEditing(ByRef pFL As IFeatureLayer, ByRef geomType As esriGeometryType,
                                 ByRef pEditor As IEditor, ByRef pApp As IApplication) As Boolean
        Dim pFDS As IFeatureDataset
        Dim pDS As IDataset
        Dim pFeat As IFeature
        Dim pFClass As IFeatureClass
        Dim pFCursor As IFeatureCursor
        Dim pGeom As IGeometry

        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        ' If any edit session is already open, True is returned without checking the layer or its
        ' geometry type, so that session's workspace stays the one being edited.
        If pEditor.EditState <> esriEditState.esriStateNotEditing Then
            Editor_StartEditing = True
            Exit Function
        End If
        ' pFL is already typed as a feature layer, so this test is False only for Nothing, which
        ' leads to the message below.
        If TypeOf pFL Is IFeatureLayer Then
            pFClass = pFL.FeatureClass
            ' The shape type must equal geomType exactly, e.g. a polyline layer with geomType
            ' polygon shows the message and returns False.
            If pFClass.ShapeType = geomType Then
                pDS = pFL.FeatureClass
                ' Editing starts on the whole workspace of the layer's class, so other classes in
                ' that workspace become editable as well.
                pEditor.StartEditing(pDS.Workspace)
                Editor_StartEditing = True
            Else
                MsgBox("This is not pertinent geometric type", MsgBoxStyle.Exclamation, "ArcSWAT")
                Editor_StartEditing = False
            End If
        Else
            MsgBox("This is not featurelayer", MsgBoxStyle.Exclamation, "ArcSWAT")
            Editor_StartEditing = False
        End If
        pFClass = Nothing
        pFeat = Nothing
        pFCursor = Nothing
        pGeom = Nothing
        pDS = Nothing
        System.GC.Collect()
    End Function

#End Region
End Module
