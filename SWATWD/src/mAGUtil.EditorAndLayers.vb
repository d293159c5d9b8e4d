' Helpers for an ArcMap session that check and end edit sessions, change the edit sketch, and
' find, build, describe and remove map layers. The edit checks recurse through group layers to
' each feature layer's workspace. Editor_StopEditing first asks Editor_CheckWorkspaceEdit whether
' anything has edits, then calls Editor_CheckStopEdits on each top-level layer. Layer creation
' funnels datasets, rasters and feature classes into new layers on the focus map. The data-source
' functions build path and name strings and share GetWorkspaceProp as a fallback when a workspace
' name has no path. The module-level gxerl value records how far lyr_create and ds_rowCount got,
' for the shared error handler.
#Region " Imports "
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SpatialAnalyst
#End Region

Partial Module mAGUtil

#Region " Editing Information Extraction "
    ''' <summary>
    ''' Returns True if any feature layer reached from pLayer has a workspace matching the check,
    ''' which must be exactly "IsBeingEdited", "hasEdits", "hasUndos" or "hasRedos"
    ''' (case-sensitive). Any other string, a layer without a feature class, or a non-feature,
    ''' non-group layer yields False.
    ''' </summary>
    Public Function Editor_CheckWorkspaceEdit(ByRef pLayer As ILayer, ByRef check As String) As Boolean
        Dim k As Integer

        ' Group layers recurse into each child and stop at the first child that matches, so nested
        ' groups are searched depth-first.
        If TypeOf pLayer Is IGroupLayer Then
            Dim pGroupLayer As ICompositeLayer
            pGroupLayer = pLayer
            For k = 0 To pGroupLayer.Count - 1
                If Editor_CheckWorkspaceEdit(pGroupLayer.Layer(k), check) Then
                    Editor_CheckWorkspaceEdit = True
                    Exit For
                End If
            Next

        ElseIf TypeOf pLayer Is IGeoFeatureLayer Then
            Dim pFeatureLayer As IFeatureLayer
            Dim pDataset As IDataset
            Dim pWorkspace_Edit As IWorkspaceEdit
            Dim bFlag As Boolean

            pFeatureLayer = pLayer
            If pFeatureLayer.FeatureClass Is Nothing Then Exit Function

            pDataset = pFeatureLayer.FeatureClass
            If Not pDataset Is Nothing Then
                ' Only feature classes and feature datasets have their workspace cast to
                ' IWorkspaceEdit; other dataset types fall through and return False.
                If pDataset.Type = esriDatasetType.esriDTFeatureClass Or pDataset.Type = esriDatasetType.esriDTFeatureDataset Then
                    pWorkspace_Edit = pDataset.Workspace
                    Select Case check
                        Case "IsBeingEdited"
                            If pWorkspace_Edit.IsBeingEdited Then Editor_CheckWorkspaceEdit = True
                        Case "hasEdits"
                            ' HasEdits, HasUndos and HasRedos report through the ByRef flag rather
                            ' than a return value, so bFlag is read after each call.
                            pWorkspace_Edit.HasEdits(bFlag)
                            If bFlag Then Editor_CheckWorkspaceEdit = True
                        Case "hasUndos"
                            pWorkspace_Edit.HasUndos(bFlag)
                            If bFlag Then Editor_CheckWorkspaceEdit = True
                        Case "hasRedos"
                            pWorkspace_Edit.HasRedos(bFlag)
                            If bFlag Then Editor_CheckWorkspaceEdit = True
                    End Select
                End If
            End If
        End If
    End Function

#End Region

#Region " Editing information setting "


    ''' <summary>
    ''' Stops editing, with or without saving, on the workspace of every feature layer reached from
    ''' pLayer, recursing into group layers. A workspace that is not being edited is left alone.
    ''' </summary>
    Public Function Editor_CheckStopEdits(ByRef pLayer As ILayer, ByRef saveEdits As Boolean) As Boolean
        Dim k As Integer
        If TypeOf pLayer Is IGroupLayer Then
            Dim pGroupLayer As ICompositeLayer
            pGroupLayer = pLayer
            For k = 0 To pGroupLayer.Count - 1
                ' Unlike the check above, the loop does not exit early, so every child layer is
                ' visited.
                If Editor_CheckStopEdits(pGroupLayer.Layer(k), saveEdits) Then
                    Editor_CheckStopEdits = True
                End If
            Next

        ElseIf TypeOf pLayer Is IGeoFeatureLayer Then
            Dim pFeatureLayer As IFeatureLayer
            Dim pDataset As IDataset
            Dim pWorkspace_Edit As IWorkspaceEdit

            pFeatureLayer = pLayer
            If pFeatureLayer.FeatureClass Is Nothing Then Exit Function

            pDataset = pFeatureLayer.FeatureClass
            If Not pDataset Is Nothing Then
                If pDataset.Type = esriDatasetType.esriDTFeatureClass Or pDataset.Type = esriDatasetType.esriDTFeatureDataset Then
                    pWorkspace_Edit = pDataset.Workspace
                    ' Several layers can share one workspace; the IsBeingEdited test means only
                    ' the first visit calls StopEditing, and later visits skip it.
                    If pWorkspace_Edit.IsBeingEdited Then pWorkspace_Edit.StopEditing(saveEdits)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Ends editing across the whole focus map and returns True on success. Any runtime error jumps
    ''' to Errhandler, which returns False without a message. A Cancel answer, or a null map, also
    ''' returns False.
    ''' </summary>
    Public Function Editor_StopEditing(ByRef pMap As IMap, ByRef saveEdits As Boolean, ByRef warnUser As Boolean) As Boolean
        'save all edits on a map and stop editing
        On Error GoTo Errhandler

        If pMap Is Nothing Then Exit Function

        Dim k As Short
        Dim pActiveView As IActiveView
        Dim intButtonClicked As Integer
        Dim pLayer As ILayer
        Dim bEdits As String, flag As Boolean

        ' With warnUser, the user is prompted only if some top-level layer, or a layer nested in a
        ' group, reports unsaved edits. Without edits, the code acts as if No were chosen.
        If warnUser Then 'ask the user if the want to save their edits
            For k = 0 To pMap.LayerCount - 1
                pLayer = pMap.Layer(k)
                bEdits = "hasEdits"
                If Editor_CheckWorkspaceEdit(pLayer, bEdits) Then
                    flag = True
                    Exit For
                End If
            Next
            If Not flag Then
                ' The codes follow the MsgBox result values: 6 is Yes (save), 7 is No (discard), 2
                ' is Cancel.
                intButtonClicked = 7
            Else
                ' OkCancel (1) plus AbortRetryIgnore (2) adds up to style 3, the Yes/No/Cancel
                ' button set, so the answer is 6, 7 or 2.
                intButtonClicked = MsgBox("Do you want to save your edits?", MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, "Question Dialog")
            End If
            If intButtonClicked = 2 Then
                Exit Function
            End If
        Else  'determine whether to save based on the passed flag
            ' Without a prompt, saveEdits is mapped to the same codes, so the loop below needs
            ' only one comparison.
            If saveEdits Then
                intButtonClicked = 6
            Else
                intButtonClicked = 7
            End If
        End If

        'loop through the layers and stop editing
        If pMap.LayerCount < 1 Then Exit Function
        For k = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(k)
            ' The expression intButtonClicked = 6 is True only for Yes or saveEdits, and is passed
            ' as the save flag to every layer.
            Editor_CheckStopEdits(pLayer, intButtonClicked = 6)
        Next
        ' The selection is cleared and the view refreshed so the map redraws in its post-edit
        ' state.
        pMap.ClearSelection()

        pActiveView = pMap
        pActiveView.Refresh()

        Editor_StopEditing = True
        Exit Function

Errhandler:
    End Function

    ''' <summary>
    ''' Copies the sketch's last point shifted by (+50, +50) map units, adds it and finishes the
    ''' sketch. For example, a last point at (100, 200) adds a vertex at (150, 250). An empty
    ''' sketch, with no last point, does nothing.
    ''' </summary>
    Public Sub Editor_AddPoint(ByRef pEditor As IEditor)

        Dim pEditSketch As IEditSketch = pEditor
        Dim pPoint As IPoint = pEditSketch.LastPoint
        If pPoint Is Nothing Then Exit Sub

        'Move point 50 map units in the x and y direction
        pPoint.PutCoords(pPoint.X + 50, pPoint.Y + 50)
        ' The True argument asks the sketch to refresh as the point is added, so the new vertex is
        ' drawn before FinishSketch.
        pEditSketch.AddPoint(pPoint, True)
        pEditSketch.FinishSketch()

    End Sub

    ''' <summary>
    ''' Removes the sketch vertex at the index held in pEditSketch.Vertex. The removal is wrapped in
    ''' a named sketch operation so it shows in the editor's undo history as "Delete Vertex".
    ''' </summary>
    Public Sub Editor_DeleteEditSketchVertex(ByRef pEditor As IEditor)
        Dim pEditSketch As IEditSketch = pEditor
        Dim vertInd As Integer = pEditSketch.Vertex
        ' An index of -1 exits before any operation starts, so no empty undo entry is created.
        If vertInd = -1 Then Exit Sub
        Dim pSketchOp As ISketchOperation = New SketchOperation()
        pSketchOp.MenuString = "Delete Vertex"
        ' Start must come before the geometry change, and Finish after it, so the change is
        ' recorded between them.
        pSketchOp.Start(pEditor)
        Dim pGeom As IPointCollection = pEditSketch.Geometry
        pGeom.RemovePoints(vertInd, 1)
        pEditSketch.RefreshSketch()
        ' The envelope of the changed geometry is passed as the area to redraw.
        pSketchOp.Finish(pEditSketch.Geometry.Envelope)

    End Sub
#End Region

#Region "LAYERS"

    ''' <summary>
    ''' Builds a WGS 1984 geographic coordinate system from the spatial reference factory and
    ''' returns it.
    ''' </summary>
    Public Function Prj_getGeoGCP() As IGeographicCoordinateSystem
        Dim pSpatialReferenceFactory As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment()
        Dim pGeographicCoordinateSystem As IGeographicCoordinateSystem = _
             pSpatialReferenceFactory.CreateGeographicCoordinateSystem( _
             CInt(esriSRGeoCSType.esriSRGeoCS_WGS1984))
        Prj_getGeoGCP = pGeographicCoordinateSystem
        pSpatialReferenceFactory = Nothing
        pGeographicCoordinateSystem = Nothing
    End Function

    ''' <summary>
    ''' Returns the focus-map layer whose name matches LayerName, ignoring case, or Nothing if pApp
    ''' is null or there is no match.
    ''' </summary>
    Public Function lyr_getByLayerName(ByRef LayerName As String, ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As ESRI.ArcGIS.Carto.ILayer
        Dim pMxDoc As IMxDocument
        Dim pBasicMap As IBasicMap
        Dim pMap As IMap
        Dim lyrIndex As Integer

        If pApp Is Nothing Then Exit Function

        pMxDoc = pApp.Document
        pBasicMap = pMxDoc.FocusMap
        pMap = pBasicMap

        lyrIndex = lyr_findIndexByLayerName(pMap, LayerName)
        pBasicMap = pMap
        ' An index of -1 from the search jumps straight to the cleanup, leaving the result as
        ' Nothing.
        If lyrIndex = -1 Then GoTo ExitHere

        lyr_getByLayerName = pBasicMap.Layer(lyrIndex)

ExitHere:
        pMxDoc = Nothing
        pBasicMap = Nothing
    End Function

    ''' <summary>
    ''' Returns the index of the first top-level layer whose name equals sLayerName, ignoring case,
    ''' or -1 if none does. Layers inside group layers are not searched.
    ''' </summary>
    Public Function lyr_findIndexByLayerName(ByRef pMap As IMap, ByRef sLayerName As String) As Integer
        'find the layer index in the map's table of contents using the layername

        On Error GoTo ErrHandler

        Dim k As Short
        For k = 0 To pMap.LayerCount - 1
            ' UCase on both sides makes "Dem" and "DEM" match.
            If UCase(pMap.Layer(k).Name) = UCase(sLayerName) Then
                Return k
            End If
        Next

        Return -1

ErrHandler:
        MsgBox("Find:  " & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
        Exit Function

    End Function

    ''' <summary>
    ''' Wraps pGeoDataset in a layer named sName and, when bAdd is True, adds it to the focus map.
    ''' The branches are tested in order: raster dataset, feature layer, raster, feature class. Any
    ''' other type returns Nothing.
    ''' </summary>
    Public Function lyr_create(ByRef pApp As IApplication, ByRef pGeoDataset As IGeoDataset, ByRef sName As String, _
                        Optional ByRef bAdd As Boolean = True, Optional ByRef bNewName As Boolean = True) As ILayer
        'create a layer from a geodataset and add to the focus map

        On Error GoTo ErrHandler

        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document

        Dim pMap As IMap
        pMap = pMxDoc.FocusMap
        Dim pActiveView As IActiveView = pMxDoc.ActiveView


        ' Because sName is ByRef, the caller's variable also receives the unique name produced
        ' here.
        If bNewName Then
            sName = lyr_GetUniqueLayerName(sName, pApp)
        End If

        If TypeOf pGeoDataset Is IRasterDataset Then
            Dim pRasterDataset As IRasterDataset
            pRasterDataset = pGeoDataset
            Dim pRasterLayer As IRasterLayer
            pRasterLayer = New RasterLayer
            pRasterLayer.CreateFromDataset(pRasterDataset)
            pRasterLayer.Name = sName
            If bAdd Then
                pMap.AddLayer(pRasterLayer)
            End If
            lyr_create = pRasterLayer

        ElseIf TypeOf pGeoDataset Is IFeatureLayer Then
            Dim pFeatureLayer As IFeatureLayer
            pFeatureLayer = pGeoDataset
            Dim pFeatureClass As IFeatureClass

            pFeatureLayer.Name = sName

            If bAdd Then
                pMap.AddLayer(pFeatureLayer)
            End If
            lyr_create = pFeatureLayer

        ElseIf TypeOf pGeoDataset Is IRaster Then
            'create from iraster
            Dim pRasterLayer As IRasterLayer
            Dim pRaster As IRaster
            pRasterLayer = New RasterLayer
            pRaster = pGeoDataset
            pRasterLayer.CreateFromRaster(pRaster)

            pRasterLayer.Name = sName
            If bAdd Then
                pMap.AddLayer(pRasterLayer)
            End If
            lyr_create = pRasterLayer

        ElseIf TypeOf pGeoDataset Is IFeatureClass Then
            Dim pFeatureLayer As IFeatureLayer
            pFeatureLayer = New FeatureLayer
            Dim pFeatureClass As IFeatureClass
            pFeatureClass = pGeoDataset
            pFeatureLayer.FeatureClass = pFeatureClass
            ' gxerl is set to 1 and then 2 around the rename, so the error handler receives which
            ' step was reached.
            gxerl = 1
            pFeatureLayer.Name = sName
            gxerl = 2
            If bAdd Then
                pMap.AddLayer(pFeatureLayer)
            End If
            lyr_create = pFeatureLayer
        End If

        Exit Function

' All failures are passed to the shared ErrHandler with the module name, the procedure name and
' the gxerl step, and the function returns Nothing.
ErrHandler:
        Dim Source = "mAGUtil"
        Dim Procedure = "lyr_create"
        ErrHandler(Err.Number, Err.Description, Source, Procedure, gxerl)
        Exit Function
    End Function

    ''' <summary>
    ''' Like lyr_create, but the layer is always added to the focus map, and feature datasets are
    ''' also accepted. Tables, and any other unsupported input, only show a message and return
    ''' Nothing.
    ''' </summary>
    Public Function lyr_Add2(ByRef pApp As IApplication, ByRef pGeoDataset As IGeoDataset, ByRef sName As String, _
                    Optional ByRef bNewName As Boolean = True) As ILayer
        'create a layer from a geodataset and add to the focus map
        On Error GoTo ErrorHandler

        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document

        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        If bNewName Then
            sName = lyr_GetUniqueLayerName(sName, pApp)
        End If
        Dim pFeatureClass As IFeatureClass

        If TypeOf pGeoDataset Is IRasterDataset Then
            Dim pRasterDataset As IRasterDataset
            pRasterDataset = pGeoDataset
            '## 081805 Had a problem creating the raster layer from default dataset  - had to create raster layer then create from dataset
            Dim pRasterLayer As IRasterLayer
            Dim pRaster As IRaster
            ' A raster dataset is first turned into its default raster. The layer that is named
            ' and added is the one returned by cvs_r2rl for that raster.
            pRaster = pRasterDataset.CreateDefaultRaster
            pRasterLayer = New RasterLayer
            pRasterLayer.CreateFromRaster(pRaster)
            pRasterLayer = cvs_r2rl(pRaster)
            pRasterLayer.Name = sName
            pMap.AddLayer(pRasterLayer)
            lyr_Add2 = pRasterLayer
        ElseIf TypeOf pGeoDataset Is IRaster Then
            Dim pRasterLayer As IRasterLayer
            pRasterLayer = New RasterLayer
            Dim pRaster As IRaster = pGeoDataset
            Dim pRasLayer As IRasterLayer = cvs_r2rl(pRaster)
            pGeoDataset = pRaster
            pRasterLayer = pRasLayer
            pRasterLayer.Name = sName
            pMap.AddLayer(pRasterLayer)
            lyr_Add2 = pRasterLayer
        ElseIf TypeOf pGeoDataset Is IFeatureDataset Then
            Dim pFeatureDataset As IFeatureDataset
            pFeatureDataset = pGeoDataset
            ' cvs_fds2fc picks the feature class used from the feature dataset. That class becomes
            ' the data of a new feature layer.
            pFeatureClass = cvs_fds2fc(pFeatureDataset)
            Dim pFeatureLayer As IFeatureLayer
            pFeatureLayer = New FeatureLayer
            pFeatureLayer.FeatureClass = pFeatureClass
            pFeatureLayer.Name = sName
            pMap.AddLayer(pFeatureLayer)
            lyr_Add2 = pFeatureLayer
        ElseIf TypeOf pGeoDataset Is IFeatureLayer Then
            Dim pFeatureLayer As IFeatureLayer
            pFeatureLayer = pGeoDataset
            pFeatureLayer.Name = sName
            pMap.AddLayer(pFeatureLayer)
            lyr_Add2 = pFeatureLayer
        ElseIf TypeOf pGeoDataset Is IFeatureClass Then
            Dim pFeatureLayer As IFeatureLayer
            pFeatureLayer = New FeatureLayer
            pFeatureLayer.FeatureClass = pGeoDataset
            pFeatureLayer.Name = sName
            pMap.AddLayer(pFeatureLayer)
            lyr_Add2 = pFeatureLayer
        ElseIf TypeOf pGeoDataset Is ITable Then
            MsgBox("Table")
        Else : MsgBox("No input data") 'Error
        End If
        Exit Function

' Any error shows the error text in a message and returns Nothing.
ErrorHandler:
        MsgBox("Failed to add layer." & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
        Exit Function
    End Function

    ''' <summary>
    ''' Returns one part of a layer's data source, selected by eDTNameType: browse name, workspace
    ''' path, workspace type, full path or dataset name. The layer must support IDataLayer, and,
    ''' when the workspace path is empty, IDataset.
    ''' </summary>
    Public Function lyr_dataSource(ByRef pL As ILayer, ByRef eDTNameType As mxeDTNameType) As String

        Dim pDataLayer As IDataLayer
        pDataLayer = pL

        Dim pDatasetName As IDatasetName
        pDatasetName = pDataLayer.DataSourceName

        Dim pWorkspaceName As IWorkspaceName
        pWorkspaceName = pDatasetName.WorkspaceName

        Dim pDataset As IDataset
        Dim lProps As Object

        Dim sFullName As String
        Dim sName As String
        Dim sPath As String
        Dim sBrowseName As String
        Dim sDataType As String

        Dim pFeatureClassName As IFeatureClassName
        Dim pFeatureDatasetName As IFeatureDatasetName
        Dim sFeatureDataset As String

        If TypeOf pDatasetName Is IFeatureClassName Then
            pFeatureClassName = pDatasetName
            If Not pFeatureClassName.FeatureDatasetName Is Nothing Then
                sFeatureDataset = pFeatureClassName.FeatureDatasetName.Name
            End If

        End If

        sName = pDatasetName.Name

        sBrowseName = pWorkspaceName.BrowseName
        ' DataType here is the workspace type's numeric value as text, unlike DS_DataSource, which
        ' returns "RasterLayer" or "FeatureLayer".
        sDataType = CStr(pWorkspaceName.Type)

        'in most cases pWorkspace name doesn't have a path filled in
        If pWorkspaceName.PathName = "" Then
            pDataset = pL
            lProps = GetWorkspaceProp(pDataset.Workspace)
            pWorkspaceName.PathName = lProps(0)
        End If

        sPath = pWorkspaceName.PathName

        ' Exactly one separator is placed between path and name: "C:\work" with "dem" and
        ' "C:\work\" with "dem" both give "C:\work\dem".
        If Right(sPath, 1) = "\" Then
            sFullName = sPath & sName
        Else
            sFullName = sPath & "\" & sName
        End If

        Select Case eDTNameType
            Case Is = mxeDTNameType.mxeDTNameTypeBrowseName : lyr_dataSource = sBrowseName
            Case Is = mxeDTNameType.mxeDTNameTypePathName : lyr_dataSource = sPath
            Case Is = mxeDTNameType.mxeDTNameTypeDataType : lyr_dataSource = sDataType
            Case Is = mxeDTNameType.mxeDTNameTypeFullName : lyr_dataSource = sFullName
            Case Is = mxeDTNameType.mxeDTNameTypeName : lyr_dataSource = sName
        End Select

    End Function

    ''' <summary>
    ''' Returns the values array of the workspace's connection property set, in the order the
    ''' property set gives them. Callers here treat element 0 as the path name.
    ''' </summary>
    Public Function GetWorkspaceProp(ByRef pWorkspace As IWorkspace)
        'returns an array of workspace pathname or connection string information'
        'based on the workspace type
        Dim lAllProperties, lAllValues
        pWorkspace.ConnectionProperties.GetAllProperties(lAllProperties, lAllValues)

        GetWorkspaceProp = lAllValues

    End Function

    ''' <summary>
    ''' Returns the first top-level raster layer whose dataset name equals DatasetName, ignoring
    ''' case, or Nothing. Layers in group layers are not searched.
    ''' </summary>
    Public Function lyr_FindRasterLayerByDS(ByRef DatasetName As String, ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As IRasterLayer
        On Error GoTo ErrHandler

        Dim pRasterLayer As IRasterLayer
        Dim pDataset As IDataset

        Dim k As Short

        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document

        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        With pMap
            For k = 0 To .LayerCount - 1
                If TypeOf .Layer(k) Is IRasterLayer Then
                    pRasterLayer = .Layer(k)

                    pDataset = pRasterLayer

                    If UCase(pDataset.Name) = UCase(DatasetName) Then
                        lyr_FindRasterLayerByDS = pRasterLayer
                        Exit For
                    End If
                End If
            Next
        End With

        pMxDoc = Nothing
        pMap = Nothing
        pRasterLayer = Nothing
        pDataset = Nothing

        Exit Function

' Errors are raised again to the caller with the routine name added in front of the original
' description, keeping the original error number.
ErrHandler:
        Err.Raise(Err.Number, Err.Source, "Error in routine: FindRasterLayerByDS" & vbCrLf & Err.Description)
        Exit Function

    End Function
    ''' <summary>
    ''' Counts all rows of a feature class or feature layer through ITable.RowCount with no filter.
    ''' Raster layers and any other type return 0.
    ''' </summary>
    Public Function ds_rowCount(ByRef pDS As IDataset) As Integer
        'return number of rows in the dataset
        On Error GoTo ErrHandler
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureLayer As IFeatureLayer
        Dim pTable As ITable

        If TypeOf pDS Is IFeatureClass Then
            pFeatureClass = pDS
            pTable = pFeatureClass
            gxerl = 1
            ds_rowCount = pTable.RowCount(Nothing)
        ElseIf TypeOf pDS Is IFeatureLayer Then
            pFeatureLayer = pDS
            pTable = pFeatureLayer
            ds_rowCount = pTable.RowCount(Nothing)
        ElseIf TypeOf pDS Is IRasterLayer Then
        End If
        Exit Function

ErrHandler:
        Dim Source = "mAGUTil"
        Dim Procedure = "ds_rowCount"
        ErrHandler(Err.Number, Err.Description, Source, Procedure, gxerl)
        Exit Function
    End Function

    ''' <summary>
    ''' Same selection of data-source parts as lyr_dataSource, but driven by the dataset's FullName.
    ''' Any dataset that is also a layer is handed to lyr_dataSource, so both give the same result
    ''' for layers.
    ''' </summary>
    Public Function DS_DataSource(ByRef pDS As IDataset, ByRef eDataSource As mxeDTNameType) As String


        Dim pDatasetName As IDatasetName
        Dim pWorkspaceName As IWorkspaceName
        Dim lProps As Object

        If TypeOf pDS Is ILayer Then
            DS_DataSource = lyr_dataSource(pDS, eDataSource)
            Exit Function
        End If


        pDatasetName = pDS.FullName
        pWorkspaceName = pDatasetName.WorkspaceName

        ' Same fallback as in lyr_dataSource: element 0 of the connection property values fills an
        ' empty path.
        If pWorkspaceName.PathName = "" Then
            lProps = GetWorkspaceProp(pDS.Workspace)
            pWorkspaceName.PathName = lProps(0) 'The path Name is item zero
        End If

        Select Case eDataSource
            Case Is = mxeDTNameType.mxeDTNameTypePathName
                DS_DataSource = pWorkspaceName.PathName
                ' If the fallback still leaves the path empty, the user is warned and an empty
                ' string is returned.
                If pWorkspaceName.PathName = "" Then
                    MsgBox("could not find the pathname", MsgBoxStyle.Exclamation, "ArcSWAT")
                End If
            Case Is = mxeDTNameType.mxeDTNameTypeBrowseName : DS_DataSource = pWorkspaceName.BrowseName
            Case Is = mxeDTNameType.mxeDTNameTypeFullName
                If Right(pWorkspaceName.PathName, 1) = "\" Then
                    DS_DataSource = pWorkspaceName.PathName & pDatasetName.Name
                Else : DS_DataSource = pWorkspaceName.PathName & "\" & pDatasetName.Name
                End If
            Case Is = mxeDTNameType.mxeDTNameTypeName : DS_DataSource = pDatasetName.Name
            ' Only raster datasets and feature classes get a type label; other types return
            ' Nothing.
            Case Is = mxeDTNameType.mxeDTNameTypeDataType
                If TypeOf pDS Is IRasterDataset Then
                    DS_DataSource = "RasterLayer"
                ElseIf TypeOf pDS Is IFeatureClass Then
                    DS_DataSource = "FeatureLayer"
                End If
        End Select
    End Function

    ''' <summary>
    ''' Removes every top-level layer in the focus map whose Valid property is False, such as a
    ''' layer that points to data that cannot be found.
    ''' </summary>
    Public Function lyr_deleteInvalidLayer(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)

        'need to delete invalidate layers because of code for multi-watersheds
        'layers are added to arcmap but contain no data.
        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap
        Dim IsValid As Boolean
        Dim i As Integer
        Dim K As Integer
        Dim pLayer As ILayer
        ' Invalid layers are collected first and deleted afterwards, because deleting inside the
        ' first loop would shift later indices and skip layers.
        Dim LayersToRemove As Dictionary(Of Integer, ILayer)
        LayersToRemove = New Dictionary(Of Integer, ILayer)
        For i = 0 To pMap.LayerCount - 1
            IsValid = pMap.Layer(i).Valid
            If IsValid = False Then
                ' K counts up from 0, so the keys run 0 to Count-1 and the second loop can fetch
                ' each layer by key.
                LayersToRemove.Add(K, pMap.Layer(i))
                K = K + 1
            End If
        Next
        For i = 0 To LayersToRemove.Count - 1
            pLayer = LayersToRemove.Item(i)
            pMap.DeleteLayer(pLayer)
        Next
    End Function

#End Region

End Module
