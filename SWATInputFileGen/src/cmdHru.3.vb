' Adds a host command that runs mWriteInputFiles.hru and confirms in a modal message box. OnCreate
' keeps the host hook in m_pApp. OnClick passes that hook to mWriteInputFiles.init, then calls
' hru, so init always runs first. Enabled comes from flags defined outside this class. Reg and
' Unreg enter the class in the MxCommands category, or remove it, during COM registration.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileGen
''' <summary>
''' These are the class, interface and event GUIDs. Editing any of them makes the command a
''' different COM class from the one already registered.
''' </summary>
<ComClass("0552B239-A5C4-452E-842A-7A014224B18B", "0518B0C2-5588-4B08-9937-14F873A59F05", "290ECDD2-F52F-4CBA-9952-F7F1FD3CCDF1")> _
<ProgId("SWAT_InputFileGen.cmdHru")> _
Public Class cmdHru
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Registration"
    <ComVisible(False)> _
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
    End Sub

    <ComVisible(False)> _
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        ' Constructor
    End Sub

    ''' <summary>
    ''' Returns 0, the Integer default, since the getter is empty. HelpContextID, HelpFile, Message
    ''' and Tooltip return 0 or Nothing the same way.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write HRU General Data (.hru)"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' And is evaluated before Or. For example, bSub True and bWeat True enable the command even
    ''' when bWritesEnabled is False, while bSub False with bWritesEnabled False disables it.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if Sub, Weather should have been written or WritesEnabled is true
            Return (bSub And bWeat Or bWritesEnabled)
        End Get
    End Property
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "HRU General Data"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' No extra parentheses here, so if init's parameter is ByRef, init can replace m_pApp.
        mWriteInputFiles.init(m_pApp)
        mWriteInputFiles.hru()
        ' Shown once hru returns, with no result checked. An exception from init or hru prevents
        ' it.
        MsgBox("Finished writing HRU table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property

End Class
End Namespace
