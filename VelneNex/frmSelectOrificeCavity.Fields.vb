' Written for this build: the fields of frmSelectOrificeCavity that its code uses and whose declarations are
' missing from the code.
Partial Class frmSelectOrificeCavity
    Private oLayoutVariables As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
