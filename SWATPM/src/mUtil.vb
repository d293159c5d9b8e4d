Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMap
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessor

Namespace SWAT_PM
Partial Module mUtil

#Region "Utility Module, Batch re-snap points"

    ''' <summary>
    ''' Snaps each point of the source layer that matches the filter onto the target layer, within a
    ''' tolerance in map units. Under On Error Resume Next a failing call is skipped rather than
    ''' reported, so the returned set may be partial or Nothing.
    ''' </summary>
    Function BatchSnapping( _
            ByRef pApp As IApplication, _
            ByRef pSrcePntFL As IFeatureLayer, _
            ByRef pPntQFlt As IQueryFilter, _
            ByRef pTargetFL As IFeatureLayer, _
            ByRef eHitType As ESRI.ArcGIS.Geometry.esriGeometryHitPartType, _
            Optional ByRef dblSnapTolerance As Double = 0.0) As ISelectionSet


        '***************************************************************************
        'Purpose:       Batch Snapping objects
        '               This function applies when target layer and the object layer
        '               are in the same ArcMap session.

        'Dependencys:
        'Globals:       None
        'SubRoutines:   Editor.StartEditing(...), Editor.StartOperation(...),
        '               Editor.StopOperation(...), Editor.StopEditing(...)
        'Functions:     pApp.FindExtensionByCLSID(...)
        'Object Models: ESRI.ArcGIS.Carto2.ILayer, ESRI.ArcGIS.esriEditor.IEditor,
        '               ESRI.ArcGIS.esriEditor.IEditLayers,
        '               ESRI.ArcGIS.esriEditor.ISnapEnvironment

        'Return:        An ISelectionSet object of the snapped objects.
        'Create Date:   06/27/2003
        'Mod#:          01

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:    pApp                [in]    the ArcMap application
        '           pSrcePntFL          [in]    the point layer whose objects are snapped
        '           pPntQFlt            [in]    the filter defining a subset of objects to be snapped.
        '           pTargetFL           [in]    the target layer
        '           eHitType            [in]    the hit type
        '           dblSnapTolerance    [in]    the Snapping Tolerance in map units.
        'Objects:


        '***************************************************************************

        On Error Resume Next

        Dim pEdtr As ESRI.ArcGIS.Editor.IEditor
        Dim pEdtrLayers As ESRI.ArcGIS.Editor.IEditLayers
        Dim pSnapEnv As ESRI.ArcGIS.Editor.ISnapEnvironment
        Dim pFeatCursor As ESRI.ArcGIS.Geodatabase.IEnumFeature
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pNetworkFeat As ESRI.ArcGIS.Geodatabase.INetworkFeature

        Dim pSnapAgent As ESRI.ArcGIS.Editor.IFeatureSnapAgent
        Dim pFeatSnapAgent As ESRI.ArcGIS.Editor.IFeatureSnapAgent
        Dim pSnapWindow As ESRI.ArcGIS.Editor.ISnappingWindow
        Dim pPnt As ESRI.ArcGIS.Geometry.IPoint
        Dim pFeatureSelection As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pTargetFSel As ESRI.ArcGIS.Carto.IFeatureSelection

        Dim pTargetSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument

        ' Both counters are Int16, so they hold at most 32767.
        Dim lSnapCnt As Int16
        Dim lCurrCnt As Int16

        Dim pUID As ESRI.ArcGIS.esriSystem.UID

        pUID = New UIDClass
        pUID.Value = "esriEditor.editor"

        pEdtr = pApp.FindExtensionByCLSID(pUID)
        pSnapEnv = pEdtr

        Editor_StartEditing(pSrcePntFL, esriGeometryType.esriGeometryPoint, pEdtr, pApp)
        pSnapEnv = pEdtr
        pEdtrLayers = pEdtr
        ' The snap agent below takes its feature class from the editor's current layer, so the
        ' target layer must be made current before that agent is built. The 0 is the subtype
        ' argument.
        pEdtrLayers.SetCurrentLayer(pTargetFL, 0)

        ' Every snap agent already in the editor's environment is removed here and is not put back
        ' in this function. After the call, the only agent left is the one for the target layer.
        pSnapEnv.ClearSnapAgents()
        pSnapAgent = New ESRI.ArcGIS.Editor.FeatureSnapClass
        pSnapAgent.FeatureClass = pEdtrLayers.CurrentLayer.FeatureClass
        pSnapAgent.HitType = eHitType
        pSnapEnv.AddSnapAgent(pSnapAgent)

        pSnapEnv.SnapToleranceUnits = ESRI.ArcGIS.Editor.esriSnapToleranceUnits.esriSnapToleranceMapUnits
        pSnapEnv.SnapTolerance = dblSnapTolerance

        pFeatureSelection = pSrcePntFL
        pTargetFSel = pTargetFL
        pTargetFSel.Clear()

        ' The filter selects the source points to move. When the editor reports no selected
        ' features, nothing is edited and the function returns Nothing.
        Call pFeatureSelection.SelectFeatures(pPntQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
        If pEdtr.SelectionCount = 0 Then
            pEdtr.StopEditing(False)
        Else
            ' The edit-selection cursor is fetched and the first feature read before the layer
            ' selection is cleared at the next step. Moving the clear above these lines would
            ' leave the editor with nothing to enumerate.
            pFeatCursor = pEdtr.EditSelection
            lSnapCnt = 0
            lCurrCnt = 0
            pFeat = pFeatCursor.Next

            pFeatureSelection.Clear()
            ' The source layer's own selection set, emptied just above, collects the OIDs of
            ' snapped points. The returned set belongs to the source point layer, not the target
            ' layer.
            pTargetSelSet = pFeatureSelection.SelectionSet
            ' One edit operation wraps every move, so the whole batch is undone as the single
            ' "Bulk move" step.
            pEdtr.StartOperation()

            Do Until pFeat Is Nothing
                lCurrCnt = lCurrCnt + 1
                ' Features whose shape is not a point are counted in lCurrCnt but never moved.
                If pFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                    pPnt = New PointClass
                    ' ShapeCopy lets SnapPoint move a copy. The feature's shape changes only when
                    ' a snap succeeds and the copy is assigned back. The PointClass created on the
                    ' line above is replaced at once.
                    pPnt = pFeat.ShapeCopy

                    ' SnapPoint moves the point in place and returns True only when it snapped.
                    ' Points outside the tolerance keep their shape, are not stored and are not
                    ' added to the returned set.
                    If pSnapEnv.SnapPoint(pPnt) = True Then

                        pFeat.Shape = pPnt
                        lSnapCnt = lSnapCnt + 1
                        pFeat.Store()

                        pTargetSelSet.Add(pFeat.OID)
                        ' Connect is called only for features whose FeatureType is simple junction.
                        If pFeat.FeatureType = esriFeatureType.esriFTSimpleJunction Then
                            pNetworkFeat = pFeat
                            pNetworkFeat.Connect()
                        End If

                    End If
                    pPnt = Nothing
                End If

                pFeat = pFeatCursor.Next
            Loop
            pEdtr.StopOperation("Bulk move")
            ' Saves the edits and ends the edit session opened by Editor_StartEditing on the
            ' source layer.
            pEdtr.StopEditing(True)
            ' The view is redrawn only when at least one point moved.
            If lSnapCnt > 0 Then
                pMxDoc = pApp.Document
                pMxDoc.ActiveView.Refresh()
            End If
        End If

        BatchSnapping = pTargetSelSet

        'clean up object
        pMxDoc = Nothing

        pEdtr = Nothing
        pSnapEnv = Nothing

        pPnt = Nothing
        pFeat = Nothing
        pFeatCursor = Nothing
        pNetworkFeat = Nothing

        pUID = Nothing

        pTargetFSel = Nothing
        pEdtrLayers = Nothing
        pSnapAgent = Nothing
        pSnapWindow = Nothing
        pFeatSnapAgent = Nothing

    End Function

#End Region

#Region "Utility Module, Subroutine to extract a feature or object from a clicked point."

    Function ExtractObjFromPoint(ByRef pLayer As ILayer, ByRef pPntSelset As ISelectionSet) As IArray

        '***************************************************************************
        'Purpose:       Extract the feature or raster objects found at the selected points.
        '               Conditions:  The points are selected, even when only one point.

        'Dependencys:
        'Globals:       None
        'SubRoutines:   None
        'Functions:     None
        'Object Models: ESRI.ArcGIS.Carto2.ILayer, ESRI.ArcGIS.Carto2.IIdentify,
        '               ESRI.ArcGIS.Geodatabase.IFeatureCursor, ESRI.ArcGIS.Geodatabase.ISelectionSet,
        '               ESRI.ArcGIS.Geodatabase.IRow, ESRI.ArcGIS.Geodatabase.IRasterBandCollection,
        '               ESRI.ArcGIS.Carto2.IRaster, ESRI.ArcGIS.Geodatabase.IFields

        'Return:        An IArray object.
        'Create Date:   01/14/2004
        'Mod#:          I_001

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE


        'Params:    pLayer          [in]    a BaseLayer (Raster or Feature) object
        '           pPntSelset      [in]    the point selection set on the layer
        'Success:
        'Failure:
        'Objects:

        '***************************************************************************

        On Error GoTo error_handler

        Dim pIdentify As ESRI.ArcGIS.Carto.IIdentify
        Dim pIdentifyObj As ESRI.ArcGIS.Carto.IIdentifyObj
        Dim pArray As ESRI.ArcGIS.esriSystem.IArray
        Dim pNewArray As ESRI.ArcGIS.esriSystem.IArray
        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pFeatCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pPnt As ESRI.ArcGIS.Geometry.IPoint
        Dim pFeatIdentifyObj As ESRI.ArcGIS.Carto.IFeatureIdentifyObj
        Dim pRasterIdObj As ESRI.ArcGIS.Carto.IRasterIdentifyObj
        Dim pRowIdentifyObj As ESRI.ArcGIS.Carto.IRowIdentifyObject

        pIdentify = pLayer
        pNewArray = New ESRI.ArcGIS.esriSystem.Array
        pSelSet = pPntSelset

        pSelSet.Search(Nothing, False, pFeatCursor)
        pFeat = pFeatCursor.NextFeature()
        ' The loop runs Count times and reads one cursor feature per pass, so the cursor must
        ' yield as many features as the selection reports.
        For i = 0 To pPntSelset.Count - 1
            pPnt = pFeat.Shape
            pArray = pIdentify.Identify(pPnt)
            If Not pArray Is Nothing Then
                ' Only the first identify result at each point is kept. Further overlapping
                ' features or raster hits at the same point are ignored.
                If TypeOf pArray.Element(0) Is ESRI.ArcGIS.Carto.IFeatureIdentifyObj Then
                    pFeatIdentifyObj = pArray.Element(0)
                    pRowIdentifyObj = pFeatIdentifyObj
                    ' Feature hits add the row, while raster hits add the identify object itself.
                    ' The returned array can therefore mix both types.
                    pNewArray.Add(pRowIdentifyObj.Row)
                ElseIf TypeOf pArray.Element(0) Is ESRI.ArcGIS.Carto.IRasterIdentifyObj Then
                    pRasterIdObj = pArray.Element(0)
                    pIdentifyObj = pRasterIdObj
                    pNewArray.Add(pRasterIdObj)
                Else
                    ' This message box appears once for every point whose first result is neither
                    ' a feature nor a raster hit.
                    MsgBox("No feature identified.")
                End If
            End If
            pFeat = pFeatCursor.NextFeature()
        Next
        ExtractObjFromPoint = pNewArray

        ''clean up
        pNewArray = Nothing

        Exit Function
' The return value is assigned only after the loop, so any error shows a message and returns
' Nothing.
error_handler:
        MsgBox(Err.Description)
        Exit Function
    End Function

    Function ExtractFeatureFromOnePoint(ByRef pFLayer As IFeatureLayer, ByRef pPnt As IPoint) As IFeature

        '***************************************************************************
        'Purpose:       Extract a feature object (IFeature) from one point.
        'Dependencys:
        'Globals:       None
        'SubRoutines:   None
        'Functions:     None
        'Object Models: ESRI.ArcGIS.Carto2.IFeatureLayer, ESRI.ArcGIS.Geometry.IPoint,
        '               ESRI.ArcGIS.Geodatabase.IFeature, ESRI.ArcGIS.Geometry.IGeometry
        'Return:        An IFeature object.
        'Create Date:   11/21/2003
        'Mod#:          I_001

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:    pFLayer     [in]    an IFeatureLayer object
        '           pPnt        [in]    a point that is located at an IFeature
        'Success:
        'Failure:
        'Objects:

        '***************************************************************************
        On Error GoTo error_handler
        Dim pIdentify As ESRI.ArcGIS.Carto.IIdentify
        Dim pArray As ESRI.ArcGIS.esriSystem.IArray
        Dim pFeatIdentifyObj As ESRI.ArcGIS.Carto.IFeatureIdentifyObj
        Dim pRowIdentifyObj As ESRI.ArcGIS.Carto.IRowIdentifyObject

        pIdentify = pFLayer
        pArray = pIdentify.Identify(pPnt)
        If Not pArray Is Nothing Then
            ' Returns Nothing when nothing is found at the point or when the first hit is not a
            ' feature.
            If TypeOf pArray.Element(0) Is ESRI.ArcGIS.Carto.IFeatureIdentifyObj Then
                pFeatIdentifyObj = pArray.Element(0)
                pRowIdentifyObj = pFeatIdentifyObj
                ExtractFeatureFromOnePoint = pRowIdentifyObj.Row
            End If
        End If

        pFeatIdentifyObj = Nothing
        pIdentify = Nothing
        pArray = Nothing
        pRowIdentifyObj = Nothing
        Exit Function
' Errors show a message, and the function returns Nothing.
error_handler:
        MsgBox(Err.Description)
        Exit Function

    End Function

    Function GetSelectionsetFromPoint(ByRef pFLayer As IFeatureLayer, ByRef pPntSelset As ISelectionSet) As ISelectionSet

        '***************************************************************************
        'Purpose:       Select the features of a layer found at the selected points.
        '               Conditions:  The points are selected, even when only one point.

        'Dependencys:
        'Globals:       None
        'SubRoutines:   None
        'Functions:     Qry_GetQueryFilter
        'Object Models: ESRI.ArcGIS.Carto2.IFeatureLayer, ESRI.ArcGIS.geoDatabase.IFeature,
        '               ESRI.ArcGIS.Geometry.IPoint, ESRI.ArcGIS.geoDatabase.ISelectionSet
        'Return:        A ISelectionSet object.
        'Create Date:   01/12/2004
        'Mod#:          I_001

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE
        '20040701  mod002                      modification
        'Params:    pFLayer         [in]    an IFeatureLayer object
        '           pPntSelset      [in]    point selection set on the layer

        'Success:
        'Failure:
        'Objects:

        '***************************************************************************
        On Error GoTo error_handler

        Dim pIdentify As ESRI.ArcGIS.Carto.IIdentify
        Dim pIdentifyObj As ESRI.ArcGIS.Carto.IIdentifyObj
        Dim pArray As ESRI.ArcGIS.esriSystem.IArray
        Dim pNewArray As ESRI.ArcGIS.esriSystem.IArray
        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pFeatCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pPnt As ESRI.ArcGIS.Geometry.IPoint
        Dim pFeatIdentifyObj As ESRI.ArcGIS.Carto.IFeatureIdentifyObj
        Dim pRasterIdObj As ESRI.ArcGIS.Carto.IRasterIdentifyObj
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        Dim pRowIdentifyObj As ESRI.ArcGIS.Carto.IRowIdentifyObject
        Dim pFLayerFeatureSelection3 As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pNewSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pQFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter

        pNewArray = New ESRI.ArcGIS.esriSystem.Array
        pIdentify = pFLayer
        pFLayerFeatureSelection3 = pFLayer
        ' The layer's selection is cleared first, so the result holds only features found at these
        ' points.
        pFLayerFeatureSelection3.Clear()
        pSelSet = pPntSelset

        pSelSet.Search(Nothing, False, pFeatCursor)
        pFeat = pFeatCursor.NextFeature()
        For i = 0 To pPntSelset.Count - 1
            pPnt = pFeat.Shape
            pArray = pIdentify.Identify(pPnt)
            If Not pArray Is Nothing Then
                If TypeOf pArray.Element(0) Is ESRI.ArcGIS.Carto.IFeatureIdentifyObj Then
                    pFeatIdentifyObj = pArray.Element(0)
                    pRowIdentifyObj = pFeatIdentifyObj

                    'Add the feature to the selection
                    pQFlt = Qry_GetQueryFilter("ObjectID=" & Str(pRowIdentifyObj.Row.Value(0)), "*")
                    ' Value(0) is used as the ObjectID, so field 0 of the identified row must hold
                    ' the OID. The Add result type keeps earlier hits, and a feature hit by
                    ' several points stays in the selection once.
                    pFLayerFeatureSelection3.SelectFeatures(pQFlt, esriSelectionResultEnum.esriSelectionResultAdd, False)
                ElseIf TypeOf pArray.Element(0) Is ESRI.ArcGIS.Carto.IRasterIdentifyObj Then
                Else
                    MsgBox("No feature identified.")
                End If
            End If
            pFeat = pFeatCursor.NextFeature()
        Next

        ' Returns the layer's own selection set, not a copy.
        pNewSelSet = pFLayerFeatureSelection3.SelectionSet

        GetSelectionsetFromPoint = pNewSelSet

        ''clean up
        pNewArray = Nothing
        pArray = Nothing
        pFeat = Nothing
        pFeatCursor = Nothing
        pIdentify = Nothing
        pRowIdentifyObj = Nothing
        pRasterIdObj = Nothing
        pNewArray = Nothing
        pPnt = Nothing
        pArray = Nothing
        pFeatIdentifyObj = Nothing
        pRow = Nothing
        pIdentifyObj = Nothing
        pNewSelSet = Nothing
        pFLayerFeatureSelection3 = Nothing
        pQFlt = Nothing
        Exit Function

error_handler:
        MsgBox(Err.Description)
        Exit Function

    End Function
#End Region

#Region "Utility Module, Subroutines to alter spatial refence of a dataset"

    Sub SpatRef_AlterSpatialReference2(ByRef pApp As IApplication, _
                        ByRef pSrceFL As IFeatureLayer, _
                        ByRef pSpatRef As ISpatialReference, _
                        Optional ByRef bforce As Boolean = True)

        '***************************************************************************

        'Purpose:       Alter spatial reference of a given layer

        'Dependencys:
        'Globals:       None
        'Subroutines:   None
        'Functions:     None
        'Objects:       ISpatialReferenceFactory, IGeoDataset, IGeoDatasetSchemaEdit
        '               SpatialReferenceEnvironment, ITopologyAttach2,

        'Return:        None
        'Create Date:   11/13/2003
        'Mod#:          I_001

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:    pApp            [in]    an IApplication object (Application object)
        '           pSrceFL       [in]     an IFeatureLayer object
        '           pSpatRef       [in]    projection file ( .prj file)
        '           bForce         [in]    set to True will overwrite the previous prj file
        'Success:
        'Failure:
        'Objects:


        '***************************************************************************

        Dim pDataset As IDataset
        Dim pGeoDs As IGeoDataset
        Dim pGeoDsEdit As IGeoDatasetSchemaEdit
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        pGeoDs = pSrceFL
        Dim pProjCs As IProjectedCoordinateSystem
        Dim pSpatialReference As ISpatialReference
        pSpatialReference = pGeoDs.SpatialReference

        ' With bforce False, the sub only reads the current reference and changes nothing.
        If bforce = True Then
            ' The schema edit is applied to the feature class behind the layer, not to the layer.
            pGeoDs = pSrceFL.FeatureClass
            pGeoDsEdit = pGeoDs

            ' When the dataset cannot take a new spatial reference, the sub does nothing and says
            ' nothing.
            If pGeoDsEdit.CanAlterSpatialReference = True Then
                Dim pSpatRefFact2 As ISpatialReferenceFactory2
                pSpatRefFact2 = New SpatialReferenceEnvironment

                ' Assigning to IProjectedCoordinateSystem requires pSpatRef to support that
                ' interface. Otherwise the cast raises an error, and because this sub has no
                ' handler, the error reaches the caller.
                pProjCs = pSpatRef
                pGeoDsEdit.AlterSpatialReference(pProjCs)

                pSpatialReference = pGeoDs.SpatialReference
                pMxDoc.ActiveView.Refresh()
            End If
        End If
    End Sub


    Sub SpatRef_AlterSpatialReference(ByRef pApp As IApplication, _
                        ByRef pSrceRL As IRasterLayer, _
                        ByRef pSpatRef As ISpatialReference, _
                        Optional ByRef bforce As Boolean = True)

        '***************************************************************************

        'Purpose:       Alter spatial reference of a given layer

        'Dependencys:
        'Globals:       None
        'Subroutines:   None
        'Functions:     None
        'Objects:       ISpatialReferenceFactory, IGeoDataset, IGeoDatasetSchemaEdit
        '               SpatialReferenceEnvironment, ITopologyAttach2,

        'Return:        None
        'Create Date:   01/16/2004
        'Mod#:          I_001

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:    pApp            [in]    an IApplication object (Application object)
        '           pSrceRL         [in]    an IRasterLayer object
        '           pSpatRef        [in]    projection file ( .prj file)
        '           bForce          [in]    set to True will overwrite the previous prj file
        'Success:
        'Failure:
        'Objects:


        '***************************************************************************

        Dim pDataset As IDataset
        Dim pGeoDs As IGeoDataset
        Dim pGeoDsEdit As IGeoDatasetSchemaEdit
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        pGeoDs = pSrceRL
        Dim pProjCs As IProjectedCoordinateSystem
        Dim pSpatialReference As ISpatialReference
        pSpatialReference = pGeoDs.SpatialReference
        ' Shows the reference before the change. A second message after the change lets the two be
        ' compared.
        MsgBox(pSrceRL.Name & " SpatialReference is " & pSpatialReference.Name)

        If bforce = True Then
            Dim pRasterDS As IRasterDataset
            ' The change is applied to the raster dataset behind the layer.
            pRasterDS = conv_RasterLayerToRasterDataset(pSrceRL)
            pGeoDs = pRasterDS
            pGeoDsEdit = pGeoDs

            If pGeoDsEdit.CanAlterSpatialReference = True Then
                Dim pSpatRefFact2 As ISpatialReferenceFactory2
                pSpatRefFact2 = New SpatialReferenceEnvironment

                ' Same rule as the feature-layer version: pSpatRef must be a projected coordinate
                ' system.
                pProjCs = pSpatRef
                pGeoDsEdit.AlterSpatialReference(pProjCs)

                pSpatialReference = pGeoDs.SpatialReference
                MsgBox(pSrceRL.Name & " SpatialReference is " & pSpatialReference.Name)
                pMxDoc.ActiveView.Refresh()
            End If
        End If
    End Sub

#End Region

#Region "Utility Module, ESRI: How to use writing a progress message to the status bar."

    Sub ShowProgress(ByRef pApp As IApplication)

        Dim pMxDoc As IMxDocument 'ArcMapUI.IMxDocument
        Dim pMap As IMap
        Dim pFeatLyr As IFeatureLayer
        Dim pFClass As IFeatureClass
        Dim pFCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim pLayer As ILayer


        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        ' Layer 0 of the focus map must be a feature layer. Assigning any other layer type fails.
        pLayer = pMap.Layer(0)
        pFeatLyr = pLayer 'gets the first layer from the map
        pFClass = pFeatLyr.FeatureClass
        pFCursor = pFeatLyr.Search(Nothing, True)
        Dim pStatusBar As ESRI.ArcGIS.esriSystem.IStatusBar
        Dim pStepProgressor As ESRI.ArcGIS.esriSystem.IStepProgressor
        pStatusBar = pApp.StatusBar
        pStepProgressor = pStatusBar.ProgressBar

        Dim iCount As Integer
        iCount = pFClass.FeatureCount(Nothing)
        Dim dblPercent As Double, i As Object, dblSum As Double
        Dim iFldIdx As Integer, vValue As Object
        ' With 250 features, dblPercent is 2.5 and CInt rounds it to a StepValue of 2. Below 50
        ' features the result is 0, so Step does not advance the bar.
        dblPercent = iCount / 100.0
        pFeat = pFCursor.NextFeature
        ' FID is looked up on the first feature. An empty first layer leaves pFeat as Nothing, and
        ' because there is no handler, the resulting error reaches the caller.
        iFldIdx = pFeat.Fields.FindField("FID")
        vValue = 0.5

        pStepProgressor.MinRange = 1
        pStepProgressor.MaxRange = iCount
        pStepProgressor.StepValue = CInt(dblPercent)

        ' pFeat is read one record ahead: the first feature is fetched before the loop and the
        ' next one at the top of each pass.
        For i = 1 To iCount
            dblSum = dblSum + pFeat.Value(iFldIdx)
            pFeat = Nothing
            pFeat = pFCursor.NextFeature

            pStepProgressor.Position = i
            pStepProgressor.Message = "Reading record " & Str(i) & ". Sum =" & Str(dblSum)
            pStepProgressor.Step()
            pStepProgressor.Show()
            'Pretend it is doing something!
            '******************************************

            Dim Start As Object
            Start = Microsoft.VisualBasic.DateAndTime.Timer
            ' Each record waits vValue (0.5 s), with DoEvents keeping ArcMap responsive, so 250
            ' records take about 125 s.
            While Microsoft.VisualBasic.DateAndTime.Timer < Start + vValue
                System.Windows.Forms.Application.DoEvents()    'Allow other processes to execute
            End While
            '******************************************
        Next i
        pStepProgressor.Hide()

    End Sub

#End Region

#Region "Utility Module for ResizeArray"

    ''' <summary>
    ''' inputArray is ByRef and is ReDimmed in place, so the caller's variable holds the shortened
    ''' array as well as the return value.
    ''' </summary>
    Public Function ResizeArray(ByRef inputArray As Object) As Object

        '***************************************************************************
        'Purpose:       Resizes any array passed to it
        'Dependancys:
        'Globals:       None
        'SubRoutines:   None
        'Functions:     None
        'Objects:       None
        'Return:        Resized Array
        'Create Date:   04/07/1999
        'Mod#:          000

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:    inputArray array with num elements to resize
        'Success:       Array resized
        'Failure:       not resized
        'Objects:

        '***************************************************************************

        Dim n As Short
        Dim InactiveFlag As Object

        ' n reaches the upper bound. For bounds 0 to 9, n = 9 - 0 = 9, so indices 0
        ' to 9 are scanned.
        n = UBound(inputArray) - LBound(inputArray)     'Automatically knows lowbound
        For i = 0 To n
            If IsNothing(inputArray(i)) Then
                Exit For
            End If
        Next i
        ' Cuts the array just before the first Nothing element. If the first Nothing is at index 3
        ' of a 0-to-9 array, the result runs 0 to 2. If index 0 is Nothing, i - 1 is -1 and the
        ' result is empty.
        ReDim Preserve inputArray(i - 1)

        ResizeArray = inputArray    'Passes array back to main

    End Function

#End Region

#Region "Utility Module for Check File Format and Location check and JetEngine"

    Function LocationSupportsAccess(ByRef sContainer As String) As Boolean

        '***************************************************************************

        'Purpose:       Simple check of suffix '.mdb' of container
        'Dependencys:
        'Objects:       None
        'Subroutines:   None
        'Functions:     None
        'Return:        Boolean answer to whether location supports Access
        'Create Date:   04/30/1999
        'Mod#:          017

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:        sContainer      File path to be tested for Access extension
        'Success:       Return Boolean if Access or not in query
        'Failure:       FALSE
        'Objects:       None

        '***************************************************************************
        On Error GoTo fin

        ' Matches ".mdb" anywhere in the path, ignoring case. "C:\a.mdb\fc" and "C:\A.MDB" both
        ' give True.
        LocationSupportsAccess = (InStr(1, sContainer, ".mdb", CompareMethod.Text) > 0)
        Exit Function
fin:
        LocationSupportsAccess = False  'Default to Failure
    End Function

    Function LocationSupportsRasters(ByRef sContainer As String) As Boolean

        '***************************************************************************
        'Purpose:       Support raster datasets
        'Dependencys:   IsCoverage, LocationSupportsAccess, LocationSupportsSDE
        'Objects:       None
        'Subroutines:   None
        'Functions:     None
        'Return:        Boolean of Raster support
        'Create Date:   04/29/1999
        'Mod#:          017

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:        sContainer          Location for checking
        'Success:       Boolean Answer
        'Failure:       FALSE
        'Objects:

        '***************************************************************************

        On Error GoTo fin
        ' A location supports rasters when it is none of a coverage, an .mdb path or a path
        ' starting with "Database". The TIN and shapefile checks use the same rule.
        LocationSupportsRasters = Not IsCoverage(sContainer) And _
            Not LocationSupportsAccess(sContainer) And Not LocationSupportsSDE(sContainer)

        Exit Function
fin:
        LocationSupportsRasters = False
    End Function

    Function LocationSupportsTins(ByRef sContainer As String) As Boolean
        '***************************************************************************

        'Purpose:       Map Shapefiles, database files, coverages
        '               Tins are different ... cant convert to coverages or SDEs yet
        'Dependencys:   IsCoverage, LocationSupportsAccess, LocationSupportsSDE
        'Objects:
        'Subroutines:   None
        'Functions:     None
        'Return:
        'Create Date:   04/29/1999
        'Mod#:          017

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:        sContainer      Name of parent location
        'Success:       Return Boolean value ( OK or not )
        'Failure:       FALSE
        'Objects:

        '***************************************************************************
        On Error GoTo fin

        LocationSupportsTins = Not IsCoverage(sContainer) And Not LocationSupportsAccess(sContainer) And Not LocationSupportsSDE(sContainer)
        Exit Function

fin:
        LocationSupportsTins = False
    End Function

    Function LocationSupportsSDE(ByRef sContainer As String) As Boolean
        '***************************************************************************
        'Purpose:       Queries if SDE workspaces are supported at the specified location
        'Dependencys:
        'Objects:
        'Subroutines:   None
        'Functions:     None
        'Return:        Boolean of SDE supporting location
        'Create Date:   04/30/1999
        'Mod#:          017

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Parameters:    sContainer      Location to be queried for SDE support
        'Success:       Returns Boolean
        'Failure:       FALSE
        'Objects:

        '***************************************************************************
        On Error GoTo fin

        ' True only when the path begins with "Database", with that exact case.
        LocationSupportsSDE = (InStr(sContainer, "Database") = 1)
        Exit Function
fin:
        LocationSupportsSDE = False
    End Function

    Function LocationSupportsShapefiles(ByRef sContainer As String) As Boolean
        '***************************************************************************

        'Purpose:       Queries if shapefiles supported in selected location
        'Dependencys:
        'Objects:
        'Subroutines:   None
        'Functions:     None
        'Return:        Boolean result of shapefile query
        'Create Date:   04/30/1999
        'Mod#:          017

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE
        'Params:        sContainer      Path to query
        'Success:       Returns boolean result
        'Failure:       FALSE
        'Objects:

        '***************************************************************************

        On Error GoTo fin

        LocationSupportsShapefiles = Not IsCoverage(sContainer) And (Not LocationSupportsAccess(sContainer) And Not LocationSupportsSDE(sContainer))
        Exit Function
fin:
        LocationSupportsShapefiles = False
    End Function

    Function IsCoverage(ByRef sContainer As String) As Boolean
        '***************************************************************************
        'Purpose:       Query for existence of coverage at specified location
        'Dependencys:   FileDir, FileName
        'Objects:       DataSourceFile (ArcInfoWorkspaceFactory)
        'Subroutines:   None
        'Functions:     None
        'Return:        Boolean existence at location
        'Create Date:   04/29/1999
        'Mod#:          017

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:    sContainer      Path to be queried for Coverage
        'Success:   Returns Boolean result
        'Failure:   FALSE
        'Objects:   IFeatureDataset

        '***************************************************************************
        On Error GoTo fin

        Dim pDSet As IFeatureDataset
        Dim pFWS As IFeatureWorkspace
        Dim pWSF As IWorkspaceFactory
        Dim sFileDir, sFileName As String

        sFileDir = FileDir(sContainer)
        sFileName = FileName(sContainer, False)

        ' Each call opens the directory as an ArcInfo workspace. The Supports checks call this
        ' function, so every one of them touches the disk.
        pWSF = New ArcInfoWorkspaceFactory
        pFWS = pWSF.OpenFromFile(sFileDir, 0)
        ' Coverages are opened by name alone because they have no workspace extension.
        pDSet = pFWS.OpenFeatureDataset(sFileName)      'No workspace extension on coverages

        IsCoverage = Not pDSet Is Nothing
        Exit Function
fin:
        ' Resume Next carries on past a failed open. pDSet stays Nothing, and the function returns
        ' False.
        Resume Next
    End Function

    Function GetLastBrowseLocation() As String
        '***************************************************************************
        'Purpose:       returns a string containing the shell's most recent registry location
        'Dependancys: None
        'Globals:       None
        'SubRoutines:   None
        'Functions:     None
        'Objects:       WScript.Shell
        'Return:        String containing last browsing location
        'Create Date:
        'Mod#:          000

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE

        'Params:        None
        'Success:
        'Failure:       returns "Catalog" on error
        'Objects:       Shell

        '***************************************************************************
        On Error GoTo fin

        Dim MyShell As Object
        MyShell = CreateObject("WScript.Shell")             'Create shell object to interrogate machine
        ' A missing value makes RegRead raise an error, which leads to the "Catalog" fallback.
        GetLastBrowseLocation = MyShell.RegRead("HKEY_CURRENT_USER\Software\ESRI\ArcCatalog\Settings\LastBrowseLocation")
        'Return most recent open location
        Exit Function
fin:
        GetLastBrowseLocation = "Catalog"                   'Return name that causes catalog to open in current location

    End Function

#End Region

#Region "Utility Module"

    Function ReadProjectKey() As String

        'TP Title: ReadProjectPath - Registry Read Project Path String
        'DP Summary:
        'Dependancys: None
        'Globals: None
        'SubRoutines: None
        'Functions: None
        'Objects: WScript.Shell

        'Return: String of the current project path or "ERR"
        'Date: 08/21/2000
        'Mod#: 

        'Revision History:
        'Date        Mod#      Modifed By      Modification Made
        '           001                         add
        'Params:    None
        'Success: 
        'Failure: Returns "ERR" on failure
        'Objects:
        'Class Modules called:
        'DP End

        On Error GoTo fin

        Dim MyShell As Object

        MyShell = CreateObject("WScript.Shell") ' Create shell object to interrogate the registry
        ReadProjectKey = MyShell.RegRead("HKEY_CURRENT_USER\Software\ArcGISSWAT\CurrentProject")

        Exit Function
fin:
        ' A missing value or a failure to create the shell returns "ERR", not an empty string, so
        ' callers test for that text.
        ReadProjectKey = "ERR"

    End Function

    Function WriteProjectKey(ByRef sGDBPath As String) As Boolean

        'TP Title: WriteProjectPath - Registry Write Project Path
        'DP Summary: Writes the current project Path to the PROJKEY
        'Dependancys:
        'Globals: PROJKEY
        'SubRoutines:
        'Functions: None
        'Objects: WScript.Shell
        'File I/O: None

        'Return: Boolean True=success, FALSE = failure
        'Date: 08/21/2000
        'Mod#: 000

        'Revision History:
        'Date        Mod#      Modifed By      Modification Made
        '           001                         add
        'Params: sGDBPath String containing the path of the mdb
        'Success: True
        'Failure: FALSE
        'Objects: WScript.Shell
        'Class Modules called:None
        'DP End

        On Error GoTo fin

        Dim MyShell As Object

        MyShell = CreateObject("WScript.Shell") 'Create shell object to interrogate machine
        ' The path has no trailing backslash, so RegWrite sets a value named CurrentProject rather
        ' than a key. ReadProjectKey reads the same path, and the two paths must stay identical.
        MyShell.RegWrite("HKEY_CURRENT_USER\Software\ArcGISSWAT\CurrentProject", sGDBPath) 'Set key to current path for interchange
        WriteProjectKey = True
        Exit Function

fin:
        WriteProjectKey = False
    End Function


    ''' <summary>
    ''' Runs under On Error Resume Next, so a failing delete is skipped and the function goes on to
    ''' the next step.
    ''' </summary>
    Function WS_DeleteFile(ByRef pApp As IApplication, ByRef sDir As String, ByRef sName As String, Optional ByRef pSrcL As ILayer = Nothing) As Boolean

        '***************************************************************************
        'Puprose:       delete a file or layer or dataset
        'Objects:       Scripting.FileSystemObject - direct manipulation of the file or folder
        '               ESRI.ArcGIS.Geodatabase.IDataset and ESRI.ArcGIS.Geodatabase.IEnumDataset - dataset based manipulation
        '               ESRI.ArcGIS.Carto.ILayer - ESRI map layer access
        'Subroutines:   WS_OpenDataset, IMap.DeleteLayer method(ArcMap object)
        'Functions:     None
        'Return:        Boolean
        'Create Date:   04/05/2005
        'Mod#:          I_05

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE


        'Params:    pApp    [in] An ArcMap ESRI.ArcGIS.Framework.IApplication object
        '           sDir    [in] is a directory i.e. workspace
        '           sName   [in] is a dataset name

        'Success:
        'Failure:

        '***************************************************************************

        On Error Resume Next

        Dim pFSO As Scripting.FileSystemObject
        Dim pDS, pDS2, pTDS As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pEnumDS As ESRI.ArcGIS.Geodatabase.IEnumDataset
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pL As ESRI.ArcGIS.Carto.ILayer

        Dim bDelLayer As Boolean
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pDS = WS_OpenDataset(sDir, sName)
        ' pDS is Nothing when the open fails. In that case both TypeOf tests are False, and
        ' control reaches the fallback branch.
        If TypeOf pDS Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            pFClass = pDS
            If Not pFClass Is Nothing Then
                ' The map layer is removed before the dataset is deleted.
                If Not (pSrcL Is Nothing) Then pMap.DeleteLayer(pSrcL)

                'delete the dataset
                pDS = pFClass
                pDS.Delete()
                WS_DeleteFile = True
                pDS = Nothing
                Exit Function
            End If
        ElseIf TypeOf pDS Is ESRI.ArcGIS.Geodatabase.IRasterDataset Then
            If Not pDS Is Nothing Then
                If Not (pSrcL Is Nothing) Then pMap.DeleteLayer(pSrcL)
                pDS.Delete()
                WS_DeleteFile = True
                pDS = Nothing
                Exit Function
            End If
        ElseIf (pDS Is Nothing Or sDir = "") And Not IsNothing(pSrcL) Then
            pDS2 = pSrcL
            pEnumDS = pDS2.Workspace.Datasets(esriDatasetType.esriDTFeatureClass)
            pTDS = pEnumDS.Next
            Do Until pTDS Is Nothing
                If pTDS.BrowseName = sName Then
                    Err.Clear()
                    pTDS.Delete()
                    If Err.Number = 0 Then
                        WS_DeleteFile = True
                        Exit Function
                    End If
                    Exit Do
                End If
                pTDS = pEnumDS.Next
            Loop

            pDS2 = Nothing
            pEnumDS = Nothing
            pTDS = Nothing
        End If

        pFSO = New Scripting.FileSystemObjectClass
        ' Matching a file here requires sName to include any extension, because the path is just
        ' sDir, a backslash and sName.
        If pFSO.FolderExists(sDir & "\" & sName) Or pFSO.FileExists(sDir & "\" & sName) Then
            If pFSO.FolderExists(sDir & "\" & sName) Then
                pFSO.DeleteFolder(sDir & "\" & sName)
            Else
                pFSO.DeleteFile(sDir & "\" & sName)
            End If
            WS_DeleteFile = True
            Exit Function
        End If

        pDS = Nothing
        pMxDoc = Nothing
        pMap = Nothing
        pL = Nothing

        ' Reaching this point means nothing matched sName or the delete failed, so False is
        ' returned.
        WS_DeleteFile = False
        Exit Function

    End Function

    Function WS_Deletedataset(ByRef pApp As IApplication, ByRef pDS As ESRI.ArcGIS.Geodatabase.IDataset) As Boolean

        '***************************************************************************
        'Puprose:       delete a layer or dataset
        'Objects:       ESRI.ArcGIS.Geodatabase.IDataset - small library, layer must be a standalone file
        '               ESRI.ArcGIS.Carto.ILayer - ESRI layer access
        'Subroutines:   WS_DeleteFile ( deleting dataset object for arcmap )
        'Functions:     None
        'Return:        Boolean
        'Create Date:   04/07/2003
        'Mod#:          001

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE


        'Params:    pApp    [in] An ArcMap ESRI.ArcGIS.Framework.IApplication object
        '           pDS     [in] is a dataset object

        'Success:
        'Failure:

        '***************************************************************************
        On Error GoTo errHandler

        Dim pL As ESRI.ArcGIS.Carto.ILayer
        ' A Nothing dataset returns False without a message.
        If pDS Is Nothing Then Exit Function
        ' The workspace PathName and the dataset Name become sDir and sName for WS_DeleteFile.
        If WS_DeleteFile(pApp, pDS.Workspace.PathName, pDS.Name) = False Then
            pDS.Delete()
        End If

        WS_Deletedataset = True

        Exit Function
errHandler:
        MsgBox(Err.Description, , "Error Number: " & Err.Number)
        WS_Deletedataset = False

    End Function

#End Region

    Function WS_DeleteClass(ByRef pSrceFL As IFeatureLayer, Optional ByRef sClassName As String = "") As Boolean

        '***************************************************************************
        'Puprose:       delete a feature class from a geodatabase
        'Objects:       ESRI.ArcGIS.Geodatabase.IDataset - small library, layer must be a standalone file
        'Subroutines:   None
        'Functions:     None
        'Return:        Boolean
        'Create Date:   04/07/2003
        'Mod#:          00_3

        'Revision History:
        'Date      Mod#    Modified By         MODIFICATION MADE
        '08/08/2005 amd3                       advancement
        'Params:    pSrceFL     [in] An ESRI.ArcGIS.Carto.IFeatureLayer
        '           sClassName  [in] is the name of the feature class to delete (empty deletes all)

        'Success:   True
        'Failure:   False

        '***************************************************************************
        On Error GoTo errHandler

        Dim pDS As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pEnumDS As ESRI.ArcGIS.Geodatabase.IEnumDataset

        ' The layer is cast to IDataset to reach its workspace.
        pDS = pSrceFL
        pEnumDS = pDS.Workspace.Datasets(esriDatasetType.esriDTFeatureClass)
        pDS = pEnumDS.Next
        Do Until pDS Is Nothing
            ' An empty sClassName deletes every feature class in the layer's workspace, including
            ' the layer's own.
            If sClassName = "" Then
                pDS.Delete()
            Else
                ' The = comparison is case-sensitive under the default binary compare. Only the
                ' first matching class is deleted.
                If pDS.BrowseName = sClassName Then
                    pDS.Delete()
                    Exit Do
                End If
            End If
            pDS = pEnumDS.Next
        Loop

        pDS = Nothing
        pEnumDS = Nothing
        WS_DeleteClass = True
        Exit Function
errHandler:

    End Function


 End Module
End Namespace
