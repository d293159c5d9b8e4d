Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports ESRI.ArcGIS.Display

''' <summary>Outlets and inlets on a DEM-based stream definition: added and removed by clicking on the
''' map, added from a table, redefined with the Select tool. The streams of the test DEM: the main
''' valley at x = 500465, the side valley at y = 4000615; their outlets L at (500465, 4000015),
''' (500465, 4000615) and (500495, 4000615).</summary>
Partial Public Class WatershedDelineationTests

    <Fact>
    Public Sub AddByClickingPutsPointsOnTheReaches()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        Press(frm, "cmdAdd")
        Assert.False(frm.Visible)
        ClickMap(500470, 4000300)
        CType(Ctl(frm, "optInlet"), RadioButton).Checked = True
        ClickMap(500700, 4000600)
        CType(Ctl(frm, "optPntSource"), RadioButton).Checked = True
        ClickMap(500460, 4000750)
        m_App.Editor.StopEditing(True)

        Dim points As List(Of String) = Outlets(sWork)
        Assert.Contains("T 500465 4000300", points)
        Assert.Contains(points, Function(s) s.StartsWith("W ") AndAlso s.EndsWith(" 4000615"))
        Assert.Contains("P 500465 4000750", points)
        Assert.Equal(6, points.Count)
        Assert.True(frm.Visible)
        Assert.Equal("Number of Outlets: 6", Ctl(frm, "lblOutlets").Text)
        Assert.Null(m_App.Tool)
    End Sub

    <Fact>
    Public Sub APointAwayFromTheReachesIsRefused()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        Press(frm, "cmdAdd")
        ' 100 cells (3000 m) is the snap tolerance: a click farther from every reach stays off them.
        ClickMap(505000, 4000300)
        m_App.Editor.StopEditing(True)
        Assert.Equal("A point should be on a stream... " & vbCrLf & "the point will be removed..", m_User.Messages.Last())
        Assert.Equal(3, Outlets(sWork).Count)
    End Sub

    <Fact>
    Public Sub ASecondAddSessionHandlesEachClickOnce()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        Press(frm, "cmdAdd")
        m_App.Editor.StopEditing(True)
        Press(frm, "cmdAdd")
        ClickMap(505000, 4000300)
        m_App.Editor.StopEditing(True)
        Assert.Equal(1, m_User.Messages.Where(Function(s) s.StartsWith("A point should be on a stream")).Count())
    End Sub

    <Fact>
    Public Sub RemoveByClickingDeletesThePoint()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        Press(frm, "cmdRemove")
        ClickMap(500495, 4000615)
        Assert.Equal("Delete (1) outlet(s)/inlet(s)?", m_User.Messages.Last())
        Assert.Equal({"L 500465 4000015", "L 500465 4000615"}, Outlets(sWork))
        Assert.True(frm.Visible)
        Assert.Equal("Number of Outlets: 2", Ctl(frm, "lblOutlets").Text)
    End Sub

    <Fact>
    Public Sub AddByTableSnapsTheTablePointsOntoTheReachesAndDelineateRunsAfterThem()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        CType(Ctl(frm, "optPntSource"), RadioButton).Checked = True
        Browse(Data("outlets.dbf"))
        Press(frm, "cmdOpenTable")
        Assert.Equal({"Inlets and point sources added to current set.",
                      "Original # of table outlets: 2. Table outlets snapped: 2. Duplicate outlets deleted: 0."},
                     m_User.Messages.Skip(4))
        Assert.Equal({"L 500465 4000015", "O 500465 4000315", "L 500465 4000615", "L 500495 4000615", "P 500615 4000615"}, Outlets(sWork))
        Assert.Equal("Number of Outlets: 5", Ctl(frm, "lblOutlets").Text)
        ' Delineate runs after the table's points were added.
        Press(frm, "cmdSelect")
        ClickMap(500465, 4000015)
        Press(frm, "cmdDelineateWatershed")
        Assert.Equal("Watershed delineation is done.", m_User.Messages.Last())
        ' The table's outlet O splits the main valley: four subbasins.
        Assert.Equal(4L, Scalar(sWork & "\Basin.mdb", "SELECT COUNT(*) FROM WDWATERSHED"))
    End Sub

    <Fact>
    Public Sub AnOutletTableWithAnotherTypeAddsNoPoint()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        ' The Outlet option takes type O only; the table's second row is a point source.
        Browse(Data("outlets.dbf"))
        Press(frm, "cmdOpenTable")
        Assert.Equal("The record number does not contain a valid type." & vbCr & "None of the imported points will be added.", m_User.Messages.Last())
        Assert.Equal(3, Outlets(sWork).Count)
    End Sub

    <Fact>
    Public Sub AnOutletTableWithoutCoordinateFieldsGivesTheMessage()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        ' Its coordinates are named X and Y, neither Xpr/Ypr nor Lat/Long.
        Browse(Data("outletsxy.dbf"))
        Press(frm, "cmdOpenTable")
        Assert.Equal("The import table does not have valid fields.", m_User.Messages.Last())
        Assert.Equal(3, Outlets(sWork).Count)
    End Sub

    <Fact>
    Public Sub AnOutletTableInLatLongIsProjectedIntoTheMap()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        ' Its outlet O has the WGS 84 Lat and Long of 500465 4000315 in the DEM's UTM zone 17N.
        Browse(Data("outletsll.dbf"))
        Press(frm, "cmdOpenTable")
        Dim sOutlet As String() = Outlets(sWork)(1).Split(" "c)
        Assert.Equal("O", sOutlet(0))
        Assert.Equal(500465.0, CDbl(sOutlet(1)), 2)
        Assert.Equal(4000315.0, CDbl(sOutlet(2)), 2)
    End Sub

    <Fact>
    Public Sub RedefineSwitchesTheBoxedOutletsToInlets()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        Press(frm, "cmdRedefine")
        Pick("Redefine location", 1)
        DragMap(500450, 4000630, 500510, 4000600)
        Assert.Equal({"L 500465 4000015", "W 500465 4000615", "W 500495 4000615"}, Outlets(sWork))
        Assert.Equal(FormWindowState.Normal, frm.WindowState)
    End Sub

    ''' <summary>A drag of the current tool on the map from one map point to another.</summary>
    Private Sub DragMap(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Dim t As DisplayTransformation = CType(CType(m_App.Doc.Map.ScreenDisplay(), ScreenDisplay).DisplayTransformation, DisplayTransformation)
        Dim pPoint As New ESRI.ArcGIS.Geometry.Point
        Dim px1, py1, px2, py2 As Integer
        pPoint.PutCoords(x1, y1)
        t.FromMapPoint(pPoint, px1, py1)
        pPoint.PutCoords(x2, y2)
        t.FromMapPoint(pPoint, px2, py2)
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, px1, py1, 0), 0)
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 0, px2, py2, 0), 1)
        m_Form.ToolMouse(New MouseEventArgs(MouseButtons.Left, 1, px2, py2, 0), 2)
    End Sub

    ''' <summary>The project's outlet points (SDOUTLET, the MonitoringPoint layer's data) as
    ''' "Type Xpr Ypr", south to north.</summary>
    Private Function Outlets(ByVal sWork As String) As List(Of String)
        Dim list As New List(Of String)
        Using conn As New SqliteConnection("Data Source=" & Local(sWork & "\Basin.mdb"))
            conn.Open()
            Using cmd As New SqliteCommand("SELECT Type, Xpr, Ypr FROM SDOUTLET ORDER BY Ypr, Xpr", conn)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        list.Add(r.GetString(0) & " " & r.GetDouble(1) & " " & r.GetDouble(2))
                    End While
                End Using
            End Using
        End Using
        Return list
    End Function

End Class
