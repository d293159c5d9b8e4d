<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHRUs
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHRUs))
        Me.optDominant = New System.Windows.Forms.RadioButton
        Me.optPerc = New System.Windows.Forms.RadioButton
        Me.grpLu = New System.Windows.Forms.GroupBox
        Me.lblArea1 = New System.Windows.Forms.Label
        Me.lblLuMax = New System.Windows.Forms.Label
        Me.lblLuMin = New System.Windows.Forms.Label
        Me.slLU = New System.Windows.Forms.TrackBar
        Me.txtLUvalue = New System.Windows.Forms.TextBox
        Me.grpSoils = New System.Windows.Forms.GroupBox
        Me.lblArea2 = New System.Windows.Forms.Label
        Me.lblSoilMax = New System.Windows.Forms.Label
        Me.lblSoilMin = New System.Windows.Forms.Label
        Me.slLS = New System.Windows.Forms.TrackBar
        Me.txtLSvalue = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.grpThreshold = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtHruCount = New System.Windows.Forms.TextBox
        Me.optArea = New System.Windows.Forms.RadioButton
        Me.optPct = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optTargCount = New System.Windows.Forms.RadioButton
        Me.optDom2 = New System.Windows.Forms.RadioButton
        Me.grpSlope = New System.Windows.Forms.GroupBox
        Me.lblArea3 = New System.Windows.Forms.Label
        Me.lblSlpMax = New System.Windows.Forms.Label
        Me.lblSlpMin = New System.Windows.Forms.Label
        Me.slSlp = New System.Windows.Forms.TrackBar
        Me.txtSlpValue = New System.Windows.Forms.TextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpThresh = New System.Windows.Forms.TabPage
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.tpSplit = New System.Windows.Forms.TabPage
        Me.grpExempt = New System.Windows.Forms.GroupBox
        Me.cmdAddEx = New System.Windows.Forms.Button
        Me.lstAddEx = New System.Windows.Forms.ListBox
        Me.cmdDelExempt = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.lstExempt = New System.Windows.Forms.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.grpSplits = New System.Windows.Forms.GroupBox
        Me.cmdDelSubLu = New System.Windows.Forms.Button
        Me.cmdRmvLu = New System.Windows.Forms.Button
        Me.cmdAddSubLu = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboEditLu = New System.Windows.Forms.ComboBox
        Me.cboNewLu = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.dgLuSplit = New System.Windows.Forms.DataGrid
        Me.SplitLu = New System.Windows.Forms.DataGridTableStyle
        Me.Landuse = New System.Windows.Forms.DataGridTextBoxColumn
        Me.SubLu = New System.Windows.Forms.DataGridTextBoxColumn
        Me.Percent = New System.Windows.Forms.DataGridTextBoxColumn
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.chkWriteReport = New System.Windows.Forms.CheckBox
        Me.tbBands = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkBands = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtElevRange = New System.Windows.Forms.TextBox
        Me.txtBands = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.grpLu.SuspendLayout()
        CType(Me.slLU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSoils.SuspendLayout()
        CType(Me.slLS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpThreshold.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpSlope.SuspendLayout()
        CType(Me.slSlp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tpThresh.SuspendLayout()
        Me.tpSplit.SuspendLayout()
        Me.grpExempt.SuspendLayout()
        Me.grpSplits.SuspendLayout()
        CType(Me.dgLuSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbBands.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optDominant
        '
        Me.optDominant.Location = New System.Drawing.Point(16, 24)
        Me.optDominant.Name = "optDominant"
        Me.optDominant.Size = New System.Drawing.Size(192, 16)
        Me.optDominant.TabIndex = 0
        Me.optDominant.Text = "Dominant Land Use, Soils, Slope"
        '
        'optPerc
        '
        Me.optPerc.Checked = True
        Me.optPerc.Location = New System.Drawing.Point(16, 73)
        Me.optPerc.Name = "optPerc"
        Me.optPerc.Size = New System.Drawing.Size(176, 21)
        Me.optPerc.TabIndex = 3
        Me.optPerc.TabStop = True
        Me.optPerc.Text = "Multiple HRUs"
        '
        'grpLu
        '
        Me.grpLu.Controls.Add(Me.lblArea1)
        Me.grpLu.Controls.Add(Me.lblLuMax)
        Me.grpLu.Controls.Add(Me.lblLuMin)
        Me.grpLu.Controls.Add(Me.slLU)
        Me.grpLu.Controls.Add(Me.txtLUvalue)
        Me.grpLu.Location = New System.Drawing.Point(16, 133)
        Me.grpLu.Name = "grpLu"
        Me.grpLu.Size = New System.Drawing.Size(328, 104)
        Me.grpLu.TabIndex = 2
        Me.grpLu.TabStop = False
        Me.grpLu.Text = "Land use percentage (%) over subbasin area"
        '
        'lblArea1
        '
        Me.lblArea1.Location = New System.Drawing.Point(176, 24)
        Me.lblArea1.Name = "lblArea1"
        Me.lblArea1.Size = New System.Drawing.Size(48, 16)
        Me.lblArea1.TabIndex = 4
        Me.lblArea1.Text = "hectares"
        '
        'lblLuMax
        '
        Me.lblLuMax.Location = New System.Drawing.Point(272, 80)
        Me.lblLuMax.Name = "lblLuMax"
        Me.lblLuMax.Size = New System.Drawing.Size(48, 16)
        Me.lblLuMax.TabIndex = 3
        Me.lblLuMax.Text = "100"
        '
        'lblLuMin
        '
        Me.lblLuMin.Location = New System.Drawing.Point(16, 80)
        Me.lblLuMin.Name = "lblLuMin"
        Me.lblLuMin.Size = New System.Drawing.Size(16, 16)
        Me.lblLuMin.TabIndex = 2
        Me.lblLuMin.Text = "0"
        '
        'slLU
        '
        Me.slLU.Location = New System.Drawing.Point(8, 48)
        Me.slLU.Maximum = 100
        Me.slLU.Name = "slLU"
        Me.slLU.Size = New System.Drawing.Size(280, 42)
        Me.slLU.TabIndex = 1
        Me.slLU.TabStop = False
        Me.slLU.TickFrequency = 5
        '
        'txtLUvalue
        '
        Me.txtLUvalue.Location = New System.Drawing.Point(120, 24)
        Me.txtLUvalue.Name = "txtLUvalue"
        Me.txtLUvalue.Size = New System.Drawing.Size(56, 20)
        Me.txtLUvalue.TabIndex = 0
        Me.txtLUvalue.Text = "0"
        '
        'grpSoils
        '
        Me.grpSoils.Controls.Add(Me.lblArea2)
        Me.grpSoils.Controls.Add(Me.lblSoilMax)
        Me.grpSoils.Controls.Add(Me.lblSoilMin)
        Me.grpSoils.Controls.Add(Me.slLS)
        Me.grpSoils.Controls.Add(Me.txtLSvalue)
        Me.grpSoils.Location = New System.Drawing.Point(16, 253)
        Me.grpSoils.Name = "grpSoils"
        Me.grpSoils.Size = New System.Drawing.Size(328, 104)
        Me.grpSoils.TabIndex = 3
        Me.grpSoils.TabStop = False
        Me.grpSoils.Text = "Soil class percentage (%) over land use area"
        '
        'lblArea2
        '
        Me.lblArea2.Location = New System.Drawing.Point(176, 24)
        Me.lblArea2.Name = "lblArea2"
        Me.lblArea2.Size = New System.Drawing.Size(48, 16)
        Me.lblArea2.TabIndex = 5
        Me.lblArea2.Text = "hectares"
        '
        'lblSoilMax
        '
        Me.lblSoilMax.Location = New System.Drawing.Point(272, 80)
        Me.lblSoilMax.Name = "lblSoilMax"
        Me.lblSoilMax.Size = New System.Drawing.Size(48, 16)
        Me.lblSoilMax.TabIndex = 4
        Me.lblSoilMax.Text = "100"
        '
        'lblSoilMin
        '
        Me.lblSoilMin.Location = New System.Drawing.Point(16, 80)
        Me.lblSoilMin.Name = "lblSoilMin"
        Me.lblSoilMin.Size = New System.Drawing.Size(16, 16)
        Me.lblSoilMin.TabIndex = 3
        Me.lblSoilMin.Text = "0"
        '
        'slLS
        '
        Me.slLS.Location = New System.Drawing.Point(8, 48)
        Me.slLS.Maximum = 100
        Me.slLS.Name = "slLS"
        Me.slLS.Size = New System.Drawing.Size(280, 42)
        Me.slLS.TabIndex = 2
        Me.slLS.TabStop = False
        Me.slLS.TickFrequency = 5
        '
        'txtLSvalue
        '
        Me.txtLSvalue.Location = New System.Drawing.Point(120, 24)
        Me.txtLSvalue.Name = "txtLSvalue"
        Me.txtLSvalue.Size = New System.Drawing.Size(56, 20)
        Me.txtLSvalue.TabIndex = 1
        Me.txtLSvalue.Text = "0"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(184, 517)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 32)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "Create HRUs"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(272, 517)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 32)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "Cancel"
        '
        'grpThreshold
        '
        Me.grpThreshold.Controls.Add(Me.Label3)
        Me.grpThreshold.Controls.Add(Me.txtHruCount)
        Me.grpThreshold.Controls.Add(Me.optArea)
        Me.grpThreshold.Controls.Add(Me.optPct)
        Me.grpThreshold.Location = New System.Drawing.Point(240, 16)
        Me.grpThreshold.Name = "grpThreshold"
        Me.grpThreshold.Size = New System.Drawing.Size(104, 101)
        Me.grpThreshold.TabIndex = 7
        Me.grpThreshold.TabStop = False
        Me.grpThreshold.Text = "Threshold"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 14)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Target # HRUs"
        '
        'txtHruCount
        '
        Me.txtHruCount.Location = New System.Drawing.Point(13, 73)
        Me.txtHruCount.Name = "txtHruCount"
        Me.txtHruCount.Size = New System.Drawing.Size(83, 20)
        Me.txtHruCount.TabIndex = 10
        Me.txtHruCount.Text = "0"
        '
        'optArea
        '
        Me.optArea.Location = New System.Drawing.Point(13, 40)
        Me.optArea.Name = "optArea"
        Me.optArea.Size = New System.Drawing.Size(48, 16)
        Me.optArea.TabIndex = 11
        Me.optArea.Text = "Area"
        '
        'optPct
        '
        Me.optPct.Checked = True
        Me.optPct.Location = New System.Drawing.Point(13, 24)
        Me.optPct.Name = "optPct"
        Me.optPct.Size = New System.Drawing.Size(80, 16)
        Me.optPct.TabIndex = 10
        Me.optPct.TabStop = True
        Me.optPct.Text = "Percentage"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optTargCount)
        Me.GroupBox2.Controls.Add(Me.optDom2)
        Me.GroupBox2.Controls.Add(Me.optDominant)
        Me.GroupBox2.Controls.Add(Me.optPerc)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(216, 101)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "HRU Definition"
        '
        'optTargCount
        '
        Me.optTargCount.Location = New System.Drawing.Point(16, 55)
        Me.optTargCount.Name = "optTargCount"
        Me.optTargCount.Size = New System.Drawing.Size(176, 23)
        Me.optTargCount.TabIndex = 4
        Me.optTargCount.Text = "Target Number of HRUs"
        '
        'optDom2
        '
        Me.optDom2.Location = New System.Drawing.Point(16, 40)
        Me.optDom2.Name = "optDom2"
        Me.optDom2.Size = New System.Drawing.Size(176, 16)
        Me.optDom2.TabIndex = 2
        Me.optDom2.Text = "Dominant HRU"
        '
        'grpSlope
        '
        Me.grpSlope.Controls.Add(Me.lblArea3)
        Me.grpSlope.Controls.Add(Me.lblSlpMax)
        Me.grpSlope.Controls.Add(Me.lblSlpMin)
        Me.grpSlope.Controls.Add(Me.slSlp)
        Me.grpSlope.Controls.Add(Me.txtSlpValue)
        Me.grpSlope.Location = New System.Drawing.Point(16, 373)
        Me.grpSlope.Name = "grpSlope"
        Me.grpSlope.Size = New System.Drawing.Size(328, 104)
        Me.grpSlope.TabIndex = 9
        Me.grpSlope.TabStop = False
        Me.grpSlope.Text = "Slope class percentage (%) over soil area"
        '
        'lblArea3
        '
        Me.lblArea3.Location = New System.Drawing.Point(176, 24)
        Me.lblArea3.Name = "lblArea3"
        Me.lblArea3.Size = New System.Drawing.Size(48, 16)
        Me.lblArea3.TabIndex = 5
        Me.lblArea3.Text = "hectares"
        '
        'lblSlpMax
        '
        Me.lblSlpMax.Location = New System.Drawing.Point(272, 80)
        Me.lblSlpMax.Name = "lblSlpMax"
        Me.lblSlpMax.Size = New System.Drawing.Size(48, 16)
        Me.lblSlpMax.TabIndex = 4
        Me.lblSlpMax.Text = "100"
        '
        'lblSlpMin
        '
        Me.lblSlpMin.Location = New System.Drawing.Point(16, 80)
        Me.lblSlpMin.Name = "lblSlpMin"
        Me.lblSlpMin.Size = New System.Drawing.Size(16, 16)
        Me.lblSlpMin.TabIndex = 3
        Me.lblSlpMin.Text = "0"
        '
        'slSlp
        '
        Me.slSlp.Location = New System.Drawing.Point(8, 48)
        Me.slSlp.Maximum = 100
        Me.slSlp.Name = "slSlp"
        Me.slSlp.Size = New System.Drawing.Size(280, 42)
        Me.slSlp.TabIndex = 2
        Me.slSlp.TabStop = False
        Me.slSlp.TickFrequency = 5
        '
        'txtSlpValue
        '
        Me.txtSlpValue.Location = New System.Drawing.Point(120, 24)
        Me.txtSlpValue.Name = "txtSlpValue"
        Me.txtSlpValue.Size = New System.Drawing.Size(56, 20)
        Me.txtSlpValue.TabIndex = 2
        Me.txtSlpValue.Text = "0"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpThresh)
        Me.TabControl1.Controls.Add(Me.tpSplit)
        Me.TabControl1.Controls.Add(Me.tbBands)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(368, 511)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabStop = False
        '
        'tpThresh
        '
        Me.tpThresh.ContextMenu = Me.ContextMenu1
        Me.tpThresh.Controls.Add(Me.GroupBox2)
        Me.tpThresh.Controls.Add(Me.grpSoils)
        Me.tpThresh.Controls.Add(Me.grpSlope)
        Me.tpThresh.Controls.Add(Me.grpLu)
        Me.tpThresh.Controls.Add(Me.grpThreshold)
        Me.tpThresh.Location = New System.Drawing.Point(4, 22)
        Me.tpThresh.Name = "tpThresh"
        Me.tpThresh.Size = New System.Drawing.Size(360, 485)
        Me.tpThresh.TabIndex = 0
        Me.tpThresh.Text = "HRU Thresholds"
        '
        'ContextMenu1
        '
        '
        'tpSplit
        '
        Me.tpSplit.ContextMenu = Me.ContextMenu1
        Me.tpSplit.Controls.Add(Me.grpExempt)
        Me.tpSplit.Controls.Add(Me.grpSplits)
        Me.tpSplit.Location = New System.Drawing.Point(4, 22)
        Me.tpSplit.Name = "tpSplit"
        Me.tpSplit.Size = New System.Drawing.Size(360, 485)
        Me.tpSplit.TabIndex = 1
        Me.tpSplit.Text = "Land Use Refinement (Optional)"
        '
        'grpExempt
        '
        Me.grpExempt.Controls.Add(Me.cmdAddEx)
        Me.grpExempt.Controls.Add(Me.lstAddEx)
        Me.grpExempt.Controls.Add(Me.cmdDelExempt)
        Me.grpExempt.Controls.Add(Me.Label5)
        Me.grpExempt.Controls.Add(Me.lstExempt)
        Me.grpExempt.Controls.Add(Me.Label4)
        Me.grpExempt.Location = New System.Drawing.Point(8, 304)
        Me.grpExempt.Name = "grpExempt"
        Me.grpExempt.Size = New System.Drawing.Size(336, 144)
        Me.grpExempt.TabIndex = 11
        Me.grpExempt.TabStop = False
        Me.grpExempt.Text = "Land Use Threshold Exemptions"
        '
        'cmdAddEx
        '
        Me.cmdAddEx.Enabled = False
        Me.cmdAddEx.Location = New System.Drawing.Point(78, 117)
        Me.cmdAddEx.Name = "cmdAddEx"
        Me.cmdAddEx.Size = New System.Drawing.Size(74, 21)
        Me.cmdAddEx.TabIndex = 17
        Me.cmdAddEx.Text = "Add"
        '
        'lstAddEx
        '
        Me.lstAddEx.FormattingEnabled = True
        Me.lstAddEx.Location = New System.Drawing.Point(19, 40)
        Me.lstAddEx.Name = "lstAddEx"
        Me.lstAddEx.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAddEx.Size = New System.Drawing.Size(133, 69)
        Me.lstAddEx.TabIndex = 16
        '
        'cmdDelExempt
        '
        Me.cmdDelExempt.Enabled = False
        Me.cmdDelExempt.Location = New System.Drawing.Point(246, 115)
        Me.cmdDelExempt.Name = "cmdDelExempt"
        Me.cmdDelExempt.Size = New System.Drawing.Size(74, 21)
        Me.cmdDelExempt.TabIndex = 15
        Me.cmdDelExempt.Text = "Delete"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(176, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Exempt Land Uses"
        '
        'lstExempt
        '
        Me.lstExempt.Location = New System.Drawing.Point(176, 40)
        Me.lstExempt.Name = "lstExempt"
        Me.lstExempt.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstExempt.Size = New System.Drawing.Size(144, 69)
        Me.lstExempt.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "New Exempt Land Use"
        '
        'grpSplits
        '
        Me.grpSplits.Controls.Add(Me.cmdDelSubLu)
        Me.grpSplits.Controls.Add(Me.cmdRmvLu)
        Me.grpSplits.Controls.Add(Me.cmdAddSubLu)
        Me.grpSplits.Controls.Add(Me.Label1)
        Me.grpSplits.Controls.Add(Me.cboEditLu)
        Me.grpSplits.Controls.Add(Me.cboNewLu)
        Me.grpSplits.Controls.Add(Me.Label2)
        Me.grpSplits.Controls.Add(Me.dgLuSplit)
        Me.grpSplits.Controls.Add(Me.cmdCancel)
        Me.grpSplits.Controls.Add(Me.cmdSave)
        Me.grpSplits.Location = New System.Drawing.Point(8, 16)
        Me.grpSplits.Name = "grpSplits"
        Me.grpSplits.Size = New System.Drawing.Size(336, 280)
        Me.grpSplits.TabIndex = 10
        Me.grpSplits.TabStop = False
        Me.grpSplits.Text = "Land Use Split"
        '
        'cmdDelSubLu
        '
        Me.cmdDelSubLu.Location = New System.Drawing.Point(16, 152)
        Me.cmdDelSubLu.Name = "cmdDelSubLu"
        Me.cmdDelSubLu.Size = New System.Drawing.Size(88, 32)
        Me.cmdDelSubLu.TabIndex = 14
        Me.cmdDelSubLu.Text = "Delete Sub-Lu"
        '
        'cmdRmvLu
        '
        Me.cmdRmvLu.Location = New System.Drawing.Point(16, 192)
        Me.cmdRmvLu.Name = "cmdRmvLu"
        Me.cmdRmvLu.Size = New System.Drawing.Size(88, 32)
        Me.cmdRmvLu.TabIndex = 13
        Me.cmdRmvLu.Text = "Remove Split Land Use"
        '
        'cmdAddSubLu
        '
        Me.cmdAddSubLu.Location = New System.Drawing.Point(16, 112)
        Me.cmdAddSubLu.Name = "cmdAddSubLu"
        Me.cmdAddSubLu.Size = New System.Drawing.Size(88, 32)
        Me.cmdAddSubLu.TabIndex = 12
        Me.cmdAddSubLu.Text = "Add Sub-Lu"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select New Land Use to Split"
        '
        'cboEditLu
        '
        Me.cboEditLu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEditLu.Location = New System.Drawing.Point(176, 40)
        Me.cboEditLu.Name = "cboEditLu"
        Me.cboEditLu.Size = New System.Drawing.Size(152, 21)
        Me.cboEditLu.TabIndex = 2
        '
        'cboNewLu
        '
        Me.cboNewLu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNewLu.Location = New System.Drawing.Point(16, 40)
        Me.cboNewLu.Name = "cboNewLu"
        Me.cboNewLu.Size = New System.Drawing.Size(152, 21)
        Me.cboNewLu.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(176, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Select Split Land Use to Edit"
        '
        'dgLuSplit
        '
        Me.dgLuSplit.DataMember = ""
        Me.dgLuSplit.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgLuSplit.Location = New System.Drawing.Point(112, 80)
        Me.dgLuSplit.Name = "dgLuSplit"
        Me.dgLuSplit.Size = New System.Drawing.Size(216, 152)
        Me.dgLuSplit.TabIndex = 4
        Me.dgLuSplit.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.SplitLu})
        '
        'SplitLu
        '
        Me.SplitLu.DataGrid = Me.dgLuSplit
        Me.SplitLu.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Landuse, Me.SubLu, Me.Percent})
        Me.SplitLu.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.SplitLu.MappingName = "tblSplitLu"
        '
        'Landuse
        '
        Me.Landuse.Format = ""
        Me.Landuse.FormatInfo = Nothing
        Me.Landuse.HeaderText = "Landuse"
        Me.Landuse.MappingName = "LANDUSE"
        Me.Landuse.ReadOnly = True
        Me.Landuse.Width = 60
        '
        'SubLu
        '
        Me.SubLu.Format = ""
        Me.SubLu.FormatInfo = Nothing
        Me.SubLu.HeaderText = "Sub-Lu"
        Me.SubLu.MappingName = "SUBLU"
        Me.SubLu.ReadOnly = True
        Me.SubLu.Width = 50
        '
        'Percent
        '
        Me.Percent.Format = ""
        Me.Percent.FormatInfo = Nothing
        Me.Percent.HeaderText = "Percent"
        Me.Percent.MappingName = "PERCENT"
        Me.Percent.Width = 60
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(168, 240)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel Edits"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(256, 240)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(72, 24)
        Me.cmdSave.TabIndex = 8
        Me.cmdSave.Text = "Save Edits"
        '
        'chkWriteReport
        '
        Me.chkWriteReport.AutoSize = True
        Me.chkWriteReport.Checked = True
        Me.chkWriteReport.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWriteReport.Location = New System.Drawing.Point(20, 517)
        Me.chkWriteReport.Name = "chkWriteReport"
        Me.chkWriteReport.Size = New System.Drawing.Size(113, 17)
        Me.chkWriteReport.TabIndex = 6
        Me.chkWriteReport.Text = "Write HRU Report"
        Me.chkWriteReport.UseVisualStyleBackColor = True
        '
        'tbBands
        '
        Me.tbBands.Controls.Add(Me.GroupBox1)
        Me.tbBands.Location = New System.Drawing.Point(4, 22)
        Me.tbBands.Name = "tbBands"
        Me.tbBands.Size = New System.Drawing.Size(360, 485)
        Me.tbBands.TabIndex = 2
        Me.tbBands.Text = "Elevation Bands"
        Me.tbBands.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtBands)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtElevRange)
        Me.GroupBox1.Controls.Add(Me.chkBands)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(349, 97)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Elevation Band Definition"
        '
        'chkBands
        '
        Me.chkBands.AutoSize = True
        Me.chkBands.Location = New System.Drawing.Point(8, 19)
        Me.chkBands.Name = "chkBands"
        Me.chkBands.Size = New System.Drawing.Size(150, 17)
        Me.chkBands.TabIndex = 7
        Me.chkBands.Text = "Generate Elevation Bands"
        Me.chkBands.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(6, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(246, 15)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Minimum Subbasin Elev. Range (DEM units) "
        '
        'txtElevRange
        '
        Me.txtElevRange.Location = New System.Drawing.Point(6, 62)
        Me.txtElevRange.Name = "txtElevRange"
        Me.txtElevRange.Size = New System.Drawing.Size(212, 20)
        Me.txtElevRange.TabIndex = 11
        Me.txtElevRange.Text = "500"
        '
        'txtBands
        '
        Me.txtBands.Location = New System.Drawing.Point(237, 62)
        Me.txtBands.Name = "txtBands"
        Me.txtBands.Size = New System.Drawing.Size(102, 20)
        Me.txtBands.TabIndex = 13
        Me.txtBands.Text = "2"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(237, 44)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(103, 15)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Number of Bands"
        '
        'frmHRUs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(363, 555)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.chkWriteReport)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHRUs"
        Me.Text = "HRU Definition"
        Me.grpLu.ResumeLayout(False)
        Me.grpLu.PerformLayout()
        CType(Me.slLU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSoils.ResumeLayout(False)
        Me.grpSoils.PerformLayout()
        CType(Me.slLS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpThreshold.ResumeLayout(False)
        Me.grpThreshold.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.grpSlope.ResumeLayout(False)
        Me.grpSlope.PerformLayout()
        CType(Me.slSlp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tpThresh.ResumeLayout(False)
        Me.tpSplit.ResumeLayout(False)
        Me.grpExempt.ResumeLayout(False)
        Me.grpSplits.ResumeLayout(False)
        CType(Me.dgLuSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbBands.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpLu As System.Windows.Forms.GroupBox
    Friend WithEvents grpSoils As System.Windows.Forms.GroupBox
    Friend WithEvents txtLUvalue As System.Windows.Forms.TextBox
    Friend WithEvents txtLSvalue As System.Windows.Forms.TextBox
    Friend WithEvents slLU As System.Windows.Forms.TrackBar
    Friend WithEvents slLS As System.Windows.Forms.TrackBar
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents optDominant As System.Windows.Forms.RadioButton
    Friend WithEvents optPerc As System.Windows.Forms.RadioButton
    Friend WithEvents lblLuMax As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblArea1 As System.Windows.Forms.Label
    Friend WithEvents lblArea2 As System.Windows.Forms.Label
    Friend WithEvents grpThreshold As System.Windows.Forms.GroupBox
    Friend WithEvents optArea As System.Windows.Forms.RadioButton
    Friend WithEvents optPct As System.Windows.Forms.RadioButton
    Friend WithEvents lblLuMin As System.Windows.Forms.Label
    Friend WithEvents lblSoilMax As System.Windows.Forms.Label
    Friend WithEvents lblSoilMin As System.Windows.Forms.Label
    Friend WithEvents grpSlope As System.Windows.Forms.GroupBox
    Friend WithEvents lblArea3 As System.Windows.Forms.Label
    Friend WithEvents lblSlpMax As System.Windows.Forms.Label
    Friend WithEvents lblSlpMin As System.Windows.Forms.Label
    Friend WithEvents slSlp As System.Windows.Forms.TrackBar
    Friend WithEvents txtSlpValue As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpThresh As System.Windows.Forms.TabPage
    Friend WithEvents tpSplit As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grpSplits As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboNewLu As System.Windows.Forms.ComboBox
    Friend WithEvents cboEditLu As System.Windows.Forms.ComboBox
    Friend WithEvents dgLuSplit As System.Windows.Forms.DataGrid
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents grpExempt As System.Windows.Forms.GroupBox
    Friend WithEvents lstExempt As System.Windows.Forms.ListBox
    Friend WithEvents cmdAddSubLu As System.Windows.Forms.Button
    Friend WithEvents cmdDelSubLu As System.Windows.Forms.Button
    Friend WithEvents cmdRmvLu As System.Windows.Forms.Button
    Friend WithEvents SplitLu As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Landuse As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents SubLu As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents Percent As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents cmdDelExempt As System.Windows.Forms.Button
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents optDom2 As System.Windows.Forms.RadioButton
    Friend WithEvents chkWriteReport As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAddEx As System.Windows.Forms.Button
    Friend WithEvents lstAddEx As System.Windows.Forms.ListBox
    Friend WithEvents optTargCount As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHruCount As System.Windows.Forms.TextBox
    Friend WithEvents tbBands As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtBands As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtElevRange As System.Windows.Forms.TextBox
    Friend WithEvents chkBands As System.Windows.Forms.CheckBox

End Class
