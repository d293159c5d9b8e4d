Partial Class frmSelMissingLu
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lstCrops As System.Windows.Forms.ListBox
    Friend WithEvents cmdOkOp As System.Windows.Forms.Button
    Friend WithEvents cmdCancelOp As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSelMissingLu))
        Me.lbl1 = New System.Windows.Forms.Label
        Me.lstCrops = New System.Windows.Forms.ListBox
        Me.cmdOkOp = New System.Windows.Forms.Button
        Me.cmdCancelOp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbl1
        '
        Me.lbl1.Location = New System.Drawing.Point(19, 18)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(192, 19)
        Me.lbl1.TabIndex = 126
        Me.lbl1.Text = "Select Landuse"
        '
        'lstCrops
        '
        Me.lstCrops.ItemHeight = 16
        Me.lstCrops.Location = New System.Drawing.Point(19, 37)
        Me.lstCrops.Name = "lstCrops"
        Me.lstCrops.Size = New System.Drawing.Size(279, 164)
        Me.lstCrops.TabIndex = 125
        '
        'cmdOkOp
        '
        Me.cmdOkOp.Enabled = False
        Me.cmdOkOp.Location = New System.Drawing.Point(16, 224)
        Me.cmdOkOp.Name = "cmdOkOp"
        Me.cmdOkOp.Size = New System.Drawing.Size(135, 37)
        Me.cmdOkOp.TabIndex = 124
        Me.cmdOkOp.Text = "OK"
        '
        'cmdCancelOp
        '
        Me.cmdCancelOp.Location = New System.Drawing.Point(160, 224)
        Me.cmdCancelOp.Name = "cmdCancelOp"
        Me.cmdCancelOp.Size = New System.Drawing.Size(135, 37)
        Me.cmdCancelOp.TabIndex = 123
        Me.cmdCancelOp.Text = "Cancel"
        '
        'frmSelMissingLu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(326, 288)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.lstCrops)
        Me.Controls.Add(Me.cmdOkOp)
        Me.Controls.Add(Me.cmdCancelOp)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSelMissingLu"
        Me.Text = "Landuse"
        Me.ResumeLayout(False)

    End Sub
End Class
