' Written for this project from its callers in VelneNex (the maker's library is missing).
' Slots: cuts an undercut (a groove in the cavity wall) or a slot into a cavity of the part and hands
' the feature back. Each carries the cavity attribute (MDToolsS/WCCavityAttributes3_1) that
' VESTReadCavityData980's CavityData reads: CavityType UNDERCUT or SLOT, Free1 the parent's CavityID,
' Free2 whether it is built in, circle 0 its diameter, depth and height (undercut) or width (slot).
' Its sketch on the block face (Cavity-ID-...) holds its centre, as a cavity's does, tied to the
' cavity's centre (a slot's tying dimensions named in Free8, as frmMove keeps them); an undercut's
' profile has the depth of the cavity's step 0 as a dimension along the axis.
' SlotData and UnderCutdata read and write a slot's or undercut's data through CavityData.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes

Namespace VESTCreateSlot980
    Public Class Slots
        Private ReadOnly oCutter As FeatureCutter

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal sAccessCode As String)
            oCutter = New FeatureCutter(oApp, oModel)
        End Sub

        ''' <summary>
        ''' Cuts an undercut into the parent cavity: a ring of radius dRadius and height dHeight whose
        ''' middle lies dDepth below the face, its axis dCenterOffset off the cavity's, turned by
        ''' oRotation degrees (lengths in metres). Hands back Nothing when it misses the part.
        ''' </summary>
        Public Sub DrawUndercutFeature(ByVal oParentCavity As Object, ByVal sComponentID As String, ByVal dCenterOffset As Double, ByVal dHeight As Double,
                                       ByVal dDepth As Double, ByVal dRadius As Double, ByVal oRotation As Object, ByVal sNetName As String, ByVal sCavityID As String,
                                       ByVal sMachiningID As String, ByVal bOption As Boolean, ByRef oUnderCutFeature As Feature, ByVal bIsBuiltIn As Boolean,
                                       ByVal bMandatory As Boolean)
            Dim oParent As CavityData = oCutter.ParentOf(oParentCavity)
            Dim dRotation As Double = oCutter.Number(oRotation)
            oUnderCutFeature = oCutter.RevolveRing(oParent, sComponentID, sCavityID, dCenterOffset, dRotation, dDepth - dHeight / 2, dDepth + dHeight / 2, 0, dRadius, oCutter.StepDepth(oParent))
            If oUnderCutFeature Is Nothing Then Exit Sub
            oCutter.AddCavityAttribute(oUnderCutFeature, "UNDERCUT", oParent, sCavityID, sMachiningID, sNetName, bIsBuiltIn, 2 * dRadius, dDepth, dHeight, dRotation,
                                       New String() {"Centeroffset", oCutter.ToUnit(dCenterOffset), "Free5", oCutter.ToUnit(dCenterOffset)})
        End Sub

        ''' <summary>
        ''' Cuts a slot beside the parent cavity: a slot dWidth long (centre to centre) and
        ''' dDiameter wide, turned by oRotation degrees, dDepth deep into the face, centred on
        ''' oCenterPoint (model coordinates; the cavity's centre when Nothing).
        ''' </summary>
        Public Sub DrawSlotFeature(ByVal oParentFeature As Feature, ByVal sComponentID As String, ByVal dWidth As Double, ByVal dDepth As Double,
                                   ByVal dDiameter As Double, ByVal oRotation As Object, ByVal sNetName As String, ByVal sCavityID As String,
                                   ByVal sMachiningID As String, ByRef oSlotFeature As Feature, ByVal oOption As Object, ByVal oCenterPoint As MathPoint)
            Dim oParent As CavityData = oCutter.ParentOf(oParentFeature)
            Dim dRotation As Double = oCutter.Number(oRotation)
            Dim sDimensions As String = ""
            oSlotFeature = oCutter.CutSlot(oParent, sComponentID, sCavityID, oCenterPoint, dRotation, dWidth, dDiameter, dDepth, sDimensions)
            If oSlotFeature Is Nothing Then Exit Sub
            ' Free8: the dimensions that tie the slot to the cavity's centre, as frmMove keeps them.
            oCutter.AddCavityAttribute(oSlotFeature, "SLOT", oParent, sCavityID, sMachiningID, sNetName, False, dDiameter, dDepth, dWidth, dRotation,
                                       If(sDimensions = "", Nothing, New String() {"Free8", sDimensions}))
        End Sub
    End Class

    ''' <summary>The data of a slot feature of the part.</summary>
    Public Class SlotData
        Protected oData As VESTReadCavityData980.Extensions.classes.CavityData

        Public Sub New(ByVal oApp As SldWorks, ByVal oFeature As Feature, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
            oData = New VESTReadCavityData980.Extensions.classes.CavityData(oApp, oFeature, oModel, nLengthUnit)
            oData.PrepareCavityForRead()
        End Sub

        Public Property Circle0Depth As String
            Get
                Return oData.Circle0Depth
            End Get
            Set(ByVal value As String)
                oData.Circle0Depth = value
            End Set
        End Property

        ''' <summary>Writes the changed data back to the feature.</summary>
        Public Sub Update()
            oData.Update()
        End Sub
    End Class

    ''' <summary>The data of an undercut feature of the part.</summary>
    Public Class UnderCutdata
        Inherits SlotData

        Public Sub New(ByVal oApp As SldWorks, ByVal oFeature As Feature, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
            MyBase.New(oApp, oFeature, oModel, nLengthUnit)
        End Sub

        Public ReadOnly Property Circle0Angle As String
            Get
                Return oData.Circle0Angle
            End Get
        End Property

        Public Property Port1NetName As String
            Get
                Return oData.GetPortNetName(1)
            End Get
            Set(ByVal value As String)
                oData.SetPortNetName(1, value)
            End Set
        End Property
    End Class
End Namespace
