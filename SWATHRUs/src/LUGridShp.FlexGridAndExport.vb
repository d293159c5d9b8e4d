Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB


Module LUGridShp

    Public Sub AddColToFlexGrid(ByVal sColName As String, ByVal pJoinedVat As ITable)
        ' Any failure shows the error text and stops, leaving the new column in the grid with the
        ' rows filled so far.
        On Error GoTo ErrHandler
        'add a column to the grid of lu/soils (at the end) and fill it

        Dim iColCnt As Integer
        Dim i As Integer
        Dim iColIndex As Integer
        Dim iRowCnt As Integer
        Dim val As Object
        Dim pCursor As ICursor
        Dim pRow As IRow

        'add a new column

        iColCnt = frmLuSoils.FlexGridSoils.Cols + 1
        With frmLuSoils.FlexGridSoils
            .Cols = iColCnt
            .TextMatrix(0, iColCnt - 1) = sColName

            'select the column header and set the color and style
            .Row = 0
            ' Cell formatting applies to the selected cells, so the new header cell is selected
            ' first.
            .Col = iColCnt - 1
            .RowSel = 0
            .ColSel = iColCnt - 1
            .CellFontBold = True
            .CellAlignment = 4

            .Row = 0
            .Col = 0
        End With

        'fill in the column data
        iColIndex = pJoinedVat.FindField(sColName)
        iRowCnt = pJoinedVat.RowCount(Nothing)

        ' Grid row 0 holds the headers, so table row i is written to grid row i + 1.
        pCursor = pJoinedVat.Search(Nothing, False)
        For i = 0 To iRowCnt - 1
            pRow = pCursor.NextRow()
            val = pRow.Value(iColIndex)
            ' Null values show as empty cells.
            If IsDBNull(val) Then
                frmLuSoils.FlexGridSoils.TextMatrix(i + 1, iColCnt - 1) = ""
            Else
                frmLuSoils.FlexGridSoils.TextMatrix(i + 1, iColCnt - 1) = CStr(val & "")
            End If

        Next


        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub ExportFc()
        On Error GoTo ErrHandler

        'Set a reference to ESRI ArcGIS DataSourcesGDB 9.2 object library and Geodatabase UI required 
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pWorkSpace As IWorkspace
        Dim pDatasetName As IDatasetName
        Dim pExportOp As IExportOperation
        Dim pDatasetNames As IEnumDatasetName
        Dim pFcName As IFeatureClassName
        Dim pOut As IDatasetName

        pWorkspaceFactory = New AccessWorkspaceFactoryClass
        pWorkSpace = pWorkspaceFactory.OpenFromFile("c:\esri\samplemaps\joshuatreenp\joshuatree.mdb", 0)

        'locate the required dataset name object
        pDatasetNames = pWorkSpace.DatasetNames(esriDatasetType.esriDTFeatureClass)
        pDatasetName = pDatasetNames.Next

        ' The search stops at the first feature class named "Campgrounds".
        Do Until pDatasetName Is Nothing
            'change the name of the layer as required
            If pDatasetName.Name = "Campgrounds" Then Exit Do
            pDatasetName = pDatasetNames.Next()
        Loop

        If pDatasetName Is Nothing OrElse pDatasetName.Name = "" Then Exit Sub

        'create an output feature class name
        pFcName = New FeatureClassName

        pOut = DirectCast(pFcName, ESRI.ArcGIS.Geodatabase.IDatasetName)

        pOut.Name = "Export1"


        Dim pOutWs As IWorkspaceName
        pOutWs = New WorkspaceName
        pOutWs.PathName = "c:\temp"
        ' The output workspace is a shapefile folder, so Export1 is written as a shapefile in
        ' c:\temp.
        pOutWs.WorkspaceFactoryProgID = "esriDataSourcesFile.shapefileworkspacefactory.1"
        pOut.WorkspaceName = pOutWs


        pFcName.FeatureType = esriFeatureType.esriFTSimple
        pFcName.ShapeType = esriGeometryType.esriGeometryPoint
        pFcName.ShapeFieldName = "Shape"

        'Export the feature class
        pExportOp = New ExportOperation
        ' With no filter, selection or geometry definition, every feature is exported.
        pExportOp.ExportFeatureClass(pDatasetName, Nothing, Nothing, Nothing, pOut, 0)

        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
    End Sub

End Module
