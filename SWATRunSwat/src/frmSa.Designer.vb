Namespace SWAT_RunSwat
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSa
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSims = New System.Windows.Forms.Label
        Me.lstSims = New System.Windows.Forms.ListBox
        Me.lblSubbasin = New System.Windows.Forms.Label
        Me.cboSubbasin = New System.Windows.Forms.ComboBox
        Me.lblOutput = New System.Windows.Forms.Label
        Me.cboOutput = New System.Windows.Forms.ComboBox
        Me.lblRuns = New System.Windows.Forms.Label
        Me.txtRuns = New System.Windows.Forms.TextBox
        Me.dgvPar = New System.Windows.Forms.DataGridView
        Me.colUse = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colParameter = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLower = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colUpper = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colMethod = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lblObs = New System.Windows.Forms.Label
        Me.txtObs = New System.Windows.Forms.TextBox
        Me.cmdObs = New System.Windows.Forms.Button
        Me.cmdWrite = New System.Windows.Forms.Button
        Me.cmdRun = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        CType(Me.dgvPar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSims
        '
        Me.lblSims.Location = New System.Drawing.Point(12, 12)
        Me.lblSims.Name = "lblSims"
        Me.lblSims.Size = New System.Drawing.Size(140, 16)
        Me.lblSims.Text = "SWAT Simulation"
        '
        'lstSims
        '
        Me.lstSims.Location = New System.Drawing.Point(12, 30)
        Me.lstSims.Name = "lstSims"
        Me.lstSims.Size = New System.Drawing.Size(140, 95)
        Me.lstSims.TabIndex = 0
        '
        'lblSubbasin
        '
        Me.lblSubbasin.Location = New System.Drawing.Point(170, 12)
        Me.lblSubbasin.Name = "lblSubbasin"
        Me.lblSubbasin.Size = New System.Drawing.Size(110, 16)
        Me.lblSubbasin.Text = "Subbasin"
        '
        'cboSubbasin
        '
        Me.cboSubbasin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubbasin.Location = New System.Drawing.Point(170, 30)
        Me.cboSubbasin.Name = "cboSubbasin"
        Me.cboSubbasin.Size = New System.Drawing.Size(110, 21)
        Me.cboSubbasin.TabIndex = 1
        '
        'lblOutput
        '
        Me.lblOutput.Location = New System.Drawing.Point(300, 12)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(110, 16)
        Me.lblOutput.Text = "Output Variable"
        '
        'cboOutput
        '
        Me.cboOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOutput.Items.AddRange(New Object() {"FLOW"})
        Me.cboOutput.Location = New System.Drawing.Point(300, 30)
        Me.cboOutput.Name = "cboOutput"
        Me.cboOutput.Size = New System.Drawing.Size(110, 21)
        Me.cboOutput.TabIndex = 2
        '
        'lblRuns
        '
        Me.lblRuns.Location = New System.Drawing.Point(170, 70)
        Me.lblRuns.Name = "lblRuns"
        Me.lblRuns.Size = New System.Drawing.Size(180, 16)
        Me.lblRuns.Text = "Latin Hypercube Intervals"
        '
        'txtRuns
        '
        Me.txtRuns.Location = New System.Drawing.Point(360, 68)
        Me.txtRuns.Name = "txtRuns"
        Me.txtRuns.Size = New System.Drawing.Size(50, 20)
        Me.txtRuns.TabIndex = 3
        Me.txtRuns.Text = "10"
        '
        'dgvPar
        '
        Me.dgvPar.AllowUserToAddRows = False
        Me.dgvPar.AllowUserToDeleteRows = False
        Me.dgvPar.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colUse, Me.colParameter, Me.colLower, Me.colUpper, Me.colMethod})
        Me.dgvPar.Location = New System.Drawing.Point(12, 136)
        Me.dgvPar.Name = "dgvPar"
        Me.dgvPar.RowHeadersVisible = False
        Me.dgvPar.Size = New System.Drawing.Size(398, 170)
        Me.dgvPar.TabIndex = 4
        '
        'colUse
        '
        Me.colUse.HeaderText = "Use"
        Me.colUse.Name = "colUse"
        Me.colUse.Width = 40
        '
        'colParameter
        '
        Me.colParameter.HeaderText = "Parameter"
        Me.colParameter.Name = "colParameter"
        Me.colParameter.ReadOnly = True
        '
        'colLower
        '
        Me.colLower.HeaderText = "Lower Bound"
        Me.colLower.Name = "colLower"
        Me.colLower.Width = 90
        '
        'colUpper
        '
        Me.colUpper.HeaderText = "Upper Bound"
        Me.colUpper.Name = "colUpper"
        Me.colUpper.Width = 90
        '
        'colMethod
        '
        Me.colMethod.HeaderText = "Method"
        Me.colMethod.Name = "colMethod"
        Me.colMethod.ReadOnly = True
        Me.colMethod.Width = 75
        '
        'lblObs
        '
        Me.lblObs.Location = New System.Drawing.Point(12, 316)
        Me.lblObs.Name = "lblObs"
        Me.lblObs.Size = New System.Drawing.Size(398, 16)
        Me.lblObs.Text = "Observed Data File (optional)"
        '
        'txtObs
        '
        Me.txtObs.Location = New System.Drawing.Point(12, 334)
        Me.txtObs.Name = "txtObs"
        Me.txtObs.Size = New System.Drawing.Size(360, 20)
        Me.txtObs.TabIndex = 5
        '
        'cmdObs
        '
        Me.cmdObs.Location = New System.Drawing.Point(378, 332)
        Me.cmdObs.Name = "cmdObs"
        Me.cmdObs.Size = New System.Drawing.Size(32, 23)
        Me.cmdObs.TabIndex = 6
        Me.cmdObs.Text = "..."
        '
        'cmdWrite
        '
        Me.cmdWrite.Enabled = False
        Me.cmdWrite.Location = New System.Drawing.Point(12, 368)
        Me.cmdWrite.Name = "cmdWrite"
        Me.cmdWrite.Size = New System.Drawing.Size(120, 32)
        Me.cmdWrite.TabIndex = 7
        Me.cmdWrite.Text = "Write Input Files"
        '
        'cmdRun
        '
        Me.cmdRun.Enabled = False
        Me.cmdRun.Location = New System.Drawing.Point(151, 368)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(120, 32)
        Me.cmdRun.TabIndex = 8
        Me.cmdRun.Text = "Run SWAT"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(290, 368)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(120, 32)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        '
        'frmSa
        '
        Me.ClientSize = New System.Drawing.Size(422, 412)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSims, Me.lstSims, Me.lblSubbasin, Me.cboSubbasin, Me.lblOutput, Me.cboOutput, Me.lblRuns, Me.txtRuns, Me.dgvPar, Me.lblObs, Me.txtObs, Me.cmdObs, Me.cmdWrite, Me.cmdRun, Me.cmdCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSa"
        Me.Text = "Sensitivity Analysis"
        CType(Me.dgvPar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSims As System.Windows.Forms.Label
    Friend WithEvents lstSims As System.Windows.Forms.ListBox
    Friend WithEvents lblSubbasin As System.Windows.Forms.Label
    Friend WithEvents cboSubbasin As System.Windows.Forms.ComboBox
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents cboOutput As System.Windows.Forms.ComboBox
    Friend WithEvents lblRuns As System.Windows.Forms.Label
    Friend WithEvents txtRuns As System.Windows.Forms.TextBox
    Friend WithEvents dgvPar As System.Windows.Forms.DataGridView
    Friend WithEvents colUse As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colParameter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLower As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUpper As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMethod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblObs As System.Windows.Forms.Label
    Friend WithEvents txtObs As System.Windows.Forms.TextBox
    Friend WithEvents cmdObs As System.Windows.Forms.Button
    Friend WithEvents cmdWrite As System.Windows.Forms.Button
    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
