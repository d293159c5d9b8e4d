Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile

''' <summary>The land use jobs of Land Use/Soils/Slope Definition on a project delineated with 008:
''' Open (grid or polygon shapefile from disk, grid layer of the map), Choose Grid Field OK, LookUp
''' Table, the hand edit of a land use, Reclassify.</summary>
Partial Public Class HruAnalysisMenuTests

    <Fact>
    Public Sub ChooseGridFieldOkListsEachLandUseValueWithItsAreaPercent()
        ' rows is filled inside the lambda while the form is still open and checked after the
        ' command returns.
        Dim rows As String()() = Nothing
        Dim sWork As String = WithLandUse("landuse.asc", Sub(f) rows = GridLU(f))
        ' The values of the clipped grid, each once; the percentages of the watershed add up to 100.
        Dim values As Double() = GridValues(sWork & "\Watershed\Grid\LandUse")
        ' Row values are compared as text in ascending order; CStr of 11.0 is "11", matching the
        ' grid value column.
        Assert.Equal(values.Distinct().OrderBy(Function(v) v).Select(Function(v) CStr(v)).ToArray(), rows.Select(Function(r) r(0)).ToArray())
        ' With precision 1 both sides are rounded to one decimal before comparing.
        Assert.Equal(100.0, rows.Sum(Function(r) CDbl(r(1))), 1)
        ' The first row's percentage must equal its share of the clipped cells, e.g. 300 of 1200
        ' cells gives 25.
        Assert.Equal(CDbl(values.Count(Function(v) v = CDbl(rows(0)(0)))) / values.Length * 100, CDbl(rows(0)(1)), 1)
    End Sub

    <Fact>
    Public Sub LandUsePolygonShapefileIsConvertedToAGridOfItsCodeField()
        Dim rows As String()() = Nothing
        Dim sWork As String = WithLandUse("lupoly.shp", Sub(f) rows = GridLU(f))
        Assert.StartsWith("The landuse data have been succesfully loaded and clipped to", m_User.Messages.Last())
        ' Three strips of LU_CODE 11, 21, 41 from west to east over the DEM.
        Dim values As String() = LandUseValues(sWork, "LandUse")
        ' Assert.Subset passes only if every value of the grid is one of 11, 21 or 41.
        Assert.Subset(New HashSet(Of String)({"11", "21", "41"}), New HashSet(Of String)(values))
        ' The table must list the grid's values in the same ascending order LandUseValues returns.
        Assert.Equal(values, rows.Select(Function(r) r(0)).ToArray())
    End Sub

    <Fact>
    Public Sub LandUseGridLayerOfTheMapIsClippedToTheWatershed()
        Dim sWork As String = Delineated()
        ' The land use grid is added to the map as a layer named landcover, the name the layer
        ' list selects below.
        Dim pLayer As IRasterLayer = New RasterLayer
        pLayer.CreateFromFilePath(DataFile("landuse.asc"))
        pLayer.Name = "landcover"
        CType(m_App.Document, IMxDocument).AddLayer(pLayer)
        m_User.On("Select Land Use Data", Sub(f)
                                              CType(Ctl(f, "optView"), RadioButton).Checked = True
                                              CType(Ctl(f, "cmdOpen2"), Button).PerformClick()
                                          End Sub)
        m_User.On("Select layer(s) from map", Sub(f)
                                                  CType(Ctl(f, "optGrid0"), RadioButton).PerformClick()
                                                  CType(Ctl(f, "ListBox1"), ListBox).SelectedItem = "landcover"
                                                  CType(Ctl(f, "cmdOpen3"), Button).PerformClick()
                                              End Sub)
        Dim rows As String()() = Nothing
        m_User.On("Land Use/Soils/Slope Definition", Sub(f)
                                                         CType(Ctl(f, "cmdOpen1"), Button).PerformClick()
                                                         ChooseValueField(f)
                                                         rows = GridLU(f)
                                                         f.Close()
                                                     End Sub)
        Command("SWAT_HRUs.LUSoils").OnClick()
        Assert.Contains("Percentage of overlap: 100.00%", m_User.Messages.Last())
        ' One table row is expected for each distinct value of the clipped grid.
        Assert.Equal(GridValues(sWork & "\Watershed\Grid\LandUse").Distinct().Count(), rows.Length)
    End Sub

    <Fact>
    Public Sub LandUseCoveringLessThan95PercentOfTheWatershedIsRefused()
        Dim sWork As String = Delineated()
        m_User.Answers("Yes")
        OpenFromDisk("landuse_north.asc")
        m_User.On("Land Use/Soils/Slope Definition", Sub(f)
                                                         ' The message count is taken before the click, so
                                                         ' only messages raised by this load are searched for
                                                         ' the overlap report.
                                                         Dim n As Integer = m_User.Messages.Count
                                                         CType(Ctl(f, "cmdOpen1"), Button).PerformClick()
                                                         ' Loading may finish after the click returns, so the
                                                         ' lambda waits for the overlap message before
                                                         ' closing the form.
                                                         WaitFor(Function() m_User.Messages.Skip(n).Any(Function(m) m.Contains("overlap")))
                                                         f.Close()
                                                     End Sub)
        Command("SWAT_HRUs.LUSoils").OnClick()
        Assert.StartsWith("The percentage of overlap between the land use dataset and the watershed is only: ", m_User.Messages.Last())
        Assert.Contains("You must have greater than 95% overlap to continue.", m_User.Messages.Last())
        ' A refused dataset must leave no LandUse grid in the project.
        Assert.False(File.Exists(sWork.Replace("\"c, "/"c) & "/Watershed/Grid/LandUse"))
    End Sub

    <Fact>
    Public Sub LookUpWithTheUsgsTableNamesEachLandUse()
        Dim rows As String()() = Nothing
        Dim sWork As String = WithLandUse("landuse.asc", Sub(f)
                                                             LookUpLandUse(f, "optUSGS")
                                                             rows = GridLU(f)
                                                         End Sub)
        ' Column 2 holds the SWAT land use; each must be the USGS name of its grid value.
        Assert.Equal(UsgsNames(sWork), rows.Select(Function(r) r(2)).ToArray())
    End Sub

    <Fact>
    Public Sub UserLookUpTableWithARepeatedNameMergesItsValuesIntoANewGrid()
        Dim rows As String()() = Nothing
        Dim sWork As String = WithLandUse("landuse.asc", Sub(f)
                                                             ' The lambda for the table picker is set up before
                                                             ' LookUpLandUse, because that dialog comes up during
                                                             ' the lookup.
                                                             m_User.On("Select the table (*.dbf , *.txt or PGDB tables)", Sub(d)
                                                                                                                               d.Controls.OfType(Of TextBox)().Single().Text = DataFile("lookup.txt")
                                                                                                                               d.AcceptButton.PerformClick()
                                                                                                                           End Sub)
                                                             LookUpLandUse(f, "optUser")
                                                             rows = GridLU(f)
                                                         End Sub)
        ' lookup.txt names 21 and 41 both AGRL: the cells of 41 become 21 in the grid LandUse1.
        Dim merged As String() = LandUseValues(sWork, "LandUse").Select(Function(v) If(v = "41", "21", v)).Distinct().ToArray()
        Assert.Equal(merged, LandUseValues(sWork, "LandUse1"))
        Assert.Equal(merged, rows.Select(Function(r) r(0)).ToArray())
        ' 11 must read URBN and each other remaining value AGRL.
        Assert.Equal(merged.Select(Function(v) If(v = "11", "URBN", "AGRL")).ToArray(), rows.Select(Function(r) r(2)).ToArray())
        ' After merging, the percentages of the remaining rows must still add up to 100.
        Assert.Equal(100.0, rows.Sum(Function(r) CDbl(r(1))), 1)
    End Sub

    <Fact>
    Public Sub UserLookUpTableWithANameOutsideTheDatabaseIsRefusedAlsoAfterARepeatedName()
        WithLandUse("landuse.asc", Sub(f)
                                       m_User.On("Select the table (*.dbf , *.txt or PGDB tables)", Sub(d)
                                                                                                         d.Controls.OfType(Of TextBox)().Single().Text = DataFile("lookupnone.txt")
                                                                                                         d.AcceptButton.PerformClick()
                                                                                                     End Sub)
                                       LookUpLandUse(f, "optUser")
                                   End Sub)
        ' The message must name NONE, the land use missing from the database.
        Assert.Equal("The land cover: NONE is not found in the crop or urban database. Please fix and try again.", m_User.Messages.Last())
    End Sub

    <Fact>
    Public Sub ClickOnALandUseCellSetsItFromTheUrbanTable()
        Dim sCell As String = Nothing
        ' The lambdas for the land use dialogs are set up before WithLandUse, because these
        ' dialogs come up during the cell click inside it.
        m_User.On("SWAT Land Use", Sub(d)
                                       CType(Ctl(d, "cmbLCDBF"), ComboBox).SelectedItem = "urban"
                                       CType(Ctl(d, "cmdOK2"), Button).PerformClick()
                                   End Sub)
        m_User.On("SWAT-Urban", Sub(d)
                                    CType(Ctl(d, "lstItems"), ListBox).SelectedItem = "Residential-->URBN"
                                    CType(Ctl(d, "cmdOK3"), Button).PerformClick()
                                End Sub)
        WithLandUse("landuse.asc", Sub(f)
                                       Dim dgv As DataGridView = CType(Ctl(f, "FlexGridLU").Controls(0), DataGridView)
                                       ' OnCellClick is not public, so it is invoked through
                                       ' reflection; column 2 is the SWAT land use and row 1 the
                                       ' first row under the header, which GridLU returns as index
                                       ' 0.
                                       GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dgv, {New DataGridViewCellEventArgs(2, 1)})
                                       sCell = GridLU(f)(0)(2)
                                   End Sub)
        Assert.Equal("URBN", sCell)
    End Sub

    <Fact>
    Public Sub ReclassifyWritesTheLandUsesIntoTheJoinTableAndDrawsTheGridByThem()
        Dim pLayer As IRasterLayer = Nothing
        ' bOverlay starts True, so the final assertion fails if the lambda never ran.
        Dim bOverlay As Boolean = True
        Dim sWork As String = WithLandUse("landuse.asc", Sub(f)
                                                             LookUpLandUse(f, "optUSGS")
                                                             CType(Ctl(f, "cmdReclassify"), Button).PerformClick()
                                                             bOverlay = Ctl(f, "cmdOverlay").Enabled
                                                         End Sub)
        Assert.Equal("Land use reclassify completed!", m_User.Messages.Last())
        ' LUArea.dbf is opened through a shapefile workspace on Watershed\Grid and its LUSwat
        ' column read row by row.
        Dim pTable As ITable = CType(New ShapefileWorkspaceFactory().OpenFromFile(sWork & "\Watershed\Grid", 0), IFeatureWorkspace).OpenTable("LUArea.dbf")
        Dim iField As Integer = pTable.FindField("LUSwat")
        ' The rows must follow the ascending grid values, each carrying the USGS name of its
        ' value.
        Assert.Equal(UsgsNames(sWork), Enumerable.Range(0, pTable.RowCount(Nothing)).Select(Function(i) CStr(pTable.GetRow(i).Value(iField))).ToArray())
        ' The grid's layer is named for the land use classes and drawn by them (soils and slope are not reclassified yet).
        Dim pMap As IMap = CType(m_App.Document, IMxDocument).FocusMap
        ' Single fails unless the map holds exactly one layer with this name.
        pLayer = CType(Enumerable.Range(0, pMap.LayerCount).Select(Function(i) pMap.Layer(i)).Single(Function(l) CStr(l.Name) = "SwatLandUseClass(LandUse)"), IRasterLayer)
        Dim pRenderer As IRasterUniqueValueRenderer = CType(pLayer.Renderer, IRasterUniqueValueRenderer)
        Assert.Equal("LUSwat", pRenderer.Field)
        ' The renderer's labels, in class order, must be the USGS names in ascending grid value
        ' order.
        Assert.Equal(UsgsNames(sWork), Enumerable.Range(0, pRenderer.ClassCount(0)).Select(Function(i) pRenderer.Label(0, i)).ToArray())
        Assert.False(bOverlay)
    End Sub

    <Fact>
    Public Sub ReclassifyRefusesALandUseValueWithNoClass()
        WithLandUse("landuse.asc", Sub(f) CType(Ctl(f, "cmdReclassify"), Button).PerformClick())
        ' With no lookup run, value 11 has no class, so the message must name it.
        Assert.StartsWith("The grid value 11 has not been defined.", m_User.Messages.Last())
    End Sub

    ''' <summary>The values of a land use grid of the project, each once, ascending.</summary>
    Private Shared Function LandUseValues(ByVal sWork As String, ByVal sGrid As String) As String()
        ' Values are sorted as numbers before becoming text, so 41 comes before 110, which a text
        ' sort would reverse.
        Return GridValues(sWork & "\Watershed\Grid\" & sGrid).Distinct().OrderBy(Function(v) v).Select(Function(v) CStr(v)).ToArray()
    End Function

    ''' <summary>The usgs land uses (11 URBN, 21 AGRL, 41 FRST) of the values of the grid LandUse.</summary>
    Private Shared Function UsgsNames(ByVal sWork As String) As String()
        Dim names As New Dictionary(Of String, String) From {{"11", "URBN"}, {"21", "AGRL"}, {"41", "FRST"}}
        ' The indexer throws for any value outside 11, 21 and 41, which fails the calling test.
        Return LandUseValues(sWork, "LandUse").Select(Function(v) names(v)).ToArray()
    End Function

    ''' <summary>A file of the tests' data folder (Windows path).</summary>
    Private Shared Function DataFile(ByVal sName As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", sName).Replace("/"c, "\"c)
    End Function

    ''' <summary>Open > Load from disk of a test file (a polygon shapefile's code field is LU_CODE).</summary>
    Private Sub OpenFromDisk(ByVal sFile As String)
        m_User.On("Select Land Use Data", Sub(f)
                                              CType(Ctl(f, "optDisk"), RadioButton).Checked = True
                                              CType(Ctl(f, "cmdOpen2"), Button).PerformClick()
                                          End Sub)
        m_User.On("Select the file(s)", Sub(f)
                                            f.Controls.OfType(Of TextBox)().Single().Text = DataFile(sFile)
                                            f.AcceptButton.PerformClick()
                                        End Sub)
        ' This lambda picks LU_CODE as the grid code of a polygon shapefile.
        m_User.On("Land Use/Soils Grid Code", Sub(f)
                                                  CType(Ctl(f, "cmbFields"), ComboBox).SelectedItem = "LU_CODE"
                                                  CType(Ctl(f, "cmdOK"), Button).PerformClick()
                                              End Sub)
    End Sub

    ''' <summary>On a delineated project: Land Use/Soils/Slope Definition, land use Open from disk
    ''' of sFile, Choose Grid Field "Value" and OK, then act on the form.</summary>
    Private Function WithLandUse(ByVal sFile As String, ByVal act As Action(Of Form)) As String
        ' The order matters: the form's lambdas are set up first and the command is clicked last,
        ' because the click opens the forms they act on.
        Dim sWork As String = Delineated()
        m_User.Answers("Yes")
        OpenFromDisk(sFile)
        m_User.On("Land Use/Soils/Slope Definition", Sub(f)
                                                         CType(Ctl(f, "cmdOpen1"), Button).PerformClick()
                                                         ChooseValueField(f)
                                                         ' act runs while the loaded form is still open and
                                                         ' before it is closed.
                                                         act(f)
                                                         f.Close()
                                                     End Sub)
        Command("SWAT_HRUs.LUSoils").OnClick()
        Return sWork
    End Function

    Private Shared Sub ChooseValueField(ByVal f As Form)
        Dim cmb As ComboBox = CType(Ctl(f, "cmbGFields"), ComboBox)
        ' The field list may fill after cmdOpen1 returns, so the helper waits for an item before
        ' choosing Value.
        WaitFor(Function() cmb.Items.Count > 0)
        cmb.SelectedItem = "Value"
        CType(Ctl(f, "cmdOK5"), Button).PerformClick()
    End Sub

    ''' <summary>LookUp Table with one of its options.</summary>
    Private Shared Sub LookUpLandUse(ByVal f As Form, ByVal sOption As String)
        CType(Ctl(f, "cmdLookUpLU"), Button).PerformClick()
        ' The lookup form must be the only visible form with this title.
        Dim frm As Form = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Visible AndAlso x.Text = "Land Cover Lookup Table")
        CType(Ctl(frm, sOption), RadioButton).Checked = True
        CType(Ctl(frm, "cmdOK4"), Button).PerformClick()
    End Sub

    ''' <summary>The rows of the land use table (grid value, area %, SWAT land use) below its header.</summary>
    Private Shared Function GridLU(ByVal f As Form) As String()()
        Dim dgv As DataGridView = CType(Ctl(f, "FlexGridLU").Controls(0), DataGridView)
        ' Row 0 is the header, so rows 1 to RowCount - 1 are read, e.g. RowCount 4 gives three
        ' rows; appending "" turns an empty cell into "" rather than Nothing.
        Return Enumerable.Range(1, dgv.RowCount - 1).Select(Function(r) Enumerable.Range(0, 3).Select(Function(c) CStr(dgv.Rows(r).Cells(c).Value & "")).ToArray()).ToArray()
    End Function

End Class
