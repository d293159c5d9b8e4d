' Holds the state that the SWAT HRU tools share, as public module members. This covers workspace
' and geodatabase paths, open form instances, database connections, ArcObjects layers, tables and
' rasters, and the flags and counters that one step sets and a later step reads. A VB module's
' members are shared and last as long as the loaded code, so every value here stays until code
' overwrites it, and a later run can see values left by an earlier one. The enums give fixed
' integer codes for persisted settings, data conversion kinds and workspace factory kinds.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geometry
Imports System.Drawing.Printing
Imports System.Object

Module LULSvariables

    Public Const COMMAND_CATEGORY = "&SWAT Tools"
    Public Const THIS_PROJECT = "SWAT_HRUs"
    Public strSWATAppPath As String
#Region " Variables "


    Public m_wsnProject As String
    Public m_wsnOutGDB As String
    Public m_wsnRasGDB As String
    Public m_wsnSwatGDB As String

    Public m_wsnGrid As String
    Public m_wsnText As String
    Public m_wsnTextInOut As String 'ArcSWAT Text Directory
    ''' <summary>
    ''' These defaults name the watershed and clipped DEM grids, so code that reads them before any
    ''' assignment gets these names.
    ''' </summary>
    Public m_wsnWshdGrid As String = "Watershed"
    Public m_wsnClipDemGrid As String = "ClipDem"

    Public m_dblZUnit As Double

    ''' <summary>
    ''' Both hashtables start as Nothing, and code must create them before adding entries or reading
    ''' keys, or the call fails with a null reference.
    ''' </summary>
    Public htGridStmuid As Hashtable
    Public htGridMuid As Hashtable

    Public helpwin As frmHelpMain

    Public frmLuSoils As frmLULS
    Public frmHRUsForm As frmHRUs
    Public frmSelLuForm As frmSelLu
    Public frmSelMissingLuForm As frmSelMissingLu
    Public frmReportForm As frmHruReports

    Public frmChoose0aForm As frmChoose0_a
    Public frmChoose0a1Form As frmChoose0_a_1
    Public frmChoose1Form As frmChoose1
    Public frmChoose1aForm As frmChoose1_a
    Public frmChoose3Form As frmChoose3

    Public gx_ErrorLine As String

    Public gxdicHru As Scripting.IDictionary

    Public pMemRelFact As IMemoryRelationshipClassFactory
    Public pRelClass As IRelationshipClass
    Public pDispRC As IDisplayRelationshipClass

    ''' <summary>
    ''' Every caller shares these connections, so closing or disposing one affects all code that
    ''' uses it afterwards.
    ''' </summary>
    Public cnSwatInput As OleDb.OleDbConnection
    Public cnSwatParam As OleDb.OleDbConnection


#End Region

    ''' <summary>
    ''' A member with no value takes the previous value plus one, so cboZUnit through txtAddbyTable
    ''' are 4146 to 4149 and the members after WSDToolIsDirty run 4163 to 4167. CurProc and AppRef
    ''' both equal 4177, so converting 4177 back to a name cannot tell them apart.
    ''' </summary>
    Public Enum mshPersist
        ePST_cboXYUnit = 4145
        ePST_cboZUnit
        ePST_txtCellsize
        ePST_txtCellArea
        ePST_txtAddbyTable
        ePST_WSDToolIsDirty = 4162
        ePST_FlowDirAccIsDirty
        ePST_StreamDefIsDirty
        ePST_WSDDelinIsDirty
        ePST_WSDParamIsDirty
        ePST_ProjectSetupIsDirty
        ePST_CurProc = 4177
        ePST_AppRef = 4177  'Obsolete
    End Enum

    ''' <summary>
    ''' The codes are 70, 71 and 72 in the order listed.
    ''' </summary>
    Public Enum mshDATACONVERT
        eRASTER_TO_POINT_mshDATACONVERT = 70
        eRASTER_TO_LINE_mshDATACONVERT
        eRASTER_TO_POLY_mshDATACONVERT
    End Enum

    ''' <summary>
    ''' The codes are 300 and 301 in the order listed.
    ''' </summary>
    Public Enum mshWS_PROGIDTYPE
        eAccessworkspacefactory = 300
        eShapeFileWorkspaceFactory
    End Enum

    Public m_pApp As ESRI.ArcGIS.Framework.IApplication

    Public subBDict As Scripting.Dictionary
    Public MinMaxPercLU As Double

    Public sMergedShpName As String
    Public sTableLUJoinName As String
    Public sTableLSJoinName As String
    Public sLandSoilLyrName As String
    Public sSelected As String
    Public lNumberOfLUClasses As Int32
    Public bFinishedOverlay As Boolean
    Public sLandUseLyrName As String
    Public sTablesLocation As String
    Public sWshdShpName As String
    Public g_LUPath As String
    Public bWsdDel As Boolean
    Public sLandSlopeLyrName As String
    Public sMissingLandUse As String
    Public sPointType As String
    Public pPolygonFeatClass As IFeatureClass
    Public pMergeFClass As IFeatureClass
    Public pConversionLayer As IRasterLayer

    Public bTransFeatGrid As Boolean
    Public bHRUflag As Boolean
    Public sSoilOption As String

    Public blnHrusEnd As Boolean
    Public pCSelection As String
    Public pCSelection2 As String
    Public pJoinCVAT As ITable
    Public pJoinCVAT2 As ITable
    Public sLandName As String
    Public bPGDBdisk As Boolean
    Public inputArray As ESRI.ArcGIS.esriSystem.IArray
    Public AttTablesArray As IArray
    Public bResample As Boolean
    Public bFlag2 As Boolean
    Public pGeneralRaster As IRaster
    Public sCaseType As String
    Public StrFileName As String
    Public arrayFields As IArray

    Public sMergesLocation As String
    Public sMergedGridsName As String
    Public pRasAnEnv As IRasterAnalysisEnvironment

    ''' <summary>
    ''' Area totals start at zero and nothing here resets them, so code that adds into them must
    ''' clear them first or a new run includes earlier sums.
    ''' </summary>
    Public dArea As Double = 0
    Public dDEMCellSize As Double
    Public dblXYFactor As Double
    Public dblAreaFactor As Double

    Public gm_pDicDSN As System.Collections.IDictionary

    Public dOverlapArea As Double = 0

    Public pStTable As IStandaloneTable
    Public pSWTable As ITable
    Public sSortField As String
    Public lDescrip As Int32
    Public lCode As Int32

    Public iCellRow As Integer
    Public iCellCol As Integer

    Public iCellRow2 As Integer
    Public iCellCol2 As Integer

    Public Counter As Integer

    ''' <summary>
    ''' Stays False until code sets it, and keeps its last value across runs.
    ''' </summary>
    Public bFullHru As Boolean = False

End Module
