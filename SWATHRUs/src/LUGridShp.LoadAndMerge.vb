' Loads polygon shapefiles, coverages or polygon map layers into the shared inputArray so they can
' be merged. It merges shapefile layers into one shapefile with a basic geoprocessor, and merges
' grids by stacking their bands before writing one GRID. It also reads raster properties and
' converts polygon features to a grid at the DEM cell size. The routines share module state
' (inputArray, pPolygonFeatClass, pMergeFClass, sMergesLocation, pRasAnEnv) rather than passing
' results back. Most routines show errors in a message box and return without raising, so callers
' must check that state to tell whether a step worked.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Partial Module LUGridShp
    ''' <summary>
    ''' Opens shapefiles strEnumName2(1 To intLimit2) from one folder, wraps each in a new
    ''' FeatureLayer and appends it to a fresh inputArray as an ITable. The name and workspace
    ''' objects are created once and reset on each pass. If intLimit2 is below 1 the loop never
    ''' runs, so pFeatLayer stays Nothing and reading its FeatureClass after the loop raises an
    ''' error, which the handler reports.
    ''' </summary>
    Public Sub Shpdisk(ByVal strWorkspaceName As String, ByVal strEnumName2() As String, ByVal intLimit2 As Integer)
        On Error GoTo ERR_HANDLER
        Dim pMxDoc As IMxDocument
        Dim pLayer As ILayer
        Dim pName As IName
        Dim inputTable As ITable
        Dim FClass As IFeatureClass
        Dim pGeoDataSet As IGeoDataset
        Dim NFactory As INameFactory
        Dim pWSName As IWorkspaceName
        Dim FClassName2 As IFeatureClassName
        Dim pFeatLayer As IFeatureLayer
        Dim pDataSet2 As IDatasetName
        Dim i As Integer

        pMxDoc = m_pApp.Document
        NFactory = New NameFactory
        pWSName = New WorkspaceName
        FClassName2 = New FeatureClassName
        pDataSet2 = FClassName2

        inputArray = New ESRI.ArcGIS.esriSystem.Array

        For i = 1 To intLimit2
            pWSName.PathName = strWorkspaceName
            pWSName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"

            'Set the name, workspacename and Featureclassname of the input FeatureClass
            pDataSet2.Name = strEnumName2(i)
            ' The dataset name must carry the workspace before it is opened as a name.
            pDataSet2.WorkspaceName = pWSName

            pName = pDataSet2
            If TypeOf pName Is IFeatureClassName Then
                FClass = pName.Open()
                pGeoDataSet = FClass
            End If
            pFeatLayer = New FeatureLayer
            pLayer = pFeatLayer

            pFeatLayer.Name = pDataSet2.Name
            pFeatLayer.FeatureClass = FClass
            inputTable = pLayer

            ' If the layer cannot be cast to ITable, the routine leaves inputArray holding only
            ' the earlier entries and skips the assignments after the loop.
            If inputTable Is Nothing Then Exit Sub
            inputArray.Add(inputTable)
        Next i

        ' Only the last shapefile opened becomes the polygon and merge class. For example, with
        ' three names the third shapefile's class is used.
        pPolygonFeatClass = pFeatLayer.FeatureClass   'pPolygonFeatClass is assigned the featureclass of the polygon layer from shapefile that was chosen to be converted into grid
        pMergeFClass = pPolygonFeatClass

        pMxDoc = Nothing
        pName = Nothing
        NFactory = Nothing
        pWSName = Nothing

        Exit Sub

ERR_HANDLER:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Clears the list first, so repeated calls never pile up entries. A strTypeOfLayer other than
    ''' the two exact strings below adds nothing.
    ''' </summary>
    Public Sub AddItemFromView(ByVal lstBox As System.Windows.Forms.ListBox, ByVal strTypeOfLayer As String)
        On Error GoTo ERR_HANDLER

        ' This routine populates the List Box with the layers of the requested type loaded into the View
        ' (raster layers, or feature layers with polygon geometry)

        Dim pDoc As IMxDocument
        Dim pMap As IMap
        Dim pLayer As ILayer
        Dim iTotalNumberOfLayers As Integer
        Dim i As Integer
        Dim pRasLayer As IRasterLayer
        Dim pFeaLayer As IFeatureLayer
        Dim pFeaClass As IFeatureClass

        pDoc = m_pApp.Document
        pMap = pDoc.FocusMap

        lstBox.Items.Clear()

        ' Layer(i) is zero-based, so a map with 4 layers is walked as 0 to 3.
        iTotalNumberOfLayers = pMap.LayerCount
        If iTotalNumberOfLayers > 0 Then
            For i = 0 To iTotalNumberOfLayers - 1
                pLayer = pMap.Layer(i)
                Select Case strTypeOfLayer
                    Case "IRasterLayer"
                        If TypeOf pLayer Is IRasterLayer Then
                            lstBox.Items.Add(pLayer.Name)
                            pRasLayer = pLayer
                        End If
                    Case "IFeatureLayer"
                        If TypeOf pLayer Is IFeatureLayer Then
                            pFeaLayer = pLayer
                            pFeaClass = pFeaLayer.FeatureClass
                            ' Feature layers with a broken data source have no class and are
                            ' skipped, as are point and line layers.
                            If Not pFeaClass Is Nothing AndAlso pFeaClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                lstBox.Items.Add(pLayer.Name)
                            Else
                            End If
                        End If
                End Select
            Next i
        End If

        Exit Sub
ERR_HANDLER:
        MsgBox(Err.Description)

    End Sub
    ''' <summary>
    ''' Matches map layers to the selected names, where the names are indexed from 1. Every map
    ''' layer whose name matches is added, so two map layers with the same name both go in. A name
    ''' repeated in the selection adds its layer twice.
    ''' </summary>
    Public Sub Shpview(ByVal strArrayOfSelectedLayers As String(), ByVal intNumberOfSelectedItems As Integer)
        On Error GoTo ERR_HANDLER

        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pLayer As ILayer
        Dim iTotalNumberOfLayers As Integer
        Dim i As Integer, j As Integer
        Dim pFeatLayer As IFeatureLayer
        Dim pInputTable As ITable

        pMxDoc = m_pApp.Document
        inputArray = New ESRI.ArcGIS.esriSystem.Array

        pMap = pMxDoc.FocusMap
        iTotalNumberOfLayers = pMap.LayerCount

        ' The outer loop follows map order, so pPolygonFeatClass ends as the class of the last
        ' matching layer in the map, not the last one selected.
        For i = 0 To iTotalNumberOfLayers - 1
            For j = 1 To intNumberOfSelectedItems
                If pMap.Layer(i).Name = strArrayOfSelectedLayers(j) Then
                    pLayer = pMap.Layer(i)
                    pInputTable = pLayer
                    If pInputTable Is Nothing Then Exit Sub
                    inputArray.Add(pInputTable)
                    ' Converting a non-feature layer here raises an error, which goes to the
                    ' handler and leaves inputArray partly filled.
                    pFeatLayer = pLayer
                    pPolygonFeatClass = pFeatLayer.FeatureClass
                    pMergeFClass = pPolygonFeatClass
                End If
            Next
        Next i

        pMxDoc = Nothing
        pInputTable = Nothing

        Exit Sub
ERR_HANDLER:

        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Merges the layer tables in TableArray into one shapefile named sMergedShpName in
    ''' sMergesLocation. The result becomes both pPolygonFeatClass and pMergeFClass.
    ''' </summary>
    Public Sub MergeShp(ByVal TableArray As ESRI.ArcGIS.esriSystem.IArray)
        On Error GoTo ERR_HANDLER

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        Dim pMxDoc As IMxDocument
        Dim pGPBasic As IBasicGeoprocessor
        Dim pData As IDatasetName
        Dim pFeatClassName As IFeatureClassName
        Dim pFeatLayer1 As IFeatureLayer
        Dim pFeatClass As IFeatureClass
        Dim pRefLayer As ILayer
        Dim pWorkspaceName As IWorkspaceName
        Dim pFeatClassMerged As IFeatureClass
        Dim pFeatLayerDisp As IFeatureLayer

        pMxDoc = m_pApp.Document
        ' IArray is zero-based (CovDisk walks it from 0), so Element(1) is the second entry and
        ' TableArray needs at least two entries. That layer's shape type defines the output and it
        ' is passed to Merge as the schema source.
        pRefLayer = TableArray.Element(1)
        pFeatLayer1 = pRefLayer
        pFeatClass = pFeatLayer1.FeatureClass

        pFeatClassName = New FeatureClassName

        ' The output name only describes the shapefile to be created. Merge builds it from this
        ' name.
        With pFeatClassName
            .FeatureType = esriFeatureType.esriFTSimple
            .ShapeFieldName = "Shape"
            .ShapeType = pFeatClass.ShapeType
        End With

        pWorkspaceName = New WorkspaceName

        With pWorkspaceName
            .WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"
            .PathName = sMergesLocation
        End With

        pData = pFeatClassName
        pData.Name = sMergedShpName
        pData.WorkspaceName = pWorkspaceName
        pGPBasic = New BasicGeoprocessor

        ' Merge returns the new feature class. Any failure here skips the rest and leaves the wait
        ' cursor set.
        pFeatClassMerged = pGPBasic.Merge(TableArray, TableArray.Element(1), pFeatClassName)

        'Create the ReturnValue Feature layer

        pFeatLayerDisp = New FeatureLayer

        pFeatLayerDisp.FeatureClass = pFeatClassMerged
        pPolygonFeatClass = pFeatClassMerged

        ' The display layer is named after the new class's alias but is never added to the map.
        ' Only its class is kept.
        pFeatLayerDisp.Name = pFeatClassMerged.AliasName

        pMergeFClass = pFeatLayerDisp.FeatureClass

        pFeatLayer1 = Nothing
        pData = Nothing

        pFeatClassName = Nothing
        pWorkspaceName = Nothing

        pGPBasic = Nothing
        pFeatClassMerged = Nothing
        pFeatClass = Nothing

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        Exit Sub
ERR_HANDLER:
        MsgBox(Err.Description)
    End Sub


    ''' <summary>
    ''' Returns Nothing when pRaster is Nothing, and also after the error message when the cast to
    ''' IRasterProps fails.
    ''' </summary>
    Public Function GetRasterSpatialReference(ByVal pRaster As IRaster) As ISpatialReference
        On Error GoTo ERR_HANDLER

        Dim pRasterProps As IRasterProps
        If pRaster Is Nothing Then Exit Function
        pRasterProps = pRaster
        GetRasterSpatialReference = pRasterProps.SpatialReference

        Exit Function
ERR_HANDLER:
        MsgBox("GetRasterSpatialReference_ERR: " & Err.Description)
    End Function

    ''' <summary>
    ''' sProperty is matched without regard to case. For example, "height" becomes "HEIGHT" and
    ''' returns the row count. An unknown name returns Nothing, as does a Nothing raster.
    ''' </summary>
    Public Function GetARasterProperty(ByVal pRaster As IRaster, ByVal sProperty As String, Optional ByVal sRasterName As String = "") As Object
        On Error GoTo ERR_HANDLER

        If pRaster Is Nothing Then Exit Function

        Dim pRasterProps As IRasterProps
        Dim pPnt As IPnt

        pRasterProps = pRaster
        ' The mean cell size is read for every request, so a raster without properties fails here
        ' even when only HEIGHT is asked for.
        pPnt = pRasterProps.MeanCellSize

        Select Case UCase(sProperty)
            Case Is = "MEANCELLSIZE.X" : GetARasterProperty = pPnt.X
            Case Is = "MEANCELLSIZE.Y" : GetARasterProperty = pPnt.Y
            Case Is = "HEIGHT" : GetARasterProperty = pRasterProps.Height
            Case Is = "WIDTH" : GetARasterProperty = pRasterProps.Width
            Case Is = "ISINTEGER" : GetARasterProperty = pRasterProps.IsInteger
        End Select

        pRasterProps = Nothing
        ' pRaster is passed ByVal, so clearing it releases only this routine's reference.
        pRaster = Nothing
        Exit Function
ERR_HANDLER:
        MsgBox("GetARasterProperty_ERR: " & Err.Description)
    End Function


    ''' <summary>
    ''' WorkspaceLocations and strEnumName are parallel lists read from index 1. Each grid's bands
    ''' are appended in list order into one in-memory raster before the single merge.
    ''' </summary>
    ''' <summary>
    ''' Merges the grids strEnumName(1 To intLimit) of the folder strWorkspaceName into
    ''' sMergesLocation\sMergedGridsName, as MergeGridsFromView does for map layers.
    ''' </summary>
    Public Sub MergeGrids(ByVal strWorkspaceName As String, ByVal strEnumName() As String, ByVal intLimit As Integer)
        ' Sized intLimit + 1 so indices 1 To intLimit match strEnumName. For example, intLimit = 3
        ' gives slots 0 to 3, with slot 0 unused.
        Dim WorkspaceLocations(intLimit) As String
        Dim i As Integer
        For i = 1 To intLimit
            WorkspaceLocations(i) = strWorkspaceName
        Next i
        MergeGridsFromView(WorkspaceLocations, strEnumName, intLimit)
    End Sub

    ''' <summary>
    ''' WorkspaceLocations(i) and strEnumName(i) must be filled for i = 1 To intLimit. Fewer entries
    ''' raises an index error, which the handler reports.
    ''' </summary>
    Public Sub MergeGridsFromView(ByVal WorkspaceLocations() As String, ByVal strEnumName() As String, ByVal intLimit As Integer)
        On Error GoTo ERR_HANDLER

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        Dim i As Integer
        Dim pMxDoc As IMxDocument

        'Merge Raster with the IEnumeration from GeoProccessor

        Dim pRaster As IRaster
        Dim pWorkspaceFact As IWorkspaceFactory
        Dim pPropertySet2 As IPropertySet
        Dim pWorkspace As IWorkspace, pWorkspace2 As IWorkspace
        Dim pRasterWorkspace As IRasterWorkspace
        Dim pMergeRaster As IRaster
        Dim pRasterProps As IRasterProps
        Dim pRasterDataset As IRasterDataset
        Dim pRasterBandCollection As IRasterBandCollection
        Dim pPropertySet1 As IPropertySet
        Dim pRasterGeoProc As IRasterGeometryProc
        Dim iCellSize As Double
        Dim pRasterLayer As IRasterLayer
        Dim Destination As String
        pMxDoc = m_pApp.Document

        'Create the Raster WorkspaceFactory Object

        pWorkspaceFact = New RasterWorkspaceFactoryClass

        'Create a GeoColection to load all pRasterdatasets to be merged

        pRasterGeoProc = New RasterGeometryProcClass

        'Create a Raster Dataset               

        pRaster = New RasterClass
        'Get IRasterBandCollection from pRaster

        pRasterBandCollection = pRaster

        iCellSize = 0
        For i = 1 To intLimit

            ' Each grid's folder is opened separately, so grids from different folders can be
            ' combined in one call.
            pPropertySet1 = pWorkspaceFact.ReadConnectionPropertiesFromFile(WorkspaceLocations(i))
            pWorkspace = pWorkspaceFact.Open(pPropertySet1, 0)
            pRasterWorkspace = pWorkspace

            'Open the raster from GeoDatabase

            pRasterDataset = pRasterWorkspace.OpenRasterDataset(strEnumName(i))

            'Create a default raster dataset               

            pMergeRaster = pRasterDataset.CreateDefaultRaster()

            'get IRasterProps from pMergeRaster

            pRasterProps = pMergeRaster

            ' With the merge code you can add an existing rasterdataset or a rasterdataset
            'of a different AOI to work as cell based models in a specific extension.

            'Append to the RasterDataset
            'Append the BandCollection to the Merged Raster

            pRasterBandCollection.AppendBands(pRasterDataset)

        Next i

        'Get the output Directory name

        Destination = sMergesLocation

        pPropertySet2 = pWorkspaceFact.ReadConnectionPropertiesFromFile(Destination)
        pWorkspace = pWorkspaceFact.Open(pPropertySet2, 0)
        pRasterWorkspace = pWorkspace
        pWorkspace2 = pRasterWorkspace

        ' The output uses dDEMCellSize and the output spatial reference of pRasAnEnv, so both must
        ' be set before this call. Inputs with another resolution are resampled to the DEM cell
        ' size.
        pRasterGeoProc.Merge(sMergedGridsName, pWorkspace2, "GRID", dDEMCellSize, pRasAnEnv.OutSpatialReference, CType(pRasterBandCollection, IRaster))

        bResample = True
        pGeneralRaster = pRasterBandCollection
        Dim sRasterDataset As String
        pRasterLayer = New RasterLayer

        ' The path is joined without a separator, so sMergesLocation must already end with one for
        ' the new grid to be found.
        sRasterDataset = sMergesLocation & sMergedGridsName

        pRasterLayer.CreateFromFilePath(sRasterDataset)
        ' pGeneralRaster is replaced by the grid that was written to disk, not the in-memory stack
        ' assigned just above.
        pGeneralRaster = pRasterLayer.Raster

        pRasterWorkspace = Nothing
        pRasterGeoProc = Nothing
        pWorkspace2 = Nothing
        pRasterBandCollection = Nothing
        pWorkspace2 = Nothing
        pPropertySet1 = Nothing
        pPropertySet2 = Nothing
        pWorkspace = Nothing
        pRasterDataset = Nothing
        pRasterProps = Nothing
        pMergeRaster = Nothing
        ' pRasAnEnv is released only after Merge has read it. SetEnvironmentToDEM then runs with
        ' it cleared.
        pRasAnEnv = Nothing

        pRasterLayer = Nothing

        SetEnvironmentToDEM()

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        Exit Sub

ERR_HANDLER:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Checks the first band (index 0) for a value attribute table. When one exists it is appended
    ''' to the shared inputArray and True is returned. Otherwise it shows an error and returns
    ''' False. Any exception, such as a Nothing layer, also returns False.
    ''' </summary>
    Public Function CheckVAT(ByVal RasterLayer As IRasterLayer) As Boolean
        On Error GoTo ERR_HANDLER

        Dim pRasterBandCollection As IRasterBandCollection
        pRasterBandCollection = RasterLayer.Raster

        Dim pRasterBand As IRasterBand
        pRasterBand = pRasterBandCollection.Item(0)

        Dim bHasTable As Boolean
        Dim pAttributeTable As ITable


        CheckVAT = True

        ' HasTable returns its answer through the ByRef argument rather than as a return value.
        pRasterBand.HasTable(bHasTable)

        If bHasTable = True Then
            pAttributeTable = pRasterBand.AttributeTable
            inputArray.Add(pAttributeTable)
            Exit Function
        End If
        pAttributeTable = Nothing
        MsgBox("the raster layer: " & RasterLayer.Name & " doesn't have attribute table", MsgBoxStyle.Critical, "ERROR")
        CheckVAT = False

        Exit Function
ERR_HANDLER:
        MsgBox(Err.Description)
        CheckVAT = False
    End Function

    ''' <summary>
    ''' Builds a fresh inputArray from the polygon feature classes of the coverages strEnumName2(1
    ''' To intLimit2) in strWorkspaceName.
    ''' </summary>
    Public Sub CovDisk(ByVal strWorkspaceName As String, ByVal strEnumName2() As String, ByVal intLimit2 As Integer)
        On Error GoTo ERR_HANDLER

        inputArray = Nothing

        inputArray = New ESRI.ArcGIS.esriSystem.ArrayClass		'Create a new instance of inputArray

        Dim i As Integer
        Dim fclass As IFeatureClass
        Dim inputTable As ITable
        Dim pFeatLayer As IFeatureLayer
        Dim pLayer As ILayer

        For i = 1 To intLimit2

            pFeatLayer = New FeatureLayer
            pLayer = pFeatLayer

            fclass = OpenCoverage(strWorkspaceName, strEnumName2(i), "polygon")

            pFeatLayer.FeatureClass = fclass

            ' pMergeFClass is overwritten on every pass, so it ends as the last coverage's class.
            pMergeFClass = fclass

            inputTable = pLayer

            ' A layer that cannot be cast to ITable ends the routine with inputArray holding only
            ' the earlier coverages.
            If inputTable Is Nothing Then Exit Sub

            inputArray.Add(inputTable)

        Next i
        For i = 0 To inputArray.Count - 1
            inputTable = inputArray.Element(i)

        Next
        Exit Sub
ERR_HANDLER:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Rasterises PolygonFeatureClass into a GRID whose cell values come from FieldNameForValue. It
    ''' returns Nothing after showing a message if any step fails.
    ''' </summary>
    Public Function FeatureToGrid(ByVal PolygonFeatureClass As IFeatureClass, ByVal FieldNameForValue As String) As ESRI.ArcGIS.Geodatabase.IRaster
        Dim pWorkspace As IWorkspace
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pFClass As IFeatureClass
        Dim pGeoDS As IGeoDataset
        Dim pGeoDS2 As IGeoDataset
        Dim ipFeatureClassDescriptor As IFeatureClassDescriptor
        Dim ipQueryFilter As IQueryFilter
        Dim pRasterLayer As IRasterLayer
        Dim pTable As ITable
        Dim ipRasterConvert As IRasterConvertHelper
        Dim ipRasterAnalysisEnv As IRasterAnalysisEnvironment
        Dim bDefaultEnvSet As Boolean

        On Error GoTo ERR_HANDLER
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ipFeatureClassDescriptor = New FeatureClassDescriptor
        ipQueryFilter = New QueryFilter
        ' Only the value field is requested, and the descriptor is built on that field so the
        ' converter reads cell values from it.
        ipQueryFilter.SubFields = FieldNameForValue
        ipFeatureClassDescriptor.Create(PolygonFeatureClass, ipQueryFilter, FieldNameForValue)

        pGeoDS = ipFeatureClassDescriptor
        ipRasterConvert = New RasterConvertHelper
        ipRasterAnalysisEnv = New RasterAnalysis


        Dim pCellSz As Object = dDEMCellSize 'General Dem Resolution

        ' The output extent comes from the watershed feature class sWshdShpName in the output
        ' geodatabase, not from the input polygons. Polygons outside it are clipped.
        pWorkspace = openAccessWorkspace(m_wsnOutGDB)
        pFeatureWorkspace = pWorkspace

        'Open the FeatureClass

        pFClass = pFeatureWorkspace.OpenFeatureClass(sWshdShpName)
        pGeoDS2 = pFClass

        ' Cells take the DEM resolution. For example, with dDEMCellSize = 30 each output cell is
        ' 30 by 30 map units, so the grid matches the DEM.
        ipRasterAnalysisEnv.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pCellSz)
        ipRasterAnalysisEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pGeoDS2.Extent.Envelope)
        ' The environment is pushed as the process-wide default. bDefaultEnvSet records this so
        ' the error handler can pop it if ToRaster1 fails, and the previous default is not left
        ' replaced.
        ipRasterAnalysisEnv.SetAsNewDefaultEnvironment()
        bDefaultEnvSet = True

        FeatureToGrid = ipRasterConvert.ToRaster1(pGeoDS, "GRID", ipRasterAnalysisEnv)   ' As IRaster
        bDefaultEnvSet = False
        ipRasterAnalysisEnv.RestoreToPreviousDefaultEnvironment()

        pRasterLayer = New RasterLayer
        ' The raster is wrapped in a layer so that it can be stored as a table in AttTablesArray
        ' and kept in pConversionLayer. bTransFeatGrid marks that this conversion has finished.
        pRasterLayer.CreateFromRaster(FeatureToGrid)

        pTable = pRasterLayer
        AttTablesArray.Add(pTable)

        pConversionLayer = pRasterLayer
        bTransFeatGrid = True

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        Exit Function
ERR_HANDLER:
        If bDefaultEnvSet Then ipRasterAnalysisEnv.RestoreToPreviousDefaultEnvironment()
        MsgBox(Err.Description)
    End Function

End Module
