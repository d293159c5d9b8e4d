Imports System.Windows.Forms
Imports ESRI.ArcGIS.SystemUI

''' <summary>Weather Stations (cmdWeather and its Weather Data Definition form) on a project taken
''' through 008's delineation, with the HRU step marked done.</summary>
Partial Public Class WriteInputTablesMenuTests

    ''' <summary>Picks a location table with the form's "..." button: the file dialog, then the
    ''' time-series type form (its interval).</summary>
    Private Sub PickLocationTable(ByVal frm As Form, ByVal button As String, ByVal file As String, ByVal tsTitle As String, ByVal interval As String)
        ' Both handlers are registered before the button click at the end, because that click is
        ' what opens the file dialog and then the time-series form; the handlers run while the
        ' click is in progress.
        m_User.On("Select Location Table", Sub(f)
                                               ' The path box is found by its style, not its name:
                                               ' the first editable combo box anywhere in the
                                               ' dialog's nested containers gets the full path of
                                               ' the file under the test data folder, and
                                               ' AcceptButton confirms it.
                                               Descendants(f).First(Function(c) TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown).Text = Data(file)
                                               f.AcceptButton.PerformClick()
                                           End Sub)
        ' tsTitle is the caption of the time-series form, so one helper serves both precipitation
        ' and temperature; Combo3 takes the interval text, such as "1 Day" or "1 Hour".
        m_User.On(tsTitle, Sub(f)
                               Ctl(f, "Combo3").Text = interval
                               CType(Ctl(f, "cmdOK"), Button).PerformClick()
                           End Sub)
        CType(Ctl(frm, button), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Walks the control tree depth-first, yielding each child before that child's own descendants.
    ''' It is lazy, so First stops at the first match without visiting the rest, and a control with
    ''' no children yields nothing.
    ''' </summary>
    Private Shared Iterator Function Descendants(ByVal c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each d As Control In Descendants(child)
                Yield d
            Next
        Next
    End Function

    <Fact>
    Public Sub WeatherStationsAssignsTheNearestStationsAndMarksTheWeatherDone()
        ' Delineated returns a working folder whose Basin.mdb already has DoneSoilLand = 1, which
        ' is why the command is expected to be enabled.
        Dim sWork As String = Delineated()
        Dim sDb As String = sWork & "\Basin.mdb"
        Dim cmd As ICommand = Command("SWAT_InputFileGen.cmdWeather")
        Assert.True(cmd.Enabled)
        ' Both location tables are filled before OK. The form is closed only if OK left it open,
        ' so a failed OK cannot leave it behind for later tests.
        m_User.On("Weather Data Definition", Sub(f)
                                                 PickLocationTable(f, "cmdPcp", "pcp.txt", "Precipitation Data", "1 Day")
                                                 PickLocationTable(f, "cmdTmp", "tmp.txt", "Temperature Data", "1 Day")
                                                 CType(Ctl(f, "cmdOK"), Button).PerformClick()
                                                 If f.Visible Then f.Close()
                                             End Sub)
        ' The handler registered above runs inside OnClick, when the command shows its form.
        cmd.OnClick()
        Assert.Equal("Weather data definition completed successfully.", m_User.Messages.Last())
        Assert.Equal(1L, CLng(Scalar(sDb, "SELECT DoneWeather FROM MasterProgress")))
        ' Subbasins 1, 2, 3 (008's test DEM): the nearest station of each kind, by latitude and longitude.
        Assert.Equal("WGN_NORTH,WGN_EAST,WGN_NORTH", Scalar(sDb, "SELECT group_concat(Station) FROM (SELECT Station FROM SubWgn ORDER BY Subbasin)"))
        ' SubPcp stores an OrderID per subbasin rather than a station name; with two rows in pcp,
        ' subbasins 2 and 3 share the same gage.
        Assert.Equal("1,2,2", Scalar(sDb, "SELECT group_concat(OrderID) FROM (SELECT OrderID FROM SubPcp ORDER BY Subbasin)"))
        Assert.Equal("T1,T2,T1", Scalar(sDb, "SELECT group_concat(Station) FROM (SELECT Station FROM SubTmp ORDER BY Subbasin)"))
        ' P2's series file resolves to the data folder, which also holds the location table
        ' pcp.txt.
        Assert.Equal(2L, CLng(Scalar(sDb, "SELECT COUNT(*) FROM pcp")))
        Assert.EndsWith("\data\P2.txt", CStr(Scalar(sDb, "SELECT DataFile FROM pcp WHERE NAME = 'P2'")))
        ' Solar radiation, humidity and wind are simulated: no gage tables.
        Assert.Equal(0L, CLng(Scalar(sDb, "SELECT COUNT(*) FROM sqlite_master WHERE name IN ('slr', 'hmd', 'wnd', 'SubSlr', 'SubHmd', 'SubWnd')")))
        ' MonitoringPoint gets one row per gage: two RNG and two TMPG, sorted by type and then by
        ' name.
        Assert.Equal("RNG,RNG,TMPG,TMPG", Scalar(sDb, "SELECT group_concat(Type) FROM (SELECT Type FROM MonitoringPoint WHERE Type IN ('RNG', 'TMPG') ORDER BY Type, Name)"))
    End Sub

    ''' <summary>On the project saved and opened again from its .mxd (its layers read back from
    ''' the document), Weather Stations finds the Watershed layer and opens its form.</summary>
    <Fact>
    Public Sub WeatherStationsOpensOnAProjectReopenedFromItsMapDocument()
        ' Saving writes Basin.mxd into the working folder, and OpenDocument is given that path
        ' with forward slashes.
        Dim sWork As String = Delineated()
        Command("SWAT_PM2.comSaveProj").OnClick()
        m_App.OpenDocument(sWork.Replace("\"c, "/"c) & "/Basin.mxd")
        ' The handler sets the flag only when the form is actually shown. Messages are cleared so
        ' the empty-message check covers only this click.
        Dim bOpened As Boolean = False
        m_User.On("Weather Data Definition", Sub(f)
                                                 bOpened = True
                                                 f.Close()
                                             End Sub)
        m_User.Messages.Clear()
        Command("SWAT_InputFileGen.cmdWeather").OnClick()
        Assert.Empty(m_User.Messages)
        Assert.True(bOpened)
    End Sub

    <Fact>
    Public Sub WeatherStationsWithoutAWatershedLayerSaysSo()
        ' Only the HRU mark is set, with no delineation. The command is therefore enabled, but the
        ' project has no Watershed layer.
        Dim sWork As String = NewProject("Basin")
        Execute(sWork & "\Basin.mdb", "UPDATE MasterProgress SET DoneSoilLand = 1")
        Dim cmd As ICommand = Command("SWAT_InputFileGen.cmdWeather")
        Assert.True(cmd.Enabled)
        m_User.Messages.Clear()
        cmd.OnClick()
        Assert.Equal({"WATERSHED THEME NOT FOUND"}, m_User.Messages.ToArray())
    End Sub

    ''' <summary>Gages chosen with no location table, or one without LAT/LONG/ELEVATION: a message,
    ''' nothing written, the form stays open.</summary>
    <Fact>
    Public Sub TheLocationTableIsCheckedBeforeAnythingIsWritten()
        Dim sWork As String = Delineated()
        m_User.On("Weather Data Definition", Sub(f)
                                                 ' Selecting gages without giving any location table
                                                 ' must be rejected by the first OK, which produces
                                                 ' the first expected message.
                                                 CType(Ctl(f, "optPcpGages"), RadioButton).Checked = True
                                                 CType(Ctl(f, "cmdOK"), Button).PerformClick()
                                                 ' nofield.txt has no ELEVATION field, so the second
                                                 ' OK is rejected as well. After both rejections the
                                                 ' form is still visible.
                                                 Ctl(f, "txtPcp").Text = Data("nofield.txt")
                                                 CType(Ctl(f, "cmdOK"), Button).PerformClick()
                                                 Assert.True(f.Visible)
                                                 f.Close()
                                             End Sub)
        m_User.Messages.Clear()
        Dim cmd As ICommand = Command("SWAT_InputFileGen.cmdWeather")
        Assert.True(cmd.Enabled)
        cmd.OnClick()
        Assert.Equal({"Please select the location table of the Precipitation Data.",
                      "The location table of the Precipitation Data has no field ELEVATION. It needs the fields ID, NAME, LAT, LONG and ELEVATION."}, m_User.Messages.ToArray())
        ' Neither rejection marks the weather step done or creates SubWgn.
        Assert.Equal(0L, CLng(Scalar(sWork & "\Basin.mdb", "SELECT DoneWeather FROM MasterProgress")))
        Assert.Equal(0L, CLng(Scalar(sWork & "\Basin.mdb", "SELECT COUNT(*) FROM sqlite_master WHERE name = 'SubWgn'")))
    End Sub

    ''' <summary>The time-series type form: its interval is kept with the gages (hourly rainfall is
    ''' sub-daily).</summary>
    <Fact>
    Public Sub TheTimeSeriesIntervalIsKeptWithTheGages()
        Dim sWork As String = Delineated()
        m_User.On("Weather Data Definition", Sub(f)
                                                 PickLocationTable(f, "cmdPcp", "pcp.txt", "Precipitation Data", "1 Hour")
                                                 CType(Ctl(f, "cmdOK"), Button).PerformClick()
                                                 If f.Visible Then f.Close()
                                             End Sub)
        Dim cmd As ICommand = Command("SWAT_InputFileGen.cmdWeather")
        Assert.True(cmd.Enabled)
        cmd.OnClick()
        Assert.Equal("Weather data definition completed successfully.", m_User.Messages.Last())
        ' DISTINCT with ExecuteScalar returns only the first value, so every pcp row is expected
        ' to carry 9.
        Assert.Equal(9L, CLng(Scalar(sWork & "\Basin.mdb", "SELECT DISTINCT TSType FROM pcp")))
        ' bSubDayPrecip is a shared field of Module1, so its value stays set for the rest of the
        ' test run in this process.
        Assert.True(SWAT_InputFileGen.Module1.bSubDayPrecip)
    End Sub

End Class
