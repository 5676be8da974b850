<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectCavity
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
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents TxtRotationAngle As System.Windows.Forms.TextBox
	Public WithEvents chkCavity As System.Windows.Forms.CheckBox
	Public WithEvents LblRotationAngle As System.Windows.Forms.Label
	Public WithEvents frameShowPorts As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectCavity))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.chkCavity = New System.Windows.Forms.CheckBox
		Me.lblCavity = New System.Windows.Forms.Label
		Me.frameShowPorts = New System.Windows.Forms.GroupBox
		Me.lblDeg = New System.Windows.Forms.Label
		Me.TxtRotationAngle = New System.Windows.Forms.TextBox
		Me.LblRotationAngle = New System.Windows.Forms.Label
		Me.frameShowPorts.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", CType(8, Single), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(102, 81)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(57, 25)
		Me.cmdOK.TabIndex = 3
		Me.cmdOK.Text = "OK"
		Me.ToolTip1.SetToolTip(Me.cmdOK, "Ok")
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", CType(8, Single), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(169, 81)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.TabIndex = 4
		Me.cmdCancel.Text = "Cancel"
		Me.ToolTip1.SetToolTip(Me.cmdCancel, "Cancel")
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'chkCavity
		'
		Me.chkCavity.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkCavity.BackColor = System.Drawing.SystemColors.Control
		Me.chkCavity.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCavity.Font = New System.Drawing.Font("Arial", CType(8, Single), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkCavity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCavity.Image = CType(resources.GetObject("chkCavity.Image"), System.Drawing.Image)
		Me.chkCavity.Location = New System.Drawing.Point(9, 18)
		Me.chkCavity.Name = "chkCavity"
		Me.chkCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCavity.Size = New System.Drawing.Size(30, 31)
		Me.chkCavity.TabIndex = 1
		Me.chkCavity.TabStop = False
		Me.chkCavity.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.chkCavity, "Select cavity")
		Me.chkCavity.UseVisualStyleBackColor = True
		'
		'lblCavity
		'
		Me.lblCavity.AutoSize = True
		Me.lblCavity.BackColor = System.Drawing.SystemColors.Control
		Me.lblCavity.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCavity.Font = New System.Drawing.Font("Arial", CType(8, Single), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCavity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCavity.Location = New System.Drawing.Point(46, 28)
		Me.lblCavity.Name = "lblCavity"
		Me.lblCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCavity.Size = New System.Drawing.Size(37, 14)
		Me.lblCavity.TabIndex = 2
		Me.lblCavity.Text = "Cavity"
		Me.ToolTip1.SetToolTip(Me.lblCavity, "Select cavity")
		'
		'frameShowPorts
		'
		Me.frameShowPorts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.frameShowPorts.BackColor = System.Drawing.SystemColors.Control
		Me.frameShowPorts.Controls.Add(Me.lblDeg)
		Me.frameShowPorts.Controls.Add(Me.chkCavity)
		Me.frameShowPorts.Controls.Add(Me.TxtRotationAngle)
		Me.frameShowPorts.Controls.Add(Me.LblRotationAngle)
		Me.frameShowPorts.Controls.Add(Me.lblCavity)
		Me.frameShowPorts.Font = New System.Drawing.Font("Arial", CType(8, Single), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frameShowPorts.Location = New System.Drawing.Point(8, 6)
		Me.frameShowPorts.Name = "frameShowPorts"
		Me.frameShowPorts.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frameShowPorts.Size = New System.Drawing.Size(218, 61)
		Me.frameShowPorts.TabIndex = 0
		Me.frameShowPorts.TabStop = False
		Me.frameShowPorts.Text = "Select"
		'
		'lblDeg
		'
		Me.lblDeg.AutoSize = True
		Me.lblDeg.Location = New System.Drawing.Point(143, 66)
		Me.lblDeg.Name = "lblDeg"
		Me.lblDeg.Size = New System.Drawing.Size(51, 14)
		Me.lblDeg.TabIndex = 7
		Me.lblDeg.Text = " Degrees"
		Me.lblDeg.Visible = False
		'
		'TxtRotationAngle
		'
		Me.TxtRotationAngle.AcceptsReturn = True
		Me.TxtRotationAngle.BackColor = System.Drawing.SystemColors.Window
		Me.TxtRotationAngle.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtRotationAngle.Font = New System.Drawing.Font("Arial", CType(8, Single), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxtRotationAngle.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtRotationAngle.Location = New System.Drawing.Point(98, 63)
		Me.TxtRotationAngle.MaxLength = 0
		Me.TxtRotationAngle.Name = "TxtRotationAngle"
		Me.TxtRotationAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtRotationAngle.Size = New System.Drawing.Size(43, 20)
		Me.TxtRotationAngle.TabIndex = 2
		Me.TxtRotationAngle.Text = "90"
		Me.TxtRotationAngle.Visible = False
		'
		'LblRotationAngle
		'
		Me.LblRotationAngle.AutoSize = True
		Me.LblRotationAngle.BackColor = System.Drawing.SystemColors.Control
		Me.LblRotationAngle.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblRotationAngle.Font = New System.Drawing.Font("Arial", CType(8, Single), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblRotationAngle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LblRotationAngle.Location = New System.Drawing.Point(13, 66)
		Me.LblRotationAngle.Name = "LblRotationAngle"
		Me.LblRotationAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblRotationAngle.Size = New System.Drawing.Size(76, 14)
		Me.LblRotationAngle.TabIndex = 6
		Me.LblRotationAngle.Text = "Rotation Angle"
		Me.LblRotationAngle.Visible = False
		'
		'frmSelectCavity
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(233, 120)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.frameShowPorts)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", CType(8, Single), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSelectCavity"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "MDTools: Select Cavity"
		Me.frameShowPorts.ResumeLayout(False)
		Me.frameShowPorts.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents lblCavity As System.Windows.Forms.Label
	Friend WithEvents lblDeg As System.Windows.Forms.Label
#End Region 
End Class
