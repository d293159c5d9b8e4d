' Adds an ArcMap command, captioned "Integrate APEX Model", that opens frmIntegrateAPEX as a modal
' dialog. It becomes available only after model setup, as reported by the shared bSetup flag. It
' keeps no state of its own; afterwards the form is reached through the shared
' frmIntegrateAPEXForm reference.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileEdit.frmIntegrateAPEX
Imports SWAT_InputFileEdit.Module1

Namespace SWAT_InputFileEdit

''' <summary>
''' The GUIDs fix the COM class, interface and event identities, and ArcMap customizations refer to
''' the command by these or by the ProgId, so they must stay stable.
''' </summary>
<ComClass("bd09bbd0-e0bc-40f8-a29b-0bf2c2b3d898", "1cd28a28-0b2d-4d93-91f7-634d504788af", "7c0b4868-1ddd-452b-9085-597cd6e95367"), _
   ProgId("SWAT_InputFileEdit.cmdIntegrateApex")> _
Public Class cmdIntegrateApex
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Overridden Class Methods"

    ''' <summary>
    ''' A command either create own form and show dialog
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick
        ' A fresh form is created on each click, so the form instance does not carry over values
        ' from an earlier use of the dialog.
        frmIntegrateAPEXForm = New frmIntegrateAPEX
        frmIntegrateAPEXForm.ShowDialog()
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
            Return "Integrate APEX Model"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Return "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            ' Assigning to the property name sets the return value, so the button is never drawn
            ' checked.
            Checked = False
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' Passes the bSetup flag through unchanged: True enables the button and False greys it
            ' out.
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
            Return "Integrate APEX Model"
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
