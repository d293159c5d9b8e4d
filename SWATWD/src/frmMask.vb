Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Editor
''' <summary>
''' Manual mask: Draw hands the map to the Mask tool (SWAT_WD.Mask), which draws the polygon and
''' passes its layer back through MaskFeatureLayer. OK turns the polygon into the "Mask" grid of
''' the main form; Cancel drops it.
''' </summary>
Friend Class frmMask
    Inherits System.Windows.Forms.Form
    Private Shared m_vb6FormDefInstance As frmMask
    Private Shared m_InitializingDefInstance As Boolean
    Private m_pApp As IApplication
    Private m_pMaskFL As IFeatureLayer
    Private m_pEditor As IEditor
    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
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
    Public Shared Property DefInstance() As frmMask
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmMask()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmMask)
            m_vb6FormDefInstance = Value
        End Set
    End Property
    Public Sub init(ByRef pApp As IApplication)
        m_pApp = pApp
        m_pMaskFL = Nothing
        cmdOK.Enabled = False
    End Sub

    ''' <summary>
    ''' The polygon layer the Mask tool has just drawn.
    ''' </summary>
    Public WriteOnly Property MaskFeatureLayer() As IFeatureLayer
        Set(ByVal value As IFeatureLayer)
            m_pMaskFL = value
            cmdOK.Enabled = True
        End Set
    End Property

    Public WriteOnly Property Editor() As IEditor
        Set(ByVal value As IEditor)
            m_pEditor = value
        End Set
    End Property

    Public Function GetEditor() As IEditor
        GetEditor = m_pEditor
    End Function

    Private Sub cmdDraw_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDraw.Click
        Dim pMxDoc As IMxDocument
        Dim pCmdItem As ICommandItem
        Dim tmpUID As UID
        On Error GoTo ErrHandler

        ' Drawing again replaces the polygon drawn before.
        If Not m_pMaskFL Is Nothing Then
            pMxDoc = m_pApp.Document
            pMxDoc.FocusMap.DeleteLayer(m_pMaskFL)
            m_pMaskFL = Nothing
            cmdOK.Enabled = False
        End If

        tmpUID = New UID
        m_pApp.CurrentTool = Nothing
        tmpUID.Value = "SWAT_WD.Mask"
        pCmdItem = m_pApp.Document.CommandBars.Find(tmpUID, False, False)
        m_pApp.CurrentTool = pCmdItem
        ' The form steps aside while the user draws; the Mask tool shows it again.
        Me.Close()
        Exit Sub
ErrHandler:
        ErrHandler(Err.Number, Err.Description, "frmMask", "cmdDraw_Click", gxerl)
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim pMxDoc As IMxDocument
        Dim pFcDesc As IFeatureClassDescriptor
        Dim pRAEnv As IRasterAnalysisEnvironment
        Dim pConvOp As IConversionOp
        Dim pDemRaster As IRaster
        Dim pMaskGDS As IGeoDataset
        Dim sName As String
        On Error GoTo ErrHandler

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        pMxDoc = m_pApp.Document
        ' The polygon is converted on the DEM's cells and extent into a GRID in the grid
        ' workspace, as the other mask options store their copy.
        pFcDesc = New FeatureClassDescriptor
        pFcDesc.Create(m_pMaskFL.FeatureClass, Nothing, m_pMaskFL.FeatureClass.OIDFieldName)
        pDemRaster = frmMainForm.SourceDEMGDS
        pConvOp = setRAOperator(mxeSAOp.mxeSAOpCVS, pRAEnv, pDemRaster, frmMainForm.m_pGridWS)
        sName = ws_uniqueFilename(frmMainForm.m_pGridWS.PathName, "Mask", "")
        pMaskGDS = pConvOp.ToRasterDataset(pFcDesc, "GRID", frmMainForm.m_pGridWS, sName).CreateDefaultRaster

        frmMainForm.MaskRasterLayer = lyr_create(m_pApp, pMaskGDS, "Mask", True, False)
        frmMainForm.txtMask.Text = lyr_dataSource(frmMainForm.MaskRasterLayer, mxeDTNameType.mxeDTNameTypeFullName)
        ' Only the "Mask" grid stays in the map.
        pMxDoc.FocusMap.DeleteLayer(m_pMaskFL)
        m_pMaskFL = Nothing
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        pMxDoc.ActiveView.Refresh()
        pMxDoc.UpdateContents()
        Me.Close()
        frmMainForm.Show()
        Exit Sub
ErrHandler:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ErrHandler(Err.Number, Err.Description, "frmMask", "cmdOK_Click", gxerl)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Dim pMxDoc As IMxDocument
        ' A drawn polygon is dropped, together with the path the Mask tool put in the main form.
        If Not m_pMaskFL Is Nothing Then
            pMxDoc = m_pApp.Document
            pMxDoc.FocusMap.DeleteLayer(m_pMaskFL)
            m_pMaskFL = Nothing
            frmMainForm.txtMask.Text = ""
            pMxDoc.ActiveView.Refresh()
        End If
        Me.Close()
        frmMainForm.Show()
    End Sub
End Class
