' Written for this build: the fields of CavityByRevolution that its code uses and whose declarations are
' missing from the code.
Partial Class CavityByRevolution
    Private utility As VESTReadCavityData980.Extensions.classes.Utility
    Private layoutVariables As VESTReadCavityData980.Extensions.classes.LayoutVariables
    Private tmpStructureToStoreAddedOP As VESTCavityStructure980.CCavityStructure
End Class
