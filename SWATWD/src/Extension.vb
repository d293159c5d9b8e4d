' Registers and runs an ArcMap extension that keeps the delineator's project settings in the
' shared dictionary gxdic and saves them with the map document. Startup must run first. It creates
' gxdic, records the folder of the running assembly in strAppPath, and keeps the application and
' its document, which Load and Save then use. Load and Save move twenty-one values through the
' IVariantStream in one fixed order: twenty come from gxdic and gxe_btnIDClicked sits among them.
' Any change to one list must therefore be made to the other at the same position. Shutdown
' empties gxdic and clears gxDebugText.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Reflection
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports stdole.StdPicture
Imports System.Windows.Forms
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Security.Permissions
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor

<ComClass(Extension.ClassId, Extension.InterfaceId, Extension.EventsId), _
 System.Runtime.InteropServices.ProgId("SWAT_WD.Extension")> _
Public Class Extension

    Implements IExtension
    Implements IExtensionConfig
    Implements IPersistVariant
    '
    'IExtension interface implementation
    '
#Region "Component Category Registration"
    Public Const ClassId As String = "D05AD24B-3E18-412B-9BAE-48E54FDB8B85"
    Public Const InterfaceId As String = "70EDED5F-82B0-44D1-888F-45519F33A4BA"
    Public Const EventsId As String = "60DBC425-88CF-4D25-8B95-7B7F8329659F"

    ''' <summary>
    ''' Called during COM registration. MxExtension.Register adds the class to the ArcMap extension
    ''' component category so ArcMap can find and load it.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxExtension.Register(regKey)
    End Sub

    ''' <summary>
    ''' Removes the class from that same category when the assembly is unregistered for COM.
    ''' </summary>
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxExtension.Unregister(regKey)
    End Sub
#End Region

    ''' <summary>
    ''' Runs from the constructor, so a new instance starts enabled with both flags False before
    ''' ArcMap calls Startup.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_bDirty = False
        m_bLoadedSettings = False

        m_state = esriExtensionState.esriESEnabled
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private ReadOnly Property IExtension_Name() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
        Get
            IExtension_Name = "SWAT Watershed delineator"  'return value
        End Get
    End Property
    Private ReadOnly Property IExtensionConfig_Description() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.Description
        Get
            ' vbCr splits the description over two lines wherever ArcMap displays it.
            IExtensionConfig_Description = "This extension prepares, runs and evaluates GIS" & _
                                                   vbCr & "data with the SWAT model." 'return value
        End Get
    End Property
    Private ReadOnly Property IExtensionConfig_ProductName() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.ProductName
        Get
            IExtensionConfig_ProductName = "SWAT Watershed delineator" 'return value
        End Get
    End Property
    ''' <summary>
    ''' ArcMap reads and writes the enabled state through this property. The value lives only in
    ''' m_state and starts as esriESEnabled.
    ''' </summary>
    Private Property IExtensionConfig_State() As ESRI.ArcGIS.esriSystem.esriExtensionState Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.State
        Get
            IExtensionConfig_State = m_state 'return value
        End Get
        Set(ByVal value As ESRI.ArcGIS.esriSystem.esriExtensionState)
            m_state = value 'property value
        End Set
    End Property
    ''' <summary>
    ''' Identifies this extension's data when ArcMap saves it into a document or reads it back. A
    ''' new UID is built from the fixed string on each read.
    ''' </summary>
    Public ReadOnly Property ID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.esriSystem.IPersistVariant.ID
        Get
            Dim pUID As New UID
            pUID.Value = "SWAT_WD.extension"

            Return pUID
        End Get
    End Property
    ''' <summary>
    ''' initializationData is the hosting application, assigned to m_pApp. Its Document is cast to
    ''' IMxDocument, and the cast raises an error if the document does not implement that interface.
    ''' </summary>
    Private Sub IExtension_Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup
        ' gxdic is a late-bound Scripting.Dictionary shared with the rest of the program. It must
        ' exist before Load, Save or Shutdown touch it.
        gxdic = CreateObject("Scripting.Dictionary")
        Dim asm As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim strDLLPath As String = asm.Location
        ' The trailing backslash lets file names be appended directly to strAppPath.
        strAppPath = System.IO.Path.GetDirectoryName(strDLLPath) + "\"
        m_pApp = initializationData
        m_pMxDoc = CType(m_pApp.Document, IMxDocument)
    End Sub
    Private Sub IExtension_Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown

        ' Empties the shared settings before forcing a garbage collection.
        gxdic.RemoveAll()
        System.GC.Collect()
        If Not gxDebugText Is Nothing Then
        End If
        gxDebugText = Nothing
    End Sub
 
    '
    'IPersistVariant interface implementation
    '
    Private Sub IPersistVariant_Load(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Load
        ' Any failed read jumps to eh, and the keys after the failing one are not added.
        On Error GoTo eh

        ' RemoveAll comes first because Scripting.Dictionary.Add raises an error for a key that
        ' already exists, as it would if settings were already loaded in this session.
        gxdic.RemoveAll()
        gxdic.Add(mxePST.ePST_propTotalAccArea, Stream.Read())
        gxdic.Add(mxePST.ePST_dirtyProjectSetup, Stream.Read())
        gxdic.Add(mxePST.ePST_dirtyWSDTool, Stream.Read())
        gxdic.Add(mxePST.ePST_dirtyFlowDirAcc, Stream.Read())
        gxdic.Add(mxePST.ePST_dirtyStrDef, Stream.Read())
        gxdic.Add(mxePST.ePST_dirtyWSDDelin, Stream.Read())
        gxdic.Add(mxePST.ePST_dirtyWSDParams, Stream.Read())
        ' This value goes to its own variable rather than gxdic, but it still holds the eighth
        ' place in the order that Save writes.
        gxe_btnIDClicked = Stream.Read()
        gxdic.Add(mxePST.ePST_eventPointAdded, Stream.Read())
        gxdic.Add(mxePST.ePST_txtDemPath, Stream.Read())
        gxdic.Add(mxePST.ePST_txtMaskPath, Stream.Read())
        gxdic.Add(mxePST.ePST_txtBurnInPath, Stream.Read())
        gxdic.Add(mxePST.ePST_propZfactor, Stream.Read())
        gxdic.Add(mxePST.ePST_txtThresholdArea, Stream.Read())
        gxdic.Add(mxePST.ePST_ntmCellside, Stream.Read())
        gxdic.Add(mxePST.ePST_ntmFlowLenThreshold, Stream.Read())
        gxdic.Add(mxePST.ePST_ntmNumTraceArc, Stream.Read())
        gxdic.Add(mxePST.ePST_ntmNumOutlets, Stream.Read())
        gxdic.Add(mxePST.ePST_ntmNumSubs, Stream.Read())
        gxdic.Add(mxePST.ePST_txtUserWshds, Stream.Read())
        gxdic.Add(mxePST.ePST_txtUsersStreams, Stream.Read())

        Exit Sub
eh:
        ErrHandler(Err.Number, Err.Description, "clsswat2009Ext", "IpersistVariant_Load", gxerl)
    End Sub
    ''' <summary>
    ''' Writes the values in exactly the order IPersistVariant_Load reads them back.
    ''' </summary>
    Private Sub IPersistVariant_Save(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Save
        On Error GoTo eh

        Dim streamVersion As Short
        streamVersion = 500
        Dim pathNames As String
        pathNames = "Dem fullpath name =" + gxdic(mxePST.ePST_txtDemPath) + vbCrLf + _
                    "Mask fullpath name = " + gxdic(mxePST.ePST_txtMaskPath) + vbCrLf + _
                    "BurnIn fullpath name = " + gxdic(mxePST.ePST_txtBurnInPath)
        Dim tempPolyFN As String = ""
        Dim ProjFN As String = ""
        ' Settings are persisted only when the focus map has at least one layer. For example, a
        ' document whose map has no layers gets nothing written, and the shared settings are
        ' cleared instead.
        If m_pMxDoc.FocusMap.LayerCount > 0 Then
            Stream.Write(gxdic(mxePST.ePST_propTotalAccArea))
            Stream.Write(gxdic(mxePST.ePST_dirtyProjectSetup))
            Stream.Write(gxdic(mxePST.ePST_dirtyWSDTool))
            Stream.Write(gxdic(mxePST.ePST_dirtyFlowDirAcc))
            Stream.Write(gxdic(mxePST.ePST_dirtyStrDef))
            Stream.Write(gxdic(mxePST.ePST_dirtyWSDDelin))
            Stream.Write(gxdic(mxePST.ePST_dirtyWSDParams))
            Stream.Write(gxe_btnIDClicked)
            Stream.Write(gxdic(mxePST.ePST_eventPointAdded))
            Stream.Write(gxdic(mxePST.ePST_txtDemPath))
            Stream.Write(gxdic(mxePST.ePST_txtMaskPath))
            Stream.Write(gxdic(mxePST.ePST_txtBurnInPath))
            Stream.Write(gxdic(mxePST.ePST_propZfactor))
            Stream.Write(gxdic(mxePST.ePST_txtThresholdArea))
            Stream.Write(gxdic(mxePST.ePST_ntmCellside))
            Stream.Write(gxdic(mxePST.ePST_ntmFlowLenThreshold))
            Stream.Write(gxdic(mxePST.ePST_ntmNumTraceArc))
            Stream.Write(gxdic(mxePST.ePST_ntmNumOutlets))
            Stream.Write(gxdic(mxePST.ePST_ntmNumSubs))
            Stream.Write(gxdic(mxePST.ePST_txtUserWshds))
            Stream.Write(gxdic(mxePST.ePST_txtUsersStreams))
        Else
            gxdic.RemoveAll()
        End If

        Exit Sub
eh:
        ' Errors here are reported with Nothing as the log argument, whereas Load passes gxerl.
        ErrHandler(Err.Number, Err.Description, "clsswat2009Ext.cls", "IPersistantVariable_Save", Nothing)
    End Sub

    Private m_state As esriExtensionState
    Private m_bDirty As Boolean
    Dim m_bLoadedSettings As Boolean

End Class
