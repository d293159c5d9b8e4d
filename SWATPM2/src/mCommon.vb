' Holds the project manager's shared state and helpers: constants, module-wide connections, form
' references, dialog-selection globals and numbered enumerations, including mshPersist, whose
' values are keys into the global dictionary gxdic. dialogBoxSetting writes the gx_ dialog globals
' as one group, and saveVariantToDictionary replaces entries in a dictionary such as gxdic.
' Progress reporting needs an order of calls: StepProgressor builds a step progressor whose dialog
' is parented to a window taken from gxdic, and ProgressDialog then titles and shows that same
' object. SetExtent snaps a source extent onto a raster's cell grid with a margin. The other
' helpers clear map graphics, add table fields and delete files or folders.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Carto
Imports System.Windows.Forms

Module mCommon

    Public Const COMMAND_CATEGORY As String = "SWAT Project Manager"

    Public Const THIS_PROJECT As String = "SWAT_PM2"
    Public Const cArcSWATVersion As String = "2012.10_7.26"
	Public gx_ErrorLine As String
	Public strArcSWAT_V_Create As String
	Public strArcSWAT_V_Curr As String

    Public cnSwatInput As OleDb.OleDbConnection
    Public cnSwatParam As OleDb.OleDbConnection

	Public strSWATAppPath As String 'application root path
	Public m_wsnOutGDB As String

    Public frmProjectCopyForm As frmProjectCopy
    Public frmProjectDeleteForm As frmProjectDelete
    Public frmProjectNewForm As frmProjectSetUp
	Public frmAboutForm As frmAbout
	Public frmHelpFormCmd As frmHelpMain
	Public helpwin As frmHelpMain
	''' <summary>
	''' Module-wide counters; SetExtent declares its own local i, which shadows this one, so its
	''' loops leave the shared i unchanged.
	''' </summary>
	Public j As Integer
	Public i As Integer
	Public k As Integer
	Public gx_pArryFLs As IArray
	Public gx_pSelLayer As ILayer
	Public gx_vPointID As Object
	''' <summary>
	''' These four dialog globals (selection, caption, description, multi-select mode) are assigned
	''' together by dialogBoxSetting.
	''' </summary>
	Public gx_msh_Sel_DIALOGBOX As mshDIALOGBOX
	Public gx_sDialogDescrip As String
	Public gx_sDialogCaption As String
	Public gx_eMultiSelect As mshLISTBOXMULTI
	Public gx_msh_Sel_BURNIN As mshBURNIN
	Public gx_msh_Sel_LOADDATA As mshLOADDATA
	Public gx_msh_Sel_REDEFINE As mshREDEFINE
	Public gx_msh_Sel_DEFINE_INLET As mshDEFINE_INLET
	Public gx_msh_sel_MASK As mshMASK
	Public gx_bStop As Boolean
	Public gx_bUpdateFlowDef As Boolean
	Public gx_bUpdateStreamlink As Boolean
	Public gx_ePST_WSDProc As mshBUTTON_ID

	'global dictionary object
	Public gxdic As Scripting.IDictionary

	'for starting directory when browsing GIS datasets
	Public gm_startBrowseLoc As String

	Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer 'Constants to pass to the API call
	''' <summary>
	''' The HWND_ values are passed as hWndInsertAfter; SWP_NOSIZE Or SWP_NOMOVE is 3, which tells
	''' SetWindowPos to keep the window's size and position so only its z-order changes.
	''' </summary>
	Public Const HWND_TOPMOST As Short = -1
	Public Const SWP_NOSIZE As Short = &H1S
	Public Const SWP_NOMOVE As Short = &H2S
	Public Const HWND_NOTOPMOST As Short = -2

        Public Function TSTypeIsExit(ByRef sDatabaseName As String) As Boolean
            ' If opening the database or the table raises an error, Resume Next skips the line and
            ' pTable stays Nothing, so the function returns False instead of raising.
            On Error Resume Next

            Dim pTSTypeWorkSpace As IFeatureWorkspace
            Dim pTable As ITable
            pTSTypeWorkSpace = WS_OpenAccessDatabase(sDatabaseName)
            pTable = pTSTypeWorkSpace.OpenTable("TSType")
            If pTable Is Nothing Then
                TSTypeIsExit = False
            Else
                TSTypeIsExit = True
            End If

        End Function
        ''' <summary>
        ''' Most of these enumerations start from their own base value (10, 20, ... 90, 100, 200,
        ''' ... 800, &amp;H1010), so their members do not share numbers; mshDIALOGBOX,
        ''' mshLISTBOXMULTI and mshBUTTON_ID start at 0 or 1 and overlap with each other and with
        ''' mshBURNIN.
        ''' </summary>
        Public Enum mshEDIT_GEOTYPE
            ePOINT_mshEDIT_GEOTYPE = 200
            ePOLY_mshEDIT_GEOTYPE = 201
        End Enum

        Public Enum mshWS_PROGIDTYPE
            eAccessworkspacefactory = 300
            eShapeFileWorkspaceFactory = 301
        End Enum

        Public Enum mshLAYER_DATASOURCE
            ePathName = 400
            eBrowseName = 401
            eDataSetName = 402
            eDataType = 403
        End Enum

        Public Enum mshDATATYPE_OPENLAYER
            ePOINT_mshDATATYPE_OPENLAYER = 60
            eLINE_mshDATATYPE_OPENLAYER = 61
            ePOLY_mshDATATYPE_OPENLAYER = 62
            eRASTER_mshDATATYPE_OPENLAYER = 63
            eSHAPE_mshDATATYPE_OPENLAYER = 64
            eTIN_mshDATATYPE_OPENLAYER = 65
            eALL_mshDATATYPE_OPENLAYER = 66
            eGDB_mshDATATYPE_OPENLAYER = 67
        End Enum

        Public Enum mshGEO_UNIT
            eMETERS_mshGEO_UNIT = 80
            eFEET_mshGEO_UNIT = 81
            eYARDS_mshGEO_UNIT = 82
            eCENTIMETERS = 83
            eINCHES_mshGEO_UNIT = 84
            eKILOMETERS_mshGEO_UNIT = 85
            eMILES_mshGEO_UNIT = 86
            eDECIMAL_DEGREE_mshGEO_UNIT = 87
        End Enum

        Public Enum mshDATATYPE_WORKSPACE
            eRASTER_mshDATATYPE_WORKSPACE = 90
            eSHAPE_mshDATATYPE_WORKSPACE = 91
            eARCINFO_mshDATATYPE_WORKSPACE = 92
            eTABLE_mshDATATYPE_WORKSPACE = 93
            eSDE_mshDATATYPE_WORKSPACE = 94
        End Enum

        ''' <summary>
        ''' The value 13 is not assigned; the ids run from 1 to 12 and then from 14 to 17.
        ''' </summary>
        Public Enum mshBUTTON_ID
            eBTNID_OpenDEM = 1
            eBTNID_Property = 2
            eBTNID_FlowDirAndAcc = 3
            eBTNID_StreamDef = 4
            eBTNID_OpenTable = 5
            eBTNID_AddPoint = 6
            eBTNID_RemoveIOutlet = 7
            eBTNID_Select = 8
            eBTNID_Redefine = 9
            eBTNID_WSDDelin = 10
            eBTNID_SBNParamCalc = 11
            eBTNID_Undo = 12
            eBTNID_AddReservoir = 14
            eBTNID_RemoveReservoir = 15
            eBTNID_EditVertex = 16
            eBTNID_DelineateMask = 17
        End Enum

        ''' <summary>
        ''' Values are grouped by hex block: &amp;H101x are paths and geodatabase, &amp;H102x are
        ''' DEM inputs, &amp;H103x are DEM properties, &amp;H104x are dirty flags, &amp;H106x are
        ''' directories and &amp;H108x are grid paths. They serve as keys into gxdic, as
        ''' StepProgressor shows.
        ''' </summary>
        Public Enum mshPersist
            ePST_txtOpenpath = &H1010 'Watershed and shape file(database) working directory string
            ePST_txtSWATGDB = &H1011 'Full file name of working GeoDatabase
            ePST_txtOutGDB = &H1012 'Full file name of YOUR_OutProject.mdb
            ePST_cboFtrDSN = &H1013 'Target Feature DataSet name of YOUR_OutProject.mdb
            ePST_txtOpenDem = &H1021 'Target DEM full path name
            ePST_txtMask = &H1022 'Mask whole path name
            ePST_txtThresholdArea = &H1023  'Threshold area for generating streams
            ePST_txtBurnIn = &H1024 'Burn_in layer path name
            ePST_cboXYUnit = &H1031 'Target DEM Horizontal unit index
            ePST_cboZUnit = &H1032  'Target DEM Vertical unit index
            ePST_txtCellsize = &H1033  'Target DEM cell size
            ePST_txtCellArea = &H1034 'Target DEM cell area
            ePST_txtAddbyTable = &H1035 'Add reservoir and point source by table full path name
            ePST_SpatRef = &H1036 'Spatial reference string of target DEM
            ePST_WSDToolIsDirty = &H1042
            ePST_FlowDirAccIsDirty = &H1043 'Has user applied fill flowdir and flow
            ePST_StreamDefIsDirty = &H1044  'Has user applied stream definition
            ePST_WSDDelinIsDirty = &H1045 'Has user applied watershed delineation
            ePST_WSDParamIsDirty = &H1046 'Has user applied watershed parameters
            ePST_ProjectSetupIsDirty = &H1047
            ePST_CurProc = &H1051 'Current process message (200 characters_
            ''' <summary>
            ''' This has the same value as ePST_CurProc, so both names read and write one dictionary
            ''' entry. StepProgressor reads an hwnd from that entry.
            ''' </summary>
            ePST_AppRef = &H1051 'Application reference
            ePST_dirProject = &H1061 'The dir in your computer to store the project data
            ePST_dirWatershed = &H1062 'The full path name of the raw GIS data reside directory.
            ePST_dirGrid = &H1063 'The FULL path name of grid workspace directory "grid"
            ePST_dirShape = &H1064 'The FULL path name of gegodatabase workspace directory "shape"
            ePST_dirText = &H1065 'The full path name of text file(out) directory "text"
            ePST_dirTextInOut = &H1066 'The full path name of text file(in&out) directory such as "watr2_std"
            ePST_dirSDEWS = &H1067
            ePST_eventPointAdded = &H1071 'Number of user-added point on current flow network
            ePST_gridStreamlink = &H1081 'Full path of streamlink grid
            ePST_gridTargetDEM = &H1082 'Full path of target DEM grid
            ePST_gridFlowDir = &H1083 'Full path of flowdir grid
            ePST_gridFlowAcc = &H1084 'Full path of flowacc grid
            ePST_gridFillDEM = &H1085
            ePST_gridClipDem = &H1086
            ePST_gridWatershed = &H1087
            ePST_lngMaxThresholdArea = &H1091
        End Enum

        Public Enum mshBURNIN
            eDSN_mshBURNIN = 10
            eRFV1_mshBURNIN = 11
            eRFV3_mshBURNIN = 12
            eNHD_mshBURNIN = 13
        End Enum

        Public Enum mshREDEFINE
            eREDEFINE_OUTLET_mshREDEFINE = 40
            eREDEFINE_INLET_mshREDEFINE = 41
        End Enum

        Public Enum mshDEFINE_INLET
            eDEFINE_POINTSOURCE_mshDEFINE_INLET = 50
            eDEFINE_WATERSHEDDRAIN_mshDEFINE_INLET = 51
        End Enum

        Public Enum mshLOADDATA
            eLOAD_FROM_DISK_mshLOADDATA = 30
            eSELECT_FROM_TOC_mshLOADDATA = 31
        End Enum

        Public Enum mshMASK
            eDISK_mshMASK = 20
            eVIEW_mshMASK = 21
            eMANUAL_mshMASK = 22
        End Enum

        ''' <summary>
        ''' No explicit values, so Single is 0 and Multi is 1.
        ''' </summary>
        Public Enum mshLISTBOXMULTI
            eMultiSelectSingle
            eMultiSelectMulti
        End Enum

        Public Enum mshDIALOGBOX
            eBURNIN_mshDIALOGBOX = 0
            eOPENDATASET_mshDIALOGBOX = 1
            eENUMDATASET_mshDIALOGBOX = 2
            eREDEFINE_mshDIALOGBOX = 3
            eDEFINEINLET_mshDIALOGBOX = 4
            eSHOWRASTERLAYERS_mshDIALOGBOX = 5
            eSHOWFEATURELAYERS_mshDIALOGBOX = 6
            eMASK_mshDIALOGBOX = 7
        End Enum

        Public Enum mshMATH_OPER
            eAdd1 = 500
            eSubtract = 501
            eMultiply = 502
            eDivide = 503
            eInt = 504
            eFloat = 505
        End Enum

        Public Enum mshLOGICAL
            eGreaterThan = 800
            eLessThan = 801
            eEqual = 802
            eGreaterThanEqual = 803
            eLessThanEqual = 804
            eNotEqual = 805
        End Enum

        Public Enum mshSTATISTICS
            eMEAN_mshSTATISTICS = 100
            eMIN_mshSTATISTICS = 101
            eMAX_mshSTATISTICS = 102
            eMEDIUM_mshSTATISTICS = 103
        End Enum

        Public Enum mshDATACONVERT
            eRASTER_TO_POINT_mshDATACONVERT = 70
            eRASTER_TO_LINE_mshDATACONVERT = 71
            eRASTER_TO_POLY_mshDATACONVERT = 72
        End Enum

        Public Enum mshOPERATION
            eSurfaceOp = 700
            eExtractionOp = 701
            eHydrologyOp = 702
            eConversionOp = 703
            eMathOp = 704
            eZoneOp = 705
            eLogicalOp = 706
            eMakeRasterOp = 707
            eConditionalOp = 708
            eRasterDescriptorOp = 709
        End Enum

        ''' <summary>
        ''' Stores the choice in module globals rather than returning it; an omitted eMultiSelect
        ''' resets the mode to single selection.
        ''' </summary>
        Sub dialogBoxSetting(ByRef eSelDialog As mshDIALOGBOX, ByRef sCaption As String, ByRef sDescrip As String, Optional ByRef eMultiSelect As mshLISTBOXMULTI = mshLISTBOXMULTI.eMultiSelectSingle)
            gx_msh_Sel_DIALOGBOX = eSelDialog
            gx_sDialogCaption = sCaption
            gx_sDialogDescrip = sDescrip
            gx_eMultiSelect = eMultiSelect
        End Sub

        Sub saveVariantToDictionary(ByRef pDict As Scripting.IDictionary, ByRef vKey As Object, ByRef vValue As Object)
            ' Scripting.Dictionary.Add raises an error on an existing key, so the old entry is
            ' removed first; the net effect is insert-or-replace.
            If pDict.Exists(vKey) Then
                pDict.Remove(vKey)
            End If
            pDict.Add(vKey, vValue)
        End Sub

        ''' <summary>
        ''' The interval is in milliseconds; the default is 1000, and Short caps it at 32767.
        ''' ShowDialog blocks the caller until the splash form closes.
        ''' </summary>
        Sub mshMsgBox(ByRef sDescrip As String, Optional ByRef iTimeInterval As Short = 1000, Optional ByRef sCaption As String = "Debugging report")
            frmSplash.DefInstance.Timer1.Interval = iTimeInterval
            frmSplash.DefInstance.Text = sCaption
            frmSplash.DefInstance.lblDescrip.Text = sDescrip
            frmSplash.DefInstance.ShowDialog()

        End Sub

        Function TopMost(ByRef f As Form)
            ' Raises the form above non-topmost windows while leaving its size and position
            ' unchanged.
            SetWindowPos(f.Handle.ToInt32, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE)
        End Function

        ''' <summary>
        ''' Returns a new envelope whose edges lie on the target raster's cell boundaries and
        ''' enclose the source extent plus dblMargin, clipped to the raster. On an error, ErrHandler
        ''' is called and Nothing is returned.
        ''' </summary>
        Function SetExtent(ByRef pSrceExtent As IEnvelope, ByRef pTargetR As IRaster, ByRef dblMargin As Double) As IEnvelope
            On Error GoTo L0
            ' Local loop counter for the four edge searches below.
            Dim i As Integer
            Dim pExtent2Envlp As IEnvelope
            Dim pTargetRBandCol As IRasterBandCollection
            Dim pBand As IRasterBand

            Dim pTargetRProps As IRasterProps
            pExtent2Envlp = New EnvelopeClass

            'Retain corners
            pTargetRBandCol = pTargetR
            ' Extent and cell size are read from band 0 only.
            pBand = pTargetRBandCol.Item(0)
            pTargetRProps = pBand

            With pExtent2Envlp
                ' Each target term cancels out, so these four lines only copy the source extent;
                ' the loops below then replace every edge.
                .XMin = pTargetRProps.Extent.XMin + (pSrceExtent.XMin - pTargetRProps.Extent.XMin)
                .YMin = pTargetRProps.Extent.YMin + (pSrceExtent.YMin - pTargetRProps.Extent.YMin)
                .XMax = pTargetRProps.Extent.XMax + (pSrceExtent.XMax - pTargetRProps.Extent.XMax)
                .YMax = pTargetRProps.Extent.YMax + (pSrceExtent.YMax - pTargetRProps.Extent.YMax)
                'Compensate for margin
                'XMax
                i = 0
                ' Walks the right edge inward one cell at a time until it lies within source XMax
                ' plus the margin. Example: raster XMax 1000, cell 30, source XMax 905, margin 10;
                ' 970 and 940 exceed 915, and 910 passes, so i=3 and XMax=910. If the source
                ' already reaches past the raster, i stays 0 and the raster edge is kept.
                Do
                    ' A cell size of zero never meets this test.
                    If pTargetRProps.Extent.XMax - (pTargetRProps.MeanCellSize.X * (i)) <= (pSrceExtent.XMax + dblMargin) Then Exit Do
                    i = i + 1
                Loop
                .XMax = pTargetRProps.Extent.XMax - (pTargetRProps.MeanCellSize.X * (i))
                'XMin
                i = 0
                ' The mirror of the XMax search, moving outward from the raster's left edge.
                ' Example: raster XMin 0, cell 30, source XMin 100, margin 10; the edge must reach
                ' at least 90, so i=3 and XMin=90.
                Do
                    If pTargetRProps.Extent.XMin + (pTargetRProps.MeanCellSize.X * (i)) >= (pSrceExtent.XMin - dblMargin) Then Exit Do
                    i = i + 1
                Loop
                .XMin = pTargetRProps.Extent.XMin + (pTargetRProps.MeanCellSize.X * (i))
                'YMax
                i = 0
                ' The same inward search for the top edge, using the Y cell size, which can differ
                ' from X.
                Do
                    If pTargetRProps.Extent.YMax - (pTargetRProps.MeanCellSize.Y * (i)) <= (pSrceExtent.YMax + dblMargin) Then Exit Do
                    i = i + 1
                Loop
                .YMax = pTargetRProps.Extent.YMax - (pTargetRProps.MeanCellSize.Y * (i))
                'YMin
                i = 0
                Do
                    If pTargetRProps.Extent.YMin + (pTargetRProps.MeanCellSize.Y * (i)) >= (pSrceExtent.YMin - dblMargin) Then Exit Do
                    i = i + 1
                Loop
                .YMin = pTargetRProps.Extent.YMin + (pTargetRProps.MeanCellSize.Y * (i))
            End With
            ' Releases the COM references to the band and its properties; the result envelope is
            ' unaffected.
            pBand = Nothing
            pTargetRBandCol = Nothing
            pTargetRProps = Nothing
            SetExtent = pExtent2Envlp
            Exit Function
L0:
            Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "mcommon", "setExtent", "")


        End Function

        ''' <summary>
        ''' Needs gxdic to hold an ePST_CurProc entry whose object exposes hwnd. The hwnd is read by
        ''' late binding, which Option Strict Off allows, and the progress dialog is parented to
        ''' that window.
        ''' </summary>
        Function StepProgressor(ByRef minRange As Integer, ByRef maxRange As Integer, ByRef stepValue As Integer) As IStepProgressor

            Dim pTrackCancel As ITrackCancel
            pTrackCancel = New CancelTrackerClass
            With pTrackCancel
                .CancelOnClick = True
                ' The cancel tracker lets a click cancel and checks at most every 5000 ms. Only
                ' the progressor is returned, so callers do not get this tracker directly.
                .CheckTime = 5000
            End With
            Dim pProgDlgFact As IProgressDialogFactory
            pProgDlgFact = New ProgressDialogFactoryClass
            Dim pStepProg As IStepProgressor
            pStepProg = pProgDlgFact.Create(pTrackCancel, gxdic.Item(mshPersist.ePST_CurProc).hwnd)
            With pStepProg
                .MinRange = minRange
                .MaxRange = maxRange
                .StepValue = stepValue
            End With
            StepProgressor = pStepProg
        End Function

        ''' <summary>
        ''' Expects the progressor from StepProgressor: the factory's object is cast to
        ''' IProgressDialog2 here, so the same instance is configured and shown.
        ''' </summary>
        Function ProgressDialog(ByRef Title As String, ByRef Descrip As String, ByRef pStepProg As IStepProgressor) As IProgressDialog2
            Dim pProgDialog As IProgressDialog2
            pProgDialog = pStepProg
            With pProgDialog
                .Title = Title
                .Description = Descrip
            End With
            ' The dialog is shown first, then the step progressor's bar is made visible on it.
            pProgDialog.ShowDialog()
            pStepProg.Show()
            ProgressDialog = pProgDialog
        End Function

        ''' <summary>
        ''' Adds one field to the caller's fields collection; no table is created here. Call it once
        ''' per column before the collection is used to create a table.
        ''' </summary>
        Sub CreateSeriesTable(ByRef pFieldsEdit As IFieldsEdit, ByRef sFieldName As String, ByRef lLength As Integer, ByRef eFieldType As esriFieldType)
            Dim pField As IField
            pField = New Field
            With pField
                Dim pFieldEdit As IFieldEdit
                pFieldEdit = pField
                With pFieldEdit
                    .Length = lLength
                    .Name = sFieldName
                    .Type = eFieldType
                End With
                pFieldsEdit.AddField(pField)
            End With
        End Sub

        ''' <summary>
        ''' Removes every graphic element in the focus map, not only labels, then redraws the view
        ''' and its graphics phase so the removal shows at once.
        ''' </summary>
        Sub deleteLabelFeatures(ByRef pApp As IApplication)
            'Delete graphics created for labeling
            Dim pMxDoc As IMxDocument
            Dim pActiveView As IActiveView
            Dim pGraphicsContainer As IGraphicsContainer
            pMxDoc = pApp.Document
            pGraphicsContainer = pMxDoc.FocusMap
            pActiveView = pMxDoc.FocusMap
            pGraphicsContainer.DeleteAllElements()
            pActiveView.Refresh()
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
        End Sub

    Public Sub DeleteFolder(ByVal filename As String)
        Dim fso As New Scripting.FileSystemObject

        ' Asserts full file access to the path for code-access security before the COM delete
        ' runs.
        Dim fio As New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.AllAccess, filename)
        fio.Assert()

        ' With force set to False, FileSystemObject does not delete read-only content and raises
        ' an error instead.
        fso.DeleteFolder(filename$, False)
    End Sub
    Public Sub DeleteFile(ByVal filename As String)
        Dim fso As New Scripting.FileSystemObject

        ' Same permission assertion as DeleteFolder, scoped to this path.
        Dim fio As New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.AllAccess, filename)
        fio.Assert()

        ' FileSystemObject.DeleteFile accepts wildcards in the last path part; with force False,
        ' read-only files raise an error instead of being removed.
        fso.DeleteFile(filename$, False)
    End Sub

End Module
