' Written for this build: the fields of frmAddModifyCavity that its code uses and whose declarations are
' missing from the code.
Partial Class frmAddModifyCavity
    Friend CavityDataToEdit As VESTReadCavityData980.Extensions.classes.CavityData
    Private oUtility As VESTReadCavityData980.Extensions.classes.Utility
    Private oNetInfo As VESTNetColor980.CNetColor
End Class
