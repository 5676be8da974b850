' Recomputes where a connecting cavity should sit on the face, and how deep and wide it should be
' drilled, so that it reaches the chosen ports of one or two existing cavities. It writes the
' result into the form's X, Y and drill diameter boxes, picks a tool and can redraw the preview.
' Each selected cavity is handled in turn to get a face point, a port point and a distance to
' center. A second stage combines them, branching on whether the two cavities are parallel and
' which of them has a bottom port. Form fields such as oCenterpoint, oCavityAxis, oFaceForCavity,
' oCavDataConnCavity, dFinalDepth and the oBottomPrtCav bodies carry state in and out. The
' per-cavity stage must therefore finish before the combining stage, and the final diameter must
' be settled before the tool is picked.
#Region "Imports"
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980
Imports VESTCavityGraphics980
Imports VESTCavityBrowser980
Imports VESTDRC980
Imports VESTManifold980
Imports VESTNetColor980
Imports VESTCreateSlot980
Imports VESTVirtualFeature980
Imports VESTAssyEnvelope980
Imports VESTORinggroove980
Imports VESTEmbossText980
Imports TeltaTo980
Imports VESTMDToolsSettings980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swcommands
Imports System.Runtime.InteropServices
Imports VestLocalization
#End Region

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region "Methods"
    ''' <summary>
    ''' Runs the whole placement calculation from the current selections. With IsCC True the
    ''' axis-meeting tests for each cavity are skipped, and the port point alone decides the face
    ''' point and distance. With showGraphics False everything is computed and written to the text
    ''' boxes, but the preview is not rebuilt and the connecting cavity's drill data is not touched.
    ''' Several Exit Sub paths return midway, leaving whatever fields were already set.
    ''' </summary>
    Public Sub UpdateForConnectingCavityold(Optional ByVal IsCC As Boolean = False, Optional ByVal showGraphics As Boolean = True)

        ' OK is enabled before any checks, so it stays enabled on every early return below,
        ' including the parallel-cavity and drill-depth messages.
        cmdOK.Enabled = True

        Dim oPt As MathPoint = Nothing 'Cavity Center Pt for the cavity being connected to the Reference cavity
        Dim oAxis As MathVector = Nothing
        Dim dInterSectX As Double
        Dim dInterSectY As Double
        Dim oPortPt As MathPoint 'Port diameter center pt used for the cavity being connected
        Dim oPort1CenterPt As MathPoint = Nothing 'Port diameter center pt for Cavity 1
        Dim oPort2CenterPt As MathPoint = Nothing 'Port diameter center pt for Cavity 2
        Dim oPort1CenterPtOnTip As MathPoint = Nothing 'Port diameter center pt on the Port side for Cavity 1
        Dim oPort2CenterPtOnTip As MathPoint = Nothing 'Port diameter center pt on the Port side for Cavity 2
        Dim oIntersectPt1 As MathPoint = Nothing
        Dim oIntersectPt2 As MathPoint = Nothing
        Dim oPtOnNewAxis As MathPoint = Nothing 'Intersection pt on the center line axis of the new cavity
        Dim oPtOnCavAxis As MathPoint = Nothing 'Intersection pt on the center line axis of the connected cavity
        Dim oTempPt1 As MathPoint = Nothing
        Dim oTempPt2 As MathPoint = Nothing
        Dim oCenterPtToExtend1 As MathPoint = Nothing 'Extended Center pt for Cavity 1 target cavity
        Dim oCenterPtToExtend2 As MathPoint = Nothing 'Extended Center pt for Cavity 2 from the reference cavity
        Dim i As Short
        Dim dCirclePointDist1 As Double
        Dim oCavData10 As CavityData

        ' Per-call reset: the bottom-port flags start False, so only GetPortDiaAndDepth can turn
        ' them on. dFinalDia starts at 0, so the later zero checks fall back to the drill box,
        ' which is restored from its Tag before either cavity proposes a value. dFinalDepth and
        ' the per-cavity distance fields are not reset here and keep their earlier values until a
        ' branch assigns them.
        Cav1isBottomPort = False
        Cav2isBottomPort = False
        dFinalDia = 0
        txtDrillDiameter.Text = txtDrillDiameter.Tag
        chkQdFlip.CheckState = CheckState.Unchecked
        Dim sPortNumber As Short
        Dim sPortDiameter As String
        Dim dCirDepth As Double
        Dim iCavDrillDepth As Double
        Dim dDrillDia1 As Double
        Dim dDrillDepth As Double
        Dim dTapHeadDist As Double
        Dim dTapHeadDist2 As Double
        Dim dCav1DrillDia As Double, dCav2DrillDia As Double
        Dim dTempDiaGCavity1 As Double
        Dim dTempDiaGCavity2 As Double
        Dim dTempDiaAtTip As Double
        Dim dDistance As Double
        Dim iColor As Integer
        ' Offset of the connecting cavity, evaluated and brought into internal units once. Every
        ' distance-to-center and final depth below adds it. Example: a meeting point 0.012 from
        ' the face with an offset of 0.0005 gives 0.0125.
        Dim dOffset As Double = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavDataConnCavity.OffsetDistance), LengthUnit)

        ' Cavity 1 is processed only when both a cavity and a port number are chosen. If either is
        ' missing, its fields keep their earlier values and the combining stage takes the
        ' single-cavity branch at the end.
        Dim Cav1HasFoodPrnt As Boolean = If(Not ConnectingCavity1 Is Nothing And Trim(ComboConnectingCavity1Port.Text) <> "", True, False)

        If Cav1HasFoodPrnt = True Then

            oCavData10 = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

            ' Nothing for cavity 1 is updated unless PrepareCavityForRead returns True; on False
            ' the block is skipped without a message.
            If oCavData10.PrepareCavityForRead = True Then

                Dim dOffset1 As Double
                dOffset1 = If(oCavData10.IsSunCavity, oCavData10.OffsetDistance, 0)

                ' The center and axis are read into the shared locals oPt and oAxis and also kept
                ' in oCav1CPt and oCav1Axis. The combining stage needs cavity 1's geometry after
                ' cavity 2 has overwritten oPt and oAxis.
                oCavData10.CavityCenterModelCord(oPt)
                oCav1CPt = oPt
                oCavData10.CavityAxis(oAxis)
                oCav1Axis = oAxis
                ' A cavity whose axis is parallel to the connecting cavity's axis is rejected. The
                ' selection is dropped, its port list cleared, and the method returns before any
                ' placement or preview is done.
                If AreCavitiesParallel(oCavityAxis, oAxis) Then
                    ConnectingCavity1 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                End If
                ' Drill diameter and drill depth of cavity 1 in internal units. dCavity1Depth is
                ' used just below as the length of the probe segments along both axes, and the
                ' combining stage later overwrites it with a depth measured from cavity 1's
                ' center.
                dCav1BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavData10.GetDrillDia()), LengthUnit)
                dCavity1Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavData10.GetDrillDepth()), LengthUnit)
                ' The port combo text is converted with CShort, so non-numeric text throws here.
                ' The same port number then feeds the net name, port size and tool pick.
                sPortNumber = CShort(ComboConnectingCavity1Port.Text)
                sNetNameCavity1 = oCavData10.GetPortNetName(sPortNumber)

                ' Cav1PortDia, Cav1PortDepth, Cav1CavityDiaAtPort and Cav1isBottomPort are handed
                ' to this call and read right after it, so this is where they take their values
                ' for this cavity. The bottom-port flag selects every later branch for cavity 1.
                GetPortDiaAndDepth(sPortNumber, Cav1PortDia, Cav1PortDepth, Cav1CavityDiaAtPort, Cav1isBottomPort, oCavData10, LengthUnit)

                sPortDiameter = oCavData10.GetPortDiameter(sPortNumber)
                ' A tool is picked for the port diameter with depth 0 before the final diameter is
                ' known. The pick near the end of the method uses the final diameter and depth.
                PickTool(swApp, LengthUnit, sPortDiameter, 0, False, False)

                Cav1NetName = oCavData10.GetPortNetName(sPortNumber)

                Cav1TipDepth = GetCavTipDepth(oCavData10)
                ' Side port: the port is modelled as a band along cavity 1's axis, from the port
                ' depth minus half the port diameter to the port depth plus half. Example: port
                ' depth 20 and diameter 6 give band ends 17 and 23 from the cavity center.
                If Cav1isBottomPort = False Then

                    oPort1CenterPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + (Cav1PortDepth - (Cav1PortDia / 2)) * oAxis.ArrayData(0), oPt.ArrayData(1) + (Cav1PortDepth - (Cav1PortDia / 2)) * oAxis.ArrayData(1), oPt.ArrayData(2) + (Cav1PortDepth - (Cav1PortDia / 2)) * oAxis.ArrayData(2))
                    oPort1CenterPtOnTip = CreatePoint(swMathUtil, oPt.ArrayData(0) + (Cav1PortDepth + (Cav1PortDia / 2)) * oAxis.ArrayData(0), oPt.ArrayData(1) + (Cav1PortDepth + (Cav1PortDia / 2)) * oAxis.ArrayData(1), oPt.ArrayData(2) + (Cav1PortDepth + (Cav1PortDia / 2)) * oAxis.ArrayData(2))
                    dDrillDia1 = Cav1PortDia
                    'To get the max orifice circle diameter and use drill dia as it is equal to the max circle diameter except for TCHD type cavities 
                    If evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) = 0 And evaluateCircleDia(sPortDiameter) <> 0 Then
                        ' With MaxCircle12Dia evaluating to 0 there is nothing to compare against,
                        ' so a non-zero port diameter is taken as is.
                        txtDrillDiameter.Text = sPortDiameter
                    Else
                        ' Otherwise the smaller of the port and max-circle diameters goes in the
                        ' box: port 6 with max 8 keeps 6, and port 10 with max 8 gives 8. An empty
                        ' or "0" port string leaves the box at its Tag value even when it
                        ' evaluates below the maximum.
                        If evaluateCircleDia(sPortDiameter) < evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                            If sPortDiameter <> "" And sPortDiameter <> "0" Then
                                txtDrillDiameter.Text = sPortDiameter
                            End If
                        Else
                            txtDrillDiameter.Text = oCavDataConnCavity.MaxCircle12Dia
                        End If
                    End If
                Else
                    ' Bottom port: the band starts at the port depth plus the depth of circle 0,
                    ' except for type DH, where it starts at the cavity center itself.
                    If UCase(Trim(oCavData10.CavityType)) <> "DH" Then
                        dCirDepth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavData10.GetPortDepth(sPortNumber)) + oUtil.EvaluateCircleDia(oCavData10.GetCircleDepth(0)), LengthUnit)
                    Else
                        dCirDepth = 0
                    End If
                    ' Walks down from index 12 to the highest circle index whose diameter string
                    ' is not empty.
                    i = 12
                    Do While oCavData10.GetCircleDia(i) = "" And i >= 0
                        i = i - 1
                    Loop
                    dDrillDia1 = evaluateCircleDia(oCavData10.GetCircleDia(i)) * UnitConverter

                    ' The bottom-port band runs from dCirDepth to the port depth plus the tip
                    ' depth along cavity 1's axis, so its far end lies the tip depth beyond the
                    ' port depth.
                    oPort1CenterPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + (dCirDepth) * oAxis.ArrayData(0), oPt.ArrayData(1) + (dCirDepth) * oAxis.ArrayData(1), oPt.ArrayData(2) + (dCirDepth) * oAxis.ArrayData(2))

                    oPort1CenterPtOnTip = CreatePoint(swMathUtil, oPt.ArrayData(0) + (Cav1PortDepth + Cav1TipDepth) * oAxis.ArrayData(0), oPt.ArrayData(1) + (Cav1PortDepth + Cav1TipDepth) * oAxis.ArrayData(1), oPt.ArrayData(2) + (Cav1PortDepth + Cav1TipDepth) * oAxis.ArrayData(2))

                    ' For a bottom port the drill box takes the connecting cavity's own drill
                    ' diameter, not the port size.
                    txtDrillDiameter.Text = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
                End If

                ' dCirDepth is recomputed from the deepest defined circle, replacing the value
                ' used for the band above; this new value drives oPortPt below. Circle 0 and
                ' circle 12 depths are taken alone, while any other circle adds circle 0's depth.
                ' Example: last defined circle 5 at depth 10, with circle 0 at depth 3, gives 13
                ' times UnitConverter.
                i = 12
                Do While oCavData10.GetCircleDia(i) = "" And i >= 0
                    i = i - 1
                Loop
                If i = 0 Or i = 12 Then 'Tip circle or drill circle
                    dCirDepth = evaluateCircleDia(oCavData10.GetCircleDepth(i)) * UnitConverter
                Else
                    dCirDepth = (evaluateCircleDia(oCavData10.GetCircleDepth(i)) + evaluateCircleDia(oCavData10.GetCircleDepth(0))) * UnitConverter
                End If

                ' The drill diameter is read back from the text box, so it reflects whichever rule
                ' above set the box. dMaxOffset1 then bounds how far apart the two axes may be for
                ' the meeting point to be used.
                dCav1DrillDia = evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter
                dMaxOffset1 = GetMaxOffset(Cav1CavityDiaAtPort, dCav1DrillDia)

                If Cav1isBottomPort = True Then 'Connect with stnd bottom ports
                    ' Bottom port point: when the port is no wider than the connecting cavity's
                    ' circle 12, the point is pulled back by half the difference between port and
                    ' drill diameters. Example: dCirDepth 30, port 10 and drill 6 give 28 along
                    ' the axis. A wider port uses dCirDepth unchanged.
                    If evaluateCircleDia(Cav1PortDia) <= evaluateCircleDia(oCavDataConnCavity.GetCircleDia(12)) * UnitConverter Then 'Port dia less than the oil or Orifice plug dia
                        oPortPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + (dCirDepth - (Cav1PortDia - dCav1DrillDia) / 2) * oAxis.ArrayData(0), oPt.ArrayData(1) + (dCirDepth - (Cav1PortDia - dCav1DrillDia) / 2) * oAxis.ArrayData(1), oPt.ArrayData(2) + (dCirDepth - (Cav1PortDia - dCav1DrillDia) / 2) * oAxis.ArrayData(2))
                    Else
                        oPortPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + (dCirDepth) * oAxis.ArrayData(0), oPt.ArrayData(1) + (dCirDepth) * oAxis.ArrayData(1), oPt.ArrayData(2) + (dCirDepth) * oAxis.ArrayData(2))
                    End If
                    If IsCC = False Then

                        ' Two probe segments of length dCavity1Depth are passed to
                        ' GetIntersectionPoints: one along the connecting cavity's axis from
                        ' oCenterpoint, one along cavity 1's axis from its center. The call fills
                        ' oPtOnNewAxis and oPtOnCavAxis, and their separation is what gets
                        ' compared with dMaxOffset1.
                        oIntersectPt1 = CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2))
                        oIntersectPt2 = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2))
                        Call GetIntersectionPoints(swMathUtil, oCenterpoint, oIntersectPt1, oCav1CPt, oIntersectPt2, oPtOnNewAxis, oPtOnCavAxis, dInterSectX, dInterSectY) 'To find the port dia center point at bottom

                        ' Distance from cavity 1's center to its axis point, used to test whether
                        ' that point lies deeper than the start of the port band.
                        dCirclePointDist1 = GetDistanceBetweenPoints(oCav1CPt, oPtOnCavAxis)

                        ' The meeting point is used only if the axes come within dMaxOffset1 and
                        ' it lies beyond oPort1CenterPt. Then the face point is the one nearest
                        ' the connecting cavity's current center, and the distance is measured to
                        ' the axis point. Otherwise the port point is projected onto the face and
                        ' the distance is measured from there to the port point. Both paths add
                        ' dOffset.
                        If GetDistanceBetweenPoints(oPtOnNewAxis, oPtOnCavAxis) <= dMaxOffset1 And dCirclePointDist1 > GetDistanceBetweenPoints(oCav1CPt, oPort1CenterPt) Then
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                            oPortPtWRTCav1 = oPtOnCavAxis
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPtOnNewAxis) + dOffset
                        Else
                            oPortPtWRTCav1 = oPortPt
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset
                        End If
                    Else
                        ' With IsCC True no meeting point is sought, and the port point always
                        ' decides.
                        oPortPtWRTCav1 = oPortPt
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset
                    End If
                Else

                    ' The side port point sits at the port depth on the axis, midway between the
                    ' band ends: at 20 for band ends 17 and 23.
                    oPortPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + Cav1PortDepth * oAxis.ArrayData(0), oPt.ArrayData(1) + Cav1PortDepth * oAxis.ArrayData(1), oPt.ArrayData(2) + Cav1PortDepth * oAxis.ArrayData(2))

                    If IsCC = False Then
                        oIntersectPt1 = CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2))
                        oIntersectPt2 = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2))
                        Call GetIntersectionPoints(swMathUtil, oCenterpoint, oIntersectPt1, oCav1CPt, oIntersectPt2, oPtOnNewAxis, oPtOnCavAxis, dInterSectX, dInterSectY) 'To find the port dia center point at bottom

                        dCirclePointDist1 = GetDistanceBetweenPoints(oCav1CPt, oPtOnCavAxis)

                        ' First test: the axis point must lie strictly inside the port band, and
                        ' the axes must be within dMaxOffset1.
                        If dCirclePointDist1 > GetDistanceBetweenPoints(oCav1CPt, oPort1CenterPt) And dCirclePointDist1 < GetDistanceBetweenPoints(oCav1CPt, oPort1CenterPtOnTip) And GetDistanceBetweenPoints(oPtOnNewAxis, oPtOnCavAxis) <= dMaxOffset1 Then
                            ' Second test: the whole drill must fit inside the band. The axis
                            ' point must be at least half the drill diameter from each end, with
                            ' IsTendsToZero accepting an exact touch. Example: band 17 to 23 with
                            ' drill 4 accepts 19 to 21; with drill 6, only 20. Failing this falls
                            ' back to the port point.
                            If (dCirclePointDist1 > GetDistanceBetweenPoints(oCav1CPt, oPort1CenterPt) + dCav1DrillDia / 2 Or oUtil.IsTendsToZero(dCirclePointDist1 - (GetDistanceBetweenPoints(oCav1CPt, oPort1CenterPt)) - (dCav1DrillDia / 2))) And (dCirclePointDist1 < GetDistanceBetweenPoints(oCav1CPt, oPort1CenterPtOnTip) - (dCav1DrillDia / 2) Or oUtil.IsTendsToZero(dCirclePointDist1 - (GetDistanceBetweenPoints(oCav1CPt, oPort1CenterPtOnTip)) + (dCav1DrillDia / 2))) Then
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                                oPortPtWRTCav1 = oPtOnCavAxis
                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPtOnNewAxis) + dOffset
                            Else
                                oPortPtWRTCav1 = oPortPt

                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))

                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset
                            End If
                        Else
                            ' Axis point outside the band, or axes too far apart: fall back to the
                            ' port point projected onto the face.
                            oPortPtWRTCav1 = oPortPt

                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))

                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset
                        End If
                    Else

                        oPortPtWRTCav1 = oPortPt

                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))

                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset

                    End If

                End If

            End If
            ' Releases cavity 1's data object; cavity 1's results now live only in the form
            ' fields.
            oCavData10 = Nothing
        End If
        ' Cavity 2 goes through the same steps as cavity 1, with the Cav2 fields and dMaxOffset2.
        ' Because it runs second, any value it writes to txtDrillDiameter replaces cavity 1's.
        ' Cavity 1's drill diameter was already captured in dCav1DrillDia.
        Dim Cav2HasFoodPrnt As Boolean = If(Not ConnectingCavity2 Is Nothing And Trim(ComboConnectingCavity2Port.Text) <> "", True, False)
        If Cav2HasFoodPrnt = True Then
            Dim oCavData20 As New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)

            If oCavData20.PrepareCavityForRead = True Then

                Dim dOffset2 As Double
                dOffset2 = If(oCavData20.IsSunCavity, oCavData20.OffsetDistance, 0)

                ' oPt and oAxis are reused, so from here on cavity 1's geometry survives only in
                ' oCav1CPt and oCav1Axis.
                oCavData20.CavityCenterModelCord(oPt)
                oCav2CPt = oPt
                oCavData20.CavityAxis(oAxis)
                oCav2Axis = oAxis
                ' Same parallel check as for cavity 1. Returning here leaves cavity 1's results
                ' computed but not used for placement.
                If AreCavitiesParallel(oCavityAxis, oAxis) Then
                    ConnectingCavity2 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                End If
                ' Drill diameter and depth of cavity 2 in internal units; dCavity2Depth again
                ' serves as the probe length along both axes.
                dCav2BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavData20.GetDrillDia()), LengthUnit)
                dCavity2Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavData20.GetDrillDepth()), LengthUnit)
                sPortNumber = CShort(ComboConnectingCavity2Port.Text)
                sNetNameCavity2 = oCavData20.GetPortNetName(sPortNumber)
                ' Fills the Cav2 port fields and cavity 2's bottom-port flag, which selects its
                ' branch below.
                GetPortDiaAndDepth(sPortNumber, Cav2PortDia, Cav2PortDepth, Cav2CavityDiaAtPort, Cav2isBottomPort, oCavData20, LengthUnit)
                sPortDiameter = oCavData20.GetPortDiameter(sPortNumber)
                PickTool(swApp, LengthUnit, sPortDiameter, 0, False, False)
                Cav2NetName = oCavData20.GetPortNetName(sPortNumber)
                Cav2TipDepth = GetCavTipDepth(oCavData20)
                ' Side port band for cavity 2, from the port depth minus half the port diameter to
                ' the port depth plus half.
                If Cav2isBottomPort = False Then
                    oPort2CenterPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + (Cav2PortDepth - (Cav2PortDia / 2)) * oAxis.ArrayData(0), oPt.ArrayData(1) + (Cav2PortDepth - (Cav2PortDia / 2)) * oAxis.ArrayData(1), oPt.ArrayData(2) + (Cav2PortDepth - (Cav2PortDia / 2)) * oAxis.ArrayData(2))
                    oPort2CenterPtOnTip = CreatePoint(swMathUtil, oPt.ArrayData(0) + (Cav2PortDepth + (Cav2PortDia / 2)) * oAxis.ArrayData(0), oPt.ArrayData(1) + (Cav2PortDepth + (Cav2PortDia / 2)) * oAxis.ArrayData(1), oPt.ArrayData(2) + (Cav2PortDepth + (Cav2PortDia / 2)) * oAxis.ArrayData(2))
                    dDrillDia1 = Cav2PortDia
                    'To get the max orifice circle diameter and use drill dia as it is equal to the max circle diameter except for TCHD type cavities 
                    If evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) = 0 And evaluateCircleDia(sPortDiameter) <> 0 Then
                        txtDrillDiameter.Text = sPortDiameter
                    Else
                        ' Smaller of the port diameter and MaxCircle12Dia, as for cavity 1. Here
                        ' the maximum is written as its evaluated number rather than the raw
                        ' string.
                        If evaluateCircleDia(sPortDiameter) < evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                            If sPortDiameter <> "" And sPortDiameter <> "0" Then
                                txtDrillDiameter.Text = sPortDiameter
                            End If
                        Else
                            txtDrillDiameter.Text = evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)
                        End If
                    End If
                Else
                    ' Bottom port: the band starts at the port depth plus circle 0's depth, unless
                    ' the type is DH.
                    If UCase(oCavData20.CavityType) <> "DH" Then
                        dCirDepth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavData20.GetPortDepth(sPortNumber)) + oUtil.EvaluateCircleDia(oCavData20.GetCircleDepth(0)), LengthUnit)
                    Else
                        dCirDepth = 0
                    End If
                    i = 12
                    Do While oCavData20.GetCircleDia(i) = "" And i >= 0
                        i = i - 1
                    Loop
                    dDrillDia1 = evaluateCircleDia(oCavData20.GetCircleDia(i)) * UnitConverter


                    oPort2CenterPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + (dCirDepth) * oAxis.ArrayData(0), oPt.ArrayData(1) + (dCirDepth) * oAxis.ArrayData(1), oPt.ArrayData(2) + (dCirDepth) * oAxis.ArrayData(2))

                    oPort2CenterPtOnTip = CreatePoint(swMathUtil, oPt.ArrayData(0) + (Cav2PortDepth + Cav2TipDepth) * oAxis.ArrayData(0), oPt.ArrayData(1) + (Cav2PortDepth + Cav2TipDepth) * oAxis.ArrayData(1), oPt.ArrayData(2) + (Cav2PortDepth + Cav2TipDepth) * oAxis.ArrayData(2))
                    txtDrillDiameter.Text = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)

                End If


                ' The deepest defined circle again decides dCirDepth for cavity 2's bottom port
                ' point. Circle 0 and 12 depths are taken alone; others add circle 0's depth.
                i = 12
                Do While oCavData20.GetCircleDia(i) = "" And i >= 0
                    i = i - 1
                Loop
                If i = 0 Or i = 12 Then 'Tip circle or drill circle
                    dCirDepth = evaluateCircleDia(oCavData20.GetCircleDepth(i)) * UnitConverter
                Else
                    dCirDepth = (evaluateCircleDia(oCavData20.GetCircleDepth(i)) + evaluateCircleDia(oCavData20.GetCircleDepth(0))) * UnitConverter
                End If


                ' Cavity 2's drill diameter comes from the box as it stands after cavity 2's own
                ' rule, and it sets dMaxOffset2.
                dCav2DrillDia = evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter
                dMaxOffset2 = GetMaxOffset(Cav2CavityDiaAtPort, dCav2DrillDia)

                If Cav2isBottomPort = True Then 'Connect with stnd bottom ports
                    ' Same pull-back as for cavity 1 when the port is no wider than circle 12.
                    If evaluateCircleDia(Cav2PortDia) <= evaluateCircleDia(oCavDataConnCavity.GetCircleDia(12)) * UnitConverter Then 'Port dia less than the Oil or orifice plug OD dimension
                        oPortPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + (dCirDepth - (Cav2PortDia - dCav2DrillDia) / 2) * oAxis.ArrayData(0), oPt.ArrayData(1) + (dCirDepth - (Cav2PortDia - dCav2DrillDia) / 2) * oAxis.ArrayData(1), oPt.ArrayData(2) + (dCirDepth - (Cav2PortDia - dCav2DrillDia) / 2) * oAxis.ArrayData(2))
                    Else
                        oPortPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + (dCirDepth) * oAxis.ArrayData(0), oPt.ArrayData(1) + (dCirDepth) * oAxis.ArrayData(1), oPt.ArrayData(2) + (dCirDepth) * oAxis.ArrayData(2))
                    End If

                    ' Probe segments of length dCavity2Depth run along the connecting cavity's
                    ' axis and cavity 2's axis. Only the separation test and the depth beyond
                    ' oPort2CenterPt decide whether the meeting point is used.
                    If IsCC = False Then
                        oIntersectPt1 = CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2))
                        oIntersectPt2 = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2))
                        Call GetIntersectionPoints(swMathUtil, oCenterpoint, oIntersectPt1, oCav2CPt, oIntersectPt2, oPtOnNewAxis, oPtOnCavAxis, dInterSectX, dInterSectY) 'To find the port dia center point at bottom

                        dCirclePointDist1 = GetDistanceBetweenPoints(oCav2CPt, oPtOnCavAxis)

                        If GetDistanceBetweenPoints(oPtOnNewAxis, oPtOnCavAxis) <= dMaxOffset2 And dCirclePointDist1 > GetDistanceBetweenPoints(oCav2CPt, oPort2CenterPt) Then
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                            oPortPtWRTCav2 = oPtOnCavAxis
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPtOnNewAxis) + dOffset
                        Else
                            oPortPtWRTCav2 = oPortPt
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                        End If
                    Else
                        oPortPtWRTCav2 = oPortPt
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                    End If
                Else

                    ' Side port point at cavity 2's port depth.
                    oPortPt = CreatePoint(swMathUtil, oPt.ArrayData(0) + Cav2PortDepth * oAxis.ArrayData(0), oPt.ArrayData(1) + Cav2PortDepth * oAxis.ArrayData(1), oPt.ArrayData(2) + Cav2PortDepth * oAxis.ArrayData(2))

                    If IsCC = False Then

                        oIntersectPt1 = CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2))
                        oIntersectPt2 = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2))
                        Call GetIntersectionPoints(swMathUtil, oCenterpoint, oIntersectPt1, oCav2CPt, oIntersectPt2, oPtOnNewAxis, oPtOnCavAxis, dInterSectX, dInterSectY) 'To find the port dia center point at bottom

                        dCirclePointDist1 = GetDistanceBetweenPoints(oCav2CPt, oPtOnCavAxis)
                        If dCirclePointDist1 > GetDistanceBetweenPoints(oCav2CPt, oPort2CenterPt) And dCirclePointDist1 < GetDistanceBetweenPoints(oCav2CPt, oPort2CenterPtOnTip) And GetDistanceBetweenPoints(oPtOnNewAxis, oPtOnCavAxis) <= dMaxOffset2 Then
                            ' The drill must fit inside cavity 2's band with half its diameter to
                            ' spare on each side; an exact touch is allowed through IsTendsToZero.
                            If (dCirclePointDist1 > GetDistanceBetweenPoints(oCav2CPt, oPort2CenterPt) + dCav2DrillDia / 2 Or oUtil.IsTendsToZero(dCirclePointDist1 - (GetDistanceBetweenPoints(oCav2CPt, oPort2CenterPt)) - (dCav2DrillDia / 2))) And (dCirclePointDist1 < GetDistanceBetweenPoints(oCav2CPt, oPort2CenterPtOnTip) - (dCav2DrillDia / 2) Or oUtil.IsTendsToZero(dCirclePointDist1 - (GetDistanceBetweenPoints(oCav2CPt, oPort2CenterPtOnTip)) + (dCav2DrillDia / 2))) Then
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                                oPortPtWRTCav2 = oPtOnCavAxis
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPtOnNewAxis) + dOffset
                            Else
                                oPortPtWRTCav2 = oPortPt
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))

                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                            End If
                        Else
                            oPortPtWRTCav2 = oPortPt

                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))

                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                        End If
                    Else
                        oPortPtWRTCav2 = oPortPt

                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))

                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                    End If
                End If
            End If
            oCavData20 = Nothing
        End If

        ' Net name for coloring: cavity 1's port net wins, then cavity 2's, then sNetNameCavity.
        If sNetNameCavity1 = "" Then
            If sNetNameCavity2 = "" Then
                sFinalNetName = sNetNameCavity
            Else
                sFinalNetName = sNetNameCavity2
            End If
        Else
            sFinalNetName = sNetNameCavity1
        End If

        Dim oNetColor As New CNetColor

        ' iColor is filled from the chosen net name and is used only to color the temporary
        ' bottom-port bodies below.
        Call oNetColor.GetNetColor(sFinalNetName, iColor, swApp, partDoc)

        oNetColor = Nothing

        'If Some kind of food or Break-out port is there for the two cavities which are selected by user; then draw bottom ports for both cavities 
        If ConnectingCavity2 IsNot Nothing And ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" And Trim(ComboConnectingCavity1Port.Text) <> "" Then

            'If Runner is not provided; then make cavity 1 as reference and convert cavity 2 into bottom port; 
            'If Runner is Provided; then connect with respect to selected runner in the same plane(no other choice)
            If AreCavitiesParallel(oCav1Axis, oCav2Axis) Then   'If Cavities are opposite then convert the cavity with bottom port as reference 
                ' Cavities 1 and 2 are parallel and cavity 1 has a bottom port. A segment from
                ' cavity 2's face point along the connecting axis is intersected with cavity 1's
                ' bottom-port band. Its length is dFinalDepth as held on entry to the method. The
                ' call yields the two extend points and the dInterSectY that picks the branch.
                If Cav1isBottomPort = True Then 'Then convert cavity 2 into bottom port
                    oIntersectPt1 = CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav2.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav2.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth)
                    Call GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, oIntersectPt1, oPort1CenterPt, oPort1CenterPtOnTip, oCenterPtToExtend1, oCenterPtToExtend2, dInterSectX, dInterSectY) 'To find the port dia center point at bottom


                    ' Positive dInterSectY: keep cavity 2's face point and use the larger of the
                    ' distance to oCenterPtToExtend2 and Cav2DistanceToCenter; 14 versus 12 gives
                    ' 14. Cavity 1's depth is reset to reach oCenterPtToExtend2, and cavity 2's to
                    ' reach its port point.
                    If dInterSectY > 0 Then 'If first point is negative then taking other point; as one will be positive and another one will be negative
                        oNewCavityCenterPt = oCavPtWRTCav2
                        If GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2) > Cav2DistanceToCenter Then
                            dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2)
                        Else
                            dFinalDepth = Cav2DistanceToCenter
                        End If
                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oCenterPtToExtend2)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                    Else
                        ' Otherwise dDistance is the gap from oCenterPtToExtend2 to cavity 1's
                        ' band start plus half the drill diameter. If it is shorter than cavity
                        ' 2's band length, the center is shifted by that amount along cavity 2's
                        ' axis from oCenterPtToExtend1 and projected onto the face. If not, cavity
                        ' 1's face point and distance are used. Example: gap 2 and drill 6 give 5,
                        ' under a band of 8, so the shift applies.
                        dDistance = GetDistanceBetweenPoints(oCenterPtToExtend2, oPort1CenterPt) + ((evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter) / 2)
                        If dDistance < GetDistanceBetweenPoints(oPort2CenterPt, oPort2CenterPtOnTip) Then        'If only one intersection point is present then cavity without bottom port is cavity point; and this cavity is modified
                            'If oCenterPtToExtend2 falls without cavity face then taking Bottom port point of same cavity as cavity pt
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterPtToExtend1.ArrayData(0) + (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort1CenterPt) + (evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter) / 2) * oCav2Axis.ArrayData(0), oCenterPtToExtend1.ArrayData(1) + (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort1CenterPt) + (evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter) / 2) * oCav2Axis.ArrayData(1), oCenterPtToExtend1.ArrayData(2) + (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort1CenterPt) + (evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter) / 2) * oCav2Axis.ArrayData(2))

                            'If oCenterPtToExtend2 is greater than Cav2DistanceToCenter then taking oCenterPtToExtend2 to decide depth of cavity else Cav2DistanceToCenter
                            If GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2) > Cav2DistanceToCenter Then
                                dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2)
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                            End If
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oCenterPtToExtend2)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                        Else
                            'Taking cavity point as cavity 1 point which is cavity that has intersection; and reducing the computational requirements of new cavity
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                        End If
                    End If
                Else
                    If Cav2isBottomPort = True Then 'Then convert cavity 1 into bottom port
                        ' Mirror case, with cavity 2 holding the bottom port: the segment starts
                        ' at cavity 1's face point and is tested against cavity 2's band.
                        oIntersectPt1 = CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav1.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav1.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth)
                        Call GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, oIntersectPt1, oPort2CenterPt, oPort2CenterPtOnTip, oCenterPtToExtend1, oCenterPtToExtend2, dInterSectX, dInterSectY) 'To find the port dia center point at bottom


                        If dInterSectY > 0 Then 'If first point is negative then taking other point; as one will be positive and another one will be negative
                            ' Depth is recomputed only when the two face points are no farther
                            ' apart than Cav1DistanceToCenter. Otherwise only the center moves,
                            ' and dFinalDepth keeps the value it had.
                            oNewCavityCenterPt = oCavPtWRTCav1
                            If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) <= Cav1DistanceToCenter Then
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2)
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oCenterPtToExtend2)
                            End If

                        Else
                            'If oCenterPtToExtend2 falls without cavity face then taking Bottom port point of same cavity as cavity pt
                            dDistance = GetDistanceBetweenPoints(oCenterPtToExtend2, oPort2CenterPt) + ((evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter) / 2)
                            ' Same shift rule as the cavity 1 case, measured against cavity 1's
                            ' band length and applied along cavity 1's axis.
                            If dDistance < GetDistanceBetweenPoints(oPort1CenterPt, oPort1CenterPtOnTip) Then        'If only one intersection point is present then cavity without bottom port is cavity point; and this cavity is modified
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterPtToExtend1.ArrayData(0) + (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort2CenterPt) + (evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter) / 2) * oCav1Axis.ArrayData(0), oCenterPtToExtend1.ArrayData(1) + (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort2CenterPt) + (evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter) / 2) * oCav1Axis.ArrayData(1), oCenterPtToExtend1.ArrayData(2) + (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort2CenterPt) + (evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter) / 2) * oCav1Axis.ArrayData(2))

                                'If oCenterPtToExtend2 is greater than Cav1DistanceToCenter then taking oCenterPtToExtend2 to decide depth of cavity else Cav1DistanceToCenter
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2)
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oCenterPtToExtend2)
                            Else
                                'Taking cavity point as cavity 1 point which is cavity that has intersection; and reducing the computational requirements of new cavity
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                            End If

                        End If

                    Else
                        'If both cavities doesn't have bottom ports
                        If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) < evaluateCircleDia(Trim(txtDrillDiameter.Text)) * UnitConverter Then
                            ' Neither cavity has a bottom port. If the two face points are closer
                            ' than the drill diameter, the center goes to their midpoint projected
                            ' onto the face, and the depth is the larger of the two distances.
                            ' Otherwise cavity 1 alone decides. Example: face points 4 apart with
                            ' a drill of 6 use the midpoint.
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, (oCavPtWRTCav1.ArrayData(0) + oCavPtWRTCav2.ArrayData(0)) / 2, (oCavPtWRTCav1.ArrayData(1) + oCavPtWRTCav2.ArrayData(1)) / 2, (oCavPtWRTCav1.ArrayData(2) + oCavPtWRTCav2.ArrayData(2)) / 2)
                            If Cav1DistanceToCenter > Cav2DistanceToCenter Then
                                dFinalDepth = Cav1DistanceToCenter
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                            End If
                        Else
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                        End If
                    End If
                End If
            Else
                ' Non-parallel cavities: the two port bands are intersected. The branches below
                ' ask for different ranges of dInterSectX and dInterSectY. Two bottom ports need
                ' either to be positive. A cavity-1 bottom port needs X positive and Y between 0
                ' and 1, and a cavity-2 bottom port needs Y positive and X between 0 and 1. Two
                ' side ports need both between 0 and 1.
                Call GetIntersectionPoints(swMathUtil, oPort1CenterPt, oPort1CenterPtOnTip, oPort2CenterPt, oPort2CenterPtOnTip, oCenterPtToExtend1, oCenterPtToExtend2, dInterSectX, dInterSectY)

                If Cav1isBottomPort = True Or Cav2isBottomPort = True Then
                    If Cav1isBottomPort = True Then
                        If Cav2isBottomPort = True Then
                            If dInterSectY > 0 Or dInterSectX > 0 Then 'To check whether both cavities are having point of intersection
                                'oNewCavityCenterPt value depends on the diameter of two bottom ports, if both bottom ports are same size then each bottom cavity center point is taken and both are extended
                                'and intersection point is found between those two point and that point is taken as new cavity point and length of both cavities will be changed, if 
                                'diameters are not same the smaller one will not extend to greater oNewCavityCenterPt and greater one will extend to the lasrgest circles of smaller one if the 
                                'diagram is changed 
                                oNewCavityCenterPt = CreatePoint(swMathUtil, (oCenterPtToExtend1.ArrayData(0) + oCenterPtToExtend2.ArrayData(0)) / 2, (oCenterPtToExtend1.ArrayData(1) + oCenterPtToExtend2.ArrayData(1)) / 2, (oCenterPtToExtend1.ArrayData(2) + oCenterPtToExtend2.ArrayData(2)) / 2)

                                ' The center is the midpoint of the two extend points, projected
                                ' onto the face. Each cavity's distance from it is measured, and
                                ' the larger plus dOffset becomes the final depth: 9 and 11 with
                                ' offset 1 give 12.
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))

                                dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend1)
                                dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2)
                                If dCavity1Depth > dCavity2Depth Then 'If cat depth is more than the distance between new cavity and extended cavity1 then taking that as depth for dCavity1
                                    dFinalDepth = dCavity1Depth + dOffset
                                Else
                                    dFinalDepth = dCavity2Depth + dOffset
                                End If
                                ' The drill box takes the smaller of the two drill diameters,
                                ' divided back by UnitConverter. A zero smaller value leaves the
                                ' box unchanged, and on a tie cavity 2's value is written.
                                If dCav1DrillDia < dCav2DrillDia Then
                                    If dCav1DrillDia <> 0 Then
                                        txtDrillDiameter.Text = dCav1DrillDia / UnitConverter
                                    End If
                                Else
                                    If dCav2DrillDia <> 0 Then
                                        txtDrillDiameter.Text = dCav2DrillDia / UnitConverter
                                    End If
                                End If
                                'To transform point for cavity modification one is for new cavity center and dCavity 1,dCavity2 calculation
                                Call GetIntersectionPoints(swMathUtil, oPort1CenterPt, oPort1CenterPtOnTip, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCenterPtToExtend1, oCenterPtToExtend2, dInterSectX, dInterSectY)

                                ' Each bottom-port band is re-intersected with the connecting
                                ' cavity's axis segment of length dFinalDepth from the new center.
                                ' dCavity1Depth becomes the band's extension beyond
                                ' oPort1CenterPt, while dTapHeadDist keeps the full distance from
                                ' cavity 1's center. Example: 25 to the meeting point minus 18 to
                                ' the band start gives 7.
                                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oCenterPtToExtend2) - GetDistanceBetweenPoints(oCav1CPt, oPort1CenterPt)


                                dTapHeadDist = GetDistanceBetweenPoints(oCav1CPt, oCenterPtToExtend2)

                                ' Same for cavity 2 with its own band, giving dCavity2Depth as the
                                ' extension and dTapHeadDist2 as the full distance.
                                Call GetIntersectionPoints(swMathUtil, oPort2CenterPt, oPort2CenterPtOnTip, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCenterPtToExtend1, oCenterPtToExtend2, dInterSectX, dInterSectY)

                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oCenterPtToExtend2) - GetDistanceBetweenPoints(oCav2CPt, oPort2CenterPt)
                                dTapHeadDist2 = GetDistanceBetweenPoints(oCav2CPt, oCenterPtToExtend2)


                                'To create Cavities for Tap Display

                                If oBottomPrtCav1 IsNot Nothing Then oBottomPrtCav1.Hide(partDoc)
                                If oBottomPrtCav2 IsNot Nothing Then oBottomPrtCav2.Hide(partDoc)
                                ' Previous bottom-port bodies are hidden first, so only one pair
                                ' is shown at a time. New ones are built from each band start,
                                ' bottom circle diameter, extension depth, tip depth and axis.
                                oBottomPrtCav1 = CreateBodyForBottomPort(swApp.GetModeler, oPort1CenterPt, dCav1BottomCircleDia, dCavity1Depth, Cav1TipDepth, oCav1Axis)
                                oBottomPrtCav2 = CreateBodyForBottomPort(swApp.GetModeler, oPort2CenterPt, dCav2BottomCircleDia, dCavity2Depth, Cav2TipDepth, oCav2Axis)

                                If oBottomPrtCav1 IsNot Nothing Then
                                    ' Each body is displayed in iColor. Its material values are
                                    ' read as an array, entry 7 is changed, and the whole array is
                                    ' assigned back.
                                    oBottomPrtCav1.Display2(partDoc, iColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                                    Dim oMatPropVals As Object
                                    oMatPropVals = oBottomPrtCav1.MaterialPropertyValues2
                                    oMatPropVals(7) = 0.8 'to make it transparent in the OCCSI
                                    oBottomPrtCav1.MaterialPropertyValues2 = oMatPropVals
                                End If
                                If oBottomPrtCav2 IsNot Nothing Then
                                    oBottomPrtCav2.Display2(partDoc, iColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                                    Dim oMatPropVals As Object
                                    oMatPropVals = oBottomPrtCav2.MaterialPropertyValues2
                                    oMatPropVals(7) = 0.8 'to make it transparent in the OCCSI
                                    oBottomPrtCav2.MaterialPropertyValues2 = oMatPropVals

                                End If
                                ' Once the bodies are built from the extension lengths, the cavity
                                ' depths switch to the full center-to-meeting distances.
                                dCavity1Depth = dTapHeadDist
                                dCavity2Depth = dTapHeadDist2
                            Else
                                ' No intersection for two bottom ports: cavity 1's face point and
                                ' distance decide, and the drill box gets cavity 1's drill
                                ' diameter if it is non-zero. Existing bottom-port bodies are left
                                ' as they are on this path.
                                oNewCavityCenterPt = oCavPtWRTCav1

                                dFinalDepth = Cav1DistanceToCenter
                                If dCav1DrillDia <> 0 Then
                                    txtDrillDiameter.Text = dCav1DrillDia / UnitConverter
                                End If

                            End If
                        Else

                            ' Only cavity 1 has a bottom port: the midpoint of the extend points
                            ' is used when dInterSectX is positive and dInterSectY lies strictly
                            ' between 0 and 1.
                            If dInterSectX > 0 And dInterSectY > 0 And dInterSectY < 1 Then 'To check whether Intersection point exists for both the bottom sides if not goes to 
                                'To get the new cavity center point if there are only 2 point are intersected; for bottom and non bottom port
                                oNewCavityCenterPt = CreatePoint(swMathUtil, (oCenterPtToExtend1.ArrayData(0) + oCenterPtToExtend2.ArrayData(0)) / 2, (oCenterPtToExtend1.ArrayData(1) + oCenterPtToExtend2.ArrayData(1)) / 2, (oCenterPtToExtend1.ArrayData(2) + oCenterPtToExtend2.ArrayData(2)) / 2)

                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))

                                dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend1)
                                dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2)

                                If dCavity1Depth > dCavity2Depth Then 'If cat depth is more than the distance between new cavity and extended cavity1 then taking that as depth for dCavity1
                                    dFinalDepth = dCavity1Depth + dOffset
                                Else
                                    dFinalDepth = dCavity2Depth + dOffset
                                End If
                                If dCav1DrillDia < dCav2DrillDia Then
                                    If dCav1DrillDia <> 0 Then
                                        txtDrillDiameter.Text = dCav1DrillDia / UnitConverter
                                    End If
                                Else
                                    If dCav2DrillDia <> 0 Then
                                        txtDrillDiameter.Text = dCav2DrillDia / UnitConverter

                                    End If
                                End If
                                ' Depths are then taken from each cavity's center to its own
                                ' extend point.
                                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oCenterPtToExtend1)
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oCenterPtToExtend2)
                            Else
                                oNewCavityCenterPt = oCavPtWRTCav1

                                dFinalDepth = Cav1DistanceToCenter
                                If dCav1DrillDia <> 0 Then
                                    txtDrillDiameter.Text = dCav1DrillDia / UnitConverter
                                End If
                            End If
                            ' Bottom-port bodies are shown only in the two-bottom-port case, so
                            ' here they are hidden and released.
                            If oBottomPrtCav1 IsNot Nothing Then
                                oBottomPrtCav1.Hide(partDoc)
                                oBottomPrtCav1 = Nothing
                            End If
                            If oBottomPrtCav2 IsNot Nothing Then
                                oBottomPrtCav2.Hide(partDoc)
                                oBottomPrtCav2 = Nothing
                            End If

                        End If
                    Else
                        ' Only cavity 2 has a bottom port: same midpoint rule, with the roles of
                        ' dInterSectX and dInterSectY swapped.
                        If dInterSectY > 0 And dInterSectX > 0 And dInterSectX < 1 Then 'To get the new cavity center point if bottom port exists for one cavities and not the other
                            oNewCavityCenterPt = CreatePoint(swMathUtil, (oCenterPtToExtend1.ArrayData(0) + oCenterPtToExtend2.ArrayData(0)) / 2, (oCenterPtToExtend1.ArrayData(1) + oCenterPtToExtend2.ArrayData(1)) / 2, (oCenterPtToExtend1.ArrayData(2) + oCenterPtToExtend2.ArrayData(2)) / 2)


                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))

                            dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend1)
                            dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2)
                            If dCavity1Depth > dCavity2Depth Then 'If cat depth is more than the distance between new cavity and extended cavity1 then taking that as depth for dCavity1
                                dFinalDepth = dCavity1Depth + dOffset
                            Else
                                dFinalDepth = dCavity2Depth + dOffset
                            End If
                            If dCav1DrillDia < dCav2DrillDia Then
                                If dCav1DrillDia <> 0 Then
                                    txtDrillDiameter.Text = dCav1DrillDia / UnitConverter
                                End If
                            Else
                                If dCav2DrillDia <> 0 Then
                                    txtDrillDiameter.Text = dCav2DrillDia / UnitConverter
                                End If
                            End If
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oCenterPtToExtend1)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oCenterPtToExtend2)
                        Else
                            ' No usable intersection: cavity 1's face point, distance and drill
                            ' diameter decide.
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            If dCav1DrillDia <> 0 Then
                                txtDrillDiameter.Text = dCav1DrillDia / UnitConverter
                            End If
                        End If
                        If oBottomPrtCav1 IsNot Nothing Then
                            oBottomPrtCav1.Hide(partDoc)
                            oBottomPrtCav1 = Nothing
                        End If
                        If oBottomPrtCav2 IsNot Nothing Then
                            oBottomPrtCav2.Hide(partDoc)
                            oBottomPrtCav2 = Nothing
                        End If
                    End If
                Else

                    ' Two side ports whose bands meet within both segments.
                    If dInterSectX > 0 And dInterSectX < 1 And dInterSectY > 0 And dInterSectY < 1 Then 'To get the new cavity center point if both the cavities doesn't have bottom ports
                        oIntersectPt1 = CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oCavPtWRTCav1.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oCavPtWRTCav1.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))
                        oIntersectPt2 = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2))

                        Call GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, oIntersectPt1, oCav2CPt, oIntersectPt2, oTempPt1, oTempPt2, dInterSectX, dInterSectY)

                        ' dTempDiaGCavity1 is twice the smaller distance from oCenterPtToExtend2
                        ' to the ends of cavity 2's band; dTempDiaGCavity2 does the same for
                        ' cavity 1's band. Example: distances 3 and 5 give 6, and 4 and 4 give 8.
                        ' Since 6 is not above 8, cavity 2's face point becomes the center.
                        dTempDiaGCavity1 = 2 * (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort2CenterPt))
                        dTempDiaAtTip = 2 * (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort2CenterPtOnTip))
                        If dTempDiaAtTip < dTempDiaGCavity1 Then
                            dTempDiaGCavity1 = dTempDiaAtTip
                        End If
                        oIntersectPt2 = CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oCavPtWRTCav2.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oCavPtWRTCav2.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))
                        oIntersectPt1 = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2))

                        Call GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, oIntersectPt2, oCav1CPt, oIntersectPt1, oTempPt1, oTempPt2, dInterSectX, dInterSectY)

                        dTempDiaGCavity2 = 2 * (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort1CenterPt))
                        dTempDiaAtTip = 2 * (GetDistanceBetweenPoints(oCenterPtToExtend2, oPort1CenterPtOnTip))
                        If dTempDiaAtTip < dTempDiaGCavity2 Then
                            dTempDiaGCavity2 = dTempDiaAtTip
                        End If
                        If dTempDiaGCavity1 > dTempDiaGCavity2 Then
                            oNewCavityCenterPt = oCavPtWRTCav1
                        Else
                            oNewCavityCenterPt = oCavPtWRTCav2
                        End If

                        ' The chosen face point is projected onto the face again. The depth is the
                        ' larger distance to the two extend points plus dOffset, and each cavity's
                        ' depth is reset to reach its own extend point.
                        oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))

                        dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend1)
                        dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oCenterPtToExtend2)
                        If dCavity1Depth > dCavity2Depth Then
                            dFinalDepth = dCavity1Depth + dOffset
                        Else
                            dFinalDepth = dCavity2Depth + dOffset
                        End If
                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oCenterPtToExtend1)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oCenterPtToExtend2)

                    Else
                        ' Bands do not meet within both segments: cavity 1 decides.
                        oNewCavityCenterPt = oCavPtWRTCav1
                        dFinalDepth = Cav1DistanceToCenter
                    End If

                    ' Whichever sub-branch ran, the box takes the smaller non-zero drill diameter
                    ' and any bottom-port bodies are removed.
                    If dCav1DrillDia < dCav2DrillDia Then
                        If dCav1DrillDia <> 0 Then
                            txtDrillDiameter.Text = dCav1DrillDia / UnitConverter
                        End If
                    Else
                        If dCav2DrillDia <> 0 Then
                            txtDrillDiameter.Text = dCav2DrillDia / UnitConverter
                        End If

                    End If

                    If oBottomPrtCav1 IsNot Nothing Then
                        oBottomPrtCav1.Hide(partDoc)
                        oBottomPrtCav1 = Nothing
                    End If
                    If oBottomPrtCav2 IsNot Nothing Then
                        oBottomPrtCav2.Hide(partDoc)
                        oBottomPrtCav2 = Nothing
                    End If

                End If
            End If
        Else
            ' Only one cavity is fully selected: its face point and distance are used, checking
            ' cavity 1 first.
            If ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then 'If cavity1 has some kind of port on it
                oNewCavityCenterPt = oCavPtWRTCav1
                dFinalDepth = Cav1DistanceToCenter
            Else
                oNewCavityCenterPt = oCavPtWRTCav2
                dFinalDepth = Cav2DistanceToCenter
            End If
        End If
        ' GetFinalDiameter's result is doubled and divided by UnitConverter. It is then capped by
        ' the drill box, and by MaxCircle12Dia when that string is not empty. Example: with
        ' UnitConverter 0.001, a returned 0.004 gives 8, capped to 6 by a box of 6. A result of 0
        ' skips the first cap.
        dFinalDia = GetFinalDiameter(oNewCavityCenterPt, oPort1CenterPt, oPort1CenterPtOnTip, oPort2CenterPt, oPort2CenterPtOnTip, Cav1isBottomPort, Cav2isBottomPort) * 2 / UnitConverter
        If dFinalDia <> 0 Then
            If dFinalDia > evaluateCircleDia(txtDrillDiameter.Text) Then
                dFinalDia = evaluateCircleDia(txtDrillDiameter.Text)
            Else
                dFinalDia = dFinalDia
            End If
        End If

        If oCavDataConnCavity.MaxCircle12Dia <> "" Then
            If dFinalDia > evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                dFinalDia = evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)
            Else
            End If
        End If
        ' A near-zero diameter falls back to the box. Otherwise the box is rewritten to the
        ' diameter rounded to four decimals, but only when the two differ at that precision.
        If IsTendsToZero(dFinalDia) Then
            dFinalDia = oUtil.EvaluateCircleDia(txtDrillDiameter.Text)
        Else
            If IsTendsToZero(Math.Round(evaluateCircleDia(txtDrillDiameter.Text), 4) - Math.Round(dFinalDia, 4)) = False Then
                txtDrillDiameter.Text = Math.Round(dFinalDia, 4)
            End If
        End If
        ' The last fallback is the connecting cavity's own drill diameter.
        If IsTendsToZero(dFinalDia) = True Then
            dFinalDia = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
        End If
        ' The connecting cavity's original drill diameter and depth are saved so the preview block
        ' can restore them after overwriting them. iCavDrillDepth is port 1's depth plus circle
        ' 0's depth.
        dDrillDia1 = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDia())
        dDrillDepth = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDepth())
        iCavDrillDepth = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetPortDepth(1)) + oUtil.EvaluateCircleDia(oCavDataConnCavity.GetCircleDepth(0))
        ' A drill depth of zero or less, or one shorter than iCavDrillDepth, ends the method with
        ' a message. This happens after the drill box has been updated but before X and Y are
        ' written. Example: drill depth 10, with port 1 at 8 and circle 0 at 3, gives 11, so it is
        ' rejected.
        If dDrillDepth <= 0 Then
            MsgBox(resManager.GetString("ThisCommandDoesntSupportCavitiesWithoutStep12"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        ElseIf dDrillDepth < iCavDrillDepth Then
            MsgBox(resManager.GetString("CannotConnectCavity"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
        ' X and Y are shown in the coordinate system's frame. The point is taken into it by the
        ' inverse transform and rounded in user units to nDecimalLocation places. It is then taken
        ' back, so oNewCavityCenterPt stays in model coordinates for the preview translation.
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

        txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
        txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)


        ' The final diameter is rounded to four decimals into a string, and a tool is picked for
        ' it with the final depth. The box is aligned to that string when they differ.
        Dim sPickedTool As String = Math.Round(dFinalDia, 4)
        PickTool(swApp, LengthUnit, sPickedTool, dFinalDepth, False, False)
        If IsTendsToZero(evaluateCircleDia(txtDrillDiameter.Text) - evaluateCircleDia(sPickedTool)) = False Then
            'Picking the tool available just 2 decimal location(for first time tool selection)
            txtDrillDiameter.Text = sPickedTool
        End If

        ' For the preview, the connecting cavity data temporarily carries the final depth,
        ' converted back from internal units, and the final diameter. Both are restored to the
        ' saved values afterwards, whether or not graphics were rebuilt.
        If showGraphics = True Then
            oCavDataConnCavity.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))
            oCavDataConnCavity.SetDrillDia(dFinalDia)

            ' Graphics are rebuilt only when a graphics object already exists: the old one is
            ' cleaned up and a fresh one created.
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
                oGraphics = Nothing

                oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
                Dim FinOCavStruct As New VESTCavityStructure980.CCavityStructure
                ' For a footprint cavity whose ID differs from the footprint ID, the graphics come
                ' from ConnectingParentCavity's data and center. Otherwise a footprint cavity is
                ' drawn from the connecting cavity with oCenterpoint. A non-footprint cavity is
                ' drawn from its data alone.
                If oCavDataConnCavity.IsFootPrint = True Then
                    Dim FPCavStruct As New VESTCavityStructure980.CCavityStructs
                    If oCavDataConnCavity.CavityID <> oCavDataConnCavity.FootPrintID Then
                        Dim oFPCavData As New CavityData(swApp, ConnectingParentCavity, partDoc, LengthUnit)

                        PopulateFPDataNew(swApp, partDoc, oFPCavData, FPCavStruct, LengthUnit, False, False)
                        CopyDataInStructureFromCavity(oFPCavData, FinOCavStruct, False, True)
                        Dim oCavCenterpt1 As MathPoint = Nothing
                        Call oFPCavData.CavityCenterModelCord(oCavCenterpt1)
                        oGraphics.CreateGraphicsFromData(Nothing, FinOCavStruct, FPCavStruct, oCavCenterpt1, oFaceForCavity, False, False)
                        oFPCavData = Nothing
                        oCavCenterpt1 = Nothing

                    Else
                        PopulateFPDataNew(swApp, partDoc, oCavDataConnCavity, FPCavStruct, LengthUnit, False, False)
                        CopyDataInStructureFromCavity(oCavDataConnCavity, FinOCavStruct, False, True)
                        oGraphics.CreateGraphicsFromData(Nothing, FinOCavStruct, FPCavStruct, oCenterpoint, oFaceForCavity, False, False)


                    End If
                    FPCavStruct = Nothing
                    FinOCavStruct = Nothing
                Else
                    oGraphics.CreateGraphicsFromData(oCavDataConnCavity, Nothing, Nothing, Nothing, Nothing, False, False)
                End If


                ' The preview is moved by a pure translation equal to the new center minus
                ' oCenterpoint, with identity axes and scale 1. Example: from (0,0,0) to
                ' (0.01,0.02,0) shifts it by that vector.
                oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -1 * oCenterpoint.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), -1 * oCenterpoint.ArrayData(1) + oNewCavityCenterPt.ArrayData(1), -1 * oCenterpoint.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1))
                oGraphics.showGraphics()
            End If
            oCavDataConnCavity.SetDrillDepth(dDrillDepth)
            oCavDataConnCavity.SetDrillDia(dDrillDia1)
        End If
        ' Local point references are released. Shared form fields such as oNewCavityCenterPt and
        ' the oBottomPrtCav bodies are kept for later calls.
        oPtOnNewAxis = Nothing
        oPtOnCavAxis = Nothing
        oCavData10 = Nothing
        oTempPt1 = Nothing
        oTempPt2 = Nothing
        oCavData10 = Nothing
        oPt = Nothing
        oPortPt = Nothing
        oAxis = Nothing
        oPort1CenterPt = Nothing
        oPort2CenterPt = Nothing
        oPort1CenterPtOnTip = Nothing
        oPort2CenterPtOnTip = Nothing
        oCenterPtToExtend1 = Nothing
        oCenterPtToExtend2 = Nothing
    End Sub

#End Region

End Class
