' Lets the user add a crop as a new sub land use of the land use being edited on frmHRUsForm. Load
' lists only crops that are not yet a SUBLU anywhere in SplitHrus_edit, through the shared
' LULSvariables.cnSwatInput connection, which this form does not open. OK inserts the crop at 100
' percent and refills the split grid on frmHRUsForm. It copies the grid's percents out before the
' refill and writes them back afterwards, so edits made in the grid survive.
Option Strict Off
Option Explicit On
Public Class frmSelLu
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	Private Sub frmSelLu_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim cmdCrops As OleDb.OleDbCommand
        Dim dadCrops As OleDb.OleDbDataAdapter
        Dim dsCrops As DataSet
        Dim tbCrops As DataTable
        Dim i As Integer

        ' The LEFT JOIN with an IS NULL test keeps only crops whose CPNM matches no SUBLU row, so
        ' a crop already used as a sub land use for any land use is left out.
        cmdCrops = New OleDb.OleDbCommand("SELECT crop.CPNM, crop.CROPNAME FROM crop LEFT JOIN SplitHrus_edit ON crop.CPNM = SplitHrus_edit.SUBLU " _
            & "WHERE SplitHrus_edit.SUBLU is null ORDER BY CROPNAME;", LULSvariables.cnSwatInput)
        cmdCrops.CommandTimeout = 30

        dadCrops = New OleDb.OleDbDataAdapter
        dadCrops.SelectCommand = cmdCrops
        dsCrops = New DataSet
        dadCrops.Fill(dsCrops, "tblCrops")
        tbCrops = dsCrops.Tables("tblCrops")
        For i = 0 To tbCrops.Rows.Count - 1
            ' Items read "CODE (NAME )"; cmdOkOp_Click takes the first four characters, trimmed,
            ' as the code, so "ABC (Some crop )" yields "ABC".
            lstCrops.Items.Add(tbCrops.Rows(i).Item("CPNM") & " (" & tbCrops.Rows(i).Item("CROPNAME") & " )")
        Next i

	End Sub
    Private Sub cmdOkOp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOkOp.Click
        Dim cmd As OleDb.OleDbCommand
        Dim iCnt, i As Integer
        Dim sLuse As String
        Dim iHold() As Object
        Dim cmSplit As System.Windows.Forms.CurrencyManager

        ' The new land use box wins over the edit box, and if both are empty the row is inserted
        ' with an empty LANDUSE.
        If LULSvariables.frmHRUsForm.cboNewLu.Text <> "" Then
            sLuse = LULSvariables.frmHRUsForm.cboNewLu.Text
        ElseIf LULSvariables.frmHRUsForm.cboEditLu.Text <> "" Then
            sLuse = LULSvariables.frmHRUsForm.cboEditLu.Text
        Else
            sLuse = ""
        End If

        'insert new row into SplitHrus_edit table
        cmd = New OleDb.OleDbCommand("INSERT INTO SplitHrus_edit (LANDUSE, SUBLU, [PERCENT]) Values(?, ?, 100);", LULSvariables.cnSwatInput)
        cmd.Parameters.AddWithValue("@LANDUSE", sLuse)
        cmd.Parameters.AddWithValue("@SUBLU", Trim(Microsoft.VisualBasic.Left(lstCrops.SelectedItem, 4)))
        cmd.ExecuteNonQuery()

        'save existing hru percents
        cmSplit = CType(LULSvariables.frmHRUsForm.dgLuSplit.BindingContext(LULSvariables.frmHRUsForm.dgLuSplit.DataSource, LULSvariables.frmHRUsForm.dgLuSplit.DataMember), System.Windows.Forms.CurrencyManager)
        ' With an empty grid, Count - 1 is -1 and the array has no elements, so neither loop runs.
        ReDim iHold(cmSplit.Count - 1)
        For i = 0 To cmSplit.Count - 1
            ' Percents are copied from column 2 before the refill, because reloading from the
            ' table would drop edits not yet saved. iHold covers every row of the grid.
            iHold(i) = LULSvariables.frmHRUsForm.dgLuSplit(i, 2)
            ' iCnt ends equal to the old row count and bounds the restore loop below.
            iCnt = iCnt + 1
        Next

        'update table and grid
        LULSvariables.frmHRUsForm.dsSwat.Tables("tblSplitLu").Clear()
        LULSvariables.frmHRUsForm.adpSplitLu.Fill(LULSvariables.frmHRUsForm.dsSwat, "tblSplitLu")
        LULSvariables.frmHRUsForm.tbSplitLu = LULSvariables.frmHRUsForm.dsSwat.Tables("tblSplitLu")
        LULSvariables.frmHRUsForm.dgLuSplit.Refresh()

        'reset hru percents
        For i = 0 To iCnt - 1
            ' Percents go back by row position, so row i gets the value it held before the refill;
            ' rows past iCnt keep what was loaded from the table.
            LULSvariables.frmHRUsForm.dgLuSplit(i, 2) = iHold(i)
        Next

        ' The form is closed through its shared reference in LULSvariables rather than through Me.
        LULSvariables.frmSelLuForm.Close()

    End Sub
    Private Sub cmdCancelOp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelOp.Click
        LULSvariables.frmSelLuForm.Close()
    End Sub
	Private Sub lstCrops_SelectedValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCrops.SelectedValueChanged
		' Once enabled, OK stays enabled even if the selection is later cleared.
		If lstCrops.SelectedItems.Count > 0 Then
			cmdOkOp.Enabled = True
		End If
	End Sub
End Class
