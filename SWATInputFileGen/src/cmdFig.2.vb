' Adds a host command that runs mWriteInputFiles.fig and reports completion in a modal box.
' OnCreate saves the host hook in m_pApp, and OnClick gives that hook to mWriteInputFiles.init
' before calling fig. Unlike the other commands shown, Enabled does not combine two flags with
' And: the single flag or the writes switch is enough. Reg and Unreg add the class to the
' MxCommands category or remove it.
Imports System.IO
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileGen
<ComClass("45930305-60CD-4CD6-BD56-E3D3893F8965", "4FF038BB-2FC0-4D1A-9B99-53E0A4A281DF", "64AE6235-4853-4569-9B38-144AFA651A6F")> _
<ProgId("SWAT_InputFileGen.cmdFig")> Public Class cmdFig
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Registration"
    ''' <summary>
    ''' Runs during COM registration with this class's key so the host can list the command.
    ''' ComVisible(False) hides it from COM.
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
    ''' Yields 0, the Integer default, since no value is returned. The later empty getters yield 0
    ''' or Nothing the same way.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Configuration File (.fig)"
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
    ''' For example, bWeat False and bWritesEnabled False gives False, and either one True gives
    ''' True.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if weather writing should have occurred or writes enabled
            Return (bWeat Or bWritesEnabled)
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
            Return "configuration file"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Passed without the extra parentheses the other commands use, so if init's parameter is
        ' ByRef, init may replace the stored hook.
        mWriteInputFiles.init(m_pApp)
        mWriteInputFiles.fig()
        MsgBox("Finished writing FIG table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Must run before OnClick. Until it does, m_pApp holds whatever another command last
        ' stored under that name.
        m_pApp = hook
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property

End Class
End Namespace
