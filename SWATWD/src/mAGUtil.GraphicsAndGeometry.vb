' Provides ArcMap helpers that buffer selected features into a new polygon shapefile or into map
' graphics, draw selected rectangle graphics, build rectangle polygons and line segments, recolour
' the focus map's data frame background, and run intersect and dissolve through BasicGeoprocessor.
' The t-prefixed routines gather inputs and pass them to the worker routines. Those inputs are the
' first layer of the focus map, the "mask" layer's area of interest, or the active view extent.
' All graphic work goes through the focus map's graphics container and ends with a partial
' refresh, while the geoprocessing functions name their output through a FeatureClassName bound to
' a workspace name.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SystemUI

Partial Module mAGUtil

    Public Sub tfeat_createBuffered(ByRef pApp As IApplication)
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim input_layer As IFeatureLayer
        input_layer = pMap.Layer(0)
        ' Buffers the selection of the map's first layer by 10 map units into a uniquely named
        ' shapefile in this folder.
        Dim sOutPathName As String = "C:\PROJECT\tWorkspace\shape"
        Dim sOutFileName As String = ws_uniqueFilename(sOutPathName, "buffered", "")

        feat_CreateBuffered(pApp, input_layer, sOutPathName, sOutFileName, 10)
    End Sub


    '13 Create Buffered feature layer from selected features in source featurelayer
    Public Sub feat_CreateBuffered(ByRef pApp As IApplication, ByRef pSrceFL As IFeatureLayer, ByRef OutPathName As String, ByRef OutFileName As String, ByRef BufferDistance As Object)
        Dim pMxDoc As ArcMapUI.IMxDocument
        Dim pActiveView As IActiveView
        Dim pEle As IElement
        Dim pSrceFeatClass As IFeatureClass
        Dim pSrceFeatSel As IFeatureSelection
        Dim pNewWSF As IWorkspaceFactory
        Dim pNewFWS As IFeatureWorkspace
        Dim pNewFeatClass As IFeatureClass
        Dim pNewFeature As IFeature
        Dim pSrceFeature As IFeature
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pMap As IMap
        Dim pNewFeatureLayer As IFeatureLayer
        Dim pBufferedPolygon As IPolygon
        Dim pASelection As ICursor
        Dim pTopoOp As ITopologicalOperator
        pMxDoc = pApp.Document
        pActiveView = pMxDoc.FocusMap
        pSrceFeatClass = pSrceFL.FeatureClass
        pSrceFeatSel = pSrceFL
        pMap = pMxDoc.FocusMap

        'create new shapefile
        pNewWSF = New ShapefileWorkspaceFactory
        pNewFWS = pNewWSF.OpenFromFile(OutPathName, 0)
        ' The new class holds polygons in the map's spatial reference, so buffers of points, lines
        ' or polygons all fit it.
        pNewFeatClass = ws_createShapefile3(pNewFWS, OutFileName, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon, pMap.SpatialReference, Nothing, Nothing)
        pGraphicsContainer = pMap

        'if no features selected do nothing
        If pMxDoc.FocusMap.SelectionCount = 0 Then Exit Sub

        ' A distance of zero gives no buffer, so the sub returns before any feature is written.
        If BufferDistance = 0 Or Not IsNumeric(BufferDistance) Then Exit Sub

        'buffer selected features
        pSrceFeatSel.SelectionSet.Search(Nothing, False, pASelection)
        pSrceFeature = pASelection.NextRow
        Do Until pSrceFeature Is Nothing
            ' The feature's geometry is treated as an ITopologicalOperator so that Buffer can be
            ' called on it.
            pTopoOp = pSrceFeature.Shape
            ' The element only carries the buffered geometry here and is never added to the
            ' graphics container.
            pEle = New PolygonElement
            ' The distance is passed as a Double, so a distance
            ' of 2.4 buffers by 2.4.
            pEle.Geometry = pTopoOp.Buffer(CDbl(BufferDistance))
            pBufferedPolygon = pEle.Geometry
            pNewFeature = pNewFeatClass.CreateFeature
            pNewFeature.Shape = pBufferedPolygon
            ' Store writes the new feature into the shapefile; without it the buffer shape is not
            ' saved.
            pNewFeature.Store()
            pSrceFeature = pASelection.NextRow
        Loop

        'Add feature layer
        pNewFeatureLayer = New FeatureLayer
        pNewFeatureLayer.FeatureClass = pNewFeatClass
        pNewFeatureLayer.Name = OutFileName
        ' The layer is named after the output file, so the table of contents shows the shapefile
        ' name.
        pMap.AddLayer(pNewFeatureLayer)

        pASelection = Nothing
        'UPGRADE_NOTE: Object pASelection may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        System.GC.Collect()

        'refresh active view
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
    End Sub

    Public Sub tgraphic_createBuffered(ByRef pApp As IApplication)
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim input_layer As IFeatureLayer
        input_layer = pMap.Layer(0)

        ' Draws buffers of the selection on the map's first layer as graphics, using a distance of
        ' 10 map units.
        graphic_CreateBuffered(pApp, input_layer, 10)
    End Sub

    '14. Create graphic (2D elements) from the selected feature(s) plus a buffer distance
    '    based on the selected feature(s) extent
    Public Sub graphic_CreateBuffered(ByRef pApp As IApplication, ByRef pSrceFL As IFeatureLayer, ByRef BufferDistance As Object)
        Dim pMxDoc As ArcMapUI.IMxDocument
        Dim pActiveView As IActiveView
        Dim pEle As IElement
        Dim pEnv As IEnvelope = Nothing
        Dim pSrceFeatClass As IFeatureClass
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pMap As IMap
        Dim pNewFeature As IFeature
        Dim pSrceFeatSel As IFeatureSelection
        Dim pASelection As ICursor
        Dim pPnt As IPoint
        Dim pTopoOp As ITopologicalOperator
        pMxDoc = pApp.Document
        pActiveView = pMxDoc.FocusMap
        pSrceFeatClass = pSrceFL.FeatureClass
        pSrceFeatSel = pSrceFL
        pMap = pMxDoc.FocusMap
        pGraphicsContainer = pMap

        'if no features selected do nothing
        If pMxDoc.FocusMap.SelectionCount = 0 Then Exit Sub

        If BufferDistance = 0 Or Not IsNumeric(BufferDistance) Then Exit Sub

        'buffer selected features
        pSrceFeatSel.SelectionSet.Search(Nothing, False, pASelection)
        pPnt = New ESRI.ArcGIS.Geometry.Point
        pPnt.PutCoords(0, 0)

        pNewFeature = pASelection.NextRow
        Do Until pNewFeature Is Nothing
            pTopoOp = pNewFeature.Shape
            pEle = New PolygonElement
            ' The distance is passed as a Double, as in feat_CreateBuffered.
            pEle.Geometry = pTopoOp.Buffer(CDbl(BufferDistance))
            pEnv = pEle.Geometry.Envelope
            ' Each buffer becomes its own element, so n selected features give n graphics that
            ' overlap where the buffers meet.
            pGraphicsContainer.AddElement(pEle, 0)
            pNewFeature = pASelection.NextRow
        Loop
        pASelection = Nothing
        'UPGRADE_NOTE: Object pASelection may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        System.GC.Collect()

        'refresh active view
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
    End Sub
    Public Sub tgraphic_create()
        Dim pApp As IApplication = m_pApp
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim layer_fn As String = "mask"
        Dim pMaskLayer As IRasterLayer
        Dim pEnv As IEnvelope
        Dim center_x As Single
        Dim center_y As Single
        Dim xsize As Single
        Dim ysize As Single

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        'QI to RasterLayer
        pMaskLayer = lyr_getByLayerName(layer_fn, pApp)
        ' The extent comes from the AreaOfInterest of the layer named "mask". Its midpoint and
        ' width and height then describe the same rectangle. For example, X 100 to 300 gives
        ' center_x 200 and xsize 200.
        pEnv = pMaskLayer.AreaOfInterest

        center_x = (pEnv.XMin + pEnv.XMax) / 2
        center_y = (pEnv.YMax + pEnv.YMin) / 2
        xsize = pEnv.XMax - pEnv.XMin
        ysize = pEnv.YMax - pEnv.YMin

        ' The new graphic therefore covers the mask layer's area of interest exactly.
        graphic_Create(pApp, center_x, center_y, xsize, ysize, 0)
    End Sub

    '15. Create a selected polygon graphic (2D element) from a center point and size
    Public Function graphic_Create(ByRef pApp As IApplication, ByRef center_x As Single, ByRef center_y As Single, ByRef xSize As Single, ByRef ySize As Single, ByRef BufferDistance As Object) As IElement
        Dim pMxDoc As ArcMapUI.IMxDocument
        Dim pActiveView As IActiveView
        Dim outElement As IElement
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pMap As IMap
        Dim pPoly As IPolygon
        Dim pGraphicsContainerSelect As IGraphicsContainerSelect
        pMxDoc = pApp.Document
        pActiveView = pMxDoc.FocusMap
        pMap = pMxDoc.FocusMap
        pGraphicsContainer = pMap
        pPoly = feat_GetPolygon(center_x, center_y, xSize, ySize)
        ' The polygon takes the map's spatial reference, so its coordinates are read in map units.
        pPoly.SpatialReference = pMap.SpatialReference
        outElement = New PolygonElement
        outElement.Geometry = pPoly
        pGraphicsContainer.AddElement(outElement, 0)
        pGraphicsContainerSelect = pGraphicsContainer
        ' Selecting the element makes the new rectangle show as the current graphic selection. The
        ' same element is also returned to the caller.
        pGraphicsContainerSelect.SelectElement(outElement)
        graphic_Create = outElement

        'refresh active view
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
    End Function
    '15b. Create a selected polygon graphic (2D element) from an envelope
    Public Function graphic_Create2(ByRef pApp As IApplication, ByRef pEnv As IEnvelope, ByRef BufferDistance As Object) As IElement
        Dim pMxDoc As ArcMapUI.IMxDocument
        Dim pActiveView As IActiveView
        Dim outElement As IElement
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pMap As IMap
        Dim pGraphicsContainerSelect As IGraphicsContainerSelect
        pMxDoc = pApp.Document
        pActiveView = pMxDoc.FocusMap
        pMap = pMxDoc.FocusMap
        pGraphicsContainer = pMap

        Dim pPoly As IPolygon = feat_GetPolygon2(pEnv)
        pPoly.SpatialReference = pMap.SpatialReference
        outElement = New PolygonElement
        outElement.Geometry = pPoly
        pGraphicsContainer.AddElement(outElement, 0)

        pGraphicsContainerSelect = pGraphicsContainer
        pGraphicsContainerSelect.SelectElement(outElement)
        graphic_Create2 = outElement

        'refresh active view
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
    End Function

    '24
    '13. Build polygon based on Center and Size
    Public Sub tfeat_GetPolygon()
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = m_pApp
        Dim pMxDoc As ArcMapUI.IMxDocument
        Dim pEnv As IEnvelope
        Dim pPoly As IPolygon
        pMxDoc = pApp.Document
        pEnv = pMxDoc.ActiveView.Extent
        ' Passing the extent's midpoint and its width and height rebuilds the extent itself. For
        ' example, X 0 to 10 and Y 0 to 4 give centre (5, 2) and size 10 by 4, so the corners are
        ' (0,0), (10,0), (10,4) and (0,4).
        pPoly = feat_GetPolygon((pEnv.XMin + pEnv.XMax) / 2, (pEnv.YMax + pEnv.YMin) / 2, pEnv.XMax - pEnv.XMin, pEnv.YMax - pEnv.YMin)
    End Sub
    ''' <summary>
    ''' Arguments are Object, so the arithmetic below is late bound and accepts any numeric type.
    ''' </summary>
    Public Function feat_GetPolygon(ByRef cntrx As Object, ByRef cntry As Object, ByRef xSize As Object, ByRef ySize As Object) As IPolygon
        Dim pPointCol As IPointCollection
        Dim pPoly As IPolygon
        Dim pPoint As IPoint
        pPoly = New Polygon
        pPointCol = pPoly
        pPoint = New ESRI.ArcGIS.Geometry.Point
        ' Corners are added lower-left, lower-right, upper-right, upper-left, which runs each ring
        ' in the same turning order. For example, cntrx 5 and xSize 10 give x from 0 to 10.
        pPoint.PutCoords((cntrx - xSize / 2), (cntry - ySize / 2))
        pPointCol.AddPoint(pPoint)
        pPoint.PutCoords((cntrx + xSize / 2), (cntry - ySize / 2))
        pPointCol.AddPoint(pPoint)
        pPoint.PutCoords((cntrx + xSize / 2), (cntry + ySize / 2))
        pPointCol.AddPoint(pPoint)
        pPoint.PutCoords((cntrx - xSize / 2), (cntry + ySize / 2))
        pPointCol.AddPoint(pPoint)
        ' Close adds the closing segment from the last corner back to the first one.
        pPoly.Close()
        feat_GetPolygon = pPoly
    End Function
    Public Function feat_GetPolygon2(ByRef pEnv As IEnvelope) As IPolygon
        Dim pPointCol As IPointCollection
        Dim pPoly As IPolygon
        Dim pPoint As IPoint
        pPoly = New Polygon
        pPointCol = pPoly
        pPoint = New ESRI.ArcGIS.Geometry.Point
        ' Corners follow the same order as feat_GetPolygon, so both functions give the same ring
        ' for the same rectangle.
        pPoint.PutCoords(pEnv.XMin, pEnv.YMin)
        pPointCol.AddPoint(pPoint)
        pPoint.PutCoords(pEnv.XMax, pEnv.YMin)
        pPointCol.AddPoint(pPoint)
        pPoint.PutCoords(pEnv.XMax, pEnv.YMax)
        pPointCol.AddPoint(pPoint)
        pPoint.PutCoords(pEnv.XMin, pEnv.YMax)
        pPointCol.AddPoint(pPoint)
        pPoly.Close()
        feat_GetPolygon2 = pPoly
    End Function
    '24
    '13. Create a side by side line
    Public Function tfeat_Getline()
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = m_pApp
        Dim pMxDoc As ArcMapUI.IMxDocument
        Dim pEnv As IEnvelope
        Dim pPoint1 As IPoint
        Dim pPoint2 As IPoint
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pActiveView As IActiveView
        Dim pMap As IMap
        Dim pLine As ILine
        pMxDoc = pApp.Document
        pEnv = pMxDoc.ActiveView.Extent
        pPoint1 = New ESRI.ArcGIS.Geometry.Point
        pPoint2 = New ESRI.ArcGIS.Geometry.Point
        ' Both ends sit one third of the width above YMin, so the segment is horizontal and spans
        ' the middle third of the extent. For example, X 0 to 9 and Y 0 to 6 give (3,3) to (6,3).
        pPoint1.PutCoords(pEnv.XMin + pEnv.Width / 3, pEnv.YMin + pEnv.Width / 3)
        pPoint2.PutCoords(pEnv.XMax - pEnv.Width / 3, pEnv.YMin + pEnv.Width / 3)

        pActiveView = pMxDoc.FocusMap
        pMap = pMxDoc.FocusMap
        pGraphicsContainer = pMap
        pLine = feat_Getline(pPoint1, pPoint2)
        ' The segment only receives the map's spatial reference; no element is added, so the
        ' refresh redraws the existing graphics only.
        pLine.SpatialReference = pMap.SpatialReference

        pActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)

    End Function
    Public Function feat_Getline(ByRef pPnt1 As IPoint, ByRef pPnt2 As IPoint) As ILine
        Dim pGeoColl As IGeometryCollection
        Dim pAddGeom As IGeometry
        Dim pSegColl As ISegmentCollection
        Dim pCurSeg As ILine
        pGeoColl = New Polyline
        pCurSeg = New ESRI.ArcGIS.Geometry.Line
        pSegColl = New Path
        pAddGeom = pSegColl
        ' The returned result is only this single Line segment running from pPnt1 to pPnt2.
        pCurSeg.PutCoords(pPnt1, pPnt2)
        feat_Getline = pCurSeg
    End Function

    '28
    '8. Determine a data's pagesize
    Public Sub tGetPageSize()
        Dim iX As Double
        Dim iY As Double
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = m_pApp
        Dim pMxDoc As ArcMapUI.IMxDocument
        Dim pMap As IMap

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        ' GetPageSize writes the two values into the Double locals, which are passed by reference.
        pMap.GetPageSize(iY, iX)
    End Sub

    '28 change data frame background
    '9. Change the map frame background color for the active view
    Public Sub map_ChangeMapFrameBackground()
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = m_pApp
        Dim pMxDoc As ArcMapUI.IMxDocument
        Dim pFillSymbol As IFillSymbol
        Dim pFrameElement As IFrameElement
        Dim pSymbolBackground As ISymbolBackground
        Dim pGSContainer As IGraphicsContainer
        Dim pActiveView As IActiveView
        Dim pRGBColor As IRgbColor

        pMxDoc = pApp.Document
        pGSContainer = pMxDoc.PageLayout
        ' FindFrame searches the page layout for the frame that holds the focus map and gives
        ' Nothing when the map has no frame there.
        pFrameElement = pGSContainer.FindFrame(pMxDoc.FocusMap)

        If pFrameElement Is Nothing Then Exit Sub

        pSymbolBackground = pFrameElement.Background
        ' An existing background is reused so that its other settings stay; a new SymbolBackground
        ' is made only when the frame has none.
        If pSymbolBackground Is Nothing Then
            pSymbolBackground = New SymbolBackground
        End If

        'Update the color of fill symbol
        pFillSymbol = New SimpleFillSymbol
        pRGBColor = New RgbColor
        ' Only blue and green are set; red keeps the new RgbColor's default.
        pRGBColor.Blue = 200
        pRGBColor.Green = 130
        pFillSymbol.Color = pRGBColor
        pSymbolBackground.FillSymbol = pFillSymbol
        ' Assigning the background back to the frame makes the change apply, including when a new
        ' SymbolBackground was made.
        pFrameElement.Background = pSymbolBackground

        pActiveView = pMxDoc.FocusMap
        ' The refresh redraws only the background phase, which is where the frame fill is drawn.
        pActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewBackground, Nothing, Nothing)
    End Sub


    '23 Intersect layers
    '31 Use geoprocessing functions thru Geoprocessor
    'input layer is the clipped dataset
    Public Function geoproc_Intersect(ByRef pInputLayer As ILayer, ByRef pOverlayLayer As ILayer, ByRef sOutPathName As String, ByRef sOutFileName As String, ByRef ProgIDType As mxeProgIDType) As IFeatureClass
        ' Any runtime error jumps to ErrHand, which reports it, so the function then returns
        ' Nothing.
        On Error GoTo ErrHand
        Dim pFeatLayerIn As IFeatureLayer
        Dim pTableIn As ITable
        Dim pTableOut As ITable
        Dim pBasicGeoprocessor As IBasicGeoprocessor
        Dim pInputFeatureClass As IFeatureClass
        Dim pOutFeatClass As IFeatureClass
        Dim pOutFullFileName As IWorkspaceName
        Dim pQualFCname As IFeatureClassName
        Dim pDName As IDatasetName

        pFeatLayerIn = pInputLayer
        ' The input layer is used both as a feature layer, for its shape type, and as a table,
        ' because the geoprocessor takes ITable inputs.
        pTableIn = pFeatLayerIn
        pInputFeatureClass = pFeatLayerIn.FeatureClass
        pTableOut = pOverlayLayer

        If pTableIn Is Nothing Then
            MsgBox("Table QI failed")
            Exit Function
        End If

        If pTableOut Is Nothing Then
            MsgBox("Table QI failed")
            Exit Function
        End If

        'create featureclassname
        pQualFCname = New FeatureClassName
        With pQualFCname
            .FeatureType = esriFeatureType.esriFTSimple
            .ShapeFieldName = "Shape"
            ' The output keeps the input's shape type, so the result has the same geometry kind as
            ' pInputLayer.
            .ShapeType = pInputFeatureClass.ShapeType
        End With
        'create workspace name for new shapefile
        pOutFullFileName = New WorkspaceName
        ' Only the Access and shapefile choices set a factory ProgID; any other mxeProgIDType
        ' leaves it unset.
        If ProgIDType = mxeProgIDType.mxeProgIDTypeAccess Then
            pOutFullFileName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
        ElseIf ProgIDType = mxeProgIDType.mxeProgIDTypeShape Then
            pOutFullFileName.WorkspaceFactoryProgID = "esriDataSourcesFile.shapefileWorkspaceFactory"
        End If
        pOutFullFileName.PathName = sOutPathName

        'ensure shapefile name doesn't exist
        pDName = pQualFCname
        ' ws_uniqueFilename picks the output name so that the run does not collide with an
        ' existing dataset in sOutPathName.
        pDName.Name = ws_uniqueFilename(sOutPathName, sOutFileName, "")
        pDName.WorkspaceName = pOutFullFileName

        'Following code works if input layers are added in ArcMap
        Dim dClusterTolerance As Double = 0

        pBasicGeoprocessor = New BasicGeoprocessor
        ' The False flags make both layers take part as whole tables rather than only their
        ' selected rows.
        pOutFeatClass = pBasicGeoprocessor.Intersect(pTableIn, False, pTableOut, False, dClusterTolerance, pQualFCname)

        'return output of geoprsocessing
        geoproc_Intersect = pOutFeatClass
NormalExit:
        Exit Function
ErrHand:
        ' The module and routine names are passed so that ErrHandler can say where the error came
        ' from.
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "geoproc_intersect", Nothing)
        Exit Function
    End Function

    Public Function geoproc_Dissolve(ByRef pApp As IApplication, ByRef pINfds As IDataset, ByRef pWS As IWorkspace, ByRef strDatasetName As String, Optional ByRef bNewName As Boolean = True) As IFeatureClass
        Dim pInFLayer As IFeatureLayer
        Dim pInTable As ITable
        Dim pBasicGeoprocessor As IBasicGeoprocessor
        Dim pInputFeatureClass As IFeatureClass
        Dim pQualFCname As IFeatureClassName
        Dim pDName As IDatasetName
        Dim pDS As IDataset
        Dim out_table As ITable
        ' pINfds must be either a feature class, which is first wrapped in a layer by cvs_ds2fl,
        ' or a feature layer. Any other kind leaves pInFLayer as Nothing before it is used.
        If TypeOf pINfds Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            'create featurelayer for pinputfeatureclass
            pInFLayer = cvs_ds2fl(pINfds)
        ElseIf TypeOf pINfds Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            pInFLayer = pINfds
        End If
        pInputFeatureClass = pInFLayer.FeatureClass
        pInTable = pInFLayer
        'create featureclassname
        pQualFCname = New FeatureClassName
        With pQualFCname
            .FeatureType = esriFeatureType.esriFTSimple
            .ShapeFieldName = "Shape"
            .ShapeType = pInputFeatureClass.ShapeType
        End With
        pDName = pQualFCname
        'ensure shapefile name doesn't exist
        If bNewName Then
            pDName.Name = ws_uniqueFilename(pWS.PathName, strDatasetName, "")
        Else
            ws_deletefile(pApp, pWS.PathName, strDatasetName)
            pDName.Name = strDatasetName
        End If
        pDS = pWS
        ' The output is written into pWS, whose workspace name comes from its IDataset FullName.
        pDName.WorkspaceName = pDS.FullName
        pBasicGeoprocessor = New BasicGeoprocessor
        ' Features are merged by equal GRIDCODE values across the whole table, not only the
        ' selection. The output keeps the dissolved shape and the minimum GRIDCODE of each group,
        ' so the input must have a GRIDCODE field.
        out_table = pBasicGeoprocessor.Dissolve(pInTable, False, "GRIDCODE", "Dissolve.Shape, Minimum.GRIDCODE", pDName)
        ' The table returned by Dissolve is handed back as the function's IFeatureClass result.
        geoproc_Dissolve = out_table
    End Function
End Module
