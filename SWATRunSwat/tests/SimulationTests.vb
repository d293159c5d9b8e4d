Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.SystemUI
Imports Mono.Data.Sqlite

''' <summary>
''' The "SWAT Simulation" menu as the start joins it, on a project made with New SWAT Project whose
''' input tables and TxtInOut files (data\TxtInOut) stand for what Write All gives (res: what HRU
''' Definition gives).
''' </summary>
Public Class SimulationTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder named by a new GUID, so tests never share
    ''' files. Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "runtest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_App As New ArcMapApplication
    Private ReadOnly m_Form As New MainForm(m_App)
    Private ReadOnly m_User As New User
    ''' <summary>
    ''' m_Work and m_Db are set only by NewProject, so InWork, Execute, and Column without sDb need
    ''' NewProject to have run first.
    ''' </summary>
    Private m_Work, m_Db As String

    Public Sub New()
        ' The parts are loaded before the extensions start and before any Command call, which
        ' resolves program IDs through Parts.Resolve.
        Parts.LoadAll()
        m_App.StartExtensions()
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Every open form except the main one is closed and disposed. ToArray copies the list
        ' first, because closing a form changes Application.OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot m_Form).ToArray()
            f.Close()
            f.Dispose()
        Next
        m_User.Dispose()
        m_App.ShutdownExtensions()
        m_Form.Dispose()
        ' The connections are cleared on Module1, which the RunSwat module's properties also read,
        ' so the next test starts without this test's connections.
        SWAT_InputFileGen.Module1.cnSwatInput = Nothing
        SWAT_InputFileGen.Module1.cnSwatParam = Nothing
        ' Pooled SQLite connections keep the database files open, so the pools are released before
        ' the folder is deleted. The current directory is also moved out of m_Dir, which cannot be
        ' deleted while it is current on Windows.
        SqliteConnection.ClearAllPools()
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(m_Dir, True)
    End Sub

    Private Function Command(ByVal progId As String) As ICommand
        ' Each call builds a new instance and hooks it to the test's application through OnCreate.
        Dim cmd As ICommand = CType(Activator.CreateInstance(Parts.Resolve(progId)), ICommand)
        cmd.OnCreate(m_App)
        Return cmd
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        ' Find with True also searches nested containers. Single throws when the name is missing
        ' or repeated.
        Return f.Controls.Find(name, True).Single()
    End Function

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        CType(Ctl(f, name), Button).PerformClick()
    End Sub

    Private Function InWork(ByVal sRel As String) As String
        ' Paths written Windows-style in the tests become forward-slash paths under m_Work, so
        ' "Scenarios\Default\TxtInOut" also resolves where backslash is not a separator.
        Return Path.Combine(m_Work, sRel.Replace("\"c, "/"c))
    End Function

    ''' <summary>New SWAT Project, then the tables and files Write All leaves (DoneModelSetup = 1).</summary>
    Private Sub NewProject(Optional ByVal bSetup As Boolean = True)
        m_Work = Path.Combine(m_Dir, "Basin")
        ' The Project Setup form is given the project folder in backslash form, with SWAT2012.mdb
        ' inside that folder as the SWAT database.
        Dim sWork As String = m_Work.Replace("/"c, "\"c)
        m_User.Answers("No")
        m_User.On("Project Setup", Sub(f)
                                       Ctl(f, "txtOpenPath").Text = sWork
                                       Ctl(f, "txtSWATGDB").Text = sWork & "\SWAT2012.mdb"
                                       Click(f, "cmdOk")
                                   End Sub)
        Command("SWAT_PM2.comProjectNew").OnClick()
        m_Db = InWork("Basin.mdb")
        ' The seeded values the tests rely on are: cio with NBYR 2 from 2009, two subbasins each
        ' with AGRL as HRU 1 and FRST as HRU 2, CN2 77 for AGRL and 55 for FRST, and GWQMN 1000 in
        ' every HRU.
        Execute("CREATE TABLE cio (OID INTEGER PRIMARY KEY, NBYR INTEGER, IYR INTEGER, IDAF INTEGER, IDAL INTEGER, IPRINT INTEGER, NYSKIP INTEGER, PCPSIM INTEGER);" &
                "INSERT INTO cio (NBYR, IYR, IDAF, IDAL, IPRINT, NYSKIP, PCPSIM) VALUES (2, 2009, 1, 365, 1, 0, 1);" &
                "CREATE TABLE sub (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, SUB_KM DOUBLE, HRUTOT INTEGER);" &
                "INSERT INTO sub (SUBBASIN, SUB_KM, HRUTOT) VALUES (1, 2.5, 2), (2, 1.5, 2);" &
                "CREATE TABLE hru (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLOPE_CD TEXT, HRU_FR DOUBLE, ESCO DOUBLE);" &
                "INSERT INTO hru (SUBBASIN, HRU, LANDUSE, SOIL, SLOPE_CD, HRU_FR, ESCO) VALUES (1, 1, 'AGRL', 'TX047', '0-9', 0.6, 0.95), (1, 2, 'FRST', 'TX047', '0-9', 0.4, 0.95), (2, 1, 'AGRL', 'TX236', '0-9', 0.6, 0.95), (2, 2, 'FRST', 'TX236', '9-9999', 0.4, 0.95);" &
                "CREATE TABLE mgt1 (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLOPE_CD TEXT, CN2 DOUBLE);" &
                "INSERT INTO mgt1 (SUBBASIN, HRU, LANDUSE, SOIL, SLOPE_CD, CN2) SELECT SUBBASIN, HRU, LANDUSE, SOIL, SLOPE_CD, CASE LANDUSE WHEN 'AGRL' THEN 77 ELSE 55 END FROM hru;" &
                "CREATE TABLE mgt2 (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, YEAR INTEGER, MONTH INTEGER, DAY INTEGER, HUSC DOUBLE, MGT_OP INTEGER);" &
                "CREATE TABLE gw (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, GWQMN DOUBLE, ALPHA_BF DOUBLE);" &
                "INSERT INTO gw (SUBBASIN, HRU, GWQMN, ALPHA_BF) SELECT SUBBASIN, HRU, 1000, 0.048 FROM hru;" &
                "CREATE TABLE bsn (OID INTEGER PRIMARY KEY, SURLAG DOUBLE);" &
                "INSERT INTO bsn (SURLAG) VALUES (4);")
        ' These tables get only key columns, so the code that reads them finds the tables present
        ' but without parameter data.
        For Each sTable As String In {"sol", "wus", "rte", "wgn", "pnd", "swq", "wwq", "chm", "ops", "sep"}
            Execute("CREATE TABLE " & sTable & " (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER);")
        Next
        ' The delineation's outlets, no reservoir: HRU Definition makes res (empty).
        AddPoints(m_Db, "(1, 1, 'L'), (2, 2, 'L')")
        DefineHrus(m_App, m_User, m_Db)
        ' DoneModelSetup is the progress flag Run SWAT waits for. NewProject(False) leaves it 0 so
        ' the menu test can see the command disabled first.
        Execute("UPDATE MasterProgress SET DoneModelSetup = " & If(bSetup, 1, 0) & ";")
        Dim sTxt As String = InWork("Scenarios\Default\TxtInOut")
        ' The model's text input comes from data\TxtInOut next to the test assembly. File.Copy
        ' needs Default\TxtInOut to exist already and throws if a file of that name is there.
        For Each sFile As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "TxtInOut"))
            File.Copy(sFile, Path.Combine(sTxt, Path.GetFileName(sFile)))
        Next
        ' Messages from making the project and defining HRUs are dropped, so tests see only their
        ' own.
        m_User.Messages.Clear()
    End Sub

    Private Sub Execute(ByVal sql As String)
        ' Each call opens its own connection and closes it at End Using, so the file is never held
        ' between steps. A string of several semicolon-separated statements runs in one
        ' ExecuteNonQuery.
        Using cn As New SqliteConnection("Data Source=" & m_Db)
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Function Column(ByVal sql As String, Optional ByVal sDb As String = Nothing) As List(Of Object)
        Dim values As New List(Of Object)
        ' When sDb is Nothing, the project database is used. Only the first column of each row is
        ' kept, so a UNION ALL query returns its parts in order as one list.
        Using cn As New SqliteConnection("Data Source=" & If(sDb, m_Db))
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        values.Add(rdr.GetValue(0))
                    End While
                End Using
            End Using
        End Using
        Return values
    End Function

    ''' <summary>Run SWAT through its form: the period, Setup SWAT Run, Run SWAT.</summary>
    Private Sub RunSwat(ByVal dStart As Date, ByVal dEnd As Date)
        Dim cmd As ICommand = Command("SWAT_RunSWAT.cmdRunSwat")
        ' Enabled is asserted before OnClick, so the project is polled as the menu would poll it
        ' before the command runs.
        Assert.True(cmd.Enabled)
        m_User.On("Run SWAT", Sub(f)
                                  CType(Ctl(f, "dtpStart"), DateTimePicker).Value = dStart
                                  CType(Ctl(f, "dtpEnd"), DateTimePicker).Value = dEnd
                                  ' Monthly printing is chosen, and the run test then expects
                                  ' IPRINT 0 in cio.
                                  CType(Ctl(f, "optMonthly"), RadioButton).Checked = True
                                  Click(f, "cmdSetup")
                                  Click(f, "cmdRun")
                                  Click(f, "cmdCancel")
                              End Sub)
        cmd.OnClick()
    End Sub

    <Fact>
    Public Sub TheMenuShowsItsCommandsAndRunSwatWaitsForTheInputFiles()
        m_Form.ShowToolBars()
        Dim menu As ToolStripDropDownItem = m_Form.Controls.OfType(Of ToolStrip)() _
            .SelectMany(Function(s) s.Items.OfType(Of ToolStripDropDownItem)()) _
            .Single(Function(i) i.Text = "SWAT Simulation")
        ' Each item's Tag is its command instance, so the Tag types' full names, in menu order,
        ' show which four commands the menu holds.
        Assert.Equal({"SWAT_RunSwat.cmdRunSwat", "SWAT_RunSwat.cmdSwatOutput", "SWAT_RunSwat.cmdSetDefaultSim", "SWAT_RunSwat.cmdManualCal"},
                     menu.DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Tag.GetType().FullName).ToArray())

        NewProject(False)
        ' With DoneModelSetup 0, Run SWAT stays disabled until the flag is set below.
        Assert.False(Command("SWAT_RunSWAT.cmdRunSwat").Enabled)
        Dim cn As Object = SWAT_InputFileGen.Module1.cnSwatInput
        Execute("UPDATE MasterProgress SET DoneModelSetup = 1;")
        Assert.True(Command("SWAT_RunSWAT.cmdRunSwat").Enabled)
        ' The later poll keeps the open connection to the project, rather than leaving it open beside a new one.
        Assert.Same(cn, SWAT_InputFileGen.Module1.cnSwatInput)
        ' Manual calibration stays disabled because DoneModelRun is still 0.
        Assert.False(Command("SWAT_RunSWAT.cmdManualCal").Enabled)
    End Sub

    <Fact>
    Public Sub RunSwatWritesFileCioRunsTheModelAndMarksTheRun()
        NewProject()
        RunSwat(New Date(2010, 1, 1), New Date(2010, 3, 31))

        Assert.Equal({"SWAT run setup completed.", "SWAT run successful."}, m_User.Messages)
        Dim sCio As String = File.ReadAllText(InWork("Scenarios\Default\TxtInOut\file.cio"))
        ' January 1 to March 31, 2010 fits in one year (NBYR 1), and 31 + 28 + 31 = 90 gives IDAL
        ' 90.
        Assert.Matches("\b1\s+\| NBYR", sCio)
        Assert.Matches("\b90\s+\| IDAL", sCio)
        ' The UNION ALL returns the columns in order NBYR, IYR, IDAF, IDAL, IPRINT: the period is
        ' written back to cio, replacing the seeded 2 and 2009.
        Assert.Equal({1L, 2010L, 1L, 90L, 0L}, Column("SELECT NBYR FROM cio UNION ALL SELECT IYR FROM cio UNION ALL SELECT IDAF FROM cio UNION ALL SELECT IDAL FROM cio UNION ALL SELECT IPRINT FROM cio").Select(Function(v) CLng(v)))
        ' 2 reaches x 3 months
        Assert.Equal(6, File.ReadAllLines(InWork("Scenarios\Default\TxtInOut\output.rch")).Count(Function(l) l.StartsWith("REACH")))
        Assert.Equal(1L, CLng(Column("SELECT DoneModelRun FROM MasterProgress")(0)))
        ' The run sets DoneModelRun to 1, which enables manual calibration.
        Assert.True(Command("SWAT_RunSWAT.cmdManualCal").Enabled)
    End Sub

    <Fact>
    Public Sub RunSwatReportsTheModelsFailureAndLeavesTheRunUndone()
        NewProject()
        ' Subbasin 2's .sub file is removed so the model fails, and the failure message must name
        ' that file.
        File.Delete(InWork("Scenarios\Default\TxtInOut\000020000.sub"))
        RunSwat(New Date(2010, 1, 1), New Date(2010, 1, 31))

        Assert.StartsWith("SWAT run NOT successful.", m_User.Messages.Last())
        Assert.Contains("000020000.sub", m_User.Messages.Last())
        Assert.Equal(0L, CLng(Column("SELECT DoneModelRun FROM MasterProgress")(0)))
    End Sub

    <Fact>
    Public Sub ReadSwatOutputImportsTheOutputsAndSavesTheSimulation()
        NewProject()
        RunSwat(New Date(2010, 1, 1), New Date(2010, 3, 31))
        m_User.On("Read SWAT Output", Sub(f)
                                          Ctl(f, "txtSimName").Text = "Sim1"
                                          Click(f, "cmdImport")
                                          Click(f, "cmdSave")
                                          Click(f, "cmdCancel")
                                      End Sub)
        Command("SWAT_RunSWAT.cmdSwatOutput").OnClick()

        Dim sOut As String = InWork("Scenarios\Default\TablesOut\SWATOutput.mdb")
        ' Monthly output over January to March gives MON values 1, 2 and 3.
        Assert.Equal({1.0, 2.0, 3.0}, Column("SELECT DISTINCT MON FROM rch ORDER BY MON", sOut).Select(Function(v) CDbl(v)))
        ' 4 HRUs x 3 months = 12 hru rows.
        Assert.Equal(12L, CLng(Column("SELECT COUNT(*) FROM hru", sOut)(0)))
        Assert.Equal({"AGRL", "FRST"}, Column("SELECT DISTINCT LULC FROM hru ORDER BY LULC", sOut).Select(Function(v) CStr(v)))
        ' Subbasin 1's area of 2.5 comes from SUB_KM in the input sub table.
        Assert.Equal(2.5, CDbl(Column("SELECT AREAkm2 FROM sub WHERE SUB = 1 AND MON = 1", sOut)(0)))
        For Each sFile As String In {"Sim1\TxtInOut\output.rch", "Sim1\TxtInOut\file.cio", "Sim1\TablesIn\Basin.mdb", "Sim1\TablesOut\SWATOutput.mdb"}
            Assert.True(File.Exists(InWork("Scenarios\" & sFile)), sFile)
        Next
    End Sub

    <Fact>
    Public Sub SetDefaultSimulationCopiesTheScenarioBackToDefault()
        NewProject()
        Directory.CreateDirectory(InWork("Scenarios\Sim1\TxtInOut"))
        Directory.CreateDirectory(InWork("Scenarios\Sim1\TablesIn"))
        ' file.cio holds the text "Sim1" to mark where it came from. After Basin.mdb is copied to
        ' Sim1, NBYR is set to 7 only in the project database, so the copied scenario still has 2.
        File.WriteAllText(InWork("Scenarios\Sim1\TxtInOut\file.cio"), "Sim1")
        File.Copy(m_Db, InWork("Scenarios\Sim1\TablesIn\Basin.mdb"))
        Execute("UPDATE cio SET NBYR = 7;")
        Assert.True(Command("SWAT_RunSWAT.cmdRunSwat").Enabled)

        Dim listed As String() = Nothing
        ' Yes is queued as the reply to the confirmation the copy asks for.
        m_User.Answers("Yes")
        m_User.On("Set Default Simulation", Sub(f)
                                                Dim lst As ListBox = CType(Ctl(f, "lstSims"), ListBox)
                                                listed = lst.Items.Cast(Of Object)().Select(Function(i) CStr(i)).ToArray()
                                                lst.SelectedItem = "Sim1"
                                                Click(f, "cmdCopy")
                                                Click(f, "cmdCancel")
                                            End Sub)
        Command("SWAT_RunSWAT.cmdSetDefaultSim").OnClick()

        Assert.Equal({"Sim1"}, listed)
        ' Default's TxtInOut ends holding only Sim1's file.cio, so the copy replaced the folder's
        ' contents rather than adding to them.
        Assert.Equal({"file.cio"}, Directory.GetFiles(InWork("Scenarios\Default\TxtInOut")).Select(Function(s) Path.GetFileName(s)))
        Assert.Equal("Sim1", File.ReadAllText(InWork("Scenarios\Default\TxtInOut\file.cio")))
        ' NBYR 2 rather than 7 shows the project database was replaced by Sim1's copy.
        Assert.Equal(2L, CLng(Column("SELECT NBYR FROM cio")(0)))
    End Sub

    ''' <summary>Manual Calibration Helper: a parameter, an operation and the selections.</summary>
    Private Sub Calibrate(ByVal sParam As String, ByVal sOp As String, ByVal sValue As String, ParamArray picks As String())
        ' A run is marked done directly, so manual calibration is enabled without running the
        ' model.
        Execute("UPDATE MasterProgress SET DoneModelRun = 1;")
        Assert.True(Command("SWAT_RunSWAT.cmdRunSwat").Enabled)
        Dim cmd As ICommand = Command("SWAT_RunSWAT.cmdManualCal")
        Assert.True(cmd.Enabled)
        m_User.On("Manual Calibration", Sub(f)
                                                   CType(Ctl(f, "cboParam"), ComboBox).SelectedItem = sParam
                                                   CType(Ctl(f, "cboOp"), ComboBox).SelectedItem = sOp
                                                   Ctl(f, "txtVal").Text = sValue
                                                   ' picks map by position to subbasins, land uses,
                                                   ' soils and slopes, each a comma list. Fewer picks
                                                   ' leave the later lists unselected. An unknown pick
                                                   ' gives IndexOf -1, which makes SetSelected throw.
                                                   Dim lists As String() = {"lstSubbasins", "lstLandUse", "lstSoils", "lstSlope"}
                                                   For i As Integer = 0 To picks.Length - 1
                                                       Dim lst As ListBox = CType(Ctl(f, lists(i)), ListBox)
                                                       For Each sPick As String In picks(i).Split(","c)
                                                           lst.SetSelected(lst.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToList().IndexOf(sPick), True)
                                                       Next
                                                   Next
                                                   Click(f, "cmdUpdate")
                                                   Click(f, "cmdExit")
                                               End Sub)
        cmd.OnClick()
        ' The last message must be the success text for numeric input and the refusal otherwise.
        Assert.Equal(If(IsNumeric(sValue), "Parameter Successfully Changed!", "You must enter a numeric value."), m_User.Messages.Last())
    End Sub

    <Theory>
    <InlineData("Multiply By", "1.1", 84.7, 60.5)>
    <InlineData("Add", "3", 80.0, 58.0)>
    <InlineData("Replace Value", "70", 70.0, 70.0)>
    Public Sub ManualCalibrationChangesCn2ForAllHrusAndRewritesTheMgtFiles(ByVal sOp As String, ByVal sValue As String, ByVal dAgrl As Double, ByVal dFrst As Double)
        NewProject()
        Calibrate("CN2", sOp, sValue, "All", "All", "All", "All")

        ' For example, Multiply By 1.1 gives 77 x 1.1 = 84.7 and 55 x 1.1 = 60.5, Add 3 gives 80
        ' and 58, and Replace gives 70 for both. Rounding to three places absorbs floating-point
        ' error.
        Assert.Equal({dAgrl, dFrst, dAgrl, dFrst}, Column("SELECT CN2 FROM mgt1 ORDER BY SUBBASIN, HRU").Select(Function(v) Math.Round(CDbl(v), 3)))
        ' Subbasin 2's HRU 2 is FRST, and its mgt file must show the new value with one decimal
        ' before the CN2 label.
        Assert.Matches(dFrst.ToString("0.0", Globalization.CultureInfo.InvariantCulture) & "\s+\| CN2", File.ReadAllText(InWork("Scenarios\Default\TxtInOut\000020002.mgt")))
    End Sub

    <Fact>
    Public Sub ManualCalibrationRefusesTextAndTakesAPointInACommaLocale()
        NewProject()
        Calibrate("CN2", "Multiply By", "abc", "All", "All", "All", "All")
        ' Non-numeric text leaves every CN2 at its seeded 77 or 55.
        Assert.Equal({77.0, 55.0, 77.0, 55.0}, Column("SELECT CN2 FROM mgt1 ORDER BY SUBBASIN, HRU").Select(Function(v) CDbl(v)))
        Dim ci As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE uses a comma as the decimal separator. "1.1" must still be read as 1.1, giving
        ' 84.7 and not 847, and Finally restores the culture even when an assert fails.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Calibrate("CN2", "Multiply By", "1.1", "All", "All", "All", "All")
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = ci
        End Try
        Assert.Equal({84.7, 60.5, 84.7, 60.5}, Column("SELECT CN2 FROM mgt1 ORDER BY SUBBASIN, HRU").Select(Function(v) Math.Round(CDbl(v), 3)))
    End Sub

    <Fact>
    Public Sub ManualCalibrationChangesOnlyTheChosenSubbasinsAndLandUses()
        NewProject()
        Calibrate("CN2", "Add", "5", "2", "FRST", "All", "All")

        ' Only subbasin 2's FRST HRU changes, 55 + 5 = 60, while subbasin 1's FRST and subbasin
        ' 2's AGRL keep their values.
        Assert.Equal({77.0, 55.0, 77.0, 60.0}, Column("SELECT CN2 FROM mgt1 ORDER BY SUBBASIN, HRU").Select(Function(v) CDbl(v)))
    End Sub

    <Fact>
    Public Sub ManualCalibrationOfASubbasinParameterChangesTheChosenSubbasinsGwFiles()
        NewProject()
        ' Only the subbasin list is picked. GWQMN is changed per subbasin, so both HRUs of
        ' subbasin 1 go from 1000 to 1050, while subbasin 2 stays at 1000.
        Calibrate("GWQMN", "Add", "50", "1")

        Assert.Equal({1050.0, 1050.0, 1000.0, 1000.0}, Column("SELECT GWQMN FROM gw ORDER BY SUBBASIN, HRU").Select(Function(v) CDbl(v)))
        ' The gw file of subbasin 1's HRU 2 must also show 1050.0.
        Assert.Matches("1050\.0\s+\| GWQMN", File.ReadAllText(InWork("Scenarios\Default\TxtInOut\000010002.gw")))
    End Sub

End Class
