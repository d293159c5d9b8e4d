' Registers an ArcMap extension and keeps the application-wide state that the SWAT project
' commands rely on. Construction marks the extension enabled and clean. Startup then saves the
' folder of the running assembly under the per-user application registry value "SwatAppPath" and
' reads it back into strSWATAppPath. It also keeps the application and its document, switches the
' document to relative paths, and seeds the shared gxdic dictionary with the application. Shutdown
' drops those references and passes an empty project key to WriteProjectKey. Most members send any
' runtime error to HandleError with a label naming the member.
Namespace SWAT_PM
<Microsoft.VisualBasic.ComClassAttribute("F3E7388B-5E07-4878-9C90-05C94FEB0261", "CEABD626-354F-415C-866D-B5A5D368CD47", "89E02A89-38EF-48FD-A2A4-371D8A8A81F8")> _
<System.Runtime.InteropServices.ProgId("SWAT_PM.Extension")> _
Partial Public Class Extension
    Implements ESRI.ArcGIS.esriSystem.IExtension, ESRI.ArcGIS.esriSystem.IExtensionConfig, ESRI.ArcGIS.esriSystem.IPersistVariant

    ''' <summary>
    ''' Called only from New, so every instance starts with no unsaved changes, settings not yet
    ''' loaded, and the enabled state.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'Initialize extension settings
        On Error GoTo ErrorHandler

        m_bDirty = False
        m_bLoadedSettings = False
        m_state = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled

        Exit Sub
ErrorHandler:
        ' Erl gives the line number of the failing statement, so the label passed to HandleError
        ' names both the member and the line where the error happened.
        HandleError(True, "Class_Initialize C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Runs when the assembly is registered for COM and adds this class to the ArcMap extension
    ''' category, which is how ArcMap finds and loads it.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> _
    Public Shared Sub Reg(ByVal regKey As String)

        ESRI.ArcGIS.Utility.CATIDs.MxExtension.Register(regKey)

    End Sub

    ''' <summary>
    ''' Reverses Reg by removing the class from the ArcMap extension category when the assembly is
    ''' unregistered.
    ''' </summary>
    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
   Public Shared Sub Unreg(ByVal regKey As String)

        ESRI.ArcGIS.Utility.CATIDs.MxExtension.Unregister(regKey)

    End Sub

    ''' <summary>
    ''' The constructor does the setup work, so flags are set before ArcMap calls Startup.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        'Clean up extension objects

        On Error GoTo ErrorHandler

        Exit Sub
ErrorHandler:
        HandleError(True, "Class_Terminate C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
    End Sub

#Region "IExtension Implementation"
    Public ReadOnly Property IExtension_Name() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
        Get

            On Error GoTo ErrorHandler

            IExtension_Name = "SWAT Project manager"

            Exit Property
ErrorHandler:
            HandleError(True, "IExtension_Name C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                    Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' ArcMap passes its application object as initializationData, and the rest of Startup depends
    ''' on that object.
    ''' </summary>
    Public Sub IExtension_Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup

        'Initialize extension
        Dim strInstallPath As String
        On Error GoTo ErrorHandler

        'Set ARCSWAT App path in Windows Registry
        Dim thisAssembly As System.Reflection.Assembly
        ' The install folder comes from the loaded assembly's own path; for example,
        ' D:\Tools\SWAT_PM.dll gives "D:\Tools\" with a trailing backslash added.
        thisAssembly = System.Reflection.Assembly.GetExecutingAssembly
        strInstallPath = thisAssembly.Location
        strSWATAppPath = System.IO.Path.GetDirectoryName(strInstallPath) & "\"
        System.Windows.Forms.Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)
        'check paths
        strSWATAppPath = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString
        'get a handle to the ArcMap application
        m_ipApp = initializationData

        'need to set state here in case we want to start with extension turned off
        m_state = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled

        'use relative paths in the map document
        m_ipMxDoc = m_ipApp.Document
        ' With relative paths on, a saved map document stores layer locations relative to itself,
        ' so a project folder can be copied or moved as a whole.
        m_ipMxDoc.RelativePaths = True

        ' A new dictionary is built on each startup, so Add cannot fail on a duplicate key; the
        ' application is stored under ePST_CurProc for other code to look up.
        gxdic = New Scripting.Dictionary
        gxdic.Add(mshPersist.ePST_CurProc, m_ipApp)

        Exit Sub
ErrorHandler:
        HandleError(True, "IExtension_Startup C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
    End Sub

    Public Sub IExtension_Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown

        On Error GoTo ErrorHandler

        ' Releases the application and document so they are not held after ArcMap shuts the
        ' extension down.
        m_ipApp = Nothing
        m_ipMxDoc = Nothing

        'Close projects file
        Dim projectKey As String = ""
        ' An empty project key is written as the last project step of shutdown.
        WriteProjectKey(projectKey)

        ' Forces a collection so the references just released are not left waiting for a later
        ' collection.
        GC.Collect()

        Exit Sub
ErrorHandler:
        HandleError(True, "IExtension_Shutdown C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
              Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
    End Sub
#End Region

#Region "IExtensionConfig Implementation"
    Public ReadOnly Property IExtensionConfig_Description() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.Description
        Get
            On Error GoTo ErrorHandler

            IExtensionConfig_Description = "This extension prepares GIS data for running the SWAT model" & vbCr & _
            "or other environmental modelling software."

            Exit Property
ErrorHandler:
            HandleError(True, "IExtensionConfig_Description C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                    Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)

        End Get

    End Property

    Public ReadOnly Property IExtensionConfig_ProductName() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.ProductName
        Get
            On Error GoTo ErrorHandler

            IExtensionConfig_ProductName = "SWAT Project Manager"

            Exit Property
ErrorHandler:
            HandleError(True, "IExtensionConfig_ProductName C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                    Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
        End Get

    End Property

    ''' <summary>
    ''' ArcMap reads and sets this state through IExtensionConfig, for example when the user turns
    ''' the extension on or off.
    ''' </summary>
    Public Property IExtensionConfig_State() As ESRI.ArcGIS.esriSystem.esriExtensionState Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.State
        Get
            On Error GoTo ErrorHandler

            IExtensionConfig_State = m_state

            Exit Property
ErrorHandler:
            HandleError(True, "IExtensionConfig_State C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                    Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
        End Get

        Set(ByVal Value As ESRI.ArcGIS.esriSystem.esriExtensionState)
            On Error GoTo ErrorHandler

            m_state = Value

            Exit Property
ErrorHandler:
            HandleError(True, "IExtensionConfig_State C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                    Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
        End Set

    End Property
#End Region

#Region "IPersistVariant Implementation"
    Public ReadOnly Property ID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.esriSystem.IPersistVariant.ID
        Get
            'Return extension ID for storing in Map document
            On Error GoTo ErrorHandler

            ' A new UID is built on each call; its value identifies this extension's data when the
            ' map document is persisted.
            Dim pUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "SWAT_PM.extension"
            Return pUID

ErrorHandler:
            HandleError(True, "IPersistVariant_ID C:\watershed\clsSWAT2003wsdExt.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                    Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
        End Get

    End Property
#End Region

End Class
End Namespace
