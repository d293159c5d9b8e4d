Namespace SWAT_RunSwat
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRunSwat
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
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.grpPeriod = New System.Windows.Forms.GroupBox
        Me.lblStart = New System.Windows.Forms.Label
        Me.dtpStart = New System.Windows.Forms.DateTimePicker
        Me.lblEnd = New System.Windows.Forms.Label
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker
        Me.grpPrint = New System.Windows.Forms.GroupBox
        Me.optMonthly = New System.Windows.Forms.RadioButton
        Me.optDaily = New System.Windows.Forms.RadioButton
        Me.optYearly = New System.Windows.Forms.RadioButton
        Me.lblSkip = New System.Windows.Forms.Label
        Me.txtSkip = New System.Windows.Forms.TextBox
        Me.cmdSetup = New System.Windows.Forms.Button
        Me.cmdRun = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpPeriod.SuspendLayout()
        Me.grpPrint.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpPeriod
        '
        Me.grpPeriod.Controls.Add(Me.lblStart)
        Me.grpPeriod.Controls.Add(Me.dtpStart)
        Me.grpPeriod.Controls.Add(Me.lblEnd)
        Me.grpPeriod.Controls.Add(Me.dtpEnd)
        Me.grpPeriod.Location = New System.Drawing.Point(12, 12)
        Me.grpPeriod.Name = "grpPeriod"
        Me.grpPeriod.Size = New System.Drawing.Size(320, 80)
        Me.grpPeriod.TabIndex = 0
        Me.grpPeriod.TabStop = False
        Me.grpPeriod.Text = "Period of Simulation"
        '
        'lblStart
        '
        Me.lblStart.Location = New System.Drawing.Point(8, 22)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(90, 16)
        Me.lblStart.Text = "Starting Date :"
        '
        'dtpStart
        '
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpStart.Location = New System.Drawing.Point(110, 18)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(120, 20)
        Me.dtpStart.TabIndex = 1
        '
        'lblEnd
        '
        Me.lblEnd.Location = New System.Drawing.Point(8, 50)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.Size = New System.Drawing.Size(90, 16)
        Me.lblEnd.Text = "Ending Date :"
        '
        'dtpEnd
        '
        Me.dtpEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpEnd.Location = New System.Drawing.Point(110, 46)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(120, 20)
        Me.dtpEnd.TabIndex = 2
        '
        'grpPrint
        '
        Me.grpPrint.Controls.Add(Me.optMonthly)
        Me.grpPrint.Controls.Add(Me.optDaily)
        Me.grpPrint.Controls.Add(Me.optYearly)
        Me.grpPrint.Controls.Add(Me.lblSkip)
        Me.grpPrint.Controls.Add(Me.txtSkip)
        Me.grpPrint.Location = New System.Drawing.Point(12, 100)
        Me.grpPrint.Name = "grpPrint"
        Me.grpPrint.Size = New System.Drawing.Size(320, 80)
        Me.grpPrint.TabIndex = 3
        Me.grpPrint.TabStop = False
        Me.grpPrint.Text = "Printout Settings"
        '
        'optMonthly
        '
        Me.optMonthly.Checked = True
        Me.optMonthly.Location = New System.Drawing.Point(8, 20)
        Me.optMonthly.Name = "optMonthly"
        Me.optMonthly.Size = New System.Drawing.Size(80, 20)
        Me.optMonthly.TabIndex = 4
        Me.optMonthly.TabStop = True
        Me.optMonthly.Text = "Monthly"
        '
        'optDaily
        '
        Me.optDaily.Location = New System.Drawing.Point(100, 20)
        Me.optDaily.Name = "optDaily"
        Me.optDaily.Size = New System.Drawing.Size(80, 20)
        Me.optDaily.TabIndex = 5
        Me.optDaily.Text = "Daily"
        '
        'optYearly
        '
        Me.optYearly.Location = New System.Drawing.Point(190, 20)
        Me.optYearly.Name = "optYearly"
        Me.optYearly.Size = New System.Drawing.Size(80, 20)
        Me.optYearly.TabIndex = 6
        Me.optYearly.Text = "Yearly"
        '
        'lblSkip
        '
        Me.lblSkip.Location = New System.Drawing.Point(8, 50)
        Me.lblSkip.Name = "lblSkip"
        Me.lblSkip.Size = New System.Drawing.Size(120, 16)
        Me.lblSkip.Text = "NYSKIP (years) :"
        '
        'txtSkip
        '
        Me.txtSkip.Location = New System.Drawing.Point(140, 46)
        Me.txtSkip.Name = "txtSkip"
        Me.txtSkip.Size = New System.Drawing.Size(50, 20)
        Me.txtSkip.TabIndex = 7
        Me.txtSkip.Text = "0"
        '
        'cmdSetup
        '
        Me.cmdSetup.Location = New System.Drawing.Point(12, 190)
        Me.cmdSetup.Name = "cmdSetup"
        Me.cmdSetup.Size = New System.Drawing.Size(100, 32)
        Me.cmdSetup.TabIndex = 8
        Me.cmdSetup.Text = "Setup SWAT Run"
        '
        'cmdRun
        '
        Me.cmdRun.Enabled = False
        Me.cmdRun.Location = New System.Drawing.Point(122, 190)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(100, 32)
        Me.cmdRun.TabIndex = 9
        Me.cmdRun.Text = "Run SWAT"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(232, 190)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 32)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        '
        'frmRunSwat
        '
        Me.ClientSize = New System.Drawing.Size(344, 234)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.grpPeriod)
        Me.Controls.Add(Me.grpPrint)
        Me.Controls.Add(Me.cmdSetup)
        Me.Controls.Add(Me.cmdRun)
        Me.Controls.Add(Me.cmdCancel)
        Me.Name = "frmRunSwat"
        Me.Text = "Run SWAT"
        Me.grpPeriod.ResumeLayout(False)
        Me.grpPrint.ResumeLayout(False)
        Me.grpPrint.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents grpPeriod As System.Windows.Forms.GroupBox
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpPrint As System.Windows.Forms.GroupBox
    Friend WithEvents optMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents optDaily As System.Windows.Forms.RadioButton
    Friend WithEvents optYearly As System.Windows.Forms.RadioButton
    Friend WithEvents lblSkip As System.Windows.Forms.Label
    Friend WithEvents txtSkip As System.Windows.Forms.TextBox
    Friend WithEvents cmdSetup As System.Windows.Forms.Button
    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
