' Adds the Databases command, which opens the frmEditDatabases dialog. Its Enabled check does not
' read bSetup. It depends only on whether the application caption names an existing file. It reads
' that caption through the IApplication reference that OnCreate stores in the shared m_pApp field,
' so OnCreate must run before Enabled is polled.
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports System.Windows.Forms
Imports SWAT_InputFileGen
Imports ESRI.ArcGIS.Framework

Namespace SWAT_InputFileEdit
<ProgId("SWAT_InputFileEdit.cmdDatabases"), _
 ComClass("AC5F7938-F810-447F-8CBE-1B469F792D75", "DC563C6E-308A-4E12-8742-857A013BCC40", "E173D49A-60E3-4657-9A8B-6591ADEC9092")> _
Public Class cmdDatabases

    Implements ICommand

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get

            Caption = "Databases"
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

            Dim fso As Scripting.FileSystemObject

            ' A late-bound FileSystemObject is created on every evaluation of Enabled, only to
            ' test the path.
            fso = CreateObject("Scripting.FileSystemObject")

            ' The application caption is treated as a file path; when nothing exists at that path
            ' the command is disabled and the getter returns early.
            If fso.FileExists(m_pApp.Caption) = False Then
                Enabled = False

                Exit Property

            End If
            Enabled = True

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
            Name = "Databases"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick
        frmEditDatabasesForm = New frmEditDatabases
        frmEditDatabasesForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

        ' CType throws InvalidCastException if the hook is not an IApplication;
        ' cmdPointSource.Enabled also reads the stored m_pApp.
        m_pApp = CType(hook, IApplication)

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property
End Class
End Namespace
