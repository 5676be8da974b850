Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmShowID
	Inherits System.Windows.Forms.Form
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
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public WithEvents butShow As System.Windows.Forms.Button
    Public WithEvents cmdFont As System.Windows.Forms.Button
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents rightCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents leftCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents bottomCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents topCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents BackCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents frontCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents optCompID As System.Windows.Forms.RadioButton
    Public WithEvents optMachiningID As System.Windows.Forms.RadioButton
    Public WithEvents OptPortAppName As System.Windows.Forms.RadioButton
    Public WithEvents cmdCavity As System.Windows.Forms.CheckBox
	Friend WithEvents selectAllButton As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents butHide As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShowID))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.cmdFont = New System.Windows.Forms.Button()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.selectAllButton = New System.Windows.Forms.Button()
        Me.rightCheckBox = New System.Windows.Forms.CheckBox()
        Me.leftCheckBox = New System.Windows.Forms.CheckBox()
        Me.BackCheckBox = New System.Windows.Forms.CheckBox()
        Me.bottomCheckBox = New System.Windows.Forms.CheckBox()
        Me.topCheckBox = New System.Windows.Forms.CheckBox()
        Me.frontCheckBox = New System.Windows.Forms.CheckBox()
        Me.butHide = New System.Windows.Forms.Button()
        Me.butShow = New System.Windows.Forms.Button()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.cmdCavity = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.optCompID = New System.Windows.Forms.RadioButton()
        Me.optMachiningID = New System.Windows.Forms.RadioButton()
        Me.OptPortAppName = New System.Windows.Forms.RadioButton()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.Frame1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmdFont)
        Me.Frame1.Controls.Add(Me.Frame4)
        Me.Frame1.Controls.Add(Me.butHide)
        Me.Frame1.Controls.Add(Me.butShow)
        Me.Frame1.Controls.Add(Me.Frame5)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.Control
        Me.Frame1.Location = New System.Drawing.Point(10, 69)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(279, 200)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        '
        'cmdFont
        '
        Me.cmdFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFont.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFont.Location = New System.Drawing.Point(194, 82)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFont.Size = New System.Drawing.Size(75, 25)
        Me.cmdFont.TabIndex = 2
        Me.cmdFont.TabStop = False
        Me.cmdFont.Text = "Font"
        Me.cmdFont.UseVisualStyleBackColor = True
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.selectAllButton)
        Me.Frame4.Controls.Add(Me.rightCheckBox)
        Me.Frame4.Controls.Add(Me.leftCheckBox)
        Me.Frame4.Controls.Add(Me.BackCheckBox)
        Me.Frame4.Controls.Add(Me.bottomCheckBox)
        Me.Frame4.Controls.Add(Me.topCheckBox)
        Me.Frame4.Controls.Add(Me.frontCheckBox)
        Me.Frame4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.Location = New System.Drawing.Point(11, 15)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(94, 174)
        Me.Frame4.TabIndex = 0
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Select Face"
        '
        'selectAllButton
        '
        Me.selectAllButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.selectAllButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.selectAllButton.Location = New System.Drawing.Point(10, 140)
        Me.selectAllButton.Name = "selectAllButton"
        Me.selectAllButton.Size = New System.Drawing.Size(75, 25)
        Me.selectAllButton.TabIndex = 6
        Me.selectAllButton.Text = "Select All"
        Me.selectAllButton.UseVisualStyleBackColor = True
        '
        'rightCheckBox
        '
        Me.rightCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.rightCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.rightCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rightCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rightCheckBox.Location = New System.Drawing.Point(10, 98)
        Me.rightCheckBox.Name = "rightCheckBox"
        Me.rightCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rightCheckBox.Size = New System.Drawing.Size(60, 16)
        Me.rightCheckBox.TabIndex = 4
        Me.rightCheckBox.TabStop = False
        Me.rightCheckBox.Text = "Right"
        Me.rightCheckBox.UseVisualStyleBackColor = False
        '
        'leftCheckBox
        '
        Me.leftCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.leftCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.leftCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.leftCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.leftCheckBox.Location = New System.Drawing.Point(10, 78)
        Me.leftCheckBox.Name = "leftCheckBox"
        Me.leftCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.leftCheckBox.Size = New System.Drawing.Size(60, 16)
        Me.leftCheckBox.TabIndex = 3
        Me.leftCheckBox.TabStop = False
        Me.leftCheckBox.Text = "Left"
        Me.leftCheckBox.UseVisualStyleBackColor = False
        '
        'BackCheckBox
        '
        Me.BackCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.BackCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.BackCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BackCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BackCheckBox.Location = New System.Drawing.Point(10, 118)
        Me.BackCheckBox.Name = "BackCheckBox"
        Me.BackCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BackCheckBox.Size = New System.Drawing.Size(60, 16)
        Me.BackCheckBox.TabIndex = 5
        Me.BackCheckBox.TabStop = False
        Me.BackCheckBox.Text = "Back"
        Me.BackCheckBox.UseVisualStyleBackColor = False
        '
        'bottomCheckBox
        '
        Me.bottomCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.bottomCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.bottomCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bottomCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.bottomCheckBox.Location = New System.Drawing.Point(10, 58)
        Me.bottomCheckBox.Name = "bottomCheckBox"
        Me.bottomCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bottomCheckBox.Size = New System.Drawing.Size(60, 16)
        Me.bottomCheckBox.TabIndex = 2
        Me.bottomCheckBox.TabStop = False
        Me.bottomCheckBox.Text = "Bottom"
        Me.bottomCheckBox.UseVisualStyleBackColor = False
        '
        'topCheckBox
        '
        Me.topCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.topCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.topCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.topCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.topCheckBox.Location = New System.Drawing.Point(10, 38)
        Me.topCheckBox.Name = "topCheckBox"
        Me.topCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.topCheckBox.Size = New System.Drawing.Size(60, 16)
        Me.topCheckBox.TabIndex = 1
        Me.topCheckBox.TabStop = False
        Me.topCheckBox.Text = "Top"
        Me.topCheckBox.UseVisualStyleBackColor = False
        '
        'frontCheckBox
        '
        Me.frontCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.frontCheckBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.frontCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frontCheckBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frontCheckBox.Location = New System.Drawing.Point(10, 18)
        Me.frontCheckBox.Name = "frontCheckBox"
        Me.frontCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frontCheckBox.Size = New System.Drawing.Size(60, 16)
        Me.frontCheckBox.TabIndex = 0
        Me.frontCheckBox.TabStop = False
        Me.frontCheckBox.Text = "Front"
        Me.frontCheckBox.UseVisualStyleBackColor = False
        '
        'butHide
        '
        Me.butHide.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butHide.BackColor = System.Drawing.SystemColors.Control
        Me.butHide.Cursor = System.Windows.Forms.Cursors.Default
        Me.butHide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butHide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butHide.Location = New System.Drawing.Point(114, 164)
        Me.butHide.Name = "butHide"
        Me.butHide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.butHide.Size = New System.Drawing.Size(75, 25)
        Me.butHide.TabIndex = 3
        Me.butHide.Text = "Hide"
        Me.butHide.UseVisualStyleBackColor = True
        '
        'butShow
        '
        Me.butShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butShow.BackColor = System.Drawing.SystemColors.Control
        Me.butShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.butShow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butShow.Location = New System.Drawing.Point(194, 164)
        Me.butShow.Name = "butShow"
        Me.butShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.butShow.Size = New System.Drawing.Size(75, 25)
        Me.butShow.TabIndex = 4
        Me.butShow.Text = "Show"
        Me.butShow.UseVisualStyleBackColor = True
        '
        'Frame5
        '
        Me.Frame5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.cmdCavity)
        Me.Frame5.Controls.Add(Me.Label1)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.Location = New System.Drawing.Point(115, 15)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(153, 59)
        Me.Frame5.TabIndex = 1
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Select"
        '
        'cmdCavity
        '
        Me.cmdCavity.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdCavity.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCavity.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCavity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCavity.Image = CType(resources.GetObject("cmdCavity.Image"), System.Drawing.Image)
        Me.cmdCavity.Location = New System.Drawing.Point(9, 18)
        Me.cmdCavity.Name = "cmdCavity"
        Me.cmdCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCavity.Size = New System.Drawing.Size(30, 30)
        Me.cmdCavity.TabIndex = 0
        Me.cmdCavity.TabStop = False
        Me.cmdCavity.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCavity.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(43, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Cavities"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(112, 281)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.optCompID)
        Me.Frame3.Controls.Add(Me.optMachiningID)
        Me.Frame3.Controls.Add(Me.OptPortAppName)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.Location = New System.Drawing.Point(10, 8)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(279, 60)
        Me.Frame3.TabIndex = 100
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Display"
        '
        'optCompID
        '
        Me.optCompID.AutoSize = True
        Me.optCompID.BackColor = System.Drawing.SystemColors.Control
        Me.optCompID.Checked = True
        Me.optCompID.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCompID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCompID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCompID.Location = New System.Drawing.Point(10, 17)
        Me.optCompID.Name = "optCompID"
        Me.optCompID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCompID.Size = New System.Drawing.Size(93, 17)
        Me.optCompID.TabIndex = 102
        Me.optCompID.TabStop = True
        Me.optCompID.Text = "Component ID"
        Me.optCompID.UseVisualStyleBackColor = False
        '
        'optMachiningID
        '
        Me.optMachiningID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optMachiningID.AutoSize = True
        Me.optMachiningID.BackColor = System.Drawing.SystemColors.Control
        Me.optMachiningID.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMachiningID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMachiningID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMachiningID.Location = New System.Drawing.Point(186, 17)
        Me.optMachiningID.Name = "optMachiningID"
        Me.optMachiningID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMachiningID.Size = New System.Drawing.Size(88, 17)
        Me.optMachiningID.TabIndex = 101
        Me.optMachiningID.Text = "Machining ID"
        Me.optMachiningID.UseVisualStyleBackColor = False
        '
        'OptPortAppName
        '
        Me.OptPortAppName.AutoSize = True
        Me.OptPortAppName.BackColor = System.Drawing.SystemColors.Control
        Me.OptPortAppName.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptPortAppName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptPortAppName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptPortAppName.Location = New System.Drawing.Point(10, 37)
        Me.OptPortAppName.Name = "OptPortAppName"
        Me.OptPortAppName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptPortAppName.Size = New System.Drawing.Size(130, 17)
        Me.OptPortAppName.TabIndex = 100
        Me.OptPortAppName.Text = "Port Application Name"
        Me.OptPortAppName.UseVisualStyleBackColor = False
        '
        'frmShowID
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(299, 315)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Frame3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmShowID"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Display Cavity ID"
        Me.Frame1.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
