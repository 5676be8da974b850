' Written for this build: the fields of frmInsertMountingHole that its code uses and whose
' declarations are missing from the code.
Partial Class frmInsertMountingHole
    Private layoutVariable As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
