<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSelectMultipleCavities
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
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
	Public WithEvents ChkSelectFP As System.Windows.Forms.CheckBox
	Public WithEvents ListCavity As System.Windows.Forms.ListBox
	Public WithEvents chkCavity As System.Windows.Forms.CheckBox
	Public WithEvents lblCavity As System.Windows.Forms.Label
	Public WithEvents frameShowPorts As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectMultipleCavities))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ChkSelectFP = New System.Windows.Forms.CheckBox
		Me.ListCavity = New System.Windows.Forms.ListBox
		Me.chkCavity = New System.Windows.Forms.CheckBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.frameShowPorts = New System.Windows.Forms.GroupBox
		Me.btnClearSelection = New System.Windows.Forms.Button
		Me.lblCavity = New System.Windows.Forms.Label
		Me.frameShowPorts.SuspendLayout()
		Me.SuspendLayout()
		'
		'ChkSelectFP
		'
		Me.ChkSelectFP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.ChkSelectFP.AutoSize = True
		Me.ChkSelectFP.BackColor = System.Drawing.SystemColors.Control
		Me.ChkSelectFP.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkSelectFP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkSelectFP.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkSelectFP.Location = New System.Drawing.Point(11, 139)
		Me.ChkSelectFP.Name = "ChkSelectFP"
		Me.ChkSelectFP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkSelectFP.Size = New System.Drawing.Size(150, 17)
		Me.ChkSelectFP.TabIndex = 4
		Me.ChkSelectFP.Text = "Select Complete  Footprint"
		Me.ToolTip1.SetToolTip(Me.ChkSelectFP, "Include whole footprint")
		Me.ChkSelectFP.UseVisualStyleBackColor = False
		'
		'ListCavity
		'
		Me.ListCavity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListCavity.BackColor = System.Drawing.SystemColors.Window
		Me.ListCavity.Cursor = System.Windows.Forms.Cursors.Default
		Me.ListCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ListCavity.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ListCavity.Location = New System.Drawing.Point(93, 19)
		Me.ListCavity.Name = "ListCavity"
		Me.ListCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ListCavity.Size = New System.Drawing.Size(158, 82)
		Me.ListCavity.TabIndex = 2
		Me.ToolTip1.SetToolTip(Me.ListCavity, "Selected cavities")
		'
		'chkCavity
		'
		Me.chkCavity.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkCavity.BackColor = System.Drawing.SystemColors.Control
		Me.chkCavity.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkCavity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCavity.Image = CType(resources.GetObject("chkCavity.Image"), System.Drawing.Image)
		Me.chkCavity.Location = New System.Drawing.Point(9, 18)
		Me.chkCavity.Name = "chkCavity"
		Me.chkCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCavity.Size = New System.Drawing.Size(30, 30)
		Me.chkCavity.TabIndex = 0
		Me.chkCavity.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.chkCavity, "Select cavities")
		Me.chkCavity.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(118, 185)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(75, 25)
		Me.cmdOK.TabIndex = 1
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
		Me.cmdCancel.Location = New System.Drawing.Point(198, 185)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'frameShowPorts
		'
		Me.frameShowPorts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.frameShowPorts.BackColor = System.Drawing.SystemColors.Control
		Me.frameShowPorts.Controls.Add(Me.btnClearSelection)
		Me.frameShowPorts.Controls.Add(Me.ChkSelectFP)
		Me.frameShowPorts.Controls.Add(Me.ListCavity)
		Me.frameShowPorts.Controls.Add(Me.chkCavity)
		Me.frameShowPorts.Controls.Add(Me.lblCavity)
		Me.frameShowPorts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frameShowPorts.Location = New System.Drawing.Point(10, 8)
		Me.frameShowPorts.Name = "frameShowPorts"
		Me.frameShowPorts.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frameShowPorts.Size = New System.Drawing.Size(262, 165)
		Me.frameShowPorts.TabIndex = 0
		Me.frameShowPorts.TabStop = False
		Me.frameShowPorts.Text = "Select"
		'
		'btnClearSelection
		'
		Me.btnClearSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnClearSelection.Enabled = False
		Me.btnClearSelection.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.btnClearSelection.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnClearSelection.Location = New System.Drawing.Point(151, 108)
		Me.btnClearSelection.Name = "btnClearSelection"
		Me.btnClearSelection.Size = New System.Drawing.Size(100, 25)
		Me.btnClearSelection.TabIndex = 3
		Me.btnClearSelection.Text = "Clear Selection"
		Me.btnClearSelection.UseVisualStyleBackColor = True
		'
		'lblCavity
		'
		Me.lblCavity.AutoSize = True
		Me.lblCavity.BackColor = System.Drawing.SystemColors.Control
		Me.lblCavity.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCavity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCavity.Location = New System.Drawing.Point(43, 26)
		Me.lblCavity.Name = "lblCavity"
		Me.lblCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCavity.Size = New System.Drawing.Size(44, 13)
		Me.lblCavity.TabIndex = 1
		Me.lblCavity.Text = "Cavities"
		'
		'frmSelectMultipleCavities
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(282, 219)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.frameShowPorts)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSelectMultipleCavities"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "MDTools: Select Cavities"
		Me.frameShowPorts.ResumeLayout(False)
		Me.frameShowPorts.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents btnClearSelection As System.Windows.Forms.Button
#End Region
End Class
