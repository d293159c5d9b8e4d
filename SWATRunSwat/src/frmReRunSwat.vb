' Lets the user pick a scenario that holds an auto-calibration result, store a chosen calibration
' mode in that scenario's cio table, rewrite the cio text file and re-run the SWAT executable in
' the scenario's AutoCal folder. Load fills the scenario list, and a selection opens the scenario
' database and sets the paths. Choosing an option enables Write, which updates the table, prints
' the file and enables Run. The connection, paths and run flag are shared module variables from
' mRunSwat_Variables, so a scenario must be selected before Write and Write must run before Run.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports Scripting
Imports SWAT_InputFileGen
Imports SWAT_InputFileGen.mPrintInputFiles2005


Imports SWAT_RunSwat.mRunSwat_Variables
Namespace SWAT_RunSwat
Public Class frmReRunSwat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are rebuilt on every Write click and hold only the freshly re-read cio table.
    ''' </summary>
    Public dsSwatInput As DataSet
    Public tbCio As DataTable
    Public adpCio As OleDb.OleDbDataAdapter
    Public cmdCio As OleDb.OleDbCommand
    Public cmdUpdateCio As OleDb.OleDbCommand
    Private m_strHelpItem As String = ""
    ''' <summary>
    ''' A single menu item is reused, and its text is replaced whenever the mouse enters the form.
    ''' </summary>
    Private m_HelpItem As New MenuItem
    Private m_HelpItemLoc As String = ""

#Region " Windows Form Designer generated code "

    Private Sub frmReRunSwat_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'add help context menu item
        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click

        Dim fsoFolders As Scripting.Folders
        Dim fsoFolder As Scripting.Folder
        Dim fsoFolder2 As Scripting.Folder
        Dim fso As New Scripting.FileSystemObject
        ' Only subfolders of Scenarios other than Default that contain AutoCal\bestpar.out are
        ' listed, so every listed scenario has a calibration result.
        fsoFolder = fso.GetFolder(m_wsnProject & "\Scenarios\")
        fsoFolders = fsoFolder.SubFolders
        For Each fsoFolder2 In fsoFolders
            If fsoFolder2.Name <> "Default" Then
                If fso.FileExists(m_wsnProject & "\Scenarios\" & fsoFolder2.Name & "\TxtInOut\AutoCal\bestpar.out") Then
                    lstSims.Items.Add(fsoFolder2.Name)
                End If
            End If
        Next fsoFolder2
    End Sub
#End Region

    Private Sub cmdWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWrite.Click
        If optBest.Checked = True Then
            ' Best maps to 4, Good to 5 and any other case (Uncertainty) to 6. With no WHERE
            ' clause, every row of cio gets the value.
            cmdUpdateCio = New OleDb.OleDbCommand("UPDATE cio SET iclb = " & 4, cnSwatInput)
        ElseIf optGood.Checked = True Then
            cmdUpdateCio = New OleDb.OleDbCommand("UPDATE cio SET iclb = " & 5, cnSwatInput)
        Else
            cmdUpdateCio = New OleDb.OleDbCommand("UPDATE cio SET iclb = " & 6, cnSwatInput)
        End If
        cmdUpdateCio.CommandTimeout = 30
        cmdUpdateCio.ExecuteNonQuery()

        ' The table is re-read after the update so that the printed file carries the new iclb
        ' value.
        cmdCio = New OleDb.OleDbCommand("SELECT * FROM cio;", cnSwatInput)
        cmdCio.CommandTimeout = 30
        adpCio = New OleDb.OleDbDataAdapter
        adpCio.SelectCommand = cmdCio
        dsSwatInput = New DataSet()
        adpCio.Fill(dsSwatInput, "tblCio")
        tbCio = dsSwatInput.Tables("tblCio")
        ' The file goes to the AutoCal folder of the selected scenario, set when the selection
        ' changed.
        PrintCioFile(tbCio, strSimText, "User Choice")
        ' Run becomes available only after a cio file has been written.
        cmdRun.Enabled = True
    End Sub

    Private Sub lstSims_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSims.SelectedValueChanged
        If (lstSims.SelectedItem <> "") Then grpReRun.Enabled = True Else grpReRun.Enabled = False
        ' Both paths come from the selected scenario name. The database file name is taken from
        ' m_wsnOutGDB through FileName.
        strSimDBase = m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TablesIn\" & FileName(m_wsnOutGDB, False)
        strSimText = m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\AutoCal\"
        ' The connection opened here is the one Write uses and Cancel closes.
        cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strSimDBase)
        cnSwatInput.Open()
    End Sub

    ''' <summary>
    ''' Each option handler unchecks the other two itself, which keeps at most one mode selected,
    ''' and enables Write once any mode is chosen.
    ''' </summary>
    Private Sub optBest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBest.CheckedChanged
        If optBest.Checked = True Then
            optGood.Checked = False
            optUncertainty.Checked = False
            cmdWrite.Enabled = True
        End If
    End Sub

    Private Sub optGood_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGood.CheckedChanged
        If optGood.Checked = True Then
            optBest.Checked = False
            optUncertainty.Checked = False
            cmdWrite.Enabled = True
        End If
    End Sub

    Private Sub optUncertainty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUncertainty.CheckedChanged
        If optUncertainty.Checked = True Then
            optBest.Checked = False
            optGood.Checked = False
            cmdWrite.Enabled = True
        End If
    End Sub

    Private Sub cmdRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRun.Click
        Dim SwatRun As Process
        Dim SwatAppName As String
        SwatAppName = strSWATAppPath & "swat2009.exe"
        ''''Swat Application Name'
        ChDir(strSimText)
        ' The started process inherits the current directory set just above, so SWAT works on the
        ' files in the AutoCal folder. WaitForExit blocks the form until it ends.
        SwatRun = System.Diagnostics.Process.Start(SwatAppName)
        SwatRun.WaitForExit()
        Cursor.Current = Cursors.WaitCursor

        ' An exit code of 0 is treated as success and is the only case that sets bSwatRun.
        If SwatRun.ExitCode = 0 Then
            MsgBox("SWAT run successful.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ArcSWAT")
            bSwatRun = True
        Else
            MsgBox("SWAT run NOT successful.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ArcSWAT")
        End If
        ' The working directory is restored to the project folder whatever the outcome.
        ChDir(m_wsnProject)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'cancel form - end macro
        On Error Resume Next
        ' Errors are ignored here, for example when no scenario was ever selected and the
        ' connection is Nothing.
        cnSwatInput.Close()
        On Error GoTo 0
        frmReRunSwatForm.Close()
    End Sub

    Private Sub m_HelpItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A new help window is made when none exists or when the current one's noclose flag is not
        ' True, and it is then shown at page 1.
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        ElseIf (helpwin.noclose <> True) Then
            helpwin = New frmHelpMain
        End If
        With helpwin
            .BringToFront()
            .Show()
            .ASPDF_WD.setCurrentPage(1)
        End With
    End Sub

    Private Sub frmReRunSwat_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' The menu is cleared before the item is re-added, so it never holds duplicate help
        ' entries.
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Re-Run Calibrated SWAT"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_14_06"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    Private Sub frmReRunSwat_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not helpwin Is Nothing Then
            ' The noclose flag is cleared before closing the help window.
            helpwin.noclose = False
            helpwin.Close()
        End If
    End Sub

End Class
End Namespace
