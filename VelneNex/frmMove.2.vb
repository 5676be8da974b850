Option Strict Off
Option Explicit On
Imports System.runtime.interopservices
imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.sldconstants
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTCavityGraphics980

Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by every frmMove instance; it is handed to frmChangeOrigin before each origin picker
    ''' is created.
    ''' </summary>
    Private Shared resManager As ResManager

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMove))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtDistX = New System.Windows.Forms.TextBox()
        Me.txtDistY = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdChangeOrigin = New System.Windows.Forms.Button()
        Me.txtIncDistY = New System.Windows.Forms.TextBox()
        Me.txtIncDistX = New System.Windows.Forms.TextBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.ScrY = New System.Windows.Forms.HScrollBar()
        Me.ScrX = New System.Windows.Forms.HScrollBar()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.imgUCS = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Frame1.SuspendLayout()
        CType(Me.imgUCS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtDistX
        '
        Me.txtDistX.AcceptsReturn = True
        Me.txtDistX.BackColor = System.Drawing.SystemColors.Window
        Me.txtDistX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDistX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDistX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDistX.Location = New System.Drawing.Point(133, 9)
        Me.txtDistX.MaxLength = 0
        Me.txtDistX.Name = "txtDistX"
        Me.txtDistX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDistX.Size = New System.Drawing.Size(67, 20)
        Me.txtDistX.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtDistX, "X & Y are measured from the origin shown")
        '
        'txtDistY
        '
        Me.txtDistY.AcceptsReturn = True
        Me.txtDistY.BackColor = System.Drawing.SystemColors.Window
        Me.txtDistY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDistY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDistY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDistY.Location = New System.Drawing.Point(133, 36)
        Me.txtDistY.MaxLength = 0
        Me.txtDistY.Name = "txtDistY"
        Me.txtDistY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDistY.Size = New System.Drawing.Size(67, 20)
        Me.txtDistY.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtDistY, "X & Y are measured from the origin shown")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(111, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(14, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Y"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label2, "X & Y are measured from the origine shown")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(111, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(14, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "X"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label1, "X & Y are measured from the origine shown")
        '
        'cmdChangeOrigin
        '
        Me.cmdChangeOrigin.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChangeOrigin.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChangeOrigin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChangeOrigin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChangeOrigin.Location = New System.Drawing.Point(8, 82)
        Me.cmdChangeOrigin.Name = "cmdChangeOrigin"
        Me.cmdChangeOrigin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChangeOrigin.Size = New System.Drawing.Size(89, 23)
        Me.cmdChangeOrigin.TabIndex = 11
        Me.cmdChangeOrigin.Text = "Change Origin"
        Me.ToolTip1.SetToolTip(Me.cmdChangeOrigin, "Change origin")
        Me.cmdChangeOrigin.UseVisualStyleBackColor = True
        '
        'txtIncDistY
        '
        Me.txtIncDistY.AcceptsReturn = True
        Me.txtIncDistY.BackColor = System.Drawing.SystemColors.Window
        Me.txtIncDistY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIncDistY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIncDistY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIncDistY.Location = New System.Drawing.Point(133, 90)
        Me.txtIncDistY.MaxLength = 0
        Me.txtIncDistY.Name = "txtIncDistY"
        Me.txtIncDistY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIncDistY.Size = New System.Drawing.Size(67, 20)
        Me.txtIncDistY.TabIndex = 7
        Me.txtIncDistY.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtIncDistY, "ΔY")
        '
        'txtIncDistX
        '
        Me.txtIncDistX.AcceptsReturn = True
        Me.txtIncDistX.BackColor = System.Drawing.SystemColors.Window
        Me.txtIncDistX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIncDistX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIncDistX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIncDistX.Location = New System.Drawing.Point(133, 63)
        Me.txtIncDistX.MaxLength = 0
        Me.txtIncDistX.Name = "txtIncDistX"
        Me.txtIncDistX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIncDistX.Size = New System.Drawing.Size(67, 20)
        Me.txtIncDistX.TabIndex = 5
        Me.txtIncDistX.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtIncDistX, "ΔX")
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOk.FlatAppearance.BorderSize = 0
        Me.cmdOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(95, 200)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(75, 25)
        Me.cmdOk.TabIndex = 9
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatAppearance.BorderSize = 0
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(175, 200)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.ScrY)
        Me.Frame1.Controls.Add(Me.ScrX)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Label8)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me.Label12)
        Me.Frame1.Controls.Add(Me.Label13)
        Me.Frame1.Controls.Add(Me.Label14)
        Me.Frame1.Controls.Add(Me.Label15)
        Me.Frame1.Controls.Add(Me.Label16)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.Location = New System.Drawing.Point(9, 118)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(240, 70)
        Me.Frame1.TabIndex = 8
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Move"
        '
        'ScrY
        '
        Me.ScrY.AccessibleRole = System.Windows.Forms.AccessibleRole.ScrollBar
        Me.ScrY.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScrY.LargeChange = 25
        Me.ScrY.Location = New System.Drawing.Point(37, 42)
        Me.ScrY.Maximum = 1024
        Me.ScrY.Name = "ScrY"
        Me.ScrY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScrY.Size = New System.Drawing.Size(165, 17)
        Me.ScrY.SmallChange = 5
        Me.ScrY.TabIndex = 6
        Me.ScrY.TabStop = True
        Me.ScrY.Value = 100
        '
        'ScrX
        '
        Me.ScrX.AccessibleRole = System.Windows.Forms.AccessibleRole.ScrollBar
        Me.ScrX.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScrX.LargeChange = 25
        Me.ScrX.Location = New System.Drawing.Point(37, 19)
        Me.ScrX.Maximum = 1024
        Me.ScrX.Name = "ScrX"
        Me.ScrX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScrX.Size = New System.Drawing.Size(165, 17)
        Me.ScrX.SmallChange = 5
        Me.ScrX.TabIndex = 2
        Me.ScrX.TabStop = True
        Me.ScrX.Value = 100
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(7, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(15, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "X"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(7, 44)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(15, 12)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Y"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(208, 21)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(15, 12)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "X"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(208, 44)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(15, 12)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Y"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(220, 21)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(12, 12)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "+"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(220, 44)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(12, 12)
        Me.Label14.TabIndex = 8
        Me.Label14.Text = "+"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(21, 44)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(12, 12)
        Me.Label15.TabIndex = 16
        Me.Label15.Text = "-"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(21, 21)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(12, 12)
        Me.Label16.TabIndex = 15
        Me.Label16.Text = "-"
        '
        'imgUCS
        '
        Me.imgUCS.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.imgUCS.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgUCS.Image = CType(resources.GetObject("imgUCS.Image"), System.Drawing.Image)
        Me.imgUCS.Location = New System.Drawing.Point(9, 10)
        Me.imgUCS.Name = "imgUCS"
        Me.imgUCS.Size = New System.Drawing.Size(62, 63)
        Me.imgUCS.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.imgUCS.TabIndex = 17
        Me.imgUCS.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(104, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(21, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "ΔX"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(104, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(21, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "ΔY"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmMove
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(259, 234)
        Me.Controls.Add(Me.cmdChangeOrigin)
        Me.Controls.Add(Me.txtIncDistY)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.txtIncDistX)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtDistX)
        Me.Controls.Add(Me.txtDistY)
        Me.Controls.Add(Me.imgUCS)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMove"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Move Cavity"
        Me.Frame1.ResumeLayout(False)
        CType(Me.imgUCS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    ''' <summary>
    ''' Shows the dialog modelessly with the SolidWorks frame window as owner, so the call returns
    ''' at once and the dialog stays above the main window.
    ''' </summary>
    Public Sub ShowForm()
        ' The SolidWorks main window owns the dialog.
        Me.Show(New SolidWorksWindow(swapp.Frame.GetHWnd))
    End Sub

    ''' <summary>
    ''' Lets the user pick a new origin. It then rebuilds oCoordSystem from the picker's result on
    ''' OK, or from a snapshot on cancel, redraws the triad and manipulator, refills the X and Y
    ''' boxes relative to that system and moves the cavity to match.
    ''' </summary>
    Private Sub cmdChangeOrigin_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdChangeOrigin.Click
        Dim oTemCoordSys As CoordinateSystem

        ' Snapshot the current system before it is cleaned up and released below, so Cancel can
        ' restore it.
        oTemCoordSys = New CoordinateSystem(swApp, partDoc)

        oTemCoordSys.XAxis = oCoordSystem.XAxis
        oTemCoordSys.YAxis = oCoordSystem.YAxis
        oTemCoordSys.ZAxis = oCoordSystem.ZAxis
        oTemCoordSys.Origin = oCoordSystem.Origin

        ' The dialog and manipulator stay hidden while an origin is picked, and both are shown
        ' again after the choice.
        Me.Hide()
        If Not swManip Is Nothing Then swManip.Visible = False

        frmChangeOrigin.SetResourceManager(resManager)

        ' The picker receives the current system before it is released on the next lines;
        ' afterwards only the picker's own oCoordinateSystem is read.
        Dim oForm As New frmChangeOrigin(swApp, partDoc, oCoordSystem, oface, LengthUnit)
        If Not oCoordSystem Is Nothing Then oCoordSystem.CleanUP()
        oCoordSystem = Nothing
        ' Opens the picker over this dialog's position.
        oForm.Left = Me.Left
        oForm.Top = Me.Top

        oForm.Show(Me)

        ' Pump messages until the origin dialog sets IsOK or isCancel. The child stays usable, but
        ' this method does not continue until then.
        While Not oForm.IsOK And Not oForm.isCancel
            ' DoEvents keeps both forms responsive while this loop spins.
            System.Windows.Forms.Application.DoEvents()
        End While

        ' A new system is built in both outcomes; only the source of its axes and origin differs.
        oCoordSystem = New CoordinateSystem(swApp, partDoc)

        If oForm.IsOK = True Then
            oCoordSystem.XAxis = oForm.oCoordinateSystem.XAxis
            oCoordSystem.YAxis = oForm.oCoordinateSystem.YAxis
            oCoordSystem.ZAxis = oForm.oCoordinateSystem.ZAxis
            oCoordSystem.Origin = oForm.oCoordinateSystem.Origin
            ' The picker's system is released only after its four values have been copied out.
            If Not oForm.oCoordinateSystem Is Nothing Then oForm.oCoordinateSystem.CleanUP()
            oForm.oCoordinateSystem = Nothing
            oForm.Close()
        Else
            ' On cancel, the axes take the snapshot's ArrayData while the origin is assigned
            ' directly.
            oCoordSystem.XAxis.ArrayData = oTemCoordSys.XAxis.ArrayData
            oCoordSystem.YAxis.ArrayData = oTemCoordSys.YAxis.ArrayData
            oCoordSystem.ZAxis.ArrayData = oTemCoordSys.ZAxis.ArrayData
            oCoordSystem.Origin = oTemCoordSys.Origin
        End If

        If Not oTemCoordSys Is Nothing Then oTemCoordSys.CleanUP()
        oTemCoordSys = Nothing
        If Not swManip Is Nothing Then swManip.Visible = True
        oCoordSystem.DoNotShow(1017)
        oCoordSystem.showTriad()
        UpdateManipulatorPosition(True)
        Me.Visible = True

        ' This is checked right after the manipulator update. When it is set, the dialog closes
        ' before any values are recalculated.
        If bInvalidFootprint = True Then
            Me.Close()
            Exit Sub
        End If
        ' Nothing else is recomputed when no cavity center is set.
        If oCavityCenter Is Nothing Then Exit Sub

        ' Convert the cavity center into the chosen system's local frame so its X and Y read
        ' relative to the new origin. It must be turned back with the forward transform further
        ' down, so it ends in model space again.
        oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

        ' Values are rounded to 4 decimals in the display unit, so 12.34567 shows as 12.3457.
        txtDistX.Text = System.Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(0), LengthUnit), 4)
        txtDistY.Text = System.Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(1), LengthUnit), 4)
        If oCavData.IsSunCavity Then
            ' Z stays in internal units and is not rounded; both branches store the same value.
            offsetZfromFace = oNewCavityCenter.ArrayData(2)
        Else
            offsetZfromFace = oNewCavityCenter.ArrayData(2)
        End If
        ' The tags keep the text shown after this recalculation.
        txtDistX.Tag = txtDistX.Text
        txtDistY.Tag = txtDistY.Text
        oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation)
        Me.Refresh()
        ' Scroll bars are reset only after the new X and Y values are in the boxes.
        Call InitilizeScrolBars()
        Try
            ' The cavity moves only when both boxes hold numbers. Exceptions from the move are
            ' caught, so the dialog stays open.
            If IsNumeric(txtDistX.Text) And IsNumeric(txtDistY.Text) Then
                If changeCavityLocation(True, False, False, True) Then
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Also reached by Escape, since this button is the form's CancelButton.
    ''' </summary>
    Private Sub cmdCancel_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
