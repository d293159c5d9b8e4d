' Declares the main form's controls and the state that the form's members share. That state covers
' map layers, geodatasets, workspaces, Spatial Analyst operators, spatial references and grid
' measurements, all held in private or public instance fields that start empty until assigned. The
' constructor builds the controls through InitializeComponent, and Dispose releases the component
' container before the base form tears down its window.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Shared, so one slot exists for the whole application domain rather than one per form
	''' instance; it is Nothing until assigned.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmMain

	''' <summary>
	''' Shared flag that starts as False.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' VB runs field initializers such as the New MenuItem below after MyBase.New and before
	''' InitializeComponent, so control fields stay Nothing until that call returns.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True on an explicit Dispose call and False when run from the finalizer;
		' managed components are released only in the first case.
		If Disposing Then
			' components stays Nothing when the form has no container-owned components, so the
			' check avoids a NullReferenceException.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Runs whatever the value of Disposing, so the base form always releases its own
		' resources.
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets methods bind to this control's events through Handles clauses; ToolTip1
	''' above lacks it, so it cannot be bound that way.
	''' </summary>
	Public WithEvents Frame10 As System.Windows.Forms.GroupBox
	Public WithEvents cmdCalSubbainParam As System.Windows.Forms.Button
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Frame13 As System.Windows.Forms.GroupBox
	Public WithEvents cmdResvAdd As System.Windows.Forms.Button
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents grpRes As System.Windows.Forms.GroupBox
	Public WithEvents frmCalculateParam As System.Windows.Forms.GroupBox
	Public WithEvents cmdDelineateWatershed As System.Windows.Forms.Button
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Frame15 As System.Windows.Forms.GroupBox
	Public WithEvents cmdUndo As System.Windows.Forms.Button
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Frame12 As System.Windows.Forms.GroupBox
	Public WithEvents cmdSelect As System.Windows.Forms.Button
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame11 As System.Windows.Forms.GroupBox
	Public WithEvents frmMainWatershed As System.Windows.Forms.GroupBox
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdRemove As System.Windows.Forms.Button
	Public WithEvents cmdRedefine As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Frame8 As System.Windows.Forms.GroupBox
	Public WithEvents cmdOpenTable As System.Windows.Forms.Button
	Public WithEvents txtAddByTable As System.Windows.Forms.TextBox
	Public WithEvents frmOutletDefinition As System.Windows.Forms.GroupBox
	Public WithEvents _optStreamDef_1 As System.Windows.Forms.RadioButton
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents grpPreDef As System.Windows.Forms.GroupBox
	Public WithEvents _optStreamDef_0 As System.Windows.Forms.RadioButton
	Public WithEvents txtThresholdArea As System.Windows.Forms.TextBox
	Public WithEvents lblSubs As System.Windows.Forms.Label
	Public WithEvents lblOutlets As System.Windows.Forms.Label
	Public WithEvents chkTopoRpt As System.Windows.Forms.CheckBox
	Public WithEvents chkSkipLongPath As System.Windows.Forms.CheckBox
	Public WithEvents chkSkipStrCheck As System.Windows.Forms.CheckBox
	Public WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
#End Region 
	''' <summary>
	''' Keeping the document-open delegate in a field leaves the same instance at hand for
	''' RemoveHandler, which needs an equal delegate to detach.
	''' </summary>
	Private dOpenDocE As IDocumentEvents_OpenDocumentEventHandler
    ''' <summary>
    ''' Counters start at 0.
    ''' </summary>
    Private cntSourceDem As Integer
	Private cntMask As Integer
	''' <summary>
	''' Both tables are Nothing until created with New, so a lookup before then throws.
	''' </summary>
	Public bRasterInGDB As Hashtable
    Private bRasterInGrid As Hashtable
	''' <summary>
	''' Distinct from m_pEditor below, which holds the ArcGIS editor interface rather than an
	''' SWEditor.
	''' </summary>
	Private m_pCEditor As SWEditor
    Private m_pEditor As ESRI.ArcGIS.Editor.IEditor
    Private m_sdemrl As ESRI.ArcGIS.Carto.IRasterLayer
    Private m_maskrl As ESRI.ArcGIS.Carto.IRasterLayer
    Private m_dsrl As ESRI.ArcGIS.Carto.IRasterLayer
    Private m_tdemrl As ESRI.ArcGIS.Carto.IRasterLayer
    Private m_burndemrl As ESRI.ArcGIS.Carto.IRasterLayer
    Private m_farl As ESRI.ArcGIS.Carto.IRasterLayer
    Private m_sdemgds As ESRI.ArcGIS.Geodatabase.IGeoDataset
    Private m_burnDemgds As ESRI.ArcGIS.Geodatabase.IGeoDataset
    Private m_tdemgds As ESRI.ArcGIS.Geodatabase.IGeoDataset
	Private m_pFGgds As ESRI.ArcGIS.Geodatabase.IGeoDataset
	Private m_pFAgds As ESRI.ArcGIS.Geodatabase.IGeoDataset
	Private m_pFDgds As ESRI.ArcGIS.Geodatabase.IGeoDataset
	Private m_pSLgds As ESRI.ArcGIS.Geodatabase.IGeoDataset
	Private m_pOutletTrue As ESRI.ArcGIS.Geodatabase.IGeoDataset
	Private m_pWSDGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
    Private m_pOutletOnlyGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
	Private m_pClipDEMGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
    Private m_pSR As ESRI.ArcGIS.Geometry.ISpatialReference
    Private m_pPCS As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem
    Private m_pGCS As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem
    ''' <summary>
    ''' These Double values start at 0, so arithmetic that divides by them before they are set
    ''' yields Infinity or NaN instead of raising an error.
    ''' </summary>
    Public m_dblCellsize As Double
    Public m_dblXYUnit As Double
	Private m_dblZUnit As Double
    Private m_dblCellArea As Double
    ''' <summary>
    ''' Integer here is 32-bit, so counts above 2,147,483,647 overflow.
    ''' </summary>
    Private m_lRowCount As Integer
    Private m_lColCount As Integer
	Private m_lngThreshold As Integer
    ''' <summary>
    ''' Workspaces and datasets start as Nothing; each must be opened before layers or rasters are
    ''' read through it.
    ''' </summary>
    Private m_pHydroFDS As ESRI.ArcGIS.Geodatabase.IFeatureDataset
    Private m_pFGDBWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
    Private m_pRGDBWS As ESRI.ArcGIS.Geodatabase.IRasterWorkspaceEx
    Public m_pGridWS As ESRI.ArcGIS.Geodatabase.IWorkspace
    Public m_pShapeWS As ESRI.ArcGIS.Geodatabase.IWorkspace
    Public m_pWS As SWWorkspace
    Public m_pTempWS As ESRI.ArcGIS.Geodatabase.IWorkspace
    Private m_pWSDFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Private m_pHJFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Private m_pHEFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Private m_pBSNFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Private m_pILFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Private m_pMPFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Private m_pMPSWATFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Private m_pDSFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Private m_pMaskFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Private m_pUDWSDFL As ESRI.ArcGIS.Carto.IFeatureLayer
    ''' <summary>
    ''' Operator and environment references start as Nothing and have to be created before any
    ''' hydrology, conversion or extraction call.
    ''' </summary>
    Private m_pHydroOp As ESRI.ArcGIS.SpatialAnalyst.IHydrologyOp
    Private m_pConvOp As ESRI.ArcGIS.GeoAnalyst.IConversionOp
    Private m_pExtrOp As ESRI.ArcGIS.SpatialAnalyst.IExtractionOp
    Private m_pRAEnv As ESRI.ArcGIS.GeoAnalyst.IRasterAnalysisEnvironment
    Private m_pEnv As ESRI.ArcGIS.Geometry.IEnvelope
	''' <summary>
	''' Boolean flags default to False; the two below are set to False explicitly, to the same
	''' effect.
	''' </summary>
	Private bolSubParms As Boolean
    Private m_bInlandExist As Boolean
	Private m_sStartBrowseLoc As String
	Private bolResAdded As Boolean = False
	Private bolResDeleted As Boolean = False
	''' <summary>
	''' The help strings start as "" rather than Nothing, so string comparisons on them work before
	''' assignment.
	''' </summary>
	Private m_strHelpItem As String = ""
	''' <summary>
	''' Created by the field initializer, so this menu item exists before InitializeComponent runs.
	''' </summary>
	Private m_HelpItem As New System.Windows.Forms.MenuItem
	Private m_HelpItemLoc As String = ""
End Class
