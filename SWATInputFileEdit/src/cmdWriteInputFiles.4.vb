' Adds an ArcMap command, captioned "Rewrite SWAT Input Files", that opens frmWriteInputFiles as a
' modal dialog. The command holds no state. It stays disabled until the shared bSetup flag is
' True, which in the shown code happens when cmdPointSource.Enabled finds DoneModelSetup equal to
' 1 in MasterProgress.
Imports SWAT_InputFileEdit.frmWriteInputFiles
Imports SWAT_InputFileEdit.Module1
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileEdit

''' <summary>
''' The ProgId and the three ComClass GUIDs (class, interface, events) are the command's COM
''' identity and must stay fixed for existing registrations.
''' </summary>
<ProgId("SWAT_InputFileEdit.cmdWriteInputFiles"), _
   ComClass("69B2C972-FBCB-41D4-9EF2-49D5F5249838", "33E965C4-D225-4419-923D-F8ADFACF19D5", "A1551876-E640-4A3D-8E2C-069DDE1645B8")> _
Public Class cmdWriteInputFiles
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Called by COM registration to list the command under the ArcMap command category.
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
        ' Each click creates a new form and stores it in frmWriteInputFilesForm before showing it;
        ' control returns here when the dialog closes.
        frmWriteInputFilesForm = New frmWriteInputFiles
        frmWriteInputFilesForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The hook is not used.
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
            Return "Rewrite SWAT Input Files"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            ' The getter's name doubles as its return variable, and the value is always False.
            Checked = False
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' The flag is passed through unchanged as the enabled state.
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
            Return "Rewrite SWAT Input Files"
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
