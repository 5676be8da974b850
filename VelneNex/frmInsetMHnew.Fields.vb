' Written for this build: the fields of frmInsetMHnew that its code uses and whose declarations are
' missing from the code.
Partial Class frmInsetMHnew
    Private oCavityStruct As VESTCavityStructure980.CCavityStructure
    Private oGraphics As VESTCavityGraphics980.CreateGraphics
    Private oLVariable As VESTReadCavityData980.Extensions.classes.LayoutVariables
    Private oUtility As VESTReadCavityData980.Extensions.classes.Utility
End Class
