' Written for this build: the fields of frmDisplayFPEnvelope that its code uses and whose declarations are
' missing from the code.
Partial Class frmDisplayFPEnvelope
    Private olayoutVariable As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
