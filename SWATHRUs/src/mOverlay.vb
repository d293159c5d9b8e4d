Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoAnalyst

''' <summary>
''' The overlay of frmLULS: the reclassified land use, soils and slope grids inside each subbasin of
''' the Watershed grid, as the table uncomb (one row per combination), MasterProgress.NumLuClasses,
''' and optionally LandUseSoilsReport.txt and the feature class FullHru.
''' </summary>
Module mOverlay

    ''' <summary>
    ''' Runs the whole overlay in one pass. It reads five grids fully into memory and samples the
    ''' class grids and the slope grid at the centre of every Watershed cell. It groups the cells by
    ''' subbasin, land use, soil and slope class, then writes uncomb and NumLuClasses, and on
    ''' request the report and FullHru. It returns True only when every step finishes; an error goes
    ''' to ErrHandler, and no overlapping cell ends it with a message and False.
    ''' </summary>
    Public Function OverlayLandUseSoilsSlope(ByVal bReport As Boolean, ByVal bFullHru As Boolean) As Boolean
        On Error GoTo ErrHandler

        Dim pGrids(4) As IRasterDataset
        Dim pBlocks(4) As IPixelBlock
        Dim pProps(4) As IRasterProps
        Dim vCells(4) As Object
        Dim pFWS As IFeatureWorkspace
        Dim pDbfWS As IFeatureWorkspace
        Dim dicLU, dicSoil, dicSlope As Dictionary(Of String, String)
        Dim dicComb As New Dictionary(Of String, Integer)
        Dim lstComb As New List(Of String())
        Dim lstCells As New List(Of Double())
        Dim iComb(,) As Integer
        Dim pEnv As IEnvelope
        Dim dCell, dCellArea, x, y As Double
        Dim iRow, iCol, i, j As Integer
        Dim sKey As String
        Dim sComb() As String

        'Open the Watershed (subbasin) grid, the three reclassified grids and the slope grid
        pGrids(0) = ws_opendataset(m_wsnGrid, m_wsnWshdGrid)
        ' GridOfLayer takes the grid name out of the layer title, so these three layers must be
        ' named "Title(grid)".
        pGrids(1) = ws_opendataset(m_wsnGrid, GridOfLayer(sLandUseLyrName))
        pGrids(2) = ws_opendataset(m_wsnGrid, GridOfLayer(sLandSoilLyrName))
        pGrids(3) = ws_opendataset(m_wsnGrid, GridOfLayer(sLandSlopeLyrName))
        ' Slope holds slope values, averaged per combination into MEAN_SLOPE, while the grid at
        ' index 3 supplies the slope class used as SLOPE_NUM and as the key into SlopeRemap.
        pGrids(4) = ws_opendataset(m_wsnGrid, "Slope")
        For i = 0 To 4
            ' Each ReadGridBlock call also fills the matching pProps entry, which CellValue needs
            ' later to turn map points into columns and rows.
            pBlocks(i) = ReadGridBlock(pGrids(i), pProps(i))
        Next

        'The class names of the grid values
        pFWS = openAccessWorkspace(m_wsnOutGDB)
        pDbfWS = New ShapefileWorkspaceFactory().OpenFromFile(sTablesLocation, 0)
        ' Land use and soil codes take two steps: TableCodes maps the join table's ObjectID to its
        ' code, then ValueCodes re-keys that map by grid value through the raster's value table.
        dicLU = ValueCodes(pGrids(1), TableCodes(pDbfWS.OpenTable(sTableLUJoinName), "ObjectID", "LUSwat"))
        dicSoil = ValueCodes(pGrids(2), TableCodes(pDbfWS.OpenTable(sTableLSJoinName), "ObjectID", "Soil"))
        ' Slope classes are grid values already, so SlopeRemap maps them to names directly, with
        ' no value-table step.
        dicSlope = TableCodes(pFWS.OpenTable("SlopeRemap"), "SlopeClass", "SlopeName")

        'Each subbasin cell: the land use, soil and slope class under its centre
        pEnv = pProps(0).Extent
        ' The Watershed grid sets the sampling lattice, and cells are stepped by its X cell size
        ' in both directions.
        dCell = pProps(0).MeanCellSize.X
        ' Hectares per Watershed cell: the cell size in ground units, squared, over 10000; a 30
        ' cell with a factor of 1 gives 900 / 10000 = 0.09 ha.
        dCellArea = (dCell * unit_XYFactor(pGrids(0))) ^ 2 / 10000
        ' iComb is indexed (column, row) and keeps 0 for cells without a combination;
        ' CreateFullHru relies on that.
        ReDim iComb(pProps(0).Width - 1, pProps(0).Height - 1)
        For iRow = 0 To pProps(0).Height - 1
            For iCol = 0 To pProps(0).Width - 1
                ' Centre of the cell in map coordinates, with rows counted down from YMax; with
                ' XMin 1000, cell size 30 and iCol 2, x = 1000 + 2.5 × 30 = 1075.
                x = pEnv.XMin + (iCol + 0.5) * dCell
                y = pEnv.YMax - (iRow + 0.5) * dCell
                For i = 0 To 4
                    ' Sampling by map point lets the other grids differ in extent and cell size;
                    ' each returns the cell that contains the point, or Nothing.
                    vCells(i) = CellValue(pBlocks(i), pProps(i), x, y)
                Next
                ' A cell counts only where subbasin, land use, soil and slope class all have data;
                ' the slope value at index 4 may be missing.
                If vCells(0) Is Nothing Or vCells(1) Is Nothing Or vCells(2) Is Nothing Or vCells(3) Is Nothing Then Continue For
                ' Subbasin 3, land use 12, soil 4 and slope class 1 give the key "3|12|4|1".
                sKey = vCells(0) & "|" & vCells(1) & "|" & vCells(2) & "|" & vCells(3)
                If Not dicComb.ContainsKey(sKey) Then
                    ' A new combination gets the next index, which keeps lstComb and lstCells
                    ' parallel and orders them by first appearance in the row scan.
                    dicComb.Add(sKey, lstComb.Count)
                    ' Every later step uses this layout: 0 subbasin, 1 land use value, 2 its code,
                    ' 3 soil value, 4 its code, 5 slope class, 6 its name. CodeOf falls back to
                    ' the value text when no code is known.
                    sComb = {vCells(0), vCells(1), CodeOf(dicLU, vCells(1)), vCells(2), CodeOf(dicSoil, vCells(2)), vCells(3), CodeOf(dicSlope, vCells(3))}
                    lstComb.Add(sComb)
                    lstCells.Add(New Double() {0, 0})
                End If
                j = dicComb(sKey)
                ' Element 0 counts cells and element 1 sums slope values; MEAN_SLOPE and AREA come
                ' from these two.
                lstCells(j)(0) = lstCells(j)(0) + 1
                If Not vCells(4) Is Nothing Then lstCells(j)(1) = lstCells(j)(1) + vCells(4)
                ' The index is stored plus 1 so that 0 still means no combination.
                iComb(iCol, iRow) = j + 1
            Next
        Next
        ' Exit Function here leaves the result False without writing uncomb or MasterProgress.
        If lstComb.Count = 0 Then
            MsgBox("The land use, soils and slope grids do not overlap the watershed.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Function
        End If

        'Table uncomb: one row per subbasin, land use, soil and slope class
        Dim sFields() As String = {"SUBBASIN", "LU_NUM", "LU_CODE", "SOIL_NUM", "SOIL_CODE", "SLOPE_NUM", "SLOPE_CD", "MEAN_SLOPE", "AREA", "UNCOMB"}
        ' There is one type letter per name: codes and UNCOMB are text, class numbers long,
        ' MEAN_SLOPE and AREA double. NewFields puts OID at field 0, which is why the values below
        ' start at field 1.
        Dim pTable As ITable = CreatePGDBTable(pFWS, "uncomb", NewFields(sFields, "LLSLSLSDDS"))
        Dim pRow As IRow
        Dim lstLU As New List(Of String)
        For j = 0 To lstComb.Count - 1
            sComb = lstComb(j)
            pRow = pTable.CreateRow
            For i = 0 To 6
                ' Fields 1 to 7 take sComb(0) to sComb(6) in the order of sFields.
                pRow.Value(i + 1) = sComb(i)
            Next
            ' Four cells with a slope sum of 16 give a mean slope of 4.
            pRow.Value(8) = lstCells(j)(1) / lstCells(j)(0)
            ' 250 cells of 0.09 ha give 22.5 ha.
            pRow.Value(9) = lstCells(j)(0) * dCellArea
            ' The three codes are joined by "_", as in "AGRL_SA_0-5".
            pRow.Value(10) = sComb(2) & "_" & sComb(4) & "_" & sComb(6)
            pRow.Store()
            ' This counts distinct land use codes rather than grid values, so two values sharing a
            ' code count once.
            If Not lstLU.Contains(sComb(2)) Then lstLU.Add(sComb(2))
        Next

        'The number of land use classes enables the HRU definition
        pTable = pFWS.OpenTable("MasterProgress")
        ' Only the first row the cursor returns from MasterProgress is updated.
        pRow = pTable.Search(Nothing, False).NextRow
        pRow.Value(pTable.FindField("NumLuClasses")) = lstLU.Count
        pRow.Store()

        ' Both outputs reuse the lists built above; FullHru also needs iComb, which is sized like
        ' the Watershed grid.
        If bReport Then WriteOverlayReport(lstComb, lstCells, dCellArea)
        If bFullHru Then CreateFullHru(pFWS, pGrids(0), pProps(0), iComb, lstComb, lstCells, dCellArea)

        OverlayLandUseSoilsSlope = True
        Exit Function

ErrHandler:
        ' Err.Description is shown and the result set to False.
        MsgBox("Overlay of land use, soils and slope failed: " & Err.Description, MsgBoxStyle.Critical, "ArcSWAT")
        OverlayLandUseSoilsSlope = False
    End Function

    ''' <summary>
    ''' The grid name of a layer named "Title(grid)".
    ''' </summary>
    Private Function GridOfLayer(ByVal sLayerName As String) As String
        ' Takes the text between the first "(" and the last character. For "Landuse(lu1)", InStr
        ' is 8 and Len is 12, so Mid(…, 9, 3) gives "lu1". Without "(", InStr is 0 and the result
        ' is everything but the last character.
        GridOfLayer = Mid(sLayerName, InStr(sLayerName, "(") + 1, Len(sLayerName) - InStr(sLayerName, "(") - 1)
    End Function

    ''' <summary>
    ''' All cells of the first band of a grid in one pixel block; pProps gets the grid's properties.
    ''' </summary>
    Private Function ReadGridBlock(ByVal pRasterDataset As IRasterDataset, ByRef pProps As IRasterProps) As IPixelBlock
        Dim pBandCol As IRasterBandCollection
        Dim pRawPixels As IRawPixels
        Dim pPnt As IPnt

        ' Reads the default raster's first band; pProps is set by reference from the same raw
        ' pixels, so the caller gets that band's extent, size and NoData value.
        pBandCol = pRasterDataset.CreateDefaultRaster
        pRawPixels = pBandCol.Item(0)
        pProps = pRawPixels
        pPnt = New DblPnt
        pPnt.SetCoords(pProps.Width, pProps.Height)
        ' The block spans the whole grid, so the read from pixel 0,0 fills it in one call.
        ReadGridBlock = pRawPixels.CreatePixelBlock(pPnt)
        pPnt.SetCoords(0, 0)
        pRawPixels.Read(pPnt, ReadGridBlock)
    End Function

    ''' <summary>
    ''' The value of the grid's cell under the map point x, y; Nothing outside the grid or on NoData.
    ''' </summary>
    Private Function CellValue(ByVal pBlock As IPixelBlock, ByVal pProps As IRasterProps, ByVal x As Double, ByVal y As Double) As Object
        Dim iCol, iRow As Integer
        Dim dCell As Double = pProps.MeanCellSize.X

        CellValue = Nothing
        ' Int floors, so points left of XMin or above YMax give negative indexes and are rejected
        ' by the next check. With x 1075, XMin 990 and cell size 10, Int(8.5) gives column 8.
        iCol = Int((x - pProps.Extent.XMin) / dCell)
        iRow = Int((pProps.Extent.YMax - y) / dCell)
        If iCol < 0 Or iRow < 0 Or iCol >= pProps.Width Or iRow >= pProps.Height Then Exit Function
        ' NoData cells return Nothing just as cells outside the grid do, so the caller treats both
        ' alike.
        If pBlock.GetVal(0, iCol, iRow) = pProps.NoDataValue Then Exit Function
        CellValue = pBlock.GetVal(0, iCol, iRow)
    End Function

    ''' <summary>
    ''' The values of sNameField by the values of sKeyField (as text) of a table.
    ''' </summary>
    Private Function TableCodes(ByVal pTable As ITable, ByVal sKeyField As String, ByVal sNameField As String) As Dictionary(Of String, String)
        Dim dicCodes As New Dictionary(Of String, String)
        Dim pCursor As ICursor = pTable.Search(Nothing, False)
        Dim pRow As IRow = pCursor.NextRow

        Do While Not pRow Is Nothing
            ' Keys are compared as text through CStr, whatever the field types. A repeated key
            ' keeps the name from the last row, and names are trimmed.
            dicCodes(CStr(pRow.Value(pTable.FindField(sKeyField)))) = Trim(pRow.Value(pTable.FindField(sNameField)))
            pRow = pCursor.NextRow
        Loop
        TableCodes = dicCodes
    End Function

    ''' <summary>
    ''' The codes of a join table (keyed by the row ID of the grid's value table, as the form joins
    ''' them) by the grid values.
    ''' </summary>
    Private Function ValueCodes(ByVal pRasterDataset As IRasterDataset, ByVal dicRowCodes As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim dicCodes As New Dictionary(Of String, String)
        Dim pBandCol As IRasterBandCollection = pRasterDataset
        ' In the value table of band 0, field 0 is taken as the row ID that the join table's
        ' ObjectID refers to, and its Value field gives the grid value.
        Dim pVat As ITable = pBandCol.Item(0).AttributeTable
        Dim pCursor As ICursor = pVat.Search(Nothing, False)
        Dim pRow As IRow = pCursor.NextRow

        Do While Not pRow Is Nothing
            ' Rows without a join entry are left out, so CodeOf later shows their raw value
            ' instead.
            If dicRowCodes.ContainsKey(CStr(pRow.Value(0))) Then dicCodes(CStr(pRow.Value(pVat.FindField("Value")))) = dicRowCodes(CStr(pRow.Value(0)))
            pRow = pCursor.NextRow
        Loop
        ValueCodes = dicCodes
    End Function

    Private Function CodeOf(ByVal dicCodes As Dictionary(Of String, String), ByVal vValue As Object) As String
        ' A value without a code returns its own text rather than failing.
        If dicCodes.ContainsKey(CStr(vValue)) Then CodeOf = dicCodes(CStr(vValue)) Else CodeOf = CStr(vValue)
    End Function

    ''' <summary>
    ''' Fields OID and sNames, typed by the letters of sTypes: L long, D double, S text.
    ''' </summary>
    Private Function NewFields(ByVal sNames() As String, ByVal sTypes As String) As IFields
        Dim pFieldsEdit As IFieldsEdit = New Fields
        Dim pFieldEdit As IFieldEdit
        Dim i As Integer

        ' The count must be set before fields are assigned, and it is one more than the names to
        ' make room for OID at index 0.
        pFieldsEdit.FieldCount = sNames.Length + 1
        pFieldEdit = New Field
        pFieldEdit.Name = "OID"
        pFieldEdit.Type = esriFieldType.esriFieldTypeOID
        pFieldsEdit.Field(0) = pFieldEdit
        For i = 0 To sNames.Length - 1
            pFieldEdit = New Field
            pFieldEdit.Name = sNames(i)
            pFieldEdit.AliasName = sNames(i)
            ' Letter i + 1 types name i; any letter other than L or D, or a missing letter, gives
            ' a text field of length 50.
            Select Case Mid(sTypes, i + 1, 1)
                Case "L" : pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                Case "D" : pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                Case Else
                    pFieldEdit.Type = esriFieldType.esriFieldTypeString
                    pFieldEdit.Length = 50
            End Select
            pFieldsEdit.Field(i + 1) = pFieldEdit
        Next
        NewFields = pFieldsEdit
    End Function

    ''' <summary>
    ''' Watershed\text\LandUseSoilsReport.txt: the area of each land use, soil and slope class in
    ''' hectares and in percent of the watershed, then of each subbasin.
    ''' </summary>
    Private Sub WriteOverlayReport(ByVal lstComb As List(Of String()), ByVal lstCells As List(Of Double()), ByVal dCellArea As Double)
        Dim lstSubs As New List(Of String)
        Dim iFile As Integer
        Dim j As Integer

        For j = 0 To lstComb.Count - 1
            If Not lstSubs.Contains(lstComb(j)(0)) Then lstSubs.Add(lstComb(j)(0))
        Next
        ' The sort is numeric through Val, so "10" follows "2" rather than "1".
        lstSubs.Sort(Function(a, b) Val(a).CompareTo(Val(b)))

        ' FileOpen in Output mode replaces any earlier report.
        If Not System.IO.Directory.Exists(m_wsnText) Then System.IO.Directory.CreateDirectory(m_wsnText)
        iFile = FreeFile()
        FileOpen(iFile, m_wsnText & "\LandUseSoilsReport.txt", OpenMode.Output)
        PrintLine(iFile, "-----------------------------------------------------------------------------------------")
        PrintLine(iFile, "Land Use, Soils, Slope Distribution" & Space(5) & Now.ToString)
        PrintLine(iFile, "-----------------------------------------------------------------------------------------")
        PrintLine(iFile, "")
        ' Watershed totals come first (sSub Nothing), then one section per subbasin in the sorted
        ' order.
        ReportClasses(iFile, "Watershed", Nothing, lstComb, lstCells, dCellArea)
        For Each sSub As String In lstSubs
            ReportClasses(iFile, "SUBBASIN #" & sSub, sSub, lstComb, lstCells, dCellArea)
        Next
        FileClose(iFile)
    End Sub

    ''' <summary>
    ''' The area lines of the watershed (sSub Nothing) or of one subbasin.
    ''' </summary>
    Private Sub ReportClasses(ByVal iFile As Integer, ByVal sTitle As String, ByVal sSub As String, ByVal lstComb As List(Of String()), ByVal lstCells As List(Of Double()), ByVal dCellArea As Double)
        Dim sHeads() As String = {"LANDUSE:", "SOILS:", "SLOPE:"}
        Dim dicClass As Dictionary(Of String, Double)
        Dim dTotal As Double
        Dim i, j As Integer

        dTotal = 0
        For j = 0 To lstComb.Count - 1
            ' dTotal is the area of the watershed or of the subbasin. Every listed combination has
            ' at least one cell, so it is above zero for any subbasin that appears.
            If sSub Is Nothing OrElse lstComb(j)(0) = sSub Then dTotal = dTotal + lstCells(j)(0) * dCellArea
        Next
        PrintLine(iFile, sTitle.PadRight(40) & "Area [ha]".PadLeft(15) & "%Area".PadLeft(12))
        PrintLine(iFile, "".PadRight(40) & Format(dTotal, "0.00").PadLeft(15))
        For i = 0 To 2
            dicClass = New Dictionary(Of String, Double)
            For j = 0 To lstComb.Count - 1
                If sSub Is Nothing OrElse lstComb(j)(0) = sSub Then
                    ' Columns 2, 4 and 6 of sComb are the land use code, soil code and slope name
                    ' for i = 0, 1 and 2; areas of combinations sharing a class add up.
                    If Not dicClass.ContainsKey(lstComb(j)(2 + 2 * i)) Then dicClass(lstComb(j)(2 + 2 * i)) = 0
                    dicClass(lstComb(j)(2 + 2 * i)) = dicClass(lstComb(j)(2 + 2 * i)) + lstCells(j)(0) * dCellArea
                End If
            Next
            PrintLine(iFile, sHeads(i))
            For Each sClass As String In dicClass.Keys
                ' AGRL with 55 ha of a 100 ha subbasin prints 55.00 under Area and 55.00 under
                ' %Area.
                PrintLine(iFile, Space(8) & sClass.PadRight(32) & Format(dicClass(sClass), "0.00").PadLeft(15) & Format(dicClass(sClass) / dTotal * 100, "0.00").PadLeft(12))
            Next
        Next
        PrintLine(iFile, "-----------------------------------------------------------------------------------------")
        PrintLine(iFile, "")
    End Sub

    ''' <summary>
    ''' The feature class FullHru of the project geodatabase: one polygon per combination of the
    ''' overlay (the cells of iComb), with SUBBASIN, LANDUSE, SOIL, SLP, UNIQUECOMB and AREA (ha).
    ''' </summary>
    Private Sub CreateFullHru(ByVal pFWS As IFeatureWorkspace, ByVal pWshdGrid As IRasterDataset, ByVal pProps As IRasterProps, ByVal iComb(,) As Integer, ByVal lstComb As List(Of String()), ByVal lstCells As List(Of Double()), ByVal dCellArea As Double)
        Dim pRasterAnalEnv As IRasterAnalysisEnvironment
        Dim pMakerOp As IRasterMakerOp
        Dim pBandCol As IRasterBandCollection
        Dim pRawPixels As IRawPixels
        Dim pBlock As IPixelBlock
        Dim pPnt As IPnt
        Dim vValues As Object
        Dim pFeatureClass As IFeatureClass
        Dim pCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim sComb() As String
        Dim i, j As Integer

        'A grid of the combination numbers (1 to n) over the Watershed grid
        pMakerOp = New RasterMakerOp
        pRasterAnalEnv = pMakerOp
        ' The constant raster takes the Watershed grid's extent and cell size, so its cells line
        ' up one to one with iComb.
        pRasterAnalEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pWshdGrid, pWshdGrid)
        pRasterAnalEnv.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pWshdGrid)
        ' MakeConstant(0, True) gives an integer raster that is then overwritten with combination
        ' numbers.
        pBandCol = pMakerOp.MakeConstant(0, True)
        pRawPixels = pBandCol.Item(0)
        pPnt = New DblPnt
        pPnt.SetCoords(pProps.Width, pProps.Height)
        pBlock = pRawPixels.CreatePixelBlock(pPnt)
        ' The safe array is indexed (column, row), like iComb.
        vValues = pBlock.SafeArray(0)
        For i = 0 To pProps.Width - 1
            For j = 0 To pProps.Height - 1
                ' Cells without a combination get the Watershed grid's NoData value.
                If iComb(i, j) > 0 Then vValues(i, j) = iComb(i, j) Else vValues(i, j) = pProps.NoDataValue
            Next
        Next
        pBlock.SafeArray(0) = vValues
        pPnt.SetCoords(0, 0)
        ' Writing the block at pixel 0,0 puts the numbers into the raster behind pBandCol before
        ' it is converted.
        pRawPixels.Write(pPnt, pBlock)

        'Its polygons, with the combination's fields
        DeleteAccessTable("FullHru", m_wsnOutGDB)
        pFeatureClass = New RasterConversionOp().RasterDataToPolygonFeatureData(pBandCol, pFWS, "FullHru")
        Table_AddField(pFeatureClass, "SUBBASIN", True, esriFieldType.esriFieldTypeInteger, 10)
        Table_AddField(pFeatureClass, "LANDUSE", True, esriFieldType.esriFieldTypeString, 50)
        Table_AddField(pFeatureClass, "SOIL", True, esriFieldType.esriFieldTypeString, 50)
        Table_AddField(pFeatureClass, "SLP", True, esriFieldType.esriFieldTypeString, 50)
        Table_AddField(pFeatureClass, "UNIQUECOMB", True, esriFieldType.esriFieldTypeString, 150)
        Table_AddField(pFeatureClass, "AREA", True, esriFieldType.esriFieldTypeDouble, 20)
        pCursor = pFeatureClass.Update(Nothing, False)
        pFeature = pCursor.NextFeature
        Do While Not pFeature Is Nothing
            ' GRIDCODE carries the cell value, so subtracting 1 undoes the +1 stored in iComb and
            ' gives the index into lstComb and lstCells.
            j = pFeature.Value(pFeature.Fields.FindField("GRIDCODE")) - 1
            sComb = lstComb(j)
            pFeature.Value(pFeature.Fields.FindField("SUBBASIN")) = sComb(0)
            pFeature.Value(pFeature.Fields.FindField("LANDUSE")) = sComb(2)
            pFeature.Value(pFeature.Fields.FindField("SOIL")) = sComb(4)
            pFeature.Value(pFeature.Fields.FindField("SLP")) = sComb(6)
            pFeature.Value(pFeature.Fields.FindField("UNIQUECOMB")) = sComb(2) & "_" & sComb(4) & "_" & sComb(6)
            ' AREA is the combination's area, from its cell count.
            pFeature.Value(pFeature.Fields.FindField("AREA")) = lstCells(j)(0) * dCellArea
            pCursor.UpdateFeature(pFeature)
            pFeature = pCursor.NextFeature
        Loop
        ' Releasing the cursor ends the update.
        pCursor = Nothing
    End Sub

End Module
