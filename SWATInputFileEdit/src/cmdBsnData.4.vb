' Adds an ArcMap command that opens the frmBsnEdit editor as a modal dialog. It is enabled only
' while the shared bSetup flag is True. In the shown code, cmdPointSource.Enabled sets that flag
' from the DoneModelSetup field of the project's MasterProgress table.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileEdit.frmBsnEdit
Imports SWAT_InputFileEdit.Module1

Namespace SWAT_InputFileEdit

''' <summary>
''' The three GUIDs are the class, interface and event identifiers that COM uses for this command,
''' and ProgId is its registered name.
''' </summary>
<ComClass("30440172-FD29-4814-B3D9-66B2DCE26327", "34139CFC-9AC4-41E7-9D62-8833A52E732D", "ADB44695-919B-4579-B45D-8722C193191B"), _
    ProgId("SWAT_InputFileEdit.cmdBsnData")> _
Public Class cmdBsnData
    Implements ESRI.ArcGIS.SystemUI.ICommand


#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs at COM registration and lists the class in the ArcMap command category, so it can be
    ''' placed on a toolbar.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)

    End Sub
#End Region

#Region "Overridden Class Methods"

    ''' <summary>
    ''' A command either create own form and show dialog
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick
        ' Each click builds a new form in the shared frmBsnEditForm reference, and ShowDialog
        ' blocks until that form closes.
        frmBsnEditForm = New frmBsnEdit
        frmBsnEditForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Nothing is kept from the hook.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Return "General Data (.BSN)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            Checked = False
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' The framework polls this getter; while bSetup is False the button is greyed out and
            ' OnClick is not called.
            If bSetup = True Then
                Enabled = True
            Else
                Enabled = False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Return "General Data (.BSN)"
        End Get
    End Property

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property
#End Region
End Class
End Namespace
