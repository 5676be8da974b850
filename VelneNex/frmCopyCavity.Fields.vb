' Written for this build: the fields of frmCopyCavity that its code uses and whose declarations are
' missing from the code.
Partial Class frmCopyCavity
    Private oCavData As VESTReadCavityData980.Extensions.classes.CavityData
    Private oLayoutVariables As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
