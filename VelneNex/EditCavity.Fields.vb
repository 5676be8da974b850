' Written for this build: the fields of EditCavity that its code uses and whose declarations are
' missing from the code.
Partial Class EditCavity
    Private oLayoutVariables As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
