Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
''' <summary>
''' Shared choice dialog. dialogBoxSetting sets what it offers (gxe_dlgSelected), its caption,
''' description and selection mode; the choice comes back in gxe_loadDataSelected,
''' gxe_maskSelected, gxe_redefineSelected or, for layer lists, gx_pSelLayer and gx_pArryFLs.
''' Cancel sets gxe_dlgSelected to -1 and leaves the result unset.
''' </summary>
Friend Class frmDialogBox
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' One shared instance is reused by every caller through DefInstance, so its fields and list
    ''' carry over between showings.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmDialogBox
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Holds the enum value for each fixed list row, in the same order as the rows, so a selected
    ''' index maps straight to a result; for example, index 1 in the redefine dialog gives
    ''' mxeRedefine_Inlet.
    ''' </summary>
    Private m_lValues() As Integer
    Private m_pLayers As IArray
    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            ' Set only while DefInstance is building a new form, so the constructor registers
            ' itself as the shared instance.
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Public Shared Property DefInstance() As frmDialogBox
        Get
            ' A missing or disposed instance is replaced with a fresh one, so callers never
            ' receive a disposed form.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmDialogBox()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmDialogBox)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ' The one instance is shown again for every question, so the list is filled each time it
    ' becomes visible rather than once in Load.
    Private Sub frmDialogBox_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.VisibleChanged
        Dim lCnt As Integer
        Dim pLayer As ILayer
        ' Hiding also raises VisibleChanged, so the list is rebuilt only when the form appears.
        If Not Me.Visible Then Exit Sub

        Me.Text = gx_sDialogCaption
        lblDescrip.Text = gx_sDialogDescrip
        lstSelect.Items.Clear()
        If gx_eMultiSelect = mxeListBox.mxeListBox_selectMult Then
            lstSelect.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Else
            lstSelect.SelectionMode = System.Windows.Forms.SelectionMode.One
        End If

        ' Clears layer results from any earlier showing, so a fixed-choice dialog cannot hand back
        ' stale layers.
        m_pLayers = Nothing
        gx_pSelLayer = Nothing
        gx_pArryFLs = Nothing
        Select Case gxe_dlgSelected
            Case mxeDlg.mxeDlg_openDataset
                ' Each result is reset to 0 before the user answers, so closing without OK leaves
                ' 0 rather than an earlier answer.
                gxe_loadDataSelected = 0
                lstSelect.Items.AddRange(New String() {"Load from disk", "Select from Map"})
                m_lValues = New Integer() {mxeDataLoad.mxeDataLoad_disk, mxeDataLoad.mxeDataLoad_TOC}
            Case mxeDlg.mxeDlg_mask
                gxe_maskSelected = 0
                lstSelect.Items.AddRange(New String() {"Load from disk", "Select from Map", "Manually delineate"})
                m_lValues = New Integer() {mxeMask.eDISK_mxeMask, mxeMask.eVIEW_mxeMask, mxeMask.eMANUAL_mxeMask}
            Case mxeDlg.mxeDlg_redefine
                gxe_redefineSelected = 0
                lstSelect.Items.AddRange(New String() {"Subbasin outlet", "Inlet of discharging watershed"})
                m_lValues = New Integer() {mxeRedefine.mxeRedefine_Outlet, mxeRedefine.mxeRedefine_Inlet}
            Case mxeDlg.mxeDlg_showRasLyrs
                ' Layer names are added in array order below, so a list index also indexes
                ' m_pLayers.
                m_pLayers = lyr_FindRasterLayers(m_pMap)
            Case mxeDlg.mxeDlg_showFeatLyrs
                m_pLayers = lyr_FindAllFeatureLayers(m_pMap, esriGeometryType.esriGeometryPolyline)
            Case mxeDlg.mxeDlg_showFeatLyrsPoly
                m_pLayers = lyr_FindAllFeatureLayers(m_pMap, esriGeometryType.esriGeometryPolygon)
        End Select

        If Not m_pLayers Is Nothing Then
            For lCnt = 0 To m_pLayers.Count - 1
                pLayer = m_pLayers.Element(lCnt)
                lstSelect.Items.Add(pLayer.Name)
            Next lCnt
        End If
        ' Preselecting the first row lets OK return a choice even if the user never clicks the
        ' list.
        If lstSelect.Items.Count > 0 Then lstSelect.SelectedIndex = 0
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim lIdx As Integer
        lIdx = lstSelect.SelectedIndex
        ' SelectedIndex is -1 only when nothing is selected; in that case OK closes without
        ' setting any result.
        If lIdx <> -1 Then
            Select Case gxe_dlgSelected
                Case mxeDlg.mxeDlg_openDataset
                    gxe_loadDataSelected = m_lValues(lIdx)
                Case mxeDlg.mxeDlg_mask
                    gxe_maskSelected = m_lValues(lIdx)
                Case mxeDlg.mxeDlg_redefine
                    gxe_redefineSelected = m_lValues(lIdx)
                Case Else
                    ' Layer lists: every chosen layer goes into gx_pArryFLs, the first also into
                    ' gx_pSelLayer.
                    gx_pArryFLs = New ESRI.ArcGIS.esriSystem.Array
                    ' Reuses lIdx as the loop variable, so every selected layer is copied, not
                    ' just the one read above.
                    For Each lIdx In lstSelect.SelectedIndices
                        gx_pArryFLs.Add(m_pLayers.Element(lIdx))
                    Next
                    ' Element(0) is safe here because lIdx <> -1 guarantees at least one selected
                    ' index.
                    gx_pSelLayer = gx_pArryFLs.Element(0)
            End Select
        End If
        ' OK leaves gxe_dlgSelected unchanged; that is what tells callers it differs from Cancel.
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' -1 marks a cancelled dialog; the result variables keep the values reset when the form
        ' was shown.
        gxe_dlgSelected = -1
        Me.Close()
    End Sub
End Class
