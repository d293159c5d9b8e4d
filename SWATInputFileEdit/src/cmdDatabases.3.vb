' Adds a "Databases" button to the "SWAT Tools" category, and clicking it opens frmEditDatabases
' modally. Unlike the bSetup-gated commands, this button enables itself only when the
' application's caption names an existing file. That check depends on OnCreate having already
' stored the hook in the shared m_pApp. cmdPointSource reads the same m_pApp and treats its
' caption as the path of the project's output geodatabase.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' The three GUIDs are the class, interface and event IDs that ComClass exposes to COM. Existing
''' registrations depend on them staying unchanged.
''' </summary>
<ComClass("AC5F7938-F810-447F-8CBE-1B469F792D75", "DC563C6E-308A-4E12-8742-857A013BCC40", "E173D49A-60E3-4657-9A8B-6591ADEC9092"), _
 ProgId("SWAT_InputFileEdit.cmdDatabases")> _
Public Class cmdDatabases
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()
        MyBase.New()
    End Sub

#Region "ICommand Members"
    'return the tool's bitmap
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    'return the button caption
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Databases"
        End Get
    End Property
    'return the defined category
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    'return checkmark for tool button
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Checked = False
        End Get
    End Property
    'return enabled/disabled for tool button
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' A new late-bound Scripting.FileSystemObject is created on every query of Enabled.
            ' Because Option Strict is Off, the assignment from CreateObject compiles without a
            ' cast.
            Dim fso As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")
            ' The entire caption string is tested as a file path. Any caption that is not the path
            ' of an existing file disables the button.
            If Not fso.FileExists(m_pApp.Caption) Then
                Enabled = False
            Else
                Enabled = True
            End If

        End Get
    End Property
    'return helpcontext ID for tool button
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            HelpContextID = 0
        End Get
    End Property
    'return helpfile for tool button
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            HelpFile = vbNullString
        End Get
    End Property
    'return tool's status bar message
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Message = vbNullString
        End Get
    End Property
    'return tool's name
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Databases"
        End Get
    End Property
    'return tool's tooltip
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Tooltip = vbNullString

        End Get
    End Property
    'activated when the user clicks on the tool
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' Each click creates a new form and stores it in frmEditDatabasesForm, replacing any
        ' earlier instance. ShowDialog blocks until the user closes the form.
        frmEditDatabasesForm = New frmEditDatabases
        frmEditDatabasesForm.ShowDialog()

    End Sub
    'this routine initializes the tool
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Stores the hook object that the framework passes on creation in the shared m_pApp.
        ' Enabled here, and the Enabled getter of cmdPointSource, read its Caption, so they need
        ' this assignment to have run first.
        m_pApp = hook
    End Sub

#End Region
End Class
End Namespace
