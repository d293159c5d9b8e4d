' Adds the Inlet Discharges command. It reuses the frmSelPtSrc selection dialog that
' cmdPointSource also opens, setting its title, label and mType for inlets. The class registers
' itself in the ArcMap commands category. Enabled mirrors the shared bSetup flag, so the command
' is available only while that flag is True.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileGen.mSwatFunctions

Namespace SWAT_InputFileEdit
<ComClass("4056FDD8-2E8F-49BD-AB38-93E530DE5C91", "670FE32E-98BE-4E2A-BAF2-8A7A501C687F", "7B920A6C-BEB6-48FC-8B3A-6DA8BD03499A")> _
<ProgId("SWAT_InputFileEdit.cmdInlet")> _
Public Class cmdInlet
    Implements ICommand
    ''' <summary>
    ''' Runs at COM registration with the class's registry key and adds the class to the ArcMap
    ''' commands category through MxCommands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

#Region "ICommand Members"

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Inlet Discharges"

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
            ' bSetup is refreshed by cmdPointSource.Enabled from the project's DoneModelSetup
            ' field.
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
            Name = "Inlet Discharges"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick
        ' A new dialog is made on each click. Its properties must be set before ShowDialog, which
        ' is modal and returns only after the user closes the form.
        frmSelPtSrcForm = New frmSelPtSrc
        frmSelPtSrcForm.Text = "Select Inlet"
        frmSelPtSrcForm.mLabelText = "Select Inlet"
        ' This type code is what separates the inlet use of the form from the point-source
        ' command, which passes "pp".
        frmSelPtSrcForm.mType = "ppi"
        frmSelPtSrcForm.ShowDialog()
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
