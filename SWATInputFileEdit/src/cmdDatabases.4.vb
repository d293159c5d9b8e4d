' Adds an ArcMap command that opens the frmEditDatabases dialog. Unlike the commands gated by
' bSetup, it is enabled whenever the application caption names an existing file, so it can be used
' before model setup is done. OnCreate stores the application in the shared m_pApp field, which
' cmdPointSource.Enabled also reads to find the project database.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports SWAT_InputFileEdit.Module1
Imports SWAT_InputFileEdit.frmEditDatabases

Namespace SWAT_InputFileEdit

<ComClass("AC5F7938-F810-447F-8CBE-1B469F792D75", "DC563C6E-308A-4E12-8742-857A013BCC40", "E173D49A-60E3-4657-9A8B-6591ADEC9092"), _
   ProgId("SWAT_InputFileEdit.cmdDatabases")> _
Public Class cmdDatabases
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Overridden Class Methods"

    ''' <summary>
    ''' A command either create own form and show dialog
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick
        ' Each click replaces the shared frmEditDatabasesForm reference with a fresh modal form.
        frmEditDatabasesForm = New frmEditDatabases
        frmEditDatabasesForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        ' The hook is cast to IApplication and kept in the shared m_pApp field; a hook of any
        ' other type makes CType throw. Enabled relies on this having run first.
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Return "Databases"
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
            Dim fso As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")
            ' The window caption is treated as a database path. A caption that is the full path of
            ' an existing file enables the command, while a caption that is not a file path
            ' disables it.
            If fso.FileExists(m_pApp.Caption) Then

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
            Return "Databases"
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
