Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.SystemUI
Imports Mono.Data.Sqlite

''' <summary>The watershed delineator's jobs, run through its commands as the start joins them, on
''' a project made with New SWAT Project.</summary>
Public Class WatershedDelineationTests
    Implements IDisposable

    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "wdtest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_App As New ArcMapApplication
    Private ReadOnly m_Form As New MainForm(m_App)
    Private ReadOnly m_User As New User

    Public Sub New()
        Parts.LoadAll()
        m_App.StartExtensions()
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot m_Form).ToArray()
            f.Dispose()
        Next
        m_User.Dispose()
        m_App.ShutdownExtensions()
        m_Form.Dispose()
        SqliteConnection.ClearAllPools()
        Directory.Delete(m_Dir, True)
    End Sub

    Private Function Command(ByVal progId As String) As ICommand
        Dim cmd As ICommand = CType(Activator.CreateInstance(Parts.Resolve(progId)), ICommand)
        cmd.OnCreate(m_App)
        Return cmd
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True).Single()
    End Function

    ''' <summary>New SWAT Project into a new folder, as the user fills the set-up form.</summary>
    Private Function NewProject(ByVal name As String) As String
        Dim sWork As String = Path.Combine(m_Dir, name).Replace("/"c, "\"c)
        m_User.Answers("No")
        m_User.On("Project Setup", Sub(f)
                                       Ctl(f, "txtOpenPath").Text = sWork
                                       Ctl(f, "txtSWATGDB").Text = sWork & "\SWAT2012.mdb"
                                       CType(Ctl(f, "cmdOk"), Button).PerformClick()
                                   End Sub)
        Command("SWAT_PM2.comProjectNew").OnClick()
        Return sWork
    End Function

    Private Shared Function Shown(ByVal title As String) As Form
        Return Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Visible AndAlso f.Text = title)
    End Function

    <Fact>
    Public Sub AutomaticDelineationOpensTheFormOnANewProject()
        NewProject("Basin")
        Dim cmd As ICommand = Command("SWAT_WD.ComAutoDelin")
        Assert.True(cmd.Enabled)
        Assert.False(Command("SWAT_WD.ComWdReports").Enabled)

        cmd.OnClick()
        Dim frm As Form = Shown("Watershed Delineation")
        Assert.True(Ctl(frm, "cmdOpenDem").Enabled)
        For Each s As String In {"cmdMapInfo", "cmdFlowDirAndAcc", "cmdStream", "cmdSelect", "cmdDelineateWatershed", "cmdCalSubbainParam"}
            Assert.False(Ctl(frm, s).Enabled, s)
        Next
        Assert.False(cmd.Enabled)
        Assert.Equal({"Save current document?", "Project setup is done."}, m_User.Messages)

        CType(Ctl(frm, "cmdExit"), Button).PerformClick()
        Assert.False(frm.Visible)
        Assert.True(cmd.Enabled)
    End Sub

    <Fact>
    Public Sub WithNoProjectTheCommandsAreDisabled()
        Assert.False(Command("SWAT_WD.ComAutoDelin").Enabled)
        Assert.False(Command("SWAT_WD.ComWdReports").Enabled)
    End Sub

End Class
