' Adds a host command that runs mWriteInputFiles.mgt and uses its return value to decide whether
' to confirm. OnCreate stores the host hook in m_pApp. Each click hands that hook to
' mWriteInputFiles.init before mgt is called. Enabled reads flags not declared in this class. Reg
' and Unreg add the class to the MxCommands category, or remove it, during COM registration.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileGen
<ComClass("5B8F0EFE-6DF2-455D-87F5-E4B561003ABB", "DF0D6389-5721-4614-97E0-BC5D35DAA275", "97881080-52F6-4B27-BD31-1487A79A7614")> _
<ProgId("SWAT_InputFileGen.cmdMgt")> Public Class cmdMgt
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Registration"
    ''' <summary>
    ''' Receives this class's registry key during COM registration. ComVisible(False) keeps the
    ''' method out of the COM interface.
    ''' </summary>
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
    ''' Has no Return, so it yields 0, the Integer default. HelpContextID, HelpFile, Message and
    ''' Tooltip below likewise yield 0 or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Management Data (.mgt)"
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
    ''' Parsed as (bWus And bWeat) Or bWritesEnabled. For example, bWus True, bWeat False and
    ''' bWritesEnabled False gives False, and bWritesEnabled True gives True regardless.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if Wus, Weather should have been written or WritesEnabled is true
            Return (bWus And bWeat Or bWritesEnabled)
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
            Return "Management Data"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The extra parentheses pass m_pApp by value, so init cannot reassign it.
        mWriteInputFiles.init((m_pApp))
        ' Shown only when mgt returns True; if mgt fails or throws, no message is shown.
        If mWriteInputFiles.mgt() Then
            MsgBox("Finished writing MGT table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
        End If
    End Sub
    ''' <summary>
    ''' m_pApp is not a member here. The other command classes assign the same name in their
    ''' OnCreate, so init gets whichever hook was stored last.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
