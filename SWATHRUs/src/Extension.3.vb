' Registers the SWAT HRU Delineator as an ArcMap extension and prepares shared state when ArcMap
' starts it. Startup keeps the application object in m_pApp when it is an IMxApplication, creates
' an empty gxdicHru dictionary, and round-trips the SwatAppPath setting through the per-user
' registry key. State only stores whatever the framework sets in m_state, and the persistence
' methods write and read nothing.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Windows.Forms
<ComClass("1FC27342-758E-4EEA-835E-3DF27186AB18", "EC01B8A5-138D-42ED-829E-3FF9820BF827", "6A3ED678-344A-4E62-8674-D55977127AA2"), _
 System.Runtime.InteropServices.ProgId("SWAT_HRUs.Extension")> _
Partial Public Class Extension
    Implements IExtension
    Implements IExtensionConfig
    Implements IPersistVariant

#Region "COM Registration Function(s)"
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' MxExtension.Register adds this class's CLSID to ArcMap's extension component category so
        ' the application loads it at startup; Unreg removes it again.
        MxExtension.Register(regKey)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxExtension.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Replace Methods"

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "SWAT HRU Delineator"
        End Get
    End Property

    Public Sub Shutdown() Implements IExtension.Shutdown

    End Sub

    Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        ' Any other hook type leaves m_pApp as it was.
        If TypeOf initializationData Is IMxApplication Then
            m_pApp = initializationData
        End If
        ' Set up the dictionary
        gxdicHru = New Scripting.Dictionary
        ' Each Startup replaces gxdicHru, dropping earlier entries; the current strSWATAppPath is
        ' then written under SwatAppPath and read back as a string, so RegistryKey.SetValue throws
        ' ArgumentNullException if strSWATAppPath is Nothing at this point.
        System.Windows.Forms.Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)
        strSWATAppPath = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString
    End Sub

    Public ReadOnly Property Description() As String Implements IExtensionConfig.Description
        Get
            Description = "This extension prepaes HRU data for the SWAT model."
        End Get
    End Property

    Public ReadOnly Property ProductName() As String Implements IExtensionConfig.ProductName
        Get
            ProductName = "SWAT HRU Delineator"
        End Get
    End Property

    Public Property State() As ESRI.ArcGIS.esriSystem.esriExtensionState Implements IExtensionConfig.State
        Get
            State = m_state
        End Get
        Set(ByVal Value As ESRI.ArcGIS.esriSystem.esriExtensionState)
            m_state = Value
        End Set
    End Property

    Public Sub Load(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements IPersistVariant.Load

    End Sub

    Public Sub Save(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements IPersistVariant.Save

    End Sub

    Public ReadOnly Property ID() As ESRI.ArcGIS.esriSystem.UID Implements IPersistVariant.ID
        Get
            ' A new UID is built on every read, always carrying the same fixed ProgID string that
            ' identifies this extension's data in a saved variant stream.
            Dim nextUid As IUID = New UID
            nextUid.Value = "SWAT_HRUs.extension"
            ID = nextUid
        End Get
    End Property

#End Region

End Class
