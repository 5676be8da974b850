' Written for this build: the command numbers frmSelectCavity is opened with
' (frmSelectCavity.GetInstance(..., command)), in the order its Select Case lists them.
Public Enum SelectCavityCalloutID
    MDTools = 0
    EditCavity = 1
    MoveCavity = 2
    DeleteCavity = 3
    RotateFootprint = 4
    EditFootprint = 5
    CopyCavity = 6
    InsertOffsetHole = 7
    InsertOrificePlugonCavity = 8
    AddDrill = 9
    ReplaceCavity = 10
    AddCounterBore = 11
    ReplaceAllCavity = 12
    DeActivateCavity = 13
End Enum
