Imports System.Windows.Forms
Imports ArcMap

''' <summary>The soils jobs of Land Use/Soils/Slope Definition on a delineated project: Open, OK,
''' the soil options with their lookup table, Reclassify and the soil grid's cell click.</summary>
Partial Public Class HruAnalysisMenuTests

    <Fact>
    Public Sub SoilGridFromDiskIsClippedToTheWatershed()
        Dim sWork As String = Delineated()
        Dim fields As String() = Nothing
        ' The field names are copied while the form is open, because the form is closed when the
        ' callback ends.
        OpenSoils(Sub(f) fields = CType(Ctl(f, "cmbGFields2"), ComboBox).Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
        Assert.StartsWith("The soils data have been succesfully loaded and clipped to", m_User.Messages.Last())
        Assert.Contains("Value", fields)
        ' Loading must produce the clipped grid LandSoils and the SoilsArea.dbf table in the
        ' project's Grid folder.
        Assert.True(File.Exists(sWork.Replace("\"c, "/"c) & "/Watershed/Grid/LandSoils"))
        Assert.True(File.Exists(sWork.Replace("\"c, "/"c) & "/Watershed/Grid/SoilsArea.dbf"))
    End Sub

    <Fact>
    Public Sub SoilsOKListsTheGridValuesWithTheirAreaShares()
        Delineated()
        Dim rows As String()() = Nothing
        OpenSoils(Sub(f)
                      ListSoils(f)
                      rows = SoilRows(f)
                  End Sub)
        ' The test soil grid (codes 100001 to 100003 in bands of ten rows) covers the whole DEM.
        Assert.Equal({"100001", "100002", "100003"}, rows.Select(Function(r) r(0)).ToArray())
        ' Column 1 holds each value's share in percent. The shares must total 100 when rounded to
        ' whole numbers.
        Assert.Equal(100.0, rows.Sum(Function(r) Double.Parse(r(1), Globalization.CultureInfo.InvariantCulture)), 0)
    End Sub

    <Fact>
    Public Sub UserSoilNamesComeFromTheLookupTable()
        Delineated()
        Dim rows As String()() = Nothing
        OpenSoils(Sub(f)
                      ListSoils(f)
                      CType(Ctl(f, "optUserSoil"), RadioButton).PerformClick()
                      LookUp(f, "soillookup.txt")
                      rows = SoilRows(f)
                  End Sub)
        ' Column 2 holds the soil name that the lookup table gives for each grid value.
        Assert.Equal({"LOAMA", "SILTB", "CLAYC"}, rows.Select(Function(r) r(2)).ToArray())
        ' CheckSoilCodes found them in usersoil: no message after the soils were loaded.
        Assert.StartsWith("The soils data have been succesfully loaded", m_User.Messages.Last())
    End Sub

    <Fact>
    Public Sub StatsgoMapUnitsComeFromTheLookupTableAndAreInTheUSSoilsDatabase()
        Delineated()
        Dim rows As String()() = Nothing
        OpenSoils(Sub(f)
                      ListSoils(f)
                      Statsgo(f)
                      LookUp(f, "stmuidlookup.txt")
                      rows = SoilRows(f)
                  End Sub)
        ' Column 2 holds the five-character map unit IDs from the lookup table.
        Assert.Equal({"01001", "01002", "01003"}, rows.Select(Function(r) r(2)).ToArray())
        ' CheckSoilCodes found them in ALMUIDs: no message after the soils were loaded.
        Assert.StartsWith("The soils data have been succesfully loaded", m_User.Messages.Last())
    End Sub

    <Fact>
    Public Sub SsurgoMapUnitKeysAreTheGridValues()
        Dim sWork As String = Delineated()
        Dim rows As String()() = Nothing
        OpenSoils(Sub(f)
                      ListSoils(f)
                      CType(Ctl(f, "optSSURGO"), RadioButton).PerformClick()
                      rows = SoilRows(f)
                      CType(Ctl(f, "cmdReclassify2"), Button).PerformClick()
                  End Sub)
        ' A grid with no Mukey attribute: SSURGO takes its values as the map unit keys, which the
        ' grid then lists and Reclassify takes.
        Assert.Equal({"100001", "100002", "100003"}, TableColumn(sWork & "\Watershed\Grid", "SoilsArea", "Mukey"))
        ' The grid, read before Reclassify, already shows the grid values in the map unit column.
        Assert.Equal({"100001", "100002", "100003"}, rows.Select(Function(r) r(2)).ToArray())
        Assert.Equal("Soil reclassify completed!", m_User.Messages.Last())
    End Sub

    <Fact>
    Public Sub SoilReclassifyWritesTheSoilsIntoTheSoilsTable()
        Dim sWork As String = Delineated()
        ' This starts as True, so the False assertion only passes if the button state was actually
        ' read on the form.
        Dim bOverlay As Boolean = True
        OpenSoils(Sub(f)
                      ListSoils(f)
                      CType(Ctl(f, "optUserSoil"), RadioButton).PerformClick()
                      LookUp(f, "soillookup.txt")
                      CType(Ctl(f, "cmdReclassify2"), Button).PerformClick()
                      bOverlay = Ctl(f, "cmdOverlay").Enabled
                  End Sub)
        Assert.Equal("Soil reclassify completed!", m_User.Messages.Last())
        ' Land use and slope are not reclassified yet.
        Assert.False(bOverlay)
        Assert.Equal({"LOAMA", "SILTB", "CLAYC"}, TableColumn(sWork & "\Watershed\Grid", "SoilsArea", "Soil"))
    End Sub

    <Fact>
    Public Sub ACellOfTheUserSoilColumnTakesASoilOfTheUserSoilTable()
        Delineated()
        Dim rows As String()() = Nothing
        ' The dialog handler is registered first, because the cell click opens the User Soil
        ' dialog and this picks SILTB there.
        m_User.On("User Soil", Sub(d)
                                   Dim lst As ListBox = CType(Ctl(d, "lstItems2"), ListBox)
                                   lst.SelectedItem = "SILTB"
                                   CType(Ctl(d, "cmdOK7"), Button).PerformClick()
                               End Sub)
        OpenSoils(Sub(f)
                      ListSoils(f)
                      CType(Ctl(f, "optUserSoil"), RadioButton).PerformClick()
                      Dim grid As Control = Ctl(f, "FlexGridSoils")
                      Dim view As DataGridView = grid.Controls.OfType(Of DataGridView)().Single()
                      ' OnCellClick is protected, so it is invoked through reflection on the
                      ' DataGridView inside the grid control. The arguments are column 2, row 1.
                      ' The assertion shows this lands on the first data row, which alone gets
                      ' SILTB.
                      view.GetType().GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(view, {New DataGridViewCellEventArgs(2, 1)})
                      rows = SoilRows(f)
                  End Sub)
        Assert.Equal({"SILTB", "", ""}, rows.Select(Function(r) r(2)).ToArray())
    End Sub

    <Fact>
    Public Sub ALookupStmuidOfTheWrongLengthIsRefused()
        Delineated()
        Dim rows As String()() = Nothing
        OpenSoils(Sub(f)
                      ListSoils(f)
                      Statsgo(f)
                      LookUp(f, "longstmuid.txt")
                      rows = SoilRows(f)
                  End Sub)
        ' The lookup is refused with "Wrong format!", and column 2 stays empty for every row.
        Assert.Equal("Wrong format!", m_User.Messages.Last())
        Assert.Equal({"", "", ""}, rows.Select(Function(r) r(2)).ToArray())
    End Sub

    <Fact>
    Public Sub AMapUnitMissingFromTheUSSoilsDatabaseIsReported()
        Delineated()
        OpenSoils(Sub(f)
                      ListSoils(f)
                      Statsgo(f)
                      LookUp(f, "unknownstmuid.txt")
                  End Sub)
        ' The missing map unit is reported on its own first. A summary about the lookup table
        ' comes after it as the last message.
        Assert.Contains("The soil 'AL009' does not exist in the US Soils database. Correct problem and try again.", m_User.Messages)
        Assert.StartsWith("Some of the soil names in the soil lookup table do not occur in the soils database.", m_User.Messages.Last())
    End Sub

    ''' <summary>Opens Land Use/Soils/Slope Definition, loads the test soil grid from disk (Open),
    ''' runs onForm on the form and closes it.</summary>
    Private Sub OpenSoils(ByVal onForm As Action(Of Form))
        ' The queued Yes and the two dialog handlers must be in place before the command runs,
        ' since the dialogs appear during cmdOpen4.
        m_User.Answers("Yes")
        m_User.On("Select Soils Data", Sub(f)
                                           CType(Ctl(f, "optDisk"), RadioButton).Checked = True
                                           CType(Ctl(f, "cmdOpen2"), Button).PerformClick()
                                       End Sub)
        m_User.On("Select the file(s)", Sub(f)
                                            f.Controls.OfType(Of TextBox)().Single().Text = TestData("soils.asc")
                                            f.AcceptButton.PerformClick()
                                        End Sub)
        m_User.On("Land Use/Soils/Slope Definition", Sub(f)
                                                         ' The soil tab is chosen by its TabPage object.
                                                         CType(Ctl(f, "SSTabl1"), TabControl).SelectedTab = CType(Ctl(f, "TabSoilData"), TabPage)
                                                         CType(Ctl(f, "cmdOpen4"), Button).PerformClick()
                                                         Dim cmb As ComboBox = CType(Ctl(f, "cmbGFields2"), ComboBox)
                                                         ' The callback runs only once the field combo has
                                                         ' items, so onForm can rely on the field list.
                                                         WaitFor(Function() cmb.Items.Count > 0)
                                                         onForm(f)
                                                         ' The form is closed here after onForm, so a failing
                                                         ' onForm skips this close.
                                                         f.Close()
                                                     End Sub)
        Dim cmd As ESRI.ArcGIS.SystemUI.ICommand = Command("SWAT_HRUs.LUSoils")
        ' Checking that the command is enabled first makes a project state that disables it fail
        ' here, not in a later step.
        Assert.True(cmd.Enabled)
        cmd.OnClick()
    End Sub

    ''' <summary>OK on the grid field Value: the soil grid's values and area shares in FlexGridSoils.</summary>
    Private Shared Sub ListSoils(ByVal f As Form)
        ' The field is chosen by text, and OK then fills FlexGridSoils.
        CType(Ctl(f, "cmbGFields2"), ComboBox).Text = "Value"
        CType(Ctl(f, "cmdOK6"), Button).PerformClick()
    End Sub

    ''' <summary>The STATSGO soil option with its Stmuid choice.</summary>
    Private Shared Sub Statsgo(ByVal f As Form)
        ' The option is set through Checked, and the Stmuid field is chosen by the combo's text.
        CType(Ctl(f, "optStatsgo"), RadioButton).Checked = True
        CType(Ctl(f, "cboSTATSGO"), ComboBox).Text = "Stmuid"
    End Sub

    ''' <summary>LookUp Table with the test data file sName.</summary>
    Private Sub LookUp(ByVal f As Form, ByVal sName As String)
        ' The table dialog's handler is registered before the button that opens it is clicked.
        m_User.On("Select the table (*.dbf or *.txt)", Sub(d)
                                                          d.Controls.OfType(Of TextBox)().Single().Text = TestData(sName)
                                                          d.AcceptButton.PerformClick()
                                                      End Sub)
        CType(Ctl(f, "cmdLookUpLS"), Button).PerformClick()
    End Sub

    ''' <summary>The data rows of FlexGridSoils, each as its cells.</summary>
    Private Shared Function SoilRows(ByVal f As Form) As String()()
        Dim grid As AxMSFlexGridLib.AxMSFlexGrid = CType(Ctl(f, "FlexGridSoils"), AxMSFlexGridLib.AxMSFlexGrid)
        ' Row 0 is the header, so data rows run from 1 to Rows - 1. Every column is read. Worked
        ' example: a grid of 4 rows gives 3 rows of cells.
        Return Enumerable.Range(1, grid.Rows - 1).Select(Function(r) Enumerable.Range(0, grid.Cols).Select(Function(c) grid.get_TextMatrix(r, c)).ToArray()).ToArray()
    End Function

    ''' <summary>The values of field sField of the dBASE table sTable in folder sFolder, by row.</summary>
    Private Shared Function TableColumn(ByVal sFolder As String, ByVal sTable As String, ByVal sField As String) As String()
        ' The shapefile workspace opens the folder, and the dBASE table is then opened by its name
        ' without an extension.
        Dim pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(sFolder, 0), ESRI.ArcGIS.Geodatabase.IFeatureWorkspace)
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = pWS.OpenTable(sTable)
        Dim iField As Integer = pTable.FindField(sField)
        ' Rows are fetched by ID from 0 to RowCount - 1, and each value is turned into a string.
        Return Enumerable.Range(0, pTable.RowCount(Nothing)).Select(Function(i) CStr(pTable.GetRow(i).Value(iField))).ToArray()
    End Function

    ''' <summary>The Windows path of a file of the tests' data folder.</summary>
    Private Shared Function TestData(ByVal sName As String) As String
        ' The path is under the run folder's data subfolder, with forward slashes turned into
        ' backslashes so dialogs receive a Windows path.
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", sName).Replace("/"c, "\"c)
    End Function

End Class
