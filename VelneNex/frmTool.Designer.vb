<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTool
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents optFlatBottom As System.Windows.Forms.RadioButton
    Public WithEvents optStandard As System.Windows.Forms.RadioButton
    Public WithEvents chkFltBtmDrill As System.Windows.Forms.CheckBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents List1 As System.Windows.Forms.ListBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optFlatBottom = New System.Windows.Forms.RadioButton
        Me.optStandard = New System.Windows.Forms.RadioButton
        Me.chkFltBtmDrill = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.List1 = New System.Windows.Forms.ListBox
        Me.dataGridView = New System.Windows.Forms.DataGridView
        Me.sNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.toolDia = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.toolDepth = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'optFlatBottom
        '
        Me.optFlatBottom.Appearance = System.Windows.Forms.Appearance.Button
        Me.optFlatBottom.BackColor = System.Drawing.SystemColors.Control
        Me.optFlatBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.optFlatBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optFlatBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optFlatBottom.Location = New System.Drawing.Point(121, 169)
        Me.optFlatBottom.Name = "optFlatBottom"
        Me.optFlatBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optFlatBottom.Size = New System.Drawing.Size(109, 25)
        Me.optFlatBottom.TabIndex = 1
        Me.optFlatBottom.TabStop = True
        Me.optFlatBottom.Text = "Flat Bottom Drill"
        Me.optFlatBottom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optFlatBottom.UseVisualStyleBackColor = True
        '
        'optStandard
        '
        Me.optStandard.Appearance = System.Windows.Forms.Appearance.Button
        Me.optStandard.BackColor = System.Drawing.SystemColors.Control
        Me.optStandard.Cursor = System.Windows.Forms.Cursors.Default
        Me.optStandard.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optStandard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optStandard.Location = New System.Drawing.Point(9, 169)
        Me.optStandard.Name = "optStandard"
        Me.optStandard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optStandard.Size = New System.Drawing.Size(109, 25)
        Me.optStandard.TabIndex = 0
        Me.optStandard.TabStop = True
        Me.optStandard.Text = "Standard Drill"
        Me.optStandard.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optStandard.UseVisualStyleBackColor = True
        '
        'chkFltBtmDrill
        '
        Me.chkFltBtmDrill.BackColor = System.Drawing.SystemColors.Control
        Me.chkFltBtmDrill.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFltBtmDrill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFltBtmDrill.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFltBtmDrill.Location = New System.Drawing.Point(216, 254)
        Me.chkFltBtmDrill.Name = "chkFltBtmDrill"
        Me.chkFltBtmDrill.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFltBtmDrill.Size = New System.Drawing.Size(129, 16)
        Me.chkFltBtmDrill.TabIndex = 6
        Me.chkFltBtmDrill.Text = "Flat Bottom Drill"
        Me.chkFltBtmDrill.UseVisualStyleBackColor = False
        Me.chkFltBtmDrill.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(155, 206)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(75, 206)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'List1
        '
        Me.List1.BackColor = System.Drawing.SystemColors.Window
        Me.List1.Cursor = System.Windows.Forms.Cursors.Default
        Me.List1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List1.Location = New System.Drawing.Point(48, 253)
        Me.List1.Name = "List1"
        Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List1.Size = New System.Drawing.Size(137, 56)
        Me.List1.TabIndex = 4
        '
        'dataGridView
        '
        Me.dataGridView.AllowUserToAddRows = False
        Me.dataGridView.AllowUserToDeleteRows = False
        Me.dataGridView.AllowUserToResizeColumns = False
        Me.dataGridView.AllowUserToResizeRows = False
        Me.dataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.sNo, Me.toolDia, Me.toolDepth})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.dataGridView.Location = New System.Drawing.Point(10, 10)
        Me.dataGridView.Name = "dataGridView"
        Me.dataGridView.ReadOnly = True
        Me.dataGridView.RowHeadersVisible = False
        Me.dataGridView.RowTemplate.Height = 18
        Me.dataGridView.RowTemplate.ReadOnly = True
        Me.dataGridView.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dataGridView.Size = New System.Drawing.Size(219, 150)
        Me.dataGridView.StandardTab = True
        Me.dataGridView.TabIndex = 5
        Me.dataGridView.TabStop = False
        '
        'sNo
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.sNo.DefaultCellStyle = DataGridViewCellStyle3
        Me.sNo.HeaderText = "S No."
        Me.sNo.Name = "sNo"
        Me.sNo.ReadOnly = True
        Me.sNo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sNo.Visible = False
        Me.sNo.Width = 40
        '
        'toolDia
        '
        Me.toolDia.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.toolDia.DefaultCellStyle = DataGridViewCellStyle4
        Me.toolDia.HeaderText = "Diameter"
        Me.toolDia.Name = "toolDia"
        Me.toolDia.ReadOnly = True
        Me.toolDia.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.toolDia.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'toolDepth
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.toolDepth.DefaultCellStyle = DataGridViewCellStyle5
        Me.toolDepth.HeaderText = "Max Length"
        Me.toolDepth.Name = "toolDepth"
        Me.toolDepth.ReadOnly = True
        Me.toolDepth.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.toolDepth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.toolDepth.Width = 69
        '
        'frmTool
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(239, 240)
        Me.Controls.Add(Me.dataGridView)
        Me.Controls.Add(Me.optFlatBottom)
        Me.Controls.Add(Me.optStandard)
        Me.Controls.Add(Me.chkFltBtmDrill)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.List1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTool"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Select Tool"
        CType(Me.dataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents sNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents toolDia As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents toolDepth As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
