Namespace SWAT_InputFileEdit
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditSubInput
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

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Subbasin As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboSub As System.Windows.Forms.ComboBox
    Friend WithEvents cboSoil As System.Windows.Forms.ComboBox
    Friend WithEvents cboLu As System.Windows.Forms.ComboBox
    Friend WithEvents cboFile As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboSlope As System.Windows.Forms.ComboBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditSubInput))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cboSlope = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboSub = New System.Windows.Forms.ComboBox
        Me.cboSoil = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboLu = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Subbasin = New System.Windows.Forms.Label
        Me.cboFile = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboSlope)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.cboSub)
        Me.GroupBox2.Controls.Add(Me.cboSoil)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.cboLu)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Subbasin)
        Me.GroupBox2.Location = New System.Drawing.Point(216, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(240, 120)
        Me.GroupBox2.TabIndex = 30
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Subbasin/HRU"
        '
        'cboSlope
        '
        Me.cboSlope.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSlope.Enabled = False
        Me.cboSlope.Location = New System.Drawing.Point(136, 88)
        Me.cboSlope.Name = "cboSlope"
        Me.cboSlope.Size = New System.Drawing.Size(88, 21)
        Me.cboSlope.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(136, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Slope"
        '
        'cboSub
        '
        Me.cboSub.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSub.Enabled = False
        Me.cboSub.Location = New System.Drawing.Point(16, 40)
        Me.cboSub.Name = "cboSub"
        Me.cboSub.Size = New System.Drawing.Size(104, 21)
        Me.cboSub.TabIndex = 0
        '
        'cboSoil
        '
        Me.cboSoil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSoil.Enabled = False
        Me.cboSoil.Location = New System.Drawing.Point(16, 88)
        Me.cboSoil.Name = "cboSoil"
        Me.cboSoil.Size = New System.Drawing.Size(104, 21)
        Me.cboSoil.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Soils"
        '
        'cboLu
        '
        Me.cboLu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLu.Enabled = False
        Me.cboLu.Location = New System.Drawing.Point(136, 40)
        Me.cboLu.Name = "cboLu"
        Me.cboLu.Size = New System.Drawing.Size(88, 21)
        Me.cboLu.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(136, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Land Use"
        '
        'Subbasin
        '
        Me.Subbasin.Location = New System.Drawing.Point(16, 24)
        Me.Subbasin.Name = "Subbasin"
        Me.Subbasin.Size = New System.Drawing.Size(88, 16)
        Me.Subbasin.TabIndex = 1
        Me.Subbasin.Text = "Subbasin"
        '
        'cboFile
        '
        Me.cboFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFile.Items.AddRange(New Object() {"Soils (.Sol)", "Weather (.Wgn)", "Subbasin (.Sub)", "HRU (.Hru)", "Routing (.Rte)", "Groundwater (.Gw)", "Water Use (.Wus)", "Management (.Mgt)", "Soil Chemical (.Chm)", "Pond (.Pnd)", "Stream Water Quality (.Swq)", "Septic (.Sep)", "Operations (.Ops)", "Low Impact Development (.Lid)"})
        Me.cboFile.Location = New System.Drawing.Point(16, 40)
        Me.cboFile.Name = "cboFile"
        Me.cboFile.Size = New System.Drawing.Size(178, 21)
        Me.cboFile.TabIndex = 31
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "SWAT Input Table"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cboFile)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(203, 72)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Input Table To Edit"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(10, 90)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(77, 32)
        Me.cmdOk.TabIndex = 34
        Me.cmdOk.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(93, 90)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 32)
        Me.cmdCancel.TabIndex = 35
        Me.cmdCancel.Text = "Cancel"
        '
        'frmEditSubInput
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(463, 140)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEditSubInput"
        Me.Text = "Edit Subbasin Inputs"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
