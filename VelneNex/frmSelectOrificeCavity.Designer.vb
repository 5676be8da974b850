<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectOrificeCavity
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
    MyBase.New()
        InitializeComponent()
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If
        resManager.UpdateFromResourceFile(Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Controls, ToolTip1)
    End Sub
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
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectOrificeCavity))
		Me.frameShowPorts = New System.Windows.Forms.GroupBox()
		Me.chkCavity = New System.Windows.Forms.CheckBox()
		Me.lblCavity = New System.Windows.Forms.Label()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.optMergeCavities = New System.Windows.Forms.CheckBox()
		Me.LblComponentID = New System.Windows.Forms.Label()
		Me.txtComponentID = New System.Windows.Forms.TextBox()
		Me.frameShowPorts.SuspendLayout()
		Me.SuspendLayout()
		'
		'frameShowPorts
		'
		Me.frameShowPorts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.frameShowPorts.BackColor = System.Drawing.SystemColors.Control
		Me.frameShowPorts.Controls.Add(Me.chkCavity)
		Me.frameShowPorts.Controls.Add(Me.lblCavity)
		Me.frameShowPorts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frameShowPorts.Location = New System.Drawing.Point(10, 8)
		Me.frameShowPorts.Name = "frameShowPorts"
		Me.frameShowPorts.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frameShowPorts.Size = New System.Drawing.Size(222, 59)
		Me.frameShowPorts.TabIndex = 0
		Me.frameShowPorts.TabStop = False
		Me.frameShowPorts.Text = "Select"
		'
		'chkCavity
		'
		Me.chkCavity.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkCavity.BackColor = System.Drawing.SystemColors.Control
		Me.chkCavity.BackgroundImage = CType(resources.GetObject("chkCavity.BackgroundImage"), System.Drawing.Image)
		Me.chkCavity.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
		Me.chkCavity.CheckAlign = System.Drawing.ContentAlignment.TopLeft
		Me.chkCavity.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkCavity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCavity.Location = New System.Drawing.Point(9, 18)
		Me.chkCavity.Name = "chkCavity"
		Me.chkCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCavity.Size = New System.Drawing.Size(30, 30)
		Me.chkCavity.TabIndex = 0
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
		Me.lblCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCavity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCavity.Location = New System.Drawing.Point(45, 28)
		Me.lblCavity.Name = "lblCavity"
		Me.lblCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCavity.Size = New System.Drawing.Size(36, 13)
		Me.lblCavity.TabIndex = 1
		Me.lblCavity.Text = "Cavity"
		Me.ToolTip1.SetToolTip(Me.lblCavity, "Select cavity")
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(78, 79)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(75, 25)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		Me.cmdOK.Visible = False
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(158, 79)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'optMergeCavities
		'
		Me.optMergeCavities.AutoSize = True
		Me.optMergeCavities.BackColor = System.Drawing.SystemColors.Control
		Me.optMergeCavities.Checked = True
		Me.optMergeCavities.CheckState = System.Windows.Forms.CheckState.Checked
		Me.optMergeCavities.Cursor = System.Windows.Forms.Cursors.Default
		Me.optMergeCavities.Enabled = False
		Me.optMergeCavities.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optMergeCavities.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optMergeCavities.Location = New System.Drawing.Point(10, 75)
		Me.optMergeCavities.Name = "optMergeCavities"
		Me.optMergeCavities.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optMergeCavities.Size = New System.Drawing.Size(110, 17)
		Me.optMergeCavities.TabIndex = 18
		Me.optMergeCavities.Text = "Merge with Cavity"
		Me.optMergeCavities.UseVisualStyleBackColor = False
		Me.optMergeCavities.Visible = False
		'
		'LblComponentID
		'
		Me.LblComponentID.AutoSize = True
		Me.LblComponentID.Location = New System.Drawing.Point(8, 102)
		Me.LblComponentID.Name = "LblComponentID"
		Me.LblComponentID.Size = New System.Drawing.Size(75, 13)
		Me.LblComponentID.TabIndex = 19
		Me.LblComponentID.Text = "Component ID"
		Me.LblComponentID.Visible = False
		'
		'txtComponentID
		'
		Me.txtComponentID.Location = New System.Drawing.Point(86, 99)
		Me.txtComponentID.Name = "txtComponentID"
		Me.txtComponentID.Size = New System.Drawing.Size(146, 20)
		Me.txtComponentID.TabIndex = 20
		Me.txtComponentID.Visible = False
		'
		'frmSelectOrificeCavity
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(242, 113)
		Me.Controls.Add(Me.txtComponentID)
		Me.Controls.Add(Me.LblComponentID)
		Me.Controls.Add(Me.optMergeCavities)
		Me.Controls.Add(Me.frameShowPorts)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSelectOrificeCavity"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "MDTools : Select Cavity"
		Me.frameShowPorts.ResumeLayout(False)
		Me.frameShowPorts.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents frameShowPorts As System.Windows.Forms.GroupBox
	Public WithEvents chkCavity As System.Windows.Forms.CheckBox
	Public WithEvents lblCavity As System.Windows.Forms.Label
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents optMergeCavities As System.Windows.Forms.CheckBox
    Friend WithEvents LblComponentID As System.Windows.Forms.Label
    Friend WithEvents txtComponentID As System.Windows.Forms.TextBox
#End Region
End Class
