<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCopyCavity
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents chkISConstruction As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtComponentID As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents Label1 As Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCopyCavity))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkISConstruction = New System.Windows.Forms.CheckBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.chkSelectCavity = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtComponentID = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.chkIncludeSlot = New System.Windows.Forms.CheckBox()
        Me.LblSlotID = New System.Windows.Forms.Label()
        Me.txtSlotID = New System.Windows.Forms.TextBox()
        Me.Frame1.SuspendLayout
        Me.SuspendLayout
        '
        'chkISConstruction
        '
        Me.chkISConstruction.AutoSize = true
        Me.chkISConstruction.BackColor = System.Drawing.SystemColors.Control
        Me.chkISConstruction.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkISConstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.chkISConstruction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkISConstruction.Location = New System.Drawing.Point(10, 75)
        Me.chkISConstruction.Name = "chkISConstruction"
        Me.chkISConstruction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkISConstruction.Size = New System.Drawing.Size(107, 17)
        Me.chkISConstruction.TabIndex = 3
        Me.chkISConstruction.TabStop = false
        Me.chkISConstruction.Text = "Construction Port"
        Me.chkISConstruction.UseVisualStyleBackColor = false
        Me.chkISConstruction.Visible = false
        '
        'Frame1
        '
        Me.Frame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.chkSelectCavity)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Frame1.Location = New System.Drawing.Point(10, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(199, 59)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = false
        Me.Frame1.Text = "Select"
        '
        'chkSelectCavity
        '
        Me.chkSelectCavity.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkSelectCavity.BackColor = System.Drawing.SystemColors.Control
        Me.chkSelectCavity.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSelectCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.chkSelectCavity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSelectCavity.Image = CType(resources.GetObject("chkSelectCavity.Image"),System.Drawing.Image)
        Me.chkSelectCavity.Location = New System.Drawing.Point(9, 18)
        Me.chkSelectCavity.Name = "chkSelectCavity"
        Me.chkSelectCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSelectCavity.Size = New System.Drawing.Size(30, 30)
        Me.chkSelectCavity.TabIndex = 9
        Me.chkSelectCavity.TabStop = false
        Me.chkSelectCavity.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkSelectCavity.UseVisualStyleBackColor = true
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(43, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Cavity"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(140, 79)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(70, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = true
        '
        'txtComponentID
        '
        Me.txtComponentID.AcceptsReturn = true
        Me.txtComponentID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtComponentID.BackColor = System.Drawing.SystemColors.Window
        Me.txtComponentID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComponentID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txtComponentID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComponentID.Location = New System.Drawing.Point(95, 99)
        Me.txtComponentID.MaxLength = 0
        Me.txtComponentID.Name = "txtComponentID"
        Me.txtComponentID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtComponentID.Size = New System.Drawing.Size(114, 20)
        Me.txtComponentID.TabIndex = 4
        Me.txtComponentID.TabStop = false
        Me.txtComponentID.Visible = false
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(64, 79)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(70, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = true
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(2, 103)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Component ID"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label1.Visible = false
        '
        'CheckBox1
        '
        Me.CheckBox1.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox1.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.CheckBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox1.Image = CType(resources.GetObject("CheckBox1.Image"),System.Drawing.Image)
        Me.CheckBox1.Location = New System.Drawing.Point(30, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox1.Size = New System.Drawing.Size(32, 28)
        Me.CheckBox1.TabIndex = 9
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox1.UseVisualStyleBackColor = true
        '
        'chkIncludeSlot
        '
        Me.chkIncludeSlot.AutoSize = true
        Me.chkIncludeSlot.Location = New System.Drawing.Point(145, 75)
        Me.chkIncludeSlot.Name = "chkIncludeSlot"
        Me.chkIncludeSlot.Size = New System.Drawing.Size(71, 17)
        Me.chkIncludeSlot.TabIndex = 10
        Me.chkIncludeSlot.Text = "Copy Slot"
        Me.chkIncludeSlot.UseVisualStyleBackColor = true
        Me.chkIncludeSlot.Visible = false
        '
        'LblSlotID
        '
        Me.LblSlotID.AutoSize = true
        Me.LblSlotID.Location = New System.Drawing.Point(7, 130)
        Me.LblSlotID.Name = "LblSlotID"
        Me.LblSlotID.Size = New System.Drawing.Size(39, 13)
        Me.LblSlotID.TabIndex = 1
        Me.LblSlotID.Text = "Slot ID"
        '
        'txtSlotID
        '
        Me.txtSlotID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtSlotID.Location = New System.Drawing.Point(95, 126)
        Me.txtSlotID.Name = "txtSlotID"
        Me.txtSlotID.Size = New System.Drawing.Size(114, 20)
        Me.txtSlotID.TabIndex = 11
        '
        'frmCopyCavity
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(219, 113)
        Me.Controls.Add(Me.txtSlotID)
        Me.Controls.Add(Me.LblSlotID)
        Me.Controls.Add(Me.txtComponentID)
        Me.Controls.Add(Me.chkIncludeSlot)
        Me.Controls.Add(Me.chkISConstruction)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = true
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmCopyCavity"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MDTools : Select Cavity"
        Me.Frame1.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Public WithEvents chkSelectCavity As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeSlot As System.Windows.Forms.CheckBox
    Friend WithEvents LblSlotID As System.Windows.Forms.Label
    Friend WithEvents txtSlotID As System.Windows.Forms.TextBox
#End Region 
End Class
