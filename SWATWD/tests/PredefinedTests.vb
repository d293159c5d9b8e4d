Imports System.Windows.Forms

''' <summary>The pre-defined path on the test DEM: the user's watersheds (two subbasins split at row
''' 15) and streams (one reach in each) in place of DEM-based streams, their stream definition and
''' subbasin parameters.</summary>
Partial Public Class WatershedDelineationTests

    <Fact>
    Public Sub OpenWatershedsFromDiskCopiesThemToTheProject()
        Dim sWork As String = Nothing
        Dim frm As Form = PredefinedChosen(sWork)
        ' Streams cannot be opened before watersheds; the button is enabled only after a watershed
        ' set is accepted.
        Assert.False(Ctl(frm, "cmdOpenSt").Enabled)
        OpenUserData(frm, "cmdOpenWs", "Open User Watersheds", "userws.shp")
        ' This warning is shown on success as well; it is the last message once the watersheds are
        ' copied.
        Assert.Equal("Your pre-defined watersheds must have 'SUBBASIN' IDs that start with '1' and are consecutive. If not, SWAT2012 will not run successfully.", m_User.Messages.Last())
        ' Each row pairs GRIDCODE with Subbasin, and the two are equal here: 1 with 1 and 2 with
        ' 2.
        Assert.Equal("1,1|2,2", Scalar(sWork & "\Basin.mdb", "SELECT GROUP_CONCAT(GRIDCODE || ',' || Subbasin, '|') FROM WDWATERSHED"))
        Assert.Contains("Watershed", LayerNames())
        Assert.Equal(Data("userws"), Ctl(frm, "txtUserWs").Text)
        Assert.True(frm.Visible)
        Assert.True(Ctl(frm, "cmdOpenSt").Enabled)
        Assert.False(Ctl(frm, "cmdStream").Enabled)
        ' Opened again, they replace the first layer.
        OpenUserData(frm, "cmdOpenWs", "Open User Watersheds", "userws.shp")
        ' Single fails if the second open adds a layer beside the first instead of replacing it.
        Assert.Single(LayerNames().Where(Function(s) s = "Watershed"))
    End Sub

    <Fact>
    Public Sub OpenStreamsFromDiskCopiesThemToTheProject()
        Dim sWork As String = Nothing
        Dim frm As Form = PredefinedChosen(sWork)
        OpenUserData(frm, "cmdOpenWs", "Open User Watersheds", "userws.shp")
        OpenUserData(frm, "cmdOpenSt", "Open User Streams", "userst.shp")
        ' Reach 2 runs from node 3 to node 2 and reach 1 from node 2 to node 1, so reach 2 feeds
        ' the head of reach 1.
        Assert.Equal("1,2,1,1,0|2,3,2,2,1", Scalar(sWork & "\Basin.mdb", "SELECT GROUP_CONCAT(GRID_CODE || ',' || FROM_NODE || ',' || TO_NODE || ',' || Subbasin || ',' || SubbasinR, '|') FROM WDREACH"))
        Assert.Contains("Reach", LayerNames())
        Assert.True(frm.Visible)
        ' Stream definition is enabled only once both user datasets are in the project.
        Assert.True(Ctl(frm, "cmdStream").Enabled)
    End Sub

    <Fact>
    Public Sub StreamDefinitionPutsAnOutletNearTheEndOfEachUserReach()
        Dim sWork As String = Nothing
        Dim frm As Form = UserStreamsDefined(sWork)
        Assert.Equal("End of stream preprocessing.", m_User.Messages.Last())
        ' 1.6 cells of 30 m above the south end of each reach, on the valley's column.
        Assert.Equal("1,1,L,500465,4000063|2,2,L,500465,4000483", Scalar(sWork & "\Basin.mdb", "SELECT GROUP_CONCAT(POINTID || ',' || GRID_CODE || ',' || Type || ',' || CAST(Xpr AS INTEGER) || ',' || CAST(Ypr AS INTEGER), '|') FROM (SELECT * FROM WDOUTLET ORDER BY POINTID)"))
        Assert.Contains("MonitoringPoint", LayerNames())
        Assert.Equal("Number of Outlets: 2", Ctl(frm, "lblOutlets").Text)
        Assert.Equal("Number of Subbasins: 2", Ctl(frm, "lblSubs").Text)
        Assert.True(Ctl(frm, "cmdCalSubbainParam").Enabled)
        ' On the pre-defined path the watersheds are already given, so delineation stays disabled
        ' while parameter calculation opens.
        Assert.False(Ctl(frm, "cmdDelineateWatershed").Enabled)
    End Sub

    <Fact>
    Public Sub StreamDefinitionPutsTheOutletOnTheLowerPartOfATwoPartReach()
        Dim sWork As String = Nothing
        Dim frm As Form = PredefinedChosen(sWork)
        OpenUserData(frm, "cmdOpenWs", "Open User Watersheds", "userws.shp")
        OpenUserData(frm, "cmdOpenSt", "Open User Streams", "userst.shp")
        ' The south reach stored as two parts, its upper half first.
        Dim pFWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = CType(New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(sWork & "\Basin.mdb", 0), ESRI.ArcGIS.Geodatabase.IFeatureWorkspace)
        Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
        pQF.WhereClause = "GRID_CODE = 1"
        Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature = pFWS.OpenFeatureClass("WDREACH").Search(pQF, False).NextFeature
        Dim pLine As New ESRI.ArcGIS.Geometry.Polyline
        ' The south reach runs from y 4000435 down to 4000015 on x 500465 and is split at 4000225,
        ' with the upper part added first.
        For Each ys As Double() In {New Double() {4000435, 4000225}, New Double() {4000225, 4000015}}
            Dim pPath As New ESRI.ArcGIS.Geometry.Path
            For Each y As Double In ys
                Dim pPoint As New ESRI.ArcGIS.Geometry.Point
                pPoint.PutCoords(500465, y)
                pPath.AddPoint(pPoint)
            Next
            pLine.AddGeometry(pPath)
        Next
        ' Storing the shape makes the reach a two-part line in the database, which cmdStream then
        ' reads.
        pFeature.Shape = pLine
        pFeature.Store()
        Press(frm, "cmdStream")
        ' The expected outlets match the one-part case, so the outlet is placed from the lower
        ' part whatever the order of the parts.
        Assert.Equal("1,1,L,500465,4000063|2,2,L,500465,4000483", Scalar(sWork & "\Basin.mdb", "SELECT GROUP_CONCAT(POINTID || ',' || GRID_CODE || ',' || Type || ',' || CAST(Xpr AS INTEGER) || ',' || CAST(Ypr AS INTEGER), '|') FROM (SELECT * FROM WDOUTLET ORDER BY POINTID)"))
    End Sub

    <Fact>
    Public Sub SubbasinParametersOnTheUserWatershedsAndStreams()
        Dim sWork As String = Nothing
        Dim frm As Form = UserStreamsDefined(sWork)
        Press(frm, "cmdCalSubbainParam")
        Assert.Equal("Subbasin parameter calculation successfully done.", m_User.Messages.Last())
        Dim sDb As String = sWork & "\Basin.mdb"
        For Each s As String In {"Watershed", "Reach", "Outlet", "MonitoringPoint"}
            ' The join has no ON clause, so the count is catalog rows times feature rows; 2 holds
            ' for one ArcHydro registration of a class with two features.
            Assert.Equal(2L, Scalar(sDb, "SELECT COUNT(*) FROM GDB_FeatureClasses JOIN [" & s & "] WHERE GDB_FeatureClasses.Name = '" & s & "' AND FeatureDataset = 'ArcHydro'"))
        Next
        ' Each subbasin is 15 x 30 cells of 30 m; the south one lies from 100 m to 159 m.
        Assert.Equal("1,40.5,100,159,300001|2,40.5,115,174,300002", Scalar(sDb, "SELECT GROUP_CONCAT(Subbasin || ',' || Area || ',' || CAST(ElevMin AS INTEGER) || ',' || CAST(ElevMax AS INTEGER) || ',' || HydroID, '|') FROM (SELECT * FROM Watershed ORDER BY Subbasin)"))
        ' Both rows must have positive channel geometry and a mean elevation above the minimum.
        Assert.Equal(2L, Scalar(sDb, "SELECT COUNT(*) FROM Watershed WHERE Slo1 > 0 AND Len1 > 0 AND Wid1 > 0 AND Dep1 > 0 AND Elev > ElevMin"))
        ' The lower reach drains both subbasins; the valley falls 1 m a cell.
        Assert.Equal("1,81.0,420.0,100,114|2,40.5,450.0,114,129", Scalar(sDb, "SELECT GROUP_CONCAT(Subbasin || ',' || AreaC || ',' || Len2 || ',' || CAST(MinEl AS INTEGER) || ',' || CAST(MaxEl AS INTEGER), '|') FROM (SELECT * FROM Reach ORDER BY Subbasin)"))
        Assert.Equal(2L, Scalar(sDb, "SELECT COUNT(*) FROM Reach WHERE Slo2 > 0 AND Wid2 > 0 AND Dep2 > 0 AND HydroID > 200000"))
        Assert.Equal("1,100001|2,100002", Scalar(sDb, "SELECT GROUP_CONCAT(GRID_CODE || ',' || HydroID, '|') FROM (SELECT * FROM Outlet ORDER BY GRID_CODE)"))
        ' Each monitoring point's OutletID matches the HydroID of its subbasin's outlet in the
        ' Outlet table.
        Assert.Equal("1,100001|2,100002", Scalar(sDb, "SELECT GROUP_CONCAT(Subbasin || ',' || OutletID, '|') FROM (SELECT * FROM MonitoringPoint ORDER BY Subbasin)"))
        Assert.Equal(1L, Scalar(sDb, "SELECT DoneWSDDel FROM MasterProgress"))
        ' After parameter calculation the WD working tables are gone from the database; the
        ' catalog query shows the .mdb is SQLite-backed.
        Assert.Equal(0L, Scalar(sDb, "SELECT COUNT(*) FROM sqlite_master WHERE name IN ('WDREACH', 'WDWATERSHED', 'WDOUTLET')"))
        Assert.False(Ctl(frm, "cmdStream").Enabled)
        ' Once delineation is done, stream definition locks and reservoir editing opens.
        Assert.True(Ctl(frm, "cmdResvAdd").Enabled)
    End Sub

    <Fact>
    Public Sub WatershedsWithSubbasinBeforeGridcodeAreRefused()
        Dim sWork As String = Nothing
        Dim frm As Form = PredefinedChosen(sWork)
        OpenUserData(frm, "cmdOpenWs", "Open User Watersheds", "userwsbad.shp")
        ' The fields of userwsbad.shp put Subbasin before GRIDCODE, and the field check is by
        ' position, so the file is refused.
        Assert.Equal("Invalid dataset. User watershed dataset must have a field 'GRIDCODE' in field position 2. See ArcSWAT Example Inputs for proper format.", m_User.Messages.Last())
        ' On a refusal nothing is copied: WDWATERSHED is never created, and the form stays open
        ' with streams still locked.
        Assert.Equal(0L, Scalar(sWork & "\Basin.mdb", "SELECT COUNT(*) FROM sqlite_master WHERE name = 'WDWATERSHED'"))
        Assert.True(frm.Visible)
        Assert.False(Ctl(frm, "cmdOpenSt").Enabled)
    End Sub

    <Fact>
    Public Sub StreamsWithADecimalSubbasinRAreRefused()
        Dim sWork As String = Nothing
        Dim frm As Form = PredefinedChosen(sWork)
        OpenUserData(frm, "cmdOpenWs", "Open User Watersheds", "userws.shp")
        OpenUserData(frm, "cmdOpenSt", "Open User Streams", "userstbad.shp")
        ' The type check refuses a SubbasinR field that is not an integer before WDREACH is
        ' written.
        Assert.Equal("Invalid dataset. User watershed dataset field 'SubbasinR' must be of type 'integer'.", m_User.Messages.Last())
        Assert.Equal(0L, Scalar(sWork & "\Basin.mdb", "SELECT COUNT(*) FROM sqlite_master WHERE name = 'WDREACH'"))
        Assert.True(frm.Visible)
        Assert.False(Ctl(frm, "cmdStream").Enabled)
    End Sub

    ''' <summary>DEM set-up on the test DEM, then "Pre-defined streams and watersheds".</summary>
    Private Function PredefinedChosen(ByRef sWork As String) As Form
        Dim frm As Form = OpenForm(sWork)
        OpenDem(frm)
        ' Checking the second option of the stream-definition group switches the form to the
        ' pre-defined path.
        CType(Ctl(frm, "_optStreamDef_1"), RadioButton).Checked = True
        Return frm
    End Function

    ''' <summary>Opens the shapefile of the test data from disk with the form's button.</summary>
    Private Sub OpenUserData(ByVal frm As Form, ByVal button As String, ByVal title As String, ByVal file As String)
        ' Both dialog answers are queued before the click, because the click opens the dialogs
        ' modally and blocks until they close.
        Pick(title, 0)
        Browse(Data(file))
        Press(frm, button)
    End Sub

    ''' <summary>The user's watersheds and streams opened and the stream definition run on them.</summary>
    Private Function UserStreamsDefined(ByRef sWork As String) As Form
        Dim frm As Form = PredefinedChosen(sWork)
        OpenUserData(frm, "cmdOpenWs", "Open User Watersheds", "userws.shp")
        OpenUserData(frm, "cmdOpenSt", "Open User Streams", "userst.shp")
        ' Stream definition runs on the copied user data, not on a DEM-based stream network.
        Press(frm, "cmdStream")
        Return frm
    End Function

End Class
