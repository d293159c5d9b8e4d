' Collects ArcObjects helpers for three jobs: creating, locating and opening shapefile, scratch
' and raster workspaces; giving a point layer a unique-value renderer with reproducible random
' colours; and converting between raster, raster dataset, raster layer, feature class, feature
' dataset and feature layer objects. The conversion functions call one another, so a GeoDataset
' dispatcher tests the object's interfaces in a fixed order and then hands it to the matching
' single-step converter. No state is shared between calls. Each function builds its own factories
' and cursors. Most failures are reported through a message box or the module's ErrHandler
' routine, and the function then returns Nothing.
Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.geometry
Imports ESRI.ArcGIS.analyst3d
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Display
Namespace SWAT_PM
Partial Module mUtil

#Region "=WORKSPACE==========================================================="
    ''' <summary>
    ''' The workspace is opened through a property set whose DATABASE entry is sDir. Any shapefile
    ''' already named sName, as found by WS_OpenShapeFile, is deleted before CreateFeatureClass
    ''' runs, because creating over an existing name would fail. The fields, including geometry
    ''' type, M, Z and spatial reference, come from Table_CreateBasicFields, and the geometry field
    ''' is named "Shape". If the workspace cannot be opened the result is Nothing. Any runtime error
    ''' is passed to ErrHandler, and the function then returns Nothing.
    ''' </summary>
    Function WS_CreateShapefile(ByRef sDir As String, ByRef sName As String, ByRef ShapeType As esriGeometryType, ByRef hasM As Boolean, ByRef hasZ As Boolean, _
        ByRef pSR As ESRI.ArcGIS.geometry.ISpatialReference) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        '''===============================================
        ''' PURPOSE: To create a shapefile in a workspace.
        ''' INPUT: sDir - workspace path, sName - shapefile name.
        ''' OUTPUT: Creates a new shapefile in the workspace.
        ''' COMMENT: An existing shapefile with the same name is deleted first.
        ''' REFERENCES: Fields.esriFieldTypeOID, Fields.esriFieldTypeGeometry
        '''===============================================
        On Error GoTo ErrHandler
        Dim pWorkspaceFact As IWorkspaceFactory = New ShapefileWorkspaceFactoryClass
        Dim pPropSet As IPropertySet = New PropertySetClass ' Set the properties of the shapefile workspace
        Dim pFtrWksp As IFeatureWorkspace
        Dim pFields As IFields
        Dim pShapeFeatureClass As IFeatureClass = Nothing
        Dim pDsName As IDataset
        pPropSet.SetProperty("DATABASE", sDir)
        ' Open is given the property set instead of a path, so sDir must name the folder that
        ' holds the shapefiles, not a .shp file.
        pFtrWksp = pWorkspaceFact.Open(pPropSet, 0) ' Open the workspace
        If Not pFtrWksp Is Nothing Then
            Dim pFeatureClass As IFeatureClass
            pFeatureClass = WS_OpenShapeFile(sDir, sName)
            If Not pFeatureClass Is Nothing Then
                pDsName = pFeatureClass
                pDsName.Delete()
            End If
            pFields = Table_CreateBasicFields(ShapeType, hasM, hasZ, pSR) ' Generate the basic fields
            ' The CLSID and extension CLSID are Nothing, so the workspace's default simple-feature
            ' behaviour is used.
            pShapeFeatureClass = pFtrWksp.CreateFeatureClass(sName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        End If
        ' This Return must come before the label; otherwise a successful call would fall into the
        ' error handler.
        Return pShapeFeatureClass
ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mutil", "WS_CreateShapefile", "")
        Return Nothing
    End Function
    ''' <summary>
    ''' Creates a feature class in an already opened feature workspace. When no fields are supplied,
    ''' it builds a single geometry field with an unknown coordinate system. The feature CLSID is
    ''' always replaced, so a UID passed by the caller is discarded, and because the parameter is
    ''' ByRef the caller's variable now holds the new one. On error it shows the description in an
    ''' information message box (style 64) and returns Nothing.
    ''' </summary>
    Function WS_CreateShapefile2(ByRef featWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace, _
        ByRef strName As String, _
        ByRef geomType As ESRI.ArcGIS.Geometry.esriGeometryType, _
        Optional ByRef pFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing, _
        Optional ByRef pCLSID As ESRI.ArcGIS.esriSystem.UID = Nothing) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        '''===============================================
        ''' PURPOSE: To create a shapefile in a workspace.
        ''' INPUT: featWorkspace - workspace, strName - feature class name.
        ''' OUTPUT: Creates a new shapefile in the workspace.
        ''' COMMENT: Without given fields the feature class has an unknown coordinate system.
        ''' REFERENCES: Fields.esriFieldTypeGeometry
        '''===============================================
        On Error GoTo ErrHandler
        Dim i As Short
        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
        Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        Dim pGeomDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
        Dim pGeomDefEdit As ESRI.ArcGIS.Geodatabase.IGeometryDefEdit
        Dim pSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim sShapeFld As String  'Shape Fld name
        If featWorkspace Is Nothing Then Return pFeatureClass 'If no workspace then exit
        ' The caller's pCLSID is dropped here and replaced with the plain feature CLSID, so the
        ' class is always a simple feature class.
        pCLSID = Nothing
        pCLSID = New ESRI.ArcGIS.esriSystem.UIDClass
        pCLSID.value = "esriGeoDatabase.Feature"
        If pFields Is Nothing Or IsNothing(pFields) Then
            pFieldsEdit = New ESRI.ArcGIS.Geodatabase.Fields 'Create the fields collection
            pGeomDef = New ESRI.ArcGIS.Geodatabase.GeometryDef
            pGeomDefEdit = pGeomDef
            pSpatialRef = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystem
            ' The XY domain runs from 0 to 21474.83645 at 100000 units per map unit. That gives
            ' 21474.83645 × 100000 = 2,147,483,645 steps, just under the 32-bit integer limit of
            ' 2,147,483,647. Coordinates outside 0 to about 21474 cannot be stored in this class.
            pSpatialRef.SetDomain(0, 21474.83645, 0, 21474.83645)
            pSpatialRef.SetFalseOriginAndUnits(0, 0, 100000)
            With pGeomDefEdit
                .GeometryType = geomType
                ' One spatial-index grid level of size 10 is used. AvgNumPoints of 2 and HasM/HasZ
                ' set to False make a plain 2D class.
                .GridCount = 1
                .GridSize(0) = 10
                .AvgNumPoints = 2
                .HasM = False
                .HasZ = False
                .SpatialReference = pSpatialRef
            End With

            pField = New ESRI.ArcGIS.Geodatabase.Field
            pFieldEdit = pField
            With pFieldEdit
                .Name = "shape"
                .AliasName = "geometry"
                .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
                .GeometryDef = pGeomDef
            End With
            pFieldsEdit.AddField(pField)
            pFields = pFieldsEdit
        End If

        ' The loop scans every field and keeps the name of the last geometry field it meets.
        ' Caller-supplied fields therefore need a geometry field, or sShapeFld stays empty when it
        ' is passed to CreateFeatureClass.
        For i = 0 To pFields.FieldCount - 1
            If pFields.Field(i).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry Then
                sShapeFld = pFields.Field(i).Name
            End If
        Next i
        Return featWorkspace.CreateFeatureClass(strName, pFields, pCLSID, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, sShapeFld, "")
ErrHandler:
        MsgBox(Err.Description, 64, "createShapefile")
        Return pFeatureClass
    End Function
    ''' <summary>
    ''' Opens sOutPath as a shapefile workspace and walks its datasets of the requested type,
    ''' comparing each name with sOutName. The result is an Object: True on the first match and
    ''' False after a non-match. If the workspace has no datasets of that type, the loop never runs
    ''' and the result keeps the Object default, Nothing. Only esriDTTable and esriDTFeatureClass
    ''' build a dataset name to compare against.
    ''' </summary>
    Function WS_isExist(ByRef sOutPath As String, ByRef sOutName As String, _
        ByRef DatasetType As ESRI.ArcGIS.Geodatabase.esriDatasetType) As Object
        '''===============================================
        '''' PURPOSE: To check if DB/Table/dataset exists
        ''' INPUT: sOutPath - workspace path, sOutName - dataset name
        ''' OUTPUT: True if the dataset exists in the workspace.
        '''===============================================
        Dim pDatasets As IEnumDataset
        Dim pDataset, pExistingDataset As IDataset
        Dim pCheckDatasetName As IDatasetName
        Dim pFWorkspace As IFeatureWorkspace
        Dim pWorkspaceName As IWorkspaceName
        Dim pWSF As IWorkspaceFactory = New ShapefileWorkspaceFactoryClass
        Dim pWS As IWorkspace = pWSF.OpenFromFile(sOutPath, 0)
        pFWorkspace = pWS
        pExistingDataset = pWS
        ' The workspace is cast to IDataset so that its FullName yields the IWorkspaceName
        ' attached to the dataset name object below.
        pWorkspaceName = pExistingDataset.FullName
        'Create a dataset name for the table or feature class and assign the name to look for.
        If DatasetType = ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTTable Then
            pCheckDatasetName = New ESRI.ArcGIS.Geodatabase.TableNameClass
        ElseIf DatasetType = ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass Then
            pCheckDatasetName = New ESRI.ArcGIS.Geodatabase.FeatureClassNameClass
        End If

        pCheckDatasetName.Name = sOutName
        pCheckDatasetName.WorkspaceName = pWorkspaceName

        pDatasets = pWS.Datasets(DatasetType)
        pDataset = pDatasets.Next
        Do Until pDataset Is Nothing
            ' Names are compared with the VB = operator on strings, and the loop stops at the
            ' first match so True is not overwritten.
            If pDataset.Name = pCheckDatasetName.Name Then
                WS_isExist = True
                Exit Do
            Else
                WS_isExist = False
            End If
            pDataset = pDatasets.Next
        Loop

        pWSF = Nothing
        pWS = Nothing
        pFWorkspace = Nothing
        pWorkspaceName = Nothing
        pCheckDatasetName = Nothing

    End Function
    ''' <summary>
    ''' Each call asks the scratch workspace factory for a new scratch workspace rather than reusing
    ''' an earlier one, so repeated calls can return different workspaces.
    ''' </summary>
    Function WS_ScratchWorkspace() As ESRI.ArcGIS.Geodatabase.IWorkspace
        '''===============================================
        ''' PURPOSE: To create a temporary workspace in the current Scratch Folder.
        ''' INPUT: none
        ''' OUTPUT: IWorkspace
        ''' REFERENCES: ScratchWorkspaceFactoryClass
        '''===============================================
        Dim scratchWSF As IScratchWorkspaceFactory = _
                New ESRI.ArcGIS.DataSourcesGDB.ScratchWorkspaceFactoryClass()
        Dim scratchWS As ESRI.ArcGIS.Geodatabase.IWorkspace = scratchWSF.CreateNewScratchWorkspace
        Return scratchWS
    End Function
    ''' <summary>
    ''' Creates a new scratch workspace and returns a path string. For the Access factory type it
    ''' returns the workspace's own PathName. For every other type, including the default shapefile
    ''' type, it returns that path passed through FileDir. The local references are set to Nothing
    ''' before returning, and the workspace object itself is not returned.
    ''' </summary>
    Function WS_ScratchWorkspaceDir(Optional ByRef ProIDType As mshWS_PROGIDTYPE = mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory) As String
        '''===============================================
        ''' PURPOSE: To create a temporary workspace in the current Scratch Folder.
        ''' INPUT: workspace type
        ''' OUTPUT: path of the workspace, or its folder
        ''' REFERENCES: ScratchWorkspaceFactoryClass
        '''===============================================
        Dim scratchWSF As IScratchWorkspaceFactory = _
                New ESRI.ArcGIS.DataSourcesGDB.ScratchWorkspaceFactoryClass()
        Dim scratchWS As ESRI.ArcGIS.Geodatabase.IWorkspace = scratchWSF.CreateNewScratchWorkspace
        If ProIDType = mshWS_PROGIDTYPE.eAccessworkspacefactory Then
            WS_ScratchWorkspaceDir = scratchWS.PathName
        Else
            WS_ScratchWorkspaceDir = FileDir(scratchWS.PathName)
        End If
        scratchWSF = Nothing
        scratchWS = Nothing
    End Function

    ''' <summary>
    ''' Opens sPath with the raster workspace factory and returns the workspace, which may be a
    ''' plain folder of raster files. The workspace is opened from sPath whichever way IsWorkspace
    ''' answers. An open failure is routed to ErrHandler, and the function then returns Nothing.
    ''' </summary>
    Function WS_SetRasterWorkspace(ByRef sPath As String) As ESRI.ArcGIS.Geodatabase.IWorkspace
        '''========================================
        ''' PURPOSE: To set up a raster workspace.
        ''' INPUT: string of sPath
        ''' OUTPUT: workspace or set nothing
        ''' REFERENCES: RasterWorkspaceFactoryClass
        '''=========================================
        On Error GoTo ErrHandler
        Dim pRWSF As IWorkspaceFactory = New RasterWorkspaceFactoryClass
        Dim pWS As IWorkspace
        If pRWSF.IsWorkspace(sPath) Then
            pWS = pRWSF.OpenFromFile(sPath, 0)
        Else
            pWS = pRWSF.OpenFromFile(sPath, 0)
        End If
        Return pWS ' Can be a folder too

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mutil", "WS_SetRasterWorkspace", "")
        Return Nothing
    End Function

#End Region
#Region "=RENDERER==========================================================="


    ''' <summary>
    ''' Reads the cell size of the dataset behind the raster, not of the Raster object itself. It
    ''' takes band 0 of the raster, then that band's RasterDataset, then band 0 of the dataset, and
    ''' reads its IRasterProps. The smaller of the X and Y mean cell sizes is returned: for X = 30
    ''' and Y = 25 the result is 25. On error it shows a message, and the function returns the
    ''' Double default, 0.
    ''' </summary>
    Function Raster_GetCellsize(ByRef pRaster As ESRI.ArcGIS.DataSourcesRaster.Raster) As Double
        '''===============================================
        ''' PURPOSE: Get the current raster cellsize.
        ''' INPUT: Iraster
        ''' OUTPUT: double
        ''' REFERENCES: IRasterProps
        '''===============================================
        On Error GoTo ErrHandler
        Dim pRasterBand As ESRI.ArcGIS.DataSourcesRaster.IRasterBand
        Dim pRasterBandColl As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection = pRaster
        pRasterBand = pRasterBandColl.Item(0)
        Dim pRasterDs As ESRI.ArcGIS.Geodatabase.IRasterDataset = pRasterBand.RasterDataset
        ' The same collection variable is reused for the dataset's bands, so the properties below
        ' describe the stored dataset.
        pRasterBandColl = pRasterDs
        pRasterBand = pRasterBandColl.Item(0)
        Dim pRasterProps As ESRI.ArcGIS.DataSourcesRaster.IRasterProps = pRasterBand
        If pRasterProps.MeanCellSize.X <= pRasterProps.MeanCellSize.Y Then
            Raster_GetCellsize = pRasterProps.MeanCellSize.X
        Else
            Raster_GetCellsize = pRasterProps.MeanCellSize.Y
        End If
        pRasterBandColl = Nothing
        pRasterBand = Nothing
        pRasterDs = Nothing
        pRasterProps = Nothing
Exit Function
ErrHandler:
    MsgBox("Get Cellsize:" & Err.Description)
    End Function
    ''' <summary>
    ''' Builds a unique-value renderer on FieldName for a point layer and applies it to the layer.
    ''' The first pass reads every feature and adds one circle marker per distinct string value. The
    ''' second pass gives each value a colour from a seeded random colour ramp sized to the number
    ''' of values. Finally the renderer, display field and property page are set on the layer, and
    ''' the map's table of contents and view are refreshed.
    ''' </summary>
    Sub Rend_CreateAndApplyUVRenderer(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pSrceFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef FieldName As String)
        '''===============================================
        '''   PURPOSE:  Creates, sets up, and applies a UniqueValueRenderer
        '''      based on the given field, which contains distinct code values.
        ''' REFERENCES: IRendererPropertyPage, IFeatureLayer
        '''===============================================
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pFL As IFeatureLayer = pSrceFL
        Dim pGeoFL As IGeoFeatureLayer = pFL
        Dim pFeatClass As IFeatureClass
        pFeatClass = pFL.FeatureClass
        Dim pQF As IQueryFilter = New QueryFilter

        Dim pFeatCursor As IFeatureCursor
        ' The empty QueryFilter selects every feature. The same filter is used for FeatureCount
        ' below, so the loop count and the cursor cover the same rows.
        pFeatCursor = pFeatClass.Search(pQF, False) 'get features

        Dim pRandomColorRamp As IRandomColorRamp = New ESRI.ArcGIS.Display.RandomColorRampClass
        pRandomColorRamp.MinSaturation = 0
        pRandomColorRamp.MaxSaturation = 100
        pRandomColorRamp.MinValue = 0
        pRandomColorRamp.MaxValue = 100
        pRandomColorRamp.StartHue = 0
        pRandomColorRamp.EndHue = 100
        ' A fixed seed makes the ramp produce the same colour sequence on every run, so the same
        ' set of values gets the same colours each time.
        pRandomColorRamp.UseSeed = True
        pRandomColorRamp.Seed = 50

        Dim pUVRend As IUniqueValueRenderer = New ESRI.ArcGIS.Carto.UniqueValueRendererClass
        Dim pSMS As ISimpleMarkerSymbol = New ESRI.ArcGIS.Display.SimpleMarkerSymbolClass
        pSMS.Style = esriSimpleMarkerStyle.esriSMSCircle
        pUVRend.FieldCount = 1
        pUVRend.Field(0) = FieldName
        ' Features whose value was never added fall back to this plain circle through
        ' UseDefaultSymbol.
        pUVRend.DefaultSymbol = pSMS
        pUVRend.UseDefaultSymbol = True
        Dim i, jday As Integer
        Dim ij As Integer
        Dim bIsValue As Boolean
        Dim fClassCount As Integer
        fClassCount = pFeatClass.FeatureCount(pQF)
        Dim pSMS2 As ISimpleMarkerSymbol  ' Create a marker symbol (symbol table)
        Dim pFeature As IFeature
        Dim pFields As IFields
        pFields = pFeatCursor.Fields
        ' FindField gives the column index used to read each feature's value. The name must match
        ' a field of the cursor.
        jday = pFields.FindField(FieldName)
        i = 0
        Dim j As Integer
        ' The loop runs exactly FeatureCount times and calls NextFeature once per pass, relying on
        ' the cursor returning that many features.
        Do While i <> fClassCount
            pSMS2 = New ESRI.ArcGIS.Display.SimpleMarkerSymbolClass
            pSMS2.Style = esriSimpleMarkerStyle.esriSMSCircle
            pFeature = pFeatCursor.NextFeature
            Dim sValue As String
            ' Values are turned into strings, so the numbers 1 and 1.0 become different keys only
            ' if their string forms differ. Every key in the renderer is a string.
            sValue = Convert.ToString(pFeature.Value(jday))
            ' Does the value already exist in the renderer?
            bIsValue = False
            ' Duplicate values are found by a linear scan of the values already added, so the
            ' total work grows with features times distinct values.
            For j = 0 To pUVRend.ValueCount - 1
                If pUVRend.Value(j) = sValue Then
                    bIsValue = True
                    Exit For
                End If
            Next
            ' Add the value to the renderer, if necessary; pSMS2 will be symbol
            If bIsValue = False Then
                pUVRend.AddValue(sValue, FieldName, pSMS2)
                pUVRend.Label(sValue) = sValue
                pUVRend.Symbol(sValue) = pSMS2
            End If
            i = i + 1
        Loop
        ' The search cursor is a COM object. Releasing it explicitly frees the underlying data
        ' source without waiting for garbage collection.
        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeatCursor)
        pFeatCursor = Nothing
        ' The ramp is sized only after the first pass, because the number of distinct values is
        ' unknown until every feature has been read.
        pRandomColorRamp.Size = pUVRend.ValueCount
        pRandomColorRamp.CreateRamp(True)
        Dim pEnumRamp As IEnumColors = pRandomColorRamp.Colors
        pEnumRamp.Reset()
        Dim sKey As String
        For ij = 0 To pUVRend.ValueCount - 1
            sKey = pUVRend.Value(ij)
            ' Empty keys are skipped and keep the symbol they were added with. The ramp's next
            ' colour goes to the next non-empty value instead.
            If sKey <> "" Then
                ' Each symbol is fetched, restyled as a size-4 outlined circle in the ramp's next
                ' colour, and written back. Writing it back with Symbol(sKey) is what updates the
                ' renderer.
                pSMS = pUVRend.Symbol(sKey)
                pSMS.Color = pEnumRamp.Next
                pSMS.Size = 4
                pSMS.Outline = True
                pSMS.XOffset = 0
                pSMS.YOffset = 0
                pSMS.Style = esriSimpleMarkerStyle.esriSMSCircle
                pSMS.OutlineSize = 1
                pUVRend.Symbol(sKey) = pSMS
            End If
        Next ij
        pUVRend.ColorScheme = "Custom"
        ' Setting FieldType(0) to True has the renderer treat the field's values as strings, which
        ' matches the string keys added above.
        pUVRend.FieldType(0) = True
        ' Apply to layer
        pGeoFL.Renderer = pUVRend
        pGeoFL.DisplayField = FieldName
        Dim pRPPage As IRendererPropertyPage
        pRPPage = New UniqueValuePropertyPage
        ' The layer needs an associated UI page.
        pGeoFL.RendererPropertyPageClassID = pRPPage.ClassID
        ' The table of contents and the view are both refreshed so the new legend and symbols
        ' appear at once.
        pMxDoc.ActiveView.ContentsChanged()
        pMxDoc.UpdateContents()
        pMxDoc.ActiveView.Refresh()
    End Sub

#End Region
#Region "=CONVERSION========================================================="
    ''' <summary>
    ''' Wraps the dataset in a new raster layer with CreateFromDataset. On error it shows a message,
    ''' and the function returns Nothing.
    ''' </summary>
    Public Function conv_RasterDataToRasterLayer(ByRef pRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset) As ESRI.ArcGIS.Carto.IRasterLayer
        '''=======================================================
        ''' PURPOSE: Convert a raster dataset to a raster layer
        ''' INPUT:   Raster dataset
        ''' OUTPUT:  Raster layer
        ''' REFERENCES: IRasterLayer
        '''=======================================================
        On Error GoTo ErrHandler

        Dim pRLayer As IRasterLayer = New RasterLayer
        pRLayer.CreateFromDataset(pRDS)
        Return pRLayer

ErrHandler:
        MsgBox("Failed in conv_RasterDataToRasterLayer")
    End Function
    ''' <summary>
    ''' An object that also implements IRaster is returned as it is. Otherwise a default raster is
    ''' created, its band 0 leads back to a RasterDataset, and a second default raster is created
    ''' from that dataset. A Nothing input shows a message and returns Nothing.
    ''' </summary>
    Function conv_RasterDatasetToRaster(ByRef pRDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset) As ESRI.ArcGIS.Geodatabase.IRaster
        '''===============================================================
        ''' PURPOSE: Convert a raster dataset to a raster.
        ''' INPUT: raster dataset
        ''' OUTPUT: raster
        ''' REFERENCES: IRasterDataset, IRaster, IRasterBand
        '''==============================================================
        Dim pRasterBandCol As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection
        Dim pRasterBand As ESRI.ArcGIS.DataSourcesRaster.IRasterBand
        If pRDataset Is Nothing Then
            conv_RasterDatasetToRaster = Nothing
            MsgBox("No Input rasterdataset")
            Exit Function
        End If
        If TypeOf pRDataset Is ESRI.ArcGIS.Geodatabase.IRaster Then
            conv_RasterDatasetToRaster = pRDataset
        ElseIf TypeOf pRDataset Is ESRI.ArcGIS.Geodatabase.IRasterDataset Then
            pRasterBandCol = pRDataset.CreateDefaultRaster
            pRasterBand = pRasterBandCol.Item(0)
            conv_RasterDatasetToRaster = pRasterBand.RasterDataset.CreateDefaultRaster
        End If
    End Function 'conv_RasterDatasetToRaster


    ''' <summary>
    ''' Returns the layer's Raster property. A Nothing layer is not checked for, and accessing it
    ''' raises an error.
    ''' </summary>
    Function conv_RasterLayerToRaster(ByRef pRLayer As ESRI.ArcGIS.Carto.IRasterLayer) As ESRI.ArcGIS.Geodatabase.IRaster
        '''===============================================================
        ''' PURPOSE: Convert a raster layer to a raster.
        ''' INPUT: raster layer
        ''' OUTPUT: raster
        ''' REFERENCES:IRasterLayer
        '''=======================================================
        Dim pRaster As ESRI.ArcGIS.Geodatabase.IRaster
        pRaster = pRLayer.Raster
        Return pRaster
    End Function
    ''' <summary>
    ''' Goes through the layer's Raster and conv_RasterToRasterDataset, so the dataset returned is
    ''' the one behind band 0 of that raster.
    ''' </summary>
    Function conv_RasterLayerToRasterDataset(ByRef pRLayer As ESRI.ArcGIS.Carto.IRasterLayer) As ESRI.ArcGIS.Geodatabase.IRasterDataset
        '''=======================================================
        ''' PURPOSE:  Convert a rasterlayer to a rasterdataset
        ''' INPUT: raster layer
        ''' OUTPUT: raster DataSet
        ''' REFERENCES:IRasterLayer
        '''=======================================================
        Dim pRDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset
        Dim pRaster As ESRI.ArcGIS.Geodatabase.IRaster
        pRaster = pRLayer.Raster
        pRDataset = conv_RasterToRasterDataset(pRaster)
        conv_RasterLayerToRasterDataset = pRDataset
    End Function

    ''' <summary>
    ''' The layer's Raster is returned through its IGeoDataset interface, which gives the extent and
    ''' spatial reference of the raster.
    ''' </summary>
    Function conv_RasterLayerToGeoDataset(ByRef pRLayer As ESRI.ArcGIS.Carto.IRasterLayer) As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        pGDS = pRLayer.Raster
        Return pGDS
    End Function
    ''' <summary>
    ''' Finds the raster dataset that owns band 0 of the raster. A Nothing input returns Nothing.
    ''' For a multiband raster only band 0 is consulted, so the dataset returned is the one that
    ''' band belongs to.
    ''' </summary>
    Function conv_RasterToRasterDataset(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster) As ESRI.ArcGIS.Geodatabase.IRasterDataset
        '''===============================================================
        ''' PURPOSE: Convert a raster to a raster dataset.
        ''' INPUT: raster
        ''' OUTPUT: raster dataset
        ''' REFERENCES: IRasterDataset, IRaster, IRasterBand
        '''==============================================================
        If pRaster Is Nothing Then
            Exit Function
        End If
        Dim pRasterBandCol As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection
        Dim pRasterBand As ESRI.ArcGIS.DataSourcesRaster.IRasterBand
        Dim pRasterDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset
        If TypeOf pRaster Is ESRI.ArcGIS.Geodatabase.IRaster Then
            pRasterBandCol = pRaster
            pRasterBand = pRasterBandCol.Item(0)
            pRasterDataset = pRasterBand.RasterDataset
            conv_RasterToRasterDataset = pRasterDataset
        End If

        pRasterBandCol = Nothing
        pRasterBand = Nothing
        pRasterDataset = Nothing

    End Function

    ''' <summary>
    ''' Builds a new raster layer with CreateFromRaster. Unlike the dataset version, this one has no
    ''' error handler.
    ''' </summary>
    Function conv_RasterToRasterLayer(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster) As ESRI.ArcGIS.Carto.IRasterLayer
        '''===============================================================
        ''' PURPOSE: Convert a raster to a raster layer.
        ''' INPUT: pRaster
        ''' OUTPUT: raster layer
        ''' REFERENCES: IRasterLayer
        '''==============================================================
        Dim pRLayer As ESRI.ArcGIS.Carto.IRasterLayer
        pRLayer = New ESRI.ArcGIS.Carto.RasterLayer
        pRLayer.CreateFromRaster(pRaster)
        conv_RasterToRasterLayer = pRLayer
    End Function

    ''' <summary>
    ''' Converts raster data into point, polygon or line features in pWS with the Spatial Analyst
    ''' conversion operator. sOutName is first replaced by whatever WS_GetUniqueFileName returns for
    ''' the workspace path. Because the parameter is ByRef, the caller sees the final name. An eType
    ''' other than the three handled cases returns Nothing.
    ''' </summary>
    Public Function conv_RasterToFeature(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset, _
        ByRef pWS As ESRI.ArcGIS.Geodatabase.IWorkspace, _
        ByRef sOutName As String, ByRef eType As mshDATACONVERT, _
        Optional ByRef weeding As Boolean = False, _
        Optional ByRef zeroAsBackground As Boolean = False, _
        Optional ByRef minDangle As Object = Nothing) As ESRI.ArcGIS.Geodatabase.IGeoDataset
        '''=======================================================
        ''' PURPOSE: Convert raster data to point, polygon or line features.
        ''' REFERENCES: IConversionOp
        '''=======================================================
        Dim pConvOp As ESRI.ArcGIS.GeoAnalyst.IConversionOp = New ESRI.ArcGIS.GeoAnalyst.RasterConversionOp
        sOutName = mUtil.WS_GetUniqueFileName(pWS.PathName, sOutName, "")
        If eType = mshDATACONVERT.eRASTER_TO_POINT_mshDATACONVERT Then
            conv_RasterToFeature = pConvOp.RasterDataToPointFeatureData(pGeoDataset, pWS, sOutName)
        ElseIf eType = mshDATACONVERT.eRASTER_TO_POLY_mshDATACONVERT Then
            ' The False argument turns off polygon weeding. The weeding parameter is used only for
            ' line output.
            conv_RasterToFeature = pConvOp.RasterDataToPolygonFeatureData(pGeoDataset, pWS, sOutName, False)
        ElseIf eType = mshDATACONVERT.eRASTER_TO_LINE_mshDATACONVERT Then
            ' For lines, zeroAsBackground, weeding and minDangle are passed to the operator as
            ' they are. minDangle is an Object and may be Nothing.
            conv_RasterToFeature = pConvOp.RasterDataToLineFeatureData(pGeoDataset, pWS, sOutName, zeroAsBackground, weeding, minDangle)
        End If
        pConvOp = Nothing
    End Function


    ''' <summary>
    ''' The order of the TypeOf checks decides which path an object takes: IRaster is tested first,
    ''' then IRasterLayer, then IRasterDataset. Anything else shows a message and returns Nothing.
    ''' </summary>
    Public Function conv_GeoDatasetToRasterDataset(ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Geodatabase.IRasterDataset
        '''==============================================================================================
        ''' PURPOSE: To convert a raster, rasterlayer or rasterdataset to a rasterdataset.
        ''' OUTPUT: only a RasterDataset is returned.
        ''' REFERENCES: IRaster.
        '''===============================================================================================
        If TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IRaster Then
            Return conv_RasterToRasterDataset(pGeoDataset)
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Carto.IRasterLayer Then
            ' A raster layer goes through its Raster to reach the dataset.
            Dim pRlayer As ESRI.ArcGIS.Carto.IRasterLayer = pGeoDataset
            Dim pRDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset = conv_RasterLayerToRasterDataset(pRlayer)
            pGeoDataset = pRlayer
            Return pRDataset
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IRasterDataset Then
            Return pGeoDataset
        Else
            MsgBox("This can not be converted to rasterdataset")
        End If

    End Function

    ''' <summary>
    ''' A raster layer is returned as it is. A raster or raster dataset is wrapped in a new layer by
    ''' the matching converter. Anything else shows a critical message and returns Nothing.
    ''' </summary>
    Function conv_GeoDatasetToRasterLayer(ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Carto.IRasterLayer
        '''=========================================================================================
        ''' PURPOSE: To convert a raster, rasterlayer or rasterdataset to a rasterlayer.
        ''' OUTPUT: only a RasterLayer is returned.
        ''' REFERENCES: IRaster.
        '''========================================================================================

        If TypeOf pGeoDataset Is ESRI.ArcGIS.Carto.IRasterLayer Then
            Return pGeoDataset
        Else
            If TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IRaster Then
                Dim pRaster As ESRI.ArcGIS.Geodatabase.IRaster = pGeoDataset
                Dim pRLayer As ESRI.ArcGIS.Carto.IRasterLayer = conv_RasterToRasterLayer(pRaster)
                pGeoDataset = pRaster
                Return pRLayer
            ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IRasterDataset Then
                Dim pRDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset = pGeoDataset
                Dim pRLayer As ESRI.ArcGIS.Carto.IRasterLayer = conv_RasterDataToRasterLayer(pRDataset)
                pGeoDataset = pRDataset
                Return pRLayer
            Else
                MsgBox("Conversion failed", vbCritical)
            End If
        End If

    End Function

    ''' <summary>
    ''' A feature class is returned as it is. A feature layer yields its FeatureClass, which can be
    ''' Nothing if the layer has none. Anything else shows a message and returns Nothing.
    ''' </summary>
    Function conv_GeoDatasetToFeatureClass(ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        '''================================================================================================
        ''' PURPOSE: Convert GeoDataset to FeatureClass.
        ''' INPUT: IGeoDataset
        ''' OUTPUT: featureclass
        '''================================================================================================
        If TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            Return pGeoDataset
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = pGeoDataset
            Return pFLayer.FeatureClass
        Else
            MsgBox("This is not feature data type")
        End If
    End Function

    ''' <summary>
    ''' A Nothing input returns Nothing silently. A feature layer is returned as it is. A feature
    ''' class is wrapped in a new layer by conv_FeatureClassToFeatureLayer. Any other type shows a
    ''' message and returns Nothing.
    ''' </summary>
    Function conv_GeoDatasetToFeatureLayer(ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Carto.IFeatureLayer
        '''==========================================================================================
        ''' PURPOSE: convert GeoDataset to FeatureLayer.
        ''' INPUT: IGeoDataset
        ''' OUTPUT: IFeatureLayer
        '''========================================================================================
        If pGeoDataset Is Nothing Then
            Exit Function
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            Return pGeoDataset
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pGeoDataset
            Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = conv_FeatureClassToFeatureLayer(pFeatClass)
            pGeoDataset = pFeatClass
            Return pFLayer
        Else
            MsgBox("This is not feature data type")
        End If
    End Function

    ''' <summary>
    ''' Only the first class in the dataset's container is returned. Any other classes it holds are
    ''' ignored, and an empty dataset makes Class(0) fail.
    ''' </summary>
    Function conv_FeatureDatasetToFeatureClass(ByRef pFeatureDataset As ESRI.ArcGIS.Geodatabase.IFeatureDataset) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatCon As ESRI.ArcGIS.Geodatabase.IFeatureClassContainer = pFeatureDataset
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatCon.Class(0)
        Return pFeatClass
    End Function
    ''' <summary>
    ''' Wraps the first feature class of the dataset in a new feature layer, with the same index-0
    ''' rule as conv_FeatureDatasetToFeatureClass.
    ''' </summary>
    Function conv_FeatureDatasetToFeatureLayer(ByRef pFeatureDataset As ESRI.ArcGIS.Geodatabase.IFeatureDataset) As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatCon As ESRI.ArcGIS.Geodatabase.IFeatureClassContainer = pFeatureDataset
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatCon.Class(0)
        conv_FeatureDatasetToFeatureLayer = conv_FeatureClassToFeatureLayer(pFeatClass)
        pFeatClass = Nothing
        pFeatCon = Nothing
    End Function

    ''' <summary>
    ''' Creates a new feature layer whose FeatureClass is pFC. The layer is not added to any map,
    ''' and its name and renderer are left as the layer class sets them.
    ''' </summary>
    Public Function conv_FeatureClassToFeatureLayer(ByRef pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = New ESRI.ArcGIS.Carto.FeatureLayerClass
        pFLayer.FeatureClass = pFC
        conv_FeatureClassToFeatureLayer = pFLayer
        pFLayer = Nothing
    End Function 'conv_FeatureClassToFeatureLayer

    ''' <summary>
    ''' Goes from the feature to its owning class and returns that class's FeatureDataset. This can
    ''' be Nothing when the class does not sit inside a feature dataset.
    ''' </summary>
    Function conv_FeatureToFeatureDataset(ByRef pInF As ESRI.ArcGIS.Geodatabase.IFeature) As ESRI.ArcGIS.Geodatabase.IFeatureDataset
        '''================================================================================================
        ''' PURPOSE: Get the FeatureDataset of a feature.
        ''' INPUT: IFeature
        ''' OUTPUT: FeatureDataset
        '''================================================================================================
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        pFeat = pInF
        pFeatureClass = pFeat.Class

        conv_FeatureToFeatureDataset = pFeatureClass.FeatureDataset
    End Function

    ' ================================

    Function conv_DatasetToFeatureLayer(ByRef pInDataset As ESRI.ArcGIS.Geodatabase.IDataset) As ESRI.ArcGIS.Carto.IFeatureLayer
        '''================================================================================================
        ''' PURPOSE: Convert a feature layer, feature class or table dataset to FeatureLayer.
        ''' INPUT: IDataset
        ''' OUTPUT: FeatureLayer
        '''================================================================================================
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        ' Nothing returns Nothing. The feature class test must come before the ITable test,
        ' because a feature class also implements ITable and would otherwise be rejected as plain
        ' table data.
        If pInDataset Is Nothing Then
            Return Nothing
        ElseIf TypeOf pInDataset Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            pFLayer = pInDataset
        ElseIf TypeOf pInDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            pFeatClass = pInDataset
            pFLayer = conv_FeatureClassToFeatureLayer(pFeatClass)
        ElseIf TypeOf pInDataset Is ESRI.ArcGIS.Geodatabase.ITable Then
            ' A table that is not a feature class has no geometry for a feature layer.
            MsgBox("Dataset is not feature data")
            Exit Function
        Else
            MsgBox("Dataset is not feature data")
            Exit Function
        End If
        ' Only the layer and feature class branches reach this line. Both rejection branches leave
        ' earlier, so they return Nothing.
        conv_DatasetToFeatureLayer = pFLayer
        pFeatClass = Nothing
        pFLayer = Nothing
    End Function
#End Region
End Module
End Namespace
