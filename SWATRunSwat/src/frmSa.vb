Imports OleDb
Imports SWAT_InputFileGen

Namespace SWAT_RunSwat
''' <summary>
''' Sensitivity Analysis (and, as frmAutoCal, Auto Calibration): a saved scenario, the subbasin and
''' output variable judged, the parameters of autoinpar with their ranges and method, an observed
''' data file; Write Input Files copies the scenario's TxtInOut files into TxtInOut\Sensitivity (or
''' \AutoCal) with file.cio (iclb 1, or 2), changepar.dat and sensin.dat (parasolin.dat); Run SWAT
''' runs the model program there.
''' </summary>
Public Class frmSa

    ''' <summary>
    ''' True only when this instance is an frmAutoCal; it switches the output folder, the ICLB
    ''' value, the control file name and its first label.
    ''' </summary>
    Dim bAutoCal As Boolean = TypeOf Me Is frmAutoCal
    Dim tbInPar As DataTable

    Private Sub frmSa_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fso As New Scripting.FileSystemObject
        Dim fsoFolder As Scripting.Folder
        ' Every scenario folder except Default is offered.
        For Each fsoFolder In fso.GetFolder(m_wsnProject & "\Scenarios\").SubFolders
            If fsoFolder.Name <> "Default" Then lstSims.Items.Add(fsoFolder.Name)
        Next

        ' Make Parameter Database connection
        If cnSwatParam Is Nothing Then
            cnSwatParam = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnSwatGDB)
        End If
        If cnSwatParam.State = ConnectionState.Closed Then cnSwatParam.Open()
        tbInPar = New DataTable
        Dim adpInPar As New OleDbDataAdapter(New OleDbCommand("SELECT * FROM autoinpar;", cnSwatParam))
        adpInPar.Fill(tbInPar)
        For Each pRow As DataRow In tbInPar.Rows
            ' One grid row per autoinpar row, in the same order; cmdWrite_Click relies on that
            ' order to read IMET by row index. IMET 1, 2 and 3 show as Replace, Add and Multiply.
            dgvPar.Rows.Add(False, pRow("PARAMETER"), pRow("MIN_"), pRow("MAX_"), Choose(pRow("IMET"), "Replace", "Add", "Multiply"))
        Next
        cboOutput.SelectedIndex = 0
    End Sub

    Private Sub lstSims_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSims.SelectedValueChanged
        ' The scenario's copy of the project database, stored in TablesIn under the same file name
        ' by frmSwatOutput's cmdSave_Click.
        strSimDBase = m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TablesIn\" & FileName(m_wsnOutGDB, False)
        strSimText = m_wsnProject & "\Scenarios\" & lstSims.SelectedItem & "\TxtInOut\" & If(bAutoCal, "AutoCal", "Sensitivity") & "\"
        ' Any connection to a previously selected scenario is closed before this one replaces it.
        If cnSwatInput IsNot Nothing Then cnSwatInput.Close()
        cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strSimDBase)
        cnSwatInput.Open()
        ' the scenario's subbasins
        cboSubbasin.Items.Clear()
        Dim rdr As OleDbDataReader = New OleDbCommand("SELECT SUBBASIN FROM sub ORDER BY SUBBASIN;", cnSwatInput).ExecuteReader()
        While rdr.Read()
            cboSubbasin.Items.Add(rdr("SUBBASIN"))
        End While
        rdr.Close()
        If cboSubbasin.Items.Count > 0 Then cboSubbasin.SelectedIndex = 0
        cmdWrite.Enabled = True
        ' Run stays disabled until Write Input Files has filled the folder for this scenario.
        cmdRun.Enabled = False
    End Sub

    Private Sub cmdObs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdObs.Click
        Dim dlgObs As New OpenFileDialog
        dlgObs.Title = "Observed Data File"
        If dlgObs.ShowDialog() = DialogResult.OK Then txtObs.Text = dlgObs.FileName
    End Sub

    Private Sub cmdWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWrite.Click
        Dim fso As New Scripting.FileSystemObject
        Dim strPars As String = ""
        For Each pRow As DataGridViewRow In dgvPar.Rows
            If pRow.Cells("colUse").Value = True Then
                ' Each checked row becomes one line: lower and upper bounds in 12 columns with 4
                ' decimals, IMET in 4, then two spaces and the name; for example 0.5, 2, 3 and CN2
                ' give "      0.5000      2.0000   3  CN2". Invariant culture keeps the decimal
                ' point.
                strPars = strPars & String.Format(Globalization.CultureInfo.InvariantCulture, "{0,12:F4}{1,12:F4}{2,4}  {3}", Val(pRow.Cells("colLower").Value), Val(pRow.Cells("colUpper").Value), tbInPar.Rows(pRow.Index)("IMET"), pRow.Cells("colParameter").Value) & vbCrLf
            End If
        Next
        If strPars = "" Then
            MsgBox("You must select at least 1 parameter.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If
        ' Auto-calibration always needs an observed file; sensitivity analysis may go without one,
        ' but a name that is given must exist.
        If (bAutoCal Or txtObs.Text <> "") And Not fso.FileExists(txtObs.Text) Then
            MsgBox("You must select an existing observed data file.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If

        ' the scenario's model input, then the analysis' files beside it
        If Not fso.FolderExists(strSimText) Then fso.CreateFolder(strSimText)
        Dim fsoFile As Scripting.File
        ' Only the files directly in the folder above strSimText are copied, overwriting earlier
        ' copies; subfolders such as the other analysis folder are not.
        For Each fsoFile In fso.GetFolder(fso.GetParentFolderName(strSimText)).Files
            fso.CopyFile(fsoFile.Path, strSimText & fsoFile.Name, True)
        Next
        ' Sets ICLB in every cio row of the scenario database: 1 for sensitivity analysis, 2 for
        ' auto-calibration.
        Dim cmdUpdateCio As New OleDbCommand("UPDATE cio SET ICLB = ?;", cnSwatInput)
        cmdUpdateCio.Parameters.AddWithValue("ICLB", If(bAutoCal, 2, 1))
        cmdUpdateCio.ExecuteNonQuery()
        Dim tbCio As New DataTable
        Dim adpCio As New OleDbDataAdapter(New OleDbCommand("SELECT * FROM cio;", cnSwatInput))
        adpCio.Fill(tbCio)
        ' file.cio is printed into the analysis folder from the updated table, replacing the copy
        ' just taken from TxtInOut.
        mPrintInputFiles2005.PrintCioFile(tbCio, strSimText, Me.Text)

        ' Each line right-aligns a value in 12 columns followed by a label; for example 10 runs in
        ' sensitivity analysis give "          10    | NINTVAL". An empty or non-numeric run count
        ' is written as 0.
        Dim strIn As String = CInt(Val(txtRuns.Text)).ToString().PadLeft(12) & "    | " & If(bAutoCal, "MAXN", "NINTVAL") & vbCrLf &
            cboSubbasin.Text.PadLeft(12) & "    | SUBBASIN" & vbCrLf & cboOutput.Text.PadLeft(12) & "    | VARIABLE" & vbCrLf
        If txtObs.Text <> "" Then
            ' The observed file is copied beside the inputs, so only its file name goes into the
            ' control file.
            fso.CopyFile(txtObs.Text, strSimText & fso.GetFileName(txtObs.Text), True)
            strIn = strIn & fso.GetFileName(txtObs.Text).PadLeft(12) & "    | OBSFILE" & vbCrLf
        End If
        My.Computer.FileSystem.WriteAllText(strSimText & "changepar.dat", strPars, False)
        ' Both files are overwritten on every write.
        My.Computer.FileSystem.WriteAllText(strSimText & If(bAutoCal, "parasolin.dat", "sensin.dat"), strIn, False)
        cmdRun.Enabled = True
        MsgBox("SWAT run setup completed.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Private Sub cmdRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRun.Click
        Dim SwatRun As Process
        ' The model runs with the analysis folder as the current directory, where cmdWrite_Click
        ' put file.cio and the analysis files.
        ChDir(strSimText)
        Cursor.Current = Cursors.WaitCursor
        Dim pStart As New ProcessStartInfo(strSWATAppPath & "swat2012.exe")
        pStart.UseShellExecute = False
        pStart.RedirectStandardOutput = True
        SwatRun = Process.Start(pStart)
        ' Output is read to the end before waiting for exit, so the model cannot stall on a full
        ' pipe.
        Dim strOut As String = SwatRun.StandardOutput.ReadToEnd()
        SwatRun.WaitForExit()
        Cursor.Current = Cursors.Default
        ChDir(m_wsnProject)

        ' Unlike the Run SWAT form, a successful run here does not mark MasterProgress.
        If SwatRun.ExitCode = 0 Then
            MsgBox("SWAT run successful.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ArcSWAT")
        Else
            MsgBox("SWAT run NOT successful." & vbCrLf & strOut, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ArcSWAT")
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' No scenario connection exists until a scenario has been selected.
        If cnSwatInput IsNot Nothing Then cnSwatInput.Close()
        Me.Close()
    End Sub

End Class
End Namespace
