' ArcMap command for editing inlet discharges. It registers in the ArcMap command category and is
' enabled only while bSetup is True. On click it opens frmSelPtSrc configured for inlets.
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices


Namespace SWAT_InputFileEdit
''' <summary>
''' The ProgId and three GUIDs identify the command in the registry; Reg and Unreg below run when
''' that registration is added or removed.
''' </summary>
<ProgId("SWAT_InputFileEdit.cmdInlet"), _
ComClass("4056FDD8-2E8F-49BD-AB38-93E530DE5C91", "670FE32E-98BE-4E2A-BAF2-8A7A501C687F", "7B920A6C-BEB6-48FC-8B3A-6DA8BD03499A")> _
Public Class cmdInlet
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Registration and Unregistration"
    ''' <summary>
    ''' Adds the registered class to the MxCommands category so ArcMap offers it among its commands;
    ''' Unreg removes it again.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Inlet Discharges"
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
    ''' The host polls this; while bSetup is False, its default, the command is greyed out.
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
            Return "Inlet Discharges"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The caption, label text and the type code "ppi" are all set before ShowDialog, so they
        ' are in place when the form loads and runs modally.
        frmSelPtSrcForm = New frmSelPtSrc
        frmSelPtSrcForm.Text = "Select Inlet"
        frmSelPtSrcForm.mLabelText = "Select Inlet"
        frmSelPtSrcForm.mType = "ppi"
        frmSelPtSrcForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    ''' <summary>
    ''' An empty getter returns Nothing, so no tooltip is supplied.
    ''' </summary>
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
