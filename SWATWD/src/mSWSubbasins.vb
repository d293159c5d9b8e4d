' Delineates watersheds from pour points, numbers subbasin polygons and fills their attribute
' fields from rasters and flow-path segments. The two ExtractWatershedFromPoint functions turn
' pour points into a raster, can snap them to high flow accumulation, and run Watershed over a
' flow direction grid. SetGridCode and SetGridCode2 write the GRIDCODE values that SetParameters
' later copies into Subbasin. SetParameters also uses GRIDCODE to match each polygon to its zonal
' slope row and to its flow-path segments. SetParameters finds its target fields by the names
' AddField creates, so AddField has to run on the class first. DeleteUnnecessaryWatershed removes
' watershed polygons whose label point falls inside an inland lake feature.
Imports System.Runtime.InteropServices
Imports System.IO
Imports OleDb
Imports Microsoft.Win32
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.GeoAnalyst
Module mSWSubbasins
    ''' <summary>
    ''' get the values in initial subbasin raster 
    ''' </summary>
    ''' <param name="pRL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInitialGridCode(ByRef pRL As IRasterLayer) As Object
        Dim j As Short
        Dim varRows As Object
        
        Dim pFeat As IFeature
        varRows = GetFieldValue(pRL, "Value")
        ' GetFieldValue leaves index 0 unused, so j is the last index. Only the element at index 1
        ' is tested. When it is 0, each later element moves down one slot and the top slot is
        ' trimmed, so the zero entry is dropped and the order of the rest is kept. For example,
        ' indices 1..4 holding 0,3,5,7 give j = 4, and indices 1..3 end holding 3,5,7.
        j = UBound(varRows) - LBound(varRows)
        ' With a single value of 0, j is 1, the loop does not run and the ReDim leaves only the
        ' unused slot at index 0, so no grid codes are returned.
        If varRows(1) = 0 Then
            For i = 1 To j - 1
                varRows(i) = varRows(i + 1)
            Next
            ReDim Preserve varRows(j - 1)
        End If
        GetInitialGridCode = varRows
    End Function
    ''' <summary>
    ''' save the subbasin ID to grid code
    ''' </summary>
    ''' <param name="pFL"></param>
    ''' <remarks></remarks>
    Public Sub SetGridCode(ByRef pFL As IFeatureLayer)
        Dim intGC As Integer, intOID As Integer
        Dim pFtCur As IFeatureCursor
        Dim pFeat As IFeature
        ' Every feature is visited through a non-recycling cursor, and each row is stored on its
        ' own.
        pFtCur = pFL.Search(Nothing, False)
        pFeat = pFtCur.NextFeature
        ' Both field indices are read from the first feature before the loop, so the layer must
        ' hold at least one feature.
        intOID = pFeat.Fields.FindField("ObjectID")
        intGC = pFeat.Fields.FindField("GRIDCODE")
        Do Until pFeat Is Nothing
            ' GRIDCODE takes the feature's ObjectID, so the codes are unique but can have gaps.
            ' For example, ObjectIDs 1, 2 and 5 give GRIDCODE values 1, 2 and 5.
            pFeat.Value(intGC) = pFeat.Value(intOID)
            pFeat.Store()
            pFeat = pFtCur.NextFeature
        Loop
    End Sub
    ''' <summary>
    ''' set grid code
    ''' </summary>
    ''' <param name="pFL"></param>
    ''' <param name="pPtFL"></param>
    ''' <remarks></remarks>
    Public Sub SetGridCode2(ByRef pFL As IFeatureLayer, ByRef pPtFL As IFeatureLayer)
        ' Renumbers GRIDCODE in three passes. Polygons under a 'W' or 'I' point are first marked
        ' with -9999. All unmarked polygons are then numbered from 1, and the marked ones continue
        ' the same count, so they always get the highest codes.
        Dim intGC As Integer
        Dim pQFlt As IQueryFilter
        Dim pFtCur As IFeatureCursor
        Dim pFeat As IFeature, pPT As IPoint, pFeat2 As IFeature
        pQFlt = New QueryFilter
        ' Only points whose TYPE is 'W' or 'I' mark a polygon. A polygon hit by several such
        ' points is just marked again with the same value.
        pQFlt.WhereClause = "TYPE= 'W' or TYPE= 'I'"
        pFtCur = pPtFL.Search(pQFlt, False)
        pFeat = pFtCur.NextFeature
        Do Until pFeat Is Nothing
            pPT = pFeat.Shape
            ' The polygon in pFL that is returned for the point's location is the one marked. A
            ' point that lands on no polygon leaves nothing marked.
            pFeat2 = ExtractFeatureFromOnePoint(pFL, pPT)
            If Not pFeat2 Is Nothing Then
                pFeat2.Value(pFeat2.Fields.FindField("GRIDCODE")) = -9999
                pFeat2.Store()
            End If
            pFeat = pFtCur.NextFeature
        Loop
        ' Worked case: with 5 polygons of which 2 were marked, the unmarked three get 1, 2 and 3
        ' here and the marked two get 4 and 5 below.
        pQFlt.WhereClause = "GRIDCODE <> -9999"
        pFtCur = pFL.Search(pQFlt, False)
        pFeat = pFtCur.NextFeature
        ' The index is read from the first unmarked feature, so at least one polygon must remain
        ' unmarked.
        intGC = pFeat.Fields.FindField("GRIDCODE")
        Dim i As Integer = 0
        Do Until pFeat Is Nothing
            i = i + 1
            pFeat.Value(intGC) = i
            pFeat.Store()
            pFeat = pFtCur.NextFeature
        Loop
        pQFlt.WhereClause = "GRIDCODE = -9999"
        pFtCur = pFL.Search(pQFlt, False)
        pFeat = pFtCur.NextFeature
        ' This guard skips the last pass when no polygon was marked. Because i is not reset, the
        ' final codes stay contiguous from 1 to the feature count.
        If Not pFeat Is Nothing Then
            intGC = pFeat.Fields.FindField("GRIDCODE")
            Do Until pFeat Is Nothing
                i = i + 1
                pFeat.Value(intGC) = i
                pFeat.Store()
                pFeat = pFtCur.NextFeature
            Loop
        End If
    End Sub
    ''' <summary>
    ''' extract watershed geodataset from points of quality stations and river intakes
    ''' </summary>
    ''' <param name="pApp"></param>
    ''' <param name="pFlowAcc"></param>
    ''' <param name="pFlowDir"></param>
    ''' <param name="pPointCol"></param>
    ''' <param name="bUseSnap"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExtractWatershedFromPoint(ByRef pApp As IApplication, ByRef pFlowAcc As IGeoDataset, ByRef pFlowDir As IGeoDataset, ByRef pPointCol As IPointCollection, Optional ByRef bUseSnap As Boolean = True) As IGeoDataset
        ' Pour points pass through three raster steps: extraction, optional snapping and
        ' Watershed. The view and table of contents are refreshed afterwards, and the result is
        ' returned without being added to the map.
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pActiveView As IActiveView
        Dim pExtractionOp As IExtractionOp
        Dim pGeoDataset As IGeoDataset, pGsD As IGeoDataset
        Dim pHydroOp As IHydrologyOp, snapGDS As IGeoDataset
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim resol As Double, pProp As IRasterProps, res As Object
        pActiveView = pMxDoc.ActiveView
        pExtractionOp = New RasterExtractionOp
        ' Only flow accumulation cells at the given points are kept, so the extracted cells act as
        ' the pour points.
        pGsD = pExtractionOp.Points(pFlowAcc, pPointCol, True)
        pHydroOp = New RasterHydrologyOp
        pProp = pFlowAcc
        res = pProp.MeanCellSize.X
        pProp = Nothing
        If bUseSnap = True Then
            ' Snapping here always uses a distance of 0, unlike ExtractWatershedFromPoint2, which
            ' passes SnapDist.
            snapGDS = pHydroOp.SnapPourPoint(pGsD, pFlowAcc, 0)
        Else
            snapGDS = pGsD
        End If
        ' Watershed follows the flow direction grid from each cell down to a pour point and labels
        ' the cell with that pour point's value.
        pGeoDataset = pHydroOp.Watershed(pFlowDir, snapGDS)
        ExtractWatershedFromPoint = pGeoDataset
        pActiveView.Refresh()
        pMxDoc.UpdateContents()
        pMap = Nothing
        pActiveView = Nothing
        pMxDoc = Nothing
        pGsD = Nothing
        snapGDS = Nothing
        pGeoDataset = Nothing
        pExtractionOp = Nothing
        pHydroOp = Nothing
        res = Nothing
        ' Because pPointCol is ByRef, setting it to Nothing also clears the caller's variable.
        pPointCol = Nothing
    End Function
    ''' <summary>
    ''' extract watershed from point shapfiel of outlets
    ''' </summary>
    ''' <param name="pApp"></param>
    ''' <param name="pFlowAcc">flow accumulation</param>
    ''' <param name="pFlowDir">flow direction</param>
    ''' <param name="pOutletFL">point feature layer of outlets</param>
    ''' <param name="pQFlt">filter for select outflow containing other outlets</param>
    ''' <param name="bUseSnap">if apply snap to nearest streamline</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExtractWatershedFromPoint2(ByRef pApp As IApplication, ByRef pFlowAcc As IGeoDataset, ByRef pFlowDir As IGeoDataset, ByRef pOutletFL As IFeatureLayer, ByRef pQFlt As IQueryFilter, ByRef pEnv As IRasterAnalysisEnvironment, Optional ByRef bUseSnap As Boolean = True, Optional ByRef SnapDist As Double = 0) As IGeoDataset
        ' Unlike ExtractWatershedFromPoint, the pour points come from a filtered outlet feature
        ' class. They are rasterized with pEnv, and the snap distance comes from the caller.
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pActiveView As IActiveView
        Dim pExtractionOp As IExtractionOp
        Dim pGeoDataset As IGeoDataset, pGsD As IGeoDataset
        Dim pHydroOp As IHydrologyOp, snapGDS As IGeoDataset
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pActiveView = pMxDoc.ActiveView
        pExtractionOp = New RasterExtractionOp
        'use IFeatureClassDescriptor to describe a featureclass, then convert to raster
        Dim fcDes As IFeatureClassDescriptor = New FeatureClassDescriptor
        ' Initialize it with the outlet featureclass and the filter
        fcDes.Create(pOutletFL.FeatureClass, pQFlt, "POINTID")
        Dim rch As IRasterConvertHelper = New RasterConvertHelper
        Dim ogds As IGeoDataset = rch.ToRaster1(fcDes, "GRID", pEnv)
        pHydroOp = New RasterHydrologyOp
        Dim pProp As IRasterProps, res As Object
        pProp = pFlowAcc
        res = pProp.MeanCellSize.X
        pProp = Nothing
        If bUseSnap = True Then
            ' SnapDist defaults to 0 and is handed to SnapPourPoint unchanged.
            snapGDS = pHydroOp.SnapPourPoint(ogds, pFlowAcc, SnapDist)
        Else
            snapGDS = ogds
        End If
        pGeoDataset = pHydroOp.Watershed(pFlowDir, snapGDS)
        ExtractWatershedFromPoint2 = pGeoDataset
        pActiveView.Refresh()
        pMxDoc.UpdateContents()
        pMap = Nothing
        pActiveView = Nothing
        pMxDoc = Nothing
        ogds = Nothing
        snapGDS = Nothing
        pGeoDataset = Nothing
        pExtractionOp = Nothing
        pHydroOp = Nothing
        res = Nothing
        fcDes = Nothing
        rch = Nothing
    End Function
    'add field to subbasin featureclass
    Public Sub AddField(ByRef pFL As IFeatureLayer)
        ' An error in any statement is ignored and execution goes on with the next one, so a
        ' failed field or index addition does not stop the remaining ones.
        On Error Resume Next
        Dim pFCls As IFeatureClass
        Dim pFlds2 As IFields
        Dim pFld As IField
        Dim pIdx As IIndex, pIdx2 As IIndex
        Dim pFldsEd As IFieldsEdit, pIdxEd As IIndexEdit
        pFCls = pFL.FeatureClass
        Call Table_AddField(pFCls, "Subbasin", True, esriFieldType.esriFieldTypeInteger, 5, 0, 0)
        Call Table_AddField(pFCls, "Area", True, esriFieldType.esriFieldTypeDouble, 15, 0, 0)
        Call Table_AddField(pFCls, "Slo1", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "Len1", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "Sll", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "Csl", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "Wid1", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "Dep1", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "Lat", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "Long_", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "Elev", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "ElevMin", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "ElevMax", True, esriFieldType.esriFieldTypeDouble, 10, 0, 0)
        Call Table_AddField(pFCls, "Bname", True, esriFieldType.esriFieldTypeString, 10, 0, 0)
        pFlds2 = New Fields
        pFldsEd = pFlds2
        ' A one-field attribute index named SubIndex is built on the Subbasin field added above.
        pFldsEd.FieldCount = 1
        pFld = pFCls.Fields.Field(pFCls.FindField("SUBBASIN"))
        pFldsEd.Field(0) = pFld
        pIdx = New Index
        pIdxEd = pIdx
        pIdxEd.Fields = pFlds2
        pIdxEd.Name = "SubIndex"
        pFCls.AddIndex(pIdx)
        pFCls = Nothing
    End Sub
    ''' <summary>
    ''' set parameters to subbasin featureclass
    ''' </summary>
    ''' <param name="pApp"></param>
    ''' <param name="pHEFL">featurelayer of hydroEdge</param>
    ''' <param name="pDEMRL">DEM rasterlayer</param>
    ''' <param name="pFlowDirGDS">flow direction geodataset</param>
    ''' <param name="pMPFL">outlets and monitoring point feature class</param>
    ''' <param name="pSBFL">subbasin feature class</param>
    ''' <param name="pWS">workspace for new files</param>
    ''' <param name="dblXYFactor">xy factor</param>
    ''' <param name="dblZFactor">z factor</param>
    ''' <param name="dblCellSize">cellsize</param>
    ''' <param name="pSBR">subbasin raster dataset, grid of subbasin</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetParameters(ByRef pApp As IApplication, ByRef pHEFL As IFeatureLayer, ByRef pDEMRL As IRasterLayer, ByRef pFlowDirGDS As IGeoDataset, _
                                  ByRef pMPFL As IFeatureLayer, ByRef pSBFL As IFeatureLayer, ByRef pWS As SWWorkspace, _
                                  ByRef dblXYFactor As Double, ByRef dblZFactor As Double, ByRef dblCellSize As Double, ByRef pSBR As IGeoDataset)
4:      On Error GoTo ErrHandle
        Dim pSBFC As IFeatureClass, TotalNum As Integer, pFlds As IFields
        Dim dblPerimeter As Object, PolygonArea As Double, PolygonCentX As Double, PolygonCentY As Double
        Dim sngSlope As Double, dblSlopeLen As Double, gridValue As Integer
        Dim pBasin As IFeature, pSBCur As IFeatureCursor, sngMaxLat As Double, sngMaxLong As Double
        Dim firstFldInd, sllFldInd, slo1FldInd, wid1FldInd, dep1FldInd, latFldInd, longFldInd, elevFldInd, SBFldInd, gcFldInd, lenFldInd, slFldInd, areaFldInd, iMean, fromFldInd, toFldInd As Integer
        Dim lpFL As IFeatureLayer, lpFC As IFeatureClass
        Dim HEFtCur As IFeatureCursor, hasName As Boolean
        Dim pGridWS As IRasterWorkspace2, strWSname As String
        Dim pPoly As IArea, sngMaxElev As Object
        Dim dblElevMax As Double, dblElevMin As Double, intTO_Node As Integer
        Dim strSlopeFN As String, strUpSbF As String
        Dim pRasAO As IConversionOp
        Dim pPolyline As IPolyline, pRasOp As IRaster
        Dim pEnumVertex As IEnumVertex, pCenterPoint As IPoint
        Dim aLine As ILine
        Dim strFN As String, pTbl As ITable, pRAEnv As IRasterAnalysisEnvironment, pSlopeTbl As ITable, pTblSort As ITableSort
        Dim dblSumLength As Double
        Dim pMonitorlFL As IFeatureLayer, pMonitorlFC As IFeatureClass, pSubRaster As IRaster, pMonitorSelSet As ISelectionSet
        Dim ipt As Integer, strFDName As String, slpTmp As IFeatureLayer
        Dim pSR As ISpatialReference, prec As Double
        Dim pFS As IFeatureSelection
        Dim pFCsT As IFeatureClass
        Dim HEFC1 As IFeatureClass
        Dim pPDS As IPointCollection
        Dim dblDeltaX As Double, dblDeltaY As Double, sngLen As Double
        Dim dblDistance As Double, pPT As IPoint, pPtCol As IPointCollection
        Dim sngChannelLength As Double
        Dim pFC1 As IFeatureClass, pFtCur5 As IFeatureCursor, pFeat3 As IFeature, pMPDS As IGeoDataset, pUpCur As IFeatureCursor, pFeature As IFeature
        Dim pNewHEFL As IFeatureLayer, strWhere As String, pHEFC1 As IFeatureClass, pData As IDataset
        Dim pSpatiaFilter As ISpatialFilter, pFlt3 As IQueryFilter, ncol As Integer, fID As Integer
        Dim sngArea As Double, dblMagicArea As Double, sngDEMZ As Object, sngSlopeLen As Double, dblAreaFactor As Double
        Dim sngSbCentX As Double, sngSbCentY As Double, pPoint As IPoint, strRasterFN As String, ipfFID As Integer
        Dim iUslFnode As Integer, iDsLC As Integer, sngSlope1 As Double, sngUslC As Double, sngDsLZ As Double, sngElev As Double
        Dim weight As Double, sngDownArea As Double, sngUpArea As Double, sngOutFlowLen As Double, sngNewTNODE As Double
        Dim strSubbasinFN As String, p As IRaster, n As Integer, UslFnodeFID As Integer
        Dim aSR As ISpatialReference, sngAreads As Double, iDsLen As Integer
        Dim pGCS As IGeographicCoordinateSystem, sngDsLen As Double
        Dim pMCol As IGeometryCollection, sngArea2 As Double, sngSum As Double, sngZ As Double, ilsp As Integer
        Dim pGDS As IGeoDataset, sngSLP As Double, pRaster As IRaster2, sngSbCentLong As Double, sngSbCentLat As Double
        Dim pPolygon As IPolygon, pRelOp As IRelationalOperator, pProg As IStepProgressor, pOb As Object
        Dim pArray As IArray, pRIdObj As IRasterIdentifyObj, pRDS As IRasterDataset
        Dim pChannelPFL As IFeatureLayer, pChannelPFC As IFeatureClass, pChannelSDFC As IFeatureClass
        Dim pOutlet1 As IPoint, slpGDS As IGeoDataset, strChannelName As String
        Dim lenGDS As IGeoDataset, sngTempArea As Double, pTempFL As IFeatureLayer, pTempFC As IFeatureClass
        Dim pPID As IFeatureCursor, pSpatiaFilter2 As IQueryFilter, pFeat4 As IFeature, uslSubn As Integer
40:     dblAreaFactor = dblXYFactor ^ 2
42:     TotalNum = pSBFL.FeatureClass.FeatureCount(Nothing)
        'get field indexes of subbasin featureclass
44:     Dim pFlds1 As IFields = pSBFL.FeatureClass.Fields
45:     Dim pFldNmae As String = pFlds1.Field(0).Name
46:     firstFldInd = pFlds1.FindField(pFldNmae)
47:     gcFldInd = pFlds1.FindField("GRIDCODE")
48:     areaFldInd = pFlds1.FindField("Area")
49:     dep1FldInd = pFlds1.FindField("Dep1")
50:     wid1FldInd = pFlds1.FindField("Wid1")
51:     slo1FldInd = pFlds1.FindField("Slo1")
52:     sllFldInd = pFlds1.FindField("Sll")
53:     lenFldInd = pFlds1.FindField("Len1")
54:     slFldInd = pFlds1.FindField("Csl")
55:     latFldInd = pFlds1.FindField("Lat")
56:     longFldInd = pFlds1.FindField("Long_")
57:     SBFldInd = pFlds1.FindField("Subbasin")
58:     elevFldInd = pFlds1.FindField("Elev")
59:     pFlds1 = Nothing
63:     pRasAO = setRAOperator(mxeSAOp.mxeSAOpCVS, pRAEnv, pSBR, pWS.workspace(SWWorkspace.mxeSWWSType.mxeSWWSTypeRaster))


67:     pMonitorSelSet = sel_fselset(pMPFL, Nothing, esriSelectionResultEnum.esriSelectionResultNew, False, "Type = 'T' Or Type = 'O' Or Type= 'L' Or Type= 'M' or Type='W' or Type='I'", Nothing)
68:     pMonitorlFC = pWS.createFeatureclass(pMPFL, pMonitorSelSet, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFOUTLET, False)
69:     pMonitorlFL = cvs_fc2fl(pMonitorlFC)
71:     pApp.StatusBar.Message(0) = "Converting monitoring points featureclass to rasterdataset..."

74:     Dim pRConvHelper As IRasterConvertHelper = New RasterConvertHelper
        ' The selected monitoring and outlet points (types T, O, L, M, W, I) are rasterized with
        ' the environment passed through setRAOperator. The grid serves as the outlet raster for
        ' LongestFlowLength2.
        pSubRaster = pRConvHelper.ToRaster1(pMonitorlFL.FeatureClass, "GRID", pRAEnv)
76:     gxerl = 1
        Dim pLPFC As IFeatureClass, pLPFL As IFeatureLayer, longestFlowPathFC As IFeatureClass, pLPGDS As IGeoDataset
        Dim pLP As IDataset, channelSelectSet As ISelectionSet
        'get channel according to longest flow path
77:     If Not pFlowDirGDS Is Nothing Then
            ' Flow-path work happens only when a flow direction dataset is supplied. Without one,
            ' every subbasin gets 0 for Csl and Len1 further down.
            pApp.StatusBar.Message(0) = "Calculating longest flow path ..."
79:         pLPGDS = LongestFlowLength2(pApp, pFlowDirGDS, pSubRaster, pSBFL.FeatureClass)
80:         pLPFL = cvs_gds2fl(pLPGDS)
            ' The flow paths go first into a temporary "TempLFP" dataset in the output database.
            ' They are then copied into the workspace class, and the temporary dataset is deleted.
            pLP = fc_exportds(m_pApp, pLPFL.FeatureClass, m_wsnOutGDB, "TempLFP", Nothing, mxeProgIDType.mxeProgIDTypeAccess, False)
84:         pLPFC = pWS.export2ArcHydro(pLP, Nothing, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFLP, -1)
85:         pLPFL = pWS.createlayer(pLPFC, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFLP, True)
            ws_deletedataset(m_pApp, pLP)
            pLP = Nothing
            'setup longestpath grid code
88:         gxerl = "setup longestpath grid code.."
89:         SetLongestPathGridCode(pLPFL, pSBFL)
            ' Symbology for the longest-path layer comes from a layer file keyed on the Type
            ' field.
            Rend_ApplyLyrFile(pApp, pLPFL, "Type", strAppPath + "LayerFiles\LongestPath.lyr")
            pTbl = pLPFL.FeatureClass
        End If

100:    pApp.StatusBar.Message(0) = "Calculating slopes..."

        ' The Z-to-XY ratio serves as the slope z factor, so rise and run share one unit. For
        ' example, a Z factor of 0.3048 with an XY factor of 1 gives 0.3048.
        sngSlope = dblZFactor / dblXYFactor
101:    pSlopeTbl = getSlope(pApp, pWS.m_pGridWS, pDEMRL.Raster, pSBR, sngSlope)
103:    iMean = pSlopeTbl.Fields.FindField("mean")
104:    pApp.StatusBar.Message(0) = "Getting spatial reference of dem..."
105:    pGCS = sr_gcs(pDEMRL)
        '******************************************************************
108:    ipt = 1
        Dim pOutlet As IFeatureClass

        'calculate parameters for each subbasin featureclass

112:    pProg = setupProgressor(pApp, TotalNum)
113:    dblPerimeter = 0.001

115:    gxerl = 6

        Dim pHEFIdx As IIndex, pWhereFlt As IQueryFilter, pRel As IRelationalOperator
        Dim slpFound As Boolean, fCount As Integer, pFeat As IFeature, pNext As IFeature, toNode As Double
        Dim pFlt2 As IQueryFilter, eFeat As IFeature, aLine2 As ILine, pTemPTC As IPointCollection, pPT2 As IPoint
        Dim pPolyline2 As IPolyline, pEV As IEnumVertex
116:    pFlt2 = New QueryFilter
117:    HEFtCur = pSBFL.Search(Nothing, False)
118:    pBasin = HEFtCur.NextFeature
120:    Do Until pBasin Is Nothing
121:        Call onProcessing(pProg, ipt, "Calculating subbasin parameters...", 0.0001)
124:        pBasin.Value(SBFldInd) = pBasin.Value(gcFldInd)
            If pBasin.Value(SBFldInd) = 343 Then
                ipt = ipt
            End If
129:        pFlt2.WhereClause = "value =" & Str(pBasin.Value(gcFldInd))
            ' The zonal table's "value" field holds the zone values of pSBR, so GRIDCODE must
            ' match the subbasin raster's cell values. A polygon with no matching row gets a mean
            ' slope of 0.01.
            If Not pSlopeTbl.Search(pFlt2, True).NextRow Is Nothing Then
131:            pBasin.Value(slo1FldInd) = pSlopeTbl.Search(pFlt2, True).NextRow.Value(iMean)
            Else
                pBasin.Value(slo1FldInd) = 0.01
            End If

133:        If Not pFlowDirGDS Is Nothing Then
                'calculate channel and longest flow length between each subbasin

                'get initial point
136:            pTblSort = New TableSort
137:            pFlt2.WhereClause = "GRID_CODE =" & Str(pBasin.Value(gcFldInd)) & " ORDER BY TO_NODE Desc"
139:            pFtCur5 = pLPFL.Search(pFlt2, False)
                ' Segments come first from the longest-flow-path layer. When that layer has none
                ' for this GRID_CODE, the hydro edge layer is searched with the same clause.
                pFeat4 = pFtCur5.NextFeature
141:            If pFeat4 Is Nothing Then
143:                pFtCur5 = pHEFL.Search(pFlt2, False)
144:                pFeat4 = pFtCur5.NextFeature
                    ' pTbl records which class supplied the start segment, so the node queries
                    ' below count and search within that same class.
                    pTbl = pHEFL.FeatureClass
                Else
                    pTbl = pLPFL.FeatureClass
                End If
                ' When neither layer has a segment for this GRID_CODE, the branch below writes 0
                ' for Csl and Len1.
                If Not pFeat4 Is Nothing Then
145:            fromFldInd = pFeat4.Fields.FindField("From_Node")
                toFldInd = pFeat4.Fields.FindField("To_Node")
                pFlt3 = New QueryFilter
                ' The outlet segment is found by walking the TO_NODE-descending cursor to the
                ' first segment whose To_Node is no segment's From_Node in this subbasin. For A
                ' (1→2) and B (2→3), B is tested first, no segment starts at 3, and B is chosen.
                Do Until pFeat4 Is Nothing
                    intTO_Node = pFeat4.Value(toFldInd)
                    pFlt3.WhereClause = "GRID_CODE = " & Str(pBasin.Value(gcFldInd)) & " AND From_Node = " & CStr(intTO_Node)
                    If pTbl.RowCount(pFlt3) = 0 Then Exit Do
                    pFeat4 = pFtCur5.NextFeature
                Loop

146:            pPtCol = pFeat4.ShapeCopy
147:            pEV = pPtCol.EnumVertices
148:            pEV.ResetToEnd()
149:            pEV.Previous(pPT, 0, 0)
151:            sngSlope1 = ExtractRasterValueFromOnePoint(pDEMRL, pPT)
152:            sngLen = 0
153:            If pBasin.Value(gcFldInd) = 51 Then
                    i = i
                End If
                ' The length starts with the outlet segment. Its last vertex already gave the
                ' downstream elevation in sngSlope1.
                pPolyline = pFeat4.ShapeCopy

                sngLen = sngLen + pPolyline.Length
                ' The walk goes upstream one segment at a time by matching To_Node to the current
                ' From_Node. At a confluence, only the first segment the cursor returns is
                ' followed. When no upstream segment exists, the first vertex of the current
                ' segment gives the upstream elevation.
                Do Until pFeat4 Is Nothing
                    pFlt3 = New QueryFilter
                    pFlt3.WhereClause = "GRID_CODE = " & Str(pBasin.Value(gcFldInd)) & " AND To_Node=" & Str(pFeat4.Value(fromFldInd))
                    ' The upstream search uses the same class as the start segment and stays within
                    ' this subbasin's GRID_CODE.
                    pUpCur = CType(pTbl, IFeatureClass).Search(pFlt3, True)
                    pFeature = pUpCur.NextFeature()
                    If pFeature Is Nothing Then
                        pEV = pPtCol.EnumVertices
                        pEV.Reset()
                        pEV.Next(pPT, 0, 0)
                        sngElev = ExtractRasterValueFromOnePoint(pDEMRL, pPT)
                        pFeat4 = Nothing
                        Exit Do
                    End If
                    pFeat4 = pFeature
                    pPolyline = pFeat4.ShapeCopy
                    pPtCol = pFeat4.ShapeCopy

                    ' The lengths add up in map units. For example, segments of 120, 80 and 50
                    ' give 250 before scaling by the XY factor.
                    sngLen = sngLen + pPolyline.Length
                Loop
                pUpCur = Nothing
                ' After the collection, the length is scaled to metres and Csl is set to (sngElev
                ' - sngSlope1) * dblZFactor / sngLen * 100. For example, 105 and 100 over 250 m
                ' give 2 percent, and any result of 0 or less is replaced by 0.1.
                System.GC.Collect()
185:            sngLen = sngLen * dblXYFactor
                '4, calculate slope
186:            pBasin.Value(slFldInd) = (sngElev - sngSlope1) * dblZFactor / sngLen * 100
187:            If pBasin.Value(slFldInd) <= 0 Then
188:                pBasin.Value(slFldInd) = 0.1
                End If
191:            pBasin.Value(lenFldInd) = sngLen
                Else
                    ' No segment exists for this grid code, so Csl and Len1 are written as 0.
                    pBasin.Value(slFldInd) = 0
                    pBasin.Value(lenFldInd) = 0
                End If
            Else
                ' Without a flow direction dataset, no channel is traced for any subbasin.
                pBasin.Value(slFldInd) = 0
                pBasin.Value(lenFldInd) = 0
            End If
194:        pPoly = pBasin.Shape

202:        PolygonArea = pPoly.Area * dblAreaFactor

203:        pBasin.Value(areaFldInd) = PolygonArea * 0.0001  'meter to hectare

205:        sngSlopeLen = pBasin.Value(slo1FldInd)
206:        pBasin.Value(wid1FldInd) = 1.29 * (PolygonArea * 0.000001) ^ 0.6
207:        pBasin.Value(dep1FldInd) = 0.13 * (PolygonArea * 0.000001) ^ 0.4
208:        If sngSlopeLen = 0 Then
                ' Just before this branch, Area is the polygon area times the XY factor squared,
                ' converted to hectares. Wid1 is 1.29·A^0.6 and Dep1 is 0.13·A^0.4, with A in km²,
                ' so 25 km² gives 2500 ha, Wid1 ≈ 8.90 and Dep1 ≈ 0.47. Sll is then picked from
                ' the Slo1 range, and a zero Slo1 also becomes 0.001.
                pBasin.Value(sllFldInd) = 121.91405059433099
                pBasin.Value(slo1FldInd) = 0.001
            ElseIf sngSlopeLen > 0 And sngSlopeLen < 2 Then
210:            pBasin.Value(sllFldInd) = 121.91405059433099
            ElseIf sngSlopeLen >= 2 And sngSlopeLen < 5 Then
212:            pBasin.Value(sllFldInd) = 91.43553794574824
            ElseIf sngSlopeLen >= 5 And sngSlopeLen < 12 Then
214:            pBasin.Value(sllFldInd) = 60.957025297165494
            ElseIf sngSlopeLen >= 12 And sngSlopeLen < 16 Then
216:            pBasin.Value(sllFldInd) = 24.3828101188662
            ElseIf sngSlopeLen >= 16 And sngSlopeLen < 20 Then
218:            pBasin.Value(sllFldInd) = 18.28710758914965
            ElseIf sngSlopeLen >= 20 And sngSlopeLen < 58 Then
220:            pBasin.Value(sllFldInd) = 15.239256324291373
            Else
222:            pBasin.Value(sllFldInd) = 9.143553794574824
            End If
            '2, calculate centroid
225:        pPoint = pPoly.Centroid
            ' A centroid can fall outside a concave polygon. In that case the label point, which
            ' lies inside, is used, so elevation and coordinates are sampled within the subbasin.
            pRelOp = pPoly
            If Not pRelOp.Contains(pPoint) Then
                pPoint = pPoly.LabelPoint
            End If
            '3, calculate Z
227:        sngDEMZ = ExtractRasterValueFromOnePoint(pDEMRL, pPoint)
            '5, calculate Lat & Long
229:        pBasin.Value(elevFldInd) = sngDEMZ * dblZFactor
231:        pPoint.Project(pGCS)
233:        pBasin.Value(latFldInd) = pPoint.Y
235:        pBasin.Value(longFldInd) = pPoint.X
239:        pPoint = Nothing
240:        pPDS = Nothing
241:        pPtCol = Nothing
242:        pFtCur5 = Nothing
243:        System.GC.Collect()
245:        pBasin.Store()
246:        pBasin = HEFtCur.NextFeature
247:        ipt = ipt + 1
        Loop
252:    pProg.Hide()
' Both normal completion and the error handler arrive here to release references. The function
' never assigns a return value, so it returns Nothing.
CleanUp:
        HEFtCur = Nothing
        pBasin = Nothing
        pGCS = Nothing
        pFS = Nothing
        pPoint = Nothing
        pPDS = Nothing
        pFlt2 = Nothing
        pPoly = Nothing
        pArray = Nothing
        pRIdObj = Nothing
        pOb = Nothing
        pRDS = Nothing
        pSubRaster = Nothing
        pLPFL = Nothing
        pLPGDS = Nothing
        pFtCur5 = Nothing
        pUpCur = Nothing
        pFeat4 = Nothing
        pFeature = Nothing
        pPolyline = Nothing
        pPtCol = Nothing
        pEV = Nothing
        pPT = Nothing
        pRasAO = Nothing
        pProg = Nothing
        Exit Function
ErrHandle:
        ' Err.Erl gives the last labelled statement reached. Once a subbasin is current, its
        ' GRIDCODE and the active where clause are added to the report.
        If pBasin Is Nothing Then
            ErrHandler(Err.Number, Err.Description, "mSubbains", "Setparameters", "Line: " & Err.Erl)
        Else
            ErrHandler(Err.Number, Err.Description, "mSubbains", "Setparameters", "Subbasin " & Str(pBasin.Value(gcFldInd)) & " Line: " & Err.Erl & " " & pFlt2.WhereClause)
            ' The values already written to the failing subbasin are saved. Control then jumps to
            ' CleanUp, so the remaining subbasins are not processed and the progressor is not
            ' hidden.
            pBasin.Store()
        End If
        GoTo CleanUp
    End Function
    ''' <summary>
    ''' calculate the zonal statistics of slope for each zone
    ''' </summary>
    ''' <param name="pApp"></param>
    ''' <param name="pGridWS"></param>
    ''' <param name="pSrceGDS"></param>
    ''' <param name="pZoneGDS"></param>
    ''' <param name="zFactor">if z linear unit different from XY, use this factor to set exag</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getSlope(ByRef pApp As IApplication, ByRef pGridWS As IWorkspace, ByRef pSrceGDS As IGeoDataset, ByRef pZoneGDS As IGeoDataset, ByRef zFactor As Object) As ITable
        Dim pGeoDataset1 As IGeoDataset, tempWS As String
        Dim pGeoDataset2 As IGeoDataset, pRasOp1 As IExtractionOp
        Dim pRSOp As ISurfaceOp, pZonalOp As IZonalOp
        Dim oldWP As IWorkspace, pSaveGDS As ISaveAs
        Dim pRasterAnaEnv As IRasterAnalysisEnvironment
        Dim bEnvSet As Boolean = False
        ' The grid workspace path is used only to build a unique name for the saved slope grid.
        tempWS = pGridWS.PathName
        On Error GoTo ErrHandle
        ' The new environment takes the minimum input cell size and the zone raster's extent. Set
        ' as the default, it applies to the operators created below. bEnvSet lets the error
        ' handler restore the previous default only when this step succeeded.
        pRasterAnaEnv = New RasterAnalysis
        pRasterAnaEnv.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvMinOf)
        pRasterAnaEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pZoneGDS, pZoneGDS)
        pRasterAnaEnv.SetAsNewDefaultEnvironment()
        bEnvSet = True
        pRSOp = New RasterSurfaceOp

        ' Slope is computed as percent rise, with zFactor scaling the elevation values.
        pGeoDataset2 = pRSOp.Slope(pSrceGDS, esriGeoAnalysisSlopeEnum.esriGeoAnalysisSlopePercentrise, zFactor)
        pZonalOp = New RasterZonalOp
        ' The returned table has one row per zone, with a "value" field holding the zone value and
        ' a "mean" field holding the mean slope. NoData slope cells are ignored. SetParameters
        ' reads both fields.
        getSlope = pZonalOp.ZonalStatisticsAsTable(pZoneGDS, pGeoDataset2, True)
        pRasOp1 = New RasterExtractionOp
        ' The slope raster is clipped to the zone raster and saved as a uniquely named GRID. This
        ' saved grid is not returned.
        pGeoDataset1 = pRasOp1.Raster(pGeoDataset2, pZoneGDS)
        Dim sourcefeaturename As String = ws_uniqueFilename(tempWS, "Slope", "")
        pSaveGDS = pGeoDataset1
        pGeoDataset1 = pSaveGDS.SaveAs(sourcefeaturename, pGridWS, "GRID")
        pRasterAnaEnv.RestoreToPreviousDefaultEnvironment()
        pRSOp = Nothing : pGeoDataset2 = Nothing : pGeoDataset1 = Nothing
        pZonalOp = Nothing : pRasOp1 = Nothing
        Exit Function
' On failure the function returns Nothing, so a caller that reads the table's fields fails in
' turn.
ErrHandle:
        ErrHandler(Err.Number, Err.Description, "mSWSubbasins", "getslope", gxerl)
        If bEnvSet Then pRasterAnaEnv.RestoreToPreviousDefaultEnvironment()
        Exit Function
    End Function
    ''' <summary>
    ''' delete unnecessary watershed within inland lake 
    ''' </summary>
    ''' <param name="pWSDFL">watershed delineation </param>
    ''' <param name="pInlandFL">inland lake</param>
    ''' <remarks></remarks>
    Public Sub DeleteUnnecessaryWatershed(ByRef pWSDFL As IFeatureLayer, ByRef pInlandFL As IFeatureLayer)
        Dim pFtCur As IFeatureCursor, pFeat As IFeature
        Dim pPT As IPoint, pArea As IArea
        Dim pFeat2 As IFeature
        pFtCur = pWSDFL.Search(Nothing, False)
        pFeat = pFtCur.NextFeature
        Do Until pFeat Is Nothing
            ' The label point of the shape copy always lies inside the polygon, unlike a centroid.
            ' That makes it a reliable probe for an overlapping lake.
            pArea = pFeat.ShapeCopy
            pPT = pArea.LabelPoint
            pFeat2 = ExtractFeatureFromOnePoint(pInlandFL, pPT)
            If Not pFeat2 Is Nothing Then
                ' A polygon is deleted as soon as any inland lake feature is found at its label
                ' point, while the cursor keeps moving through the remaining polygons.
                pFeat.Delete()
            End If
            pFeat2 = Nothing
            pFeat = pFtCur.NextFeature
        Loop
    End Sub

End Module
