' ArcMap command that opens the APEX model integration dialog. Enabled follows the shared bSetup
' flag. OnClick creates a new frmIntegrateAPEX in the module field and shows it modally, and
' OnCreate ignores the hook.
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices


Namespace SWAT_InputFileEdit
''' <summary>
''' The GUIDs are written in lower case, which COM treats the same as upper case; they fix the
''' class, interface and event IDs of this command.
''' </summary>
<ComClass("bd09bbd0-e0bc-40f8-a29b-0bf2c2b3d898", "1cd28a28-0b2d-4d93-91f7-634d504788af", "7c0b4868-1ddd-452b-9085-597cd6e95367"), _
ProgId("SWAT_InputFileEdit.cmdIntegrateApex")> _
Public Class cmdIntegrateApex
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()
    End Sub

    ''' <summary>
    ''' An empty getter returns 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Integrate APEX Model"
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

    ''' <summary>
    ''' Returns True only when bSetup is True, and the flag starts False.
    ''' </summary>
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
            Return "Integrate APEX Model"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        frmIntegrateAPEXForm = New frmIntegrateAPEX
        ' The field is overwritten with a new instance on every click, and ShowDialog holds the
        ' command until the dialog is closed.
        frmIntegrateAPEXForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
