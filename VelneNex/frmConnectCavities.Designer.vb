Partial Class frmConnectCavities
    Inherits System.Windows.Forms.Form

    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents frmConnectingCavities As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtYVal As System.Windows.Forms.TextBox
    Public WithEvents txtXVal As System.Windows.Forms.TextBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents scrY As System.Windows.Forms.HScrollBar
    Public WithEvents scrX As System.Windows.Forms.HScrollBar
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents chkSlectCavity As System.Windows.Forms.CheckBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents frameLocation As System.Windows.Forms.GroupBox
End Class
