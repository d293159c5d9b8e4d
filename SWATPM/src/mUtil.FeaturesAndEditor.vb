Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoDatabaseDistributed
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Editor

Imports System.IO
Imports System.Security
Imports System.Data.OleDb

Namespace SWAT_PM
Partial Module mUtil

#Region "feature"
    ''' <summary>
    ''' Copies every feature in pSelset into a new feature class named sOutName. If pTargetFDS is
    ''' given, the class goes there; otherwise it goes to the source's own feature dataset or
    ''' workspace. Returns Nothing when sOutName is empty or any step raises an error.
    ''' </summary>
    Public Function Feature_CreateFeatureClassFromSelectedFeature(ByRef pSrceFL As IFeatureLayer, ByRef pTargetFDS As IFeatureDataset, ByRef strPathName As String, ByRef sOutName As String, ByRef pSelset As ISelectionSet, Optional ByRef bNewOutName As Object = False) As IFeatureClass
        On Error GoTo ErrorHandler

        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pDS As IDataset
        Dim pDS2 As IDataset
        Dim pEDS As IEnumDataset
        Dim pFDS As IFeatureDataset
        Dim pFWS As IFeatureWorkspace
        Dim pWS As IWorkspace
        Dim pFS As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pGeom As ESRI.ArcGIS.Geometry.IGeometry
        Dim pNewFeatClass As IFeatureClass
        Dim pWSN As IWorkspaceName
        Dim pPS As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pFWSF As IFeatureWorkspace
        Dim pNewFeat As IFeature
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pNewFC As IFeatureClass
        Dim iCt As Short
        Dim pFCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor

        pFC = pSrceFL.FeatureClass
        pDS = pSrceFL
        pFWS = pDS.Workspace

        ' Set up output names
        If sOutName = "" Then
            ' Check name
            Exit Function
        End If

        ' Get fields from the selected feature so they can be copied to the new feature.
        pFields = pSrceFL.FeatureClass.Fields

        Dim pUID As ESRI.ArcGIS.esriSystem.IUID

        If pTargetFDS Is Nothing Then

            If pFC.FeatureDataset Is Nothing Then
                '       Creating a new shapefile. It goes to a directory.

                If Not bNewOutName Then
                    ' See if shapefile exists in selected/specified folder
                    pEDS = CType(pFWS, IWorkspace).Datasets(esriDatasetType.esriDTFeatureClass)
                    pDS = pEDS.Next


                    Do While Not pDS Is Nothing
                        If pDS.BrowseName = sOutName Then
                            ' Without bNewOutName an existing dataset of the same name is deleted
                            ' before creation, so the old data is gone even if a later step fails.
                            ' Only the first match is removed.
                            pDS.Delete()
                            Exit Do
                        End If
                        pDS = pEDS.Next
                    Loop
                Else
                    ' Make sure the name of the new shapefile is unique.
                    Do
                        ' The workspace datasets are enumerated again on each pass because the name has just
                        ' changed. The outer loop ends only after a full pass finds no dataset
                        ' with the current name.
                        pEDS = CType(pFWS, IWorkspace).Datasets(esriDatasetType.esriDTFeatureClass)
                        pDS = pEDS.Next
                        Do While Not pDS Is Nothing
                            If pDS.BrowseName = sOutName Then
                                ' Str puts a leading space before non-negative numbers, and
                                ' suffixes build on each other: with iCt starting at 0, a taken
                                ' "Basin" becomes "Basin 0", then "Basin 0 1".
                                sOutName = sOutName & Str(iCt)
                                iCt = iCt + 1
                                Exit Do
                            End If
                            pDS = pEDS.Next
                        Loop
                        If pDS Is Nothing Then Exit Do
                    Loop
                End If
                pNewFC = pFWS.CreateFeatureClass(sOutName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, pFC.ShapeFieldName, "")

            Else
                pDS = pFC
                If pDS.Workspace.PathName = "" Then MsgBox(" Cannot find path")
                ' A source inside a feature dataset skips the name scan. The name comes from
                ' WS_GetUniqueFileName and the class is created beside the source.
                sOutName = WS_GetUniqueFileName(strPathName, sOutName, "")
                pNewFC = pFC.FeatureDataset.CreateFeatureClass(sOutName, pFields, _
                        Nothing, Nothing, esriFeatureType.esriFTSimple, _
                        pFC.ShapeFieldName, "")
            End If

        ElseIf Not pTargetFDS Is Nothing Then

            ' NOTE: Assumes Target FDS is less than 252 characters length.
            If Not bNewOutName Then
                ' See if shapefile exists in selected/specified folder
                pEDS = pTargetFDS.Subsets
                pDS = pEDS.Next

                Do While Not pDS Is Nothing
                    If pDS.BrowseName = sOutName Then
                        pDS.Delete()
                        Exit Do
                    End If
                    pDS = pEDS.Next
                Loop
            Else
                ' Make sure the name of the new shapefile is unique.
                Do
                    pEDS = pTargetFDS.Subsets
                    pDS = pEDS.Next
                    Do While Not pDS Is Nothing
                        If pDS.BrowseName = sOutName Then
                            sOutName = sOutName & Str(iCt)
                            iCt = iCt + 1
                            Exit Do
                        End If
                        pDS = pEDS.Next
                    Loop
                    If pDS Is Nothing Then Exit Do
                Loop
            End If

            ' Create the new dataset
            pWS = pTargetFDS.Workspace
            pDS = pTargetFDS.Workspace
            pWSN = pDS.FullName
            pPS = New ESRI.ArcGIS.esriSystem.PropertySet()
            pPS.SetProperty("DATABASE", strPathName)

            pWSN.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"

            ' This UID is the class of the row objects the new feature class will hand out. The
            ' standalone branch above passes Nothing instead.
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "esriGeoDatabase.Feature"

            pNewFC = pTargetFDS.CreateFeatureClass(sOutName, pFields, pUID, Nothing, _
                esriFeatureType.esriFTSimple, pFC.ShapeFieldName, "")

        End If

        ' Get the selected features
        pSelset.Search(Nothing, False, pFCur)
        pFeat = pFCur.NextFeature
        Do Until pFeat Is Nothing
            ' Copy the geometry
            pGeom = pFeat.ShapeCopy
            Call Feature_InsertFeature(pFeat, pNewFC, pGeom, True)
            pFeat = pFCur.NextFeature
        Loop

        Feature_CreateFeatureClassFromSelectedFeature = pNewFC

        Exit Function

' The function value is never set on this path, so callers get Nothing. Any deletion or creation
' already done is not rolled back.
ErrorHandler:
        MsgBox("An error occurred. Check that the shapefile specified doesn't already exist.")
        Exit Function

    End Function

    ''' <summary>
    ''' Builds the selection from QFlt through Sel_GetQueriedFeatureSelectionSet, then writes it to
    ''' a feature class in the Access database at OutPath. pSrceDataset is ByVal, so the
    ''' reassignments below never reach the caller.
    ''' </summary>
    Public Function Feature_CreateFromSelected(ByVal pSrceDataset As IDataset, ByRef QFlt As IQueryFilter, _
                        ByRef eSelResult As esriSelectionResultEnum, _
                        ByRef justOne As Boolean, ByRef pSelectContainer As IWorkspace, ByRef OutPath As String, _
                        ByRef OutName As String, ByRef bNewOutName As Boolean) As IFeatureClass

        '   Given feature set, extract and create a new feature set.
        '   NOTE: This method also works for layers as a source Dataset.
        '       e.g. pSrceDataset = pSourceLayer

        Dim pGeoDS As IGeoDataset
        Dim pSelset As ISelectionSet
        Dim pSrceFL As IFeatureLayer
        Dim pSrceFC As IFeatureClass
        Dim strName As String

        pGeoDS = pSrceDataset
        pSelset = Sel_GetQueriedFeatureSelectionSet(pGeoDS, QFlt, eSelResult, justOne, "", pSelectContainer)
        pSrceDataset = pGeoDS

        ' A source that is neither a feature class nor a feature layer leaves pSrceFL as Nothing.
        ' The callee then fails on its first line and ends in its error handler.
        If TypeOf pSrceDataset Is IFeatureClass Then
            pSrceFC = pSrceDataset
            pSrceFL = conv_FeatureClassToFeatureLayer(pSrceFC)
            pSrceDataset = pSrceFC
        ElseIf TypeOf pSrceDataset Is IFeatureLayer Then
            pSrceFL = pSrceDataset
        End If

        Feature_CreateFromSelected = Feature_CreateFeatureClassFromSelectedFeature2(pSrceFL, OutPath, OutName, pSelset, bNewOutName)

        pSrceFL = Nothing
        pSelset = Nothing

    End Function

    ''' <summary>
    ''' pSelset is ByRef and cleared before returning, so the caller's variable is Nothing
    ''' afterwards.
    ''' </summary>
    Public Function Feature_CreateFromSelected2(ByRef pSrceDataset As IDataset, ByRef pSelset As ISelectionSet, _
                                            ByRef OutPath As String, ByRef OutName As String, _
                                            ByRef bNewOutName As Boolean) As IFeatureClass


        '   NOTE: This method also works for layers as a source Dataset.
        '       e.g. pSrceDataset = pSourceLayer

        Dim pSrceFL As IFeatureLayer
        Dim pSrceFC As IFeatureClass

        If TypeOf pSrceDataset Is IFeatureClass Then
            pSrceFC = pSrceDataset
            pSrceFL = conv_FeatureClassToFeatureLayer(pSrceFC)
            pSrceDataset = pSrceFC
        ElseIf TypeOf pSrceDataset Is IFeatureLayer Then
            pSrceFL = pSrceDataset
        End If

        Feature_CreateFromSelected2 = Feature_CreateFeatureClassFromSelectedFeature2(pSrceFL, OutPath, OutName, pSelset, bNewOutName)

        pSrceFL = Nothing
        ' This clears the caller's reference as well, because the parameter is ByRef.
        pSelset = Nothing

    End Function


    ' Copies the selected feature from pSrceFL to an autocreated feature class.
    Public Function Feature_CreateFeatureClassFromSelectedFeature2(ByRef pSrceFL As IFeatureLayer, ByRef strPathName As String, ByRef sOutName As String, ByRef pSelset As ISelectionSet, Optional ByRef bNewOutName As Object = False) As IFeatureClass
        On Error GoTo ErrorHandler

        '   Given pSelset, copy those features into a new FeatureClass as specified by Output parameters.

        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pDS As IDataset
        Dim pDS2 As IDataset
        Dim pEDS As IEnumDataset
        Dim pFDS As IFeatureDataset
        Dim pFWS As IFeatureWorkspace
        Dim pWS As IWorkspace
        Dim pFS As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pGeom As ESRI.ArcGIS.Geometry.IGeometry
        Dim pNewFeatClass As IFeatureClass
        Dim pWSN As IWorkspaceName
        Dim pPS As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pFWSF As IFeatureWorkspace
        Dim pNewFeat As IFeature
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pNewFC As IFeatureClass ' ESRI.ArcGIS.Geodatabase.FeatureClass
        Dim iCt As Short
        Dim pFCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        pFC = pSrceFL.FeatureClass
        pDS = pSrceFL
        pFWS = pDS.Workspace

        ' Set up output names
        If sOutName = "" Then
            ' Check name
            Exit Function
        End If

        ' Get fields from the selected feature so they can be copied to the new feature.
        pFields = pSrceFL.FeatureClass.Fields

        Dim pUID As ESRI.ArcGIS.esriSystem.IUID

        '   Overwrite the file in the database if it is there with the same name
        Dim pFWSx As IWorkspace
        pFWSx = WS_OpenAccessDatabase(strPathName)
        Dim pDatasets As IEnumDataset
        pDatasets = pFWSx.Datasets(esriDatasetType.esriDTFeatureClass)

        ' Sources that sit inside a feature dataset do not go through the overwrite scan. Their
        ' name comes from WS_GetUniqueFileName instead.
        If pFC.FeatureDataset Is Nothing Then
            '       Creating a new feature class in the database.

            Dim value As Object = 0

            ' Without bNewOutName a feature class already named sOutName is deleted so the new one
            ' can take its place. Only the first match is removed.
            If Not bNewOutName Then
                pDS2 = pDatasets.Next
                Do Until pDS2 Is Nothing
                    If pDS2.BrowseName = sOutName Then
                        pDS2.Delete()
                        Exit Do
                    End If
                    pDS2 = pDatasets.Next
                Loop
            Else
                Do
                    pDatasets.Reset()
                    pDS2 = pDatasets.Next
                    Do Until pDS2 Is Nothing
                        If pDS2.BrowseName = sOutName Then
                            sOutName = sOutName & Str(value)
                            value = value + 1
                            Exit Do
                        End If
                        pDS2 = pDatasets.Next
                    Loop
                    If pDS2 Is Nothing Then Exit Do
                Loop
            End If

        Else
            pDS = pFC
            If pDS.Workspace.PathName = "" Then MsgBox(" Cannot find path")
            sOutName = WS_GetUniqueFileName(strPathName, sOutName, "")
        End If

        pFWSF = pFWSx
        pDS = pFWSF
        Dim pWSNx As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        pWSNx = pDS.FullName
        pPS = New ESRI.ArcGIS.esriSystem.PropertySet()
        pPS.SetProperty("DATABASE", strPathName)

        pWSNx.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"

        pUID = New ESRI.ArcGIS.esriSystem.UID
        pUID.Value = "esriGeoDatabase.Feature"

        ' The source field collection is reused unchanged, so the new class keeps the same
        ' attribute fields, shape field name and spatial reference.
        pNewFC = pFWSF.CreateFeatureClass(sOutName, pFields, pUID, Nothing, esriFeatureType.esriFTSimple, pFC.ShapeFieldName, "")


        ' Get the selected feature
        If pSelset Is Nothing Then
            pFS = pSrceFL
            pFS.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
            pSelset = pFS.SelectionSet

        End If
        pSelset.Search(Nothing, False, pFCur)
        pFeat = pFCur.NextFeature
        Do Until pFeat Is Nothing
            pGeom = pFeat.ShapeCopy
            Call Feature_InsertFeature(pFeat, pNewFC, pGeom, True)

            pFeat = pFCur.NextFeature
        Loop

        Feature_CreateFeatureClassFromSelectedFeature2 = pNewFC

        Exit Function

ErrorHandler:
        MsgBox("An error occurred. Check that the shapefile specified doesn't already exist.")
        Exit Function

    End Function
#End Region

#Region "Editor"
    ''' <summary>
    ''' Clears all snap agents, so afterwards only the target layer's agent is active, using the
    ''' given hit type and tolerance. The target also becomes the current edit layer, with subtype
    ''' 0.
    ''' </summary>
    Public Sub Editor_SetSnapAgent(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pEditor As ESRI.ArcGIS.Editor.IEditor, ByRef pTargetFL As IFeatureLayer, _
                            ByRef eHitType As ESRI.ArcGIS.Geometry.esriGeometryHitPartType, _
                            ByRef eSnapTolUnit As esriSnapToleranceUnits, ByRef dblSnapTol As Double)
        '   Add in a feaureclass snap agent. Do NOT reset the sketchMode.
        '   NOTE: This logic only applies if setting snap agents hasn't happened before.
        '   To get it to work correctly, you HAVE TO set all the snap agent before setting the sketch line.

        '   Modified from http://arcobjects.esri.com/faq/reply.cfm?TID=1071
        Dim pEditLayers As IEditLayers
        Dim pFeatSnapAgent As IFeatureSnapAgent
        Dim pSnapEnvironment As ISnapEnvironment

        pEditLayers = pEditor
        pSnapEnvironment = pEditor
        pSnapEnvironment.ClearSnapAgents()
        pFeatSnapAgent = New ESRI.ArcGIS.Editor.FeatureSnap
        ' Must come before the next line, which reads the feature class from CurrentLayer.
        pEditLayers.SetCurrentLayer(pTargetFL, 0)
        pFeatSnapAgent.FeatureClass = pEditLayers.CurrentLayer.FeatureClass
        pFeatSnapAgent.HitType = eHitType
        pSnapEnvironment.AddSnapAgent(pFeatSnapAgent)

        pSnapEnvironment.SnapToleranceUnits = eSnapTolUnit
        pSnapEnvironment.SnapTolerance = dblSnapTol
    End Sub

    ''' <summary>
    ''' Makes pTargetFL the current edit layer with subtype 0, which is the layer new sketches are
    ''' stored in.
    ''' </summary>
    Public Sub Editor_SetSketchLayer(ByRef pEditor As ESRI.ArcGIS.Editor.IEditor, ByRef pTargetFL As IFeatureLayer)
        '   Set the editor's sketch layer
        Dim pEditLayers As IEditLayers
        Dim pSketchOp As ISketchOperation

        '   Set the current edit layer
        pEditLayers = pEditor
        pEditLayers.SetCurrentLayer(pTargetFL, 0)

        '   OBJ RELEASE
        pEditLayers = Nothing
        pSketchOp = Nothing
    End Sub

    Public Sub Editor_SetMySnapAgentFeatureClass(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)

        ' Errors, such as the editor extension not being found, are ignored here, and the routine
        ' simply ends.
        On Error Resume Next

        '   Pertinent-to-Mapcalc: Set snap agent to the targetFC
        '   Note: Be sure to add this line: pSnapEnv.SnapToleranceUnits = esriKilometers when you need

        Dim pEditor As ESRI.ArcGIS.Editor.IEditor
        Dim pSnapEnv As ESRI.ArcGIS.Editor.ISnapEnvironment
        Dim pEditLayers As IEditLayers
        Dim pSnapAgent As ESRI.ArcGIS.Editor.ISnapAgent
        Dim j As Short

        '   List out the current snap agents
        Dim pID As ESRI.ArcGIS.esriSystem.UID
        pID = New ESRI.ArcGIS.esriSystem.UID
        pID.Value = "esriEditor.Editor"

        pEditor = pApp.FindExtensionByCLSID(pID)
        pEditLayers = pEditor
        pSnapEnv = pEditor

        For j = 0 To pSnapEnv.SnapAgentCount - 1
            pSnapAgent = pSnapEnv.SnapAgent(j)
            Dim pOldName As String
            pOldName = UCase(pSnapAgent.Name)
            If pSnapAgent.Name = UCase("Perpendicular to sketch") Then
            End If

        Next

    End Sub

    Public Sub Editor_SetSnapping(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)

        '   Set the snapping of the editor.
        Dim pEditor As ESRI.ArcGIS.Editor.IEditor
        Dim pSnapEnv As ESRI.ArcGIS.Editor.ISnapEnvironment
        Dim pEditLayers As IEditLayers
        Dim pSnapAgent As ESRI.ArcGIS.Editor.ISnapAgent
        Dim i As Short
        Dim pFeatSnapAgent As IFeatureSnapAgent
        Dim pFC As IFeatureClass

        '   List out the current snap agents
        Dim pID As ESRI.ArcGIS.esriSystem.UID
        pID = New ESRI.ArcGIS.esriSystem.UID
        pID.Value = "esriEditor.Editor"

        pEditor = pApp.FindExtensionByCLSID(pID)
        pSnapEnv = pEditor

        '   For setting snapping
        pID.Value = "esriEditor.SnappingCommand"
        Dim pSnappingWindow As ESRI.ArcGIS.Editor.ISnappingWindow
        pSnappingWindow = pApp.Document.CommandBars.Find(pID).Command

        '   Ask for input
        Dim strFC As String
        Dim eHitType As ESRI.ArcGIS.Geometry.esriGeometryHitPartType
        strFC = InputBox("Feature Class")
        ' CShort raises an unhandled error if the input is empty or not numeric.
        eHitType = CShort(InputBox("HitType"))

        '   NOTE: We need this to populate the snap agents
        pSnappingWindow.Show()

        Dim pLayer As ILayer
        For i = 0 To pSnapEnv.SnapAgentCount - 1
            ' Matching is case-insensitive on the agent's display name, and only the first
            ' matching agent is changed.
            If UCase(strFC) = UCase(pSnapEnv.SnapAgent(i).Name) Then
                Select Case eHitType
                    ' These are every combination of the bits 1, 4 and 16; for example 21 = 1 + 4
                    ' + 16.
                    Case 0, 1, 4, 5, 16, 17, 20, 21
                        pFeatSnapAgent = pSnapEnv.SnapAgent(i)
                        pFeatSnapAgent.HitType = eHitType
                        pSnappingWindow.RefreshContents()
                        Exit For
                    Case Else
                        ' Leaves the snapping window shown, because the Hide below is skipped.
                        Exit Sub
                End Select
            End If
        Next
        '   End this
        pSnappingWindow.Hide()
    End Sub
#End Region

#Region "Editor Tool"
    ''' <summary>
    ''' Runs the command with this UID as if it had been clicked. There is no error handling, so a
    ''' failure in the lookup or the run goes to the caller.
    ''' </summary>
    Public Sub Editor_ExecuteTool(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pID As ESRI.ArcGIS.esriSystem.IUID)
        '   NOTE: If 0, then it's not loaded. Then add in the toolbar command
        '   i.e. pApp.Document.CommandBars.fine(pID).Delete
        '   http://arcscripts.esri.com/details.asp?dbid=1839
        Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem
        pCmdItem = pApp.Document.CommandBars.Find(pID)
        pCmdItem.Execute()

        pCmdItem = Nothing

    End Sub

    Public Sub Editor_DeleteTool(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pID As ESRI.ArcGIS.esriSystem.IUID)
        '   http://arcscripts.esri.com/details.asp?dbid=1839

        Dim pCmdItem As ESRI.ArcGIS.Framework.ICommandItem
        pCmdItem = pApp.Document.CommandBars.Find(pID)
        ' Removes the command item from its command bar in the current document.
        pCmdItem.Delete()

        pCmdItem = Nothing

    End Sub
#End Region

#Region "Editor VB Edits"
    Public Function Editor_GetEditor(ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As ESRI.ArcGIS.Editor.IEditor
        '   Level:0    Requires: ArcMapApp

        '   Purpose: Provide basic editing commands as with ESRI's menu items.

        Dim pEditor As ESRI.ArcGIS.Editor.IEditor
        Dim pID As ESRI.ArcGIS.esriSystem.UID

        pID = New ESRI.ArcGIS.esriSystem.UID
        pID.Value = "esriEditor.Editor"
        pEditor = pApp.FindExtensionByCLSID(pID)


        If pEditor Is Nothing Then
            Editor_GetEditor = Nothing
        Else
            Editor_GetEditor = pEditor
        End If

        pEditor = Nothing

    End Function

    Public Function Editor_StartEditing(ByRef pFL As IFeatureLayer, ByRef geomType As esriGeometryType, _
                                ByRef pEditor As ESRI.ArcGIS.Editor.IEditor, _
                                ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As Boolean
        '   Level 2 Req:            Requires: ArcMapApp


        '   Note: You have to have the esri editor in order to use certain VB functions.

        '   Purpose: Start editing a layer

        Dim pDS As IDataset
        Dim pFeat As IFeature
        Dim pFC As IFeatureClass
        Dim pFCur As IFeatureCursor
        Dim pGeom As IGeometry

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        ' Any edit session already running counts as success, even one on a workspace other than
        ' pFL's.
        If pEditor.EditState <> ESRI.ArcGIS.Editor.esriEditState.esriStateNotEditing Then
            Editor_StartEditing = True
            Exit Function

        ElseIf TypeOf pFL Is IFeatureLayer Then

            '   Check geometry type
            pFC = pFL.FeatureClass
            ' The geometry type is taken from the feature class. A layer with no features leaves
            ' pFeat as Nothing, so its shape is not read.
            pFCur = pFL.Search(Nothing, False)
            pFeat = pFCur.NextFeature
            If Not pFeat Is Nothing Then pGeom = pFeat.Shape

            If System.Runtime.InteropServices.Marshal.IsComObject(pFCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFCur)
            pFCur = Nothing
            pFeat = Nothing

            If pFC.ShapeType <> geomType Then
                MsgBox("This is not pertinent geometric type", MsgBoxStyle.Critical)
                Editor_StartEditing = False
                Exit Function
            End If

            pDS = pFL.FeatureClass
            ' Editing starts on the whole workspace, so every layer stored in it becomes editable.
            pEditor.StartEditing(pDS.Workspace)

            '   Return
            Editor_StartEditing = True
            Exit Function
        Else
            MsgBox("This is not featurelayer", MsgBoxStyle.Critical)

            Editor_StartEditing = False
        End If

    End Function

    ''' <summary>
    ''' check must be exactly "IsBeingEdited", "hasEdits", "hasUndos" or "hasRedos". Comparison is
    ''' case-sensitive, and any other value returns False. Composite layers that are not group
    ''' layers also return False.
    ''' </summary>
    Public Function Editor_CheckWorkspaceEdit(ByRef pLayer As ILayer, ByRef check As String) As Boolean
        '   Requires: None
        '   Level 1:       

        '   Purpose: Recursively see if layer is being edited.
        '   NOTE: If it is a multilayer type, return result.

        Dim pCarLayer As ICompositeLayer
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pLayerIteration As ILayer
        Dim i As Integer

        '   NOTE:   AsGroup returns True when a GroupLayer or an Annotation Layer or a Dimensional Layer.
        '           GroupLayer can be expanded without loading the layers. Other types cannot be expanded.
        If TypeOf pLayer Is IGroupLayer Then
            '   If a group layer
            pCarLayer = pLayer
            For i = 0 To pCarLayer.Count - 1
                pLayerIteration = pCarLayer.Layer(i)
                ' Stops at the first child layer that reports True.
                If Editor_CheckWorkspaceEdit(pLayerIteration, check) = True Then
                    Editor_CheckWorkspaceEdit = True
                    Exit For
                End If
            Next
            '   If not a group layer, then see if it is of featureClass layer type
        ElseIf TypeOf pLayer Is ESRI.ArcGIS.Carto.IGeoFeatureLayer Then

            pFeatureLayer = pLayer
            ' A layer whose data source cannot be opened has no feature class and returns False.
            If pFeatureLayer.FeatureClass Is Nothing Then Exit Function
            '   Only then can we continue and parse out the useful information.

            Dim pDS As IDataset
            pDS = pFeatureLayer.FeatureClass
            '   If the layer point to a Featureclass or is FeatureInMemory.
            '   Additional condition: if not Nothing. Means it's an orphaned layer.
            If Not pDS Is Nothing Then
                If pDS.Type = esriDatasetType.esriDTFeatureClass Or pDS.Type = esriDatasetType.esriDTFeatureDataset Then
                    Dim pWS As IWorkspaceEdit
                    pWS = pDS.Workspace
                    Select Case check
                        Case "IsBeingEdited"
                            If pWS.IsBeingEdited() = True Then Editor_CheckWorkspaceEdit = True
                        Case "hasEdits"
                            Dim IsModified As Boolean
                            pWS.HasEdits(IsModified)
                            If IsModified Then Editor_CheckWorkspaceEdit = True
                        Case "hasUndos"
                            Dim IsModified As Boolean
                            pWS.HasUndos(IsModified)
                            If IsModified Then Editor_CheckWorkspaceEdit = True
                        Case "hasRedos"
                            Dim IsModified As Boolean
                            pWS.HasRedos(IsModified)
                            If IsModified Then Editor_CheckWorkspaceEdit = True
                    End Select
                End If
            End If

        End If

    End Function
#End Region

End Module
End Namespace
