' Adds a Databases command that opens the database editing form modally. OnCreate keeps the host
' application object in the shared m_pApp, and Enabled later reads that object's window caption as
' a file path, so OnCreate must have run before Enabled is queried. The command is enabled exactly
' when that caption names a file that exists, independent of the bSetup flag that most sibling
' commands use.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms

Namespace SWAT_InputFileEdit
<ComClass("AC5F7938-F810-447F-8CBE-1B469F792D75", "DC563C6E-308A-4E12-8742-857A013BCC40", "E173D49A-60E3-4657-9A8B-6591ADEC9092"), _
 ProgId("SWAT_InputFileEdit.cmdDatabases")> _
Public Class cmdDatabases

  Implements ESRI.ArcGIS.SystemUI.ICommand

  Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
    Get

    End Get
  End Property

  Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
    Get
      Caption = "Databases"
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

        Dim m_FSO As Scripting.FileSystemObject
        m_FSO = CreateObject("Scripting.FileSystemObject")
        ' For example, a caption naming an existing database file enables the command, while a
        ' caption that is not a path at all disables it.
        If Not m_FSO.FileExists(m_pApp.Caption) Then
            Enabled = False
            Exit Property
        End If

        Enabled = True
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
      Name = "Databases"
    End Get
  End Property

  Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
    frmEditDatabasesForm = New frmEditDatabases
    frmEditDatabasesForm.ShowDialog()
  End Sub

  Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
      ' cmdPointSource.Enabled also reads m_pApp.Caption, but cmdPointSource's own OnCreate does
      ' not set it.
      m_pApp = hook
  End Sub

  Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
    Get

    End Get
  End Property

End Class
End Namespace
