<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsertMountingHole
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
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents TextDistEdge As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents txtComponentID As System.Windows.Forms.TextBox
	Public WithEvents optInches As System.Windows.Forms.RadioButton
	Public WithEvents optMM As System.Windows.Forms.RadioButton
	Public WithEvents frmUnits As System.Windows.Forms.GroupBox
	Public WithEvents LabelUnit As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents lstLibraryName As System.Windows.Forms.ListBox
	Public WithEvents lstCavityName As System.Windows.Forms.ListBox
	Public WithEvents cmdBrowse As System.Windows.Forms.Button
	Public WithEvents txtLibraryPath As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInsertMountingHole))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command1 = New System.Windows.Forms.Button
        Me.TextDistEdge = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtComponentID = New System.Windows.Forms.TextBox
        Me.frmUnits = New System.Windows.Forms.GroupBox
        Me.optInches = New System.Windows.Forms.RadioButton
        Me.optMM = New System.Windows.Forms.RadioButton
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.LabelUnit = New System.Windows.Forms.Label
        Me.lstLibraryName = New System.Windows.Forms.ListBox
        Me.lstCavityName = New System.Windows.Forms.ListBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.txtLibraryPath = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.folderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.frmUnits.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(159, 331)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(57, 23)
        Me.Command1.TabIndex = 18
        Me.Command1.TabStop = False
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = True
        Me.Command1.Visible = False
        '
        'TextDistEdge
        '
        Me.TextDistEdge.AcceptsReturn = True
        Me.TextDistEdge.BackColor = System.Drawing.SystemColors.Window
        Me.TextDistEdge.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextDistEdge.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextDistEdge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextDistEdge.Location = New System.Drawing.Point(115, 291)
        Me.TextDistEdge.MaxLength = 7
        Me.TextDistEdge.Name = "TextDistEdge"
        Me.TextDistEdge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextDistEdge.Size = New System.Drawing.Size(89, 20)
        Me.TextDistEdge.TabIndex = 5
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(224, 331)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(57, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(291, 331)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(57, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtComponentID
        '
        Me.txtComponentID.AcceptsReturn = True
        Me.txtComponentID.BackColor = System.Drawing.SystemColors.Window
        Me.txtComponentID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComponentID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComponentID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComponentID.Location = New System.Drawing.Point(115, 258)
        Me.txtComponentID.MaxLength = 0
        Me.txtComponentID.Name = "txtComponentID"
        Me.txtComponentID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtComponentID.Size = New System.Drawing.Size(89, 20)
        Me.txtComponentID.TabIndex = 4
        '
        'frmUnits
        '
        Me.frmUnits.BackColor = System.Drawing.SystemColors.Control
        Me.frmUnits.Controls.Add(Me.optInches)
        Me.frmUnits.Controls.Add(Me.optMM)
        Me.frmUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmUnits.Location = New System.Drawing.Point(3, 357)
        Me.frmUnits.Name = "frmUnits"
        Me.frmUnits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmUnits.Size = New System.Drawing.Size(126, 42)
        Me.frmUnits.TabIndex = 13
        Me.frmUnits.TabStop = False
        Me.frmUnits.Text = "Units"
        Me.frmUnits.Visible = False
        '
        'optInches
        '
        Me.optInches.BackColor = System.Drawing.SystemColors.Control
        Me.optInches.Checked = True
        Me.optInches.Cursor = System.Windows.Forms.Cursors.Default
        Me.optInches.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optInches.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optInches.Location = New System.Drawing.Point(9, 15)
        Me.optInches.Name = "optInches"
        Me.optInches.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optInches.Size = New System.Drawing.Size(57, 22)
        Me.optInches.TabIndex = 15
        Me.optInches.TabStop = True
        Me.optInches.Text = "Inches"
        Me.optInches.UseVisualStyleBackColor = False
        Me.optInches.Visible = False
        '
        'optMM
        '
        Me.optMM.BackColor = System.Drawing.SystemColors.Control
        Me.optMM.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMM.Location = New System.Drawing.Point(70, 15)
        Me.optMM.Name = "optMM"
        Me.optMM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMM.Size = New System.Drawing.Size(41, 22)
        Me.optMM.TabIndex = 14
        Me.optMM.Text = "MM"
        Me.optMM.UseVisualStyleBackColor = False
        Me.optMM.Visible = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.LabelUnit)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.Location = New System.Drawing.Point(245, 258)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(103, 34)
        Me.Frame1.TabIndex = 11
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Unit"
        Me.Frame1.Visible = False
        '
        'LabelUnit
        '
        Me.LabelUnit.BackColor = System.Drawing.SystemColors.Control
        Me.LabelUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelUnit.Location = New System.Drawing.Point(32, 15)
        Me.LabelUnit.Name = "LabelUnit"
        Me.LabelUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelUnit.Size = New System.Drawing.Size(57, 16)
        Me.LabelUnit.TabIndex = 12
        Me.LabelUnit.Text = "A"
        '
        'lstLibraryName
        '
        Me.lstLibraryName.BackColor = System.Drawing.SystemColors.Window
        Me.lstLibraryName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLibraryName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLibraryName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLibraryName.Location = New System.Drawing.Point(8, 25)
        Me.lstLibraryName.Name = "lstLibraryName"
        Me.lstLibraryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLibraryName.Size = New System.Drawing.Size(161, 212)
        Me.lstLibraryName.Sorted = True
        Me.lstLibraryName.TabIndex = 2
        '
        'lstCavityName
        '
        Me.lstCavityName.BackColor = System.Drawing.SystemColors.Window
        Me.lstCavityName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCavityName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCavityName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCavityName.Location = New System.Drawing.Point(178, 25)
        Me.lstCavityName.Name = "lstCavityName"
        Me.lstCavityName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCavityName.Size = New System.Drawing.Size(170, 212)
        Me.lstCavityName.Sorted = True
        Me.lstCavityName.TabIndex = 3
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(645, 9)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(63, 22)
        Me.cmdBrowse.TabIndex = 1
        Me.cmdBrowse.TabStop = False
        Me.cmdBrowse.Text = "Browse..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        Me.cmdBrowse.Visible = False
        '
        'txtLibraryPath
        '
        Me.txtLibraryPath.AcceptsReturn = True
        Me.txtLibraryPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtLibraryPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLibraryPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLibraryPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLibraryPath.Location = New System.Drawing.Point(439, 11)
        Me.txtLibraryPath.MaxLength = 0
        Me.txtLibraryPath.Name = "txtLibraryPath"
        Me.txtLibraryPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLibraryPath.Size = New System.Drawing.Size(197, 20)
        Me.txtLibraryPath.TabIndex = 0
        Me.txtLibraryPath.TabStop = False
        Me.txtLibraryPath.Visible = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 293)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(106, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Distance from Edge"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(56, 261)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Cavity ID"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Library Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(177, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Footprint/Cavity Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(368, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Library Path"
        Me.Label3.Visible = False
        '
        'frmInsertMountingHole
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(355, 360)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.TextDistEdge)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtComponentID)
        Me.Controls.Add(Me.frmUnits)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.lstLibraryName)
        Me.Controls.Add(Me.lstCavityName)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtLibraryPath)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInsertMountingHole"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Insert Mounting Holes"
        Me.frmUnits.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents folderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
#End Region 
End Class
