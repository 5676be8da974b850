<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectFace
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()

        Dim textHolder As String = Me.Text

        Me.resManager.UpdateFromResourceFile(Me.Controls, textHolder)
        Me.Text = textHolder

        Me.resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        If (Not value Is Nothing) And (Not oDocument Is Nothing) Then
            If oDocument.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART Then
                Me.oApp = value
                Me.swMathUtil = oApp.GetMathUtility()
                Me.oFrame = oApp.Frame
                Me.Model = oDocument
                Me.swSelMgr = Model.SelectionManager
                MGeneralFunctions.vCurrentSelectionFilter = oApp.GetSelectionFilters
                MGeneralFunctions.bCurrentSelectionFilterStatus = oApp.GetApplySelectionFilter()
                Me.LengthUnit = nLengthUnit

                Me.oPreviewBody = New VESTCavityGraphics980.CreateGraphics(oApp, Model, LengthUnit)

                Me.isInitialised = True
            End If
        End If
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents chkFace As System.Windows.Forms.CheckBox
    Public WithEvents lblFace As System.Windows.Forms.Label
    Public WithEvents frameShowPorts As System.Windows.Forms.GroupBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectFace))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.chkFace = New System.Windows.Forms.CheckBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.frameShowPorts = New System.Windows.Forms.GroupBox
        Me.lblFace = New System.Windows.Forms.Label
        Me.frameShowPorts.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkFace
        '
        Me.chkFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkFace.BackColor = System.Drawing.SystemColors.Control
        Me.chkFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFace.Image = CType(resources.GetObject("chkFace.Image"), System.Drawing.Image)
        Me.chkFace.Location = New System.Drawing.Point(9, 18)
        Me.chkFace.Name = "chkFace"
        Me.chkFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFace.Size = New System.Drawing.Size(30, 31)
        Me.chkFace.TabIndex = 4
        Me.chkFace.TabStop = False
        Me.chkFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.chkFace, "Select face")
        Me.chkFace.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
        Me.cmdHelp.Location = New System.Drawing.Point(35, 78)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(57, 25)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdHelp, "Help")
        Me.cmdHelp.UseVisualStyleBackColor = True
        Me.cmdHelp.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(169, 78)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.cmdCancel, "Cancel")
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(102, 78)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(57, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.cmdOK, "Ok")
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frameShowPorts
        '
        Me.frameShowPorts.BackColor = System.Drawing.SystemColors.Control
        Me.frameShowPorts.Controls.Add(Me.chkFace)
        Me.frameShowPorts.Controls.Add(Me.lblFace)
        Me.frameShowPorts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameShowPorts.Location = New System.Drawing.Point(8, 6)
        Me.frameShowPorts.Name = "frameShowPorts"
        Me.frameShowPorts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameShowPorts.Size = New System.Drawing.Size(218, 60)
        Me.frameShowPorts.TabIndex = 3
        Me.frameShowPorts.TabStop = False
        Me.frameShowPorts.Text = "Select"
        '
        'lblFace
        '
        Me.lblFace.AutoSize = True
        Me.lblFace.BackColor = System.Drawing.SystemColors.Control
        Me.lblFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFace.Location = New System.Drawing.Point(46, 28)
        Me.lblFace.Name = "lblFace"
        Me.lblFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFace.Size = New System.Drawing.Size(124, 14)
        Me.lblFace.TabIndex = 5
        Me.lblFace.Text = "Face for cavity insertion"
        '
        'frmSelectFace
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(233, 112)
        Me.Controls.Add(Me.frameShowPorts)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectFace"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MDTools: Select Face"
        Me.frameShowPorts.ResumeLayout(False)
        Me.frameShowPorts.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
