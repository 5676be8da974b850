' Written for this build: the fields of frmSpecifySlotLocation that its code uses and whose declarations are
' missing from the code.
Partial Class frmSpecifySlotLocation
    Private ConnectingCavData As VESTReadCavityData980.Extensions.classes.CavityData
    Private oCavity As VESTReadCavityData980.Extensions.classes.CavityData
    Private oSlotGraphics As VESTCavityGraphics980.CreateGraphics
    Public oSlotStruct As VESTCavityStructure980.CCavityStructure
    Private oUtil As VESTReadCavityData980.Extensions.classes.Utility
End Class
