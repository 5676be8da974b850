' Computes where a new connecting cavity sits, and how wide and deep it is drilled, so that it
' reaches the selected port of one or two existing cavities in a SolidWorks part. It then writes
' the result into the dialog and redraws the preview. The single routine runs in stages. First,
' each connecting cavity's port is located along that cavity's own axis. Next, the results are
' combined into one center point and final depth. The diameter is then clamped and optionally
' optimised, depth allowances are added, and graphics are rebuilt. The stages share form fields
' such as the port points, distances to center, dFinalDepth, CalculateDepthWRT1 and the
' deltaDepthEE values.
Imports VEST.MDTools980
Imports VESTCavityGraphics980
Imports VESTColorCavity980
Imports VESTCavityStructure980
Imports VESTDatabaseutility980
Imports TeltaTo980
Imports VESTCreateSlot980
Imports VESTLockCheck980
Imports VESTNetColor980
Imports VestLocalization
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980
Imports VESTReadCavityData980.VESTReadCavityData980
Partial Friend Class frmConnectCavities
    Inherits Form

    ''' <summary>
    ''' Recomputes the new cavity's placement from scratch on each call, so it can be run whenever a
    ''' connecting cavity or port changes. When IsCC is True, no crossing with the new cavity's axis
    ''' is searched and the port point itself is used. When showGraphics is False, every field is
    ''' still updated but the preview is left untouched. The routine can end early through
    ''' ExitFunction when a picked cavity is parallel to the new one, or through Exit Sub when the
    ''' connecting cavity's drill depth is unusable.
    ''' </summary>
    Sub UpdateForConnectingCavity(Optional ByVal IsCC As Boolean = False, Optional ByVal showGraphics As Boolean = True)
        Dim oCav1Point1, oCav2Point1, oCav1Point2, oCav2Point2, oIntPt1, oIntPt2, a1Pt, b1Pt, oCavPt As MathPoint
        Dim oCavAxis As MathVector
        Dim Loc1, Loc2 As Double
        ' Per-call state is reset here. The bottom-port flags are set again by GetPortDiaAndDepth,
        ' and dFinalDia is recomputed below. The drill diameter box is restored from its Tag, so a
        ' diameter chosen for an earlier port does not carry over.
        cmdOK.Enabled = True
        Cav1isBottomPort = False
        Cav2isBottomPort = False
        dFinalDia = 0
        txtDrillDiameter.Text = txtDrillDiameter.Tag
        chkQdFlip.CheckState = CheckState.Unchecked

        Dim tmpCavData As Extensions.classes.CavityData
        Dim oPortPt As MathPoint
        Dim dCav1SunOffset, dCav2SunOffset As Double
        Dim sPortDia As String
        Dim iPortNo As Short

        '***********************************************************
        'This If condition is for CONNECTING CAVITY 1 (SO ALL THE VARIABLES BELONGS TO THAT CAVITY'S PORT)
        '***********************************************************
        Dim dPort2Dia, dTempCavPort As Double
        Dim iCircleNo1 As Short
        Dim dTempCavDiaAtPort As Double
        Dim dOriginPortDist As Double
        ' dOffsetDistance is the connecting cavity's offset distance in internal units, added to
        ' every distance to the center.
        Dim dOffsetDistance As Double = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavDataConnCavity.OffsetDistance), LengthUnit)
        Dim Cav1PortPt, Cav2PortPt As MathPoint
        ' Cavity 1 is processed only when it is picked and a port is chosen. Otherwise its local
        ' port points stay Nothing and its form fields keep the values they already had.
        If ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            tmpCavData = New Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

            ' All reading of cavity 1 depends on PrepareCavityForRead succeeding; when it fails,
            ' none of the Cav1 fields below are refreshed.
            If tmpCavData.PrepareCavityForRead Then
                If tmpCavData.IsSunCavity Then
                    dCav1SunOffset = tmpCavData.OffsetDistance
                Else : dCav1SunOffset = 0
                End If
                'The point and axis of the CAVITY 1 are stored in MathPoint oCav1CPt 
                tmpCavData.CavityCenterModelCord(oCavPt)
                'and MathVector oCav1Axis respectively which will be used for intersection point calculation.
                oCav1CPt = oCavPt
                tmpCavData.CavityAxis(oCavAxis)
                oCav1Axis = oCavAxis
                ' A connecting cavity parallel to the new cavity's axis cannot be reached by a
                ' crossing drill. The selection and its port list are cleared, and the routine
                ' jumps to ExitFunction, skipping the diameter, depth and graphics stages.
                If AreCavitiesParallel(oCavityAxis, oCavAxis) Then
                    ConnectingCavity1 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    GoTo ExitFunction
                End If
                ' The bottom circle diameter and the cavity depth are read at the drill index and
                ' converted to internal units. dCavity1Depth also sets the length of the axis
                ' segments handed to GetIntersectionPoints, and the combining stage may overwrite
                ' it later.
                dCav1BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(tmpCavData.GetCircleDia(tmpCavData.GetDrillIndex)), LengthUnit)
                dCavity1Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(tmpCavData.GetCircleDepth(tmpCavData.GetDrillIndex)), LengthUnit)

                ' The port combo holds a port number. GetPortDiaAndDepth fills in the port
                ' diameter, port depth, cavity diameter at the port and the bottom-port flag for
                ' that port.
                iPortNo = CShort(ComboConnectingCavity1Port.Text)
                sNetNameCavity1 = tmpCavData.GetPortNetName(iPortNo)
                GetPortDiaAndDepth(iPortNo, Cav1PortDia, Cav1PortDepth, Cav1CavityDiaAtPort, Cav1isBottomPort, tmpCavData, LengthUnit)

                ' GetDiaIncludingMandatoryUCDia works on unconverted values. Depth and diameter
                ' are therefore divided by UnitConverter on the way in, and the result is
                ' multiplied back into internal units.
                Cav1CavityDiaAtPort = GetDiaIncludingMandatoryUCDia(tmpCavData, (Cav1PortDepth / UnitConverter), (Cav1CavityDiaAtPort / UnitConverter)) * UnitConverter

                sPortDia = tmpCavData.GetPortDiameter(iPortNo)
                Cav1NetName = tmpCavData.GetPortNetName(iPortNo)
                ' The tip depth marks where a bottom port's usable stretch ends along the axis.
                Cav1TipDepth = GetCavTipDepth(tmpCavData)
                ' For a side port, the usable stretch of cavity 1's axis runs half a port diameter
                ' either side of the port depth. For example, a port at depth 20 with diameter 6
                ' gives points at 17 and 23 along the axis from the cavity center.
                If Cav1isBottomPort = False Then
                    oCav1Point1 = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + (Cav1PortDepth - (Cav1PortDia / 2)) * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + (Cav1PortDepth - (Cav1PortDia / 2)) * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + (Cav1PortDepth - (Cav1PortDia / 2)) * oCav1Axis.ArrayData(2))
                    oCav1Point2 = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + (Cav1PortDepth + (Cav1PortDia / 2)) * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + (Cav1PortDepth + (Cav1PortDia / 2)) * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + (Cav1PortDepth + (Cav1PortDia / 2)) * oCav1Axis.ArrayData(2))
                    dTempCavDiaAtPort = Cav1PortDia

                    ' The first drill diameter comes from the port. If the connecting cavity has
                    ' no step-12 maximum, the port diameter is used when it is nonzero. If the
                    ' port is narrower than that maximum, it is used unless blank or zero;
                    ' otherwise the maximum caps it. For instance, a 5 port with an 8 maximum
                    ' gives 5, while a 10 port gives 8.
                    If evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) = 0 And Not (evaluateCircleDia(sPortDia) = 0) Then
                        txtDrillDiameter.Text = sPortDia
                    ElseIf evaluateCircleDia(sPortDia) < evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                        If sPortDia <> "" And sPortDia <> "0" Then
                            txtDrillDiameter.Text = sPortDia
                        End If
                    Else
                        txtDrillDiameter.Text = oCavDataConnCavity.MaxCircle12Dia
                    End If
                Else
                    ' For a bottom port, the stretch starts at the port depth plus the depth of
                    ' circle 0. Cavity type DH is the exception and starts at the cavity center.
                    ' The stretch ends at the port depth plus the tip depth.
                    If Trim(UCase(tmpCavData.CavityType)) <> "DH" Then
                        dTempCavPort = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(tmpCavData.GetPortDepth(iPortNo)) + oUtil.EvaluateCircleDia(tmpCavData.GetCircleDepth(0)), LengthUnit)
                    Else
                        dTempCavPort = 0
                    End If

                    ' Circle indices are scanned downward from 12 to find the last one that has a
                    ' diameter; that diameter becomes dTempCavDiaAtPort.
                    iCircleNo1 = 12
                    Do While tmpCavData.GetCircleDia(iCircleNo1) = "" And iCircleNo1 >= 0
                        iCircleNo1 -= 1
                    Loop
                    dTempCavDiaAtPort = evaluateCircleDia(tmpCavData.GetCircleDia(iCircleNo1)) * UnitConverter
                    oCav1Point1 = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dTempCavPort * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dTempCavPort * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dTempCavPort * oCav1Axis.ArrayData(2))
                    oCav1Point2 = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + (Cav1PortDepth + Cav1TipDepth) * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + (Cav1PortDepth + Cav1TipDepth) * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + (Cav1PortDepth + Cav1TipDepth) * oCav1Axis.ArrayData(2))
                    ' A bottom-port connection takes its first drill diameter from the connecting
                    ' cavity's own drill diameter rather than from the port.
                    txtDrillDiameter.Text = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
                End If

                ' The same downward scan is repeated for both port types to find the deepest
                ' defined circle.
                iCircleNo1 = 12
                Do While tmpCavData.GetCircleDia(iCircleNo1) = "" And iCircleNo1 >= 0
                    iCircleNo1 -= 1
                Loop

                ' dPort2Dia holds a depth along the axis, not a diameter. For circle 0 or 12 the
                ' circle depth alone is used; for any other circle, the depth of circle 0 is
                ' added. With circle 5 at depth 10 and circle 0 at depth 3, the result is 13
                ' before conversion.
                If iCircleNo1 = 0 Or iCircleNo1 = 12 Then
                    dPort2Dia = evaluateCircleDia(tmpCavData.GetCircleDepth(iCircleNo1)) * UnitConverter
                Else
                    dPort2Dia = (evaluateCircleDia(tmpCavData.GetCircleDepth(iCircleNo1)) + evaluateCircleDia(tmpCavData.GetCircleDepth(0))) * UnitConverter
                End If

                ' This reads the box value that the block above has just set, in internal units,
                ' so the order of the two blocks matters.
                Dim dDrillDia1 As Double = evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter
                'MaxOffset1 is the maximum offset between the both the axises that is possible while
                'connecting two cavities.
                dMaxOffset1 = GetMaxOffset(Cav1CavityDiaAtPort, dDrillDia1)

                If Cav1isBottomPort Then
                    ' When the port is no wider than the connecting cavity's circle 12, the bottom
                    ' port point is pulled back toward the center by half the difference between
                    ' port and drill diameters. For a depth of 13, port 6 and drill 4, the point
                    ' lies at 12.
                    If evaluateCircleDia(CStr(Cav1PortDia)) <= evaluateCircleDia(oCavDataConnCavity.GetCircleDia(12)) * UnitConverter Then
                        'oPort1PtWRTCav1 is the Port Point1 WRT to Cavity1 (only one point in case of BOTTOM PORT)
                        oPortPt = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + (dPort2Dia - (Cav1PortDia - dDrillDia1) / 2) * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + (dPort2Dia - (Cav1PortDia - dDrillDia1) / 2) * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + (dPort2Dia - (Cav1PortDia - dDrillDia1) / 2) * oCav1Axis.ArrayData(2))
                    Else
                        'oPort1PtWRTCav1 is the Port Point1 WRT to Cavity1 (only one point in case of BOTTOM PORT)
                        oPortPt = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dPort2Dia * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dPort2Dia * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dPort2Dia * oCav1Axis.ArrayData(2))
                    End If

                    If Not IsCC Then
                        ' Closest points are taken between two segments, each extended over
                        ' dCavity1Depth: the new cavity's axis starting at oCenterpoint, and
                        ' cavity 1's axis starting at its center. a1Pt lies on the new axis and
                        ' b1Pt on cavity 1's axis, which is why b1Pt is measured from oCav1CPt
                        ' next.
                        GetIntersectionPoints(swMathUtil, oCenterpoint, CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), a1Pt, b1Pt, Loc1, Loc2)
                        dOriginPortDist = GetDistanceBetweenPoints(oCav1CPt, b1Pt)
                        ' The crossing is kept only if the axes miss each other by no more than
                        ' dMaxOffset1 and the crossing lies deeper than oCav1Point1. In that case
                        ' the new cavity keeps its face position and its length runs to a1Pt.
                        ' Otherwise it moves to the face point nearest the bottom port point.
                        If GetDistanceBetweenPoints(a1Pt, b1Pt) <= dMaxOffset1 And dOriginPortDist > GetDistanceBetweenPoints(oCav1CPt, oCav1Point1) Then
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                            oPortPtWRTCav1 = b1Pt
                            ' Distances to center always include dOffsetDistance on top of the
                            ' measured length.
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, a1Pt) + dOffsetDistance
                        Else
                            oPortPtWRTCav1 = oPortPt
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance
                        End If
                    Else
                        ' With IsCC set, no crossing is searched and the new cavity is always
                        ' placed on the face point nearest the port point.
                        oPortPtWRTCav1 = oPortPt
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance
                    End If
                Else
                    ' The side port point lies on cavity 1's axis at the port depth.
                    oPortPt = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + Cav1PortDepth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + Cav1PortDepth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + Cav1PortDepth * oCav1Axis.ArrayData(2))
                    If Not IsCC Then
                        GetIntersectionPoints(swMathUtil, oCenterpoint, CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), a1Pt, b1Pt, Loc1, Loc2)
                        dOriginPortDist = GetDistanceBetweenPoints(oCav1CPt, b1Pt)
                        'Changed condition from less than or not tends to zero to less than and not equal to.
                        If dOriginPortDist > GetDistanceBetweenPoints(oCav1CPt, oCav1Point1) And dOriginPortDist < GetDistanceBetweenPoints(oCav1CPt, oCav1Point2) And GetDistanceBetweenPoints(a1Pt, b1Pt) <= dMaxOffset1 Then
                            ' The crossing must also keep half a drill diameter clear of both
                            ' edges, with IsTendsToZero allowing an exact fit. With edges at 17
                            ' and 23 and a drill of 4, crossings from 19 to 21 are accepted, while
                            ' one at 18 falls back to the port point.
                            If ((dOriginPortDist > GetDistanceBetweenPoints(oCav1CPt, oCav1Point1) + dDrillDia1 / 2) Or oUtil.IsTendsToZero(dOriginPortDist - GetDistanceBetweenPoints(oCav1CPt, oCav1Point1) - dDrillDia1 / 2)) And ((dOriginPortDist < GetDistanceBetweenPoints(oCav1CPt, oCav1Point2) - dDrillDia1 / 2) Or oUtil.IsTendsToZero(dOriginPortDist - GetDistanceBetweenPoints(oCav1CPt, oCav1Point2) + dDrillDia1 / 2)) Then
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                                oPortPtWRTCav1 = b1Pt
                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, a1Pt) + dOffsetDistance
                            Else
                                oPortPtWRTCav1 = oPortPt
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance
                            End If
                        Else
                            oPortPtWRTCav1 = oPortPt
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance
                        End If
                    Else
                        oPortPtWRTCav1 = oPortPt
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance
                    End If
                End If
            End If
            ' The cavity data object is released before cavity 2 reuses the variable.
            tmpCavData = Nothing
        End If

        ' Cavity 2 is handled like cavity 1, filling the Cav2 fields and dMaxOffset2; the
        ' differences are noted where they occur.
        If ConnectingCavity2 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then
            tmpCavData = New Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)

            If tmpCavData.PrepareCavityForRead Then
                If tmpCavData.IsSunCavity Then
                    dCav2SunOffset = tmpCavData.OffsetDistance
                Else : dCav2SunOffset = 0
                End If

                tmpCavData.CavityCenterModelCord(oCavPt)
                oCav2CPt = oCavPt
                tmpCavData.CavityAxis(oCavAxis)
                oCav2Axis = oCavAxis
                ' Cavity 2 is likewise rejected when parallel to the new cavity. Only its own
                ' selection is cleared, and any cavity 1 results already stored remain in the
                ' fields.
                If AreCavitiesParallel(oCavityAxis, oCavAxis) Then
                    ConnectingCavity2 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    GoTo ExitFunction
                End If
                ' Unlike cavity 1, the bottom diameter and depth come from GetDrillDia and
                ' GetDrillDepth rather than from the circle at the drill index.
                dCav2BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(tmpCavData.GetDrillDia), LengthUnit)
                dCavity2Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(tmpCavData.GetDrillDepth), LengthUnit)
                iPortNo = CShort(ComboConnectingCavity2Port.Text)
                sNetNameCavity2 = tmpCavData.GetPortNetName(iPortNo)
                GetPortDiaAndDepth(iPortNo, Cav2PortDia, Cav2PortDepth, Cav2CavityDiaAtPort, Cav2isBottomPort, tmpCavData, LengthUnit)
                Cav2CavityDiaAtPort = GetDiaIncludingMandatoryUCDia(tmpCavData, (Cav2PortDepth / UnitConverter), (Cav2CavityDiaAtPort / UnitConverter)) * UnitConverter
                sPortDia = tmpCavData.GetPortDiameter(iPortNo)
                Cav2NetName = tmpCavData.GetPortNetName(iPortNo)
                Cav2TipDepth = GetCavTipDepth(tmpCavData)
                If Cav2isBottomPort = False Then
                    oCav2Point1 = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + (Cav2PortDepth - (Cav2PortDia / 2)) * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + (Cav2PortDepth - (Cav2PortDia / 2)) * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + (Cav2PortDepth - (Cav2PortDia / 2)) * oCav2Axis.ArrayData(2))
                    oCav2Point2 = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + (Cav2PortDepth + (Cav2PortDia / 2)) * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + (Cav2PortDepth + (Cav2PortDia / 2)) * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + (Cav2PortDepth + (Cav2PortDia / 2)) * oCav2Axis.ArrayData(2))
                    dTempCavDiaAtPort = Cav2PortDia

                    If evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) = 0 And Not (evaluateCircleDia(sPortDia) = 0) Then
                        txtDrillDiameter.Text = sPortDia
                    ElseIf evaluateCircleDia(sPortDia) < evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                        If sPortDia <> "" And sPortDia <> "0" Then
                            txtDrillDiameter.Text = sPortDia
                        End If
                    Else
                        txtDrillDiameter.Text = CStr(evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia))
                    End If
                Else
                    ' A cavity of type PORT starts its bottom-port stretch at its insertion depth
                    ' plus the circle 0 depth. Other types follow the cavity 1 rule, including a
                    ' zero start for DH.
                    If UCase(tmpCavData.CavityType).ToUpperInvariant() = "PORT" Then
                        dTempCavPort = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(tmpCavData.InsertionDepth) + oUtil.EvaluateCircleDia(tmpCavData.GetCircleDepth(0)), LengthUnit)
                    Else
                        If UCase(tmpCavData.CavityType) <> "DH" Then
                            dTempCavPort = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(tmpCavData.GetPortDepth(iPortNo)) + oUtil.EvaluateCircleDia(tmpCavData.GetCircleDepth(0)), LengthUnit)
                        Else
                            dTempCavPort = 0
                        End If
                    End If
                    iCircleNo1 = 12
                    Do While tmpCavData.GetCircleDia(iCircleNo1) = "" And iCircleNo1 >= 0
                        iCircleNo1 -= 1
                    Loop

                    dTempCavDiaAtPort = evaluateCircleDia(tmpCavData.GetCircleDia(iCircleNo1)) * UnitConverter
                    oCav2Point1 = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dTempCavPort * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dTempCavPort * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dTempCavPort * oCav2Axis.ArrayData(2))
                    oCav2Point2 = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + (Cav2PortDepth + Cav2TipDepth) * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + (Cav2PortDepth + Cav2TipDepth) * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + (Cav2PortDepth + Cav2TipDepth) * oCav2Axis.ArrayData(2))
                    txtDrillDiameter.Text = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
                End If

                iCircleNo1 = 12
                Do While tmpCavData.GetCircleDia(iCircleNo1) = "" And iCircleNo1 >= 0
                    iCircleNo1 -= 1
                Loop

                If iCircleNo1 = 0 Or iCircleNo1 = 12 Then
                    dPort2Dia = evaluateCircleDia(tmpCavData.GetCircleDepth(iCircleNo1)) * UnitConverter
                Else
                    dPort2Dia = (evaluateCircleDia(tmpCavData.GetCircleDepth(iCircleNo1)) + evaluateCircleDia(tmpCavData.GetCircleDepth(0))) * UnitConverter
                End If

                ' The diameter this block wrote to the box may replace the one chosen for cavity
                ' 1, so dDrillDia2 and later steps use the cavity 2 choice.
                Dim dDrillDia2 As Double = evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter
                dMaxOffset2 = GetMaxOffset(Cav2CavityDiaAtPort, dDrillDia2)

                If Cav2isBottomPort Then
                    ' This is the same pull-back as for cavity 1, using dDrillDia2 and cavity 2's
                    ' port diameter.
                    If evaluateCircleDia(CStr(Cav2PortDia)) <= evaluateCircleDia(oCavDataConnCavity.GetCircleDia(12)) * UnitConverter Then
                        oPortPt = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + (dPort2Dia - (Cav2PortDia - dDrillDia2) / 2) * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + (dPort2Dia - (Cav2PortDia - dDrillDia2) / 2) * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + (dPort2Dia - (Cav2PortDia - dDrillDia2) / 2) * oCav2Axis.ArrayData(2))
                    Else
                        oPortPt = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dPort2Dia * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dPort2Dia * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dPort2Dia * oCav2Axis.ArrayData(2))
                    End If

                    If Not IsCC Then
                        ' For a bottom port on cavity 2, the closest points are taken between the
                        ' new passage axis and cavity 2's axis.
                        GetIntersectionPoints(swMathUtil, oCenterpoint, CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), oCav2CPt, CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), a1Pt, b1Pt, Loc1, Loc2)
                        dOriginPortDist = GetDistanceBetweenPoints(oCav2CPt, b1Pt)
                        If GetDistanceBetweenPoints(a1Pt, b1Pt) <= dMaxOffset2 And dOriginPortDist > GetDistanceBetweenPoints(oCav2CPt, oCav2Point1) Then
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                            oPortPtWRTCav2 = b1Pt
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, a1Pt) + dOffsetDistance
                        Else
                            oPortPtWRTCav2 = oPortPt
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance
                        End If
                    Else
                        oPortPtWRTCav2 = oPortPt
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance
                    End If
                Else
                    ' The side port point lies on cavity 2's axis at its port depth.
                    oPortPt = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + Cav2PortDepth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + Cav2PortDepth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + Cav2PortDepth * oCav2Axis.ArrayData(2))

                    If Not IsCC Then
                        GetIntersectionPoints(swMathUtil, oCenterpoint, CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), oCav2CPt, CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), a1Pt, b1Pt, Loc1, Loc2)
                        dOriginPortDist = GetDistanceBetweenPoints(oCav2CPt, b1Pt)
                        If dOriginPortDist > GetDistanceBetweenPoints(oCav2CPt, oCav2Point1) And dOriginPortDist < GetDistanceBetweenPoints(oCav2CPt, oCav2Point2) And GetDistanceBetweenPoints(a1Pt, b1Pt) <= dMaxOffset2 Then
                            If ((dOriginPortDist > GetDistanceBetweenPoints(oCav2CPt, oCav2Point1) + dDrillDia2 / 2) Or oUtil.IsTendsToZero(dOriginPortDist - GetDistanceBetweenPoints(oCav2CPt, oCav2Point1) - dDrillDia2 / 2)) And ((dOriginPortDist < GetDistanceBetweenPoints(oCav2CPt, oCav2Point2) - dDrillDia2 / 2) Or oUtil.IsTendsToZero(dOriginPortDist - GetDistanceBetweenPoints(oCav2CPt, oCav2Point2) + dDrillDia2 / 2)) Then
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                                oPortPtWRTCav2 = b1Pt
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, a1Pt) + dOffsetDistance
                            Else
                                oPortPtWRTCav2 = oPortPt
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance
                            End If
                        Else
                            oPortPtWRTCav2 = oPortPt
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance
                        End If
                    Else
                        oPortPtWRTCav2 = oPortPt
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPortPt.ArrayData(0), oPortPt.ArrayData(1), oPortPt.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance
                    End If
                End If
            End If
            tmpCavData = Nothing
        End If

        ' The net name comes from the first available source: cavity 1's port, then cavity 2's
        ' port, then sNetNameCavity.
        If sNetNameCavity1 = "" Then
            If sNetNameCavity2 = "" Then
                sFinalNetName = sNetNameCavity
            Else
                sFinalNetName = sNetNameCavity2
            End If
        Else
            sFinalNetName = sNetNameCavity1
        End If

        Dim i As Integer
        Dim oNetColor As New VESTNetColor980.CNetColor
        oNetColor.GetNetColor(sFinalNetName, i, swApp, partDoc)
        oNetColor = Nothing

        ' With both cavities and both ports set, the center and depth must satisfy both. Parallel
        ' connecting axes are resolved geometrically here; non-parallel ones are handed to
        ' GetUpdatedCenterPointForConnect.
        If ConnectingCavity2 IsNot Nothing And ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            Dim bIsParallelAxes As Boolean = AreCavitiesParallel(oCav1Axis, oCav2Axis)
            If bIsParallelAxes Then
                If Cav1isBottomPort Then
                    ' Cavity 1 has a bottom port, so the search starts a new axis at cavity 2's
                    ' face point, running dFinalDepth, and looks for where it meets cavity 1's
                    ' port stretch from oCav1Point1 to oCav1Point2.
                    GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav2.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav2.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), oCav1Point1, oCav1Point2, oIntPt1, oIntPt2, Loc1, Loc2)
                    ' When Loc2 is positive, the center stays at cavity 2's face point. The depth
                    ' becomes the larger of the reach to oIntPt2 and Cav2DistanceToCenter, and
                    ' CalculateDepthWRT1 is True only when the reach to oIntPt2 wins.
                    If Loc2 > 0 Then
                        oNewCavityCenterPt = oCavPtWRTCav2
                        If GetDistanceBetweenPoints(oNewCavityCenterPt, oIntPt2) > Cav2DistanceToCenter Then
                            dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oIntPt2)
                            CalculateDepthWRT1 = True
                        Else
                            dFinalDepth = Cav2DistanceToCenter
                            CalculateDepthWRT1 = False
                        End If
                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oIntPt2)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                    Else
                        ' Otherwise the center is shifted from oIntPt1 along cavity 2's axis by
                        ' the gap from oIntPt2 to oCav1Point1 plus half the drill diameter. This
                        ' happens only if that shift is shorter than cavity 2's port stretch, and
                        ' the shifted point is projected back onto the face.
                        If GetDistanceBetweenPoints(oIntPt2, oCav1Point1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2 < GetDistanceBetweenPoints(oCav2Point1, oCav2Point2) Then
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oIntPt1.ArrayData(0) + (GetDistanceBetweenPoints(oIntPt2, oCav1Point1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(0), oIntPt1.ArrayData(1) + (GetDistanceBetweenPoints(oIntPt2, oCav1Point1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(1), oIntPt1.ArrayData(2) + (GetDistanceBetweenPoints(oIntPt2, oCav1Point1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(2))
                            If GetDistanceBetweenPoints(oNewCavityCenterPt, oIntPt2) > Cav2DistanceToCenter Then
                                dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oIntPt2)
                                CalculateDepthWRT1 = True
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                                CalculateDepthWRT1 = False
                            End If
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oIntPt2)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                        Else
                            ' If the shift would overrun cavity 2's port stretch, cavity 1's
                            ' placement and distance are used alone.
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            CalculateDepthWRT1 = True
                        End If
                    End If
                Else
                    If Cav2isBottomPort Then
                        ' In the mirror case cavity 2 has a bottom port, so the search starts from
                        ' cavity 1's face point against cavity 2's port stretch.
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav1.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav1.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), oCav2Point1, oCav2Point2, oIntPt1, oIntPt2, Loc1, Loc2)
                        If Loc2 > 0 Then
                            oNewCavityCenterPt = oCavPtWRTCav1
                            ' The depth is reconsidered only when the two face points are no
                            ' farther apart than Cav1DistanceToCenter. Otherwise the center moves
                            ' to cavity 1's face point while dFinalDepth keeps the value it
                            ' already held.
                            If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) <= Cav1DistanceToCenter Then
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, oIntPt2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oIntPt2)
                                    CalculateDepthWRT1 = False
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                    CalculateDepthWRT1 = True
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oIntPt2)
                            End If
                        Else
                            ' This mirrors the shift above: the center moves along cavity 1's
                            ' axis, and the shift must fit inside cavity 1's port stretch.
                            If GetDistanceBetweenPoints(oIntPt2, oCav2Point1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2 < GetDistanceBetweenPoints(oCav1Point1, oCav1Point2) Then
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oIntPt1.ArrayData(0) + (GetDistanceBetweenPoints(oIntPt2, oCav2Point1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(0), oIntPt1.ArrayData(1) + (GetDistanceBetweenPoints(oIntPt2, oCav2Point1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(1), oIntPt1.ArrayData(2) + (GetDistanceBetweenPoints(oIntPt2, oCav2Point1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(2))
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, oIntPt2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oIntPt2)
                                    CalculateDepthWRT1 = False
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                    CalculateDepthWRT1 = True
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oIntPt2)
                            Else
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                                CalculateDepthWRT1 = True
                            End If
                        End If
                    Else
                        ' Two parallel side ports are handled here. When their face points are
                        ' closer than one drill diameter, a single hole at their midpoint reaches
                        ' both and is drilled to the deeper of the two distances; for example,
                        ' face points 3 apart with a drill of 4 share one center. Otherwise cavity
                        ' 1 alone decides.
                        If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) < evaluateCircleDia(Trim(txtDrillDiameter.Text)) * UnitConverter Then
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, (oCavPtWRTCav1.ArrayData(0) + oCavPtWRTCav2.ArrayData(0)) / 2, (oCavPtWRTCav1.ArrayData(1) + oCavPtWRTCav2.ArrayData(1)) / 2, (oCavPtWRTCav1.ArrayData(2) + oCavPtWRTCav2.ArrayData(2)) / 2)
                            If Cav1DistanceToCenter > Cav2DistanceToCenter Then
                                dFinalDepth = Cav1DistanceToCenter
                                CalculateDepthWRT1 = True
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                                CalculateDepthWRT1 = False
                            End If
                        Else
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            CalculateDepthWRT1 = True
                        End If
                    End If
                End If
            Else
                'ConnectingCavity2 IsNotNothing And ConnectingCavity1 IsNot Nothing and Combovalue <> ""
                GetUpdatedCenterPointForConnect(oNewCavityCenterPt, oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtDrillDiameter.Text), LengthUnit), oCav1CPt, oCav2CPt, Cav1PortDepth, Cav2PortDepth, oCav1Axis, oCav2Axis, Cav1isBottomPort, Cav2isBottomPort, dCavity1Depth, dCavity2Depth)
                ' The point returned by GetUpdatedCenterPointForConnect is mapped by
                ' oCoordSystem's transformation. The inverse is applied again further down, only
                ' to fill the X and Y boxes.
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation())
                ' The center has moved, so the distances to the cavities are taken from it again.
                Cav1DistanceToCenter = dCavity1Depth + dOffsetDistance : Cav2DistanceToCenter = dCavity2Depth + dOffsetDistance
                'Assign the Insertion Depth as per the port with more length.
                If dCavity1Depth > dCavity2Depth Then
                    CalculateDepthWRT1 = True
                    dFinalDepth = dCavity1Depth + dOffsetDistance
                ElseIf ConnectingCavity2 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then
                    ' When the two depths are equal, cavity 2 governs the insertion depth.
                    CalculateDepthWRT1 = False
                    dFinalDepth = dCavity2Depth + dOffsetDistance
                End If
            End If
        ElseIf ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            ' Only cavity 1 is usable, so its placement and distance to center are taken directly.
            oNewCavityCenterPt = oCavPtWRTCav1
            dFinalDepth = Cav1DistanceToCenter
            CalculateDepthWRT1 = True
        Else
            ' This is the branch taken whenever cavity 1 is not usable; cavity 2's placement and
            ' distance to center are used.
            oNewCavityCenterPt = oCavPtWRTCav2
            dFinalDepth = Cav2DistanceToCenter
            CalculateDepthWRT1 = False
        End If

        ' GetFinalDiameter's result is doubled and converted out of internal units. The smaller of
        ' that value and the box value becomes dFinalDia, and a zero result leaves dFinalDia at 0.
        ' With UnitConverter 0.001 and a result of 0.003, dDistance is 6, so a box value of 8
        ' becomes 6 while 5 stays 5.
        Dim dDistance As Double = 2 * GetFinalDiameter((oNewCavityCenterPt), (oCav1Point1), (oCav1Point2), (oCav2Point1), (oCav2Point2), Cav1isBottomPort, Cav2isBottomPort) / UnitConverter
        If dDistance <> 0 Then
            If dDistance > evaluateCircleDia(txtDrillDiameter.Text) Then
                dFinalDia = evaluateCircleDia(txtDrillDiameter.Text)
            Else
                dFinalDia = dDistance
            End If
        End If
        'If the Diameter evaluated is greater than 12 step dia then
        'use the 12 step dia
        If oCavDataConnCavity.MaxCircle12Dia <> "" Then
            If dFinalDia > evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                dFinalDia = evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)
            Else

            End If
        End If


        ' A zero dFinalDia falls back to the box value. A nonzero one that differs at four
        ' decimals is written back to the box, so 5.12347 appears as 5.1235.
        If IsTendsToZero(dFinalDia) Then
            dFinalDia = oUtil.EvaluateCircleDia(txtDrillDiameter.Text)
        ElseIf Not (IsTendsToZero(Math.Round(evaluateCircleDia(txtDrillDiameter.Text), 4) - Math.Round(dFinalDia, 4))) Then
            txtDrillDiameter.Text = Math.Round(dFinalDia, 4)
        End If
        'If the dFinal dia equals 0 then take the value from DB.
        If IsTendsToZero(dFinalDia) Then
            dFinalDia = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
        End If

        ' The connecting cavity's drill diameter and depth, as read before any change, are kept
        ' for the checks below and for restoring them after the preview.
        Dim dCavDia As Double = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDia)
        Dim dCavDepth As Double = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDepth)
        ' dCavTDpeth is the connecting cavity's port 1 depth plus its circle 0 depth, converted to
        ' internal units; it is compared below with dCavDepth.
        Dim dCavTDpeth As Double = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavDataConnCavity.GetPortDepth(1)) + oUtil.EvaluateCircleDia(oCavDataConnCavity.GetCircleDepth(0)), LengthUnit)

        ' The routine stops with a message when the connecting cavity has no positive drill depth
        ' or is shorter than dCavTDpeth. By then the drill diameter box may already have changed,
        ' but the X and Y boxes and the preview are not updated.
        If dCavDepth <= 0 Then
            MsgBox(resManager.GetString("ThisCommandDoesntSupportCavitiesWithoutStep12"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        ElseIf dCavDepth < dCavTDpeth Then
            MsgBox(resManager.GetString("CannotConnectCavity"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        Else

        End If

        ' The center is taken into oCoordSystem's frame only to fill the X and Y boxes in display
        ' units, rounded to nDecimalLocation. It is then mapped back into its working frame.
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation().Inverse())
        Dim arr1 As Double() = oNewCavityCenterPt.ArrayData
        ' IsUserModified is False only while code writes the two coordinate boxes.
        IsUserModified = False
        txtXVal.Text = Math.Round((oNewCavityCenterPt.ArrayData(0) / UnitConverter), nDecimalLocation)
        txtYVal.Text = Math.Round((oNewCavityCenterPt.ArrayData(1) / UnitConverter), nDecimalLocation)
        IsUserModified = True
        Try
            ' The array copied before the box writes is put back on the point, and any error doing
            ' so is ignored.
            oNewCavityCenterPt.ArrayData = arr1
            arr1 = Nothing

        Catch ex As Exception
        End Try

        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation())

        ' s holds the diameter as rounded text. Later steps clamp it, pass it to PickTool and
        ' finally store it.
        Dim s As String = Math.Round(dFinalDia, 4)
        Dim bIfAvailableInDB As Boolean = True

        Try
            ' Diameter optimisation runs only when chkEEDiaOpt is checked, ValidateSelection
            ' passes and ValidateFlownType accepts the cavities. A port combo with no selection is
            ' passed as port 1.
            If chkEEDiaOpt.Checked = True Then
                If ValidateSelection(False) = True Then
                    Dim oConnCavData1 As Extensions.classes.CavityData
                    Dim oConnCavData2 As Extensions.classes.CavityData
                    Dim dFinaldiaOut As Double
                    If ConnectingCavity1 IsNot Nothing Then
                        oConnCavData1 = New Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    End If
                    If ConnectingCavity2 IsNot Nothing Then
                        oConnCavData2 = New Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    End If

                    If ValidateFlownType(oConnCavData1, oConnCavData2, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem)) = True Then

                        Dim Maxdia As Double

                        ' Free6 set to "1" selects GetMaxOptimumXPortDrillDia, and any other value
                        ' selects GetMaxOptimumDiaByNominalVelocity. Both also return
                        ' dFinaldiaOut, which is used below as an upper bound.
                        If oCavDataConnCavity.Free6 = "1" Then
                            Maxdia = Insert_Construction_Holes.GetMaxOptimumXPortDrillDia(oConnCavData1, oConnCavData2, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), chkEEDiaOpt.Checked, LengthUnit, objEEOpt, dFinaldiaOut, False)
                        Else
                            Maxdia = Insert_Construction_Holes.GetMaxOptimumDiaByNominalVelocity(oConnCavData1, oConnCavData2, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), chkEEDiaOpt.Checked, LengthUnit, objEEOpt, dFinaldiaOut)
                        End If
                        ' A positive result marks the diameter as not taken from the database. It
                        ' is snapped by PickTool when standard diameters are in use. A zero or
                        ' negative result jumps to SkipEEConcept with the database path still
                        ' active.
                        If Maxdia > 0 Then
                            bIfAvailableInDB = False
                            dFinalDia = Maxdia
                            s = Math.Round(dFinalDia, 4)
                            ' PickTool may replace s with a standard size, so Maxdia and dFinalDia
                            ' are read back from s.
                            If oLayoutVariables.UseStandardDiameter = True Then PickTool(swApp, LengthUnit, s, dFinalDepth, True, False)
                            Maxdia = CDouble(s)
                            dFinalDia = Maxdia
                        Else
                            bIfAvailableInDB = True
                            GoTo SkipEEConcept
                        End If
                        ' The optimised diameter is then clamped in three steps. It is raised to
                        ' at least the connecting cavity's drill diameter, lowered to
                        ' dFinaldiaOut, and lowered to the step-12 maximum, with PickTool snapping
                        ' after each lowering. For example, 7 with a drill of 5, dFinaldiaOut 6.5
                        ' and a maximum of 8 ends at 6.5.
                        If Maxdia <= evaluateCircleDia(oCavDataConnCavity.GetDrillDia) Then Maxdia = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
                        If Maxdia > dFinaldiaOut Then
                            Maxdia = dFinaldiaOut
                            s = Math.Round(Maxdia, 4)
                            If oLayoutVariables.UseStandardDiameter = True Then PickTool(swApp, LengthUnit, s, dFinalDepth, False, False)
                            Maxdia = CDouble(s)
                            dFinalDia = Maxdia
                        End If
                        If oCavDataConnCavity.MaxCircle12Dia <> "" Then
                            If Maxdia > evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                                Maxdia = evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)
                                s = Math.Round(Maxdia, 4)
                                If oLayoutVariables.UseStandardDiameter = True Then PickTool(swApp, LengthUnit, s, dFinalDepth, False, False)
                                Maxdia = CDouble(s)
                                dFinalDia = Maxdia
                            End If
                        End If

                        ' Only the optimised path rounds s again here; on the database path s
                        ' keeps its earlier value.
                        If bIfAvailableInDB = False Then
                            dFinalDia = Maxdia
                            s = Math.Round(dFinalDia, 4)
                            ' The result must also stay below LastStepDia when that value is
                            ' positive. A diameter of 6 against a last step of 5.5 becomes 5.4999.
                            If LastStepDia < evaluateCircleDia(s) And LastStepDia > 0 Then
                                s = Math.Round(LastStepDia - 0.0001, 4)
                            End If
                        End If

                        oConnCavData1 = Nothing
                        oConnCavData2 = Nothing
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
SkipEEConcept:
        ' The same LastStepDia limit is applied on every path, including when optimisation was
        ' skipped.
        If LastStepDia < s And LastStepDia > 0 Then
            s = LastStepDia - 0.0001
        End If

        ' PickTool snaps the diameter here only when it did not come from optimisation, which has
        ' already snapped its own values.
        If oLayoutVariables.UseStandardDiameter And bIfAvailableInDB Then
            PickTool(swApp, LengthUnit, s, dFinalDepth, False, False)
        End If

        ' The box is rewritten only when its value differs from s by more than IsTendsToZero
        ' allows.
        If Not (IsTendsToZero(evaluateCircleDia(txtDrillDiameter.Text) - evaluateCircleDia(s))) Then
            txtDrillDiameter.Text = s
        End If
        ' All depth deltas are cleared before the per-cavity depth calculations below fill them
        ' again.
        deltaDepthEE = 0

        deltaDepthEE1 = 0
        deltaDepthEE2 = 0

        ' ccAssy is a copy of the connecting cavity's data carrying the final diameter text and
        ' the new center. GetDeltaConnDepthForEE measures against this copy.
        Dim ccAssy As New VESTCavityStructure980.CCavityStructure
        oCavDataConnCavity.CopyDataInStructure(ccAssy, False)
        ccAssy.SetDrillDia(s)
        ccAssy.SetCavityCenterModelCord(oNewCavityCenterPt)

        ' The cavity that governs the depth gets the detailed depth check below. The other cavity
        ' only gets its delta from GetDeltaConnDepthForEE.
        If CalculateDepthWRT1 Then
            If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then
                tmpCavData = New Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                ' The port number is converted with CInt, and the tolerance passed is 0.00005
                ' divided by UnitConverter.
                EEFunctions.GetDeltaConnDepthForEE(ccAssy, tmpCavData, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                tmpCavData = Nothing
            End If

            If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then
                Dim dCalculatedDistance As Double
                ' Closest points are found between the new axis, now running dFinalDepth from the
                ' final center, and cavity 1's axis over dCavity1Depth. Their distance is how far
                ' the two axes miss each other.
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), oIntPt1, oIntPt2, Loc1, Loc2)

                dCalculatedDistance = GetDistanceBetweenPoints(oIntPt1, oIntPt2)


                Dim oCav1Data As New Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                If oCav1Data.PrepareCavityForRead Then
                End If
                Dim dNewDepth1 As Double = 0
                ' Axes that meet to four decimals use the bottom-port rules below. A side port
                ' that meets exactly gets no extra depth: dNewDepth1 stays 0, so dFinalDepth is
                ' unchanged.
                If Math.Abs(Math.Round(dCalculatedDistance, 4)) = 0 Then

                    If Cav1isBottomPort Then
                        If chkEEDepthOpt.Checked = True Then
                            ' With depth optimisation, the code checks whether cavity 1's drill
                            ' continues past the crossing by more than half its diameter plus
                            ' 0.00001. If it does, and cavity 1 is at least as wide as the new
                            ' drill, no extra depth is needed and the deltas are cleared.
                            If CDouble(oCav1Data.GetDrillDepth) * UnitConverter > (dCavity1Depth + ((CDouble(oCav1Data.GetDrillDia) * UnitConverter) * 0.5)) + 0.00001 Then
                                If CDouble(oCav1Data.GetDrillDia) >= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                    deltaDepthEE = 0
                                    dNewDepth1 = Cav1DistanceToCenter
                                Else
                                    ' A narrower cavity 1 takes the current deltaDepthEE, scaled
                                    ' by UnitConverter, on top of its distance to center.
                                    dNewDepth1 = Cav1DistanceToCenter + (deltaDepthEE * UnitConverter)
                                End If
                                If CDouble(oCav1Data.GetDrillDia) <= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                End If
                            Else
                                ' When cavity 1 does not continue that far, its delta is cleared
                                ' if cavity 2 is set, reaches deeper, and cavity 1 is no wider
                                ' than the new drill. Otherwise the depth gains deltaDepthEE.
                                If ConnectingCavity2 IsNot Nothing And Cav2DistanceToCenter > Cav1DistanceToCenter And CDouble(oCav1Data.GetDrillDia) <= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                Else
                                    dNewDepth1 = Cav1DistanceToCenter + deltaDepthEE * UnitConverter
                                End If
                            End If
                        Else
                            ' Without depth optimisation, drills whose diameters differ by less
                            ' than 8% of cavity 1's get an extra tenth of the new drill diameter.
                            ' For example, 9.5 against 10 differs by 0.5, which is under 0.8, so
                            ' 0.95 is added before conversion.
                            If Math.Abs(evaluateCircleDia(oCavDataConnCavity.GetDrillDia) - evaluateCircleDia(oCav1Data.GetDrillDia)) < 0.08 * evaluateCircleDia(oCav1Data.GetDrillDia) Then
                                dNewDepth1 = Cav1DistanceToCenter + (0.1 * evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter)
                            End If
                        End If

                    End If
                Else
                    If chkEEDepthOpt.Checked Then
                        ' Axes that miss each other get their delta from the offset, the new
                        ' diameter and cavity 1's diameter at the port. The EE variant also takes
                        ' the connecting cavity's tip depth.
                        CalCulateOffsetDepthEE(deltaDepthEE, dCalculatedDistance, dFinalDia * UnitConverter, Cav1CavityDiaAtPort, TipDepth(oCavDataConnCavity) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(deltaDepthEE, dCalculatedDistance, dFinalDia * UnitConverter, Cav1CavityDiaAtPort)
                    End If
                    ' The delta is added to cavity 1's distance to center along the new axis.
                    dNewDepth1 = Cav1DistanceToCenter + deltaDepthEE
                End If

                ' The new depth is adopted only when cavity 1 is the deeper connection and the
                ' depth is positive.
                If Cav1DistanceToCenter > Cav2DistanceToCenter And dNewDepth1 > 0 Then
                    dFinalDepth = dNewDepth1
                End If
                ' With depth optimisation, cavity 1's own delta is computed as well, after the
                ' depth has been chosen.
                If chkEEDepthOpt.Checked Then
                    tmpCavData = New Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    EEFunctions.GetDeltaConnDepthForEE(ccAssy, tmpCavData, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                    tmpCavData = Nothing
                End If
                oCav1Data = Nothing
            End If
        Else
            ' Here cavity 2 governs, so cavity 1 only receives its delta and cavity 2 gets the
            ' detailed check below.
            If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then
                tmpCavData = New Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                EEFunctions.GetDeltaConnDepthForEE(ccAssy, tmpCavData, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                tmpCavData = Nothing
            End If
            If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then
                Dim dCalculatedDistance As Double
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCav2CPt, CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), oIntPt1, oIntPt2, Loc1, Loc2)
                dCalculatedDistance = GetDistanceBetweenPoints(oIntPt1, oIntPt2)
                ' Unlike the cavity 1 branch, dCavity2Depth is reset to the distance from cavity
                ' 2's center to the crossing, and the meeting test rounds to five decimals.
                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oIntPt2)

                Dim dNewDepth2 As Double = 0
                Dim oCav2Data As New Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                If oCav2Data.PrepareCavityForRead Then
                End If

                If Math.Abs(Math.Round(dCalculatedDistance, 5)) = 0 Then
                    If Cav2isBottomPort Then
                        ' These are the same rules as for cavity 1, with the roles of the two
                        ' cavities swapped.
                        If chkEEDepthOpt.Checked = True Then
                            If CDouble(oCav2Data.GetDrillDepth) * UnitConverter > (dCavity2Depth + ((CDouble(oCav2Data.GetDrillDia) * UnitConverter) * 0.5)) + 0.00001 Then
                                If CDouble(oCav2Data.GetDrillDia) >= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                    deltaDepthEE = 0
                                    dNewDepth2 = Cav2DistanceToCenter
                                Else
                                    dNewDepth2 = Cav2DistanceToCenter + (deltaDepthEE * UnitConverter)
                                End If
                                If CDouble(oCav2Data.GetDrillDia) <= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                End If
                            Else
                                If Cav1DistanceToCenter > Cav2DistanceToCenter And CDouble(oCav2Data.GetDrillDia) <= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                Else
                                    dNewDepth2 = Cav2DistanceToCenter + deltaDepthEE * UnitConverter
                                End If
                            End If
                        Else
                            If Math.Abs(evaluateCircleDia(oCavDataConnCavity.GetDrillDia) - evaluateCircleDia(oCav2Data.GetDrillDia)) < 0.08 * evaluateCircleDia(oCav2Data.GetDrillDia) Then
                                dNewDepth2 = Cav2DistanceToCenter + (0.1 * evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter)
                            End If
                        End If

                    End If
                Else
                    If chkEEDepthOpt.Checked Then
                        CalCulateOffsetDepthEE(deltaDepthEE, dCalculatedDistance, dFinalDia * UnitConverter, Cav2CavityDiaAtPort, TipDepth(oCavDataConnCavity) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(deltaDepthEE, dCalculatedDistance, dFinalDia * UnitConverter, Cav2CavityDiaAtPort)
                    End If
                    dNewDepth2 = Cav2DistanceToCenter + deltaDepthEE
                    ' deltaDepthEE is computed again, with the two diameters in swapped order,
                    ' after dNewDepth2 has been taken; it keeps this second value.
                    If chkEEDepthOpt.Checked Then
                        CalCulateOffsetDepthEE(deltaDepthEE, dCalculatedDistance, Cav2CavityDiaAtPort, dFinalDia * UnitConverter, TipDepth(oCav2Data) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(deltaDepthEE, dCalculatedDistance, Cav2CavityDiaAtPort, dFinalDia * UnitConverter)
                    End If
                End If
                ' The new depth is adopted only when cavity 2 is the deeper connection and the
                ' depth is positive.
                If Cav2DistanceToCenter > Cav1DistanceToCenter And dNewDepth2 > 0 Then
                    dFinalDepth = dNewDepth2
                End If
                If chkEEDepthOpt.Checked Then
                    tmpCavData = New Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    EEFunctions.GetDeltaConnDepthForEE(ccAssy, tmpCavData, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                    tmpCavData = Nothing
                End If
            End If
        End If
        ' For the preview, the connecting cavity's data temporarily holds the final depth,
        ' converted out of internal units, and the diameter s. The values read earlier are put
        ' back afterwards.
        If showGraphics Then
            oCavDataConnCavity.SetDrillDepth(oUtil.GetValueFromInternalUnit((dFinalDepth), LengthUnit))
            oCavDataConnCavity.SetDrillDia(s)
            ' Graphics are rebuilt only if a preview already exists. The old graphics are cleaned
            ' up before a new object is created.
            If oGraphics IsNot Nothing Then
                oGraphics.CleanUP()
                oGraphics = Nothing
                oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)

                Dim oCavStructData As New CCavityStructure
                Dim oCavStructs As VESTCavityStructure980.CCavityStructs

                'If Cav structure is FOOT PRINT then Graphics is created without rotation 
                'But the Pick points should not be attached
                If oCavDataConnCavity.IsFootPrint Then
                    oCavStructs = New CCavityStructs
                    If oCavDataConnCavity.CavityID <> oCavDataConnCavity.FootPrintID Then
                        Dim oParentCavData As Extensions.classes.CavityData = New Extensions.classes.CavityData(swApp, ConnectingParentCavity, partDoc, LengthUnit)
                        PopulateFPDataNew(swApp, partDoc, oParentCavData, oCavStructs, LengthUnit, False, False)
                        CopyDataInStructureFromCavity(oParentCavData, oCavStructData, False, True)
                        oCavStructData.FPEnvelopeAngle = CStr(oParentCavData.GetFootprintRotationAngle())

                        Dim dPoint1 As MathPoint
                        oParentCavData.CavityCenterModelCord(dPoint1)
                        ' The parent's center is the drawing origin, while the translation below
                        ' still moves from oCenterpoint.
                        oGraphics.CreateGraphicsFromData(Nothing, oCavStructData, oCavStructs, dPoint1, oFaceForCavity, False, False)
                        oParentCavData = Nothing
                        dPoint1 = Nothing
                    Else
                        PopulateFPDataNew(swApp, partDoc, oCavDataConnCavity, oCavStructs, LengthUnit, False, False)
                        CopyDataInStructureFromCavity(oCavDataConnCavity, oCavStructData, False, True)
                        oCavStructData.FPEnvelopeAngle = CStr(oCavDataConnCavity.GetFootprintRotationAngle())

                        oGraphics.CreateGraphicsFromData(Nothing, oCavStructData, oCavStructs, oCenterpoint, oFaceForCavity, False, False)
                    End If
                    oCavStructs = Nothing
                    oCavStructData = Nothing
                Else
                    ' An ordinary cavity is drawn directly from its data.
                    oGraphics.CreateGraphicsFromData(oCavDataConnCavity, Nothing, Nothing, Nothing, Nothing, False, False)
                End If

                ' A pure translation with unit axes and scale 1 moves the graphics from
                ' oCenterpoint to the new center. For example, a center moved from (0,0,0) to
                ' (0.01,0,0) shifts them 0.01 along X.
                oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -(oCenterpoint.ArrayData(0)) + oNewCavityCenterPt.ArrayData(0), -(oCenterpoint.ArrayData(1)) + oNewCavityCenterPt.ArrayData(1), -(oCenterpoint.ArrayData(2)) + oNewCavityCenterPt.ArrayData(2)), 1))
                oGraphics.showGraphics()

            End If
            ' The depth and diameter read before the preview are restored, so the connecting
            ' cavity's data is left as it was.
            oCavDataConnCavity.SetDrillDepth(CStr(dCavDepth))
            oCavDataConnCavity.SetDrillDia(CStr(dCavDia))
        End If
        ' References are released here. The parallel-cavity exit skips this and jumps straight to
        ' ExitFunction.
        a1Pt = Nothing
        b1Pt = Nothing
        tmpCavData = Nothing
        Cav1PortPt = Nothing
        Cav2PortPt = Nothing
        tmpCavData = Nothing
        oCavPt = Nothing
        oPortPt = Nothing
        oCavAxis = Nothing
        oCav1Point1 = Nothing
        oCav2Point1 = Nothing
        oCav1Point2 = Nothing
        oCav2Point2 = Nothing
        oIntPt1 = Nothing
        oIntPt2 = Nothing
ExitFunction:
    End Sub
End Class
