<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectCavity
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		If resManager Is Nothing Then resManager = New VestLocalization.ResManager
		resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
		resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectCavity))
		Me.frameShowPorts = New System.Windows.Forms.GroupBox()
		Me.cmbRotationAngle = New System.Windows.Forms.ComboBox()
		Me.chkCavity = New System.Windows.Forms.CheckBox()
		Me.lblDegree = New System.Windows.Forms.Label()
		Me.LblRotationAngle = New System.Windows.Forms.Label()
		Me.lblCavity = New System.Windows.Forms.Label()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.frameShowPorts.SuspendLayout()
		Me.SuspendLayout()
		'
		'frameShowPorts
		'
		Me.frameShowPorts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.frameShowPorts.BackColor = System.Drawing.SystemColors.Control
		Me.frameShowPorts.Controls.Add(Me.cmbRotationAngle)
		Me.frameShowPorts.Controls.Add(Me.chkCavity)
		Me.frameShowPorts.Controls.Add(Me.lblDegree)
		Me.frameShowPorts.Controls.Add(Me.LblRotationAngle)
		Me.frameShowPorts.Controls.Add(Me.lblCavity)
		Me.frameShowPorts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frameShowPorts.Location = New System.Drawing.Point(10, 8)
		Me.frameShowPorts.Name = "frameShowPorts"
		Me.frameShowPorts.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frameShowPorts.Size = New System.Drawing.Size(218, 59)
		Me.frameShowPorts.TabIndex = 0
		Me.frameShowPorts.TabStop = False
		Me.frameShowPorts.Text = "Select"
		'
		'cmbRotationAngle
		'
		Me.cmbRotationAngle.FormattingEnabled = True
		Me.cmbRotationAngle.Items.AddRange(New Object() {"90", "180", "270"})
		Me.cmbRotationAngle.Location = New System.Drawing.Point(63, 54)
		Me.cmbRotationAngle.Name = "cmbRotationAngle"
		Me.cmbRotationAngle.Size = New System.Drawing.Size(41, 21)
		Me.cmbRotationAngle.TabIndex = 3
		Me.cmbRotationAngle.Text = "90"
		Me.cmbRotationAngle.Visible = False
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
		Me.chkCavity.TabStop = False
		Me.chkCavity.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.chkCavity, "Select cavity")
		Me.chkCavity.UseVisualStyleBackColor = True
		'
		'lblDegree
		'
		Me.lblDegree.AutoSize = True
		Me.lblDegree.BackColor = System.Drawing.SystemColors.Control
		Me.lblDegree.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDegree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDegree.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDegree.Location = New System.Drawing.Point(108, 58)
		Me.lblDegree.Name = "lblDegree"
		Me.lblDegree.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDegree.Size = New System.Drawing.Size(47, 13)
		Me.lblDegree.TabIndex = 4
		Me.lblDegree.Text = "Degrees"
		Me.lblDegree.Visible = False
		'
		'LblRotationAngle
		'
		Me.LblRotationAngle.AutoSize = True
		Me.LblRotationAngle.BackColor = System.Drawing.SystemColors.Control
		Me.LblRotationAngle.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblRotationAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblRotationAngle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LblRotationAngle.Location = New System.Drawing.Point(7, 58)
		Me.LblRotationAngle.Name = "LblRotationAngle"
		Me.LblRotationAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblRotationAngle.Size = New System.Drawing.Size(53, 13)
		Me.LblRotationAngle.TabIndex = 2
		Me.LblRotationAngle.Text = "Rotate by"
		Me.LblRotationAngle.Visible = False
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
		Me.cmdOK.Location = New System.Drawing.Point(74, 79)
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
		Me.cmdCancel.Location = New System.Drawing.Point(154, 79)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'frmSelectCavity
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(238, 113)
		Me.Controls.Add(Me.frameShowPorts)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSelectCavity"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "MDTools : Select Cavity"
		Me.frameShowPorts.ResumeLayout(False)
		Me.frameShowPorts.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
    Public WithEvents frameShowPorts As System.Windows.Forms.GroupBox
    Public WithEvents chkCavity As System.Windows.Forms.CheckBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents LblRotationAngle As System.Windows.Forms.Label
    Public WithEvents lblCavity As System.Windows.Forms.Label
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblDegree As System.Windows.Forms.Label
    Friend WithEvents cmbRotationAngle As System.Windows.Forms.ComboBox
#End Region
End Class
