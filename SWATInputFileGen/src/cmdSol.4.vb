' Adds a host command that runs mWriteInputFiles.sol and then shows a modal completion box.
' OnCreate keeps the host hook in m_pApp. Each click passes that hook to mWriteInputFiles.init
' before sol is called. Enabled is built from flags kept outside this class. Reg and Unreg add the
' class to the MxCommands category, or remove it, during COM registration.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileGen
''' <summary>
''' These are the class, interface and event GUIDs. Altering one gives the command a new COM
''' identity, and registry entries under the old value stop matching.
''' </summary>
<ComClass("08F60852-B55A-4549-AE8C-216B6B82CC6C", "95B7B6CD-3849-4FF4-9840-1BC410079126", "EE3459DE-F1D8-45B1-AF10-5F949D59FC88")> _
<ProgId("SWAT_InputFileGen.cmdSol")> Public Class cmdSol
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
    ''' Has no Return, so it yields 0. HelpContextID, HelpFile, Message and Tooltip yield 0 or
    ''' Nothing the same way.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Soil Data (.sol)"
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
    ''' And binds before Or. For example, bFig True and bWeat True enable the command with
    ''' bWritesEnabled False, while bFig False with bWritesEnabled False disables it.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if Fig, Weather should have been written or WritesEnabled is true
            Return (bFig And bWeat Or bWritesEnabled)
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
            Return "Write Soil Data"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The inner parentheses make this a by-value pass, so init cannot replace m_pApp.
        mWriteInputFiles.init((m_pApp))
        mWriteInputFiles.sol()
        ' Appears after sol returns, with no result checked. An exception from init or sol
        ' prevents it.
        MsgBox("Finished writing SOL table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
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
