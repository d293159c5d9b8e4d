' Provides an ArcMap tool that lets the user draw one polygon on the map and keeps it as a new
' mask shapefile. A single mouse press does all the work. It creates an empty polygon shapefile in
' the workspace's shape folder, tracks the polygon the user sketches and stores it as a feature.
' It then adds the layer to the focus map and hands it to frmMask and frmMainForm. Afterwards the
' tool clears itself as the current tool, so each new mask needs the tool picked again. The other
' command and tool members return fixed values or do nothing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports stdole.StdPicture
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
<ComClass(Mask.ClassId, Mask.InterfaceId, Mask.EventsId), _
 System.Runtime.InteropServices.ProgId("SWAT_WD.Mask")> _
Public Class Mask
    Implements ICommand
    Implements ITool

#Region "Component Category Registration"
    Public Const ClassId As String = "E7A26DCD-9C94-46FD-A760-AB5B81558029"
    Public Const InterfaceId As String = "3B20EFEE-2B08-4890-AC3B-450C0AF7D576"
    Public Const EventsId As String = "183A5009-901D-4366-A7AC-17E00C2F7B4F"

    ''' <summary>
    ''' MxCommands.Register places the class in the ArcMap commands component category so it can be
    ''' added to a toolbar.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Removes the class from the commands category when the assembly is unregistered.
    ''' </summary>
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Const COMMAND_CAPTION As String = "&Draw Polygon"
    Private m_App As IApplication

    Public Sub New()
        MyBase.New()
    End Sub

    ' ICommand Interface
    Public ReadOnly Property ICommand_Bitmap() As Integer Implements _
        ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property ICommand_Caption() As String Implements _
        ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = COMMAND_CAPTION
        End Get
    End Property
    Public ReadOnly Property ICommand_Category() As String Implements _
        ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "&Watershed Delineator"
        End Get
    End Property
    ''' <summary>
    ''' Empty getters such as this one return the type's default (False, 0 or Nothing), so the
    ''' command is never shown checked and has no help, message or tooltip text.
    ''' </summary>
    Public ReadOnly Property ICommand_Checked() As Boolean Implements _
        ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    ''' <summary>
    ''' Nothing here checks that a workspace or map exists, so the tool can be selected at any time.
    ''' </summary>
    Public ReadOnly Property ICommand_Enabled() As Boolean Implements _
        ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ICommand_Enabled = True
        End Get
    End Property
    Public ReadOnly Property ICommand_HelpContextID() As Integer Implements _
        ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    Public ReadOnly Property ICommand_HelpFile() As String Implements _
        ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    Public ReadOnly Property ICommand_Message() As String Implements _
        ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    Public ReadOnly Property ICommand_Name() As String Implements _
        ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Draw Polygon"
        End Get
    End Property
    Public ReadOnly Property ICommand_Tooltip() As String Implements _
        ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property

    ' ITool Interface
    Public ReadOnly Property ITool_Cursor() As Integer Implements _
        ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            ' The cursor is the fourth image (index 3) of frmMainForm.ImageList1, turned into an
            ' icon handle. Each read of the property creates a new handle.
            ITool_Cursor = CType(frmMainForm.ImageList1.Images(3), Bitmap).GetHicon().ToInt32()
        End Get
    End Property
    Public Sub ICommand_OnClick() Implements _
        ESRI.ArcGIS.SystemUI.ICommand.OnClick
    End Sub
    ''' <summary>
    ''' hook is the ArcMap application. It is kept because OnMouseDown and DeactivateTool both work
    ''' through m_App.
    ''' </summary>
    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements _
        ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_App = hook
    End Sub
    ''' <summary>
    ''' Returning True lets ArcMap switch to another tool whenever asked.
    ''' </summary>
    Public Function ITool_Deactivate() As Boolean Implements _
        ESRI.ArcGIS.SystemUI.ITool.Deactivate
        ITool_Deactivate = True 'return
    End Function
    ''' <summary>
    ''' Returns the default False, leaving the right-click unhandled by this tool.
    ''' </summary>
    Public Function ITool_OnContextMenu(ByVal X As Integer, _
                                        ByVal Y As Integer) As Boolean Implements _
                                         ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
    End Function
    Public Sub ITool_OnDblClick() Implements _
        ESRI.ArcGIS.SystemUI.ITool.OnDblClick
    End Sub
    Public Sub ITool_OnKeyDown(ByVal KeyCode As Integer, _
                               ByVal Shift As Integer) Implements _
                                ESRI.ArcGIS.SystemUI.ITool.OnKeyDown
    End Sub
    Public Sub ITool_OnKeyUp(ByVal KeyCode As Integer, _
                             ByVal Shift As Integer) Implements _
                              ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
    End Sub
    ''' <summary>
    ''' Everything happens on the press; mouse move, mouse up and double-click do nothing.
    ''' </summary>
    Private Sub ITool_OnMouseDown(ByVal Button As Integer, _
                              ByVal Shift As Integer, _
                              ByVal X As Integer, _
                              ByVal Y As Integer) Implements _
                               ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        ' Any error below jumps to the label and is reported through the ErrHandler procedure. The
        ' remaining steps, including DeactivateTool, are then skipped, so the tool stays current.
        On Error GoTo ErrHandler

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pMxDoc = m_App.Document
        Dim pActiveView As ESRI.ArcGIS.Carto.IActiveView
        pActiveView = pMxDoc.FocusMap
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pMxDoc.FocusMap

        Dim pFeatLayer As IFeatureLayer
        Dim pFeatCls As IFeatureClass
        Dim pFeature As IFeature
        Dim pSimpleFillSymbol As ISimpleFillSymbol
        Dim pPoly As IPolygon
        Dim pColor As IRGBColor
        Dim pDisplay As IScreenDisplay
        Dim pRubP As IRubberBand

        pDisplay = pActiveView.ScreenDisplay
        ' The rubber polygon lets the user sketch vertices on screen until the sketch is finished.
        pRubP = New RubberPolygon

        Dim Workspace As SWWorkspace = frmMainForm.SwatWorkspace

        Dim pWorkspace As IWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim workspacePath As String

        ' The shapefile goes into the shape folder of the workspace held by frmMainForm.
        workspacePath = Workspace.wsn(SWWorkspace.mxeSWDir.mxeSWDirShape)
        Dim tableName As String
        ' The name returned by ws_uniqueFilename for this folder with the prefix "mask" serves as
        ' both the table name and the layer name.
        tableName = ws_uniqueFilename(workspacePath, "mask", "")

        pWorkspaceFactory = New ShapefileWorkspaceFactory
        pWorkspace = pWorkspaceFactory.OpenFromFile(workspacePath, 0)
        pFeatLayer = New FeatureLayer
        ' The shapefile is created before any drawing, using the focus map's spatial reference, so
        ' polygon coordinates from the map are stored in the same system.
        pFeatCls = ws_createShapefile3(pWorkspace, tableName, _
                                       esriGeometryType.esriGeometryPolygon, _
                                       pMap.SpatialReference, Nothing, Nothing)

        pSimpleFillSymbol = New SimpleFillSymbol
        pColor = New RGBColor
        ' Only the red channel is set. The same symbol styles both the live sketch and the drawing
        ' made right after it.
        pColor.Red = 255
        pSimpleFillSymbol.Color = pColor
        ' TrackNew returns only once the user completes the sketch, so everything after this line
        ' works on the finished polygon.
        pPoly = pRubP.TrackNew(pDisplay, pSimpleFillSymbol)
        With pDisplay
            ' esriNoScreenCache draws straight to the window. This drawing lasts only until the
            ' refresh below, after which the new layer shows the polygon.
            .StartDrawing(pDisplay.hDC, esriScreenCache.esriNoScreenCache)
            .SetSymbol(pSimpleFillSymbol)
            .DrawPolygon(pPoly)
            .FinishDrawing()
        End With
        ' The feature is stored before the layer is created around the class, so the layer and the
        ' refresh already include it.
        pFeature = pFeatCls.CreateFeature
        pFeature.Shape = pPoly
        pFeature.Store()
        pFeatLayer.FeatureClass = pFeatCls
        pFeatLayer.Name = tableName
        pMap.AddLayer(pFeatLayer)
        ' frmMask gets the layer before it is shown. txtMask on the main form receives the
        ' shapefile's full name through lyr_dataSource.
        frmMask.DefInstance.MaskFeatureLayer = pFeatLayer

        pMxDoc.ActiveView.Refresh()
        frmMainForm.txtMask.Text = lyr_dataSource(pFeatLayer, mxeDTNameType.mxeDTNameTypeFullName)
        frmMask.DefInstance.Show()

        ' Clearing the current tool means the next click on the map does not start another mask.
        DeactivateTool() ' Reset tool 


        ' Drops the local references to the COM objects used above.
        pMxDoc = Nothing
        pMap = Nothing
        pActiveView = Nothing
        pDisplay = Nothing
        pRubP = Nothing
        pSimpleFillSymbol = Nothing
        pColor = Nothing
        pPoly = Nothing
        pWorkspace = Nothing
        pWorkspaceFactory = Nothing
        pFeatLayer = Nothing
        pFeatCls = Nothing
        pFeature = Nothing
        Exit Sub
ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mask", "ITool", gxerl)
    End Sub
    Private Sub ITool_OnMouseMove(ByVal Button As Integer, _
                                     ByVal Shift As Integer, _
                                     ByVal X As Integer, _
                                     ByVal Y As Integer) Implements _
                                     ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
    End Sub
    Private Sub ITool_OnMouseUp(ByVal Button As Integer, _
                                  ByVal Shift As Integer, _
                                  ByVal X As Integer, _
                                  ByVal Y As Integer) Implements _
                                   ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
    End Sub
    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements _
        ESRI.ArcGIS.SystemUI.ITool.Refresh
    End Sub

    ''' <summary>
    ''' Leaves ArcMap with no current tool, ending this tool's use until the user picks it again.
    ''' </summary>
    Private Sub DeactivateTool()
        m_App.CurrentTool = Nothing
    End Sub
End Class
