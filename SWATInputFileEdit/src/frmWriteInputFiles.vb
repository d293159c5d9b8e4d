' Lets the user pick input file types from a list and regenerates each chosen one from database
' tables. Load opens two Jet OLE DB connections, cnSwatInput on the path in m_wsnOutGDB and
' cnSwatParam on m_wsnSwatGDB. The OK handler first loads the tables that several entries share.
' It then walks the selected entries, filling a DataTable for each and handing it to the matching
' Print or Write routine. Per-entry tables are set to Nothing after writing. Both connections are
' closed when the form closes, and an open help window is closed with it.
Imports OleDb
Imports SWAT_InputFileGen

Namespace SWAT_InputFileEdit
Public Class frmWriteInputFiles
    Inherits System.Windows.Forms.Form

    Dim dsSwatInput As DataSet
    ''' <summary>
    ''' One adapter serves every read from cnSwatInput: each read swaps in a new SelectCommand and
    ''' fills a fresh DataTable, so no rows carry over between reads.
    ''' </summary>
    Dim adpSwatInput As OleDbDataAdapter
    Dim cbSwatInput As OleDbCommandBuilder
    Dim cmdSwatInput As OleDbCommand

    ''' <summary>
    ''' Most of these tables are filled and released inside a single selection branch; tbBsn, tbLup
    ''' and tbLupList are instead loaded once per OK click, before the selection loop runs.
    ''' </summary>
    Dim tbSub, tbMgt1, tbMgt2, tbOps, tbWus As DataTable
    Dim tbRte, tbHru, tbGw, tbWgn, tbPnd, tbLid, tbSwq As DataTable
    Dim tbSol, tbBsn, tbWwq, tbChm, tbRes, tbSeptWq As DataTable
    Dim tbSep, tbLup, tbLupList As DataTable

    Dim dsSwatDbInput As DataSet
    ''' <summary>
    ''' Adapter for reads through cnSwatParam, reused in the same swap-the-command way as the input
    ''' adapter.
    ''' </summary>
    Dim adpSwatDBInput As OleDbDataAdapter
    Dim cbSwatDbInput As OleDbCommandBuilder
    Dim cmdSwatDbInput As OleDbCommand
    ''' <summary>
    ''' Filled on every OK click whether or not a matching .dat entry is selected, because the .dat
    ''' branches print these tables without reading them again.
    ''' </summary>
    Dim tbCrop, tbUrban, tbPest, tbFert, tbTill As DataTable

#Region "Get Help Context Menu"
    ''' <summary>
    ''' The help menu item is one shared object: MouseEnter rewrites its text and section key, while
    ''' the Click handler added in Load stays attached to it.
    ''' </summary>
    Dim m_strHelpItem As String = ""
    Dim m_HelpItem As New MenuItem
    Dim m_HelpItemLoc As String = ""

#End Region

    ''' <summary>
    ''' Loads the shared tables, then rewrites each selected file type in list order; a failed ops
    ''' or sep read, or a sep table of the wrong layout, ends the whole handler early.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim i As Integer

        ' Makes sure both connections are open before the reads below, whatever state they were
        ' left in after Load.
        If cnSwatInput.State = ConnectionState.Closed Then cnSwatInput.Open()
        If cnSwatParam.State = ConnectionState.Closed Then cnSwatParam.Open()

        ' Called before any Print or Write routine in the loop runs.
        SetTxtInOutPath()

        ' The bsn table is read here rather than in its branch, because the .Bsn case prints tbBsn
        ' directly.
        cmdSwatInput = New OleDbCommand("SELECT * FROM bsn;", cnSwatInput)
        cmdSwatInput.CommandTimeout = 30
        adpSwatInput = New OleDbDataAdapter
        adpSwatInput.SelectCommand = cmdSwatInput
        tbBsn = New DataTable
        adpSwatInput.Fill(tbBsn)

        Dim dtStartOutput, dtEndOutput As Date

        Try
            ' If lup or its query fails, the exception is swallowed so the remaining tables still
            ' load; the .Lup branch guards its own use with a Try and a row check.
            cmdSwatInput = New OleDbCommand("SELECT * FROM lup ORDER BY IYEAR, MO, IDAY, FNAM, SUBBASIN, HRU;", cnSwatInput)
            cmdSwatInput.CommandTimeout = 30
            adpSwatInput.SelectCommand = cmdSwatInput
            tbLup = New DataTable
            adpSwatInput.Fill(tbLup)

            ' Collapses lup to one row per distinct IYEAR, MO, IDAY and FNAM combination, in date
            ' order; for example, three rows with the same date and FNAM but different HRUs become
            ' one row here, while tbLup keeps all three.
            cmdSwatInput = New OleDbCommand("SELECT IYEAR, MO, IDAY, FNAM FROM lup GROUP BY IYEAR, MO, IDAY, FNAM ORDER BY IYEAR, MO, IDAY, FNAM;", cnSwatInput)
            cmdSwatInput.CommandTimeout = 30
            adpSwatInput.SelectCommand = cmdSwatInput
            tbLupList = New DataTable
            adpSwatInput.Fill(tbLupList)
        Catch ex As Exception
        End Try

        ' The parameter connection is closed and rebuilt on the same m_wsnSwatGDB path before the
        ' parameter tables are read.
        cnSwatParam.Close()
        cnSwatParam = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnSwatGDB)
        cnSwatParam.Open()

        ' Each parameter table is sorted by its own number column (ICNUM, IUNUM, IPNUM, IFNUM,
        ' ITNUM) so that its rows reach the print routines in that order.
        cmdSwatDBInput = New OleDbCommand("SELECT * FROM crop ORDER BY ICNUM;", cnSwatParam)
        cmdSwatDBInput.CommandTimeout = 30
        adpSwatDBInput = New OleDbDataAdapter
        adpSwatDBInput.SelectCommand = cmdSwatDBInput
        tbCrop = New DataTable
        adpSwatDBInput.Fill(tbCrop)

        cmdSwatDBInput = New OleDbCommand("SELECT * FROM urban ORDER BY IUNUM;", cnSwatParam)
        cmdSwatDBInput.CommandTimeout = 30
        adpSwatDBInput.SelectCommand = cmdSwatDBInput
        tbUrban = New DataTable
        adpSwatDBInput.Fill(tbUrban)

        cmdSwatDBInput = New OleDbCommand("SELECT * FROM pest ORDER BY IPNUM;", cnSwatParam)
        cmdSwatDBInput.CommandTimeout = 30
        adpSwatDBInput.SelectCommand = cmdSwatDBInput
        tbPest = New DataTable
        adpSwatDBInput.Fill(tbPest)

        cmdSwatDBInput = New OleDbCommand("SELECT * FROM fert ORDER BY IFNUM;", cnSwatParam)
        cmdSwatDBInput.CommandTimeout = 30
        adpSwatDBInput.SelectCommand = cmdSwatDBInput
        tbFert = New DataTable
        adpSwatDBInput.Fill(tbFert)

        cmdSwatDBInput = New OleDbCommand("SELECT * FROM till ORDER BY ITNUM;", cnSwatParam)
        cmdSwatDBInput.CommandTimeout = 30
        adpSwatDBInput.SelectCommand = cmdSwatDBInput
        tbTill = New DataTable
        adpSwatDBInput.Fill(tbTill)

        'New tables "Septic"
        cmdSwatDBInput = New OleDbCommand("SELECT * FROM SEPTWQ ORDER BY IST;", cnSwatParam)
        cmdSwatDBInput.CommandTimeout = 30
        adpSwatDBInput.SelectCommand = cmdSwatDBInput
        tbSeptWq = New DataTable
        adpSwatDBInput.Fill(tbSeptWq)

        ' Fixed start and end bounds handed unchanged to WriteRES and WritePP.
        dtStartOutput = CDate("1/1/1000")
        dtEndOutput = CDate("1/1/3001")

        ' Each selected entry's text must match a Case label exactly; an entry that matches no
        ' label is passed over without error.
        For i = 0 To lstFiles.SelectedItems.Count - 1
            Select Case lstFiles.SelectedItems(i)
                Case ".Sol" 'SOL
                    cmdSwatInput = New OleDbCommand("SELECT * FROM sol ORDER BY SUBBASIN, HRU;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbSol = New DataTable
                    adpSwatInput.Fill(tbSol)
                    sb1.Text = "Writing SOL tables ..."
                    PrintSolFile(tbSol)
                    tbSol = Nothing
                    GC.Collect()

                Case ".Wgn" 'WGN
                    cmdSwatInput = New OleDbCommand("SELECT * FROM wgn ORDER BY SUBBASIN;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbWgn = New DataTable
                    adpSwatInput.Fill(tbWgn)
                    sb1.Text = "Writing WGN tables ..."
                    PrintWgnFile(tbWgn)
                    tbWgn = Nothing
                    GC.Collect()

                ' Sub and sno files need the sub, ops and sep tables together; if any of the later
                ' reads fails, Exit Sub leaves the loop, so later selections are skipped and the
                ' final Done message is not shown.
                Case ".Sub/.Sno" 'SUB and SNO
                    cmdSwatInput = New OleDbCommand("SELECT * FROM sub ORDER BY SUBBASIN;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput = New OleDbDataAdapter
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbSub = New DataTable
                    adpSwatInput.Fill(tbSub)
                    Try
                        ' Ops rows are sorted by subbasin, HRU, date and MGT_OP so operations
                        ' reach PrintSubFile grouped per HRU and in time order.
                        cmdSwatInput = New OleDbCommand("SELECT * FROM ops ORDER BY SUBBASIN, HRU, [IYEAR], [MONTH], [DAY], MGT_OP;", cnSwatInput)
                        cmdSwatInput.CommandTimeout = 30
                        adpSwatInput.SelectCommand = cmdSwatInput
                        tbOps = New DataTable
                        adpSwatInput.Fill(tbOps)
                    Catch ex As Exception
                        MsgBox(ex.Message & ": Please write the deafult '.ops' input table to resolve this problem.", MsgBoxStyle.Information, "ArcSWAT")
                        MsgBox("No files were rewritten!", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End Try
                    Try
                        cmdSwatInput = New OleDbCommand("SELECT * FROM sep ORDER BY SUBBASIN, HRU;", cnSwatInput)
                        cmdSwatInput.CommandTimeout = 30
                        adpSwatInput.SelectCommand = cmdSwatInput
                        tbSep = New DataTable
                        adpSwatInput.Fill(tbSep)
                        ' A sep table without the ISEP_OPT column is treated as the wrong layout,
                        ' and the handler stops before anything is written for this entry.
                        If tbSep.Columns.Contains("ISEP_OPT") = False Then
                            MsgBox("The 'SEP' table in your current SWAT project database is not compatible with ArcSWAT 2012.10_2.19 and the latest version of swat2012." & _
                                   "  You must save a copy of your old 'SEP' table, and then re-create the 'SEP' tables from the 'Write Input Tables'/'Write Septic Data' " & _
                                   "menu item  before proceeding. SWAT2012 willnot run unless the 'SEP' table and inputs are updated.", MsgBoxStyle.Information, "ArcSWAT")
                            Exit Sub
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message & ": Please write the deafult '.sep' input table to resolve this problem.", MsgBoxStyle.Information, "ArcSWAT")
                        MsgBox("No files were rewritten!", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End Try
                    sb1.Text = "Writing SUB tables ..."
                    ' PrintSubFile takes the ops and sep tables alongside sub, which is why both
                    ' are loaded and validated first.
                    PrintSubFile(tbSub, tbOps, tbSep)
                    tbSub = Nothing
                    tbOps = Nothing
                    tbSep = Nothing
                    GC.Collect()

                Case ".Hru" 'HRU
                    ' HRU rows are sorted by subbasin and then HRU, which sets the order in which
                    ' PrintHruFile receives them.
                    cmdSwatInput = New OleDbCommand("SELECT * FROM hru ORDER BY SUBBASIN, HRU;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbHru = New DataTable
                    adpSwatInput.Fill(tbHru)
                    sb1.Text = "Writing HRU tables ..."
                    PrintHruFile(tbHru)
                    tbHru = Nothing
                    GC.Collect()

                Case ".Rte" 'RTE
                    cmdSwatInput = New OleDbCommand("SELECT * FROM rte ORDER BY SUBBASIN;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbRte = New DataTable
                    adpSwatInput.Fill(tbRte)
                    sb1.Text = "Writing RTE tables ..."
                    PrintRteFile(tbRte)
                    tbRte = Nothing
                    GC.Collect()

                Case ".Gw" 'GW
                    ' GW rows are keyed per HRU and sorted by subbasin then HRU, like the hru
                    ' table.
                    cmdSwatInput = New OleDbCommand("SELECT * FROM gw ORDER BY SUBBASIN, HRU;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbGw = New DataTable
                    adpSwatInput.Fill(tbGw)
                    sb1.Text = "Writing GW tables ..."
                    PrintGwFile(tbGw)
                    tbGw = Nothing
                    GC.Collect()

                Case ".Wus" 'WUS
                    sb1.Text = "Writing WUS tables ..."
                    ' Water-use rows come one set per subbasin, sorted by SUBBASIN only.
                    cmdSwatInput = New OleDbCommand("SELECT * FROM wus ORDER BY SUBBASIN;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbWus = New DataTable
                    adpSwatInput.Fill(tbWus)
                    PrintWusFile(tbWus)
                    tbWus = Nothing
                    GC.Collect()


                Case ".Mgt" 'MGT
                    sb1.Text = "Writing MGT tables ..."
                    ' The mgt2 operation rows are sorted by HRU and then by date and OP_NUM, while
                    ' the mgt1 rows hold one general row per subbasin and HRU; PrintMGTFile
                    ' receives both.
                    cmdSwatInput = New OleDbCommand("SELECT * FROM mgt2 ORDER BY SUBBASIN, HRU, [YEAR], [MONTH], [DAY], OP_NUM;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbMgt2 = New DataTable
                    adpSwatInput.Fill(tbMgt2)
                    cmdSwatInput = New OleDbCommand("SELECT * FROM mgt1 ORDER BY SUBBASIN, HRU;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbMgt1 = New DataTable
                    adpSwatInput.Fill(tbMgt1)
                    PrintMGTFile(tbMgt1, tbMgt2)
                    tbMgt1 = Nothing
                    tbMgt2 = Nothing
                    GC.Collect()

                Case ".Chm" 'CHM
                    ' CHM rows are sorted by subbasin then HRU before printing.
                    cmdSwatInput = New OleDbCommand("SELECT * FROM chm ORDER BY SUBBASIN, HRU;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbChm = New DataTable
                    adpSwatInput.Fill(tbChm)
                    sb1.Text = "Writing CHM tables ..."
                    PrintChmFile(tbChm)
                    tbChm = Nothing
                    GC.Collect()

                Case ".Pnd" 'PND
                    ' Pond, LID and SWQ rows are read per subbasin, sorted by SUBBASIN.
                    cmdSwatInput = New OleDbCommand("SELECT * FROM pnd ORDER BY SUBBASIN;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbPnd = New DataTable
                    adpSwatInput.Fill(tbPnd)
                    sb1.Text = "Writing PND tables ..."
                    PrintPndFile(tbPnd)
                    tbPnd = Nothing
                    GC.Collect()

                Case ".Lid" 'LID
                    cmdSwatInput = New OleDbCommand("SELECT * FROM lid ORDER BY SUBBASIN;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbLid = New DataTable
                    adpSwatInput.Fill(tbLid)
                    sb1.Text = "Writing LID tables ..."
                    PrintLidFile(tbLid)
                    tbLid = Nothing
                    GC.Collect()

                Case ".Swq" 'SWQ
                    cmdSwatInput = New OleDbCommand("SELECT * FROM swq ORDER BY SUBBASIN;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbSwq = New DataTable
                    adpSwatInput.Fill(tbSwq)
                    sb1.Text = "Writing SWQ tables ..."
                    PrintSwqFile(tbSwq)
                    tbSwq = Nothing
                    GC.Collect()

                Case ".Bsn" 'BSN
                    sb1.Text = "Writing BSN tables ..."
                    ' Uses the bsn table loaded before the loop; it is not released here, since it
                    ' is reused on every OK click.
                    PrintBsnFile(tbBsn)

                Case ".Wwq" 'WWQ
                    ' The wwq read has no ORDER BY, so rows arrive in whatever order the provider
                    ' returns them.
                    cmdSwatInput = New OleDbCommand("SELECT * FROM wwq;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbWwq = New DataTable
                    adpSwatInput.Fill(tbWwq)
                    sb1.Text = "Writing WWQ tables ..."
                    PrintWwqFile(tbWwq)
                    tbWwq = Nothing
                    GC.Collect()

                Case ".Res/.Lwq" 'RES and LWQ
                    ' One res table feeds both PrintResFile and PrintLwqFile; WriteRES between
                    ' them reads through cnSwatInput itself, using the fixed bounds.
                    cmdSwatInput = New OleDbCommand("SELECT * FROM res;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbRes = New DataTable
                    adpSwatInput.Fill(tbRes)
                    sb1.Text = "Writing RES tables ..."
                    PrintResFile(tbRes)
                    ' Runs after PrintResFile and before PrintLwqFile, which both use the same
                    ' tbRes.
                    WriteRES(dtStartOutput, dtEndOutput, cnSwatInput)
                    sb1.Text = "Writing LWQ tables ..."
                    PrintLwqFile(tbRes)
                    tbRes = Nothing
                    GC.Collect()

                ' Writing ops also rewrites the sub files, because PrintSubFile consumes the ops
                ' table; it therefore repeats the sub, ops and sep loading and the abort rules of
                ' the .Sub/.Sno case.
                Case ".Ops" 'OPS and SUB
                    cmdSwatInput = New OleDbCommand("SELECT * FROM sub ORDER BY SUBBASIN;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput = New OleDbDataAdapter
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbSub = New DataTable
                    adpSwatInput.Fill(tbSub)
                    Try
                        cmdSwatInput = New OleDbCommand("SELECT * FROM ops ORDER BY SUBBASIN, HRU, [IYEAR], [MONTH], [DAY], MGT_OP;", cnSwatInput)
                        cmdSwatInput.CommandTimeout = 30
                        adpSwatInput.SelectCommand = cmdSwatInput
                        tbOps = New DataTable
                        adpSwatInput.Fill(tbOps)
                    Catch ex As Exception
                        MsgBox(ex.Message & ": Please write the deafult '.ops' input table to resolve this problem.", MsgBoxStyle.Information, "ArcSWAT")
                        MsgBox("No files were rewritten!", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End Try
                    Try
                        cmdSwatInput = New OleDbCommand("SELECT * FROM sep ORDER BY SUBBASIN, HRU;", cnSwatInput)
                        cmdSwatInput.CommandTimeout = 30
                        adpSwatInput.SelectCommand = cmdSwatInput
                        tbSep = New DataTable
                        adpSwatInput.Fill(tbSep)
                        If tbSep.Columns.Contains("ISEP_OPT") = False Then
                            MsgBox("The 'SEP' table in your current SWAT project database is not compatible with ArcSWAT 2012.10_2.19 and the latest version of swat2012." & _
                                   "  You must save a copy of your old 'SEP' table, and then re-create the 'SEP' tables from the 'Write Input Tables'/'Write Septic Data' " & _
                                   "menu item  before proceeding. SWAT2012 willnot run unless the 'SEP' table and inputs are updated.", MsgBoxStyle.Information, "ArcSWAT")
                            Exit Sub
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message & ": Please write the deafult '.sep' input table to resolve this problem.", MsgBoxStyle.Information, "ArcSWAT")
                        MsgBox("No files were rewritten!", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End Try
                    ' The hru table is read here because PrintOpsFile takes it together with the
                    ' ops rows.
                    cmdSwatInput = New OleDbCommand("SELECT * FROM hru ORDER BY SUBBASIN, HRU;", cnSwatInput)
                    cmdSwatInput.CommandTimeout = 30
                    adpSwatInput.SelectCommand = cmdSwatInput
                    tbHru = New DataTable
                    adpSwatInput.Fill(tbHru)
                    sb1.Text = "Writing OPS tables ..."
                    ' Ops files are written first, then sub files from the same ops and sep
                    ' tables.
                    PrintOpsFile(tbHru, tbOps)
                    sb1.Text = "Writing SUB tables ..."
                    PrintSubFile(tbSub, tbOps, tbSep)
                    tbHru = Nothing
                    tbOps = Nothing
                    tbSub = Nothing
                    GC.Collect()

                ' Applies the same ISEP_OPT layout check as the sub branches before any sep file
                ' is written.
                Case ".Sep" 'SEP
                    Try
                        cmdSwatInput = New OleDbCommand("SELECT * FROM sep ORDER BY SUBBASIN, HRU;", cnSwatInput)
                        cmdSwatInput.CommandTimeout = 30
                        adpSwatInput.SelectCommand = cmdSwatInput
                        tbSep = New DataTable
                        adpSwatInput.Fill(tbSep)
                        If tbSep.Columns.Contains("ISEP_OPT") = False Then
                            MsgBox("The 'SEP' table in your current SWAT project database is not compatible with ArcSWAT 2012.10_2.19 and the latest version of swat2012." & _
                                   "  You must save a copy of your old 'SEP' table, and then re-create the 'SEP' tables from the 'Write Input Tables'/'Write Septic Data' " & _
                                   "menu item  before proceeding. SWAT2012 willnot run unless the 'SEP' table and inputs are updated.", MsgBoxStyle.Information, "ArcSWAT")
                            Exit Sub
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message & ": Please write the deafult '.sep' input table to resolve this problem.", MsgBoxStyle.Information, "ArcSWAT")
                        MsgBox("No files were rewritten!", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End Try
                    sb1.Text = "Writing SEP tables ..."
                    PrintSepFile(tbSep)
                    tbSep = Nothing
                    GC.Collect()

                Case ".Lup" 'LUP
                    Try
                        ' Writes lup files only when the lup table has rows; any error in this
                        ' step, including an unloaded table, is ignored and the loop moves on.
                        If tbLup.Rows.Count > 0 Then
                            sb1.Text = "Writing LUP tables ..."
                            PrintLupFile(tbLup, tbLupList)
                        End If
                    Catch ex As Exception

                    End Try

                ' The .dat entries print the parameter tables that were loaded before the loop.
                Case "plant.dat" 'Crop
                    Call PrintCrop(tbCrop)

                Case "urban.dat" 'Urban
                    Call PrintUrban(tbUrban)

                Case "pest.dat" 'PEST
                    Call PrintPest(tbPest)

                Case "fert.dat" 'FERT
                    Call PrintFert(tbFert)

                Case "till.dat" 'TILL
                    Call PrintTill(tbTill)

                Case "septwq.dat" 'SEPTWQ
                    Call PrintSeptWq(tbSeptWq)

                Case "point source/inlets" 'point source files
                    ' One call each for the "pp", "ppi" and "ppr" kinds, all with the same bounds
                    ' and through cnSwatInput.
                    Call WritePP(dtStartOutput, dtEndOutput, "pp", cnSwatInput)
                    sb1.Text = "Writing PP tables ..."
                    Call WritePP(dtStartOutput, dtEndOutput, "ppi", cnSwatInput)
                    sb1.Text = "Writing PPI tables ..."
                    Call WritePP(dtStartOutput, dtEndOutput, "ppr", cnSwatInput)
                    sb1.Text = "Writing PPR tables ..."

            End Select

        Next

        ' Reached only when every selected entry finished without an early exit.
        sb1.Text = ""
        MsgBox("Done!", MsgBoxStyle.Information, "ArcSWAT")

    End Sub

    ''' <summary>
    ''' Closing the form raises FormClosing, which closes both connections.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

#Region "ContextMenus"

    ''' <summary>
    ''' Holds at most one help window, which is reused across clicks.
    ''' </summary>
    Private helpwin As frmHelpMain
    ''' <summary>
    ''' A new help window is created when none exists, or when the existing one has noclose set to
    ''' False; either way it is brought forward and shown at page 1.
    ''' </summary>
    Private Sub m_HelpItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        Else
            If helpwin.noclose = False Then 'user has requested window close
                helpwin = New frmHelpMain
            End If
        End If
        helpwin.BringToFront()
        helpwin.Show()
        helpwin.ASPDF_WD.setCurrentPage(1)
    End Sub
#End Region

    ''' <summary>
    ''' Closes both connections opened in Load.
    ''' </summary>
    Private Sub frmWriteInputFiles_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        cnSwatParam.Close()
        cnSwatInput.Close()
    End Sub

    ''' <summary>
    ''' Clears and re-adds the shared help item on each mouse entry, so the menu holds that single
    ''' item and the Click handler attached in Load keeps working.
    ''' </summary>
    Private Sub frmWriteInputFiles_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ContextMenu1.MenuItems.Clear()

        m_strHelpItem = "Get Help: (Re)Write SWAT Input Files"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_13_04"

        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    ''' <summary>
    ''' The Click handler is attached once here; attaching it again elsewhere would run the help
    ''' routine once per attachment.
    ''' </summary>
    Private Sub frmWriteInputFiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler Me.m_HelpItem.Click, AddressOf m_HelpItem_Click

        ' Opens the parameter and project-input connections that the OK handler and the close
        ' handler depend on.
        cnSwatParam = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnSwatGDB)
        cnSwatParam.Open()
        cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
        cnSwatInput.Open()
    End Sub

    ''' <summary>
    ''' Sets noclose to False first so the help window allows itself to close together with this
    ''' form.
    ''' </summary>
    Private Sub frmWriteInputFiles_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not helpwin Is Nothing Then
            helpwin.noclose = False 'OK to close if main form is closing
            helpwin.Close()
        End If
    End Sub

    ''' <summary>
    ''' Selects every list entry, so the next OK click processes all file types in list order.
    ''' </summary>
    Private Sub cmdSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelAll.Click
        Dim i As Integer
        For i = 0 To lstFiles.Items.Count - 1
            lstFiles.SetSelected(i, True)
        Next
    End Sub

End Class
End Namespace
