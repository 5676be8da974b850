<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddCounterBore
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
    Public WithEvents cmdDrillTool As System.Windows.Forms.Button
    Public WithEvents TextDia As System.Windows.Forms.TextBox
    Public WithEvents TextMSOperation As System.Windows.Forms.TextBox
    Public WithEvents TextMSDia As System.Windows.Forms.TextBox
    Public WithEvents TextMSToolName As System.Windows.Forms.TextBox
    Public WithEvents TextMSDepth As System.Windows.Forms.TextBox
    Public WithEvents TextDepth As System.Windows.Forms.TextBox
    Public WithEvents lblDepth As System.Windows.Forms.Label
    Public WithEvents lblMaxDia As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblDrillDepth As System.Windows.Forms.Label
    Public WithEvents fDrillSize As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddCounterBore))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdDrillTool = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fDrillSize = New System.Windows.Forms.GroupBox()
        Me.TextDia = New System.Windows.Forms.TextBox()
        Me.TextMSOperation = New System.Windows.Forms.TextBox()
        Me.TextMSToolName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextMSDia = New System.Windows.Forms.TextBox()
        Me.TextMSDepth = New System.Windows.Forms.TextBox()
        Me.TextDepth = New System.Windows.Forms.TextBox()
        Me.lblDepth = New System.Windows.Forms.Label()
        Me.lblMaxDia = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblDrillDepth = New System.Windows.Forms.Label()
        Me.fDrillSize.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdDrillTool
        '
        Me.cmdDrillTool.BackgroundImage = CType(resources.GetObject("cmdDrillTool.BackgroundImage"), System.Drawing.Image)
        Me.cmdDrillTool.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdDrillTool.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDrillTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDrillTool.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDrillTool.Location = New System.Drawing.Point(176, 17)
        Me.cmdDrillTool.Name = "cmdDrillTool"
        Me.cmdDrillTool.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDrillTool.Size = New System.Drawing.Size(20, 20)
        Me.cmdDrillTool.TabIndex = 1
        Me.cmdDrillTool.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdDrillTool, "Available Tool Diameters")
        Me.cmdDrillTool.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(170, 141)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 0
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
        Me.cmdCancel.Location = New System.Drawing.Point(250, 141)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fDrillSize
        '
        Me.fDrillSize.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fDrillSize.BackColor = System.Drawing.SystemColors.Control
        Me.fDrillSize.Controls.Add(Me.cmdDrillTool)
        Me.fDrillSize.Controls.Add(Me.TextDia)
        Me.fDrillSize.Controls.Add(Me.TextMSOperation)
        Me.fDrillSize.Controls.Add(Me.TextMSToolName)
        Me.fDrillSize.Controls.Add(Me.Label4)
        Me.fDrillSize.Controls.Add(Me.TextMSDia)
        Me.fDrillSize.Controls.Add(Me.TextMSDepth)
        Me.fDrillSize.Controls.Add(Me.TextDepth)
        Me.fDrillSize.Controls.Add(Me.lblDepth)
        Me.fDrillSize.Controls.Add(Me.lblMaxDia)
        Me.fDrillSize.Controls.Add(Me.Label10)
        Me.fDrillSize.Controls.Add(Me.Label11)
        Me.fDrillSize.Controls.Add(Me.Label12)
        Me.fDrillSize.Controls.Add(Me.Label2)
        Me.fDrillSize.Controls.Add(Me.lblDrillDepth)
        Me.fDrillSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fDrillSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fDrillSize.Location = New System.Drawing.Point(10, 4)
        Me.fDrillSize.Name = "fDrillSize"
        Me.fDrillSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fDrillSize.Size = New System.Drawing.Size(314, 125)
        Me.fDrillSize.TabIndex = 2
        Me.fDrillSize.TabStop = False
        '
        'TextDia
        '
        Me.TextDia.AcceptsReturn = True
        Me.TextDia.BackColor = System.Drawing.SystemColors.Window
        Me.TextDia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextDia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextDia.Location = New System.Drawing.Point(96, 17)
        Me.TextDia.MaxLength = 7
        Me.TextDia.Name = "TextDia"
        Me.TextDia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextDia.Size = New System.Drawing.Size(74, 20)
        Me.TextDia.TabIndex = 0
        '
        'TextMSOperation
        '
        Me.TextMSOperation.AcceptsReturn = True
        Me.TextMSOperation.BackColor = System.Drawing.SystemColors.Window
        Me.TextMSOperation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextMSOperation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextMSOperation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextMSOperation.Location = New System.Drawing.Point(11, 93)
        Me.TextMSOperation.MaxLength = 30
        Me.TextMSOperation.Name = "TextMSOperation"
        Me.TextMSOperation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextMSOperation.Size = New System.Drawing.Size(74, 20)
        Me.TextMSOperation.TabIndex = 3
        Me.TextMSOperation.Text = "C'BORE"
        '
        'TextMSToolName
        '
        Me.TextMSToolName.AcceptsReturn = True
        Me.TextMSToolName.BackColor = System.Drawing.SystemColors.Window
        Me.TextMSToolName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextMSToolName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextMSToolName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextMSToolName.Location = New System.Drawing.Point(229, 93)
        Me.TextMSToolName.MaxLength = 50
        Me.TextMSToolName.Name = "TextMSToolName"
        Me.TextMSToolName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextMSToolName.Size = New System.Drawing.Size(74, 20)
        Me.TextMSToolName.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(240, 75)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Remarks"
        '
        'TextMSDia
        '
        Me.TextMSDia.AcceptsReturn = True
        Me.TextMSDia.BackColor = System.Drawing.SystemColors.Window
        Me.TextMSDia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextMSDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextMSDia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextMSDia.Location = New System.Drawing.Point(84, 93)
        Me.TextMSDia.MaxLength = 20
        Me.TextMSDia.Name = "TextMSDia"
        Me.TextMSDia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextMSDia.Size = New System.Drawing.Size(74, 20)
        Me.TextMSDia.TabIndex = 5
        Me.TextMSDia.Text = "$STEP0"
        '
        'TextMSDepth
        '
        Me.TextMSDepth.AcceptsReturn = True
        Me.TextMSDepth.BackColor = System.Drawing.SystemColors.Window
        Me.TextMSDepth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextMSDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextMSDepth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextMSDepth.Location = New System.Drawing.Point(156, 93)
        Me.TextMSDepth.MaxLength = 20
        Me.TextMSDepth.Name = "TextMSDepth"
        Me.TextMSDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextMSDepth.Size = New System.Drawing.Size(74, 20)
        Me.TextMSDepth.TabIndex = 6
        Me.TextMSDepth.Text = "$STEP0"
        '
        'TextDepth
        '
        Me.TextDepth.AcceptsReturn = True
        Me.TextDepth.BackColor = System.Drawing.SystemColors.Window
        Me.TextDepth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextDepth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextDepth.Location = New System.Drawing.Point(96, 47)
        Me.TextDepth.MaxLength = 7
        Me.TextDepth.Name = "TextDepth"
        Me.TextDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextDepth.Size = New System.Drawing.Size(74, 20)
        Me.TextDepth.TabIndex = 2
        '
        'lblDepth
        '
        Me.lblDepth.BackColor = System.Drawing.SystemColors.Control
        Me.lblDepth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDepth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDepth.Location = New System.Drawing.Point(170, 50)
        Me.lblDepth.Name = "lblDepth"
        Me.lblDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDepth.Size = New System.Drawing.Size(113, 12)
        Me.lblDepth.TabIndex = 17
        '
        'lblMaxDia
        '
        Me.lblMaxDia.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxDia.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxDia.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxDia.Location = New System.Drawing.Point(199, 20)
        Me.lblMaxDia.Name = "lblMaxDia"
        Me.lblMaxDia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxDia.Size = New System.Drawing.Size(99, 12)
        Me.lblMaxDia.TabIndex = 16
        Me.lblMaxDia.Text = "0.000"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(25, 75)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(53, 13)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Operation"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(100, 75)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(49, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Diameter"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(178, 75)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(36, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Depth"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(9, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(83, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "C'Bore Diameter"
        '
        'lblDrillDepth
        '
        Me.lblDrillDepth.AutoSize = True
        Me.lblDrillDepth.BackColor = System.Drawing.SystemColors.Control
        Me.lblDrillDepth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDrillDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDrillDepth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDrillDepth.Location = New System.Drawing.Point(9, 50)
        Me.lblDrillDepth.Name = "lblDrillDepth"
        Me.lblDrillDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDrillDepth.Size = New System.Drawing.Size(70, 13)
        Me.lblDrillDepth.TabIndex = 10
        Me.lblDrillDepth.Text = "C'Bore Depth"
        '
        'frmAddCounterBore
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(334, 175)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fDrillSize)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddCounterBore"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Add Counterbore"
        Me.fDrillSize.ResumeLayout(False)
        Me.fDrillSize.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
