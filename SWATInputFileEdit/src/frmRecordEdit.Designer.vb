Namespace SWAT_InputFileEdit
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecordEdit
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

    Friend WithEvents lblRecord As System.Windows.Forms.Label
    Friend WithEvents cboRecord As System.Windows.Forms.ComboBox
    Friend WithEvents pnlFields As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblRecord = New System.Windows.Forms.Label()
        Me.cboRecord = New System.Windows.Forms.ComboBox()
        Me.pnlFields = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblRecord
        '
        Me.lblRecord.Location = New System.Drawing.Point(8, 8)
        Me.lblRecord.Name = "lblRecord"
        Me.lblRecord.Size = New System.Drawing.Size(200, 16)
        Me.lblRecord.Text = "Select Record"
        '
        'cboRecord
        '
        Me.cboRecord.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRecord.Location = New System.Drawing.Point(8, 26)
        Me.cboRecord.Name = "cboRecord"
        Me.cboRecord.Size = New System.Drawing.Size(260, 21)
        '
        'pnlFields
        '
        Me.pnlFields.AutoScroll = True
        Me.pnlFields.ColumnCount = 2
        Me.pnlFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFields.Name = "pnlFields"
        '
        'pnlButtons
        '
        Me.pnlButtons.AutoSize = True
        Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdEdit, Me.cmdSave, Me.cmdCancel, Me.cmdAdd, Me.cmdDelete, Me.cmdExit})
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Name = "pnlButtons"
        '
        'cmdEdit
        '
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Text = "Edit Values"
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Text = "Save Edits"
        '
        'cmdCancel
        '
        Me.cmdCancel.Enabled = False
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Text = "Cancel Edits"
        '
        'cmdAdd
        '
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Text = "Add New"
        Me.cmdAdd.Visible = False
        '
        'cmdDelete
        '
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.Visible = False
        '
        'cmdExit
        '
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Text = "Exit"
        '
        'frmRecordEdit
        '
        Me.ClientSize = New System.Drawing.Size(476, 488)
        Me.Padding = New System.Windows.Forms.Padding(8, 56, 8, 8)
        Me.Controls.Add(Me.lblRecord)
        Me.Controls.Add(Me.cboRecord)
        Me.Controls.Add(Me.pnlFields)
        Me.Controls.Add(Me.pnlButtons)
        Me.Name = "frmRecordEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
