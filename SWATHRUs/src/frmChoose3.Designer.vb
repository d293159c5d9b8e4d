Partial Class frmChoose3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lstItems2 As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK7 As System.Windows.Forms.Button
    Friend WithEvents cmdCancel5 As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmChoose3))
        Me.lstItems2 = New System.Windows.Forms.ListBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdOK7 = New System.Windows.Forms.Button
        Me.cmdCancel5 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstItems2
        '
        Me.lstItems2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstItems2.ItemHeight = 17
        Me.lstItems2.Location = New System.Drawing.Point(12, 28)
        Me.lstItems2.Name = "lstItems2"
        Me.lstItems2.Size = New System.Drawing.Size(238, 140)
        Me.lstItems2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstItems2)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(19, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(259, 194)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select the soil"
        '
        'cmdOK7
        '
        Me.cmdOK7.Location = New System.Drawing.Point(38, 222)
        Me.cmdOK7.Name = "cmdOK7"
        Me.cmdOK7.Size = New System.Drawing.Size(90, 26)
        Me.cmdOK7.TabIndex = 2
        Me.cmdOK7.Text = "OK"
        '
        'cmdCancel5
        '
        Me.cmdCancel5.Location = New System.Drawing.Point(184, 224)
        Me.cmdCancel5.Name = "cmdCancel5"
        Me.cmdCancel5.Size = New System.Drawing.Size(90, 26)
        Me.cmdCancel5.TabIndex = 3
        Me.cmdCancel5.Text = "Cancel"
        '
        'frmChoose3
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(316, 273)
        Me.Controls.Add(Me.cmdCancel5)
        Me.Controls.Add(Me.cmdOK7)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmChoose3"
        Me.Text = "User Soil"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
