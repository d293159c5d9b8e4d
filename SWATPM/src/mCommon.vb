Option Strict Off
Option Explicit On
Imports System
Imports System.Data.OleDb
Imports System.IO.Directory
Imports System.IO.Path
Imports System.IO.File
Imports System.Type
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ArcCatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto


Namespace SWAT_PM
Module mCommon

    ' ---------------------------------------------------------------------------
    '   SYSTEM CONSTANTS
    ' ---------------------------------------------------------------------------
    Public Const COMMAND_CATEGORY As String = "SWAT Project Manager"
    Public Const THIS_PROJECT As String = "SWAT_PM"

    '   Window style constants
    Public Const HWND_TOPMOST As Short = -1
    Public Const SWP_NOSIZE As Short = &H1s
    Public Const SWP_NOMOVE As Short = &H2s
    Public strSWATAppPath As String

    '   Window on top
    Public Const HWND_NOTOPMOST As Short = -2

    '   SWAT Project Manager Dialog Boxes
    Public frmProjectCopyForm As frmProjectCopy
    Public frmProjectDeleteForm As frmProjectDelete
    Public frmProjectNewForm As frmProjectSetUp
    Public frmAboutForm As frmAbout
    Public frmHelpFormCmd As frmHelpMain
    Public helpwin As frmHelpMain

    ''' <summary>
    ''' These are shared module-wide counters, so any caller's loop can change them.
    ''' </summary>
    Public j As Integer
    Public i As Integer
    Public k As Integer

    ' ---------------------------------------------------------------------------
    '   ENUM
    ' ---------------------------------------------------------------------------
    '   Define ENUM variable for dialog boxes
    Public Enum mshDIALOGBOX
        eBURNIN_mshDIALOGBOX
        eOPENDATASET_mshDIALOGBOX
        eENUMDATASET_mshDIALOGBOX
        eREDEFINE_mshDIALOGBOX
        eDEFINEINLET_mshDIALOGBOX
        eSHOWRASTERLAYERS_mshDIALOGBOX
        eSHOWFEATURELAYERS_mshDIALOGBOX
        eMASK_mshDIALOGBOX
    End Enum

    '   Menu item ENUMs
    Public Enum mshMENU_ITEM
        eMASK_BOUND_mshMENU_ITEM
        eDELINEATE_WSD_mshMENU_ITEM
    End Enum

    '   Toolbar button ID ENUMs
    '   Sub: set_Button_ID
    Public Enum mshBUTTON_ID
        eBTNID_OpenDEM = 1
        eBTNID_Property
        eBTNID_FlowDirAndAcc
        eBTNID_StreamDef
        eBTNID_OpenTable
        eBTNID_AddPoint
        eBTNID_RemoveIOutlet
        eBTNID_Select
        eBTNID_Redefine
        eBTNID_WSDDelin
        eBTNID_SBNParamCalc
        eBTNID_Undo
        ''' <summary>
        ''' Value 13 is skipped, and the members after this one take 15, 16 and 17.
        ''' </summary>
        eBTNID_AddReservoir = 14
        eBTNID_RemoveReservoir
        eBTNID_EditVertex
        eBTNID_DelineateMask
    End Enum

    '   Define different data type in open layer dialog
    '   Function: Select_Raster, Select_Table
    Public Enum mshDATATYPE_OPENLAYER
        ePOINT_mshDATATYPE_OPENLAYER = 60
        eLINE_mshDATATYPE_OPENLAYER
        ePOLY_mshDATATYPE_OPENLAYER
        eRASTER_mshDATATYPE_OPENLAYER
        eSHAPE_mshDATATYPE_OPENLAYER
        eTIN_mshDATATYPE_OPENLAYER
        eALL_mshDATATYPE_OPENLAYER
        eGDB_mshDATATYPE_OPENLAYER
    End Enum

    '   Define different workspace data types
    Public Enum mshDATATYPE_WORKSPACE
        eRASTER_mshDATATYPE_WORKSPACE = 90
        eSHAPE_mshDATATYPE_WORKSPACE
        eARCINFO_mshDATATYPE_WORKSPACE
        eTABLE_mshDATATYPE_WORKSPACE
        eSDE_mshDATATYPE_WORKSPACE
    End Enum

    '   Define ENUM variable for listbox
    Public Enum mshLISTBOXMULTI
        eMultiSelectSingle
        eMultiSelectMulti
    End Enum

    '   Define available burn in options
    '   Sub: cmdDBoxOK_Click
    Public Enum mshBURNIN
        eDSN_mshBURNIN = 10
        eRFV1_mshBURNIN
        eRFV3_mshBURNIN
        eNHD_mshBURNIN
    End Enum

    '   Define available options for redefine outlet
    '   Function: Select_Statistics
    Public Enum mshREDEFINE
        eREDEFINE_OUTLET_mshREDEFINE = 40
        eREDEFINE_INLET_mshREDEFINE
    End Enum

    '   Define available options for defining inlets
    '   Function: InputPoint
    Public Enum mshDEFINE_INLET
        eDEFINE_POINTSOURCE_mshDEFINE_INLET = 50
        eDEFINE_WATERSHEDDRAIN_mshDEFINE_INLET
    End Enum

    '   Define load data from disk or select from TOC
    '   Reference from Function Open_Dataset
    Public Enum mshLOADDATA
        eLOAD_FROM_DISK_mshLOADDATA = 30
        eSELECT_FROM_TOC_mshLOADDATA
    End Enum

    '   Define mask options
    '   Reference from Function Deliniate_Mask
    Public Enum mshMASK
        eDISK_mshMASK = 20
        eVIEW_mshMASK
        eMANUAL_mshMASK
    End Enum

    '   Define data conversion type
    Public Enum mshDATACONVERT
        eRASTER_TO_POINT_mshDATACONVERT = 70
        eRASTER_TO_LINE_mshDATACONVERT
        eRASTER_TO_POLY_mshDATACONVERT
    End Enum

    '   Define geospatial unit
    Public Enum mshGEO_UNIT
        eMETERS_mshGEO_UNIT = 80
        eFEET_mshGEO_UNIT
        eYARDS_mshGEO_UNIT
        eCENTIMETERS
        eINCHES_mshGEO_UNIT
        eKILOMETERS_mshGEO_UNIT
        eMILES_mshGEO_UNIT
        eDECIMAL_DEGREE_mshGEO_UNIT
    End Enum

    '   Define WS workspace type
    Public Enum mshWS_PROGIDTYPE
        eAccessworkspacefactory = 300
        eShapeFileWorkspaceFactory
    End Enum

    '   Define layer data source
    Public Enum mshLAYER_DATASOURCE
        ePathName = 400
        eBrowseName
        eDataSetName
        eDataType
    End Enum

    '   Define EDIT feature type
    Public Enum mshEDIT_GEOTYPE
        ePOINT_mshEDIT_GEOTYPE = 200
        ePOLY_mshEDIT_GEOTYPE
    End Enum

    '   Define logical expression
    Public Enum mshLOGICAL
        eGreaterThan = 800
        eLessThan
        eEqual
        eGreaterThanEqual
        eLessThanEqual
        eNotEqual
    End Enum

    '   Define available math operators
    Public Enum mshMATH_OPER
        eAdd1 = 500
        eSubtract
        eMultiply
        eDivide
        eInt
        eFloat
    End Enum

    '   Define available statistics items
    Public Enum mshSTATISTICS
        eMEAN_mshSTATISTICS = 100
        eMIN_mshSTATISTICS
        eMAX_mshSTATISTICS
        eMEDIUM_mshSTATISTICS
    End Enum

    '   Define available operations
    Public Enum mshOPERATION
        eSurfaceOp = 700
        eExtractionOp
        eHydrologyOp
        eConversionOp
        eMathOp
        eZoneOp
        eLogicalOp
        eMakeRasterOp
        eConditionalOp
        eRasterDescriptorOp
    End Enum

    '   Define which variable to persist
    Public Enum mshPersist
        '--------------------------------------------------------------------
        '   Project form (Form Initialization)
        '--------------------------------------------------------------------
        ePST_txtOpenpath = 4112 '(&H1010)
        ePST_txtSWATGDB = 4113 '(&H1011)
        ePST_txtOutGDB = 4114 '(&H1012)
        ePST_cboFtrDSN = 4115 '(&H1013)

        '--------------------------------------------------------------------
        '   frmDelineateWSD
        '--------------------------------------------------------------------
        ePST_txtOpenDem = 4129
        ePST_txtMask = 4130
        ePST_txtThresholdArea = 4131
        ePST_txtBurnIn = 4132
        ePST_cboXYUnit = 4145
        ePST_cboZUnit = 4146
        ePST_txtCellsize = 4147
        ePST_txtCellArea = 4148
        ePST_txtAddbyTable = 4149
        ePST_SpatRef = 4150

        '--------------------------------------------------------------------
        '   Dirty variables (used throughout the session to determine whether
        '   current processes need to be re-run)
        '--------------------------------------------------------------------
        ePST_WSDToolIsDirty = 4162
        ePST_FlowDirAccIsDirty = 4163
        ePST_StreamDefIsDirty = 4164
        ePST_WSDDelinIsDirty = 4165
        ePST_WSDParamIsDirty = 4166
        ePST_ProjectSetupIsDirty = 4167

        '--------------------------------------------------------------------
        '   App/Doc Management
        '--------------------------------------------------------------------
        ePST_CurProc = 4177
        ''' <summary>
        ''' This shares the value 4177 with ePST_CurProc, so both names address the same dictionary
        ''' key.
        ''' </summary>
        ePST_AppRef = 4177

        '--------------------------------------------------------------------
        '   Directories
        '--------------------------------------------------------------------
        ePST_dirProject = 4193
        ePST_dirWatershed
        ePST_dirGrid
        ePST_dirShape
        ePST_dirText
        ePST_dirTextInOut
        ePST_dirSDEWS

        '--------------------------------------------------------------------
        '   Shapefiles
        '--------------------------------------------------------------------
        ePST_eventPointAdded = 4209

        '--------------------------------------------------------------------
        '   Grids
        '--------------------------------------------------------------------
        ePST_gridStreamlink = 4225
        ePST_gridTargetDEM = 4226
        ePST_gridFlowDir
        ePST_gridFlowAcc
        ePST_gridFillDEM
        ePST_gridClipDem
        ePST_gridWatershed

        '--------------------------------------------------------------------
        '   Variables
        '--------------------------------------------------------------------
        ePST_lngMaxThresholdArea = 4241
    End Enum

    '   Define strings
    '   Function: checkValidGDB, checkSpatialAnalyst
    Public Const sDEF_GEODATABASE As String = "Geodatabases"
    Public Const sDEF_ACCESSDB As String = "Access Databases "
    Public Const sDEF_SHAPEFILE As String = "Shape Files"
    Public Const sDEF_ARCINFO_GRID As String = "ArcInfo Grids"
    Public Const sDEF_GRID As String = "Grids"
    Public Const sDEF_SDE As String = "SDE Databases"

    '--------------------------------------------------------------------
    '   ArcObjects private variables
    '--------------------------------------------------------------------
    '   Private variable for dialog boxes
    Public gx_msh_Sel_DIALOGBOX As mshDIALOGBOX
    '   Private variables to set dialog box caption and description
    Public gx_sDialogDescrip As String
    Public gx_sDialogCaption As String

    '   Private variable for listbox
    Public gx_eMultiSelect As mshLISTBOXMULTI

    '   Store the array of feature layers
    Public gx_pArryFLs As IArray

    '   Store current selected layer
    Public gx_pSelLayer As ILayer

    '   Store current selected point id
    Public gx_vPointID As Object

    ' Stores current selected Burn In option
    Public gx_msh_Sel_BURNIN As mshBURNIN

    ' Stores current selected load option
    Public gx_msh_Sel_LOADDATA As mshLOADDATA

    ' Stores current selected redefine option
    Public gx_msh_Sel_REDEFINE As mshREDEFINE

    ' Stores current selected define inlet option
    Public gx_msh_Sel_DEFINE_INLET As mshDEFINE_INLET

    ' Stores current selected mask option
    Public gx_msh_sel_MASK As mshMASK

    ' Boolean variables used for cancel operation.
    Public gx_bStop As Boolean

    ' Boolean variables whether a user wants to reset flow definition.
    Public gx_bUpdateFlowDef As Boolean
    Public gx_bUpdateStreamlink As Boolean

    ' Add for handling the edit vertext, 04-04 20:45
    Public gx_ErrorLine As String

    ' OK - sets to be persisted.
    ' Variable used to store which procdure is being performed (delination or parameter...)
    Public gx_ePST_WSDProc As mshBUTTON_ID

    '   Store dictionary containing information about last known state
    Public gxdic As Scripting.IDictionary
    ' --------------------------------------------------------------------------
    '   Browse dialog box starting location
    Public gm_startBrowseLoc As String

    '--------------------------------------------------------------------
    '   Win32 API declarations
    '--------------------------------------------------------------------
    Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, _
    ByVal hWndInsertAfter As Integer, _
    ByVal X As Integer, _
    ByVal Y As Integer, _
    ByVal cx As Integer, _
    ByVal cy As Integer, _
    ByVal wFlags As Integer) As Integer

    '   Function to set the current dialog box name
    Public Sub dialogBoxSetting(ByRef eSelDialog As mshDIALOGBOX, ByRef sCaption As String, ByRef sDescrip As String, Optional ByRef eMultiSelect As mshLISTBOXMULTI = mshLISTBOXMULTI.eMultiSelectSingle)
        ' These module-level values hold the settings until the next call, and the dialog code
        ' reads them from here.
        gx_msh_Sel_DIALOGBOX = eSelDialog
        gx_sDialogCaption = sCaption
        gx_sDialogDescrip = sDescrip
        gx_eMultiSelect = eMultiSelect
    End Sub

    '   Sub to save variable to dictionary
    Public Sub saveVariantToDictionary(ByRef pDict As Scripting.IDictionary, ByRef vKey As Object, ByRef vValue As Object)
        ' Dictionary.Add raises an error on a key that already exists, so removing the key first
        ' makes this an overwrite.
        If pDict.Exists(vKey) Then
            pDict.Remove(vKey)
        End If
        pDict.Add(vKey, vValue)
    End Sub

    '   Function to show the pending time message
    Public Sub mshMsgBox(ByRef sDescrip As String, Optional ByRef iTimeInterval As Short = 1000, Optional ByRef sCaption As String = "Debugging report")
        ' The Windows Forms timer interval is in milliseconds, and the Short parameter caps it at
        ' 32767.
        frmSplash.DefInstance.Timer1.Interval = iTimeInterval
        frmSplash.DefInstance.Text = sCaption
        frmSplash.DefInstance.lblDescrip.Text = sDescrip
        ' ShowDialog is modal, so the caller blocks until the splash form closes.
        frmSplash.DefInstance.ShowDialog()
    End Sub

    '   Function to make a topmost form in VB6
    Public Function TopMost(ByRef f As System.Windows.Forms.Form)
        ' SWP_NOMOVE Or SWP_NOSIZE equals 3, so the zero position and size arguments are ignored
        ' and only the z-order changes.
        SetWindowPos(f.Handle.ToInt32, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    End Function

    '   Function to set the exntent
    Public Function SetExtent(ByRef pSrceExtent As IEnvelope, ByRef pTargetR As ESRI.ArcGIS.Geodatabase.IRaster, ByRef dblMargin As Double) As IEnvelope
        ' If the step counter overflows, or the raster calls fail, the error
        ' branch reports the error and the function returns Nothing.
        On Error GoTo L0

        ' This local counter shadows the module-level i, so the loops leave the shared counter
        ' untouched.
        Dim i As Integer
        Dim pNewEnvelope As IEnvelope
        Dim pRasterBandCol As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection
        Dim pRasterBand As ESRI.ArcGIS.DataSourcesRaster.IRasterBand
        Dim pRasterProps As ESRI.ArcGIS.DataSourcesRaster.IRasterProps

        ' Get the top left origin of the raster first
        pNewEnvelope = New EnvelopeClass
        pRasterBandCol = pTargetR
        ' Only the first band's extent and cell size set the alignment.
        pRasterBand = pRasterBandCol.Item(0)
        pRasterProps = pRasterBand
        ' These four assignments reduce to the source extent's values, and the loops below replace
        ' every one of them.
        pNewEnvelope.XMin = pRasterProps.Extent.XMin + (pSrceExtent.XMin - pRasterProps.Extent.XMin)
        pNewEnvelope.YMin = pRasterProps.Extent.YMin + (pSrceExtent.YMin - pRasterProps.Extent.YMin)

        pNewEnvelope.XMax = pRasterProps.Extent.XMax + (pSrceExtent.XMax - pRasterProps.Extent.XMax)
        pNewEnvelope.YMax = pRasterProps.Extent.YMax + (pSrceExtent.YMax - pRasterProps.Extent.YMax)

        ' Set Xmax
        i = 0
        ' The right edge steps inward from the raster's right edge one cell at a time, stopping at
        ' the first cell edge at or inside the source XMax plus the margin. For example, with a
        ' raster XMax of 1000, a cell size of 30, a source XMax of 905 and a margin of 0, the
        ' steps are 1000, 970, 940, 910 and 880, so the result is 880. If the source edge already
        ' lies outside the raster, the loop stops at once and the raster edge is kept.
        While Not (pRasterProps.Extent.XMax - pRasterProps.MeanCellSize.X * i <= pSrceExtent.XMax + dblMargin)
            i = i + 1
        End While
        pNewEnvelope.XMax = pRasterProps.Extent.XMax - pRasterProps.MeanCellSize.X * i

        ' Set Xmin
        i = 0
        ' The left edge mirrors the right edge, stepping up from the raster XMin. For example,
        ' with a raster XMin of 0, a cell size of 30 and a source XMin of 95, the steps are 0, 30,
        ' 60, 90 and 120, so the result is 120. The result therefore always lies on the raster's
        ' cell grid and never extends past the raster extent.
        While Not (pRasterProps.Extent.XMin + pRasterProps.MeanCellSize.X * i >= pSrceExtent.XMin - dblMargin)
            i = i + 1
        End While
        pNewEnvelope.XMin = pRasterProps.Extent.XMin + pRasterProps.MeanCellSize.X * i

        ' Set Ymax
        i = 0
        While Not (pRasterProps.Extent.YMax - pRasterProps.MeanCellSize.Y * i <= pSrceExtent.YMax + dblMargin)
            i = i + 1
        End While
        pNewEnvelope.YMax = pRasterProps.Extent.YMax - pRasterProps.MeanCellSize.Y * i

        ' Set Ymin
        i = 0
        While Not (pRasterProps.Extent.YMin + pRasterProps.MeanCellSize.Y * i >= pSrceExtent.YMin - dblMargin)
            i = i + 1
        End While

        pNewEnvelope.YMin = pRasterProps.Extent.YMin + pRasterProps.MeanCellSize.Y * i

        pRasterBand = Nothing
        pRasterBandCol = Nothing
        pRasterProps = Nothing

        Return pNewEnvelope

L0:
        Call MsgBox(Err.Number & Err.Description)
        Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "mcommon", "setExtent", "")
    End Function

    '   progress dialog
    Public Function ProgressDialog(ByRef Title As String, ByRef Descrip As String, ByRef pStepProg As IStepProgressor) As IProgressDialog2
        Dim pProDig2 As IProgressDialog2 'ESRI Progress Dialog
        ' The progressor passed in must also implement IProgressDialog2, or this cast fails.
        pProDig2 = pStepProg
        With pProDig2
            .Title = Title
            .Description = Descrip
        End With

        ' The title and description are set before the dialog is shown, so they appear on first
        ' display.
        ProgressDialog = pProDig2
        pProDig2.ShowDialog()
        pStepProg.Show()
    End Function

    '   Function to create the series table
    Public Sub CreateSeriesTable(ByRef pFieldsEdit As IFieldsEdit, ByRef sFieldName As String, ByRef lLength As Integer, ByRef eFieldType As esriFieldType)
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit

        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            ' The length matters for string fields and is passed unchanged for other types.
            .Length = lLength
            .Name = sFieldName
            .Type = eFieldType
        End With

        ' This adds one field to the caller's field collection. Nothing here creates or opens a
        ' table.
        pFieldsEdit.AddField(pField)
    End Sub

    '   Function to delete all the labels on the map
    Public Sub deleteLabelFeatures(ByRef pApp As IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pGraphicsContainer As ESRI.ArcGIS.Carto.IGraphicsContainer
        Dim pActiveView As IActiveView

        pMxDoc = pApp.Document
        pGraphicsContainer = pMxDoc.FocusMap
        pActiveView = pMxDoc.FocusMap

        ' Delete all the labels on the map
        pGraphicsContainer.DeleteAllElements()
        pActiveView.Refresh()
        ' The partial refresh of the graphics phase follows the full refresh so that the removed
        ' elements are redrawn away.
        pActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
    End Sub

    '   Function to delete the existing folder
    Public Sub DeleteFolder(ByVal filename As String)
        Dim oFSO As New Scripting.FileSystemObject
        Dim fsoPermission As New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.AllAccess, filename)
        ' The assert covers only this path and lasts for the rest of this call.
        fsoPermission.Assert()
        ' With force set to False, read-only items are not removed and an error is raised instead.
        oFSO.DeleteFolder(filename, False)
    End Sub

    '   Function to delete the existing file
    Public Sub DeleteFile(ByVal filename As String)
        Dim oFSO As New Scripting.FileSystemObject
        Dim fsoPermission As New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.AllAccess, filename)
        fsoPermission.Assert()
        ' With force set to False, a read-only file raises an error instead of being deleted.
        oFSO.DeleteFile(filename, False)
    End Sub

    '   Function to check whether tsype is exist inside the project
    Public Function TSTypeIsExit(ByRef sDatabaseName As String) As Boolean
        On Error Resume Next

        Dim pTWorkspace As IFeatureWorkspace
        Dim pTSTable As ITable
        Dim bFlag As Boolean

        pTWorkspace = WS_OpenAccessDatabase(sDatabaseName)

        ' Under Resume Next, a workspace that fails to open leaves this call erroring and pTSTable
        ' Nothing. Any open or lookup failure therefore returns False rather than raising.
        pTSTable = pTWorkspace.OpenTable("TSType")
        If Not pTSTable Is Nothing Then
            bFlag = True
        Else
            bFlag = False
        End If
        Return bFlag
    End Function
End Module
End Namespace
