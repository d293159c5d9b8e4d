Namespace SWAT_RunSwat
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSwatOutput
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.grpFiles = New System.Windows.Forms.GroupBox
        Me.chkRch = New System.Windows.Forms.CheckBox
        Me.chkSub = New System.Windows.Forms.CheckBox
        Me.chkHru = New System.Windows.Forms.CheckBox
        Me.cmdImport = New System.Windows.Forms.Button
        Me.cmdOpenStd = New System.Windows.Forms.Button
        Me.grpSave = New System.Windows.Forms.GroupBox
        Me.lblSim = New System.Windows.Forms.Label
        Me.txtSimName = New System.Windows.Forms.TextBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpFiles.SuspendLayout()
        Me.grpSave.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFiles
        '
        Me.grpFiles.Controls.Add(Me.chkRch)
        Me.grpFiles.Controls.Add(Me.chkSub)
        Me.grpFiles.Controls.Add(Me.chkHru)
        Me.grpFiles.Controls.Add(Me.cmdImport)
        Me.grpFiles.Controls.Add(Me.cmdOpenStd)
        Me.grpFiles.Location = New System.Drawing.Point(12, 12)
        Me.grpFiles.Name = "grpFiles"
        Me.grpFiles.Size = New System.Drawing.Size(320, 90)
        Me.grpFiles.TabIndex = 0
        Me.grpFiles.TabStop = False
        Me.grpFiles.Text = "SWAT Output Files"
        '
        'chkRch
        '
        Me.chkRch.Checked = True
        Me.chkRch.Location = New System.Drawing.Point(8, 20)
        Me.chkRch.Name = "chkRch"
        Me.chkRch.Size = New System.Drawing.Size(90, 20)
        Me.chkRch.TabIndex = 1
        Me.chkRch.Text = "output.rch"
        '
        'chkSub
        '
        Me.chkSub.Checked = True
        Me.chkSub.Location = New System.Drawing.Point(110, 20)
        Me.chkSub.Name = "chkSub"
        Me.chkSub.Size = New System.Drawing.Size(90, 20)
        Me.chkSub.TabIndex = 2
        Me.chkSub.Text = "output.sub"
        '
        'chkHru
        '
        Me.chkHru.Checked = True
        Me.chkHru.Location = New System.Drawing.Point(212, 20)
        Me.chkHru.Name = "chkHru"
        Me.chkHru.Size = New System.Drawing.Size(90, 20)
        Me.chkHru.TabIndex = 3
        Me.chkHru.Text = "output.hru"
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(8, 48)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(150, 32)
        Me.cmdImport.TabIndex = 4
        Me.cmdImport.Text = "Import Files to Database"
        '
        'cmdOpenStd
        '
        Me.cmdOpenStd.Location = New System.Drawing.Point(166, 48)
        Me.cmdOpenStd.Name = "cmdOpenStd"
        Me.cmdOpenStd.Size = New System.Drawing.Size(146, 32)
        Me.cmdOpenStd.TabIndex = 5
        Me.cmdOpenStd.Text = "Open output.std"
        '
        'grpSave
        '
        Me.grpSave.Controls.Add(Me.lblSim)
        Me.grpSave.Controls.Add(Me.txtSimName)
        Me.grpSave.Controls.Add(Me.cmdSave)
        Me.grpSave.Location = New System.Drawing.Point(12, 110)
        Me.grpSave.Name = "grpSave"
        Me.grpSave.Size = New System.Drawing.Size(320, 60)
        Me.grpSave.TabIndex = 6
        Me.grpSave.TabStop = False
        Me.grpSave.Text = "Save SWAT Simulation"
        '
        'lblSim
        '
        Me.lblSim.Location = New System.Drawing.Point(8, 26)
        Me.lblSim.Name = "lblSim"
        Me.lblSim.Size = New System.Drawing.Size(70, 16)
        Me.lblSim.Text = "Name :"
        '
        'txtSimName
        '
        Me.txtSimName.Location = New System.Drawing.Point(80, 22)
        Me.txtSimName.Name = "txtSimName"
        Me.txtSimName.Size = New System.Drawing.Size(120, 20)
        Me.txtSimName.TabIndex = 7
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(210, 16)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(102, 32)
        Me.cmdSave.TabIndex = 8
        Me.cmdSave.Text = "Save Simulation"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(232, 180)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 32)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        '
        'frmSwatOutput
        '
        Me.ClientSize = New System.Drawing.Size(344, 224)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.grpFiles)
        Me.Controls.Add(Me.grpSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.Name = "frmSwatOutput"
        Me.Text = "Read SWAT Output"
        Me.grpFiles.ResumeLayout(False)
        Me.grpSave.ResumeLayout(False)
        Me.grpSave.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents grpFiles As System.Windows.Forms.GroupBox
    Friend WithEvents chkRch As System.Windows.Forms.CheckBox
    Friend WithEvents chkSub As System.Windows.Forms.CheckBox
    Friend WithEvents chkHru As System.Windows.Forms.CheckBox
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents cmdOpenStd As System.Windows.Forms.Button
    Friend WithEvents grpSave As System.Windows.Forms.GroupBox
    Friend WithEvents lblSim As System.Windows.Forms.Label
    Friend WithEvents txtSimName As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
