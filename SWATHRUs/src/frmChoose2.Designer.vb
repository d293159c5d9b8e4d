Partial Class frmChoose2
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    Friend WithEvents optUSGS As System.Windows.Forms.RadioButton
    Friend WithEvents optUser As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK4 As System.Windows.Forms.Button
    Friend WithEvents cmdCancel4 As System.Windows.Forms.Button
    Friend WithEvents optNLCD As System.Windows.Forms.RadioButton
    Friend WithEvents optCDL As System.Windows.Forms.RadioButton
    Friend WithEvents optNLCD2001 As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChoose2))
        Me.optUSGS = New System.Windows.Forms.RadioButton
        Me.optUser = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optCDL = New System.Windows.Forms.RadioButton
        Me.optNLCD2001 = New System.Windows.Forms.RadioButton
        Me.optNLCD = New System.Windows.Forms.RadioButton
        Me.cmdOK4 = New System.Windows.Forms.Button
        Me.cmdCancel4 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optUSGS
        '
        Me.optUSGS.Location = New System.Drawing.Point(16, 16)
        Me.optUSGS.Name = "optUSGS"
        Me.optUSGS.Size = New System.Drawing.Size(120, 24)
        Me.optUSGS.TabIndex = 0
        Me.optUSGS.Text = "LULC USGS Table"
        '
        'optUser
        '
        Me.optUser.Location = New System.Drawing.Point(16, 109)
        Me.optUser.Name = "optUser"
        Me.optUser.Size = New System.Drawing.Size(104, 24)
        Me.optUser.TabIndex = 1
        Me.optUser.Text = "User Table"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optCDL)
        Me.GroupBox1.Controls.Add(Me.optNLCD2001)
        Me.GroupBox1.Controls.Add(Me.optNLCD)
        Me.GroupBox1.Controls.Add(Me.optUSGS)
        Me.GroupBox1.Controls.Add(Me.optUser)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(190, 139)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'optCDL
        '
        Me.optCDL.Location = New System.Drawing.Point(16, 86)
        Me.optCDL.Name = "optCDL"
        Me.optCDL.Size = New System.Drawing.Size(165, 24)
        Me.optCDL.TabIndex = 5
        Me.optCDL.Text = "Cropland Data Layer Table"
        '
        'optNLCD2001
        '
        Me.optNLCD2001.Location = New System.Drawing.Point(16, 64)
        Me.optNLCD2001.Name = "optNLCD2001"
        Me.optNLCD2001.Size = New System.Drawing.Size(153, 24)
        Me.optNLCD2001.TabIndex = 3
        Me.optNLCD2001.Text = "NLCD 2001/2006 Table"
        '
        'optNLCD
        '
        Me.optNLCD.Location = New System.Drawing.Point(16, 40)
        Me.optNLCD.Name = "optNLCD"
        Me.optNLCD.Size = New System.Drawing.Size(128, 24)
        Me.optNLCD.TabIndex = 2
        Me.optNLCD.Text = "NLCD 1992 Table"
        '
        'cmdOK4
        '
        Me.cmdOK4.Location = New System.Drawing.Point(207, 97)
        Me.cmdOK4.Name = "cmdOK4"
        Me.cmdOK4.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK4.TabIndex = 3
        Me.cmdOK4.Text = "OK"
        '
        'cmdCancel4
        '
        Me.cmdCancel4.Location = New System.Drawing.Point(207, 129)
        Me.cmdCancel4.Name = "cmdCancel4"
        Me.cmdCancel4.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel4.TabIndex = 4
        Me.cmdCancel4.Text = "Cancel"
        '
        'frmChoose2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 167)
        Me.Controls.Add(Me.cmdCancel4)
        Me.Controls.Add(Me.cmdOK4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmChoose2"
        Me.Text = "Land Cover Lookup Table"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
