' A lookup form that lets the user pick a land-use condition, shows the matching rows of the
' mgtscs table from the cnSwatInput connection in a grid, and copies the chosen row's A to D
' values into an edit form. Load fills the grid with the Fallow rows, and each combo change runs a
' new query for the chosen condition. Both paths replace the shared command, adapter, dataset and
' table fields. OK then finds the A to D columns by name in tbSCS and reads the current grid row
' at those positions, so tbSCS must describe the table the grid is bound to.
Imports SWAT_InputFileGen

Namespace SWAT_InputFileEdit
Public Class frmLookUpSCS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These four fields describe only the latest query, and every selection replaces all of them
    ''' together.
    ''' </summary>
    Public cmdSCSInput As OleDb.OleDbCommand
    Public adpSCSInput As OleDb.OleDbDataAdapter
    Public dsSCSInput As System.Data.DataSet
    Public tbSCS As System.Data.DataTable

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each branch matches a combo label exactly and runs a query with its own column list. Fallow
    ''' selects CROP but not COVER, Meadow and Woods drop CROP, and Farmsteads and the two road rows
    ''' return only A to D. A label matching no branch leaves the previous grid and table in place.
    ''' </summary>
    Private Sub cboCondition_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCondition.SelectedValueChanged
        If cboCondition.SelectedItem = "Fallow" Then
            ' The doubled quotes place a quoted literal into the SQL text, and the CONDITION value
            ' must match the stored text exactly, colon included.
            cmdSCSInput = New OleDb.OleDbCommand("SELECT CROP, A, B, C, D FROM mgtscs WHERE CONDITION = ""Fallow:""", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            ' Naming the filled table "mgtscs" in a fresh DataSet lets both Tables("mgtscs") and
            ' SetDataBinding find it. A new DataSet also keeps the rows of an earlier condition
            ' from piling up.
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        ElseIf cboCondition.SelectedItem = "Row Crop" Then
            cmdSCSInput = New OleDb.OleDbCommand("SELECT CROP, COVER, A, B, C, D FROM mgtscs WHERE CONDITION = ""Row crop:"" ORDER BY CROP, COVER", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        ElseIf cboCondition.SelectedItem = "Small Grain" Then
            cmdSCSInput = New OleDb.OleDbCommand("SELECT CROP, COVER, A, B, C, D FROM mgtscs WHERE CONDITION = ""Small Grain:"" ORDER BY CROP, COVER", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        ElseIf cboCondition.SelectedItem = "Close-seeded" Then
            ' CONSUB is used only for sorting, so it groups the rows without showing up as a grid
            ' column.
            cmdSCSInput = New OleDb.OleDbCommand("SELECT CROP, COVER, A, B, C, D FROM mgtscs WHERE CONDITION = ""CLose-seeded:"" ORDER BY CONSUB, CROP, COVER", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        ElseIf cboCondition.SelectedItem = "Pasture or Range" Then
            cmdSCSInput = New OleDb.OleDbCommand("SELECT CROP, COVER, A, B, C, D FROM mgtscs WHERE CONDITION = ""Pasture or Range:"" ORDER BY CROP, COVER", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        ElseIf cboCondition.SelectedItem = "Meadow" Then
            ' With no CROP column here, A moves to index 1, which is why cmdOK looks columns up by
            ' name.
            cmdSCSInput = New OleDb.OleDbCommand("SELECT COVER, A, B, C, D FROM mgtscs WHERE CONDITION = ""Meadow:"" ORDER BY COVER", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        ElseIf cboCondition.SelectedItem = "Woods" Then
            cmdSCSInput = New OleDb.OleDbCommand("SELECT COVER, A, B, C, D FROM mgtscs WHERE CONDITION = ""Woods:"" ORDER BY COVER", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        ElseIf cboCondition.SelectedItem = "Farmsteads" Then
            cmdSCSInput = New OleDb.OleDbCommand("SELECT A, B, C, D FROM mgtscs WHERE CONDITION = ""Farmsteads:""", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        ElseIf cboCondition.SelectedItem = "Roads (dirt)" Then
            cmdSCSInput = New OleDb.OleDbCommand("SELECT  A, B, C, D FROM mgtscs WHERE CONDITION = ""Roads(dirt)""", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        ElseIf cboCondition.SelectedItem = "Roads (hard surface)" Then
            cmdSCSInput = New OleDb.OleDbCommand("SELECT  A, B, C, D FROM mgtscs WHERE CONDITION = ""Roads(hard surface)""", cnSwatInput)
            cmdSCSInput.CommandTimeout = 30
            adpSCSInput = New OleDb.OleDbDataAdapter
            adpSCSInput.SelectCommand = cmdSCSInput
            dsSCSInput = New System.Data.DataSet
            adpSCSInput.Fill(dsSCSInput, "mgtscs")
            tbSCS = dsSCSInput.Tables("mgtscs")
            dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
        End If
    End Sub

    ''' <summary>
    ''' Runs the Fallow query directly, so the grid opens filled and matches the text the combo
    ''' shows.
    ''' </summary>
    Private Sub frmLookUpSCS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cboCondition.Text = "Fallow"
        cmdSCSInput = New OleDb.OleDbCommand("SELECT CROP, A, B, C, D FROM mgtscs WHERE CONDITION = ""Fallow:""", cnSwatInput)
        cmdSCSInput.CommandTimeout = 30
        adpSCSInput = New OleDb.OleDbDataAdapter
        adpSCSInput.SelectCommand = cmdSCSInput
        dsSCSInput = New System.Data.DataSet
        adpSCSInput.Fill(dsSCSInput, "mgtscs")
        tbSCS = dsSCSInput.Tables("mgtscs")
        dgSCS.SetDataBinding(dsSCSInput, "mgtscs")
    End Sub
    ''' <summary>
    ''' Closes without writing anything to the crop or urban form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Column positions shift by condition: for Row Crop (CROP, COVER, A, B, C, D) A is index 2,
    ''' for Farmsteads it is 0. dgSCS.Item(row, col) uses these table positions, so the grid's
    ''' columns are assumed to keep the table's order.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim colCNA As Integer
        Dim colCNB As Integer
        Dim ColCNC As Integer
        Dim colCND As Integer
        Dim rowcur As Integer

        colCNA = tbSCS.Columns.IndexOf("A")
        colCNB = tbSCS.Columns.IndexOf("B")
        ColCNC = tbSCS.Columns.IndexOf("C")
        colCND = tbSCS.Columns.IndexOf("D")
        ' The focused grid row is taken as the user's choice.
        rowcur = dgSCS.CurrentCell.RowNumber
        ' The crop form wins whenever it is set, and the urban form receives the values only when
        ' frmCropEditForm is Nothing.
        If Not frmCropEditForm Is Nothing Then
            ' Format with "###" writes a whole number with no decimals, so 77 gives "77", 77.6
            ' rounds to "78", and 0 gives an empty string.
            frmCropEditForm.txtCN2A.Text = Format(dgSCS.Item(rowcur, colCNA), "###")
            frmCropEditForm.txtCN2B.Text = Format(dgSCS.Item(rowcur, colCNB), "###")
            frmCropEditForm.txtCN2C.Text = Format(dgSCS.Item(rowcur, ColCNC), "###")
            frmCropEditForm.txtCN2D.Text = Format(dgSCS.Item(rowcur, colCND), "###")
        Else
            frmUrbanEditForm.txtCN2A.Text = Format(dgSCS.Item(rowcur, colCNA), "###")
            frmUrbanEditForm.txtCN2B.Text = Format(dgSCS.Item(rowcur, colCNB), "###")
            frmUrbanEditForm.txtCN2C.Text = Format(dgSCS.Item(rowcur, ColCNC), "###")
            frmUrbanEditForm.txtCN2D.Text = Format(dgSCS.Item(rowcur, colCND), "###")
        End If

        ' The form closes only after all four values have been copied.
        Me.Close()
    End Sub

End Class
End Namespace
