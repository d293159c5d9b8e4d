Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.SystemUI
Imports Mono.Data.Sqlite

''' <summary>
''' The "Edit SWAT Input" menu as the start joins it, on a project made with New SWAT Project whose
''' input tables (as Write All leaves them) the test writes itself, but for the reservoir, point
''' source and inlet tables, which HRU Definition makes from the delineation's points.
''' </summary>
Partial Public Class EditInputTests
    Implements IDisposable

    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "edittest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_App As New ArcMapApplication
    Private ReadOnly m_Form As New MainForm(m_App)
    Private ReadOnly m_User As New User
    ''' <summary>
    ''' Both paths are set by SetUpProject. m_Db is the project database, and m_ParamDb is the
    ''' parameter database path read back from MasterProgress, where the crop and lid edits land.
    ''' </summary>
    Private m_Db As String
    Private m_ParamDb As String

    Public Sub New()
        ' Parts must be loaded before any Command call, since Command resolves every ProgId
        ' through Parts.Resolve.
        Parts.LoadAll()
        m_App.StartExtensions()
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToArray takes a snapshot first, because closing a form takes it out of
        ' Application.OpenForms, and enumerating that collection while it changes would throw. The
        ' main form is left out here and disposed later, after the extensions shut down.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot m_Form).ToArray()
            f.Close()
            f.Dispose()
        Next
        ' The order is: the scripted user first, then the extensions, then the main form. Each is
        ' torn down only after the dialogs it could have driven are closed.
        m_User.Dispose()
        m_App.ShutdownExtensions()
        m_Form.Dispose()
        ' The Land Use Update editor stays in Module1 after it closes; disposed now, while the drawing
        ' library is up, it lets go of the message boxes it owned (finalized at unload, their owner
        ' would fail to lay out its date picker).
        If SWAT_InputFileEdit.Module1.frmLupEditForm IsNot Nothing Then SWAT_InputFileEdit.Module1.frmLupEditForm.Dispose()
        ' Sql opens a new pooled SQLite connection per call. Clearing the pools releases the file
        ' handles on Basin.mdb and the parameter database, so the recursive delete below can
        ' remove the folder.
        SqliteConnection.ClearAllPools()
        Directory.Delete(m_Dir, True)
    End Sub

    ''' <summary>
    ''' Creates the command from its ProgId and hands it the application through OnCreate before the
    ''' test reads Enabled or calls OnClick.
    ''' </summary>
    Private Function Command(ByVal progId As String) As ICommand
        Dim cmd As ICommand = CType(Activator.CreateInstance(Parts.Resolve(progId)), ICommand)
        cmd.OnCreate(m_App)
        Return cmd
    End Function

    ''' <summary>
    ''' searchAllChildren is True, so controls nested in panels and group boxes are found too. First
    ''' throws if nothing has that name, so a renamed control fails the test right here.
    ''' </summary>
    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True).First()
    End Function

    ''' <summary>
    ''' The cast throws if the named control is not a Button. PerformClick raises Click as a user's
    ''' click would.
    ''' </summary>
    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        CType(Ctl(f, name), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Each call opens and closes its own connection, with backslashes turned to forward slashes in
    ''' the data source. Callers pass several semicolon-separated statements in one string and read
    ''' the scalar only when they select a single value.
    ''' </summary>
    Private Shared Function Sql(ByVal sDb As String, ByVal strSQL As String) As Object
        Using cn As New SqliteConnection("Data Source=" & sDb.Replace("\"c, "/"c))
            cn.Open()
            Using cmd As New SqliteCommand(strSQL, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>New SWAT Project, then the tables the editors read, and model setup marked done.</summary>
    Private Sub SetUpProject()
        ' Forward slashes become backslashes so the whole path matches the "\SWAT2012.mdb" and
        ' "\Basin.mdb" suffixes joined onto it.
        Dim sWork As String = Path.Combine(m_Dir, "Basin").Replace("/"c, "\"c)
        m_User.Answers("No")
        m_User.On("Project Setup", Sub(f)
                                       Ctl(f, "txtOpenPath").Text = sWork
                                       Ctl(f, "txtSWATGDB").Text = sWork & "\SWAT2012.mdb"
                                       Click(f, "cmdOk")
                                   End Sub)
        ' The Project Setup handler is registered before OnClick, because the form appears during
        ' this call.
        Command("SWAT_PM2.comProjectNew").OnClick()
        ' With the work folder named Basin, the project database is Basin\Basin.mdb inside it.
        m_Db = sWork & "\Basin.mdb"
        m_ParamDb = CStr(Sql(m_Db, "SELECT SwatGDB FROM MasterProgress"))
        ' In the hru rows, subbasin 1 splits 0.6 AGRL and 0.4 PAST, and subbasin 2 is all AGRL
        ' (1). The Land Use Update test depends on these fractions.
        Sql(m_Db, "UPDATE MasterProgress SET DoneModelSetup = 1;" &
            "CREATE TABLE hru (SUBBASIN INTEGER, HRU INTEGER, LANDUSE TEXT, SOIL TEXT, SLOPE_CD TEXT, HRU_FR DOUBLE);" &
            "INSERT INTO hru VALUES (1, 1, 'AGRL', 'LOAMA', '0-9999', 0.6), (1, 2, 'PAST', 'LOAMA', '0-9999', 0.4), (2, 1, 'AGRL', 'SILTB', '0-9999', 1);" &
            "CREATE TABLE bsn (SFTMP DOUBLE, SURLAG DOUBLE, IEVENT INTEGER);" &
            "INSERT INTO bsn VALUES (1, 4, 0);" &
            "CREATE TABLE wwq (LAO INTEGER, AI0 DOUBLE);" &
            "INSERT INTO wwq VALUES (2, 50);")
        ' A point source in subbasin 1, a reservoir and an inlet in 2: HRU Definition makes pp, res, ppi.
        AddPoints(m_Db, "(1, 1, 'L'), (2, 2, 'L'), (3, 1, 'P'), (4, 2, 'R'), (5, 2, 'I')")
        ' The points must already be in the database when HRU Definition runs.
        DefineHrus(m_App, m_User, m_Db)
        ' Fails here, before any editor dialog, if the project did not reach the state in which
        ' the Point Source command enables.
        Assert.True(Command("SWAT_InputFileEdit.cmdPointSource").Enabled)
    End Sub

    ''' <summary>In a record editor: Edit, set a field, Save.</summary>
    Private Shared Sub EditAndSave(ByVal f As Form, ByVal field As String, ByVal value As String)
        ' The text box is found as "txt" plus the field name, so field must be spelled as the
        ' editor names its boxes. Edit comes first, so the box is editable when it is set.
        Click(f, "cmdEdit")
        Ctl(f, "txt" & field).Text = value
        Click(f, "cmdSave")
    End Sub

    <Fact>
    Public Sub TheMenuShowsItsCommandsAndTheWatershedDataSubmenu()
        ' The toolbars must be shown before the menu can be found. Single fails if the "Edit SWAT
        ' Input" item is absent or appears twice.
        m_Form.ShowToolBars()
        Dim menu As ToolStripDropDownItem = m_Form.Controls.OfType(Of ToolStrip)() _
            .SelectMany(Function(s) s.Items.OfType(Of ToolStripDropDownItem)()) _
            .Single(Function(i) i.Text = "Edit SWAT Input")
        ' cmdEditStatsgo has no class: the start leaves it out, as ArcMap does.
        Assert.Equal({"Databases", "Point Source Discharges", "Inlet Discharges", "Reservoirs", "Subbasins Data", "Watershed Data", "Rewrite SWAT Input Files", "Integrate APEX Model"},
                     menu.DropDownItems.OfType(Of ToolStripMenuItem)().Select(Function(i) i.Text).ToArray())
        ' The expected order of the three items follows positions 0, 1 and 2 of
        ' mnuEditWsData.GetItemInfo: cmdBsnData, cmdWwqData, cmdLupData.
        Dim ws As ToolStripDropDownItem = menu.DropDownItems.OfType(Of ToolStripDropDownItem)().Single(Function(i) i.Text = "Watershed Data")
        Assert.Equal({"General Data (.BSN)", "Water Quality Data (.WWQ)", "Land Use Update (.LUP)"},
                     ws.DropDownItems.OfType(Of ToolStripMenuItem)().Select(Function(i) i.Text).ToArray())
    End Sub

    <Fact>
    Public Sub DatabasesEditsACropValueAndRefusesOneOutOfRange()
        SetUpProject()
        m_User.On("Edit SWAT Databases", Sub(f)
                                             CType(Ctl(f, "lstTables"), ListBox).SelectedItem = "Land Cover/Plant Growth"
                                             Click(f, "cmdOk")
                                             f.Close()
                                         End Sub)
        m_User.On("Edit Land Cover/Plant Growth Database", Sub(f)
                                                               CType(Ctl(f, "cboRecord"), ComboBox).SelectedItem = "PAST"
                                                               ' 9 lies outside 1 to 7, so this save is refused
                                                               ' with a message. The box is then set to 5 and saved
                                                               ' again, and only that value reaches the crop table.
                                                               EditAndSave(f, "IDC", "9")
                                                               Ctl(f, "txtIDC").Text = "5"
                                                               Click(f, "cmdSave")
                                                               f.Close()
                                                           End Sub)
        Command("SWAT_InputFileEdit.cmdDatabases").OnClick()
        Assert.Contains("IDC must be between 1 and 7.", m_User.Messages)
        Assert.Equal(5L, CLng(Sql(m_ParamDb, "SELECT IDC FROM crop WHERE CPNM = 'PAST'")))
    End Sub

    <Fact>
    Public Sub DatabasesOpensTheUserWeatherStationsEditorOnADoubleClick()
        SetUpProject()
        Dim bOpened As Boolean = False
        m_User.On("Edit SWAT Databases", Sub(f)
                                             Dim lst As ListBox = CType(Ctl(f, "lstTables"), ListBox)
                                             lst.SelectedItem = "User Weather Stations"
                                             ' OnDoubleClick is protected on Control, so it is
                                             ' called through reflection with NonPublic and
                                             ' Instance. This raises the list's DoubleClick
                                             ' handlers without any mouse input.
                                             GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lst, {EventArgs.Empty})
                                             f.Close()
                                         End Sub)
        m_User.On("Edit User Weather Stations Database", Sub(f)
                                                             bOpened = True
                                                             f.Close()
                                                         End Sub)
        Command("SWAT_InputFileEdit.cmdDatabases").OnClick()
        ' bOpened becomes True only if a form with the User Weather Stations editor's title
        ' appeared.
        Assert.True(bOpened)
    End Sub

    <Fact>
    Public Sub PointSourceEditsTheDataTypeAndConstantFlowOfItsSubbasin()
        SetUpProject()
        Dim sTxt As String = TxtInOut()
        m_User.On("Select Point Source", Sub(f)
                                             ' Subbasin 1 holds the only point source ('P'), so it
                                             ' is the single entry at index 0.
                                             CType(Ctl(f, "cboSubbasin"), ComboBox).SelectedIndex = 0
                                             Click(f, "cmdOK")
                                             f.Close()
                                         End Sub)
        m_User.On("Edit Point Source Inputs", Sub(f)
                                                  Click(f, "cmdEdit")
                                                  ' Index 2 of cboType is stored as TYPE 7, as the
                                                  ' asserts below check.
                                                  CType(Ctl(f, "cboType"), ComboBox).SelectedIndex = 2
                                                  Ctl(f, "txtFLOCNST").Text = "12.5"
                                                  Click(f, "cmdSave")
                                                  f.Close()
                                              End Sub)
        Command("SWAT_InputFileEdit.cmdPointSource").OnClick()
        Assert.Equal(7L, CLng(Sql(m_Db, "SELECT TYPE FROM pp WHERE SUBBASIN = 1")))
        Assert.Equal(12.5, CDbl(Sql(m_Db, "SELECT FLOCNST FROM pp WHERE SUBBASIN = 1")))
        ' Rewritten as WritePP reads it: 7 is a monthly record.
        Assert.Contains("7    | TYPE", File.ReadAllText(Path.Combine(sTxt, "1p.dat")))
    End Sub

    <Fact>
    Public Sub ReservoirsEditsTheReservoirOfTheChosenSubbasin()
        SetUpProject()
        m_User.On("Select Reservoir", Sub(f)
                                          ' The only reservoir ('R') is in subbasin 2, which is
                                          ' why the query below filters on SUBBASIN = 2.
                                          CType(Ctl(f, "cboSubbasin"), ComboBox).SelectedIndex = 0
                                          Click(f, "cmdOK")
                                          f.Close()
                                      End Sub)
        m_User.On("Edit Reservoir Parameters", Sub(f)
                                                   EditAndSave(f, "RES_ESA", "25")
                                                   f.Close()
                                               End Sub)
        Command("SWAT_InputFileEdit.cmdReservoirs").OnClick()
        Assert.Equal(25.0, CDbl(Sql(m_Db, "SELECT RES_ESA FROM res WHERE SUBBASIN = 2")))
    End Sub

    <Fact>
    Public Sub GeneralDataSavesTheBasinRecordAsItsColumnsType()
        SetUpProject()
        m_User.On("Edit General Watershed Parameters (.bsn)", Sub(f)
                                                                  Click(f, "cmdEdit")
                                                                  Ctl(f, "txtSURLAG").Text = "2.5"
                                                                  Ctl(f, "txtIEVENT").Text = "1"
                                                                  Click(f, "cmdSave")
                                                                  f.Close()
                                                              End Sub)
        Command("SWAT_InputFileEdit.cmdBsnData").OnClick()
        ' typeof reports SQLite's storage class. The text typed into the boxes must be stored as
        ' real for SURLAG and integer for IEVENT, not as text.
        Assert.Equal("real", CStr(Sql(m_Db, "SELECT typeof(SURLAG) FROM bsn")))
        Assert.Equal(2.5, CDbl(Sql(m_Db, "SELECT SURLAG FROM bsn")))
        Assert.Equal("integer", CStr(Sql(m_Db, "SELECT typeof(IEVENT) FROM bsn")))
    End Sub

    <Fact>
    Public Sub LandUseUpdateMovesAShareOfOneLandUseToAnotherInTheLupTable()
        SetUpProject()
        ' TxtInOut must exist before the save, because lup.dat and lup1.dat are written there.
        Dim sTxt As String = TxtInOut()
        Dim oShown As Object = Nothing, bCovered As Boolean
        m_User.On("Land Use Update (.lup)", Sub(f)
                                                CType(Ctl(f, "lstLandUse"), ListBox).SelectedItem = "AGRL"
                                                CType(Ctl(f, "dtpDate"), DateTimePicker).Value = New Date(2005, 6, 1)
                                                Click(f, "cmdAddLu")
                                                ' The grid cell is read before cmdSave, so the check
                                                ' covers the row shown right after Add Update.
                                                oShown = CType(Ctl(f, "dgLuUp"), DataGridView).Rows(0).Cells("NEWLANDUSE").Value
                                                bCovered = Ctl(f, "dtpDate").Bounds.IntersectsWith(Ctl(f, "cmdAddLu").Bounds)
                                                Click(f, "cmdSave")
                                                f.Close()
                                            End Sub)
        m_User.On("Sub-Landuse", Sub(f)
                                         CType(Ctl(f, "lstCrops"), ListBox).SelectedItem = "PAST"
                                         Click(f, "cmdOkOp")
                                     End Sub)
        Command("SWAT_InputFileEdit.cmdLupData").OnClick()
        ' The added row shows before Save, and the date picker leaves Add Update whole.
        Assert.Equal("PAST", oShown)
        Assert.False(bCovered)
        ' Subbasin 1: all of AGRL (0.6) goes to PAST; subbasin 2 has no PAST HRU and stays out.
        Assert.Equal(0.0, CDbl(Sql(m_Db, "SELECT HRU_FR FROM lup WHERE SUBBASIN = 1 AND HRU = 1")), 6)
        Assert.Equal(1.0, CDbl(Sql(m_Db, "SELECT HRU_FR FROM lup WHERE SUBBASIN = 1 AND HRU = 2")), 6)
        Assert.Equal(0L, CLng(Sql(m_Db, "SELECT COUNT(*) FROM lup WHERE SUBBASIN = 2")))
        ' IYEAR 2005 comes from the date set in the picker, 1 June 2005.
        Assert.Equal(2005L, CLng(Sql(m_Db, "SELECT IYEAR FROM lup WHERE HRU = 2")))
        ' lup.dat names the update's file of HRU fractions (HRU 1 of the watershed, then HRU 2).
        Assert.Equal({"    1    6    1 2005      lup1.dat"}, File.ReadAllLines(Path.Combine(sTxt, "lup.dat")))
        ' Skip(1) drops the file's first line and compares only the per-HRU rows. HRU 1 of
        ' subbasin 1 went to 0 and HRU 2 to 1.
        Assert.Equal({"     1 0.000000", "     2 1.000000"}, File.ReadAllLines(Path.Combine(sTxt, "lup1.dat")).Skip(1).ToArray())
    End Sub

End Class
