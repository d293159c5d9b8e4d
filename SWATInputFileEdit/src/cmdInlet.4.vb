' Adds an ArcMap command that opens the shared point-source selection dialog, set up for inlets.
' The same frmSelPtSrc form serves cmdPointSource, and the two OnClick handlers differ only in the
' title, the label and the mType code they pass in. The command is enabled only while the shared
' bSetup flag is True.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileEdit.Module1
Imports SWAT_InputFileEdit.frmSelPtSrc

Namespace SWAT_InputFileEdit

<ComClass("4056FDD8-2E8F-49BD-AB38-93E530DE5C91", "670FE32E-98BE-4E2A-BAF2-8A7A501C687F", "7B920A6C-BEB6-48FC-8B3A-6DA8BD03499A"), _
   ProgId("SWAT_InputFileEdit.cmdInlet")> _
Public Class cmdInlet
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Called at COM registration to list the class in the ArcMap command category; Unreg undoes
    ''' this.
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
        frmSelPtSrcForm = New frmSelPtSrc
        ' The title, label and mType are set before ShowDialog, so they are already in place when
        ' the modal form opens. The mType value "ppi" is what tells this use apart from the "pp"
        ' passed by the point-source command.
        frmSelPtSrcForm.Text = "Select Inlet"
        frmSelPtSrcForm.mLabelText = "Select Inlet"
        frmSelPtSrcForm.mType = "ppi"
        frmSelPtSrcForm.ShowDialog()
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
            Return "Inlet Discharges"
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
            ' bSetup is written by cmdPointSource.Enabled from the MasterProgress DoneModelSetup
            ' field, so this button follows whatever that getter found on its last read.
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
            Return "Inlet Discharges"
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
