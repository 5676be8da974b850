' Written for this build: the fields of frmHideUnHideCavitiesCenter that its code uses and whose declarations are
' missing from the code.
Partial Class frmHideUnHideCavitiesCenter
    Private oLayoutVariables As VESTReadCavityData980.Extensions.classes.LayoutVariables
End Class
