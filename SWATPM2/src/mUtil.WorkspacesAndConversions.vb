' Provides ArcGIS helpers that open or create workspaces and shapefiles, save rasters under a
' permanent name, read cell size, apply a unique-value renderer, and convert between raster,
' raster dataset, raster layer and feature data. WS_MakePermanentRaster first clears the target
' with WS_DeleteFile, then opens the folder through WS_SetRasterWorkspace. WS_CreateShapefile
' reuses WS_OpenShapeFile and Table_CreateBasicFields. Most raster conversions reach the
' underlying dataset through the first band of IRasterBandCollection. Many routines report a
' failure with a message box or ErrHandler and return Nothing, so callers must check for Nothing.
' Option Strict Off lets one COM interface be assigned straight to another interface variable
' without CType.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms.Application
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.GeoAnalyst
Partial Module mUtil
    '---------------------------------------------------------------------------
    'PURPOSE: Make Permanent Raster
    'ESRI Version
    '--------------------------------------------------------------------------
    Public Function WS_MakePermanentRaster(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster, ByRef sOutputPath As String, ByRef sOutputName As String) As ESRI.ArcGIS.Geodatabase.IRaster
        ' Any failing step shows its error, and the function returns Nothing because no result was
        ' set.
        On Error GoTo ErrHandler
        ' A blank folder or name returns Nothing before anything is deleted or written.
        If sOutputPath = "" Or sOutputName = "" Then
            Exit Function
        End If

        Dim pos As Short
        ' InStr finds the first dot, so everything after it is the extension; "dem.v2.tif" gives
        ' "v2.tif", which falls to Case Else.
        pos = InStr(sOutputName, ".")
        Dim sExt As String
        If pos > 0 Then
            sExt = Mid(sOutputName, pos + 1)
        Else
            sExt = ""
        End If

        Dim sFormat As String
        ' No extension saves as an ESRI GRID, "tif" as TIFF and "img" as IMAGINE Image. Any other
        ' extension shows a message and returns Nothing.
        Select Case sExt
            Case ""
                sFormat = "GRID"
            Case "tif"
                sFormat = "TIFF"
            Case "img"
                sFormat = "IMAGINE Image"
            Case Else
                MsgBox("Make Permanent Raster: Unsupported file extension")
                Exit Function
        End Select

        Dim DestRDataset As IRasterDataset
        Dim ReturnRaster As IRaster
        Dim tdataset As ESRI.ArcGIS.DataSourcesRaster.ITemporaryDataset
        Dim pDest_rb As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection
        ' Removes any existing output of the same name from the target folder before it is
        ' written.
        Call WS_DeleteFile(gxdic.Item(mshPersist.ePST_CurProc), sOutputPath, sOutputName, Nothing)
        Dim rWS As IWorkspace
        rWS = WS_SetRasterWorkspace(sOutputPath)

        ' The first band's RasterDataset is the source that is saved or made permanent.
        pDest_rb = pRaster
        DestRDataset = pDest_rb.Item(0).RasterDataset

        ' GRID output copies the bands with SaveAs and builds a raster from the new dataset. A
        ' dataset that cannot be copied returns Nothing with no message.
        If sFormat = "GRID" Then
            If DestRDataset.CanCopy = False Then
                Exit Function
            End If
            DestRDataset = pDest_rb.SaveAs(sOutputName, rWS, sFormat)
            WS_MakePermanentRaster = DestRDataset.CreateDefaultRaster
        Else
            ' Other formats need the source to implement ITemporaryDataset. If it does not, this
            ' assignment raises an error that the handler reports.
            tdataset = DestRDataset
            WS_MakePermanentRaster = tdataset.MakePermanentAs(sOutputName, rWS, sFormat)
        End If

        DestRDataset = Nothing
        tdataset = Nothing
        pDest_rb = Nothing
        rWS = Nothing
        Exit Function
ErrHandler:
        MsgBox("Make Permanent Raster:" & Err.Description)
    End Function
    Function WS_GetWriteableLocation() As String
        'PURPOSE: Snags a User's Temp Folder Path. When desparate for drive space

        Dim fs1 As String

        ' Tries TEMP, then TMP, and finally falls back to "c:". A missing variable gives "", which
        ' VB treats as equal to vbNullString.
        fs1 = Environ("TEMP")
        If fs1 = vbNullString Then
            fs1 = Environ("TMP")
            If fs1 = vbNullString Then fs1 = "c:"
        End If
        WS_GetWriteableLocation = fs1
    End Function
    Function WS_openAccessWorkspace(ByRef connString As String) As IWorkspace
        'PURPOSE: Open an ArcGIS Access Workspace using Wired down .mdb

        Dim pWorkspaceFactory As IWorkspaceFactory

        On Error GoTo ErrHandler
        ' Forces a full garbage collection every time this is called.
        GC.Collect()

        pWorkspaceFactory = New AccessWorkspaceFactory

        ' A path that is not a personal geodatabase returns Nothing. An exception goes to the
        ' shared ErrHandler, which is given the module and procedure names.
        If pWorkspaceFactory.IsWorkspace(connString) Then
            WS_openAccessWorkspace = pWorkspaceFactory.OpenFromFile(connString, 0)
        Else
            WS_openAccessWorkspace = Nothing
        End If

        pWorkspaceFactory = Nothing
        Exit Function
ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mUtil", "WS_openAccessWorkspace", "")
    End Function


    Public Function WS_OpenFeatureClass(ByRef dir_Renamed As String, ByRef Name As String, ByRef isConnect As Boolean) As IFeatureClass
        Dim fws As IFeatureWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim featDataset As IFeatureDataset
        Dim FeatureClass As IFeatureClass
        Dim featureWorkspace As IFeatureWorkspace
        Dim fcc As IFeatureClassContainer
        Dim PropertySet As IPropertySet
        ' Returns Nothing unless one of the branches assigns a class.
        WS_OpenFeatureClass = Nothing

        ' The True branch opens dir_Renamed as a shapefile folder and opens the class by name. The
        ' error jump is armed only after IsWorkspace, so errors past that point end at exitfunc
        ' and return Nothing.
        If isConnect = True Then
            pWorkspaceFactory = New ShapefileWorkspaceFactory
            If pWorkspaceFactory.IsWorkspace(dir_Renamed) Then
                On Error GoTo exitfunc 'don't put the following code in the sub ..useless !
                PropertySet = New PropertySet
                PropertySet.SetProperty("DATABASE", dir_Renamed)
                featureWorkspace = pWorkspaceFactory.Open(PropertySet, 0)
                FeatureClass = featureWorkspace.OpenFeatureClass(Name)
                WS_OpenFeatureClass = FeatureClass
            End If
        Else
            ' The False branch has no error handler, so a failure here propagates to the caller.
            ' It opens Name as a feature dataset and returns that dataset's first class.
            fws = WS_setWorkspace(dir_Renamed, mshDATATYPE_WORKSPACE.eSHAPE_mshDATATYPE_WORKSPACE)
            featDataset = fws.OpenFeatureDataset(Name)
            fcc = featDataset
            WS_OpenFeatureClass = fcc.Class(0)
        End If
exitfunc:
    End Function
    Function WS_OpenShapeFile2(ByRef dir_Renamed As String, ByRef Name As String) As IFeatureWorkspace
        Dim fws As IFeatureWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim featureWorkspace As IFeatureWorkspace
        Dim PropertySet As IPropertySet

        ' Returns the opened shapefile workspace, not a feature class. A folder that is not a
        ' shapefile workspace, or a failed Open, returns Nothing.
        WS_OpenShapeFile2 = Nothing
        pWorkspaceFactory = New ShapefileWorkspaceFactory
        If pWorkspaceFactory.IsWorkspace(dir_Renamed) Then
            On Error GoTo exitfunc 'don't put the following code in the sub ..useless !
            PropertySet = New PropertySet
            PropertySet.SetProperty("DATABASE", dir_Renamed)
            featureWorkspace = pWorkspaceFactory.Open(PropertySet, 0)
            fws = featureWorkspace

            WS_OpenShapeFile2 = fws
        End If

exitfunc:

    End Function
    Function WS_CreateShapefile(ByRef sDir As String, ByRef sName As String, _
                                ByRef ShapeType As esriGeometryType, ByRef hasM As Boolean, _
                                ByRef hasZ As Boolean, ByRef pSR As ISpatialReference) As IFeatureClass
        'hasZ and hasM can only be true for GeometryType of point, multipoint and polyline.
        On Error GoTo ErrorHandler

        WS_CreateShapefile = Nothing

        Dim pWorkspaceFactory As IWorkspaceFactory
        pWorkspaceFactory = New ShapefileWorkspaceFactory

        Dim propertySet As IPropertySet
        propertySet = New PropertySet
        propertySet.SetProperty("DATABASE", sDir)
        Dim pWorkspace As IFeatureWorkspace
        ' The shapefile workspace is opened from a DATABASE property that holds the folder path.
        pWorkspace = pWorkspaceFactory.Open(propertySet, 0)

        If Not pWorkspace Is Nothing Then
            ' An existing shapefile with the same name is deleted first, so CreateFeatureClass can
            ' reuse the name.
            Dim pTmpFClass As IFeatureClass = WS_OpenShapeFile(sDir, sName)
            If Not pTmpFClass Is Nothing Then
                CType(pTmpFClass, IDataset).Delete()
            End If
            'create fields
            Dim pFields As IFields = Table_CreateBasicFields(ShapeType, hasM, hasZ, pSR)

            ' The geometry field is named "Shape", and no class or extension ID is passed.
            Dim pFClass As IFeatureClass = pWorkspace.CreateFeatureClass(sName, pFields, Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, "Shape", "")
            WS_CreateShapefile = pFClass
        End If
        Exit Function

ErrorHandler:
        ' A failing step shows its error and the function returns Nothing.
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)
    End Function
    Function WS_CreateShapefile2(ByRef featWorkspace As IFeatureWorkspace, ByRef strName As String, _
                             ByRef geomType As esriGeometryType, Optional ByRef pFields As IFields = Nothing, Optional ByRef pCLSID As UID = Nothing) As IFeatureClass
        ' return null if the featureWrokspace is invalid
        ' use ESRI's method to create the feature class
        On Error GoTo ErrorHandler

        ' Returns Nothing when no workspace is given, and also after an error is shown.
        WS_CreateShapefile2 = Nothing

        If featWorkspace Is Nothing Then Exit Function

        Dim pFeatClass As IFeatureClass
        Dim fieldsEdit As IFieldsEdit
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pSpatialReference1 As ISpatialReference
        Dim pGeometryDef As IGeometryDef
        Dim pGeometryDefEdit As IGeometryDefEdit
        Dim pResUnit As Double

        ' pCLSID is ByRef, so any ID the caller passed is replaced, and the caller's variable
        ' receives the new "esriGeoDatabase.Feature" UID.
        pCLSID = Nothing
        pCLSID = New UID()
        pCLSID.Value = "esriGeoDatabase.Feature"

        ' When no fields are supplied, a single geometry field named "shape" is built. pFields is
        ' ByRef, so the caller's variable then holds these fields.
        If pFields Is Nothing Or IsNothing(pFields) Then
            fieldsEdit = New Fields
            pGeometryDef = New GeometryDef
            pGeometryDefEdit = pGeometryDef
            pSpatialReference1 = New UnknownCoordinateSystem
            ' The XY domain runs from 0 to 21474.83645 with 100000 units per map unit. That gives
            ' 21474.83645 × 100000 = 2147483645 steps, just under the 32-bit integer limit of
            ' 2147483647.
            pSpatialReference1.SetDomain(0, 21474.83645, 0, 21474.83645)
            pSpatialReference1.SetFalseOriginAndUnits(0, 0, 100000)
            With pGeometryDefEdit
                .GeometryType = geomType
                .GridCount = 1
                ' The geometry has one spatial index grid of size 10 and no M or Z values.
                .GridSize(0) = 10
                .AvgNumPoints = 2
                .HasM = False
                .HasZ = False
                .SpatialReference = pSpatialReference1
            End With

            pField = New ESRI.ArcGIS.Geodatabase.Field
            pFieldEdit = pField
            pFieldEdit.Name = "shape"
            pFieldEdit.AliasName = "geometry"
            pFieldEdit.Type = esriFieldType.esriFieldTypeGeometry
            pFieldEdit.GeometryDef = pGeometryDef

            fieldsEdit.AddField(pField)
            pFields = CType(fieldsEdit, IFields)
        End If

        Dim i As Short
        Dim geometryFieldName As String
        ' Scans every field and keeps the last geometry field's name. With no geometry field, the
        ' name stays Nothing when passed on.
        For i = 0 To CType(pFields, IFields).FieldCount - 1
            If pFields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then
                geometryFieldName = pFields.Field(i).Name
            End If
        Next i

        WS_CreateShapefile2 = featWorkspace.CreateFeatureClass(strName, pFields, pCLSID, Nothing, esriFeatureType.esriFTSimple, geometryFieldName, "")
        Exit Function

ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.Information, "createShapefile")

    End Function
    ''' <summary>
    ''' Returns an Object rather than a Boolean. It is True on an exact name match and False if
    ''' datasets exist but none match. It is Nothing when the workspace has no datasets of that
    ''' type, because the loop never runs. There is no error handler, so a bad path propagates.
    ''' </summary>
    Public Function WS_isExist(ByRef sOutPath As String, ByRef sOutName As String, ByRef DatasetType As esriDatasetType) As Object
        Dim iShape As ESRI.ArcGIS.Geodatabase.IFeatureClass
        'UPGRADE_NOTE: Dataset was upgraded to Dataset_Renamed.
        Dim Dataset_Renamed As ESRI.ArcGIS.Geodatabase.IDataset
        Dim DatasetName As ESRI.ArcGIS.Geodatabase.IDatasetName
        Dim WSName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        Dim pWSF As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
        Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
        pWSF = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
        pWorkspace = pWSF.OpenFromFile(sOutPath, 0)
        Dim iWorkspaceFeature As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = pWorkspace
        Dim WS_InformationDataset As ESRI.ArcGIS.Geodatabase.IDataset = pWorkspace
        WSName = WS_InformationDataset.FullName

        ' Only table and feature-class types set DatasetName. Its Name is the only part used in
        ' the comparison below.
        If DatasetType = esriDatasetType.esriDTTable Then
            DatasetName = New ESRI.ArcGIS.Geodatabase.TableName

        ElseIf DatasetType = esriDatasetType.esriDTFeatureClass Then
            DatasetName = New ESRI.ArcGIS.Geodatabase.FeatureClassName
        End If


        DatasetName.Name = sOutName
        DatasetName.WorkspaceName = WSName
        Dim iEnumdataset As ESRI.ArcGIS.Geodatabase.IEnumDataset
        iEnumdataset = pWorkspace.Datasets(DatasetType)
        Dataset_Renamed = iEnumdataset.Next

        ' Walks the workspace's datasets of the requested type and stops at the first whose name
        ' equals sOutName.
        Do Until Dataset_Renamed Is Nothing
            If Dataset_Renamed.Name = DatasetName.Name Then
                WS_isExist = True
                Exit Do
            Else
                WS_isExist = False
            End If
            Dataset_Renamed = iEnumdataset.Next
        Loop
        pWSF = Nothing
        pWorkspace = Nothing
        iWorkspaceFeature = Nothing
        WSName = Nothing
        DatasetName = Nothing
    End Function

    Function WS_ScratchWorkspace() As IWorkspace
        'required reference: ArcGIS enterprise runtiem ESRI.ArcGIS.DataSourcesGDB
        'License Level: if Workstation require Advanced if Engine require Standard
        Dim wf As IScratchWorkspaceFactory
        Dim pWorkspace As IWorkspace
        ' Each call creates a new scratch workspace rather than reusing one.
        wf = New ScratchWorkspaceFactoryClass
        pWorkspace = wf.CreateNewScratchWorkspace
        WS_ScratchWorkspace = pWorkspace
    End Function
    Function WS_ScratchWorkspaceDir(Optional ByRef ProIDType As mshWS_PROGIDTYPE = mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory) As String
        'required reference: ArcGIS enterprise runtiem ESRI.ArcGIS.DataSourcesGDB
        'License Level: Must be Advance
        'ProIDType = 0: return Shapefile directory
        'ProIDType = 1: return full access_db path
        Dim wf As IScratchWorkspaceFactory
        Dim pWorkspace As IWorkspace
        wf = New ScratchWorkspaceFactoryClass
        pWorkspace = wf.CreateNewScratchWorkspace
        ' The access type returns the scratch geodatabase's full path. Other types pass that path
        ' through FileDir. A new scratch workspace is created on every call.
        If ProIDType = mshWS_PROGIDTYPE.eAccessworkspacefactory Then
            WS_ScratchWorkspaceDir = pWorkspace.PathName
        Else
            WS_ScratchWorkspaceDir = FileDir(pWorkspace.PathName)
        End If
        wf = Nothing
        pWorkspace = Nothing
    End Function
    Function WS_SetRasterWorkspace(ByRef sPath As String) As IWorkspace
        On Error GoTo ErrHandler
        Dim rWorkspaceFactory As IWorkspaceFactory
        rWorkspaceFactory = New RasterWorkspaceFactory
        ' Both branches call OpenFromFile, so a path that fails IsWorkspace still gets opened. Any
        ' failure goes to ErrHandler and returns Nothing.
        If rWorkspaceFactory.IsWorkspace(sPath) Then
            WS_SetRasterWorkspace = rWorkspaceFactory.OpenFromFile(sPath, 0)
        Else
            WS_SetRasterWorkspace = rWorkspaceFactory.OpenFromFile(sPath, 0)
        End If
        Exit Function
ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mutil", "WS_SetRasterWorkspace", "")
    End Function

    Public Function Raster_GetCellsize(ByRef pRaster As ESRI.ArcGIS.DataSourcesRaster.Raster) As Double
        On Error GoTo ErrHandler
        Dim pRasterBand As IRasterBand
        Dim pRB As IRasterBandCollection
        pRB = pRaster
        pRasterBand = pRB.Item(0)

        Dim pRasterDS As ESRI.ArcGIS.Geodatabase.IRasterDataset
        ' Rebuilds the band from the first band's dataset, so the cell size read is the stored
        ' dataset's rather than that of the raster object passed in.
        pRasterDS = pRasterBand.RasterDataset
        pRB = pRasterDS
        pRasterBand = pRB.Item(0)
        Dim rasterProperty As IRasterProps
        rasterProperty = pRasterBand
        With rasterProperty
            'get the X, and Y cell size
            If .MeanCellSize.X <= .MeanCellSize.Y Then
                Raster_GetCellsize = .MeanCellSize.X
            Else
                Raster_GetCellsize = .MeanCellSize.Y
            End If
        End With

        pRB = Nothing
        pRasterBand = Nothing
        pRasterDS = Nothing
        rasterProperty = Nothing
        Exit Function
ErrHandler:
        MsgBox("Get Cellsize:" & Err.Description)
    End Function
    Public Sub Rend_CreateAndApplyUVRenderer(ByRef pApp As IApplication, ByRef pSrceFL As IFeatureLayer, ByRef FieldName As String)
        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        Dim pLayer As ILayer
        pLayer = pSrceFL

        Dim pFC As IFeatureLayer
        pFC = pLayer
        Dim pGeoFClass As IGeoFeatureLayer
        pGeoFClass = pFC
        Dim vFeatureClass As IFeatureClass
        vFeatureClass = pFC.FeatureClass

        Dim pFcursor As IFeatureCursor
        'UPGRADE_NOTE: QueryFilter was upgraded to QueryFilter_Renamed.
        Dim QueryFilter_Renamed As IQueryFilter
        ' An empty QueryFilter makes both the cursor and the count cover every feature.
        QueryFilter_Renamed = New QueryFilter
        pFcursor = vFeatureClass.Search(QueryFilter_Renamed, False)

        Dim ColorRamp As IRandomColorRamp
        ColorRamp = New RandomColorRamp
        ColorRamp.MinSaturation = 0
        ColorRamp.MaxSaturation = 100
        ColorRamp.MinValue = 0
        ColorRamp.MaxValue = 100
        ColorRamp.StartHue = 0
        ColorRamp.EndHue = 100
        ' The fixed seed of 50 makes the random colors repeat the same way on every run.
        ColorRamp.UseSeed = True
        ColorRamp.Seed = 50

        Dim pUVR As IUniqueValueRenderer
        pUVR = New UniqueValueRenderer

        Dim cursor As Integer
        Dim pSymbol As ISimpleMarkerSymbol
        pSymbol = New SimpleMarkerSymbol
        pSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
        With pUVR
            .FieldCount = 1
            .Field(0) = FieldName
            .DefaultSymbol = pSymbol
            .UseDefaultSymbol = True
        End With

        Dim FeatCount As Integer
        ' The loop reads exactly FeatCount features from the cursor, one NextFeature per pass.
        FeatCount = vFeatureClass.FeatureCount(QueryFilter_Renamed)

        Dim pFeatureInput As IFeature
        Dim UVvalue As String
        Dim fieldPosition As Short
        Dim bAlreadyExits As Boolean
        Dim ISinPUVR As Short
        Dim pFields As IFields
        cursor = 0
        pFields = pFcursor.Fields
        ' The column index is looked up once from the cursor's fields and used for every feature.
        fieldPosition = pFields.FindField(FieldName)
        Dim mySymbol As ISimpleMarkerSymbol

        Do While cursor <> FeatCount
            mySymbol = New SimpleMarkerSymbol
            mySymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
            pFeatureInput = pFcursor.NextFeature()
            ' Null values become "", so all null features fall into a single class.
            If IsDBNull(pFeatureInput.Value(fieldPosition)) Then
                UVvalue = ""
            Else
                UVvalue = pFeatureInput.Value(fieldPosition)
            End If
            bAlreadyExits = False
            Dim i As Short
            ' Each value is checked against every value already added. Each distinct string is
            ' added once, with its own new circle symbol and itself as the label.
            For i = 0 To pUVR.ValueCount - 1
                If pUVR.Value(i) = UVvalue Then bAlreadyExits = True : Exit For
            Next
            If bAlreadyExits = False Then
                pUVR.AddValue(UVvalue, FieldName, mySymbol)
                pUVR.Label(UVvalue) = UVvalue
                pUVR.Symbol(UVvalue) = mySymbol
            End If
            cursor = cursor + 1
        Loop
        ' Releases the cursor's COM object as soon as reading ends.
        If System.Runtime.InteropServices.Marshal.IsComObject(pFcursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFcursor)

        ' The ramp is sized to the number of unique values, including "" when nulls exist.
        ColorRamp.Size = pUVR.ValueCount
        ColorRamp.CreateRamp(True)

        Dim pEnumColor As IEnumColors
        pEnumColor = ColorRamp.Colors
        pEnumColor.Reset()

        Dim j As Integer
        Dim pColor As IColor
        Dim uvvalue1 As String
        With pUVR
            For j = 0 To pUVR.ValueCount - 1
                uvvalue1 = pUVR.Value(j)
                ' The "" class is skipped, so it keeps the plain circle from AddValue. Colors are
                ' then taken from the ramp in value order, and any ramp color left over goes
                ' unused.
                If uvvalue1 <> "" Then
                    pSymbol = pUVR.Symbol(uvvalue1)
                    pSymbol.Color = pEnumColor.Next
                    pSymbol.Size = 4
                    pSymbol.Outline = True
                    pSymbol.XOffset = 0
                    pSymbol.YOffset = 0
                    pSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
                    pSymbol.OutlineSize = 1
                    pUVR.Symbol(uvvalue1) = pSymbol
                End If
            Next j
            .ColorScheme = "Custom"
            ' True marks the renderer field as a string field, matching the string values added
            ' above.
            .FieldType(0) = True
        End With

        pGeoFClass.Renderer = pUVR
        Dim pRenPropertyPage As IRendererPropertyPage
        pGeoFClass.DisplayField = FieldName

        pRenPropertyPage = New UniqueValuePropertyPage
        ' Sets the layer's renderer property page to the unique-value page.
        pGeoFClass.RendererPropertyPageClassID = pRenPropertyPage.ClassID

        ' Refreshes the table of contents and redraws the active view so the new symbols appear.
        pMxDoc.ActiveView.ContentsChanged()
        pMxDoc.UpdateContents()
        pMxDoc.ActiveView.Refresh()

    End Sub
    Public Function conv_RasterDataToRasterLayer(ByRef pRDS As IRasterDataset) As IRasterLayer
        On Error GoTo ErrHandler
        Dim pRasterLayer As IRasterLayer
        pRasterLayer = New RasterLayer
        pRasterLayer.CreateFromDataset(pRDS)
        conv_RasterDataToRasterLayer = pRasterLayer
        Exit Function
ErrHandler:
        ' On failure, shows a message and returns Nothing.
        MsgBox("Failed in conv_RasterDataToRasterLayer")
    End Function
    Public Function conv_RasterDatasetToRaster(ByRef pRDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset) As ESRI.ArcGIS.Geodatabase.IRaster
        If pRDataset Is Nothing Then
            conv_RasterDatasetToRaster = Nothing
            MsgBox("No Input rasterdataset")
        ElseIf TypeOf pRDataset Is ESRI.ArcGIS.Geodatabase.IRaster Then
            conv_RasterDatasetToRaster = pRDataset
        ElseIf TypeOf pRDataset Is ESRI.ArcGIS.Geodatabase.IRasterDataset Then
            Dim pRB As IRasterBandCollection
            Dim pRband As IRasterBand
            ' Otherwise a default raster is made, and a second default raster is built from its
            ' first band's dataset.
            pRB = pRDataset.CreateDefaultRaster
            pRband = pRB.Item(0)
            conv_RasterDatasetToRaster = pRband.RasterDataset.CreateDefaultRaster
        End If
    End Function

    Public Function conv_RasterLayerToRaster(ByRef pRLayer As ESRI.ArcGIS.Carto.IRasterLayer) As ESRI.ArcGIS.Geodatabase.IRaster
        conv_RasterLayerToRaster = pRLayer.Raster
    End Function

    Public Function conv_RasterLayerToRasterDataset(ByRef pRLayer As ESRI.ArcGIS.Carto.IRasterLayer) As ESRI.ArcGIS.Geodatabase.IRasterDataset
        conv_RasterLayerToRasterDataset = conv_RasterToRasterDataset(pRLayer.Raster)
    End Function

    Public Function conv_RasterLayerToGeoDataset(ByRef pRLayer As ESRI.ArcGIS.Carto.IRasterLayer) As ESRI.ArcGIS.Geodatabase.IGeoDataset
        ' The layer's raster is returned through its IGeoDataset interface by implicit conversion.
        conv_RasterLayerToGeoDataset = pRLayer.Raster
    End Function

    Public Function conv_RasterToRasterDataset(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster) As ESRI.ArcGIS.Geodatabase.IRasterDataset
        ' A Nothing raster returns Nothing. Otherwise the result is the dataset behind the first
        ' band.
        If pRaster Is Nothing Then Exit Function
        Dim pRB As IRasterBandCollection
        Dim pRband As IRasterBand
        Dim pRasterDS As IRasterDataset
        If TypeOf pRaster Is ESRI.ArcGIS.Geodatabase.IRaster Then
            pRB = pRaster
            pRband = pRB.Item(0)
            pRasterDS = pRband.RasterDataset
            conv_RasterToRasterDataset = pRasterDS
        End If
        pRB = Nothing
        pRband = Nothing
        pRasterDS = Nothing
    End Function
    Public Function conv_RasterToRasterLayer(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster) As ESRI.ArcGIS.Carto.IRasterLayer
        Dim pRLayer As ESRI.ArcGIS.Carto.IRasterLayer
        pRLayer = New ESRI.ArcGIS.Carto.RasterLayer
        ' The new layer wraps the given raster object directly.
        pRLayer.CreateFromRaster(pRaster)
        conv_RasterToRasterLayer = pRLayer
    End Function
    Public Function conv_RasterToFeature(ByRef pApp As IApplication, _
                                         ByRef pGeoDataset As IGeoDataset, _
                                         ByRef pWS As IWorkspace, _
                                         ByRef sOutName As String, _
                                         ByRef eType As mCommon.mshDATACONVERT, Optional ByRef weeding As Boolean = False, Optional ByRef zeroAsBackground As Boolean = False, Optional ByRef minDangle As Object = Nothing) As IGeoDataset

        Dim pRstToFeat As IConversionOp
        pRstToFeat = New RasterConversionOp
        ' sOutName is ByRef, so the caller's variable receives the unique name actually used in
        ' the workspace.
        sOutName = WS_GetUniqueFileName(pWS.PathName, sOutName, "")
        ' eType picks point, polygon or line output. Polygon output passes False for the simplify
        ' flag. Weeding, zeroAsBackground and minDangle are used only for lines. Any other eType
        ' returns Nothing.
        If eType = mCommon.mshDATACONVERT.eRASTER_TO_POINT_mshDATACONVERT Then
            conv_RasterToFeature = pRstToFeat.RasterDataToPointFeatureData(pGeoDataset, pWS, sOutName)
        ElseIf eType = mCommon.mshDATACONVERT.eRASTER_TO_POLY_mshDATACONVERT Then
            conv_RasterToFeature = pRstToFeat.RasterDataToPolygonFeatureData(pGeoDataset, pWS, sOutName, False)
        ElseIf eType = mCommon.mshDATACONVERT.eRASTER_TO_LINE_mshDATACONVERT Then
            conv_RasterToFeature = pRstToFeat.RasterDataToLineFeatureData(pGeoDataset, pWS, sOutName, zeroAsBackground, weeding, minDangle)
        End If

        pRstToFeat = Nothing

    End Function
End Module
