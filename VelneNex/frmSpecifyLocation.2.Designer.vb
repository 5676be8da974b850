Partial Class frmSpecifyLocation
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSpecifyLocation))
		Me.optWithTip = New System.Windows.Forms.RadioButton
		Me.optWithSide = New System.Windows.Forms.RadioButton
		Me.ChkFlipSide = New System.Windows.Forms.CheckBox
		Me.chkQdFlip = New System.Windows.Forms.CheckBox
		Me.optQD = New System.Windows.Forms.RadioButton
		Me.optCC = New System.Windows.Forms.RadioButton
		Me.chkSlectface = New System.Windows.Forms.CheckBox
		Me.cmdRotate = New System.Windows.Forms.Button
		Me.frmWallThicknesswith = New System.Windows.Forms.GroupBox
		Me.chkWallThciknessCavity1 = New System.Windows.Forms.CheckBox
		Me.txtWallThickness = New System.Windows.Forms.TextBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.frmConnectingCavities = New System.Windows.Forms.GroupBox
		Me.txtDrillDiameter = New System.Windows.Forms.TextBox
		Me.ComboConnectingCavity1Port = New System.Windows.Forms.ComboBox
		Me.chkConnectingCavity2 = New System.Windows.Forms.CheckBox
		Me.ComboConnectingCavity2Port = New System.Windows.Forms.ComboBox
		Me.chkConnectingCavity1 = New System.Windows.Forms.CheckBox
		Me.Label21 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.chkEEDiaOpt = New System.Windows.Forms.CheckBox
		Me.chkEEDepthOpt = New System.Windows.Forms.CheckBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.frameLocation = New System.Windows.Forms.GroupBox
		Me.FrmScroll = New System.Windows.Forms.GroupBox
		Me.txtYVal = New System.Windows.Forms.TextBox
		Me.txtXVal = New System.Windows.Forms.TextBox
		Me.Picture1 = New System.Windows.Forms.PictureBox
		Me.scrY = New System.Windows.Forms.HScrollBar
		Me.scrX = New System.Windows.Forms.HScrollBar
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.chkRef2Direction = New System.Windows.Forms.CheckBox
		Me.chkSelectReferenceY = New System.Windows.Forms.CheckBox
		Me.chkRef1Direction = New System.Windows.Forms.CheckBox
		Me.chkSelectReferenceX = New System.Windows.Forms.CheckBox
		Me.frmRotate = New System.Windows.Forms.GroupBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.frmWallThicknesswith.SuspendLayout()
		Me.frmConnectingCavities.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.frameLocation.SuspendLayout()
		Me.FrmScroll.SuspendLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.frmRotate.SuspendLayout()
		Me.SuspendLayout()
		'
		'optWithTip
		'
		Me.optWithTip.Appearance = System.Windows.Forms.Appearance.Button
		Me.optWithTip.BackColor = System.Drawing.SystemColors.Control
		Me.optWithTip.Cursor = System.Windows.Forms.Cursors.Default
		Me.optWithTip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optWithTip.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optWithTip.Image = CType(resources.GetObject("optWithTip.Image"), System.Drawing.Image)
		Me.optWithTip.Location = New System.Drawing.Point(93, 18)
		Me.optWithTip.Name = "optWithTip"
		Me.optWithTip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optWithTip.Size = New System.Drawing.Size(28, 28)
		Me.optWithTip.TabIndex = 1
		Me.optWithTip.TabStop = True
		Me.optWithTip.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.optWithTip, "Locate below cavity tip")
		Me.optWithTip.UseVisualStyleBackColor = True
		'
		'optWithSide
		'
		Me.optWithSide.Appearance = System.Windows.Forms.Appearance.Button
		Me.optWithSide.BackColor = System.Drawing.SystemColors.Control
		Me.optWithSide.Cursor = System.Windows.Forms.Cursors.Default
		Me.optWithSide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optWithSide.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optWithSide.Image = CType(resources.GetObject("optWithSide.Image"), System.Drawing.Image)
		Me.optWithSide.Location = New System.Drawing.Point(126, 18)
		Me.optWithSide.Name = "optWithSide"
		Me.optWithSide.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optWithSide.Size = New System.Drawing.Size(28, 28)
		Me.optWithSide.TabIndex = 2
		Me.optWithSide.TabStop = True
		Me.optWithSide.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.optWithSide, "Move to side")
		Me.optWithSide.UseVisualStyleBackColor = True
		'
		'ChkFlipSide
		'
		Me.ChkFlipSide.Appearance = System.Windows.Forms.Appearance.Button
		Me.ChkFlipSide.BackColor = System.Drawing.SystemColors.Control
		Me.ChkFlipSide.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkFlipSide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkFlipSide.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkFlipSide.Image = CType(resources.GetObject("ChkFlipSide.Image"), System.Drawing.Image)
		Me.ChkFlipSide.Location = New System.Drawing.Point(159, 18)
		Me.ChkFlipSide.Name = "ChkFlipSide"
		Me.ChkFlipSide.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkFlipSide.Size = New System.Drawing.Size(28, 28)
		Me.ChkFlipSide.TabIndex = 3
		Me.ChkFlipSide.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.ChkFlipSide, "Flip side")
		Me.ChkFlipSide.UseVisualStyleBackColor = True
		'
		'chkQdFlip
		'
		Me.chkQdFlip.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkQdFlip.BackColor = System.Drawing.SystemColors.Control
		Me.chkQdFlip.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkQdFlip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkQdFlip.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkQdFlip.Image = CType(resources.GetObject("chkQdFlip.Image"), System.Drawing.Image)
		Me.chkQdFlip.Location = New System.Drawing.Point(281, 18)
		Me.chkQdFlip.Name = "chkQdFlip"
		Me.chkQdFlip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkQdFlip.Size = New System.Drawing.Size(28, 28)
		Me.chkQdFlip.TabIndex = 4
		Me.chkQdFlip.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.chkQdFlip, "Flip side")
		Me.chkQdFlip.UseVisualStyleBackColor = True
		'
		'optQD
		'
		Me.optQD.Appearance = System.Windows.Forms.Appearance.Button
		Me.optQD.BackColor = System.Drawing.SystemColors.Control
		Me.optQD.Cursor = System.Windows.Forms.Cursors.Default
		Me.optQD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optQD.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optQD.Image = CType(resources.GetObject("optQD.Image"), System.Drawing.Image)
		Me.optQD.Location = New System.Drawing.Point(248, 18)
		Me.optQD.Name = "optQD"
		Me.optQD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optQD.Size = New System.Drawing.Size(28, 28)
		Me.optQD.TabIndex = 3
		Me.optQD.TabStop = True
		Me.optQD.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.optQD, "Relocate to side")
		Me.optQD.UseVisualStyleBackColor = True
		'
		'optCC
		'
		Me.optCC.Appearance = System.Windows.Forms.Appearance.Button
		Me.optCC.BackColor = System.Drawing.SystemColors.Control
		Me.optCC.Cursor = System.Windows.Forms.Cursors.Default
		Me.optCC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optCC.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optCC.Image = CType(resources.GetObject("optCC.Image"), System.Drawing.Image)
		Me.optCC.Location = New System.Drawing.Point(214, 18)
		Me.optCC.Name = "optCC"
		Me.optCC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optCC.Size = New System.Drawing.Size(28, 28)
		Me.optCC.TabIndex = 2
		Me.optCC.TabStop = True
		Me.optCC.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.optCC, "Relocate to center")
		Me.optCC.UseVisualStyleBackColor = True
		'
		'chkSlectface
		'
		Me.chkSlectface.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkSlectface.BackColor = System.Drawing.SystemColors.Control
		Me.chkSlectface.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkSlectface.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSlectface.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSlectface.Image = CType(resources.GetObject("chkSlectface.Image"), System.Drawing.Image)
		Me.chkSlectface.Location = New System.Drawing.Point(9, 39)
		Me.chkSlectface.Name = "chkSlectface"
		Me.chkSlectface.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkSlectface.Size = New System.Drawing.Size(30, 30)
		Me.chkSlectface.TabIndex = 0
		Me.chkSlectface.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkSlectface.UseVisualStyleBackColor = True
		'
		'cmdRotate
		'
		Me.cmdRotate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRotate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRotate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRotate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRotate.Image = CType(resources.GetObject("cmdRotate.Image"), System.Drawing.Image)
		Me.cmdRotate.Location = New System.Drawing.Point(10, 26)
		Me.cmdRotate.Name = "cmdRotate"
		Me.cmdRotate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRotate.Size = New System.Drawing.Size(28, 28)
		Me.cmdRotate.TabIndex = 0
		Me.cmdRotate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdRotate.UseVisualStyleBackColor = True
		'
		'frmWallThicknesswith
		'
		Me.frmWallThicknesswith.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.frmWallThicknesswith.BackColor = System.Drawing.SystemColors.Control
		Me.frmWallThicknesswith.Controls.Add(Me.optWithTip)
		Me.frmWallThicknesswith.Controls.Add(Me.optWithSide)
		Me.frmWallThicknesswith.Controls.Add(Me.ChkFlipSide)
		Me.frmWallThicknesswith.Controls.Add(Me.chkWallThciknessCavity1)
		Me.frmWallThicknesswith.Controls.Add(Me.txtWallThickness)
		Me.frmWallThicknesswith.Controls.Add(Me.Label8)
		Me.frmWallThicknesswith.Controls.Add(Me.Label7)
		Me.frmWallThicknesswith.Enabled = False
		Me.frmWallThicknesswith.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmWallThicknesswith.Location = New System.Drawing.Point(10, 305)
		Me.frmWallThicknesswith.Name = "frmWallThicknesswith"
		Me.frmWallThicknesswith.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmWallThicknesswith.Size = New System.Drawing.Size(319, 65)
		Me.frmWallThicknesswith.TabIndex = 4
		Me.frmWallThicknesswith.TabStop = False
		Me.frmWallThicknesswith.Text = "With minimum wall thickness"
		'
		'chkWallThciknessCavity1
		'
		Me.chkWallThciknessCavity1.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkWallThciknessCavity1.BackColor = System.Drawing.SystemColors.Control
		Me.chkWallThciknessCavity1.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkWallThciknessCavity1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWallThciknessCavity1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWallThciknessCavity1.Image = CType(resources.GetObject("chkWallThciknessCavity1.Image"), System.Drawing.Image)
		Me.chkWallThciknessCavity1.Location = New System.Drawing.Point(9, 18)
		Me.chkWallThciknessCavity1.Name = "chkWallThciknessCavity1"
		Me.chkWallThciknessCavity1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkWallThciknessCavity1.Size = New System.Drawing.Size(28, 28)
		Me.chkWallThciknessCavity1.TabIndex = 0
		Me.chkWallThciknessCavity1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkWallThciknessCavity1.UseVisualStyleBackColor = True
		'
		'txtWallThickness
		'
		Me.txtWallThickness.AcceptsReturn = True
		Me.txtWallThickness.BackColor = System.Drawing.SystemColors.Window
		Me.txtWallThickness.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtWallThickness.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtWallThickness.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtWallThickness.Location = New System.Drawing.Point(230, 33)
		Me.txtWallThickness.MaxLength = 0
		Me.txtWallThickness.Name = "txtWallThickness"
		Me.txtWallThickness.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtWallThickness.ShortcutsEnabled = False
		Me.txtWallThickness.Size = New System.Drawing.Size(78, 20)
		Me.txtWallThickness.TabIndex = 4
		Me.txtWallThickness.Text = "0.25"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(39, 25)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(36, 13)
		Me.Label8.TabIndex = 6
		Me.Label8.Text = "Cavity"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(227, 17)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(80, 13)
		Me.Label7.TabIndex = 5
		Me.Label7.Text = "Wall Thickness"
		'
		'frmConnectingCavities
		'
		Me.frmConnectingCavities.BackColor = System.Drawing.SystemColors.Control
		Me.frmConnectingCavities.Controls.Add(Me.chkQdFlip)
		Me.frmConnectingCavities.Controls.Add(Me.optQD)
		Me.frmConnectingCavities.Controls.Add(Me.optCC)
		Me.frmConnectingCavities.Controls.Add(Me.txtDrillDiameter)
		Me.frmConnectingCavities.Controls.Add(Me.ComboConnectingCavity1Port)
		Me.frmConnectingCavities.Controls.Add(Me.chkConnectingCavity2)
		Me.frmConnectingCavities.Controls.Add(Me.ComboConnectingCavity2Port)
		Me.frmConnectingCavities.Controls.Add(Me.chkConnectingCavity1)
		Me.frmConnectingCavities.Controls.Add(Me.Label21)
		Me.frmConnectingCavities.Controls.Add(Me.Label11)
		Me.frmConnectingCavities.Controls.Add(Me.Label10)
		Me.frmConnectingCavities.Controls.Add(Me.Label2)
		Me.frmConnectingCavities.Controls.Add(Me.Label4)
		Me.frmConnectingCavities.Enabled = False
		Me.frmConnectingCavities.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmConnectingCavities.Location = New System.Drawing.Point(10, 149)
		Me.frmConnectingCavities.Name = "frmConnectingCavities"
		Me.frmConnectingCavities.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmConnectingCavities.Size = New System.Drawing.Size(319, 98)
		Me.frmConnectingCavities.TabIndex = 3
		Me.frmConnectingCavities.TabStop = False
		Me.frmConnectingCavities.Text = "Connect cavity to"
		'
		'txtDrillDiameter
		'
		Me.txtDrillDiameter.AcceptsReturn = True
		Me.txtDrillDiameter.BackColor = System.Drawing.SystemColors.Window
		Me.txtDrillDiameter.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDrillDiameter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDrillDiameter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDrillDiameter.Location = New System.Drawing.Point(215, 66)
		Me.txtDrillDiameter.MaxLength = 0
		Me.txtDrillDiameter.Name = "txtDrillDiameter"
		Me.txtDrillDiameter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDrillDiameter.Size = New System.Drawing.Size(78, 20)
		Me.txtDrillDiameter.TabIndex = 7
		Me.txtDrillDiameter.Text = "0"
		'
		'ComboConnectingCavity1Port
		'
		Me.ComboConnectingCavity1Port.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConnectingCavity1Port.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConnectingCavity1Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboConnectingCavity1Port.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ComboConnectingCavity1Port.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConnectingCavity1Port.Location = New System.Drawing.Point(133, 22)
		Me.ComboConnectingCavity1Port.Name = "ComboConnectingCavity1Port"
		Me.ComboConnectingCavity1Port.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConnectingCavity1Port.Size = New System.Drawing.Size(55, 21)
		Me.ComboConnectingCavity1Port.TabIndex = 1
		'
		'chkConnectingCavity2
		'
		Me.chkConnectingCavity2.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkConnectingCavity2.BackColor = System.Drawing.SystemColors.Control
		Me.chkConnectingCavity2.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkConnectingCavity2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkConnectingCavity2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkConnectingCavity2.Image = CType(resources.GetObject("chkConnectingCavity2.Image"), System.Drawing.Image)
		Me.chkConnectingCavity2.Location = New System.Drawing.Point(9, 51)
		Me.chkConnectingCavity2.Name = "chkConnectingCavity2"
		Me.chkConnectingCavity2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkConnectingCavity2.Size = New System.Drawing.Size(28, 28)
		Me.chkConnectingCavity2.TabIndex = 5
		Me.chkConnectingCavity2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkConnectingCavity2.UseVisualStyleBackColor = True
		'
		'ComboConnectingCavity2Port
		'
		Me.ComboConnectingCavity2Port.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConnectingCavity2Port.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConnectingCavity2Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboConnectingCavity2Port.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ComboConnectingCavity2Port.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConnectingCavity2Port.Location = New System.Drawing.Point(133, 55)
		Me.ComboConnectingCavity2Port.Name = "ComboConnectingCavity2Port"
		Me.ComboConnectingCavity2Port.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConnectingCavity2Port.Size = New System.Drawing.Size(55, 21)
		Me.ComboConnectingCavity2Port.TabIndex = 6
		'
		'chkConnectingCavity1
		'
		Me.chkConnectingCavity1.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkConnectingCavity1.BackColor = System.Drawing.SystemColors.Control
		Me.chkConnectingCavity1.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkConnectingCavity1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkConnectingCavity1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkConnectingCavity1.Image = CType(resources.GetObject("chkConnectingCavity1.Image"), System.Drawing.Image)
		Me.chkConnectingCavity1.Location = New System.Drawing.Point(9, 18)
		Me.chkConnectingCavity1.Name = "chkConnectingCavity1"
		Me.chkConnectingCavity1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkConnectingCavity1.Size = New System.Drawing.Size(28, 28)
		Me.chkConnectingCavity1.TabIndex = 0
		Me.chkConnectingCavity1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkConnectingCavity1.UseVisualStyleBackColor = True
		'
		'Label21
		'
		Me.Label21.AutoSize = True
		Me.Label21.BackColor = System.Drawing.SystemColors.Control
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label21.Location = New System.Drawing.Point(212, 50)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(69, 13)
		Me.Label21.TabIndex = 12
		Me.Label21.Text = "Drill Diameter"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(104, 25)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(26, 13)
		Me.Label11.TabIndex = 9
		Me.Label11.Text = "Port"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(41, 58)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(42, 13)
		Me.Label10.TabIndex = 10
		Me.Label10.Text = "Cavity2"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(104, 58)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(26, 13)
		Me.Label2.TabIndex = 11
		Me.Label2.Text = "Port"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(41, 25)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(42, 13)
		Me.Label4.TabIndex = 8
		Me.Label4.Text = "Cavity1"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.chkEEDiaOpt)
		Me.GroupBox1.Controls.Add(Me.chkEEDepthOpt)
		Me.GroupBox1.Location = New System.Drawing.Point(10, 254)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(320, 44)
		Me.GroupBox1.TabIndex = 16
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Energy Efficiency"
		'
		'chkEEDiaOpt
		'
		Me.chkEEDiaOpt.AutoSize = True
		Me.chkEEDiaOpt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEEDiaOpt.Location = New System.Drawing.Point(10, 17)
		Me.chkEEDiaOpt.Name = "chkEEDiaOpt"
		Me.chkEEDiaOpt.Size = New System.Drawing.Size(112, 18)
		Me.chkEEDiaOpt.TabIndex = 14
		Me.chkEEDiaOpt.Text = "Optimize Diameter"
		Me.chkEEDiaOpt.UseVisualStyleBackColor = True
		'
		'chkEEDepthOpt
		'
		Me.chkEEDepthOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkEEDepthOpt.AutoSize = True
		Me.chkEEDepthOpt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEEDepthOpt.Location = New System.Drawing.Point(218, 19)
		Me.chkEEDepthOpt.Name = "chkEEDepthOpt"
		Me.chkEEDepthOpt.Size = New System.Drawing.Size(98, 18)
		Me.chkEEDepthOpt.TabIndex = 14
		Me.chkEEDepthOpt.Text = "Optimize Depth"
		Me.chkEEDepthOpt.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Enabled = False
		Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(175, 382)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(75, 25)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(255, 382)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'frameLocation
		'
		Me.frameLocation.BackColor = System.Drawing.SystemColors.Control
		Me.frameLocation.Controls.Add(Me.FrmScroll)
		Me.frameLocation.Controls.Add(Me.chkRef2Direction)
		Me.frameLocation.Controls.Add(Me.chkSelectReferenceY)
		Me.frameLocation.Controls.Add(Me.chkRef1Direction)
		Me.frameLocation.Controls.Add(Me.chkSelectReferenceX)
		Me.frameLocation.Controls.Add(Me.chkSlectface)
		Me.frameLocation.Controls.Add(Me.frmRotate)
		Me.frameLocation.Controls.Add(Me.Label9)
		Me.frameLocation.Controls.Add(Me.Label3)
		Me.frameLocation.Controls.Add(Me.Label5)
		Me.frameLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frameLocation.Location = New System.Drawing.Point(10, 8)
		Me.frameLocation.Name = "frameLocation"
		Me.frameLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frameLocation.Size = New System.Drawing.Size(319, 134)
		Me.frameLocation.TabIndex = 2
		Me.frameLocation.TabStop = False
		Me.frameLocation.Text = "Face And Location"
		'
		'FrmScroll
		'
		Me.FrmScroll.BackColor = System.Drawing.SystemColors.Control
		Me.FrmScroll.Controls.Add(Me.txtYVal)
		Me.FrmScroll.Controls.Add(Me.txtXVal)
		Me.FrmScroll.Controls.Add(Me.Picture1)
		Me.FrmScroll.Controls.Add(Me.scrY)
		Me.FrmScroll.Controls.Add(Me.scrX)
		Me.FrmScroll.Controls.Add(Me.Label1)
		Me.FrmScroll.Controls.Add(Me.Label6)
		Me.FrmScroll.Enabled = False
		Me.FrmScroll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrmScroll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrmScroll.Location = New System.Drawing.Point(123, 13)
		Me.FrmScroll.Name = "FrmScroll"
		Me.FrmScroll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrmScroll.Size = New System.Drawing.Size(185, 77)
		Me.FrmScroll.TabIndex = 6
		Me.FrmScroll.TabStop = False
		'
		'txtYVal
		'
		Me.txtYVal.AcceptsReturn = True
		Me.txtYVal.BackColor = System.Drawing.SystemColors.Window
		Me.txtYVal.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtYVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtYVal.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtYVal.Location = New System.Drawing.Point(95, 46)
		Me.txtYVal.MaxLength = 0
		Me.txtYVal.Name = "txtYVal"
		Me.txtYVal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtYVal.Size = New System.Drawing.Size(65, 20)
		Me.txtYVal.TabIndex = 1
		Me.txtYVal.Text = "0"
		'
		'txtXVal
		'
		Me.txtXVal.AcceptsReturn = True
		Me.txtXVal.BackColor = System.Drawing.SystemColors.Window
		Me.txtXVal.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtXVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtXVal.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtXVal.Location = New System.Drawing.Point(95, 18)
		Me.txtXVal.MaxLength = 0
		Me.txtXVal.Name = "txtXVal"
		Me.txtXVal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtXVal.Size = New System.Drawing.Size(65, 20)
		Me.txtXVal.TabIndex = 0
		Me.txtXVal.Text = "0"
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Window
		Me.Picture1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(6, 12)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(56, 58)
		Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.Picture1.TabIndex = 42
		Me.Picture1.TabStop = False
		'
		'scrY
		'
		Me.scrY.Cursor = System.Windows.Forms.Cursors.Default
		Me.scrY.LargeChange = 1
		Me.scrY.Location = New System.Drawing.Point(79, 45)
		Me.scrY.Maximum = 30000
		Me.scrY.Minimum = -30000
		Me.scrY.Name = "scrY"
		Me.scrY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.scrY.Size = New System.Drawing.Size(95, 21)
		Me.scrY.TabIndex = 5
		'
		'scrX
		'
		Me.scrX.Cursor = System.Windows.Forms.Cursors.Default
		Me.scrX.LargeChange = 1
		Me.scrX.Location = New System.Drawing.Point(79, 17)
		Me.scrX.Maximum = 30000
		Me.scrX.Minimum = -30000
		Me.scrX.Name = "scrX"
		Me.scrX.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.scrX.Size = New System.Drawing.Size(95, 21)
		Me.scrX.TabIndex = 3
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(67, 20)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(17, 13)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "X "
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(67, 49)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(14, 13)
		Me.Label6.TabIndex = 4
		Me.Label6.Text = "Y"
		'
		'chkRef2Direction
		'
		Me.chkRef2Direction.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkRef2Direction.BackColor = System.Drawing.SystemColors.Control
		Me.chkRef2Direction.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRef2Direction.Enabled = False
		Me.chkRef2Direction.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRef2Direction.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRef2Direction.Image = CType(resources.GetObject("chkRef2Direction.Image"), System.Drawing.Image)
		Me.chkRef2Direction.Location = New System.Drawing.Point(218, 95)
		Me.chkRef2Direction.Name = "chkRef2Direction"
		Me.chkRef2Direction.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRef2Direction.Size = New System.Drawing.Size(28, 28)
		Me.chkRef2Direction.TabIndex = 5
		Me.chkRef2Direction.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.chkRef2Direction, "Flip direction")
		Me.chkRef2Direction.UseVisualStyleBackColor = True
		'
		'chkSelectReferenceY
		'
		Me.chkSelectReferenceY.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkSelectReferenceY.BackColor = System.Drawing.SystemColors.Control
		Me.chkSelectReferenceY.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkSelectReferenceY.Enabled = False
		Me.chkSelectReferenceY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSelectReferenceY.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSelectReferenceY.Image = CType(resources.GetObject("chkSelectReferenceY.Image"), System.Drawing.Image)
		Me.chkSelectReferenceY.Location = New System.Drawing.Point(185, 95)
		Me.chkSelectReferenceY.Name = "chkSelectReferenceY"
		Me.chkSelectReferenceY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkSelectReferenceY.Size = New System.Drawing.Size(28, 28)
		Me.chkSelectReferenceY.TabIndex = 4
		Me.chkSelectReferenceY.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkSelectReferenceY.UseVisualStyleBackColor = True
		'
		'chkRef1Direction
		'
		Me.chkRef1Direction.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkRef1Direction.BackColor = System.Drawing.SystemColors.Control
		Me.chkRef1Direction.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRef1Direction.Enabled = False
		Me.chkRef1Direction.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRef1Direction.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRef1Direction.Image = CType(resources.GetObject("chkRef1Direction.Image"), System.Drawing.Image)
		Me.chkRef1Direction.Location = New System.Drawing.Point(42, 95)
		Me.chkRef1Direction.Name = "chkRef1Direction"
		Me.chkRef1Direction.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRef1Direction.Size = New System.Drawing.Size(28, 28)
		Me.chkRef1Direction.TabIndex = 3
		Me.chkRef1Direction.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.chkRef1Direction, "Flip direction")
		Me.chkRef1Direction.UseVisualStyleBackColor = True
		'
		'chkSelectReferenceX
		'
		Me.chkSelectReferenceX.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkSelectReferenceX.BackColor = System.Drawing.SystemColors.Control
		Me.chkSelectReferenceX.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkSelectReferenceX.Enabled = False
		Me.chkSelectReferenceX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSelectReferenceX.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSelectReferenceX.Image = CType(resources.GetObject("chkSelectReferenceX.Image"), System.Drawing.Image)
		Me.chkSelectReferenceX.Location = New System.Drawing.Point(9, 95)
		Me.chkSelectReferenceX.Name = "chkSelectReferenceX"
		Me.chkSelectReferenceX.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkSelectReferenceX.Size = New System.Drawing.Size(28, 28)
		Me.chkSelectReferenceX.TabIndex = 2
		Me.chkSelectReferenceX.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkSelectReferenceX.UseVisualStyleBackColor = True
		'
		'frmRotate
		'
		Me.frmRotate.BackColor = System.Drawing.SystemColors.Control
		Me.frmRotate.Controls.Add(Me.cmdRotate)
		Me.frmRotate.Enabled = False
		Me.frmRotate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmRotate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmRotate.Location = New System.Drawing.Point(76, 13)
		Me.frmRotate.Name = "frmRotate"
		Me.frmRotate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmRotate.Size = New System.Drawing.Size(48, 77)
		Me.frmRotate.TabIndex = 1
		Me.frmRotate.TabStop = False
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Enabled = False
		Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(249, 103)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(63, 13)
		Me.Label9.TabIndex = 8
		Me.Label9.Text = "Reference2"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Enabled = False
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(73, 103)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(63, 13)
		Me.Label3.TabIndex = 7
		Me.Label3.Text = "Reference1"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(42, 49)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(31, 13)
		Me.Label5.TabIndex = 9
		Me.Label5.Text = "Face"
		'
		'frmSpecifyLocation
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(339, 416)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.frmWallThicknesswith)
		Me.Controls.Add(Me.frmConnectingCavities)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.frameLocation)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSpecifyLocation"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Specify Cavity Location"
		Me.frmWallThicknesswith.ResumeLayout(False)
		Me.frmWallThicknesswith.PerformLayout()
		Me.frmConnectingCavities.ResumeLayout(False)
		Me.frmConnectingCavities.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.frameLocation.ResumeLayout(False)
		Me.frameLocation.PerformLayout()
		Me.FrmScroll.ResumeLayout(False)
		Me.FrmScroll.PerformLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.frmRotate.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
