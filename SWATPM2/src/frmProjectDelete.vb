' Lets the user pick a project directory and the project's Access personal geodatabase, then on OK
' deletes that project from disk. The OK handler first reads the MasterProgress table to find the
' raster geodatabase name. It then empties and deletes the project geodatabase, removes its .ldb
' and .mxd companions and the Watershed and Scenarios folder trees, and finally deletes the raster
' .mdb and its .idb folder. A shared default instance comes from DefInstance, and init must supply
' the application object before Load passes it to Layer_deleteInvalidLayer. FSO is created in
' Load, so the browse buttons depend on Load having run.
Option Strict Off
Option Explicit On

Imports Scripting

Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports System.Security.Permissions

Friend Class frmProjectDelete
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Shared instance returned by DefInstance; it is replaced once the held form is disposed.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmProjectDelete
	''' <summary>
	''' True only while DefInstance runs New, so the constructor registers that object as the
	''' default instance.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean
	'##ModelId=3AF61C4C032D
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
	'##ModelId=3AF61C4D02AF
    Dim FSO As Scripting.FileSystemObject
    ' file: C:\Program Files\Microsoft Visual Studio\VB98\frmProjectDelete.frm

    '===============================================================================
    Const c_sModuleFileName As String = "C:\Program Files\Microsoft Visual Studio\VB98\frmProjectDelete.frm"

    ''' <summary>
    ''' Parent window handle passed to every HandleError call in this form.
    ''' </summary>
    Private m_ParentHWND As Integer
    '===============================================================================

    Public Sub New()
        ' Registers itself as default instance when DefInstance is building it, or when this
        ' form's type declares the entry point. If the entry assembly has no entry point,
        ' DeclaringType throws, and the empty Catch keeps the form unregistered.
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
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
    ''' Lazily builds a fresh form when none is held or the held one is disposed, so callers always
    ''' get a usable instance.
    ''' </summary>
    Public Shared Property DefInstance As frmProjectDelete
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmProjectDelete()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmProjectDelete)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' Start folder precedence: the typed project directory, then the last browse location if it
    ''' still exists, otherwise the temp directory. When a folder is picked, the chosen path is read
    ''' back from gm_startBrowseLoc.
    ''' </summary>
    Private Sub cmdBrowsePrjDir_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowsePrjDir.Click
        If Me.txtPrjDir.Text <> "" Then
            gm_startBrowseLoc = Me.txtPrjDir.Text
        ElseIf FSO.FolderExists(GetLastBrowseLocation()) Then    'catch if folder has been deleted or moved
            gm_startBrowseLoc = GetLastBrowseLocation()
        Else
            gm_startBrowseLoc = GetTempDirectory()
        End If

        If Dialogs_BrowseForBasicFolder(gm_startBrowseLoc, 0) Then Me.txtPrjDir.Text = gm_startBrowseLoc

    End Sub

    ''' <summary>
    ''' Must run before the form loads, since Load passes m_pApp to Layer_deleteInvalidLayer.
    ''' </summary>
    Public Sub init(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        On Error GoTo ErrHand
        m_pApp = pApp

        Exit Sub
ErrHand:
        HandleError(True, "init " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND)
    End Sub

    ''' <summary>
    ''' Uses the same start folder rules as the directory browser, but picks a geodatabase into
    ''' txtOutGDB.
    ''' </summary>
    Private Sub cmdBrowseOutGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseOutGDB.Click
        If Me.txtPrjDir.Text <> "" Then
            gm_startBrowseLoc = Me.txtPrjDir.Text
        ElseIf FSO.FolderExists(GetLastBrowseLocation()) Then    'catch if folder has been deleted or moved
            gm_startBrowseLoc = GetLastBrowseLocation()
        Else
            gm_startBrowseLoc = GetTempDirectory()
        End If

        If Dialogs_BrowseToPickData(gm_startBrowseLoc, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) Then Me.txtOutGDB.Text = gm_startBrowseLoc

    End Sub

	''' <summary>
	''' Close raises Closing, which cancels and hides, so the instance survives; the project-setup
	''' dirty flag is then cleared in gxdic.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

		On Error GoTo ErrHand
        Me.Close()
        Me.Hide()

        saveVariantToDictionary(gxdic, mshPersist.ePST_ProjectSetupIsDirty, False)

		Exit Sub
ErrHand: 
		MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & CStr(Err.Number))
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pEnumDataset As ESRI.ArcGIS.Geodatabase.IEnumDataset

        Dim gdbShapesDir As String, gdbGridDir As String, gdbTablesDir As String, gdbTextDir As String, This_directory_GDS As String, gdbScenariosDir As String, DefaultSwatDir As String, DefaultScenarioDir As String, DefaultScenTablesInDir As String, DefaultScenTablesOutDir As String, DefaultScenTxtInOutDir As String, rgdb As String, rgdb_idb As String
        Dim gdbWatershedDir As String
        Dim gdba As Object
        Dim MXDFileName As String

        Dim FSO As New Scripting.FileSystemObject

        On Error GoTo errhand

        ' With an empty project directory nothing is deleted and no message is shown.
        If txtPrjDir.Text <> "" Then
            This_directory_GDS = txtPrjDir.Text

            ' Dir directories
            gdbWatershedDir = This_directory_GDS & "\Watershed"
            gdbGridDir = gdbWatershedDir & "\Grid"
            gdbShapesDir = gdbWatershedDir & "\Shapes"
            gdbTablesDir = gdbWatershedDir & "\Tables"
            gdbTextDir = gdbWatershedDir & "\text"
            gdbScenariosDir = This_directory_GDS & "\Scenarios"
            DefaultSwatDir = gdbScenariosDir & "\Default"
            DefaultScenarioDir = DefaultSwatDir & "\Scen"
            DefaultScenTablesInDir = DefaultSwatDir & "\TablesIn"
            DefaultScenTablesOutDir = DefaultSwatDir & "\TablesOut"
            DefaultScenTxtInOutDir = DefaultSwatDir & "\TxtInOut"

            ' Only the file name after the last backslash of txtOutGDB is kept and joined to the
            ' project directory. Example: txtOutGDB "D:\a\Proj1.mdb" with directory "E:\P" gives
            ' "E:\P\Proj1.mdb". With no backslash, InStrRev is 0 and the whole text is used.
            gdba = This_directory_GDS & "\" & Microsoft.VisualBasic.Right(txtOutGDB.Text, Len(txtOutGDB.Text) - InStrRev(txtOutGDB.Text, "\"))
            Dim fio As New FileIOPermission(FileIOPermissionAccess.AllAccess, CStr(gdba))
            fio.Assert()
            Dim wksFactory As IWorkspaceFactory
            wksFactory = New AccessWorkspaceFactory
            Dim fwRas As IFeatureWorkspace
            fwRas = wksFactory.OpenFromFile(CStr(gdba), 0)
            Dim tbl As ITable
            ' Only the first row is read. If MasterProgress is empty, row is Nothing and reading
            ' Value jumps to errhand before anything is deleted.
            tbl = fwRas.OpenTable("MasterProgress")
            Dim row As IRow
            Dim cur As ICursor
            cur = tbl.Search(Nothing, False)
            row = cur.NextRow
            If System.Runtime.InteropServices.Marshal.IsComObject(cur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(cur)
            cur = Nothing
            rgdb = row.Value(tbl.FindField("RasterGDB"))
            ' Example: RasterGDB "RasterStore" gives "E:\P\RasterStore.mdb". The next line swaps
            ' the last three characters to get "E:\P\RasterStore.idb", which is treated as a
            ' folder.
            rgdb = This_directory_GDS & "\" & rgdb & ".mdb"

            rgdb_idb = Microsoft.VisualBasic.Left(rgdb, Len(rgdb) - 3) & "idb"

            row = Nothing
            tbl = Nothing
            fwRas = Nothing

            System.Security.CodeAccessPermission.RevertAssert()

            ' A second assert is needed because the first was reverted; the workspace is reopened
            ' for the deletion passes.
            fio = New FileIOPermission(FileIOPermissionAccess.AllAccess, CStr(gdba))
            fio.Assert()
            Dim workspace As IWorkspace
            workspace = wksFactory.OpenFromFile(CStr(gdba), 0)
            ' Each loop drains its enumerator until Next returns Nothing, deleting feature
            ' classes, then feature datasets, then tables. The geodatabase itself is deleted
            ' afterwards.
            pEnumDataset = workspace.Datasets(esriDatasetType.esriDTFeatureClass)
            Do
                pDataset = pEnumDataset.Next
                If pDataset Is Nothing Then Exit Do
                pDataset.Delete()
            Loop

            pEnumDataset = workspace.Datasets(esriDatasetType.esriDTFeatureDataset)
            Do
                pDataset = pEnumDataset.Next
                If pDataset Is Nothing Then Exit Do
                pDataset.Delete()
            Loop

            pEnumDataset = workspace.Datasets(esriDatasetType.esriDTTable)
            Do
                pDataset = pEnumDataset.Next
                If pDataset Is Nothing Then Exit Do
                pDataset.Delete()
            Loop

            Dim pDS As IDataset
            ' The workspace is deleted as a dataset only if it reports CanDelete; otherwise the
            ' .mdb file stays.
            pDS = workspace
            If pDS.CanDelete Then pDS.Delete()
            wksFactory = Nothing
            System.Security.CodeAccessPermission.RevertAssert()

            ' Assumes a four-character extension: "E:\P\Proj1.mdb" becomes "E:\P\Proj1.ldb". The
            ' False argument means a read-only lock file is not forced.
            If FSO.FileExists(Microsoft.VisualBasic.Left(CStr(gdba), Len(CStr(gdba)) - 4) & ".ldb") Then
                FSO.DeleteFile(Microsoft.VisualBasic.Left(CStr(gdba), Len(CStr(gdba)) - 4) & ".ldb", False)
            End If

            ' InStrRev returns the position of the dot in ".mdb", and Left keeps up to that dot.
            ' So "E:\P\Proj1.mdb" gives "E:\P\Proj1." plus "mxd", which is "E:\P\Proj1.mxd".
            MXDFileName = Microsoft.VisualBasic.Left(gdba, InStrRev(gdba, ".mdb")) & "mxd"

            If FSO.FileExists(MXDFileName) Then
                FSO.DeleteFile(MXDFileName, True)
            End If

            'Delete Watershed Directory
            If FSO.FolderExists(gdbGridDir) Then
                DeleteFolder(gdbGridDir)
            End If
            If FSO.FolderExists(gdbShapesDir) Then
                DeleteFolder(gdbShapesDir)
            End If
            If FSO.FolderExists(gdbTablesDir) Then
                DeleteFolder(gdbTablesDir)
            End If
            If FSO.FolderExists(gdbTextDir) Then
                DeleteFolder(gdbTextDir)
            End If
            If FSO.FolderExists(gdbWatershedDir) Then
                DeleteFolder(gdbWatershedDir)
            End If
            'Delete Scenarios Directory
            If FSO.FolderExists(DefaultScenarioDir) Then
                DeleteFolder(DefaultScenarioDir)
            End If
            If FSO.FolderExists(DefaultScenTablesInDir) Then
                DeleteFolder(DefaultScenTablesInDir)
            End If
            If FSO.FolderExists(DefaultScenTablesOutDir) Then
                DeleteFolder(DefaultScenTablesOutDir)
            End If
            If FSO.FolderExists(DefaultScenTxtInOutDir) Then
                DeleteFolder(DefaultScenTxtInOutDir)
            End If
            If FSO.FolderExists(DefaultSwatDir) Then
                DeleteFolder(DefaultSwatDir)
            End If
            If FSO.FolderExists(gdbScenariosDir) Then
                DeleteFolder(gdbScenariosDir)
            End If

            ' The raster geodatabase file and its .idb folder are removed last, after the project
            ' geodatabase that named them.
            If FSO.FileExists(rgdb) Then
                DeleteFile((rgdb))
            End If
            If FSO.FolderExists(rgdb_idb) Then
                DeleteFolder((rgdb_idb))
            End If
            ' Reached only if every step succeeded. Any error jumps to errhand, leaving whatever
            ' was already deleted gone.
            MsgBox("Project Deleted!", vbInformation, "ArcSWAT")
        End If
        Me.Hide()

        Exit Sub
errhand:
        ' Log level is passed as the literal 4 here rather than a LOG_LEVELS member.
        HandleError(True, "cmdOK_Click " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, m_ParentHWND)
    End Sub

	Private Sub frmProjectDelete_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

		On Error GoTo ErrHand

		Exit Sub
ErrHand:
        HandleError(True, "Form_Activate " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND)

	End Sub

    ''' <summary>
    ''' Adds the Help item to the context menu and attaches its click handler; this happens on each
    ''' Load.
    ''' </summary>
    Private Sub frmProjectDelete_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim DefaultProjectWorkspace_220 As Object

        On Error GoTo ErrHand

        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click

        ' Browse handlers use this FSO, while cmdOK_Click uses its own local FileSystemObject.
        FSO = New Scripting.FileSystemObject

        If gxdic.Exists(DefaultProjectWorkspace_220) Then
            Me.txtPrjDir.Text = gxdic.Item(DefaultProjectWorkspace_220)
        End If

        Layer_deleteInvalidLayer(m_pApp)

        Exit Sub
ErrHand:
        HandleError(True, "Form_Load " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND)
    End Sub

	''' <summary>
	''' Cancel is a Short: True stores -1, which converts back to Boolean True, so every close
	''' request is cancelled and the form is only hidden.
	''' </summary>
	Private Sub frmProjectDelete_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		Dim Cancel As Short = eventArgs.Cancel

		On Error GoTo ERROR_UNLOADMODE

		Me.Hide()
		Cancel = True

		' noclose is cleared before Close, so the help window's own closing logic lets it close
		' with this form.
		If Not helpwin Is Nothing Then
			helpwin.noclose = False
			helpwin.Close()
		End If

		GoTo EventExitSub
ERROR_UNLOADMODE: 
		' Errors are logged, and execution still falls through to write the Cancel value back.
		ErrHandler(Err.Number, Err.Description, "frmMain", "From_QueryUnload", "")
EventExitSub:
		eventArgs.Cancel = Cancel
	End Sub

    Private Sub frmProjectDelete_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        FSO = Nothing
        m_pApp = Nothing
    End Sub


    Private m_strHelpItem As String = ""
    ''' <summary>
    ''' A single menu item whose label is changed on MouseEnter and re-added after the menu is
    ''' cleared.
    ''' </summary>
    Private m_HelpItem As New MenuItem
    Private m_HelpItemLoc As String = ""


    ''' <summary>
    ''' Any command help form is closed first. The existing help window is reused only when its
    ''' noclose flag is True; otherwise a new one is made. It then opens at page 1.
    ''' </summary>
    Private Sub m_HelpItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not frmHelpFormCmd Is Nothing Then frmHelpFormCmd.Close()
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        ElseIf helpwin.noclose = False Then
            helpwin = New frmHelpMain
        End If
        helpwin.BringToFront()
        helpwin.Show()
        helpwin.ASPDF_WD.setCurrentPage(1)

    End Sub
    ''' <summary>
    ''' Rebuilds the context menu each time the pointer enters, so the Help item shows this form's
    ''' label.
    ''' </summary>
    Private Sub frmProjectDelete_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ContextMenu1.MenuItems.Clear()
        Me.m_strHelpItem = "Get Help: Delete Project"
        Me.m_HelpItem.Text = Me.m_strHelpItem
        Me.m_HelpItemLoc = "SECTION_04_02_05"
        ContextMenu1.MenuItems.Add(Me.m_HelpItem)
    End Sub

End Class
