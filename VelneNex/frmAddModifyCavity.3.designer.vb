Partial Class frmAddModifyCavity
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		'Required by the Windows Form Designer
		components = New System.ComponentModel.Container
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		ToolTip1 = New System.Windows.Forms.ToolTip(components)
		cmdDrillTool = New System.Windows.Forms.Button()
		cmdSpotTool = New System.Windows.Forms.Button()
		btnSinkStep1 = New System.Windows.Forms.Button()
		cmdUpdatePreview = New System.Windows.Forms.Button()
		btnSinkStep2 = New System.Windows.Forms.Button()
		btnSinkStep3 = New System.Windows.Forms.Button()
		btnSinkStep4 = New System.Windows.Forms.Button()
		btnSinkStep5 = New System.Windows.Forms.Button()
		btnSinkStep6 = New System.Windows.Forms.Button()
		btnSinkStep7 = New System.Windows.Forms.Button()
		btnSinkStep8 = New System.Windows.Forms.Button()
		btnSinkStep9 = New System.Windows.Forms.Button()
		btnSinkStep10 = New System.Windows.Forms.Button()
		btnSinkStep11 = New System.Windows.Forms.Button()
		grpPreview = New System.Windows.Forms.GroupBox()
		ChkDimFrmLS = New System.Windows.Forms.CheckBox()
		ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
		cmdPreview = New System.Windows.Forms.Button()
		txtCavityMcID = New System.Windows.Forms.TextBox()
		cmdOK = New System.Windows.Forms.Button()
		cmdCancel = New System.Windows.Forms.Button()
		CavityDimensions = New System.Windows.Forms.GroupBox()
		_txtCircleAngle_0 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_12 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_10 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_9 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_8 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_7 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_6 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_5 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_4 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_3 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_2 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_1 = New System.Windows.Forms.TextBox()
		_txtCircleAngle_11 = New System.Windows.Forms.TextBox()
		_txtCircleDia_2 = New System.Windows.Forms.TextBox()
		_txtCircleDia_3 = New System.Windows.Forms.TextBox()
		_txtCircleDia_4 = New System.Windows.Forms.TextBox()
		_txtCircleDia_5 = New System.Windows.Forms.TextBox()
		_txtCircleDia_6 = New System.Windows.Forms.TextBox()
		_txtCircleDia_7 = New System.Windows.Forms.TextBox()
		_txtCircleDia_8 = New System.Windows.Forms.TextBox()
		_txtCircleDia_9 = New System.Windows.Forms.TextBox()
		_txtCircleDia_10 = New System.Windows.Forms.TextBox()
		_txtCircleDia_12 = New System.Windows.Forms.TextBox()
		_txtCircleDia_1 = New System.Windows.Forms.TextBox()
		_txtCircleDia_0 = New System.Windows.Forms.TextBox()
		_txtCircleDia_11 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_11 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_0 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_2 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_3 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_4 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_5 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_6 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_7 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_8 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_9 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_10 = New System.Windows.Forms.TextBox()
		_txtCircleDepth_12 = New System.Windows.Forms.TextBox()
		txtThreadClass = New System.Windows.Forms.TextBox()
		txtThreadSize = New System.Windows.Forms.TextBox()
		txtThreadCircle = New System.Windows.Forms.TextBox()
		_txtCircleDepth_1 = New System.Windows.Forms.TextBox()
		txtThreadPitch = New System.Windows.Forms.TextBox()
		txtThreadCircle1 = New System.Windows.Forms.TextBox()
		txtThreadSize1 = New System.Windows.Forms.TextBox()
		txtThreadClass1 = New System.Windows.Forms.TextBox()
		txtThreadPitch1 = New System.Windows.Forms.TextBox()
		Label1 = New System.Windows.Forms.Label()
		lblStep11 = New System.Windows.Forms.Label()
		_Label_19 = New System.Windows.Forms.Label()
		_Label_4 = New System.Windows.Forms.Label()
		_Label_18 = New System.Windows.Forms.Label()
		lblStep10 = New System.Windows.Forms.Label()
		lblStep9 = New System.Windows.Forms.Label()
		lblStep8 = New System.Windows.Forms.Label()
		lblStep7 = New System.Windows.Forms.Label()
		lblStep6 = New System.Windows.Forms.Label()
		lblStep3 = New System.Windows.Forms.Label()
		lblStep2 = New System.Windows.Forms.Label()
		lblStep5 = New System.Windows.Forms.Label()
		lblStep4 = New System.Windows.Forms.Label()
		lblStep1 = New System.Windows.Forms.Label()
		_Label_3 = New System.Windows.Forms.Label()
		_Label_5 = New System.Windows.Forms.Label()
		_Label_6 = New System.Windows.Forms.Label()
		lblMaxDrillDia = New System.Windows.Forms.Label()
		_Label_21 = New System.Windows.Forms.Label()
		_Label_23 = New System.Windows.Forms.Label()
		_Label_20 = New System.Windows.Forms.Label()
		_Label_22 = New System.Windows.Forms.Label()
		Me.frmMachiningSequence = New System.Windows.Forms.GroupBox()
		_txtMachineDepth_0 = New System.Windows.Forms.TextBox()
		_txtMachineTool_0 = New System.Windows.Forms.TextBox()
		_txtMachineDia_1 = New System.Windows.Forms.TextBox()
		_txtMachineOperation_6 = New System.Windows.Forms.TextBox()
		_txtMachineDia_6 = New System.Windows.Forms.TextBox()
		_txtMachineDepth_6 = New System.Windows.Forms.TextBox()
		_txtMachineTool_6 = New System.Windows.Forms.TextBox()
		_txtMachineOperation_5 = New System.Windows.Forms.TextBox()
		_txtMachineDia_5 = New System.Windows.Forms.TextBox()
		_txtMachineDepth_5 = New System.Windows.Forms.TextBox()
		_txtMachineOperation_4 = New System.Windows.Forms.TextBox()
		_txtMachineDia_4 = New System.Windows.Forms.TextBox()
		_txtMachineTool_5 = New System.Windows.Forms.TextBox()
		_txtMachineDepth_4 = New System.Windows.Forms.TextBox()
		_txtMachineOperation_3 = New System.Windows.Forms.TextBox()
		_txtMachineDia_3 = New System.Windows.Forms.TextBox()
		_txtMachineDepth_3 = New System.Windows.Forms.TextBox()
		_txtMachineOperation_2 = New System.Windows.Forms.TextBox()
		_txtMachineTool_4 = New System.Windows.Forms.TextBox()
		_txtMachineDia_2 = New System.Windows.Forms.TextBox()
		_txtMachineDepth_2 = New System.Windows.Forms.TextBox()
		_txtMachineOperation_1 = New System.Windows.Forms.TextBox()
		_txtMachineDepth_1 = New System.Windows.Forms.TextBox()
		_txtMachineDia_0 = New System.Windows.Forms.TextBox()
		_txtMachineTool_3 = New System.Windows.Forms.TextBox()
		_txtMachineOperation_0 = New System.Windows.Forms.TextBox()
		_Label_44 = New System.Windows.Forms.Label()
		_Label_43 = New System.Windows.Forms.Label()
		_Label_42 = New System.Windows.Forms.Label()
		_Label_35 = New System.Windows.Forms.Label()
		_txtMachineTool_2 = New System.Windows.Forms.TextBox()
		_Label_41 = New System.Windows.Forms.Label()
		_txtMachineTool_1 = New System.Windows.Forms.TextBox()
		_Label_40 = New System.Windows.Forms.Label()
		_Label_39 = New System.Windows.Forms.Label()
		_Label_37 = New System.Windows.Forms.Label()
		_Label_38 = New System.Windows.Forms.Label()
		_Label_36 = New System.Windows.Forms.Label()
		_Label_34 = New System.Windows.Forms.Label()
		PortPlugDetailGroupBox = New System.Windows.Forms.GroupBox()
		txtInsertionDepth = New System.Windows.Forms.TextBox()
		txtMaxPressure = New System.Windows.Forms.TextBox()
		txtPlugHeadHeight = New System.Windows.Forms.TextBox()
		_Label_33 = New System.Windows.Forms.Label()
		_Label_32 = New System.Windows.Forms.Label()
		_Label_30 = New System.Windows.Forms.Label()
		txtCavityID = New System.Windows.Forms.TextBox()
		CompoundAngle = New System.Windows.Forms.GroupBox()
		txtAngleAlpha = New System.Windows.Forms.TextBox()
		txtAngleBeta = New System.Windows.Forms.TextBox()
		_Label_29 = New System.Windows.Forms.Label()
		_Label_28 = New System.Windows.Forms.Label()
		_Label_24 = New System.Windows.Forms.Label()
		_Label_0 = New System.Windows.Forms.Label()
		_Label_2 = New System.Windows.Forms.Label()
		_Label_1 = New System.Windows.Forms.Label()
		sunCavityGroupBox = New System.Windows.Forms.GroupBox()
		txtLSCircleNo = New System.Windows.Forms.TextBox()
		txtLSDepth = New System.Windows.Forms.TextBox()
		lblLSCircleNumber = New System.Windows.Forms.Label()
		lblLSDepth = New System.Windows.Forms.Label()
		GroupBox3 = New System.Windows.Forms.GroupBox()
		TxtComments = New System.Windows.Forms.TextBox()
		framCartidgeValvePortDetail = New System.Windows.Forms.GroupBox()
		dataGridNetInfo = New System.Windows.Forms.DataGridView()
		clmPort = New System.Windows.Forms.DataGridViewTextBoxColumn()
		clmDia = New System.Windows.Forms.DataGridViewTextBoxColumn()
		clmDepth = New System.Windows.Forms.DataGridViewTextBoxColumn()
		clmFlow = New System.Windows.Forms.DataGridViewTextBoxColumn()
		clmConnType = New System.Windows.Forms.DataGridViewComboBoxColumn()
		Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		clmConnCvity = New System.Windows.Forms.DataGridViewTextBoxColumn()
		TextOEMName = New System.Windows.Forms.TextBox()
		TextCavityType = New System.Windows.Forms.TextBox()
		lblPortAppName = New System.Windows.Forms.Label()
		grpPreview.SuspendLayout()
		CavityDimensions.SuspendLayout()
		Me.frmMachiningSequence.SuspendLayout()
		PortPlugDetailGroupBox.SuspendLayout()
		CompoundAngle.SuspendLayout()
		sunCavityGroupBox.SuspendLayout()
		GroupBox3.SuspendLayout()
		framCartidgeValvePortDetail.SuspendLayout()
		CType(dataGridNetInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ToolTip1
		'
		ToolTip1.AutomaticDelay = 300
		'
		'cmdDrillTool
		'
		cmdDrillTool.BackColor = System.Drawing.SystemColors.Control
		cmdDrillTool.Cursor = System.Windows.Forms.Cursors.Default
		cmdDrillTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdDrillTool.ForeColor = System.Drawing.SystemColors.ControlText
		cmdDrillTool.Location = New System.Drawing.Point(7, 306)
		cmdDrillTool.Name = "cmdDrillTool"
		cmdDrillTool.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdDrillTool.Size = New System.Drawing.Size(28, 20)
		cmdDrillTool.TabIndex = 37
		cmdDrillTool.Text = "12"
		cmdDrillTool.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		ToolTip1.SetToolTip(cmdDrillTool, "Available Tool Diameters")
		cmdDrillTool.UseVisualStyleBackColor = True
		'
		'cmdSpotTool
		'
		cmdSpotTool.BackColor = System.Drawing.SystemColors.Control
		cmdSpotTool.Cursor = System.Windows.Forms.Cursors.Default
		cmdSpotTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdSpotTool.ForeColor = System.Drawing.SystemColors.ControlText
		cmdSpotTool.Location = New System.Drawing.Point(7, 30)
		cmdSpotTool.Name = "cmdSpotTool"
		cmdSpotTool.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdSpotTool.Size = New System.Drawing.Size(28, 20)
		cmdSpotTool.TabIndex = 0
		cmdSpotTool.Text = "0"
		cmdSpotTool.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		ToolTip1.SetToolTip(cmdSpotTool, "Available Tool Diameters")
		cmdSpotTool.UseVisualStyleBackColor = True
		'
		'btnSinkStep1
		'
		btnSinkStep1.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep1.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep1.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep1.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep1.Location = New System.Drawing.Point(215, 52)
		btnSinkStep1.Name = "btnSinkStep1"
		btnSinkStep1.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep1.Size = New System.Drawing.Size(24, 23)
		btnSinkStep1.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep1, "Sink Orifice Plug")
		btnSinkStep1.UseVisualStyleBackColor = True
		btnSinkStep1.Visible = False
		'
		'cmdUpdatePreview
		'
		cmdUpdatePreview.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		cmdUpdatePreview.BackColor = System.Drawing.SystemColors.Control
		cmdUpdatePreview.Cursor = System.Windows.Forms.Cursors.Default
		cmdUpdatePreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdUpdatePreview.ForeColor = System.Drawing.SystemColors.ControlText
		cmdUpdatePreview.Location = New System.Drawing.Point(199, 573)
		cmdUpdatePreview.Name = "cmdUpdatePreview"
		cmdUpdatePreview.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdUpdatePreview.Size = New System.Drawing.Size(71, 23)
		cmdUpdatePreview.TabIndex = 11
		cmdUpdatePreview.Text = "Update"
		ToolTip1.SetToolTip(cmdUpdatePreview, "Update Preview")
		cmdUpdatePreview.UseVisualStyleBackColor = True
		'
		'btnSinkStep2
		'
		btnSinkStep2.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep2.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep2.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep2.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep2.Location = New System.Drawing.Point(215, 75)
		btnSinkStep2.Name = "btnSinkStep2"
		btnSinkStep2.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep2.Size = New System.Drawing.Size(24, 23)
		btnSinkStep2.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep2, "Sink Orifice Plug")
		btnSinkStep2.UseVisualStyleBackColor = True
		btnSinkStep2.Visible = False
		'
		'btnSinkStep3
		'
		btnSinkStep3.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep3.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep3.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep3.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep3.Location = New System.Drawing.Point(215, 98)
		btnSinkStep3.Name = "btnSinkStep3"
		btnSinkStep3.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep3.Size = New System.Drawing.Size(24, 23)
		btnSinkStep3.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep3, "Sink Orifice Plug")
		btnSinkStep3.UseVisualStyleBackColor = True
		btnSinkStep3.Visible = False
		'
		'btnSinkStep4
		'
		btnSinkStep4.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep4.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep4.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep4.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep4.Location = New System.Drawing.Point(215, 121)
		btnSinkStep4.Name = "btnSinkStep4"
		btnSinkStep4.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep4.Size = New System.Drawing.Size(24, 23)
		btnSinkStep4.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep4, "Sink Orifice Plug")
		btnSinkStep4.UseVisualStyleBackColor = True
		btnSinkStep4.Visible = False
		'
		'btnSinkStep5
		'
		btnSinkStep5.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep5.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep5.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep5.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep5.Location = New System.Drawing.Point(215, 144)
		btnSinkStep5.Name = "btnSinkStep5"
		btnSinkStep5.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep5.Size = New System.Drawing.Size(24, 23)
		btnSinkStep5.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep5, "Sink Orifice Plug")
		btnSinkStep5.UseVisualStyleBackColor = True
		btnSinkStep5.Visible = False
		'
		'btnSinkStep6
		'
		btnSinkStep6.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep6.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep6.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep6.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep6.Location = New System.Drawing.Point(215, 167)
		btnSinkStep6.Name = "btnSinkStep6"
		btnSinkStep6.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep6.Size = New System.Drawing.Size(24, 23)
		btnSinkStep6.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep6, "Sink Orifice Plug")
		btnSinkStep6.UseVisualStyleBackColor = True
		btnSinkStep6.Visible = False
		'
		'btnSinkStep7
		'
		btnSinkStep7.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep7.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep7.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep7.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep7.Location = New System.Drawing.Point(215, 190)
		btnSinkStep7.Name = "btnSinkStep7"
		btnSinkStep7.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep7.Size = New System.Drawing.Size(24, 23)
		btnSinkStep7.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep7, "Sink Orifice Plug")
		btnSinkStep7.UseVisualStyleBackColor = True
		btnSinkStep7.Visible = False
		'
		'btnSinkStep8
		'
		btnSinkStep8.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep8.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep8.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep8.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep8.Location = New System.Drawing.Point(215, 213)
		btnSinkStep8.Name = "btnSinkStep8"
		btnSinkStep8.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep8.Size = New System.Drawing.Size(24, 23)
		btnSinkStep8.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep8, "Sink Orifice Plug")
		btnSinkStep8.UseVisualStyleBackColor = True
		btnSinkStep8.Visible = False
		'
		'btnSinkStep9
		'
		btnSinkStep9.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep9.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep9.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep9.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep9.Location = New System.Drawing.Point(215, 236)
		btnSinkStep9.Name = "btnSinkStep9"
		btnSinkStep9.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep9.Size = New System.Drawing.Size(24, 23)
		btnSinkStep9.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep9, "Sink Orifice Plug")
		btnSinkStep9.UseVisualStyleBackColor = True
		btnSinkStep9.Visible = False
		'
		'btnSinkStep10
		'
		btnSinkStep10.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep10.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep10.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep10.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep10.Location = New System.Drawing.Point(215, 259)
		btnSinkStep10.Name = "btnSinkStep10"
		btnSinkStep10.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep10.Size = New System.Drawing.Size(24, 23)
		btnSinkStep10.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep10, "Sink Orifice Plug")
		btnSinkStep10.UseVisualStyleBackColor = True
		btnSinkStep10.Visible = False
		'
		'btnSinkStep11
		'
		btnSinkStep11.BackColor = System.Drawing.SystemColors.Control
		btnSinkStep11.BackgroundImage = My.Resources.Resources.stretch
		btnSinkStep11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		btnSinkStep11.Cursor = System.Windows.Forms.Cursors.Default
		btnSinkStep11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		btnSinkStep11.ForeColor = System.Drawing.SystemColors.ControlText
		btnSinkStep11.Location = New System.Drawing.Point(215, 282)
		btnSinkStep11.Name = "btnSinkStep11"
		btnSinkStep11.RightToLeft = System.Windows.Forms.RightToLeft.No
		btnSinkStep11.Size = New System.Drawing.Size(24, 23)
		btnSinkStep11.TabIndex = 73
		ToolTip1.SetToolTip(btnSinkStep11, "Sink Orifice Plug")
		btnSinkStep11.UseVisualStyleBackColor = True
		btnSinkStep11.Visible = False
		'
		'grpPreview
		'
		grpPreview.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		grpPreview.BackColor = System.Drawing.SystemColors.Control
		grpPreview.Controls.Add(ChkDimFrmLS)
		grpPreview.Controls.Add(cmdUpdatePreview)
		grpPreview.Controls.Add(ElementHost1)
		grpPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		grpPreview.Location = New System.Drawing.Point(659, 7)
		grpPreview.Name = "grpPreview"
		grpPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
		grpPreview.Size = New System.Drawing.Size(280, 604)
		grpPreview.TabIndex = 18
		grpPreview.TabStop = False
		grpPreview.Text = "Preview"
		'
		'ChkDimFrmLS
		'
		ChkDimFrmLS.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		ChkDimFrmLS.AutoSize = True
		ChkDimFrmLS.Location = New System.Drawing.Point(9, 579)
		ChkDimFrmLS.Name = "ChkDimFrmLS"
		ChkDimFrmLS.Size = New System.Drawing.Size(155, 17)
		ChkDimFrmLS.TabIndex = 173
		ChkDimFrmLS.Text = "Show Dimensions from L.S."
		ChkDimFrmLS.UseVisualStyleBackColor = True
		ChkDimFrmLS.Visible = False
		'
		'ElementHost1
		'
		ElementHost1.Dock = System.Windows.Forms.DockStyle.Top
		ElementHost1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		ElementHost1.Location = New System.Drawing.Point(3, 16)
		ElementHost1.Name = "ElementHost1"
		ElementHost1.Size = New System.Drawing.Size(274, 554)
		ElementHost1.TabIndex = 0
		ElementHost1.TabStop = False
		ElementHost1.Text = "ElementHost1"
		ElementHost1.Child = Nothing
		'
		'cmdPreview
		'
		cmdPreview.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		cmdPreview.BackColor = System.Drawing.SystemColors.Control
		cmdPreview.Cursor = System.Windows.Forms.Cursors.Default
		cmdPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdPreview.ForeColor = System.Drawing.SystemColors.ControlText
		cmdPreview.Location = New System.Drawing.Point(851, 619)
		cmdPreview.Name = "cmdPreview"
		cmdPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdPreview.Size = New System.Drawing.Size(88, 25)
		cmdPreview.TabIndex = 10
		cmdPreview.Text = "Hide Preview"
		cmdPreview.UseVisualStyleBackColor = True
		'
		'txtCavityMcID
		'
		txtCavityMcID.AcceptsReturn = True
		txtCavityMcID.BackColor = System.Drawing.SystemColors.Window
		txtCavityMcID.Cursor = System.Windows.Forms.Cursors.IBeam
		txtCavityMcID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtCavityMcID.ForeColor = System.Drawing.SystemColors.WindowText
		txtCavityMcID.Location = New System.Drawing.Point(124, 34)
		txtCavityMcID.MaxLength = 0
		txtCavityMcID.Name = "txtCavityMcID"
		txtCavityMcID.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtCavityMcID.Size = New System.Drawing.Size(97, 20)
		txtCavityMcID.TabIndex = 1
		'
		'cmdOK
		'
		cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		cmdOK.BackColor = System.Drawing.SystemColors.Control
		cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		cmdOK.Location = New System.Drawing.Point(726, 619)
		cmdOK.Name = "cmdOK"
		cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdOK.Size = New System.Drawing.Size(58, 25)
		cmdOK.TabIndex = 8
		cmdOK.Text = "OK"
		cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		cmdCancel.BackColor = System.Drawing.SystemColors.Control
		cmdCancel.CausesValidation = False
		cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		cmdCancel.Location = New System.Drawing.Point(789, 619)
		cmdCancel.Name = "cmdCancel"
		cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdCancel.Size = New System.Drawing.Size(58, 25)
		cmdCancel.TabIndex = 9
		cmdCancel.Text = "Cancel"
		cmdCancel.UseVisualStyleBackColor = True
		'
		'CavityDimensions
		'
		CavityDimensions.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		CavityDimensions.BackColor = System.Drawing.SystemColors.Control
		CavityDimensions.Controls.Add(btnSinkStep11)
		CavityDimensions.Controls.Add(btnSinkStep10)
		CavityDimensions.Controls.Add(btnSinkStep9)
		CavityDimensions.Controls.Add(btnSinkStep8)
		CavityDimensions.Controls.Add(btnSinkStep7)
		CavityDimensions.Controls.Add(btnSinkStep6)
		CavityDimensions.Controls.Add(btnSinkStep5)
		CavityDimensions.Controls.Add(btnSinkStep4)
		CavityDimensions.Controls.Add(btnSinkStep3)
		CavityDimensions.Controls.Add(btnSinkStep2)
		CavityDimensions.Controls.Add(btnSinkStep1)
		CavityDimensions.Controls.Add(cmdDrillTool)
		CavityDimensions.Controls.Add(cmdSpotTool)
		CavityDimensions.Controls.Add(_txtCircleAngle_0)
		CavityDimensions.Controls.Add(_txtCircleAngle_12)
		CavityDimensions.Controls.Add(_txtCircleAngle_10)
		CavityDimensions.Controls.Add(_txtCircleAngle_9)
		CavityDimensions.Controls.Add(_txtCircleAngle_8)
		CavityDimensions.Controls.Add(_txtCircleAngle_7)
		CavityDimensions.Controls.Add(_txtCircleAngle_6)
		CavityDimensions.Controls.Add(_txtCircleAngle_5)
		CavityDimensions.Controls.Add(_txtCircleAngle_4)
		CavityDimensions.Controls.Add(_txtCircleAngle_3)
		CavityDimensions.Controls.Add(_txtCircleAngle_2)
		CavityDimensions.Controls.Add(_txtCircleAngle_1)
		CavityDimensions.Controls.Add(_txtCircleAngle_11)
		CavityDimensions.Controls.Add(_txtCircleDia_2)
		CavityDimensions.Controls.Add(_txtCircleDia_3)
		CavityDimensions.Controls.Add(_txtCircleDia_4)
		CavityDimensions.Controls.Add(_txtCircleDia_5)
		CavityDimensions.Controls.Add(_txtCircleDia_6)
		CavityDimensions.Controls.Add(_txtCircleDia_7)
		CavityDimensions.Controls.Add(_txtCircleDia_8)
		CavityDimensions.Controls.Add(_txtCircleDia_9)
		CavityDimensions.Controls.Add(_txtCircleDia_10)
		CavityDimensions.Controls.Add(_txtCircleDia_12)
		CavityDimensions.Controls.Add(_txtCircleDia_1)
		CavityDimensions.Controls.Add(_txtCircleDia_0)
		CavityDimensions.Controls.Add(_txtCircleDia_11)
		CavityDimensions.Controls.Add(_txtCircleDepth_11)
		CavityDimensions.Controls.Add(_txtCircleDepth_0)
		CavityDimensions.Controls.Add(_txtCircleDepth_2)
		CavityDimensions.Controls.Add(_txtCircleDepth_3)
		CavityDimensions.Controls.Add(_txtCircleDepth_4)
		CavityDimensions.Controls.Add(_txtCircleDepth_5)
		CavityDimensions.Controls.Add(_txtCircleDepth_6)
		CavityDimensions.Controls.Add(_txtCircleDepth_7)
		CavityDimensions.Controls.Add(_txtCircleDepth_8)
		CavityDimensions.Controls.Add(_txtCircleDepth_9)
		CavityDimensions.Controls.Add(_txtCircleDepth_10)
		CavityDimensions.Controls.Add(_txtCircleDepth_12)
		CavityDimensions.Controls.Add(txtThreadClass)
		CavityDimensions.Controls.Add(txtThreadSize)
		CavityDimensions.Controls.Add(txtThreadCircle)
		CavityDimensions.Controls.Add(_txtCircleDepth_1)
		CavityDimensions.Controls.Add(txtThreadPitch)
		CavityDimensions.Controls.Add(txtThreadCircle1)
		CavityDimensions.Controls.Add(txtThreadSize1)
		CavityDimensions.Controls.Add(txtThreadClass1)
		CavityDimensions.Controls.Add(txtThreadPitch1)
		CavityDimensions.Controls.Add(Label1)
		CavityDimensions.Controls.Add(lblStep11)
		CavityDimensions.Controls.Add(_Label_19)
		CavityDimensions.Controls.Add(_Label_4)
		CavityDimensions.Controls.Add(_Label_18)
		CavityDimensions.Controls.Add(lblStep10)
		CavityDimensions.Controls.Add(lblStep9)
		CavityDimensions.Controls.Add(lblStep8)
		CavityDimensions.Controls.Add(lblStep7)
		CavityDimensions.Controls.Add(lblStep6)
		CavityDimensions.Controls.Add(lblStep3)
		CavityDimensions.Controls.Add(lblStep2)
		CavityDimensions.Controls.Add(lblStep5)
		CavityDimensions.Controls.Add(lblStep4)
		CavityDimensions.Controls.Add(lblStep1)
		CavityDimensions.Controls.Add(_Label_3)
		CavityDimensions.Controls.Add(_Label_5)
		CavityDimensions.Controls.Add(_Label_6)
		CavityDimensions.Controls.Add(lblMaxDrillDia)
		CavityDimensions.Controls.Add(_Label_21)
		CavityDimensions.Controls.Add(_Label_23)
		CavityDimensions.Controls.Add(_Label_20)
		CavityDimensions.Controls.Add(_Label_22)
		CavityDimensions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		CavityDimensions.Location = New System.Drawing.Point(7, 105)
		CavityDimensions.Name = "CavityDimensions"
		CavityDimensions.RightToLeft = System.Windows.Forms.RightToLeft.No
		CavityDimensions.Size = New System.Drawing.Size(242, 437)
		CavityDimensions.TabIndex = 2
		CavityDimensions.TabStop = False
		CavityDimensions.Text = "Cavity Dimensions"
		'
		'_txtCircleAngle_0
		'
		_txtCircleAngle_0.AcceptsReturn = True
		_txtCircleAngle_0.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_0.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_0.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_0.Location = New System.Drawing.Point(167, 30)
		_txtCircleAngle_0.MaxLength = 0
		_txtCircleAngle_0.Name = "_txtCircleAngle_0"
		_txtCircleAngle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_0.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_0.TabIndex = 3
		'
		'_txtCircleAngle_12
		'
		_txtCircleAngle_12.AcceptsReturn = True
		_txtCircleAngle_12.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_12.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_12.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_12.Location = New System.Drawing.Point(167, 306)
		_txtCircleAngle_12.MaxLength = 0
		_txtCircleAngle_12.Name = "_txtCircleAngle_12"
		_txtCircleAngle_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_12.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_12.TabIndex = 40
		'
		'_txtCircleAngle_10
		'
		_txtCircleAngle_10.AcceptsReturn = True
		_txtCircleAngle_10.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_10.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_10.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_10.Location = New System.Drawing.Point(167, 260)
		_txtCircleAngle_10.MaxLength = 0
		_txtCircleAngle_10.Name = "_txtCircleAngle_10"
		_txtCircleAngle_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_10.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_10.TabIndex = 33
		'
		'_txtCircleAngle_9
		'
		_txtCircleAngle_9.AcceptsReturn = True
		_txtCircleAngle_9.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_9.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_9.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_9.Location = New System.Drawing.Point(167, 237)
		_txtCircleAngle_9.MaxLength = 0
		_txtCircleAngle_9.Name = "_txtCircleAngle_9"
		_txtCircleAngle_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_9.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_9.TabIndex = 30
		'
		'_txtCircleAngle_8
		'
		_txtCircleAngle_8.AcceptsReturn = True
		_txtCircleAngle_8.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_8.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_8.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_8.Location = New System.Drawing.Point(167, 214)
		_txtCircleAngle_8.MaxLength = 0
		_txtCircleAngle_8.Name = "_txtCircleAngle_8"
		_txtCircleAngle_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_8.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_8.TabIndex = 27
		'
		'_txtCircleAngle_7
		'
		_txtCircleAngle_7.AcceptsReturn = True
		_txtCircleAngle_7.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_7.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_7.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_7.Location = New System.Drawing.Point(167, 191)
		_txtCircleAngle_7.MaxLength = 0
		_txtCircleAngle_7.Name = "_txtCircleAngle_7"
		_txtCircleAngle_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_7.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_7.TabIndex = 24
		'
		'_txtCircleAngle_6
		'
		_txtCircleAngle_6.AcceptsReturn = True
		_txtCircleAngle_6.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_6.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_6.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_6.Location = New System.Drawing.Point(167, 168)
		_txtCircleAngle_6.MaxLength = 0
		_txtCircleAngle_6.Name = "_txtCircleAngle_6"
		_txtCircleAngle_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_6.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_6.TabIndex = 21
		'
		'_txtCircleAngle_5
		'
		_txtCircleAngle_5.AcceptsReturn = True
		_txtCircleAngle_5.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_5.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_5.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_5.Location = New System.Drawing.Point(167, 145)
		_txtCircleAngle_5.MaxLength = 0
		_txtCircleAngle_5.Name = "_txtCircleAngle_5"
		_txtCircleAngle_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_5.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_5.TabIndex = 18
		'
		'_txtCircleAngle_4
		'
		_txtCircleAngle_4.AcceptsReturn = True
		_txtCircleAngle_4.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_4.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_4.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_4.Location = New System.Drawing.Point(167, 122)
		_txtCircleAngle_4.MaxLength = 0
		_txtCircleAngle_4.Name = "_txtCircleAngle_4"
		_txtCircleAngle_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_4.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_4.TabIndex = 15
		'
		'_txtCircleAngle_3
		'
		_txtCircleAngle_3.AcceptsReturn = True
		_txtCircleAngle_3.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_3.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_3.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_3.Location = New System.Drawing.Point(167, 99)
		_txtCircleAngle_3.MaxLength = 0
		_txtCircleAngle_3.Name = "_txtCircleAngle_3"
		_txtCircleAngle_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_3.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_3.TabIndex = 12
		'
		'_txtCircleAngle_2
		'
		_txtCircleAngle_2.AcceptsReturn = True
		_txtCircleAngle_2.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_2.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_2.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_2.Location = New System.Drawing.Point(167, 76)
		_txtCircleAngle_2.MaxLength = 0
		_txtCircleAngle_2.Name = "_txtCircleAngle_2"
		_txtCircleAngle_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_2.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_2.TabIndex = 9
		'
		'_txtCircleAngle_1
		'
		_txtCircleAngle_1.AcceptsReturn = True
		_txtCircleAngle_1.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_1.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_1.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_1.Location = New System.Drawing.Point(167, 53)
		_txtCircleAngle_1.MaxLength = 0
		_txtCircleAngle_1.Name = "_txtCircleAngle_1"
		_txtCircleAngle_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_1.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_1.TabIndex = 6
		'
		'_txtCircleAngle_11
		'
		_txtCircleAngle_11.AcceptsReturn = True
		_txtCircleAngle_11.BackColor = System.Drawing.SystemColors.Window
		_txtCircleAngle_11.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleAngle_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleAngle_11.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleAngle_11.Location = New System.Drawing.Point(167, 283)
		_txtCircleAngle_11.MaxLength = 0
		_txtCircleAngle_11.Name = "_txtCircleAngle_11"
		_txtCircleAngle_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleAngle_11.Size = New System.Drawing.Size(47, 20)
		_txtCircleAngle_11.TabIndex = 36
		'
		'_txtCircleDia_2
		'
		_txtCircleDia_2.AcceptsReturn = True
		_txtCircleDia_2.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_2.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_2.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_2.Location = New System.Drawing.Point(37, 76)
		_txtCircleDia_2.MaxLength = 0
		_txtCircleDia_2.Name = "_txtCircleDia_2"
		_txtCircleDia_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_2.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_2.TabIndex = 7
		'
		'_txtCircleDia_3
		'
		_txtCircleDia_3.AcceptsReturn = True
		_txtCircleDia_3.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_3.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_3.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_3.Location = New System.Drawing.Point(37, 99)
		_txtCircleDia_3.MaxLength = 0
		_txtCircleDia_3.Name = "_txtCircleDia_3"
		_txtCircleDia_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_3.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_3.TabIndex = 10
		'
		'_txtCircleDia_4
		'
		_txtCircleDia_4.AcceptsReturn = True
		_txtCircleDia_4.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_4.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_4.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_4.Location = New System.Drawing.Point(37, 122)
		_txtCircleDia_4.MaxLength = 0
		_txtCircleDia_4.Name = "_txtCircleDia_4"
		_txtCircleDia_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_4.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_4.TabIndex = 13
		'
		'_txtCircleDia_5
		'
		_txtCircleDia_5.AcceptsReturn = True
		_txtCircleDia_5.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_5.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_5.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_5.Location = New System.Drawing.Point(37, 145)
		_txtCircleDia_5.MaxLength = 0
		_txtCircleDia_5.Name = "_txtCircleDia_5"
		_txtCircleDia_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_5.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_5.TabIndex = 16
		'
		'_txtCircleDia_6
		'
		_txtCircleDia_6.AcceptsReturn = True
		_txtCircleDia_6.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_6.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_6.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_6.Location = New System.Drawing.Point(37, 168)
		_txtCircleDia_6.MaxLength = 0
		_txtCircleDia_6.Name = "_txtCircleDia_6"
		_txtCircleDia_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_6.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_6.TabIndex = 19
		'
		'_txtCircleDia_7
		'
		_txtCircleDia_7.AcceptsReturn = True
		_txtCircleDia_7.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_7.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_7.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_7.Location = New System.Drawing.Point(37, 191)
		_txtCircleDia_7.MaxLength = 0
		_txtCircleDia_7.Name = "_txtCircleDia_7"
		_txtCircleDia_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_7.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_7.TabIndex = 22
		'
		'_txtCircleDia_8
		'
		_txtCircleDia_8.AcceptsReturn = True
		_txtCircleDia_8.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_8.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_8.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_8.Location = New System.Drawing.Point(37, 214)
		_txtCircleDia_8.MaxLength = 0
		_txtCircleDia_8.Name = "_txtCircleDia_8"
		_txtCircleDia_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_8.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_8.TabIndex = 25
		'
		'_txtCircleDia_9
		'
		_txtCircleDia_9.AcceptsReturn = True
		_txtCircleDia_9.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_9.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_9.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_9.Location = New System.Drawing.Point(37, 237)
		_txtCircleDia_9.MaxLength = 0
		_txtCircleDia_9.Name = "_txtCircleDia_9"
		_txtCircleDia_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_9.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_9.TabIndex = 28
		'
		'_txtCircleDia_10
		'
		_txtCircleDia_10.AcceptsReturn = True
		_txtCircleDia_10.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_10.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_10.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_10.Location = New System.Drawing.Point(37, 260)
		_txtCircleDia_10.MaxLength = 0
		_txtCircleDia_10.Name = "_txtCircleDia_10"
		_txtCircleDia_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_10.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_10.TabIndex = 31
		'
		'_txtCircleDia_12
		'
		_txtCircleDia_12.AcceptsReturn = True
		_txtCircleDia_12.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_12.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_12.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_12.Location = New System.Drawing.Point(37, 306)
		_txtCircleDia_12.MaxLength = 0
		_txtCircleDia_12.Name = "_txtCircleDia_12"
		_txtCircleDia_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_12.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_12.TabIndex = 38
		'
		'_txtCircleDia_1
		'
		_txtCircleDia_1.AcceptsReturn = True
		_txtCircleDia_1.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_1.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_1.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_1.Location = New System.Drawing.Point(37, 53)
		_txtCircleDia_1.MaxLength = 0
		_txtCircleDia_1.Name = "_txtCircleDia_1"
		_txtCircleDia_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_1.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_1.TabIndex = 4
		'
		'_txtCircleDia_0
		'
		_txtCircleDia_0.AcceptsReturn = True
		_txtCircleDia_0.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_0.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_0.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_0.Location = New System.Drawing.Point(37, 30)
		_txtCircleDia_0.MaxLength = 0
		_txtCircleDia_0.Name = "_txtCircleDia_0"
		_txtCircleDia_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_0.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_0.TabIndex = 1
		'
		'_txtCircleDia_11
		'
		_txtCircleDia_11.AcceptsReturn = True
		_txtCircleDia_11.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDia_11.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDia_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDia_11.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDia_11.Location = New System.Drawing.Point(37, 283)
		_txtCircleDia_11.MaxLength = 0
		_txtCircleDia_11.Name = "_txtCircleDia_11"
		_txtCircleDia_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDia_11.Size = New System.Drawing.Size(60, 20)
		_txtCircleDia_11.TabIndex = 34
		'
		'_txtCircleDepth_11
		'
		_txtCircleDepth_11.AcceptsReturn = True
		_txtCircleDepth_11.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_11.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_11.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_11.Location = New System.Drawing.Point(102, 283)
		_txtCircleDepth_11.MaxLength = 0
		_txtCircleDepth_11.Name = "_txtCircleDepth_11"
		_txtCircleDepth_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_11.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_11.TabIndex = 35
		'
		'_txtCircleDepth_0
		'
		_txtCircleDepth_0.AcceptsReturn = True
		_txtCircleDepth_0.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_0.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_0.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_0.Location = New System.Drawing.Point(102, 30)
		_txtCircleDepth_0.MaxLength = 0
		_txtCircleDepth_0.Name = "_txtCircleDepth_0"
		_txtCircleDepth_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_0.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_0.TabIndex = 2
		'
		'_txtCircleDepth_2
		'
		_txtCircleDepth_2.AcceptsReturn = True
		_txtCircleDepth_2.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_2.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_2.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_2.Location = New System.Drawing.Point(102, 76)
		_txtCircleDepth_2.MaxLength = 0
		_txtCircleDepth_2.Name = "_txtCircleDepth_2"
		_txtCircleDepth_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_2.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_2.TabIndex = 8
		'
		'_txtCircleDepth_3
		'
		_txtCircleDepth_3.AcceptsReturn = True
		_txtCircleDepth_3.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_3.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_3.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_3.Location = New System.Drawing.Point(102, 99)
		_txtCircleDepth_3.MaxLength = 0
		_txtCircleDepth_3.Name = "_txtCircleDepth_3"
		_txtCircleDepth_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_3.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_3.TabIndex = 11
		'
		'_txtCircleDepth_4
		'
		_txtCircleDepth_4.AcceptsReturn = True
		_txtCircleDepth_4.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_4.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_4.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_4.Location = New System.Drawing.Point(102, 122)
		_txtCircleDepth_4.MaxLength = 0
		_txtCircleDepth_4.Name = "_txtCircleDepth_4"
		_txtCircleDepth_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_4.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_4.TabIndex = 14
		'
		'_txtCircleDepth_5
		'
		_txtCircleDepth_5.AcceptsReturn = True
		_txtCircleDepth_5.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_5.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_5.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_5.Location = New System.Drawing.Point(102, 145)
		_txtCircleDepth_5.MaxLength = 0
		_txtCircleDepth_5.Name = "_txtCircleDepth_5"
		_txtCircleDepth_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_5.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_5.TabIndex = 17
		'
		'_txtCircleDepth_6
		'
		_txtCircleDepth_6.AcceptsReturn = True
		_txtCircleDepth_6.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_6.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_6.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_6.Location = New System.Drawing.Point(102, 168)
		_txtCircleDepth_6.MaxLength = 0
		_txtCircleDepth_6.Name = "_txtCircleDepth_6"
		_txtCircleDepth_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_6.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_6.TabIndex = 20
		'
		'_txtCircleDepth_7
		'
		_txtCircleDepth_7.AcceptsReturn = True
		_txtCircleDepth_7.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_7.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_7.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_7.Location = New System.Drawing.Point(102, 191)
		_txtCircleDepth_7.MaxLength = 0
		_txtCircleDepth_7.Name = "_txtCircleDepth_7"
		_txtCircleDepth_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_7.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_7.TabIndex = 23
		'
		'_txtCircleDepth_8
		'
		_txtCircleDepth_8.AcceptsReturn = True
		_txtCircleDepth_8.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_8.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_8.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_8.Location = New System.Drawing.Point(102, 214)
		_txtCircleDepth_8.MaxLength = 0
		_txtCircleDepth_8.Name = "_txtCircleDepth_8"
		_txtCircleDepth_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_8.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_8.TabIndex = 26
		'
		'_txtCircleDepth_9
		'
		_txtCircleDepth_9.AcceptsReturn = True
		_txtCircleDepth_9.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_9.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_9.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_9.Location = New System.Drawing.Point(102, 237)
		_txtCircleDepth_9.MaxLength = 0
		_txtCircleDepth_9.Name = "_txtCircleDepth_9"
		_txtCircleDepth_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_9.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_9.TabIndex = 29
		'
		'_txtCircleDepth_10
		'
		_txtCircleDepth_10.AcceptsReturn = True
		_txtCircleDepth_10.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_10.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_10.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_10.Location = New System.Drawing.Point(102, 260)
		_txtCircleDepth_10.MaxLength = 0
		_txtCircleDepth_10.Name = "_txtCircleDepth_10"
		_txtCircleDepth_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_10.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_10.TabIndex = 32
		'
		'_txtCircleDepth_12
		'
		_txtCircleDepth_12.AcceptsReturn = True
		_txtCircleDepth_12.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_12.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_12.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_12.Location = New System.Drawing.Point(102, 306)
		_txtCircleDepth_12.MaxLength = 0
		_txtCircleDepth_12.Name = "_txtCircleDepth_12"
		_txtCircleDepth_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_12.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_12.TabIndex = 39
		'
		'txtThreadClass
		'
		txtThreadClass.AcceptsReturn = True
		txtThreadClass.BackColor = System.Drawing.SystemColors.Window
		txtThreadClass.Cursor = System.Windows.Forms.Cursors.IBeam
		txtThreadClass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtThreadClass.ForeColor = System.Drawing.SystemColors.WindowText
		txtThreadClass.Location = New System.Drawing.Point(187, 388)
		txtThreadClass.MaxLength = 0
		txtThreadClass.Name = "txtThreadClass"
		txtThreadClass.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtThreadClass.Size = New System.Drawing.Size(46, 20)
		txtThreadClass.TabIndex = 44
		'
		'txtThreadSize
		'
		txtThreadSize.AcceptsReturn = True
		txtThreadSize.BackColor = System.Drawing.SystemColors.Window
		txtThreadSize.Cursor = System.Windows.Forms.Cursors.IBeam
		txtThreadSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtThreadSize.ForeColor = System.Drawing.SystemColors.WindowText
		txtThreadSize.Location = New System.Drawing.Point(58, 388)
		txtThreadSize.MaxLength = 0
		txtThreadSize.Name = "txtThreadSize"
		txtThreadSize.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtThreadSize.Size = New System.Drawing.Size(53, 20)
		txtThreadSize.TabIndex = 42
		'
		'txtThreadCircle
		'
		txtThreadCircle.AcceptsReturn = True
		txtThreadCircle.BackColor = System.Drawing.SystemColors.Window
		txtThreadCircle.Cursor = System.Windows.Forms.Cursors.IBeam
		txtThreadCircle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtThreadCircle.ForeColor = System.Drawing.SystemColors.WindowText
		txtThreadCircle.Location = New System.Drawing.Point(16, 388)
		txtThreadCircle.MaxLength = 0
		txtThreadCircle.Name = "txtThreadCircle"
		txtThreadCircle.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtThreadCircle.Size = New System.Drawing.Size(36, 20)
		txtThreadCircle.TabIndex = 41
		'
		'_txtCircleDepth_1
		'
		_txtCircleDepth_1.AcceptsReturn = True
		_txtCircleDepth_1.BackColor = System.Drawing.SystemColors.Window
		_txtCircleDepth_1.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtCircleDepth_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtCircleDepth_1.ForeColor = System.Drawing.SystemColors.WindowText
		_txtCircleDepth_1.Location = New System.Drawing.Point(102, 53)
		_txtCircleDepth_1.MaxLength = 0
		_txtCircleDepth_1.Name = "_txtCircleDepth_1"
		_txtCircleDepth_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtCircleDepth_1.Size = New System.Drawing.Size(60, 20)
		_txtCircleDepth_1.TabIndex = 5
		'
		'txtThreadPitch
		'
		txtThreadPitch.AcceptsReturn = True
		txtThreadPitch.BackColor = System.Drawing.SystemColors.Window
		txtThreadPitch.Cursor = System.Windows.Forms.Cursors.IBeam
		txtThreadPitch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtThreadPitch.ForeColor = System.Drawing.SystemColors.WindowText
		txtThreadPitch.Location = New System.Drawing.Point(114, 388)
		txtThreadPitch.MaxLength = 0
		txtThreadPitch.Name = "txtThreadPitch"
		txtThreadPitch.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtThreadPitch.Size = New System.Drawing.Size(70, 20)
		txtThreadPitch.TabIndex = 43
		'
		'txtThreadCircle1
		'
		txtThreadCircle1.AcceptsReturn = True
		txtThreadCircle1.BackColor = System.Drawing.SystemColors.Window
		txtThreadCircle1.Cursor = System.Windows.Forms.Cursors.IBeam
		txtThreadCircle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtThreadCircle1.ForeColor = System.Drawing.SystemColors.WindowText
		txtThreadCircle1.Location = New System.Drawing.Point(16, 411)
		txtThreadCircle1.MaxLength = 0
		txtThreadCircle1.Name = "txtThreadCircle1"
		txtThreadCircle1.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtThreadCircle1.Size = New System.Drawing.Size(36, 20)
		txtThreadCircle1.TabIndex = 45
		'
		'txtThreadSize1
		'
		txtThreadSize1.AcceptsReturn = True
		txtThreadSize1.BackColor = System.Drawing.SystemColors.Window
		txtThreadSize1.Cursor = System.Windows.Forms.Cursors.IBeam
		txtThreadSize1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtThreadSize1.ForeColor = System.Drawing.SystemColors.WindowText
		txtThreadSize1.Location = New System.Drawing.Point(58, 411)
		txtThreadSize1.MaxLength = 0
		txtThreadSize1.Name = "txtThreadSize1"
		txtThreadSize1.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtThreadSize1.Size = New System.Drawing.Size(53, 20)
		txtThreadSize1.TabIndex = 46
		'
		'txtThreadClass1
		'
		txtThreadClass1.AcceptsReturn = True
		txtThreadClass1.BackColor = System.Drawing.SystemColors.Window
		txtThreadClass1.Cursor = System.Windows.Forms.Cursors.IBeam
		txtThreadClass1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtThreadClass1.ForeColor = System.Drawing.SystemColors.WindowText
		txtThreadClass1.Location = New System.Drawing.Point(187, 411)
		txtThreadClass1.MaxLength = 0
		txtThreadClass1.Name = "txtThreadClass1"
		txtThreadClass1.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtThreadClass1.Size = New System.Drawing.Size(46, 20)
		txtThreadClass1.TabIndex = 48
		'
		'txtThreadPitch1
		'
		txtThreadPitch1.AcceptsReturn = True
		txtThreadPitch1.BackColor = System.Drawing.SystemColors.Window
		txtThreadPitch1.Cursor = System.Windows.Forms.Cursors.IBeam
		txtThreadPitch1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtThreadPitch1.ForeColor = System.Drawing.SystemColors.WindowText
		txtThreadPitch1.Location = New System.Drawing.Point(114, 411)
		txtThreadPitch1.MaxLength = 0
		txtThreadPitch1.Name = "txtThreadPitch1"
		txtThreadPitch1.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtThreadPitch1.Size = New System.Drawing.Size(70, 20)
		txtThreadPitch1.TabIndex = 47
		'
		'Label1
		'
		Label1.BackColor = System.Drawing.SystemColors.Control
		Label1.Cursor = System.Windows.Forms.Cursors.Default
		Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Label1.Location = New System.Drawing.Point(5, 14)
		Label1.Name = "Label1"
		Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label1.Size = New System.Drawing.Size(30, 13)
		Label1.TabIndex = 49
		Label1.Text = "Step"
		Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep11
		'
		lblStep11.AutoSize = True
		lblStep11.BackColor = System.Drawing.SystemColors.Control
		lblStep11.Cursor = System.Windows.Forms.Cursors.Default
		lblStep11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep11.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep11.Location = New System.Drawing.Point(13, 287)
		lblStep11.Name = "lblStep11"
		lblStep11.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep11.Size = New System.Drawing.Size(19, 13)
		lblStep11.TabIndex = 64
		lblStep11.Text = "11"
		lblStep11.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_19
		'
		_Label_19.AutoSize = True
		_Label_19.BackColor = System.Drawing.SystemColors.Control
		_Label_19.Cursor = System.Windows.Forms.Cursors.Default
		_Label_19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_19.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_19.Location = New System.Drawing.Point(73, 356)
		_Label_19.Name = "_Label_19"
		_Label_19.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_19.Size = New System.Drawing.Size(71, 13)
		_Label_19.TabIndex = 68
		_Label_19.Text = "Thread Detail"
		'
		'_Label_4
		'
		_Label_4.AutoSize = True
		_Label_4.BackColor = System.Drawing.SystemColors.Control
		_Label_4.Cursor = System.Windows.Forms.Cursors.Default
		_Label_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_4.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_4.Location = New System.Drawing.Point(102, 14)
		_Label_4.Name = "_Label_4"
		_Label_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_4.Size = New System.Drawing.Size(36, 13)
		_Label_4.TabIndex = 51
		_Label_4.Text = "Depth"
		'
		'_Label_18
		'
		_Label_18.AutoSize = True
		_Label_18.BackColor = System.Drawing.SystemColors.Control
		_Label_18.Cursor = System.Windows.Forms.Cursors.Default
		_Label_18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_18.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_18.Location = New System.Drawing.Point(17, 309)
		_Label_18.Name = "_Label_18"
		_Label_18.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_18.Size = New System.Drawing.Size(19, 13)
		_Label_18.TabIndex = 65
		_Label_18.Text = "12"
		_Label_18.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblStep10
		'
		lblStep10.AutoSize = True
		lblStep10.BackColor = System.Drawing.SystemColors.Control
		lblStep10.Cursor = System.Windows.Forms.Cursors.Default
		lblStep10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep10.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep10.Location = New System.Drawing.Point(13, 264)
		lblStep10.Name = "lblStep10"
		lblStep10.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep10.Size = New System.Drawing.Size(19, 13)
		lblStep10.TabIndex = 63
		lblStep10.Text = "10"
		lblStep10.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep9
		'
		lblStep9.AutoSize = True
		lblStep9.BackColor = System.Drawing.SystemColors.Control
		lblStep9.Cursor = System.Windows.Forms.Cursors.Default
		lblStep9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep9.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep9.Location = New System.Drawing.Point(19, 241)
		lblStep9.Name = "lblStep9"
		lblStep9.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep9.Size = New System.Drawing.Size(13, 13)
		lblStep9.TabIndex = 62
		lblStep9.Text = "9"
		lblStep9.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep8
		'
		lblStep8.AutoSize = True
		lblStep8.BackColor = System.Drawing.SystemColors.Control
		lblStep8.Cursor = System.Windows.Forms.Cursors.Default
		lblStep8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep8.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep8.Location = New System.Drawing.Point(19, 218)
		lblStep8.Name = "lblStep8"
		lblStep8.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep8.Size = New System.Drawing.Size(13, 13)
		lblStep8.TabIndex = 61
		lblStep8.Text = "8"
		lblStep8.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep7
		'
		lblStep7.AutoSize = True
		lblStep7.BackColor = System.Drawing.SystemColors.Control
		lblStep7.Cursor = System.Windows.Forms.Cursors.Default
		lblStep7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep7.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep7.Location = New System.Drawing.Point(19, 195)
		lblStep7.Name = "lblStep7"
		lblStep7.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep7.Size = New System.Drawing.Size(13, 13)
		lblStep7.TabIndex = 60
		lblStep7.Text = "7"
		lblStep7.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep6
		'
		lblStep6.AutoSize = True
		lblStep6.BackColor = System.Drawing.SystemColors.Control
		lblStep6.Cursor = System.Windows.Forms.Cursors.Default
		lblStep6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep6.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep6.Location = New System.Drawing.Point(19, 172)
		lblStep6.Name = "lblStep6"
		lblStep6.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep6.Size = New System.Drawing.Size(13, 13)
		lblStep6.TabIndex = 59
		lblStep6.Text = "6"
		lblStep6.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep3
		'
		lblStep3.AutoSize = True
		lblStep3.BackColor = System.Drawing.SystemColors.Control
		lblStep3.Cursor = System.Windows.Forms.Cursors.Default
		lblStep3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep3.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep3.Location = New System.Drawing.Point(19, 103)
		lblStep3.Name = "lblStep3"
		lblStep3.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep3.Size = New System.Drawing.Size(13, 13)
		lblStep3.TabIndex = 56
		lblStep3.Text = "3"
		lblStep3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep2
		'
		lblStep2.AutoSize = True
		lblStep2.BackColor = System.Drawing.SystemColors.Control
		lblStep2.Cursor = System.Windows.Forms.Cursors.Default
		lblStep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep2.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep2.Location = New System.Drawing.Point(19, 80)
		lblStep2.Name = "lblStep2"
		lblStep2.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep2.Size = New System.Drawing.Size(13, 13)
		lblStep2.TabIndex = 55
		lblStep2.Text = "2"
		lblStep2.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep5
		'
		lblStep5.AutoSize = True
		lblStep5.BackColor = System.Drawing.SystemColors.Control
		lblStep5.Cursor = System.Windows.Forms.Cursors.Default
		lblStep5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep5.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep5.Location = New System.Drawing.Point(19, 149)
		lblStep5.Name = "lblStep5"
		lblStep5.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep5.Size = New System.Drawing.Size(13, 13)
		lblStep5.TabIndex = 58
		lblStep5.Text = "5"
		lblStep5.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep4
		'
		lblStep4.AutoSize = True
		lblStep4.BackColor = System.Drawing.SystemColors.Control
		lblStep4.Cursor = System.Windows.Forms.Cursors.Default
		lblStep4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep4.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep4.Location = New System.Drawing.Point(19, 126)
		lblStep4.Name = "lblStep4"
		lblStep4.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep4.Size = New System.Drawing.Size(13, 13)
		lblStep4.TabIndex = 57
		lblStep4.Text = "4"
		lblStep4.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblStep1
		'
		lblStep1.AutoSize = True
		lblStep1.BackColor = System.Drawing.SystemColors.Control
		lblStep1.Cursor = System.Windows.Forms.Cursors.Default
		lblStep1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblStep1.ForeColor = System.Drawing.SystemColors.ControlText
		lblStep1.Location = New System.Drawing.Point(19, 57)
		lblStep1.Name = "lblStep1"
		lblStep1.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblStep1.Size = New System.Drawing.Size(13, 13)
		lblStep1.TabIndex = 54
		lblStep1.Text = "1"
		lblStep1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_3
		'
		_Label_3.AutoSize = True
		_Label_3.BackColor = System.Drawing.SystemColors.Control
		_Label_3.Cursor = System.Windows.Forms.Cursors.Default
		_Label_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_3.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_3.Location = New System.Drawing.Point(37, 14)
		_Label_3.Name = "_Label_3"
		_Label_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_3.Size = New System.Drawing.Size(49, 13)
		_Label_3.TabIndex = 50
		_Label_3.Text = "Diameter"
		'
		'_Label_5
		'
		_Label_5.AutoSize = True
		_Label_5.BackColor = System.Drawing.SystemColors.Control
		_Label_5.Cursor = System.Windows.Forms.Cursors.Default
		_Label_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_5.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_5.Location = New System.Drawing.Point(167, 14)
		_Label_5.Name = "_Label_5"
		_Label_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_5.Size = New System.Drawing.Size(34, 13)
		_Label_5.TabIndex = 52
		_Label_5.Text = "Angle"
		'
		'_Label_6
		'
		_Label_6.AutoSize = True
		_Label_6.BackColor = System.Drawing.SystemColors.Control
		_Label_6.Cursor = System.Windows.Forms.Cursors.Default
		_Label_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_6.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_6.Location = New System.Drawing.Point(17, 33)
		_Label_6.Name = "_Label_6"
		_Label_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_6.Size = New System.Drawing.Size(13, 13)
		_Label_6.TabIndex = 53
		_Label_6.Text = "0"
		_Label_6.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblMaxDrillDia
		'
		lblMaxDrillDia.AutoSize = True
		lblMaxDrillDia.BackColor = System.Drawing.SystemColors.Control
		lblMaxDrillDia.Cursor = System.Windows.Forms.Cursors.Default
		lblMaxDrillDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblMaxDrillDia.ForeColor = System.Drawing.SystemColors.ControlText
		lblMaxDrillDia.Location = New System.Drawing.Point(8, 334)
		lblMaxDrillDia.Name = "lblMaxDrillDia"
		lblMaxDrillDia.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblMaxDrillDia.Size = New System.Drawing.Size(125, 13)
		lblMaxDrillDia.TabIndex = 66
		lblMaxDrillDia.Text = "Maximum Drill Diameter : "
		'
		'_Label_21
		'
		_Label_21.AutoSize = True
		_Label_21.BackColor = System.Drawing.SystemColors.Control
		_Label_21.Cursor = System.Windows.Forms.Cursors.Default
		_Label_21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_21.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_21.Location = New System.Drawing.Point(60, 372)
		_Label_21.Name = "_Label_21"
		_Label_21.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_21.Size = New System.Drawing.Size(27, 13)
		_Label_21.TabIndex = 70
		_Label_21.Text = "Size"
		'
		'_Label_23
		'
		_Label_23.AutoSize = True
		_Label_23.BackColor = System.Drawing.SystemColors.Control
		_Label_23.Cursor = System.Windows.Forms.Cursors.Default
		_Label_23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_23.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_23.Location = New System.Drawing.Point(187, 372)
		_Label_23.Name = "_Label_23"
		_Label_23.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_23.Size = New System.Drawing.Size(32, 13)
		_Label_23.TabIndex = 72
		_Label_23.Text = "Class"
		'
		'_Label_20
		'
		_Label_20.AutoSize = True
		_Label_20.BackColor = System.Drawing.SystemColors.Control
		_Label_20.Cursor = System.Windows.Forms.Cursors.Default
		_Label_20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_20.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_20.Location = New System.Drawing.Point(15, 372)
		_Label_20.Name = "_Label_20"
		_Label_20.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_20.Size = New System.Drawing.Size(36, 13)
		_Label_20.TabIndex = 69
		_Label_20.Text = "Step#"
		'
		'_Label_22
		'
		_Label_22.AutoSize = True
		_Label_22.BackColor = System.Drawing.SystemColors.Control
		_Label_22.Cursor = System.Windows.Forms.Cursors.Default
		_Label_22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_22.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_22.Location = New System.Drawing.Point(114, 372)
		_Label_22.Name = "_Label_22"
		_Label_22.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_22.Size = New System.Drawing.Size(31, 13)
		_Label_22.TabIndex = 71
		_Label_22.Text = "Pitch"
		'
		'frmMachiningSequence
		'
		Me.frmMachiningSequence.BackColor = System.Drawing.SystemColors.Control
		Me.frmMachiningSequence.Controls.Add(_txtMachineDepth_0)
		Me.frmMachiningSequence.Controls.Add(_txtMachineTool_0)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDia_1)
		Me.frmMachiningSequence.Controls.Add(_txtMachineOperation_6)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDia_6)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDepth_6)
		Me.frmMachiningSequence.Controls.Add(_txtMachineTool_6)
		Me.frmMachiningSequence.Controls.Add(_txtMachineOperation_5)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDia_5)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDepth_5)
		Me.frmMachiningSequence.Controls.Add(_txtMachineOperation_4)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDia_4)
		Me.frmMachiningSequence.Controls.Add(_txtMachineTool_5)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDepth_4)
		Me.frmMachiningSequence.Controls.Add(_txtMachineOperation_3)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDia_3)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDepth_3)
		Me.frmMachiningSequence.Controls.Add(_txtMachineOperation_2)
		Me.frmMachiningSequence.Controls.Add(_txtMachineTool_4)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDia_2)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDepth_2)
		Me.frmMachiningSequence.Controls.Add(_txtMachineOperation_1)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDepth_1)
		Me.frmMachiningSequence.Controls.Add(_txtMachineDia_0)
		Me.frmMachiningSequence.Controls.Add(_txtMachineTool_3)
		Me.frmMachiningSequence.Controls.Add(_txtMachineOperation_0)
		Me.frmMachiningSequence.Controls.Add(_Label_44)
		Me.frmMachiningSequence.Controls.Add(_Label_43)
		Me.frmMachiningSequence.Controls.Add(_Label_42)
		Me.frmMachiningSequence.Controls.Add(_Label_35)
		Me.frmMachiningSequence.Controls.Add(_txtMachineTool_2)
		Me.frmMachiningSequence.Controls.Add(_Label_41)
		Me.frmMachiningSequence.Controls.Add(_txtMachineTool_1)
		Me.frmMachiningSequence.Controls.Add(_Label_40)
		Me.frmMachiningSequence.Controls.Add(_Label_39)
		Me.frmMachiningSequence.Controls.Add(_Label_37)
		Me.frmMachiningSequence.Controls.Add(_Label_38)
		Me.frmMachiningSequence.Controls.Add(_Label_36)
		Me.frmMachiningSequence.Controls.Add(_Label_34)
		Me.frmMachiningSequence.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmMachiningSequence.Location = New System.Drawing.Point(255, 7)
		Me.frmMachiningSequence.Name = "frmMachiningSequence"
		Me.frmMachiningSequence.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmMachiningSequence.Size = New System.Drawing.Size(398, 197)
		Me.frmMachiningSequence.TabIndex = 3
		Me.frmMachiningSequence.TabStop = False
		Me.frmMachiningSequence.Text = "Machining Sequence"
		'
		'_txtMachineDepth_0
		'
		_txtMachineDepth_0.AcceptsReturn = True
		_txtMachineDepth_0.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDepth_0.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDepth_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDepth_0.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDepth_0.Location = New System.Drawing.Point(190, 32)
		_txtMachineDepth_0.MaxLength = 0
		_txtMachineDepth_0.Name = "_txtMachineDepth_0"
		_txtMachineDepth_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDepth_0.Size = New System.Drawing.Size(60, 20)
		_txtMachineDepth_0.TabIndex = 3
		'
		'_txtMachineTool_0
		'
		_txtMachineTool_0.AcceptsReturn = True
		_txtMachineTool_0.BackColor = System.Drawing.SystemColors.Window
		_txtMachineTool_0.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineTool_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineTool_0.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineTool_0.Location = New System.Drawing.Point(251, 32)
		_txtMachineTool_0.MaxLength = 0
		_txtMachineTool_0.Name = "_txtMachineTool_0"
		_txtMachineTool_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineTool_0.Size = New System.Drawing.Size(145, 20)
		_txtMachineTool_0.TabIndex = 1
		'
		'_txtMachineDia_1
		'
		_txtMachineDia_1.AcceptsReturn = True
		_txtMachineDia_1.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDia_1.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDia_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDia_1.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDia_1.Location = New System.Drawing.Point(129, 55)
		_txtMachineDia_1.MaxLength = 0
		_txtMachineDia_1.Name = "_txtMachineDia_1"
		_txtMachineDia_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDia_1.Size = New System.Drawing.Size(60, 20)
		_txtMachineDia_1.TabIndex = 6
		'
		'_txtMachineOperation_6
		'
		_txtMachineOperation_6.AcceptsReturn = True
		_txtMachineOperation_6.BackColor = System.Drawing.SystemColors.Window
		_txtMachineOperation_6.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineOperation_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineOperation_6.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineOperation_6.Location = New System.Drawing.Point(30, 170)
		_txtMachineOperation_6.MaxLength = 0
		_txtMachineOperation_6.Name = "_txtMachineOperation_6"
		_txtMachineOperation_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineOperation_6.Size = New System.Drawing.Size(98, 20)
		_txtMachineOperation_6.TabIndex = 24
		'
		'_txtMachineDia_6
		'
		_txtMachineDia_6.AcceptsReturn = True
		_txtMachineDia_6.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDia_6.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDia_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDia_6.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDia_6.Location = New System.Drawing.Point(129, 170)
		_txtMachineDia_6.MaxLength = 0
		_txtMachineDia_6.Name = "_txtMachineDia_6"
		_txtMachineDia_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDia_6.Size = New System.Drawing.Size(60, 20)
		_txtMachineDia_6.TabIndex = 26
		'
		'_txtMachineDepth_6
		'
		_txtMachineDepth_6.AcceptsReturn = True
		_txtMachineDepth_6.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDepth_6.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDepth_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDepth_6.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDepth_6.Location = New System.Drawing.Point(190, 170)
		_txtMachineDepth_6.MaxLength = 0
		_txtMachineDepth_6.Name = "_txtMachineDepth_6"
		_txtMachineDepth_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDepth_6.Size = New System.Drawing.Size(60, 20)
		_txtMachineDepth_6.TabIndex = 27
		'
		'_txtMachineTool_6
		'
		_txtMachineTool_6.AcceptsReturn = True
		_txtMachineTool_6.BackColor = System.Drawing.SystemColors.Window
		_txtMachineTool_6.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineTool_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineTool_6.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineTool_6.Location = New System.Drawing.Point(251, 170)
		_txtMachineTool_6.MaxLength = 0
		_txtMachineTool_6.Name = "_txtMachineTool_6"
		_txtMachineTool_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineTool_6.Size = New System.Drawing.Size(145, 20)
		_txtMachineTool_6.TabIndex = 25
		'
		'_txtMachineOperation_5
		'
		_txtMachineOperation_5.AcceptsReturn = True
		_txtMachineOperation_5.BackColor = System.Drawing.SystemColors.Window
		_txtMachineOperation_5.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineOperation_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineOperation_5.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineOperation_5.Location = New System.Drawing.Point(30, 147)
		_txtMachineOperation_5.MaxLength = 0
		_txtMachineOperation_5.Name = "_txtMachineOperation_5"
		_txtMachineOperation_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineOperation_5.Size = New System.Drawing.Size(98, 20)
		_txtMachineOperation_5.TabIndex = 20
		'
		'_txtMachineDia_5
		'
		_txtMachineDia_5.AcceptsReturn = True
		_txtMachineDia_5.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDia_5.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDia_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDia_5.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDia_5.Location = New System.Drawing.Point(129, 147)
		_txtMachineDia_5.MaxLength = 0
		_txtMachineDia_5.Name = "_txtMachineDia_5"
		_txtMachineDia_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDia_5.Size = New System.Drawing.Size(60, 20)
		_txtMachineDia_5.TabIndex = 22
		'
		'_txtMachineDepth_5
		'
		_txtMachineDepth_5.AcceptsReturn = True
		_txtMachineDepth_5.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDepth_5.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDepth_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDepth_5.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDepth_5.Location = New System.Drawing.Point(190, 147)
		_txtMachineDepth_5.MaxLength = 0
		_txtMachineDepth_5.Name = "_txtMachineDepth_5"
		_txtMachineDepth_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDepth_5.Size = New System.Drawing.Size(60, 20)
		_txtMachineDepth_5.TabIndex = 23
		'
		'_txtMachineOperation_4
		'
		_txtMachineOperation_4.AcceptsReturn = True
		_txtMachineOperation_4.BackColor = System.Drawing.SystemColors.Window
		_txtMachineOperation_4.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineOperation_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineOperation_4.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineOperation_4.Location = New System.Drawing.Point(30, 124)
		_txtMachineOperation_4.MaxLength = 0
		_txtMachineOperation_4.Name = "_txtMachineOperation_4"
		_txtMachineOperation_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineOperation_4.Size = New System.Drawing.Size(98, 20)
		_txtMachineOperation_4.TabIndex = 16
		'
		'_txtMachineDia_4
		'
		_txtMachineDia_4.AcceptsReturn = True
		_txtMachineDia_4.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDia_4.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDia_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDia_4.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDia_4.Location = New System.Drawing.Point(129, 124)
		_txtMachineDia_4.MaxLength = 0
		_txtMachineDia_4.Name = "_txtMachineDia_4"
		_txtMachineDia_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDia_4.Size = New System.Drawing.Size(60, 20)
		_txtMachineDia_4.TabIndex = 18
		'
		'_txtMachineTool_5
		'
		_txtMachineTool_5.AcceptsReturn = True
		_txtMachineTool_5.BackColor = System.Drawing.SystemColors.Window
		_txtMachineTool_5.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineTool_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineTool_5.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineTool_5.Location = New System.Drawing.Point(251, 147)
		_txtMachineTool_5.MaxLength = 0
		_txtMachineTool_5.Name = "_txtMachineTool_5"
		_txtMachineTool_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineTool_5.Size = New System.Drawing.Size(145, 20)
		_txtMachineTool_5.TabIndex = 21
		'
		'_txtMachineDepth_4
		'
		_txtMachineDepth_4.AcceptsReturn = True
		_txtMachineDepth_4.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDepth_4.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDepth_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDepth_4.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDepth_4.Location = New System.Drawing.Point(190, 124)
		_txtMachineDepth_4.MaxLength = 0
		_txtMachineDepth_4.Name = "_txtMachineDepth_4"
		_txtMachineDepth_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDepth_4.Size = New System.Drawing.Size(60, 20)
		_txtMachineDepth_4.TabIndex = 19
		'
		'_txtMachineOperation_3
		'
		_txtMachineOperation_3.AcceptsReturn = True
		_txtMachineOperation_3.BackColor = System.Drawing.SystemColors.Window
		_txtMachineOperation_3.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineOperation_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineOperation_3.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineOperation_3.Location = New System.Drawing.Point(30, 101)
		_txtMachineOperation_3.MaxLength = 0
		_txtMachineOperation_3.Name = "_txtMachineOperation_3"
		_txtMachineOperation_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineOperation_3.Size = New System.Drawing.Size(98, 20)
		_txtMachineOperation_3.TabIndex = 12
		'
		'_txtMachineDia_3
		'
		_txtMachineDia_3.AcceptsReturn = True
		_txtMachineDia_3.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDia_3.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDia_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDia_3.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDia_3.Location = New System.Drawing.Point(129, 101)
		_txtMachineDia_3.MaxLength = 0
		_txtMachineDia_3.Name = "_txtMachineDia_3"
		_txtMachineDia_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDia_3.Size = New System.Drawing.Size(60, 20)
		_txtMachineDia_3.TabIndex = 14
		'
		'_txtMachineDepth_3
		'
		_txtMachineDepth_3.AcceptsReturn = True
		_txtMachineDepth_3.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDepth_3.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDepth_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDepth_3.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDepth_3.Location = New System.Drawing.Point(190, 101)
		_txtMachineDepth_3.MaxLength = 0
		_txtMachineDepth_3.Name = "_txtMachineDepth_3"
		_txtMachineDepth_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDepth_3.Size = New System.Drawing.Size(60, 20)
		_txtMachineDepth_3.TabIndex = 15
		'
		'_txtMachineOperation_2
		'
		_txtMachineOperation_2.AcceptsReturn = True
		_txtMachineOperation_2.BackColor = System.Drawing.SystemColors.Window
		_txtMachineOperation_2.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineOperation_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineOperation_2.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineOperation_2.Location = New System.Drawing.Point(30, 78)
		_txtMachineOperation_2.MaxLength = 0
		_txtMachineOperation_2.Name = "_txtMachineOperation_2"
		_txtMachineOperation_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineOperation_2.Size = New System.Drawing.Size(98, 20)
		_txtMachineOperation_2.TabIndex = 8
		'
		'_txtMachineTool_4
		'
		_txtMachineTool_4.AcceptsReturn = True
		_txtMachineTool_4.BackColor = System.Drawing.SystemColors.Window
		_txtMachineTool_4.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineTool_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineTool_4.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineTool_4.Location = New System.Drawing.Point(251, 124)
		_txtMachineTool_4.MaxLength = 0
		_txtMachineTool_4.Name = "_txtMachineTool_4"
		_txtMachineTool_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineTool_4.Size = New System.Drawing.Size(145, 20)
		_txtMachineTool_4.TabIndex = 17
		'
		'_txtMachineDia_2
		'
		_txtMachineDia_2.AcceptsReturn = True
		_txtMachineDia_2.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDia_2.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDia_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDia_2.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDia_2.Location = New System.Drawing.Point(129, 78)
		_txtMachineDia_2.MaxLength = 0
		_txtMachineDia_2.Name = "_txtMachineDia_2"
		_txtMachineDia_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDia_2.Size = New System.Drawing.Size(60, 20)
		_txtMachineDia_2.TabIndex = 10
		'
		'_txtMachineDepth_2
		'
		_txtMachineDepth_2.AcceptsReturn = True
		_txtMachineDepth_2.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDepth_2.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDepth_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDepth_2.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDepth_2.Location = New System.Drawing.Point(190, 78)
		_txtMachineDepth_2.MaxLength = 0
		_txtMachineDepth_2.Name = "_txtMachineDepth_2"
		_txtMachineDepth_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDepth_2.Size = New System.Drawing.Size(60, 20)
		_txtMachineDepth_2.TabIndex = 11
		'
		'_txtMachineOperation_1
		'
		_txtMachineOperation_1.AcceptsReturn = True
		_txtMachineOperation_1.BackColor = System.Drawing.SystemColors.Window
		_txtMachineOperation_1.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineOperation_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineOperation_1.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineOperation_1.Location = New System.Drawing.Point(30, 55)
		_txtMachineOperation_1.MaxLength = 0
		_txtMachineOperation_1.Name = "_txtMachineOperation_1"
		_txtMachineOperation_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineOperation_1.Size = New System.Drawing.Size(98, 20)
		_txtMachineOperation_1.TabIndex = 4
		'
		'_txtMachineDepth_1
		'
		_txtMachineDepth_1.AcceptsReturn = True
		_txtMachineDepth_1.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDepth_1.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDepth_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDepth_1.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDepth_1.Location = New System.Drawing.Point(190, 55)
		_txtMachineDepth_1.MaxLength = 0
		_txtMachineDepth_1.Name = "_txtMachineDepth_1"
		_txtMachineDepth_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDepth_1.Size = New System.Drawing.Size(60, 20)
		_txtMachineDepth_1.TabIndex = 7
		'
		'_txtMachineDia_0
		'
		_txtMachineDia_0.AcceptsReturn = True
		_txtMachineDia_0.BackColor = System.Drawing.SystemColors.Window
		_txtMachineDia_0.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineDia_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineDia_0.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineDia_0.Location = New System.Drawing.Point(129, 32)
		_txtMachineDia_0.MaxLength = 0
		_txtMachineDia_0.Name = "_txtMachineDia_0"
		_txtMachineDia_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineDia_0.Size = New System.Drawing.Size(60, 20)
		_txtMachineDia_0.TabIndex = 2
		'
		'_txtMachineTool_3
		'
		_txtMachineTool_3.AcceptsReturn = True
		_txtMachineTool_3.BackColor = System.Drawing.SystemColors.Window
		_txtMachineTool_3.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineTool_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineTool_3.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineTool_3.Location = New System.Drawing.Point(251, 101)
		_txtMachineTool_3.MaxLength = 0
		_txtMachineTool_3.Name = "_txtMachineTool_3"
		_txtMachineTool_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineTool_3.Size = New System.Drawing.Size(145, 20)
		_txtMachineTool_3.TabIndex = 13
		'
		'_txtMachineOperation_0
		'
		_txtMachineOperation_0.AcceptsReturn = True
		_txtMachineOperation_0.BackColor = System.Drawing.SystemColors.Window
		_txtMachineOperation_0.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineOperation_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineOperation_0.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineOperation_0.Location = New System.Drawing.Point(30, 32)
		_txtMachineOperation_0.MaxLength = 0
		_txtMachineOperation_0.Name = "_txtMachineOperation_0"
		_txtMachineOperation_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineOperation_0.Size = New System.Drawing.Size(98, 20)
		_txtMachineOperation_0.TabIndex = 0
		'
		'_Label_44
		'
		_Label_44.AutoSize = True
		_Label_44.BackColor = System.Drawing.SystemColors.Control
		_Label_44.Cursor = System.Windows.Forms.Cursors.Default
		_Label_44.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_44.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_44.Location = New System.Drawing.Point(12, 174)
		_Label_44.Name = "_Label_44"
		_Label_44.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_44.Size = New System.Drawing.Size(13, 13)
		_Label_44.TabIndex = 38
		_Label_44.Text = "6"
		_Label_44.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_43
		'
		_Label_43.AutoSize = True
		_Label_43.BackColor = System.Drawing.SystemColors.Control
		_Label_43.Cursor = System.Windows.Forms.Cursors.Default
		_Label_43.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_43.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_43.Location = New System.Drawing.Point(12, 151)
		_Label_43.Name = "_Label_43"
		_Label_43.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_43.Size = New System.Drawing.Size(13, 13)
		_Label_43.TabIndex = 37
		_Label_43.Text = "5"
		_Label_43.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_42
		'
		_Label_42.AutoSize = True
		_Label_42.BackColor = System.Drawing.SystemColors.Control
		_Label_42.Cursor = System.Windows.Forms.Cursors.Default
		_Label_42.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_42.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_42.Location = New System.Drawing.Point(12, 128)
		_Label_42.Name = "_Label_42"
		_Label_42.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_42.Size = New System.Drawing.Size(13, 13)
		_Label_42.TabIndex = 36
		_Label_42.Text = "4"
		_Label_42.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_35
		'
		_Label_35.AutoSize = True
		_Label_35.BackColor = System.Drawing.SystemColors.Control
		_Label_35.Cursor = System.Windows.Forms.Cursors.Default
		_Label_35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_35.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_35.Location = New System.Drawing.Point(284, 16)
		_Label_35.Name = "_Label_35"
		_Label_35.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_35.Size = New System.Drawing.Size(49, 13)
		_Label_35.TabIndex = 29
		_Label_35.Text = "Remarks"
		'
		'_txtMachineTool_2
		'
		_txtMachineTool_2.AcceptsReturn = True
		_txtMachineTool_2.BackColor = System.Drawing.SystemColors.Window
		_txtMachineTool_2.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineTool_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineTool_2.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineTool_2.Location = New System.Drawing.Point(251, 78)
		_txtMachineTool_2.MaxLength = 0
		_txtMachineTool_2.Name = "_txtMachineTool_2"
		_txtMachineTool_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineTool_2.Size = New System.Drawing.Size(145, 20)
		_txtMachineTool_2.TabIndex = 9
		'
		'_Label_41
		'
		_Label_41.AutoSize = True
		_Label_41.BackColor = System.Drawing.SystemColors.Control
		_Label_41.Cursor = System.Windows.Forms.Cursors.Default
		_Label_41.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_41.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_41.Location = New System.Drawing.Point(12, 105)
		_Label_41.Name = "_Label_41"
		_Label_41.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_41.Size = New System.Drawing.Size(13, 13)
		_Label_41.TabIndex = 35
		_Label_41.Text = "3"
		_Label_41.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_txtMachineTool_1
		'
		_txtMachineTool_1.AcceptsReturn = True
		_txtMachineTool_1.BackColor = System.Drawing.SystemColors.Window
		_txtMachineTool_1.Cursor = System.Windows.Forms.Cursors.IBeam
		_txtMachineTool_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_txtMachineTool_1.ForeColor = System.Drawing.SystemColors.WindowText
		_txtMachineTool_1.Location = New System.Drawing.Point(251, 55)
		_txtMachineTool_1.MaxLength = 0
		_txtMachineTool_1.Name = "_txtMachineTool_1"
		_txtMachineTool_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		_txtMachineTool_1.Size = New System.Drawing.Size(145, 20)
		_txtMachineTool_1.TabIndex = 5
		'
		'_Label_40
		'
		_Label_40.AutoSize = True
		_Label_40.BackColor = System.Drawing.SystemColors.Control
		_Label_40.Cursor = System.Windows.Forms.Cursors.Default
		_Label_40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_40.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_40.Location = New System.Drawing.Point(12, 82)
		_Label_40.Name = "_Label_40"
		_Label_40.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_40.Size = New System.Drawing.Size(13, 13)
		_Label_40.TabIndex = 34
		_Label_40.Text = "2"
		_Label_40.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_39
		'
		_Label_39.AutoSize = True
		_Label_39.BackColor = System.Drawing.SystemColors.Control
		_Label_39.Cursor = System.Windows.Forms.Cursors.Default
		_Label_39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_39.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_39.Location = New System.Drawing.Point(12, 59)
		_Label_39.Name = "_Label_39"
		_Label_39.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_39.Size = New System.Drawing.Size(13, 13)
		_Label_39.TabIndex = 33
		_Label_39.Text = "1"
		_Label_39.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_37
		'
		_Label_37.AutoSize = True
		_Label_37.BackColor = System.Drawing.SystemColors.Control
		_Label_37.Cursor = System.Windows.Forms.Cursors.Default
		_Label_37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_37.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_37.Location = New System.Drawing.Point(198, 16)
		_Label_37.Name = "_Label_37"
		_Label_37.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_37.Size = New System.Drawing.Size(36, 13)
		_Label_37.TabIndex = 31
		_Label_37.Text = "Depth"
		'
		'_Label_38
		'
		_Label_38.AutoSize = True
		_Label_38.BackColor = System.Drawing.SystemColors.Control
		_Label_38.Cursor = System.Windows.Forms.Cursors.Default
		_Label_38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_38.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_38.Location = New System.Drawing.Point(12, 35)
		_Label_38.Name = "_Label_38"
		_Label_38.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_38.Size = New System.Drawing.Size(13, 13)
		_Label_38.TabIndex = 32
		_Label_38.Text = "0"
		_Label_38.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_36
		'
		_Label_36.AutoSize = True
		_Label_36.BackColor = System.Drawing.SystemColors.Control
		_Label_36.Cursor = System.Windows.Forms.Cursors.Default
		_Label_36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_36.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_36.Location = New System.Drawing.Point(133, 16)
		_Label_36.Name = "_Label_36"
		_Label_36.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_36.Size = New System.Drawing.Size(49, 13)
		_Label_36.TabIndex = 30
		_Label_36.Text = "Diameter"
		'
		'_Label_34
		'
		_Label_34.AutoSize = True
		_Label_34.BackColor = System.Drawing.SystemColors.Control
		_Label_34.Cursor = System.Windows.Forms.Cursors.Default
		_Label_34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_34.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_34.Location = New System.Drawing.Point(30, 16)
		_Label_34.Name = "_Label_34"
		_Label_34.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_34.Size = New System.Drawing.Size(53, 13)
		_Label_34.TabIndex = 28
		_Label_34.Text = "Operation"
		'
		'PortPlugDetailGroupBox
		'
		PortPlugDetailGroupBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		PortPlugDetailGroupBox.BackColor = System.Drawing.SystemColors.Control
		PortPlugDetailGroupBox.Controls.Add(txtInsertionDepth)
		PortPlugDetailGroupBox.Controls.Add(txtMaxPressure)
		PortPlugDetailGroupBox.Controls.Add(txtPlugHeadHeight)
		PortPlugDetailGroupBox.Controls.Add(_Label_33)
		PortPlugDetailGroupBox.Controls.Add(_Label_32)
		PortPlugDetailGroupBox.Controls.Add(_Label_30)
		PortPlugDetailGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		PortPlugDetailGroupBox.Location = New System.Drawing.Point(255, 394)
		PortPlugDetailGroupBox.Name = "PortPlugDetailGroupBox"
		PortPlugDetailGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		PortPlugDetailGroupBox.Size = New System.Drawing.Size(308, 73)
		PortPlugDetailGroupBox.TabIndex = 6
		PortPlugDetailGroupBox.TabStop = False
		PortPlugDetailGroupBox.Text = "Plug Detail"
		'
		'txtInsertionDepth
		'
		txtInsertionDepth.AcceptsReturn = True
		txtInsertionDepth.BackColor = System.Drawing.SystemColors.Window
		txtInsertionDepth.Cursor = System.Windows.Forms.Cursors.IBeam
		txtInsertionDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtInsertionDepth.ForeColor = System.Drawing.SystemColors.WindowText
		txtInsertionDepth.Location = New System.Drawing.Point(96, 39)
		txtInsertionDepth.MaxLength = 0
		txtInsertionDepth.Name = "txtInsertionDepth"
		txtInsertionDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtInsertionDepth.Size = New System.Drawing.Size(80, 20)
		txtInsertionDepth.TabIndex = 2
		'
		'txtMaxPressure
		'
		txtMaxPressure.AcceptsReturn = True
		txtMaxPressure.BackColor = System.Drawing.SystemColors.Window
		txtMaxPressure.Cursor = System.Windows.Forms.Cursors.IBeam
		txtMaxPressure.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtMaxPressure.ForeColor = System.Drawing.SystemColors.WindowText
		txtMaxPressure.Location = New System.Drawing.Point(182, 39)
		txtMaxPressure.MaxLength = 0
		txtMaxPressure.Name = "txtMaxPressure"
		txtMaxPressure.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtMaxPressure.Size = New System.Drawing.Size(111, 20)
		txtMaxPressure.TabIndex = 3
		'
		'txtPlugHeadHeight
		'
		txtPlugHeadHeight.AcceptsReturn = True
		txtPlugHeadHeight.BackColor = System.Drawing.SystemColors.Window
		txtPlugHeadHeight.Cursor = System.Windows.Forms.Cursors.IBeam
		txtPlugHeadHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtPlugHeadHeight.ForeColor = System.Drawing.SystemColors.WindowText
		txtPlugHeadHeight.Location = New System.Drawing.Point(10, 39)
		txtPlugHeadHeight.MaxLength = 0
		txtPlugHeadHeight.Name = "txtPlugHeadHeight"
		txtPlugHeadHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtPlugHeadHeight.Size = New System.Drawing.Size(80, 20)
		txtPlugHeadHeight.TabIndex = 5
		'
		'_Label_33
		'
		_Label_33.AutoSize = True
		_Label_33.BackColor = System.Drawing.SystemColors.Control
		_Label_33.Cursor = System.Windows.Forms.Cursors.Default
		_Label_33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_33.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_33.Location = New System.Drawing.Point(182, 20)
		_Label_33.Name = "_Label_33"
		_Label_33.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_33.Size = New System.Drawing.Size(74, 13)
		_Label_33.TabIndex = 1
		_Label_33.Text = "Max. Pressure"
		'
		'_Label_32
		'
		_Label_32.AutoSize = True
		_Label_32.BackColor = System.Drawing.SystemColors.Control
		_Label_32.Cursor = System.Windows.Forms.Cursors.Default
		_Label_32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_32.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_32.Location = New System.Drawing.Point(96, 20)
		_Label_32.Name = "_Label_32"
		_Label_32.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_32.Size = New System.Drawing.Size(56, 13)
		_Label_32.TabIndex = 0
		_Label_32.Text = "Ins. Depth"
		'
		'_Label_30
		'
		_Label_30.AutoSize = True
		_Label_30.BackColor = System.Drawing.SystemColors.Control
		_Label_30.Cursor = System.Windows.Forms.Cursors.Default
		_Label_30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_30.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_30.Location = New System.Drawing.Point(10, 20)
		_Label_30.Name = "_Label_30"
		_Label_30.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_30.Size = New System.Drawing.Size(67, 13)
		_Label_30.TabIndex = 4
		_Label_30.Text = "Head Height"
		'
		'txtCavityID
		'
		txtCavityID.AcceptsReturn = True
		txtCavityID.BackColor = System.Drawing.SystemColors.Window
		txtCavityID.Cursor = System.Windows.Forms.Cursors.IBeam
		txtCavityID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtCavityID.ForeColor = System.Drawing.SystemColors.WindowText
		txtCavityID.Location = New System.Drawing.Point(124, 9)
		txtCavityID.MaxLength = 0
		txtCavityID.Name = "txtCavityID"
		txtCavityID.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtCavityID.Size = New System.Drawing.Size(97, 20)
		txtCavityID.TabIndex = 0
		'
		'CompoundAngle
		'
		CompoundAngle.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		CompoundAngle.BackColor = System.Drawing.SystemColors.Control
		CompoundAngle.Controls.Add(txtAngleAlpha)
		CompoundAngle.Controls.Add(txtAngleBeta)
		CompoundAngle.Controls.Add(_Label_29)
		CompoundAngle.Controls.Add(_Label_28)
		CompoundAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		CompoundAngle.Location = New System.Drawing.Point(255, 473)
		CompoundAngle.Name = "CompoundAngle"
		CompoundAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
		CompoundAngle.Size = New System.Drawing.Size(308, 68)
		CompoundAngle.TabIndex = 7
		CompoundAngle.TabStop = False
		CompoundAngle.Text = "Inclination"
		'
		'txtAngleAlpha
		'
		txtAngleAlpha.AcceptsReturn = True
		txtAngleAlpha.BackColor = System.Drawing.SystemColors.Window
		txtAngleAlpha.Cursor = System.Windows.Forms.Cursors.IBeam
		txtAngleAlpha.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtAngleAlpha.ForeColor = System.Drawing.SystemColors.WindowText
		txtAngleAlpha.Location = New System.Drawing.Point(211, 28)
		txtAngleAlpha.MaxLength = 0
		txtAngleAlpha.Name = "txtAngleAlpha"
		txtAngleAlpha.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtAngleAlpha.Size = New System.Drawing.Size(82, 20)
		txtAngleAlpha.TabIndex = 1
		txtAngleAlpha.Text = "0"
		'
		'txtAngleBeta
		'
		txtAngleBeta.AcceptsReturn = True
		txtAngleBeta.BackColor = System.Drawing.SystemColors.Window
		txtAngleBeta.Cursor = System.Windows.Forms.Cursors.IBeam
		txtAngleBeta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtAngleBeta.ForeColor = System.Drawing.SystemColors.WindowText
		txtAngleBeta.Location = New System.Drawing.Point(44, 28)
		txtAngleBeta.MaxLength = 0
		txtAngleBeta.Name = "txtAngleBeta"
		txtAngleBeta.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtAngleBeta.Size = New System.Drawing.Size(82, 20)
		txtAngleBeta.TabIndex = 0
		txtAngleBeta.Text = "0"
		'
		'_Label_29
		'
		_Label_29.AutoSize = True
		_Label_29.BackColor = System.Drawing.SystemColors.Control
		_Label_29.Cursor = System.Windows.Forms.Cursors.Default
		_Label_29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_29.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_29.Location = New System.Drawing.Point(172, 32)
		_Label_29.Name = "_Label_29"
		_Label_29.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_29.Size = New System.Drawing.Size(34, 13)
		_Label_29.TabIndex = 3
		_Label_29.Text = "Alpha"
		'
		'_Label_28
		'
		_Label_28.AutoSize = True
		_Label_28.BackColor = System.Drawing.SystemColors.Control
		_Label_28.Cursor = System.Windows.Forms.Cursors.Default
		_Label_28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_28.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_28.Location = New System.Drawing.Point(9, 32)
		_Label_28.Name = "_Label_28"
		_Label_28.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_28.Size = New System.Drawing.Size(29, 13)
		_Label_28.TabIndex = 2
		_Label_28.Text = "Beta"
		'
		'_Label_24
		'
		_Label_24.AutoSize = True
		_Label_24.BackColor = System.Drawing.SystemColors.Control
		_Label_24.Cursor = System.Windows.Forms.Cursors.Default
		_Label_24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_24.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_24.Location = New System.Drawing.Point(11, 37)
		_Label_24.Name = "_Label_24"
		_Label_24.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_24.Size = New System.Drawing.Size(102, 13)
		_Label_24.TabIndex = 13
		_Label_24.Text = "Cavity Machining ID"
		_Label_24.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_0
		'
		_Label_0.AutoSize = True
		_Label_0.BackColor = System.Drawing.SystemColors.Control
		_Label_0.Cursor = System.Windows.Forms.Cursors.Default
		_Label_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_0.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_0.Location = New System.Drawing.Point(38, 12)
		_Label_0.Name = "_Label_0"
		_Label_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_0.Size = New System.Drawing.Size(75, 13)
		_Label_0.TabIndex = 12
		_Label_0.Text = "Component ID"
		_Label_0.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label_2
		'
		_Label_2.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		_Label_2.AutoSize = True
		_Label_2.BackColor = System.Drawing.SystemColors.Control
		_Label_2.Cursor = System.Windows.Forms.Cursors.Default
		_Label_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_2.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_2.Location = New System.Drawing.Point(167, 62)
		_Label_2.Name = "_Label_2"
		_Label_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_2.Size = New System.Drawing.Size(72, 13)
		_Label_2.TabIndex = 15
		_Label_2.Text = "Cavity Type1 "
		'
		'_Label_1
		'
		_Label_1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		_Label_1.AutoSize = True
		_Label_1.BackColor = System.Drawing.SystemColors.Control
		_Label_1.Cursor = System.Windows.Forms.Cursors.Default
		_Label_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		_Label_1.ForeColor = System.Drawing.SystemColors.ControlText
		_Label_1.Location = New System.Drawing.Point(5, 62)
		_Label_1.Name = "_Label_1"
		_Label_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		_Label_1.Size = New System.Drawing.Size(112, 13)
		_Label_1.TabIndex = 14
		_Label_1.Text = "Footprint OEM Name1"
		'
		'sunCavityGroupBox
		'
		sunCavityGroupBox.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		sunCavityGroupBox.BackColor = System.Drawing.SystemColors.Control
		sunCavityGroupBox.Controls.Add(txtLSCircleNo)
		sunCavityGroupBox.Controls.Add(txtLSDepth)
		sunCavityGroupBox.Controls.Add(lblLSCircleNumber)
		sunCavityGroupBox.Controls.Add(lblLSDepth)
		sunCavityGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		sunCavityGroupBox.Location = New System.Drawing.Point(255, 394)
		sunCavityGroupBox.Name = "sunCavityGroupBox"
		sunCavityGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		sunCavityGroupBox.Size = New System.Drawing.Size(308, 73)
		sunCavityGroupBox.TabIndex = 5
		sunCavityGroupBox.TabStop = False
		sunCavityGroupBox.Text = "Sun Cavity Details"
		sunCavityGroupBox.Visible = False
		'
		'txtLSCircleNo
		'
		txtLSCircleNo.AcceptsReturn = True
		txtLSCircleNo.BackColor = System.Drawing.SystemColors.Window
		txtLSCircleNo.Cursor = System.Windows.Forms.Cursors.IBeam
		txtLSCircleNo.Enabled = False
		txtLSCircleNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtLSCircleNo.ForeColor = System.Drawing.SystemColors.WindowText
		txtLSCircleNo.Location = New System.Drawing.Point(243, 17)
		txtLSCircleNo.MaxLength = 8
		txtLSCircleNo.Name = "txtLSCircleNo"
		txtLSCircleNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtLSCircleNo.Size = New System.Drawing.Size(52, 20)
		txtLSCircleNo.TabIndex = 0
		'
		'txtLSDepth
		'
		txtLSDepth.AcceptsReturn = True
		txtLSDepth.BackColor = System.Drawing.SystemColors.Window
		txtLSDepth.Cursor = System.Windows.Forms.Cursors.IBeam
		txtLSDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtLSDepth.ForeColor = System.Drawing.SystemColors.WindowText
		txtLSDepth.Location = New System.Drawing.Point(243, 45)
		txtLSDepth.MaxLength = 8
		txtLSDepth.Name = "txtLSDepth"
		txtLSDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtLSDepth.Size = New System.Drawing.Size(52, 20)
		txtLSDepth.TabIndex = 1
		'
		'lblLSCircleNumber
		'
		lblLSCircleNumber.AutoSize = True
		lblLSCircleNumber.BackColor = System.Drawing.SystemColors.Control
		lblLSCircleNumber.Cursor = System.Windows.Forms.Cursors.Default
		lblLSCircleNumber.Enabled = False
		lblLSCircleNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblLSCircleNumber.ForeColor = System.Drawing.SystemColors.ControlText
		lblLSCircleNumber.Location = New System.Drawing.Point(99, 20)
		lblLSCircleNumber.Name = "lblLSCircleNumber"
		lblLSCircleNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblLSCircleNumber.Size = New System.Drawing.Size(138, 13)
		lblLSCircleNumber.TabIndex = 2
		lblLSCircleNumber.Text = "Locating Shoulder Step No."
		'
		'lblLSDepth
		'
		lblLSDepth.AutoSize = True
		lblLSDepth.BackColor = System.Drawing.SystemColors.Control
		lblLSDepth.Cursor = System.Windows.Forms.Cursors.Default
		lblLSDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblLSDepth.ForeColor = System.Drawing.SystemColors.ControlText
		lblLSDepth.Location = New System.Drawing.Point(112, 49)
		lblLSDepth.Name = "lblLSDepth"
		lblLSDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblLSDepth.Size = New System.Drawing.Size(125, 13)
		lblLSDepth.TabIndex = 3
		lblLSDepth.Text = "Locating Shoulder Depth"
		'
		'GroupBox3
		'
		GroupBox3.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		GroupBox3.BackColor = System.Drawing.SystemColors.Control
		GroupBox3.Controls.Add(TxtComments)
		GroupBox3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		GroupBox3.Location = New System.Drawing.Point(7, 548)
		GroupBox3.Name = "GroupBox3"
		GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
		GroupBox3.Size = New System.Drawing.Size(646, 63)
		GroupBox3.TabIndex = 183
		GroupBox3.TabStop = False
		GroupBox3.Text = "Note"
		'
		'TxtComments
		'
		TxtComments.AcceptsReturn = True
		TxtComments.BackColor = System.Drawing.SystemColors.Window
		TxtComments.Cursor = System.Windows.Forms.Cursors.IBeam
		TxtComments.Dock = System.Windows.Forms.DockStyle.Fill
		TxtComments.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		TxtComments.ForeColor = System.Drawing.SystemColors.WindowText
		TxtComments.Location = New System.Drawing.Point(3, 16)
		TxtComments.MaxLength = 0
		TxtComments.Multiline = True
		TxtComments.Name = "TxtComments"
		TxtComments.RightToLeft = System.Windows.Forms.RightToLeft.No
		TxtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		TxtComments.Size = New System.Drawing.Size(640, 44)
		TxtComments.TabIndex = 0
		'
		'framCartidgeValvePortDetail
		'
		framCartidgeValvePortDetail.BackColor = System.Drawing.SystemColors.Control
		framCartidgeValvePortDetail.Controls.Add(dataGridNetInfo)
		framCartidgeValvePortDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		framCartidgeValvePortDetail.ForeColor = System.Drawing.SystemColors.ControlText
		framCartidgeValvePortDetail.Location = New System.Drawing.Point(255, 211)
		framCartidgeValvePortDetail.Name = "framCartidgeValvePortDetail"
		framCartidgeValvePortDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
		framCartidgeValvePortDetail.Size = New System.Drawing.Size(398, 176)
		framCartidgeValvePortDetail.TabIndex = 4
		framCartidgeValvePortDetail.TabStop = False
		framCartidgeValvePortDetail.Text = "Port Information"
		'
		'dataGridNetInfo
		'
		dataGridNetInfo.AllowUserToAddRows = False
		dataGridNetInfo.AllowUserToDeleteRows = False
		dataGridNetInfo.AllowUserToResizeRows = False
		dataGridNetInfo.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
		dataGridNetInfo.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
		dataGridNetInfo.BackgroundColor = System.Drawing.SystemColors.Control
		dataGridNetInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		dataGridNetInfo.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
		dataGridNetInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		dataGridNetInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {clmPort, clmDia, clmDepth, clmFlow, clmConnType, Column2, clmConnCvity})
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		dataGridNetInfo.DefaultCellStyle = DataGridViewCellStyle2
		dataGridNetInfo.Dock = System.Windows.Forms.DockStyle.Fill
		dataGridNetInfo.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
		dataGridNetInfo.Location = New System.Drawing.Point(3, 16)
		dataGridNetInfo.MultiSelect = False
		dataGridNetInfo.Name = "dataGridNetInfo"
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		dataGridNetInfo.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
		dataGridNetInfo.RowHeadersVisible = False
		DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		dataGridNetInfo.RowsDefaultCellStyle = DataGridViewCellStyle4
		dataGridNetInfo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		dataGridNetInfo.Size = New System.Drawing.Size(392, 157)
		dataGridNetInfo.TabIndex = 7
		'
		'clmPort
		'
		clmPort.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
		DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
		DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		clmPort.DefaultCellStyle = DataGridViewCellStyle5
		clmPort.FillWeight = 45.0!
		clmPort.HeaderText = "Port"
		clmPort.Name = "clmPort"
		clmPort.ReadOnly = True
		clmPort.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		clmPort.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'clmDia
		'
		clmDia.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		clmDia.DefaultCellStyle = DataGridViewCellStyle6
		clmDia.FillWeight = 60.0!
		clmDia.HeaderText = "Dia"
		clmDia.Name = "clmDia"
		clmDia.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		'
		'clmDepth
		'
		clmDepth.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		clmDepth.DefaultCellStyle = DataGridViewCellStyle7
		clmDepth.FillWeight = 60.0!
		clmDepth.HeaderText = "Depth"
		clmDepth.Name = "clmDepth"
		clmDepth.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		'
		'clmFlow
		'
		clmFlow.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		clmFlow.DefaultCellStyle = DataGridViewCellStyle8
		clmFlow.FillWeight = 53.0!
		clmFlow.HeaderText = "Flow"
		clmFlow.Name = "clmFlow"
		clmFlow.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		clmFlow.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'clmConnType
		'
		clmConnType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		clmConnType.DefaultCellStyle = DataGridViewCellStyle9
		clmConnType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.[Nothing]
		clmConnType.FillWeight = 60.0!
		clmConnType.HeaderText = "Type"
		clmConnType.Name = "clmConnType"
		clmConnType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		'
		'Column2
		'
		Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Column2.DefaultCellStyle = DataGridViewCellStyle10
		Column2.FillWeight = 79.0!
		Column2.HeaderText = "Net Name"
		Column2.Name = "Column2"
		Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'clmConnCvity
		'
		clmConnCvity.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		clmConnCvity.DefaultCellStyle = DataGridViewCellStyle11
		clmConnCvity.DividerWidth = 1
		clmConnCvity.FillWeight = 97.0!
		clmConnCvity.HeaderText = "Connecting Cavity"
		clmConnCvity.Name = "clmConnCvity"
		clmConnCvity.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		clmConnCvity.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'TextOEMName
		'
		TextOEMName.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		TextOEMName.ForeColor = System.Drawing.SystemColors.ControlText
		TextOEMName.Location = New System.Drawing.Point(7, 80)
		TextOEMName.Name = "TextOEMName"
		TextOEMName.ReadOnly = True
		TextOEMName.Size = New System.Drawing.Size(156, 20)
		TextOEMName.TabIndex = 184
		'
		'TextCavityType
		'
		TextCavityType.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
		TextCavityType.Location = New System.Drawing.Point(169, 80)
		TextCavityType.Name = "TextCavityType"
		TextCavityType.ReadOnly = True
		TextCavityType.Size = New System.Drawing.Size(80, 20)
		TextCavityType.TabIndex = 185
		'
		'lblPortAppName
		'
		lblPortAppName.AutoSize = True
		lblPortAppName.Location = New System.Drawing.Point(5, 62)
		lblPortAppName.Name = "lblPortAppName"
		lblPortAppName.Size = New System.Drawing.Size(124, 13)
		lblPortAppName.TabIndex = 186
		lblPortAppName.Text = "Port Application Name :  "
		lblPortAppName.Visible = False
		'
		'frmAddModifyCavity
		'
		AcceptButton = cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		BackColor = System.Drawing.SystemColors.Control
		CancelButton = cmdCancel
		ClientSize = New System.Drawing.Size(946, 651)
		Me.Controls.Add(lblPortAppName)
		Me.Controls.Add(TextCavityType)
		Me.Controls.Add(TextOEMName)
		Me.Controls.Add(GroupBox3)
		Me.Controls.Add(sunCavityGroupBox)
		Me.Controls.Add(grpPreview)
		Me.Controls.Add(cmdPreview)
		Me.Controls.Add(txtCavityMcID)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(CavityDimensions)
		Me.Controls.Add(Me.frmMachiningSequence)
		Me.Controls.Add(framCartidgeValvePortDetail)
		Me.Controls.Add(PortPlugDetailGroupBox)
		Me.Controls.Add(txtCavityID)
		Me.Controls.Add(CompoundAngle)
		Me.Controls.Add(_Label_24)
		Me.Controls.Add(_Label_0)
		Me.Controls.Add(_Label_2)
		Me.Controls.Add(_Label_1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		KeyPreview = True
		MaximizeBox = False
		MinimizeBox = False
		Me.Name = "frmAddModifyCavity"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		ShowInTaskbar = False
		StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Text = "Edit All Cavity Parameters"
		grpPreview.ResumeLayout(False)
		grpPreview.PerformLayout()
		CavityDimensions.ResumeLayout(False)
		CavityDimensions.PerformLayout()
		Me.frmMachiningSequence.ResumeLayout(False)
		Me.frmMachiningSequence.PerformLayout()
		PortPlugDetailGroupBox.ResumeLayout(False)
		PortPlugDetailGroupBox.PerformLayout()
		CompoundAngle.ResumeLayout(False)
		CompoundAngle.PerformLayout()
		sunCavityGroupBox.ResumeLayout(False)
		sunCavityGroupBox.PerformLayout()
		GroupBox3.ResumeLayout(False)
		GroupBox3.PerformLayout()
		framCartidgeValvePortDetail.ResumeLayout(False)
		CType(dataGridNetInfo, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents btnSinkStep1 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep2 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep3 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep4 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep5 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep6 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep7 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep8 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep9 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep10 As System.Windows.Forms.Button
	Public WithEvents btnSinkStep11 As System.Windows.Forms.Button
	Public WithEvents ChkDimFrmLS As System.Windows.Forms.CheckBox
	Public WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
	Public WithEvents CavityDimensions As System.Windows.Forms.GroupBox
	Public WithEvents _Label_21 As System.Windows.Forms.Label
	Public WithEvents _Label_23 As System.Windows.Forms.Label
	Public WithEvents _Label_20 As System.Windows.Forms.Label
	Public WithEvents _Label_22 As System.Windows.Forms.Label
	Public WithEvents frmMachiningSequence As System.Windows.Forms.GroupBox
	Public WithEvents _txtMachineDepth_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineTool_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDia_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineOperation_6 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDia_6 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDepth_6 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineTool_6 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineOperation_5 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDia_5 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDepth_5 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineOperation_4 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDia_4 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineTool_5 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDepth_4 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineOperation_3 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDia_3 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDepth_3 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineOperation_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineTool_4 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDia_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDepth_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineOperation_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDepth_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineDia_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineTool_3 As System.Windows.Forms.TextBox
	Public WithEvents _txtMachineOperation_0 As System.Windows.Forms.TextBox
	Public WithEvents _Label_44 As System.Windows.Forms.Label
	Public WithEvents _Label_43 As System.Windows.Forms.Label
	Public WithEvents _Label_42 As System.Windows.Forms.Label
	Public WithEvents _Label_35 As System.Windows.Forms.Label
	Public WithEvents _txtMachineTool_2 As System.Windows.Forms.TextBox
	Public WithEvents _Label_41 As System.Windows.Forms.Label
	Public WithEvents _txtMachineTool_1 As System.Windows.Forms.TextBox
	Public WithEvents _Label_40 As System.Windows.Forms.Label
	Public WithEvents _Label_39 As System.Windows.Forms.Label
	Public WithEvents _Label_37 As System.Windows.Forms.Label
	Public WithEvents _Label_38 As System.Windows.Forms.Label
	Public WithEvents _Label_36 As System.Windows.Forms.Label
	Public WithEvents _Label_34 As System.Windows.Forms.Label
	Public WithEvents PortPlugDetailGroupBox As System.Windows.Forms.GroupBox
	Public WithEvents txtInsertionDepth As System.Windows.Forms.TextBox
	Public WithEvents txtMaxPressure As System.Windows.Forms.TextBox
	Public WithEvents txtPlugHeadHeight As System.Windows.Forms.TextBox
	Public WithEvents _Label_33 As System.Windows.Forms.Label
	Public WithEvents _Label_32 As System.Windows.Forms.Label
	Public WithEvents _Label_30 As System.Windows.Forms.Label
	Public WithEvents txtCavityID As System.Windows.Forms.TextBox
	Public WithEvents CompoundAngle As System.Windows.Forms.GroupBox
	Public WithEvents txtAngleAlpha As System.Windows.Forms.TextBox
	Public WithEvents txtAngleBeta As System.Windows.Forms.TextBox
	Public WithEvents _Label_29 As System.Windows.Forms.Label
	Public WithEvents _Label_28 As System.Windows.Forms.Label
	Public WithEvents _Label_24 As System.Windows.Forms.Label
	Public WithEvents sunCavityGroupBox As System.Windows.Forms.GroupBox
	Public WithEvents txtLSCircleNo As System.Windows.Forms.TextBox
	Public WithEvents txtLSDepth As System.Windows.Forms.TextBox
	Public WithEvents lblLSCircleNumber As System.Windows.Forms.Label
	Public WithEvents lblLSDepth As System.Windows.Forms.Label
	Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Public WithEvents TxtComments As System.Windows.Forms.TextBox
	Public WithEvents framCartidgeValvePortDetail As System.Windows.Forms.GroupBox
	Public WithEvents dataGridNetInfo As System.Windows.Forms.DataGridView
	Friend WithEvents clmPort As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmDia As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmDepth As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmFlow As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmConnType As System.Windows.Forms.DataGridViewComboBoxColumn
	Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmConnCvity As System.Windows.Forms.DataGridViewTextBoxColumn
	Public WithEvents TextOEMName As System.Windows.Forms.TextBox
	Public WithEvents TextCavityType As System.Windows.Forms.TextBox
	Public WithEvents lblPortAppName As System.Windows.Forms.Label
#End Region
End Class
