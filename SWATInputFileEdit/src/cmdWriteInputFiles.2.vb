' Adds the Rewrite SWAT Input Files command, which opens frmWriteInputFiles as a modal dialog. The
' class registers itself in the ArcMap commands category. Its Enabled check reads only the shared
' bSetup flag, so rewriting is offered only after cmdPointSource.Enabled has found model setup
' recorded as done. OnCreate keeps nothing from the application hook.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileGen.mSwatFunctions

Namespace SWAT_InputFileEdit
<ProgId("SWAT_InputFileEdit.cmdWriteInputFiles"), _
 ComClass("69B2C972-FBCB-41D4-9EF2-49D5F5249838", "33E965C4-D225-4419-923D-F8ADFACF19D5", "A1551876-E640-4A3D-8E2C-069DDE1645B8")> _
Public Class cmdWriteInputFiles
    Implements ICommand

#Region "ICommand Members"
    ''' <summary>
    ''' Invoked by COM registration with the class's registry key; MxCommands.Register makes the
    ''' class appear among ArcMap commands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Removes that registration when the assembly is unregistered.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Rewrite SWAT Input Files"

        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' bSetup stays False until cmdPointSource.Enabled reads DoneModelSetup = 1, so the
            ' command starts disabled.
            If bSetup = True Then
                Enabled = True
            Else
                Enabled = False
            End If

        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            Return Nothing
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
            Name = "Rewrite SWAT Input Files"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick

        ' Creates a new form on every click, kept in the shared frmWriteInputFilesForm field;
        ' ShowDialog does not return until the form is closed.
        frmWriteInputFilesForm = New frmWriteInputFiles
        frmWriteInputFilesForm.ShowDialog()

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property
#End Region

End Class
End Namespace
