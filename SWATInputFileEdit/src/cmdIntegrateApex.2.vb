' Adds the Integrate APEX Model command to the SWAT Tools category; clicking it opens
' frmIntegrateAPEX as a modal dialog. The class keeps no state of its own. Availability follows
' the shared bSetup flag, and OnCreate ignores the application hook, so nothing here depends on
' OnCreate having run.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_PM2

Namespace SWAT_InputFileEdit
<ProgId("SWAT_InputFileEdit.cmdIntegrateApex"), _
 ComClass("bd09bbd0-e0bc-40f8-a29b-0bf2c2b3d898", "1cd28a28-0b2d-4d93-91f7-634d504788af", "7c0b4868-1ddd-452b-9085-597cd6e95367")> _
Public Class cmdIntegrateApex
    Implements ICommand

#Region "ICommand Members"

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Integrate APEX Model"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            ' Nothing becomes False for a Boolean, so the command is never drawn as checked.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' bSetup is set by cmdPointSource.Enabled when DoneModelSetup is 1; while it is False
            ' this command stays disabled.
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
            Name = "Integrate APEX Model"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick
        ' Each click replaces whatever form the shared frmIntegrateAPEXForm field held with a new
        ' one; ShowDialog blocks until it closes.
        frmIntegrateAPEXForm = New frmIntegrateAPEX
        frmIntegrateAPEXForm.ShowDialog()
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
