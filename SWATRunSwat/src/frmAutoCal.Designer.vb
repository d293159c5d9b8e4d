Namespace SWAT_RunSwat
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoCal
    Inherits frmSa

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.lblRuns.Text = "Maximum Number of Runs"
        Me.txtRuns.Text = "20"
        Me.lblObs.Text = "Observed Data File"
        '
        'frmAutoCal
        '
        Me.Name = "frmAutoCal"
        Me.Text = "Auto Calibration and Uncertainty Analysis"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
