' Written for this build: the fields of frmTool that its code uses and whose declarations are
' missing from the code.
Partial Class frmTool
    Private utility As VESTReadCavityData980.Extensions.classes.Utility
End Class
