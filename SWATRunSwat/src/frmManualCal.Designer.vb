Namespace SWAT_RunSwat
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManualCal
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpSelected As System.Windows.Forms.GroupBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents lstSlope As System.Windows.Forms.ListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lstLandUse As System.Windows.Forms.ListBox
    Friend WithEvents lstSoils As System.Windows.Forms.ListBox
    Friend WithEvents lstSubbasins As System.Windows.Forms.ListBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmManualCal))
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.txtVal = New System.Windows.Forms.TextBox()
        Me.cboParam = New System.Windows.Forms.ComboBox()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboOp = New System.Windows.Forms.ComboBox()
        Me.lblEx = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.grpSelected = New System.Windows.Forms.GroupBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lstSlope = New System.Windows.Forms.ListBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lstLandUse = New System.Windows.Forms.ListBox()
        Me.lstSoils = New System.Windows.Forms.ListBox()
        Me.lstSubbasins = New System.Windows.Forms.ListBox()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.GroupBox1.SuspendLayout()
        Me.grpSelected.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Enabled = False
        Me.cmdUpdate.Location = New System.Drawing.Point(165, 269)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(86, 37)
        Me.cmdUpdate.TabIndex = 19
        Me.cmdUpdate.Text = "Update Parameter"
        '
        'txtVal
        '
        Me.txtVal.Location = New System.Drawing.Point(237, 34)
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(73, 20)
        Me.txtVal.TabIndex = 18
        '
        'cboParam
        '
        Me.cboParam.Items.AddRange(New Object() {"CN2", "AWC", "KSAT"})
        Me.cboParam.Location = New System.Drawing.Point(10, 34)
        Me.cboParam.Name = "cboParam"
        Me.cboParam.Size = New System.Drawing.Size(100, 21)
        Me.cboParam.TabIndex = 20
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(261, 269)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(73, 37)
        Me.cmdExit.TabIndex = 21
        Me.cmdExit.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 14)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Select Parameter"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(117, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 14)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Mathematical Op"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(237, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 14)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Value"
        '
        'cboOp
        '
        Me.cboOp.Items.AddRange(New Object() {"Multiply By", "Add", "Replace Value"})
        Me.cboOp.Location = New System.Drawing.Point(117, 34)
        Me.cboOp.Name = "cboOp"
        Me.cboOp.Size = New System.Drawing.Size(112, 21)
        Me.cboOp.TabIndex = 26
        '
        'lblEx
        '
        Me.lblEx.Location = New System.Drawing.Point(120, 58)
        Me.lblEx.Name = "lblEx"
        Me.lblEx.Size = New System.Drawing.Size(184, 14)
        Me.lblEx.TabIndex = 27
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtVal)
        Me.GroupBox1.Controls.Add(Me.lblEx)
        Me.GroupBox1.Controls.Add(Me.cboOp)
        Me.GroupBox1.Controls.Add(Me.cboParam)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 85)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameter Selection"
        '
        'grpSelected
        '
        Me.grpSelected.Controls.Add(Me.Label26)
        Me.grpSelected.Controls.Add(Me.lstSlope)
        Me.grpSelected.Controls.Add(Me.Label9)
        Me.grpSelected.Controls.Add(Me.Label8)
        Me.grpSelected.Controls.Add(Me.Label4)
        Me.grpSelected.Controls.Add(Me.lstLandUse)
        Me.grpSelected.Controls.Add(Me.lstSoils)
        Me.grpSelected.Controls.Add(Me.lstSubbasins)
        Me.grpSelected.Enabled = False
        Me.grpSelected.Location = New System.Drawing.Point(13, 103)
        Me.grpSelected.Name = "grpSelected"
        Me.grpSelected.Size = New System.Drawing.Size(321, 160)
        Me.grpSelected.TabIndex = 36
        Me.grpSelected.TabStop = False
        Me.grpSelected.Text = "Select HRUs"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(200, 84)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(72, 16)
        Me.Label26.TabIndex = 25
        Me.Label26.Text = "Slope"
        '
        'lstSlope
        '
        Me.lstSlope.Location = New System.Drawing.Point(200, 100)
        Me.lstSlope.Name = "lstSlope"
        Me.lstSlope.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSlope.Size = New System.Drawing.Size(96, 43)
        Me.lstSlope.TabIndex = 24
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(200, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Soils"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(96, 19)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Land Use"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Subbasins"
        '
        'lstLandUse
        '
        Me.lstLandUse.Location = New System.Drawing.Point(96, 35)
        Me.lstLandUse.Name = "lstLandUse"
        Me.lstLandUse.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstLandUse.Size = New System.Drawing.Size(96, 108)
        Me.lstLandUse.TabIndex = 17
        '
        'lstSoils
        '
        Me.lstSoils.Location = New System.Drawing.Point(200, 35)
        Me.lstSoils.Name = "lstSoils"
        Me.lstSoils.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSoils.Size = New System.Drawing.Size(96, 43)
        Me.lstSoils.TabIndex = 18
        '
        'lstSubbasins
        '
        Me.lstSubbasins.Location = New System.Drawing.Point(16, 35)
        Me.lstSubbasins.Name = "lstSubbasins"
        Me.lstSubbasins.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSubbasins.Size = New System.Drawing.Size(72, 108)
        Me.lstSubbasins.TabIndex = 16
        '
        'frmManualCal
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(344, 309)
        Me.Controls.Add(Me.grpSelected)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmManualCal"
        Me.Text = "Manual Calibration"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpSelected.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents txtVal As System.Windows.Forms.TextBox
    Friend WithEvents cboParam As System.Windows.Forms.ComboBox
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboOp As System.Windows.Forms.ComboBox
    Friend WithEvents lblEx As System.Windows.Forms.Label
End Class
End Namespace
