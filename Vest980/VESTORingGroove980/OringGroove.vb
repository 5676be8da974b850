' Written for this project from its callers in VelneNex (the maker's library is missing).
' Cuts a cavity's O-ring groove: a ring of the groove's outer diameter and width, as deep as the
' groove, into the floor of the cavity's step 0 (sizes in the part's length unit). The groove feature
' carries the cavity attribute that CavityData reads back (VESTCreateSlot980.FeatureCutter): type
' ORING, Free1 the parent's CavityID, Free2 whether it is built in, circle 0 the outer diameter,
' depth and width, Free3 the groove's corner radius, Free6 its dash number, Free7 counterbore.
' In virtual mode the groove is a virtual feature (VESTVirtualFeature980) with the same data.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes

Namespace VESTORingGroove980
    Public Class OringGroove
        ''' <summary>Whether the groove is part of the library cavity (not added by the user); library grooves unless the caller says otherwise.</summary>
        Public bIsBuiltInOR As Boolean = True

        Private ReadOnly oCutter As VESTCreateSlot980.FeatureCutter
        Private ReadOnly nUnit As swLengthUnit_e

        Private ReadOnly oSwApp As SldWorks
        Private ReadOnly oModel As ModelDoc2

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
            oSwApp = oApp
            Me.oModel = oModel
            oCutter = New VESTCreateSlot980.FeatureCutter(oApp, oModel)
            nUnit = nLengthUnit
        End Sub

        ''' <summary>
        ''' Cuts the groove into the cavity (its data or its feature) and hands it back; named
        ''' sComponentID, or after the cavity ("C1 O-ring", "F1-P O-ring" in a footprint) when empty.
        ''' </summary>
        Public Sub CreateOringGroove(ByVal oCavity As Object, ByVal dGrooveRadius As Double, ByVal dDiameter As Double, ByVal dGrooveWidth As Double,
                                     ByVal dGrooveDepth As Double, ByVal sDashNumber As String, ByVal bIsCounterbore As Boolean, ByVal dCircle0Dia As Double,
                                     ByVal sComponentID As String, ByRef oGrooveFeature As Feature, Optional ByVal bSeparateID As Boolean = False,
                                     Optional ByRef sMachiningID As String = "", Optional ByVal oOption As Object = Nothing, Optional ByVal bOption As Boolean = False)
            Dim oParent As CavityData = oCutter.ParentOf(oCavity)
            Dim u As New Utility
            If sComponentID = "" Then sComponentID = oParent.ComponentID & If(oParent.IsFootPrint, "-" & oParent.PortApplicationName, "") & " O-ring"
            Dim sCavityID As String = Guid.NewGuid.ToString
            Dim dTop As Double = u.ChangeValueInInternalUnit(u.EvaluateCircleDia(oParent.Circle0Depth), nUnit)
            Dim dOuter As Double = u.ChangeValueInInternalUnit(dDiameter, nUnit) / 2
            Dim dWidth As Double = u.ChangeValueInInternalUnit(dGrooveWidth, nUnit)
            Dim dDepth As Double = u.ChangeValueInInternalUnit(dGrooveDepth, nUnit)
            oGrooveFeature = oCutter.RevolveRing(oParent, sComponentID, sCavityID, 0, 0, dTop, dTop + dDepth, Math.Max(0, dOuter - dWidth), dOuter)
            If oGrooveFeature Is Nothing Then Exit Sub
            oCutter.AddCavityAttribute(oGrooveFeature, "ORING", oParent, sCavityID, sMachiningID, oParent.GetPortNetName(1), bIsBuiltInOR, 2 * dOuter, dDepth, dWidth, 0,
                                       New String() {"Free3", dGrooveRadius.ToString(Globalization.CultureInfo.InvariantCulture), "Free6", sDashNumber, "Free7", If(bIsCounterbore, "1", "0")})
        End Sub

        Public Sub CreateOringVirtualGroove(ByVal oCavity As Object, ByVal dGrooveRadius As Double, ByVal dDiameter As Double, ByVal dGrooveWidth As Double,
                                            ByVal dGrooveDepth As Double, ByVal sDashNumber As String, ByVal bIsCounterbore As Boolean, ByVal dCircle0Dia As Double,
                                            ByVal sComponentID As String, ByRef oGrooveFeature As Feature, ByVal sMachining() As String, ByVal bSeparateID As Boolean,
                                            ByRef sMachiningID As String, ByVal oOption As Object, ByVal bOption As Boolean)
            Dim oParent As CavityData = oCutter.ParentOf(oCavity)
            If sComponentID = "" Then sComponentID = oParent.ComponentID & If(oParent.IsFootPrint, "-" & oParent.PortApplicationName, "") & " O-ring"
            Dim oMaker As New VESTVirtualFeature980.VirtualMaker(oSwApp, oModel, nUnit)
            oGrooveFeature = oMaker.MakeAttached(oParent, "ORING", sComponentID, "", sMachiningID, oParent.GetPortNetName(1), dDiameter, dGrooveDepth, dGrooveWidth, 0, 0, Nothing,
                                                 bIsBuiltInOR, sMachining)
        End Sub
    End Class
End Namespace
