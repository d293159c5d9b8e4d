Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI

''' <summary>The main chain of the delineation on the test DEM: DEM-based stream definition,
''' whole-watershed outlet selection and delineation, subbasin parameters, reservoirs and the
''' watershed reports.</summary>
Partial Public Class WatershedDelineationTests

    ''' <summary>
    ''' Runs the chain up to stream definition and checks its results: the grid file on disk, the
    ''' stream tables in Basin.mdb, the map layers, and that the Select button is now enabled.
    ''' </summary>
    <Fact>
    Public Sub StreamDefinitionMakesReachesAndOutlets()
        Dim sWork As String = Nothing
        ' sWork starts as Nothing and goes ByRef through StreamsDefined, so it comes back as the
        ' working folder that the paths below are built on.
        Dim frm As Form = StreamsDefined(sWork)
        Assert.Equal("End of stream preprocessing.", m_User.Messages.Last())
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\StreamLink")))
        ' The DEM's main valley and its side valley: three links.
        Assert.Equal(3L, Scalar(sWork & "\Basin.mdb", "SELECT COUNT(*) FROM SDREACH"))
        ' Each of the three links has one outlet of type L with a positive POINTID, so this count
        ' matches the SDREACH count above.
        Assert.Equal(3L, Scalar(sWork & "\Basin.mdb", "SELECT COUNT(*) FROM SDOUTLET WHERE Type = 'L' AND POINTID > 0"))
        Assert.Contains("MonitoringPoint", LayerNames())
        Assert.Contains("Reach", LayerNames())
        Assert.True(Ctl(frm, "cmdSelect").Enabled)
    End Sub

    ''' <summary>
    ''' Adding a land-use layer and then cancelling a second stream definition must leave the
    ''' project as it was, including that layer.
    ''' </summary>
    <Fact>
    Public Sub CancelledStreamDefinitionAgainKeepsTheLandUseLayers()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        Dim pLayer As New ESRI.ArcGIS.Carto.FeatureLayer
        pLayer.Name = "SwatLandUse"
        m_App.Doc.Map.AddLayer(pLayer)
        ' The Cancel answer is queued before the press so that it answers the confirmation prompt
        ' checked below.
        m_User.Answers("Cancel")
        Press(frm, "cmdStream")
        Assert.Equal("If you proceed, the previous watershed delineation will be removed." & vbCrLf & "Continue?", m_User.Messages.Last())
        Assert.Contains("SwatLandUse", LayerNames())
    End Sub

    ''' <summary>
    ''' Undo must clear the selection and disable Delineate again; a fresh selection at the same
    ''' point then delineates normally.
    ''' </summary>
    <Fact>
    Public Sub SelectUndoAndDelineateWatershed()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        Press(frm, "cmdSelect")
        ' These map coordinates are the L outlet at the foot of the main valley, which drains all
        ' three links.
        ClickMap(500465, 4000015)
        Assert.True(Ctl(frm, "cmdDelineateWatershed").Enabled)
        Press(frm, "cmdUndo")
        Assert.False(Ctl(frm, "cmdDelineateWatershed").Enabled)
        Press(frm, "cmdSelect")
        ClickMap(500465, 4000015)
        Press(frm, "cmdDelineateWatershed")
        Assert.Equal("Watershed delineation is done.", m_User.Messages.Last())
        ' The outlet at the foot of the main valley drains all three links.
        Dim sDb As String = sWork & "\Basin.mdb"
        Assert.Equal(3L, Scalar(sDb, "SELECT COUNT(*) FROM WDWATERSHED"))
        Assert.Equal(3L, Scalar(sDb, "SELECT COUNT(*) FROM WDREACH"))
        ' SQLite's || joins both grid names into one string, so one assertion checks both
        ' MasterProgress columns.
        Assert.Equal("Watershed|ClipDem", Scalar(sDb, "SELECT WshdGrid || '|' || ClipDemGrid FROM MasterProgress"))
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\Watershed")))
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\ClipDem")))
        Assert.True(Ctl(frm, "cmdCalSubbainParam").Enabled)
    End Sub

    ''' <summary>
    ''' An inlet among the selected points must stop delineation before it starts.
    ''' </summary>
    <Fact>
    Public Sub SelectRefusesAnInletAsWatershedOutlet()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        Using cn As New SqliteConnection("Data Source=" & Local(sWork & "\Basin.mdb"))
            cn.Open()
            ' Retyping the outlet with the largest GRID_CODE as W makes it an inlet, so the
            ' selection made at the foot of the main valley is refused.
            Using cmd As New SqliteCommand("UPDATE SDOUTLET SET Type = 'W' WHERE GRID_CODE = (SELECT MAX(GRID_CODE) FROM SDOUTLET)", cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Press(frm, "cmdSelect")
        ClickMap(500465, 4000015)
        Assert.Equal("At least one of the selected points is an inlet or point source. Please select again.", m_User.Messages.Last())
        Assert.False(Ctl(frm, "cmdDelineateWatershed").Enabled)
    End Sub

    ''' <summary>
    ''' Without the reduced-report box checked, the full report is written, with a section and an
    ''' elevation curve for each subbasin.
    ''' </summary>
    <Fact>
    Public Sub SubbasinParametersWithTheFullTopographicReport()
        Dim sWork As String = Nothing
        Dim frm As Form = Delineated(sWork)
        Press(frm, "cmdCalSubbainParam")
        Assert.Equal("Subbasin parameter calculation successfully done.", m_User.Messages.Last())
        Dim sDb As String = sWork & "\Basin.mdb"
        For Each s As String In {"Watershed", "Reach", "Outlet", "MonitoringPoint", "LongestPath"}
            ' The JOIN has no ON clause, so it is a cross join: a class registered once in
            ' ArcHydro with 3 rows gives 1 × 3 = 3, and an unregistered class gives 0.
            Assert.Equal(3L, Scalar(sDb, "SELECT COUNT(*) FROM GDB_FeatureClasses JOIN [" & s & "] WHERE GDB_FeatureClasses.Name = '" & s & "' AND FeatureDataset = 'ArcHydro'"))
        Next
        ' Watershed HydroIDs are expected above 300000; monitoring points are checked above 400000
        ' further down.
        Assert.Equal(3L, Scalar(sDb, "SELECT COUNT(*) FROM Watershed WHERE Area > 0 AND Slo1 > 0 AND Len1 > 0 AND Wid1 > 0 AND ElevMax > ElevMin AND HydroID > 300000"))
        ' Latitude and longitude in degrees: the DEM lies in UTM zone 17N near 36.15 N, 81.0 W.
        Assert.Equal(3L, Scalar(sDb, "SELECT COUNT(*) FROM Watershed WHERE Lat BETWEEN 36.14 AND 36.16 AND Long_ BETWEEN -81.0 AND -80.98"))
        ' The reach at the outlet drains the whole watershed.
        Assert.Equal(CDbl(Scalar(sDb, "SELECT SUM(Area) FROM Watershed")), CDbl(Scalar(sDb, "SELECT AreaC FROM Reach WHERE SubbasinR = 0")), 6)
        Assert.Equal(3L, Scalar(sDb, "SELECT COUNT(*) FROM Reach WHERE Len2 > 0 AND Slo2 > 0 AND MaxEl > MinEl"))
        Assert.Equal(3L, Scalar(sDb, "SELECT COUNT(DISTINCT Subbasin) FROM MonitoringPoint WHERE HydroID > 400000"))
        Assert.Contains("Subbasin # 3", File.ReadAllText(Local(sWork & "\Watershed\text\TopoRep.txt")))
        ' Each subbasin's elevation curve ends at all of its area.
        Assert.Equal(100.0, CDbl(Scalar(sDb, "SELECT MIN(m) FROM (SELECT MAX(PCTBELOW) AS m FROM SubElevPct GROUP BY SUB)")), 1)
        Assert.Equal(3L, Scalar(sDb, "SELECT COUNT(DISTINCT SUB) FROM SubElevPct"))
        ' DoneWSDDel set to 1 records that delineation is complete.
        Assert.Equal(1L, Scalar(sDb, "SELECT DoneWSDDel FROM MasterProgress"))
        ' The intermediate SD and WD tables must all be gone once the parameters have been
        ' written.
        Assert.Equal(0L, Scalar(sDb, "SELECT COUNT(*) FROM sqlite_master WHERE name IN ('SDREACH', 'SDOUTLET', 'WDREACH', 'WDWATERSHED', 'WDOUTLET')"))
        Assert.False(File.Exists(Local(sWork & "\Watershed\Temp\StreamLines.shp")))
        Assert.True(Ctl(frm, "cmdResvAdd").Enabled)
    End Sub

    <Fact>
    Public Sub SubbasinParametersWithTheReducedReport()
        Dim sWork As String = Nothing
        Dim frm As Form = Delineated(sWork)
        ' Checking chkTopoRpt selects the reduced report, which holds only the watershed's
        ' elevations, and no SubElevPct table is created.
        CType(Ctl(frm, "chkTopoRpt"), CheckBox).Checked = True
        Press(frm, "cmdCalSubbainParam")
        Assert.Equal("Subbasin parameter calculation successfully done.", m_User.Messages.Last())
        ' The watershed's elevations only.
        Dim sReport As String = File.ReadAllText(Local(sWork & "\Watershed\text\TopoRep.txt"))
        ' The double space is part of the exact text the report writes.
        Assert.Contains("Elevation report for the  watershed", sReport)
        Assert.DoesNotContain("Subbasin #", sReport)
        Assert.Equal(0L, Scalar(sWork & "\Basin.mdb", "SELECT COUNT(*) FROM sqlite_master WHERE name = 'SubElevPct'"))
    End Sub

    <Fact>
    Public Sub ReservoirAddedInASubbasinSitsOnItsOutletAndIsRemoved()
        Dim sWork As String = Nothing
        Dim frm As Form = ParametersCalculated(sWork)
        Dim sDb As String = sWork & "\Basin.mdb"
        Press(frm, "cmdResvAdd")
        ' The form hides while the add tool is active and only comes back once StopEditing ends
        ' the edit session.
        Assert.False(frm.Visible)
        ' The click lands in subbasin 1, and the reservoir is placed on that subbasin's outlet
        ' (GRID_CODE 1); the coordinates are compared to 6 decimals.
        ClickMap(500165, 4000765)
        m_App.Editor.StopEditing(True)
        Assert.True(frm.Visible)
        Assert.Equal(1L, Scalar(sDb, "SELECT COUNT(*) FROM MonitoringPoint WHERE Type = 'R' AND Subbasin = 1"))
        Dim pReservoir As ESRI.ArcGIS.Geometry.IPoint = PointOf(sDb, "MonitoringPoint", "Type = 'R'")
        Dim pOutlet As ESRI.ArcGIS.Geometry.IPoint = PointOf(sDb, "Outlet", "GRID_CODE = 1")
        Assert.Equal(CDbl(pOutlet.X), CDbl(pReservoir.X), 6)
        Assert.Equal(CDbl(pOutlet.Y), CDbl(pReservoir.Y), 6)

        Press(frm, "cmdResvRemove")
        ' Removing asks for confirmation with a count; afterwards no type R point is left and the
        ' three original monitoring points remain.
        ClickMap(500465, 4000615)
        Assert.Equal("Delete (1) reservoir(s)?", m_User.Messages.Last())
        Assert.Equal(0L, Scalar(sDb, "SELECT COUNT(*) FROM MonitoringPoint WHERE Type = 'R'"))
        Assert.Equal(3L, Scalar(sDb, "SELECT COUNT(*) FROM MonitoringPoint"))
    End Sub

    <Fact>
    Public Sub OneReservoirPerSubbasin()
        Dim sWork As String = Nothing
        Dim frm As Form = ParametersCalculated(sWork)
        Press(frm, "cmdResvAdd")
        ClickMap(500165, 4000765)
        ClickMap(500255, 4000675)
        ' The second click falls in subbasin 1 again and is refused; the message is matched
        ' exactly as the program spells it.
        Assert.Equal("A reservoir aleardy exists for this subbasin. Choose a different subbasin.", m_User.Messages.Last())
        ' A click in another subbasin is accepted, so subbasins 1 and 2 end up with one reservoir
        ' each.
        ClickMap(500765, 4000765)
        m_App.Editor.StopEditing(True)
        ' The ordered subquery makes GROUP_CONCAT give "1|2" rather than a different order.
        Assert.Equal("1|2", Scalar(sWork & "\Basin.mdb", "SELECT GROUP_CONCAT(Subbasin, '|') FROM (SELECT Subbasin FROM MonitoringPoint WHERE Type = 'R' ORDER BY Subbasin)"))
    End Sub

    <Fact>
    Public Sub WatershedReportsListAndShowTheTopographicReport()
        Dim sWork As String = Nothing
        ParametersCalculated(sWork)
        Dim cmd As ICommand = Command("SWAT_WD.ComWdReports")
        Assert.True(cmd.Enabled)
        Dim reports As String() = Nothing
        ' The handler runs when the Watershed Reports form opens: it records the list items,
        ' selects the first, and presses OK and then Cancel so the form closes.
        m_User.On("Watershed Reports", Sub(f)
                                           Dim lst As ListBox = CType(Ctl(f, "lstReports"), ListBox)
                                           reports = lst.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                                           lst.SelectedIndex = 0
                                           Press(f, "cmdOK")
                                           Press(f, "cmdCancel")
                                       End Sub)
        ' In notepad's place, a viewer that notes the file it is to show.
        Dim sShown As String = m_User.Viewed(m_Dir, AddressOf cmd.OnClick)
        ' After the parameters step only the topographic report exists, so the list has exactly
        ' one entry.
        Assert.Equal({"Topographic Report"}, reports)
        Assert.Equal(sWork & "\Watershed\text\TopoRep.txt", sShown)
    End Sub

    ''' <summary>The test DEM through DEM set-up, flow direction/accumulation and DEM-based stream
    ''' definition at the default threshold.</summary>
    Private Function StreamsDefined(ByRef sWork As String) As Form
        ' The buttons are pressed in the program's chain order: DEM, flow direction and
        ' accumulation, then streams.
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        Press(frm, "cmdFlowDirAndAcc")
        Press(frm, "cmdStream")
        Return frm
    End Function

    ''' <summary>The watershed delineated from the outlet at the foot of the main valley and its
    ''' subbasin parameters calculated.</summary>
    Private Function ParametersCalculated(ByRef sWork As String) As Form
        ' Builds on Delineated, so every step up to delineation has already run before the
        ' parameters button is pressed.
        Dim frm As Form = Delineated(sWork)
        Press(frm, "cmdCalSubbainParam")
        Return frm
    End Function

    ''' <summary>The streams defined, the outlet at the foot of the main valley selected and the
    ''' watershed delineated.</summary>
    Private Function Delineated(ByRef sWork As String) As Form
        Dim frm As Form = StreamsDefined(sWork)
        Press(frm, "cmdSelect")
        ' Selects the same foot-of-valley outlet as SelectUndoAndDelineateWatershed, so every test
        ' built on this helper works on the same three-subbasin watershed.
        ClickMap(500465, 4000015)
        Press(frm, "cmdDelineateWatershed")
        Return frm
    End Function

    ''' <summary>A left click of the current tool at the map point, in the pixels the host passes.</summary>
    Private Sub ClickMap(ByVal x As Double, ByVal y As Double)
        ' Map coordinates are turned into screen pixels through the map's display transformation,
        ' because the tool's mouse handler takes pixels.
        Dim pPoint As New ESRI.ArcGIS.Geometry.Point
        pPoint.PutCoords(x, y)
        Dim px, py As Integer
        CType(CType(m_App.Doc.Map.ScreenDisplay(), ScreenDisplay).DisplayTransformation, DisplayTransformation).FromMapPoint(pPoint, px, py)
        ' The codes 0 and 2 are the press and the release; DragMap puts a move, code 1, between
        ' them.
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, px, py, 0), 0)
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, px, py, 0), 2)
    End Sub

    ''' <summary>The point of the first feature of feature class sName that the where clause takes.</summary>
    Private Shared Function PointOf(ByVal sDb As String, ByVal sName As String, ByVal sWhere As String) As ESRI.ArcGIS.Geometry.IPoint
        ' The Access workspace factory gets sDb as given, while Scalar maps its path through Local
        ' first.
        Dim pFWS As IFeatureWorkspace = CType(New AccessWorkspaceFactory().OpenFromFile(sDb, 0), IFeatureWorkspace)
        Dim pQF As IQueryFilter = New QueryFilter
        pQF.WhereClause = sWhere
        ' If the where clause matches nothing, NextFeature returns Nothing, and reading Shape then
        ' throws instead of failing an assertion.
        Return CType(pFWS.OpenFeatureClass(sName).Search(pQF, False).NextFeature.Shape, ESRI.ArcGIS.Geometry.IPoint)
    End Function

    ''' <summary>The first value of the query on the geodatabase (Windows path).</summary>
    Private Shared Function Scalar(ByVal sDb As String, ByVal sql As String) As Object
        ' Local maps the Windows path to the one the SQLite connection opens.
        Using cn As New SqliteConnection("Data Source=" & Local(sDb))
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                ' ExecuteScalar returns the first column of the first row, and SQLite integers
                ' come back as Long, which is why the tests compare with 3L. The Return still
                ' disposes the command and the connection.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

End Class
