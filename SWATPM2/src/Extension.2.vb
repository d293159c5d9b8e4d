' Implements the application extension object that the desktop host creates, starts and shuts
' down, plus the registration hooks that list it in the host's extension category. The constructor
' runs Class_Initialize_Renamed to set the dirty and settings flags and the enabled state. The
' host then calls IExtension_Startup, which records the assembly folder, keeps the application and
' document references and seeds the gxdic dictionary with the application. IExtension_Shutdown
' releases those references and writes the project key. Every member traps errors with On Error
' and reports them through HandleError at FATAL level, tagged with the member name and the Erl
' line string.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster   'for IRasterDataset
Imports ESRI.ArcGIS.DataSourcesGDB  'for SdeWorkspaceFactory
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI


Imports Microsoft.Win32
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


<ComClass("F3E7388B-5E07-4878-9C90-05C94FEB0261", "CEABD626-354F-415C-866D-B5A5D368CD47", "89E02A89-38EF-48FD-A2A4-371D8A8A81F8"), ProgId("SWAT_PM2.Extension")> _
Partial Public Class Extension
    Implements IExtension
    Implements IExtensionConfig
    Implements IPersistVariant

    ''' <summary>
    ''' Called only from New, so the flags start False and the state starts enabled before the host
    ''' reads IExtensionConfig_State; an error here goes to HandleError instead of being thrown out
    ''' of the constructor.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        '*** place any variable initialization here instead

        On Error GoTo ErrorHandler

        m_bDirty = False
        m_bLoadedSettings = False

        m_state = esriExtensionState.esriESEnabled

        Exit Sub
ErrorHandler:
        HandleError(True, "Class_Initialize " & "ArcSWAT " & _
                     GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
                     LOG_LEVELS.FATAL, m_ParentHWND)
    End Sub

#Region "Inherited Com Registration Code"

    ''' <summary>
    ''' Run during COM registration with the class's registry key path; adding the key to the
    ''' MxExtension component category is what lets the host find and create this extension.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxExtension.Register(regKey)

    End Sub
    ''' <summary>
    ''' Removes the category entry added by Reg, so the host no longer lists the extension once the
    ''' class is unregistered.
    ''' </summary>
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxExtension.Unregister(regKey)

    End Sub

#End Region

    ''' <summary>
    ''' Runs the initialisation routine so field defaults are in place before the host calls any
    ''' interface member.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()

        '*** perform necessary termination code
        On Error GoTo ErrorHandler
        Exit Sub
ErrorHandler:
        HandleError(True, "Class_Terminate " & "ArcSWAT " & _
                     GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
                     LOG_LEVELS.FATAL, m_ParentHWND)
    End Sub

    ''' <summary>
    ''' The internal name the host uses to identify the extension; it differs from ProductName,
    ''' which is the text shown in the host's Extensions dialog.
    ''' </summary>
    Public ReadOnly Property IExtension_Name() As String Implements esriSystem.IExtension.Name
        Get
            On Error GoTo ErrorHandler
            IExtension_Name = "SWAT Project manager"
            Exit Property
ErrorHandler:
            HandleError(True, "IExtension_Name " & "ArcSWAT " & _
             GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
             LOG_LEVELS.FATAL, m_ParentHWND)
        End Get
    End Property

    Public ReadOnly Property IExtensionConfig_Description() As String Implements esriSystem.IExtensionConfig.Description
        Get
            On Error GoTo ErrorHandler
            ' vbCr splits the description onto two lines.
            Return "This extension prepares GIS data for running the SWAT model" & vbCr & _
            "or other environmental modelling software."
            Exit Property
ErrorHandler:
            HandleError(True, "IExtensionConfig_Description " & "ArcSWAT " & _
             GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
             LOG_LEVELS.FATAL, m_ParentHWND)
        End Get
    End Property

    Public ReadOnly Property IExtensionConfig_ProductName() As String Implements esriSystem.IExtensionConfig.ProductName
        Get
            On Error GoTo ErrorHandler
            IExtensionConfig_ProductName = "SWAT Project Manager"
            Exit Property
ErrorHandler:
            HandleError(True, "IExtensionConfig_ProductName " & "ArcSWAT " & _
             GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
             LOG_LEVELS.FATAL, m_ParentHWND)

        End Get
    End Property

    ''' <summary>
    ''' Backs the enabled state through m_state; the host can set it to another value, but
    ''' IExtension_Startup sets it back to enabled each time it runs.
    ''' </summary>
    Public Property IExtensionConfig_State() As esriSystem.esriExtensionState Implements esriSystem.IExtensionConfig.State
        Get
            On Error GoTo ErrorHandler
            IExtensionConfig_State = m_state
            Exit Property
ErrorHandler:
            HandleError(True, "IExtensionConfig_State " & "ArcSWAT " & _
            GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
            LOG_LEVELS.FATAL, m_ParentHWND)
        End Get
        Set(ByVal Value As esriSystem.esriExtensionState)
            On Error GoTo ErrorHandler
            m_state = Value
            Exit Property
ErrorHandler:
            HandleError(True, "IExtensionConfig_State " & "ArcSWAT " & _
            GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
            LOG_LEVELS.FATAL, m_ParentHWND)
        End Set
    End Property

    ''' <summary>
    ''' The host reads this UID when persisting the extension; the value is a fixed string, so every
    ''' instance reports the same identity.
    ''' </summary>
    Public ReadOnly Property ID() As esriSystem.UID Implements esriSystem.IPersistVariant.ID
        Get
            On Error GoTo ErrorHandler

            ' returns a UID that will be used to illiminate any other extensions of this type
            Dim pUID As New esriSystem.UID
            pUID.Value = "SWAT_PM2.extension"
            ID = pUID


            Exit Property
ErrorHandler:
            HandleError(True, "IPersistVariant_ID " & "ArcSWAT " & _
            GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
            LOG_LEVELS.FATAL, m_ParentHWND)
        End Get
    End Property

    Public Sub IExtension_Startup(ByRef initializationData As Object) Implements esriSystem.IExtension.Startup
        On Error GoTo ErrorHandler

        'set the application path so we can find help and other support docs
        'need to do this now because the open project menu could be pressed before the toolbar command is initialized
        Dim thisAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        ' Location is the full path of the loaded DLL; GetDirectoryName strips the file name and
        ' the trailing backslash is added back so callers can append file names directly, e.g. a
        ' DLL at D:\Apps\pm.dll gives D:\Apps\.
        Dim assemblyPath As String = thisAssembly.Location
        strSWATAppPath = Path.GetDirectoryName(assemblyPath) & "\"
        'set the SWAT app folder in the registry - it is used by various other SWAT processes
        Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)
        ' Reading the value back from the per-user application-data registry key leaves
        ' strSWATAppPath equal to what other processes will read from that same key.
        strSWATAppPath = Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString

        ' initializationData is the host application object, assigned late-bound under Option
        ' Strict Off; its Document property supplies m_ipMxDoc next, so this assignment must come
        ' first.
        m_ipApp = initializationData
        m_state = esriExtensionState.esriESEnabled

        'set the active view to the default
        m_ipMxDoc = m_ipApp.Document
        'set relative paths
        m_ipMxDoc.RelativePaths = True

        'initialise the dictionary object that is used to save forms' positions
        gxdic = New Scripting.Dictionary
        ' A fresh dictionary is created just above, so the ePST_CurProc key cannot already exist
        ' when Add runs (Scripting.Dictionary.Add raises an error on a duplicate key); later code
        ' can reach the application object through this entry.
        gxdic.Add(mshPersist.ePST_CurProc, m_ipApp)

        Exit Sub
ErrorHandler:
        HandleError(True, "IExtension_Startup " & "ArcSWAT " & _
             GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
             LOG_LEVELS.FATAL, m_ParentHWND)
    End Sub

    Public Sub IExtension_Shutdown() Implements esriSystem.IExtension.Shutdown
        On Error GoTo ErrorHandler

        ' Clearing both references lets the underlying COM objects be released; the GC.Collect
        ' below forces collection of their runtime wrappers.
        m_ipApp = Nothing
        m_ipMxDoc = Nothing
        'write the id of the current project to the registry
        Dim pID As String
        pID = ""
        WriteProjectKey(pID)
        ' Forcing a collection at shutdown releases runtime callable wrappers held by unreachable
        ' objects while the host is still running.
        System.GC.Collect()
        Exit Sub
ErrorHandler:
        HandleError(True, "IExtension_Shutdown " & "ArcSWAT " & _
             GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, _
             LOG_LEVELS.FATAL, m_ParentHWND)
    End Sub
End Class
