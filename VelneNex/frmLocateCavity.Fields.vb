' Written for this build: the fields of frmLocateCavity that its code uses and whose declarations are
' missing from the code.
Partial Class frmLocateCavity
    Private objLayoutVariable As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
