' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Namespace VESTCavityStructure980

    ''' <summary>
    ''' Circles of a cavity with a fixed role: the tip cone at the bottom is the drill step
    ''' (circle 12), the cone above it the last of the other steps (circle 11).
    ''' </summary>
    Public Enum enumCavityFeatureTypes As Short
        enumCavTipConeTop = 11
        enumCavTipConeBot = 12
    End Enum

End Namespace
