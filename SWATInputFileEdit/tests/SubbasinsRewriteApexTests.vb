Imports System.Windows.Forms

''' <summary>Subbasins Data, Rewrite SWAT Input Files, Integrate APEX Model, and the files the
''' editors rewrite after a save.</summary>
Partial Public Class EditInputTests

    ''' <summary>The project's TxtInOut folder (made when New SWAT Project has not).</summary>
    Private Function TxtInOut() As String
        ' CreateDirectory does nothing when the folder already exists, so this works whether or
        ' not New SWAT Project made it.
        Dim sTxt As String = Path.Combine(m_Dir, "Basin", "Scenarios", "Default", "TxtInOut")
        Directory.CreateDirectory(sTxt)
        Return sTxt
    End Function

    ''' <summary>The sub and sol tables as Write All leaves them (OID, keys, variables; a soil's unused
    ''' layer holds 0).</summary>
    Private Sub SetUpSubbasins()
        SetUpProject()
        ' The rows repeat the hru table's HRUs: subbasin 1 has AGRL and PAST on LOAMA, subbasin 2
        ' has AGRL on SILTB. Every soil keeps SOL_BD2 at 0.
        Sql(m_Db, "CREATE TABLE sub (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, SUB_KM DOUBLE);" &
            "INSERT INTO sub (SUBBASIN, SUB_KM) VALUES (1, 2.5), (2, 4);" &
            "CREATE TABLE sol (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLOPE_CD TEXT, SOL_ZMX DOUBLE, SOL_BD1 DOUBLE, SOL_BD2 DOUBLE);" &
            "INSERT INTO sol (SUBBASIN, HRU, LANDUSE, SOIL, SLOPE_CD, SOL_ZMX, SOL_BD1, SOL_BD2) VALUES (1, 1, 'AGRL', 'LOAMA', '0-9999', 1000, 1.4, 0), (1, 2, 'PAST', 'LOAMA', '0-9999', 1000, 1.4, 0), (2, 1, 'AGRL', 'SILTB', '0-9999', 1000, 1.4, 0);")
    End Sub

    Private Shared Function Combo(ByVal f As Form, ByVal name As String) As ComboBox
        Return CType(Ctl(f, name), ComboBox)
    End Function

    ''' <summary>
    ''' Items become strings through ToString, so Assert.Equal can compare them with plain string
    ''' arrays.
    ''' </summary>
    Private Shared Function Items(ByVal c As ComboBox) As String()
        Return c.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub SubbasinsDataEditsTheSoilOfTheChosenHruAndRewritesItsFile()
        SetUpSubbasins()
        Dim sTxt As String = TxtInOut()
        Dim iRecords As Integer
        ' This only registers the Subbasin Inputs handler. It runs once cmdSubbasinsData is
        ' clicked below.
        OpenHru("Soils (.Sol)", "PAST")
        m_User.On("Edit Soils (.sol)", Sub(f)
                                           ' Counted before any edit. One record means the Soils
                                           ' editor offers only the HRU chosen in Subbasin Inputs.
                                           iRecords = Combo(f, "cboRecord").Items.Count
                                           ' 4000 is above 3500, so this save is refused. 1500 is
                                           ' then typed and saved.
                                           EditAndSave(f, "SOL_ZMX", "4000")
                                           Ctl(f, "txtSOL_ZMX").Text = "1500"
                                           Click(f, "cmdSave")
                                           f.Close()
                                       End Sub)
        Command("SWAT_InputFileEdit.cmdSubbasinsData").OnClick()
        Assert.Equal(1, iRecords)
        Assert.Contains("SOL_ZMX must be between 0 and 3500.", m_User.Messages)
        Assert.Equal(1500.0, CDbl(Sql(m_Db, "SELECT SOL_ZMX FROM sol WHERE SUBBASIN = 1 AND HRU = 2")))
        Assert.Equal(1000.0, CDbl(Sql(m_Db, "SELECT SOL_ZMX FROM sol WHERE SUBBASIN = 1 AND HRU = 1")))
        ' The file name pairs subbasin 1 (00001) with HRU 2 (0002). Only the edited HRU's file is
        ' written, as the next assert checks for HRU 1.
        Assert.Contains("1500.0    | SOL_ZMX", File.ReadAllText(Path.Combine(sTxt, "000010002.sol")))
        Assert.False(File.Exists(Path.Combine(sTxt, "000010001.sol")))
        ' urban of the parameter database, linked into the project database.
        Assert.True(CLng(Sql(m_Db, "SELECT COUNT(*) FROM urban")) > 0)
    End Sub

    ''' <summary>Snow, opened from the Subbasin editor, saves into the same sub record; the Subbasin
    ''' editor's own save afterwards keeps it.</summary>
    <Fact>
    Public Sub SnowSavedBeneathTheSubbasinEditorStaysThroughItsLaterSave()
        SetUpSubbasins()
        Dim sTxt As String = TxtInOut()
        ' Adds the TLAPS column the Snow editor edits, plus empty ops and sep tables. The sub
        ' table from SetUpSubbasins has none of these.
        Sql(m_Db, "ALTER TABLE sub ADD COLUMN TLAPS DOUBLE;" &
            "CREATE TABLE ops (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER);" &
            "CREATE TABLE sep (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER);")
        m_User.On("Edit Subbasin Inputs", Sub(f)
                                              Combo(f, "cboFile").SelectedItem = "Subbasin (.Sub)"
                                              ' Index 1 is subbasin 2, the one the asserts query.
                                              Combo(f, "cboSub").SelectedIndex = 1
                                              Click(f, "cmdOk")
                                              f.Close()
                                          End Sub)
        m_User.On("Edit Subbasin (.sub)", Sub(f)
                                              ' Snow is saved first, inside the Subbasin editor.
                                              ' The Subbasin editor then saves SUB_KM, and the
                                              ' assert shows that this later save kept TLAPS at
                                              ' -6.
                                              Click(f, "cmdSnow")
                                              EditAndSave(f, "SUB_KM", "5")
                                              f.Close()
                                          End Sub)
        m_User.On("Edit Snow", Sub(f)
                                   EditAndSave(f, "TLAPS", "-6")
                                   f.Close()
                               End Sub)
        Command("SWAT_InputFileEdit.cmdSubbasinsData").OnClick()
        ' SQLite renders the two REAL values as "5.0" and "-6.0" when they are joined with ||.
        Assert.Equal("5.0|-6.0", CStr(Sql(m_Db, "SELECT SUB_KM || '|' || TLAPS FROM sub WHERE SUBBASIN = 2")))
        ' 000020000 is subbasin 2 with HRU 0000, the subbasin-level file.
        Assert.Contains("-6.0    | TLAPS", File.ReadAllText(Path.Combine(sTxt, "000020000.sub")))
    End Sub

    <Fact>
    Public Sub SubbasinsDataListsOnlyTheLandUsesSoilsAndSlopesOfTheChosenSubbasin()
        SetUpSubbasins()
        Dim lists As New List(Of String())
        Dim bOk As New List(Of Boolean)
        m_User.On("Edit Subbasin Inputs", Sub(f)
                                              Combo(f, "cboFile").SelectedItem = "Soils (.Sol)"
                                              Combo(f, "cboSub").SelectedIndex = 1
                                              ' Subbasin 2 is read first, then subbasin 1. The two
                                              ' lists show the land-use combo being refilled for
                                              ' each choice.
                                              lists.Add(Items(Combo(f, "cboLu")))
                                              Combo(f, "cboSub").SelectedIndex = 0
                                              lists.Add(Items(Combo(f, "cboLu")))
                                              Combo(f, "cboLu").SelectedItem = "AGRL"
                                              lists.Add(Items(Combo(f, "cboSoil")))
                                              Combo(f, "cboSoil").SelectedIndex = 0
                                              lists.Add(Items(Combo(f, "cboSlope")))
                                              ' OK is read before and after the slope is chosen.
                                              ' The expected False then True ties its enabling to
                                              ' that last choice.
                                              bOk.Add(Ctl(f, "cmdOk").Enabled)
                                              Combo(f, "cboSlope").SelectedIndex = 0
                                              bOk.Add(Ctl(f, "cmdOk").Enabled)
                                              f.Close()
                                          End Sub)
        Command("SWAT_InputFileEdit.cmdSubbasinsData").OnClick()
        Assert.Equal({"AGRL"}, lists(0))
        Assert.Equal({"AGRL", "PAST"}, lists(1))
        Assert.Equal({"LOAMA"}, lists(2))
        Assert.Equal({"0-9999"}, lists(3))
        Assert.Equal({False, True}, bOk.ToArray())
    End Sub

    <Fact>
    Public Sub WatershedDataAndReservoirsRewriteTheirFilesAfterASave()
        SetUpProject()
        Dim sTxt As String = TxtInOut()
        m_User.On("Edit General Watershed Parameters (.bsn)", Sub(f)
                                                                  EditAndSave(f, "SFTMP", "2")
                                                                  f.Close()
                                                              End Sub)
        Command("SWAT_InputFileEdit.cmdBsnData").OnClick()
        ' basins.bsn must exist right after this save, before the other two editors run.
        Assert.Contains("2.0    | SFTMP", File.ReadAllText(Path.Combine(sTxt, "basins.bsn")))
        m_User.On("Edit Watershed Water Quality Parameters (.wwq)", Sub(f)
                                                                        EditAndSave(f, "AI0", "60")
                                                                        f.Close()
                                                                    End Sub)
        Command("SWAT_InputFileEdit.cmdWwqData").OnClick()
        Assert.Contains("60.0    | AI0", File.ReadAllText(Path.Combine(sTxt, "basins.wwq")))
        m_User.On("Select Reservoir", Sub(f)
                                          Combo(f, "cboSubbasin").SelectedIndex = 0
                                          Click(f, "cmdOK")
                                          f.Close()
                                      End Sub)
        m_User.On("Edit Reservoir Parameters", Sub(f)
                                                   EditAndSave(f, "RES_EVOL", "600")
                                                   f.Close()
                                               End Sub)
        Command("SWAT_InputFileEdit.cmdReservoirs").OnClick()
        ' The reservoir lies in subbasin 2, so its file is named 000020000.res.
        Assert.Contains("600.0    | RES_EVOL", File.ReadAllText(Path.Combine(sTxt, "000020000.res")))
    End Sub

    <Fact>
    Public Sub RewriteSwatInputFilesWritesTheChosenFileTypes()
        SetUpSubbasins()
        Dim sTxt As String = TxtInOut()
        ' HRU Definition wrote the reservoir, point source and inlet files.
        Dim before As String() = Directory.GetFiles(sTxt)
        ' BIO_E of AGRL is changed in the parameter database, so the rewritten crop.dat can be
        ' checked for 35.5.
        Sql(m_ParamDb, "UPDATE crop SET BIO_E = 35.5 WHERE CPNM = 'AGRL'")
        m_User.On("Rewrite SWAT Input Files", Sub(f)
                                                  Dim lst As ListBox = CType(Ctl(f, "lstFiles"), ListBox)
                                                  ' IndexOf returns -1 for an item the list lacks, and
                                                  ' SetSelected throws on -1. A missing file type
                                                  ' therefore fails the test here.
                                                  lst.SetSelected(lst.Items.IndexOf(".Sol"), True)
                                                  lst.SetSelected(lst.Items.IndexOf(".Bsn"), True)
                                                  ' Choosing plant.dat yields crop.dat, the name in
                                                  ' the expected list below.
                                                  For Each s As String In {"plant.dat", "urban.dat", "pest.dat", "fert.dat", "till.dat", "septwq.dat"}
                                                      lst.SetSelected(lst.Items.IndexOf(s), True)
                                                  Next
                                                  Click(f, "cmdOK")
                                                  f.Close()
                                              End Sub)
        Command("SWAT_InputFileEdit.cmdWriteInputFiles").OnClick()
        Assert.Contains("Done!", m_User.Messages)
        ' Except keeps only names absent before, so files already written by HRU Definition do not
        ' count. .Sol gives one file per sol row, three in all.
        Assert.Equal({"000010001.sol", "000010002.sol", "000020001.sol", "basins.bsn", "crop.dat", "fert.dat", "pest.dat", "septwq.dat", "till.dat", "urban.dat"},
                     Directory.GetFiles(sTxt).Except(before).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s).ToArray())
        ' The second line of crop.dat begins with AGRL's BIO_E in a seven-character field with two
        ' decimals.
        Assert.StartsWith("  35.50", File.ReadAllLines(Path.Combine(sTxt, "crop.dat"))(1))
    End Sub

    <Fact>
    Public Sub RewriteSwatInputFilesWithNothingChosenWritesNothing()
        SetUpSubbasins()
        Dim sTxt As String = TxtInOut()
        Dim before As String() = Directory.GetFiles(sTxt)
        m_User.On("Rewrite SWAT Input Files", Sub(f)
                                                  Click(f, "cmdOK")
                                                  f.Close()
                                              End Sub)
        Command("SWAT_InputFileEdit.cmdWriteInputFiles").OnClick()
        Assert.Contains("Done!", m_User.Messages)
        ' Assert.Equal compares the arrays in order, so both the set of files and their listing
        ' must be unchanged.
        Assert.Equal(before, Directory.GetFiles(sTxt))
    End Sub

    ''' <summary>fig.fig of two subbasins added and routed (name 1-10, code 15-16, then 6 columns each).</summary>
    Private ReadOnly m_Fig As String() = {
        "subbasin       1     1     1", "          000010000.sub",
        "subbasin       1     2     2", "          000020000.sub",
        "add            5     3     1     2",
        "route          2     4     1     3",
        "finish         0"}

    <Fact>
    Public Sub IntegrateApexAddsASubbasinAndRoutesItThroughItsApexSiteInFigFig()
        SetUpSubbasins()
        Dim sTxt As String = TxtInOut()
        ' Integration must leave this original as figSWAT.fig, as the assert on it checks.
        File.WriteAllLines(Path.Combine(sTxt, "fig.fig"), m_Fig)
        Dim sApex As String = Path.Combine(m_Dir, "Apex")
        Directory.CreateDirectory(sApex)
        ' The site file must be copied into TxtInOut unchanged.
        File.WriteAllText(Path.Combine(sApex, "SITE1.SWT"), "apex site 1")
        m_User.On("Integrate APEX Model", Sub(f)
                                              ' Index 0 is subbasin 1, which Apex_Subs must then
                                              ' hold.
                                              CType(Ctl(f, "lstSubs"), ListBox).SelectedIndex = 0
                                              Click(f, "cmdAddSub")
                                              Click(f, "cmdUpdateFig")
                                          End Sub)
        m_User.On("APEX Input", Sub(f)
                                    Ctl(f, "txtApexPath").Text = sApex
                                    Click(f, "cmdOK")
                                End Sub)
        Command("SWAT_InputFileEdit.cmdIntegrateApex").OnClick()
        Assert.Equal(1L, CLng(Sql(m_Db, "SELECT Subbasin FROM Apex_Subs")))
        Assert.Contains("Fig file update successfull.", m_User.Messages)
        Assert.Equal(m_Fig, File.ReadAllLines(Path.Combine(sTxt, "figSWAT.fig")))
        Assert.Equal("apex site 1", File.ReadAllText(Path.Combine(sTxt, "SITE1.SWT")))
        ' The new apex row (code 13) stores subbasin 1's hydrograph as 5, and the add row now
        ' takes 5 in place of 1. The route and finish rows stay the same.
        Assert.Equal({"subbasin       1     1     1", "          000010000.sub",
                      "subbasin       1     2     2", "          000020000.sub",
                      "add            5     3     5     2",
                      "route          2     4     1     3",
                      "apex          13     5     1", "              SITE1.SWT",
                      "finish         0"}, File.ReadAllLines(Path.Combine(sTxt, "fig.fig")))
    End Sub

    <Fact>
    Public Sub IntegrateApexResetRestoresFigFigAndDeleteRemovesTheChosenRow()
        SetUpSubbasins()
        Dim sTxt As String = TxtInOut()
        File.WriteAllLines(Path.Combine(sTxt, "figSWAT.fig"), m_Fig)
        File.WriteAllText(Path.Combine(sTxt, "fig.fig"), "apex")
        ' More links than the grid shows: the chosen one is scrolled to.
        Sql(m_Db, "CREATE TABLE Apex_Subs (Subbasin INTEGER, ApexTxtInOut TEXT);" & String.Concat(Enumerable.Range(1, 40).Select(Function(i) "INSERT INTO Apex_Subs VALUES (" & i & ", 'x');")))
        m_User.On("Integrate APEX Model", Sub(f)
                                              Click(f, "cmdSwatFig")
                                              ' Row index 35 is the 36th row inserted, subbasin
                                              ' 36.
                                              CType(Ctl(f, "dgApexSubs"), DataGrid).CurrentRowIndex = 35
                                              Click(f, "cmdDelSub")
                                              f.Close()
                                          End Sub)
        Command("SWAT_InputFileEdit.cmdIntegrateApex").OnClick()
        Assert.Equal(m_Fig, File.ReadAllLines(Path.Combine(sTxt, "fig.fig")))
        ' SUM over the comparison counts rows with Subbasin = 36. A 0 next to 39 rows means
        ' exactly that row was deleted.
        Assert.Equal("39|0", CStr(Sql(m_Db, "SELECT COUNT(*) || '|' || SUM(Subbasin = 36) FROM Apex_Subs")))
    End Sub


    ''' <summary>Databases: opens the editor named in the list.</summary>
    Private Sub OpenDatabase(ByVal strItem As String)
        ' Only registers the handler. The chosen editor opens when cmdDatabases is clicked
        ' afterwards.
        m_User.On("Edit SWAT Databases", Sub(f)
                                             CType(Ctl(f, "lstTables"), ListBox).SelectedItem = strItem
                                             Click(f, "cmdOk")
                                             f.Close()
                                         End Sub)
    End Sub

    <Fact>
    Public Sub TheCropEditorsCurveNumberLookupFillsItsCn2Fields()
        SetUpProject()
        OpenDatabase("Land Cover/Plant Growth")
        m_User.On("Edit Land Cover/Plant Growth Database", Sub(f)
                                                               Combo(f, "cboRecord").SelectedItem = "PAST"
                                                               Click(f, "cmdEdit")
                                                               Click(f, "cmdSCSCNLookup")
                                                               Click(f, "cmdSave")
                                                               f.Close()
                                                           End Sub)
        ' OK is clicked without choosing a row, so the lookup's starting row fills CN2A to CN2D.
        m_User.On("SCS Curve Number Lookup Table", Sub(f) Click(f, "cmdOK"))
        Command("SWAT_InputFileEdit.cmdDatabases").OnClick()
        ' The first Fallow row: bare soil 77, 86, 91, 94.
        Assert.Equal({77.0, 86.0, 91.0, 94.0}, {"A", "B", "C", "D"}.Select(Function(x) CDbl(Sql(m_ParamDb, "SELECT CN2" & x & " FROM crop WHERE CPNM = 'PAST'"))).ToArray())
    End Sub

    <Fact>
    Public Sub DatabasesAddsACopyOfARecordUnderANewNameAndDeletesIt()
        SetUpProject()
        ' Counted first so the test can show that Add followed by Delete leaves the lid table at
        ' its original size.
        Dim lCount As Long = CLng(Sql(m_ParamDb, "SELECT COUNT(*) FROM lid"))
        Dim dAdded As Double
        OpenDatabase("Low Impact Development (LID)")
        m_User.On("Edit Low Impact Development (LID)", Sub(f)
                                                           Click(f, "cmdAdd")
                                                           ' Read between Add and Delete, so the copied record
                                                           ' must already be in the parameter database when Add
                                                           ' returns.
                                                           dAdded = CDbl(Sql(m_ParamDb, "SELECT LID_FARAC FROM lid WHERE LID_NAME = 'NEWLID'"))
                                                           Click(f, "cmdDelete")
                                                           f.Close()
                                                       End Sub)
        m_User.On("Add New Record", Sub(f)
                                        f.Controls.OfType(Of TextBox)().First().Text = "NEWLID"
                                        ' The ampersand is stripped because it only marks the
                                        ' mnemonic in the button text.
                                        f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                                    End Sub)
        ' Answers Yes to the confirmation Delete raises.
        m_User.Answers("Yes")
        Command("SWAT_InputFileEdit.cmdDatabases").OnClick()
        ' A copy of the record shown (Green roof, 0.1).
        Assert.Equal(0.1, dAdded)
        Assert.Contains("Delete NEWLID from the lid table?", m_User.Messages)
        Assert.Equal(lCount, CLng(Sql(m_ParamDb, "SELECT COUNT(*) FROM lid")))
    End Sub

    <Fact>
    Public Sub InletDischargesEditTheInletAndRewriteItsFile()
        SetUpProject()
        Dim sTxt As String = TxtInOut()
        m_User.On("Select Inlet", Sub(f)
                                      ' The only inlet ('I') is in subbasin 2, so it is the single
                                      ' entry and its file is 2i.dat.
                                      Combo(f, "cboSubbasin").SelectedIndex = 0
                                      Click(f, "cmdOK")
                                      f.Close()
                                  End Sub)
        m_User.On("Edit Inlet Inputs", Sub(f)
                                           EditAndSave(f, "FLOCNST", "30")
                                           f.Close()
                                       End Sub)
        Command("SWAT_InputFileEdit.cmdInlet").OnClick()
        Assert.Equal(30.0, CDbl(Sql(m_Db, "SELECT FLOCNST FROM ppi WHERE SUBBASIN = 2")))
        Assert.Contains("30.0    | FLOCNST", File.ReadAllText(Path.Combine(sTxt, "2i.dat")))
    End Sub


    <Fact>
    Public Sub ManagementOperationScheduleSavesAnOperationAndRewritesTheHrusMgtFile()
        SetUpSubbasins()
        Dim sTxt As String = TxtInOut()
        ' mgt1 holds the CN2 value for each HRU. mgt2 holds one plant operation per HRU with the
        ' same date and HUSC, so the edit shows up only in HRU 1.
        Sql(m_Db, "CREATE TABLE mgt1 (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLOPE_CD TEXT, CN2 DOUBLE);" &
            "INSERT INTO mgt1 (SUBBASIN, HRU, LANDUSE, SOIL, SLOPE_CD, CN2) VALUES (1, 1, 'AGRL', 'LOAMA', '0-9999', 77), (1, 2, 'PAST', 'LOAMA', '0-9999', 69);" &
            "CREATE TABLE mgt2 (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLOPE_CD TEXT, YEAR INTEGER, MONTH INTEGER, DAY INTEGER, HUSC DOUBLE, MGT_OP INTEGER, OP_NUM INTEGER, PLANT_ID INTEGER, HEAT_UNITS DOUBLE);" &
            "INSERT INTO mgt2 (SUBBASIN, HRU, LANDUSE, SOIL, SLOPE_CD, YEAR, MONTH, DAY, HUSC, MGT_OP, OP_NUM, PLANT_ID, HEAT_UNITS) VALUES (1, 1, 'AGRL', 'LOAMA', '0-9999', 1, 4, 15, 0.1, 1, 1, 12, 1800), (1, 2, 'PAST', 'LOAMA', '0-9999', 1, 4, 15, 0.1, 1, 1, 12, 1800);")
        ' AGRL in subbasin 1 is HRU 1.
        OpenHru("Management (.Mgt)", "AGRL")
        m_User.On("Edit Management (.mgt)", Sub(f)
                                                Click(f, "cmdOperationSchedule")
                                                f.Close()
                                            End Sub)
        m_User.On("Edit Operation Schedule", Sub(f)
                                                 EditAndSave(f, "HUSC", "0.15")
                                                 f.Close()
                                             End Sub)
        Command("SWAT_InputFileEdit.cmdSubbasinsData").OnClick()
        Assert.Equal(0.15, CDbl(Sql(m_Db, "SELECT HUSC FROM mgt2 WHERE HRU = 1")))
        Assert.Equal(0.1, CDbl(Sql(m_Db, "SELECT HUSC FROM mgt2 WHERE HRU = 2")))
        Dim lines As String() = File.ReadAllLines(Path.Combine(sTxt, "000010001.mgt"))
        Assert.Contains("77.0    | CN2", lines(1))
        ' The first 23 characters are month 4, day 15, HUSC 0.150, operation 1 and plant 12.
        Assert.Equal("  4 15    0.150  1   12", lines(3).Substring(0, 23))
        ' Only the edited HRU's management file is written.
        Assert.False(File.Exists(Path.Combine(sTxt, "000010002.mgt")))
    End Sub

    <Fact>
    Public Sub TheCropEditorShowsItsButtonsWholeAndManningsNLookupFillsOvN()
        SetUpProject()
        OpenDatabase("Land Cover/Plant Growth")
        Dim cut As New List(Of String)
        m_User.On("Edit Land Cover/Plant Growth Database", Sub(f)
                                                               Dim pnl As Control = Ctl(f, "pnlButtons")
                                                               For Each b As Button In pnl.Controls.OfType(Of Button)().Where(Function(x) x.Visible)
                                                                   ' A visible button counts as cut off if it reaches
                                                                   ' past the panel's client area, or if the panel
                                                                   ' reaches past the form's.
                                                                   If b.Bottom > pnl.ClientSize.Height OrElse pnl.Bottom > f.ClientSize.Height Then cut.Add(b.Text)
                                                               Next
                                                               Combo(f, "cboRecord").SelectedItem = "PAST"
                                                               Click(f, "cmdEdit")
                                                               ' The control name contains an apostrophe, and Ctl
                                                               ' matches it exactly.
                                                               Click(f, "cmdManning'snLookup")
                                                               Click(f, "cmdSave")
                                                               f.Close()
                                                           End Sub)
        m_User.On("Manning's n Lookup", Sub(f)
                                            Combo(f, "cboRecord").SelectedItem = "Dense grass"
                                            Click(f, "cmdOK")
                                        End Sub)
        Command("SWAT_InputFileEdit.cmdDatabases").OnClick()
        Assert.Empty(cut)
        ' Dense grass in the Manning's n lookup puts 0.24 into OV_N.
        Assert.Equal(0.24, CDbl(Sql(m_ParamDb, "SELECT OV_N FROM crop WHERE CPNM = 'PAST'")))
    End Sub

    ''' <summary>Subbasins Data on subbasin 1's HRU of land use strLu (its first soil and slope) with the editor of strFile.</summary>
    Private Sub OpenHru(ByVal strFile As String, ByVal strLu As String)
        m_User.On("Edit Subbasin Inputs", Sub(f)
                                              ' The file type is chosen first, then subbasin, land
                                              ' use, soil and slope. Each choice refills the combo
                                              ' that follows, as the listing test shows.
                                              Combo(f, "cboFile").SelectedItem = strFile
                                              Combo(f, "cboSub").SelectedIndex = 0
                                              Combo(f, "cboLu").SelectedItem = strLu
                                              Combo(f, "cboSoil").SelectedIndex = 0
                                              Combo(f, "cboSlope").SelectedIndex = 0
                                              Click(f, "cmdOk")
                                              f.Close()
                                          End Sub)
    End Sub

    <Fact>
    Public Sub AddOperationAddsAnOperationOfTheHruThatOperationsEditsIntoItsOpsFile()
        SetUpSubbasins()
        Dim sTxt As String = TxtInOut()
        ' ops starts empty, so the only row after the test is the one Add Operation inserts.
        Sql(m_Db, "CREATE TABLE ops (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLOPE_CD TEXT, IYEAR INTEGER, MONTH INTEGER, DAY INTEGER, MGT_OP INTEGER);" &
            "CREATE TABLE sep (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLOPE_CD TEXT);")
        OpenHru("Operations (.Ops)", "AGRL")
        m_User.On("Edit Operations (.ops)", Sub(f)
                                                Click(f, "cmdAddOperation")
                                                ' The Add Operation form sets month 6 and operation
                                                ' 4. DAY is then edited here to 20, and IYEAR ends
                                                ' up as 1 in the assert below.
                                                EditAndSave(f, "DAY", "20")
                                                f.Close()
                                            End Sub)
        m_User.On("Add Operation", Sub(f)
                                       Ctl(f, "txtMONTH").Text = "6"
                                       Ctl(f, "txtMGT_OP").Text = "4"
                                       Click(f, "cmdSave")
                                   End Sub)
        Command("SWAT_InputFileEdit.cmdSubbasinsData").OnClick()
        Assert.Equal("1|1|6|20|4", CStr(Sql(m_Db, "SELECT HRU || '|' || IYEAR || '|' || MONTH || '|' || DAY || '|' || MGT_OP FROM ops WHERE SUBBASIN = 1")))
        ' The first operation row of the ops file holds month 6, day 20, year 1 and operation 4.
        Assert.Equal("  6 20    1  4", File.ReadAllLines(Path.Combine(sTxt, "000010001.ops"))(1))
        ' The subbasin file must list the new ops file by name.
        Assert.Contains("000010001.ops", File.ReadAllText(Path.Combine(sTxt, "000010000.sub")))
    End Sub

    <Fact>
    Public Sub AddPesticidePutsAPesticideOfTheParameterDatabaseIntoTheHrusSoilChemicalRecord()
        SetUpSubbasins()
        Dim sTxt As String = TxtInOut()
        Sql(m_Db, "CREATE TABLE chm (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLOPE_CD TEXT, PESTNUM1 INTEGER, PESTNUM2 INTEGER);" &
            "INSERT INTO chm (SUBBASIN, HRU, LANDUSE, SOIL, SLOPE_CD, PESTNUM1, PESTNUM2) VALUES (1, 1, 'AGRL', 'LOAMA', '0-9999', 0, 0);")
        OpenHru("Soil Chemical (.Chm)", "AGRL")
        m_User.On("Edit Soil Chemical (.chm)", Sub(f)
                                                   Click(f, "cmdEdit")
                                                   Click(f, "cmdAddPesticide")
                                                   Click(f, "cmdSave")
                                                   f.Close()
                                               End Sub)
        m_User.On("Add Pesticide", Sub(f)
                                       Combo(f, "cboRecord").SelectedItem = "Glyphosate"
                                       Click(f, "cmdOK")
                                   End Sub)
        Command("SWAT_InputFileEdit.cmdSubbasinsData").OnClick()
        ' Glyphosate goes into the chm record as pesticide number 2. PESTNUM2 stays 0, as the file
        ' line checks.
        Assert.Equal(2L, CLng(Sql(m_Db, "SELECT PESTNUM1 FROM chm")))
        Assert.Contains(" PESTNUM                  :           2           0", File.ReadAllText(Path.Combine(sTxt, "000010001.chm")))
    End Sub

End Class
