' Written for this build: the fields of frmAddDrill that its code uses and whose declarations are
' missing from the code.
Partial Class frmAddDrill
    Private oCavData As VESTReadCavityData980.Extensions.classes.CavityData
    Private oUtil As VESTReadCavityData980.Extensions.classes.Utility
End Class
