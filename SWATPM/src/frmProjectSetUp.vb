' Collects the settings for a new SWAT project in ArcMap (a project folder, an output database
' name, a raster database name and a SWAT database path), then builds the project's folders and
' saves the map document. The browse buttons share one rule for where the folder dialog starts,
' and any change to the project folder rewrites the output database name. OK checks the required
' fields, calls SetupDirStruct and saves an .mxd with relative paths through the application
' handed in by init, so init must run before OK. A context menu on the form opens help at this
' form's section.
Namespace SWAT_PM
Friend Class frmProjectSetUp
    Inherits System.Windows.Forms.Form
    Private Shared m_vb6FormDefInstance As frmProjectSetUp
    Private Shared m_InitializingDefInstance As Boolean
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Private m_pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private m_strFCN As String
    Private FSO As Scripting.FileSystemObject

    Private Const c_sModuleFileName As String = "SWAT PM"

    Private m_ParentHWND As Integer
    Private m_strHelpItem As String = ""
    Private m_HelpItem As New MenuItem
    Private m_HelpItemLoc As String = ""

    ''' <summary>
    ''' Returns a single shared form, creating a new one on first use or after the previous one was
    ''' disposed; m_InitializingDefInstance is True only while that constructor runs.
    ''' </summary>
    Public Shared Property DefInstance() As frmProjectSetUp
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmProjectSetUp
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmProjectSetUp)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the ArcMap application that cmdOK_Click later uses to read and save the document.
    ''' </summary>
    Public Sub init(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        On Error GoTo ErrorHandler
        m_pApp = pApp
        Exit Sub

ErrorHandler:
        HandleError(True, "init " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)

    End Sub

    Private Sub cmdBrowseOpenPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseOpenPath.Click
        'browse a folder as a project main directory
    If txtOpenPath.Text <> "" Then '' use folder shown in txtOpenPath
            gm_startBrowseLoc = txtOpenPath.Text
        Else
            If FSO.FolderExists(GetLastBrowseLocation) Then
                gm_startBrowseLoc = GetLastBrowseLocation()
            Else
                gm_startBrowseLoc = GetTempDirectory()
            End If
        End If
        txtOpenPath.Text = Dialogs_BrowseForBasicFolder_Path(gm_startBrowseLoc, 0)

End Sub


    Private Sub cmdBrowseOutGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseOutGDB.Click
        If txtOpenPath.Text <> "" Then '' use folder shown in txtOpenPath
            gm_startBrowseLoc = txtOpenPath.Text
        Else
            If FSO.FolderExists(GetLastBrowseLocation()) Then
                gm_startBrowseLoc = GetLastBrowseLocation()
            Else
                gm_startBrowseLoc = GetTempDirectory()
            End If
        End If
        ' On success only the name part of gm_startBrowseLoc goes into the output database box.
        If Dialogs_BrowseToPickData(gm_startBrowseLoc, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) Then
            txtOutGDB.Text = FileName(gm_startBrowseLoc, False)
        End If

    End Sub

    Private Sub cmdBrowseRasterGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseRasterGDB.Click
        If txtOpenPath.Text <> "" Then '' use folder shown in txtOpenPath
            gm_startBrowseLoc = txtOpenPath.Text
        Else
            If FSO.FolderExists(GetLastBrowseLocation()) Then
                gm_startBrowseLoc = GetLastBrowseLocation()
            Else
                gm_startBrowseLoc = GetTempDirectory()
            End If
        End If
        If Dialogs_BrowseToPickData(gm_startBrowseLoc, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) Then
            txtRasterGDB.Text = FileName(gm_startBrowseLoc, False)
            ' Writing the project folder fires txtOpenPath_TextChanged, which overwrites txtOutGDB
            ' with that folder's name plus .mdb.
            txtOpenPath.Text = FileDir(gm_startBrowseLoc)
        End If
        frmProjectNewForm.txtSWATGDB.Focus()

    End Sub

    Private Sub cmdBrowseSwatGDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseSwatGDB.Click
        If txtOpenPath.Text <> "" Then '' use folder shown in txtOpenPath
            gm_startBrowseLoc = txtOpenPath.Text
        Else
            If FSO.FolderExists(GetLastBrowseLocation) Then
                gm_startBrowseLoc = GetLastBrowseLocation()
            Else
                gm_startBrowseLoc = GetTempDirectory()
            End If
        End If
        If Dialogs_BrowseToPickData(gm_startBrowseLoc, mshDATATYPE_OPENLAYER.eGDB_mshDATATYPE_OPENLAYER) Then
            ' Unlike the other two databases, the full picked path is kept here, not just its
            ' name.
            txtSWATGDB.Text = gm_startBrowseLoc
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo ErrorHandler
        frmProjectNewForm.Close()
        ' Records in gxdic that the setup has no pending changes.
        saveVariantToDictionary(gxdic, mshPersist.ePST_ProjectSetupIsDirty, False)
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description, , "Error Number: " & CStr(Err.Number))
    End Sub


    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        ' The SWAT database box is not checked, so it may be empty when passed on.
        If txtOpenPath.Text = "" Or txtOutGDB.Text = "" Or txtRasterGDB.Text = "" Then
            MsgBox("Please specify project directory, spatial output database," & vbCrLf & "and raster storage database names.", MsgBoxStyle.Critical, "ArcSWAT")
            Exit Sub
        End If
        ' The form is hidden while the directory structure is built and shown again if
        ' SetupDirStruct fails, so the user can correct the inputs.
        frmProjectNewForm.Hide()

        ' Swaps the .mdb extension for mxd: for "MyWatershed.mdb" InStrRev gives 12, Left keeps
        ' "MyWatershed." and the result is "<folder>\MyWatershed.mxd"; a name without ".mdb" gives
        ' 0 and the file becomes "<folder>\mxd".
        Dim strNewSetupFilename As String = txtOpenPath.Text & "\" & Strings.Left(txtOutGDB.Text, InStrRev(txtOutGDB.Text, ".mdb")) & "mxd"
        If Not SetupDirStruct(m_pApp, (txtOpenPath.Text), (txtOutGDB.Text), (txtRasterGDB.Text), (txtSWATGDB.Text)) Then
            frmProjectNewForm.Show()
            Exit Sub
        End If

        'set relative path save
        m_pMxDoc = m_pApp.Document
        ' Must be set before SaveDocument so the saved document stores relative paths.
        m_pMxDoc.RelativePaths = True
        'save as swatsetupfilename
        m_pApp.SaveDocument(strNewSetupFilename)

        MsgBox("Project setup is done.", MsgBoxStyle.Information, "ArcSWAT")
        frmProjectNewForm.Close()
    End Sub

    Private Sub frmProjectSetUp_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error GoTo ErrorHandler
        Exit Sub

ErrorHandler:
        HandleError(True, "Form_Activate " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)

    End Sub

    Private Sub frmProjectSetUp_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancel is copied out and written back unchanged, so closing always goes ahead, even
        ' after an error.
        Dim Cancel As Boolean = eventArgs.Cancel
        On Error GoTo ErrorHandler
        frmProjectNewForm.Close()
        ' The help window is closed together with this form; noclose is cleared first.
        If Not helpwin Is Nothing Then
            helpwin.noclose = False
            helpwin.Close()
        End If

        GoTo cleanup

ErrorHandler:
        ErrHandler(Err.Number, Err.Description, "frmMain", "From_QueryUnload", "")

cleanup:
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmProjectSetUp_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Drops the references held by the closed form.
        FSO = Nothing
        m_pApp = Nothing
        m_strFCN = ""
    End Sub

    Private Sub txtOpenPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOpenPath.TextChanged
        ' Derives the output database name from the last folder in the path: "C:\Proj\MyWatershed"
        ' has its last "\" at 8 of 19 characters, so the right 11 give "MyWatershed.mdb"; with no
        ' "\" the whole text is used.
        txtOutGDB.Text = Strings.Right(txtOpenPath.Text, Len(txtOpenPath.Text) - InStrRev(txtOpenPath.Text, "\")) & ".mdb"
    End Sub

    Private Sub m_HelpItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not frmHelpFormCmd Is Nothing Then
            frmHelpFormCmd.Close()
        End If
        ' An existing help window is reused only while its noclose flag is True; otherwise a new
        ' one is made.
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        ElseIf helpwin.noclose = False Then
            helpwin = New frmHelpMain
        End If
        helpwin.BringToFront()
        helpwin.Show()
        ' Jumps to the section name set in MouseEnter.
        helpwin.ASPDF_WD.setNamedDest(m_HelpItemLoc)
    End Sub

    Private Sub frmProjectSetUp_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' The menu is cleared before the help item is added, so repeated mouse entries do not add
        ' the same item twice.
        ContextMenu1.MenuItems.Clear()

        m_strHelpItem = "Get Help: Create New Project"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_04_02_01"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub
End Class
End Namespace
