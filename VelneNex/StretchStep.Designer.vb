' Written for this build: the dialog's layout is missing from the code.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StretchStep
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
	Public WithEvents lblDepth As System.Windows.Forms.Label
	Public WithEvents txtDepth As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.lblDepth = New System.Windows.Forms.Label
		Me.txtDepth = New System.Windows.Forms.TextBox
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		Me.lblDepth.AutoSize = True
		Me.lblDepth.Location = New System.Drawing.Point(8, 14)
		Me.lblDepth.Name = "lblDepth"
		Me.lblDepth.Size = New System.Drawing.Size(36, 13)
		Me.lblDepth.TabIndex = 3
		Me.lblDepth.Text = "Depth"
		Me.txtDepth.Location = New System.Drawing.Point(60, 11)
		Me.txtDepth.Name = "txtDepth"
		Me.txtDepth.Size = New System.Drawing.Size(90, 20)
		Me.txtDepth.TabIndex = 0
		Me.cmdOK.Location = New System.Drawing.Point(8, 42)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(68, 25)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(82, 42)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(68, 25)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(160, 76)
		Me.Controls.Add(Me.lblDepth)
		Me.Controls.Add(Me.txtDepth)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "StretchStep"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Stretch Cavity Step"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
