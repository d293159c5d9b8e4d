' Helper routines for ArcGIS work. They set a raster analysis environment from a raster and switch
' the Spatial Analyst extension on or off through an extension manager. They also show catalog
' dialogs that open layers into a map or return a save path, split paths into folder and file
' name, and read raster cell values under points, either for one point or for every feature of a
' point layer written into a field. Most routines trap errors with On Error, and several then
' return their default value (Nothing, False or an empty result) without a message, so callers
' must check what comes back.
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Partial Module mAGUtil

    ''' <summary>
    ''' Copies the raster's grid settings into pRAEnv so later analysis runs on the same cell size,
    ''' extent and spatial reference as pRaster. If any step fails, a message box is shown and the
    ''' environment may be left only partly set.
    ''' </summary>
    Public Sub Arclic_SpatAnalEnv(ByRef pRAEnv As ESRI.ArcGIS.GeoAnalyst.IRasterAnalysisEnvironment, ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster)
        On Error GoTo hell

        Dim pRprops As ESRI.ArcGIS.DataSourcesRaster.IRasterProps
        Dim pRDs As ESRI.ArcGIS.Geodatabase.IRasterDataset
        Dim pDS As ESRI.ArcGIS.Geodatabase.IDataset

        ' Interface cast: pRaster must also implement IRasterProps, or the error handler runs.
        pRprops = pRaster
        pRDs = cvs_r2rds(pRaster)
        pDS = pRDs
        ' Only the X part of the mean cell size is used, so for 30 by 25 unit cells the
        ' environment gets a cell size of 30.
        pRAEnv.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pRprops.MeanCellSize.X)
        pRAEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pRprops.Extent)
        pRAEnv.OutSpatialReference = pRprops.SpatialReference

        pRprops = Nothing
        pRDs = Nothing
        pDS = Nothing
        Exit Sub

hell:
        MsgBox("Failed in getting SpatialAnalyst Setting " & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Registers the Spatial Analyst extension with a new extension manager, looks it up again and
    ''' sets its state to enabled. Nothing is assigned to the function result, so it gives no
    ''' success flag. Use AL_checkoutSAL when the caller needs one.
    ''' </summary>
    Public Function AL_checkSAL()
        On Error GoTo hell

        Dim pExtMgr As ESRI.ArcGIS.esriSystem.IExtensionManager
        Dim pExtMgrAdmin As ESRI.ArcGIS.esriSystem.IExtensionManagerAdmin
        Dim pUid As ESRI.ArcGIS.esriSystem.UID
        Dim pExtension As ESRI.ArcGIS.esriSystem.IExtension, pExtConfig As ESRI.ArcGIS.esriSystem.IExtensionConfig

        pExtMgr = New ESRI.ArcGIS.esriSystem.ExtensionManager
        pExtMgrAdmin = pExtMgr
        pUid = New ESRI.ArcGIS.esriSystem.UID
        ' The extension is identified by this ProgID string; the same value is used by the
        ' check-out and check-in functions.
        pUid.Value = "esriSpatialAnalystUI.SAExtension.1"
        pExtMgrAdmin.AddExtension(pUid, Nothing)

        pExtension = pExtMgr.FindExtension(pUid)
        pExtConfig = pExtension
        ' If FindExtension returned Nothing, this assignment raises, and the handler shows the
        ' message instead.
        pExtConfig.State = esriExtensionState.esriESEnabled
        Exit Function

hell:
        MsgBox("Failed in License Checking" & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

    ''' <summary>
    ''' Same steps as AL_checkSAL, but reports the outcome. It returns True only when the state
    ''' reads back as enabled. Any error goes to the empty handler, so the result stays False and no
    ''' message is shown.
    ''' </summary>
    Public Function AL_checkoutSAL() As Boolean
        On Error GoTo hell

        Dim pExtMgr As ESRI.ArcGIS.esriSystem.IExtensionManagerAdmin
        Dim pUid As ESRI.ArcGIS.esriSystem.UID
        Dim ppExt As Object
        Dim pExtConfig As ESRI.ArcGIS.esriSystem.IExtensionConfig

        pExtMgr = New ESRI.ArcGIS.esriSystem.ExtensionManager
        pUid = New ESRI.ArcGIS.esriSystem.UID

        pUid.Value = "esriSpatialAnalystUI.SAExtension.1"

        pExtMgr.AddExtension(pUid, ppExt) 'This actually calls IExtension.Startup(...)

        pExtConfig = CType(pExtMgr, ESRI.ArcGIS.esriSystem.IExtensionManager).FindExtension(pUid)
        pExtConfig.State = esriExtensionState.esriESEnabled
        ' Reading the state back after setting it confirms the change took effect, rather than
        ' assuming the setter succeeded.
        If pExtConfig.State = esriExtensionState.esriESEnabled Then
            AL_checkoutSAL = True
        End If
        Exit Function

hell:
    End Function

    ''' <summary>
    ''' Sets the Spatial Analyst extension to disabled and returns True when the state reads back as
    ''' disabled. It does not call AddExtension first, so it depends on FindExtension locating the
    ''' extension. If the lookup yields Nothing, the state assignment raises and the function
    ''' returns False silently.
    ''' </summary>
    Public Function AL_checkinSAL() As Boolean

        On Error GoTo hell

        Dim pExtMgr As ESRI.ArcGIS.esriSystem.IExtensionManagerAdmin
        Dim pUid As ESRI.ArcGIS.esriSystem.UID
        Dim pExtConfig As ESRI.ArcGIS.esriSystem.IExtensionConfig

        pExtMgr = New ESRI.ArcGIS.esriSystem.ExtensionManager
        pUid = New ESRI.ArcGIS.esriSystem.UID

        pUid.Value = "esriSpatialAnalystUI.SAExtension.1"

        pExtConfig = CType(pExtMgr, ESRI.ArcGIS.esriSystem.IExtensionManager).FindExtension(pUid)
        pExtConfig.State = esriExtensionState.esriESDisabled
        If pExtConfig.State = esriExtensionState.esriESDisabled Then
            AL_checkinSAL = True
        End If
        Exit Function
hell:
    End Function

    ''' <summary>
    ''' Shows a multi-select catalog open dialog filtered to the requested layer kind and returns
    ''' the chosen catalog objects. It returns Nothing when the user cancels, when the type is not
    ''' one of the five handled kinds, or on any error.
    ''' </summary>
    Public Function Dialogs_BrowseToSelectionset(ByRef pMap As ESRI.ArcGIS.Carto.IMap, ByRef eSelectionType As mxeLyrType, ByRef sReturnPath As String) As ESRI.ArcGIS.Catalog.IEnumGxObject
        'Purpose: Browse to existing selectionset
        On Error GoTo hell
        Dim pGxDialog As ESRI.ArcGIS.CatalogUI.IGxDialog
        Dim pGxObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter

        Dim pEnumGXObject As ESRI.ArcGIS.Catalog.IEnumGxObject

        Dim sTitle As String

        ' The selection type picks both the catalog filter and the dialog title; any other value
        ' leaves without opening a dialog.
        Select Case eSelectionType
            Case mxeLyrType.mxeLyrTypePoint
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterPointFeatureClasses
                sTitle = "Open Point Layer"
            Case mxeLyrType.mxeLyrTypeLine
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterPolylineFeatureClasses
                sTitle = "Open Line Layer"
            Case mxeLyrType.mxeLyrTypePolygon
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterPolygonFeatureClasses
                sTitle = "Open Polygon Layer"
            Case mxeLyrType.mxeLyrTypeRaster
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterRasterDatasets
                sTitle = "Open Raster Layer"
            Case mxeLyrType.mxeLyrTypeShape
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterShapefiles
                sTitle = "Open Shape file"
            Case mxeLyrType.mxeLyrTypeAny
                GoTo custExit
            Case "TIN"
                GoTo custExit
            Case Else
                GoTo custExit
        End Select

        pGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
        With pGxDialog
            .AllowMultiSelect = True
            .Title = sTitle
            .ObjectFilter = pGxObjectFilter
            ' A parent handle of 0 opens the dialog without an owner window.
            If .DoModalOpen(0, pEnumGXObject) = True Then
                Dialogs_BrowseToSelectionset = pEnumGXObject
            End If
        End With
custExit:
        Exit Function
hell:
    End Function

    ''' <summary>
    ''' Opens the same filtered dialog, then turns each chosen dataset into a map layer and adds it
    ''' to pMap. It returns True if at least one chosen item was a dataset. When several items are
    ''' chosen, sReturnPath is overwritten for each one and ends up holding the path of the last.
    ''' </summary>
    Public Function Dialogs_BrowseToOpenLayer(ByRef pMap As ESRI.ArcGIS.Carto.IMap, ByRef eSelectionType As mxeLyrType, ByRef sReturnPath As String) As Boolean
        'Purpose: Browse to existing selectionset
        On Error GoTo hell
        Dim pGxDialog As ESRI.ArcGIS.CatalogUI.IGxDialog
        Dim pGxObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Dim pGxDataset As ESRI.ArcGIS.Catalog.IGxDataset
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer

        Dim pObj As ESRI.ArcGIS.Catalog.IGxObject

        Dim pEnumGXObject As ESRI.ArcGIS.Catalog.IEnumGxObject

        Dim sTitle As String

        Select Case eSelectionType
            Case mxeLyrType.mxeLyrTypePoint
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterPointFeatureClasses
                sTitle = "Open Point Layer"
            Case mxeLyrType.mxeLyrTypeLine
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterPolylineFeatureClasses
                sTitle = "Open Line Layer"
            Case mxeLyrType.mxeLyrTypePolygon
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterPolygonFeatureClasses
                sTitle = "Open Polygon Layer"
            Case mxeLyrType.mxeLyrTypeRaster
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterRasterDatasets
                sTitle = "Open Raster Layer"
            Case mxeLyrType.mxeLyrTypeShape
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterShapefiles
                sTitle = "Open Shape file"
            Case mxeLyrType.mxeLyrTypeAny
                GoTo custExit
            Case "TIN"
                GoTo custExit
            Case Else
                GoTo custExit
        End Select

        pGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
        With pGxDialog
            .AllowMultiSelect = True
            .Title = sTitle
            .ObjectFilter = pGxObjectFilter
            If .DoModalOpen(0, pEnumGXObject) = True Then
                ' Reset makes the enumeration start from the first selected object before Next is
                ' called.
                pEnumGXObject.Reset()
                pObj = pEnumGXObject.Next
                Do Until pObj Is Nothing
                    ' Selected catalog items that are not datasets are skipped and do not affect
                    ' the return value.
                    If TypeOf pObj Is ESRI.ArcGIS.Catalog.GxDataset Then
                        pGxDataset = pObj
                        Select Case eSelectionType
                            Case mxeLyrType.mxeLyrTypePoint, mxeLyrType.mxeLyrTypeLine, mxeLyrType.mxeLyrTypePolygon, mxeLyrType.mxeLyrTypeShape
                                ' Point, line, polygon and shapefile selections all become feature
                                ' layers; only the raster kind needs a RasterLayer built with
                                ' CreateFromDataset.
                                pFeatureLayer = New FeatureLayer
                                pFeatureLayer.FeatureClass = pGxDataset.Dataset
                                pFeatureLayer.Name = pGxDataset.Dataset.Name
                                ' The returned path joins the workspace folder with the dataset
                                ' name, giving the dataset's location on disk or inside its
                                ' workspace.
                                sReturnPath = EnsureBackslash(pGxDataset.Dataset.Workspace.PathName) & pGxDataset.DatasetName.Name
                                pMap.AddLayer(pFeatureLayer)
                            Case mxeLyrType.mxeLyrTypeRaster
                                pRasterLayer = New RasterLayer
                                pRasterLayer.CreateFromDataset(pGxDataset.Dataset)
                                pRasterLayer.Name = pGxDataset.Dataset.Name
                                sReturnPath = EnsureBackslash(pGxDataset.Dataset.Workspace.PathName) & pGxDataset.DatasetName.Name
                                pMap.AddLayer(pRasterLayer)
                        End Select
                        Dialogs_BrowseToOpenLayer = True
                    End If
                    pObj = pEnumGXObject.Next
                Loop
            End If
        End With
custExit:
        Exit Function
hell:
    End Function

    ''' <summary>
    ''' Asks for a shapefile save location and returns the folder and typed name joined together.
    ''' The format string is upper-cased first, so "shp", "Shape" and "SHAPEFILE" all match.
    ''' Geodatabase and unknown formats return an empty result without showing a dialog.
    ''' </summary>
    Public Function Dialogs_BrowseToSaveFeatureLayer(ByRef sShapeFileGDB As String) As String
        On Error GoTo hell

        Dim pGxDialog As ESRI.ArcGIS.CatalogUI.IGxDialog
        Dim pGxObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Dim sTitle As String

        Select Case UCase(sShapeFileGDB)
            Case "SHAPEFILE", ("SHAPE"), ("SHP")
                pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterShapefiles
                sTitle = "Save Shapefile"
            Case "GDB", ("PGDB")
                GoTo custExit
            Case Else
                GoTo custExit
        End Select

        pGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
        With pGxDialog
            .AllowMultiSelect = False
            .Title = sTitle
            .ObjectFilter = pGxObjectFilter
            If .DoModalSave(0) Then
                ' The format is tested again here, so only the shapefile names build a result; any
                ' other value falls through and returns nothing.
                Select Case UCase(sShapeFileGDB)
                    Case ("SHAPE"), ("SHP"), "SHAPEFILE"
                        Dialogs_BrowseToSaveFeatureLayer = EnsureBackslash(.FinalLocation.FullName) & .Name
                        GoTo custExit
                End Select
            End If
        End With
custExit:
        Exit Function
' Resume Next continues with the statement after the failing one, so an error does not stop the
' function. The result may then be empty or partly built.
hell:
        Resume Next
    End Function


    ''' <summary>
    ''' Scans from the end of sPath back to the last backslash and returns everything before it. For
    ''' "C:\data\dem.tif" the scan stops at position 8 and the function returns "C:\data". With no
    ''' backslash, or only one at position 1, it returns nothing.
    ''' </summary>
    Public Function Dialogs_ParseForFileDir(ByRef sPath As String) As String
        On Error GoTo hell

        Dim S As String
        i = Len(sPath)
        Do While i >= 1
            S = Mid$(sPath, i, 1)
            If S = "\" Then Exit Do
            i -= 1
        Loop
        If i > 1 Then
            Return Mid$(sPath, 1, i - 1)
        End If
hell:
    End Function

    ''' <summary>
    ''' Returns the part of the path after the last backslash, optionally without a three-letter
    ''' extension. A path ending in a backslash gives an empty name. If no backslash is found, i
    ''' stops at 0 and the whole string is returned.
    ''' </summary>
    Public Function Dialogs_ParseForFileName(ByVal sFilePath As String, Optional ByRef bNoExtension As Boolean = False) As String
        On Error GoTo hell

        Dim S As String
        Dim iSubS As Short

        sFilePath = RemoveQuotes(sFilePath)
        i = Len(sFilePath)
        Do While i >= 1
            S = Mid$(sFilePath, i, 1)
            If S = "\" Then Exit Do
            i -= 1
        Loop

        iSubS = i + 1
        ' When the last backslash is the final character, i equals the length, so there is no name
        ' after it.
        If iSubS - 1 = Len(sFilePath) Then
            S = ""
        Else
            S = Mid$(sFilePath, iSubS)
        End If
        'return name.ext
        If bNoExtension Then
            ' Only a dot in the fourth position from the end counts as an extension. For "dem.tif"
            ' the function returns "dem". For "dem.tiff" the character checked is "t", so the name
            ' comes back unchanged. For ".tif" it returns an empty string.
            If S.Length > 3 Then
                If Mid(S, S.Length - 3, 1) = "." Then
                    If S.Length > 4 Then
                        Return Mid(S, 1, S.Length - 4)
                    Else
                        Return ""
                    End If
                End If
            End If
            Return S

        Else 'include extension
            Return S
        End If
hell:
    End Function

    ''' <summary>
    ''' Shows a save dialog filtered to layer files and returns the chosen folder joined with the
    ''' typed name. Unlike Dialogs_SaveLayerDialog, it does not append ".lyr" or write a file. It
    ''' returns an empty result when the user cancels.
    ''' </summary>
    Public Function Dialogs_BrowseToSaveLayerFile() As String
        On Error GoTo hell
        Dim pGxDialog As ESRI.ArcGIS.CatalogUI.IGxDialog
        Dim pGxObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Dim sTitle As String

        pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterLayers
        sTitle = "Save Layer"

        pGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
        With pGxDialog
            .AllowMultiSelect = False
            .Title = sTitle
            .ObjectFilter = pGxObjectFilter
            If .DoModalSave(0) Then
                Dialogs_BrowseToSaveLayerFile = EnsureBackslash(.FinalLocation.FullName) & .Name
                GoTo custExit
            End If
        End With
custExit:
        Exit Function
hell:
        Resume Next
    End Function

    ''' <summary>
    ''' Shows a save dialog filtered to raster datasets and returns the chosen folder joined with
    ''' the typed name, or an empty result when the user cancels.
    ''' </summary>
    Public Function Dialogs_BrowseToSaveRaster() As String
        On Error GoTo hell
        Dim pGxDialog As ESRI.ArcGIS.CatalogUI.IGxDialog
        Dim pGxObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Dim sTitle As String

        pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterRasterDatasets
        sTitle = "Save Raster"

        pGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
        With pGxDialog
            .AllowMultiSelect = False
            .Title = sTitle
            .ObjectFilter = pGxObjectFilter
            If .DoModalSave(0) Then
                Dialogs_BrowseToSaveRaster = EnsureBackslash(.FinalLocation.FullName) & .Name
                GoTo custExit
            End If
        End With
custExit:
        Exit Function
hell:
        Resume Next
    End Function

    ''' <summary>
    ''' Shows a save dialog filtered to personal geodatabases. The chosen folder and name are
    ''' written into sPath and also returned, so the caller receives the path either way. sPath is
    ''' left unchanged when the user cancels.
    ''' </summary>
    Public Function Dialogs_BrowseToCreateGDB(ByRef sPath As String) As String
        On Error GoTo hell
        Dim pGxDialog As ESRI.ArcGIS.CatalogUI.IGxDialog
        Dim pGxObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Dim sTitle As String

        pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterPersonalGeodatabases
        sTitle = "Save Geodatabase"

        pGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
        With pGxDialog
            .AllowMultiSelect = False
            .Title = sTitle
            .ObjectFilter = pGxObjectFilter
            If .DoModalSave(0) Then
                sPath = EnsureBackslash(.FinalLocation.FullName) & .Name
                Dialogs_BrowseToCreateGDB = EnsureBackslash(.FinalLocation.FullName) & .Name
                GoTo custExit
            End If
        End With
custExit:
        Exit Function
hell:
        Resume Next
    End Function

    ''' <summary>
    ''' Asks for a layer file location, creates a catalog layer object at that path, saves it to
    ''' disk and returns it. The full file path goes into sLayerPath. On cancel or error, the
    ''' function returns Nothing and sLayerPath keeps its previous value.
    ''' </summary>
    Public Function Dialogs_SaveLayerDialog(Optional ByRef lParentWindow As Integer = 0, Optional ByRef sLayerPath As String = "") As ESRI.ArcGIS.Catalog.IGxLayer
        On Error GoTo hell

        Dim pGxDialog As ESRI.ArcGIS.CatalogUI.IGxDialog
        Dim pGxObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Dim pGxFile As ESRI.ArcGIS.Catalog.IGxFile
        Dim pGxFolder As ESRI.ArcGIS.Catalog.IGxObject
        Dim pGxLayer As ESRI.ArcGIS.Catalog.IGxLayer

        Dim sFile As String
        Dim sFolder As String

        pGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
        pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterLayers
        pGxDialog.ObjectFilter = pGxObjectFilter

        If pGxDialog.DoModalSave(lParentWindow) Then
            ' The ".lyr" extension is always appended to the name as typed in the dialog.
            sFile = pGxDialog.Name & ".lyr"
            sFolder = pGxDialog.FinalLocation.FullName
            ' Makes sure folder and file join correctly: "C:\maps" and "roads.lyr" become
            ' "C:\maps\roads.lyr".
            If Right(sFolder, 1) <> "\" Then
                sFolder = sFolder & "\"
            End If
            pGxLayer = New ESRI.ArcGIS.Catalog.GxLayer
            pGxFile = pGxLayer
            pGxFile.Path = sFolder & sFile
            ' Save writes the layer file at the path set on the line above; the path must be
            ' assigned first.
            pGxFile.Save()
            sLayerPath = sFolder & sFile

            Dialogs_SaveLayerDialog = pGxLayer
        End If

        Exit Function

hell:
    End Function
    ''' <summary>
    ''' Adds a trailing backslash when missing, so "C:\data" becomes "C:\data\" and "C:\data\" is
    ''' unchanged. Because sPath is ByRef, the caller's variable is changed as well as returned.
    ''' </summary>
    Private Function Dialogs_EnsureBackslash(ByRef sPath As String) As String
        'purpose: ensure the folder path has backslash at the end
        On Error Resume Next
        If Right(sPath, 1) <> "\" Then
            sPath = sPath & "\"
        End If
        Return sPath
    End Function


    ''' <summary>
    ''' Identifies the raster layer at one location and returns the first identify result's Name,
    ''' which holds the cell value as text. It returns -1 when Identify gives no result. The result
    ''' is untyped, so a caller may receive either the number -1 or a string.
    ''' </summary>
    Public Function ExtractRasterValueFromOnePoint(ByRef pRLayer As ESRI.ArcGIS.Carto.IRasterLayer, ByRef pPnt As ESRI.ArcGIS.Geometry.IPoint)
        On Error GoTo hell1
        Dim pIdentify As ESRI.ArcGIS.Carto.IIdentify
        Dim pArray As ESRI.ArcGIS.esriSystem.IArray
        Dim pNewPnt As ESRI.ArcGIS.Geometry.IPoint
        Dim pIdentifyObj As ESRI.ArcGIS.Carto.IRasterIdentifyObj
        pIdentify = pRLayer
        ' Only X and Y are copied into a fresh point, so other settings of pPnt, such as its
        ' spatial reference, are not passed to Identify.
        pNewPnt = New ESRI.ArcGIS.Geometry.Point
        pNewPnt.X = pPnt.X
        pNewPnt.Y = pPnt.Y
        pArray = pIdentify.Identify(pNewPnt)

        If pArray Is Nothing Then
            ExtractRasterValueFromOnePoint = -1
            Exit Function
        Else
            ' Only the first identify result is read; any further elements in the array are
            ' ignored.
            pIdentifyObj = pArray.Element(0)
            ExtractRasterValueFromOnePoint = pIdentifyObj.Name
            pIdentifyObj = Nothing
        End If
        pIdentify = Nothing
        pArray = Nothing
        Exit Function
hell1:
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "ExtractRasterValueFromOnePoint", Nothing)
    End Function


    ''' <summary>
    ''' Returns the raw identify array for the layer at pPoint, without any processing. The layer
    ''' must implement IIdentify. Callers should expect Nothing when nothing is found, as
    ''' ExtractRasterValueFromOnePoint does. On error, a message box is shown and Nothing is
    ''' returned.
    ''' </summary>
    Public Function ExtractObjFromOnePoint(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer, ByRef pPoint As ESRI.ArcGIS.Geometry.IPoint) As ESRI.ArcGIS.esriSystem.IArray
        On Error GoTo hell
        Dim pNewPoint As ESRI.ArcGIS.Geometry.IPoint
        Dim pIdentify As ESRI.ArcGIS.Carto.IIdentify
        Dim pArray As ESRI.ArcGIS.esriSystem.IArray
        Dim pRasterIdentify As ESRI.ArcGIS.Carto.IRasterIdentifyObj
        pIdentify = pLayer
        pArray = pIdentify.Identify(pPoint)
        ExtractObjFromOnePoint = pArray

        pIdentify = Nothing
        pArray = Nothing
        Exit Function
hell:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
        Exit Function
    End Function


    ''' <summary>
    ''' Samples pInRaster under each point feature of pInfl and stores the cell value into the
    ''' existing field sOutExistFieldName. By default only selected features are processed; pass
    ''' bSelected as False to process all of them. It exits silently when the field is not found.
    ''' </summary>
    Public Sub ExtractValueTOPointFeatureClass(ByRef pInRaster As ESRI.ArcGIS.Geodatabase.IRaster, ByRef pInfl As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef sOutExistFieldName As String, Optional ByRef bSelected As Boolean = True)
        On Error GoTo hell
        Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pIdentify As ESRI.ArcGIS.Carto.IIdentify
        Dim pArray As ESRI.ArcGIS.esriSystem.IArray
        Dim pNewPnt As ESRI.ArcGIS.Geometry.IPoint
        Dim pIdentifyObj As ESRI.ArcGIS.Carto.IRasterIdentifyObj
        Dim pSrcPnt As ESRI.ArcGIS.Geometry.IPoint
        Dim pNewfeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pInfc As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeatCount As Integer
        Dim pRaster_prop As ESRI.ArcGIS.DataSourcesRaster.IRasterProps
        Dim pRLayer As ESRI.ArcGIS.Carto.IRasterLayer
        Dim pSS As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim iFld As Short

        Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter

        pRaster_prop = pInRaster
        pInfc = pInfl.FeatureClass
        iFld = pInfc.FindField(sOutExistFieldName)
        If iFld < 0 Then
            Exit Sub
        End If

        ' The raster is wrapped in a temporary raster layer only because IIdentify is offered by
        ' layers, not by rasters.
        pRLayer = New ESRI.ArcGIS.Carto.RasterLayer
        pRLayer.CreateFromRaster(pInRaster)
        pIdentify = pRLayer
        ' One point object is reused for every feature, with its X and Y overwritten on each pass.
        pNewPnt = New ESRI.ArcGIS.Geometry.Point
        pFeatCount = pInfc.FeatureCount(pQueryFilter)

        If bSelected Then
            pFeatSel = pInfl
            pSS = pFeatSel.SelectionSet
            ' Searching the selection set with no filter gives a cursor over exactly the selected
            ' features. With an empty selection, the loop body never runs.
            pSS.Search(Nothing, False, pFeatCursor)

        Else
            pFeatSel = pInfl
            pFeatCursor = pInfl.Search(Nothing, False)

        End If
        pNewfeat = pFeatCursor.NextFeature
        Do Until pNewfeat Is Nothing
            ' Each shape is cast to a point, so the layer must hold point geometry; any other
            ' shape raises and jumps to the handler. Features already stored keep their new
            ' values.
            pSrcPnt = pNewfeat.Shape
            pNewPnt.X = pSrcPnt.X
            pNewPnt.Y = pSrcPnt.Y
            pArray = pIdentify.Identify(pNewPnt)
            If Not pArray Is Nothing Then
                pIdentifyObj = pArray.Element(0)

                ' For character pixel types, the identify text is written as is, without numeric
                ' conversion.
                If (pRaster_prop.PixelType = rstPixelType.PT_CHAR) Or (pRaster_prop.PixelType = rstPixelType.PT_UCHAR) Then
                    pNewfeat.Value(iFld) = pIdentifyObj.Name
                ElseIf ((pRaster_prop.PixelType = rstPixelType.PT_FLOAT) Or (pRaster_prop.PixelType = rstPixelType.PT_DOUBLE)) Or pRaster_prop.PixelType Then
                    ' A "NoData" cell leaves the feature's existing field value untouched.
                    If pIdentifyObj.Name <> "NoData" Then
                        pNewfeat.Value(iFld) = CDbl(pIdentifyObj.Name)
                    End If
                Else
                    If pIdentifyObj.Name <> "NoData" Then
                        pNewfeat.Value(iFld) = CInt(pIdentifyObj.Name)
                    End If
                End If
                ' Each feature is written back on its own as soon as it is processed.
                pNewfeat.Store()
            End If
            pNewfeat = pFeatCursor.NextFeature
        Loop

        pFeatCursor = Nothing
        ' Clearing the cursor and forcing a collection releases the underlying COM cursor now
        ' instead of at some later collection.
        System.GC.Collect()
        Exit Sub

hell:

        ' The error is only reported. Edits stored before the failure remain, and the cursor is
        ' still released.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
        pFeatCursor = Nothing
        System.GC.Collect()
    End Sub

End Module
