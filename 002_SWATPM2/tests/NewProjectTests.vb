Imports ArcMap
Imports Mono.Data.Sqlite

''' <summary>New SWAT Project, through the project manager's classes as the start joins them.</summary>
Public Class NewProjectTests
    Implements IDisposable

    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "pm2test_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_App As ArcMapApplication

    Public Sub New()
        Parts.LoadAll()
        m_App = New ArcMapApplication
        Dim frm As New MainForm(m_App)
        m_App.StartExtensions()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_App.ShutdownExtensions()
        If Directory.Exists(m_Dir) Then Directory.Delete(m_Dir, True)
    End Sub

    ''' <summary>The Windows form of a path, as the catalog dialog gives it.</summary>
    Private Shared Function Win(ByVal sPath As String) As String
        Return sPath.Replace("/"c, "\"c)
    End Function

    Private Function Query(ByVal sDb As String, ByVal sql As String) As List(Of Object())
        Dim rows As New List(Of Object())
        Using cn As New SqliteConnection("Data Source=" & sDb)
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn), rd As SqliteDataReader = cmd.ExecuteReader()
                While rd.Read()
                    Dim v(rd.FieldCount - 1) As Object
                    rd.GetValues(v)
                    rows.Add(v)
                End While
            End Using
        End Using
        Return rows
    End Function

    <Fact>
    Public Sub NewProjectBuildsTheFoldersAndDatabases()
        Dim sWork As String = Win(m_Dir)
        Assert.True(SWAT_PM2.mSetupCode.SetupDirStruct(m_App, sWork, "Basin.mdb", "RasterStore.mdb", sWork & "\SWAT2012.mdb"))

        For Each s As String In {"Watershed/Grid", "Watershed/Temp", "Watershed/Shapes", "Watershed/Tables", "Watershed/text",
                                 "Scenarios/Default/Scen", "Scenarios/Default/TablesIn", "Scenarios/Default/TablesOut", "Scenarios/Default/TxtInOut"}
            Assert.True(Directory.Exists(Path.Combine(m_Dir, s)), s)
        Next
        Assert.True(File.Exists(Path.Combine(m_Dir, "Watershed/text/CropLu.txt")))
        Assert.True(File.Exists(Path.Combine(m_Dir, "Watershed/text/UrbanLu.txt")))
        Assert.True(File.Exists(Path.Combine(m_Dir, "RasterStore.mdb")))
        Assert.Equal(sWork & "\Basin.mdb", m_App.Caption)

        Dim sDb As String = Path.Combine(m_Dir, "Basin.mdb")
        Dim mp As List(Of Object()) = Query(sDb, "SELECT WorkDir, OutputGDB, RasterGDB, SwatGDB, DoneWSDDel, ArcSWAT_V_Curr FROM MasterProgress")
        Assert.Single(mp)
        Assert.Equal({CObj(sWork), "Basin", "RasterStore", sWork & "\SWAT2012.mdb", 0S, "2012.10_7.26"}, mp(0))
        Assert.Equal(Query(Path.Combine(m_Dir, "SWAT2012.mdb"), "SELECT COUNT(*) FROM TSType")(0)(0),
                     Query(sDb, "SELECT COUNT(*) FROM TSType")(0)(0))
        Assert.Empty(Query(sDb, "SELECT * FROM TimeSeries"))
    End Sub

End Class
