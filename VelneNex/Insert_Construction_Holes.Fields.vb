' Written for this build: the fields of Insert_Construction_Holes that its code uses and whose declarations are
' missing from the code.
Partial Class Insert_Construction_Holes
    Private ConnCavity1 As VESTReadCavityData980.Extensions.classes.CavityData
    Private ConnCavity2 As VESTReadCavityData980.Extensions.classes.CavityData
    Private oLVar As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
