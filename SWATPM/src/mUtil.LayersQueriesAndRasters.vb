' Helper routines for an ArcMap extension that work on the focus map's layers, build fields, query
' filters and cursors, rewrite raster attribute tables or pixels as 0/1 masks, read raster tables
' and statistics, buffer a feature and export a table. The routines share no state and can be
' called in any order. Most raster helpers act only on band 0 of the raster they are given.
' Several routines catch errors and show them in a message box instead of raising them, so callers
' receive Nothing or a partial result on failure.
Option Strict Off
Option Explicit On

Imports SWAT_PM.mCommon
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Namespace SWAT_PM
Partial Module mUtil
#Region "Layers Related Function"

    ''' <summary>
    ''' Collects the raster layers among the map's layers, by index, into a new ESRI array.
    ''' </summary>
    Public Function Layer_FindRasterLayers(ByRef pMap As IMap) As IArray
        On Error GoTo Err_Renamed

        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        Dim pRasterLayer As IRasterLayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pLayerArr As IArray


        pLayerArr = New ESRI.ArcGIS.esriSystem.Array

        If pMap Is Nothing Then
            MsgBox("map pointer is nothing")
        End If

        ' Only entries reached through pMap.Layer(i) are tested, so raster layers nested inside a
        ' group layer are not collected.
        If pMap.LayerCount > 0 Then

            For i = 0 To pMap.LayerCount - 1
                If TypeOf pMap.Layer(i) Is IRasterLayer Then
                    pRasterLayer = pMap.Layer(i)
                    pLayerArr.Add(pRasterLayer)
                End If
            Next
        End If

        ' Callers must check for Nothing, because an empty search returns Nothing rather than an
        ' empty array.
        If pLayerArr.Count > 0 Then
            Layer_FindRasterLayers = pLayerArr
        Else
            Layer_FindRasterLayers = Nothing
        End If

        Exit Function
Err_Renamed:
        MsgBox("Unable to process command - " & ("FindRasterLayers."))
    End Function

    ''' <summary>
    ''' Builds a layer name from Name plus a number one above the largest numeric suffix already
    ''' used in the focus map, e.g. with layers "Slope", "Slope2" and "Slope7", Name "Slope" gives
    ''' "Slope8".
    ''' </summary>
    Public Function Layer_GetUniqueLayerName(ByRef Name As String, ByRef pApp As IApplication) As String
        On Error GoTo Err_Renamed
        ' 首先get 所有layers的名字（不会返回Group Layer）
        '然后找到后面最大的序号，+1

        Dim Index As Short
        Dim sName As String
        Dim blFind As Boolean
        Dim p As IMxDocument
        p = pApp.Document
        Dim pBasicMap As IBasicMap
        Dim pLayer As ILayer
        Dim I, nLayerCounts As Short
        Dim sTmpLayerName, sIndexName As String
        pBasicMap = p.FocusMap
        nLayerCounts = pBasicMap.LayerCount
        Dim nMaxCounts As Short = 0

        If nLayerCounts = 0 Then GoTo Layer_GetUniqueLayerName_OK

        For I = 0 To nLayerCounts - 1
            pLayer = pBasicMap.Layer(I)
            sTmpLayerName = pLayer.Name
            ' A layer whose name equals Name exactly has no suffix and is passed over by the
            ' length test below.
            If InStr(sTmpLayerName, Name) > 0 Then
                If Len(Name) <> Len(sTmpLayerName) Then
                    ' The suffix is everything after the first Len(Name) characters, so it is
                    ' meaningful only when the layer name starts with Name.
                    sIndexName = Mid(sTmpLayerName, Len(Name) + 1, Len(sTmpLayerName) - Len(Name))
                    If IsNumeric(sIndexName) Then
                        ' A numeric suffix beyond the Short range makes CShort raise an error,
                        ' which jumps to the handler.
                        If CShort(sIndexName) > nMaxCounts Then
                            nMaxCounts = CShort(sIndexName)
                        End If
                    End If
                End If
            End If
        Next I

Layer_GetUniqueLayerName_OK:

        ' When no suffix above zero was found, including when the map is empty, the first name
        ' handed out is Name & "1".
        If nMaxCounts = 0 Then
            sName = Name & "1"
        Else
            sName = Name & CStr((CShort(nMaxCounts) + 1))
        End If
        pBasicMap = Nothing
        pLayer = Nothing
        p = Nothing
        Layer_GetUniqueLayerName = sName
        Exit Function
Err_Renamed:
        MsgBox("Failed in Creating duplicated layer name:" & Err.Description, MsgBoxStyle.OkOnly)
        Layer_GetUniqueLayerName = sName
    End Function
#End Region

#Region "Query Related function"
    ''' <summary>
    ''' Returns a new standalone field with only its name and type set through IFieldEdit; all other
    ''' field properties keep their defaults.
    ''' </summary>
    Public Function Qry_CreateField(ByRef FieldName As String, ByRef FieldType As esriFieldType) As IField

        Dim pTmpField As IField
        Dim pTmpFieldEdit As IFieldEdit
        pTmpField = New Field
        pTmpFieldEdit = pTmpField
        With pTmpFieldEdit
            .Name_2 = FieldName
            .Type_2 = FieldType
        End With
        pTmpFieldEdit = Nothing

        Qry_CreateField = pTmpField
    End Function

    'with subfield
    Public Function Qry_GetField( _
          ByRef pFeatCls As IFeatureClass, ByRef FieldName As String, _
          ByRef Whereclause As String, Optional ByRef SubFields As String = "*") _
              As Field
        Dim pTmpCursor As IFeatureCursor
        Dim pQFilter As IQueryFilter
        Dim pFields As IFields
        Dim pField As Field

        pQFilter = New QueryFilter
        With pQFilter
            .SubFields = SubFields
            .WhereClause = Whereclause
        End With
        ' The update cursor is opened with the filter and then released; the field returned is
        ' looked up in the class's field collection, so it does not depend on the filter.
        pTmpCursor = pFeatCls.Update(pQFilter, False)
        pFields = pFeatCls.Fields
        ' If FieldName is not in the class, FindField gives -1 and the Field lookup raises an
        ' error, which this function does not catch.
        pField = pFields.Field(pFields.FindField(FieldName))

        'clean pointer
        If pTmpCursor IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pTmpCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pTmpCursor)
        pTmpCursor = Nothing
        pFields = Nothing
        pQFilter = Nothing

        Qry_GetField = pField
    End Function

    ''' <summary>
    ''' With the default SubFields "*", cursors built from this filter return every field.
    ''' </summary>
    Public Function Qry_GetQueryFilter(ByRef Whereclause As String, Optional ByRef SubFields As String = "*") As IQueryFilter
        Dim pQFilter As IQueryFilter
        Dim pQFilter_Out As IQueryFilter

        pQFilter = New QueryFilter
        With pQFilter
          .SubFields = SubFields
          .WhereClause = Whereclause
        End With
        pQFilter_Out = pQFilter

        pQFilter = Nothing

        Qry_GetQueryFilter = pQFilter_Out
    End Function

    ''' <summary>
    ''' An empty where clause selects every row; the caller owns the returned cursor.
    ''' </summary>
    Public Function Qry_AttributeQuery(ByRef pTable As ITable, Optional ByRef Whereclause As String = "") As ICursor
        Dim pQFilter As IQueryFilter
        Dim pcursor, pCursorOut As ICursor

        pQFilter = New QueryFilter
        pQFilter.WhereClause = Whereclause
        ' Passing False for recycling makes each NextRow call return a separate row object, so
        ' rows can be kept after the cursor moves on.
        pcursor = pTable.Search(pQFilter, False)
     
        pCursorOut = pcursor

        Qry_AttributeQuery = pCursorOut
    End Function

#End Region

#Region "Raster Processing"
    ''' <summary>
    ''' Rewrites the named field in every row of band 0's attribute table in place, as 1 where the
    ''' comparison with vVal holds and 0 where it does not.
    ''' </summary>
    Public Sub Raster_makeConditionalRaster(ByRef pRaster As IRaster, ByRef strFldName As Object, ByRef vVal As Object, ByRef eLogical As mshLOGICAL)
        ' 根据条件将pRaster的值设置为0或1
        Dim pRBC As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim lFldIndex As Integer
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow

        pRBC = pRaster
        pRasterBand = pRBC.Item(0)
        pTable = pRasterBand.AttributeTable
        pCursor = pTable.Search(Nothing, False)
        ' With Option Strict Off, the comparisons below are late bound, so vVal must compare
        ' sensibly with the field's stored type.
        lFldIndex = pCursor.Fields.FindField(strFldName)
        pRow = pCursor.NextRow

        While Not pRow Is Nothing
            ' Example with eGreaterThan and vVal 10: a row holding 12 becomes 1, while rows
            ' holding 10 or 5 become 0. Any other eLogical value leaves the row unchanged.
            Select Case eLogical
                Case mshLOGICAL.eEqual
                    If pRow.Value(lFldIndex) = vVal Then
                        pRow.Value(lFldIndex) = 1
                    Else
                        pRow.Value(lFldIndex) = 0
                    End If
                Case mshLOGICAL.eNotEqual
                    If pRow.Value(lFldIndex) <> vVal Then
                        pRow.Value(lFldIndex) = 1
                    Else
                        pRow.Value(lFldIndex) = 0
                    End If
                Case mshLOGICAL.eGreaterThan
                    If pRow.Value(lFldIndex) > vVal Then
                        pRow.Value(lFldIndex) = 1
                    Else
                        pRow.Value(lFldIndex) = 0
                    End If
                Case mshLOGICAL.eGreaterThanEqual
                    If pRow.Value(lFldIndex) >= vVal Then
                        pRow.Value(lFldIndex) = 1
                    Else
                        pRow.Value(lFldIndex) = 0
                    End If
                Case mshLOGICAL.eLessThan
                    If pRow.Value(lFldIndex) < vVal Then
                        pRow.Value(lFldIndex) = 1
                    Else
                        pRow.Value(lFldIndex) = 0
                    End If
                Case mshLOGICAL.eLessThanEqual
                    If pRow.Value(lFldIndex) <= vVal Then
                        pRow.Value(lFldIndex) = 1
                    Else
                        pRow.Value(lFldIndex) = 0
                    End If
            End Select
            ' Each row is stored as soon as it is changed, so an error partway through leaves
            ' earlier rows already rewritten.
            pRow.Store()
            pRow = pCursor.NextRow
        End While

        pRBC = Nothing
        pRasterBand = Nothing
        pTable = Nothing
    End Sub
    ''' <summary>
    ''' Turns every pixel of band 0 into 1 or 0 by comparing it with vVal, and writes the result
    ''' back into the raster's own pixels.
    ''' </summary>
    Public Sub Raster_makeConditionalRaster2(ByRef pSrceR As IRaster, ByRef vVal As Object, ByRef eLogical As mshLOGICAL)
        On Error GoTo ERR1
        ' 根据字段，设置目标要素为选中的要素，并将选中要素所在的象元设为1，未选择处为0

        Dim pRBC As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim pPnt As IPnt
        Dim pRProps As IRasterProps
        Dim pRawPixels As IRawPixels
        Dim pPB As IPixelBlock
        Dim vArr As Object
        Dim i, j As Double
        Dim lSizeX, lSizeY As Double

        pRBC = pSrceR
        pRasterBand = pRBC.Item(0)
        pRProps = pRasterBand
        pRawPixels = pRasterBand
        pPnt = New DblPnt
        ' The pixel block is sized to the whole band, so the entire band is read and written in
        ' one block.
        pPnt.SetCoords(pRProps.Width, pRProps.Height)
        pPB = pRawPixels.CreatePixelBlock(pPnt)
        pPnt.X = 0
        pPnt.Y = 0
        ' Reading at origin (0, 0) fills the block starting from the top-left pixel.
        pRawPixels.Read(pPnt, pPB)
        vArr = pPB.SafeArray(0)

        ' These are upper minus lower bounds, so the loops run from 0 up to them inclusive. For
        ' example, a 3-by-2 block gives 2 and 1 and visits all six cells, assuming zero lower
        ' bounds.
        lSizeX = UBound(vArr, 1) - LBound(vArr, 1)
        lSizeY = UBound(vArr, 2) - LBound(vArr, 2)

        ' The comparisons follow the same 1/0 rule as Raster_makeConditionalRaster; an unknown
        ' eLogical leaves the array as read and writes it back unchanged.
        Select Case eLogical
            Case mshLOGICAL.eEqual
                For i = 0 To lSizeX Step 1
                    For j = 0 To lSizeY Step 1
                        If vArr(i, j) = vVal Then
                            vArr(i, j) = 1
                        Else
                            vArr(i, j) = 0
                        End If
                    Next
                Next
            Case mshLOGICAL.eNotEqual
                For i = 0 To lSizeX Step 1
                    For j = 0 To lSizeY Step 1
                        If vArr(i, j) <> vVal Then
                            vArr(i, j) = 1
                        Else
                            vArr(i, j) = 0
                        End If
                    Next
                Next
            Case mshLOGICAL.eGreaterThan
                For i = 0 To lSizeX Step 1
                    For j = 0 To lSizeY Step 1
                        If vArr(i, j) > vVal Then
                            vArr(i, j) = 1
                        Else
                            vArr(i, j) = 0
                        End If
                    Next
                Next
            Case mshLOGICAL.eGreaterThanEqual
                For i = 0 To lSizeX Step 1
                    For j = 0 To lSizeY Step 1
                        If vArr(i, j) >= vVal Then
                            vArr(i, j) = 1
                        Else
                            vArr(i, j) = 0
                        End If
                    Next
                Next
            Case mshLOGICAL.eLessThan
                For i = 0 To lSizeX Step 1
                    For j = 0 To lSizeY Step 1
                        If vArr(i, j) < vVal Then
                            vArr(i, j) = 1
                        Else
                            vArr(i, j) = 0
                        End If
                    Next
                Next
            Case mshLOGICAL.eLessThanEqual
                For i = 0 To lSizeX Step 1
                    For j = 0 To lSizeY Step 1
                        If vArr(i, j) <= vVal Then
                            vArr(i, j) = 1
                        Else
                            vArr(i, j) = 0
                        End If
                    Next
                Next
        End Select

        pPB.SafeArray(0) = vArr
        pPnt = New DblPnt
        pPnt.SetCoords(0, 0)
        ' Writing back at origin (0, 0) replaces the block that was read, so the source raster
        ' itself is changed.
        pRawPixels.Write(pPnt, pPB)

        'clean pointer
        pRBC = Nothing
        pRasterBand = Nothing
        pRProps = Nothing
        pRawPixels = Nothing
        pPB = Nothing
        pPnt = Nothing
        Exit Sub
ERR1:
        MsgBox(Err.Description, vbOKOnly + vbInformation, "mUtil: Raster_makeConditionalRaster2 ")
    End Sub
    ''' <summary>
    ''' Sets the named field to vVal in each row of band 0's attribute table that matches pQlt,
    ''' storing each row at once.
    ''' </summary>
    Public Sub Raster_SetValueFromQuery(ByRef pRaster As IRaster, _
                                   ByRef pQlt As IQueryFilter, _
                                   ByRef strFldName As String, _
                                   ByRef vVal As Object)
        '将符合条件的无配置值设为符点型值
        Dim pRBC As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim lFldIndex As Integer
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow

        pRBC = pRaster
        pRasterBand = pRBC.Item(0)
        pTable = pRasterBand.AttributeTable
        ' Recycling is False, so each row fetched is a separate object that can be changed and
        ' stored during the loop.
        pCursor = pTable.Search(pQlt, False)
        pRow = pCursor.NextRow

        ' The field index is read from the table, so a filter that matches no row updates nothing.
        lFldIndex = pTable.FindField(strFldName)

        While Not pRow Is Nothing
            pRow.Value(lFldIndex) = vVal
            pRow.Store()
            pRow = pCursor.NextRow
        End While


        'clean pointer
        pRBC = Nothing
        pRasterBand = Nothing
        pRow = Nothing
        pCursor = Nothing
    End Sub
    ''' <summary>
    ''' Shows in a message box the value of sFieldName in one row of band 0's attribute table; it
    ''' returns nothing to the caller.
    ''' </summary>
    Public Sub Raster_AccessValueOfRasterTable(ByRef pRaster As IRaster, ByRef sFieldName As String, ByRef RowIndex As Short)

        '返回指定行的某列值
        Dim bHasRTB As Boolean
        Dim lFldIndex As Short
        Dim pRasterBand As IRasterBand
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim vVal As Object

        Dim pRBC As IRasterBandCollection
        pRBC = pRaster
        pRasterBand = pRBC.Item(0)
        ' HasTable sets bHasRTB through its argument; a band without a table ends the routine
        ' silently.
        pRasterBand.HasTable(bHasRTB)

        If bHasRTB = False Then Exit Sub

        pTable = pRasterBand.AttributeTable
        lFldIndex = pTable.FindField(sFieldName)  '得到字段索引

        ' ITable.GetRow looks up by object ID, so RowIndex is treated as an object ID rather than
        ' a position.
        pRow = pTable.GetRow(RowIndex)
        vVal = pRow.Value(lFldIndex)

        MsgBox(vVal)

    End Sub

    ''' <summary>
    ''' Directs the output of the zonal operator to a raster workspace in the folder at sPath. It
    ''' must be called before the operator runs, so that its results are written there.
    ''' </summary>
    Public Sub Raster_ZoneOpoutput(ByRef pZoneOp As IZonalOp, ByRef sPath As String)
        Dim pResEnv As IRasterAnalysisEnvironment

        Dim pRasterWSFact As IWorkspaceFactory
        Dim pRasterWS As IWorkspace

        pResEnv = pZoneOp
        pRasterWSFact = New RasterWorkspaceFactory

        ' OpenFromFile opens an existing folder, so an error is raised here if sPath is not a
        ' folder that can be opened as a raster workspace.
        pRasterWS = pRasterWSFact.OpenFromFile(sPath, 0)
        pResEnv.OutWorkspace = pRasterWS
    End Sub

    ''' <summary>
    ''' Returns the statistics object of band 0 only, so the other bands of a multiband raster are
    ''' ignored.
    ''' </summary>
    Public Function Raster_getStatistics( _
            ByRef pRaster As IRaster) _
            As IRasterStatistics
        Dim pRBC As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim pRSta As IRasterStatistics
        pRBC = pRaster
        pRasterBand = pRBC.Item(0)
        pRSta = pRasterBand.Statistics

        'clean pointers
        pRBC = Nothing
        pRasterBand = Nothing

        Raster_getStatistics = pRSta
    End Function

    ''' <summary>
    ''' Goes from the raster's band 0 to its raster dataset and then to that dataset's band 0, so
    ''' the returned properties describe the stored dataset rather than the in-memory raster.
    ''' </summary>
    Public Function Raster_getProps( _
            ByRef pRaster As IRaster) _
            As IRasterProps
 
        Dim pRBC As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim pRDS As IRasterDataset
        Dim pRProp As IRasterProps

        pRBC = pRaster
        pRasterBand = pRBC.Item(0)
        pRDS = pRasterBand.RasterDataset

        pRBC = pRDS
        pRasterBand = pRBC.Item(0)

        pRProp = pRasterBand
    
        'clean pointer
        pRDS = Nothing
        pRBC = Nothing
        pRasterBand = Nothing

        Raster_getProps = pRProp
    End Function
    Public Function Raster_GetCursor(ByRef pGeoDataset As IGeoDataset) As ICursor
        Dim pTable As ITable
        Dim pCursor As ICursor
        pTable = pGeoDataset
        pCursor = pTable

    End Function
#End Region

#Region "Selection Related"
    ''' <summary>
    ''' Replaces the feature's shape with its buffer at distance dblBufferValue, in the units of the
    ''' shape's spatial reference, and stores the feature.
    ''' </summary>
    Public Function Sel_SetFeatureBuffer(ByRef pFeature As IFeature, ByRef dblBufferValue As Double, _
                                ByRef eFType As esriGeometryType) As IFeature
        Dim pPnt As IPoint
        Dim pTopo As ITopologicalOperator
        Dim pPoly As IPolygon
        Dim pPly As IPolyline

        pTopo = pFeature.Shape
        '根据要素类型生成缓冲区

        If eFType = esriGeometryType.esriGeometryPoint Then
            pPnt = New PointClass
            ' For point and polygon types the new shape is the buffer polygon, e.g. a point
            ' buffered by 100 becomes a circle of radius 100.
            pPoly = pTopo.Buffer(dblBufferValue)
            pFeature.Shape = pPoly
        ElseIf eFType = esriGeometryType.esriGeometryPolygon Then
            pPoly = New PolygonClass
            pPoly = pTopo.Buffer(dblBufferValue)
            pFeature.Shape = pPoly
        ElseIf eFType = esriGeometryType.esriGeometryPolyline Then
            pPly = New PolylineClass()
            ' For polylines the buffer polygon's boundary is taken, so the stored shape is the
            ' outline polyline of the buffer rather than an area. For any other type the shape is
            ' left as it is and only stored.
            pPly = CType(pTopo.Buffer(dblBufferValue), ITopologicalOperator).Boundary
            pFeature.Shape = pPly
        End If

        pFeature.Store()
        Sel_SetFeatureBuffer = pFeature
    End Function
#End Region

#Region "Other"
    ''' <summary>
    ''' Exports the input dataset with selection set pSelset to a new table at sOutPathName, then
    ''' opens and returns that table.
    ''' </summary>
    Public Function Table_ExportToTable(ByRef pApp As IApplication, _
                                        ByRef pInputDataset As IDataset, ByRef sOutPathName As String, _
                                        ByRef sOutDatasetName As String, _
                                       ByRef pSelset As ISelectionSet, ByRef ProIDType As mshWS_PROGIDTYPE) As ITable
        ' Function to export the table to some folder/geodatabase in the form of an ITable COM object
        On Error GoTo ErrHandler

        'Get the Input feature class dataset name.
        Dim pInDataset As IDataset = pInputDataset
        Dim pInDatasetName As IDatasetName = pInDataset.FullName

        'Instantiate A workspace factory to open the output location, which can
        'either be a personal geodatabase or a folder to save the output table
        Dim pWorkspaceFactory As IWorkspaceFactory
        ' Only the two listed workspace types set a factory; for any other value it stays Nothing,
        ' and the OpenFromFile call below raises an error that jumps to the handler.
        If ProIDType = mshWS_PROGIDTYPE.eAccessworkspacefactory Then
            pWorkspaceFactory = New AccessWorkspaceFactory
        ElseIf ProIDType = mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory Then
            pWorkspaceFactory = New ShapefileWorkspaceFactory
        End If

        Dim pFWorkspace As IWorkspace = pWorkspaceFactory.OpenFromFile(sOutPathName, 0)

        Dim pFWorkspaceDataset As IDataset = pFWorkspace
        Dim pFWSName As IWorkspaceName = pFWorkspaceDataset.FullName

        'Instantiate an output table name object.
        Dim pOutFeatONameFile As IDatasetName
        pOutFeatONameFile = New TableName
        With pOutFeatONameFile
            ' The name actually used is read back from this name object when the table is
            ' reopened, so the returned table matches the table that was written.
            .Name = WS_GetUniqueFileName(sOutPathName, sOutDatasetName, "")
            .WorkspaceName = pFWSName
        End With

        'Create an export operation and execute it.
        Dim pExportOp As IExportOperation
        pExportOp = New ExportOperation()
        ' No query filter is passed, so the rows exported come from pSelset; the application
        ' window handle is passed as the parent window for the export.
        pExportOp.ExportTable(pInDatasetName, Nothing, pSelset, pOutFeatONameFile, pApp.hWnd)

        'Open the newly written table.
        Table_ExportToTable = WS_OpenDataset(sOutPathName, pOutFeatONameFile.Name)
        Exit Function
ErrHandler:
        ' After an error the message is shown and the function returns Nothing.
        MsgBox(Err.Number & " " & Err.Description)
    End Function

#End Region

End Module
End Namespace
