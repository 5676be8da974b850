' Written for this build: the fields of FInsertOffsetHole that its code uses and whose declarations are
' missing from the code.
Partial Class FInsertOffsetHole
    Private coordinateSystem As VESTCavityGraphics980.CoordinateSystem
    Private layoutVariable As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
