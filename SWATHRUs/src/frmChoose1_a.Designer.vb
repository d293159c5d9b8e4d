<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChoose1_a
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Friend WithEvents cmdOK3 As System.Windows.Forms.Button
    Friend WithEvents cmdCancel3 As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmChoose1_a))
        Me.lblCode = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.lstItems = New System.Windows.Forms.ListBox
        Me.cmdOK3 = New System.Windows.Forms.Button
        Me.cmdCancel3 = New System.Windows.Forms.Button
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCode
        '
        Me.lblCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblCode.Location = New System.Drawing.Point(24, 16)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(216, 32)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "Label1"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.lstItems)
        Me.Frame1.Location = New System.Drawing.Point(8, 56)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(248, 200)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        '
        'lstItems
        '
        Me.lstItems.Location = New System.Drawing.Point(16, 16)
        Me.lstItems.Name = "lstItems"
        Me.lstItems.Size = New System.Drawing.Size(216, 160)
        Me.lstItems.TabIndex = 0
        '
        'cmdOK3
        '
        Me.cmdOK3.Location = New System.Drawing.Point(24, 272)
        Me.cmdOK3.Name = "cmdOK3"
        Me.cmdOK3.TabIndex = 2
        Me.cmdOK3.Text = "OK"
        '
        'cmdCancel3
        '
        Me.cmdCancel3.Location = New System.Drawing.Point(168, 272)
        Me.cmdCancel3.Name = "cmdCancel3"
        Me.cmdCancel3.TabIndex = 3
        Me.cmdCancel3.Text = "Cancel"
        '
        'frmChoose1_a
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(264, 301)
        Me.Controls.Add(Me.cmdCancel3)
        Me.Controls.Add(Me.cmdOK3)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.lblCode)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmChoose1_a"
        Me.Text = "frmChoose1_a"
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
