' Exposes an ArcMap toolbar command that opens the General Data (.BSN) editor. COM registration
' places it in the ArcMap command category. The host then polls Enabled, which follows the shared
' bSetup flag, and calls OnClick, which creates a new frmBsnEdit, stores it in the module field
' and shows it modally.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices


Namespace SWAT_InputFileEdit
''' <summary>
''' The three GUIDs fix the COM class, interface and event IDs; changing them changes the registry
''' identity of the command.
''' </summary>
<ComClass("30440172-FD29-4814-B3D9-66B2DCE26327", "34139CFC-9AC4-41E7-9D62-8833A52E732D", "ADB44695-919B-4579-B45D-8722C193191B")> _
<ProgId("SWAT_InputFileEdit.cmdBsnData")> _
Public Class cmdBsnData
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Registration and Unregistration"
    ''' <summary>
    ''' Called during COM registration with the class's registry key; adding the class to the
    ''' MxCommands category is what makes ArcMap list the command.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A getter with no body returns the type's default, here 0, so no bitmap is supplied; Checked,
    ''' HelpFile, Message and Tooltip likewise return False or Nothing.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "General Data (.BSN)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            If bSetup = True Then
                Return True
            End If

            Return False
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
            Return "General Data (.BSN)"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        frmBsnEditForm = New frmBsnEdit
        ' ShowDialog blocks the command until the dialog closes.
        frmBsnEditForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class

End Namespace
