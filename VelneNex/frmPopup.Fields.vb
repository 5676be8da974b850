' Written for this build: the fields of frmPopup that its code uses and whose declarations are
' missing from the code.
Partial Class frmPopup
    Private oLVar As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
