' Declares a Windows Forms dialog with three tab pages, for land use, soil data and slope, each
' holding browse buttons, field combo boxes, lookup and reclassify buttons and a flex grid. The
' fields below are the form's controls and its per-tab reclassification flags, and the constructor
' builds the controls before any of them can be used. Dispose releases the designer's component
' container before handing off to the base form.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst

Partial Friend Class frmLULS
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control is declared WithEvents so that event handlers can attach to it with Handles
    ''' clauses; the fields declared Public can also be reached from outside the assembly.
    ''' </summary>
    Friend WithEvents cmdOverlay As System.Windows.Forms.Button
    Friend WithEvents SSTabl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabLandUse As System.Windows.Forms.TabPage
    Friend WithEvents TabSoilData As System.Windows.Forms.TabPage
    Public WithEvents cmdOpen1 As System.Windows.Forms.Button
    Friend WithEvents lblLUGrid As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbGFields As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK5 As System.Windows.Forms.Button
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdLookUpLU As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdReclassify As System.Windows.Forms.Button
    Friend WithEvents lblSoilsGrid As System.Windows.Forms.Label
    Public WithEvents cmdOpen4 As System.Windows.Forms.Button
    Friend WithEvents cmdOK6 As System.Windows.Forms.Button
    Friend WithEvents cmbGFields2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdLookUpLS As System.Windows.Forms.Button
    Friend WithEvents cmdReclassify2 As System.Windows.Forms.Button
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Friend WithEvents Frame7 As System.Windows.Forms.GroupBox
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents c As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The flex grids are ActiveX interop wrappers rather than native Windows Forms controls, so
    ''' they go through the COM interop host.
    ''' </summary>
    Friend WithEvents FlexGridLU As AxMSFlexGridLib.AxMSFlexGrid
    Friend WithEvents FlexGridSoils As AxMSFlexGridLib.AxMSFlexGrid
    Public WithEvents frame5 As System.Windows.Forms.GroupBox
    Friend WithEvents TabSlope As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSlpClass As System.Windows.Forms.Label
    Friend WithEvents cboClasses As System.Windows.Forms.ComboBox
    Friend WithEvents FlexGridSlope As AxMSFlexGridLib.AxMSFlexGrid
    Friend WithEvents grpSlopeClass As System.Windows.Forms.GroupBox
    Friend WithEvents optSingle As System.Windows.Forms.RadioButton
    Friend WithEvents optMulti As System.Windows.Forms.RadioButton
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboClass As System.Windows.Forms.ComboBox
    Friend WithEvents txtUpLimit As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdReclassSlp As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblMed As System.Windows.Forms.Label
    Friend WithEvents lblMen As System.Windows.Forms.Label
    Friend WithEvents cmdMissingLu As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents chkFullHru As System.Windows.Forms.CheckBox
    Friend WithEvents chkReport As System.Windows.Forms.CheckBox

#Region "Class variables/Structures"
    'form variables/structures
    Private Shared m_vb6FormDefInstance As frmLULS
    ''' <summary>
    ''' Being Shared, this flag and the instance field above hold one value for all frmLULS objects,
    ''' not one per form.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    Public bReclassLU As Boolean 'True- form has been refreshed (SWAT table looked up) Don't refresh  False- extract classes
    ''' <summary>
    ''' Like bReclassLU, these Public flags start as False when the form is created and change only
    ''' when other code assigns them, one flag per tab.
    ''' </summary>
    Public bReclassLS As Boolean
    Public bReclassSlope As Boolean
    Private m_ParentHWND As Integer
    Private m_strHelpItem As String
#End Region
#Region "Context help variables to TforSWAT.chm"
    ''' <summary>
    ''' The help menu item is created by its field initializer, which runs after MyBase.New and
    ''' before InitializeComponent, so it already exists when the designer code runs.
    ''' </summary>
    Private m_HelpItem As New System.Windows.Forms.MenuItem
    Private m_HelpItemLoc As String
#End Region

#Region "initialization code"

    ''' <summary>
    ''' All the control fields are Nothing until InitializeComponent has run, so no control may be
    ''' touched before this constructor completes.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, that is on an explicit
        ' Dispose call and not from the finalizer, and only if the container was ever created.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own window resources are always
        ' released.
        MyBase.Dispose(disposing)
    End Sub

#End Region
End Class
