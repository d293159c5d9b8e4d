' Adds a host command that runs mWriteInputFiles.pnd and then reports completion in a modal box.
' The hook given to OnCreate is stored in m_pApp and passed to mWriteInputFiles.init on every
' click before pnd runs. Enabled depends on flags held outside the class. Reg and Unreg register
' the class in the MxCommands category, or unregister it.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileGen
''' <summary>
''' These are the COM class, interface and event IDs. Changing any of them changes the identity
''' under which the command was registered.
''' </summary>
<ComClass("8CC4EDEF-F18D-4269-BC78-981A86017A18", "0927FB7F-461E-4584-ABD4-09C55F1C68AF", "555EEF4F-7DA9-41A8-9437-842C1BCCD502")> _
<ProgId("SWAT_InputFileGen.cmdPnd")> Public Class cmdPnd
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
    ''' An empty getter, so it returns 0. The later empty getters return 0 or Nothing likewise.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Pond Data (.pnd)"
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
    ''' And takes precedence over Or. For example, bChm True, bWeat True and bWritesEnabled False
    ''' gives True, and bChm False with bWritesEnabled False gives False.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'True if Chm, Weather should have been written or WritesEnabled is true
            Return (bChm And bWeat Or bWritesEnabled)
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
            Return "Pond Data"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The doubled parentheses force a by-value pass, so init cannot replace m_pApp.
        mWriteInputFiles.init((m_pApp))
        mWriteInputFiles.pnd()
        ' Appears after pnd returns, with no result checked. An exception from init or pnd means
        ' it never shows.
        MsgBox("Finished writing PND table.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "ArcSWAT")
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
