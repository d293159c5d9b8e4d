' Adds an Inlet Discharges command that opens the point-source selection form set up for inlets.
' Before showing the form, OnClick sets its window text and label to "Select Inlet" and its mType
' to "ppi". cmdPointSource opens the same form with mType "pp", so apart from the text, mType is
' what differs between the two entries. Enabled follows the shared bSetup flag computed in
' cmdPointSource.Enabled, and Reg and Unreg add or remove the class in the host's commands
' category.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework

Namespace SWAT_InputFileEdit
<ComClass("4056FDD8-2E8F-49BD-AB38-93E530DE5C91", "670FE32E-98BE-4E2A-BAF2-8A7A501C687F", "7B920A6C-BEB6-48FC-8B3A-6DA8BD03499A"), _
 ProgId("SWAT_InputFileEdit.cmdInlet")> _
Public Class cmdInlet

    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "WSS MxCommand Category Registration"
<ComRegisterFunction()> _
Public Shared Sub Reg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
End Sub

<ComUnregisterFunction()> _
Public Shared Sub Unreg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
End Sub
#End Region

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Inlet Discharges"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Returns bSetup directly, so the command stays disabled until the project has been
            ' found with DoneModelSetup equal to 1.
            If bSetup Then
                Enabled = True
            Else
                Enabled = False
            End If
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
            Name = "Inlet Discharges"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' frmSelPtSrcForm is a shared variable that cmdPointSource also assigns; each click
        ' replaces it with a fresh form.
        frmSelPtSrcForm = New frmSelPtSrc
        frmSelPtSrcForm.Text = "Select Inlet"
        frmSelPtSrcForm.mLabelText = "Select Inlet"
        ' These settings must be made before ShowDialog, which does not return until the form has
        ' closed.
        frmSelPtSrcForm.mType = "ppi"
        frmSelPtSrcForm.ShowDialog()

    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property


End Class
End Namespace
