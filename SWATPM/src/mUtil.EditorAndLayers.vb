' Helpers for an ArcMap session that end edit sessions on map layers, change the current edit
' sketch, and find, create, add and delete layers in the focus map. Name lookups go through
' Layer_Find, which does a case-insensitive match over top-level layers and returns an index or
' -1. The GetByName and delete helpers build on that index. Editor_StopEditing settles whether to
' save, then passes each top-level layer to Editor_CheckStopEdits, which descends into group
' layers. The create and add helpers branch on the runtime interface of the dataset they are
' given, and can first swap the requested name for one from Layer_GetUniqueLayerName.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.Win32

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ArcCatalog

Namespace SWAT_PM
Partial Module mUtil
#Region "Edit "
    ''' <summary>
    ''' Walks a layer recursively. A group layer sends each child back through this function in
    ''' order. A geo feature layer whose feature class is a feature class or feature dataset has its
    ''' workspace edit session stopped with saveEdits, but only if that session is active. Other
    ''' layer kinds are left alone.
    ''' </summary>
    Private Function Editor_CheckStopEdits(ByRef pLayer As ILayer, ByRef saveEdits As Boolean) As Boolean
        Dim i As Integer
        Dim pGrouplayer As ICompositeLayer
        Dim pDataset As IDataset
        Dim pFLayer As IFeatureLayer
        Dim pWorkspaceEdit As IWorkspaceEdit

        ' Group layers are tested first so that group layers nested inside other group layers are
        ' reached at any depth.
        If TypeOf pLayer Is IGroupLayer Then
            '//set the loop to look within this group internally for featurelayers
            pGrouplayer = CType(pLayer, ICompositeLayer)
            For i = 0 To pGrouplayer.Count - 1
                If Editor_CheckStopEdits(pGrouplayer.Layer(i), saveEdits) = True Then
                    Editor_CheckStopEdits = True
                End If
            Next i
        Else
            If TypeOf pLayer Is IGeoFeatureLayer Then
                pFLayer = CType(pLayer, IFeatureLayer)
                ' A layer whose data source cannot be resolved has no feature class, so it is
                ' skipped before the cast to IDataset.
                If pFLayer.FeatureClass Is Nothing Then
                    Exit Function
                End If
                pDataset = CType(pFLayer.FeatureClass, IDataset)
                If Not pDataset Is Nothing Then
                    If pDataset.Type = esriDatasetType.esriDTFeatureClass Or pDataset.Type = esriDatasetType.esriDTFeatureDataset Then
                        pWorkspaceEdit = CType(pDataset.Workspace, IWorkspaceEdit)
                        ' Layers often share a workspace. Once the first of them stops the
                        ' session, the later ones see IsBeingEdited as False and skip StopEditing.
                        If pWorkspaceEdit.IsBeingEdited = True Then
                            pWorkspaceEdit.StopEditing(saveEdits)
                        End If
                    End If
                End If
            End If
        End If
    End Function

	''' <summary>
	''' Returns True only after every top-level layer has been processed and the view refreshed. It
	''' returns False when the map is Nothing, the user cancels, the map has no layers, or an error
	''' occurs. When warnUser is True, saveEdits is ignored and the user's answer decides.
	''' </summary>
	Public Function Editor_StopEditing(ByRef pMap As IMap, ByRef saveEdits As Boolean, ByRef warnUser As Boolean) As Boolean
		Dim Response As Integer
		Dim i As Short
		Dim EditInFeatureLayer As Boolean
		Dim pLayer As ILayer
		Dim pActiveView As IActiveView

		On Error GoTo errHandler

		If pMap Is Nothing Then Exit Function

		'   ask to save edits if warnUser is true
		If warnUser Then
			' The scan stops at the first top-level layer for which Editor_CheckWorkspaceEdit
			' reports edits.
			For i = 0 To pMap.LayerCount - 1
				pLayer = pMap.Layer(i)
                'have used a modified version of the boolean functions with
                'additional logic to check if the map has been edited by adding a constant
                'string value "hasEdits" as a label to indicate the changes
				If Editor_CheckWorkspaceEdit(pLayer, "hasEdits") = True Then
					EditInFeatureLayer = True
					Exit For
				End If
			Next i

			If EditInFeatureLayer = False Then
				' If no layer reports edits, the function acts as if the user said No and stops
				' the sessions without saving.
				Response = vbNo
			Else
				Response = MsgBox("Do you want to save your edits?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "Question Dialog")
			End If

			' Cancel returns before any session is touched, so every edit session stays open.
			If Response = vbCancel Then Exit Function
		Else
			If saveEdits = True Then 'save the edits
				Response = vbYes
			Else 'do NOT save the edits
				Response = vbNo
			End If
		End If

		' An empty map exits here, so the function returns False and no refresh happens.
		If pMap.LayerCount < 1 Then Exit Function
		For i = 0 To pMap.LayerCount - 1
			pLayer = pMap.Layer(i)
			' Comparing Response to vbYes gives the save flag. For example, a No answer passes
			' False, which discards the edits. The result of the recursive helper is not used.
			Editor_CheckStopEdits(pLayer, Response = vbYes)
		Next i

		'finally refresh the view and return
		pMap.ClearSelection()
		' The map object also implements IActiveView, so this assignment is an interface cast that
		' lets the whole display be redrawn.
		pActiveView = pMap
		pActiveView.Refresh()

		Editor_StopEditing = True
		Exit Function
errHandler:
		' Erl supplies the line number for the error report. The function result stays False.
		ErrorHandling.HandleError(True, "StopEditing " & ErrorHandling.GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
	End Function

	'  add new point in screen display
	Public Sub Editor_AddPoint(ByRef pEditor As IEditor)

		'  get edit sketch
		Dim pEditSketch As IEditSketch = pEditor

		' get the last sketch point
		Dim pNewPoint As IPoint = pEditSketch.LastPoint
        ' An empty sketch has no last point, so nothing is added. Otherwise the new vertex is
        ' offset 50 map units on both axes, so (100, 200) becomes (150, 250), and the sketch is
        ' then finished.
        If pNewPoint Is Nothing Then Exit Sub

		' move the x and y of last point by 50 map units
		pNewPoint.PutCoords(pNewPoint.X + 50, pNewPoint.Y + 50)

		' add new point to sketch
		pEditSketch.AddPoint(pNewPoint, True)

		' finish sketch
		pEditSketch.FinishSketch()

	End Sub
	' delete last vertex from sketch
	Public Sub Editor_DeleteEditSketchVertex(ByRef pEditor As IEditor)

		' The editor object implements IEditSketch, so this cast gives access to the current
		' sketch geometry and the selected vertex. A Vertex value of -1 means no vertex is
		' selected, and the sub exits.
		Dim pEditSketch As IEditSketch = pEditor
		Dim pPointCollection As IPointCollection

		' get the vertex index
		Dim lVertexIndex As Integer = pEditSketch.Vertex

		' if there is nothing selected
        If lVertexIndex = -1 Then Exit Sub

		' create a new sketch operation
		Dim pSketchOperation As ISketchOperation = New SketchOperation

		' start sketch operation
		pSketchOperation.MenuString = "Delete Vertex"
		' The operation is started before the geometry changes so that the removal is recorded as
		' one undoable step labelled "Delete Vertex". Finish closes the step and passes the sketch
		' envelope as the area to redraw.
		pSketchOperation.[Start](pEditor)

		' get the sketch geometry
		pPointCollection = pEditSketch.Geometry

		' remove vertex from sketch
		pPointCollection.RemovePoints(lVertexIndex, 1)

		' refresh sketch
		pEditSketch.RefreshSketch()

		'finish sketch operation
		pSketchOperation.Finish(pEditSketch.Geometry.Envelope)

	End Sub
#End Region


    ''' <summary>
    ''' Returns a new WGS 1984 geographic coordinate system built by the spatial reference factory.
    ''' Clearing the locals afterwards does not affect the reference that has already been returned.
    ''' </summary>
    Public Function Prj_getGeoGCP() As IGeographicCoordinateSystem
        Dim pSRF As ISpatialReferenceFactory2
        Dim pSRef As IGeographicCoordinateSystem
        pSRF = New SpatialReferenceEnvironment
        pSRef = pSRF.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
        Prj_getGeoGCP = pSRef
        pSRF = Nothing
        pSRef = Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing when no application is given or no top-level layer in the focus map matches
    ''' the name, ignoring case. The map is read through IBasicMap and IMap, which are two
    ''' interfaces of the same focus map.
    ''' </summary>
    Public Function Layer_GetByName1(ByRef LayerName As String, Optional ByRef pApp As IApplication = Nothing) As ESRI.ArcGIS.Carto.ILayer
        If pApp Is Nothing Then Exit Function
        Dim pDoc As IMxDocument
        Dim pMap As IMap
        Dim pBMap As IBasicMap
        Dim lIndex As Integer

        pDoc = pApp.Document
        pBMap = pDoc.FocusMap
        pMap = pBMap
        lIndex = Layer_Find(pMap, LayerName)
        pBMap = pMap

        ' Index -1 from Layer_Find falls into the empty case, so the result stays Nothing.
        Select Case lIndex
            Case -1
            Case Else : Layer_GetByName1 = pBMap.Layer(lIndex)
        End Select
        pDoc = Nothing
        pBMap = Nothing
    End Function

    ''' <summary>
    ''' The index from Layer_Find is used without a -1 check. Callers must therefore pass the name
    ''' of a top-level layer that exists.
    ''' </summary>
    Public Function Layer_GetByName2(ByRef pMap As IMap, ByRef sLayerName As String) As ESRI.ArcGIS.Carto.ILayer
        Dim iLayerIndex As Integer
        iLayerIndex = Layer_Find(pMap, sLayerName)
        Layer_GetByName2 = pMap.Layer(iLayerIndex)
    End Function

    ''' <summary>
    ''' Compares upper-cased names, so "Streams" matches "STREAMS". Only top-level layers are
    ''' searched, so layers inside groups are never found. The first match wins. When there is no
    ''' match the result is -1. When an error occurs, a message is shown and the Integer default of
    ''' 0 is returned.
    ''' </summary>
    Public Function Layer_Find(ByRef pMap As IMap, ByRef sLayerName As String) As Integer
        Dim lIndex As Short
        On Error GoTo ErrorHandler

        For lIndex = 0 To pMap.LayerCount - 1
            If UCase(pMap.Layer(lIndex).Name) = UCase(sLayerName) Then
                Layer_Find = lIndex
                Exit Function
            End If
        Next
        Layer_Find = -1
        Exit Function
ErrorHandler:
        MsgBox("Find:  " & Err.Description)
    End Function
    ''' <summary>
    ''' Builds a layer for the dataset and adds it to the focus map when bAdd is True, which is the
    ''' default. The order of the type tests matters. Raster datasets turn into a default raster,
    ''' plain rasters are wrapped directly, an existing feature layer passes through unchanged, and
    ''' a feature class gets a new FeatureLayer. Any other input returns Nothing.
    ''' </summary>
    Public Function Layer_Create(ByRef pApp As IApplication, ByRef pGeoDataset As IGeoDataset, ByRef sName As String, Optional ByRef bAdd As Boolean = True, Optional ByRef bNewName As Boolean = True) As ESRI.ArcGIS.Carto.ILayer
        On Error GoTo ErrorHandler
        Dim pDoc As IMxDocument
        Dim pFeatureCLass As IFeatureClass
        Dim pMap As IMap
        Dim pView As IActiveView
        Dim pFLayer As IFeatureLayer
        Dim pDS As IGeoDataset
        Dim pRaster As IRaster
        Dim pRstDS As IRasterDataset
        Dim pRstLayer As IRasterLayer

        pDoc = pApp.Document
        pMap = pDoc.FocusMap
        pView = pDoc.ActiveView

        ' sName is ByRef, so the caller's variable also receives the unique name chosen here.
        If bNewName Then
            sName = Layer_GetUniqueLayerName(sName, pApp)
        End If
        If TypeOf pGeoDataset Is IRasterDataset Then
            pRstDS = pGeoDataset
            pRaster = pRstDS.CreateDefaultRaster()
            pRstLayer = New RasterLayer
            pRstLayer.CreateFromRaster(pRaster)

            pRstLayer.Name = sName
            If bAdd Then pMap.AddLayer(pRstLayer)
            Layer_Create = pRstLayer

        ElseIf TypeOf pGeoDataset Is IFeatureLayer Then
            If bAdd Then pMap.AddLayer(pGeoDataset)
            Layer_Create = pGeoDataset

        ElseIf TypeOf pGeoDataset Is IRaster Then
            pRstLayer = New RasterLayer
            pRaster = pGeoDataset
            pRstLayer.CreateFromRaster(pRaster)

            pRstLayer.Name = sName
            If bAdd Then pMap.AddLayer(pRstLayer)
            Layer_Create = pRstLayer

        ElseIf TypeOf pGeoDataset Is IFeatureClass Then
            pFLayer = New FeatureLayer
            pFLayer.FeatureClass = pGeoDataset
            pFLayer.Name = sName
            If bAdd Then pMap.AddLayer(pFLayer)
            Layer_Create = pFLayer
        End If

        Exit Function
ErrorHandler:
        MsgBox("Failed to create Layer." & Err.Description)
    End Function

    ''' <summary>
    ''' Like Layer_Create, except that it always adds the layer and always refreshes the active
    ''' view. It also handles feature datasets through conv_FeatureDatasetToFeatureClass, and it
    ''' renames feature layers that are passed in. Tables and unrecognised inputs only show a
    ''' message and return Nothing.
    ''' </summary>
    Public Function Layer_Add2(ByRef pApp As IApplication, ByRef pGeoDataset As IGeoDataset, ByRef sName As String, Optional ByRef bNewName As Boolean = True) As ESRI.ArcGIS.Carto.ILayer
        On Error GoTo ErrorHandler
        Dim pDoc As IMxDocument
        Dim pFeatureCLass As IFeatureClass
        Dim pFeatureDataset As IFeatureDataset
        Dim pFeatureLayer As IFeatureLayer
        Dim pMap As IMap
        Dim pDS As IGeoDataset
        Dim pRaster As IRaster
        Dim pRstDS As IRasterDataset
        Dim pRstLayer As IRasterLayer

        pDoc = pApp.Document
        pMap = pDoc.FocusMap
        If bNewName Then
            sName = Layer_GetUniqueLayerName(sName, pApp)
        End If

        If TypeOf pGeoDataset Is IRasterDataset Then
            pRstDS = pGeoDataset
            pRaster = pRstDS.CreateDefaultRaster()

            pRstLayer = New RasterLayer
            pRstLayer.CreateFromRaster(pRaster)
            ' The layer returned by conv_RasterToRasterLayer is the one that is named, added and
            ' returned.
            pRstLayer = conv_RasterToRasterLayer(pRaster)
            pRstLayer.Name = sName
            pMap.AddLayer(pRstLayer)
            Layer_Add2 = pRstLayer
        ElseIf TypeOf pGeoDataset Is IRaster Then
            pRstLayer = New RasterLayer
            pRaster = pGeoDataset
            pRstLayer = conv_RasterToRasterLayer(pRaster)
            ' pGeoDataset is ByRef, so the caller's variable ends up holding the raster.
            pGeoDataset = pRaster
            pRstLayer.Name = sName
            pMap.AddLayer(pRstLayer)
            Layer_Add2 = pRstLayer
        ElseIf TypeOf pGeoDataset Is IFeatureDataset Then
            pFeatureDataset = pGeoDataset
            pFeatureCLass = conv_FeatureDatasetToFeatureClass(pFeatureDataset)
            pFeatureLayer = New FeatureLayer
            pFeatureLayer.FeatureClass = pFeatureCLass
            pFeatureLayer.Name = sName
            pMap.AddLayer(pFeatureLayer)
            Layer_Add2 = pFeatureLayer
        ElseIf TypeOf pGeoDataset Is IFeatureLayer Then
            pFeatureLayer = pGeoDataset
            pFeatureLayer.Name = sName
            pMap.AddLayer(pFeatureLayer)
            Layer_Add2 = pFeatureLayer
        ElseIf TypeOf pGeoDataset Is IFeatureClass Then
            pFeatureLayer = New FeatureLayer
            pFeatureLayer.FeatureClass = pGeoDataset
            pFeatureLayer.Name = sName
            pMap.AddLayer(pFeatureLayer)
            Layer_Add2 = pFeatureLayer
        ElseIf TypeOf pGeoDataset Is ITable Then

            ' Standalone tables are not added to the map.
            MsgBox("Table")
        Else
            MsgBox("No input data")
        End If
        ' The refresh runs on every branch, including those where nothing was added.
        pDoc.ActiveView.Refresh()

        Exit Function
ErrorHandler:
        MsgBox("Failed to add layer." & Err.Description)
    End Function

    ''' <summary>
    ''' The layer must implement IDataLayer2. The requested attribute is read from the layer's
    ''' dataset name or from its workspace name. For eDataType, only raster and feature layers
    ''' produce a string. Other layer types, and unmatched enum values, return Nothing.
    ''' </summary>
    Public Function Layer_GetDataSource(ByRef pL As ILayer, ByRef _
            eDataSource As mCommon.mshLAYER_DATASOURCE) As String
        'Purpose: Returns some data source attributes from a layer
        Dim pDL As IDataLayer2
        Dim pDatasetName As IDatasetName
        Dim pName As IName
        Dim pWorkspaceName As IWorkspaceName

        pDL = pL
        pName = pDL.DataSourceName
        pDatasetName = pName
        pWorkspaceName = pDatasetName.WorkspaceName
        If eDataSource = mCommon.mshLAYER_DATASOURCE.ePathName Then
            Layer_GetDataSource = pWorkspaceName.PathName
            ' Fallback chain for ePathName: the workspace path first, then the full name string if
            ' the path is empty, then the workspace browse name if both are empty.
            If pWorkspaceName.PathName = "" Then
                'this is a bug work around.
                Layer_GetDataSource = pName.NameString
                If pName.NameString = "" Then
                    Layer_GetDataSource = pDatasetName.WorkspaceName.BrowseName
                End If
            End If
        ElseIf eDataSource = mCommon.mshLAYER_DATASOURCE.eBrowseName Then
            Layer_GetDataSource = pWorkspaceName.BrowseName
        ElseIf eDataSource = mCommon.mshLAYER_DATASOURCE.eDataSetName Then
            Layer_GetDataSource = pDatasetName.Name
        ElseIf eDataSource = mCommon.mshLAYER_DATASOURCE.eDataType Then
            If TypeOf pL Is IRasterLayer Then
                Layer_GetDataSource = "RasterLayer"
            ElseIf TypeOf pL Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                Layer_GetDataSource = "FeatureLayer"
            End If
        End If
        pDL = Nothing
        pName = Nothing
        pDatasetName = Nothing
        pDL = Nothing
        pWorkspaceName = Nothing
    End Function

    ''' <summary>
    ''' Returns the first top-level raster layer whose dataset name matches, ignoring case, or
    ''' Nothing if none does. Errors are raised again with the routine name added in front of the
    ''' description.
    ''' </summary>
    Public Function Layer_FindRasterLayerByDS(ByRef DatasetName As String, _
            ByRef pApp As IApplication) As IRasterLayer
        Dim pMxDoc As IMxDocument, pMap As IMap
        Dim lLayerIndex As Short
        Dim pRL As IRasterLayer, pDS As IDataset
        On Error GoTo ErrorHandler

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        With pMap
            For lLayerIndex = 0 To .LayerCount - 1
                If TypeOf .Layer(lLayerIndex) Is IRasterLayer Then
                    pRL = .Layer(lLayerIndex)
                    pDS = pRL
                    If UCase(pDS.Name) = UCase(DatasetName) Then
                        Layer_FindRasterLayerByDS = pRL
                        Exit For
                    End If
                End If
            Next lLayerIndex
        End With
        pMxDoc = Nothing
        pMap = Nothing
        pRL = Nothing
        pDS = Nothing
        Exit Function
ErrorHandler:
        Err.Raise(Err.Number, Err.Source, "Error in routine: FindRasterLayerByDS" & vbCrLf & Err.Description)
    End Function

    ''' <summary>
    ''' Feature layers are matched through their feature class and raster layers through their own
    ''' dataset. The workspace path is compared without case and may have one extra trailing
    ''' backslash, so "C:\data" matches both "C:\data" and "C:\data\". The dataset name is then
    ''' compared. Only top-level layers are searched, and the first match is returned.
    ''' </summary>
    Public Function Layer_FindLayerByDataset(ByRef pApp As IApplication, ByRef WorkspaceName As String, ByRef _
            DatasetName As String) As ILayer
        Dim pMxDoc As IMxDocument, pMap As IMap
        Dim lLayerIndex As Short
        Dim pFL As IFeatureLayer, pDS As IDataset
        Dim pRL As IRasterLayer
        Dim pL As ILayer
        On Error GoTo ErrorHandler

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        With pMap
            For lLayerIndex = 0 To .LayerCount - 1
                'Make sure it is a feature layer
                If TypeOf .Layer(lLayerIndex) Is IFeatureLayer Then
                    pFL = .Layer(lLayerIndex)
                    pDS = pFL.FeatureClass
                    pL = pFL
                ElseIf TypeOf .Layer(lLayerIndex) Is IRasterLayer Then
                    pRL = .Layer(lLayerIndex)
                    pDS = pRL
                    pL = pRL
                Else
                    pDS = Nothing
                End If
                ' Layers with no dataset, such as those of other types or those without a feature
                ' class, fall into this empty branch and are skipped.
                If pDS Is Nothing Then
                ElseIf UCase(pDS.Workspace.PathName) = UCase(WorkspaceName) Or UCase(pDS.Workspace.PathName) = UCase(WorkspaceName) & "\" Then
                    If UCase(pDS.Name) = UCase(DatasetName) Then
                        Layer_FindLayerByDataset = pL
                        Exit For
                    End If
                ElseIf pDS.Workspace.PathName = "" Then
                End If
            Next lLayerIndex
        End With
        Exit Function
ErrorHandler:
        Err.Raise(Err.Number, Err.Source, "Error in routine: FindFeatureLayerByDS" & vbCrLf & Err.Description)
    End Function

    ''' <summary>
    ''' Returns False when the layer is Nothing or no layer with its name is in the focus map. The
    ''' given layer object is deleted, and the result is True only if no layer with that name
    ''' remains afterwards. If a second layer shares the name, the result stays False even though
    ''' the deletion happened.
    ''' </summary>
    Public Function Layer_delete(ByRef pApp As IApplication, ByRef pLayer As ILayer) As Boolean
        Dim lIndex As Integer
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        If pLayer Is Nothing Then
            Layer_delete = False
            Exit Function
        End If

        lIndex = Layer_Find(pMap, pLayer.Name)
        If lIndex = -1 Then
            Layer_delete = False
            Exit Function
        End If

        pMap.DeleteLayer(pLayer)
        lIndex = Layer_Find(pMap, pLayer.Name)
        If lIndex = -1 Then
            Layer_delete = True
        End If

        pMxDoc = Nothing
        pMap = Nothing
    End Function
    ''' <summary>
    ''' Deletes only the first top-level layer whose name matches, ignoring case, and reports
    ''' whether a match was found.
    ''' </summary>
    Public Function Layer_delete1(ByRef pApp As IApplication, ByRef sName As String) As Boolean
        Dim lIndex As Integer
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        lIndex = Layer_Find(pMap, sName)

        If lIndex = -1 Then
            Layer_delete1 = False
        Else
            pMap.DeleteLayer(pMap.Layer(lIndex))
            Layer_delete1 = True
            pMxDoc = Nothing
            pMap = Nothing
        End If
    End Function
    ''' <summary>
    ''' Collects the top-level feature layers whose feature class geometry matches the requested
    ''' shape type after conversion by Layer_ShapeToGeometryType. The array may be empty. The result
    ''' is Nothing when the map is Nothing or an error occurs.
    ''' </summary>
    Public Function Layer_FindFeatureLayers(ByRef Map As IMap, ByRef eSel As ESRI.ArcGIS.Geometry.esriShapeType) As IArray
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim pFeatureLayer As IFeatureLayer
        Dim FeatureLayers As IArray = New ESRI.ArcGIS.esriSystem.Array
        Dim pFeatureClass As IFeatureClass
        If Map Is Nothing Then
            MsgBox("map is nothing")
            Exit Function
        End If

        With Map
            For i = 0 To .LayerCount - 1
                If TypeOf .Layer(i) Is IFeatureLayer Then
                    pFeatureLayer = CType(.Layer(i), IFeatureLayer)
                    pFeatureClass = pFeatureLayer.FeatureClass
                    If pFeatureClass.ShapeType = Layer_ShapeToGeometryType(eSel) Then
                        FeatureLayers.Add(CType(pFeatureLayer, Object))
                    End If
                End If
            Next i
            Layer_FindFeatureLayers = FeatureLayers
        End With
        Exit Function

ErrorHandler:
        MsgBox("Unable to process command - FindFeatureLayers.")
    End Function

    ''' <summary>
    ''' Walks from the last index down because DeleteLayer shifts the layers that follow. With three
    ''' layers, deleting index 2 and then index 1 leaves every lower index valid, while a forward
    ''' loop would skip the layer that slides into a deleted slot.
    ''' </summary>
    Public Sub Layer_DeleteFeatureLayers(ByRef pMap As IMap, ByRef eSel As ESRI.ArcGIS.Geometry.esriShapeType)
        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        If pMap Is Nothing Then
            MsgBox("map is nothing")
            Exit Sub
        End If

        With pMap
            For i = .LayerCount - 1 To 0 Step -1
                If TypeOf .Layer(i) Is IFeatureLayer Then
                    pFeatureLayer = CType(.Layer(i), IFeatureLayer)
                    pFeatureClass = pFeatureLayer.FeatureClass
                    If pFeatureClass.ShapeType = Layer_ShapeToGeometryType(eSel) Then
                        pMap.DeleteLayer(pFeatureLayer)
                    End If
                End If
            Next i
        End With
        Exit Sub

ErrorHandler:
        MsgBox("Unable to process command - DeleteFeatureLayers.")
    End Sub

    ''' <summary>
    ''' Only polygon and multipoint are mapped explicitly between the two enums. Any other shape
    ''' type is converted by its numeric value.
    ''' </summary>
    Private Function Layer_ShapeToGeometryType(ByVal eSel As ESRI.ArcGIS.Geometry.esriShapeType) As esriGeometryType
        Select Case eSel
            Case ESRI.ArcGIS.Geometry.esriShapeType.esriShapePolygon : Return esriGeometryType.esriGeometryPolygon
            Case ESRI.ArcGIS.Geometry.esriShapeType.esriShapeMultipoint : Return esriGeometryType.esriGeometryMultipoint
            Case Else : Return CType(eSel, esriGeometryType)
        End Select
    End Function


    ''' <summary>
    ''' The feature layers are gathered first and deleted afterwards, so the removals cannot disturb
    ''' the index walk over the map. Only top-level feature layers are affected.
    ''' </summary>
    Public Sub Layer_DeleteAllFeatureLayers(ByRef pMap As IMap)
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim pFeatureLayer As IFeatureLayer
        Dim FeatureLayers As IArray
        FeatureLayers = New ESRI.ArcGIS.esriSystem.Array
        If pMap Is Nothing Then
            MsgBox("map is nothing")
            Exit Sub
        End If
        i = 0
        With pMap
            For i = 0 To .LayerCount - 1
                If TypeOf .Layer(i) Is IFeatureLayer Then
                    FeatureLayers.Add(CType(.Layer(i), Object))

                End If
            Next i
        End With
        For i = 0 To FeatureLayers.Count - 1
            pFeatureLayer = FeatureLayers.Element(i)
            pMap.DeleteLayer(pFeatureLayer)
        Next i
        Exit Sub
ErrorHandler:
        MsgBox("Unable to process command - DeleteAllFeatureLayers.")
    End Sub


    ''' <summary>
    ''' Includes layers that implement both IFeatureLayer and IFeatureSelection. eALL takes all of
    ''' them, while the line, point and polygon options filter by the feature class geometry type.
    ''' If Map is Nothing, the message is shown and the With block is then entered. The first access
    ''' to Map lands in the error handler, and the result is Nothing.
    ''' </summary>
    Public Function Layer_FindAllFeatureLayers(ByRef Map As IMap, Optional ByRef eShapeType As mCommon.mshDATATYPE_OPENLAYER = mCommon.mshDATATYPE_OPENLAYER.eALL_mshDATATYPE_OPENLAYER) As IArray
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim pFeatureLayer As IFeatureLayer
        Dim FeatureLayers As IArray = New ESRI.ArcGIS.esriSystem.Array
        Dim pFeatureClass As IFeatureClass
        If Map Is Nothing Then
            MsgBox("map is nothing")
        End If

        With Map
            For i = 0 To .LayerCount - 1
                ' VB's And evaluates both type tests on every layer and does not stop after the
                ' first one fails.
                If TypeOf .Layer(i) Is IFeatureLayer And TypeOf .Layer(i) Is IFeatureSelection Then
                    pFeatureLayer = CType(.Layer(i), IFeatureLayer)
                    pFeatureClass = pFeatureLayer.FeatureClass
                    If eShapeType = mCommon.mshDATATYPE_OPENLAYER.eALL_mshDATATYPE_OPENLAYER Then
                        FeatureLayers.Add(CType(pFeatureLayer, Object))
                    ElseIf eShapeType = mCommon.mshDATATYPE_OPENLAYER.eLINE_mshDATATYPE_OPENLAYER And pFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        FeatureLayers.Add(CType(pFeatureLayer, Object))
                    ElseIf eShapeType = mCommon.mshDATATYPE_OPENLAYER.ePOINT_mshDATATYPE_OPENLAYER And pFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                        FeatureLayers.Add(CType(pFeatureLayer, Object))
                    ElseIf eShapeType = mCommon.mshDATATYPE_OPENLAYER.ePOLY_mshDATATYPE_OPENLAYER And pFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        FeatureLayers.Add(CType(pFeatureLayer, Object))
                    End If

                End If
            Next i
            Layer_FindAllFeatureLayers = FeatureLayers
        End With
        Exit Function

ErrorHandler:
        MsgBox("Unable to process command - FindAllLayers.")
    End Function

End Module
End Namespace
