Namespace SWAT_InputFileEdit
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIntegrateAPEX
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIntegrateAPEX))
        Me.grpSplits = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstSubs = New System.Windows.Forms.ListBox
        Me.cmdDelSub = New System.Windows.Forms.Button
        Me.cmdAddSub = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.dgApexSubs = New System.Windows.Forms.DataGrid
        Me.ApexSubs = New System.Windows.Forms.DataGridTableStyle
        Me.Subbasin = New System.Windows.Forms.DataGridTextBoxColumn
        Me.APEXRun = New System.Windows.Forms.DataGridTextBoxColumn
        Me.cmdUpdateFig = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSwatFig = New System.Windows.Forms.Button
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.grpSplits.SuspendLayout()
        CType(Me.dgApexSubs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpSplits
        '
        Me.grpSplits.Controls.Add(Me.Label2)
        Me.grpSplits.Controls.Add(Me.lstSubs)
        Me.grpSplits.Controls.Add(Me.cmdDelSub)
        Me.grpSplits.Controls.Add(Me.cmdAddSub)
        Me.grpSplits.Controls.Add(Me.Label1)
        Me.grpSplits.Controls.Add(Me.dgApexSubs)
        Me.grpSplits.Location = New System.Drawing.Point(12, 12)
        Me.grpSplits.Name = "grpSplits"
        Me.grpSplits.Size = New System.Drawing.Size(518, 240)
        Me.grpSplits.TabIndex = 11
        Me.grpSplits.TabStop = False
        Me.grpSplits.Text = "APEX Integration"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(174, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 16)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Current APEX Subbasins"
        '
        'lstSubs
        '
        Me.lstSubs.FormattingEnabled = True
        Me.lstSubs.Location = New System.Drawing.Point(19, 41)
        Me.lstSubs.Name = "lstSubs"
        Me.lstSubs.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstSubs.Size = New System.Drawing.Size(112, 147)
        Me.lstSubs.TabIndex = 15
        '
        'cmdDelSub
        '
        Me.cmdDelSub.Enabled = False
        Me.cmdDelSub.Location = New System.Drawing.Point(374, 195)
        Me.cmdDelSub.Name = "cmdDelSub"
        Me.cmdDelSub.Size = New System.Drawing.Size(120, 28)
        Me.cmdDelSub.TabIndex = 14
        Me.cmdDelSub.Text = "Delete Subbasin"
        '
        'cmdAddSub
        '
        Me.cmdAddSub.Enabled = False
        Me.cmdAddSub.Location = New System.Drawing.Point(19, 195)
        Me.cmdAddSub.Name = "cmdAddSub"
        Me.cmdAddSub.Size = New System.Drawing.Size(112, 28)
        Me.cmdAddSub.TabIndex = 12
        Me.cmdAddSub.Text = "Add Subbasin"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select APEX Subbasin"
        '
        'dgApexSubs
        '
        Me.dgApexSubs.DataMember = ""
        Me.dgApexSubs.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgApexSubs.Location = New System.Drawing.Point(175, 41)
        Me.dgApexSubs.Name = "dgApexSubs"
        Me.dgApexSubs.Size = New System.Drawing.Size(319, 147)
        Me.dgApexSubs.TabIndex = 4
        Me.dgApexSubs.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.ApexSubs})
        '
        'ApexSubs
        '
        Me.ApexSubs.DataGrid = Me.dgApexSubs
        Me.ApexSubs.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Subbasin, Me.APEXRun})
        Me.ApexSubs.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.ApexSubs.MappingName = "tblApexSubs"
        Me.ApexSubs.PreferredColumnWidth = 150
        '
        'Subbasin
        '
        Me.Subbasin.Format = ""
        Me.Subbasin.FormatInfo = Nothing
        Me.Subbasin.HeaderText = "Subbasin"
        Me.Subbasin.MappingName = "Subbasin"
        Me.Subbasin.Width = 55
        '
        'APEXRun
        '
        Me.APEXRun.Format = ""
        Me.APEXRun.FormatInfo = Nothing
        Me.APEXRun.HeaderText = "APEX TxtInOut Folder"
        Me.APEXRun.MappingName = "ApexTxtInOut"
        Me.APEXRun.Width = 220
        '
        'cmdUpdateFig
        '
        Me.cmdUpdateFig.Enabled = False
        Me.cmdUpdateFig.Location = New System.Drawing.Point(422, 258)
        Me.cmdUpdateFig.Name = "cmdUpdateFig"
        Me.cmdUpdateFig.Size = New System.Drawing.Size(108, 45)
        Me.cmdUpdateFig.TabIndex = 12
        Me.cmdUpdateFig.Text = "Update to APEX Integrated Model"
        Me.cmdUpdateFig.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(323, 258)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(93, 45)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSwatFig
        '
        Me.cmdSwatFig.Location = New System.Drawing.Point(12, 260)
        Me.cmdSwatFig.Name = "cmdSwatFig"
        Me.cmdSwatFig.Size = New System.Drawing.Size(131, 43)
        Me.cmdSwatFig.TabIndex = 14
        Me.cmdSwatFig.Text = "Reset to Original SWAT Model"
        Me.cmdSwatFig.UseVisualStyleBackColor = True
        '
        'ContextMenu1
        '
        Me.ContextMenu1.Name = "ContextMenuStrip1"
        Me.ContextMenu1.Size = New System.Drawing.Size(61, 4)
        '
        'frmIntegrateAPEX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(546, 315)
        Me.ContextMenuStrip = Me.ContextMenu1
        Me.Controls.Add(Me.cmdSwatFig)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdUpdateFig)
        Me.Controls.Add(Me.grpSplits)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmIntegrateAPEX"
        Me.Text = "Integrate APEX Model"
        Me.grpSplits.ResumeLayout(False)
        CType(Me.dgApexSubs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpSplits As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDelSub As System.Windows.Forms.Button
    Friend WithEvents cmdAddSub As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgApexSubs As System.Windows.Forms.DataGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstSubs As System.Windows.Forms.ListBox
    Friend WithEvents cmdUpdateFig As System.Windows.Forms.Button
    Friend WithEvents ApexSubs As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Subbasin As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents APEXRun As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSwatFig As System.Windows.Forms.Button
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenuStrip
End Class
End Namespace
