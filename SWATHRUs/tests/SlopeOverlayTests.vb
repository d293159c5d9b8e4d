Imports System.Windows.Forms

''' <summary>Slope classes and Overlay of Land Use/Soils/Slope Definition on a delineated project.</summary>
Partial Public Class HruAnalysisMenuTests

    ''' <summary>
    ''' Clicks Reclassify twice on one opening of the form: first with the slope settings the form
    ''' opens with, then with three classes. The first result is read from LandSlope and the second
    ''' from LandSlope1.
    ''' </summary>
    <Fact>
    Public Sub SlopeReclassifyMakesOneClassOrTheClassesOfTheEditedUpperLimits()
        ' Delineated returns the project folder. The grid path built next ends in a backslash so
        ' that a grid name can simply be appended to it.
        Dim sWork As String = Delineated()
        Dim sGrid As String = sWork & "\Watershed\Grid\"
        Dim oneClass As Double() = Nothing
        ' Messages recorded before the form opens are counted here, so that Skip later compares
        ' only the messages produced by the two clicks.
        Dim nMessages As Integer = m_User.Messages.Count
        OnForm(Sub(f)
                   CType(Ctl(f, "SSTabl1"), TabControl).SelectTab("TabSlope")
                   CType(Ctl(f, "cmdReclassSlp"), Button).PerformClick()
                   ' This is read inside the form callback, right after the first click and before
                   ' the class count changes. It therefore holds the result of the form's initial
                   ' slope setting.
                   oneClass = GridValues(sGrid & "LandSlope")
                   ' Three classes: class 1 up to 5 %, class 2 up to 10 %, the last above.
                   CType(Ctl(f, "optMulti"), RadioButton).PerformClick()
                   CType(Ctl(f, "cboClasses"), ComboBox).SelectedItem = "3"
                   ' Only classes 1 and 2 get a limit. The third keeps the upper bound 9999, which
                   ' shows up as the name 10-9999 in SlopeRemap.
                   SlopeLimit(f, "1", "5")
                   SlopeLimit(f, "2", "10")
                   CType(Ctl(f, "cmdReclassSlp"), Button).PerformClick()
               End Sub)
        ' One completion message is expected per Reclassify click, so two identical messages
        ' arrive in click order.
        Assert.Equal({"Slope reclassify completed!", "Slope reclassify completed!"}, m_User.Messages.Skip(nMessages).ToArray())
        Dim slope As Double() = GridValues(sGrid & "Slope")
        Assert.Equal(slope.Length, oneClass.Length)
        ' The first run must put every watershed cell into class 1, and LandSlope must have as
        ' many cells as Slope.
        Assert.All(oneClass, Sub(v) Assert.Equal(1.0, v))
        Dim classes As Double() = GridValues(sGrid & "LandSlope1")
        ' Limits are inclusive, and the last class is coded 999 rather than 3. Worked example: a
        ' slope of 5 gives 1, 7.2 gives 2, and 12 gives 999.
        Assert.Equal(slope.Select(Function(s) If(s <= 5, 1.0, If(s <= 10, 2.0, 999.0))).ToArray(), classes)
        ' Each class is named from the previous upper limit (starting at 0) to its own, and the
        ' names are joined by commas.
        Assert.Equal("0-5,5-10,10-9999", Scalar(sWork & "\Basin.mdb", "SELECT group_concat(SlopeName) FROM SlopeRemap"))
    End Sub

    <Fact>
    Public Sub SlopeUpperLimitBelowThePreviousClassIsRefused()
        ' This is filled inside the form callback, because the grid can only be read while the
        ' form is open.
        Dim sLimits As String() = Nothing
        Delineated()
        OnForm(Sub(f)
                   CType(Ctl(f, "SSTabl1"), TabControl).SelectTab("TabSlope")
                   CType(Ctl(f, "optMulti"), RadioButton).PerformClick()
                   CType(Ctl(f, "cboClasses"), ComboBox).SelectedItem = "3"
                   SlopeLimit(f, "1", "8")
                   ' Class 2's limit of 4 is below class 1's limit of 8, so this Add is the one
                   ' that must be refused.
                   SlopeLimit(f, "2", "4")
                   Dim grid As AxMSFlexGridLib.AxMSFlexGrid = CType(Ctl(f, "FlexGridSlope"), AxMSFlexGridLib.AxMSFlexGrid)
                   ' Column 2 of data rows 1 to 3 holds the upper limits. Row 0 is skipped.
                   sLimits = Enumerable.Range(1, 3).Select(Function(r) grid.get_TextMatrix(r, 2)).ToArray()
               End Sub)
        Assert.Equal("The upper slope limit entered is less than the upper limit for the previous class ... please correct.", m_User.Messages.Last())
        ' Class 1 keeps 8, while the refused class 2 and the untouched class 3 stay at 9999.
        Assert.Equal({"8", "9999", "9999"}, sLimits)
    End Sub

    <Fact>
    Public Sub OverlayCombinesLandUseSoilsAndSlopePerSubbasinAndEnablesTheHruDefinition()
        ' Overlaid(False, True) runs the overlay without the report but with the HRU feature
        ' class.
        Dim sWork As String = Overlaid(False, True)
        Dim sDb As String = sWork & "\Basin.mdb"
        Assert.Equal("Overlay of land use, soils and slope completed!", m_User.Messages.Last())
        ' Every cell of the watershed (30 m cells: 0.09 ha) is in one combination of the three subbasins.
        Dim nCells As Integer = GridValues(sWork & "\Watershed\Grid\Watershed").Length
        ' AREA is compared to six decimal places. Worked example: 400 cells give 36 ha.
        Assert.Equal(nCells * 0.09, CDbl(Scalar(sDb, "SELECT SUM(AREA) FROM uncomb")), 6)
        Assert.Equal(3L, CLng(Scalar(sDb, "SELECT COUNT(DISTINCT SUBBASIN) FROM uncomb")))
        Assert.Equal("AGRL,FRST,URBN", Scalar(sDb, "SELECT group_concat(LU_CODE) FROM (SELECT DISTINCT LU_CODE FROM uncomb ORDER BY LU_CODE)"))
        ' The count must be zero, meaning no row breaks any rule. Each UNCOMB must read land use,
        ' soil and slope joined by underscores (e.g. AGRL_LOAMA_0-5). Its soil must be one of the
        ' three lookup names, and its slope one of the two classes made by the single limit of 5.
        Assert.Equal(0L, CLng(Scalar(sDb, "SELECT COUNT(*) FROM uncomb WHERE UNCOMB <> LU_CODE || '_' || SOIL_CODE || '_' || SLOPE_CD OR SOIL_CODE NOT IN ('LOAMA', 'SILTB', 'CLAYC') OR SLOPE_CD NOT IN ('0-5', '5-9999')")))
        ' The three land use classes here match the three distinct LU_CODE values checked above.
        Assert.Equal(3L, CLng(Scalar(sDb, "SELECT NumLuClasses FROM MasterProgress")))
        ' One polygon per combination in FullHru, with its fields; no report was asked for.
        Dim nRows As Long = CLng(Scalar(sDb, "SELECT COUNT(*) FROM uncomb"))
        ' Each uncomb row must find a FullHru row with equal keys and an area within 0.000001. The
        ' next check then makes sure FullHru has no extra rows.
        Assert.Equal(nRows, CLng(Scalar(sDb, "SELECT COUNT(*) FROM FullHru f JOIN uncomb u ON f.SUBBASIN = u.SUBBASIN AND f.LANDUSE = u.LU_CODE AND f.SOIL = u.SOIL_CODE AND f.SLP = u.SLOPE_CD AND f.UNIQUECOMB = u.UNCOMB AND ABS(f.AREA - u.AREA) < 0.000001")))
        Assert.Equal(nRows, CLng(Scalar(sDb, "SELECT COUNT(*) FROM FullHru")))
        Assert.False(File.Exists(sWork.Replace("\"c, "/"c) & "/Watershed/text/LandUseSoilsReport.txt"))
        ' A completed overlay is what enables the HRU Definition command.
        Assert.True(Command("SWAT_HRUs.HRUsCom").Enabled)
    End Sub

    <Fact>
    Public Sub OverlayReportSharesAddUpTo100PercentOfTheWatershedAndOfEachSubbasin()
        ' Overlaid(True, False) writes the report but does not create the HRU feature class.
        Dim sWork As String = Overlaid(True, False)
        Dim lines As String() = File.ReadAllLines(sWork.Replace("\"c, "/"c) & "/Watershed/text/LandUseSoilsReport.txt")
        ' Blocks: the watershed, then SUBBASIN #1 to #3; in each, LANDUSE:, SOILS: and SLOPE: list classes with area and %.
        Dim nSums As Integer = 0
        Dim dSum As Double = -1
        ' A sentinel "-" is appended so that the last class list is also closed and checked. A
        ' dSum of -1 means no list is open, so indented lines outside a list are ignored.
        For Each sLine As String In lines.Concat({"-"})
            If sLine.StartsWith(" ") And dSum >= 0 Then
                ' The last token on an indented line is that class's percentage, parsed with the
                ' invariant culture.
                dSum += Double.Parse(sLine.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Last(), Globalization.CultureInfo.InvariantCulture)
            Else
                If dSum >= 0 Then
                    ' Any unindented line closes the open list. Its total must round to 100 at one
                    ' decimal, e.g. 60.5 + 39.5.
                    Assert.Equal(100.0, dSum, 1)
                    nSums += 1
                End If
                ' A heading ending in a colon, such as LANDUSE:, opens a new sum at zero. Any
                ' other line leaves no list open.
                dSum = If(sLine.EndsWith(":"), 0, -1)
            End If
        Next
        ' Four blocks (the watershed and three subbasins) times three lists give twelve closed
        ' sums.
        Assert.Equal(4 * 3, nSums)
        Assert.Contains(lines, Function(l) l.StartsWith("SUBBASIN #3"))
    End Sub

    ''' <summary>On a delineated project: land use (test grid, USGS lookup), soils (test grid, user
    ''' soils by the lookup file) and two slope classes (up to 5 %, above) reclassified on the form,
    ''' then Overlay with the report and the HRU feature class as asked.</summary>
    Private Function Overlaid(ByVal bReport As Boolean, ByVal bFullHru As Boolean) As String
        Dim sWork As String = Delineated()
        ' The land use grid is opened first. The soil handlers below are registered before the
        ' form opens, so they are ready when their dialogs appear.
        OpenFromDisk("landuse.asc")
        m_User.On("Select Soils Data", Sub(f)
                                           CType(Ctl(f, "optDisk"), RadioButton).Checked = True
                                           CType(Ctl(f, "cmdOpen2"), Button).PerformClick()
                                       End Sub)
        OnForm(Sub(f)
                   ' Each queued Yes answers a question raised by the click that follows it.
                   m_User.Answers("Yes")
                   CType(Ctl(f, "cmdOpen1"), Button).PerformClick()
                   ChooseValueField(f)
                   LookUpLandUse(f, "optUSGS")
                   CType(Ctl(f, "cmdReclassify"), Button).PerformClick()
                   m_User.Answers("Yes")
                   m_User.On("Select the file(s)", Sub(d)
                                                       d.Controls.OfType(Of TextBox)().Single().Text = TestData("soils.asc")
                                                       d.AcceptButton.PerformClick()
                                                   End Sub)
                   CType(Ctl(f, "SSTabl1"), TabControl).SelectTab("TabSoilData")
                   CType(Ctl(f, "cmdOpen4"), Button).PerformClick()
                   Dim cmb As ComboBox = CType(Ctl(f, "cmbGFields2"), ComboBox)
                   ' The field combo fills only after loading, and ListSoils picks the Value field
                   ' from it, so the code waits for items first.
                   WaitFor(Function() cmb.Items.Count > 0)
                   ListSoils(f)
                   CType(Ctl(f, "optUserSoil"), RadioButton).PerformClick()
                   LookUp(f, "soillookup.txt")
                   CType(Ctl(f, "cmdReclassify2"), Button).PerformClick()
                   CType(Ctl(f, "SSTabl1"), TabControl).SelectTab("TabSlope")
                   CType(Ctl(f, "optMulti"), RadioButton).PerformClick()
                   ' Two classes with a limit of 5 give the slope names 0-5 and 5-9999 that the
                   ' overlay test accepts.
                   CType(Ctl(f, "cboClasses"), ComboBox).SelectedItem = "2"
                   SlopeLimit(f, "1", "5")
                   CType(Ctl(f, "cmdReclassSlp"), Button).PerformClick()
                   ' Both check boxes are set before Overlay, since they decide whether the report
                   ' and FullHru are made.
                   CType(Ctl(f, "chkReport"), CheckBox).Checked = bReport
                   CType(Ctl(f, "chkFullHru"), CheckBox).Checked = bFullHru
                   CType(Ctl(f, "cmdOverlay"), Button).PerformClick()
               End Sub)
        Return sWork
    End Function

    ''' <summary>Opens Land Use/Soils/Slope Definition and does what the user does there, then closes it.</summary>
    Private Sub OnForm(ByVal act As Action(Of Form))
        ' An exception from act is kept, and Finally still closes the form. It is rethrown once
        ' OnClick returns, with every recorded user message joined by " | " so the failure shows
        ' what the program said.
        Dim err As Exception = Nothing
        m_User.On("Land Use/Soils/Slope Definition", Sub(f)
                                                         Try
                                                             act(f)
                                                         Catch ex As Exception
                                                             err = ex
                                                         Finally
                                                             f.Close()
                                                         End Try
                                                     End Sub)
        ' Clicking the command opens the form, and the handler registered above runs once it
        ' appears.
        Command("SWAT_HRUs.LUSoils").OnClick()
        If err IsNot Nothing Then Throw New Exception(err.Message & " | " & String.Join(" | ", m_User.Messages), err)
    End Sub

    ''' <summary>Sets the upper limit of a slope class as the user does: class, limit, Add.</summary>
    Private Shared Sub SlopeLimit(ByVal f As Form, ByVal sClass As String, ByVal sLimit As String)
        ' The class is chosen by its text before the limit is typed, so Add applies the limit to
        ' that class.
        Ctl(f, "cboClass").Text = sClass
        Ctl(f, "txtUpLimit").Text = sLimit
        CType(Ctl(f, "cmdAdd"), Button).PerformClick()
    End Sub

End Class
