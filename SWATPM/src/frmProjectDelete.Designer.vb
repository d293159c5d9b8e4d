Namespace SWAT_PM
Partial Class frmProjectDelete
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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProjectDelete))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdBrowseSwatGDB = New System.Windows.Forms.Button
        Me.cmdBrowseOutGDB = New System.Windows.Forms.Button
        Me.txtPrjDir = New System.Windows.Forms.TextBox
        Me.cmdBrowsePrjDir = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraSWATGDB = New System.Windows.Forms.GroupBox
        Me.txtSWATGDB = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.fraOutGDB = New System.Windows.Forms.GroupBox
        Me.txtOutGDB = New System.Windows.Forms.TextBox
        Me.lblOutGDB = New System.Windows.Forms.Label
        Me.fraPrjDir = New System.Windows.Forms.GroupBox
        Me.lblHelp = New System.Windows.Forms.Label
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.fraSWATGDB.SuspendLayout()
        Me.fraOutGDB.SuspendLayout()
        Me.fraPrjDir.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdBrowseSwatGDB
        '
        Me.cmdBrowseSwatGDB.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseSwatGDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseSwatGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseSwatGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseSwatGDB.Image = CType(resources.GetObject("cmdBrowseSwatGDB.Image"), System.Drawing.Image)
        Me.cmdBrowseSwatGDB.Location = New System.Drawing.Point(312, 40)
        Me.cmdBrowseSwatGDB.Name = "cmdBrowseSwatGDB"
        Me.cmdBrowseSwatGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseSwatGDB.Size = New System.Drawing.Size(25, 20)
        Me.cmdBrowseSwatGDB.TabIndex = 10
        Me.cmdBrowseSwatGDB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.cmdBrowseSwatGDB, "Open file")
        '
        'cmdBrowseOutGDB
        '
        Me.cmdBrowseOutGDB.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseOutGDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseOutGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseOutGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseOutGDB.Image = CType(resources.GetObject("cmdBrowseOutGDB.Image"), System.Drawing.Image)
        Me.cmdBrowseOutGDB.Location = New System.Drawing.Point(392, 32)
        Me.cmdBrowseOutGDB.Name = "cmdBrowseOutGDB"
        Me.cmdBrowseOutGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseOutGDB.Size = New System.Drawing.Size(25, 20)
        Me.cmdBrowseOutGDB.TabIndex = 6
        Me.cmdBrowseOutGDB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.cmdBrowseOutGDB, "Open file")
        '
        'txtPrjDir
        '
        Me.txtPrjDir.AcceptsReturn = True
        Me.txtPrjDir.AutoSize = False
        Me.txtPrjDir.BackColor = System.Drawing.SystemColors.Window
        Me.txtPrjDir.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPrjDir.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrjDir.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPrjDir.Location = New System.Drawing.Point(16, 72)
        Me.txtPrjDir.MaxLength = 0
        Me.txtPrjDir.Name = "txtPrjDir"
        Me.txtPrjDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPrjDir.Size = New System.Drawing.Size(361, 21)
        Me.txtPrjDir.TabIndex = 4
        Me.txtPrjDir.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtPrjDir, "A directory in which you have write access to store intermediate and output files" & _
                ".")
        '
        'cmdBrowsePrjDir
        '
        Me.cmdBrowsePrjDir.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowsePrjDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowsePrjDir.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowsePrjDir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowsePrjDir.Image = CType(resources.GetObject("cmdBrowsePrjDir.Image"), System.Drawing.Image)
        Me.cmdBrowsePrjDir.Location = New System.Drawing.Point(392, 72)
        Me.cmdBrowsePrjDir.Name = "cmdBrowsePrjDir"
        Me.cmdBrowsePrjDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowsePrjDir.Size = New System.Drawing.Size(25, 20)
        Me.cmdBrowsePrjDir.TabIndex = 3
        Me.cmdBrowsePrjDir.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.cmdBrowsePrjDir, "Open file")
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(96, 208)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(73, 25)
        Me.cmdOk.TabIndex = 14
        Me.cmdOk.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(264, 208)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "Cancel"
        '
        'fraSWATGDB
        '
        Me.fraSWATGDB.BackColor = System.Drawing.SystemColors.Control
        Me.fraSWATGDB.Controls.Add(Me.txtSWATGDB)
        Me.fraSWATGDB.Controls.Add(Me.cmdBrowseSwatGDB)
        Me.fraSWATGDB.Controls.Add(Me.Label2)
        Me.fraSWATGDB.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSWATGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSWATGDB.Location = New System.Drawing.Point(8, 456)
        Me.fraSWATGDB.Name = "fraSWATGDB"
        Me.fraSWATGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSWATGDB.Size = New System.Drawing.Size(353, 73)
        Me.fraSWATGDB.TabIndex = 9
        Me.fraSWATGDB.TabStop = False
        Me.fraSWATGDB.Text = "SWAT Parameter Geodatabase"
        '
        'txtSWATGDB
        '
        Me.txtSWATGDB.AcceptsReturn = True
        Me.txtSWATGDB.AutoSize = False
        Me.txtSWATGDB.BackColor = System.Drawing.SystemColors.Window
        Me.txtSWATGDB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSWATGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSWATGDB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSWATGDB.Location = New System.Drawing.Point(16, 40)
        Me.txtSWATGDB.MaxLength = 0
        Me.txtSWATGDB.Name = "txtSWATGDB"
        Me.txtSWATGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSWATGDB.Size = New System.Drawing.Size(281, 19)
        Me.txtSWATGDB.TabIndex = 11
        Me.txtSWATGDB.Text = ""
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(209, 17)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Personal Geodatabase Name(*.mdb)"
        '
        'fraOutGDB
        '
        Me.fraOutGDB.BackColor = System.Drawing.SystemColors.Control
        Me.fraOutGDB.Controls.Add(Me.txtOutGDB)
        Me.fraOutGDB.Controls.Add(Me.cmdBrowseOutGDB)
        Me.fraOutGDB.Controls.Add(Me.lblOutGDB)
        Me.fraOutGDB.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOutGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOutGDB.Location = New System.Drawing.Point(8, 128)
        Me.fraOutGDB.Name = "fraOutGDB"
        Me.fraOutGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraOutGDB.Size = New System.Drawing.Size(425, 65)
        Me.fraOutGDB.TabIndex = 5
        Me.fraOutGDB.TabStop = False
        Me.fraOutGDB.Text = "SWAT Project Geodatabase"
        '
        'txtOutGDB
        '
        Me.txtOutGDB.AcceptsReturn = True
        Me.txtOutGDB.AutoSize = False
        Me.txtOutGDB.BackColor = System.Drawing.SystemColors.Window
        Me.txtOutGDB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOutGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutGDB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOutGDB.Location = New System.Drawing.Point(16, 32)
        Me.txtOutGDB.MaxLength = 0
        Me.txtOutGDB.Name = "txtOutGDB"
        Me.txtOutGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOutGDB.Size = New System.Drawing.Size(361, 21)
        Me.txtOutGDB.TabIndex = 7
        Me.txtOutGDB.Text = ""
        '
        'lblOutGDB
        '
        Me.lblOutGDB.BackColor = System.Drawing.SystemColors.Control
        Me.lblOutGDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOutGDB.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutGDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOutGDB.Location = New System.Drawing.Point(8, 16)
        Me.lblOutGDB.Name = "lblOutGDB"
        Me.lblOutGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOutGDB.Size = New System.Drawing.Size(209, 17)
        Me.lblOutGDB.TabIndex = 8
        Me.lblOutGDB.Text = "Personal Geodatabase Name(*.mdb)"
        '
        'fraPrjDir
        '
        Me.fraPrjDir.BackColor = System.Drawing.SystemColors.Control
        Me.fraPrjDir.Controls.Add(Me.txtPrjDir)
        Me.fraPrjDir.Controls.Add(Me.cmdBrowsePrjDir)
        Me.fraPrjDir.Controls.Add(Me.lblHelp)
        Me.fraPrjDir.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPrjDir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPrjDir.Location = New System.Drawing.Point(8, 16)
        Me.fraPrjDir.Name = "fraPrjDir"
        Me.fraPrjDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPrjDir.Size = New System.Drawing.Size(425, 104)
        Me.fraPrjDir.TabIndex = 2
        Me.fraPrjDir.TabStop = False
        Me.fraPrjDir.Text = "Project Directory"
        '
        'lblHelp
        '
        Me.lblHelp.BackColor = System.Drawing.SystemColors.Control
        Me.lblHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHelp.Location = New System.Drawing.Point(16, 24)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHelp.Size = New System.Drawing.Size(401, 40)
        Me.lblHelp.TabIndex = 15
        Me.lblHelp.Text = "The project directory folder will not be deleted, but the SWAT directory structure" & _
            " inside it will be deleted.  In addition, the SWAT Project Geodatabase listed bel" & _
            "ow, the Raster Stotrage Geodatabase, and the ArcMap document will be deleted."
        '
        'frmProjectDelete
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(449, 242)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraSWATGDB)
        Me.Controls.Add(Me.fraOutGDB)
        Me.Controls.Add(Me.fraPrjDir)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmProjectDelete"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Delete SWAT Project"
        Me.fraSWATGDB.ResumeLayout(False)
        Me.fraOutGDB.ResumeLayout(False)
        Me.fraPrjDir.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents txtSWATGDB As System.Windows.Forms.TextBox
	Public WithEvents cmdBrowseSwatGDB As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents fraSWATGDB As System.Windows.Forms.GroupBox
	Public WithEvents txtOutGDB As System.Windows.Forms.TextBox
	Public WithEvents cmdBrowseOutGDB As System.Windows.Forms.Button
	Public WithEvents lblOutGDB As System.Windows.Forms.Label
	Public WithEvents fraOutGDB As System.Windows.Forms.GroupBox
	Public WithEvents txtPrjDir As System.Windows.Forms.TextBox
	Public WithEvents cmdBrowsePrjDir As System.Windows.Forms.Button
	Public WithEvents fraPrjDir As System.Windows.Forms.GroupBox
	Public WithEvents lblHelp As System.Windows.Forms.Label
	Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
#End Region
End Class
End Namespace
