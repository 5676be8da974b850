' Written for this build: the fields of frmAllignCavity that its code uses and whose declarations are
' missing from the code.
Partial Class frmAllignCavity
    Private oCavDataWith As VESTReadCavityData980.Extensions.classes.CavityData
    Private oCoordinateSystem As VESTCavityGraphics980.CoordinateSystem
    Private oLVar As VESTReadCavityData980.Extensions.classes.LayoutVariables
    Private oUtil As VESTReadCavityData980.Extensions.classes.Utility
    ' A type the code declares variables of and never uses.
    Private Class shaftLine
    End Class
End Class
