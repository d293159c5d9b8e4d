Imports OleDb
Imports SWAT_InputFileGen

Namespace SWAT_RunSwat
''' <summary>
''' Run SWAT: the simulation period and printout settings go into the project's cio table and
''' file.cio (Setup SWAT Run); Run SWAT starts the model program in the Default TxtInOut folder.
''' </summary>
Public Class frmRunSwat

    Public dsSwatInput As DataSet
    Public tbCio As DataTable
    Public adpCio As OleDbDataAdapter
    Public cmdCio As OleDbCommand
    Public cmdUpdateCio As OleDbCommand
    Dim m_strHelpItem As String = ""
    Dim m_HelpItem As New MenuItem
    Dim m_HelpItemLoc As String = ""

    Private Sub frmRunSwat_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click

        ' Make SWAT_Input.mdb connection
        cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
        cnSwatInput.Open()

        ' the period and printout written by Write All (cio table)
        Call ReadCio()
        Dim pRow As DataRow = tbCio.Rows(0)
        ' IDAF is a day of the year counted from 1, so it is added to 1 January less one day; for
        ' example IYR 2000 with IDAF 32 gives 1 February 2000.
        dtpStart.Value = New Date(pRow("IYR"), 1, 1).AddDays(pRow("IDAF") - 1)
        ' The last year is IYR + NBYR - 1; for example IYR 2000, NBYR 3 and IDAL 365 give 31
        ' December 2002. cmdSetup_Click writes the same fields back from these two pickers.
        dtpEnd.Value = New Date(pRow("IYR") + pRow("NBYR") - 1, 1, 1).AddDays(pRow("IDAL") - 1)
        ' IPRINT 1 selects daily and 2 yearly; any other value, such as 0, shows as monthly,
        ' matching the values cmdSetup_Click writes.
        If pRow("IPRINT") = 1 Then
            optDaily.Checked = True
        ElseIf pRow("IPRINT") = 2 Then
            optYearly.Checked = True
        Else
            optMonthly.Checked = True
        End If
        txtSkip.Text = pRow("NYSKIP")
    End Sub

    ''' <summary>
    ''' Reloads the cio table into a new DataSet each time, so tbCio always reflects what the
    ''' database holds after an update.
    ''' </summary>
    Private Sub ReadCio()
        cmdCio = New OleDbCommand("SELECT * FROM cio;", cnSwatInput)
        cmdCio.CommandTimeout = 30
        adpCio = New OleDbDataAdapter
        adpCio.SelectCommand = cmdCio
        dsSwatInput = New DataSet()
        adpCio.Fill(dsSwatInput, "tblCio")
        tbCio = dsSwatInput.Tables("tblCio")
    End Sub

    Private Sub cmdSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetup.Click
        Dim intPrint As Integer
        If optDaily.Checked Then
            intPrint = 1
        ElseIf optYearly.Checked Then
            intPrint = 2
        Else
            intPrint = 0
        End If

        ' NBYR counts the calendar years from the first to the last day; IDAF and IDAL are their julian days
        cmdUpdateCio = New OleDbCommand("UPDATE cio SET NBYR = ?, IYR = ?, IDAF = ?, IDAL = ?, IPRINT = ?, NYSKIP = ?;", cnSwatInput)
        ' For example, 1 February 2000 to 31 December 2002 gives NBYR 3, IDAF 32 and IDAL 365. The
        ' UPDATE has no WHERE clause, so every cio row gets these values.
        cmdUpdateCio.Parameters.AddWithValue("NBYR", dtpEnd.Value.Year - dtpStart.Value.Year + 1)
        cmdUpdateCio.Parameters.AddWithValue("IYR", dtpStart.Value.Year)
        cmdUpdateCio.Parameters.AddWithValue("IDAF", dtpStart.Value.DayOfYear)
        cmdUpdateCio.Parameters.AddWithValue("IDAL", dtpEnd.Value.DayOfYear)
        cmdUpdateCio.Parameters.AddWithValue("IPRINT", intPrint)
        ' Val turns text that is not a number into 0, so an empty or invalid skip entry is stored
        ' as 0 years.
        cmdUpdateCio.Parameters.AddWithValue("NYSKIP", CInt(Val(txtSkip.Text)))
        cmdUpdateCio.ExecuteNonQuery()

        ' file.cio is written again from the updated table
        Call ReadCio()
        ' tbCio was just reloaded, so file.cio in the Default TxtInOut folder is printed from the
        ' updated values, not the ones read at load.
        mPrintInputFiles2005.PrintCioFile(tbCio, m_wsnTextInOut & "\", "Default")

        ' Run stays disabled until the setup has written file.cio.
        cmdRun.Enabled = True
        MsgBox("SWAT run setup completed.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Private Sub cmdRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRun.Click
        Dim SwatRun As Process
        Dim SwatAppName As String
        SwatAppName = strSWATAppPath & "swat2012.exe"
        ' The model is started without a working directory of its own, so it runs in the current
        ' directory; this ChDir makes that the Default TxtInOut folder.
        ChDir(m_wsnTextInOut)
        Cursor.Current = Cursors.WaitCursor
        ' Started after ChDir, so the model works in the Default TxtInOut folder; its messages
        ' are kept for the failure report.
        Dim pStart As New ProcessStartInfo(SwatAppName)
        pStart.UseShellExecute = False
        pStart.RedirectStandardOutput = True
        SwatRun = Process.Start(pStart)
        ' Standard output is read to the end before waiting for exit, so the model cannot block on
        ' a full output pipe while this form waits.
        Dim strOut As String = SwatRun.StandardOutput.ReadToEnd()
        SwatRun.WaitForExit()
        Cursor.Current = Cursors.Default
        ' The current directory is set back to the project folder whatever the run's outcome.
        ChDir(m_wsnProject)

        ' Only exit code 0 counts as success; then MasterProgress is marked and bSwatRun is set,
        ' otherwise the captured output is shown.
        If SwatRun.ExitCode = 0 Then
            Dim cmdMaster As New OleDbCommand("UPDATE MasterProgress SET DoneModelRun = 1;", cnSwatInput)
            cmdMaster.ExecuteNonQuery()
            bSwatRun = True
            MsgBox("SWAT run successful.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ArcSWAT")
        Else
            MsgBox("SWAT run NOT successful." & vbCrLf & strOut, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ArcSWAT")
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closes the connection opened in frmRunSwat_Load before the form closes.
        cnSwatInput.Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reuses the open help window while its noclose flag is set and creates a new one otherwise,
    ''' always showing page 1.
    ''' </summary>
    Private Sub m_HelpItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        ElseIf Not helpwin.noclose Then
            helpwin = New frmHelpMain
        End If
        helpwin.BringToFront()
        helpwin.Show()
        helpwin.ASPDF_WD.setCurrentPage(1)
    End Sub

    ''' <summary>
    ''' Rebuilds the context menu so its help item is captioned for Run SWAT.
    ''' </summary>
    Private Sub frmRunSwat_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Run SWAT"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_14_01"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    ''' <summary>
    ''' Clears noclose before closing the help window, so the next help request creates a new one.
    ''' </summary>
    Private Sub frmRunSwat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If helpwin IsNot Nothing Then
            helpwin.noclose = False
            helpwin.Close()
        End If
    End Sub

End Class
End Namespace
