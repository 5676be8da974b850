Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form


End Class
