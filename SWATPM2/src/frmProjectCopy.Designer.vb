Partial Class frmProjectCopy
#Region "Windows Form Designer generated code "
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdBrowseDestinationGDB As System.Windows.Forms.Button
	Public WithEvents txtDestinationGDB As System.Windows.Forms.TextBox
	Public WithEvents lblDestinationGDB As System.Windows.Forms.Label
	Public WithEvents fraDestinationGDB As System.Windows.Forms.GroupBox
	Public WithEvents txtSourceGDB As System.Windows.Forms.TextBox
	Public WithEvents cmdBrowseSourceGDB As System.Windows.Forms.Button
	Public WithEvents lblSourceGDB As System.Windows.Forms.Label
	Public WithEvents fraSourceGDB As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdCopy As System.Windows.Forms.Button
	'Note: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProjectCopy))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdBrowseDestinationGDB = New System.Windows.Forms.Button
        Me.cmdBrowseSourceGDB = New System.Windows.Forms.Button
        Me.fraDestinationGDB = New System.Windows.Forms.GroupBox
        Me.txtDestinationGDB = New System.Windows.Forms.TextBox
        Me.lblDestinationGDB = New System.Windows.Forms.Label
        Me.fraSourceGDB = New System.Windows.Forms.GroupBox
        Me.txtSourceGDB = New System.Windows.Forms.TextBox
        Me.lblSourceGDB = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.fraDestinationGDB.SuspendLayout()
        Me.fraSourceGDB.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdBrowseDestinationGDB
        '
        Me.cmdBrowseDestinationGDB.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseDestinationGDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseDestinationGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseDestinationGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseDestinationGDB.Image = CType(resources.GetObject("cmdBrowseDestinationGDB.Image"), System.Drawing.Image)
        Me.cmdBrowseDestinationGDB.Location = New System.Drawing.Point(392, 32)
        Me.cmdBrowseDestinationGDB.Name = "cmdBrowseDestinationGDB"
        Me.cmdBrowseDestinationGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseDestinationGDB.Size = New System.Drawing.Size(25, 20)
        Me.cmdBrowseDestinationGDB.TabIndex = 8
        Me.cmdBrowseDestinationGDB.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdBrowseDestinationGDB, "Open file")
        '
        'cmdBrowseSourceGDB
        '
        Me.cmdBrowseSourceGDB.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseSourceGDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseSourceGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseSourceGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseSourceGDB.Image = CType(resources.GetObject("cmdBrowseSourceGDB.Image"), System.Drawing.Image)
        Me.cmdBrowseSourceGDB.Location = New System.Drawing.Point(392, 32)
        Me.cmdBrowseSourceGDB.Name = "cmdBrowseSourceGDB"
        Me.cmdBrowseSourceGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseSourceGDB.Size = New System.Drawing.Size(25, 20)
        Me.cmdBrowseSourceGDB.TabIndex = 3
        Me.cmdBrowseSourceGDB.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdBrowseSourceGDB, "Open file")
        '
        'fraDestinationGDB
        '
        Me.fraDestinationGDB.BackColor = System.Drawing.SystemColors.Control
        Me.fraDestinationGDB.Controls.Add(Me.cmdBrowseDestinationGDB)
        Me.fraDestinationGDB.Controls.Add(Me.txtDestinationGDB)
        Me.fraDestinationGDB.Controls.Add(Me.lblDestinationGDB)
        Me.fraDestinationGDB.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDestinationGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDestinationGDB.Location = New System.Drawing.Point(16, 96)
        Me.fraDestinationGDB.Name = "fraDestinationGDB"
        Me.fraDestinationGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDestinationGDB.Size = New System.Drawing.Size(433, 65)
        Me.fraDestinationGDB.TabIndex = 6
        Me.fraDestinationGDB.TabStop = False
        Me.fraDestinationGDB.Text = "Save New SWAT Project As..."
        '
        'txtDestinationGDB
        '
        Me.txtDestinationGDB.AcceptsReturn = True
        Me.txtDestinationGDB.AutoSize = False
        Me.txtDestinationGDB.BackColor = System.Drawing.SystemColors.Window
        Me.txtDestinationGDB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDestinationGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDestinationGDB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDestinationGDB.Location = New System.Drawing.Point(8, 32)
        Me.txtDestinationGDB.MaxLength = 0
        Me.txtDestinationGDB.Name = "txtDestinationGDB"
        Me.txtDestinationGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDestinationGDB.Size = New System.Drawing.Size(369, 21)
        Me.txtDestinationGDB.TabIndex = 7
        Me.txtDestinationGDB.Text = ""
        '
        'lblDestinationGDB
        '
        Me.lblDestinationGDB.BackColor = System.Drawing.SystemColors.Control
        Me.lblDestinationGDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDestinationGDB.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestinationGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDestinationGDB.Location = New System.Drawing.Point(8, 16)
        Me.lblDestinationGDB.Name = "lblDestinationGDB"
        Me.lblDestinationGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDestinationGDB.Size = New System.Drawing.Size(209, 17)
        Me.lblDestinationGDB.TabIndex = 9
        Me.lblDestinationGDB.Text = "Destination Folder"
        '
        'fraSourceGDB
        '
        Me.fraSourceGDB.BackColor = System.Drawing.SystemColors.Control
        Me.fraSourceGDB.Controls.Add(Me.txtSourceGDB)
        Me.fraSourceGDB.Controls.Add(Me.cmdBrowseSourceGDB)
        Me.fraSourceGDB.Controls.Add(Me.lblSourceGDB)
        Me.fraSourceGDB.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSourceGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSourceGDB.Location = New System.Drawing.Point(16, 16)
        Me.fraSourceGDB.Name = "fraSourceGDB"
        Me.fraSourceGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSourceGDB.Size = New System.Drawing.Size(433, 65)
        Me.fraSourceGDB.TabIndex = 2
        Me.fraSourceGDB.TabStop = False
        Me.fraSourceGDB.Text = "Source Project to Copy"
        '
        'txtSourceGDB
        '
        Me.txtSourceGDB.AcceptsReturn = True
        Me.txtSourceGDB.AutoSize = False
        Me.txtSourceGDB.BackColor = System.Drawing.SystemColors.Window
        Me.txtSourceGDB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSourceGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSourceGDB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSourceGDB.Location = New System.Drawing.Point(8, 32)
        Me.txtSourceGDB.MaxLength = 0
        Me.txtSourceGDB.Name = "txtSourceGDB"
        Me.txtSourceGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSourceGDB.Size = New System.Drawing.Size(369, 21)
        Me.txtSourceGDB.TabIndex = 4
        Me.txtSourceGDB.Text = ""
        '
        'lblSourceGDB
        '
        Me.lblSourceGDB.BackColor = System.Drawing.SystemColors.Control
        Me.lblSourceGDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSourceGDB.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSourceGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSourceGDB.Location = New System.Drawing.Point(8, 16)
        Me.lblSourceGDB.Name = "lblSourceGDB"
        Me.lblSourceGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSourceGDB.Size = New System.Drawing.Size(209, 17)
        Me.lblSourceGDB.TabIndex = 5
        Me.lblSourceGDB.Text = "Personal Geodatabase Name(*.mdb)"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(256, 176)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdCopy
        '
        Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.Location = New System.Drawing.Point(120, 176)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopy.Size = New System.Drawing.Size(81, 25)
        Me.cmdCopy.TabIndex = 0
        Me.cmdCopy.Text = "OK"
        '
        'frmProjectCopy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(465, 213)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.fraDestinationGDB)
        Me.Controls.Add(Me.fraSourceGDB)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdCopy)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(184, 250)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProjectCopy"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Copy SWAT Project"
        Me.fraDestinationGDB.ResumeLayout(False)
        Me.fraSourceGDB.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
#End Region 
End Class
