' Gathers Spatial Analyst extension handling, ArcCatalog GxDialog browsing helpers and point-based
' raster identification. The license routines each create their own ExtensionManager and look up
' the Spatial Analyst extension by ProgID: check-out enables it and check-in disables it again.
' The dialog functions pick a GxObjectFilter and title from the requested data type and show a
' modal GxDialog. They hand back a path, a Boolean or the chosen objects, and leave the type's
' default (False, Nothing or an empty string) on cancel or for unsupported types. The extraction
' routines cast a layer to IIdentify and read the first identified object's Name as the cell
' value; one of them writes those values into a point feature class field.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Math
Imports System.IO
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports AxAcroPDFLib

Partial Module mUtil
#Region "ArcLicense Library Control Through VBA"

    ''' <summary>CHECK OUT SPATIAL ANALYST LICENSE AND CHECK OUT THE EXTENSION</summary>
    Function ArcLicense_CheckSpatialAnalystLicense()
        ' Registers the Spatial Analyst extension with a new ExtensionManager and sets it enabled
        ' without first reading its state. No return value is assigned on any path, and any COM
        ' error lands in the message box at the end.
        On Error GoTo ErrHand
        Dim objFact As ESRI.ArcGIS.esriSystem.IObjectFactory
        Dim pEnumUID As ESRI.ArcGIS.esriSystem.IEnumUID
        Dim uidExt, uidEnumExt, uidEnumObj As ESRI.ArcGIS.esriSystem.UID
        Dim strCLSID As String, pValue
        Dim pEnv As ESRI.ArcGIS.esriSystem.IVariant
        Dim pEnumExt As ESRI.ArcGIS.esriSystem.IEnumExtension
        Dim pExtension As ESRI.ArcGIS.esriSystem.IExtension
        Dim pExtConfig As ESRI.ArcGIS.esriSystem.IExtensionConfig
        Dim objExtensionManager As ESRI.ArcGIS.esriSystem.IExtensionManager
        Dim objExtensionManagerAdmin As ESRI.ArcGIS.esriSystem.IExtensionManagerAdmin
        Dim Name As String

        ' The same manager object is used through two interfaces: IExtensionManagerAdmin to add
        ' the extension and IExtensionManager to find it.
        objExtensionManager = New ExtensionManager

        objExtensionManagerAdmin = objExtensionManager
        uidExt = New ESRI.ArcGIS.esriSystem.UID
        ' Unlike the check-out and check-in functions, this ProgID has no ".1" suffix.
        uidExt.Value = "esriSpatialAnalystUI.SAExtension"
        objExtensionManagerAdmin.AddExtension(uidExt, pValue)
        pExtension = objExtensionManager.FindExtension(uidExt)
        pExtConfig = pExtension
        pExtConfig.State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled

        Exit Function

ErrHand:
        ' Style 48 is the exclamation icon.
        VB.MsgBox("Failed in License Checking" & Err.Description, 48, "ArcSWAT")

    End Function

    ''' <summary>
    ''' Returns True only when the extension is found in a state other than unavailable and has been
    ''' set to enabled. It returns False after an error message when no license is available, and
    ''' silently on any raised error, since the handler below is empty.
    ''' </summary>
    Function ArcLicense_CheckOutSpatialAnalystLicense() As Boolean
        On Error GoTo ErrHand
        Dim pObjFact As ESRI.ArcGIS.esriSystem.IObjectFactory
        Dim objExtensionManager As ESRI.ArcGIS.esriSystem.IExtensionManager
        Dim objExtensionManagerAdmin As ESRI.ArcGIS.esriSystem.IExtensionManagerAdmin
        Dim objEnumUID As ESRI.ArcGIS.esriSystem.IEnumUID
        Dim objUID As ESRI.ArcGIS.esriSystem.UID
        Dim strclsid As String
        Dim pValue
        Dim pExt As ESRI.ArcGIS.esriSystem.IExtensionConfig

        objExtensionManagerAdmin = New ExtensionManager

        objUID = New ESRI.ArcGIS.esriSystem.UID
        objUID.Value = "esriSpatialAnalystUI.SAExtension.1"
        ' The extension is added to this new manager first, so that FindExtension on the next
        ' lines has it to look up.
        objExtensionManagerAdmin.AddExtension(objUID, pValue)
        objExtensionManager = objExtensionManagerAdmin
        pExt = objExtensionManager.FindExtension(objUID)
        ' esriESUnavailable means no license can be had; the function exits with its default
        ' False.
        If pExt.State = esriExtensionState.esriESUnavailable Then
            MsgBox("No Spatial Analyst License Available!", MsgBoxStyle.Critical, "ERROR!")
            Exit Function
        Else
            pExt.State = esriExtensionState.esriESEnabled
            ArcLicense_CheckOutSpatialAnalystLicense = True
        End If
        Exit Function
' Empty handler: any error returns False without a message.
ErrHand:

    End Function

    ''' <summary>
    ''' Returns a newly created RasterAnalysis environment on each call, so every caller gets its
    ''' own settings object.
    ''' </summary>
    Function GetSpatialAnalystSettings(ByRef pApp As IApplication) As IRasterAnalysisEnvironment
        On Error GoTo ErrHand
        Dim pEnv As IRasterAnalysisEnvironment
        Dim pPopupDoc As IPopupDocument
        Dim pMap As IMap
        Dim pActiveView As IActiveView
        pEnv = New RasterAnalysis

        GetSpatialAnalystSettings = pEnv

        Exit Function
ErrHand:
        VB.MsgBox("Failed in getting Spatial settings. " & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

    ''' <summary>
    ''' Copies several settings from pEnvSource into pEnvDestination: output workspace, spatial
    ''' reference, output name prefixes, mask, cell size, extent and verify type. A Nothing source
    ''' leaves the destination untouched.
    ''' </summary>
    Sub ArcLicense_SetSpatialAnalysisSettings(ByRef pEnvDestination As IRasterAnalysisEnvironment, ByRef pEnvSource As IRasterAnalysisEnvironment)
        On Error GoTo ErrHand
        Dim pEnv As IRasterAnalysisEnvironment
        Dim pCellSize, vCellSize As Double
        Dim pWorkspace As IWorkspace
        Dim pWrkspceFactory As IWorkspaceFactory
        Dim pEnvelope, vEnvelope As IEnvelope
        ' pEnv is the source under another name; cell size and extent are read through it.
        pEnv = pEnvSource
        If Not pEnvSource Is Nothing Then
            'save the original settings of output workspace, spatial reference, dimension, cell size and mask.
            pEnvDestination.OutWorkspace = pEnvSource.OutWorkspace
            ' Spatial reference and mask are copied only when the source has one, so an empty
            ' source value never clears the destination's.
            If Not pEnvSource.OutSpatialReference Is Nothing Then
                pEnvDestination.OutSpatialReference = pEnvSource.OutSpatialReference
            End If
            pEnvDestination.DefaultOutputRasterPrefix = pEnvSource.DefaultOutputRasterPrefix
            pEnvDestination.DefaultOutputVectorPrefix = pEnvSource.DefaultOutputVectorPrefix
            If Not pEnvSource.Mask Is Nothing Then
                pEnvDestination.Mask = pEnvSource.Mask
            End If
            ' GetCellSize with esriRasterEnvValue fills pCellSize, and zero is treated as no
            ' explicit cell size. For example, a source cell size of 30 gives the destination 30,
            ' while 0 leaves the destination's own cell size as it was.
            pEnv.GetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pCellSize)
            If pCellSize <> 0 Then
                'SET CELL SIZE
                pEnvDestination.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pCellSize)
            End If

            ' Likewise the extent is copied only when the source returns an envelope.
            pEnv.GetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pEnvelope)
            If Not pEnvelope Is Nothing Then
                'SET EXTENT
                pEnvDestination.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pEnvelope)
            End If

            pEnvDestination.VerifyType = pEnvSource.VerifyType
        End If

        Exit Sub
ErrHand:
        VB.MsgBox("Failed in SetSpatialAnalysisSettings: " & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Disables the Spatial Analyst extension and returns True when its state reads back as
    ''' disabled. On any error it returns False, since the handler is empty.
    ''' </summary>
    Function ArcLicense_CheckInSpatialAnalystLicense() As Boolean
        On Error GoTo ErrHand
        Dim objExtensionManagerAdmin As ESRI.ArcGIS.esriSystem.IExtensionManagerAdmin
        Dim objUID As ESRI.ArcGIS.esriSystem.UID
        Dim pExt As ESRI.ArcGIS.esriSystem.IExtensionConfig
        Dim pExtmgr As ESRI.ArcGIS.esriSystem.IExtensionManager

        objExtensionManagerAdmin = New ExtensionManager
        objUID = New ESRI.ArcGIS.esriSystem.UID

        objUID.Value = "esriSpatialAnalystUI.SAExtension.1"
        pExtmgr = objExtensionManagerAdmin
        pExt = pExtmgr.FindExtension(objUID)
        pExt.State = esriExtensionState.esriESDisabled
        ' Reading the state back confirms the change took effect before True is returned.
        If pExt.State = esriExtensionState.esriESDisabled Then
            ArcLicense_CheckInSpatialAnalystLicense = True
        End If
        Exit Function
ErrHand:

    End Function

#End Region 'ArcLicense Library Control Through VBA

#Region "Dialogs_ Library: Dialog Control"

    ''' <summary>
    ''' Shows a multi-select open dialog filtered to the requested data type and returns the chosen
    ''' GxObjects. It returns Nothing on cancel, on error, for eALL, and for any type not matched
    ''' below.
    ''' </summary>
    Function Dialogs_BrowseToSelectionset(ByRef pMap As IMap, ByRef eSelectionType As mshDATATYPE_OPENLAYER,
                                          ByRef sReturnPath As String) As IEnumGxObject
        On Error GoTo ErrHand
        'Clear off Parameters and Variables
        Dim pGxDialog As IGxDialog
        Dim pGxObjectFilter As IGxObjectFilter
        Dim pEnumGxObject As IEnumGxObject
        Dim sThisTitle As String
        '(I.)
        '(A.) Filter for the select dialog based on what user is trying to select.
        Select Case eSelectionType
            ' Each supported type pairs a GxFilter class with a dialog title; the same mapping is
            ' repeated in Dialogs_BrowseToOpenLayer.
            Case mshDATATYPE_OPENLAYER.ePOINT_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterPointFeatureClassesClass
                sThisTitle = "Open Point Layer"
            Case mshDATATYPE_OPENLAYER.eLINE_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterPolylineFeatureClassesClass
                sThisTitle = "Open Line Layer"
            Case mshDATATYPE_OPENLAYER.ePOLY_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterPolygonFeatureClassesClass
                sThisTitle = "Open Polygon Layer"
            Case mshDATATYPE_OPENLAYER.eRASTER_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterRasterDatasetsClass
                sThisTitle = "Open Raster Layer"
            Case mshDATATYPE_OPENLAYER.eSHAPE_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterShapefilesClass
                sThisTitle = "Open Shape file"
            Case mshDATATYPE_OPENLAYER.eALL_mshDATATYPE_OPENLAYER
                Exit Function
            Case "TIN"
                Exit Function
            Case Else
                Exit Function
        End Select


        pGxDialog = New GxDialogClass
        With pGxDialog
            .AllowMultiSelect = True
            .Title = sThisTitle
            .ObjectFilter = pGxObjectFilter
            ' DoModalOpen with parent handle 0 fills pEnumGxObject, and the enumeration is
            ' returned only when the user confirms.
            If .DoModalOpen(0, pEnumGxObject) = True Then
                Dialogs_BrowseToSelectionset = pEnumGxObject
            End If
        End With

        Exit Function
        '(B.) Errors
ErrHand:
    End Function

    ''' <summary>This function returns the path of the layer to open or save</summary>
    ''' <param name="pMap">IActive View as IMap containing Map or Layer focus</param>
    ''' <returns>True when a layer was opened and added to the map</returns>
    Function Dialogs_BrowseToOpenLayer(ByRef pMap As IMap, ByRef eSelectionType As mshDATATYPE_OPENLAYER,
                                       ByRef bMultiSelect As Boolean, ByRef sReturnPath As String) As Boolean
        '(I.)
        '(A.) Clear off Parameters and Variables
        On Error GoTo ErrHand

        Dim pActiveView As IActiveView
        Dim pGxDataset As IGxDataset
        Dim pFeatureLayer As IFeatureLayer
        Dim pGxObjectFilter As IGxObjectFilter
        Dim pGxObjectContainer As IGxObjectContainer
        Dim pGxObjectView As IGxView
        Dim pGxObject As IGxObject
        Dim pGxDialog As IGxDialog
        Dim pRasterLayer As IRasterLayer
        Dim pEnumGxObject As IEnumGxObject
        Dim sThisTitle As String

        '(B.) Filter for the select dialog based on what user is trying to select.
        Select Case eSelectionType
            Case mshDATATYPE_OPENLAYER.ePOINT_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterPointFeatureClassesClass
                sThisTitle = "Open Point Layer"
            Case mshDATATYPE_OPENLAYER.eLINE_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterPolylineFeatureClassesClass
                sThisTitle = "Open Line Layer"
            Case mshDATATYPE_OPENLAYER.ePOLY_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterPolygonFeatureClassesClass
                sThisTitle = "Open Polygon Layer"
            Case mshDATATYPE_OPENLAYER.eRASTER_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterRasterDatasetsClass
                sThisTitle = "Open Raster Layer"
            Case mshDATATYPE_OPENLAYER.eSHAPE_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterShapefilesClass
                sThisTitle = "Open Shape file"
            Case mshDATATYPE_OPENLAYER.eALL_mshDATATYPE_OPENLAYER
                Exit Function
            Case "TIN"
                Exit Function
            Case Else
                Exit Function
        End Select


        pGxDialog = New GxDialogClass
        With pGxDialog
            ' Multi-select follows bMultiSelect, so several datasets can be added to the map in
            ' one pass.
            .AllowMultiSelect = bMultiSelect
            .Title = sThisTitle
            .ObjectFilter = pGxObjectFilter
            If .DoModalOpen(0, pEnumGxObject) = True Then
                ' Reset puts the enumeration at its start before Next is read in the loop.
                pEnumGxObject.Reset()
                pGxObject = pEnumGxObject.Next
                While Not pGxObject Is Nothing
                    ' Only GxDataset items are handled; any other selected object is skipped and
                    ' does not set the return value.
                    If TypeOf pGxObject Is GxDataset Then
                        pGxDataset = pGxObject
                        Select Case eSelectionType
                            Case mshDATATYPE_OPENLAYER.ePOINT_mshDATATYPE_OPENLAYER, mshDATATYPE_OPENLAYER.eLINE_mshDATATYPE_OPENLAYER, mshDATATYPE_OPENLAYER.ePOLY_mshDATATYPE_OPENLAYER, mshDATATYPE_OPENLAYER.eSHAPE_mshDATATYPE_OPENLAYER
                                ' Point, line, polygon and shapefile choices all become feature
                                ' layers whose feature class is the chosen dataset, named after
                                ' it.
                                pFeatureLayer = New FeatureLayerClass
                                pFeatureLayer.FeatureClass = pGxDataset.Dataset
                                pFeatureLayer.Name = pGxDataset.Dataset.Name
                                ' sReturnPath is the workspace path, passed through
                                ' EnsureBackslash, followed by the dataset name. With several
                                ' selections it ends up holding the last one's path: picking
                                ' rivers, then wells, in C:\Data leaves C:\Data\wells.
                                sReturnPath = EnsureBackslash(pGxDataset.Dataset.Workspace.PathName) & pGxDataset.DatasetName.Name

                                pMap.AddLayer(pFeatureLayer)
                            Case mshDATATYPE_OPENLAYER.eRASTER_mshDATATYPE_OPENLAYER
                                ' Rasters become a raster layer built directly from the dataset.
                                pRasterLayer = New RasterLayerClass
                                pRasterLayer.CreateFromDataset(pGxDataset.Dataset)
                                pRasterLayer.Name = pGxDataset.Dataset.Name
                                sReturnPath = EnsureBackslash(pGxDataset.Dataset.Workspace.PathName) & pGxDataset.DatasetName.Name

                                pMap.AddLayer(pRasterLayer)
                        End Select
                        ' True once any dataset has been added. If a later item raises an error,
                        ' the handler exits, keeping True and the layers already added.
                        Dialogs_BrowseToOpenLayer = True
                    End If
                    pGxObject = pEnumGxObject.Next
                End While
            End If
        End With

        Exit Function
ErrHand:
        Exit Function

    End Function

    ''' <summary>
    ''' Shows a save dialog for shapefiles and returns the folder joined to the typed name. Only
    ''' SHAPEFILE, SHAPE or SHP are accepted, in any case because of UCase. GDB, PGDB or any other
    ''' word returns an empty result without showing a dialog.
    ''' </summary>
    Function Dialogs_BrowseToSaveFeatureLayer(ByRef sShapeFileGDB As String) As String
        On Error GoTo Handler
        'Clear off Parameters and Variables
        Dim pGxDialog As IGxDialog
        Dim pGxObjectFilter As IGxObjectFilter
        Dim sThisTitle As String

        '(I.)
        '(A.) For Shape File

        Select Case UCase(sShapeFileGDB)
            Case "SHAPEFILE", "SHAPE", "SHP"
                pGxObjectFilter = New GxFilterShapefilesClass
                sThisTitle = "Save Shapefile"
            Case "GDB", "PGDB"
                Exit Function
            Case Else
                Exit Function
        End Select


        pGxDialog = New GxDialogClass
        With pGxDialog
            .AllowMultiSelect = False
            .Title = sThisTitle
            .ObjectFilter = pGxObjectFilter
            ' DoModalSave returns True only when the user confirms a name; .Name is used as typed,
            ' with no extension added.
            If .DoModalSave(0) Then
                Select Case UCase(sShapeFileGDB)
                    Case "SHAPE", "SHP", "SHAPEFILE"
                        Dialogs_BrowseToSaveFeatureLayer = EnsureBackslash(.FinalLocation.FullName) & .Name
                End Select
            End If
        End With
        Exit Function
Handler:
        ' Resume Next continues at the statement after the one that failed, so an error can leave
        ' the return value unset instead of stopping the routine.
        Resume Next
    End Function

    ''' <summary>
    ''' This function Brouse to save the layer file
    ''' </summary>
    ''' <returns>Path string of the layer file to be saved</returns>
    Function Dialogs_BrowseToSaveLayerFile() As String
        '(I.)
        '(A.)
        On Error GoTo ERR_Handler
        'Clear off Parameters and Variables
        Dim pGxDialog As IGxDialog
        Dim pGxObjectFilter As IGxObjectFilter
        Dim sThisTitle As String

        ' GxFilterLayers limits the dialog to layer files. The typed name is joined to the folder
        ' without adding an extension, unlike Dialogs_SaveLayerDialog, which appends .lyr.
        pGxObjectFilter = New GxFilterLayers
        sThisTitle = "Save Layer"
        pGxDialog = New GxDialogClass
        With pGxDialog
            .AllowMultiSelect = False
            .Title = sThisTitle
            .ObjectFilter = pGxObjectFilter
            If .DoModalSave(0) Then
                Dialogs_BrowseToSaveLayerFile = EnsureBackslash(.FinalLocation.FullName) & .Name
            End If
        End With
        Exit Function

ERR_Handler:
        ' As in the other save helpers, an error resumes at the next statement.
        Resume Next
    End Function

    ''' <summary>
    ''' Same save pattern with the raster dataset filter; it returns Nothing when cancelled.
    ''' </summary>
    Function Dialogs_BrowseToSaveRaster_mshDATATYPE_OPENLAYER() As String

        '(A.)
        On Error GoTo ERR_Handler
        Dim pGxDialog As IGxDialog
        Dim pGxObjectFilter As IGxObjectFilter
        Dim sThisTitle As String

        pGxObjectFilter = New GxFilterRasterDatasetsClass
        sThisTitle = "Save Raster"
        pGxDialog = New GxDialogClass
        With pGxDialog
            .AllowMultiSelect = False
            .Title = sThisTitle
            .ObjectFilter = pGxObjectFilter
            If .DoModalSave(0) Then
                Dialogs_BrowseToSaveRaster_mshDATATYPE_OPENLAYER = EnsureBackslash(.FinalLocation.FullName) & .Name
            End If
        End With
        Exit Function

ERR_Handler:
        Resume Next
    End Function

    ''' <summary>Browses for a folder, starting at sPath; on OK sPath holds the chosen folder.</summary>
    ''' <returns>Boolean flag indicating whether a folder was selected</returns>
    Function Dialogs_BrowseForBasicFolder(ByRef sPath As String, Optional ByVal lParentWindow As Integer = 0) As Boolean
        On Error GoTo ERR_Handler
        Dim pGxDialog As IGxDialog
        Dim pEnumGxObject As IEnumGxObject

        pGxDialog = New GxDialogClass
        With pGxDialog
            .AllowMultiSelect = False
            .Title = "Select Folder"
            ' GxFilterContainersClass lets folders and other containers be chosen rather than
            ' datasets.
            .ObjectFilter = New GxFilterContainersClass
            ' StartingLocation opens the dialog at the caller's current sPath.
            .StartingLocation = sPath
            If .DoModalOpen(lParentWindow, pEnumGxObject) Then
                pEnumGxObject.Reset()
                ' Only the first selected object is read. sPath is overwritten only on OK, so on
                ' cancel the caller keeps its original path.
                sPath = pEnumGxObject.Next.FullName
                Dialogs_BrowseForBasicFolder = True
            End If
        End With
        Exit Function

ERR_Handler:
        ' On error the result is False, and sPath keeps whatever it held when the error occurred.
        Dialogs_BrowseForBasicFolder = False
    End Function

    ''' <summary>Browses for a folder, starting at sPath, and returns it ("" when cancelled).</summary>
    Function Dialogs_BrowseForBasicFolder_Path(ByVal sPath As String, Optional ByVal lParentWindow As Integer = 0) As String
        ' sPath is ByVal here, so the caller's string is never changed; the ByRef update inside
        ' Dialogs_BrowseForBasicFolder lands on this local copy, which is then returned.
        If Dialogs_BrowseForBasicFolder(sPath, lParentWindow) Then Return sPath
        Return ""
    End Function

    ''' <summary>Browses for a dataset of the given type, starting at sPath; on OK sPath holds its
    ''' full path.</summary>
    ''' <returns>Boolean flag indicating whether a dataset was selected</returns>
    Function Dialogs_BrowseToPickData(ByRef sPath As String, ByVal eSelectionType As mshDATATYPE_OPENLAYER) As Boolean
        On Error GoTo ERR_Handler
        Dim pGxDialog As IGxDialog
        Dim pGxObjectFilter As IGxObjectFilter
        Dim pEnumGxObject As IEnumGxObject
        Dim sThisTitle As String

        ' Only eGDB is supported, mapped to a personal geodatabase filter; every other type
        ' returns False without showing a dialog.
        Select Case eSelectionType
            Case mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER
                pGxObjectFilter = New GxFilterPersonalGeodatabasesClass
                sThisTitle = "Select Geodatabase"
            Case Else
                Exit Function
        End Select

        pGxDialog = New GxDialogClass
        With pGxDialog
            .AllowMultiSelect = False
            .Title = sThisTitle
            .ObjectFilter = pGxObjectFilter
            .StartingLocation = sPath
            If .DoModalOpen(0, pEnumGxObject) Then
                pEnumGxObject.Reset()
                ' As in the folder browser, only the first selection is read, and sPath changes
                ' only on OK.
                sPath = pEnumGxObject.Next.FullName
                Dialogs_BrowseToPickData = True
            End If
        End With
        Exit Function

ERR_Handler:
        Dialogs_BrowseToPickData = False
    End Function

    ''' <summary>This function brouses to the folder in which the new geodatabase is to be placed, then
    ''' on successful browse, concatenates path and then returns the new geodatabase path (weather has been created)</summary>
    ''' <param name="sPath">Path in which creating new database, string variable</param>
    ''' <returns>Boolean flag indiciating whether the database was selected</returns>
    Function Dialogs_BrowseToCreateGDB(ByRef sPath As String) As Boolean
        On Error GoTo ErrorHandler
        'Clear off Parameters and Variables
        Dim pGxDialog As IGxDialog
        Dim pGxObjectFilter As IGxObjectFilter
        Dim sThisTitle As String
        pGxObjectFilter = New GxFilterPersonalGeodatabasesClass
        sThisTitle = "Save Geodatabase"

        '(B.)
        '(C.)
        pGxDialog = New GxDialogClass
        With pGxDialog
            .AllowMultiSelect = False
            .Title = sThisTitle
            .ObjectFilter = pGxObjectFilter
            ' Nothing is created here: on OK the folder and the typed name are joined and handed
            ' back through sPath.
            If .DoModalSave(0) Then
                sPath = EnsureBackslash(.FinalLocation.FullName) & pGxDialog.Name
                ' For example, folder C:\Data and name Basin give C:\Data\Basin.mdb. A typed
                ' Basin.mdb is kept as is, since the test compares the last three letters in upper
                ' case.
                If UCase(Right(sPath, 3)) <> "MDB" Then sPath = sPath & ".mdb"
                Dialogs_BrowseToCreateGDB = True
            End If
            ' Exit Function inside the With block ends the function whether or not the dialog was
            ' confirmed; sPath is unchanged on cancel.
            Exit Function
        End With

ErrorHandler:
        Dialogs_BrowseToCreateGDB = False
        ' The handler sets False and resumes at the statement after the failing one.
        Resume Next
    End Function

    ''' <summary>This function opens GxDialog with GxFilterLayers to choose an output file
    ''' </summary>
    ''' <param name="lParentWindow">Handle of the parent window</param>
    ''' <remarks>Use to save Layers Only</remarks>
    Function Dialogs_SaveLayerDialog(Optional ByRef lParentWindow As Integer = Nothing,
                                     Optional ByRef sLayerPath As String = "") As ESRI.ArcGIS.Catalog.IGxLayer
        On Error GoTo ErrHandler

        'INITIALIZE
        Dim GxDialog As IGxDialog = New GxDialog
        Dim pFilterLayers As IGxObjectFilter
        pFilterLayers = New GxFilterLayers
        Dim sFileName As String
        Dim sFileLoc As String
        Dim GxFile As IGxFile

        'SET PROPERTIES OF FILE DIALOG
        GxDialog.ObjectFilter = pFilterLayers

        ' lParentWindow defaults to Nothing, which for an Integer is 0.
        If GxDialog.DoModalSave(lParentWindow) Then

            ' ".lyr" is appended only when the typed name does not already end in it.
            sFileName = GxDialog.Name
            If UCase(Right(sFileName, 4)) <> ".LYR" Then sFileName = sFileName & ".lyr"
            sFileLoc = GxDialog.FinalLocation.FullName
            ' A trailing backslash is added only when missing. For example, folder C:\Out and name
            ' rivers give C:\Out\rivers.lyr.
            If Right(sFileLoc, 1) <> "\" Then sFileLoc = sFileLoc & "\"
            ' A new GxLayer is pointed at the built path and saved, so the layer file is written
            ' to disk before the object is returned.
            Dim GxLayer As IGxLayer = New GxLayer
            GxFile = GxLayer
            GxFile.Path = sFileLoc & sFileName
            GxFile.Save()
            ' sLayerPath is ByRef, so the caller receives the same full path that was saved.
            sLayerPath = sFileLoc & sFileName

            'RETURN
            Dialogs_SaveLayerDialog = GxLayer
        End If
        Exit Function
' Empty handler: on error the function returns Nothing, and sLayerPath keeps whatever it held.
ErrHandler:

    End Function
#End Region 'Dialog Control Library

#Region "Data Extraction through Spatial Analyst"

    ''' <summary>
    ''' Identifies the raster layer at pPnt and returns the first identify object's Name, which is
    ''' the cell value as text.
    ''' </summary>
    Function ExtractRasterValueFromOnePoint(ByRef pRLayer As IRasterLayer, ByRef pPnt As IPoint)
        On Error GoTo ErrHandler

        Dim pPntValueRaw, pPntValueCol As Object
        Dim pArray As ESRI.ArcGIS.esriSystem.IArray
        Dim pIdentify As IIdentify
        Dim pRIdObj As IRasterIdentifyObj
        pIdentify = pRLayer
        pArray = pIdentify.Identify(pPnt)
        ' When Identify finds nothing, the user is told and a fixed text string is returned
        ' instead of a value, so callers expecting a number must allow for it.
        If pArray Is Nothing Then
            MsgBox("Nothing identified")
            ExtractRasterValueFromOnePoint = "Undentified Flying Object!!!!"     'barely impossible
            Exit Function
        End If
        ' Element(0) is the first identified object; only its Name is read.
        pRIdObj = pArray.Element(0)
        ExtractRasterValueFromOnePoint = pRIdObj.Name

        'Release Memory
        pRIdObj = Nothing
        pIdentify = Nothing
        pArray = Nothing

        Exit Function
ErrHandler:
        ' Errors go to the ErrHandler routine with the module and function names, and the return
        ' value is left as Nothing.
        ErrHandler(Err.Number, Err.Description, "mUtil", "ExtractRasterValueFromOnePoint", "")

    End Function

    ''' <summary>
    ''' Same lookup as ExtractRasterValueFromOnePoint, but without an error handler, so exceptions
    ''' reach the caller. It returns Nothing when nothing is identified.
    ''' </summary>
    Function ExtractRasterValueFromOnePoint2(ByRef pRLayer As IRasterLayer, ByRef pPnt As IPoint, ByRef CellSize As Double)
        Dim pX, pY, pXRgMin, pXRgMax, pYRgMin, pYRgMax As Double
        Dim pCol, pRow, pLngCol, pLatRow As Integer
        Dim pPntnew As IPoint
        Dim pArray As IArray
        Dim pRIdObj As IRasterIdentifyObj
        Dim pIdentify As IIdentify
        Dim pExtent As IEnvelope
        Dim pRasterProps As IRasterProps

        Dim pChangePntVal As Integer
        pChangePntVal = 1  'PIXEL CONTIGUOUS MODE


        ' pPntnew refers to the caller's point object, not a copy.
        pPntnew = pPnt


        pIdentify = pRLayer
        ' Because of Exit Do, the loop body runs at most once: one OK/Cancel message is shown when
        ' the first Identify finds nothing.
        Do While pIdentify.Identify(pPntnew) Is Nothing
            MsgBox("UFO...", MsgBoxStyle.OkCancel)
            Exit Do
        Loop

        ' Identify is called again here, and this second result is the one used.
        pArray = pIdentify.Identify(pPntnew)

        If pArray Is Nothing Then
            MsgBox("Nothing is identified")
            Exit Function
        End If

        pRIdObj = pArray.Element(0)
        ExtractRasterValueFromOnePoint2 = pRIdObj.Name

        'Release Memory
        pRIdObj = Nothing
        pIdentify = Nothing
        pArray = Nothing
        Exit Function

    End Function


    ''' <summary>Identify an object or list of objects from a point and return as a collection</summary>
    ''' <param name="pLayer">ILayer object to be extracted from</param>
    ''' <param name="pPoint">IPoint object to identify attributes at</param>
    ''' <returns>Identify collection (Identify objects)</returns>
    ''' <remarks>Generic use to get a collection of values for objects from a layer and location</remarks>
    Function ExtractObjFromOnePoint(ByRef pLayer As ILayer, ByRef pPoint As IPoint) As IArray
        ' Returns whatever IIdentify gives for the layer at pPoint, which may be Nothing when
        ' nothing is found. A layer that does not implement IIdentify fails the cast and ends in
        ' the message handler.
        On Error GoTo Error_Handler
        Dim pIdentify As IIdentify

        pIdentify = pLayer
        ExtractObjFromOnePoint = pIdentify.Identify(pPoint)
        pIdentify = Nothing

        Exit Function
Error_Handler:
        MsgBox(Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Writes raster cell values into an existing field of a point layer. It covers each selected
    ''' feature when bSelected is True (the default), or every feature otherwise, and does nothing
    ''' if the field is not found.
    ''' </summary>
    Sub ExtractValueTOPointFeatureClass(ByRef pInRaster As IRaster, ByRef pInFL As IFeatureLayer, ByRef sOutExistFieldName As String, Optional ByRef bSelected As Boolean = True)
        On Error GoTo ErrHandler

        Dim iStreamLinkFieldIndex As Short
        Dim pRProps As IRasterProps
        Dim pFeaCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim iNumPoint As Integer
        Dim iCount As Short
        Dim sStreamLinkValue As String
        Dim pIdentify As IIdentify
        Dim pArray As IArray
        Dim pRIdObj As IRasterIdentifyObj
        Dim pRLayer As IRasterLayer
        Dim pPnt, pPntnew As IPoint
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureSelection As IFeatureSelection

        pRProps = pInRaster
        pFeatureClass = pInFL.FeatureClass
        ' FindField returns -1 for an unknown name, so the sub exits before touching any feature.
        iStreamLinkFieldIndex = pFeatureClass.FindField(sOutExistFieldName)
        If iStreamLinkFieldIndex < 0 Then Exit Sub

        ' The raster is wrapped in a new raster layer so that IIdentify can be used on it.
        pRLayer = New RasterLayerClass
        pRLayer.CreateFromRaster(pInRaster)
        pIdentify = pRLayer
        ' One point object is reused for every feature; only its X and Y are overwritten on each
        ' pass.
        pPnt = New ESRI.ArcGIS.Geometry.Point
        ' The count is held in an Integer. It is not used further below.
        iNumPoint = pFeatureClass.FeatureCount(Nothing)

        If bSelected = True Then
            pFeatureSelection = pInFL
            ' Both cursors are non-recycling (False), so each NextFeature is a separate feature
            ' object that can be changed and stored.
            pFeatureSelection.SelectionSet.Search(Nothing, False, pFeaCursor)
        Else
            pFeatureSelection = pInFL
            pFeaCursor = pInFL.Search(Nothing, False)
        End If

        pFeature = pFeaCursor.NextFeature
        While Not pFeature Is Nothing
            pPntnew = pFeature.Shape
            pPnt.X = pPntnew.X
            pPnt.Y = pPntnew.Y
            ' Features where Identify returns Nothing are skipped and not stored.
            pArray = pIdentify.Identify(pPnt)
            If Not pArray Is Nothing Then
                pRIdObj = pArray.Element(0)
                ' For 8-bit char pixel types, the identify text is written directly into the
                ' field.
                If pRProps.PixelType = rstPixelType.PT_CHAR Or pRProps.PixelType = rstPixelType.PT_UCHAR Then
                    pFeature.Value(iStreamLinkFieldIndex) = pRIdObj.Name
                ElseIf pRProps.PixelType = rstPixelType.PT_FLOAT Or pRProps.PixelType = rstPixelType.PT_DOUBLE Or pRProps.PixelType Then
                    ' A NoData cell leaves the field as it was, though the feature is still stored
                    ' below.
                    If pRIdObj.Name <> "NoData" Then
                        pFeature.Value(iStreamLinkFieldIndex) = CDbl(pRIdObj.Name)
                    End If
                Else
                    If pRIdObj.Name <> "NoData" Then
                        pFeature.Value(iStreamLinkFieldIndex) = CInt(pRIdObj.Name)
                    End If
                End If
                ' Store writes each feature back one at a time inside the loop, so changes made
                ' before any later error are kept.
                pFeature.Store()
            End If
            pFeature = pFeaCursor.NextFeature
        End While

        ' The cursor is released explicitly here and in the handler, so the COM cursor is freed at
        ' once instead of waiting for garbage collection.
        If Not pFeaCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeaCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeaCursor)
        Exit Sub
ErrHandler:
        ' On error the message is shown and the remaining features are not processed; features
        ' already stored keep their new values.
        MsgBox(Err.Description)
        If Not pFeaCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeaCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeaCursor)
    End Sub

#End Region

End Module 'mUtils
