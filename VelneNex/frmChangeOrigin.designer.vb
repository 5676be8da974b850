<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeOrigin
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdAutoMatic As System.Windows.Forms.Button
	Public WithEvents frmAutomatic As System.Windows.Forms.GroupBox
	Public WithEvents frmManual As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChangeOrigin))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblCavity = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.frmAutomatic = New System.Windows.Forms.GroupBox()
        Me.cmdAutoMatic = New System.Windows.Forms.Button()
        Me.frmManual = New System.Windows.Forms.GroupBox()
        Me.OptOrigin = New System.Windows.Forms.RadioButton()
        Me.TxtOrigin = New System.Windows.Forms.TextBox()
        Me.OptXAxis = New System.Windows.Forms.RadioButton()
        Me.TxtXAxis = New System.Windows.Forms.TextBox()
        Me.OptYAxis = New System.Windows.Forms.RadioButton()
        Me.TxtYAxis = New System.Windows.Forms.TextBox()
        Me.cmdXAxis = New System.Windows.Forms.Button()
        Me.cmdYAxis = New System.Windows.Forms.Button()
        Me.frmAutomatic.SuspendLayout()
        Me.frmManual.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCavity
        '
        Me.lblCavity.AutoSize = True
        Me.lblCavity.BackColor = System.Drawing.SystemColors.Control
        Me.lblCavity.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCavity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCavity.Location = New System.Drawing.Point(43, 25)
        Me.lblCavity.Name = "lblCavity"
        Me.lblCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCavity.Size = New System.Drawing.Size(34, 13)
        Me.lblCavity.TabIndex = 17
        Me.lblCavity.Text = "Origin"
        Me.ToolTip1.SetToolTip(Me.lblCavity, "Select cavity")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(43, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "X-Axis"
        Me.ToolTip1.SetToolTip(Me.Label1, "Select cavity")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(43, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Y-Axis"
        Me.ToolTip1.SetToolTip(Me.Label2, "Select cavity")
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(114, 213)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(33, 213)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmAutomatic
        '
        Me.frmAutomatic.BackColor = System.Drawing.SystemColors.Control
        Me.frmAutomatic.Controls.Add(Me.cmdAutoMatic)
        Me.frmAutomatic.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmAutomatic.Location = New System.Drawing.Point(10, 8)
        Me.frmAutomatic.Name = "frmAutomatic"
        Me.frmAutomatic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmAutomatic.Size = New System.Drawing.Size(178, 57)
        Me.frmAutomatic.TabIndex = 2
        Me.frmAutomatic.TabStop = False
        Me.frmAutomatic.Text = "Automatic"
        '
        'cmdAutoMatic
        '
        Me.cmdAutoMatic.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAutoMatic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAutoMatic.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutoMatic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAutoMatic.Location = New System.Drawing.Point(39, 18)
        Me.cmdAutoMatic.Name = "cmdAutoMatic"
        Me.cmdAutoMatic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAutoMatic.Size = New System.Drawing.Size(100, 28)
        Me.cmdAutoMatic.TabIndex = 0
        Me.cmdAutoMatic.Text = "Shift Origin"
        Me.cmdAutoMatic.UseVisualStyleBackColor = True
        '
        'frmManual
        '
        Me.frmManual.BackColor = System.Drawing.SystemColors.Control
        Me.frmManual.Controls.Add(Me.Label2)
        Me.frmManual.Controls.Add(Me.Label1)
        Me.frmManual.Controls.Add(Me.lblCavity)
        Me.frmManual.Controls.Add(Me.OptOrigin)
        Me.frmManual.Controls.Add(Me.TxtOrigin)
        Me.frmManual.Controls.Add(Me.OptXAxis)
        Me.frmManual.Controls.Add(Me.TxtXAxis)
        Me.frmManual.Controls.Add(Me.OptYAxis)
        Me.frmManual.Controls.Add(Me.TxtYAxis)
        Me.frmManual.Controls.Add(Me.cmdXAxis)
        Me.frmManual.Controls.Add(Me.cmdYAxis)
        Me.frmManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmManual.Location = New System.Drawing.Point(10, 72)
        Me.frmManual.Name = "frmManual"
        Me.frmManual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmManual.Size = New System.Drawing.Size(178, 129)
        Me.frmManual.TabIndex = 3
        Me.frmManual.TabStop = False
        Me.frmManual.Text = "Manual"
        '
        'OptOrigin
        '
        Me.OptOrigin.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptOrigin.BackColor = System.Drawing.SystemColors.Control
        Me.OptOrigin.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptOrigin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptOrigin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptOrigin.Image = CType(resources.GetObject("OptOrigin.Image"), System.Drawing.Image)
        Me.OptOrigin.Location = New System.Drawing.Point(9, 18)
        Me.OptOrigin.Name = "OptOrigin"
        Me.OptOrigin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptOrigin.Size = New System.Drawing.Size(30, 30)
        Me.OptOrigin.TabIndex = 0
        Me.OptOrigin.TabStop = True
        Me.OptOrigin.UseVisualStyleBackColor = True
        '
        'TxtOrigin
        '
        Me.TxtOrigin.AcceptsReturn = True
        Me.TxtOrigin.BackColor = System.Drawing.SystemColors.Control
        Me.TxtOrigin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtOrigin.Enabled = False
        Me.TxtOrigin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtOrigin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtOrigin.Location = New System.Drawing.Point(87, 22)
        Me.TxtOrigin.MaxLength = 0
        Me.TxtOrigin.Name = "TxtOrigin"
        Me.TxtOrigin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtOrigin.Size = New System.Drawing.Size(80, 20)
        Me.TxtOrigin.TabIndex = 1
        '
        'OptXAxis
        '
        Me.OptXAxis.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptXAxis.BackColor = System.Drawing.SystemColors.Control
        Me.OptXAxis.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptXAxis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptXAxis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptXAxis.Image = CType(resources.GetObject("OptXAxis.Image"), System.Drawing.Image)
        Me.OptXAxis.Location = New System.Drawing.Point(9, 53)
        Me.OptXAxis.Name = "OptXAxis"
        Me.OptXAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptXAxis.Size = New System.Drawing.Size(30, 30)
        Me.OptXAxis.TabIndex = 2
        Me.OptXAxis.TabStop = True
        Me.OptXAxis.UseVisualStyleBackColor = True
        '
        'TxtXAxis
        '
        Me.TxtXAxis.AcceptsReturn = True
        Me.TxtXAxis.BackColor = System.Drawing.SystemColors.Control
        Me.TxtXAxis.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtXAxis.Enabled = False
        Me.TxtXAxis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtXAxis.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtXAxis.Location = New System.Drawing.Point(87, 57)
        Me.TxtXAxis.MaxLength = 0
        Me.TxtXAxis.Name = "TxtXAxis"
        Me.TxtXAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtXAxis.Size = New System.Drawing.Size(47, 20)
        Me.TxtXAxis.TabIndex = 3
        '
        'OptYAxis
        '
        Me.OptYAxis.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptYAxis.BackColor = System.Drawing.SystemColors.Control
        Me.OptYAxis.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptYAxis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptYAxis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptYAxis.Image = CType(resources.GetObject("OptYAxis.Image"), System.Drawing.Image)
        Me.OptYAxis.Location = New System.Drawing.Point(9, 88)
        Me.OptYAxis.Name = "OptYAxis"
        Me.OptYAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptYAxis.Size = New System.Drawing.Size(30, 30)
        Me.OptYAxis.TabIndex = 5
        Me.OptYAxis.TabStop = True
        Me.OptYAxis.UseVisualStyleBackColor = True
        '
        'TxtYAxis
        '
        Me.TxtYAxis.AcceptsReturn = True
        Me.TxtYAxis.BackColor = System.Drawing.SystemColors.Control
        Me.TxtYAxis.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtYAxis.Enabled = False
        Me.TxtYAxis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtYAxis.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtYAxis.Location = New System.Drawing.Point(87, 92)
        Me.TxtYAxis.MaxLength = 0
        Me.TxtYAxis.Name = "TxtYAxis"
        Me.TxtYAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtYAxis.Size = New System.Drawing.Size(47, 20)
        Me.TxtYAxis.TabIndex = 6
        '
        'cmdXAxis
        '
        Me.cmdXAxis.BackColor = System.Drawing.SystemColors.Control
        Me.cmdXAxis.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdXAxis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdXAxis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdXAxis.Image = CType(resources.GetObject("cmdXAxis.Image"), System.Drawing.Image)
        Me.cmdXAxis.Location = New System.Drawing.Point(140, 53)
        Me.cmdXAxis.Name = "cmdXAxis"
        Me.cmdXAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdXAxis.Size = New System.Drawing.Size(28, 28)
        Me.cmdXAxis.TabIndex = 4
        Me.cmdXAxis.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdXAxis.UseVisualStyleBackColor = True
        '
        'cmdYAxis
        '
        Me.cmdYAxis.BackColor = System.Drawing.SystemColors.Control
        Me.cmdYAxis.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdYAxis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdYAxis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdYAxis.Image = CType(resources.GetObject("cmdYAxis.Image"), System.Drawing.Image)
        Me.cmdYAxis.Location = New System.Drawing.Point(140, 88)
        Me.cmdYAxis.Name = "cmdYAxis"
        Me.cmdYAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdYAxis.Size = New System.Drawing.Size(28, 28)
        Me.cmdYAxis.TabIndex = 7
        Me.cmdYAxis.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdYAxis.UseVisualStyleBackColor = True
        '
        'frmChangeOrigin
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(198, 247)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.frmAutomatic)
        Me.Controls.Add(Me.frmManual)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangeOrigin"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Change Origin"
        Me.frmAutomatic.ResumeLayout(False)
        Me.frmManual.ResumeLayout(False)
        Me.frmManual.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents OptOrigin As System.Windows.Forms.RadioButton
	Public WithEvents TxtOrigin As System.Windows.Forms.TextBox
	Public WithEvents OptXAxis As System.Windows.Forms.RadioButton
	Public WithEvents TxtXAxis As System.Windows.Forms.TextBox
	Public WithEvents OptYAxis As System.Windows.Forms.RadioButton
	Public WithEvents TxtYAxis As System.Windows.Forms.TextBox
	Public WithEvents cmdXAxis As System.Windows.Forms.Button
	Public WithEvents cmdYAxis As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblCavity As System.Windows.Forms.Label
#End Region
End Class
