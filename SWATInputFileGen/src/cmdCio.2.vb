' Adds a host command that runs mWriteInputFiles.cio and shows a modal completion message.
' OnCreate stores the host hook in m_pApp. On each click that hook goes to mWriteInputFiles.init
' before cio runs. Enabled is computed from flags held outside this class. The shared Reg and
' Unreg methods register the class in the MxCommands category, or unregister it, during COM
' registration.
Imports System.IO
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI


Namespace SWAT_InputFileGen
''' <summary>
''' These are the ClassID, InterfaceID and EventID of the COM class. Altering any one changes the
''' identity the host registered, so old registry entries stop matching.
''' </summary>
<ComClass("C9360F40-C395-47E1-BDE0-8A8F99CCB567", "8FA54167-62C7-46A0-8F08-F71263D8FD1C", "3EA718E0-FB50-49BF-BF79-308AC3A1963A")> _
<ProgId("SWAT_InputFileGen.cmdCio")> _
Public Class cmdCio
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
    ''' Returns 0 because the getter has no Return. HelpContextID, HelpFile, Message and Tooltip
    ''' likewise fall back to 0 or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Master Watershed File (.cio) "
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
    ''' And is applied before Or. With bWritesEnabled False, both bWwq and bWeat must be True to
    ''' enable the command, and bWritesEnabled True enables it on its own.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if Wwq, Weather should have been written or WritesEnabled is true
            Return (bWwq And bWeat Or bWritesEnabled)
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
            Return "Write Master Watershed File (.CIO) "
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The inner parentheses force a by-value pass, so init cannot reassign m_pApp even if its
        ' parameter is ByRef.
        mWriteInputFiles.init((m_pApp))
        mWriteInputFiles.cio()
        ' Appears after cio returns, with no result checked. An exception from init or cio leaves
        ' before the box is shown.
        MsgBox("Finished writing CIO table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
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
