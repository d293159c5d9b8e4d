Partial Class frmLULS
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLULS))
        Me.cmdOverlay = New System.Windows.Forms.Button
        Me.SSTabl1 = New System.Windows.Forms.TabControl
        Me.TabLandUse = New System.Windows.Forms.TabPage
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.cmdReclassify = New System.Windows.Forms.Button
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.FlexGridLU = New AxMSFlexGridLib.AxMSFlexGrid
        Me.cmdLookUpLU = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.cmdOK5 = New System.Windows.Forms.Button
        Me.cmbGFields = New System.Windows.Forms.ComboBox
        Me.c = New System.Windows.Forms.GroupBox
        Me.lblLUGrid = New System.Windows.Forms.Label
        Me.cmdOpen1 = New System.Windows.Forms.Button
        Me.TabSoilData = New System.Windows.Forms.TabPage
        Me.cmdReclassify2 = New System.Windows.Forms.Button
        Me.Frame6 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.FlexGridSoils = New AxMSFlexGridLib.AxMSFlexGrid
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdLookUpLS = New System.Windows.Forms.Button
        Me.Frame7 = New System.Windows.Forms.GroupBox
        Me.cboSTATSGO = New System.Windows.Forms.ComboBox
        Me.optUserSoil = New System.Windows.Forms.RadioButton
        Me.optSSURGO = New System.Windows.Forms.RadioButton
        Me.optStatsgo = New System.Windows.Forms.RadioButton
        Me.frame5 = New System.Windows.Forms.GroupBox
        Me.cmdOK6 = New System.Windows.Forms.Button
        Me.cmbGFields2 = New System.Windows.Forms.ComboBox
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.lblSoilsGrid = New System.Windows.Forms.Label
        Me.cmdOpen4 = New System.Windows.Forms.Button
        Me.TabSlope = New System.Windows.Forms.TabPage
        Me.grpSlopeClass = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtUpLimit = New System.Windows.Forms.TextBox
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboClass = New System.Windows.Forms.ComboBox
        Me.FlexGridSlope = New AxMSFlexGridLib.AxMSFlexGrid
        Me.lblSlpClass = New System.Windows.Forms.Label
        Me.cboClasses = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblMed = New System.Windows.Forms.Label
        Me.lblMen = New System.Windows.Forms.Label
        Me.lblMax = New System.Windows.Forms.Label
        Me.lblMin = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.optMulti = New System.Windows.Forms.RadioButton
        Me.optSingle = New System.Windows.Forms.RadioButton
        Me.cmdReclassSlp = New System.Windows.Forms.Button
        Me.cmdMissingLu = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.chkFullHru = New System.Windows.Forms.CheckBox
        Me.chkReport = New System.Windows.Forms.CheckBox
        Me.SSTabl1.SuspendLayout()
        Me.TabLandUse.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me.FlexGridLU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        Me.c.SuspendLayout()
        Me.TabSoilData.SuspendLayout()
        Me.Frame6.SuspendLayout()
        CType(Me.FlexGridSoils, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame7.SuspendLayout()
        Me.frame5.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.TabSlope.SuspendLayout()
        Me.grpSlopeClass.SuspendLayout()
        CType(Me.FlexGridSlope, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOverlay
        '
        Me.cmdOverlay.Enabled = False
        Me.cmdOverlay.Location = New System.Drawing.Point(194, 515)
        Me.cmdOverlay.Name = "cmdOverlay"
        Me.cmdOverlay.Size = New System.Drawing.Size(88, 32)
        Me.cmdOverlay.TabIndex = 0
        Me.cmdOverlay.Text = "Overlay"
        '
        'SSTabl1
        '
        Me.SSTabl1.Controls.Add(Me.TabLandUse)
        Me.SSTabl1.Controls.Add(Me.TabSoilData)
        Me.SSTabl1.Controls.Add(Me.TabSlope)
        Me.SSTabl1.Location = New System.Drawing.Point(0, 0)
        Me.SSTabl1.Name = "SSTabl1"
        Me.SSTabl1.SelectedIndex = 0
        Me.SSTabl1.Size = New System.Drawing.Size(368, 504)
        Me.SSTabl1.TabIndex = 1
        '
        'TabLandUse
        '
        Me.TabLandUse.ContextMenu = Me.ContextMenu1
        Me.TabLandUse.Controls.Add(Me.cmdReclassify)
        Me.TabLandUse.Controls.Add(Me.Frame3)
        Me.TabLandUse.Controls.Add(Me.Frame2)
        Me.TabLandUse.Controls.Add(Me.c)
        Me.TabLandUse.Location = New System.Drawing.Point(4, 22)
        Me.TabLandUse.Name = "TabLandUse"
        Me.TabLandUse.Size = New System.Drawing.Size(360, 478)
        Me.TabLandUse.TabIndex = 0
        Me.TabLandUse.Text = "Land Use Data"
        '
        'cmdReclassify
        '
        Me.cmdReclassify.Location = New System.Drawing.Point(136, 440)
        Me.cmdReclassify.Name = "cmdReclassify"
        Me.cmdReclassify.Size = New System.Drawing.Size(72, 24)
        Me.cmdReclassify.TabIndex = 30
        Me.cmdReclassify.Text = "Reclassify"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Label10)
        Me.Frame3.Controls.Add(Me.Label1)
        Me.Frame3.Controls.Add(Me.FlexGridLU)
        Me.Frame3.Controls.Add(Me.cmdLookUpLU)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(16, 160)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(320, 265)
        Me.Frame3.TabIndex = 29
        Me.Frame3.TabStop = False
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(13, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(208, 16)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "SWAT Land Use Classification Table"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(112, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Table Grid Values ---> Land Cover Classes"
        '
        'FlexGridLU
        '
        Me.FlexGridLU.Location = New System.Drawing.Point(8, 75)
        Me.FlexGridLU.Name = "FlexGridLU"
        Me.FlexGridLU.OcxState = CType(resources.GetObject("FlexGridLU.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FlexGridLU.Size = New System.Drawing.Size(306, 184)
        Me.FlexGridLU.TabIndex = 32
        '
        'cmdLookUpLU
        '
        Me.cmdLookUpLU.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLookUpLU.Location = New System.Drawing.Point(8, 16)
        Me.cmdLookUpLU.Name = "cmdLookUpLU"
        Me.cmdLookUpLU.Size = New System.Drawing.Size(96, 24)
        Me.cmdLookUpLU.TabIndex = 0
        Me.cmdLookUpLU.Text = "LookUp Table"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cmdOK5)
        Me.Frame2.Controls.Add(Me.cmbGFields)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(16, 88)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(320, 64)
        Me.Frame2.TabIndex = 28
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Choose Grid Field"
        '
        'cmdOK5
        '
        Me.cmdOK5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK5.Location = New System.Drawing.Point(184, 24)
        Me.cmdOK5.Name = "cmdOK5"
        Me.cmdOK5.Size = New System.Drawing.Size(40, 24)
        Me.cmdOK5.TabIndex = 1
        Me.cmdOK5.Text = "OK"
        '
        'cmbGFields
        '
        Me.cmbGFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGFields.Location = New System.Drawing.Point(16, 24)
        Me.cmbGFields.Name = "cmbGFields"
        Me.cmbGFields.Size = New System.Drawing.Size(136, 22)
        Me.cmbGFields.TabIndex = 0
        '
        'c
        '
        Me.c.BackColor = System.Drawing.SystemColors.Control
        Me.c.Controls.Add(Me.lblLUGrid)
        Me.c.Controls.Add(Me.cmdOpen1)
        Me.c.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.c.ForeColor = System.Drawing.SystemColors.ControlText
        Me.c.Location = New System.Drawing.Point(16, 16)
        Me.c.Name = "c"
        Me.c.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.c.Size = New System.Drawing.Size(320, 64)
        Me.c.TabIndex = 27
        Me.c.TabStop = False
        Me.c.Text = "Land Use Grid"
        '
        'lblLUGrid
        '
        Me.lblLUGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLUGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLUGrid.Location = New System.Drawing.Point(48, 24)
        Me.lblLUGrid.Name = "lblLUGrid"
        Me.lblLUGrid.Size = New System.Drawing.Size(248, 32)
        Me.lblLUGrid.TabIndex = 13
        Me.lblLUGrid.Text = "no location"
        '
        'cmdOpen1
        '
        Me.cmdOpen1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen1.Image = CType(resources.GetObject("cmdOpen1.Image"), System.Drawing.Image)
        Me.cmdOpen1.Location = New System.Drawing.Point(16, 24)
        Me.cmdOpen1.Name = "cmdOpen1"
        Me.cmdOpen1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen1.Size = New System.Drawing.Size(25, 20)
        Me.cmdOpen1.TabIndex = 12
        Me.cmdOpen1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOpen1.UseVisualStyleBackColor = False
        '
        'TabSoilData
        '
        Me.TabSoilData.ContextMenu = Me.ContextMenu1
        Me.TabSoilData.Controls.Add(Me.cmdReclassify2)
        Me.TabSoilData.Controls.Add(Me.Frame6)
        Me.TabSoilData.Controls.Add(Me.Frame7)
        Me.TabSoilData.Controls.Add(Me.frame5)
        Me.TabSoilData.Controls.Add(Me.Frame4)
        Me.TabSoilData.Location = New System.Drawing.Point(4, 22)
        Me.TabSoilData.Name = "TabSoilData"
        Me.TabSoilData.Size = New System.Drawing.Size(360, 478)
        Me.TabSoilData.TabIndex = 1
        Me.TabSoilData.Text = "Soil Data"
        '
        'cmdReclassify2
        '
        Me.cmdReclassify2.Location = New System.Drawing.Point(136, 440)
        Me.cmdReclassify2.Name = "cmdReclassify2"
        Me.cmdReclassify2.Size = New System.Drawing.Size(72, 24)
        Me.cmdReclassify2.TabIndex = 32
        Me.cmdReclassify2.Text = "Reclassify"
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me.Label11)
        Me.Frame6.Controls.Add(Me.FlexGridSoils)
        Me.Frame6.Controls.Add(Me.Label2)
        Me.Frame6.Controls.Add(Me.cmdLookUpLS)
        Me.Frame6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame6.Location = New System.Drawing.Point(16, 232)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(320, 193)
        Me.Frame6.TabIndex = 31
        Me.Frame6.TabStop = False
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(6, 52)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(176, 16)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "SWAT Soil Classification Table"
        '
        'FlexGridSoils
        '
        Me.FlexGridSoils.Location = New System.Drawing.Point(9, 68)
        Me.FlexGridSoils.Name = "FlexGridSoils"
        Me.FlexGridSoils.OcxState = CType(resources.GetObject("FlexGridSoils.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FlexGridSoils.Size = New System.Drawing.Size(305, 119)
        Me.FlexGridSoils.TabIndex = 34
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(112, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Table Grid Values ---> Soils Attributes"
        '
        'cmdLookUpLS
        '
        Me.cmdLookUpLS.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLookUpLS.Location = New System.Drawing.Point(8, 16)
        Me.cmdLookUpLS.Name = "cmdLookUpLS"
        Me.cmdLookUpLS.Size = New System.Drawing.Size(96, 24)
        Me.cmdLookUpLS.TabIndex = 0
        Me.cmdLookUpLS.Text = "LookUp Table"
        '
        'Frame7
        '
        Me.Frame7.Controls.Add(Me.cboSTATSGO)
        Me.Frame7.Controls.Add(Me.optUserSoil)
        Me.Frame7.Controls.Add(Me.optSSURGO)
        Me.Frame7.Controls.Add(Me.optStatsgo)
        Me.Frame7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame7.Location = New System.Drawing.Point(16, 160)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Size = New System.Drawing.Size(320, 64)
        Me.Frame7.TabIndex = 30
        Me.Frame7.TabStop = False
        Me.Frame7.Text = "Soil Database Options"
        '
        'cboSTATSGO
        '
        Me.cboSTATSGO.Enabled = False
        Me.cboSTATSGO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSTATSGO.FormattingEnabled = True
        Me.cboSTATSGO.Items.AddRange(New Object() {"Stmuid", "Stmuid+Seq", "Stmuid+Name", "S5id"})
        Me.cboSTATSGO.Location = New System.Drawing.Point(16, 37)
        Me.cboSTATSGO.Name = "cboSTATSGO"
        Me.cboSTATSGO.Size = New System.Drawing.Size(121, 22)
        Me.cboSTATSGO.TabIndex = 6
        '
        'optUserSoil
        '
        Me.optUserSoil.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUserSoil.Location = New System.Drawing.Point(184, 39)
        Me.optUserSoil.Name = "optUserSoil"
        Me.optUserSoil.Size = New System.Drawing.Size(124, 16)
        Me.optUserSoil.TabIndex = 5
        Me.optUserSoil.Text = "UserSoil"
        '
        'optSSURGO
        '
        Me.optSSURGO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSSURGO.Location = New System.Drawing.Point(184, 17)
        Me.optSSURGO.Name = "optSSURGO"
        Me.optSSURGO.Size = New System.Drawing.Size(124, 16)
        Me.optSSURGO.TabIndex = 4
        Me.optSSURGO.Text = "ArcSWAT SSURGO"
        '
        'optStatsgo
        '
        Me.optStatsgo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optStatsgo.Location = New System.Drawing.Point(16, 17)
        Me.optStatsgo.Name = "optStatsgo"
        Me.optStatsgo.Size = New System.Drawing.Size(136, 16)
        Me.optStatsgo.TabIndex = 3
        Me.optStatsgo.Text = "ArcSWAT STATSGO"
        '
        'frame5
        '
        Me.frame5.BackColor = System.Drawing.SystemColors.Control
        Me.frame5.Controls.Add(Me.cmdOK6)
        Me.frame5.Controls.Add(Me.cmbGFields2)
        Me.frame5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frame5.Location = New System.Drawing.Point(16, 88)
        Me.frame5.Name = "frame5"
        Me.frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frame5.Size = New System.Drawing.Size(320, 64)
        Me.frame5.TabIndex = 29
        Me.frame5.TabStop = False
        Me.frame5.Text = "Choose Grid Field"
        '
        'cmdOK6
        '
        Me.cmdOK6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK6.Location = New System.Drawing.Point(184, 24)
        Me.cmdOK6.Name = "cmdOK6"
        Me.cmdOK6.Size = New System.Drawing.Size(40, 24)
        Me.cmdOK6.TabIndex = 1
        Me.cmdOK6.Text = "OK"
        '
        'cmbGFields2
        '
        Me.cmbGFields2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGFields2.Location = New System.Drawing.Point(16, 24)
        Me.cmbGFields2.Name = "cmbGFields2"
        Me.cmbGFields2.Size = New System.Drawing.Size(136, 22)
        Me.cmbGFields2.TabIndex = 0
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.lblSoilsGrid)
        Me.Frame4.Controls.Add(Me.cmdOpen4)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(16, 16)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(320, 64)
        Me.Frame4.TabIndex = 28
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Soils Grid"
        '
        'lblSoilsGrid
        '
        Me.lblSoilsGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSoilsGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSoilsGrid.Location = New System.Drawing.Point(48, 24)
        Me.lblSoilsGrid.Name = "lblSoilsGrid"
        Me.lblSoilsGrid.Size = New System.Drawing.Size(248, 32)
        Me.lblSoilsGrid.TabIndex = 13
        Me.lblSoilsGrid.Text = "no location"
        '
        'cmdOpen4
        '
        Me.cmdOpen4.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen4.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen4.Image = CType(resources.GetObject("cmdOpen4.Image"), System.Drawing.Image)
        Me.cmdOpen4.Location = New System.Drawing.Point(16, 24)
        Me.cmdOpen4.Name = "cmdOpen4"
        Me.cmdOpen4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen4.Size = New System.Drawing.Size(25, 20)
        Me.cmdOpen4.TabIndex = 12
        Me.cmdOpen4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOpen4.UseVisualStyleBackColor = False
        '
        'TabSlope
        '
        Me.TabSlope.ContextMenu = Me.ContextMenu1
        Me.TabSlope.Controls.Add(Me.grpSlopeClass)
        Me.TabSlope.Controls.Add(Me.GroupBox1)
        Me.TabSlope.Controls.Add(Me.cmdReclassSlp)
        Me.TabSlope.Location = New System.Drawing.Point(4, 22)
        Me.TabSlope.Name = "TabSlope"
        Me.TabSlope.Size = New System.Drawing.Size(360, 478)
        Me.TabSlope.TabIndex = 2
        Me.TabSlope.Text = "Slope"
        '
        'grpSlopeClass
        '
        Me.grpSlopeClass.Controls.Add(Me.Label4)
        Me.grpSlopeClass.Controls.Add(Me.txtUpLimit)
        Me.grpSlopeClass.Controls.Add(Me.cmdAdd)
        Me.grpSlopeClass.Controls.Add(Me.Label3)
        Me.grpSlopeClass.Controls.Add(Me.cboClass)
        Me.grpSlopeClass.Controls.Add(Me.FlexGridSlope)
        Me.grpSlopeClass.Controls.Add(Me.lblSlpClass)
        Me.grpSlopeClass.Controls.Add(Me.cboClasses)
        Me.grpSlopeClass.Controls.Add(Me.Label12)
        Me.grpSlopeClass.Enabled = False
        Me.grpSlopeClass.Location = New System.Drawing.Point(16, 96)
        Me.grpSlopeClass.Name = "grpSlopeClass"
        Me.grpSlopeClass.Size = New System.Drawing.Size(320, 328)
        Me.grpSlopeClass.TabIndex = 36
        Me.grpSlopeClass.TabStop = False
        Me.grpSlopeClass.Text = "Slope Classes"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(160, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Class Upper Limit (%)"
        '
        'txtUpLimit
        '
        Me.txtUpLimit.Location = New System.Drawing.Point(160, 88)
        Me.txtUpLimit.Name = "txtUpLimit"
        Me.txtUpLimit.Size = New System.Drawing.Size(104, 20)
        Me.txtUpLimit.TabIndex = 40
        '
        'cmdAdd
        '
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.Location = New System.Drawing.Point(272, 88)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(32, 24)
        Me.cmdAdd.TabIndex = 39
        Me.cmdAdd.Text = "Add"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Current Slope Class"
        '
        'cboClass
        '
        Me.cboClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClass.Items.AddRange(New Object() {"2", "3", "4", "5"})
        Me.cboClass.Location = New System.Drawing.Point(16, 88)
        Me.cboClass.Name = "cboClass"
        Me.cboClass.Size = New System.Drawing.Size(128, 21)
        Me.cboClass.TabIndex = 38
        '
        'FlexGridSlope
        '
        Me.FlexGridSlope.Location = New System.Drawing.Point(16, 152)
        Me.FlexGridSlope.Name = "FlexGridSlope"
        Me.FlexGridSlope.OcxState = CType(resources.GetObject("FlexGridSlope.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FlexGridSlope.Size = New System.Drawing.Size(296, 160)
        Me.FlexGridSlope.TabIndex = 35
        '
        'lblSlpClass
        '
        Me.lblSlpClass.Location = New System.Drawing.Point(16, 24)
        Me.lblSlpClass.Name = "lblSlpClass"
        Me.lblSlpClass.Size = New System.Drawing.Size(136, 16)
        Me.lblSlpClass.TabIndex = 2
        Me.lblSlpClass.Text = "Number of Slope Classes"
        '
        'cboClasses
        '
        Me.cboClasses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClasses.Items.AddRange(New Object() {"2", "3", "4", "5"})
        Me.cboClasses.Location = New System.Drawing.Point(16, 40)
        Me.cboClasses.Name = "cboClasses"
        Me.cboClasses.Size = New System.Drawing.Size(128, 21)
        Me.cboClasses.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(16, 136)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(192, 16)
        Me.Label12.TabIndex = 43
        Me.Label12.Text = "SWAT Slope Classification Table"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblMed)
        Me.GroupBox1.Controls.Add(Me.lblMen)
        Me.GroupBox1.Controls.Add(Me.lblMax)
        Me.GroupBox1.Controls.Add(Me.lblMin)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.optMulti)
        Me.GroupBox1.Controls.Add(Me.optSingle)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 72)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Slope Discretization"
        '
        'lblMed
        '
        Me.lblMed.Location = New System.Drawing.Point(280, 48)
        Me.lblMed.Name = "lblMed"
        Me.lblMed.Size = New System.Drawing.Size(32, 16)
        Me.lblMed.TabIndex = 10
        Me.lblMed.Text = "lmed"
        '
        'lblMen
        '
        Me.lblMen.Location = New System.Drawing.Point(280, 24)
        Me.lblMen.Name = "lblMen"
        Me.lblMen.Size = New System.Drawing.Size(32, 16)
        Me.lblMen.TabIndex = 9
        Me.lblMen.Text = "lmen"
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(208, 48)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(32, 16)
        Me.lblMax.TabIndex = 8
        Me.lblMax.Text = "lmax"
        '
        'lblMin
        '
        Me.lblMin.Location = New System.Drawing.Point(208, 24)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(32, 16)
        Me.lblMin.TabIndex = 7
        Me.lblMin.Text = "lmin"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(240, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "St Dev:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(240, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 16)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Mean:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(176, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Max:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(176, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 16)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Min:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(112, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 40)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Watershed Slope Stats:"
        '
        'optMulti
        '
        Me.optMulti.Location = New System.Drawing.Point(16, 48)
        Me.optMulti.Name = "optMulti"
        Me.optMulti.Size = New System.Drawing.Size(96, 16)
        Me.optMulti.TabIndex = 1
        Me.optMulti.Text = "Multiple Slope"
        '
        'optSingle
        '
        Me.optSingle.Checked = True
        Me.optSingle.Location = New System.Drawing.Point(16, 24)
        Me.optSingle.Name = "optSingle"
        Me.optSingle.Size = New System.Drawing.Size(96, 16)
        Me.optSingle.TabIndex = 0
        Me.optSingle.TabStop = True
        Me.optSingle.Text = "Single Slope"
        '
        'cmdReclassSlp
        '
        Me.cmdReclassSlp.Location = New System.Drawing.Point(136, 440)
        Me.cmdReclassSlp.Name = "cmdReclassSlp"
        Me.cmdReclassSlp.Size = New System.Drawing.Size(72, 24)
        Me.cmdReclassSlp.TabIndex = 42
        Me.cmdReclassSlp.Text = "Reclassify"
        '
        'cmdMissingLu
        '
        Me.cmdMissingLu.Location = New System.Drawing.Point(8, 512)
        Me.cmdMissingLu.Name = "cmdMissingLu"
        Me.cmdMissingLu.Size = New System.Drawing.Size(8, 32)
        Me.cmdMissingLu.TabIndex = 33
        Me.cmdMissingLu.Text = "Redefine Land Use"
        Me.cmdMissingLu.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(288, 515)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 32)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Cancel"
        '
        'chkFullHru
        '
        Me.chkFullHru.AutoSize = True
        Me.chkFullHru.Location = New System.Drawing.Point(12, 512)
        Me.chkFullHru.Name = "chkFullHru"
        Me.chkFullHru.Size = New System.Drawing.Size(151, 17)
        Me.chkFullHru.TabIndex = 34
        Me.chkFullHru.Text = "Create HRU Feature Class"
        Me.chkFullHru.UseVisualStyleBackColor = True
        '
        'chkReport
        '
        Me.chkReport.AutoSize = True
        Me.chkReport.Checked = True
        Me.chkReport.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkReport.Location = New System.Drawing.Point(12, 535)
        Me.chkReport.Name = "chkReport"
        Me.chkReport.Size = New System.Drawing.Size(131, 17)
        Me.chkReport.TabIndex = 35
        Me.chkReport.Text = "Create Overlay Report"
        Me.chkReport.UseVisualStyleBackColor = True
        '
        'frmLULS
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(369, 559)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.chkReport)
        Me.Controls.Add(Me.chkFullHru)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.SSTabl1)
        Me.Controls.Add(Me.cmdOverlay)
        Me.Controls.Add(Me.cmdMissingLu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLULS"
        Me.Text = "Land Use/Soils/Slope Definition"
        Me.SSTabl1.ResumeLayout(False)
        Me.TabLandUse.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        CType(Me.FlexGridLU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.c.ResumeLayout(False)
        Me.TabSoilData.ResumeLayout(False)
        Me.Frame6.ResumeLayout(False)
        CType(Me.FlexGridSoils, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame7.ResumeLayout(False)
        Me.frame5.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.TabSlope.ResumeLayout(False)
        Me.grpSlopeClass.ResumeLayout(False)
        Me.grpSlopeClass.PerformLayout()
        CType(Me.FlexGridSlope, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
