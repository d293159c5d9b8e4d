' Reads a raster's cell size, sets display renderers on feature layers, builds constant rasters
' and converts between ArcObjects raster and feature types. There are four renderer routines: a
' hollow single-symbol renderer, two unique-value renderers built by scanning every feature, and a
' renderer copied from a layer file and trimmed for the two known point layers. The conversion
' functions call one another. cvs_gds2rds uses cvs_r2rds directly or through cvs_rl2rds,
' cvs_gds2rl uses cvs_r2rl or cvs_rds2rl, and cvs_gds2fl and cvs_FeatureDatasetToFeatureLayer wrap
' classes with cvs_fc2fl. Most conversions report unusable input with a message box and return
' Nothing instead of raising, so callers must test the result.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geoprocessor

Partial Module mAGUtil
    'Other ArcGIS-based utilities

    Public Function ras_cellSize(ByRef pRaster As Raster) As Double
        'always assume square cell: X=Y
        'returen the min of the two

        On Error GoTo EH
        Dim pRasterBands As IRasterBand
        Dim pRasterBandCol As IRasterBandCollection
        Dim pRasterDs As IRasterDataset
        Dim pRasterProp As IRasterProps
        ' Goes from the raster to its first band, then to that band's dataset, and then back to
        ' the dataset's own first band, so the cell size comes from the stored dataset rather than
        ' from the in-memory raster object.
        pRasterBandCol = pRaster
        pRasterBands = pRasterBandCol.Item(0)
        pRasterDs = pRasterBands.RasterDataset
        pRasterBandCol = pRasterDs
        pRasterBands = pRasterBandCol.Item(0)
        pRasterProp = pRasterBands
        ' Returns the smaller of the X and Y cell sizes; with X = 30 and Y = 30.5 the result is
        ' 30, and with equal sizes it is X.
        If pRasterProp.MeanCellSize.X <= pRasterProp.MeanCellSize.Y Then
            ras_cellSize = pRasterProp.MeanCellSize.X
        Else
            ras_cellSize = pRasterProp.MeanCellSize.Y
        End If

        pRasterBandCol = Nothing
        pRasterBands = Nothing
        pRasterDs = Nothing
        pRasterProp = Nothing
        Exit Function
' After the message the function ends without assigning a value, so the caller gets 0, the Double
' default, and must not divide by it unchecked.
EH:
        MsgBox("Get Cellsize:" & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")

    End Function


    ''' <summary>
    ''' Acts on the layer passed in, not on the map, and does not refresh the view, so the change
    ''' shows only when the caller redraws.
    ''' </summary>
    Public Sub rend_setsimple(ByRef pGeoFL As IGeoFeatureLayer)
        'assigns a simple renderer (single symbol) to the active data frame.

        Dim pSimpleFillSymbol As ISimpleFillSymbol
        Dim pLineSym As ILineSymbol
        Dim pSimpleRen As ISimpleRenderer

        pSimpleFillSymbol = New SimpleFillSymbol
        ' A null fill leaves polygon interiors transparent, so only the default line outline set
        ' below is drawn.
        pSimpleFillSymbol.Style = esriSimpleFillStyle.esriSFSNull

        pLineSym = New SimpleLineSymbol
        pSimpleFillSymbol.Outline = pLineSym

        'QI for the symbol to the renderer interface
        pSimpleRen = New SimpleRenderer
        pSimpleRen.Symbol = pSimpleFillSymbol
        pGeoFL.Renderer = pSimpleRen

    End Sub

    ''ign_find unique values in a feature class based on a single field

    Sub Rend_CreateAndApplyUVRenderer(ByRef pApp As IApplication, ByRef pSrceFL As IFeatureLayer, ByRef FieldName As String)
        'assigns a unique value renderer (single symbol) to layer using defined color ramp.
        'p sym is the marker symbol

        Dim pGeoFeatLayer As IGeoFeatureLayer
        ' Builds a unique-value renderer of circle markers, one class per distinct value of
        ' FieldName, colored from a seeded random ramp, and installs it on pSrceFL with its
        ' property page and a view refresh.
        Dim renderer As IUniqueValueRenderer
        Dim RendPropPage As IRendererPropertyPage
        Dim ColorRamp As IRandomColorRamp
        Dim counter As Integer

        Dim pFeatCur As IFeatureCursor
        Dim curValue As String
        Dim addedV As Boolean
        Dim vvalue As String
        Dim vindex As Integer
        Dim vcount As Integer
        Dim pFeat As IFeature
        Dim ptabfield As IFields
        Dim pfclass As IFeatureClass
        Dim pFL As IFeatureLayer
        Dim pQF As IQueryFilter
        Dim myEnumColor As IEnumColors
        Dim pMxDoc As IMxDocument
        Dim map As IMap
        Dim pLayer As ILayer

        '##############################################################
        '#Get mxdoc and Map interface
        '#
        '##############################################################

        pMxDoc = pApp.Document
        map = pMxDoc.FocusMap

        '##############################################################
        '#Create a new feature layer and determine the number of features
        '#create FL interface and create feature class for future use
        '##############################################################

        pLayer = pSrceFL
        pFL = pLayer
        pGeoFeatLayer = pFL
        pfclass = pFL.FeatureClass
        pQF = New QueryFilter
        ' The empty query filter selects every feature, and the False argument asks for a
        ' non-recycling cursor, so each NextFeature call yields a separate feature object.
        pFeatCur = pfclass.Search(pQF, False)

        '##############################################################
        '#Create the color ramp.
        '##############################################################

        ColorRamp = New RandomColorRamp
        ColorRamp.MinSaturation = 0
        ColorRamp.MaxSaturation = 100
        ColorRamp.MinValue = 0
        ColorRamp.MaxValue = 100
        ColorRamp.StartHue = 0
        ColorRamp.EndHue = 100
        ' A fixed seed makes the random ramp give the same color sequence for the same number of
        ' classes on each run.
        ColorRamp.UseSeed = True
        ColorRamp.Seed = 50

        renderer = New UniqueValueRenderer
        Dim pMarkerSymbol As ISimpleMarkerSymbol
        pMarkerSymbol = New SimpleMarkerSymbol
        pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
        renderer.FieldCount = 1
        renderer.Field(0) = FieldName
        renderer.DefaultSymbol = pMarkerSymbol
        renderer.UseDefaultSymbol = True

        'get all symbols for layer and create unique value return

        vcount = pfclass.FeatureCount(pQF)
        counter = 0
        ptabfield = pFeatCur.Fields
        Dim findex As Short
        findex = ptabfield.FindField(FieldName)
        While (counter <> vcount)
            Dim pSym As ISimpleMarkerSymbol
            pSym = New SimpleMarkerSymbol
            pSym.Style = esriSimpleMarkerStyle.esriSMSCircle
            pFeat = pFeatCur.NextFeature
            ' The field value is stored as a String, so numeric values become text classes and
            ' labels.
            curValue = pFeat.Value(findex)
            addedV = False
            ' A linear scan of the values already added keeps each distinct value to one class; a
            ' value seen again only advances the counter.
            For vindex = 0 To renderer.ValueCount - 1
                If renderer.Value(vindex) = curValue Then
                    addedV = True
                    Exit For
                End If
            Next vindex

            If addedV = False Then
                renderer.AddValue(curValue, FieldName, CType(pSym, ISymbol))
                renderer.Label(curValue) = curValue
                renderer.Symbol(curValue) = CType(pSym, ISymbol)
            End If
            counter = counter + 1
        End While
        ' The ramp size equals the number of distinct values, so each class gets one color in
        ' order; with three classes the ramp holds three colors and class 0 takes the first.
        ColorRamp.Size = renderer.ValueCount
        ColorRamp.CreateRamp(True)
        myEnumColor = ColorRamp.Colors() 'creates color set

        myEnumColor.Reset()

        For counter = 0 To renderer.ValueCount - 1
            vvalue = renderer.Value(counter)
            ' An empty value is left with its plain circle and takes no color from the enumerator,
            ' so later classes move up one color.
            If vvalue <> "" Then
                ' The symbol is read from the renderer, restyled as a size-4 outlined circle with
                ' the next ramp color, and assigned back so the renderer keeps the change.
                pMarkerSymbol = renderer.Symbol(vvalue)
                pMarkerSymbol.Color = myEnumColor.Next
                pMarkerSymbol.Size = 4
                pMarkerSymbol.Outline = True
                pMarkerSymbol.XOffset = 0
                pMarkerSymbol.YOffset = 0
                pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
                pMarkerSymbol.OutlineSize = 1
                renderer.Symbol(vvalue) = CType(pMarkerSymbol, ISymbol)
            End If
        Next counter

        renderer.ColorScheme = "Custom"
        ' Marks field 0 as a string field, matching the text values added above.
        renderer.FieldType(0) = True

        pGeoFeatLayer.Renderer = renderer
        pGeoFeatLayer.DisplayField = FieldName
        ' Storing the unique-value property page class ID makes the layer's properties dialog open
        ' on the unique-value page for this renderer.
        RendPropPage = New UniqueValuePropertyPage
        pGeoFeatLayer.RendererPropertyPageClassID = RendPropPage.ClassID
        pMxDoc.ActiveView.ContentsChanged()
        pMxDoc.UpdateContents()
        pMxDoc.ActiveView.Refresh()
        pFeatCur = Nothing
    End Sub

    ''' <summary>
    ''' Loads a .lyr file through a GxLayer and applies that file's renderer to pSrceFL. For
    ''' MonitoringPoint.lyr and Outlet.lyr the renderer is first trimmed of Type classes that no row
    ''' of the layer uses.
    ''' </summary>
    Sub Rend_ApplyLyrFile(ByRef pApp As IApplication, ByRef pSrceFL As IFeatureLayer, ByRef FieldName As String, ByRef strLayerFile As String)

        Dim pGXLayer As IGxLayer
        Dim pGeoFL, pGeoFLSrc As IGeoFeatureLayer
        Dim pGxFile As IGxFile
        Dim pRenderer, prend As IFeatureRenderer
        Dim uvRenderer As IUniqueValueRenderer
        Dim qf2 As IQueryFilter

        '##############################################################
        '#Get Renderer from existing layer file
        '#
        '##############################################################

        pGXLayer = New GxLayer
        pGxFile = pGXLayer
        pGxFile.Path = strLayerFile
        ' The layer read from the file supplies only its renderer; its data source is not used.
        pGeoFL = pGXLayer.Layer
        pRenderer = pGeoFL.Renderer

        '##############################################################
        '#apply Renderer to layer
        '#
        '##############################################################

        pGeoFLSrc = pSrceFL
        prend = pRenderer

        If FileName(strLayerFile, False) = "MonitoringPoint.lyr" Then
            ' Casting the file's renderer to IUniqueValueRenderer requires that the layer file
            ' holds a unique-value renderer, or this line raises an error.
            uvRenderer = prend
            Dim TabF2 As ITable
            TabF2 = pGeoFLSrc.FeatureClass
            qf2 = New QueryFilter

            ' Each query counts rows whose Type equals one code, and a count of zero removes that
            ' class. For a layer whose rows have only 'O' and 'W', classes L, T, I, P, D and R are
            ' removed and two legend entries remain.
            qf2.WhereClause = "Type = 'L'"
            If (TabF2.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("L")
            End If
            qf2.WhereClause = "Type = 'T'"
            If (TabF2.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("T")
            End If
            qf2.WhereClause = "Type = 'O'"
            If (TabF2.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("O")
            End If
            qf2.WhereClause = "Type = 'W'"
            If (TabF2.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("W")
            End If
            qf2.WhereClause = "Type = 'I'"
            If (TabF2.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("I")
            End If
            qf2.WhereClause = "Type = 'P'"
            If (TabF2.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("P")
            End If
            qf2.WhereClause = "Type = 'D'"
            If (TabF2.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("D")
            End If
            qf2.WhereClause = "Type = 'R'"
            If (TabF2.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("R")
            End If
            pGeoFLSrc.Renderer = uvRenderer

        ElseIf FileName(strLayerFile, False) = "Outlet.lyr" Then
            uvRenderer = prend
            Dim layerTable As ITable
            layerTable = pGeoFLSrc.FeatureClass
            qf2 = New QueryFilter

            qf2.WhereClause = "Type = 'L'"
            If (layerTable.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("L")
            End If
            qf2.WhereClause = "Type = 'T'"
            If (layerTable.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("T")
            End If
            qf2.WhereClause = "Type = 'O'"
            If (layerTable.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("O")
            End If
            qf2.WhereClause = "Type = 'W'"
            If (layerTable.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("W")
            End If
            qf2.WhereClause = "Type = 'I'"
            If (layerTable.RowCount(qf2) = 0) Then
                uvRenderer.RemoveValue("I")
            End If
            pGeoFLSrc.Renderer = uvRenderer

        Else
            ' Any other layer file has its renderer applied unchanged.
            pGeoFLSrc.Renderer = prend
        End If

    End Sub

    ''' <summary>
    ''' Builds a polygon unique-value renderer with solid fills colored from a 19-step blue-to-white
    ''' HSV ramp and installs it like the marker version. Colors are taken per feature, not per
    ''' distinct value.
    ''' </summary>
    Sub Rend_CreateAndApplyUVRenderer2(ByRef pApp As IApplication, ByRef pSrceFL As IFeatureLayer, ByRef FieldName As String)
        'assigns a unique value renderer (single symbol) to layer using defined color ramp.
        'p sym is the marker symbol

        Dim pMxDoc As IMxDocument
        Dim map As IMap
        Dim pLayer As ILayer
        Dim pFL As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim renderer As IUniqueValueRenderer
        Dim RendPropPage As IRendererPropertyPage
        Dim pGeoFeatLayer As IGeoFeatureLayer
        Dim pAlgColorRamp As IAlgorithmicColorRamp
        Dim pFeatCur As IFeatureCursor
        Dim pFeat As IFeature
        Dim ptabfield As IFields
        Dim findex As Short
        Dim pQF As IQueryFilter
        Dim curvalue As String
        Dim addedV As Boolean
        Dim vcount As Integer
        Dim counter As Integer
        ' Used here only as the loop index over existing renderer values.
        Dim vvalue As Integer
        Dim myEnumColor As IEnumColors

        pMxDoc = pApp.Document
        map = pMxDoc.FocusMap

        '##############################################################
        '#Create a new feature layer then determine the number of features
        '#create FL interface and create feature class for future use
        '##############################################################

        pLayer = pSrceFL
        pFL = pLayer
        pGeoFeatLayer = pFL
        pFC = pFL.FeatureClass
        pQF = New QueryFilter
        pFeatCur = pFC.Search(pQF, False)

        renderer = New UniqueValueRenderer
        renderer.FieldCount = 1
        renderer.Field(0) = FieldName

        '##############################################################
        '#Create the color ramp.
        '##############################################################
        'create the color ramp
        Dim pFromColor, pToColor As IRgbColor
        pFromColor = New RgbColor
        pToColor = New RgbColor

        pFromColor.RGB = RGB(0, 0, 255)
        pToColor.RGB = RGB(255, 255, 255)

        pAlgColorRamp = New AlgorithmicColorRamp
        pAlgColorRamp.Algorithm = esriColorRampAlgorithm.esriHSVAlgorithm
        'set the size and colors for the color ramp
        pAlgColorRamp.Size = 19
        pAlgColorRamp.FromColor = pFromColor
        pAlgColorRamp.ToColor = pToColor
        'Create the ramp
        pAlgColorRamp.CreateRamp(True)
        'get an enumerator...
        myEnumColor = pAlgColorRamp.Colors() 'creates color set

        myEnumColor.Reset()

        Dim pMarkerSymbol As ISimpleFillSymbol

        '##############################################################
        '#get all symbols for layer and create unique value return
        '##############################################################

        vcount = pFC.FeatureCount(pQF)

        counter = 0
        ptabfield = pFeatCur.Fields
        findex = ptabfield.FindField(FieldName)
        While counter <> vcount
            pMarkerSymbol = New SimpleFillSymbol
            pMarkerSymbol.Style = esriSimpleFillStyle.esriSFSSolid
            ' The new symbol's default outline is narrowed to 0.4 and assigned back to the symbol.
            Dim pOutline As ILineSymbol = pMarkerSymbol.Outline
            pOutline.Width = 0.4
            pMarkerSymbol.Outline = pOutline
            ' A color is taken on every pass, including for duplicate values, so a class gets the
            ' color at the position of its first feature. With features A, A, B, class A gets
            ' color 1 and class B gets color 3.
            Dim pNextColor As IColor = myEnumColor.Next
            ' When the 19 colors are used up the enumerator is reset, so the 20th feature takes
            ' the first color again.
            If pNextColor Is Nothing Then
                myEnumColor.Reset()
                pNextColor = myEnumColor.Next
            End If
            pMarkerSymbol.Color = pNextColor
            pFeat = pFeatCur.NextFeature
            ' CStr turns numeric field values into the text keys the renderer compares and labels.
            curvalue = CStr(pFeat.Value(findex))
            addedV = False
            For vvalue = 0 To renderer.ValueCount - 1
                If renderer.Value(vvalue) = curvalue Then
                    addedV = True
                    Exit For
                End If
            Next vvalue

            If addedV = False Then
                renderer.AddValue(curvalue, FieldName, CType(pMarkerSymbol, ISymbol))
                renderer.Label(curvalue) = curvalue
                renderer.Symbol(curvalue) = CType(pMarkerSymbol, ISymbol)
            End If
            counter = counter + 1
        End While

        renderer.ColorScheme = "Custom"
        renderer.FieldType(0) = True

        pGeoFeatLayer.Renderer = renderer
        pGeoFeatLayer.DisplayField = FieldName
        RendPropPage = New UniqueValuePropertyPage
        pGeoFeatLayer.RendererPropertyPageClassID = RendPropPage.ClassID
        pMxDoc.ActiveView.ContentsChanged()
        pMxDoc.UpdateContents()
        pMxDoc.ActiveView.Refresh()
        pFeatCur = Nothing
        ' Forces a .NET garbage collection after the cursor reference is dropped, so its wrapper
        ' can be reclaimed.
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Arclic_SpatAnalEnv gets the maker's analysis environment first. Because pExtent is applied
    ''' afterwards, an explicit extent overrides whatever extent that call set.
    ''' </summary>
    Function ras_makeConstantRaster(ByRef dblVal As Double, ByRef bIsInt As Boolean, Optional ByRef pRasterForEnvSetting As IRaster = Nothing, Optional ByRef pExtent As IEnvelope = Nothing) As IRaster

        'Create a raster by assigning a constant value
        '   pExtent: the extent of the output; if nothing, uses that of Spatial An Env
        '   pRasterForEnvSetting: a raster dataset whose extent is to be used for the Spatial Analyst Extent if Spatial An Env is not set; it it is also not set, uses pExtent; if that is not set, pRasterForEnvSetting is used (and appropriate exception trapped)

        Dim pMaker As IRasterMakerOp
        Dim pEnv As IRasterAnalysisEnvironment

        pMaker = New RasterMakerOp
        pEnv = pMaker
        Arclic_SpatAnalEnv(pEnv, pRasterForEnvSetting)
        If Not pExtent Is Nothing Then
            pEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pExtent)
        End If

        ' bIsInt chooses an integer or a floating-point output; dblVal = 1 with bIsInt True gives
        ' an integer raster of 1s over the environment extent.
        ras_makeConstantRaster = pMaker.MakeConstant(dblVal, bIsInt)

        pMaker = Nothing
        pEnv = Nothing

    End Function
 
    ''' <summary>
    ''' Wraps the dataset in a new raster layer; the layer's name and other properties are left as
    ''' CreateFromDataset sets them.
    ''' </summary>
    Function cvs_rds2rl(ByRef pRDS As IRasterDataset) As IRasterLayer
        'convert and return

        Dim pRasterLayer As IRasterLayer

        pRasterLayer = New RasterLayer
        pRasterLayer.CreateFromDataset(pRDS)

        cvs_rds2rl = pRasterLayer

        pRasterLayer = Nothing

    End Function

    Public Function cvs_rds2r(ByRef pRDataset As IRasterDataset) As IRaster
        'convert and return

        Dim pRasterBands As IRasterBand
        Dim pRasterBandCol As IRasterBandCollection

        ' Nothing input gets a message and a Nothing result instead of an error.
        If pRDataset Is Nothing Then
            cvs_rds2r = Nothing
            MsgBox("No Input rasterdataset", MsgBoxStyle.Exclamation, "ArcSWAT")
        Else
            ' An object that also implements IRaster is returned as it is; only a plain dataset is
            ' converted.
            If TypeOf pRDataset Is IRaster Then
                cvs_rds2r = CType(pRDataset, IRaster)
            ElseIf TypeOf pRDataset Is IRasterDataset Then
                ' The dataset's default raster is viewed as a band collection, and the default
                ' raster of the first band's dataset is returned.
                pRasterBandCol = pRDataset.CreateDefaultRaster
                pRasterBands = pRasterBandCol.Item(0)
                cvs_rds2r = pRasterBands.RasterDataset.CreateDefaultRaster
            End If
        End If
    End Function

    ''' <summary>
    ''' There is no Nothing check, so a missing layer raises an error at the Raster property.
    ''' </summary>
    Public Function cvs_rl2r(ByRef pRLayer As IRasterLayer) As IRaster
        'input is always set
        'convert and return
        Dim pRaster As IRaster
        pRaster = pRLayer.Raster
        cvs_rl2r = pRaster

    End Function

    ''' <summary>
    ''' Goes through the layer's raster and cvs_r2rds, so the result is the dataset of the raster's
    ''' first band.
    ''' </summary>
    Function cvs_rl2rds(ByRef pRLayer As IRasterLayer) As IRasterDataset
        'convert and return

        Dim pRaster As IRaster
        Dim pRDS As IRasterDataset

        pRaster = pRLayer.Raster
        pRDS = cvs_r2rds(pRaster)
        cvs_rl2rds = pRDS

    End Function

    Public Function cvs_r2rds(ByRef pRaster As IRaster) As IRasterDataset
        'convert and return

        Dim pRasterBands As IRasterBand
        Dim pRasterBandCol As IRasterBandCollection
        Dim pRDS As IRasterDataset

        ' Nothing input returns Nothing with no message.
        If pRaster Is Nothing Then
            Exit Function
        End If

        If TypeOf pRaster Is IRaster Then
            pRasterBandCol = pRaster
            pRasterBands = pRasterBandCol.Item(0)
            ' For a multiband raster only band 0 is read, so the dataset returned is the one
            ' holding that band.
            pRDS = pRasterBands.RasterDataset
            cvs_r2rds = pRDS
        End If

        pRasterBandCol = Nothing
        pRasterBands = Nothing
        pRDS = Nothing
    End Function

    Public Function cvs_r2rl(ByRef pRaster As IRaster) As IRasterLayer
        'convert and return

        On Error GoTo EH
        Dim pRasterLayer As IRasterLayer

        pRasterLayer = New RasterLayer
        ' gxerl records the step reached and is passed to ErrHandler: 1 means CreateFromRaster
        ' failed, 2 means it succeeded.
        gxerl = 1
        pRasterLayer.CreateFromRaster(pRaster)
        gxerl = 2

        cvs_r2rl = pRasterLayer

        Exit Function
EH:
        ' After the error is handled the function returns Nothing.
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "cvs_r2rl", gxerl)
    End Function

    Public Function cvs_r2f(ByRef pApp As IApplication, ByRef pGeoDataset As IGeoDataset, ByRef pWS As IWorkspace, ByRef sOutName As String, ByRef eType As mxeDataCVS, Optional ByRef weeding As Boolean = False, Optional ByRef zeroAsBackground As Boolean = False, Optional ByRef minDangle As Object = Nothing) As IGeoDataset  'zeroAsBackground added to support outlet layer creation

        Dim pConversionOp As IConversionOp
        pConversionOp = New RasterConversionOp

        ' The output name is made unique in the workspace folder before conversion, and because
        ' sOutName is ByRef the caller sees the name actually used.
        sOutName = ws_uniqueFilename(pWS.PathName, sOutName, "")

        ' eType picks point, polygon or line output; weeding applies only to polygons and lines,
        ' and zeroAsBackground and minDangle only to lines. Any other eType returns Nothing.
        If eType = mxeDataCVS.mxeDataCVSRasterToPoint Then
            cvs_r2f = pConversionOp.RasterDataToPointFeatureData(pGeoDataset, pWS, sOutName)
        ElseIf eType = mxeDataCVS.mxeDataCVSRasterToPolygon Then
            cvs_r2f = pConversionOp.RasterDataToPolygonFeatureData(pGeoDataset, pWS, sOutName, weeding)
        ElseIf eType = mxeDataCVS.mxeDataCVSRasterToLine Then
            cvs_r2f = pConversionOp.RasterDataToLineFeatureData(pGeoDataset, pWS, sOutName, zeroAsBackground, weeding, minDangle)
        End If

        pConversionOp = Nothing
    End Function

    Public Function cvs_gds2rds(ByRef pGeoDataset As IGeoDataset) As IRasterDataset
        'given a generic geodataset, use the concret interface to convert to a rasterdataset

        Dim pRaster As IRaster
        Dim pRLayer As IRasterLayer
        Dim pRDS As IRasterDataset

        ' The interfaces are tested in order, so an object implementing more than one of them
        ' takes the first matching branch.
        If TypeOf pGeoDataset Is IRaster Then
            pRaster = pGeoDataset
            cvs_gds2rds = cvs_r2rds(pRaster)
        ElseIf TypeOf pGeoDataset Is IRasterLayer Then
            pRLayer = pGeoDataset
            pRDS = cvs_rl2rds(pRLayer)
            ' The ByRef argument is reassigned to the same layer object, so the caller's variable
            ' keeps referring to it.
            pGeoDataset = pRLayer
            cvs_gds2rds = pRDS
        ElseIf TypeOf pGeoDataset Is IRasterDataset Then
            cvs_gds2rds = pGeoDataset
        Else
            ' Unsupported input gets a message and a Nothing result.
            MsgBox("This can not be converted to rasterdataset", MsgBoxStyle.Exclamation, "ArcSWAT")
        End If

    End Function

    Public Function cvs_gds2rl(ByRef pGeoDataset As IGeoDataset) As IRasterLayer
        'given a generic geodataset, use the concret interface to convert to a rasterlayer

        Dim pRaster As IRaster
        Dim pRLayer As IRasterLayer
        Dim pRDS As IRasterDataset

        ' A raster layer is returned as it is; a raster or a raster dataset gets a new layer built
        ' around it.
        If TypeOf pGeoDataset Is IRasterLayer Then
            cvs_gds2rl = pGeoDataset
        ElseIf TypeOf pGeoDataset Is IRaster Then
            pRaster = pGeoDataset
            pRLayer = cvs_r2rl(pRaster)
            pGeoDataset = pRaster
            cvs_gds2rl = pRLayer
        ElseIf TypeOf pGeoDataset Is IRasterDataset Then
            pRDS = pGeoDataset
            pRLayer = cvs_rds2rl(pRDS)
            pGeoDataset = pRDS
            cvs_gds2rl = pRLayer
        Else
            MsgBox("Conversion failed", MsgBoxStyle.Exclamation, "ArcSWAT")
        End If

    End Function

    Public Function cvs_gds2fc(ByRef pGeoDataset As IGeoDataset) As IFeatureClass
        'given a generic geodataset, use the concrete interface to convert to a feature class

        Dim pFeatureLayer As IFeatureLayer

        ' A feature class is returned as it is and a feature layer yields its class; anything else
        ' gets a message and Nothing.
        If TypeOf pGeoDataset Is IFeatureClass Then
            cvs_gds2fc = pGeoDataset
        ElseIf TypeOf pGeoDataset Is IFeatureLayer Then
            pFeatureLayer = pGeoDataset
            cvs_gds2fc = pFeatureLayer.FeatureClass
        Else
            MsgBox("This is not feature data type", MsgBoxStyle.Exclamation, "ArcSWAT")
        End If
    End Function

    Public Function cvs_gds2fl(ByRef pGeoDataset As IGeoDataset) As IFeatureLayer
        'given a generic geodataset, use the concrete interface to convert to a feature layer

        Dim pFeatureClass As IFeatureClass

        ' Nothing input returns Nothing silently, unlike the other unsupported types, which show a
        ' message.
        If pGeoDataset Is Nothing Then
        ElseIf TypeOf pGeoDataset Is IFeatureLayer Then
            cvs_gds2fl = pGeoDataset
        ElseIf TypeOf pGeoDataset Is IFeatureClass Then
            pFeatureClass = pGeoDataset
            cvs_gds2fl = cvs_fc2fl(pFeatureClass)
            pGeoDataset = pFeatureClass
        Else
            MsgBox("This is not feature data type", MsgBoxStyle.Exclamation, "ArcSWAT")
        End If
    End Function

    Public Function cvs_fds2fc(ByRef pFeatureDataset As IFeatureDataset) As IFeatureClass
        'convert and return
        Dim pFClsC As IFeatureClassContainer

        pFClsC = pFeatureDataset
        ' Only the class at index 0 is returned; any further classes in the dataset are ignored.
        cvs_fds2fc = pFClsC.Class(0)
    End Function

    Public Function cvs_FeatureDatasetToFeatureLayer(ByRef pFeatureDataset As IFeatureDataset) As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureClassContainer As IFeatureClassContainer

        ' Like cvs_fds2fc, takes only the first class of the dataset and then wraps it in a new
        ' feature layer.
        pFeatureClassContainer = pFeatureDataset
        pFeatureClass = pFeatureClassContainer.Class(0)
        cvs_FeatureDatasetToFeatureLayer = cvs_fc2fl(pFeatureClass)

        pFeatureClass = Nothing
        pFeatureClassContainer = Nothing
    End Function

    'XX features cx - to-from objects
    Public Function cvs_fc2fl(ByRef pFC As IFeatureClass) As IFeatureLayer
        'convert and return

        Dim pFL As IFeatureLayer

        ' The new layer has only its feature class set; name and renderer are left at FeatureLayer
        ' defaults.
        pFL = New FeatureLayer
        pFL.FeatureClass = pFC
        cvs_fc2fl = pFL
        pFL = Nothing
    End Function

    Public Function cvs_FeatureToFeatureDataset(ByRef pInF As IFeature) As IFeatureDataset
        'convert and return

        Dim pFClass As IFeatureClass
        Dim pidF As IFeature
        pFClass = pInF.Class
        pidF = pInF
        ' Returns the feature dataset that contains the feature's class, not a dataset made from
        ' the single feature.
        cvs_FeatureToFeatureDataset = pFClass.FeatureDataset

    End Function

End Module
