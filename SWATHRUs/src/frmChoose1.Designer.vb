<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChoose1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmbLCDBF As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK2 As System.Windows.Forms.Button
    Friend WithEvents cmdCancel2 As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmChoose1))
        Me.cmbLCDBF = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdOK2 = New System.Windows.Forms.Button
        Me.cmdCancel2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbLCDBF
        '
        Me.cmbLCDBF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLCDBF.Location = New System.Drawing.Point(16, 24)
        Me.cmbLCDBF.Name = "cmbLCDBF"
        Me.cmbLCDBF.Size = New System.Drawing.Size(160, 21)
        Me.cmbLCDBF.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbLCDBF)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 64)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Land Cover Database"
        '
        'cmdOK2
        '
        Me.cmdOK2.Location = New System.Drawing.Point(224, 16)
        Me.cmdOK2.Name = "cmdOK2"
        Me.cmdOK2.TabIndex = 2
        Me.cmdOK2.Text = "OK"
        '
        'cmdCancel2
        '
        Me.cmdCancel2.Location = New System.Drawing.Point(224, 48)
        Me.cmdCancel2.Name = "cmdCancel2"
        Me.cmdCancel2.TabIndex = 3
        Me.cmdCancel2.Text = "Cancel"
        '
        'frmChoose1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(312, 101)
        Me.Controls.Add(Me.cmdCancel2)
        Me.Controls.Add(Me.cmdOK2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmChoose1"
        Me.Text = "SWAT Land Use"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
