' Written for this build: the fields of frmSelectCavity that its code uses and whose declarations are
' missing from the code.
Partial Class frmSelectCavity
    Private ParentCavitystructure As VESTCavityStructure980.CCavityStructure
    Private oGraphics As VESTCavityGraphics980.CreateGraphics
End Class
