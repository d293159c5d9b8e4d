Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.SystemUI
Imports Mono.Data.Sqlite
Imports SWAT_WD

''' <summary>The watershed delineator's jobs, run through its commands as the start joins them, on
''' a project made with New SWAT Project.</summary>
Partial Public Class WatershedDelineationTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temp folder with a GUID in its name, so projects never
    ''' collide between tests.
    ''' </summary>
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "wdtest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_App As New ArcMapApplication
    Private ReadOnly m_Form As New MainForm(m_App)
    Private ReadOnly m_User As New User

    Public Sub New()
        ' Parts must be loaded before StartExtensions, which creates the extension types that
        ' Parts lists.
        Parts.LoadAll()
        m_App.StartExtensions()
        ' The delineator's settings live in module state for the whole session: each test starts
        ' as a fresh session does.
        gxdic.RemoveAll()
        gxe_btnIDClicked = 0
        bolWshdFormOpen = False
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToArray copies the list first, because closing a form changes Application.OpenForms
        ' while the loop runs.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot m_Form).ToArray()
            f.Close()
            f.Dispose()
        Next
        m_User.Dispose()
        m_App.ShutdownExtensions()
        m_Form.Dispose()
        ' Pooled SQLite connections can keep the project databases open, so the pools are cleared
        ' before the folder is deleted.
        SqliteConnection.ClearAllPools()
        Directory.Delete(m_Dir, True)
    End Sub

    Private Function Command(ByVal progId As String) As ICommand
        ' A fresh command instance is made on each call, and OnCreate hooks it to the application,
        ' so Enabled reflects the current project state.
        Dim cmd As ICommand = CType(Activator.CreateInstance(Parts.Resolve(progId)), ICommand)
        cmd.OnCreate(m_App)
        Return cmd
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        ' The search reaches nested controls, and Single fails the test when the name matches no
        ' control or more than one.
        Return f.Controls.Find(name, True).Single()
    End Function

    ''' <summary>New SWAT Project into a new folder, as the user fills the set-up form.</summary>
    Private Function NewProject(ByVal name As String) As String
        ' The project path uses backslashes, as the set-up form and the later Local conversion
        ' expect.
        Dim sWork As String = Path.Combine(m_Dir, name).Replace("/"c, "\"c)
        ' The "No" answers the "Save current document?" prompt that New SWAT Project raises first.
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
        ' Single requires exactly one visible form with this title; a hidden form with the same
        ' title is ignored.
        Return Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Visible AndAlso f.Text = title)
    End Function

    ''' <summary>The test data (a DEM of 30 x 30 cells of 30 m falling to the south, a stream, a mask,
    ''' outlets and pre-defined watersheds and streams) in the Windows form the catalog dialog takes.</summary>
    Private Shared Function Data(ByVal name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name).Replace("/"c, "\"c)
    End Function

    ''' <summary>Answers the next choice dialog titled title with its item-th entry.</summary>
    Private Sub Pick(ByVal title As String, ByVal item As Integer)
        m_User.On(title, Sub(f)
                             CType(Ctl(f, "lstSelect"), ListBox).SelectedIndex = item
                             CType(Ctl(f, "cmdOK"), Button).PerformClick()
                         End Sub)
    End Sub

    ''' <summary>Types a path into the next catalog dialog and opens it.</summary>
    Private Sub Browse(ByVal sPath As String)
        m_User.On("", Sub(f)
                          ' The catalog dialog must have exactly one text box; its accept button
                          ' opens the typed path.
                          f.Controls.OfType(Of TextBox)().Single().Text = sPath
                          f.AcceptButton.PerformClick()
                      End Sub)
    End Sub

    Private Function LayerNames() As List(Of String)
        ' Names are read by index over the focus map's layers, so duplicate names are kept and can
        ' be counted.
        Return Enumerable.Range(0, m_App.Doc.Map.LayerCount).Select(Function(i) CStr(m_App.Doc.Map.Layer(i).Name)).ToList()
    End Function

    Private Shared Sub Press(ByVal frm As Form, ByVal name As String)
        CType(Ctl(frm, name), Button).PerformClick()
    End Sub

    Private Shared Function Local(ByVal sPath As String) As String
        ' This reverses the backslash form, for File.Exists and OpenDocument on the local file
        ' system.
        Return sPath.Replace("\"c, "/"c)
    End Function

    ''' <summary>A new project with the delineation form open on it.</summary>
    Private Function OpenForm(ByRef sWork As String) As Form
        sWork = NewProject("Basin")
        Command("SWAT_WD.ComAutoDelin").OnClick()
        Return Shown("Watershed Delineation")
    End Function

    ''' <summary>DEM set-up: the test DEM opened from disk.</summary>
    Private Sub OpenDem(ByVal frm As Form)
        Pick("Open DEM", 0)
        Browse(Data("dem.asc"))
        Press(frm, "cmdOpenDem")
    End Sub

    <Fact>
    Public Sub AutomaticDelineationOpensTheFormOnANewProject()
        NewProject("Basin")
        Dim cmd As ICommand = Command("SWAT_WD.ComAutoDelin")
        Assert.True(cmd.Enabled)
        ' The reports command stays disabled until a delineation exists, even with a project open.
        Assert.False(Command("SWAT_WD.ComWdReports").Enabled)

        cmd.OnClick()
        Dim frm As Form = Shown("Watershed Delineation")
        Assert.True(Ctl(frm, "cmdOpenDem").Enabled)
        For Each s As String In {"cmdMapInfo", "cmdFlowDirAndAcc", "cmdStream", "cmdSelect", "cmdDelineateWatershed", "cmdCalSubbainParam"}
            Assert.False(Ctl(frm, s).Enabled, s)
        Next
        ' The delineation command disables itself while its form is open and is enabled again once
        ' the form exits.
        Assert.False(cmd.Enabled)
        ' Opening the form adds no message of its own; only the two from project set-up are
        ' present.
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

    <Fact>
    Public Sub ChoiceDialogCancelAnswersMinusOne()
        dialogBoxSetting(mxeDlg.mxeDlg_mask, "Mask", "Select Option")
        m_User.On("Mask", Sub(f) CType(Ctl(f, "cmdCancel"), Button).PerformClick())
        frmDialogBox.DefInstance.ShowDialog()
        ' Cancel sets the choice to -1 and leaves the mask selection at 0.
        Assert.Equal(-1, CInt(gxe_dlgSelected))
        Assert.Equal(0, CInt(gxe_maskSelected))
    End Sub

    <Fact>
    Public Sub OpenDemFromDiskSavesTheSourceDem()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        Assert.Equal({"Save current document?", "Project setup is done."}, m_User.Messages)
        ' The source DEM grid is written into the project's Watershed\Grid folder.
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\SourceDem")))
        Assert.Contains("SourceDEM", LayerNames())
        Assert.True(Ctl(frm, "cmdFlowDirAndAcc").Enabled)
    End Sub

    <Fact>
    Public Sub FlowDirectionAndAccumulationMakesTheGrids()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        Press(frm, "cmdFlowDirAndAcc")
        ' The grid step appends exactly one message, after the two from set-up.
        Assert.Equal({"Save current document?", "Project setup is done.", "End of DEM grid preprocessing."}, m_User.Messages)
        For Each g As String In {"FillDem", "FlowDir", "FlowAcc"}
            Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\" & g)), g)
        Next
        Assert.True(Ctl(frm, "cmdStream").Enabled)
    End Sub

End Class
