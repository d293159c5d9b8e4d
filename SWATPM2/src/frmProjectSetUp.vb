' Drives the dialog that sets up a new SWAT project in ArcMap. The user picks a project folder, an
' output spatial database name, a raster storage database name and a SWAT2012.mdb database, and OK
' builds the folder structure and saves the map document into that folder. init must hand over the
' ArcMap application before the form loads, because Load and OK both work through it. Load creates
' the file-system helper the browse buttons need and fills in default names. A context-menu item
' opens the shared help window.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmProjectSetUp
	Inherits System.Windows.Forms.Form

    ' Project setup form controller.

    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    Private m_strFCN As String
    ''' <summary>
    ''' Created in Load, so the browse handlers depend on the form having loaded first.
    ''' </summary>
    Private FSO As Scripting.FileSystemObject
    Const c_sModuleFileName As String = "SWAT PM"
    Private m_ParentHWND As Integer
    Dim m_strHelpItem As String = ""
    ''' <summary>
    ''' A single menu item is reused: Load adds it, and MouseEnter clears the menu and adds it again
    ''' with new text.
    ''' </summary>
    Dim m_HelpItem As New System.Windows.Forms.MenuItem
    Dim m_HelpItemLoc As String = ""

	Public Sub New()
		MyBase.New()
		' The shared default-instance slot is filled only once, unless DefInstance later replaces
		' a disposed form.
		If m_vb6FormDefInstance Is Nothing Then
			' DefInstance raises this flag around its own New call, so that instance registers
			' itself here.
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				' Inside an add-in DLL, EntryPoint is Nothing and the dereference throws; the
				' empty Catch lets construction go on without setting a default instance.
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

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmProjectSetUp
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmProjectSetUp
		Get
			' Lazily builds a fresh form the first time it is asked for, and again whenever the
			' previous one has been disposed.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmProjectSetUp()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmProjectSetUp)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' Must run before the form is shown, because Load passes m_pApp to Layer_deleteInvalidLayer
	''' and cmdOK_Click saves the document through it.
	''' </summary>
	Public Sub init(ByRef pApp As IApplication)

        On Error GoTo Hell

        'make sure there is a current application object
        m_pApp = pApp

        Exit Sub
Hell:
        HandleError(True, "init " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), _
                       Err.Number, Err.Source, Err.Description, _
                       gResponse.Warning, m_ParentHWND)
    End Sub

    Private Sub cmdBrowseOpenPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseOpenPath.Click
        ' The start folder is the typed project path if there is one, otherwise the last browse
        ' location if that folder still exists, otherwise the temp directory; the other browse
        ' buttons use the same rule.
        If txtOpenPath.Text <> "" Then gm_startBrowseLoc = txtOpenPath.Text Else _
        If FSO.FolderExists(GetLastBrowseLocation) Then gm_startBrowseLoc = GetLastBrowseLocation() Else gm_startBrowseLoc = GetTempDirectory()

        ' Setting txtOpenPath also fires txtOpenPath_TextChanged, which renames the output
        ' database after the chosen folder.
        txtOpenPath.Text = Dialogs_BrowseForBasicFolder_Path(gm_startBrowseLoc, 0)
        txtSWATGDB.Text = txtOpenPath.Text & "\SWAT2012.mdb"

    End Sub

    Private Sub cmdBrowseOutGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseOutGDB.Click
        If txtOpenPath.Text <> "" Then gm_startBrowseLoc = txtOpenPath.Text Else _
        If FSO.FolderExists(GetLastBrowseLocation) Then gm_startBrowseLoc = GetLastBrowseLocation() Else gm_startBrowseLoc = GetTempDirectory()

        ' On success the handler reads the picked location back from gm_startBrowseLoc, keeping
        ' only the file-name part for the database box.
        If Dialogs_BrowseToPickData(gm_startBrowseLoc, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) Then
            txtOutGDB.Text = FileName(gm_startBrowseLoc, False)
        End If
    End Sub

	Private Sub cmdBrowseRasterGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseRasterGDB.Click
        If txtOpenPath.Text <> "" Then gm_startBrowseLoc = txtOpenPath.Text Else _
        If FSO.FolderExists(GetLastBrowseLocation) Then gm_startBrowseLoc = GetLastBrowseLocation() Else gm_startBrowseLoc = GetTempDirectory()

        If Dialogs_BrowseToPickData(gm_startBrowseLoc, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) Then
            txtRasterGDB.Text = FileName(gm_startBrowseLoc, False)
            ' Picking the raster database also moves the project path to that database's folder,
            ' which in turn renames the output database through TextChanged.
            txtOpenPath.Text = FileDir(gm_startBrowseLoc)
        End If
        frmProjectNewForm.txtSWATGDB.Focus()
    End Sub

    Private Sub cmdBrowseSwatGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseSwatGDB.Click
        If txtOpenPath.Text <> "" Then gm_startBrowseLoc = txtOpenPath.Text Else _
        If FSO.FolderExists(GetLastBrowseLocation) Then gm_startBrowseLoc = GetLastBrowseLocation() Else gm_startBrowseLoc = GetTempDirectory()

        If Dialogs_BrowseToPickData(gm_startBrowseLoc, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) Then
            txtSWATGDB.Text = gm_startBrowseLoc
        End If

        ' The copy inside the ArcSWAT installation folder is refused by clearing the box, so the
        ' user has to pick another one.
        If txtSWATGDB.Text = strSWATAppPath & "Databases\SWAT2012.mdb" Then MsgBox("You must choose a SWAT2012.mdb database that is not contained within the ArcSWAT installation folder due to permission constraints.", MsgBoxStyle.Information, "ArcSWAT") : txtSWATGDB.Text = ""

    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo ErrHandler

        ' Also records the setup as not dirty in gxdic, so that state outlives the form.
        frmProjectNewForm.Close()

        'set project setup is dirty to false
        saveVariantToDictionary(gxdic, mshPersist.ePST_ProjectSetupIsDirty, False)

        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & CStr(Err.Number))
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        ' The SWAT database box is not checked here; only the three names that SetupDirStruct
        ' needs to build the folders are required.
        If txtOpenPath.Text = "" Or txtOutGDB.Text = "" Or txtRasterGDB.Text = "" Then
            MsgBox("Please specify project directory, spatial output database," & vbCrLf & _
                   "and raster storage database names.", MsgBoxStyle.Critical, "ArcSWAT")
            Exit Sub
        End If

        ' The path, the separator and the database name together must be at most 125 characters;
        ' for example, a 115-character path plus "\" plus "Output.mdb" gives 126 and is rejected.
        If Len(txtOpenPath.Text & "\" & txtOutGDB.Text) >= 126 Then
            MsgBox("The path name to your project is too long. The combined length of the project path and project GDB must be less than 127 characters.", MsgBoxStyle.Critical, "ArcSWAT")
            Exit Sub
        End If

        ' The form is hidden while SetupDirStruct works and shown again only if it reports
        ' failure, so the user can correct the names.
        frmProjectNewForm.Hide()

        ' Left keeps everything up to and including the dot of ".mdb", so "Output.mdb" becomes
        ' "Output." plus "mxd", giving "Output.mxd" in the project folder.
        Dim strmxdfile As String = txtOpenPath.Text & "\" & Strings.Left(txtOutGDB.Text, InStrRev(txtOutGDB.Text, ".mdb")) & "mxd"

        If SetupDirStruct(m_pApp, txtOpenPath.Text, txtOutGDB.Text, txtRasterGDB.Text, txtSWATGDB.Text) = False Then
            frmProjectNewForm.Show()
            Exit Sub
        End If

        '-----Set Relative path TRUE to find geodatabase relatively

        m_pMxDoc = m_pApp.Document
        ' Relative paths are switched on before the save, so the saved document finds its
        ' databases relative to its own folder.
        m_pMxDoc.RelativePaths = True

        m_pApp.SaveDocument(strmxdfile)

        'now we have complete information to set up project data struct
        MsgBox("Project setup is done.", MsgBoxStyle.Information, "ArcSWAT")
        frmProjectNewForm.Close()

    End Sub

    Private Sub frmProjectSetUp_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        On Error GoTo Hell

        Exit Sub
Hell:
        HandleError(True, "Form_Activate " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), _
                       Err.Number, Err.Source, Err.Description, _
                       gResponse.Warning, m_ParentHWND)
    End Sub

    Private Sub frmProjectSetUp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo Hell

        m_HelpItem.Text = "Help"
        Me.ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click

        FSO = New Scripting.FileSystemObject

        ' A remembered project path from gxdic takes priority over the last browse location.
        If gxdic.Exists(mshPersist.ePST_txtOpenpath) = True Then
            txtOpenPath.Text = gxdic(mshPersist.ePST_txtOpenpath)
        Else : txtOpenPath.Text = GetLastBrowseLocation()
        End If

        If gxdic.Exists(mshPersist.ePST_txtSWATGDB) = True Then txtSWATGDB.Text = gxdic(mshPersist.ePST_txtSWATGDB)
        If gxdic.Exists(mshPersist.ePST_txtOutGDB) = True Then txtOutGDB.Text = gxdic(mshPersist.ePST_txtOutGDB)

        Layer_deleteInvalidLayer(m_pApp)

        ' Setting the path first fires TextChanged and produces "Set Project Path.mdb", so the
        ' output name must be assigned after it to end up as "Output.mdb".
        txtOpenPath.Text = "Set Project Path"
        txtOutGDB.Text = "Output.mdb"
        txtRasterGDB.Text = "RasterStore.mdb"

        Exit Sub
Hell:
        HandleError(True, "Form_Load " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), _
                       Err.Number, Err.Source, Err.Description, _
                       gResponse.Warning, m_ParentHWND)
    End Sub

    Private Sub frmProjectSetUp_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The incoming Cancel value is copied and written back at ok, so the error path leaves the
        ' close decision unchanged.
        Dim Cancel As Short = eventArgs.Cancel

        On Error GoTo Hell

        If helpwin IsNot Nothing Then
            ' noclose is cleared before closing; it is the same flag m_HelpItem_Click checks when
            ' deciding whether to reuse the help window.
            helpwin.noclose = False
            helpwin.Close()
        End If

        GoTo ok

Hell:
        ErrHandler(Err.Number, Err.Description, "frmMain", "From_QueryUnload")
ok:
        eventArgs.Cancel = Cancel

    End Sub

    Private Sub frmProjectSetUp_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Closed
        ' Releases the file-system helper and the ArcMap application reference held by this form.
        FSO = Nothing
        m_pApp = Nothing
        m_strFCN = ""
    End Sub

    Private Sub txtOutGDB_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtOutGDB.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        On Error GoTo Hell

        ' Key code 13 is Enter, so pressing Enter in the output name box acts like clicking OK.
        If KeyCode = 13 Then
            Call cmdOK_Click(cmdOk, New System.EventArgs())
        End If

        Exit Sub
Hell:
        HandleError(True, "txtOutGDB_KeyDown " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), _
                       Err.Number, Err.Source, Err.Description, _
                       gResponse.Warning, m_ParentHWND)
    End Sub

    Private Sub txtOpenPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOpenPath.TextChanged
        ' Uses the last path segment as the database name, for example "C:\Work\Basin1" gives
        ' "Basin1.mdb"; a path with no backslash uses the whole text.
        txtOutGDB.Text = Strings.Right(txtOpenPath.Text, Len(txtOpenPath.Text) - InStrRev(txtOpenPath.Text, "\")) & ".mdb"
    End Sub

    Private Sub m_HelpItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If frmHelpFormCmd IsNot Nothing Then frmHelpFormCmd.Close()
        ' The existing help window is reused only when it exists and its noclose flag is still
        ' True; otherwise a new one is created.
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        ElseIf helpwin.noclose = False Then
            helpwin = New frmHelpMain
        End If
        helpwin.BringToFront()
        helpwin.Show()
        ' Help always opens at page 1 of the document.
        helpwin.ASPDF_WD.setCurrentPage(1)
    End Sub

    Private Sub frmProjectSetUp_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Each time the mouse enters, the menu is rebuilt so it holds just this form's help item,
        ' labelled for creating a new project.
        Me.ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Create New Project"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_04_02_01"
        Me.ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub
End Class
