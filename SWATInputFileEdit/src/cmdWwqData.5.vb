' Adds an ArcMap command that opens the frmWwqEdit dialog, captioned for water quality (.WWQ)
' data, as a modal window. The form instance is kept in the shared frmWwqEditForm reference. The
' command follows the shared bSetup flag, so it becomes usable only after that flag reports the
' project as set up.
Imports SWAT_InputFileEdit.frmWwqEdit
Imports SWAT_InputFileEdit.Module1

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileEdit

''' <summary>
''' COM sees this class under these fixed class, interface and event GUIDs and the given ProgId.
''' </summary>
<ProgId("SWAT_InputFileEdit.cmdWwqData"), _
   ComClass("931F1FDD-072F-402F-B76C-9767669F6142", "07FCD9EC-FE24-4447-9143-3E761CD251B9", "789C6CAE-FF47-453A-A5E9-60AFB1F5A37A")> _
Public Class cmdWwqData
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Adds the class to the ArcMap command category when the assembly is registered.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)

    End Sub

    ''' <summary>
    ''' Takes the class out of that category on unregistration.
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
        ' Because a new instance is made on each click, the shared reference always points at the
        ' most recent dialog.
        frmWwqEditForm = New frmWwqEdit
        frmWwqEditForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' No application reference is stored from the hook.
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
            Return "Water Quality Data (.WWQ)"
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
            ' When bSetup is True the button is enabled; when it is False the button is greyed out
            ' and OnClick is blocked.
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
            Return "Water Quality Data (.WWQ)"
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
