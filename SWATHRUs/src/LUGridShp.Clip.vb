' Clips a land use or soil raster to the watershed mask, measures how much of the watershed it
' covers, and sets the default raster analysis environment from the watershed grid.
' SetEnvironmentToDEM fills the module-level cell size dDEMCellSize and area factor dblAreaFactor,
' which ClipRaster reads, so it must run first. ClipRaster extracts the raster by the mask and
' counts the cells that hold data through an IsNull raster's attribute table. It turns that count
' into a percentage of the watershed area, then returns the clipped raster or Nothing depending on
' sCaseType and that percentage.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB

Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.GeoAnalyst

Partial Module LUGridShp

    ''' <summary>
    ''' Passed as the parent window handle to HandleError when SetEnvironmentToDEM fails.
    ''' </summary>
    Private m_ParentHWND As Integer

    ''' <summary>
    ''' Returns the mask-extracted raster only for the "landuse" or "landsoil" case with at least
    ''' 95% overlap. A missing mask, no overlap, low overlap, any other case type or an error all
    ''' leave the result as Nothing. It also sets the module-level dArea and dOverlapArea.
    ''' </summary>
    Function ClipRaster(ByVal pRaster As IRaster, _
                         ByVal pMask As IGeoDataset) As IRaster

        On Error GoTo ErrHandler

        ' A null mask ends here and returns Nothing, before any raster work.
        If pMask Is Nothing Then
            MsgBox("there is no watershed boundary", MsgBoxStyle.Critical, "ERROR")
            Exit Function
        End If

        Dim pInputGeoDataset As IGeoDataset
        pInputGeoDataset = pRaster

        ' Nearest neighbour keeps the original class codes when cells are resampled, rather than
        ' blending them into new values.
        pRaster.ResampleMethod = rstResamplingTypes.RSP_NearestNeighbor

        Dim pExtractionOp As IExtractionOp
        pExtractionOp = New RasterExtractionOp

        Dim pGeoDataset As IGeoDataset
        ' Cells outside the mask become NoData; this extracted raster, not the IsNull raster, is
        ' what the function returns.
        pGeoDataset = pExtractionOp.Raster(pRaster, pMask)

        Dim pMathOps As ESRI.ArcGIS.SpatialAnalyst.ILogicalOp
        pMathOps = New RasterMathOps

        Dim pGeoDataset2 As IGeoDataset
        ' IsNull gives 1 where the extracted raster is NoData and 0 where it holds data, so its
        ' attribute table has at most two value rows.
        pGeoDataset2 = pMathOps.IsNull(pGeoDataset)

        Dim pNewRaster As IRaster
        pNewRaster = pGeoDataset2

        Dim pRasterLayer As IRasterLayer
        pRasterLayer = New RasterLayer
        pRasterLayer.CreateFromRaster(pNewRaster)

        Dim pFeatureclass As IFeatureClass
        ' The mask must also be a feature class, because its area is measured from its features.
        pFeatureclass = pMask

        'Compute the area of the watershed.
        dArea = dFeatureClassArea(pFeatureclass)


        Dim dLayerHeight As Double
        Dim dLayerWidth As Double

        Dim dNoDataArea As Double
        Dim dTotalArea As Double
        Dim dPercentage As Double

        dLayerHeight = pRasterLayer.RowCount
        dLayerWidth = pRasterLayer.ColumnCount

        ' Cell count of the whole IsNull grid; this number times the cell area is the full grid
        ' area that the NoData area is compared against.
        dTotalArea = dLayerHeight * dLayerWidth

        'Get the attribute table.
        Dim pTable As ITable
        pTable = pRasterLayer

        Dim pValueFieldIndex As Integer
        Dim pCountFieldIndex As Integer

        Dim pRow As IRow
        Dim iCellValue As Integer

        pValueFieldIndex = pTable.FindField("value")
        pCountFieldIndex = pTable.FindField("count")

        ' Only the first table row is read, so the counts depend on which value comes first.
        pRow = pTable.GetRow(0)

        iCellValue = pRow.Value(pValueFieldIndex)

        ' Example: with cell size 30, dblAreaFactor 1, a first row of value 0 with count 1000 and
        ' a 40 by 30 grid, overlap = 1000*900 = 900000 and NoData = 1200*900 - 900000 = 180000.
        ' With dArea 90, the percentage is 900000/(90*10000)*100 = 100.
        If iCellValue = 0 Then
            dOverlapArea = pRow.Value(pCountFieldIndex) * dblAreaFactor * _
            CDbl(dDEMCellSize ^ 2)
            dNoDataArea = dTotalArea * CDbl(dDEMCellSize ^ 2) * dblAreaFactor - dOverlapArea
            dPercentage = (dOverlapArea / (dArea * 10000)) * 100
        Else
            ' Here the first row counts NoData cells; dPercentage stays 0 on this branch.
            dNoDataArea = pRow.Value(pCountFieldIndex) * CDbl(dDEMCellSize ^ 2) * dblAreaFactor
        End If


        ''Get the overlap area.
        If dNoDataArea = (dblAreaFactor * (dTotalArea) * CDbl(dDEMCellSize ^ 2)) Then
            ' Uses exact Double equality; it matches when every cell of the grid is NoData, and
            ' the function returns Nothing.
            MsgBox("There is no overlap with the watershed grid", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                "ArcSWAT")
            ClipRaster = Nothing
            Exit Function
        End If

        ' Both cases use the same limits: below 95% rejects the data, from 95% up to 99.9% accepts
        ' it with a warning, and 99.9% or more accepts it quietly. Any other sCaseType leaves the
        ' result as Nothing.
        Select Case sCaseType

            'The following types are for grid-based watershed delineations.
            Case "landuse"

                If dPercentage < 95 Then

                    ' Rejected: Nothing is returned and the user sees the percentage.
                    ClipRaster = Nothing
                    MsgBox("The percentage of overlap between the land use dataset and the watershed is only: " & Format(dPercentage, "0.00") & "%" & vbCr & _
                        "You must have greater than 95% overlap to continue.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Info")

                ElseIf dPercentage >= 95 And dPercentage < 99.9 Then

                    ' Accepted, with a warning that partial cover may leave some subbasins without
                    ' data.
                    ClipRaster = pGeoDataset

                    MsgBox("The landuse data have been succesfully loaded and clipped to" & vbCr & _
                        "the watershed boundary." & vbCr & vbCr & "CLIP DATA" & vbCr & "Overlap area (in map units): " & _
                        dOverlapArea & vbCr & "Percentage of overlap: " & Format(dPercentage, "0.00") & "%" & vbCr & _
                        "NoData area (in map units): " & dNoDataArea & vbCr & vbCr & _
                        "Overlap of < 100% may result in some subbasins without any land use data overlap. This will result in a failure " & _
                        "of the data overlay process. Please go back and ensure that all of your subbasins are covered by your land use dataset before proceeding.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                        "ArcSWAT")

                Else

                    ClipRaster = pGeoDataset

                    MsgBox("The landuse data have been succesfully loaded and clipped to" & vbCr & _
                        "the watershed boundary." & vbCr & vbCr & "CLIP DATA" & vbCr & "Overlap area (in map units): " & _
                        dOverlapArea & vbCr & "Percentage of overlap: " & Format(dPercentage, "0.00") & "%" & vbCr & _
                        "NoData area (in map units): " & dNoDataArea, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                        "Info")

                End If

            ' Same thresholds and outcomes as the land use case, with messages about soils.
            Case "landsoil"

                If dPercentage < 95 Then

                    ClipRaster = Nothing
                    MsgBox("The percentage of overlap between the soils dataset and the watershed is only: " & Format(dPercentage, "0.00") & "%" & vbCr & _
                        "You must have greater than 95% overlap to continue.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Info")

                ElseIf dPercentage >= 95 And dPercentage < 99.9 Then

                    ClipRaster = pGeoDataset

                    MsgBox("The soils data have been succesfully loaded and clipped to" & vbCr & _
                        "the watershed boundary." & vbCr & vbCr & "CLIP DATA" & vbCr & "Overlap area (in map units): " & _
                        dOverlapArea & vbCr & "Percentage of overlap: " & Format(dPercentage, "0.00") & "%" & vbCr & _
                        "NoData area (in map units): " & dNoDataArea & vbCr & vbCr & _
                        "Overlap of < 100% may result in some subbasins without any soils data overlap. This will result in a failure " & _
                        "of the data overlay process. Please go back and ensure that all of your subbasins are covered by your soils dataset before proceeding.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                        "ArcSWAT")

                Else

                    ClipRaster = pGeoDataset

                    MsgBox("The soils data have been succesfully loaded and clipped to" & vbCr & _
                        "the watershed boundary." & vbCr & vbCr & "CLIP DATA" & vbCr & "Overlap area (in map units): " & _
                        dOverlapArea & vbCr & "Percentage of overlap: " & Format(dPercentage, "0.00") & "%" & vbCr & _
                        "NoData area (in map units): " & dNoDataArea, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                        "Info")

                End If


        End Select

        ' Leaves the wait cursor on after the user closes the message box.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Exit Function

' Any runtime error shows its description and returns Nothing.
ErrHandler:
        MsgBox(Err.Description)
        Exit Function


    End Function

    ''' <summary>
    ''' Builds a fresh default raster analysis environment from the watershed grid m_wsnWshdGrid in
    ''' m_wsnGrid: its averaged cell size, extent and spatial reference. It also stores the cell
    ''' size and unit factors that ClipRaster uses for area arithmetic.
    ''' </summary>
    Sub SetEnvironmentToDEM()
        On Error GoTo ErrHandler

        ' An existing environment is reset before it is replaced below.
        If pRasAnEnv Is Nothing Then

        Else
            pRasAnEnv.Reset()
        End If

        Dim pRasterWSD As IRasterDataset
        Dim pRasterWorkspace As IRasterWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory

        pWorkspaceFactory = New RasterWorkspaceFactory
        pRasterWorkspace = pWorkspaceFactory.OpenFromFile(m_wsnGrid, 0)

        pRasterWSD = pRasterWorkspace.OpenRasterDataset(m_wsnWshdGrid)

        Dim pRasterLayer As IRasterLayer
        pRasterLayer = New RasterLayer
        pRasterLayer.CreateFromDataset(pRasterWSD)

        Dim pWSGeoDS, pGeoDataset As IGeoDataset
        pWSGeoDS = pRasterLayer.Raster


        pRasAnEnv = New RasterAnalysis

        pRasAnEnv.Reset()

        Dim pRasProps As IRasterProps
        pRasProps = pWSGeoDS

        Dim pPnt As IPnt
        pPnt = pRasProps.MeanCellSize

        ' The cell size is the mean of the X and Y cell sizes, so non-square cells are averaged
        ' into one value; dDEMCellSize gets the same value.
        pRasAnEnv.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, _
            (pPnt.X + pPnt.Y) / 2)

        dDEMCellSize = (pPnt.X + pPnt.Y) / 2


        dblXYFactor = unit_XYFactor(pRasterWSD)
        ' The area factor is the square of the linear unit factor, since areas scale with length
        ' squared.
        dblAreaFactor = Math.Pow(dblXYFactor, 2)

        Dim pWorkspace As IWorkspace
        pWorkspace = openAccessWorkspace(m_wsnOutGDB)

        Dim pFWorkspace As IFeatureWorkspace
        pFWorkspace = pWorkspace

        Dim pGeoDS As IGeoDataset
        pGeoDS = pGeoDataset

        pRasAnEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, _
                pWSGeoDS.Extent)

        pRasAnEnv.OutSpatialReference = pWSGeoDS.SpatialReference

        ' Later raster operations that use the default environment inherit this cell size, extent
        ' and spatial reference.
        pRasAnEnv.SetAsNewDefaultEnvironment()

        Exit Sub
' Errors are logged as fatal with the failing line number from Erl.
ErrHandler:
        HandleError(True, "setenvironment LUGridShp.vb " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)

    End Sub


End Module
