Imports System.Windows.Forms
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports SWAT_WD

' DEM set-up beyond the DEM from disk (a DEM from the map, an unprojected DEM, the DEM's units,
' the mask from disk, from the map and drawn by hand, the burn-in) and flow direction and
' accumulation with the mask and the burn-in.
Partial Public Class WatershedDelineationTests

    ''' <summary>The messages of New SWAT Project, before the delineator's.</summary>
    Private Shared ReadOnly ProjectMessages As String() = {"Save current document?", "Project setup is done."}

    ''' <summary>
    ''' The DEM is put on the map first, so the Open DEM choice can take it from there; the test
    ''' then checks that the data is copied into the project's grid folder as SourceDem and that the
    ''' map keeps the SourceDEM layer but drops the dem.asc layer it came from.
    ''' </summary>
    <Fact>
    Public Sub OpenDemFromTheMapCopiesItsLayer()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        m_App.AddData(Data("dem.asc"))
        ' Index 1 of the Open DEM list, then index 0 of the DEM list; Choices answers each titled
        ' dialog only as many times as it is given indices.
        Choices("Open DEM", 1)
        Choices("DEM", 0)
        Press(frm, "cmdOpenDem")
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\SourceDem")))
        ' The list must equal the two project messages exactly, so any prompt or error raised by
        ' the DEM step fails the test.
        Assert.Equal(ProjectMessages, m_User.Messages)
        Assert.Contains("SourceDEM", LayerNames())
        Assert.DoesNotContain("dem.asc", LayerNames())
        Assert.True(frm.Visible)
        Assert.True(Ctl(frm, "cmdFlowDirAndAcc").Enabled)
    End Sub

    ''' <summary>
    ''' Opening a DEM twice raises no prompt; the second copy gets a numbered name (SourceDem1), the
    ''' map still has one SourceDEM layer, and the path box points at the new copy.
    ''' </summary>
    <Fact>
    Public Sub ASecondDemReplacesTheFirst()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        OpenDem(frm)
        Assert.Equal(ProjectMessages, m_User.Messages)
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\SourceDem1")))
        Assert.Single(LayerNames().Where(Function(s) s = "SourceDEM"))
        Assert.EndsWith("SourceDem1", Ctl(frm, "txtDemPath").Text)
    End Sub

    ''' <summary>
    ''' Runs once per data row; the second argument is the coordinate-system word the message must
    ''' name.
    ''' </summary>
    <Theory>
    <InlineData("demgeo.asc", "geographic")>
    <InlineData("demnoprj.asc", "unknown")>
    Public Sub UnprojectedDemGivesTheMessage(ByVal sDem As String, ByVal sSystem As String)
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        Pick("Open DEM", 0)
        Browse(Data(sDem))
        Press(frm, "cmdOpenDem")
        ' Last() reads only the newest message, so the project messages before it do not matter
        ' here.
        Assert.Equal("Dataset must have a projected coordinate system. The current coordinate system is " & sSystem & ". Please define a projected coordinate system for your DEM dataset using ArcToolbox before proceeding.", m_User.Messages.Last())
        Assert.DoesNotContain("SourceDEM", LayerNames())
        Assert.True(frm.Visible)
        ' Flow direction stays disabled because no DEM was accepted.
        Assert.False(Ctl(frm, "cmdFlowDirAndAcc").Enabled)
    End Sub

    <Fact>
    Public Sub UnprojectedDemFromTheMapIsTakenOffTheMapAgain()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        m_App.AddData(Data("demgeo.asc"))
        Choices("Open DEM", 1)
        Choices("DEM", 0)
        Press(frm, "cmdOpenDem")
        ' StartsWith keeps this test independent of the coordinate-system wording, which the
        ' theory above checks.
        Assert.StartsWith("Dataset must have a projected coordinate system.", m_User.Messages.Last())
        Assert.DoesNotContain("SourceDEM", LayerNames())
        Assert.True(frm.Visible)
    End Sub

    ''' <summary>The DEM's, the user watersheds' and the user streams' load-source dialog.</summary>
    <Fact>
    Public Sub ClosingTheLoadSourceDialogBringsTheFormBack()
        Dim sWork As String = Nothing
        Dim frm As Form = PredefinedChosen(sWork)
        ' Each pair is the button name, then the title of the dialog it opens; the handler closes
        ' that dialog at once, as a user cancelling it would.
        For Each pair As String() In {({"cmdOpenDem", "Open DEM"}), ({"cmdOpenWs", "Open User Watersheds"}), ({"cmdOpenSt", "Open User Streams"})}
            m_User.On(pair(1), Sub(f) f.Close())
            Press(frm, pair(0))
            ' The button name is the assertion's message, so a failure names the dialog that left
            ' the form hidden.
            Assert.True(frm.Visible, pair(0))
        Next
    End Sub

    <Fact>
    Public Sub DemUnitsSetTheZFactorKeptInTheDocument()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        Press(frm, "cmdMapInfo")
        Dim info As Form = Shown("DEM Properties")
        Assert.Equal("meter", Ctl(info, "cboXYUnit").Text)
        Assert.Equal("30", Ctl(info, "txtCellsize").Text)
        ' The area follows from the cell size: 30 × 30 = 900 square meters, which is 0.09 hectare.
        Assert.Equal("0.09", Ctl(info, "txtCellArea").Text)
        ' Index 1 of the Z-unit list yields the factor 0.3048 checked below, the number of meters
        ' in a foot.
        CType(Ctl(info, "cboZUnit"), ComboBox).SelectedIndex = 1
        Press(info, "cmdOk")
        Assert.True(frm.Visible)
        Assert.Equal(ProjectMessages, m_User.Messages)

        Dim sMxd As String = sWork & "\Basin.mxd"
        m_App.SaveDocument(sMxd)
        ' Emptying the dictionary before reopening proves that the factor is read back from the
        ' saved document, not left over in memory.
        gxdic.RemoveAll()
        m_App.OpenDocument(sMxd)
        Assert.Equal(0.3048, CDbl(gxdic.Item(mxePST.ePST_propZfactor)))
    End Sub

    <Fact>
    Public Sub AnInchZUnitIsShownAgainAsInches()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        Press(frm, "cmdMapInfo")
        Dim info As Form = Shown("DEM Properties")
        ' Index 3 gives 0.0254, the number of meters in an inch; the dialog, opened a second time,
        ' must show inches again.
        CType(Ctl(info, "cboZUnit"), ComboBox).SelectedIndex = 3
        Press(info, "cmdOk")
        info.Close()
        Press(frm, "cmdMapInfo")
        info = Shown("DEM Properties")
        Assert.Equal("inches", Ctl(info, "cboZUnit").Text)
        Assert.Equal(0.0254, CDbl(gxdic.Item(mxePST.ePST_propZfactor)))
        Assert.Equal(ProjectMessages, m_User.Messages)
    End Sub

    <Fact>
    Public Sub MaskFromDiskIsSavedAsTheMaskGrid()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        ' Entry 0 of the Mask list is the route from disk, the one that needs the browsed file.
        Choices("Mask", 0)
        Browse(Data("maskgrid.asc"))
        Press(frm, "cmdOpenMask")
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\Mask")))
        Assert.Equal(ProjectMessages, m_User.Messages)
        Assert.Contains("Mask", LayerNames())
        Assert.True(CType(Ctl(frm, "chkMask"), CheckBox).Checked)
        Assert.True(frm.Visible)
    End Sub

    <Fact>
    Public Sub MaskFromTheMapCopiesItsLayer()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        m_App.AddData(Data("maskgrid.asc"))
        ' Two answers for one title: 1 at the first showing (take the mask from the map), then 0
        ' at the second (the first layer listed).
        Choices("Mask", 1, 0)
        Press(frm, "cmdOpenMask")
        Assert.Equal(ProjectMessages, m_User.Messages)
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\Mask")))
        Assert.Contains("Mask", LayerNames())
        Assert.DoesNotContain("maskgrid.asc", LayerNames())
        Assert.True(CType(Ctl(frm, "chkMask"), CheckBox).Checked)
    End Sub

    <Fact>
    Public Sub MaskDrawnByHandOnTheMap()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        ' The choice dialog, then the mask form: Draw hands the map to the Mask tool; once the
        ' polygon is drawn the form shows again and OK makes the mask grid.
        Dim shown As Integer = 0
        ' One title is shown three times, so a counter picks the step: list entry 2, then Draw,
        ' then OK once the polygon is finished.
        m_User.On("Mask", Sub(f)
                              shown += 1
                              Select Case shown
                                  Case 1
                                      CType(Ctl(f, "lstSelect"), ListBox).SelectedIndex = 2
                                      Press(f, "cmdOK")
                                  Case 2 : Press(f, "cmdDraw")
                                  Case 3 : Press(f, "cmdOK")
                              End Select
                          End Sub)
        Press(frm, "cmdOpenMask")
        ' After Draw the Mask tool is the application's active tool and waits for presses on the
        ' map.
        Assert.IsType(Of Mask)(m_App.Tool)

        ' Presses inside the DEM, then a double press, on the map panel.
        Dim corners As Integer()() = {Pixel(500200, 4000200), Pixel(500200, 4000700), Pixel(500700, 4000700), Pixel(500700, 4000200)}
        ' A Windows Forms timer ticks on this thread only while messages are pumped, so the
        ' remaining corners are sent from its ticks, 20 ms apart, after the first press below.
        Dim t As New Timer With {.Interval = 20}
        ' n starts at 1 because corner 0 is sent directly, not by the timer.
        Dim n As Integer = 1
        AddHandler t.Tick, Sub()
                               If n < corners.Length Then
                                   m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, corners(n)(0), corners(n)(1), 0), 0)
                               Else
                                   t.Stop()
                                   ' At n = 4 all corners have been pressed, so the tick stops the
                                   ' timer and double-presses corner 3 (n - 1), which ends the
                                   ' polygon.
                                   m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 2, corners(n - 1)(0), corners(n - 1)(1), 0), 0)
                               End If
                               n += 1
                           End Sub
        t.Start()
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, corners(0)(0), corners(0)(1), 0), 0)
        t.Dispose()
        ' Waits, pumping messages, until the mask form shows again after drawing, for at most 20
        ' seconds.
        WaitUntil(Function() frm.Visible)
        Assert.Equal(ProjectMessages, m_User.Messages)

        Assert.True(File.Exists(Local(sWork & "\Watershed\Shapes\mask.shp")))
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\Mask")))
        Assert.Contains("Mask", LayerNames())
        Assert.DoesNotContain("mask", LayerNames())
        Assert.Null(m_App.Tool)
        ' The grid holds the drawn square (cells 7 to 23 of 30 across) and nothing outside it.
        Dim mask As Double(,) = Grid(sWork & "\Watershed\Grid\Mask")
        ' Grid indexes row, then column, so (0, 0) is the north-west corner outside the square and
        ' (15, 15) lies within cells 7 to 23.
        Assert.True(Double.IsNaN(mask(0, 0)))
        Assert.False(Double.IsNaN(mask(15, 15)))
    End Sub

    <Fact>
    Public Sub BurnInMakesTheDigitStreamGrid()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        Choices("Burn In", 0)
        m_User.On("Open Line Layer", Sub(f)
                                         ' The line-layer dialog is answered by typing the path
                                         ' into its only text box and pressing its accept button.
                                         f.Controls.OfType(Of TextBox)().Single().Text = Data("stream.shp")
                                         f.AcceptButton.PerformClick()
                                     End Sub)
        Press(frm, "cmdOpenBurnIn")
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\DigitStream")))
        Assert.Equal(ProjectMessages, m_User.Messages)
        Assert.Contains("DigitStream", LayerNames())
        Assert.True(CType(Ctl(frm, "chkBurnIn"), CheckBox).Checked)
        ' The stream runs down column 15.
        Dim stream As Double(,) = Grid(sWork & "\Watershed\Grid\DigitStream")
        ' In row 10, column 15 is on the stream and column 5, ten cells away, is not.
        Assert.False(Double.IsNaN(stream(10, 15)))
        Assert.True(Double.IsNaN(stream(10, 5)))
    End Sub

    <Fact>
    Public Sub FlowDirectionAndAccumulationApplyTheMaskAndTheBurnIn()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        Choices("Mask", 0)
        Browse(Data("maskgrid.asc"))
        Press(frm, "cmdOpenMask")
        Choices("Burn In", 0)
        m_User.On("Open Line Layer", Sub(f)
                                         f.Controls.OfType(Of TextBox)().Single().Text = Data("stream.shp")
                                         f.AcceptButton.PerformClick()
                                     End Sub)
        Press(frm, "cmdOpenBurnIn")
        Press(frm, "cmdFlowDirAndAcc")
        ' Concat appends the completion message to the project messages, so the whole run may
        ' raise no other message.
        Assert.Equal(ProjectMessages.Concat({"End of DEM grid preprocessing."}), m_User.Messages)

        Dim dem As Double(,) = Grid(sWork & "\Watershed\Grid\SourceDem")
        Dim target As Double(,) = Grid(sWork & "\Watershed\Grid\TargetDEM")
        ' Off the mask: no data; on the stream: the DEM; beside it: raised by the DEM's range.
        Assert.True(Double.IsNaN(target(0, 0)))
        ' On the burned-in stream cell the target equals the DEM, while its neighbour in column 14
        ' comes out higher than the DEM.
        Assert.Equal(dem(10, 15), target(10, 15))
        Assert.True(target(10, 14) > dem(10, 14))

        ' The threshold: 2 % of the area draining to the lowest cell, within the mask.
        Dim dTotal As Double = CDbl(gxdic.Item(mxePST.ePST_propTotalAccArea))
        ' Upper bound: 27 × 28 = 756 cells of 0.09 each, or 68.04.
        Assert.True(dTotal > 0 AndAlso dTotal <= 27 * 28 * 0.09)
        ' For example, a total of 50 gives 1 in the area box and CInt(1 / 0.09) = 11 in the
        ' cell-count label.
        Assert.Equal(CStr(dTotal * 0.02), Ctl(frm, "txtThresholdArea").Text)
        Assert.Equal(CStr(CInt(dTotal * 0.02 / 0.09)), Ctl(frm, "lblThresholdCellNum").Text)
    End Sub

    <Fact>
    Public Sub FlowDirectionAgainAsksFirstAndMakesNewGrids()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        Press(frm, "cmdFlowDirAndAcc")
        Press(frm, "cmdFlowDirAndAcc")
        ' The second press first asks before removing the earlier delineation, then completes
        ' again, and its grids take the suffix 1 instead of replacing the first set.
        Assert.Equal(ProjectMessages.Concat({"End of DEM grid preprocessing.", "If you proceed, the previous watershed delineation will be removed." & vbCrLf & "Continue?", "End of DEM grid preprocessing."}), m_User.Messages)
        For Each g As String In {"FillDem1", "FlowDir1", "FlowAcc1", "TargetDEM1"}
            Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\" & g)), g)
        Next
    End Sub

    <Fact>
    Public Sub ThresholdAreaOutsideItsRangeGivesTheMessage()
        Dim sWork As String = Nothing
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        Press(frm, "cmdFlowDirAndAcc")
        Dim dTotal As Double = CDbl(gxdic.Item(mxePST.ePST_propTotalAccArea))
        Dim txt As TextBox = CType(Ctl(frm, "txtThresholdArea"), TextBox)
        Dim lbl As Control = Ctl(frm, "lblThresholdCellNum")

        ' Twice the total area is out of range, so leaving the box raises the error message.
        Leave(frm, txt, CStr(dTotal * 2))
        Assert.Equal("Input correct value!", m_User.Messages.Last())

        Dim nMessages As Integer = m_User.Messages.Count
        ' 9 is in range: no new message appears, the label shows 9 / 0.09 = 100 cells, and the
        ' dictionary keeps the value as typed.
        Leave(frm, txt, "9")
        Assert.Equal(nMessages, m_User.Messages.Count)
        Assert.Equal("100", lbl.Text)
        Assert.Equal("9", CStr(gxdic.Item(mxePST.ePST_txtThresholdArea)))
    End Sub

    ''' <summary>Answers the next showings of the choice dialog titled title, one entry each.</summary>
    Private Sub Choices(ByVal title As String, ParamArray items As Integer())
        ' Each showing of the titled dialog takes the next queued index and presses OK; once the
        ' queue is empty, the handler returns without touching the dialog.
        Dim answers As New Queue(Of Integer)(items)
        m_User.On(title, Sub(f)
                             If answers.Count = 0 Then Return
                             CType(Ctl(f, "lstSelect"), ListBox).SelectedIndex = answers.Dequeue()
                             Press(f, "cmdOK")
                         End Sub)
    End Sub

    ''' <summary>Types text into the box and leaves it for the stream definition button.</summary>
    Private Shared Sub Leave(ByVal frm As Form, ByVal txt As TextBox, ByVal text As String)
        ' Focus is put on the text box and then moved to the stream button, so the box is actually
        ' left and its range check runs.
        frm.Activate()
        txt.Focus()
        txt.Text = text
        Ctl(frm, "cmdStream").Focus()
    End Sub

    ''' <summary>The map panel's pixel of a map point.</summary>
    Private Function Pixel(ByVal x As Double, ByVal y As Double) As Integer()
        Dim pt As IPoint = New ESRI.ArcGIS.Geometry.Point
        pt.PutCoords(x, y)
        Dim px, py As Integer
        ' FromMapPoint converts through the screen display's current transformation, so the pixel
        ' depends on the map's present extent.
        CType(CType(m_App.Doc.Map.ScreenDisplay(), ScreenDisplay).DisplayTransformation, DisplayTransformation).FromMapPoint(pt, px, py)
        Return {px, py}
    End Function

    Private Shared Sub WaitUntil(ByVal condition As Func(Of Boolean))
        ' After 20 seconds the loop gives up without error, and the caller's assertions report the
        ' failure.
        Dim until As Date = Now.AddSeconds(20)
        Do Until condition() OrElse Now > until
            ' DoEvents keeps this thread's messages flowing, so forms, timers and map tools can
            ' progress while the loop waits.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>The cells of an ESRI ASCII grid, by row (north first) and column; NaN for no data.</summary>
    Private Shared Function Grid(ByVal sPath As String) As Double(,)
        Dim ci As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        ' Blank lines are dropped, and every line is split on runs of spaces.
        Dim lines As String()() = File.ReadAllLines(Local(sPath)).Where(Function(l) l.Trim() <> "").Select(Function(l) l.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)).ToArray()
        ' The no-data header is found by its name in any letter case, not by its position.
        Dim dNoData As Double = Double.Parse(lines.Single(Function(l) l(0).ToLower() = "nodata_value")(1), ci)
        ' The first six lines are the ESRI ASCII header (ncols, nrows, xllcorner, yllcorner,
        ' cellsize, NODATA_value); the lines after them are the rows.
        Dim values As String()() = lines.Skip(6).ToArray()
        ' The array size comes from the row count and the width of the first row.
        Dim cells(values.Length - 1, values(0).Length - 1) As Double
        For r As Integer = 0 To values.Length - 1
            For c As Integer = 0 To values(r).Length - 1
                cells(r, c) = Double.Parse(values(r)(c), ci)
                ' Cells equal to the no-data value become NaN, so the tests check no data with
                ' Double.IsNaN.
                If cells(r, c) = dNoData Then cells(r, c) = Double.NaN
            Next
        Next
        Return cells
    End Function

End Class
