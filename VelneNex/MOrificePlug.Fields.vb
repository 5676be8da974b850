' Written for this build: the module variables of MOrificePlug that the code uses and whose
' declarations are missing from the code.
Partial Module MOrificePlug
    Public selectedCavityData As VESTReadCavityData980.Extensions.classes.CavityData
End Module
