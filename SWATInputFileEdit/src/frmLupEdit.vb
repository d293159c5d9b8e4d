Imports SWAT_InputFileGen.Module1

Namespace SWAT_InputFileEdit
''' <summary>
''' Land use update schedule (.lup): on the chosen date each row changes a percentage of the area
''' of one land use (lstLandUse) into another (chosen in frmSelLu). Save writes the HRU fractions
''' after the change into the lup table.
''' </summary>
Public Class frmLupEdit
    Inherits Form
    ''' <summary>
    ''' Land uses found in the project's hru table; choosing one is what enables Add Update.
    ''' </summary>
    Public lstLandUse As New ListBox With {.Name = "lstLandUse", .Location = New Point(8, 8), .Size = New Size(150, 200)}
    ''' <summary>
    ''' Pending updates, one row each, applied in row order by Save and cleared only after a save
    ''' succeeds.
    ''' </summary>
    Public tbLupEdit As New DataTable("tblLupEdit")
    Public dgLuUp As New DataGridView With {.Name = "dgLuUp", .Location = New Point(166, 8), .Size = New Size(360, 200)}
    Public strLuToChange As String
    Public dtpDate As New DateTimePicker With {.Name = "dtpDate", .Location = New Point(8, 216), .Width = 150, .Format = DateTimePickerFormat.Short}
    Public WithEvents cmdAddLu As New Button With {.Name = "cmdAddLu", .Text = "Add Update", .Location = New Point(166, 216), .Enabled = False}
    Public WithEvents cmdSave As New Button With {.Name = "cmdSave", .Text = "Save", .Location = New Point(260, 216)}
    Public WithEvents cmdExit As New Button With {.Name = "cmdExit", .Text = "Exit", .Location = New Point(354, 216)}

    Public Sub New()
        Me.Text = "Land Use Update (.lup)"
        Me.ClientSize = New Size(534, 250)
        Me.Controls.AddRange(New Control() {lstLandUse, dgLuUp, dtpDate, cmdAddLu, cmdSave, cmdExit})
        tbLupEdit.Columns.Add("LANDUSE", GetType(String))
        tbLupEdit.Columns.Add("NEWLANDUSE", GetType(String))
        tbLupEdit.Columns.Add("PERCENT", GetType(Double))
        dgLuUp.DataSource = tbLupEdit
        ' Add Update stays disabled while no land use is selected, so frmSelLu always has a land
        ' use to change from.
        AddHandler lstLandUse.SelectedIndexChanged, Sub() cmdAddLu.Enabled = lstLandUse.SelectedItems.Count > 0
    End Sub

    Private Sub frmLupEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This opens the shared cnSwatInput on the project database, and cmdSave_Click relies on
        ' it still being open.
        cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
        cnSwatInput.Open()
        Dim tbLu As New DataTable
        Dim adp As New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand("SELECT LANDUSE FROM hru GROUP BY LANDUSE ORDER BY LANDUSE;", cnSwatInput))
        adp.Fill(tbLu)
        For Each dr As DataRow In tbLu.Rows
            lstLandUse.Items.Add(dr("LANDUSE"))
        Next
    End Sub

    Private Sub cmdAddLu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddLu.Click
        frmSelLuForm = New frmSelLu
        frmSelLuForm.ShowDialog()
        ' Bound anew, the grid shows the row frmSelLu added (here it does not see it otherwise).
        dgLuUp.DataSource = Nothing
        dgLuUp.DataSource = tbLupEdit
    End Sub

    ''' <summary>
    ''' For each subbasin, each row moves PERCENT of the area of the HRUs of LANDUSE to the HRUs of
    ''' NEWLANDUSE (shared by their fractions); lup gets every HRU of the changed subbasins.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            Dim tbHru As New DataTable
            ' Sorting by SUBBASIN then HRU makes the row index a watershed-wide HRU sequence
            ' number.
            Dim adp As New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand("SELECT SUBBASIN, HRU, LANDUSE, HRU_FR FROM hru ORDER BY SUBBASIN, HRU;", cnSwatInput))
            adp.Fill(tbHru)
            tbHru.Columns.Add("HRU_WS", GetType(Integer))
            tbHru.Columns.Add("NEW_FR", GetType(Double))
            For i As Integer = 0 To tbHru.Rows.Count - 1
                ' For example, the first HRU of the lowest subbasin gets 1, and numbering runs on
                ' across subbasins.
                tbHru.Rows(i)("HRU_WS") = i + 1
                ' NEW_FR starts at the stored fraction, so a second update in the same save works
                ' on fractions already changed by the first.
                tbHru.Rows(i)("NEW_FR") = tbHru.Rows(i)("HRU_FR")
            Next
            Dim dictChanged As New Dictionary(Of Integer, Boolean)
            For Each drUp As DataRow In tbLupEdit.Rows
                ' Every update is tried in every distinct subbasin.
                For Each drSub As DataRow In tbHru.DefaultView.ToTable(True, "SUBBASIN").Rows
                    Dim strSub As String = "SUBBASIN = " & drSub("SUBBASIN")
                    ' Single quotes are doubled so a land use name cannot break the
                    ' DataTable.Select filter.
                    Dim drFrom() As DataRow = tbHru.Select(strSub & " AND LANDUSE = '" & drUp("LANDUSE").ToString.Replace("'", "''") & "'")
                    Dim drTo() As DataRow = tbHru.Select(strSub & " AND LANDUSE = '" & drUp("NEWLANDUSE").ToString.Replace("'", "''") & "'")
                    ' A subbasin missing either land use is left unchanged and is not marked, so
                    ' it is not written.
                    If drFrom.Length = 0 Or drTo.Length = 0 Then Continue For
                    Dim dMoved As Double = 0, dTo As Double = 0
                    For Each dr As DataRow In drFrom
                        ' With PERCENT 20 and from-HRUs at 0.3 and 0.1, dMoved becomes 0.06 + 0.02
                        ' = 0.08 and those HRUs drop to 0.24 and 0.08.
                        dMoved += dr("NEW_FR") * drUp("PERCENT") / 100
                        dr("NEW_FR") = dr("NEW_FR") * (1 - drUp("PERCENT") / 100)
                    Next
                    For Each dr As DataRow In drTo
                        dTo += dr("NEW_FR")
                    Next
                    For Each dr As DataRow In drTo
                        ' Moved area is shared by current fraction: to-HRUs at 0.2 and 0.6 (dTo
                        ' 0.8) gain 0.02 and 0.06, keeping the subbasin total. If all to-HRUs are
                        ' at zero, it is split evenly.
                        dr("NEW_FR") = dr("NEW_FR") + dMoved * IIf(dTo > 0, dr("NEW_FR") / dTo, 1 / drTo.Length)
                    Next
                    ' Used as a set of changed subbasin numbers; repeated updates of one subbasin
                    ' only overwrite the same key.
                    dictChanged(drSub("SUBBASIN")) = True
                Next
            Next
            If dictChanged.Count = 0 Then
                MsgBox("No subbasin has HRUs of both land uses of an update.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
            ' The lup table is created on the first save into a project.
            If Not SWAT_InputFileGen.mSwatFunctions.AccessTableExists2(cnSwatInput, "lup") Then
                Dim cmdCreate As New OleDb.OleDbCommand("CREATE TABLE lup (IYEAR Long, MO Long, IDAY Long, FNAM Text(13), SUBBASIN Long, HRU Long, HRU_WS Long, HRU_FR Double);", cnSwatInput)
                cmdCreate.ExecuteNonQuery()
            End If
            Dim cmdCount As New OleDb.OleDbCommand("SELECT COUNT(*) FROM (SELECT FNAM FROM lup GROUP BY FNAM);", cnSwatInput)
            ' The new file is numbered one past the count of file names already stored: with two
            ' earlier updates this gives lup3.dat.
            Dim strFile As String = "lup" & (CInt(cmdCount.ExecuteScalar()) + 1) & ".dat"
            For Each dr As DataRow In tbHru.Rows
                If Not dictChanged.ContainsKey(dr("SUBBASIN")) Then Continue For
                ' Every HRU of a changed subbasin is written, unchanged ones included, so each
                ' file holds complete fractions for its subbasins.
                Dim cmdInsert As New OleDb.OleDbCommand("INSERT INTO lup (IYEAR, MO, IDAY, FNAM, SUBBASIN, HRU, HRU_WS, HRU_FR) VALUES (?, ?, ?, ?, ?, ?, ?, ?);", cnSwatInput)
                For Each v As Object In New Object() {dtpDate.Value.Year, dtpDate.Value.Month, dtpDate.Value.Day, strFile, dr("SUBBASIN"), dr("HRU"), dr("HRU_WS"), dr("NEW_FR")}
                    ' OLE DB binds these by position, so the array order must match the column
                    ' list in the INSERT.
                    cmdInsert.Parameters.AddWithValue("?", v)
                Next
                cmdInsert.ExecuteNonQuery()
            Next
            ' lup.dat and the fraction files of every update, as Rewrite SWAT Input Files writes them.
            Dim tbLup As New DataTable, tbLupList As New DataTable
            ' The whole table is read back so the written files cover earlier updates as well as
            ' this one.
            adp = New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand("SELECT * FROM lup ORDER BY IYEAR, MO, IDAY, FNAM, SUBBASIN, HRU;", cnSwatInput))
            adp.Fill(tbLup)
            adp = New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand("SELECT IYEAR, MO, IDAY, FNAM FROM lup GROUP BY IYEAR, MO, IDAY, FNAM ORDER BY IYEAR, MO, IDAY, FNAM;", cnSwatInput))
            adp.Fill(tbLupList)
            ' The text files are written only when the output folder exists; the database rows are
            ' saved either way.
            If IO.Directory.Exists(m_wsnTextInOut) Then PrintLupFile(tbLup, tbLupList)
            ' Reached only when every step succeeded; on an exception the pending rows stay for
            ' another try.
            tbLupEdit.Rows.Clear()
            MsgBox("Land use update saved.", MsgBoxStyle.Information, "ArcSWAT")
        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to save the land use update.", MsgBoxStyle.Exclamation, "ArcSWAT")
        End Try
    End Sub

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub
End Class
End Namespace
