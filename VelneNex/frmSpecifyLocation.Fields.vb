' Written for this build: the fields of frmSpecifyLocation that its code uses and whose declarations are
' missing from the code.
Partial Class frmSpecifyLocation
    Private oCavityStruct As VESTCavityStructure980.CCavityStructure
    Private oCoordinateSystem As VESTCavityGraphics980.CoordinateSystem
    Private oGraphics As VESTCavityGraphics980.CreateGraphics
    Private oLayoutVariables As VESTReadCavityData980.Extensions.classes.LayoutVariables
    Private oUtil As VESTReadCavityData980.Extensions.classes.Utility
    Private invokeCavityToUpdate As Boolean
End Class
