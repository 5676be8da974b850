Partial Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents cmdUpdatePreview As System.Windows.Forms.Button
    Public WithEvents grpPreview As System.Windows.Forms.GroupBox
    Public WithEvents cmdPreview As System.Windows.Forms.Button
    Public WithEvents txtCavityMcID As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdDrillTool As System.Windows.Forms.Button
    Public WithEvents cmdSpotTool As System.Windows.Forms.Button
    Public WithEvents _txtCircleAngle_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_3 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_4 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_5 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_6 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_7 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_8 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_9 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_10 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_11 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_12 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_3 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_4 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_5 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_6 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_7 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_8 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_9 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_10 As System.Windows.Forms.TextBox
End Class
