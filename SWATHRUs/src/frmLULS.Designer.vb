Partial Class frmLULS
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboSTATSGO As System.Windows.Forms.ComboBox
    Friend WithEvents optUserSoil As System.Windows.Forms.RadioButton
    Friend WithEvents optSSURGO As System.Windows.Forms.RadioButton
    Friend WithEvents optStatsgo As System.Windows.Forms.RadioButton
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
End Class
