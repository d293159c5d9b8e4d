' Helpers for ArcObjects rasters, attribute tables and feature-layer selections. The raster
' routines work on the first band (Item(0)) of the raster they are given, and ras_RowCount and
' ras_ColCount build on ras_Props. The selection routines clear a layer's selection and refill it
' by running one equality query per lookup value, adding each hit to the layer's own selection
' set. Table_ExportToTable picks a workspace factory from an enum, exports into it, and reopens
' the result through ws_opendataset. Option Strict Off lets the code assign between interfaces and
' compare late-bound Object cells without explicit casts.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Display
Imports OleDb

Imports ESRI.ArcGIS.Geoprocessor

Partial Module mAGUtil
    ''' <summary>
    ''' Rewrites band 0 of pSrceR in place as a 0/1 mask. It reads the whole band into one pixel
    ''' block, replaces each cell with 1 where the chosen comparison with vVal holds and 0
    ''' otherwise, then writes the block back. Example: with GT and vVal 5, a cell of 7 becomes 1
    ''' and cells of 5 or 2 become 0. If eLogical matches none of the six cases, the block is
    ''' written back unchanged.
    ''' </summary>
    Public Sub ras_makeConditionalRaster2(ByRef pSrceR As ESRI.ArcGIS.Geodatabase.IRaster, ByRef vVal As Object, ByRef eLogical As mxeLogicalOp)
        On Error GoTo errHand
        Dim pRasterBands As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim pRasterProps As IRasterProps
        Dim pRawPixels As IRawPixels
        Dim pRpixels As IPnt
        Dim pPixelBlock As IPixelBlock
        Dim pSA As Object
        Dim xmax As Double
        Dim ymax As Double
        ' i and j are Doubles used as array indices; with Option Strict Off they are converted to
        ' integers when they index pSA.
        Dim i As Double
        Dim j As Double

        pRasterBands = pSrceR
        pRasterBand = pRasterBands.Item(0)
        pRasterProps = pRasterBand
        pRawPixels = pRasterBand
        pRpixels = New DblPnt
        ' Sizing the block to the full width and height lets a single Read and a single Write
        ' cover every cell of the band.
        pRpixels.SetCoords(pRasterProps.Width, pRasterProps.Height)
        pPixelBlock = pRawPixels.CreatePixelBlock(pRpixels)

        ' Get the pixels values. 
        pRpixels.X = 0
        ' Reading starts at the top-left pixel, so the block lines up with the band's own cell
        ' layout.
        pRpixels.Y = 0
        pRawPixels.Read(pRpixels, pPixelBlock)
        ' Plane 0 of the block is the band's cell array; the loops below change it, and the Write
        ' call later commits those changes.
        pSA = pPixelBlock.SafeArray(0)

        ' xmax and ymax are the highest indices, not counts; for example, a 100-column band with
        ' bounds 0..99 gives xmax 99. The loops start at 0, so reaching every cell relies on a
        ' lower bound of 0.
        xmax = UBound(pSA, 1) - LBound(pSA, 1)
        ymax = UBound(pSA, 2) - LBound(pSA, 2)

        ' Each cell is set to 1 where the comparison with vVal holds, otherwise to 0.
        If eLogical = mxeLogicalOp.mxeLogicalOpE Then
            For i = 0 To xmax
                For j = 0 To ymax
                    ' pSA and vVal are both Object, so each comparison is late bound and uses the
                    ' runtime types of the cell and vVal.
                    If pSA(i, j) = vVal Then
                        pSA(i, j) = 1
                    Else
                        pSA(i, j) = 0
                    End If
                Next j
            Next i
        ElseIf eLogical = mxeLogicalOp.mxeLogicalOpNE Then
            For i = 0 To xmax
                For j = 0 To ymax
                    If pSA(i, j) <> vVal Then
                        pSA(i, j) = 1
                    Else
                        pSA(i, j) = 0
                    End If
                Next j
            Next i
        ElseIf eLogical = mxeLogicalOp.mxeLogicalOpGT Then
            For i = 0 To xmax
                For j = 0 To ymax
                    If pSA(i, j) > vVal Then
                        pSA(i, j) = 1
                    Else
                        pSA(i, j) = 0
                    End If
                Next j
            Next i
        ElseIf eLogical = mxeLogicalOp.mxeLogicalOpGTE Then
            For i = 0 To xmax
                For j = 0 To ymax
                    If pSA(i, j) >= vVal Then
                        pSA(i, j) = 1
                    Else
                        pSA(i, j) = 0
                    End If
                Next j
            Next i
        ElseIf eLogical = mxeLogicalOp.mxeLogicalOpLT Then
            For i = 0 To xmax
                For j = 0 To ymax
                    If pSA(i, j) < vVal Then
                        pSA(i, j) = 1
                    Else
                        pSA(i, j) = 0
                    End If
                Next j
            Next i
        ElseIf eLogical = mxeLogicalOp.mxeLogicalOpLTE Then
            For i = 0 To xmax
                For j = 0 To ymax
                    If pSA(i, j) <= vVal Then
                        pSA(i, j) = 1
                    Else
                        pSA(i, j) = 0
                    End If
                Next j
            Next i
        End If


        pRpixels = New DblPnt
        pRpixels.SetCoords(0, 0)
        ' The write goes back to the same origin the read used, so each cell keeps its position.
        ' If an error occurs before this line, the band is left unchanged.
        pRawPixels.Write(pRpixels, pPixelBlock)

        ' Release
        pRasterBand = Nothing
        pRasterBands = Nothing
        pRasterProps = Nothing
        pRawPixels = Nothing
        pPixelBlock = Nothing
        pRpixels = Nothing
        Exit Sub
errHand:
        ' Any failure is reported in a message box and then swallowed, so the caller is not told
        ' that the mask was not written.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Sets strFldName to vVal on every row of band 0's attribute table that matches pQlt, storing
    ''' each row as it goes. The field index is looked up once from the first row returned and
    ''' reused for the rest.
    ''' </summary>
    Public Sub ras_SetValueFromQuery(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster, ByRef pQlt As ESRI.ArcGIS.Geodatabase.IQueryFilter, ByRef strFldName As String, ByRef vVal As Object)
        Dim pRasterBands As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim pAttTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim idx As Integer


        pRasterBands = pRaster
        pRasterBand = pRasterBands.Item(0)
        pAttTable = pRasterBand.AttributeTable
        ' The cursor is not recycling, so each NextRow returns its own row object, which can be
        ' stored on its own.
        pCursor = pAttTable.Search(pQlt, False)
        pRow = pCursor.NextRow
        idx = pRow.Fields.FindField(strFldName)
        Do While Not (pRow Is Nothing)
            pRow.Value(idx) = vVal
            pRow.Store()
            pRow = pCursor.NextRow
        Loop

        pRasterBands = Nothing
        pRasterBand = Nothing
        pRow = Nothing
        pCursor = Nothing
        ' After the references to the cursor and rows are dropped, a garbage collection is forced
        ' so the COM objects behind them can be released.
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Shows in a message box the value of sFieldName in one attribute-table row of band 0. It
    ''' returns quietly when the band has no table. GetRow takes an object ID, so RowIndex is used
    ''' as an ID, not as a position.
    ''' </summary>
    Public Sub ras_AccessValueOfRasterTable(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster, ByRef sFieldName As String, ByRef RowIndex As Short)
        Dim pRasterBands As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim pRow As IRow
        Dim pTable As ITable
        Dim HasTable As Boolean
        Dim iIdx As Short
        Dim vValue As Object

        pRasterBands = pRaster
        pRasterBand = pRasterBands.Item(0)
        ' HasTable is an output argument that the band fills in.
        pRasterBand.HasTable(HasTable)
        If HasTable = False Then Exit Sub
        pTable = pRasterBand.AttributeTable
        iIdx = pTable.FindField(sFieldName)
        pRow = pTable.GetRow(RowIndex)
        vValue = pRow.Value(iIdx)
        MsgBox(vValue)

    End Sub

    ''' <summary>
    ''' Runs a Spatial Analyst mask extraction: the cells of pInGeoDataset that fall under pMask
    ''' come back as a new raster dataset. Because Option Strict is off, it is returned as IRaster
    ''' through an implicit cast.
    ''' </summary>
    Public Function ras_Extract(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pInGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset, ByRef pMask As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Geodatabase.IRaster
        Dim pGeoDataset As IGeoDataset
        Dim pExtractionOp As IExtractionOp

        pExtractionOp = New RasterExtractionOp
        pGeoDataset = pExtractionOp.Raster(pInGeoDataset, pMask)
        ras_Extract = pGeoDataset

        pExtractionOp = Nothing
        pGeoDataset = Nothing
    End Function

    ''' <summary>
    ''' Points the zonal operator's analysis environment at the raster workspace in folder sPath.
    ''' Only outputs the operator produces after this call are written there, so it must run before
    ''' the zonal operation.
    ''' </summary>
    Public Sub ras_ZoneOpoutput(ByRef pZoneOp As ESRI.ArcGIS.SpatialAnalyst.IZonalOp, ByRef sPath As String)
        Dim pRasterWSpcFctry As IWorkspaceFactory
        Dim pRasterAnalysisEnv As IRasterAnalysisEnvironment
        Dim pWorkspaceNew As IWorkspace

        pRasterAnalysisEnv = pZoneOp
        pRasterWSpcFctry = New RasterWorkspaceFactory
        pWorkspaceNew = pRasterWSpcFctry.OpenFromFile(sPath, 0)
        pRasterAnalysisEnv.OutWorkspace = pWorkspaceNew
    End Sub

    ''' <summary>
    ''' Returns the statistics of band 0 only; any other bands are ignored.
    ''' </summary>
    Public Function ras_Statistics(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster) As ESRI.ArcGIS.DataSourcesRaster.IRasterStatistics
        Dim pRasterBands As IRasterBandCollection
        Dim pRasterBand As IRasterBand

        pRasterBands = pRaster
        pRasterBand = pRasterBands.Item(0)

        ras_Statistics = pRasterBand.Statistics

        pRasterBands = Nothing
        pRasterBand = Nothing
    End Function

    ''' <summary>
    ''' Goes from band 0 to the raster dataset that holds it, then back to that dataset's first
    ''' band. The returned properties therefore describe the stored dataset rather than the raster
    ''' object that was passed in.
    ''' </summary>
    Public Function ras_Props(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster) As ESRI.ArcGIS.DataSourcesRaster.IRasterProps
        Dim pRasterBands As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim pRasterProps As IRasterProps
        Dim pRasterDataset As IRasterDataset

        pRasterBands = pRaster
        pRasterBand = pRasterBands.Item(0)
        pRasterDataset = pRasterBand.RasterDataset
        pRasterBands = pRasterDataset
        pRasterBand = pRasterBands.Item(0)
        pRasterProps = pRasterBand

        ras_Props = pRasterProps

        pRasterDataset = Nothing
        pRasterBands = Nothing
        pRasterBand = Nothing
        pRasterProps = Nothing
    End Function

    Public Function ras_Cursor(ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pTable As ITable
        Dim pCursor As ICursor

        pTable = pGeoDataset
        pCursor = pTable


    End Function

    ''' <summary>
    ''' Row count is extent height divided by cell height; for example, 3000 / 30 gives 100.
    ''' Assigning the Double result to an Integer rounds to the nearest value, with halves going to
    ''' the even number, so 100.5 becomes 100.
    ''' </summary>
    Public Function ras_RowCount(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster) As Integer
        Dim pRasterProps As IRasterProps

        pRasterProps = ras_Props(pRaster)

        ras_RowCount = pRasterProps.Extent.height / pRasterProps.MeanCellSize.Y

        pRasterProps = Nothing
    End Function

    ''' <summary>
    ''' Column count is extent width divided by cell width and is rounded the same way; for example,
    ''' 4500 / 30 gives 150.
    ''' </summary>
    Public Function ras_ColCount(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster) As Integer
        Dim pRasterProps As IRasterProps

        pRasterProps = ras_Props(pRaster)

        ras_ColCount = pRasterProps.Extent.Width / pRasterProps.MeanCellSize.X

        pRasterProps = Nothing
    End Function

    ''' <summary>
    ''' Replaces a feature's shape with its buffer at distance dblBufferValue and stores the
    ''' feature. Point and polygon shapes become the buffer polygon. Polyline shapes become the
    ''' buffer's outline, so they stay polylines. For any other eFType the shape is left as it is
    ''' but is still stored.
    ''' </summary>
    Public Function sel_SetFeatureBuffer(ByRef pFeature As ESRI.ArcGIS.Geodatabase.IFeature, ByRef dblBufferValue As Double, ByRef eFType As ESRI.ArcGIS.Geometry.esriGeometryType) As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pTopoOp As ITopologicalOperator
        Dim pPointGeo As IPoint
        Dim pPolygonGeo As IPolygon
        Dim pPolylineGeo As IPolyline

        pTopoOp = pFeature.Shape
        If eFType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint Then
            pPointGeo = New Point
            pPolygonGeo = pTopoOp.Buffer(dblBufferValue)
            pFeature.Shape = pPolygonGeo
        ElseIf eFType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then
            pPolygonGeo = New Polygon
            pPolygonGeo = pTopoOp.Buffer(dblBufferValue)
            pFeature.Shape = pPolygonGeo
        ElseIf eFType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
            pPolylineGeo = New Polyline
            ' The boundary of the buffer polygon is a polyline that traces its rings, which keeps
            ' the geometry type valid for a polyline class.
            pPolylineGeo = CType(pTopoOp.Buffer(dblBufferValue), ITopologicalOperator).Boundary
            pFeature.Shape = pPolylineGeo
        End If
        pFeature.Store()
        sel_SetFeatureBuffer = pFeature
    End Function

    ''' <summary>
    ''' Exports pInputDataset, limited by pSelSet, into the Access or shapefile workspace at
    ''' sOutPathName, with the app window as parent for any export UI. It returns the new table
    ''' reopened by name. On error it shows the number and description and returns Nothing.
    ''' </summary>
    Public Function Table_ExportToTable(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pInputDataset As ESRI.ArcGIS.Geodatabase.IDataset, ByRef sOutPathName As String, ByRef sOutDatasetName As String, ByRef pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet, ByRef ProIDType As mxeProgIDType) As ESRI.ArcGIS.Geodatabase.ITable
        Dim pInputDExport As IDataset
        Dim pDName As IDatasetName
        Dim pOutWorkspaceF As IWorkspaceFactory
        Dim pOutWorkspace As IWorkspace
        Dim pOutDataset As IDataset
        Dim pOutWorkspaceName As IWorkspaceName
        Dim pDNameInParts As IDatasetName
        Dim pExportOp As IExportOperation

        On Error GoTo errHand

        pInputDExport = pInputDataset
        pDName = pInputDExport.FullName

        ' Any other ProIDType leaves the factory as Nothing, so OpenFromFile raises an error and
        ' control goes to errHand.
        If ProIDType = mxeProgIDType.mxeProgIDTypeAccess Then
            pOutWorkspaceF = New AccessWorkspaceFactory
        ElseIf ProIDType = mxeProgIDType.mxeProgIDTypeShape Then
            pOutWorkspaceF = New ShapefileWorkspaceFactory
        End If

        pOutWorkspace = pOutWorkspaceF.OpenFromFile(sOutPathName, 0)
        pOutDataset = pOutWorkspace
        pOutWorkspaceName = pOutDataset.FullName
        pDNameInParts = New TableName
        ' The same generated name is used for the export and for reopening on the return line, so
        ' the two always refer to the same table.
        pDNameInParts.Name = ws_uniqueFilename(sOutPathName, sOutDatasetName, "")
        pDNameInParts.WorkspaceName = pOutWorkspaceName

        pExportOp = New ExportOperation
        pExportOp.ExportTable(pDName, Nothing, pSelSet, pDNameInParts, pApp.hWnd)
        
        Table_ExportToTable = ws_opendataset(sOutPathName, pDNameInParts.Name)
        Exit Function
errHand:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function
    ''' <summary>
    ''' Returns an Object array holding sFieldName's value for each selected feature, in cursor
    ''' order; for example, 3 selected features fill indices 0 to 2. With an empty selection it
    ''' shows a prompt and returns Nothing.
    ''' </summary>
    Public Function Table_GetValueFromSelectedFeature(ByRef pTargetLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef sFieldName As String) As Object
        Dim pFeatureSelection As IFeatureSelection
        Dim pSelSet As ISelectionSet
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim iCount As Short
        Dim pVfieldValues As Object

        pFeatureSelection = pTargetLayer
        pSelSet = pFeatureSelection.SelectionSet
        pSelSet.Search(Nothing, False, pFeatureCursor)
        pFeature = pFeatureCursor.NextFeature
        ' The cursor is opened before the empty check; the loop below reads exactly Count features
        ' from it.
        If pSelSet.Count = 0 Then
            MsgBox("Select polygon", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Function
        Else
            ReDim pVfieldValues(pSelSet.Count - 1)
            For iCount = 0 To pSelSet.Count - 1
                pVfieldValues(iCount) = pFeature.Value(pFeature.Fields.FindField(sFieldName))
                pFeature = pFeatureCursor.NextFeature
            Next
        End If
        Table_GetValueFromSelectedFeature = pVfieldValues
        pFeatureCursor = Nothing
        GC.Collect()
    End Function

    ''' <summary>
    ''' Returns the first feature that matches pQFlt, or Nothing when none match; any further
    ''' matches are ignored.
    ''' </summary>
    Public Function Table_GetQueriedOneFeature(ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pQFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter) As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeature As IFeature
        pFeatureCursor = pTargetFL.Search(pQFlt, False)
        pFeature = pFeatureCursor.NextFeature
        Table_GetQueriedOneFeature = pFeature
        pFeatureCursor = Nothing
        GC.Collect()
    End Function

    ''' <summary>
    ''' Clears the layer's selection, then for each lookup value runs the query sFieldName=value and
    ''' adds every hit to the layer's selection set. Str puts a leading space before non-negative
    ''' numbers, so values 3 and 7 on a field named ZONE give "ZONE= 3" and "ZONE= 7". Values are
    ''' not quoted, so the field must be numeric.
    ''' </summary>
    Public Function Table_GetQueriedSelSet(ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef vFieldValuesForQuery As Object, ByRef sFieldName As String) As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pQFlt As IQueryFilter
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureSelection As IFeatureSelection
        Dim pRow As IRow
        Dim iUpper As Short
        Dim pSelSet As ISelectionSet

        pQFlt = New QueryFilter
        pFeatureCursor = pTargetFL.Search(Nothing, False)
        pFeatureClass = pTargetFL.FeatureClass
        pFeatureSelection = pTargetFL
        pFeatureSelection.Clear()
        pSelSet = pFeatureSelection.SelectionSet
        ' iUpper is the last index when the array starts at 0, because the loop below starts at 0.
        iUpper = UBound(vFieldValuesForQuery) - LBound(vFieldValuesForQuery)
        For i = 0 To iUpper
            pQFlt.WhereClause = sFieldName & "=" & Str(vFieldValuesForQuery(i))

            pFeatureCursor = pFeatureClass.Search(pQFlt, False)
            pRow = pFeatureCursor.NextFeature
            Do Until pRow Is Nothing
                ' Adds the value in field index 0, which the selection set takes as an object ID.
                pSelSet.Add(pRow.Value(0))
                pRow = pFeatureCursor.NextFeature
            Loop

        Next i
        Table_GetQueriedSelSet = pSelSet
        ' The returned set is the layer's own selection set, so after Refresh the layer shows the
        ' same selection.
        pSelSet.Refresh()
        pFeatureCursor = Nothing
        GC.Collect()


    End Function

    ''' <summary>
    ''' Works like Table_GetQueriedSelSet, but the lookup values come from sQryFieldName on each
    ''' feature in pQrySelSet. This selects the features of pTargetFL whose sTargetFieldName matches
    ''' any of those values. The field index is read from the first queried feature and reused.
    ''' </summary>
    Public Function Table_GetQueriedSelSet2(ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef sTargetFieldName As String, ByRef pQrySelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet, ByRef sQryFieldName As String) As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pQFlt As IQueryFilter
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureSelection As IFeatureSelection
        Dim pRow As IRow
        Dim pSelSet As ISelectionSet
        Dim pFeatureCursor2 As IFeatureCursor
        Dim pFeature As IFeature
        Dim iIdx As Integer

        pQFlt = New QueryFilter
        pFeatureCursor = pTargetFL.Search(Nothing, False)
        pFeatureClass = pTargetFL.FeatureClass
        pFeatureSelection = pTargetFL
        pFeatureSelection.Clear()
        pSelSet = pFeatureSelection.SelectionSet

        pQrySelSet.Search(Nothing, False, pFeatureCursor2)
        pFeature = pFeatureCursor2.NextFeature
        iIdx = pFeature.Fields.FindField(sQryFieldName)
        Do Until pFeature Is Nothing
            ' Each source feature's value is turned into its own unquoted numeric equality clause,
            ' just as in Table_GetQueriedSelSet.
            pQFlt.WhereClause = sTargetFieldName & "=" & Str(pFeature.Value(iIdx))

            pFeatureCursor = pFeatureClass.Search(pQFlt, False)
            pRow = pFeatureCursor.NextFeature
            Do Until pRow Is Nothing
                pSelSet.Add(pRow.Value(0))
                pRow = pFeatureCursor.NextFeature
            Loop

            pFeature = pFeatureCursor2.NextFeature()
        Loop
        Table_GetQueriedSelSet2 = pSelSet
        pSelSet.Refresh()
        pFeature = Nothing
        pFeatureCursor = Nothing
        pFeatureClass = Nothing
        pFeatureCursor2 = Nothing
        pQFlt = Nothing
        GC.Collect()
    End Function
    ''' <summary>
    ''' Has the same logic and result as Table_GetQueriedSelSet, except that each value's cursor is
    ''' released and a collection is forced inside the loop, so only one cursor is open at a time.
    ''' </summary>
    Public Function Table_GetQueriedSelSetFromFeatureLayer(ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef vFieldValuesForQuery As Object, ByRef sFieldName As String) As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pQFlt As IQueryFilter
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureSelection As IFeatureSelection
        Dim pRow As IRow
        Dim iUpper As Short
        Dim pSelSet As ISelectionSet

        pQFlt = New QueryFilter
        pFeatureCursor = pTargetFL.Search(Nothing, False)
        pFeatureClass = pTargetFL.FeatureClass
        pFeatureSelection = pTargetFL
        pFeatureSelection.Clear()
        pSelSet = pFeatureSelection.SelectionSet
        iUpper = UBound(vFieldValuesForQuery) - LBound(vFieldValuesForQuery)
        For i = 0 To iUpper
            pQFlt.WhereClause = sFieldName & "=" & Str(vFieldValuesForQuery(i))

            pFeatureCursor = pFeatureClass.Search(pQFlt, False)
            pRow = pFeatureCursor.NextFeature
            Do Until pRow Is Nothing
                pSelSet.Add(pRow.Value(0))
                pRow = pFeatureCursor.NextFeature
            Loop
            pFeatureCursor = Nothing
            GC.Collect()

        Next i
        Table_GetQueriedSelSetFromFeatureLayer = pSelSet
        ' The refresh runs after the set is assigned to the return value; both refer to the same
        ' object, so the caller sees the refreshed set.
        pSelSet.Refresh()
    End Function
End Module
