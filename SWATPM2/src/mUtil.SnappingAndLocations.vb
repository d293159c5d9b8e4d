' Provides helper routines for an ArcMap extension: batch snapping of point features inside an
' edit session, identify lookups that turn selected points into the features or raster cells
' beneath them, spatial reference overrides, a status-bar progress loop, array trimming,
' container-type tests for workspace paths, registry reads and writes, and dataset opening and
' deletion. The snapping routine drives the editor extension and returns the set of moved points.
' The identify routines walk a point selection set, taking one feature from the cursor per counted
' pass. The raster, TIN and shapefile container checks each combine IsCoverage,
' LocationSupportsAccess and LocationSupportsSDE, so changing one of those three changes all of
' them. Most routines report failures through message boxes instead of raising errors.
Option Strict Off
Option Explicit On

Imports Scripting
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.esriSystem
Imports System.IO
Imports Microsoft.Win32

Partial Module mUtil

    ''' <summary>
    ''' Snaps the points chosen by pPntQFlt in pSrcePntFL onto parts of pTargetFL of kind eHitType
    ''' within dblSnapTolerance, stores them and returns a selection set holding the OIDs of the
    ''' points that moved.
    ''' </summary>
    Function BatchSnapping(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
                           ByRef pSrcePntFL As IFeatureLayer, _
                           ByRef pPntQFlt As IQueryFilter, _
                           ByRef pTargetFL As IFeatureLayer, _
                           ByRef eHitType As esriGeometryHitPartType, _
                           Optional ByRef dblSnapTolerance As Double = 0) _
                           As ISelectionSet
        ' Every failing statement is passed over, so later steps run with whatever state the
        ' failed one left.
        On Error Resume Next

        Dim pMxDoc As IMxDocument
        Dim pEdtr As IEditor
        Dim pEditLayers As IEditLayers
        Dim pSnapEnv As ISnapEnvironment
        Dim pSnapWin As ISnappingWindow
        Dim pSnapAgt As IFeatureSnapAgent
        Dim pSnapAgt2 As IFeatureSnapAgent
        Dim pSnapPnt As IPoint
        Dim pPntNetFeat As INetworkFeature
        Dim pPntFCursor As IEnumFeature
        Dim pPntFeat As IFeature

        Dim i As Short
        Dim ctr As Short

        Dim pSrcPntFS As IFeatureSelection
        Dim pTargFS As IFeatureSelection

        Dim pMoveSS As ISelectionSet
        Dim pUID As New UID
        pUID.Value = "esriEditor.editor"
        ' The editor is found as an extension by its ProgID, and that same object is then used
        ' through its snap environment and edit layers interfaces.
        pEdtr = pApp.FindExtensionByCLSID(pUID)
        pSnapEnv = pEdtr

        ' The edit session has to be open before the target is made current and before the Store
        ' and StopEditing calls below.
        Editor_StartEditing(pSrcePntFL, esriGeometryType.esriGeometryPoint, pEdtr, pApp)

        pSnapEnv = pEdtr
        pEditLayers = pEdtr
        ' Making the target the current edit layer lets its feature class be read back for the
        ' snap agent.
        pEditLayers.SetCurrentLayer(pTargetFL, 0)
        ' Removing the existing agents leaves the single agent added below as the only thing
        ' deciding where points land.
        pSnapEnv.ClearSnapAgents()

        pSnapAgt = New FeatureSnap
        pSnapAgt.FeatureClass = pEditLayers.CurrentLayer.FeatureClass
        pSnapAgt.HitType = eHitType
        pSnapEnv.AddSnapAgent(pSnapAgt)
        ' dblSnapTolerance is read in map units, not pixels; its default of 0 gives no search
        ' distance.
        pSnapEnv.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapToleranceMapUnits
        pSnapEnv.SnapTolerance = dblSnapTolerance

        pSrcPntFS = pSrcePntFL
        pTargFS = pTargetFL
        ' Clearing the target's selection leaves the newly selected source points as the features
        ' the editor reports as selected.
        pTargFS.Clear()

        pSrcPntFS.SelectFeatures(pPntQFlt, _
                                 esriSelectionResultEnum.esriSelectionResultNew, False)

        If pEdtr.SelectionCount <> 0 Then

            ' The editor's enumerator and its first feature are both taken before the source
            ' selection is cleared.
            pPntFCursor = pEdtr.EditSelection
            ctr = 0 : i = 0
            pPntFeat = pPntFCursor.Next

            pSrcPntFS.Clear()
            ' The cleared source selection set is reused to hold the moved OIDs, so the result
            ' starts empty and grows only with snapped points.
            pMoveSS = pSrcPntFS.SelectionSet
            ' Every store in the loop falls under one edit operation, which can then be undone as
            ' a single step.
            pEdtr.StartOperation()

            Do While Not pPntFeat Is Nothing
                ' i counts the visited features and ctr counts the snapped ones; only ctr decides
                ' whether the view is refreshed.
                i = i + 1
                ' Shapes that are not points are skipped without being counted, moved or added to
                ' the result.
                If pPntFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then

                    pSnapPnt = New ESRI.ArcGIS.Geometry.Point
                    ' ShapeCopy gives a separate geometry that SnapPoint alters in place, so the
                    ' feature changes only when that copy is assigned back.
                    pSnapPnt = pPntFeat.ShapeCopy

                    ' SnapPoint returns True only when a target part was found within the
                    ' tolerance.
                    If pSnapEnv.SnapPoint(pSnapPnt) Then
                        pPntFeat.Shape = pSnapPnt
                        ctr = ctr + 1
                        pPntFeat.Store()
                        pMoveSS.Add(pPntFeat.OID)
                        ' Simple junctions are reconnected after the move, so their network
                        ' connectivity follows the new location.
                        If pPntFeat.FeatureType = esriFeatureType.esriFTSimpleJunction Then
                            pPntNetFeat = pPntFeat
                            pPntNetFeat.Connect()
                        End If
                    End If
                    pSnapPnt = Nothing

                End If

                pPntFeat = pPntFCursor.Next()
            Loop

            pEdtr.StopOperation("Bulk move")
            pEdtr.StopEditing(True)

            If ctr > 0 Then
                pMxDoc = pApp.Document
                pMxDoc.ActiveView.Refresh()
            End If
        Else
            ' When nothing is selected, the session closes without saving and pMoveSS is never
            ' assigned, so the function returns Nothing.
            pEdtr.StopEditing(False)
        End If

        BatchSnapping = pMoveSS

        pMxDoc = Nothing
        pEdtr = Nothing
        pSnapEnv = Nothing
        pSnapPnt = Nothing
        pPntFeat = Nothing
        pPntFCursor = Nothing
        pPntNetFeat = Nothing
        pUID = Nothing
        pTargFS = Nothing
        pEditLayers = Nothing
        pSnapAgt = Nothing
        pSnapWin = Nothing
        pSnapAgt2 = Nothing

    End Function

    ''' <summary>
    ''' Identifies pLayer at each point in pPntSelset and returns an array holding one object per
    ''' hit: the row for a feature or the identify object for a raster. Points where nothing is
    ''' found add nothing, so the array can be shorter than the set.
    ''' </summary>
    Public Function ExtractObjFromPoint(ByRef pLayer As ILayer, _
                                        ByRef pPntSelset As ISelectionSet) _
                                        As IArray
        On Error GoTo eh
        Dim pGeoLayer As IIdentify
        Dim pFeatIdenObj As IFeatureIdentifyObj
        Dim pEnumFeat As IFeatureCursor
        Dim pFeature As IFeature
        Dim pPoint As IPoint
        Dim pIDObjs As IArray
        Dim pArrayOut As IArray
        Dim pRasIdenObj As IRasterIdentifyObj
        Dim pIDObj As IIdentifyObj
        Dim rowIdenObj As IRowIdentifyObject
        pGeoLayer = pLayer
        pArrayOut = New ESRI.ArcGIS.esriSystem.Array
        ' Search fills pEnumFeat through its out parameter; with recycling off, each fetched
        ' feature is a separate object.
        pPntSelset.Search(Nothing, False, pEnumFeat)
        pFeature = pEnumFeat.NextFeature
        For i = 0 To pPntSelset.Count - 1
            pPoint = pFeature.Shape
            pIDObjs = pGeoLayer.Identify(pPoint)
            If Not pIDObjs Is Nothing Then
                ' Only element 0 is examined, so when several features overlap a point, only the
                ' first one Identify returns is kept.
                If TypeOf pIDObjs.Element(0) Is IFeatureIdentifyObj Then
                    pFeatIdenObj = pIDObjs.Element(0)
                    rowIdenObj = pFeatIdenObj
                    pArrayOut.Add(rowIdenObj.Row)
                ElseIf TypeOf pIDObjs.Element(0) Is IRasterIdentifyObj Then
                    pRasIdenObj = pIDObjs.Element(0)
                    pIDObj = pRasIdenObj
                    pArrayOut.Add(pRasIdenObj)
                Else
                    ' The first result is neither a feature nor a raster, so a message is shown
                    ' and the loop moves on.
                    MsgBox("No feature identified.")
                End If
            End If
            pFeature = pEnumFeat.NextFeature
        Next
        ExtractObjFromPoint = pArrayOut
        pArrayOut = Nothing
        Exit Function
' After an error the description is shown and the function returns Nothing, discarding any items
' gathered so far.
eh:
        MsgBox(Err.Description)


    End Function

    ''' <summary>
    ''' Returns the first feature Identify finds in pFLayer at pPnt. It returns Nothing when nothing
    ''' is found, when the first result is not a feature, or after an error has been shown in a
    ''' message box.
    ''' </summary>
    Public Function ExtractFeatureFromOnePoint(ByRef pFLayer As IFeatureLayer, _
                                        ByRef pPnt As IPoint) As IFeature

        On Error GoTo eh
        Dim pGeoFL As IIdentify
        Dim pFeatIdenObj As IFeatureIdentifyObj
        Dim pEnumFeat As IFeatureCursor
        Dim pFeature As IFeature
        Dim pPoint As IPoint
        Dim pIDObjs As IArray
        Dim rowIdenObj As IRowIdentifyObject
        pGeoFL = pFLayer
        pIDObjs = pGeoFL.Identify(pPnt)
        If Not pIDObjs Is Nothing Then
            If TypeOf pIDObjs.Element(0) Is IFeatureIdentifyObj Then

                pFeatIdenObj = pIDObjs.Element(0)
                rowIdenObj = pFeatIdenObj
                ExtractFeatureFromOnePoint = rowIdenObj.Row

            End If
        End If

        pFeatIdenObj = Nothing
        pGeoFL = Nothing
        pIDObjs = Nothing
        rowIdenObj = Nothing
        Exit Function
eh:
        MsgBox(Err.Description)

    End Function

    ''' <summary>
    ''' Replaces the selection on pFLayer with the features identified under each point of
    ''' pPntSelset, then returns the layer's resulting selection set. Each hit is re-selected
    ''' through an ObjectID query in add mode, so a feature found under several points appears only
    ''' once.
    ''' </summary>
    Function GetSelectionsetFromPoint(ByRef pFLayer As IFeatureLayer, ByRef pPntSelset As ISelectionSet) As ISelectionSet
        On Error GoTo eh
        Dim pGeoFL As IIdentify
        Dim pSelFea As IFeatureSelection
        Dim pFeatIdenObj As IFeatureIdentifyObj
        Dim pEnumFeat As IFeatureCursor
        Dim pFeature As IFeature
        Dim pPoint As IPoint
        Dim pIDObjs As IArray
        Dim pQFilt As IQueryFilter
        Dim pRasIdenObj As IRasterIdentifyObj
        Dim pRow As IRow
        Dim pRowIdenObj As IRowIdentifyObject
        Dim pFeatLIdObj As IIdentifyObj
        Dim pSeltSet As ISelectionSet
        Dim pArrayPFS As IArray
        Dim pSelectSet As ISelectionSet
        pArrayPFS = New ESRI.ArcGIS.esriSystem.Array
        pGeoFL = pFLayer
        pSelFea = pFLayer
        ' The selection is cleared first so that the result holds only features found by this
        ' call.
        pSelFea.Clear()
        pPntSelset.Search(Nothing, False, pEnumFeat)
        pFeature = pEnumFeat.NextFeature
        For i = 0 To pPntSelset.Count - 1
            pPoint = pFeature.Shape
            pIDObjs = pGeoFL.Identify(pPoint)
            If Not pIDObjs Is Nothing Then
                If TypeOf pIDObjs.Element(0) Is IFeatureIdentifyObj Then
                    pFeatIdenObj = pIDObjs.Element(0)
                    pRowIdenObj = pFeatIdenObj
                    ' Field 0 of the identified row is taken as the ObjectID. A value of 17 gives
                    ' the filter "ObjectID= 17", because Str puts a leading space before
                    ' non-negative numbers.
                    pQFilt = Qry_GetQueryFilter("ObjectID=" + Str(pRowIdenObj.Row.Value(0)), "*")
                    pSelFea.SelectFeatures(pQFilt, esriSelectionResultEnum.esriSelectionResultAdd, False)
                ElseIf TypeOf pIDObjs.Element(0) Is IRasterIdentifyObj Then
                Else
                    MsgBox("No feature identified.")
                End If
            End If
            pFeature = pEnumFeat.NextFeature

        Next
        ' The set is read only after every point has been processed.
        pSeltSet = pSelFea.SelectionSet
        GetSelectionsetFromPoint = pSeltSet
        pArrayPFS = Nothing
        pIDObjs = Nothing
        pFeature = Nothing
        pEnumFeat = Nothing
        pGeoFL = Nothing
        pRowIdenObj = Nothing
        pRasIdenObj = Nothing
        pArrayPFS = Nothing
        pPoint = Nothing
        pIDObjs = Nothing
        pFeatIdenObj = Nothing
        pRow = Nothing
        pFeatLIdObj = Nothing
        pSeltSet = Nothing
        pSelFea = Nothing
        pQFilt = Nothing
        Exit Function
' On error the function returns Nothing, but features already added stay selected on the layer.
eh:
        MsgBox(Err.Description)

    End Function

    ''' <summary>
    ''' When bforce is True, replaces the spatial reference recorded on pSrceFL's feature class with
    ''' pSpatRef and refreshes the view; the coordinates are not reprojected. pSpatRef has to be a
    ''' projected coordinate system, because it is assigned to an IProjectedCoordinateSystem
    ''' variable. With bforce False nothing changes. There is no error handler, so errors reach the
    ''' caller.
    ''' </summary>
    Sub SpatRef_AlterSpatialReference2(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
                                       ByRef pSrceFL As IFeatureLayer, _
                                       ByRef pSpatRef As ISpatialReference, _
                                       Optional ByRef bforce As Boolean = True)


        Dim pGeoDS As IGeoDataset
        Dim pGeoDSEd As IGeoDatasetSchemaEdit
        Dim pSprRefI As ISpatialReferenceInfo
        Dim pMap As IMap
        Dim pMXD As IMxDocument
        Dim pProjCoordSys As IProjectedCoordinateSystem
        pMXD = pApp.Document
        pMap = pMXD.FocusMap
        pGeoDS = pSrceFL
        Dim pWkspFClass As IFeatureClass
        Dim pSR As ISpatialReference
        Dim pSpatRefFact As ISpatialReferenceFactory2

        pSR = pGeoDS.SpatialReference

        If bforce Then
            pGeoDS = pSrceFL.FeatureClass
            pGeoDSEd = pGeoDS
            ' Datasets whose schema cannot take a new reference are skipped without any message.
            If pGeoDSEd.CanAlterSpatialReference Then
                pSpatRefFact = New SpatialReferenceEnvironment
                pProjCoordSys = pSpatRef
                pGeoDSEd.AlterSpatialReference(pProjCoordSys)
                pSR = pGeoDS.SpatialReference
                pMXD.ActiveView.Refresh()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shows the raster layer's current spatial reference name. When bforce is True, it then alters
    ''' the raster dataset behind pSrceRL to pSpatRef, if that is allowed, and shows the new name.
    ''' </summary>
    Sub SpatRef_AlterSpatialReference(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
                                      ByRef pSrceRL As IRasterLayer, _
                                      ByRef pSpatRef As ISpatialReference, _
                                      Optional ByRef bforce As Boolean = True)


        Dim pGeoDS As IGeoDataset
        Dim pGeoDSEd As IGeoDatasetSchemaEdit
        Dim pSprRefI As ISpatialReferenceInfo
        Dim pMap As IMap
        Dim pMXD As IMxDocument
        Dim pProjCoordSys As IProjectedCoordinateSystem
        pMXD = pApp.Document
        pMap = pMXD.FocusMap
        pGeoDS = pSrceRL
        Dim pRasDatSet As IRasterDataset
        Dim pWkspFClass As IFeatureClass
        Dim pSR As ISpatialReference
        Dim pSpatRefFact As ISpatialReferenceFactory2
        pSR = pGeoDS.SpatialReference
        MsgBox(pSrceRL.Name + " SpatialReference is " + pSR.Name)
        If bforce Then
            ' The schema edit has to go to the dataset rather than the layer, hence the conversion
            ' from layer to raster dataset.
            pRasDatSet = conv_RasterLayerToRasterDataset(pSrceRL)
            pGeoDS = pRasDatSet
            pGeoDSEd = pGeoDS
            If pGeoDSEd.CanAlterSpatialReference Then
                pSpatRefFact = New SpatialReferenceEnvironment
                pProjCoordSys = pSpatRef
                pGeoDSEd.AlterSpatialReference(pProjCoordSys)
                pSR = pGeoDS.SpatialReference
                MsgBox(pSrceRL.Name + " SpatialReference is " + pSR.Name)
                pMXD.ActiveView.Refresh()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Walks every feature of the focus map's first layer, adding up its FID values and showing the
    ''' record number and running sum on the status bar's step progressor. Each record waits half a
    ''' second while DoEvents runs, so the bar's movement stays visible.
    ''' </summary>
    Sub ShowProgress(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        ' Create a variable for the sum of each feature of the field that
        ' we want to sum.
        Dim dblWalk As Double
        Dim dblSum As Double
        Dim i As Object
        Dim lngFIDX As Integer
        Dim lngCnt As Integer
        Dim pFeatCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim pFL As IFeatureLayer
        Dim pFClass As IFeatureClass
        Dim pMap As IMap
        Dim pLayer As ILayer
        Dim pMxDoc As IMxDocument
        Dim oStart As Object
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pLayer = pMap.Layer(0)
        pFL = pLayer
        pFClass = pFL.FeatureClass
        pFeatCursor = pFL.Search(Nothing, True)

        Dim pStatBar As IStatusBar
        Dim pStepProg As IStepProgressor
        pStatBar = pApp.StatusBar
        pStepProg = pStatBar.ProgressBar

        lngCnt = pFClass.FeatureCount(Nothing)
        dblWalk = lngCnt / 100
        pFeat = pFeatCursor.NextFeature
        lngFIDX = pFeat.Fields.FindField("FID")

        'Make sure the for loop increment is 1.
        Dim varWalk As Object = 0.5
        pStepProg.MinRange = 1
        pStepProg.MaxRange = lngCnt
        ' StepValue is one hundredth of the feature count: 250 features give 2.5, which CInt
        ' rounds to 2, and 50 or fewer features give 0.
        pStepProg.StepValue = CInt(dblWalk)

        'Loop through the data to add.
        For i = 1 To lngCnt Step 1

            'Add each of the records to the sum.
            dblSum = dblSum + pFeat.Value(lngFIDX)
            pFeat = Nothing
            pFeat = pFeatCursor.NextFeature


            ' Position is set from the loop counter, then Step moves it on by StepValue.
            pStepProg.Position = CInt(i)
            pStepProg.Message = "Reading record " & Str(i) & ". " & _
                "Sum =" & Str(dblSum)
            pStepProg.Step()
            pStepProg.Show()

            'Use a timer to slow our progress down a bit to see that the
            'progressor step is working.
            oStart = DateAndTime.Timer
            ' Timer counts seconds since midnight, and DoEvents keeps the interface responsive
            ' during the wait.
            Do While DateAndTime.Timer < oStart + varWalk
                System.Windows.Forms.Application.DoEvents()
            Loop
        Next
        pStepProg.Hide()
    End Sub
    ''' <summary>
    ''' Cuts inputArray off just before its first Nothing element, in place because the argument is
    ''' ByRef, and also returns it. For elements a, b, Nothing, d with bounds 0 to 3, count is 3,
    ''' the loop stops at i = 2, and ReDim Preserve keeps a and b. If no Nothing is found, i ends at
    ''' count + 1, so a zero-based array keeps its size. A Nothing at index 0 leaves an empty array.
    ''' </summary>
    Public Function ResizeArray(ByRef inputArray) As Object
        Dim count As Short
        count = UBound(inputArray) - LBound(inputArray)

        For i = 0 To count
            If IsNothing(inputArray(i)) Then
                Exit For
            End If
        Next

        ReDim Preserve inputArray(i - 1)
        ResizeArray = inputArray
    End Function
    ''' <summary>
    ''' Any error leaves the default result of False.
    ''' </summary>
    Function LocationSupportsAccess(ByRef sContainer As String) As Boolean

        On Error GoTo eh
        ' InStr ignores case here, so ".mdb" or ".MDB" found anywhere in the path counts.
        LocationSupportsAccess = InStr(1, sContainer, ".mdb", Microsoft.VisualBasic.CompareMethod.Text) > 0

        Exit Function
eh:
    End Function
    ''' <summary>
    ''' Rasters are allowed only in containers that are not coverages, not .mdb paths and not paths
    ''' starting with "Database". Any error returns False.
    ''' </summary>
    Function LocationSupportsRasters(ByRef sContainer As String) As Boolean

        On Error GoTo eh
        LocationSupportsRasters = (Not IsCoverage(sContainer)) And _
                                   Not LocationSupportsAccess(sContainer) And _
                                   Not LocationSupportsSDE(sContainer)

        Exit Function
eh:
    End Function
    ''' <summary>
    ''' This is the same test as for rasters, so TIN and raster support always agree.
    ''' </summary>
    Function LocationSupportsTins(ByRef sContainer As String) As Boolean

        On Error GoTo eh
        LocationSupportsTins = (Not IsCoverage(sContainer)) And _
                               Not LocationSupportsAccess(sContainer) And _
                               Not LocationSupportsSDE(sContainer)

        Exit Function
eh:

    End Function
    ''' <summary>
    ''' A container counts as SDE only when its path begins with "Database", case-sensitively,
    ''' because InStr uses binary comparison here.
    ''' </summary>
    Function LocationSupportsSDE(ByRef sContainer As String) As Boolean

        On Error GoTo eh
        LocationSupportsSDE = (InStr(sContainer, "Database") = 1)

        Exit Function
eh:
    End Function
    ''' <summary>
    ''' This is the same test as for rasters and TINs, and it also returns False on error.
    ''' </summary>
    Public Function LocationSupportsShapefiles(ByRef sContainer As String) As Boolean

        On Error GoTo eh
        LocationSupportsShapefiles = Not IsCoverage(sContainer) And _
                                     Not LocationSupportsAccess(sContainer) And _
                                     Not LocationSupportsSDE(sContainer)

        Exit Function
eh:
    End Function
    ''' <summary>
    ''' Splits sContainer with FileDir and FileName, opens the folder as an ArcInfo workspace and
    ''' tries to open the name as a feature dataset. The handler resumes after any failing line, so
    ''' a folder or dataset that cannot be opened leaves pFeatDS Nothing and the result False.
    ''' </summary>
    Function IsCoverage(ByRef sContainer As String) As Boolean
        On Error GoTo eh
        Dim pFeatDS As IFeatureDataset
        Dim sFile As String
        Dim sName As String
        Dim pFeatWS As IFeatureWorkspace
        Dim pWSpF As IWorkspaceFactory
        sFile = FileDir(sContainer)
        sName = FileName(sContainer, False)

        pWSpF = New ArcInfoWorkspaceFactory
        pFeatWS = pWSpF.OpenFromFile(sFile, 0)
        pFeatDS = pFeatWS.OpenFeatureDataset(sName)

        IsCoverage = Not (pFeatDS Is Nothing)

        Exit Function
eh:
        Resume Next
    End Function
    ''' <summary>
    ''' Reads the last browse location from the current user's registry through the script host
    ''' shell. If the value is missing or the shell cannot be created, it returns "Catalog".
    ''' </summary>
    Public Function GetLastBrowseLocation() As String
        On Error GoTo eh
        Dim sKeyVal As String
        Dim oShell
        oShell = CreateObject("WScript.Shell")

        sKeyVal = "HKEY_CURRENT_USER\Software\ESRI\ArcCatalog\Settings\LastBrowseLocation"

        GetLastBrowseLocation = oShell.RegRead(sKeyVal)

        Exit Function
eh:
        GetLastBrowseLocation = "Catalog"

    End Function
    ''' <summary>
    ''' When the value is absent, GetValue returns the empty default. When the key itself is absent,
    ''' it returns Nothing, so ToString throws and the catch shows the message and returns an empty
    ''' string.
    ''' </summary>
    Public Function ReadProjectKey() As String

        Try
            Return Registry.GetValue("HKEY_CURRENT_USER\Software\GarteVan\ArcSWAT", "CurrentProject", "").ToString()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' Stores sGDBPath as the CurrentProject value that ReadProjectKey reads back; SetValue creates
    ''' the key if it is missing. A failure shows a message and returns False.
    ''' </summary>
    Public Function WriteProjectKey(ByRef sGDBPath As String) As Boolean
        Try
            Registry.SetValue("HKEY_CURRENT_USER\Software\GarteVan\ArcSWAT", "CurrentProject", sGDBPath)
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens FileName from the raster workspace at path only when path is a raster workspace,
    ''' FileName is not empty and WS_RasterDatasetExist confirms the dataset. An empty FileName also
    ''' returns Nothing, because no branch assigns the result.
    ''' </summary>
    Function WS_OpenRasterDataset(ByRef path As String, _
                                  ByRef FileName As String) As IRasterDataset
        On Error GoTo eh
        Dim pWSpF As IWorkspaceFactory
        Dim pWs As IWorkspace
        Dim pRWs As IRasterWorkspace2
        pWSpF = New RasterWorkspaceFactory

        If pWSpF.IsWorkspace(path) Then
            If FileName <> "" Then
                If WS_RasterDatasetExist(path + "\" + FileName) Then
                    pRWs = pWSpF.OpenFromFile(path, gxdic(mshPersist.ePST_CurProc).hwnd) 'path-to-access-workspace
                    WS_OpenRasterDataset = pRWs.OpenRasterDataset(FileName)

                Else
                    WS_OpenRasterDataset = Nothing

                End If
            End If
        Else
            WS_OpenRasterDataset = Nothing

        End If

        pWSpF = Nothing
        pWs = Nothing
        pRWs = Nothing
        Exit Function
' After an error the message is shown and Nothing is returned.
eh:
        MsgBox("Failed in open dataset. " + Err.Description)
    End Function

    ''' <summary>
    ''' Deletes the dataset sName in sDir, removing pSrcL from the map first so no layer is left
    ''' over deleted data. If the dataset cannot be opened or sDir is empty, the first feature class
    ''' named sName in pSrcL's workspace is deleted instead. Errors are skipped. The result is False
    ''' when nothing named sName is found or that feature class in pSrcL's workspace is not deleted.
    ''' </summary>
    Function WS_DeleteFile(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
                           ByRef sDir As String, _
                           ByRef sName As String, _
                           Optional ByRef pSrcL As ILayer = Nothing) As Boolean

        ' Errors are passed over, so the result depends on type checks and on the explicit
        ' Err.Number test below.
        On Error Resume Next
        Dim pGDSet As IDataset
        Dim pFClass As IFeatureClass
        Dim pDS As IDataset
        Dim pEnumDS As IEnumDataset
        Dim pChWkDS As IDataset
        Dim pFSO As FileSystemObject
        Dim pMXD As IMxDocument
        Dim pMap As IMap
        Dim pLayer As ILayer

        pMXD = pApp.Document
        pMap = pMXD.FocusMap

        pGDSet = WS_OpenDataset(sDir, sName)

        ' A feature class is deleted through its IDataset interface, and only after its layer has
        ' been taken out of the map.
        If TypeOf pGDSet Is IFeatureClass Then
            pFClass = pGDSet

            If Not pFClass Is Nothing Then
                If Not pSrcL Is Nothing Then
                    pMap.DeleteLayer(pSrcL)
                End If

                pGDSet = pFClass
                pGDSet.Delete()
                WS_DeleteFile = True
                pGDSet = Nothing
                Exit Function

            End If

        ElseIf TypeOf pGDSet Is IRasterDataset Then

            If Not pGDSet Is Nothing Then
                If Not pSrcL Is Nothing Then
                    pMap.DeleteLayer(pSrcL)
                End If
                pGDSet.Delete()
                WS_DeleteFile = True
                pGDSet = Nothing
                Exit Function

            End If
        ElseIf (pGDSet Is Nothing Or sDir = "") And Not IsNothing(pSrcL) Then

            ' The fallback searches only the feature classes in pSrcL's workspace and stops at the
            ' first name match, whether or not its delete succeeds.
            pDS = pSrcL
            pEnumDS = pDS.Workspace.Datasets(esriDatasetType.esriDTFeatureClass)
            pChWkDS = pEnumDS.Next
            Do While Not pChWkDS Is Nothing
                If pChWkDS.BrowseName = sName Then
                    ' Err is cleared just before Delete so that Err.Number reflects only that
                    ' call.
                    Err.Clear()
                    pChWkDS.Delete()
                    If Err.Number = 0 Then
                        WS_DeleteFile = True
                        Exit Function
                    End If
                    Exit Do
                End If
                pChWkDS = pEnumDS.Next
            Loop
            pDS = Nothing
            pEnumDS = Nothing
            pChWkDS = Nothing
        End If

        pFSO = New FileSystemObject
        ' The first test reduces to FolderExists, so either a folder or a file named sName in sDir
        ' qualifies, and a folder is checked first.
        If Not pFSO.FolderExists(sDir + "\" + sName) = False Or (pFSO.FileExists(sDir + "\" + sName)) = True Then
            If pFSO.FolderExists(sDir + "\" + sName) Then
                pFSO.DeleteFolder(sDir + "\" + sName)
            Else
                pFSO.DeleteFile(sDir + "\" + sName)
            End If
            WS_DeleteFile = True
            Exit Function
        End If
        pGDSet = Nothing
        pMXD = Nothing
        pMap = Nothing
        pLayer = Nothing

        WS_DeleteFile = False
    End Function


End Module
