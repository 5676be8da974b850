' Written for this build: the fields of frmChangeOrigin that its code uses and whose declarations are
' missing from the code.
Partial Class frmChangeOrigin
    Friend oCoordinateSystem As VESTCavityGraphics980.CoordinateSystem
End Class
