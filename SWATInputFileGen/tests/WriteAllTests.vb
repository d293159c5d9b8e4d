Imports System.Windows.Forms
Imports ESRI.ArcGIS.SystemUI

''' <summary>Write All and the single table writers on a project taken through 008's delineation,
''' Weather Stations (two rain and two temperature gages) and the HRU definition's table hrus.</summary>
Partial Public Class WriteInputTablesMenuTests

    Private Shared ReadOnly sWriters As String() = {"Fig", "Sol", "Wgn", "Sub", "Hru", "Rte", "Gw", "Wus", "Mgt", "Chm", "Pnd", "Swq", "Sep", "Ops", "Bsn", "Wwq", "Cio"}

    ''' <summary>The project with its weather stations and four HRUs: AGRL, PAST, FRST and sLanduse
    ''' (subbasin 3, HRU 2) on the parameter database's user soils.</summary>
    Private Function WeatherAndHrus(ByVal sLanduse As String) As String
        Dim sWork As String = Delineated()
        m_User.On("Weather Data Definition", Sub(f)
                                                 PickLocationTable(f, "cmdPcp", "pcp.txt", "Precipitation Data", "1 Day")
                                                 PickLocationTable(f, "cmdTmp", "tmp.txt", "Temperature Data", "1 Day")
                                                 CType(Ctl(f, "cmdOK"), Button).PerformClick()
                                                 If f.Visible Then f.Close()
                                             End Sub)
        Dim cmd As ICommand = Command("SWAT_InputFileGen.cmdWeather")
        Assert.True(cmd.Enabled)
        cmd.OnClick()
        Execute(sWork & "\Basin.mdb", "CREATE TABLE hrus (OID INTEGER PRIMARY KEY, SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLP TEXT, SLOPE DOUBLE, AREA DOUBLE, ARSUB DOUBLE, HRU_FR DOUBLE, HRU_GIS TEXT)")
        Execute(sWork & "\Basin.mdb", "INSERT INTO hrus (SUBBASIN, HRU, LANDUSE, SOIL, SLP, SLOPE, AREA, ARSUB, HRU_FR, HRU_GIS) VALUES " &
                "(1, 1, 'AGRL', 'LOAMA', '0-9999', 9.5, 14.67, 14.67, 1, '000010001'), (2, 1, 'PAST', 'SILTB', '0-9999', 9, 11.25, 11.25, 1, '000020001'), " &
                "(3, 1, 'FRST', 'LOAMA', '0-9999', 10, 30, 44.73, 0.67, '000030001'), (3, 2, '" & sLanduse & "', 'CLAYC', '0-9999', 9.6, 14.73, 44.73, 0.33, '000030002')")
        Return sWork
    End Function

    Private Shared Function TxtInOut(ByVal sWork As String, ByVal sFile As String) As String
        Return Path.Combine(sWork.Replace("\"c, "/"c), "Scenarios/Default/TxtInOut", sFile)
    End Function

    <Fact>
    Public Sub WriteAllWritesEveryTableAndTheTxtInOutFiles()
        Dim sWork As String = WeatherAndHrus("URBN")
        Dim sDb As String = sWork & "\Basin.mdb"
        Dim cmd As ICommand = Command("SWAT_InputFileGen.cmdWriteAll")
        Assert.True(cmd.Enabled)
        m_User.Messages.Clear()
        m_User.Answers("Yes")
        cmd.OnClick()
        Assert.Equal({"Will you be using default Manning's N and heat unit inputs (U.S. only)?", "Finished writing required tables."}, m_User.Messages.ToArray())
        Assert.Equal(1L, CLng(Scalar(sDb, "SELECT DoneModelSetup FROM MasterProgress")))
        Assert.Equal(17L, CLng(Scalar(sDb, "SELECT COUNT(*) FROM sqlite_master WHERE name IN ('sol', 'wgn', 'sub', 'hru', 'rte', 'gw', 'wus', 'mgt1', 'mgt2', 'chm', 'pnd', 'swq', 'sep', 'ops', 'bsn', 'wwq', 'cio')")))
        ' From the project: 008's subbasins and reaches, the stations, the soils, crop and urban.
        Assert.Equal("0.1467,WGN_NORTH,2,1", Scalar(sDb, "SELECT SUB_KM || ',' || STATION || ',' || (SELECT HRUTOT FROM sub WHERE SUBBASIN = 3) || ',' || IRGAGE FROM sub JOIN wgn USING (SUBBASIN) WHERE SUBBASIN = 1"))
        Assert.Equal(0.57, CDbl(Scalar(sDb, "SELECT CH_L2 FROM rte WHERE SUBBASIN = 3")), 6)
        Assert.Equal("300.0,0.0,B", Scalar(sDb, "SELECT SOL_Z1 || ',' || SOL_Z3 || ',' || HYDGRP FROM sol WHERE SUBBASIN = 1 AND HRU = 1"))
        Assert.Equal("0.15,0.1", Scalar(sDb, "SELECT group_concat(OV_N) FROM (SELECT OV_N FROM hru WHERE LANDUSE IN ('PAST', 'URBN') ORDER BY SUBBASIN)"))
        Assert.Equal("2,79.0,0|3,70.0,1", Scalar(sDb, "SELECT group_concat(SUBBASIN || ',' || CN2 || ',' || IURBAN, '|') FROM (SELECT * FROM mgt1 WHERE LANDUSE IN ('PAST', 'URBN') ORDER BY SUBBASIN)"))
        Assert.Equal(6L, CLng(Scalar(sDb, "SELECT COUNT(*) FROM mgt2")))
        ' The range tables' defaults elsewhere.
        Assert.Equal(31.0, CDbl(Scalar(sDb, "SELECT DISTINCT GW_DELAY FROM gw")))
        ' Each .wgn holds its station's latitude in degrees and monthly statistics (subbasin 1: WGN_NORTH).
        Dim wgn As String = File.ReadAllText(TxtInOut(sWork, "000010000.wgn"))
        Assert.Matches("36\.151931 +\| WLATITUDE", wgn)
        Assert.Matches(" TMPMX +: +9\.5 +11\.6 ", wgn)
        Assert.Equal("1,1,2,2", Scalar(sDb, "SELECT PCPSIM || ',' || TMPSIM || ',' || SLRSIM || ',' || NRGAGE FROM cio"))
        For Each sFile As String In {"file.cio", "fig.fig", "basins.bsn", "basins.wwq", "000030000.sub", "000030000.wgn", "000030000.rte", "000030000.wus", "000030000.pnd", "000030000.swq",
                                     "000030002.hru", "000030002.sol", "000030002.mgt", "000030002.chm", "000030002.gw", "000030002.sep"}
            Assert.True(File.Exists(TxtInOut(sWork, sFile)), sFile)
        Next
        Dim fig As String() = File.ReadAllLines(TxtInOut(sWork, "fig.fig"))
        Assert.Equal({3, 3, 2}, {"subbasin", "route", "add"}.Select(Function(s) fig.Count(Function(l) l.StartsWith(s & " "))).ToArray())
        Assert.StartsWith("finish", fig.Last())
        ' The rain gages' records (P1, P2 from 2000-01-01) as the model's rain file, and their period in cio.
        Dim pcp As String() = File.ReadAllLines(TxtInOut(sWork, "pcp1.pcp"))
        Assert.Equal({"Station  P1,P2,", "Lati    36.2 36.1", "Long   -81.0-81.0", "2000001  0.0  1.5", "2000002 12.5  8.0"}, {pcp(0), pcp(1), pcp(2), pcp(4), pcp(5)})
        Assert.Equal("2000|1|1", String.Join("|", {"IYR", "NBYR", "IDAF"}.Select(Function(c) CStr(Scalar(sDb, "SELECT " & c & " FROM cio")))))
        ' Weather Stations again, all simulated: Write All leaves no gage file that file.cio names.
        m_User.On("Weather Data Definition", Sub(f)
                                                 CType(Ctl(f, "cmdOK"), Button).PerformClick()
                                                 If f.Visible Then f.Close()
                                             End Sub)
        Command("SWAT_InputFileGen.cmdWeather").OnClick()
        m_User.Answers("Yes")
        cmd.OnClick()
        Assert.Equal("2,0", Scalar(sDb, "SELECT PCPSIM || ',' || NRGAGE FROM cio"))
        Assert.False(File.Exists(TxtInOut(sWork, "pcp1.pcp")) OrElse File.Exists(TxtInOut(sWork, "tmp1.tmp")))
        Assert.DoesNotMatch("\.(pcp|tmp) ", File.ReadAllText(TxtInOut(sWork, "file.cio")))
    End Sub

    ''' <summary>A point source in subbasin 1, a daily inlet in 2 and a reservoir in 3 (res, pp, ppi of
    ''' HRU Definition): fig.fig adds their records to the subbasin's inflow and routes the reservoir's
    ''' subbasin through it; Write All also gives lid.</summary>
    <Fact>
    Public Sub WriteAllPutsTheReservoirPointSourceAndInletIntoFig()
        Dim sWork As String = WeatherAndHrus("URBN")
        Dim sDb As String = sWork & "\Basin.mdb"
        AddPoints(sDb, "(101, 1, 'P'), (102, 2, 'I'), (103, 3, 'R')")
        DefineHrus(m_App, m_User, sDb)
        Execute(sDb, "UPDATE ppi SET TYPE = 10")
        m_User.Answers("Yes")
        Command("SWAT_InputFileGen.cmdWriteAll").OnClick()
        Dim fig As String() = File.ReadAllLines(TxtInOut(sWork, "fig.fig"))
        Assert.Equal({"reccnst       11     4     1", "          1p.dat", "add            5     5     1     4", "route          2     6     1     5"}, fig.Skip(6).Take(4).ToArray())
        Assert.Equal({"recday        10     7     2", "          2i.dat", "add            5     8     2     7"}, fig.Skip(11).Take(3).ToArray())
        Assert.Equal({"route          2    12     3    11", "          000030000.rte000030000.swq", "routres        3    13     3    12", "          000030000.res000030000.lwq"}, fig.Skip(18).Take(4).ToArray())
        For Each sFile As String In {"1p.dat", "2i.dat", "000030000.res", "000030000.lwq", "000030000.lid"}
            Assert.True(File.Exists(TxtInOut(sWork, sFile)), sFile)
        Next
        Assert.Equal(3L, CLng(Scalar(sDb, "SELECT COUNT(*) FROM lid")))
    End Sub

    ''' <summary>After Weather Stations only Write All and the first writer are enabled; each single
    ''' writer, in the menu's order, enables the next.</summary>
    <Fact>
    Public Sub EachWriterEnablesTheNextInTheMenuOrder()
        Dim sWork As String = WeatherAndHrus("URBN")
        For Each s As String In sWriters
            GetType(SWAT_InputFileGen.Module1).GetField("b" & s).SetValue(Nothing, False)
        Next
        Assert.True(Command("SWAT_InputFileGen.cmdWeather").Enabled)
        Assert.True(Command("SWAT_InputFileGen.cmdWriteAll").Enabled)
        For i As Integer = 0 To sWriters.Length - 1
            Dim cmd As ICommand = Command("SWAT_InputFileGen.cmd" & sWriters(i))
            Assert.True(cmd.Enabled, sWriters(i))
            If i < sWriters.Length - 1 Then Assert.False(Command("SWAT_InputFileGen.cmd" & sWriters(i + 1)).Enabled, sWriters(i + 1))
            m_User.Messages.Clear()
            cmd.OnClick()
            Assert.Equal({"Finished writing " & sWriters(i).ToUpper() & " table."}, m_User.Messages.ToArray())
        Next
        Assert.Equal(1L, CLng(Scalar(sWork & "\Basin.mdb", "SELECT DoneModelSetup FROM MasterProgress")))
        Assert.True(File.Exists(TxtInOut(sWork, "file.cio")))
    End Sub

    ''' <summary>A land use in neither the crop nor the urban table: mgt() fails, Write All stops there.</summary>
    <Fact>
    Public Sub WriteAllStopsWhenTheManagementTableFails()
        Dim sWork As String = WeatherAndHrus("XXXX")
        Dim sDb As String = sWork & "\Basin.mdb"
        Dim cmd As ICommand = Command("SWAT_InputFileGen.cmdWriteAll")
        Assert.True(cmd.Enabled)
        m_User.Messages.Clear()
        m_User.Answers("No")
        cmd.OnClick()
        Assert.Equal({"Will you be using default Manning's N and heat unit inputs (U.S. only)?",
                      "The land use XXXX of subbasin 3, HRU 2 is in neither the crop nor the urban table: In writing the MGT table",
                      "Writing MGT table NOT successful."}, m_User.Messages.ToArray())
        Assert.Equal(0L, CLng(Scalar(sDb, "SELECT DoneModelSetup FROM MasterProgress")))
        Assert.Equal("wus", Scalar(sDb, "SELECT group_concat(name) FROM sqlite_master WHERE name IN ('wus', 'mgt1', 'chm', 'cio')"))
    End Sub

    ''' <summary>A range table's row with REPEAT_VAR n gives the columns NAME1 … NAMEn, the others one
    ''' column each, typed by FORMAT.</summary>
    <Fact>
    Public Sub CreateTableStructureRepeatsTheLayeredVariables()
        Dim sWork As String = NewProject("Basin")
        SWAT_InputFileGen.mWriteInputFiles.init(m_App)
        SWAT_InputFileGen.mWriteInputFiles.CreateTableStructure("solrng", "sol")
        Dim sCols As String = CStr(Scalar(sWork & "\Basin.mdb", "SELECT group_concat(name || ' ' || type) FROM pragma_table_info('sol') WHERE name LIKE 'SOL_Z%' OR name IN ('SNAM', 'NLAYERS')"))
        Assert.Equal("SNAM TEXT(30),NLAYERS INTEGER,SOL_ZMX DOUBLE," & String.Join(",", Enumerable.Range(1, 10).Select(Function(i) "SOL_Z" & i & " DOUBLE")), sCols)
    End Sub

End Class
