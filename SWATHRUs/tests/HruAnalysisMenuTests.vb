Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.SystemUI
Imports Mono.Data.Sqlite

''' <summary>The "HRU Analysis" menu as the start joins it, on a project made with New SWAT Project.</summary>
Partial Public Class HruAnalysisMenuTests
    Implements IDisposable

    ''' <summary>
    ''' Each test class instance gets a fresh folder, which Dispose removes again.
    ''' </summary>
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "hrutest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_App As New ArcMapApplication
    Private ReadOnly m_Form As New MainForm(m_App)
    Private ReadOnly m_User As New User

    Public Sub New()
        ' Parts are loaded and extensions started before any command is created.
        Parts.LoadAll()
        m_App.StartExtensions()
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Every form left open except the main form is closed; ToArray copies the list first
        ' because closing a form changes Application.OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot m_Form).ToArray()
            f.Close()
            f.Dispose()
        Next
        m_User.Dispose()
        ' The parts set the raster analysis default environment (mask, extent) for the rest of the
        ' session, as in ArcMap; each test's project starts from none.
        Dim pEnv As New ESRI.ArcGIS.GeoAnalyst.RasterAnalysis
        For i As Integer = 1 To 100
            pEnv.RestoreToPreviousDefaultEnvironment()
        Next
        m_App.ShutdownExtensions()
        m_Form.Dispose()
        ' Pooled SQLite connections can keep database files open; clearing the pools lets the
        ' folder delete below succeed.
        SqliteConnection.ClearAllPools()
        Directory.Delete(m_Dir, True)
    End Sub

    Private Function Command(ByVal progId As String) As ICommand
        ' Each call builds a new command instance, connected to the application through OnCreate.
        Dim cmd As ICommand = CType(Activator.CreateInstance(Parts.Resolve(progId)), ICommand)
        cmd.OnCreate(m_App)
        Return cmd
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        ' The search includes child controls; Single fails the test if the name is missing or
        ' found more than once.
        Return f.Controls.Find(name, True).Single()
    End Function

    ''' <summary>New SWAT Project into a new folder, as the user fills the set-up form.</summary>
    Private Function NewProject(ByVal name As String) As String
        ' The project path uses backslashes, the separator the project paths are joined with, as
        ' in "\SWAT2012.mdb".
        Dim sWork As String = Path.Combine(m_Dir, name).Replace("/"c, "\"c)
        m_User.Answers("No")
        ' The handler is registered before OnClick, which shows the set-up form.
        m_User.On("Project Setup", Sub(f)
                                       Ctl(f, "txtOpenPath").Text = sWork
                                       Ctl(f, "txtSWATGDB").Text = sWork & "\SWAT2012.mdb"
                                       CType(Ctl(f, "cmdOk"), Button).PerformClick()
                                   End Sub)
        Command("SWAT_PM2.comProjectNew").OnClick()
        Return sWork
    End Function

    Private Shared Function Scalar(ByVal sDb As String, ByVal sql As String) As Object
        ' Backslashes become "/" in the connection string; each call opens and closes its own
        ' connection and returns the first column of the first row.
        Using cn As New SqliteConnection("Data Source=" & sDb.Replace("\"c, "/"c))
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub TheMenuShowsItsCommandsAndLandUseSoilsSlopeWaitsForTheDelineation()
        m_Form.ShowToolBars()
        Dim menu As ToolStripDropDownItem = m_Form.Controls.OfType(Of ToolStrip)() _
            .SelectMany(Function(s) s.Items.OfType(Of ToolStripDropDownItem)()) _
            .Single(Function(i) i.Text = "HRU Analysis")
        ' The tags are checked in menu order by their type names.
        Assert.Equal(3, menu.DropDownItems.Count)
        Assert.Equal({"SWAT_HRUs.LUSoils", "SWAT_HRUs.HRUsCom", "SWAT_HRUs.ComHruReports"},
                     menu.DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Tag.GetType().FullName).ToArray())

        Dim sWork As String = NewProject("Basin")
        ' A fresh project has DoneWSDDel 0, and both commands must then be disabled.
        Assert.Equal(0L, CLng(Scalar(sWork & "\Basin.mdb", "SELECT DoneWSDDel FROM MasterProgress")))
        Assert.False(Command("SWAT_HRUs.LUSoils").Enabled)
        Assert.False(Command("SWAT_HRUs.HRUsCom").Enabled)
    End Sub

End Class
