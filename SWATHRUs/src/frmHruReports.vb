' Lists the report text files found in the Watershed\text folder next to the project and opens the
' chosen one in Notepad. The project folder is cut from the application caption, up to its last
' backslash, both when the list is built on load and when OK is clicked. init must store the
' application before the form loads, because Load and OK both read m_pApp.Caption. Selecting an
' entry enables OK.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Framework
Public Class frmHruReports

	Dim m_pApp As IApplication

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

	''' <summary>
	''' Must run before the form is shown, since the Load handler reads m_pApp.Caption; an error
	''' here only shows a message and leaves m_pApp as it was.
	''' </summary>
	Public Sub init(ByVal pApp As IApplication)
        On Error GoTo L0
        m_pApp = pApp
        Exit Sub
L0:
        MsgBox("App:" & Err.Description)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim prs As New System.Diagnostics.Process
        Dim sFile As String
        Dim sFilePath As String

        If lstReports.SelectedItem = "Land Use, Soils, Slope Distribution" Then
            sFile = "LandUseSoilsReport.txt"
        ElseIf lstReports.SelectedItem = "Final HRU Distribution" Then
            sFile = "HRULandUseSoilsReport.txt"
        End If
        ' The caption is treated as a file path, and Left up to the last backslash drops its final
        ' segment; a caption of C:\a\b.mxd gives C:\a, so the file is looked for in
        ' C:\a\Watershed\text\.
        sFilePath = Microsoft.VisualBasic.Left(m_pApp.Caption, InStrRev(m_pApp.Caption, "\") - 1)
        sFilePath = sFilePath & "\Watershed\text\"
        ' Started straight from the PATH (no shell), the path in quotes as one argument.
        prs = System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("notepad.exe", """" & sFilePath & sFile & """") With {.UseShellExecute = False})
	End Sub

	Private Sub lstReports_SelectedValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstReports.SelectedValueChanged
        ' OK is usable only while a report is selected.
        If lstReports.SelectedItems.Count >= 1 Then
            cmdOK.Enabled = True
        Else
            cmdOK.Enabled = False
        End If
    End Sub

    Private Sub frmReports_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sDir As String

        Dim fsoReports As New Scripting.FileSystemObject

        ' This is the same folder derivation as in cmdOK_Click, and an entry is added only when
        ' its file exists at load time, so the list can be empty.
        sDir = Microsoft.VisualBasic.Left(Me.m_pApp.Caption, InStrRev(Me.m_pApp.Caption, "\") - 1)
        Me.lstReports.Items.Clear()
        If fsoReports.FileExists(sDir & "\Watershed\text\" & "LandUseSoilsReport.txt") Then
            lstReports.Items.Add("Land Use, Soils, Slope Distribution")
        End If
        If fsoReports.FileExists(sDir & "\Watershed\text\" & "HRULandUseSoilsReport.txt") Then
            lstReports.Items.Add("Final HRU Distribution")
        End If

    End Sub
End Class
