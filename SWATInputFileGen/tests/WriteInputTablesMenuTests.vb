Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports Mono.Data.Sqlite

''' <summary>The "Write Input Tables" menu as the start joins it, on a project made with New SWAT
''' Project and delineated with 008 on its test DEM.</summary>
Partial Public Class WriteInputTablesMenuTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder, named with a 32-hex-digit GUID with no
    ''' hyphens, so projects never collide.
    ''' </summary>
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "gentest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_App As New ArcMapApplication
    Private ReadOnly m_Form As New MainForm(m_App)
    Private ReadOnly m_User As New User

    ''' <summary>
    ''' Parts must be loaded before Command can resolve any ProgID, and extensions must be started
    ''' before any command runs.
    ''' </summary>
    Public Sub New()
        Parts.LoadAll()
        m_App.StartExtensions()
        Directory.CreateDirectory(m_Dir)
    End Sub

    ''' <summary>
    ''' Order matters here. Every form except the main one is closed first. The SQLite pools are
    ''' cleared before the recursive delete, because a pooled connection still holding Basin.mdb
    ''' open could block the deletion.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToArray takes a snapshot, because closing a form changes OpenForms while it is being
        ' enumerated.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot m_Form).ToArray()
            f.Close()
            f.Dispose()
        Next
        m_User.Dispose()
        m_App.ShutdownExtensions()
        m_Form.Dispose()
        SqliteConnection.ClearAllPools()
        Directory.Delete(m_Dir, True)
    End Sub

    ''' <summary>
    ''' Each call builds a fresh command and calls OnCreate, so its Enabled reflects the project
    ''' state at that moment.
    ''' </summary>
    Private Function Command(ByVal progId As String) As ICommand
        Dim cmd As ICommand = CType(Activator.CreateInstance(Parts.Resolve(progId)), ICommand)
        cmd.OnCreate(m_App)
        Return cmd
    End Function

    ''' <summary>
    ''' Searches all nested controls by name; Single throws if the name matches no control or more
    ''' than one.
    ''' </summary>
    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True).Single()
    End Function

    Private Shared Function Data(ByVal name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name).Replace("/"c, "\"c)
    End Function

    ''' <summary>New SWAT Project into a new folder, as the user fills the set-up form.</summary>
    Private Function NewProject(ByVal name As String) As String
        ' Backslashes are used because callers append "\Basin.mdb" and similar paths to this
        ' value.
        Dim sWork As String = Path.Combine(m_Dir, name).Replace("/"c, "\"c)
        m_User.Answers("No")
        ' The setup form gets the project folder and a SWAT2012.mdb path inside it, then OK.
        m_User.On("Project Setup", Sub(f)
                                       Ctl(f, "txtOpenPath").Text = sWork
                                       Ctl(f, "txtSWATGDB").Text = sWork & "\SWAT2012.mdb"
                                       CType(Ctl(f, "cmdOk"), Button).PerformClick()
                                   End Sub)
        Command("SWAT_PM2.comProjectNew").OnClick()
        Return sWork
    End Function

    ''' <summary>008's delineation on the test DEM (DEM from disk, flow direction and accumulation,
    ''' streams, the outlet, delineation, subbasin parameters), then the HRU step's mark in
    ''' MasterProgress (DoneSoilLand = 1), as 005's HRU definition leaves it.</summary>
    Private Function Delineated() As String
        Dim sWork As String = NewProject("Basin")
        Command("SWAT_WD.ComAutoDelin").OnClick()
        ' The delineation form is found by its title among the visible open forms; its buttons are
        ' clicked directly below.
        Dim frm As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Visible AndAlso f.Text = "Watershed Delineation")
        m_User.On("Open DEM", Sub(f)
                                  CType(Ctl(f, "lstSelect"), ListBox).SelectedIndex = 0
                                  CType(Ctl(f, "cmdOK"), Button).PerformClick()
                              End Sub)
        ' The form with an empty title has a single TextBox, which takes the path of dem.asc.
        m_User.On("", Sub(f)
                          f.Controls.OfType(Of TextBox)().Single().Text = Data("dem.asc")
                          f.AcceptButton.PerformClick()
                      End Sub)
        ' These buttons are clicked in this order, because each delineation step works on the
        ' output of the one before it.
        For Each s As String In {"cmdOpenDem", "cmdFlowDirAndAcc", "cmdStream", "cmdSelect"}
            CType(Ctl(frm, s), Button).PerformClick()
        Next
        ' The outlet's map point is converted to screen pixels, and two ToolMouse calls are sent
        ' at that pixel.
        Dim pPoint As New ESRI.ArcGIS.Geometry.Point
        pPoint.PutCoords(500465, 4000015)
        Dim px, py As Integer
        CType(CType(m_App.Doc.Map.ScreenDisplay(), ScreenDisplay).DisplayTransformation, DisplayTransformation).FromMapPoint(pPoint, px, py)
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, px, py, 0), 0)
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, px, py, 0), 2)
        CType(Ctl(frm, "cmdDelineateWatershed"), Button).PerformClick()
        CType(Ctl(frm, "cmdCalSubbainParam"), Button).PerformClick()
        Execute(sWork & "\Basin.mdb", "UPDATE MasterProgress SET DoneSoilLand = 1")
        Return sWork
    End Function

    ''' <summary>
    ''' Opens a separate connection for each query, using a forward-slash data source, and returns
    ''' the first column of the first row. A query that returns no rows gives Nothing.
    ''' </summary>
    Private Shared Function Scalar(ByVal sDb As String, ByVal sql As String) As Object
        Using cn As New SqliteConnection("Data Source=" & sDb.Replace("\"c, "/"c))
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub TheMenuShowsItsCommandsAndWeatherStationsWaitsForTheHruDefinition()
        ' The toolbars must be shown before the menu exists among the form's ToolStrips.
        m_Form.ShowToolBars()
        Dim menu As ToolStripDropDownItem = m_Form.Controls.OfType(Of ToolStrip)() _
            .SelectMany(Function(s) s.Items.OfType(Of ToolStripDropDownItem)()) _
            .Single(Function(i) i.Text = "Write Input Tables")
        ' Only items with a Tag are counted, and the type name of each Tag is compared with the
        ' command class names.
        Dim items As String() = menu.DropDownItems.Cast(Of ToolStripItem)().Where(Function(i) i.Tag IsNot Nothing).Select(Function(i) i.Tag.GetType().Name).ToArray()
        Assert.Equal({"cmdWeather", "cmdWriteAll", "cmdFig", "cmdSol", "cmdWgn", "cmdSub", "cmdHru", "cmdRte", "cmdGw", "cmdWus",
                      "cmdMgt", "cmdChm", "cmdPnd", "cmdSwq", "cmdSep", "cmdOps", "cmdBsn", "cmdWwq", "cmdCio"}, items)

        ' A new project has DoneSoilLand = 0, so both commands start disabled. Setting the flag to
        ' 1 alone is enough to enable Weather Stations.
        Dim sWork As String = NewProject("Basin")
        Assert.Equal(0L, CLng(Scalar(sWork & "\Basin.mdb", "SELECT DoneSoilLand FROM MasterProgress")))
        Assert.False(Command("SWAT_InputFileGen.cmdWeather").Enabled)
        Assert.False(Command("SWAT_InputFileGen.cmdWriteAll").Enabled)
        Execute(sWork & "\Basin.mdb", "UPDATE MasterProgress SET DoneSoilLand = 1")
        Assert.True(Command("SWAT_InputFileGen.cmdWeather").Enabled)
    End Sub

End Class
