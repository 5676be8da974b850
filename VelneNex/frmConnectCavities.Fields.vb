' Written for this build: the fields of frmConnectCavities that its code uses and whose declarations are
' missing from the code.
Partial Class frmConnectCavities
    Private oCavDataConnCavity As VESTReadCavityData980.Extensions.classes.CavityData
    Private oCoordSystem As VESTCavityGraphics980.CoordinateSystem
    Private oGraphics As VESTCavityGraphics980.CreateGraphics
    Private oLayoutVariables As VESTReadCavityData980.Extensions.classes.LayoutVariables
    Private oUtil As VESTReadCavityData980.Extensions.classes.Utility
End Class
