<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Insert_Construction_Holes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Insert_Construction_Holes))
        Me.gBoxConnect = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkEEDiaOpt = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblFlow = New System.Windows.Forms.Label()
        Me.chkConnectingCavity2 = New System.Windows.Forms.CheckBox()
        Me.cmbPort2 = New System.Windows.Forms.ComboBox()
        Me.chkConnectingCavity1 = New System.Windows.Forms.CheckBox()
        Me.cmbPort1 = New System.Windows.Forms.ComboBox()
        Me.txtType2 = New System.Windows.Forms.TextBox()
        Me.txtFlow2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtType1 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtFlow1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.gBoxCavity = New System.Windows.Forms.GroupBox()
        Me.lblUnit = New System.Windows.Forms.Label()
        Me.txtDrillDia = New System.Windows.Forms.TextBox()
        Me.cmbCavity = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPlugID = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.chkInsertMultiple = New System.Windows.Forms.CheckBox()
        Me.btnContinue = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.gBoxConnect.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gBoxCavity.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'gBoxConnect
        '
        Me.gBoxConnect.Controls.Add(Me.Label3)
        Me.gBoxConnect.Controls.Add(Me.lblFlow)
        Me.gBoxConnect.Controls.Add(Me.chkConnectingCavity2)
        Me.gBoxConnect.Controls.Add(Me.cmbPort2)
        Me.gBoxConnect.Controls.Add(Me.chkConnectingCavity1)
        Me.gBoxConnect.Controls.Add(Me.cmbPort1)
        Me.gBoxConnect.Controls.Add(Me.txtType2)
        Me.gBoxConnect.Controls.Add(Me.txtFlow2)
        Me.gBoxConnect.Controls.Add(Me.Label11)
        Me.gBoxConnect.Controls.Add(Me.txtType1)
        Me.gBoxConnect.Controls.Add(Me.Label5)
        Me.gBoxConnect.Controls.Add(Me.txtFlow1)
        Me.gBoxConnect.Controls.Add(Me.Label4)
        Me.gBoxConnect.Location = New System.Drawing.Point(10, 8)
        Me.gBoxConnect.Name = "gBoxConnect"
        Me.gBoxConnect.Size = New System.Drawing.Size(287, 107)
        Me.gBoxConnect.TabIndex = 0
        Me.gBoxConnect.TabStop = False
        Me.gBoxConnect.Text = "Connect to"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkEEDiaOpt)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 122)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(287, 48)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Energy Efficiency"
        '
        'chkEEDiaOpt
        '
        Me.chkEEDiaOpt.AutoSize = True
        Me.chkEEDiaOpt.Location = New System.Drawing.Point(16, 21)
        Me.chkEEDiaOpt.Name = "chkEEDiaOpt"
        Me.chkEEDiaOpt.Size = New System.Drawing.Size(111, 17)
        Me.chkEEDiaOpt.TabIndex = 0
        Me.chkEEDiaOpt.Text = "Optimize Diameter"
        Me.chkEEDiaOpt.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(212, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Type"
        '
        'lblFlow
        '
        Me.lblFlow.Location = New System.Drawing.Point(139, 17)
        Me.lblFlow.Name = "lblFlow"
        Me.lblFlow.Size = New System.Drawing.Size(70, 13)
        Me.lblFlow.TabIndex = 4
        Me.lblFlow.Text = "Flow (gpm)"
        '
        'chkConnectingCavity2
        '
        Me.chkConnectingCavity2.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkConnectingCavity2.BackColor = System.Drawing.SystemColors.Control
        Me.chkConnectingCavity2.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkConnectingCavity2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkConnectingCavity2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkConnectingCavity2.Image = CType(resources.GetObject("chkConnectingCavity2.Image"), System.Drawing.Image)
        Me.chkConnectingCavity2.Location = New System.Drawing.Point(9, 70)
        Me.chkConnectingCavity2.Name = "chkConnectingCavity2"
        Me.chkConnectingCavity2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkConnectingCavity2.Size = New System.Drawing.Size(30, 30)
        Me.chkConnectingCavity2.TabIndex = 8
        Me.chkConnectingCavity2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkConnectingCavity2.UseVisualStyleBackColor = True
        '
        'cmbPort2
        '
        Me.cmbPort2.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPort2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPort2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPort2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPort2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPort2.Location = New System.Drawing.Point(90, 75)
        Me.cmbPort2.Name = "cmbPort2"
        Me.cmbPort2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPort2.Size = New System.Drawing.Size(42, 21)
        Me.cmbPort2.TabIndex = 10
        '
        'chkConnectingCavity1
        '
        Me.chkConnectingCavity1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkConnectingCavity1.BackColor = System.Drawing.SystemColors.Control
        Me.chkConnectingCavity1.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkConnectingCavity1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkConnectingCavity1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkConnectingCavity1.Image = CType(resources.GetObject("chkConnectingCavity1.Image"), System.Drawing.Image)
        Me.chkConnectingCavity1.Location = New System.Drawing.Point(9, 31)
        Me.chkConnectingCavity1.Name = "chkConnectingCavity1"
        Me.chkConnectingCavity1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkConnectingCavity1.Size = New System.Drawing.Size(30, 30)
        Me.chkConnectingCavity1.TabIndex = 0
        Me.chkConnectingCavity1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkConnectingCavity1.UseVisualStyleBackColor = True
        '
        'cmbPort1
        '
        Me.cmbPort1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPort1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPort1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPort1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPort1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPort1.FormattingEnabled = True
        Me.cmbPort1.Location = New System.Drawing.Point(90, 36)
        Me.cmbPort1.Name = "cmbPort1"
        Me.cmbPort1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPort1.Size = New System.Drawing.Size(42, 21)
        Me.cmbPort1.TabIndex = 3
        '
        'txtType2
        '
        Me.txtType2.BackColor = System.Drawing.SystemColors.Control
        Me.txtType2.Location = New System.Drawing.Point(211, 75)
        Me.txtType2.Name = "txtType2"
        Me.txtType2.ReadOnly = True
        Me.txtType2.Size = New System.Drawing.Size(65, 20)
        Me.txtType2.TabIndex = 13
        '
        'txtFlow2
        '
        Me.txtFlow2.BackColor = System.Drawing.SystemColors.Control
        Me.txtFlow2.Location = New System.Drawing.Point(139, 75)
        Me.txtFlow2.Name = "txtFlow2"
        Me.txtFlow2.ReadOnly = True
        Me.txtFlow2.Size = New System.Drawing.Size(65, 20)
        Me.txtFlow2.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(90, 17)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(26, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Port"
        '
        'txtType1
        '
        Me.txtType1.BackColor = System.Drawing.SystemColors.Control
        Me.txtType1.Location = New System.Drawing.Point(211, 37)
        Me.txtType1.Name = "txtType1"
        Me.txtType1.ReadOnly = True
        Me.txtType1.Size = New System.Drawing.Size(65, 20)
        Me.txtType1.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(43, 79)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(42, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Cavity2"
        '
        'txtFlow1
        '
        Me.txtFlow1.BackColor = System.Drawing.SystemColors.Control
        Me.txtFlow1.Location = New System.Drawing.Point(139, 37)
        Me.txtFlow1.Name = "txtFlow1"
        Me.txtFlow1.ReadOnly = True
        Me.txtFlow1.Size = New System.Drawing.Size(65, 20)
        Me.txtFlow1.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(43, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(42, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Cavity1"
        '
        'gBoxCavity
        '
        Me.gBoxCavity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gBoxCavity.Controls.Add(Me.lblUnit)
        Me.gBoxCavity.Controls.Add(Me.txtDrillDia)
        Me.gBoxCavity.Controls.Add(Me.cmbCavity)
        Me.gBoxCavity.Controls.Add(Me.Label2)
        Me.gBoxCavity.Controls.Add(Me.Label1)
        Me.gBoxCavity.Controls.Add(Me.txtPlugID)
        Me.gBoxCavity.Controls.Add(Me.Label6)
        Me.gBoxCavity.Location = New System.Drawing.Point(10, 177)
        Me.gBoxCavity.Name = "gBoxCavity"
        Me.gBoxCavity.Size = New System.Drawing.Size(287, 106)
        Me.gBoxCavity.TabIndex = 1
        Me.gBoxCavity.TabStop = False
        Me.gBoxCavity.Text = "Construction Port"
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.Location = New System.Drawing.Point(170, 51)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(15, 13)
        Me.lblUnit.TabIndex = 4
        Me.lblUnit.Text = "in"
        '
        'txtDrillDia
        '
        Me.txtDrillDia.BackColor = System.Drawing.SystemColors.Window
        Me.txtDrillDia.Location = New System.Drawing.Point(102, 47)
        Me.txtDrillDia.Name = "txtDrillDia"
        Me.txtDrillDia.Size = New System.Drawing.Size(63, 20)
        Me.txtDrillDia.TabIndex = 3
        '
        'cmbCavity
        '
        Me.cmbCavity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCavity.FormattingEnabled = True
        Me.cmbCavity.Items.AddRange(New Object() {"#4 SAE", "#6 SAE", "#8 SAE"})
        Me.cmbCavity.Location = New System.Drawing.Point(102, 19)
        Me.cmbCavity.Name = "cmbCavity"
        Me.cmbCavity.Size = New System.Drawing.Size(124, 21)
        Me.cmbCavity.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Drill Diameter"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Cavity"
        '
        'txtPlugID
        '
        Me.txtPlugID.AcceptsReturn = True
        Me.txtPlugID.BackColor = System.Drawing.SystemColors.Window
        Me.txtPlugID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPlugID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPlugID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPlugID.Location = New System.Drawing.Point(102, 74)
        Me.txtPlugID.MaxLength = 0
        Me.txtPlugID.Name = "txtPlugID"
        Me.txtPlugID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPlugID.Size = New System.Drawing.Size(63, 20)
        Me.txtPlugID.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(8, 78)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Cavity ID"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"SAE Ports", "Expander Plug"})
        Me.ComboBox1.Location = New System.Drawing.Point(408, 146)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(141, 21)
        Me.ComboBox1.TabIndex = 1
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.Location = New System.Drawing.Point(193, 18)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(67, 20)
        Me.TextBox1.TabIndex = 3
        '
        'chkInsertMultiple
        '
        Me.chkInsertMultiple.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkInsertMultiple.AutoSize = True
        Me.chkInsertMultiple.BackColor = System.Drawing.SystemColors.Control
        Me.chkInsertMultiple.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkInsertMultiple.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInsertMultiple.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInsertMultiple.Location = New System.Drawing.Point(10, 288)
        Me.chkInsertMultiple.Name = "chkInsertMultiple"
        Me.chkInsertMultiple.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkInsertMultiple.Size = New System.Drawing.Size(91, 17)
        Me.chkInsertMultiple.TabIndex = 2
        Me.chkInsertMultiple.Text = "Insert Multiple"
        Me.chkInsertMultiple.UseVisualStyleBackColor = False
        '
        'btnContinue
        '
        Me.btnContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinue.BackColor = System.Drawing.SystemColors.Control
        Me.btnContinue.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnContinue.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnContinue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnContinue.Location = New System.Drawing.Point(143, 315)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnContinue.Size = New System.Drawing.Size(75, 25)
        Me.btnContinue.TabIndex = 3
        Me.btnContinue.Text = "Continue1"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(223, 315)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton3)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Controls.Add(Me.TextBox4)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Location = New System.Drawing.Point(350, 232)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(272, 104)
        Me.GroupBox3.TabIndex = 20
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Use"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(10, 75)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(116, 17)
        Me.RadioButton3.TabIndex = 0
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "Other Drill Diameter"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(193, 74)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(67, 20)
        Me.TextBox4.TabIndex = 3
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(10, 47)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(162, 17)
        Me.RadioButton2.TabIndex = 0
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Recommended Drill Diameter"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(10, 19)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(170, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Cavity Drill Diameter (in Library)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Insert_Construction_Holes
        '
        Me.AcceptButton = Me.btnContinue
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(307, 349)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.btnContinue)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.chkInsertMultiple)
        Me.Controls.Add(Me.gBoxCavity)
        Me.Controls.Add(Me.gBoxConnect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Insert_Construction_Holes"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Insert Construction Port"
        Me.gBoxConnect.ResumeLayout(False)
        Me.gBoxConnect.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gBoxCavity.ResumeLayout(False)
        Me.gBoxCavity.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gBoxConnect As System.Windows.Forms.GroupBox
    Public WithEvents cmbPort1 As System.Windows.Forms.ComboBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents chkConnectingCavity1 As System.Windows.Forms.CheckBox
    Friend WithEvents gBoxCavity As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents cmbCavity As System.Windows.Forms.ComboBox
    Public WithEvents chkInsertMultiple As System.Windows.Forms.CheckBox
    Public WithEvents txtPlugID As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents btnContinue As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtDrillDia As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents lblFlow As System.Windows.Forms.Label
    Public WithEvents chkConnectingCavity2 As System.Windows.Forms.CheckBox
    Public WithEvents cmbPort2 As System.Windows.Forms.ComboBox
    Friend WithEvents txtFlow2 As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtFlow1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblUnit As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtType2 As System.Windows.Forms.TextBox
    Friend WithEvents txtType1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkEEDiaOpt As System.Windows.Forms.CheckBox
End Class
