Namespace SWAT_RunSwat
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReRunSwat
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

    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lstSims As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdWrite As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents optBest As System.Windows.Forms.RadioButton
    Friend WithEvents optGood As System.Windows.Forms.RadioButton
    Friend WithEvents optUncertainty As System.Windows.Forms.RadioButton
    Friend WithEvents grpReRun As System.Windows.Forms.GroupBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReRunSwat))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lstSims = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpReRun = New System.Windows.Forms.GroupBox
        Me.optUncertainty = New System.Windows.Forms.RadioButton
        Me.optGood = New System.Windows.Forms.RadioButton
        Me.optBest = New System.Windows.Forms.RadioButton
        Me.cmdWrite = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdRun = New System.Windows.Forms.Button
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.GroupBox3.SuspendLayout()
        Me.grpReRun.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lstSims)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(136, 120)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Analysis Location"
        '
        'lstSims
        '
        Me.lstSims.Location = New System.Drawing.Point(16, 40)
        Me.lstSims.Name = "lstSims"
        Me.lstSims.Size = New System.Drawing.Size(104, 43)
        Me.lstSims.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "SWAT Simulation"
        '
        'grpReRun
        '
        Me.grpReRun.Controls.Add(Me.optUncertainty)
        Me.grpReRun.Controls.Add(Me.optGood)
        Me.grpReRun.Controls.Add(Me.optBest)
        Me.grpReRun.Enabled = False
        Me.grpReRun.Location = New System.Drawing.Point(160, 16)
        Me.grpReRun.Name = "grpReRun"
        Me.grpReRun.Size = New System.Drawing.Size(176, 120)
        Me.grpReRun.TabIndex = 8
        Me.grpReRun.TabStop = False
        Me.grpReRun.Text = "Re-Run Analysis"
        '
        'optUncertainty
        '
        Me.optUncertainty.Location = New System.Drawing.Point(16, 88)
        Me.optUncertainty.Name = "optUncertainty"
        Me.optUncertainty.Size = New System.Drawing.Size(136, 16)
        Me.optUncertainty.TabIndex = 2
        Me.optUncertainty.Text = "Uncertainty analysis"
        '
        'optGood
        '
        Me.optGood.Location = New System.Drawing.Point(16, 56)
        Me.optGood.Name = "optGood"
        Me.optGood.Size = New System.Drawing.Size(136, 16)
        Me.optGood.TabIndex = 1
        Me.optGood.Text = "Good simulations"
        '
        'optBest
        '
        Me.optBest.Location = New System.Drawing.Point(16, 24)
        Me.optBest.Name = "optBest"
        Me.optBest.Size = New System.Drawing.Size(136, 16)
        Me.optBest.TabIndex = 0
        Me.optBest.Text = "Best simulation"
        '
        'cmdWrite
        '
        Me.cmdWrite.Enabled = False
        Me.cmdWrite.Location = New System.Drawing.Point(13, 146)
        Me.cmdWrite.Name = "cmdWrite"
        Me.cmdWrite.Size = New System.Drawing.Size(104, 24)
        Me.cmdWrite.TabIndex = 15
        Me.cmdWrite.Text = "Write Input Files"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(240, 146)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 24)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdRun
        '
        Me.cmdRun.Enabled = False
        Me.cmdRun.Location = New System.Drawing.Point(127, 146)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(104, 24)
        Me.cmdRun.TabIndex = 13
        Me.cmdRun.Text = "Re-Run SWAT"
        '
        'frmReRunSwat
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 189)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.cmdWrite)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdRun)
        Me.Controls.Add(Me.grpReRun)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmReRunSwat"
        Me.Text = "Re-Run Calibrated SWAT"
        Me.GroupBox3.ResumeLayout(False)
        Me.grpReRun.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
