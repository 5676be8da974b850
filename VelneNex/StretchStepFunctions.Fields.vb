' Written for this build: the fields of StretchStepFunctions that its code uses and whose declarations are
' missing from the code.
Partial Class StretchStepFunctions
    Friend CavityDataToStretch As VESTReadCavityData980.Extensions.classes.CavityData
End Class
