Imports System.Windows.Forms
Imports Mono.Data.Sqlite

''' <summary>HRU Definition ("Create HRUs") and HRU Analysis Reports on a project whose overlay
''' table (uncomb) the test writes: two subbasins of 100 and 50 ha.</summary>
Partial Public Class HruAnalysisMenuTests

    ''' <summary>
    ''' With optDominant, each subbasin keeps one HRU made of its dominant land use, then that land
    ''' use's dominant soil and slope. Subbasin 1 gives AGRL (55 ha) on SA (35 of 55) at 0-5,
    ''' covering all 100 ha.
    ''' </summary>
    <Fact>
    Public Sub DominantLandUseSoilsSlopeGivesOneHruPerSubbasinAndTheReport()
        Dim sWork As String = WithUncomb()
        DefineHrus(Sub(f) CType(Ctl(f, "optDominant"), RadioButton).PerformClick())
        Assert.Equal("HRU definition completed: 2 HRUs in 2 subbasins.", m_User.Messages.Last())
        ' Each row reads subbasin, HRU, UNIQUECOMB, area, fraction and HRU_GIS; the expected
        ' HRU_GIS is the five-digit subbasin followed by the four-digit HRU number.
        Assert.Equal({"1 1 AGRL_SA_0-5 100.00 1.0000 000010001", "2 1 FRST_SA_0-5 50.00 1.0000 000020001"}, Hrus(sWork))
        ' NumHRUs and DoneSoilLand are read back together as "2|1".
        Assert.Equal("2|1", Scalar(sWork & "\Basin.mdb", "SELECT NumHRUs || '|' || DoneSoilLand FROM MasterProgress"))
        Dim sReport As String = File.ReadAllText(sWork.Replace("\"c, "/"c) & "/Watershed/text/HRULandUseSoilsReport.txt")
        Assert.Contains("Number of HRUs: 2    Number of Subbasins: 2", sReport)
        Assert.Contains("Dominant Land Use, Soils, Slope", sReport)
    End Sub

    <Fact>
    Public Sub DominantHruTakesTheLargestCombinationOfEachSubbasin()
        Dim sWork As String = WithUncomb()
        DefineHrus(Sub(f) CType(Ctl(f, "optDom2"), RadioButton).PerformClick())
        Assert.Equal({"1 1 FRST_SA_0-5 100.00 1.0000 000010001", "2 1 FRST_SA_0-5 50.00 1.0000 000020001"}, Hrus(sWork))
    End Sub

    <Fact>
    Public Sub MultipleHrusDropTheClassesBelowThePercentThresholdsAndReapportionTheirArea()
        Dim sWork As String = WithUncomb()
        Dim maxima As String() = Nothing
        DefineHrus(Sub(f)
                       ' The labels are read before any threshold is changed.
                       maxima = {"lblLuMax", "lblSoilMax", "lblSlpMax"}.Select(Function(s) Ctl(f, s).Text).ToArray()
                       ' Above the land use maximum, a subbasin would lose every land use: refused.
                       Ctl(f, "txtLUvalue").Text = "80"
                       Thresholds(f, "20", "20", "20")
                   End Sub)
        ' The largest thresholds that leave a class everywhere: 55 % (AGRL of subbasin 1), 63.6 %
        ' (soil SA of AGRL there), 75 % (slope 0-5 of AGRL/SB there).
        Assert.Equal({"55", "63", "75"}, maxima)
        ' The refusal of "80" must be the first message.
        Assert.StartsWith("'80' is not a valid value for 'Value'", m_User.Messages(0))
        ' In subbasin 1, URHD (10 %) drops and AGRL 55 and FRST 35 rescale to 100 ha, so AGRL
        ' becomes 61.11. SC (3 of 35) and AGRL/SA 5-99 (5 of 35) drop. AGRL's 61.11 splits 35:20
        ' into SA 38.89 and SB 22.22, and SB keeps 0-5 at 16.67 and 5-99 at 5.56.
        Assert.Equal({"1 1 AGRL_SA_0-5 38.89 0.3889 000010001", "1 2 AGRL_SB_0-5 16.67 0.1667 000010002", "1 3 AGRL_SB_5-99 5.56 0.0556 000010003",
                      "1 4 FRST_SA_0-5 38.89 0.3889 000010004", "2 1 AGRL_SB_0-5 16.67 0.3333 000020001", "2 2 FRST_SA_0-5 33.33 0.6667 000020002"}, Hrus(sWork))
        ' The fractions of each subbasin add up to 1 after rounding to 6 places.
        Assert.Equal("1.0|1.0", Scalar(sWork & "\Basin.mdb", "SELECT group_concat(s, '|') FROM (SELECT round(sum(HRU_FR), 6) AS s FROM hrus GROUP BY SUBBASIN)"))
    End Sub

    <Fact>
    Public Sub AreaThresholdsCompareHectares()
        Dim sWork As String = WithUncomb()
        Dim maxima As String() = Nothing
        DefineHrus(Sub(f)
                       CType(Ctl(f, "optArea"), RadioButton).PerformClick()
                       maxima = {"lblLuMax", "lblSoilMax", "lblSlpMax"}.Select(Function(s) Ctl(f, s).Text).ToArray()
                       ' Subbasin 1 keeps 90 of its 100 ha, so each kept area scales by 100/90: 30
                       ' becomes 33.33 and 5 becomes 5.56. A slope threshold of 0 keeps every
                       ' slope class.
                       Thresholds(f, "12", "4", "0")
                   End Sub)
        ' In hectares the maxima are the smallest dominant area at each level: land use 30 (FRST
        ' in subbasin 2), soil 5 (URHD/SB in 2), slope 3 (FRST/SC in 1).
        Assert.Equal({"30", "5", "3"}, maxima)
        ' URHD (10 and 5 ha) and the soil SC (3 ha) are dropped.
        Assert.Equal({"1 1 AGRL_SA_0-5 33.33 0.3333 000010001", "1 2 AGRL_SA_5-99 5.56 0.0556 000010002", "1 3 AGRL_SB_0-5 16.67 0.1667 000010003",
                      "1 4 AGRL_SB_5-99 5.56 0.0556 000010004", "1 5 FRST_SA_0-5 38.89 0.3889 000010005", "2 1 AGRL_SB_0-5 16.67 0.3333 000020001",
                      "2 2 FRST_SA_0-5 33.33 0.6667 000020002"}, Hrus(sWork))
    End Sub

    <Fact>
    Public Sub TargetNumberOfHrusDropsTheSmallestHrus()
        Dim sWork As String = WithUncomb()
        DefineHrus(Sub(f)
                       CType(Ctl(f, "optTargCount"), RadioButton).PerformClick()
                       ' The expected rows are the watershed's three largest combinations:
                       ' subbasin 1 keeps AGRL_SA_0-5 (30) and FRST_SA_0-5 (32), rescaled over 62
                       ' ha to 48.39 and 51.61, and subbasin 2 keeps FRST_SA_0-5 alone.
                       Ctl(f, "txtHruCount").Text = "3"
                   End Sub)
        Assert.Equal({"1 1 AGRL_SA_0-5 48.39 0.4839 000010001", "1 2 FRST_SA_0-5 51.61 0.5161 000010002", "2 1 FRST_SA_0-5 50.00 1.0000 000020001"}, Hrus(sWork))
    End Sub

    <Fact>
    Public Sub AnExemptLandUseStaysBelowTheThreshold()
        Dim sWork As String = WithUncomb()
        DefineHrus(Sub(f)
                       CType(Ctl(f, "TabControl1"), TabControl).SelectedIndex = 1
                       ' URHD is kept although it is 10 % of each subbasin, so the land use areas
                       ' stay as written; soils and slopes are still thresholded, and AGRL_SA_0-5
                       ' takes in the 5 ha of its dropped 5-99 slope, making 35.
                       CType(Ctl(f, "lstAddEx"), ListBox).SelectedItem = "URHD"
                       CType(Ctl(f, "cmdAddEx"), Button).PerformClick()
                       Thresholds(f, "20", "20", "20")
                   End Sub)
        ' Substring cuts the last 17 characters, the fraction and HRU_GIS with their spaces,
        ' leaving subbasin, HRU, combination and area.
        Assert.Equal({"1 1 AGRL_SA_0-5 35.00", "1 2 AGRL_SB_0-5 15.00", "1 3 AGRL_SB_5-99 5.00", "1 4 FRST_SA_0-5 35.00", "1 5 URHD_SA_0-5 10.00",
                      "2 1 AGRL_SB_0-5 15.00", "2 2 FRST_SA_0-5 30.00", "2 3 URHD_SB_5-99 5.00"}, Hrus(sWork).Select(Function(s) s.Substring(0, s.Length - 17)).ToArray())
    End Sub

    <Fact>
    Public Sub ASplitLandUseIsDividedByItsPercentsThatMustAddUpTo100()
        Dim sWork As String = WithUncomb()
        m_User.On("Sub-Landuse", Sub(f)
                                     Dim lst As ListBox = CType(Ctl(f, "lstCrops"), ListBox)
                                     lst.SelectedItem = lst.Items.Cast(Of Object)().First(Function(o) CStr(o).StartsWith("CORN"))
                                     CType(Ctl(f, "cmdOkOp"), Button).PerformClick()
                                 End Sub)
        DefineHrus(Sub(f)
                       CType(Ctl(f, "TabControl1"), TabControl).SelectedIndex = 1
                       CType(Ctl(f, "cboNewLu"), ComboBox).SelectedItem = "AGRL"
                       ' as Mono raises it, after the value change
                       GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ctl(f, "cboNewLu"), {EventArgs.Empty})
                       CType(Ctl(f, "cmdAddSubLu"), Button).PerformClick()
                       Dim dg As DataGrid = CType(Ctl(f, "dgLuSplit"), DataGrid)
                       WaitFor(Function() dg.VisibleRowCount = 3)
                       ' Cells are (row, column): column 2 of rows 0 and 1 takes the percents. 70
                       ' and 40 add up to 110, which Save refuses with the first expected message.
                       dg(0, 2) = 70
                       dg(1, 2) = 40
                       CType(Ctl(f, "cmdSave"), Button).PerformClick()
                       ' 30 brings the total to 100, and this Save is accepted.
                       dg(1, 2) = 30
                       CType(Ctl(f, "cmdSave"), Button).PerformClick()
                       ' Each AGRL HRU then splits 70:30, so 38.89 ha gives AGRL 27.22 and CORN
                       ' 11.67.
                       Thresholds(f, "20", "20", "20")
                   End Sub)
        Assert.Equal({"The Sub-Landuse percentages must add up to 100", "Edits Saved!"}, m_User.Messages.Take(2).ToArray())
        ' The HRUs of AGRL (38.89, 16.67, 5.56 and 16.67 ha) as AGRL 70 % and CORN 30 %.
        Assert.Equal({"1 1 AGRL_SA_0-5 27.22", "1 2 AGRL_SB_0-5 11.67", "1 3 AGRL_SB_5-99 3.89", "1 4 CORN_SA_0-5 11.67", "1 5 CORN_SB_0-5 5.00",
                      "1 6 CORN_SB_5-99 1.67", "1 7 FRST_SA_0-5 38.89", "2 1 AGRL_SB_0-5 11.67", "2 2 CORN_SB_0-5 5.00", "2 3 FRST_SA_0-5 33.33"},
                     Hrus(sWork).Select(Function(s) s.Substring(0, s.Length - 17)).ToArray())
    End Sub

    <Fact>
    Public Sub ASubLandUseWhosePercentWasEditedIsDeleted()
        WithUncomb()
        m_User.On("Sub-Landuse", Sub(f) PickCrop(f, "CORN"))
        Dim nRows As Integer = -1
        DefineHrus(Sub(f)
                       Dim dg As DataGrid = SplitAgrl(f)
                       ' The percent is edited before the delete; after deleting row 1 the split
                       ' table must hold one row.
                       dg(1, 2) = 30
                       dg.CurrentRowIndex = 1
                       CType(Ctl(f, "cmdDelSubLu"), Button).PerformClick()
                       nRows = CType(dg.DataSource, System.Data.DataSet).Tables("tblSplitLu").Rows.Count
                       CType(Ctl(f, "optDominant"), RadioButton).PerformClick()
                   End Sub)
        Assert.Equal(1, nRows)
    End Sub

    <Fact>
    Public Sub AddingASubLandUseKeepsTheFractionalPercentsTyped()
        WithUncomb()
        ' The queue hands CORN to the first Sub-Landuse form and SOYB to the second.
        Dim crops As New Queue(Of String)({"CORN", "SOYB"})
        m_User.On("Sub-Landuse", Sub(f) PickCrop(f, crops.Dequeue()))
        Dim percents As Object() = Nothing
        DefineHrus(Sub(f)
                       Dim dg As DataGrid = SplitAgrl(f)
                       ' These fractional percents must still read 70.5 and 29.5 after cmdAddSubLu
                       ' adds a row.
                       dg(0, 2) = 70.5
                       dg(1, 2) = 29.5
                       CType(Ctl(f, "cmdAddSubLu"), Button).PerformClick()
                       WaitFor(Function() dg.VisibleRowCount = 4)
                       percents = {dg(0, 2), dg(1, 2)}
                       CType(Ctl(f, "optDominant"), RadioButton).PerformClick()
                   End Sub)
        Assert.Equal({70.5, 29.5}, percents.Select(Function(o) CDbl(o)).ToArray())
    End Sub

    ''' <summary>Chooses AGRL to split and adds its first sub-land-use; gives the split's grid.</summary>
    Private Shared Function SplitAgrl(ByVal f As Form) As DataGrid
        CType(Ctl(f, "TabControl1"), TabControl).SelectedIndex = 1
        CType(Ctl(f, "cboNewLu"), ComboBox).SelectedItem = "AGRL"
        ' Setting SelectedItem in code does not raise SelectionChangeCommitted, so its protected
        ' raiser is invoked by reflection.
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ctl(f, "cboNewLu"), {EventArgs.Empty})
        CType(Ctl(f, "cmdAddSubLu"), Button).PerformClick()
        Dim dg As DataGrid = CType(Ctl(f, "dgLuSplit"), DataGrid)
        ' The wait lets the rows the split adds show before they are edited.
        WaitFor(Function() dg.VisibleRowCount = 3)
        Return dg
    End Function

    Private Shared Sub PickCrop(ByVal f As Form, ByVal sCrop As String)
        Dim lst As ListBox = CType(Ctl(f, "lstCrops"), ListBox)
        ' The first crop whose text starts with sCrop is chosen.
        lst.SelectedItem = lst.Items.Cast(Of Object)().First(Function(o) CStr(o).StartsWith(sCrop))
        CType(Ctl(f, "cmdOkOp"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub HruAnalysisReportsListsBothReportsAndShowsTheChosenOne()
        Dim sWork As String = WithUncomb()
        DefineHrus(Sub(f) CType(Ctl(f, "optDominant"), RadioButton).PerformClick())
        ' WithUncomb writes no overlay report, so one is written here before the reports command
        ' runs.
        File.WriteAllText(sWork.Replace("\"c, "/"c) & "/Watershed/text/LandUseSoilsReport.txt", "overlay")
        Dim cmd As ESRI.ArcGIS.SystemUI.ICommand = Command("SWAT_HRUs.ComHruReports")
        Assert.True(cmd.Enabled)
        Dim reports As String() = Nothing
        m_User.On("HRU Analysis Reports", Sub(f)
                                              Dim lst As ListBox = CType(Ctl(f, "lstReports"), ListBox)
                                              reports = lst.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                                              ' Index 1 is "Final HRU Distribution", whose file
                                              ' must be the one shown.
                                              lst.SelectedIndex = 1
                                              CType(Ctl(f, "cmdOK"), Button).PerformClick()
                                              CType(Ctl(f, "cmdCancel"), Button).PerformClick()
                                          End Sub)
        ' In notepad's place, a viewer that notes the file it is to show.
        Dim sShown As String = m_User.Viewed(m_Dir, AddressOf cmd.OnClick)
        Assert.Equal({"Land Use, Soils, Slope Distribution", "Final HRU Distribution"}, reports)
        Assert.Equal(sWork & "\Watershed\text\HRULandUseSoilsReport.txt", sShown)
    End Sub

    <Fact>
    Public Sub CreateHrusMakesTheReservoirPointSourceAndInletTablesAndFiles()
        Dim sWork As String = WithUncomb()
        DefineHrus(Sub(f) CType(Ctl(f, "optDominant"), RadioButton).PerformClick())
        ' The project expects one res row in subbasin 2 from both reservoir points, and one pp row
        ' in 1 and one ppi row in 2, each of TYPE 11. The casts make SUBBASIN read "2" rather than
        ' a real number.
        Assert.Equal("2|1 11|2 11", Scalar(sWork & "\Basin.mdb", "SELECT (SELECT group_concat(CAST(SUBBASIN AS INTEGER)) FROM res) || '|' || (SELECT CAST(SUBBASIN AS INTEGER) || ' ' || TYPE FROM pp) || '|' || (SELECT CAST(SUBBASIN AS INTEGER) || ' ' || TYPE FROM ppi)"))
        Dim sTxt As String = sWork.Replace("\"c, "/"c) & "/Scenarios/Default/TxtInOut/"
        ' File names are the subbasin as five digits plus 0000 for the reservoir files, and the
        ' subbasin plus "p" or "i" for the point source and inlet files.
        Assert.Contains("1.0    | RES_ESA", File.ReadAllText(sTxt & "000020000.res"))
        Assert.Contains("0.0    | RES_ORGP", File.ReadAllText(sTxt & "000020000.lwq"))
        Assert.Contains("11    | TYPE", File.ReadAllText(sTxt & "1p.dat"))
        Assert.Contains("11    | TYPE", File.ReadAllText(sTxt & "2i.dat"))
    End Sub

    <Fact>
    Public Sub HrusFromTheOverlayOfADelineatedProject()
        Dim sWork As String = Overlaid(True, False)
        Dim sDb As String = sWork & "\Basin.mdb"
        m_User.Messages.Clear()
        ' Thresholds are 5 % at each level; the expected message uses whatever count hrus holds.
        DefineHrus(Sub(f) Thresholds(f, "5", "5", "5"))
        Dim nHrus As Long = CLng(Scalar(sDb, "SELECT COUNT(*) FROM hrus"))
        Assert.Equal({"HRU definition completed: " & nHrus & " HRUs in 3 subbasins."}, m_User.Messages.ToArray())
        Assert.Equal(nHrus, CLng(Scalar(sDb, "SELECT NumHRUs FROM MasterProgress")))
        ' The HRUs cover each subbasin of the overlay.
        Assert.Equal(CStr(Scalar(sDb, "SELECT group_concat(a, '|') FROM (SELECT SUBBASIN, round(SUM(AREA), 6) AS a FROM uncomb GROUP BY SUBBASIN ORDER BY SUBBASIN)")),
                     CStr(Scalar(sDb, "SELECT group_concat(a, '|') FROM (SELECT SUBBASIN, round(SUM(AREA), 6) AS a FROM hrus GROUP BY SUBBASIN ORDER BY SUBBASIN)")))
        ' The final HRU report must also be written for this project.
        Assert.True(File.Exists(sWork.Replace("\"c, "/"c) & "/Watershed/text/HRULandUseSoilsReport.txt"))
    End Sub

    ''' <summary>Sets the land use, soil and slope thresholds as the user types them.</summary>
    Private Shared Sub Thresholds(ByVal f As Form, ByVal sLu As String, ByVal sSoil As String, ByVal sSlope As String)
        ' Values go into the text boxes as typed; the form does the checking, as the refused "80"
        ' shows.
        Ctl(f, "txtLUvalue").Text = sLu
        Ctl(f, "txtLSvalue").Text = sSoil
        Ctl(f, "txtSlpValue").Text = sSlope
    End Sub

    ''' <summary>HRU Definition from its command: the form's settings, then Create HRUs.</summary>
    Private Sub DefineHrus(ByVal settings As Action(Of Form))
        ' The start polls the menu's commands: Land Use/Soils/Slope sets the parameter database.
        Command("SWAT_HRUs.LUSoils").Enabled.ToString()
        ' The command must be enabled once LUSoils has been polled.
        Dim cmd As ESRI.ArcGIS.SystemUI.ICommand = Command("SWAT_HRUs.HRUsCom")
        Assert.True(cmd.Enabled)
        ' The handler is registered before OnClick shows the form; it applies the settings first,
        ' then presses OK.
        m_User.On("HRU Definition", Sub(f)
                                        settings(f)
                                        CType(Ctl(f, "cmdOK"), Button).PerformClick()
                                    End Sub)
        cmd.OnClick()
    End Sub

    ''' <summary>A new project with the overlay's table uncomb: subbasin 1 (100 ha) with land uses
    ''' AGRL 55, FRST 35, URHD 10 ha; subbasin 2 (50 ha) with FRST 30, AGRL 15, URHD 5 ha; and the
    ''' delineation's MonitoringPoint: the outlets, a point source in 1, two reservoirs and an inlet in 2.</summary>
    Private Function WithUncomb() As String
        Dim sWork As String = NewProject("Basin")
        ' Messages from project creation are cleared, so the tests see only those of HRU
        ' Definition.
        m_User.Messages.Clear()
        Using cn As New SqliteConnection("Data Source=" & sWork.Replace("\"c, "/"c) & "/Basin.mdb")
            cn.Open()
            Using cmd As New SqliteCommand("CREATE TABLE uncomb (OBJECTID INTEGER PRIMARY KEY, SUBBASIN INTEGER, LU_NUM INTEGER, LU_CODE TEXT, SOIL_NUM INTEGER, SOIL_CODE TEXT, SLOPE_NUM INTEGER, SLOPE_CD TEXT, MEAN_SLOPE REAL, AREA REAL, UNCOMB TEXT);" &
                                           "UPDATE MasterProgress SET NumLuClasses = 3;", cn)
                cmd.ExecuteNonQuery()
            End Using
            For Each s As String In {"1 AGRL SA 0-5 30", "1 AGRL SA 5-99 5", "1 AGRL SB 0-5 15", "1 AGRL SB 5-99 5", "1 FRST SA 0-5 32", "1 FRST SC 0-5 3",
                                     "1 URHD SA 0-5 10", "2 FRST SA 0-5 30", "2 AGRL SB 0-5 15", "2 URHD SB 5-99 5"}
                ' Each entry reads subbasin, land use, soil, slope class and area in ha.
                Dim v As String() = s.Split(" "c)
                Using cmd As New SqliteCommand("INSERT INTO uncomb (SUBBASIN, LU_NUM, LU_CODE, SOIL_NUM, SOIL_CODE, SLOPE_NUM, SLOPE_CD, MEAN_SLOPE, AREA, UNCOMB) VALUES (@s, 1, @lu, 1, @so, @sn, @sl, @ms, @a, @u)", cn)
                    cmd.Parameters.AddWithValue("@s", CInt(v(0)))
                    cmd.Parameters.AddWithValue("@lu", v(1))
                    cmd.Parameters.AddWithValue("@so", v(2))
                    ' Slope 0-5 is class 1 with mean slope 2; 5-99 is class 2 with mean slope 8.
                    cmd.Parameters.AddWithValue("@sn", If(v(3) = "0-5", 1, 2))
                    cmd.Parameters.AddWithValue("@sl", v(3))
                    cmd.Parameters.AddWithValue("@ms", If(v(3) = "0-5", 2.0, 8.0))
                    cmd.Parameters.AddWithValue("@a", CDbl(v(4)))
                    cmd.Parameters.AddWithValue("@u", v(1) & "_" & v(2) & "_" & v(3))
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' The tuples are HydroID, SUBBASIN, TYPE: outlets in 1 and 2, a point source in 1, two
        ' reservoirs and an inlet in 2.
        AddPoints(sWork & "\Basin.mdb", "(1, 1, 'L'), (2, 2, 'L'), (3, 1, 'P'), (4, 2, 'R'), (5, 2, 'R'), (6, 2, 'I')")
        Return sWork
    End Function

    ''' <summary>The rows of hrus: subbasin, HRU, UNIQUECOMB, area, fraction and HRU_GIS.</summary>
    Private Shared Function Hrus(ByVal sWork As String) As String()
        Dim rows As New List(Of String)
        Using cn As New SqliteConnection("Data Source=" & sWork.Replace("\"c, "/"c) & "/Basin.mdb")
            cn.Open()
            ' ORDER BY HRU_ID fixes the row order the expected arrays are compared against.
            Using cmd As New SqliteCommand("SELECT SUBBASIN, HRU, UNIQUECOMB, AREA, HRU_FR, HRU_GIS FROM hrus ORDER BY HRU_ID", cn)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        ' The area is formatted with two decimals and the fraction with four.
                        rows.Add(r.GetInt64(0) & " " & r.GetInt64(1) & " " & r.GetString(2) & " " & r.GetDouble(3).ToString("0.00") & " " & r.GetDouble(4).ToString("0.0000") & " " & r.GetString(5))
                    End While
                End Using
            End Using
        End Using
        Return rows.ToArray()
    End Function

End Class
