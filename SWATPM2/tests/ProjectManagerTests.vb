Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.SystemUI
Imports Mono.Data.Sqlite
Imports SWAT_PM2

''' <summary>The project manager's jobs, run through its commands as the start joins them.</summary>
Public Class ProjectManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, with a GUID written without
    ''' hyphens, so no two tests share project files. Dispose deletes the folder and everything in
    ''' it.
    ''' </summary>
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "pm2test_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_App As New ArcMapApplication
    Private ReadOnly m_Form As New MainForm(m_App)
    ''' <summary>
    ''' User's timer runs from the moment it is constructed, every 50 ms. It answers the message
    ''' boxes and titled dialogs that a command shows while its OnClick is still running.
    ''' </summary>
    Private ReadOnly m_User As New User

    Public Sub New()
        Parts.LoadAll()
        m_App.StartExtensions()
        Directory.CreateDirectory(m_Dir)
    End Sub

    ''' <summary>
    ''' User is disposed first, which stops its timer and disposes the forms it saw. ClearAllPools
    ''' closes pooled SQLite connections before the folder holding the project databases is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_User.Dispose()
        m_App.ShutdownExtensions()
        m_Form.Dispose()
        SqliteConnection.ClearAllPools()
        Directory.Delete(m_Dir, True)
    End Sub

    ''' <summary>A folder under the test's folder, in the Windows form the catalog dialog gives.</summary>
    Private Function Folder(ByVal name As String) As String
        ' Path.Combine joins with "/" on this platform, so the result is turned into the backslash
        ' form. For example, /tmp/pm2test_ab/Basin becomes \tmp\pm2test_ab\Basin, which is the
        ' form the project code and its forms are given.
        Return Path.Combine(m_Dir, name).Replace("/"c, "\"c)
    End Function

    ''' <summary>
    ''' The reverse of Folder: backslashes become "/" so System.IO and SQLite can reach the file. A
    ''' Folder result passed through Local gives back the original path when no name contains a
    ''' backslash.
    ''' </summary>
    Private Shared Function Local(ByVal sPath As String) As String
        Return sPath.Replace("\"c, "/"c)
    End Function

    Private Sub Click(ByVal progId As String)
        ' The ProgId is resolved to a type by Parts. OnCreate is given the application as its hook
        ' before OnClick, so the command has the application when it runs.
        Dim cmd As ICommand = CType(Activator.CreateInstance(Parts.Resolve(progId)), ICommand)
        cmd.OnCreate(m_App)
        cmd.OnClick()
    End Sub

    ''' <summary>
    ''' Runs any SQL statement on the database at sDb and returns each row as an Object array in
    ''' column order. Statements such as UPDATE or ALTER return no rows, so their empty list is
    ''' ignored. A connection is opened and closed for each call.
    ''' </summary>
    Private Shared Function Query(ByVal sDb As String, ByVal sql As String) As List(Of Object())
        Dim rows As New List(Of Object())
        Using cn As New SqliteConnection("Data Source=" & Local(sDb))
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn), rd As SqliteDataReader = cmd.ExecuteReader()
                While rd.Read()
                    ' The upper bound FieldCount - 1 gives exactly FieldCount slots for GetValues
                    ' to fill.
                    Dim v(rd.FieldCount - 1) As Object
                    rd.GetValues(v)
                    rows.Add(v)
                End While
            End Using
        End Using
        Return rows
    End Function

    ''' <summary>New SWAT Project: no to saving the current map, then the set-up form filled as the
    ''' folder button fills it (project folder, its default parameter database) and OK.</summary>
    Private Function NewProject(ByVal name As String) As String
        Dim sWork As String = Folder(name)
        Directory.CreateDirectory(Local(sWork))
        ' The queued "No" is pressed on the first message box, the prompt to save the current
        ' document.
        m_User.Answers("No")
        m_User.On("Project Setup", Sub(f)
                                       Dim frm As frmProjectSetUp = CType(f, frmProjectSetUp)
                                       frm.txtOpenPath.Text = sWork
                                       ' The parameter database is placed inside the project
                                       ' folder itself, so deleting or copying that folder also
                                       ' affects it.
                                       frm.txtSWATGDB.Text = sWork & "\SWAT2012.mdb"
                                       frm.cmdOk.PerformClick()
                                   End Sub)
        Click("SWAT_PM2.comProjectNew")
        Return sWork
    End Function

    <Fact>
    Public Sub NewSwatProjectBuildsTheProject()
        Dim sWork As String = NewProject("Basin")

        ' Exactly two message boxes appear: the save prompt (answered No), then the completion
        ' notice.
        Assert.Equal({"Save current document?", "Project setup is done."}, m_User.Messages)
        For Each s As String In {"Watershed\Grid", "Watershed\Temp", "Watershed\Shapes", "Watershed\Tables", "Watershed\text",
                                 "Scenarios\Default\Scen", "Scenarios\Default\TablesIn", "Scenarios\Default\TablesOut", "Scenarios\Default\TxtInOut"}
            Assert.True(Directory.Exists(Local(sWork & "\" & s)), s)
        Next
        For Each s As String In {"Watershed\text\CropLu.txt", "Watershed\text\UrbanLu.txt", "RasterStore.mdb", "Basin.mxd"}
            Assert.True(File.Exists(Local(sWork & "\" & s)), s)
        Next
        Assert.Equal(sWork & "\Basin.mdb", m_App.Caption)
        Dim mp As List(Of Object()) = Query(sWork & "\Basin.mdb", "SELECT WorkDir, OutputGDB, RasterGDB, SwatGDB, DoneWSDDel, ArcSWAT_V_Curr FROM MasterProgress")
        ' CObj makes the expected array an Object array, so its elements compare with the row's
        ' values. DoneWSDDel comes back as a Short (0S).
        Assert.Equal({CObj(sWork), "Basin", "RasterStore", sWork & "\SWAT2012.mdb", 0S, "2012.10_7.26"}, Assert.Single(mp))
        ' The TSType table must hold as many rows as the one in the parameter database, while
        ' TimeSeries starts empty.
        Assert.Equal(Query(sWork & "\SWAT2012.mdb", "SELECT * FROM TSType").Count, Query(sWork & "\Basin.mdb", "SELECT * FROM TSType").Count)
        Assert.Empty(Query(sWork & "\Basin.mdb", "SELECT * FROM TimeSeries"))
    End Sub

    <Fact>
    Public Sub SetupRefusesAnEmptyFolderAndKeepsAnExistingDatabaseOnNo()
        m_User.Answers("No")
        m_User.On("Project Setup", Sub(f)
                                       Dim frm As frmProjectSetUp = CType(f, frmProjectSetUp)
                                       ' With an empty folder, OK raises a message box and leaves
                                       ' the form open, so Cancel is then pressed to end the
                                       ' command.
                                       frm.txtOpenPath.Text = ""
                                       frm.cmdOk.PerformClick()
                                       frm.cmdCancel.PerformClick()
                                   End Sub)
        Click("SWAT_PM2.comProjectNew")
        ' Index 1, because message 0 is the save prompt.
        Assert.StartsWith("Please specify project directory", m_User.Messages(1))
        Assert.Empty(Directory.GetFileSystemEntries(m_Dir))

        Dim sWork As String = Folder("Kept")
        Assert.True(mSetupCode.SetupDirStruct(m_App, sWork, "Kept.mdb", "RasterStore.mdb", ""))
        ' The progress flag is set so the test can tell afterwards whether the database was
        ' replaced.
        Query(sWork & "\Kept.mdb", "UPDATE MasterProgress SET DoneWSDDel = 1")
        ' A file inside Watershed\Grid shows whether the folder structure was rebuilt.
        File.WriteAllText(Local(sWork & "\Watershed\Grid\dem.txt"), "")
        m_User.Answers("No")
        ' When No is answered to the overwrite prompt for the existing folders, SetupDirStruct
        ' returns False and leaves the database and the file as they were.
        Assert.False(mSetupCode.SetupDirStruct(m_App, sWork, "Kept.mdb", "RasterStore.mdb", ""))
        Assert.EndsWith("already exist. Do you want to overwrite them?", m_User.Messages.Last())
        Assert.Equal(1S, Query(sWork & "\Kept.mdb", "SELECT DoneWSDDel FROM MasterProgress")(0)(0))
        Assert.True(File.Exists(Local(sWork & "\Watershed\Grid\dem.txt")))
    End Sub

    <Fact>
    Public Sub SetupStopsWhenTheOverwriteOfOneDatabaseIsCancelled()
        Dim sWork As String = Folder("Kept")
        Assert.True(mSetupCode.SetupDirStruct(m_App, sWork, "Kept.mdb", "RasterStore.mdb", ""))
        ' With RasterStore.mdb removed, the prompt is the singular one for a single existing
        ' database. Cancelling it makes SetupDirStruct return False.
        File.Delete(Local(sWork & "\RasterStore.mdb"))
        m_User.Answers("Cancel")
        Assert.False(mSetupCode.SetupDirStruct(m_App, sWork, "Kept.mdb", "RasterStore.mdb", ""))
        Assert.EndsWith("already exists. Do you want to overwrite it?", m_User.Messages.Last())
    End Sub

    <Fact>
    Public Sub SaveThenOpenGeodatabaseRestoresTheProject()
        Dim sWork As String = NewProject("Basin")
        ' The map document is removed, so its presence after comSaveProj shows that saving wrote
        ' it.
        File.Delete(Local(sWork & "\Basin.mxd"))
        Click("SWAT_PM2.comSaveProj")
        Assert.True(File.Exists(Local(sWork & "\Basin.mxd")))

        ' The document and caption are reset, so the caption check below shows that opening the
        ' geodatabase restored the project.
        m_App.NewDocument(False)
        m_App.Caption = "Untitled"
        m_User.On("Select Geodatabase", Sub(f)
                                            f.Controls("txtPath").Text = sWork & "\Basin.mdb"
                                            f.AcceptButton.PerformClick()
                                        End Sub)
        Click("SWAT_PM2.comProjectOpen")
        Assert.Equal(sWork & "\Basin.mdb", m_App.Caption)
    End Sub

    <Fact>
    Public Sub OpenMapDocumentRestoresTheProject()
        Dim sWork As String = NewProject("Basin")
        m_App.NewDocument(False)
        m_App.Caption = "Untitled"
        m_User.On("Open", Sub(f)
                              ' The file-name box of the Open dialog is taken as the first
                              ' editable (DropDown style) combo box in depth-first order.
                              Dim names As IEnumerable(Of Control) = Descendants(f).Where(Function(c) TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)
                              names.First().Text = Local(sWork & "\Basin.mxd")
                              f.AcceptButton.PerformClick()
                          End Sub)
        Click("SWAT_PM2.comMxdOpen")
        Assert.Equal(sWork & "\Basin.mdb", m_App.Caption)
    End Sub

    ''' <summary>
    ''' Yields every control below c in pre-order: each child, then that child's own descendants,
    ''' before the next sibling.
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
    Public Sub OpenUpgradesAnOlderProjectAndShutsDownWithoutItsParameterDatabase()
        Dim sWork As String = NewProject("Old")
        ' Dropping these columns makes the database look like one from an older version. Opening
        ' the map must add them back, with "Unknown" for both version columns and 0L for
        ' DoneModelRun.
        For Each c As String In {"ArcSWAT_V_Create", "ArcSWAT_V_Curr", "DoneModelRun"}
            Query(sWork & "\Old.mdb", "ALTER TABLE MasterProgress DROP COLUMN " & c)
        Next
        m_App.OpenDocument(sWork & "\Old.mxd")
        Assert.Equal({CObj("Unknown"), "Unknown", 0L}, Query(sWork & "\Old.mdb", "SELECT ArcSWAT_V_Create, ArcSWAT_V_Curr, DoneModelRun FROM MasterProgress")(0))
        Assert.False(m_App.IsShutDown)

        ' Without the parameter database, opening shows the message that names it and shuts the
        ' application down.
        File.Delete(Local(sWork & "\SWAT2012.mdb"))
        m_App.OpenDocument(sWork & "\Old.mxd")
        Assert.StartsWith("The SWAT2005.mdb/SWAT2009.mdb/SWAT2012.mdb database specified", m_User.Messages.Last())
        Assert.True(m_App.IsShutDown)
    End Sub

    <Fact>
    Public Sub CopyProjectCopiesItAndRefusesAnExistingDestination()
        Dim sWork As String = NewProject("Basin")
        Dim sCopy As String = Folder("Copy")
        Directory.CreateDirectory(Local(sCopy))
        ' The same destination is used twice: the first copy creates the project, and the second
        ' must be refused. Skip(2) passes over the two messages from NewProject.
        For Each sDest As String In {sCopy, sCopy}
            m_User.On("Copy SWAT Project", Sub(f)
                                               Dim frm As frmProjectCopy = CType(f, frmProjectCopy)
                                               frm.txtDestinationGDB.Text = sDest
                                               frm.cmdCopy.PerformClick()
                                               ' After the refusal the form may still be open, so
                                               ' it is closed to let Click return.
                                               If frm.Visible Then frm.Close()
                                           End Sub)
            Click("SWAT_PM2.comProjectCopy")
        Next
        Assert.Equal({"Project Copy Completed!", "The Destination Project entered already exists."}, m_User.Messages.Skip(2))
        Assert.True(File.Exists(Local(sCopy & "\Watershed\text\CropLu.txt")))
        ' The copy's WorkDir must point to the new folder, while the original project keeps its
        ' own folder.
        Assert.Equal(sCopy, Query(sCopy & "\Basin.mdb", "SELECT WorkDir FROM MasterProgress")(0)(0))
        Assert.Equal(sWork, Query(sWork & "\Basin.mdb", "SELECT WorkDir FROM MasterProgress")(0)(0))
    End Sub

    <Fact>
    Public Sub DeleteProjectDeletesItButNotWithoutItsDatabase()
        Dim sWork As String = NewProject("Basin")
        ' The empty database path is tried first. It must raise an error box (message index 2) and
        ' leave Basin.mdb in place. The second pass deletes the project.
        For Each sGDB As String In {"", sWork & "\Basin.mdb"}
            m_User.On("Delete SWAT Project", Sub(f)
                                                 Dim frm As frmProjectDelete = CType(f, frmProjectDelete)
                                                 frm.txtPrjDir.Text = sWork
                                                 frm.txtOutGDB.Text = sGDB
                                                 frm.cmdOk.PerformClick()
                                                 If frm.Visible Then frm.Hide()
                                             End Sub)
            Click("SWAT_PM2.comProjectDelete")
            If sGDB = "" Then Assert.True(File.Exists(Local(sWork & "\Basin.mdb")))
        Next
        Assert.Matches("^Error \d+ in cmdOK_Click ", m_User.Messages(2))
        Assert.Equal({"Project Deleted!"}, m_User.Messages.Skip(3))
        ' After the deletion only the parameter database, which was placed in the project folder,
        ' remains there.
        Assert.Equal({"SWAT2012.mdb"}, Directory.GetFileSystemEntries(Local(sWork)).Select(Function(s) Path.GetFileName(s)))
    End Sub

    <Fact>
    Public Sub DeleteProjectWithNoFolderGivenSaysNothingIsDeleted()
        Dim sWork As String = NewProject("Basin")
        m_User.On("Delete SWAT Project", Sub(f)
                                             Dim frm As frmProjectDelete = CType(f, frmProjectDelete)
                                             frm.txtPrjDir.Text = ""
                                             frm.txtOutGDB.Text = sWork & "\Basin.mdb"
                                             frm.cmdOk.PerformClick()
                                             If frm.Visible Then frm.Hide()
                                         End Sub)
        Click("SWAT_PM2.comProjectDelete")
        Assert.DoesNotContain("Project Deleted!", m_User.Messages)
        Assert.True(File.Exists(Local(sWork & "\Basin.mdb")))
    End Sub

    <Fact>
    Public Sub HelpNamesTheDocumentationAndAboutShowsItsForm()
        Click("SWAT_PM2.cmdHelp")
        ' Both sides are compared in slash form, so the check does not depend on which separator
        ' the help form stores.
        Assert.Equal(Path.Combine(Parts.Folder, "ArcSWATHelp/ArcSWAT_Documentation_2012.pdf"), Local(mCommon.frmHelpFormCmd.ASPDF_WD.src))
        mCommon.frmHelpFormCmd.Close()

        ' Set only by the action for the "About ArcSWAT" window, which proves that the form was
        ' shown.
        Dim shown As Boolean
        m_User.On("About ArcSWAT", Sub(f)
                                       shown = True
                                       f.Close()
                                   End Sub)
        Click("SWAT_PM2.comAbout")
        Assert.True(shown)
    End Sub

End Class
