' Lets the user pick a project folder and its project geodatabase, then removes that project from
' disk. The browse buttons fill the two text boxes. OK reads the raster geodatabase name from the
' MasterProgress table, empties and deletes the project geodatabase, then removes the lock and map
' files, the Watershed and Scenarios folder trees and the raster geodatabase. The form is reached
' through the shared DefInstance, and closing it hides it instead of disposing it. A context menu
' entry, rebuilt on mouse enter, opens the help window at this form's section.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Security.Permissions
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.ComponentModel

Namespace SWAT_PM
Friend Class frmProjectDelete
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared default instance returned by DefInstance, so callers reuse one form object across
    ''' showings.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmProjectDelete
    ''' <summary>
    ''' Set only while DefInstance is constructing a new form, so the constructor registers that
    ''' instance as the default.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    Private m_pApp As IApplication

    Dim FSO As Scripting.FileSystemObject
    Private Const c_sModuleFileName As String = "C:\Program Files\Microsoft Visual Studio\VB98\frmProjectDelete.frm"

    Private m_ParentHWND As Integer
    Dim m_strHelpItem As String = ""
    Dim m_HelpItem As New MenuItem()
    Dim m_HelpItemLoc As String = ""

    Public Sub New()
        MyBase.New()
        ' A form built outside DefInstance becomes the default only if it is the application's
        ' start-up type. Any reflection failure is swallowed, and the default stays unset.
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
        AddHandler MyBase.Load, AddressOf frmProjectDelete_Load
    End Sub

    Public Shared Property DefInstance() As frmProjectDelete
        Get
            ' The form is recreated when it was never made or has been disposed, so a caller never
            ' gets a dead form.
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

    Private Sub cmdBrowsePrjDir_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowsePrjDir.Click
        ' The start folder is chosen in this order: the project text box, then the last browse
        ' location if it still exists, then the temp directory.
        If txtPrjDir.Text <> "" Then
            gm_startBrowseLoc = txtPrjDir.Text
        ElseIf FSO.FolderExists(GetLastBrowseLocation()) Then
            gm_startBrowseLoc = GetLastBrowseLocation()
        Else
            gm_startBrowseLoc = GetTempDirectory()
        End If

        ' The picked folder is read back from gm_startBrowseLoc, and the text box changes only
        ' when the dialog returns True.
        If Dialogs_BrowseForBasicFolder(gm_startBrowseLoc, 0) Then
            txtPrjDir.Text = gm_startBrowseLoc
        End If
    End Sub


    Public Sub init(ByRef pApp As IApplication)
        On Error GoTo ErrHand
        ' Keeps the host application reference until the form's Closed handler clears it.
        m_pApp = pApp
        Exit Sub
ErrHand:
        HandleError(True, "init " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, HandleErrorResponseConstants.frrHelpOnly, m_ParentHWND, 0, 0, 0)
    End Sub

    Private Sub cmdBrowseOutGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseOutGDB.Click
        If txtPrjDir.Text <> "" Then
            gm_startBrowseLoc = txtPrjDir.Text
        ElseIf FSO.FolderExists(GetLastBrowseLocation()) Then
            gm_startBrowseLoc = GetLastBrowseLocation()
        Else
            gm_startBrowseLoc = GetTempDirectory()
        End If

        ' Also starts in the project folder. Only the file name of the picked geodatabase is used
        ' later, when OK builds the path inside the project folder.
        If Dialogs_BrowseToPickData(gm_startBrowseLoc, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) Then
            txtOutGDB.Text = gm_startBrowseLoc
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo ErrHand
        ' Close raises Closing, which cancels the close and hides the form. The Hide after it is
        ' harmless.
        Me.Close()
        Me.Hide()
        ' Cancelling marks project setup as not dirty in the shared dictionary.
        saveVariantToDictionary(gxdic, mshPersist.ePST_ProjectSetupIsDirty, False)

        Exit Sub
ErrHand:
        MsgBox(Err.Description, MsgBoxStyle.DefaultButton1, "Error Number: " & Err.Number)
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim fs As New Scripting.FileSystemObject
        On Error GoTo ErrHand

        ' With an empty project folder nothing is deleted, and the form is only hidden.
        If txtPrjDir.Text <> "" Then
            Dim WksFact As IWorkspaceFactory
            Dim masterWks As IFeatureWorkspace
            Dim tblMP As ITable
            Dim rowMP As IRow
            Dim curMP As ICursor
            Dim RasNme As String
            Dim RasIdb As String

            Dim ProjNme As String
            ProjNme = txtPrjDir.Text

            Dim ProjFld, GridFld, shapesFld, TabsFld, TxtFld, ScenFld, DefFld As String
            Dim ScenGDBFld, TablesInFld, TablesOutFld, TxtInOutFld As String
            ProjFld = ProjNme & "\Watershed"
            GridFld = ProjFld & "\Grid"
            shapesFld = ProjFld & "\Shapes"
            TabsFld = ProjFld & "\Tables"
            TxtFld = ProjFld & "\text"

            ScenFld = ProjNme & "\Scenarios"
            DefFld = ScenFld & "\Default"
            ScenGDBFld = DefFld & "\Scen"
            TablesInFld = DefFld & "\TablesIn"
            TablesOutFld = DefFld & "\TablesOut"
            TxtInOutFld = DefFld & "\TxtInOut"

            Dim projDB As String
            ' Keeps only the file name of the chosen geodatabase and places it in the project
            ' folder. For "D:\x\MyProj.mdb", the last "\" is at 5 and the length is 15, so the
            ' right 10 characters "MyProj.mdb" are used. Text with no "\" is used whole.
            projDB = ProjNme & "\" & VB.Right(txtOutGDB.Text, Len(txtOutGDB.Text) - InStrRev(txtOutGDB.Text, "\"))

            Dim FPCtoken As FileIOPermission
            FPCtoken = New FileIOPermission(FileIOPermissionAccess.AllAccess, projDB)
            ' File access to the project geodatabase is asserted only around the geodatabase calls
            ' and reverted afterwards.
            FPCtoken.Assert()

            WksFact = New AccessWorkspaceFactory
            masterWks = WksFact.OpenFromFile(projDB, 0)
            tblMP = masterWks.OpenTable("MasterProgress")
            curMP = tblMP.Search(Nothing, False)
            ' Only the first row of MasterProgress is read. If the table is empty, NextRow gives
            ' Nothing, the next line raises an error, and control jumps to ErrHand before anything
            ' is deleted.
            rowMP = curMP.NextRow
            RasNme = rowMP.Value(tblMP.FindField("RasterGDB"))
            ' Releases the cursor's COM object now instead of waiting for garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(curMP) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(curMP)
            curMP = Nothing
            ' A stored name "RasterStore" becomes ProjNme\RasterStore.mdb. The line after it cuts
            ' the last 3 characters to give ProjNme\RasterStore.idb, which is later checked as a
            ' folder.
            RasNme = ProjNme & "\" & RasNme & ".mdb"
            RasIdb = VB.Left(RasNme, Len(RasNme) - 3) & "idb"


            rowMP = Nothing
            tblMP = Nothing
            masterWks = Nothing

            FileIOPermission.RevertAssert()


            FPCtoken = New FileIOPermission(FileIOPermissionAccess.AllAccess, projDB)
            FPCtoken.Assert()


            Dim pEnumDS As IEnumDataset
            Dim pDS As IDataset
            Dim pWorkspace As IWorkspace
            ' Reopens the same geodatabase through the factory kept from the read above, this time
            ' as a general workspace for enumeration and deletion.
            pWorkspace = WksFact.OpenFromFile(projDB, 0)

            ' Datasets are deleted in three passes: feature classes, then feature datasets, then
            ' tables. After that the workspace itself is deleted.
            pEnumDS = pWorkspace.Datasets(esriDatasetType.esriDTFeatureClass)
            pDS = pEnumDS.Next
            Do While Not pDS Is Nothing
                pDS.Delete()
                pDS = pEnumDS.Next
            Loop

            pEnumDS = pWorkspace.Datasets(esriDatasetType.esriDTFeatureDataset)
            pDS = pEnumDS.Next
            Do While Not pDS Is Nothing
                pDS.Delete()
                pDS = pEnumDS.Next
            Loop

            pEnumDS = pWorkspace.Datasets(esriDatasetType.esriDTTable)
            pDS = pEnumDS.Next
            Do While Not pDS Is Nothing
                pDS.Delete()
                pDS = pEnumDS.Next
            Loop

            pDS = pWorkspace
            ' The workspace is deleted only when it reports that it can be. Otherwise the .mdb
            ' stays and the file cleanup below still runs.
            If pDS.CanDelete Then pDS.Delete()

            WksFact = Nothing

            FileIOPermission.RevertAssert()


            ' Derives the lock file by swapping the last 3 characters "mdb" for "ldb". It is
            ' deleted without forcing, so a read-only lock file raises an error.
            If fs.FileExists(VB.Left(CStr(projDB), Len(CStr(projDB)) - 3) & "ldb") Then
                fs.DeleteFile(VB.Left(CStr(projDB), Len(CStr(projDB)) - 3) & "ldb", False)
            End If
            Dim zxx As String
            ' InStrRev returns the position of the dot, so Left keeps the dot. "C:\P\MyProj.mdb"
            ' becomes "C:\P\MyProj.mxd", and that map file is force-deleted.
            zxx = VB.Left(projDB, InStrRev(projDB, ".mdb")) & "mxd"
            If fs.FileExists(zxx) Then fs.DeleteFile(zxx, True)
            ' Subfolders are removed before their parent, Watershed and then Default and
            ' Scenarios. Each is checked first, so a folder that is already missing is skipped.
            If fs.FolderExists(GridFld) Then DeleteFolder(GridFld)
            If fs.FolderExists(shapesFld) Then DeleteFolder(shapesFld)
            If fs.FolderExists(TabsFld) Then DeleteFolder(TabsFld)
            If fs.FolderExists(TxtFld) Then DeleteFolder(TxtFld)
            If fs.FolderExists(ProjFld) Then DeleteFolder(ProjFld)

            If fs.FolderExists(ScenGDBFld) Then DeleteFolder(ScenGDBFld)
            If fs.FolderExists(TablesInFld) Then DeleteFolder(TablesInFld)
            If fs.FolderExists(TablesOutFld) Then DeleteFolder(TablesOutFld)
            If fs.FolderExists(TxtInOutFld) Then DeleteFolder(TxtInOutFld)
            If fs.FolderExists(DefFld) Then DeleteFolder(DefFld)
            If fs.FolderExists(ScenFld) Then DeleteFolder(ScenFld)


            ' The raster geodatabase .mdb is a file and its .idb is a folder, so they are checked
            ' with different existence tests.
            If fs.FileExists(RasNme) Then DeleteFile(RasNme)
            If fs.FolderExists(RasIdb) Then DeleteFolder(RasIdb)

            ' Shown only when txtPrjDir is not empty and the deletion finished.
            MsgBox("Project Deleted!", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "ArcSWAT")
        End If
        ' Reached on success, and also when the project folder is empty.
        Me.Hide()

        Exit Sub
ErrHand:
        ' Every failure above lands here and its description is shown. Steps already completed are
        ' not undone.
        MsgBox("The SWAT project could not be fully deleted. Some parts may already have been removed." & vbCrLf & "Error " & Err.Number & ": " & Err.Description, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "ArcSWAT")
    End Sub

    Private Sub frmProjectDelete_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error GoTo ErrHand

        Exit Sub
ErrHand:
        HandleError(True, "Form_Activate " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, HandleErrorResponseConstants.frrHelpOnly, m_ParentHWND, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Closing is always cancelled and the form hidden, so the form instance survives for
    ''' DefInstance.
    ''' </summary>
    Private Sub frmProjectDelete_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Cancel As Short = eventArgs.Cancel
        On Error GoTo ErrHand

        Me.Hide()
        Cancel = True
        ' An open help window is closed too. Its noclose is cleared first, so the next help
        ' request builds a new window.
        If Not helpwin Is Nothing Then
            helpwin.noclose = False
            helpwin.Close()
        End If
        GoTo EventExitSub
ErrHand:
        ErrHandler(Err.Number, Err.Description, "frmMain", "From_QueryUnload", "")

EventExitSub:
        ' The Short -1 from True converts back to a Boolean True. An error also falls through here
        ' and applies whatever Cancel holds.
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmProjectDelete_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        'UPGRADE_NOTE: Object m_pApp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        FSO = Nothing
        m_pApp = Nothing
    End Sub
    Private Sub m_HelpItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not frmHelpFormCmd Is Nothing Then
            frmHelpFormCmd.Close()
        End If

        ' An existing help window is reused only while its noclose is True. Otherwise a new one is
        ' built.
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        ElseIf helpwin.noclose = False Then
            helpwin = New frmHelpMain
        End If
        helpwin.BringToFront()
        helpwin.Show()

        ' Opens the help document at the section set by the MouseEnter handler.
        helpwin.ASPDF_WD.setNamedDest(m_HelpItemLoc)
    End Sub
    Private Sub frmProjectDelete_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' The menu is cleared each time, so repeated mouse entries still show a single help entry.
        ContextMenu1.MenuItems.Clear()

        m_strHelpItem = "Get Help: Delete Project"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_04_02_05"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub
End Class
End Namespace
