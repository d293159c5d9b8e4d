Namespace SWAT_InputFileEdit
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWriteInputFiles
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents sb1 As System.Windows.Forms.StatusBar
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents cmdSelAll As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWriteInputFiles))
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.sb1 = New System.Windows.Forms.StatusBar()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.cmdSelAll = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstFiles
        '
        Me.lstFiles.Items.AddRange(New Object() {".Sol", ".Wgn", ".Sub/.Sno", ".Hru", ".Rte", ".Gw", ".Wus", ".Mgt", ".Chm", ".Pnd", ".Lid", ".Swq", ".Bsn", ".Wwq", ".Res/.Lwq", ".Sep", ".Ops", ".Lup", "plant.dat", "urban.dat", "pest.dat", "fert.dat", "till.dat", "septwq.dat", "point source/inlets"})
        Me.lstFiles.Location = New System.Drawing.Point(16, 32)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFiles.Size = New System.Drawing.Size(152, 160)
        Me.lstFiles.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select Input Files to Rewrite:"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(180, 159)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 40)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(180, 111)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 40)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "Write Files"
        '
        'sb1
        '
        Me.sb1.Location = New System.Drawing.Point(0, 207)
        Me.sb1.Name = "sb1"
        Me.sb1.Size = New System.Drawing.Size(288, 16)
        Me.sb1.TabIndex = 4
        '
        'cmdSelAll
        '
        Me.cmdSelAll.Location = New System.Drawing.Point(180, 62)
        Me.cmdSelAll.Name = "cmdSelAll"
        Me.cmdSelAll.Size = New System.Drawing.Size(80, 40)
        Me.cmdSelAll.TabIndex = 5
        Me.cmdSelAll.Text = "Select All"
        '
        'frmWriteInputFiles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(288, 223)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.cmdSelAll)
        Me.Controls.Add(Me.sb1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstFiles)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmWriteInputFiles"
        Me.Text = "Rewrite SWAT Input Files"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
