' Provides the ArcMap extension the SWAT HRU commands rely on. Registration puts it in the ArcMap
' extension category. Startup stores the running ArcMap application in the shared m_pApp, which
' HRUsCom and LUSoils pass to their forms and read the project path from, and it also resets the
' shared gxdicHru dictionary. State lives only in memory, since Load and Save do nothing.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI

<ComClass("1FC27342-758E-4EEA-835E-3DF27186AB18", "EC01B8A5-138D-42ED-829E-3FF9820BF827", "6A3ED678-344A-4E62-8674-D55977127AA2"), _
Guid("1FC27342-758E-4EEA-835E-3DF27186AB18"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("SWAT_HRUs.Extension")> _
Partial Public Class Extension
    Implements IExtension
    Implements IExtensionConfig
    Implements IPersistVariant


#Region "Component Category Registration"
    ''' <summary>
    ''' Runs during COM registration of the assembly so ArcMap lists this class among its
    ''' extensions; Unreg undoes it on unregistration.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register and unregister the Extension category ID
        ESRI.ArcGIS.ADF.CATIDs.MxExtension.Register(regKey)
        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxExtension.Unregister(regKey)
        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call
    End Sub
#End Region

#Region "IExtension Members"

    Private m_state As esriExtensionState

    Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        ' Only an ArcMap application is stored; any other host leaves m_pApp unchanged.
        If TypeOf initializationData Is IMxApplication Then
            m_pApp = CType(initializationData, ESRI.ArcGIS.Framework.IApplication)
        End If
        ' A new empty dictionary replaces any earlier one each time the extension starts.
        gxdicHru = New Scripting.Dictionary

    End Sub

    Public Sub Shutdown() Implements IExtension.Shutdown
    End Sub

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "SWAT HRU Delineator"
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements IExtensionConfig.Description
        Get
            Return "This extension prepaes HRU data for the SWAT model."
        End Get
    End Property

    Public ReadOnly Property ProductName() As String Implements IExtensionConfig.ProductName
        Get
            Return "SWAT HRU Delineator"
        End Get
    End Property

    Public Property State() As esriExtensionState Implements IExtensionConfig.State
        Get
            Return m_state
        End Get
        Set(ByVal Value As esriExtensionState)

            ' The value is only kept in the field; nothing here checks it or writes it out.
            m_state = Value
        End Set
    End Property

#End Region

#Region "IPersistVariant Members"

    Public Sub Load(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Load
    End Sub

    Public Sub Save(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Save
    End Sub

    ''' <summary>
    ''' Builds a new UID on each read, whose Value is the ProgID string naming this extension.
    ''' </summary>
    Public ReadOnly Property ID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.esriSystem.IPersistVariant.ID
        Get
            Dim pUid As UID
            pUid = New UID
            pUid.Value = "SWAT_HRUs.extension"
            ID = pUid
        End Get
    End Property

#End Region
End Class
