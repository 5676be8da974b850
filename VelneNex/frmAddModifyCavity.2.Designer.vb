Partial Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    Public WithEvents _txtCircleDia_11 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_12 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_3 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_4 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_5 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_6 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_7 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_8 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_9 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_10 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_11 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDepth_12 As System.Windows.Forms.TextBox
    Public WithEvents txtThreadClass As System.Windows.Forms.TextBox
    Public WithEvents txtThreadSize As System.Windows.Forms.TextBox
    Public WithEvents txtThreadCircle As System.Windows.Forms.TextBox
    Public WithEvents txtThreadPitch As System.Windows.Forms.TextBox
    Public WithEvents txtThreadCircle1 As System.Windows.Forms.TextBox
    Public WithEvents txtThreadSize1 As System.Windows.Forms.TextBox
    Public WithEvents txtThreadClass1 As System.Windows.Forms.TextBox
    Public WithEvents txtThreadPitch1 As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblMaxDrillDia As System.Windows.Forms.Label
    Public WithEvents _Label_0 As System.Windows.Forms.Label
    Public WithEvents _Label_1 As System.Windows.Forms.Label
    Public WithEvents _Label_2 As System.Windows.Forms.Label
    Public WithEvents _Label_3 As System.Windows.Forms.Label
    Public WithEvents _Label_4 As System.Windows.Forms.Label
    Public WithEvents _Label_5 As System.Windows.Forms.Label
    Public WithEvents _Label_6 As System.Windows.Forms.Label
    Public WithEvents lblStep1 As System.Windows.Forms.Label
    Public WithEvents lblStep2 As System.Windows.Forms.Label
    Public WithEvents lblStep3 As System.Windows.Forms.Label
    Public WithEvents lblStep4 As System.Windows.Forms.Label
    Public WithEvents lblStep5 As System.Windows.Forms.Label
    Public WithEvents lblStep6 As System.Windows.Forms.Label
    Public WithEvents lblStep7 As System.Windows.Forms.Label
    Public WithEvents lblStep8 As System.Windows.Forms.Label
    Public WithEvents lblStep9 As System.Windows.Forms.Label
    Public WithEvents lblStep10 As System.Windows.Forms.Label
    Public WithEvents lblStep11 As System.Windows.Forms.Label
    Public WithEvents _Label_18 As System.Windows.Forms.Label
    Public WithEvents _Label_19 As System.Windows.Forms.Label

End Class
