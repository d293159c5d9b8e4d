' Adds an ArcMap command that opens the frmSelRes dialog as a modal window. The class keeps no
' state: the form goes into the shared frmSelResForm reference, and availability is read from the
' shared bSetup flag, which cmdPointSource.Enabled sets from the project's MasterProgress table.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileEdit.Module1
Imports SWAT_InputFileEdit.frmSelRes

Namespace SWAT_InputFileEdit


''' <summary>
''' The class, interface and event GUIDs identify this command to COM, and the ProgId is the string
''' name registered alongside them.
''' </summary>
<ComClass("BAEC1410-5DFA-4C85-BF02-9E83B8439BD5", "156511EA-6391-4397-9222-43416302B2FD", "CED12A97-4C98-416B-8D75-CAF66073BAEB"), _
   ProgId("SWAT_InputFileEdit.cmdReservoirs")> _
Public Class cmdReservoirs
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the class as an ArcMap command when the assembly is registered for COM.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Removes that category entry when the assembly is unregistered.
    ''' </summary>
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
        ' Unlike the point-source and inlet commands, this one sets no fields on the form before
        ' ShowDialog.
        frmSelResForm = New frmSelRes
        frmSelResForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Return "Reservoirs"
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
            ' The flag stays False until a model setup has been recorded, so the frmSelRes dialog
            ' cannot be opened on a project without setup.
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
            Return "Reservoirs"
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
