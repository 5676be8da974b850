' Written for this build: the dialog's layout is missing from the code; it follows FInsertOffsetHole.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FInsertOrificePlugOnCavity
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
	Public WithEvents optMergeCavities As System.Windows.Forms.CheckBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents lstCavityName As System.Windows.Forms.ListBox
	Public WithEvents lstLibraryName As System.Windows.Forms.ListBox
	Public WithEvents txtComponentID As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.optMergeCavities = New System.Windows.Forms.CheckBox()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.lstCavityName = New System.Windows.Forms.ListBox()
		Me.lstLibraryName = New System.Windows.Forms.ListBox()
		Me.txtComponentID = New System.Windows.Forms.TextBox
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.optMergeCavities.BackColor = System.Drawing.SystemColors.Control
		Me.optMergeCavities.AutoSize = True
		Me.optMergeCavities.Cursor = System.Windows.Forms.Cursors.Default
		Me.optMergeCavities.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optMergeCavities.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optMergeCavities.Location = New System.Drawing.Point(181, 263)
		Me.optMergeCavities.Name = "optMergeCavities"
		Me.optMergeCavities.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optMergeCavities.Size = New System.Drawing.Size(110, 17)
		Me.optMergeCavities.TabIndex = 5
		Me.optMergeCavities.Text = "Merge with Cavity"
		Me.optMergeCavities.UseVisualStyleBackColor = False
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(277, 292)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.lstCavityName.BackColor = System.Drawing.SystemColors.Window
		Me.lstCavityName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstCavityName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstCavityName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstCavityName.Location = New System.Drawing.Point(181, 26)
		Me.lstCavityName.Name = "lstCavityName"
		Me.lstCavityName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstCavityName.Size = New System.Drawing.Size(170, 225)
		Me.lstCavityName.Sorted = True
		Me.lstCavityName.TabIndex = 3
		Me.lstLibraryName.BackColor = System.Drawing.SystemColors.Window
		Me.lstLibraryName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstLibraryName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstLibraryName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstLibraryName.HorizontalScrollbar = True
		Me.lstLibraryName.Location = New System.Drawing.Point(10, 26)
		Me.lstLibraryName.Name = "lstLibraryName"
		Me.lstLibraryName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstLibraryName.Size = New System.Drawing.Size(161, 225)
		Me.lstLibraryName.Sorted = True
		Me.lstLibraryName.TabIndex = 2
		Me.txtComponentID.AcceptsReturn = True
		Me.txtComponentID.BackColor = System.Drawing.SystemColors.Window
		Me.txtComponentID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtComponentID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtComponentID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtComponentID.Location = New System.Drawing.Point(61, 261)
		Me.txtComponentID.MaxLength = 0
		Me.txtComponentID.Name = "txtComponentID"
		Me.txtComponentID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtComponentID.Size = New System.Drawing.Size(110, 20)
		Me.txtComponentID.TabIndex = 4
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(197, 292)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(75, 25)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(7, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(69, 13)
		Me.Label1.TabIndex = 11
		Me.Label1.Text = "Library Name"
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(8, 264)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(50, 13)
		Me.Label4.TabIndex = 10
		Me.Label4.Text = "Cavity ID"
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(178, 8)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(113, 13)
		Me.Label2.TabIndex = 9
		Me.Label2.Text = "Footprint/Cavity Name"
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(361, 326)
		Me.Controls.Add(optMergeCavities)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(lstCavityName)
		Me.Controls.Add(lstLibraryName)
		Me.Controls.Add(txtComponentID)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(Label1)
		Me.Controls.Add(Label4)
		Me.Controls.Add(Label2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FInsertOrificePlugOnCavity"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Insert Orifice Plug"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
