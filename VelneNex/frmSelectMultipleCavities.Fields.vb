' Written for this build: the fields of frmSelectMultipleCavities that its code uses and whose declarations are
' missing from the code.
Partial Class frmSelectMultipleCavities
    Private cavitydata As VESTReadCavityData980.Extensions.classes.CavityData
    Private layoutVariable As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
