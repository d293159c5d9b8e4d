Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.SystemUI
Imports Mono.Data.Sqlite

''' <summary>
''' For the tests of the steps after the delineation: the delineation's points as 008 leaves them in
''' the feature class MonitoringPoint, and HRU Definition from its command, which makes hrus and, from
''' the points, the reservoir, point source and inlet tables res, pp and ppi with their files.
''' </summary>
Friend Module DelineationPoints

    ''' <summary>Runs sql on the database file sDb.</summary>
    Public Sub Execute(ByVal sDb As String, ByVal sql As String)
        Using cn As New SqliteConnection("Data Source=" & sDb.Replace("\"c, "/"c))
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Adds the points (HydroID, SUBBASIN, TYPE), e.g. "(1, 2, 'R')", to MonitoringPoint,
    ''' which is made where the project has none.</summary>
    Public Sub AddPoints(ByVal sDb As String, ByVal sPoints As String)
        Execute(sDb, "CREATE TABLE IF NOT EXISTS GDB_FeatureClasses (Name TEXT COLLATE NOCASE, FeatureDataset TEXT COLLATE NOCASE, ShapeField TEXT, ShapeType INTEGER, Prj TEXT);" &
                "CREATE TABLE IF NOT EXISTS MonitoringPoint (OBJECTID INTEGER PRIMARY KEY, Shape BLOB, HydroID INTEGER, SUBBASIN INTEGER, TYPE TEXT);" &
                "INSERT INTO GDB_FeatureClasses SELECT 'MonitoringPoint', '', 'Shape', 1, '' WHERE NOT EXISTS (SELECT 1 FROM GDB_FeatureClasses WHERE Name = 'MonitoringPoint');" &
                "INSERT INTO MonitoringPoint (HydroID, SUBBASIN, TYPE) VALUES " & sPoints & ";")
    End Sub

    ''' <summary>The overlay (uncomb: AGRL on LOAMA in each subbasin of MonitoringPoint), then HRU
    ''' Definition's Create HRUs.</summary>
    Public Sub DefineHrus(ByVal app As ArcMapApplication, ByVal user As User, ByVal sDb As String)
        Execute(sDb, "CREATE TABLE uncomb (OBJECTID INTEGER PRIMARY KEY, SUBBASIN INTEGER, LU_NUM INTEGER, LU_CODE TEXT, SOIL_NUM INTEGER, SOIL_CODE TEXT, SLOPE_NUM INTEGER, SLOPE_CD TEXT, MEAN_SLOPE REAL, AREA REAL, UNCOMB TEXT);" &
                "INSERT INTO uncomb (SUBBASIN, LU_NUM, LU_CODE, SOIL_NUM, SOIL_CODE, SLOPE_NUM, SLOPE_CD, MEAN_SLOPE, AREA, UNCOMB) SELECT DISTINCT SUBBASIN, 1, 'AGRL', 1, 'LOAMA', 1, '0-9999', 5, 10, 'AGRL_LOAMA_0-9999' FROM MonitoringPoint WHERE SUBBASIN > 0;" &
                "UPDATE MasterProgress SET NumLuClasses = 1;")
        Dim cmd As ICommand = Nothing
        For Each sProgId As String In {"SWAT_HRUs.LUSoils", "SWAT_HRUs.HRUsCom"}
            cmd = CType(Activator.CreateInstance(Parts.Resolve(sProgId)), ICommand)
            cmd.OnCreate(app)
            ' The start polls the menu's commands: Land Use/Soils/Slope sets the parameter database.
            cmd.Enabled.ToString()
        Next
        user.On("HRU Definition", Sub(f) CType(f.Controls.Find("cmdOK", True).Single(), Button).PerformClick())
        cmd.OnClick()
    End Sub

End Module
