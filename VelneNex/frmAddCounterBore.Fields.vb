' Written for this build: the fields of frmAddCounterBore that its code uses and whose declarations are
' missing from the code.
Partial Class frmAddCounterBore
    Private cavityData As VESTReadCavityData980.Extensions.classes.CavityData
End Class
