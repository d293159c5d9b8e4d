' Helpers for ArcMap feature data and editing: sorting and searching feature layers, clipping a
' layer into a shapefile, drawing an envelope as a polygon feature, copying selected features into
' a new feature class, and setting the editor's target layer and snapping. The copy path starts in
' Feature_CreateFromSelected or Feature_CreateFromSelected2. These turn a feature class or layer
' into a layer and a selection set, then pass both to
' Feature_CreateFeatureClassFromSelectedFeature2, which settles the output name, creates the
' target class in an Access geodatabase and hands each selected shape to Feature_InsertFeature. A
' name clash is settled in one of two ways, chosen by bNewOutName: the existing dataset is
' deleted, or numbers are appended until the name is free. The routines share no module state;
' each works only on the ArcObjects passed to it.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports System
Imports System.Math
Imports System.Drawing.Color
Imports Microsoft.VisualBasic
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SpatialAnalyst
Imports System.Runtime.InteropServices

Partial Module mUtil
#Region "Features"

    '===========================================================================
    ' feature_sort( pSrceFL, pSortQFlt, sSortFieldName, bSortAscending, bSortSensitive ) As ICursor
    '---------------------------------------------------------------------------
    ' Sorts the feature class of the specified feature layer on the specified
    ' field, using the given query filter, sort order and case sensitivity,
    ' and returns the sorted rows.
    '---------------------------------------------------------------------------
    ' NOTE: Make sure the field name is in the same case as stored in the
    ' spatial database.
    '===========================================================================
    Public Function feature_sort(ByRef pSrceFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pSortQFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter, ByRef sSortFieldName As Object, ByRef bSortAscending As Boolean, ByRef bSortSensitive As Boolean) As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pTableSort As ESRI.ArcGIS.Geodatabase.ITableSort

        ' A fresh TableSort is configured for each call, so settings from one sort never carry
        ' into another.
        pTableSort = New ESRI.ArcGIS.Geodatabase.TableSort
        With pTableSort
            ' Fields takes a comma-separated field list. The same name is the key for the
            ' per-field ascending and case-sensitive settings, so it must match the stored field
            ' name exactly.
            .Fields = sSortFieldName
            .set_Ascending(sSortFieldName, bSortAscending)
            .set_CaseSensitive(sSortFieldName, bSortSensitive)
        End With
        'Set its QueryFilter property to the filter we want and set the TableSort's
        ' Table property to the layer's feature class.
        pTableSort.QueryFilter = pSortQFlt
        ' The filter and the table must both be set before Sort runs. The filter limits which rows
        ' of the layer's feature class are sorted.
        pTableSort.Table = pSrceFL.FeatureClass
        'Call the sort method to sort the table based on the query filter and the field to
        ' sort by.
        pTableSort.Sort(Nothing)
        ' Rows is read only after Sort has run, and gives a cursor over the filtered rows in
        ' sorted order. Nothing was passed to Sort, so no progress is reported.
        feature_sort = pTableSort.Rows
    End Function

    '===========================================================================
    ' feature_findSamePoint( Layer, srce_point) As IFeature
    '---------------------------------------------------------------------------
    ' Iterates through and finds the point(s) in Layer that compare equally with 
    ' srce_point.
    '---------------------------------------------------------------------------
    ' Sample Call:
    '---------------------------------------------------------------------------
    ' Dim pPointTest As IPoint
    ' Dim pFPoint As IFeature
    '
    ' ' instantiate a new point
    ' pPointTest = New Point
    ' ' fill with coordinates
    ' pPointTest.PutCoords(pPoint.X + 5, pPoint.Y + 5)
    '
    ' pFPoint = feature_findSamePoint(m_FCLeftOuterCrossingsBuffer, pPointTest)
    '
    ' REMARKS: For this function to work properly the layer being searched MUST be a
    ' simple feature layer. Not much checking is done. Also if more than one 
    ' point compares equally with the source point ( not likely ), only the first
    ' one will be returned
    '---------------------------------------------------------------------------
    Public Function feature_findSamePoint(ByRef pFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pSrcePnt As ESRI.ArcGIS.Geometry.IPoint) As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pTestFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pTestPnt As ESRI.ArcGIS.Geometry.IPoint

        ' A Nothing filter with recycling off visits every feature, and each one comes back as its
        ' own object. The matching feature therefore stays valid after the loop ends.
        pFCursor = pFL.Search(Nothing, False)
        pTestFeat = pFCursor.NextFeature

        Do While Not pTestFeat Is Nothing
            ' The shape copy is assigned to an IPoint, so the layer is expected to hold point
            ' features.
            pTestPnt = pTestFeat.ShapeCopy
            ' Compare returns 0 when both points have equal coordinates. The search stops at the
            ' first such feature, so later duplicates are never seen.
            If pSrcePnt.Compare(pTestPnt) = 0 Then
                Exit Do
            End If
            pTestFeat = pFCursor.NextFeature
        Loop
        ' If no point matched, the cursor ran out and left pTestFeat as Nothing, so the caller
        ' receives Nothing.
        feature_findSamePoint = pTestFeat
    End Function

#End Region

#Region "Operations"
    Public Function feature_Clip(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pInputFeatlayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pMaskFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef PATHNAME As String, ByRef OutName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pBasicGeoprocessor As ESRI.ArcGIS.Carto.IBasicGeoprocessor
        Dim pOutFeatClas As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pMaskTab As ESRI.ArcGIS.Geodatabase.ITable
        Dim pInTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pInFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pWSName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        Dim pOutDSName As ESRI.ArcGIS.Geodatabase.IDatasetName
        Dim pOutFCName As ESRI.ArcGIS.Geodatabase.IFeatureClassName
        Dim dClusterTolerance As Double
        Dim sMsg As String

        pMxDoc = pApp.Document

      'Get the input table
        '
        pInTable = pInputFeatlayer
        pInFeatCls = pInputFeatlayer.FeatureClass
        '
      'Get the mask table
        '
        pMaskTab = pMaskFL
        '
        If (pInTable Is Nothing) Then
            ' If either table is Nothing, a message is shown and pOutFeatClas is never assigned,
            ' so the function returns Nothing.
            sMsg = "Table QI failed"
            MsgBox(sMsg)
        ElseIf (pMaskTab Is Nothing) Then
            sMsg = "Table QI failed"
            MsgBox(sMsg)

        Else
            'Specify the output feature class name and properties
            '
            pOutFCName = New FeatureClassName
            ' The output is a simple feature class with the input's shape type. For example,
            ' clipping a polyline layer yields a polyline shapefile.
            With pOutFCName
                .FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                .ShapeFieldName = "Shape"
                .ShapeType = pInFeatCls.ShapeType
            End With

            'Specify the output workspace
            '
            pWSName = New WorkspaceName
            ' The shapefile factory makes PATHNAME a folder, and OutName becomes the shapefile
            ' name inside it.
            pWSName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapeFileWorkspaceFactory.1"
            pWSName.PathName = PATHNAME
            '
            'Set the output DatasetName to the FCName and WSName
            '
            pOutDSName = pOutFCName
            pOutDSName.Name = OutName
            pOutDSName.WorkspaceName = pWSName

            'Set the parameters
            '
            dClusterTolerance = 0

            'Create the GP tool
            '
            pBasicGeoprocessor = New ESRI.ArcGIS.Carto.BasicGeoprocessor
            'Do the clip
            '
            pOutFeatClas = pBasicGeoprocessor.Clip(pInTable, False, pMaskTab, False, dClusterTolerance, pOutFCName)

        End If
        ' Holds the new shapefile from Clip. Both selection flags were False, so every feature of
        ' both layers took part, with a zero cluster tolerance.
        feature_Clip = pOutFeatClas

    End Function

    Function Feature_CreatePolygonFeatures(ByRef pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef pExtent As ESRI.ArcGIS.Geometry.IEnvelope) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        ' Create a new feature.
        Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
        ' The feature is created first and receives its shape at the end. It is written only when
        ' Store runs.
        pFeature = pFeatureClass.CreateFeature

        ' Instantiate a point and polygon, populate it with coordinates, then set it in the feature.
        Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
        pPoint = New ESRI.ArcGIS.Geometry.Point
        Dim pPolygon As ESRI.ArcGIS.Geometry.IPointCollection

        pPolygon = New ESRI.ArcGIS.Geometry.Polygon
        ' Corners are added lower-left, lower-right, upper-right, upper-left. An extent of X 0..10
        ' and Y 0..5 gives (0,0), (10,0), (10,5), (0,5).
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

        Dim pTopo As ESRI.ArcGIS.Geometry.ITopologicalOperator
        pTopo = pPolygon
        ' Simplify makes the four-point ring topologically valid, for example in its orientation,
        ' before it becomes the feature's shape.
        pTopo.Simplify()

        pFeature.Shape = pTopo

        ' Store the new feature.
        pFeature.Store()

        ' Returns the feature class that was passed in, not the new feature.
        Feature_CreatePolygonFeatures = pFeatureClass
    End Function


    Public Function Feature_CreateFeatureClassFromSelectedFeature(ByRef pSrceFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pTargetFDS As ESRI.ArcGIS.Geodatabase.IFeatureDataset, ByRef strPathName As String, ByRef sOutName As String, ByRef pSelset As ESRI.ArcGIS.Geodatabase.ISelectionSet, Optional ByRef bNewOutName As Object = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        ' Any failure jumps to L2, which shows a message. The result is then Nothing, because it
        ' is assigned only after the copy loop.
        On Error GoTo L2
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pEnumDataset As ESRI.ArcGIS.Geodatabase.IEnumDataset
        Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
        Dim pFeatureWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pSrceFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pTargetFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pWorkspaceName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        Dim pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pGeom As ESRI.ArcGIS.Geometry.IGeometry
        Dim pFeatureCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pPropertySet As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pSrceFlds As ESRI.ArcGIS.Geodatabase.IFields
        Dim pUID As ESRI.ArcGIS.esriSystem.IUID
        Dim iCount As Short

        pSrceFC = pSrceFL.FeatureClass
        ' The layer is cast to IDataset to reach the workspace that holds the source data. New
        ' classes placed beside the source are created there.
        pDataset = pSrceFL
        pFeatureWS = pDataset.Workspace

        ' An empty output name ends the function before anything is created, and the function
        ' returns Nothing.
        If sOutName = "" Then Exit Function
        pSrceFlds = pSrceFL.FeatureClass.Fields

        If pTargetFDS Is Nothing Then
            If pSrceFC.FeatureDataset Is Nothing Then
                ' Without bNewOutName, a feature class of the same name in the source workspace is
                ' deleted, so the create call below can reuse that name.
                If Not bNewOutName Then
                    pEnumDataset = CType(pFeatureWS, IWorkspace).Datasets(esriDatasetType.esriDTFeatureClass)
                    pDataset = pEnumDataset.Next

                    Do Until pDataset Is Nothing
                        If pDataset.BrowseName = sOutName Then
                            pDataset.Delete()
                            Exit Do
                        End If
                        pDataset = pEnumDataset.Next
                    Loop
                Else
                    ' With bNewOutName, the enumeration restarts after each rename and stops only
                    ' when a full pass finds no match. Str adds a leading space to non-negative
                    ' numbers, and the suffixes build on each other: roads becomes roads 0, then
                    ' roads 0 1.
                    Do
                        pEnumDataset = CType(pFeatureWS, IWorkspace).Datasets(esriDatasetType.esriDTFeatureClass)
                        pDataset = pEnumDataset.Next

                        Do Until pDataset Is Nothing
                            If pDataset.BrowseName = sOutName Then
                                sOutName = sOutName & Str(iCount)
                                iCount = iCount + 1
                                Exit Do
                            End If
                            pDataset = pEnumDataset.Next
                        Loop
                    Loop Until pDataset Is Nothing
                End If
                ' The new class gets the source fields and shape field name, default class IDs and
                ' an empty configuration keyword.
                pTargetFC = pFeatureWS.CreateFeatureClass(sOutName, pSrceFlds, Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, pSrceFC.ShapeFieldName, "")
            Else
                pDataset = pSrceFC
                If pDataset.Workspace.PathName = "" Then
                    MsgBox(" Cannot find path")
                End If

                ' When the source sits in a feature dataset, WS_GetUniqueFileName picks the name
                ' from strPathName, and the class is created inside that same feature dataset.
                sOutName = WS_GetUniqueFileName(strPathName, sOutName, "")
                pTargetFC = pSrceFC.FeatureDataset.CreateFeatureClass(sOutName, pSrceFlds, Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, pSrceFC.ShapeFieldName, "")

            End If
        ElseIf Not pTargetFDS Is Nothing Then
            ' When a target feature dataset is given, clashes are checked only among its subsets,
            ' using the same delete-or-rename rule as above.
            If Not bNewOutName Then
                pEnumDataset = pTargetFDS.Subsets
                pDataset = pEnumDataset.Next

                Do Until pDataset Is Nothing
                    If pDataset.BrowseName = sOutName Then
                        pDataset.Delete()
                        Exit Do
                    End If
                    pDataset = pEnumDataset.Next
                Loop
            Else
                Do
                    pEnumDataset = pTargetFDS.Subsets
                    pDataset = pEnumDataset.Next

                    Do Until pDataset Is Nothing
                        If pDataset.BrowseName = sOutName Then
                            sOutName = sOutName & Str(iCount)
                            iCount = iCount + 1
                            Exit Do
                        End If
                        pDataset = pEnumDataset.Next
                    Loop
                Loop Until pDataset Is Nothing
            End If

            pWorkspace = pTargetFDS.Workspace

            ' Get its workspace name

            pDataset = pTargetFDS.Workspace
            pWorkspaceName = pDataset.FullName

            ' Create a PropertySet and set its properties
            pPropertySet = New ESRI.ArcGIS.esriSystem.PropertySet
            pPropertySet.SetProperty("DATABASE", strPathName)

            ' Set up the WorkspaceFactoryProgID
            pWorkspaceName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"

            ' Create a UID 
            pUID = New ESRI.ArcGIS.esriSystem.UID
            ' This UID names the geodatabase Feature class, which is used as the class ID for rows
            ' of the new feature class.
            pUID.Value = "esriGeoDatabase.Feature"

            pTargetFC = pTargetFDS.CreateFeatureClass(sOutName, pSrceFlds, pUID, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, pSrceFC.ShapeFieldName, "")
        End If


        pSelectionSet = pSelset
        ' Search with a Nothing filter and recycling off returns every selected feature, each as a
        ' separate object, through the ByRef cursor argument.
        pSelectionSet.Search(Nothing, False, pFeatureCursor)
        pFeat = pFeatureCursor.NextFeature

        Do While Not pFeat Is Nothing
            pGeom = pFeat.ShapeCopy
            ' Each selected feature is handed to Feature_InsertFeature together with a copy of its
            ' shape, the target class and a True flag.
            Feature_InsertFeature(pFeat, pTargetFC, pGeom, True)
            pFeat = pFeatureCursor.NextFeature
        Loop

        Feature_CreateFeatureClassFromSelectedFeature = pTargetFC

        Exit Function
L2:
        MsgBox("An error occurred. Check that the shapefile specified doesn't already exist.")
    End Function

    '***************************************************************************
    ' Name: Feature_CreateFromSelected
    '
    ' Inputs: IDataset - pSrceDataset: The feature class or feature layer to
    '                                  select from.
    '         IQueryFilter - QFlt, esriSelectionResultEnum - eSelResult,
    '         Boolean - justOne, IWorkspace - pSelectContainer: Used to
    '                                  select the features of pSrceDataset.
    '         String - OutPath
    '         String - OutName
    '         Boolean - bNewOutName
    '
    ' Outputs: IFeatureClass
    '
    ' Description: Creates a new feature class in OutPath folder (or geodatabase)
    '              as Outname AND copies the selected features from pSrceDataset 
    '        into the new feature class
    '
    '***************************************************************************
    Public Function Feature_CreateFromSelected(ByVal pSrceDataset As ESRI.ArcGIS.Geodatabase.IDataset, _
                                               ByRef QFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter, _
                                               ByRef eSelResult As ESRI.ArcGIS.Carto.esriSelectionResultEnum, _
                                               ByRef justOne As Boolean, _
                                               ByRef pSelectContainer As ESRI.ArcGIS.Geodatabase.IWorkspace, _
                                               ByRef OutPath As String, _
                                               ByRef OutName As String, _
                                               ByRef bNewOutName As Boolean) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pSelset As ESRI.ArcGIS.Geodatabase.ISelectionSet

        ' The selection is built from the filter, result mode, justOne flag and pSelectContainer
        ' before any output is created.
        pSelset = Sel_GetQueriedFeatureSelectionSet(pSrceDataset, _
                                                   QFlt, eSelResult, _
                                                   justOne, "", _
                                                   pSelectContainer)

        ' A bare feature class is wrapped as a layer because the copy routine reads from a layer.
        ' Any other dataset type leaves pLayer as Nothing.
        If TypeOf pSrceDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            pLayer = conv_FeatureClassToFeatureLayer(pSrceDataset)
        ElseIf TypeOf pSrceDataset Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            pLayer = pSrceDataset
        End If

        ' The selection set, path, name and rename flag go straight to
        ' Feature_CreateFeatureClassFromSelectedFeature2, and its result is returned unchanged.
        Feature_CreateFromSelected = Feature_CreateFeatureClassFromSelectedFeature2(pLayer, OutPath, OutName, pSelset, bNewOutName)

        ' Releasing these references lets the COM objects be freed once the copy has finished.
        pLayer = Nothing
        pSelset = Nothing

    End Function

    Public Function Feature_CreateFromSelected2(ByRef pSrceDataset As ESRI.ArcGIS.Geodatabase.IDataset, ByRef pSelset As ESRI.ArcGIS.Geodatabase.ISelectionSet, ByRef OutPath As String, ByRef OutName As String, ByRef bNewOutName As Boolean) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass

        ' This works like Feature_CreateFromSelected, except that the caller supplies a ready
        ' selection set instead of a query.
        If TypeOf pSrceDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            pFC = pSrceDataset
            pLayer = conv_FeatureClassToFeatureLayer(pFC)
            pSrceDataset = pFC
        ElseIf TypeOf pSrceDataset Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            pLayer = pSrceDataset
        End If

        Feature_CreateFromSelected2 = Feature_CreateFeatureClassFromSelectedFeature2(pLayer, OutPath, OutName, pSelset, bNewOutName)

        pLayer = Nothing
        ' pSelset is ByRef, so clearing it here also sets the caller's variable to Nothing.
        pSelset = Nothing
    End Function

    Public Function Feature_CreateFeatureClassFromSelectedFeature2(ByRef pSrceFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef strPathName As String, ByRef sOutName As String, ByRef pSelset As ESRI.ArcGIS.Geodatabase.ISelectionSet, Optional ByRef bNewOutName As Object = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        ' Any failure jumps to L1 and shows a message. The result stays Nothing, because it is
        ' assigned only after the copy loop.
        On Error GoTo L1
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pExistDataset As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pFS As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pSrceFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pTargetFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatureWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pWorkspaceName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        Dim pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pGeom As ESRI.ArcGIS.Geometry.IGeometry
        Dim pFeatureCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pPropertySet As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim pSrceFlds As ESRI.ArcGIS.Geodatabase.IFields
        Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
        Dim pEnumGeodatabaseDatasets As ESRI.ArcGIS.Geodatabase.IEnumDataset
        Dim pUID As ESRI.ArcGIS.esriSystem.IUID
        ' Held as Object, so the suffix arithmetic is late-bound. It counts up from 0.
        Dim iCount As Object = 0


        pSrceFC = pSrceFL.FeatureClass
        pDataset = pSrceFL
        ' pFeatureWS points at the source workspace at first, but it is replaced by the target
        ' geodatabase before the class is created.
        pFeatureWS = pDataset.Workspace

        If sOutName = "" Then Exit Function
        pSrceFlds = pSrceFL.FeatureClass.Fields
        ' The output always goes into the Access geodatabase opened from strPathName, whatever
        ' workspace the source data lives in.
        pWorkspace = WS_OpenAccessDatabase(strPathName)
        ' Only feature classes at the geodatabase root are enumerated, so classes inside feature
        ' datasets are not checked for clashes.
        pEnumGeodatabaseDatasets = pWorkspace.Datasets(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass)


        If pSrceFC.FeatureDataset Is Nothing Then
            ' Without bNewOutName, a root feature class with the output name is deleted, so the
            ' name can be reused.
            If Not bNewOutName Then
                pExistDataset = pEnumGeodatabaseDatasets.Next
                Do Until pExistDataset Is Nothing
                    If pExistDataset.BrowseName = sOutName Then
                        pExistDataset.Delete()
                        Exit Do
                    End If
                    pExistDataset = pEnumGeodatabaseDatasets.Next
                Loop
            Else
                Do
                    ' Reset rewinds the same enumerator on each pass, so after a rename the whole
                    ' list is checked again from its start.
                    pEnumGeodatabaseDatasets.Reset()
                    pExistDataset = pEnumGeodatabaseDatasets.Next
                    Do Until pExistDataset Is Nothing
                        If pExistDataset.BrowseName = sOutName Then
                            sOutName = sOutName & Str(iCount)
                            iCount = iCount + 1
                            Exit Do
                        End If
                        pExistDataset = pEnumGeodatabaseDatasets.Next
                    Loop
                Loop Until pExistDataset Is Nothing
            End If

        Else
            pDataset = pSrceFC
            If pDataset.Workspace.PathName = "" Then
                MsgBox(" Cannot find path")
            End If
            ' When the source sits in a feature dataset, no clash check is made against the
            ' geodatabase; WS_GetUniqueFileName picks the name from strPathName instead.
            sOutName = WS_GetUniqueFileName(strPathName, sOutName, "")
        End If

        pFeatureWS = pWorkspace

        ' Get its workspace name
        pDataset = pFeatureWS
        pWorkspaceName = pDataset.FullName

        ' Create a PropertySet and set its properties
        pPropertySet = New ESRI.ArcGIS.esriSystem.PropertySet
        pPropertySet.SetProperty("DATABASE", strPathName)

        ' Set up the WorkspaceFactoryProgID
        pWorkspaceName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
        ' Create a UID 
        pUID = New ESRI.ArcGIS.esriSystem.UID
        ' This UID names the geodatabase Feature class, which is used as the class ID for rows of
        ' the new class.
        pUID.Value = "esriGeoDatabase.Feature"


        ' The class is created at the geodatabase root with the source fields and shape field
        ' name.
        pTargetFC = pFeatureWS.CreateFeatureClass(sOutName, pSrceFlds, pUID, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, pSrceFC.ShapeFieldName, "")

        ' If no selection set is given, every feature of the source layer is selected, replacing
        ' that layer's current selection. As a result, the whole class is copied.
        If pSelset Is Nothing Then
            pFS = pSrceFL
            pFS.SelectFeatures(Nothing, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)
            pSelset = pFS.SelectionSet
        End If

        pSelectionSet = pSelset
        pSelectionSet.Search(Nothing, False, pFeatureCursor)
        pFeat = pFeatureCursor.NextFeature

        Do While Not pFeat Is Nothing
            pGeom = pFeat.ShapeCopy
            ' Each feature is handed to Feature_InsertFeature together with a copy of its shape
            ' and the target class.
            Feature_InsertFeature(pFeat, pTargetFC, pGeom, True)
            pFeat = pFeatureCursor.NextFeature
        Loop

        Feature_CreateFeatureClassFromSelectedFeature2 = pTargetFC

        Exit Function
L1:
        MsgBox("An error occurred. Check that the shapefile specified doesn't already exist.")
    End Function

    ''' <summary>
    ''' Afterwards the editor holds exactly one snap agent: a feature snap on the target layer's
    ''' class.
    ''' </summary>
    Public Sub Editor_SetSnapAgent(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pEditor As ESRI.ArcGIS.Editor.IEditor, ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef eHitType As ESRI.ArcGIS.Geometry.esriGeometryHitPartType, ByRef eSnapTolUnit As ESRI.ArcGIS.Editor.esriSnapToleranceUnits, ByRef dblSnapTol As Double)
        Dim pEditLayer As ESRI.ArcGIS.Editor.IEditLayers
        Dim pFSnapAgent As ESRI.ArcGIS.Editor.IFeatureSnapAgent
        Dim pSnapEnv As ESRI.ArcGIS.Editor.ISnapEnvironment

        pEditLayer = pEditor
        pSnapEnv = pEditor
        ' Clearing first removes all other snap agents, so afterwards only the target layer is
        ' snapped to.
        pSnapEnv.ClearSnapAgents()
        pFSnapAgent = New ESRI.ArcGIS.Editor.FeatureSnap

        ' This will set layer to end-point layer 
        pEditLayer.SetCurrentLayer(pTargetFL, 0)
        ' SetCurrentLayer with subtype 0 must run first, because the agent's feature class is read
        ' back from the editor's current layer.
        pFSnapAgent.FeatureClass = pEditLayer.CurrentLayer.FeatureClass
        ' The hit type decides which part of the geometry is snapped to, for example vertices,
        ' edges or endpoints.
        pFSnapAgent.HitType = eHitType
        pSnapEnv.AddSnapAgent(pFSnapAgent)
        ' The tolerance is measured in eSnapTolUnit, so a dblSnapTol of 10 means 10 pixels or 10
        ' map units, depending on that unit.
        pSnapEnv.SnapToleranceUnits = eSnapTolUnit
        pSnapEnv.SnapTolerance = dblSnapTol
    End Sub

    Public Sub Editor_SetSketchLayer(ByRef pEditor As ESRI.ArcGIS.Editor.IEditor, ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer)
        Dim pEditLayer As ESRI.ArcGIS.Editor.IEditLayers
        Dim pSketchOp As ESRI.ArcGIS.Editor.ISketchOperation

        ' Making pTargetFL the current layer with subtype 0 sends new sketches into that layer.
        ' The local references are released afterwards.
        pEditLayer = pEditor

        ' This will set layer to end-point layer 
        pEditLayer.SetCurrentLayer(pTargetFL, 0)
        pEditLayer = Nothing
        pSketchOp = Nothing
    End Sub

    Public Sub Editor_SetMySnapAgentFeatureClass(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        ' Resume Next lets the routine continue past a missing editor extension or any failing
        ' call, without raising an error.
        On Error Resume Next
        Dim pUID As ESRI.ArcGIS.esriSystem.UID
        Dim pEditor As ESRI.ArcGIS.Editor.IEditor
        Dim pEditLayer As ESRI.ArcGIS.Editor.IEditLayers
        Dim pSnapEnv As ESRI.ArcGIS.Editor.ISnapEnvironment
        Dim pSnapAgent As ESRI.ArcGIS.Editor.ISnapAgent
        Dim st As String
        Dim iCount As Short

        pUID = New ESRI.ArcGIS.esriSystem.UID
        pUID.Value = "esriEditor.Editor"
        ' The editor is found by its class ID string, then cast to its edit-layer and
        ' snap-environment interfaces.
        pEditor = pApp.FindExtensionByCLSID(pUID)
        pEditLayer = pEditor
        pSnapEnv = pEditor
        ' Each snap agent is visited by index, from 0 to SnapAgentCount - 1, and its name is read.
        For iCount = 0 To pSnapEnv.SnapAgentCount - 1
            pSnapAgent = pSnapEnv.SnapAgent(iCount)
            st = UCase(pSnapAgent.Name)
            If pSnapAgent.Name = UCase("Perpendicular to sketch") Then
            End If
        Next iCount
    End Sub


#End Region
End Module
