Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI

''' <summary>Land Use/Soils/Slope Definition on a project whose watershed was delineated with 008
''' on its test DEM (the steps of 008's tests).</summary>
Partial Public Class HruAnalysisMenuTests

    ''' <summary>
    ''' Each test starts from a fresh project delineated by Delineated, so the Slope grid the form
    ''' reports on already exists under Watershed\Grid when the command runs.
    ''' </summary>
    <Fact>
    Public Sub LandUseSoilsSlopeOpensOnADelineatedProjectWithTheSlopeStatistics()
        Dim sWork As String = Delineated()
        Dim cmd As ICommand = Command("SWAT_HRUs.LUSoils")
        Assert.True(cmd.Enabled)
        Dim sMin As String = Nothing, sMax As String = Nothing
        ' The lambda copies the texts of lblMin and lblMax and closes the form, so the values can
        ' be checked once OnClick has returned.
        m_User.On("Land Use/Soils/Slope Definition", Sub(f)
                                                         sMin = Ctl(f, "lblMin").Text
                                                         sMax = Ctl(f, "lblMax").Text
                                                         f.Close()
                                                     End Sub)
        cmd.OnClick()
        ' The statistics of 008's Slope grid in Watershed\Grid.
        Dim values As Double() = GridValues(sWork & "\Watershed\Grid\Slope")
        ' The labels are compared as text in a two-decimal format, so a slope minimum of 0.5 must
        ' read 0.50 and a maximum of 12 must read 12.00.
        Assert.Equal(Format(values.Min(), "#0.00"), sMin)
        Assert.Equal(Format(values.Max(), "#0.00"), sMax)
    End Sub

    <Fact>
    Public Sub LandUseGridFromDiskIsClippedToTheWatershed()
        Dim sWork As String = Delineated()
        Dim fields As String() = Nothing
        m_User.Answers("Yes")
        m_User.On("Select Land Use Data", Sub(f)
                                              CType(Ctl(f, "optDisk"), RadioButton).Checked = True
                                              CType(Ctl(f, "cmdOpen2"), Button).PerformClick()
                                          End Sub)
        m_User.On("Select the file(s)", Sub(f)
                                            ' The data path is built from the folder of the test
                                            ' binaries and given backslashes, the Windows path
                                            ' form these tests pass to the application.
                                            f.Controls.OfType(Of TextBox)().Single().Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "landuse.asc").Replace("/"c, "\"c)
                                            f.AcceptButton.PerformClick()
                                        End Sub)
        m_User.On("Land Use/Soils/Slope Definition", Sub(f)
                                                         CType(Ctl(f, "cmdOpen1"), Button).PerformClick()
                                                         Dim cmb As ComboBox = CType(Ctl(f, "cmbGFields"), ComboBox)
                                                         ' The field list may still be empty right after
                                                         ' cmdOpen1 is clicked, so the lambda waits until it
                                                         ' holds an item before copying it.
                                                         WaitFor(Function() cmb.Items.Count > 0)
                                                         fields = cmb.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                                                         f.Close()
                                                     End Sub)
        Command("SWAT_HRUs.LUSoils").OnClick()
        ' The test land use (codes 11, 21, 41) covers the whole DEM.
        Assert.StartsWith("The landuse data have been succesfully loaded and clipped to", m_User.Messages.Last())
        Assert.Contains("Percentage of overlap: 100.00%", m_User.Messages.Last())
        Assert.Contains("Value", fields)
        ' File.Exists gets the project path with forward slashes, as GridValues does; loading must
        ' leave both the clipped grid LandUse and LUArea.dbf in Watershed\Grid.
        Assert.True(File.Exists(sWork.Replace("\"c, "/"c) & "/Watershed/Grid/LandUse"))
        Assert.True(File.Exists(sWork.Replace("\"c, "/"c) & "/Watershed/Grid/LUArea.dbf"))
    End Sub

    ''' <summary>
    ''' Polls cond up to 200 times, 50 ms apart (about 10 seconds in all), and calls DoEvents
    ''' between tries so pending window messages can be handled; on timeout it returns without
    ''' failing, and the assertions after it report the failure.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal cond As Func(Of Boolean))
        For i As Integer = 1 To 200
            If cond() Then Exit Sub
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
    End Sub

    ''' <summary>New SWAT Project, then 008's delineation on the test DEM: DEM from disk, flow
    ''' direction and accumulation, streams, the outlet at the foot of the main valley, delineation
    ''' and subbasin parameters.</summary>
    Private Function Delineated() As String
        Dim sWork As String = NewProject("Basin")
        Command("SWAT_WD.ComAutoDelin").OnClick()
        ' Single fails the test unless exactly one visible form has this title.
        Dim frm As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Visible AndAlso f.Text = "Watershed Delineation")
        m_User.On("Open DEM", Sub(f)
                                  CType(Ctl(f, "lstSelect"), ListBox).SelectedIndex = 0
                                  CType(Ctl(f, "cmdOK"), Button).PerformClick()
                              End Sub)
        ' This lambda types the test DEM path into the form's single text box and presses its
        ' accept button.
        m_User.On("", Sub(f)
                          f.Controls.OfType(Of TextBox)().Single().Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "dem.asc").Replace("/"c, "\"c)
                          f.AcceptButton.PerformClick()
                      End Sub)
        ' The buttons are pressed in pipeline order: open the DEM, flow direction and
        ' accumulation, streams, then the outlet selection.
        For Each s As String In {"cmdOpenDem", "cmdFlowDirAndAcc", "cmdStream", "cmdSelect"}
            CType(Ctl(frm, s), Button).PerformClick()
        Next
        Dim pPoint As New ESRI.ArcGIS.Geometry.Point
        ' These map coordinates are the outlet point on the test DEM.
        pPoint.PutCoords(500465, 4000015)
        Dim px, py As Integer
        ' FromMapPoint turns the map point into the screen pixel of the current display
        ' transformation, the position the mouse events need.
        CType(CType(m_App.Doc.Map.ScreenDisplay(), ScreenDisplay).DisplayTransformation, DisplayTransformation).FromMapPoint(pPoint, px, py)
        ' The same left-button event at that pixel goes to ToolMouse twice, with its last argument
        ' 0 and then 2.
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, px, py, 0), 0)
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, px, py, 0), 2)
        CType(Ctl(frm, "cmdDelineateWatershed"), Button).PerformClick()
        CType(Ctl(frm, "cmdCalSubbainParam"), Button).PerformClick()
        Return sWork
    End Function

    ''' <summary>The values (NoData left out) of an ASCII grid (Windows path).</summary>
    Private Shared Function GridValues(ByVal sPath As String) As Double()
        ' Backslashes become forward slashes before reading; the first six lines are then checked
        ' as the possible header.
        Dim lines As String() = File.ReadAllLines(sPath.Replace("\"c, "/"c))
        Dim header As String() = lines.Take(6).ToArray()
        ' NODATA_value is matched case-insensitively and its second token kept as text; with no
        ' such line sNoData is Nothing, which no nonempty token equals, so no value is dropped.
        Dim sNoData As String = header.Where(Function(l) l.ToLower().StartsWith("nodata_value")).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(1)).FirstOrDefault()
        ' Header lines are counted as those starting with a letter, so a five-line header with no
        ' NODATA_value line leaves its sixth line to the data.
        Dim nHeader As Integer = header.Count(Function(l) Char.IsLetter(l.TrimStart()(0)))
        ' Tokens equal to the NoData text are dropped and the rest parsed with the invariant
        ' culture, so a decimal point is read the same way on any locale.
        Return lines.Skip(nHeader).SelectMany(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)) _
            .Where(Function(v) v <> sNoData).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()
    End Function

End Class
