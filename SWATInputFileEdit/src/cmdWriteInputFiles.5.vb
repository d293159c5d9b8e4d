' Adds a Rewrite SWAT Input Files command that opens the input-file writing form as a modal
' dialog. Its Enabled getter returns the shared bSetup flag set by cmdPointSource.Enabled, so the
' command becomes available once the project's MasterProgress row has DoneModelSetup equal to 1.
' OnCreate ignores the hook, and the remaining ICommand getters return their type's default.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework

Namespace SWAT_InputFileEdit
<ComClass("69B2C972-FBCB-41D4-9EF2-49D5F5249838", "33E965C4-D225-4419-923D-F8ADFACF19D5", "A1551876-E640-4A3D-8E2C-069DDE1645B8"), _
 ProgId("SWAT_InputFileEdit.cmdWriteInputFiles")> _
Public Class cmdWriteInputFiles

    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "WSS MxCommand Category Registration"
''' <summary>
''' Runs at COM registration with the class's registry key and adds the class to the host's commands
''' category; Unreg undoes this at unregistration.
''' </summary>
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
            Caption = "Rewrite SWAT Input Files"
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
            ' Nothing is checked here beyond bSetup, so a flag left over from an earlier project
            ' stays in effect until cmdPointSource.Enabled runs again.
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
            Name = "Rewrite SWAT Input Files"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A fresh form is created on each click and stored in the shared frmWriteInputFilesForm;
        ' ShowDialog returns only after the form closes.
        frmWriteInputFilesForm = New frmWriteInputFiles
        frmWriteInputFilesForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property


End Class
End Namespace
