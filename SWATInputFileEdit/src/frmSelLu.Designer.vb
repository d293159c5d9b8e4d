Namespace SWAT_InputFileEdit
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelLu
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents cmdOkOp As System.Windows.Forms.Button
    Friend WithEvents cmdCancelOp As System.Windows.Forms.Button
    Friend WithEvents lstCrops As System.Windows.Forms.ListBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelLu))
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lstCrops = New System.Windows.Forms.ListBox()
        Me.cmdOkOp = New System.Windows.Forms.Button()
        Me.cmdCancelOp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl1
        '
        Me.lbl1.Location = New System.Drawing.Point(16, 16)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(160, 16)
        Me.lbl1.TabIndex = 122
        Me.lbl1.Text = "Select New Landuse"
        '
        'lstCrops
        '
        Me.lstCrops.Location = New System.Drawing.Point(16, 32)
        Me.lstCrops.Name = "lstCrops"
        Me.lstCrops.Size = New System.Drawing.Size(138, 134)
        Me.lstCrops.TabIndex = 121
        '
        'cmdOkOp
        '
        Me.cmdOkOp.Enabled = False
        Me.cmdOkOp.Location = New System.Drawing.Point(16, 172)
        Me.cmdOkOp.Name = "cmdOkOp"
        Me.cmdOkOp.Size = New System.Drawing.Size(66, 32)
        Me.cmdOkOp.TabIndex = 120
        Me.cmdOkOp.Text = "OK"
        '
        'cmdCancelOp
        '
        Me.cmdCancelOp.Location = New System.Drawing.Point(88, 172)
        Me.cmdCancelOp.Name = "cmdCancelOp"
        Me.cmdCancelOp.Size = New System.Drawing.Size(66, 32)
        Me.cmdCancelOp.TabIndex = 119
        Me.cmdCancelOp.Text = "Cancel"
        '
        'frmSelLu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(182, 221)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.lstCrops)
        Me.Controls.Add(Me.cmdOkOp)
        Me.Controls.Add(Me.cmdCancelOp)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSelLu"
        Me.Text = "Sub-Landuse"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
