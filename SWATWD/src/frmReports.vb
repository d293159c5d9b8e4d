Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Framework
''' <summary>
''' Lists the watershed reports found in the project's Watershed\text folder and opens the chosen
''' one.
''' </summary>
Friend Class frmReports
    Inherits System.Windows.Forms.Form

    Private m_pApp As IApplication

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Call this before the form loads, because Load reads m_pApp.Caption.
    ''' </summary>
    Public Sub init(ByRef pApp As IApplication)
        m_pApp = pApp
    End Sub

    Private Function ReportDir() As String
        ' The caption holds the project database path; its folder is the project folder.
        ReportDir = Microsoft.VisualBasic.Left(m_pApp.Caption, InStrRev(m_pApp.Caption, "\") - 1) & "\Watershed\text\"
    End Function

    Private Sub frmReports_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        lstReports.Items.Clear()
        ' Only reports that exist on disk are listed.
        If System.IO.File.Exists(ReportDir() & "TopoRep.txt") Then
            lstReports.Items.Add("Topographic Report")
        End If
    End Sub

    Private Sub lstReports_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstReports.SelectedIndexChanged
        cmdOK.Enabled = (lstReports.SelectedIndex <> -1)
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error GoTo ErrHandler
        Dim sFile As String

        If lstReports.SelectedItem = "Topographic Report" Then
            sFile = "TopoRep.txt"
        End If
        ' Started straight from the PATH (no shell), the path in quotes as one argument.
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("notepad.exe", """" & ReportDir() & sFile & """") With {.UseShellExecute = False})
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
