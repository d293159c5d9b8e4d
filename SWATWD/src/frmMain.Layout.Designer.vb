Partial Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdCalSubbainParam = New System.Windows.Forms.Button()
		Me.cmdResvRemove = New System.Windows.Forms.Button()
		Me.cmdResvAdd = New System.Windows.Forms.Button()
		Me.cmdDelineateWatershed = New System.Windows.Forms.Button()
		Me.cmdUndo = New System.Windows.Forms.Button()
		Me.cmdSelect = New System.Windows.Forms.Button()
		Me.cmdAdd = New System.Windows.Forms.Button()
		Me.cmdRemove = New System.Windows.Forms.Button()
		Me.cmdRedefine = New System.Windows.Forms.Button()
		Me.cmdOpenTable = New System.Windows.Forms.Button()
		Me.txtAddByTable = New System.Windows.Forms.TextBox()
		Me.cmdStream = New System.Windows.Forms.Button()
		Me.cmdFlowDirAndAcc = New System.Windows.Forms.Button()
		Me.cmdMapInfo = New System.Windows.Forms.Button()
		Me.cmdOpenDem = New System.Windows.Forms.Button()
		Me.txtMask = New System.Windows.Forms.TextBox()
		Me.chkBurnIn = New System.Windows.Forms.CheckBox()
		Me.txtUserWs = New System.Windows.Forms.TextBox()
		Me.txtUserSt = New System.Windows.Forms.TextBox()
		Me.chkTopoRpt = New System.Windows.Forms.CheckBox()
		Me.chkSkipStrCheck = New System.Windows.Forms.CheckBox()
		Me.chkSkipLongPath = New System.Windows.Forms.CheckBox()
		Me.Frame10 = New System.Windows.Forms.GroupBox()
		Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
		Me.frmCalculateParam = New System.Windows.Forms.GroupBox()
		Me.Frame13 = New System.Windows.Forms.GroupBox()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.grpRes = New System.Windows.Forms.GroupBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.frmMainWatershed = New System.Windows.Forms.GroupBox()
		Me.Frame15 = New System.Windows.Forms.GroupBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Frame12 = New System.Windows.Forms.GroupBox()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Frame11 = New System.Windows.Forms.GroupBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.frmOutletDefinition = New System.Windows.Forms.GroupBox()
		Me.chkAllPntSrc = New System.Windows.Forms.CheckBox()
		Me.optPntSource = New System.Windows.Forms.RadioButton()
		Me.Frame8 = New System.Windows.Forms.GroupBox()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.optOutlet = New System.Windows.Forms.RadioButton()
		Me.optInlet = New System.Windows.Forms.RadioButton()
		Me.frmStreamDefinition = New System.Windows.Forms.GroupBox()
		Me._optStreamDef_0 = New System.Windows.Forms.RadioButton()
		Me.grpPreDef = New System.Windows.Forms.GroupBox()
		Me.cmdOpenSt = New System.Windows.Forms.Button()
		Me.cmdOpenWs = New System.Windows.Forms.Button()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me._optStreamDef_1 = New System.Windows.Forms.RadioButton()
		Me.grpDemBased = New System.Windows.Forms.GroupBox()
		Me.txtThresholdArea = New System.Windows.Forms.TextBox()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.lblThresholdCellNum = New System.Windows.Forms.Label()
		Me.lblArea = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Frame5 = New System.Windows.Forms.GroupBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.frmDemSetup = New System.Windows.Forms.GroupBox()
		Me.R = New System.Windows.Forms.GroupBox()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.cmdOpenBurnIn = New System.Windows.Forms.Button()
		Me.cmdOpenMask = New System.Windows.Forms.Button()
		Me.txtDemPath = New System.Windows.Forms.TextBox()
		Me.txtBurnIn = New System.Windows.Forms.TextBox()
		Me.chkMask = New System.Windows.Forms.CheckBox()
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.cmdMinimize = New System.Windows.Forms.Button()
		Me.cmdExit = New System.Windows.Forms.Button()
		Me.optStreamDef = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.lblSubs = New System.Windows.Forms.Label()
		Me.lblOutlets = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.frmCalculateParam.SuspendLayout()
		Me.Frame13.SuspendLayout()
		Me.grpRes.SuspendLayout()
		Me.frmMainWatershed.SuspendLayout()
		Me.Frame15.SuspendLayout()
		Me.Frame12.SuspendLayout()
		Me.Frame11.SuspendLayout()
		Me.frmOutletDefinition.SuspendLayout()
		Me.Frame8.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.frmStreamDefinition.SuspendLayout()
		Me.grpPreDef.SuspendLayout()
		Me.grpDemBased.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.Frame5.SuspendLayout()
		Me.frmDemSetup.SuspendLayout()
		Me.R.SuspendLayout()
		CType(Me.optStreamDef, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdCalSubbainParam
		'
		Me.cmdCalSubbainParam.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCalSubbainParam.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCalSubbainParam.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCalSubbainParam.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCalSubbainParam.Image = CType(resources.GetObject("cmdCalSubbainParam.Image"), System.Drawing.Image)
		Me.cmdCalSubbainParam.Location = New System.Drawing.Point(120, 8)
		Me.cmdCalSubbainParam.Name = "cmdCalSubbainParam"
		Me.cmdCalSubbainParam.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCalSubbainParam.Size = New System.Drawing.Size(41, 37)
		Me.cmdCalSubbainParam.TabIndex = 47
		Me.cmdCalSubbainParam.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdCalSubbainParam, "Calculate subbasin parameters")
		Me.cmdCalSubbainParam.UseVisualStyleBackColor = False
		'
		'cmdResvRemove
		'
		Me.cmdResvRemove.BackColor = System.Drawing.SystemColors.Control
		Me.cmdResvRemove.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdResvRemove.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdResvRemove.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdResvRemove.Image = CType(resources.GetObject("cmdResvRemove.Image"), System.Drawing.Image)
		Me.cmdResvRemove.Location = New System.Drawing.Point(129, 6)
		Me.cmdResvRemove.Name = "cmdResvRemove"
		Me.cmdResvRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdResvRemove.Size = New System.Drawing.Size(38, 38)
		Me.cmdResvRemove.TabIndex = 17
		Me.cmdResvRemove.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdResvRemove, "Remove Reservoir")
		Me.cmdResvRemove.UseVisualStyleBackColor = False
		'
		'cmdResvAdd
		'
		Me.cmdResvAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdResvAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdResvAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdResvAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdResvAdd.Image = CType(resources.GetObject("cmdResvAdd.Image"), System.Drawing.Image)
		Me.cmdResvAdd.Location = New System.Drawing.Point(88, 6)
		Me.cmdResvAdd.Name = "cmdResvAdd"
		Me.cmdResvAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdResvAdd.Size = New System.Drawing.Size(38, 38)
		Me.cmdResvAdd.TabIndex = 16
		Me.cmdResvAdd.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdResvAdd, "Add Reservoir")
		Me.cmdResvAdd.UseVisualStyleBackColor = False
		'
		'cmdDelineateWatershed
		'
		Me.cmdDelineateWatershed.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelineateWatershed.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDelineateWatershed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDelineateWatershed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDelineateWatershed.Image = CType(resources.GetObject("cmdDelineateWatershed.Image"), System.Drawing.Image)
		Me.cmdDelineateWatershed.Location = New System.Drawing.Point(112, 8)
		Me.cmdDelineateWatershed.Name = "cmdDelineateWatershed"
		Me.cmdDelineateWatershed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelineateWatershed.Size = New System.Drawing.Size(39, 38)
		Me.cmdDelineateWatershed.TabIndex = 45
		Me.cmdDelineateWatershed.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdDelineateWatershed, "Delineating watershed")
		Me.cmdDelineateWatershed.UseVisualStyleBackColor = False
		'
		'cmdUndo
		'
		Me.cmdUndo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUndo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUndo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdUndo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUndo.Image = CType(resources.GetObject("cmdUndo.Image"), System.Drawing.Image)
		Me.cmdUndo.Location = New System.Drawing.Point(112, 8)
		Me.cmdUndo.Name = "cmdUndo"
		Me.cmdUndo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUndo.Size = New System.Drawing.Size(39, 38)
		Me.cmdUndo.TabIndex = 43
		Me.cmdUndo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdUndo, "Undo")
		Me.cmdUndo.UseVisualStyleBackColor = False
		'
		'cmdSelect
		'
		Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelect.Image = CType(resources.GetObject("cmdSelect.Image"), System.Drawing.Image)
		Me.cmdSelect.Location = New System.Drawing.Point(64, 48)
		Me.cmdSelect.Name = "cmdSelect"
		Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSelect.Size = New System.Drawing.Size(40, 38)
		Me.cmdSelect.TabIndex = 41
		Me.cmdSelect.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdSelect, "Select")
		Me.cmdSelect.UseVisualStyleBackColor = False
		'
		'cmdAdd
		'
		Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAdd.Image = CType(resources.GetObject("cmdAdd.Image"), System.Drawing.Image)
		Me.cmdAdd.Location = New System.Drawing.Point(4, 8)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdd.Size = New System.Drawing.Size(39, 38)
		Me.cmdAdd.TabIndex = 33
		Me.cmdAdd.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdAdd, "Add point")
		Me.cmdAdd.UseVisualStyleBackColor = False
		'
		'cmdRemove
		'
		Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemove.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRemove.Image = CType(resources.GetObject("cmdRemove.Image"), System.Drawing.Image)
		Me.cmdRemove.Location = New System.Drawing.Point(44, 8)
		Me.cmdRemove.Name = "cmdRemove"
		Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemove.Size = New System.Drawing.Size(39, 38)
		Me.cmdRemove.TabIndex = 32
		Me.cmdRemove.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdRemove, "Delete point")
		Me.cmdRemove.UseVisualStyleBackColor = False
		'
		'cmdRedefine
		'
		Me.cmdRedefine.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRedefine.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRedefine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRedefine.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRedefine.Image = CType(resources.GetObject("cmdRedefine.Image"), System.Drawing.Image)
		Me.cmdRedefine.Location = New System.Drawing.Point(84, 8)
		Me.cmdRedefine.Name = "cmdRedefine"
		Me.cmdRedefine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRedefine.Size = New System.Drawing.Size(39, 38)
		Me.cmdRedefine.TabIndex = 31
		Me.cmdRedefine.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdRedefine, "Redefine")
		Me.cmdRedefine.UseVisualStyleBackColor = False
		'
		'cmdOpenTable
		'
		Me.cmdOpenTable.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpenTable.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpenTable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOpenTable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpenTable.Image = CType(resources.GetObject("cmdOpenTable.Image"), System.Drawing.Image)
		Me.cmdOpenTable.Location = New System.Drawing.Point(264, 72)
		Me.cmdOpenTable.Name = "cmdOpenTable"
		Me.cmdOpenTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpenTable.Size = New System.Drawing.Size(25, 20)
		Me.cmdOpenTable.TabIndex = 6
		Me.cmdOpenTable.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdOpenTable, "Open table")
		Me.cmdOpenTable.UseVisualStyleBackColor = False
		'
		'txtAddByTable
		'
		Me.txtAddByTable.AcceptsReturn = True
		Me.txtAddByTable.BackColor = System.Drawing.SystemColors.Window
		Me.txtAddByTable.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAddByTable.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAddByTable.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAddByTable.Location = New System.Drawing.Point(128, 72)
		Me.txtAddByTable.MaxLength = 0
		Me.txtAddByTable.Name = "txtAddByTable"
		Me.txtAddByTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAddByTable.Size = New System.Drawing.Size(137, 20)
		Me.txtAddByTable.TabIndex = 5
		Me.txtAddByTable.Text = "Add by Table"
		Me.ToolTip1.SetToolTip(Me.txtAddByTable, "Add by Table")
		'
		'cmdStream
		'
		Me.cmdStream.BackColor = System.Drawing.SystemColors.Control
		Me.cmdStream.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdStream.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdStream.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdStream.Image = CType(resources.GetObject("cmdStream.Image"), System.Drawing.Image)
		Me.cmdStream.Location = New System.Drawing.Point(228, 6)
		Me.cmdStream.Name = "cmdStream"
		Me.cmdStream.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdStream.Size = New System.Drawing.Size(38, 38)
		Me.cmdStream.TabIndex = 28
		Me.cmdStream.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdStream, "Creating stream and outlet")
		Me.cmdStream.UseVisualStyleBackColor = False
		'
		'cmdFlowDirAndAcc
		'
		Me.cmdFlowDirAndAcc.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFlowDirAndAcc.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFlowDirAndAcc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdFlowDirAndAcc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFlowDirAndAcc.Image = CType(resources.GetObject("cmdFlowDirAndAcc.Image"), System.Drawing.Image)
		Me.cmdFlowDirAndAcc.Location = New System.Drawing.Point(180, 8)
		Me.cmdFlowDirAndAcc.Name = "cmdFlowDirAndAcc"
		Me.cmdFlowDirAndAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFlowDirAndAcc.Size = New System.Drawing.Size(38, 37)
		Me.cmdFlowDirAndAcc.TabIndex = 25
		Me.cmdFlowDirAndAcc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdFlowDirAndAcc, "Calculating flow Direction and accumulation")
		Me.cmdFlowDirAndAcc.UseVisualStyleBackColor = False
		'
		'cmdMapInfo
		'
		Me.cmdMapInfo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMapInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMapInfo.Enabled = False
		Me.cmdMapInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMapInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMapInfo.Image = CType(resources.GetObject("cmdMapInfo.Image"), System.Drawing.Image)
		Me.cmdMapInfo.Location = New System.Drawing.Point(183, 9)
		Me.cmdMapInfo.Name = "cmdMapInfo"
		Me.cmdMapInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMapInfo.Size = New System.Drawing.Size(38, 37)
		Me.cmdMapInfo.TabIndex = 22
		Me.cmdMapInfo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdMapInfo, "Property")
		Me.cmdMapInfo.UseVisualStyleBackColor = False
		'
		'cmdOpenDem
		'
		Me.cmdOpenDem.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpenDem.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpenDem.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOpenDem.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpenDem.Image = CType(resources.GetObject("cmdOpenDem.Image"), System.Drawing.Image)
		Me.cmdOpenDem.Location = New System.Drawing.Point(264, 36)
		Me.cmdOpenDem.Name = "cmdOpenDem"
		Me.cmdOpenDem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpenDem.Size = New System.Drawing.Size(25, 20)
		Me.cmdOpenDem.TabIndex = 11
		Me.cmdOpenDem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdOpenDem, "Open file")
		Me.cmdOpenDem.UseVisualStyleBackColor = False
		'
		'txtMask
		'
		Me.txtMask.AcceptsReturn = True
		Me.txtMask.BackColor = System.Drawing.SystemColors.Window
		Me.txtMask.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMask.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMask.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMask.Location = New System.Drawing.Point(64, 117)
		Me.txtMask.MaxLength = 0
		Me.txtMask.Name = "txtMask"
		Me.txtMask.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMask.Size = New System.Drawing.Size(201, 20)
		Me.txtMask.TabIndex = 10
		Me.ToolTip1.SetToolTip(Me.txtMask, "Focusing Watershed Area Option")
		'
		'chkBurnIn
		'
		Me.chkBurnIn.BackColor = System.Drawing.SystemColors.Control
		Me.chkBurnIn.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkBurnIn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkBurnIn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkBurnIn.Location = New System.Drawing.Point(8, 144)
		Me.chkBurnIn.Name = "chkBurnIn"
		Me.chkBurnIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkBurnIn.Size = New System.Drawing.Size(64, 17)
		Me.chkBurnIn.TabIndex = 2
		Me.chkBurnIn.Text = "Burn In"
		Me.ToolTip1.SetToolTip(Me.chkBurnIn, "Burn_in Option")
		Me.chkBurnIn.UseVisualStyleBackColor = False
		'
		'txtUserWs
		'
		Me.txtUserWs.AcceptsReturn = True
		Me.txtUserWs.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserWs.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserWs.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserWs.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserWs.Location = New System.Drawing.Point(112, 14)
		Me.txtUserWs.MaxLength = 0
		Me.txtUserWs.Name = "txtUserWs"
		Me.txtUserWs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserWs.Size = New System.Drawing.Size(136, 20)
		Me.txtUserWs.TabIndex = 67
		Me.ToolTip1.SetToolTip(Me.txtUserWs, "Focusing Watershed Area Option")
		'
		'txtUserSt
		'
		Me.txtUserSt.AcceptsReturn = True
		Me.txtUserSt.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserSt.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserSt.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserSt.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserSt.Location = New System.Drawing.Point(112, 38)
		Me.txtUserSt.MaxLength = 0
		Me.txtUserSt.Name = "txtUserSt"
		Me.txtUserSt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserSt.Size = New System.Drawing.Size(136, 20)
		Me.txtUserSt.TabIndex = 69
		Me.ToolTip1.SetToolTip(Me.txtUserSt, "Focusing Watershed Area Option")
		'
		'chkTopoRpt
		'
		Me.chkTopoRpt.CheckAlign = System.Drawing.ContentAlignment.TopLeft
		Me.chkTopoRpt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTopoRpt.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.chkTopoRpt.Location = New System.Drawing.Point(7, 23)
		Me.chkTopoRpt.Name = "chkTopoRpt"
		Me.chkTopoRpt.Size = New System.Drawing.Size(115, 34)
		Me.chkTopoRpt.TabIndex = 47
		Me.chkTopoRpt.Text = "Reduced  report output"
		Me.chkTopoRpt.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ToolTip1.SetToolTip(Me.chkTopoRpt, "The reduced report output skips calculation of the elevation histogram for each s" & _
        "ubbasin, significantly reducing the processing time for subbasin parameter calcu" & _
        "lations.")
		Me.chkTopoRpt.UseVisualStyleBackColor = True
		'
		'chkSkipStrCheck
		'
		Me.chkSkipStrCheck.CheckAlign = System.Drawing.ContentAlignment.TopLeft
		Me.chkSkipStrCheck.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSkipStrCheck.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.chkSkipStrCheck.Location = New System.Drawing.Point(7, 55)
		Me.chkSkipStrCheck.Name = "chkSkipStrCheck"
		Me.chkSkipStrCheck.Size = New System.Drawing.Size(115, 34)
		Me.chkSkipStrCheck.TabIndex = 48
		Me.chkSkipStrCheck.Text = "Skip stream geometry check"
		Me.chkSkipStrCheck.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ToolTip1.SetToolTip(Me.chkSkipStrCheck, "Skip the stream geometry check process. Refer to manual for details.")
		Me.chkSkipStrCheck.UseVisualStyleBackColor = True
		'
		'chkSkipLongPath
		'
		Me.chkSkipLongPath.CheckAlign = System.Drawing.ContentAlignment.TopLeft
		Me.chkSkipLongPath.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSkipLongPath.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.chkSkipLongPath.Location = New System.Drawing.Point(7, 87)
		Me.chkSkipLongPath.Name = "chkSkipLongPath"
		Me.chkSkipLongPath.Size = New System.Drawing.Size(115, 34)
		Me.chkSkipLongPath.TabIndex = 49
		Me.chkSkipLongPath.Text = "Skip longest flow path calculation"
		Me.chkSkipLongPath.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ToolTip1.SetToolTip(Me.chkSkipLongPath, "Skip longest flow path calculation. Refer to manual for details.")
		Me.chkSkipLongPath.UseVisualStyleBackColor = True
		'
		'Frame10
		'
		Me.Frame10.BackColor = System.Drawing.SystemColors.Control
		Me.Frame10.ContextMenu = Me.ContextMenu1
		Me.Frame10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame10.Location = New System.Drawing.Point(312, 8)
		Me.Frame10.Name = "Frame10"
		Me.Frame10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame10.Size = New System.Drawing.Size(9, 481)
		Me.Frame10.TabIndex = 38
		Me.Frame10.TabStop = False
		'
		'frmCalculateParam
		'
		Me.frmCalculateParam.BackColor = System.Drawing.SystemColors.Control
		Me.frmCalculateParam.ContextMenu = Me.ContextMenu1
		Me.frmCalculateParam.Controls.Add(Me.chkSkipLongPath)
		Me.frmCalculateParam.Controls.Add(Me.chkSkipStrCheck)
		Me.frmCalculateParam.Controls.Add(Me.chkTopoRpt)
		Me.frmCalculateParam.Controls.Add(Me.Frame13)
		Me.frmCalculateParam.Controls.Add(Me.grpRes)
		Me.frmCalculateParam.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmCalculateParam.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmCalculateParam.Location = New System.Drawing.Point(328, 328)
		Me.frmCalculateParam.Name = "frmCalculateParam"
		Me.frmCalculateParam.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmCalculateParam.Size = New System.Drawing.Size(305, 123)
		Me.frmCalculateParam.TabIndex = 8
		Me.frmCalculateParam.TabStop = False
		Me.frmCalculateParam.Text = "Calculation of Subbasin Parameters"
		'
		'Frame13
		'
		Me.Frame13.BackColor = System.Drawing.SystemColors.Control
		Me.Frame13.Controls.Add(Me.cmdCalSubbainParam)
		Me.Frame13.Controls.Add(Me.Label13)
		Me.Frame13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame13.Location = New System.Drawing.Point(128, 16)
		Me.Frame13.Name = "Frame13"
		Me.Frame13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame13.Size = New System.Drawing.Size(168, 48)
		Me.Frame13.TabIndex = 46
		Me.Frame13.TabStop = False
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(7, 8)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(105, 33)
		Me.Label13.TabIndex = 48
		Me.Label13.Text = "Calculate subbasin parameters"
		'
		'grpRes
		'
		Me.grpRes.BackColor = System.Drawing.SystemColors.Control
		Me.grpRes.Controls.Add(Me.cmdResvRemove)
		Me.grpRes.Controls.Add(Me.cmdResvAdd)
		Me.grpRes.Controls.Add(Me.Label6)
		Me.grpRes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.grpRes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpRes.Location = New System.Drawing.Point(128, 67)
		Me.grpRes.Name = "grpRes"
		Me.grpRes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpRes.Size = New System.Drawing.Size(168, 48)
		Me.grpRes.TabIndex = 15
		Me.grpRes.TabStop = False
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(16, 11)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(72, 33)
		Me.Label6.TabIndex = 39
		Me.Label6.Text = "Add or delete reservoir"
		'
		'frmMainWatershed
		'
		Me.frmMainWatershed.BackColor = System.Drawing.SystemColors.Control
		Me.frmMainWatershed.ContextMenu = Me.ContextMenu1
		Me.frmMainWatershed.Controls.Add(Me.Frame15)
		Me.frmMainWatershed.Controls.Add(Me.Frame12)
		Me.frmMainWatershed.Controls.Add(Me.Frame11)
		Me.frmMainWatershed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmMainWatershed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmMainWatershed.Location = New System.Drawing.Point(328, 182)
		Me.frmMainWatershed.Name = "frmMainWatershed"
		Me.frmMainWatershed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmMainWatershed.Size = New System.Drawing.Size(305, 133)
		Me.frmMainWatershed.TabIndex = 7
		Me.frmMainWatershed.TabStop = False
		Me.frmMainWatershed.Text = "Watershed Outlets(s) Selection and Definition"
		'
		'Frame15
		'
		Me.Frame15.BackColor = System.Drawing.SystemColors.Control
		Me.Frame15.Controls.Add(Me.cmdDelineateWatershed)
		Me.Frame15.Controls.Add(Me.Label7)
		Me.Frame15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame15.Location = New System.Drawing.Point(136, 72)
		Me.Frame15.Name = "Frame15"
		Me.Frame15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame15.Size = New System.Drawing.Size(160, 49)
		Me.Frame15.TabIndex = 44
		Me.Frame15.TabStop = False
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(8, 16)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(57, 25)
		Me.Label7.TabIndex = 50
		Me.Label7.Text = "Delineate watersheds"
		'
		'Frame12
		'
		Me.Frame12.BackColor = System.Drawing.SystemColors.Control
		Me.Frame12.Controls.Add(Me.cmdUndo)
		Me.Frame12.Controls.Add(Me.Label12)
		Me.Frame12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame12.Location = New System.Drawing.Point(136, 24)
		Me.Frame12.Name = "Frame12"
		Me.Frame12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame12.Size = New System.Drawing.Size(160, 49)
		Me.Frame12.TabIndex = 42
		Me.Frame12.TabStop = False
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12.Location = New System.Drawing.Point(8, 8)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(57, 25)
		Me.Label12.TabIndex = 49
		Me.Label12.Text = "Cancel selection"
		'
		'Frame11
		'
		Me.Frame11.BackColor = System.Drawing.SystemColors.Control
		Me.Frame11.Controls.Add(Me.cmdSelect)
		Me.Frame11.Controls.Add(Me.Label5)
		Me.Frame11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame11.Location = New System.Drawing.Point(8, 24)
		Me.Frame11.Name = "Frame11"
		Me.Frame11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame11.Size = New System.Drawing.Size(120, 97)
		Me.Frame11.TabIndex = 40
		Me.Frame11.TabStop = False
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(9, 16)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(98, 24)
		Me.Label5.TabIndex = 51
		Me.Label5.Text = "Whole watershed outlet(s)"
		'
		'frmOutletDefinition
		'
		Me.frmOutletDefinition.BackColor = System.Drawing.SystemColors.Control
		Me.frmOutletDefinition.ContextMenu = Me.ContextMenu1
		Me.frmOutletDefinition.Controls.Add(Me.txtAddByTable)
		Me.frmOutletDefinition.Controls.Add(Me.chkAllPntSrc)
		Me.frmOutletDefinition.Controls.Add(Me.optPntSource)
		Me.frmOutletDefinition.Controls.Add(Me.Frame8)
		Me.frmOutletDefinition.Controls.Add(Me.cmdOpenTable)
		Me.frmOutletDefinition.Controls.Add(Me.optOutlet)
		Me.frmOutletDefinition.Controls.Add(Me.optInlet)
		Me.frmOutletDefinition.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmOutletDefinition.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmOutletDefinition.Location = New System.Drawing.Point(328, 8)
		Me.frmOutletDefinition.Name = "frmOutletDefinition"
		Me.frmOutletDefinition.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmOutletDefinition.Size = New System.Drawing.Size(305, 168)
		Me.frmOutletDefinition.TabIndex = 4
		Me.frmOutletDefinition.TabStop = False
		Me.frmOutletDefinition.Text = "Outlet and Inlet Definition"
		'
		'chkAllPntSrc
		'
		Me.chkAllPntSrc.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllPntSrc.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAllPntSrc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllPntSrc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllPntSrc.Location = New System.Drawing.Point(16, 64)
		Me.chkAllPntSrc.Name = "chkAllPntSrc"
		Me.chkAllPntSrc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAllPntSrc.Size = New System.Drawing.Size(116, 36)
		Me.chkAllPntSrc.TabIndex = 39
		Me.chkAllPntSrc.Text = "Add point source to each subbasin"
		Me.chkAllPntSrc.UseVisualStyleBackColor = False
		'
		'optPntSource
		'
		Me.optPntSource.BackColor = System.Drawing.SystemColors.Control
		Me.optPntSource.Cursor = System.Windows.Forms.Cursors.Default
		Me.optPntSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optPntSource.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optPntSource.Location = New System.Drawing.Point(16, 48)
		Me.optPntSource.Name = "optPntSource"
		Me.optPntSource.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optPntSource.Size = New System.Drawing.Size(160, 17)
		Me.optPntSource.TabIndex = 38
		Me.optPntSource.TabStop = True
		Me.optPntSource.Text = "Point source input"
		Me.optPntSource.UseVisualStyleBackColor = False
		'
		'Frame8
		'
		Me.Frame8.BackColor = System.Drawing.SystemColors.Control
		Me.Frame8.Controls.Add(Me.Frame1)
		Me.Frame8.Controls.Add(Me.Label4)
		Me.Frame8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame8.Location = New System.Drawing.Point(80, 96)
		Me.Frame8.Name = "Frame8"
		Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame8.Size = New System.Drawing.Size(216, 65)
		Me.Frame8.TabIndex = 29
		Me.Frame8.TabStop = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.cmdAdd)
		Me.Frame1.Controls.Add(Me.cmdRemove)
		Me.Frame1.Controls.Add(Me.cmdRedefine)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(84, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(124, 48)
		Me.Frame1.TabIndex = 30
		Me.Frame1.TabStop = False
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(8, 16)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(73, 17)
		Me.Label4.TabIndex = 34
		Me.Label4.Text = "Edit manually"
		'
		'optOutlet
		'
		Me.optOutlet.BackColor = System.Drawing.SystemColors.Control
		Me.optOutlet.Cursor = System.Windows.Forms.Cursors.Default
		Me.optOutlet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optOutlet.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optOutlet.Location = New System.Drawing.Point(16, 16)
		Me.optOutlet.Name = "optOutlet"
		Me.optOutlet.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optOutlet.Size = New System.Drawing.Size(104, 17)
		Me.optOutlet.TabIndex = 36
		Me.optOutlet.TabStop = True
		Me.optOutlet.Text = "Subbasin outlet"
		Me.optOutlet.UseVisualStyleBackColor = False
		'
		'optInlet
		'
		Me.optInlet.BackColor = System.Drawing.SystemColors.Control
		Me.optInlet.Cursor = System.Windows.Forms.Cursors.Default
		Me.optInlet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optInlet.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optInlet.Location = New System.Drawing.Point(16, 32)
		Me.optInlet.Name = "optInlet"
		Me.optInlet.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optInlet.Size = New System.Drawing.Size(160, 17)
		Me.optInlet.TabIndex = 37
		Me.optInlet.TabStop = True
		Me.optInlet.Text = "Inlet of draining watershed"
		Me.optInlet.UseVisualStyleBackColor = False
		'
		'frmStreamDefinition
		'
		Me.frmStreamDefinition.BackColor = System.Drawing.SystemColors.Control
		Me.frmStreamDefinition.ContextMenu = Me.ContextMenu1
		Me.frmStreamDefinition.Controls.Add(Me._optStreamDef_0)
		Me.frmStreamDefinition.Controls.Add(Me.grpPreDef)
		Me.frmStreamDefinition.Controls.Add(Me._optStreamDef_1)
		Me.frmStreamDefinition.Controls.Add(Me.grpDemBased)
		Me.frmStreamDefinition.Controls.Add(Me.Frame5)
		Me.frmStreamDefinition.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmStreamDefinition.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmStreamDefinition.Location = New System.Drawing.Point(8, 182)
		Me.frmStreamDefinition.Name = "frmStreamDefinition"
		Me.frmStreamDefinition.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmStreamDefinition.Size = New System.Drawing.Size(297, 306)
		Me.frmStreamDefinition.TabIndex = 3
		Me.frmStreamDefinition.TabStop = False
		Me.frmStreamDefinition.Text = "Stream Definition"
		'
		'_optStreamDef_0
		'
		Me._optStreamDef_0.BackColor = System.Drawing.SystemColors.Control
		Me._optStreamDef_0.Checked = True
		Me._optStreamDef_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optStreamDef_0.Enabled = False
		Me._optStreamDef_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optStreamDef_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optStreamDef.SetIndex(Me._optStreamDef_0, CType(0, Short))
		Me._optStreamDef_0.Location = New System.Drawing.Point(8, 16)
		Me._optStreamDef_0.Name = "_optStreamDef_0"
		Me._optStreamDef_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optStreamDef_0.Size = New System.Drawing.Size(128, 17)
		Me._optStreamDef_0.TabIndex = 54
		Me._optStreamDef_0.TabStop = True
		Me._optStreamDef_0.Text = "DEM-based"
		Me._optStreamDef_0.UseVisualStyleBackColor = False
		'
		'grpPreDef
		'
		Me.grpPreDef.BackColor = System.Drawing.SystemColors.Control
		Me.grpPreDef.ContextMenu = Me.ContextMenu1
		Me.grpPreDef.Controls.Add(Me.cmdOpenSt)
		Me.grpPreDef.Controls.Add(Me.txtUserSt)
		Me.grpPreDef.Controls.Add(Me.cmdOpenWs)
		Me.grpPreDef.Controls.Add(Me.txtUserWs)
		Me.grpPreDef.Controls.Add(Me.Label14)
		Me.grpPreDef.Controls.Add(Me.Label11)
		Me.grpPreDef.Enabled = False
		Me.grpPreDef.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.grpPreDef.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpPreDef.Location = New System.Drawing.Point(8, 176)
		Me.grpPreDef.Name = "grpPreDef"
		Me.grpPreDef.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpPreDef.Size = New System.Drawing.Size(281, 64)
		Me.grpPreDef.TabIndex = 59
		Me.grpPreDef.TabStop = False
		Me.grpPreDef.Text = "Pre-defined"
		'
		'cmdOpenSt
		'
		Me.cmdOpenSt.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpenSt.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpenSt.Enabled = False
		Me.cmdOpenSt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOpenSt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpenSt.Image = CType(resources.GetObject("cmdOpenSt.Image"), System.Drawing.Image)
		Me.cmdOpenSt.Location = New System.Drawing.Point(248, 38)
		Me.cmdOpenSt.Name = "cmdOpenSt"
		Me.cmdOpenSt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpenSt.Size = New System.Drawing.Size(25, 20)
		Me.cmdOpenSt.TabIndex = 70
		Me.cmdOpenSt.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdOpenSt.UseVisualStyleBackColor = False
		'
		'cmdOpenWs
		'
		Me.cmdOpenWs.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpenWs.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpenWs.Enabled = False
		Me.cmdOpenWs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOpenWs.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpenWs.Image = CType(resources.GetObject("cmdOpenWs.Image"), System.Drawing.Image)
		Me.cmdOpenWs.Location = New System.Drawing.Point(248, 14)
		Me.cmdOpenWs.Name = "cmdOpenWs"
		Me.cmdOpenWs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpenWs.Size = New System.Drawing.Size(25, 20)
		Me.cmdOpenWs.TabIndex = 68
		Me.cmdOpenWs.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdOpenWs.UseVisualStyleBackColor = False
		'
		'Label14
		'
		Me.Label14.Location = New System.Drawing.Point(8, 38)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(88, 18)
		Me.Label14.TabIndex = 66
		Me.Label14.Text = "Stream dataset:"
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(8, 14)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(104, 18)
		Me.Label11.TabIndex = 64
		Me.Label11.Text = "Watershed dataset:"
		'
		'_optStreamDef_1
		'
		Me._optStreamDef_1.BackColor = System.Drawing.SystemColors.Control
		Me._optStreamDef_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optStreamDef_1.Enabled = False
		Me._optStreamDef_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optStreamDef_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optStreamDef.SetIndex(Me._optStreamDef_1, CType(1, Short))
		Me._optStreamDef_1.Location = New System.Drawing.Point(8, 32)
		Me._optStreamDef_1.Name = "_optStreamDef_1"
		Me._optStreamDef_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optStreamDef_1.Size = New System.Drawing.Size(207, 16)
		Me._optStreamDef_1.TabIndex = 61
		Me._optStreamDef_1.TabStop = True
		Me._optStreamDef_1.Text = "Pre-defined streams and watersheds"
		Me._optStreamDef_1.UseVisualStyleBackColor = False
		'
		'grpDemBased
		'
		Me.grpDemBased.BackColor = System.Drawing.SystemColors.Control
		Me.grpDemBased.ContextMenu = Me.ContextMenu1
		Me.grpDemBased.Controls.Add(Me.txtThresholdArea)
		Me.grpDemBased.Controls.Add(Me.Frame4)
		Me.grpDemBased.Controls.Add(Me.lblThresholdCellNum)
		Me.grpDemBased.Controls.Add(Me.lblArea)
		Me.grpDemBased.Controls.Add(Me.Label2)
		Me.grpDemBased.Controls.Add(Me.Label8)
		Me.grpDemBased.Enabled = False
		Me.grpDemBased.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.grpDemBased.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpDemBased.Location = New System.Drawing.Point(8, 54)
		Me.grpDemBased.Name = "grpDemBased"
		Me.grpDemBased.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpDemBased.Size = New System.Drawing.Size(281, 116)
		Me.grpDemBased.TabIndex = 52
		Me.grpDemBased.TabStop = False
		Me.grpDemBased.Text = "DEM-based"
		'
		'txtThresholdArea
		'
		Me.txtThresholdArea.AcceptsReturn = True
		Me.txtThresholdArea.BackColor = System.Drawing.SystemColors.Window
		Me.txtThresholdArea.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtThresholdArea.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtThresholdArea.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtThresholdArea.Location = New System.Drawing.Point(168, 67)
		Me.txtThresholdArea.MaxLength = 0
		Me.txtThresholdArea.Name = "txtThresholdArea"
		Me.txtThresholdArea.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtThresholdArea.Size = New System.Drawing.Size(72, 20)
		Me.txtThresholdArea.TabIndex = 53
		Me.txtThresholdArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.cmdFlowDirAndAcc)
		Me.Frame4.Controls.Add(Me.Label10)
		Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(48, 12)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(225, 49)
		Me.Frame4.TabIndex = 23
		Me.Frame4.TabStop = False
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(8, 8)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(123, 34)
		Me.Label10.TabIndex = 24
		Me.Label10.Text = "Flow direction and accumulation"
		'
		'lblThresholdCellNum
		'
		Me.lblThresholdCellNum.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.lblThresholdCellNum.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblThresholdCellNum.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblThresholdCellNum.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblThresholdCellNum.Location = New System.Drawing.Point(168, 91)
		Me.lblThresholdCellNum.Name = "lblThresholdCellNum"
		Me.lblThresholdCellNum.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblThresholdCellNum.Size = New System.Drawing.Size(72, 17)
		Me.lblThresholdCellNum.TabIndex = 58
		Me.lblThresholdCellNum.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblArea
		'
		Me.lblArea.BackColor = System.Drawing.SystemColors.Control
		Me.lblArea.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblArea.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblArea.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblArea.Location = New System.Drawing.Point(32, 68)
		Me.lblArea.Name = "lblArea"
		Me.lblArea.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblArea.Size = New System.Drawing.Size(128, 18)
		Me.lblArea.TabIndex = 57
		Me.lblArea.Text = "Area:"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(246, 67)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(27, 17)
		Me.Label2.TabIndex = 56
		Me.Label2.Text = "[Ha]"
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(32, 89)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(112, 18)
		Me.Label8.TabIndex = 55
		Me.Label8.Text = "Number of cells:"
		'
		'Frame5
		'
		Me.Frame5.BackColor = System.Drawing.SystemColors.Control
		Me.Frame5.Controls.Add(Me.cmdStream)
		Me.Frame5.Controls.Add(Me.Label3)
		Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame5.Location = New System.Drawing.Point(8, 246)
		Me.Frame5.Name = "Frame5"
		Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame5.Size = New System.Drawing.Size(281, 49)
		Me.Frame5.TabIndex = 26
		Me.Frame5.TabStop = False
		Me.Frame5.Text = "Stream network"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(9, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(140, 25)
		Me.Label3.TabIndex = 27
		Me.Label3.Text = "Create streams and outlets"
		'
		'frmDemSetup
		'
		Me.frmDemSetup.BackColor = System.Drawing.SystemColors.Control
		Me.frmDemSetup.ContextMenu = Me.ContextMenu1
		Me.frmDemSetup.Controls.Add(Me.Label1)
		Me.frmDemSetup.Controls.Add(Me.R)
		Me.frmDemSetup.Controls.Add(Me.cmdOpenBurnIn)
		Me.frmDemSetup.Controls.Add(Me.cmdOpenMask)
		Me.frmDemSetup.Controls.Add(Me.txtDemPath)
		Me.frmDemSetup.Controls.Add(Me.cmdOpenDem)
		Me.frmDemSetup.Controls.Add(Me.txtMask)
		Me.frmDemSetup.Controls.Add(Me.txtBurnIn)
		Me.frmDemSetup.Controls.Add(Me.chkBurnIn)
		Me.frmDemSetup.Controls.Add(Me.chkMask)
		Me.frmDemSetup.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmDemSetup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmDemSetup.Location = New System.Drawing.Point(8, 8)
		Me.frmDemSetup.Name = "frmDemSetup"
		Me.frmDemSetup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmDemSetup.Size = New System.Drawing.Size(297, 168)
		Me.frmDemSetup.TabIndex = 0
		Me.frmDemSetup.TabStop = False
		Me.frmDemSetup.Text = "DEM Setup"
		'
		'R
		'
		Me.R.BackColor = System.Drawing.SystemColors.Control
		Me.R.Controls.Add(Me.cmdMapInfo)
		Me.R.Controls.Add(Me.Label9)
		Me.R.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.R.ForeColor = System.Drawing.SystemColors.ControlText
		Me.R.Location = New System.Drawing.Point(64, 62)
		Me.R.Name = "R"
		Me.R.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.R.Size = New System.Drawing.Size(225, 49)
		Me.R.TabIndex = 20
		Me.R.TabStop = False
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(6, 13)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(120, 17)
		Me.Label9.TabIndex = 21
		Me.Label9.Text = "DEM projection setup"
		'
		'cmdOpenBurnIn
		'
		Me.cmdOpenBurnIn.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpenBurnIn.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpenBurnIn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOpenBurnIn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpenBurnIn.Image = CType(resources.GetObject("cmdOpenBurnIn.Image"), System.Drawing.Image)
		Me.cmdOpenBurnIn.Location = New System.Drawing.Point(264, 141)
		Me.cmdOpenBurnIn.Name = "cmdOpenBurnIn"
		Me.cmdOpenBurnIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpenBurnIn.Size = New System.Drawing.Size(25, 20)
		Me.cmdOpenBurnIn.TabIndex = 14
		Me.cmdOpenBurnIn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdOpenBurnIn.UseVisualStyleBackColor = False
		'
		'cmdOpenMask
		'
		Me.cmdOpenMask.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpenMask.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpenMask.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOpenMask.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpenMask.Image = CType(resources.GetObject("cmdOpenMask.Image"), System.Drawing.Image)
		Me.cmdOpenMask.Location = New System.Drawing.Point(264, 117)
		Me.cmdOpenMask.Name = "cmdOpenMask"
		Me.cmdOpenMask.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpenMask.Size = New System.Drawing.Size(25, 20)
		Me.cmdOpenMask.TabIndex = 13
		Me.cmdOpenMask.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdOpenMask.UseVisualStyleBackColor = False
		'
		'txtDemPath
		'
		Me.txtDemPath.AcceptsReturn = True
		Me.txtDemPath.BackColor = System.Drawing.SystemColors.Window
		Me.txtDemPath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDemPath.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDemPath.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDemPath.Location = New System.Drawing.Point(10, 38)
		Me.txtDemPath.MaxLength = 0
		Me.txtDemPath.Name = "txtDemPath"
		Me.txtDemPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDemPath.Size = New System.Drawing.Size(255, 20)
		Me.txtDemPath.TabIndex = 12
		'
		'txtBurnIn
		'
		Me.txtBurnIn.AcceptsReturn = True
		Me.txtBurnIn.BackColor = System.Drawing.SystemColors.Window
		Me.txtBurnIn.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBurnIn.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtBurnIn.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBurnIn.Location = New System.Drawing.Point(64, 141)
		Me.txtBurnIn.MaxLength = 0
		Me.txtBurnIn.Name = "txtBurnIn"
		Me.txtBurnIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBurnIn.Size = New System.Drawing.Size(201, 20)
		Me.txtBurnIn.TabIndex = 9
		'
		'chkMask
		'
		Me.chkMask.BackColor = System.Drawing.SystemColors.Control
		Me.chkMask.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkMask.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkMask.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkMask.Location = New System.Drawing.Point(8, 117)
		Me.chkMask.Name = "chkMask"
		Me.chkMask.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkMask.Size = New System.Drawing.Size(64, 21)
		Me.chkMask.TabIndex = 1
		Me.chkMask.Text = "Mask"
		Me.chkMask.UseVisualStyleBackColor = False
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		'
		'cmdMinimize
		'
		Me.cmdMinimize.Location = New System.Drawing.Point(576, 456)
		Me.cmdMinimize.Name = "cmdMinimize"
		Me.cmdMinimize.Size = New System.Drawing.Size(57, 25)
		Me.cmdMinimize.TabIndex = 19
		Me.cmdMinimize.Text = "Minimize"
		'
		'cmdExit
		'
		Me.cmdExit.Location = New System.Drawing.Point(512, 456)
		Me.cmdExit.Name = "cmdExit"
		Me.cmdExit.Size = New System.Drawing.Size(57, 25)
		Me.cmdExit.TabIndex = 18
		Me.cmdExit.Text = "Exit"
		'
		'lblSubs
		'
		Me.lblSubs.Location = New System.Drawing.Point(328, 472)
		Me.lblSubs.Name = "lblSubs"
		Me.lblSubs.Size = New System.Drawing.Size(152, 16)
		Me.lblSubs.TabIndex = 39
		Me.lblSubs.Text = "Number of subbasins:"
		'
		'lblOutlets
		'
		Me.lblOutlets.Location = New System.Drawing.Point(328, 456)
		Me.lblOutlets.Name = "lblOutlets"
		Me.lblOutlets.Size = New System.Drawing.Size(152, 16)
		Me.lblOutlets.TabIndex = 40
		Me.lblOutlets.Text = "Number of outlets:"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(6, 22)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(120, 13)
		Me.Label1.TabIndex = 22
		Me.Label1.Text = "Open DEM Raster"
		'
		'frmMain
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(646, 500)
		Me.ContextMenu = Me.ContextMenu1
		Me.Controls.Add(Me.lblOutlets)
		Me.Controls.Add(Me.lblSubs)
		Me.Controls.Add(Me.Frame10)
		Me.Controls.Add(Me.frmCalculateParam)
		Me.Controls.Add(Me.frmMainWatershed)
		Me.Controls.Add(Me.frmOutletDefinition)
		Me.Controls.Add(Me.frmStreamDefinition)
		Me.Controls.Add(Me.frmDemSetup)
		Me.Controls.Add(Me.cmdMinimize)
		Me.Controls.Add(Me.cmdExit)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(259, 172)
		Me.MaximizeBox = False
		Me.Name = "frmMain"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Watershed Delineation"
		Me.frmCalculateParam.ResumeLayout(False)
		Me.Frame13.ResumeLayout(False)
		Me.grpRes.ResumeLayout(False)
		Me.frmMainWatershed.ResumeLayout(False)
		Me.Frame15.ResumeLayout(False)
		Me.Frame12.ResumeLayout(False)
		Me.Frame11.ResumeLayout(False)
		Me.frmOutletDefinition.ResumeLayout(False)
		Me.frmOutletDefinition.PerformLayout()
		Me.Frame8.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.frmStreamDefinition.ResumeLayout(False)
		Me.grpPreDef.ResumeLayout(False)
		Me.grpPreDef.PerformLayout()
		Me.grpDemBased.ResumeLayout(False)
		Me.grpDemBased.PerformLayout()
		Me.Frame4.ResumeLayout(False)
		Me.Frame5.ResumeLayout(False)
		Me.frmDemSetup.ResumeLayout(False)
		Me.frmDemSetup.PerformLayout()
		Me.R.ResumeLayout(False)
		CType(Me.optStreamDef, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
