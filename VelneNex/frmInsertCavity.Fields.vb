' Written for this build: the fields of frmInsertCavity that its code uses and whose declarations are
' missing from the code.
Partial Class frmInsertCavity
    Private cavityStruct As VESTCavityStructure980.CCavityStructure
    Private layoutVariable As VESTReadCavityData980.Extensions.classes.LayoutVariables
    Private utility As VESTReadCavityData980.Extensions.classes.Utility
End Class
