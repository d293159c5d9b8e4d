Partial Class frmURN
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmURN))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtNumTracArcs = New System.Windows.Forms.TextBox()
        Me.txtThreshold = New System.Windows.Forms.TextBox()
        Me.txtCellside = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(256, 128)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(97, 25)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtNumTracArcs)
        Me.Frame1.Controls.Add(Me.txtThreshold)
        Me.Frame1.Controls.Add(Me.txtCellside)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(345, 113)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Upscaled Flow Direction"
        '
        'txtNumTracArcs
        '
        Me.txtNumTracArcs.AcceptsReturn = True
        Me.txtNumTracArcs.AutoSize = False
        Me.txtNumTracArcs.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumTracArcs.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNumTracArcs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumTracArcs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNumTracArcs.Location = New System.Drawing.Point(176, 72)
        Me.txtNumTracArcs.MaxLength = 0
        Me.txtNumTracArcs.Name = "txtNumTracArcs"
        Me.txtNumTracArcs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNumTracArcs.Size = New System.Drawing.Size(97, 19)
        Me.txtNumTracArcs.TabIndex = 9
        Me.txtNumTracArcs.Text = ""
        '
        'txtThreshold
        '
        Me.txtThreshold.AcceptsReturn = True
        Me.txtThreshold.AutoSize = False
        Me.txtThreshold.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreshold.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreshold.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThreshold.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreshold.Location = New System.Drawing.Point(176, 24)
        Me.txtThreshold.MaxLength = 0
        Me.txtThreshold.Name = "txtThreshold"
        Me.txtThreshold.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreshold.Size = New System.Drawing.Size(97, 19)
        Me.txtThreshold.TabIndex = 4
        Me.txtThreshold.Text = ""
        '
        'txtCellside
        '
        Me.txtCellside.AcceptsReturn = True
        Me.txtCellside.AutoSize = False
        Me.txtCellside.BackColor = System.Drawing.SystemColors.Window
        Me.txtCellside.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCellside.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCellside.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCellside.Location = New System.Drawing.Point(176, 48)
        Me.txtCellside.MaxLength = 0
        Me.txtCellside.Name = "txtCellside"
        Me.txtCellside.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCellside.Size = New System.Drawing.Size(97, 19)
        Me.txtCellside.TabIndex = 0
        Me.txtCellside.Text = ""
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(105, 17)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Number of Trace Arcs"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(280, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(25, 17)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "%"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(280, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(25, 17)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "m"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(57, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Threshold"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(65, 17)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Cell side"
        '
        'frmURN
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(358, 156)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmURN"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Upscaled River Network"
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents txtNumTracArcs As System.Windows.Forms.TextBox
    Public WithEvents txtThreshold As System.Windows.Forms.TextBox
    Public WithEvents txtCellside As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public ToolTip1 As System.Windows.Forms.ToolTip
#End Region
End Class
