Imports System.Windows.Forms
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' Sensitivity Analysis, Auto Calibration and the reports (the start's Customize list) and ReRun
''' Calibrated Model, on a scenario "Sim1" saved by Run SWAT and Read SWAT Output.
''' </summary>
Partial Public Class SimulationTests

    ''' <summary>A project run for three months and saved as Sim1 (its cio table with ICLB).</summary>
    Private Sub SaveSim1()
        ' NewProject creates cio without ICLB. The analysis and re-run tests later assert an ICLB
        ' value in this table and in file.cio, so the column must be added before the run.
        NewProject()
        Execute("ALTER TABLE cio ADD COLUMN ICLB INTEGER DEFAULT 0;")
        ' Three months of 2010 with monthly printing give output.rch 2 reaches x 3 months = 6
        ' REACH lines. The re-run test compares those line for line.
        RunSwat(New Date(2010, 1, 1), New Date(2010, 3, 31))
        ' m_User.On registers what to do when a form with this title opens, so it must come before
        ' the OnClick that opens the form. Import, save and cancel are clicked in that order.
        m_User.On("Read SWAT Output", Sub(f)
                                          Ctl(f, "txtSimName").Text = "Sim1"
                                          Click(f, "cmdImport")
                                          Click(f, "cmdSave")
                                          Click(f, "cmdCancel")
                                      End Sub)
        Command("SWAT_RunSWAT.cmdSwatOutput").OnClick()
        ' The messages from building and saving Sim1 are dropped, so each test's assertions see
        ' only the messages of its own analysis.
        m_User.Messages.Clear()
    End Sub

    ''' <summary>Customize > Commands > SWAT Tools > the command's item, polled as the start does
    ''' when the menus open.</summary>
    Private Function Customize(ByVal sCaption As String) As ToolStripItem
        ' OnDropDownShow is not public on ToolStripDropDownItem, so it is invoked by reflection.
        ' This raises the same opening a user's click would, which is when the start polls the
        ' items.
        Dim opening As Action(Of ToolStripMenuItem) = Sub(m) GetType(ToolStripDropDownItem).GetMethod("OnDropDownShow", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m, {EventArgs.Empty})
        ' Single throws unless there is exactly one MenuStrip with exactly one top item captioned
        ' Customize. A change to the start's menus therefore fails here first.
        Dim cust As ToolStripMenuItem = m_Form.Controls.OfType(Of MenuStrip)().Single().Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = "Customize")
        opening(cust)
        Dim cat As ToolStripMenuItem = CType(CType(cust.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Commands"), ToolStripMenuItem) _
            .DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "SWAT Tools"), ToolStripMenuItem)
        ' SWAT Tools is opened too, because its own drop-down holds the commands. Opening only
        ' Customize would leave their items unpolled.
        opening(cat)
        ' The menu item is returned, not the command, so callers read Enabled or call PerformClick
        ' on it exactly as a user would.
        Return cat.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = sCaption)
    End Function

    ''' <summary>The analysis form: Sim1, the parameters to use, the count, the observed file, then the buttons.</summary>
    Private Sub Analyse(ByVal sTitle As String, ByVal sParams As String, ByVal sRuns As String, ByVal sObs As String, ParamArray buttons As String())
        m_User.On(sTitle, Sub(f)
                              CType(Ctl(f, "lstSims"), ListBox).SelectedItem = "Sim1"
                              ' sParams is a comma list with no spaces, such as "CN2,ESCO". Each
                              ' row's colUse becomes True exactly when its colParameter is in that
                              ' list, so every row not named is cleared.
                              For Each r As DataGridViewRow In CType(Ctl(f, "dgvPar"), DataGridView).Rows
                                  r.Cells("colUse").Value = sParams.Split(","c).Contains(CStr(r.Cells("colParameter").Value))
                              Next
                              Ctl(f, "txtRuns").Text = sRuns
                              Ctl(f, "txtObs").Text = sObs
                              ' The buttons run in the order given. The tests pass cmdWrite,
                              ' cmdRun, cmdCancel, so input is written before the run and the form
                              ' is closed last.
                              For Each b As String In buttons
                                  Click(f, b)
                              Next
                          End Sub)
    End Sub

    Private Function Lines(ByVal sRel As String) As String()
        ' sRel is relative to Sim1's own TxtInOut, for example "Sensitivity\sensrespons.out".
        ' InWork turns its backslashes into forward slashes.
        Return File.ReadAllLines(InWork("Scenarios\Sim1\TxtInOut\" & sRel))
    End Function

    <Fact>
    Public Sub SensitivityAnalysisRunsTheModelOnTheRangesAndRanksTheParameters()
        SaveSim1()
        Analyse("Sensitivity Analysis", "CN2,ESCO,GWQMN", "4", "", "cmdWrite", "cmdRun", "cmdCancel")
        ' The analysis is started from the Customize list rather than through Command(). This also
        ' checks that the start joins the command into SWAT Tools.
        Customize("Sensitivity Analysis").PerformClick()

        Assert.Equal({"SWAT run setup completed.", "SWAT run successful."}, m_User.Messages)
        ' Like "1*| ICLB" matches a trimmed line that starts with 1 and ends with the ICLB label.
        ' So the sensitivity copy of file.cio must carry ICLB 1, and auto calibration checks 2 the
        ' same way.
        Assert.Contains(Lines("Sensitivity\file.cio"), Function(l) l.Trim() Like "1*| ICLB")
        ' 4 points, each with 3 one-at-a-time moves
        Assert.Equal(16, Lines("Sensitivity\sensrespons.out").Length - 1)
        Dim ranks As String() = Lines("Sensitivity\sensresult.out").Skip(1).ToArray()
        ' There is one rank line per chosen parameter, so three (CN2, ESCO, GWQMN) once the header
        ' is skipped.
        Assert.Equal(3, ranks.Length)
        ' CN2 must rank first with a value like 0.0x that has a nonzero digit after the point, so
        ' a sensitivity of exactly zero fails.
        Assert.Matches("^\s+1\s+CN2\s+0\.\d*[1-9]", ranks(0))
        ' The Sensitivity folder left by the run is what lets the reports item be enabled when the
        ' menu is polled again.
        Assert.True(Customize("Sensitivity/Calibration Reports").Enabled)
    End Sub

    <Fact>
    Public Sub AutoCalibrationFindsTheBestParametersAgainstTheObservedFlow()
        SaveSim1()
        ' The observed flow file ships beside the test assembly under data, not in the temporary
        ' work folder.
        Dim sObs As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "obsflow.txt")
        Analyse("Auto Calibration and Uncertainty Analysis", "CN2,ESCO", "12", sObs, "cmdWrite", "cmdRun", "cmdCancel")
        Customize("Auto Calibration and Uncertainty Analysis").PerformClick()

        Assert.Equal({"SWAT run setup completed.", "SWAT run successful."}, m_User.Messages)
        Assert.Contains(Lines("AutoCal\file.cio"), Function(l) l.Trim() Like "2*| ICLB")
        ' Val reads the leading number of each line after the header, giving one objective value
        ' per run. There are 12 because 12 runs were asked for.
        Dim ssq As Double() = Lines("AutoCal\sceobjf.out").Skip(1).Select(Function(l) Val(l)).ToArray()
        Assert.Equal(12, ssq.Length)
        ' the best set is the run with the least squared error
        Dim best As String = Lines("AutoCal\bestpar.out")(1)
        Assert.Equal(Lines("AutoCal\scepar.out")(1 + Array.IndexOf(ssq, ssq.Min())), best)
        ' The best CN2 is parsed with the invariant culture, so the point is the decimal separator
        ' whatever the machine's locale.
        Dim cn2 As Double = Double.Parse(best.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(0), Globalization.CultureInfo.InvariantCulture)
        Assert.InRange(cn2, 0.75, 1.15)
        ' The best set must also appear among the good sets.
        Assert.Contains(best, Lines("AutoCal\goodpar.out"))
    End Sub

    <Fact>
    Public Sub AnalysisWithoutParameterOrObservedFileGivesTheFormsMessages()
        SaveSim1()
        m_User.On("Auto Calibration and Uncertainty Analysis", Sub(f)
                                                                   CType(Ctl(f, "lstSims"), ListBox).SelectedItem = "Sim1"
                                                                   ' The first cmdWrite has no parameter ticked and
                                                                   ' gives the first message. Row 3 is then ticked and
                                                                   ' the observed path points at a file never created
                                                                   ' in the work folder, so the second cmdWrite is
                                                                   ' refused for the file.
                                                                   Click(f, "cmdWrite")
                                                                   CType(Ctl(f, "dgvPar"), DataGridView).Rows(3).Cells("colUse").Value = True
                                                                   Ctl(f, "txtObs").Text = InWork("nofile.txt")
                                                                   Click(f, "cmdWrite")
                                                                   Click(f, "cmdCancel")
                                                               End Sub)
        Command("SWAT_RunSWAT.cmdAutoCal").OnClick()

        Assert.Equal({"You must select at least 1 parameter.", "You must select an existing observed data file."}, m_User.Messages)
        ' Neither refused write may leave an AutoCal folder behind.
        Assert.False(Directory.Exists(InWork("Scenarios\Sim1\TxtInOut\AutoCal")))
    End Sub

    <Fact>
    Public Sub TheAnalysisCommandsAreEnabledByTheScenariosAndTheirAnalysisFolders()
        NewProject()
        ' cmdRunSwat.Enabled reads the project's progress, so it is polled before the analysis
        ' commands, as the menu order would poll it.
        Assert.True(Command("SWAT_RunSWAT.cmdRunSwat").Enabled)
        Dim ids As String() = {"cmdSensitivity", "cmdAutoCal", "cmdReports", "cmdReRunSwat"}
        ' Every call makes fresh command instances and reads Enabled again, so each assert sees
        ' the folders as they are at that moment.
        Dim enabled As Func(Of Boolean()) = Function() ids.Select(Function(s) Command("SWAT_RunSWAT." & s).Enabled).ToArray()
        Assert.Equal({False, False, False, False}, enabled())
        Directory.CreateDirectory(InWork("Scenarios\Sim1\TxtInOut"))
        ' A scenario's TxtInOut alone enables Sensitivity and AutoCal. Reports waits for a
        ' Sensitivity folder, and ReRun for an AutoCal folder.
        Assert.Equal({True, True, False, False}, enabled())
        Directory.CreateDirectory(InWork("Scenarios\Sim1\TxtInOut\Sensitivity"))
        Assert.Equal({True, True, True, False}, enabled())
        Directory.CreateDirectory(InWork("Scenarios\Sim1\TxtInOut\AutoCal"))
        Assert.Equal({True, True, True, True}, enabled())
    End Sub

    <Fact>
    Public Sub ReportsListTheFilesOfEachAnalysisAndOpenTheChosenOne()
        NewProject()
        Assert.True(Command("SWAT_RunSWAT.cmdRunSwat").Enabled)
        ' Each file's text is just its own relative path. The list is checked only by captions,
        ' and the viewer only by the path it is given.
        For Each sFile As String In {"AutoCal\bestpar.out", "AutoCal\sceobjf.out", "AutoCal\uncobjf.good", "Sensitivity\sensresult.out", "Sensitivity\oatpar.out"}
            Directory.CreateDirectory(Path.GetDirectoryName(InWork("Scenarios\Sim1\TxtInOut\" & sFile)))
            File.WriteAllText(InWork("Scenarios\Sim1\TxtInOut\" & sFile), sFile)
        Next
        Dim listed As New Dictionary(Of String, String())
        m_User.On("SWAT Run Reports", Sub(f)
                                          CType(Ctl(f, "lstSims"), ListBox).SelectedItem = "Sim1"
                                          Dim cbo As ComboBox = CType(Ctl(f, "cboAnalysis"), ComboBox)
                                          Dim lst As ListBox = CType(Ctl(f, "lstReport"), ListBox)
                                          ' Each analysis in the combo is chosen in turn and the
                                          ' report list captured, so listed maps an analysis name
                                          ' to the captions shown for it.
                                          For Each sAnalysis As String In cbo.Items.Cast(Of String)().ToArray()
                                              cbo.SelectedItem = sAnalysis
                                              listed(sAnalysis) = lst.Items.Cast(Of String)().ToArray()
                                          Next
                                          cbo.SelectedItem = "Auto-calibration"
                                          lst.SelectedItem = "The best parameter values"
                                          Click(f, "cmdOk")
                                          Click(f, "cmdCancel")
                                      End Sub)
        ' In notepad's place, a viewer that notes the file it is to show.
        Dim sShown As String = m_User.Viewed(m_Dir, Sub() Customize("Sensitivity/Calibration Reports").PerformClick())

        ' The captions follow the list's own order (sceobjf.out, uncobjf.good, bestpar.out), not
        ' the order in which the files were written.
        Assert.Equal({"Objective functions values for each optimization run", "Objective function values for the good parameter sets in 'goodpar.out'", "The best parameter values"}, listed("Auto-calibration"))
        Assert.Equal({"List of parameter ranks", "Normalized OAT sampling points"}, listed("Sensitivity Analysis"))
        ' the viewer was started on the listed file
        Assert.EndsWith("AutoCal\bestpar.out", sShown)
    End Sub

    <Fact>
    Public Sub ReportsOkWaitsForAReportOfTheAnalysisChosenLast()
        NewProject()
        Assert.True(Command("SWAT_RunSWAT.cmdRunSwat").Enabled)
        For Each sFile As String In {"AutoCal\bestpar.out", "Sensitivity\sensresult.out"}
            Directory.CreateDirectory(Path.GetDirectoryName(InWork("Scenarios\Sim1\TxtInOut\" & sFile)))
            File.WriteAllText(InWork("Scenarios\Sim1\TxtInOut\" & sFile), sFile)
        Next
        Dim okEnabled As New List(Of Boolean)
        m_User.On("SWAT Run Reports", Sub(f)
                                          CType(Ctl(f, "lstSims"), ListBox).SelectedItem = "Sim1"
                                          ' A report is chosen under Auto-calibration, so OK is
                                          ' enabled. Choosing another analysis afterwards must
                                          ' disable OK until a report of that analysis is chosen.
                                          CType(Ctl(f, "cboAnalysis"), ComboBox).SelectedItem = "Auto-calibration"
                                          CType(Ctl(f, "lstReport"), ListBox).SelectedItem = "The best parameter values"
                                          okEnabled.Add(Ctl(f, "cmdOk").Enabled)
                                          CType(Ctl(f, "cboAnalysis"), ComboBox).SelectedItem = "Sensitivity Analysis"
                                          okEnabled.Add(Ctl(f, "cmdOk").Enabled)
                                          Click(f, "cmdCancel")
                                      End Sub)
        Customize("Sensitivity/Calibration Reports").PerformClick()
        Assert.Equal({True, False}, okEnabled)
    End Sub

    <Theory>
    <InlineData("optBest", 4)>
    <InlineData("optGood", 5)>
    <InlineData("optUncertainty", 6)>
    Public Sub ReRunCalibratedModelWritesTheChosenIclbAndRunsWithTheCalibratedParameters(ByVal sOpt As String, ByVal iclb As Integer)
        SaveSim1()
        ' a calibrated scenario: its input in AutoCal, CN2 x 1.1 as the best and the good set
        Dim sCal As String = InWork("Scenarios\Sim1\TxtInOut\AutoCal")
        ' The AutoCal folder starts as a copy of Sim1's TxtInOut, so the re-run finds the full
        ' model input there.
        Directory.CreateDirectory(sCal)
        For Each sFile As String In Directory.GetFiles(InWork("Scenarios\Sim1\TxtInOut"))
            File.Copy(sFile, Path.Combine(sCal, Path.GetFileName(sFile)))
        Next
        File.WriteAllText(Path.Combine(sCal, "changepar.dat"), "0.75 1.15 3 CN2")
        ' bestpar.out and goodpar.out are written directly as a header line CN2 and the value 1.1,
        ' standing for a finished calibration.
        File.WriteAllText(Path.Combine(sCal, "bestpar.out"), "CN2" & vbCrLf & "1.1")
        File.WriteAllText(Path.Combine(sCal, "goodpar.out"), "CN2" & vbCrLf & "1.1")
        Dim cmd As ICommand = Command("SWAT_RunSWAT.cmdReRunSwat")
        ' The AutoCal folder just made is what enables the command.
        Assert.True(cmd.Enabled)
        m_User.On("Re-Run Calibrated SWAT", Sub(f)
                                                CType(Ctl(f, "lstSims"), ListBox).SelectedItem = "Sim1"
                                                ' sOpt picks the best, good or uncertainty option.
                                                ' The Theory expects ICLB 4, 5 and 6 for them in
                                                ' that order.
                                                CType(Ctl(f, sOpt), RadioButton).Checked = True
                                                Click(f, "cmdWrite")
                                                Click(f, "cmdRun")
                                                Click(f, "cmdCancel")
                                            End Sub)
        cmd.OnClick()

        Assert.Equal({"SWAT run successful."}, m_User.Messages)
        ' The ICLB is checked in the scenario's own Basin.mdb under Sim1\TablesIn, not in the
        ' project database m_Db.
        Assert.Equal({CLng(iclb)}, Column("SELECT ICLB FROM cio", InWork("Scenarios\Sim1\TablesIn\Basin.mdb")).Select(Function(v) CLng(v)))
        Assert.Contains(Lines("AutoCal\file.cio"), Function(l) l.Trim() Like iclb & "*| ICLB")
        ' runoff follows CN2: each reach flow is 1.1 times the saved run's
        Dim flow As Func(Of String, Double()) = Function(s) Lines(s).Where(Function(l) l.StartsWith("REACH")).Select(Function(l) Val(l.Substring(l.Length - 12))).ToArray()
        Dim q0 As Double() = flow("output.rch"), q1 As Double() = flow("AutoCal\output.rch")
        Assert.Equal(6, q1.Length)
        ' All six reach-months of the re-run must be 1.1 times the saved run within 0.001, so the
        ' 1.1 from the parameter files must have reached the runoff.
        Assert.All(Enumerable.Range(0, 6), Sub(i) Assert.InRange(q1(i) / q0(i), 1.099, 1.101))
    End Sub

End Class
