' Lets the user copy a project: pick a source geodatabase file and a destination folder, then copy
' everything beside that file into the destination. After the copy, the copied geodatabase is
' opened and its MasterProgress WorkDir is pointed at the new folder. init must run before a copy,
' because the copy and the error handler both use m_pApp.hWnd. The Help context-menu item is
' created on Load and rebuilt on MouseEnter. Closing the form also closes the shared help window.
Option Strict Off
Option Explicit On
Friend Class frmProjectCopy
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Holds the default instance that DefInstance hands out; the flag below tells the constructor
	''' when DefInstance itself is building it.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmProjectCopy
	Private Shared m_InitializingDefInstance As Boolean
	
	Dim m_pApp As ESRI.ArcGIS.Framework.IApplication
    Dim m_strHelpItem As String = ""
    Dim m_HelpItem As New MenuItem
    Dim m_HelpItemLoc As String = ""

	''' <summary>
	''' Stores Me as the default instance in two cases: when DefInstance is constructing it, or when
	''' this form type declares the assembly's entry point. The reflection check can throw, and that
	''' error is ignored.
	''' </summary>
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	''' <summary>
	''' Builds a new form lazily when none exists or the stored one was disposed. The flag is raised
	''' around the constructor call so the constructor registers that instance.
	''' </summary>
	Public Shared Property DefInstance() As frmProjectCopy
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmProjectCopy()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmProjectCopy)
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	''' <summary>
	''' Keeps the application reference; cmdCopy_Click passes its hWnd to OpenFromFile.
	''' </summary>
	Public Sub init(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
		
		On Error GoTo ErrHand
		
		m_pApp = pApp
		
		Exit Sub
ErrHand: 
		ErrorHandling.HandleError(True, "init frmprojectcopy.frm " & ErrorHandling.GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_pApp.hWnd, 0, 0, 0)
		
	End Sub
	

    ''' <summary>
    ''' The dialog starts at the source path if one is filled in, else the last browse location if
    ''' that folder exists, else the temp directory. On success the chosen folder is read back from
    ''' gm_startBrowseLoc.
    ''' </summary>
    Private Sub cmdBrowseDestinationGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseDestinationGDB.Click
        Dim fs As New Scripting.FileSystemObject

        If txtSourceGDB.Text <> "" Then
            gm_startBrowseLoc = txtSourceGDB.Text
        ElseIf fs.FolderExists(GetLastBrowseLocation) Then
            gm_startBrowseLoc = GetLastBrowseLocation()
        Else
            gm_startBrowseLoc = GetTempDirectory()
        End If


        If Dialogs_BrowseForBasicFolder(gm_startBrowseLoc, 0) Then
            txtDestinationGDB.Text = gm_startBrowseLoc
        End If
    End Sub

    ''' <summary>
    ''' Same start-location order as the destination browse, but the dialog picks geodatabase data
    ''' rather than a plain folder.
    ''' </summary>
    Private Sub cmdBrowseSourceGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseSourceGDB.Click
        Dim fs As New Scripting.FileSystemObject

        If txtSourceGDB.Text <> "" Then
            gm_startBrowseLoc = txtSourceGDB.Text
        ElseIf fs.FolderExists(GetLastBrowseLocation) Then
            gm_startBrowseLoc = GetLastBrowseLocation()
        Else
            gm_startBrowseLoc = GetTempDirectory()
        End If


        If Dialogs_BrowseToPickData(gm_startBrowseLoc, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) = True Then
            txtSourceGDB.Text = gm_startBrowseLoc
        End If

    End Sub

    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
        Dim fsfiles As Scripting.Files
        Dim fsfile As Scripting.File
        Dim fsfolders As Scripting.Folders
        Dim fsFolder As Scripting.Folder
        Dim fsStartingDir As Scripting.Folder
        Dim fs As New Scripting.FileSystemObject
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pWorkspaceFact As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
        Dim pDestWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
        Dim datasource As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        Dim datadest As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        Dim newdir As String
        Dim TabName As String

        ' The source must be an existing file (the geodatabase itself), not a folder.
        If Not fs.FileExists(txtSourceGDB.Text) Then
            MsgBox("The Source Project entered is invalid or does not exist.", MsgBoxStyle.OkOnly, "Please Choose another Source Project")
            Exit Sub
        End If

        ' Refuses the copy if the destination already holds a file with the source's file name.
        If fs.FileExists(txtDestinationGDB.Text & "\" & FileName(txtSourceGDB.Text, False)) Then
            MsgBox("The Destination Project entered already exists.", MsgBoxStyle.OkOnly, "Please Choose another Destination Project")
            Exit Sub
        End If


        newdir = txtDestinationGDB.Text
        ' CopyFolder below is called with overwrite False, so it raises an error on an existing
        ' folder rather than replacing it; these two folders are checked up front to give a clear
        ' message.
        If fs.FolderExists(newdir & "\Watershed") Then
            MsgBox("The destination directory entered already contains a ""Watershed"" folder." & vbCrLf & "Copying a SWAT Project to the chosen directory would overwrite this folder." & vbCrLf & "Please choose a new destination directory for the Project copy.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Please Choose another Destination location")
            Exit Sub
        End If
        If fs.FolderExists(newdir & "\Scenarios") Then
            MsgBox("The destination directory entered already contains a ""Scenarios"" folder." & vbCrLf & "Copying a SWAT Project to the chosen directory would overwrite this folder." & vbCrLf & "Please choose a new destination directory for the Project copy.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Please Choose another Destination location")
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' The whole folder containing the source geodatabase is copied, not just the geodatabase
        ' file.
        fsStartingDir = fs.GetFolder(FileDir(txtSourceGDB.Text))

        'Copy folders except *.ldb
        fsfolders = fsStartingDir.SubFolders
        For Each fsFolder In fsfolders

            fs.CopyFolder(FileDir(txtSourceGDB.Text) & "\" & fsFolder.Name, newdir & "\" & fsFolder.Name, False)

        Next

        'Copy remaining non-locked files
        fsfiles = fsStartingDir.Files
        For Each fsfile In fsfiles
        ' Skips lock files by extension, case-insensitively: "Proj.LDB" gives ".ldb" and is not
        ' copied.
        If Not LCase(Strings.Right(fsfile.Name, 4)) = ".ldb" Then
        fs.CopyFile(FileDir(txtSourceGDB.Text) & "\" & fsfile.Name, newdir & "\" & fsfile.Name, False)
        End If
        Next

        datasource = New ESRI.ArcGIS.Geodatabase.WorkspaceNameClass
        datadest = New ESRI.ArcGIS.Geodatabase.WorkspaceNameClass
        datasource.WorkspaceFactoryProgID = "esriDataSourcesGDB.AccessWorkspaceFactory"
        datasource.PathName = txtSourceGDB.Text
        datadest.WorkspaceFactoryProgID = "esriDataSourcesGDB.AccessWorkspaceFactory"
        ' The copied geodatabase sits in the destination folder under the source's file name; for
        ' a source file "Proj.mdb" and destination "X", it is "X\Proj.mdb".
        datadest.PathName = txtDestinationGDB.Text & "\" & FileName(txtSourceGDB.Text, False)
        pWorkspaceFact = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactoryClass

        ' Opens the copy, not the source, so the WorkDir change below affects only the new
        ' project.
        pDestWorkspace = pWorkspaceFact.OpenFromFile(datadest.PathName, m_pApp.hWnd)
        pTable = CType(pDestWorkspace, ESRI.ArcGIS.Geodatabase.IFeatureWorkspace).OpenTable("MasterProgress")
        pCursor = pTable.Search(Nothing, False)
        ' Only the first row the cursor returns is read and updated.
        pRow = pCursor.NextRow()
        pCursor = Nothing
        'no need to extend paths on copy because it uses name of original file as base for
        'next destination
        pRow.Value(pTable.FindField("WorkDir")) = newdir
        TabName = pRow.Value(pTable.FindField("RasterGDB"))
        If UCase(Strings.Right(TabName, 3)) <> "MDB" Then TabName = TabName & ".mdb"
        ' Writes the new WorkDir back to the copied MasterProgress table.
        pRow.Store()
        pTable = Nothing

        System.Windows.Forms.Cursor.Current = Cursors.Default
        MsgBox("Project Copy Completed!", MsgBoxStyle.Information, "ArcSWAT")

        ' References are cleared and GC.Collect is called so the runtime can finalize the released
        ' COM wrappers before the form closes.
        datasource = Nothing
        datadest = Nothing
        pWorkspaceFact = Nothing
        pRow = Nothing
        pTable = Nothing
        pDestWorkspace = Nothing
        fs = Nothing
        GC.Collect()

        ' Closes the frmProjectCopyForm instance rather than Me.
        frmProjectCopyForm.Close()

    End Sub

    ''' <summary>
    ''' Adds the Help menu item and wires its handler once per load. It also pre-fills the source
    ''' box from ReadProjectKey, but only when that path names an existing file.
    ''' </summary>
    Private Sub frmProjectCopy_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim fs As New Scripting.FileSystemObject
        Dim strProjPath As String

        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click

        strProjPath = ReadProjectKey()
        If fs.FileExists(strProjPath) Then
            Me.txtSourceGDB.Text = strProjPath
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        frmProjectCopyForm.Close()
    End Sub

    ''' <summary>
    ''' Closes any open command help form first. The shared helpwin is reused only while its noclose
    ''' flag is True; otherwise a new help window is created. The help window then shows page 1.
    ''' </summary>
    Private Sub m_HelpItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not frmHelpFormCmd Is Nothing Then
            frmHelpFormCmd.Close()
        End If


        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        Else
            If Not helpwin.noclose Then
                helpwin = New frmHelpMain
            End If
        End If

        helpwin.BringToFront()
        helpwin.Show()

        helpwin.ASPDF_WD.setCurrentPage(1)

    End Sub
    ''' <summary>
    ''' Rebuilds the context menu each time the mouse enters, so the Help item carries this form's
    ''' label and section key.
    ''' </summary>
    Private Sub frmProjectCopy_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter

        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Copy Project"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_04_02_04"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    ''' <summary>
    ''' Clears noclose before closing the shared help window, so the next Help click creates a fresh
    ''' window instead of reusing the closed one.
    ''' </summary>
    Private Sub frmProjectCopy_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not helpwin Is Nothing Then
            helpwin.noclose = False
            helpwin.Close()
        End If
    End Sub
End Class
