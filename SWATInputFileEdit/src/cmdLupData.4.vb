' Adds an ArcMap command that opens the frmLupEdit dialog for land use update (.LUP) data, as its
' caption states. Enabled follows the shared bSetup flag. OnClick leaves the new form in the
' shared frmLupEditForm reference while the modal dialog is shown.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileEdit.frmLupEdit
Imports SWAT_InputFileEdit.Module1

Namespace SWAT_InputFileEdit

''' <summary>
''' ComClass exposes the class to COM under these three fixed GUIDs, and ProgId names it for
''' registration.
''' </summary>
<ComClass("f0ba946c-c7f7-4247-abe5-efba0227740a", "5ab16eac-996e-4a0e-9485-7f22f04310f1", "6f42e1a8-69f7-472e-845b-5f79e63d4108"), _
   ProgId("SWAT_InputFileEdit.cmdLupData")> _
Public Class cmdLupData
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Overridden Class Methods"

    ''' <summary>
    ''' A command either create own form and show dialog
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick
        ' Replacing frmLupEditForm on each click keeps a single reference. Because ShowDialog is
        ' modal, a second click cannot happen while the first dialog is open.
        frmLupEditForm = New frmLupEdit
        frmLupEditForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The hook is ignored, since nothing here needs the application object.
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
            Return "Land Use Update (.LUP)"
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
            ' When bSetup is True, for example once cmdPointSource has found DoneModelSetup = 1,
            ' the command becomes clickable.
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
            Return "Land Use Update (.LUP)"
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
