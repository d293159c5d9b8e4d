' Exposes the main form's shared state: a default instance that is rebuilt on demand, plus
' properties that hand out the rasters, feature layers, workspaces and geoprocessing objects held
' in the form's m_ fields. Most accessors wrap a single field read or write in an On Error handler
' that shows a message box and then falls through with the type's default value. Clearing the
' project-setup entry in gxdic makes the next DefInstance read build a fresh form. The two click
' handlers close or minimize the windows.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Framework
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Lazily creates the single shared form, replacing it when it is missing, disposed or
	''' invalidated through gxdic.
	''' </summary>
	Public Shared Property DefInstance() As frmMain
		Get
			' A missing dirty-project-setup entry discards the cached form even while it is still
			' open, so the next check always builds a new one.
			If gxdic.Item(mxePST.ePST_dirtyProjectSetup) Is Nothing Then
				m_vb6FormDefInstance = Nothing
			End If
			' A disposed form, such as one closed by CmdExit_ClickEvent, is also replaced rather
			' than returned.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' m_InitializingDefInstance is True only for the duration of the constructor call
                ' and is reset to False immediately afterwards.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmMain()
                m_InitializingDefInstance = False
                ' Passes True for the same gxdic key whose Nothing value made the first check
                ' discard the cached form.
                persistvar(gxdic, mxePST.ePST_dirtyProjectSetup, True)
			End If
            ' Assigning to the property name sets the Get result in VB style.
            DefInstance = m_vb6FormDefInstance
		End Get
		Set
			' Replaces the cache directly without touching gxdic; assigning Nothing makes the next
			' read construct a new form.
			m_vb6FormDefInstance = Value
		End Set
	End Property

    ''' <summary>
    ''' Only wires up the form's events through SetupEvents; m_pApp is not assigned here, so App
    ''' returns whatever that field already holds.
    ''' </summary>
    Public Sub init(ByRef pApp As IApplication)
        Call SetupEvents()
    End Sub

    Public ReadOnly Property DemCellSize() As Double
        Get
            ' If the read raises, the handler shows the message and the property returns 0, the
            ' Double default, because no result was assigned.
            On Error GoTo ErrHandler

            DemCellSize = m_dblCellsize

            Exit Property
ErrHandler:
            MsgBox("DemCellsize:" & Err.Description)
        End Get

    End Property

    ''' <summary>
    ''' RasterAnalEnv, GridWorkspace, ConvOp and ShapeWorkspace are plain pass-throughs with no
    ''' error handling; they store whatever is assigned, Nothing included.
    ''' </summary>
    Public Property RasterAnalEnv() As IRasterAnalysisEnvironment
        Get
            RasterAnalEnv = m_pRAEnv
        End Get

        Set(ByVal value As IRasterAnalysisEnvironment)
            m_pRAEnv = value
        End Set
    End Property

    Public Property GridWorkspace() As IWorkspace
        Get
            GridWorkspace = m_pGridWS
        End Get
        Set(ByVal value As IWorkspace)
            m_pGridWS = value
        End Set
    End Property

    Public Property ConvOp() As IConversionOp
        Get
            ConvOp = m_pConvOp
        End Get
        Set(ByVal value As IConversionOp)
            m_pConvOp = value
        End Set
    End Property

    Public Property ShapeWorkspace() As IWorkspace
        Get
            ShapeWorkspace = m_pShapeWS
        End Get
        Set(ByVal value As IWorkspace)
            m_pShapeWS = value
        End Set
    End Property

    ''' <summary>
    ''' WatershedRaster and SubbasinsGDS both read m_pWSDGDS, so they always return the same object.
    ''' </summary>
    Public ReadOnly Property OutletOnly() As IGeoDataset
        Get
            OutletOnly = m_pOutletOnlyGDS
        End Get
    End Property
    Public ReadOnly Property WatershedRaster() As IGeoDataset
        Get
            WatershedRaster = m_pWSDGDS
        End Get
    End Property

    Public ReadOnly Property App() As IApplication
        Get
            On Error GoTo ErrHandler
            App = m_pApp
            Exit Property
ErrHandler:
            MsgBox("App:" & Err.Description)
        End Get

    End Property

    ''' <summary>
    ''' On an error the Get shows the message and returns Nothing. In the setter, clearing value
    ''' afterwards affects only the local parameter because it is passed ByVal, so the stored layer
    ''' is kept.
    ''' </summary>
    Public Property SourceDemRasterLayer() As IRasterLayer
        Get
            On Error GoTo ErrHandler
            SourceDemRasterLayer = m_sdemrl
            Exit Property
ErrHandler:
            MsgBox("SourceDemRasterLayer:" & Err.Description)
        End Get

        Set(ByVal value As IRasterLayer)
            On Error GoTo ErrHandler
            m_sdemrl = value
            value = Nothing

            Exit Property
ErrHandler:
            MsgBox("SourceDemRasterLayer:" & Err.Description)
        End Set
    End Property

    Public Property TargetDemRasterLayer() As IRasterLayer
        Get
            On Error GoTo ErrHandler
            TargetDemRasterLayer = m_tdemrl
            Exit Property
ErrHandler:
            MsgBox("TargetDemRasterLayer:" & Err.Description)
        End Get

        Set(ByVal value As IRasterLayer)
            On Error GoTo ErrHandler
            m_tdemrl = value
            value = Nothing

            Exit Property
ErrHandler:
            MsgBox("TargetDemRasterLayer:" & Err.Description)
        End Set
    End Property

    Public Property MaskRasterLayer() As IRasterLayer
        Get
            On Error GoTo ErrHandler
            MaskRasterLayer = m_maskrl
            Exit Property
ErrHandler:
            MsgBox("Mask RasterLayer:" & Err.Description)
        End Get

        Set(ByVal value As IRasterLayer)
            On Error GoTo ErrHandler
            m_maskrl = value
            value = Nothing

            Exit Property
ErrHandler:
            MsgBox("Mask RasterLayer:" & Err.Description)
        End Set
    End Property


    ''' <summary>
    ''' Source and target DEM handlers share the "DEM:" prefix, so the message alone does not tell
    ''' which of the two failed.
    ''' </summary>
    Public Property SourceDEMGDS() As IGeoDataset
        Get
            On Error GoTo ErrHandler
            SourceDEMGDS = m_sdemgds
            Exit Property
ErrHandler:
            MsgBox("DEM:" & Err.Description)
        End Get

        Set(ByVal value As IGeoDataset)
            On Error GoTo ErrHandler
            m_sdemgds = value

            Exit Property
ErrHandler:
            MsgBox("DEM:" & Err.Description)
        End Set
    End Property

    Public Property TargetDEMGDS() As IGeoDataset
        Get
            On Error GoTo ErrHandler
            TargetDEMGDS = m_tdemgds
            Exit Property
ErrHandler:
            MsgBox("DEM:" & Err.Description)
        End Get

        Set(ByVal value As IGeoDataset)
            On Error GoTo ErrHandler
            m_tdemgds = value

            Exit Property
ErrHandler:
            MsgBox("DEM:" & Err.Description)
        End Set
    End Property

    ''' <summary>
    ''' Read-only: the clipped DEM is set only by code inside the form that assigns m_pClipDEMGDS.
    ''' </summary>
    Public ReadOnly Property ClipDEMGDS() As IGeoDataset
        Get
            On Error GoTo ErrHandler
            ClipDEMGDS = m_pClipDEMGDS
            Exit Property
ErrHandler:
            MsgBox("ClipDEM:" & Err.Description)
        End Get

    End Property
    ''' <summary>
    ''' Unlike ClipDEMGDS, FlowDirection, FlowAccumulation and Streamlink, this raster can be
    ''' replaced from outside the form.
    ''' </summary>
    Public Property BurnedDEMGDS() As IGeoDataset
        Get
            On Error GoTo ErrHandler
            BurnedDEMGDS = m_burnDemgds
            Exit Property
ErrHandler:
            MsgBox("Burned DEM:" & Err.Description)
        End Get

        Set(ByVal value As IGeoDataset)
            On Error GoTo ErrHandler
            m_burnDemgds = value

            Exit Property
ErrHandler:
            MsgBox("Burned DEM:" & Err.Description)
        End Set
    End Property

    Public ReadOnly Property FlowDirection() As IGeoDataset
        Get
            On Error GoTo ErrHandler
            FlowDirection = m_pFDgds
            Exit Property
ErrHandler:
            MsgBox("FlowDirection:" & Err.Description)
        End Get

    End Property
    Public ReadOnly Property FlowAccumulation() As IGeoDataset
        Get
            On Error GoTo ErrHandler
            FlowAccumulation = m_pFAgds
            Exit Property
ErrHandler:
            MsgBox("FlowAccumulation:" & Err.Description)
        End Get

    End Property
    ''' <summary>
    ''' HydroJunction, HydroEdge, MonitoringPoint, Inland, Basin and Subbasins expose feature layers
    ''' read-only; their fields change only through code that assigns them directly.
    ''' </summary>
    Public ReadOnly Property HydroJunction() As IFeatureLayer
        Get
            On Error GoTo ErrHandler
            HydroJunction = m_pHJFL
            Exit Property
ErrHandler:
            MsgBox("HydroJunction:" & Err.Description)
        End Get

    End Property

    Public ReadOnly Property HydroEdge() As IFeatureLayer
        Get
            On Error GoTo ErrHandler
            HydroEdge = m_pHEFL
            Exit Property
ErrHandler:
            MsgBox("HydroEdge:" & Err.Description)
        End Get

    End Property

    Public ReadOnly Property MonitoringPoint() As IFeatureLayer
        Get
            On Error GoTo ErrHandler
            MonitoringPoint = m_pMPFL
            Exit Property
ErrHandler:
            MsgBox("MonitoringPoint:" & Err.Description)
        End Get

    End Property

    Public ReadOnly Property Streamlink() As IGeoDataset
        Get
            On Error GoTo ErrHandler
            Streamlink = m_pSLgds
            Exit Property
ErrHandler:
            MsgBox("StreamLink:" & Err.Description)
        End Get

    End Property

    Public ReadOnly Property Inland() As IFeatureLayer
        Get
            On Error GoTo ErrHandler
            Inland = m_pILFL
            Exit Property
ErrHandler:
            MsgBox("Inland:" & Err.Description)
        End Get

    End Property
    Public ReadOnly Property Basin() As IFeatureLayer
        Get
            On Error GoTo ErrHandler
            Basin = m_pBSNFL
            Exit Property
ErrHandler:
            MsgBox("Basin:" & Err.Description)
        End Get

    End Property
    Public ReadOnly Property Outlet() As IGeoDataset
        Get
            On Error GoTo ErrHandler
            Outlet = m_pHJFL
            Exit Property
ErrHandler:
            MsgBox("Outlet:" & Err.Description)
        End Get

    End Property
    Public ReadOnly Property Subbasins() As IFeatureLayer
        Get
            On Error GoTo ErrHandler
            Subbasins = m_pWSDFL
            Exit Property
ErrHandler:
            MsgBox("Subbasins:" & Err.Description)
        End Get

    End Property
    Public ReadOnly Property SubbasinsGDS() As IGeoDataset
        Get
            On Error GoTo ErrHandler
            SubbasinsGDS = m_pWSDGDS
            Exit Property
ErrHandler:
            MsgBox("SubbasinsGDS:" & Err.Description)
        End Get

    End Property
    ''' <summary>
    ''' Returns the form's SWWorkspace object; on an error the message is shown and Nothing is
    ''' returned.
    ''' </summary>
    Public ReadOnly Property SwatWorkspace() As SWWorkspace
        Get
            On Error GoTo ErrHandler
            SwatWorkspace = m_pWS
            Exit Property
ErrHandler:
            MsgBox("SwatWorkspace :" & Err.Description)
        End Get
    End Property

    ''' <summary>
    ''' The setter stores the feature dataset as given, so later ArcHydro reads return that same
    ''' reference.
    ''' </summary>
    Public Property ArcHydro() As IFeatureDataset
        Get
            On Error GoTo ErrHandler
            ArcHydro = m_pHydroFDS
            Exit Property
ErrHandler:
            MsgBox("ArcHydro :" & Err.Description)
        End Get
        Set(ByVal value As IFeatureDataset)
            On Error GoTo ErrHandler
            m_pHydroFDS = value
            Exit Property
ErrHandler:
            MsgBox("ArcHydro :" & Err.Description)
        End Set
    End Property
    ''' <summary>
    ''' Write-only: the editor can be handed to the form, but this class offers no way to read it
    ''' back.
    ''' </summary>
    Public WriteOnly Property Editor() As SWEditor
        Set(ByVal value As SWEditor)
            On Error GoTo ErrHandler

            m_pCEditor = value
            Exit Property
ErrHandler:
            MsgBox("Editor :" & Err.Description)
        End Set
    End Property

    ''' <summary>
    ''' Closes the main form before the help window; the help window branch is skipped when helpwin
    ''' is Nothing.
    ''' </summary>
    Private Sub CmdExit_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Me.Close()
        If Not helpwin Is Nothing Then
            ' noclose is cleared before Close is called on the help window.
            helpwin.noclose = False
            helpwin.Close()
        End If
    End Sub

    ''' <summary>
    ''' Minimizes frmMainForm rather than Me, so the effect depends on which form that variable
    ''' refers to.
    ''' </summary>
    Private Sub cmdMinimize_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMinimize.Click
        frmMainForm.WindowState = FormWindowState.Minimized
    End Sub
End Class
