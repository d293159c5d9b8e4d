Imports SWAT_InputFileGen.Module1

Namespace SWAT_InputFileEdit
''' <summary>
''' Editor of the records of one table: a field for each column, checked against the column's row
''' in the range table (CRNAME or HNAME, MIN_, MAX_, DEF) of the parameter database. The table
''' editors of this part inherit it and name their table, range table and record name column.
''' </summary>
Public Class frmRecordEdit
    Protected m_strTable As String
    Protected m_strRngTable As String
    Protected m_strNameField As String
    Protected m_bParamDB As Boolean
    ' Columns and values that choose the records shown (e.g. SUBBASIN of the chosen subbasin).
    Protected m_Filter As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public cnEdit As OleDb.OleDbConnection
    Public tbRecords As DataTable
    Public tbRng As DataTable
    Public dictFields As New Dictionary(Of String, TextBox)(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal strTable As String, ByVal strRngTable As String, ByVal strNameField As String, ByVal bParamDB As Boolean)
        InitializeComponent()
        m_strTable = strTable
        m_strRngTable = strRngTable
        m_strNameField = strNameField
        m_bParamDB = bParamDB
        ' Records of the parameter database can be added and deleted.
        cmdAdd.Visible = bParamDB
        cmdDelete.Visible = bParamDB
    End Sub

    ''' <summary>The records of the subbasin chosen in frmEditSubInput; with bHru only those of its
    ''' chosen land use, soil and slope (one HRU).</summary>
    Protected Sub FilterSubInput(ByVal bHru As Boolean)
        If frmEditSubInputForm Is Nothing Then Exit Sub
        With frmEditSubInputForm
            m_Filter("SUBBASIN") = Val(.cboSub.Text)
            If bHru Then
                m_Filter("LANDUSE") = .cboLu.Text
                m_Filter("SOIL") = .cboSoil.Text
                m_Filter("SLOPE_CD") = .cboSlope.Text
            End If
        End With
    End Sub

    ''' <summary>The rows of strTable that the filter chooses.</summary>
    Protected Function FilteredTable(ByVal strTable As String) As DataTable
        Dim strWhere As String = ""
        For Each strColumn As String In m_Filter.Keys
            strWhere = strWhere & IIf(strWhere = "", " WHERE ", " AND ") & "[" & strColumn & "] = ?"
        Next
        Return FillTable("SELECT * FROM " & strTable & strWhere & ";", m_Filter.Values.ToArray())
    End Function

    Protected Function FillTable(ByVal strSQL As String, ByVal ParamArray values() As Object) As DataTable
        Dim cmd As New OleDb.OleDbCommand(strSQL, cnEdit)
        For Each v As Object In values
            cmd.Parameters.AddWithValue("?", v)
        Next
        Dim adp As New OleDb.OleDbDataAdapter(cmd)
        Dim tb As New DataTable
        adp.Fill(tb)
        Return tb
    End Function

    Private Sub frmRecordEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cnEdit = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & If(m_bParamDB, m_wsnSwatGDB, m_wsnOutGDB))
            cnEdit.Open()
            tbRng = New DataTable
            Dim cnParam As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnSwatGDB)
            cnParam.Open()
            Dim adpRng As New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand("SELECT * FROM " & m_strRngTable & ";", cnParam))
            adpRng.Fill(tbRng)
            cnParam.Close()
        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to open the range table " & m_strRngTable & ".", MsgBoxStyle.Exclamation, "ArcSWAT")
        End Try
        Try
            tbRecords = FilteredTable(m_strTable)
        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to open the " & m_strTable & " table.", MsgBoxStyle.Exclamation, "ArcSWAT")
            tbRecords = New DataTable
        End Try
        BuildFields()
        FillRecordList()
        LockFields(True)
        ' Where OV_N is edited, Manning's n Lookup fills it, as SCS CN Lookup fills the curve numbers.
        If dictFields.ContainsKey("OV_N") Then AddHelper("Manning's n Lookup", Function()
                                                                     frmLookUpOVNForm = New frmLookUpOVN(dictFields("OV_N"))
                                                                     Return frmLookUpOVNForm
                                                                 End Function)
    End Sub

    Private Sub BuildFields()
        Dim ttDef As New ToolTip
        pnlFields.Controls.Clear()
        dictFields.Clear()
        For Each dc As DataColumn In tbRecords.Columns
            If dc.ColumnName.ToUpper = "OBJECTID" Or dc.ColumnName.ToUpper = "OID" Then Continue For
            Dim lbl As New Label With {.Text = dc.ColumnName, .AutoSize = True, .Anchor = AnchorStyles.Left}
            Dim txt As New TextBox With {.Name = "txt" & dc.ColumnName, .Width = 200}
            Dim drRng As DataRow = RangeRow(dc.ColumnName)
            If Not drRng Is Nothing AndAlso tbRng.Columns.Contains("DEF") Then ttDef.SetToolTip(txt, drRng("DEF").ToString)
            pnlFields.Controls.Add(lbl)
            pnlFields.Controls.Add(txt)
            dictFields.Add(dc.ColumnName, txt)
        Next
        ' An empty last row takes the panel's spare height, so the fields stay at the top.
        pnlFields.Controls.Add(New Label With {.AutoSize = True})
    End Sub

    ''' <summary>The range table's row of a column, or Nothing.</summary>
    Public Function RangeRow(ByVal strColumn As String) As DataRow
        If tbRng Is Nothing Then Return Nothing
        For Each strName As String In New String() {"CRNAME", "HNAME"}
            If tbRng.Columns.Contains(strName) Then
                For Each dr As DataRow In tbRng.Rows
                    If String.Equals(dr(strName).ToString.Trim, strColumn, StringComparison.OrdinalIgnoreCase) Then Return dr
                Next
                ' A repeated variable (SOL_Z1, SOL_Z2, ...) has one row without its number.
                If strColumn.TrimEnd("0123456789".ToCharArray) <> strColumn Then Return RangeRow(strColumn.TrimEnd("0123456789".ToCharArray))
            End If
        Next
        Return Nothing
    End Function

    Protected Sub FillRecordList()
        cboRecord.Items.Clear()
        For Each dr As DataRow In tbRecords.Rows
            cboRecord.Items.Add(If(m_strNameField = "", CStr(cboRecord.Items.Count + 1), dr(m_strNameField).ToString))
        Next
        If cboRecord.Items.Count > 0 Then cboRecord.SelectedIndex = 0
    End Sub

    Public ReadOnly Property CurrentRow() As DataRow
        Get
            If cboRecord.SelectedIndex < 0 Then Return Nothing
            Return tbRecords.Rows(cboRecord.SelectedIndex)
        End Get
    End Property

    Protected Sub ShowRecord()
        Dim dr As DataRow = CurrentRow
        For Each kv As KeyValuePair(Of String, TextBox) In dictFields
            kv.Value.Text = If(dr Is Nothing, "", dr(kv.Key).ToString)
        Next
    End Sub

    Protected Sub LockFields(ByVal bLock As Boolean)
        For Each txt As TextBox In dictFields.Values
            txt.ReadOnly = bLock
        Next
        cmdEdit.Enabled = bLock And cboRecord.Items.Count > 0
        cmdSave.Enabled = Not bLock
        cmdCancel.Enabled = Not bLock
        cboRecord.Enabled = bLock
        cmdAdd.Enabled = bLock
        cmdDelete.Enabled = bLock
    End Sub

    Private Sub cboRecord_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRecord.SelectedIndexChanged
        ShowRecord()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        LockFields(False)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ShowRecord()
        LockFields(True)
    End Sub

    ''' <summary>
    ''' The value of each field as its column's type; False (with a message) where a value is not of
    ''' that type or, set by the user (not as the record holds it, e.g. 0 in a soil layer the soil
    ''' doesn't have), lies outside the range table's MIN_..MAX_.
    ''' </summary>
    Public Function CheckValues(ByRef dictValues As Dictionary(Of String, Object)) As Boolean
        dictValues = New Dictionary(Of String, Object)
        For Each kv As KeyValuePair(Of String, TextBox) In dictFields
            Dim dc As DataColumn = tbRecords.Columns(kv.Key)
            Dim strValue As String = kv.Value.Text.Trim
            If strValue = "" Then
                dictValues.Add(kv.Key, DBNull.Value)
                Continue For
            End If
            If dc.DataType Is GetType(String) Then
                dictValues.Add(kv.Key, strValue)
                Continue For
            End If
            If Not IsNumeric(strValue) Then
                MsgBox(kv.Key & " must be a number.", MsgBoxStyle.Exclamation, "ArcSWAT")
                kv.Value.Focus()
                Return False
            End If
            Dim drRng As DataRow = RangeRow(kv.Key)
            Dim bStored As Boolean = Not CurrentRow Is Nothing AndAlso strValue = CurrentRow(kv.Key).ToString
            If Not bStored AndAlso Not drRng Is Nothing AndAlso IsNumeric(drRng("MIN_")) AndAlso IsNumeric(drRng("MAX_")) Then
                If CDbl(strValue) < CDbl(drRng("MIN_")) Or CDbl(strValue) > CDbl(drRng("MAX_")) Then
                    MsgBox(kv.Key & " must be between " & drRng("MIN_") & " and " & drRng("MAX_") & ".", MsgBoxStyle.Exclamation, "ArcSWAT")
                    kv.Value.Focus()
                    Return False
                End If
            End If
            dictValues.Add(kv.Key, Convert.ChangeType(CDbl(strValue), dc.DataType))
        Next
        Return True
    End Function

    ''' <summary>The WHERE clause that names the shown record (OBJECTID or OID, else the filter columns).</summary>
    Private Function RecordWhere(ByVal cmd As OleDb.OleDbCommand) As String
        Dim dr As DataRow = CurrentRow
        For Each strId As String In New String() {"OBJECTID", "OID"}
            If tbRecords.Columns.Contains(strId) Then
                cmd.Parameters.AddWithValue("?", dr(strId))
                Return " WHERE " & strId & " = ?"
            End If
        Next
        Dim strWhere As String = ""
        For Each strColumn As String In m_Filter.Keys
            strWhere = strWhere & IIf(strWhere = "", " WHERE ", " AND ") & "[" & strColumn & "] = ?"
            cmd.Parameters.AddWithValue("?", dr(strColumn))
        Next
        Return strWhere
    End Function

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim dictValues As Dictionary(Of String, Object) = Nothing
        If Not CheckValues(dictValues) Then Exit Sub
        Try
            Dim cmd As New OleDb.OleDbCommand("", cnEdit)
            Dim strSQL As String = ""
            For Each kv As KeyValuePair(Of String, Object) In dictValues
                strSQL = strSQL & IIf(strSQL = "", "", ", ") & "[" & kv.Key & "] = ?"
                cmd.Parameters.AddWithValue("?", kv.Value)
            Next
            strSQL = "UPDATE " & m_strTable & " SET " & strSQL
            cmd.CommandText = strSQL & RecordWhere(cmd) & ";"
            ' A record not yet in the table (Add Operation) is added.
            If CurrentRow.RowState = DataRowState.Added Then InsertRecord(dictValues) Else cmd.ExecuteNonQuery()
            For Each kv As KeyValuePair(Of String, Object) In dictValues
                CurrentRow(kv.Key) = kv.Value
            Next
            tbRecords.AcceptChanges()
            LockFields(True)
            AfterSave()
        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to save " & m_strTable & ".", MsgBoxStyle.Exclamation, "ArcSWAT")
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the input files of the records shown in TxtInOut with the writers, when the project
    ''' has that folder (the parameter databases' files are written by Rewrite SWAT Input Files).
    ''' </summary>
    Protected Overridable Sub AfterSave()
        If m_bParamDB OrElse Not IO.Directory.Exists(m_wsnTextInOut) Then Exit Sub
        Select Case m_strTable.ToLower
            Case "sol" : PrintSolFile(tbRecords)
            Case "wgn" : PrintWgnFile(tbRecords)
            Case "sub" : PrintSubFile(tbRecords, FilteredTable("ops"), FilteredTable("sep"))
            Case "hru" : PrintHruFile(tbRecords)
            Case "rte" : PrintRteFile(tbRecords)
            Case "gw" : PrintGwFile(tbRecords)
            Case "wus" : PrintWusFile(tbRecords)
            Case "mgt1" : PrintMGTFile(tbRecords, FilteredTable("mgt2"))
            Case "mgt2" : PrintMGTFile(FilteredTable("mgt1"), tbRecords)
            Case "chm" : PrintChmFile(tbRecords)
            Case "pnd" : PrintPndFile(tbRecords)
            Case "swq" : PrintSwqFile(tbRecords)
            Case "sep" : PrintSepFile(tbRecords)
            Case "ops"
                PrintOpsFile(FilteredTable("hru"), FilteredTable("ops"))
                ' The subbasin's .sub names the .ops file of each HRU that has operations.
                Dim vSub As Object = m_Filter("SUBBASIN")
                PrintSubFile(FillTable("SELECT * FROM sub WHERE SUBBASIN = ?;", vSub), FillTable("SELECT * FROM ops WHERE SUBBASIN = ?;", vSub), FillTable("SELECT * FROM sep WHERE SUBBASIN = ?;", vSub))
            Case "lid" : PrintLidFile(tbRecords)
            Case "bsn" : PrintBsnFile(tbRecords)
            Case "wwq" : PrintWwqFile(tbRecords)
            Case "res"
                PrintResFile(tbRecords)
                PrintLwqFile(tbRecords)
            Case "pp", "ppi" : WritePP(#1/1/1000#, #1/1/3001#, m_strTable, cnEdit)
        End Select
    End Sub

    ''' <summary>Makes this editor a lookup: its records are shown, not edited; OK hands the shown
    ''' record to fnChoose and closes.</summary>
    Protected Sub AsLookup(ByVal fnChoose As Action(Of DataRow))
        For Each cmd As Button In New Button() {cmdEdit, cmdSave, cmdCancel, cmdAdd, cmdDelete}
            cmd.Visible = False
        Next
        Dim cmdOK As New Button With {.Name = "cmdOK", .Text = "OK"}
        AddHandler cmdOK.Click, Sub()
                                    If Not CurrentRow Is Nothing Then fnChoose(CurrentRow)
                                    Me.Close()
                                End Sub
        pnlButtons.Controls.Add(cmdOK)
    End Sub

    ''' <summary>Reads the records again and shows the last.</summary>
    Protected Sub ReloadRecords()
        tbRecords = FilteredTable(m_strTable)
        FillRecordList()
        If cboRecord.Items.Count > 0 Then cboRecord.SelectedIndex = cboRecord.Items.Count - 1
        LockFields(True)
    End Sub

    ''' <summary>Adds a button that opens a helper dialog of this editor.</summary>
    Protected Sub AddHelper(ByVal strText As String, ByVal fnForm As Func(Of Form))
        Dim cmdHelper As New Button With {.Name = "cmd" & strText.Replace(" ", ""), .Text = strText, .AutoSize = True}
        AddHandler cmdHelper.Click, Sub() fnForm().ShowDialog()
        pnlButtons.Controls.Add(cmdHelper)
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim strName As String = InputBox("Name of the copy of the shown record:", "Add New Record")
        If strName.Trim = "" Then Exit Sub
        dictFields(m_strNameField).Text = strName.Trim
        Dim dictValues As Dictionary(Of String, Object) = Nothing
        If Not CheckValues(dictValues) Then
            ShowRecord()
            Exit Sub
        End If
        InsertRecord(dictValues)
        ReloadRecords()
    End Sub

    Private Sub InsertRecord(ByVal dictValues As Dictionary(Of String, Object))
        Dim cmd As New OleDb.OleDbCommand("", cnEdit)
        Dim strColumns As String = "", strValues As String = ""
        For Each kv As KeyValuePair(Of String, Object) In dictValues
            strColumns = strColumns & IIf(strColumns = "", "", ", ") & "[" & kv.Key & "]"
            strValues = strValues & IIf(strValues = "", "", ", ") & "?"
            cmd.Parameters.AddWithValue("?", kv.Value)
        Next
        cmd.CommandText = "INSERT INTO " & m_strTable & " (" & strColumns & ") VALUES (" & strValues & ");"
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If CurrentRow Is Nothing Then Exit Sub
        If MsgBox("Delete " & cboRecord.Text & " from the " & m_strTable & " table?", MsgBoxStyle.YesNo, "ArcSWAT") <> MsgBoxResult.Yes Then Exit Sub
        Dim cmd As New OleDb.OleDbCommand("", cnEdit)
        cmd.CommandText = "DELETE FROM " & m_strTable & RecordWhere(cmd) & ";"
        cmd.ExecuteNonQuery()
        tbRecords = FillTable("SELECT * FROM " & m_strTable & ";")
        FillRecordList()
        If cboRecord.Items.Count = 0 Then ShowRecord()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub frmRecordEdit_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If Not cnEdit Is Nothing Then cnEdit.Close()
    End Sub
End Class
End Namespace
