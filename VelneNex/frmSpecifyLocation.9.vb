' Places a new connecting hole, whose axis is oCavityAxis, so that it meets the selected ports of
' up to two existing cavities, and then writes the resulting center, depth, diameter and net name
' back to the form and to oCavityStruct. For each selected cavity it reads geometry through
' CavityData, rejects a cavity parallel to the new hole, and builds points that bound the port
' along that cavity's axis. It then chooses either the current center or the port point as an
' anchor on the insertion face, and records the anchor and its distance in form-level fields.
' Those per-cavity results are combined three ways: for parallel cavities, for non-parallel
' cavities through GetUpdatedCenterPointForConnect, or for a single cavity. The diameter is then
' clamped and optionally optimized, and depth extensions are worked out for each connection. Many
' form fields (dFinalDepth, dCavity1Depth, the anchors and the distances) are both read and
' overwritten, so the order of the steps matters.
Imports VESTReadCavityData980.Extensions.classes

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recomputes the connection from the current form state. IsCC skips the axis-crossing test, so
    ''' each cavity is always anchored at its port point. When showGraphics is True, the depth,
    ''' diameter and net name are written into oCavityStruct and the preview graphics are rebuilt;
    ''' otherwise only the form fields and text boxes change.
    ''' </summary>
    Public Sub UpdateForConnectingCavity(Optional ByVal IsCC As Boolean = False, Optional ByVal showGraphics As Boolean = True)
        Dim pLeftPt As SolidWorks.Interop.sldworks.MathPoint
        Dim pTopPt As SolidWorks.Interop.sldworks.MathPoint
        Dim pRightPt As SolidWorks.Interop.sldworks.MathPoint
        Dim pBottomPt As SolidWorks.Interop.sldworks.MathPoint
        Dim pInterSectPt1 As SolidWorks.Interop.sldworks.MathPoint
        Dim pInterSectPt2 As SolidWorks.Interop.sldworks.MathPoint
        ' pInterSect1/pInterSect2 and dMua/dMub are filled by GetIntersectionPoints. The code uses
        ' the distance between the two points as the gap between the two lines, and it uses the
        ' distance from a cavity center to the second point as a depth along that cavity's axis.
        Dim pInterSect1 As SolidWorks.Interop.sldworks.MathPoint
        Dim pInterSect2 As SolidWorks.Interop.sldworks.MathPoint
        Dim dMua As Double
        Dim dMub As Double
        Dim cdConnCav As CavityData

        ' Both the insertion face and the insertion point are needed for every projection below.
        ' Without them the method returns before it resets or changes anything.
        If oFaceToInsert Is Nothing Or oPointToInsert Is Nothing Then
            Exit Sub
        End If

        cmdOK.Enabled = True

        ' Clears the per-call results before the cavity blocks refill them. The depth deltas and
        ' the bottom-port flags are only set along some of the paths below, so stale values from
        ' an earlier call would otherwise remain.
        deltaDepthEE = 0
        deltaDepthEE1 = 0
        deltaDepthEE2 = 0
        Cav1isBottomPort = False
        Cav2isBottomPort = False
        dFinalDia = 0
        ' Restores the drill diameter text from its Tag, so the port-based suggestions and clamps
        ' below start from the stored value and not from a value this method wrote earlier.
        If AllowChangeInConnCavity = True Then txtDrillDiameter.Text = txtDrillDiameter.Tag
        chkQdFlip.CheckState = CheckState.Unchecked
        'For cavity height offsets.
        Dim dOffsetDistance As Double = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityStruct.OffsetDistance), LengthUnit)
        ' Cavity 1 is processed only when a cavity object is set and a port number is chosen in
        ' the combo. Otherwise its anchor, distance and flow fields keep whatever earlier calls
        ' left in them.
        If ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            Dim cdConnCav1 As New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

            ' If the cavity data can't be prepared, the whole cavity 1 block is skipped, and its
            ' fields are left as they were.
            If cdConnCav1.PrepareCavityForRead = True Then
                Dim dCav1OffSetDist As Double = 0
                If cdConnCav1.IsSunCavity Then
                    dCav1OffSetDist = cdConnCav1.OffsetDistance
                Else
                    dCav1OffSetDist = 0
                End If
                Dim pCav1Cen As SolidWorks.Interop.sldworks.MathPoint
                ' The center and axis come back through ByRef arguments. They are copied to the
                ' form fields oCav1CPt and oCav1Axis because the combining and depth steps further
                ' down use them.
                cdConnCav1.CavityCenterModelCord(pCav1Cen)
                oCav1CPt = pCav1Cen
                Dim pCav1Axis As SolidWorks.Interop.sldworks.MathVector
                cdConnCav1.CavityAxis(pCav1Axis)
                oCav1Axis = pCav1Axis
                ' A connecting hole parallel to the cavity can't cross it. The selection and its
                ' port list are cleared and the method returns at once, so cavity 2 is not
                ' processed on this call.
                If AreCavitiesParallel(oCavityAxis, pCav1Axis) Then
                    ConnectingCavity1 = Nothing
                    MsgBox((resManager.GetString("CannotConnectParallelCavities")) & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.OkOnly, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                End If
                Dim nPortNo1 As Short
                ' dCavity1Depth, in internal units, is used as the length of both line segments
                ' handed to GetIntersectionPoints below.
                dCav1BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(cdConnCav1.GetCircleDia(cdConnCav1.GetDrillIndex)), LengthUnit)
                dCavity1Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(cdConnCav1.GetCircleDepth(cdConnCav1.GetDrillIndex)), LengthUnit)
                ' The port number is converted from the combo text, so that text must be a number.
                nPortNo1 = ComboConnectingCavity1Port.Text
                sNetNameCavity1 = cdConnCav1.GetPortNetName(nPortNo1)
                Cavity1Flow = CommonFunctions.EvaluateToDoubleT(cdConnCav1.GetPortFlow(nPortNo1))
                ' GetPortDiaAndDepth fills the port diameter, the port depth, the cavity diameter
                ' at the port and the bottom-port flag through its reference arguments.
                GetPortDiaAndDepth(nPortNo1, Cav1PortDia, Cav1PortDepth, Cav1CavityDiaAtPort, Cav1isBottomPort, cdConnCav1, LengthUnit)
                ' The values are divided by UnitConverter before the call and the result is
                ' multiplied back afterwards, so the helper works outside the internal units while
                ' the stored value stays internal.
                Cav1CavityDiaAtPort = GetDiaIncludingMandatoryUCDia(cdConnCav1, Cav1PortDepth / UnitConverter, Cav1CavityDiaAtPort / UnitConverter) * UnitConverter
                Dim sCav1PortDia As String
                Dim dCav1TempPortDia As Double
                Dim pCav1PortPt As SolidWorks.Interop.sldworks.MathPoint
                sCav1PortDia = cdConnCav1.GetPortDiameter(nPortNo1)
                Cav1NetName = cdConnCav1.GetPortNetName(nPortNo1)
                Cav1TipDepth = GetCavTipDepth(cdConnCav1)
                ' For a side port, pLeftPt and pRightPt mark the two edges of the port opening
                ' along the cavity axis, at the port depth minus and plus half the port diameter.
                ' For example, a depth of 20 and a diameter of 6 give points 17 and 23 from the
                ' cavity center.
                If Cav1isBottomPort = False Then

                    pLeftPt = CreatePoint(swMathUtil, pCav1Cen.ArrayData(0) + (Cav1PortDepth - Cav1PortDia / 2) * pCav1Axis.ArrayData(0), pCav1Cen.ArrayData(1) + (Cav1PortDepth - Cav1PortDia / 2) * pCav1Axis.ArrayData(1), pCav1Cen.ArrayData(2) + (Cav1PortDepth - Cav1PortDia / 2) * pCav1Axis.ArrayData(2))
                    pRightPt = CreatePoint(swMathUtil, pCav1Cen.ArrayData(0) + (Cav1PortDepth + Cav1PortDia / 2) * pCav1Axis.ArrayData(0), pCav1Cen.ArrayData(1) + (Cav1PortDepth + Cav1PortDia / 2) * pCav1Axis.ArrayData(1), pCav1Cen.ArrayData(2) + (Cav1PortDepth + Cav1PortDia / 2) * pCav1Axis.ArrayData(2))
                    dCav1TempPortDia = Cav1PortDia
                    ' Suggests a drill diameter. If the new hole has no maximum circle 12
                    ' diameter, the port diameter is used. If the port is smaller than that
                    ' maximum, the port diameter is used unless its text is empty or "0".
                    ' Otherwise the maximum is used. For example, a port of 5 and a maximum of 8
                    ' give 5, and a port of 10 and a maximum of 8 give 8.
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) = 0 And MOrificePlug.evaluateCircleDia(sCav1PortDia) <> 0 Then
                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = sCav1PortDia
                    ElseIf MOrificePlug.evaluateCircleDia(sCav1PortDia) < MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                        If (sCav1PortDia <> "" And sCav1PortDia <> "0") Then
                            If AllowChangeInConnCavity Then txtDrillDiameter.Text = sCav1PortDia
                        End If
                    Else
                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = oCavityStruct.MaxCircle12Dia

                    End If
                Else
                    Dim dCav1PortOffset As Double
                    ' For a bottom port the span starts at the port depth plus the depth of circle
                    ' 0. A "DH" cavity starts at its center instead (offset 0).
                    If UCase(Trim(cdConnCav1.CavityType)) <> "DH" Then
                        dCav1PortOffset = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(cdConnCav1.GetPortDepth(nPortNo1)) + oUtil.EvaluateCircleDia(cdConnCav1.GetCircleDepth(0)), LengthUnit)
                    Else
                        dCav1PortOffset = 0
                    End If
                    Dim sortkey As Int16 = 12
                    ' Walks down from index 12 to the highest circle index whose diameter text is
                    ' not empty.
                    Do While cdConnCav1.GetCircleDia(sortkey) = "" And sortkey >= 0
                        sortkey = sortkey - 1
                    Loop

                    dCav1TempPortDia = MOrificePlug.evaluateCircleDia(cdConnCav1.GetCircleDia(sortkey)) * UnitConverter
                    ' For a bottom port the span runs from the port offset to the port depth plus
                    ' the cavity tip depth, and the suggested drill diameter becomes the new
                    ' hole's own drill diameter.
                    pLeftPt = CreatePoint(swMathUtil, pCav1Cen.ArrayData(0) + (dCav1PortOffset) * pCav1Axis.ArrayData(0), pCav1Cen.ArrayData(1) + (dCav1PortOffset) * pCav1Axis.ArrayData(1), pCav1Cen.ArrayData(2) + (dCav1PortOffset) * pCav1Axis.ArrayData(2))
                    pRightPt = CreatePoint(swMathUtil, pCav1Cen.ArrayData(0) + (Cav1PortDepth + Cav1TipDepth) * pCav1Axis.ArrayData(0), pCav1Cen.ArrayData(1) + (Cav1PortDepth + Cav1TipDepth) * pCav1Axis.ArrayData(1), pCav1Cen.ArrayData(2) + (Cav1PortDepth + Cav1TipDepth) * pCav1Axis.ArrayData(2))
                    If AllowChangeInConnCavity Then txtDrillDiameter.Text = MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia)
                End If
                ' Repeats the same search for the deepest non-empty circle in order to find the
                ' depth of the cavity bottom.
                Dim sortkeyval As Int16 = 12
                Do While cdConnCav1.GetCircleDia(sortkeyval) = "" And sortkeyval >= 0
                    sortkeyval = sortkeyval - 1
                Loop
                Dim dCav1BottomCenter As Double
                ' The depth at index 0 or 12 is used on its own. Any other index adds the depth of
                ' circle 0. For example, an index 3 depth of 10 plus a circle 0 depth of 5 gives
                ' 15, which is then scaled by UnitConverter.
                If sortkeyval = 0 Or sortkeyval = 12 Then
                    dCav1BottomCenter = MOrificePlug.evaluateCircleDia(cdConnCav1.GetCircleDepth(sortkeyval)) * UnitConverter
                Else
                    dCav1BottomCenter = (MOrificePlug.evaluateCircleDia(cdConnCav1.GetCircleDepth(sortkeyval)) + MOrificePlug.evaluateCircleDia(cdConnCav1.GetCircleDepth(0))) * UnitConverter
                End If

                ' Reads the drill diameter from the text box, possibly just updated above, and
                ' converts it to internal units. It is used for the port-fit checks and the offset
                ' tolerance.
                Dim dConnCavDrillDia As Double = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter
                ' dMaxOffset1 is the largest gap allowed between the new hole's axis and cavity
                ' 1's axis for the current center to be kept.
                dMaxOffset1 = GetMaxOffset(Cav1CavityDiaAtPort, dConnCavDrillDia)
                Try
                    ' The center is seeded from the insertion point only when none exists yet.
                    ' Later calls start from the center left by the previous call. Any error
                    ' during seeding is ignored.
                    If oNewCavityCenterPt Is Nothing Then oNewCavityCenterPt = CreatePoint(swMathUtil, oPointToInsert.ArrayData(0), oPointToInsert.ArrayData(1), oPointToInsert.ArrayData(2))
                Catch ex As Exception

                End Try
                If Cav1isBottomPort = True Then
                    ' When the port is no wider than the new hole's circle 12 diameter, the port
                    ' point is pulled back from the bottom by half the difference between the port
                    ' diameter and the drill diameter. For example, a bottom at 40, a port of 10
                    ' and a drill of 6 give 40 − 2 = 38.
                    If MOrificePlug.evaluateCircleDia(CStr(Cav1PortDia)) <= MOrificePlug.evaluateCircleDia(oCavityStruct.GetCircleDia(12)) * UnitConverter Then


                        pCav1PortPt = CreatePoint(swMathUtil, pCav1Cen.ArrayData(0) + (dCav1BottomCenter - (Cav1PortDia - dConnCavDrillDia) / 2) * pCav1Axis.ArrayData(0), pCav1Cen.ArrayData(1) + (dCav1BottomCenter - (Cav1PortDia - dConnCavDrillDia) / 2) * pCav1Axis.ArrayData(1), pCav1Cen.ArrayData(2) + (dCav1BottomCenter - (Cav1PortDia - dConnCavDrillDia) / 2) * pCav1Axis.ArrayData(2))
                    Else
                        pCav1PortPt = CreatePoint(swMathUtil, pCav1Cen.ArrayData(0) + (dCav1BottomCenter) * pCav1Axis.ArrayData(0), pCav1Cen.ArrayData(1) + (dCav1BottomCenter) * pCav1Axis.ArrayData(1), pCav1Cen.ArrayData(2) + (dCav1BottomCenter) * pCav1Axis.ArrayData(2))

                    End If
                    ' Except in IsCC mode, the code checks whether the new hole's axis through the
                    ' current center already passes close to the cavity axis.
                    If IsCC <> True Then
                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), pInterSect1, pInterSect2, dMua, dMub)
                        Dim dPortToCenter As Double
                        ' Distance along cavity 1's axis from its center to the point where the
                        ' new axis comes closest.
                        dPortToCenter = GetDistanceBetweenPoints(oCav1CPt, pInterSect2)
                        ' The current center is kept when the axes come within dMaxOffset1 and the
                        ' crossing lies deeper than the start of the span. The anchor is then the
                        ' current center projected onto the face, and the distance is measured
                        ' from that anchor to the crossing on the new axis, plus the offset
                        ' distance.
                        If GetDistanceBetweenPoints(pInterSect1, pInterSect2) <= dMaxOffset1 And dPortToCenter > GetDistanceBetweenPoints(oCav1CPt, pLeftPt) Then
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                            oPortPtWRTCav1 = pInterSect2

                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, pInterSect1) + dOffsetDistance
                        Else
                            ' Otherwise the hole snaps to the port: the anchor is the port point
                            ' projected onto the insertion face, and the distance runs from that
                            ' face point down to the port point.
                            oPortPtWRTCav1 = pCav1PortPt
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav1PortPt.ArrayData(0), pCav1PortPt.ArrayData(1), pCav1PortPt.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance
                        End If
                    Else
                        ' In IsCC mode the port point is always used as the anchor.
                        oPortPtWRTCav1 = pCav1PortPt
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav1PortPt.ArrayData(0), pCav1PortPt.ArrayData(1), pCav1PortPt.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance
                    End If
                Else
                    ' For a side port, the port point lies on the cavity axis at the port depth.
                    pCav1PortPt = CreatePoint(swMathUtil, pCav1Cen.ArrayData(0) + (Cav1PortDepth) * pCav1Axis.ArrayData(0), pCav1Cen.ArrayData(1) + (Cav1PortDepth) * pCav1Axis.ArrayData(1), pCav1Cen.ArrayData(2) + (Cav1PortDepth) * pCav1Axis.ArrayData(2))
                    If IsCC <> True Then

                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), pInterSect1, pInterSect2, dMua, dMub)
                        Dim dPortToCenter As Double
                        dPortToCenter = GetDistanceBetweenPoints(oCav1CPt, pInterSect2)
                        ' First test: the crossing must lie strictly between the two port edges,
                        ' and the axes must come within dMaxOffset1.
                        If (dPortToCenter > GetDistanceBetweenPoints(oCav1CPt, pLeftPt) And dPortToCenter < GetDistanceBetweenPoints(oCav1CPt, pRightPt) And GetDistanceBetweenPoints(pInterSect1, pInterSect2) <= dMaxOffset1) Then
                            ' Second test: the whole drill must fit inside the opening, with half
                            ' the drill diameter on each side, and IsTendsToZero lets it touch an
                            ' edge. For example, with edges at 17 and 23 and a drill of 4, a
                            ' crossing between 19 and 21 keeps the center, while 18 snaps the hole
                            ' to the port point.
                            If ((dPortToCenter > GetDistanceBetweenPoints(oCav1CPt, pLeftPt) + dConnCavDrillDia / 2 Or oUtil.IsTendsToZero(dPortToCenter - GetDistanceBetweenPoints(oCav1CPt, pLeftPt) - dConnCavDrillDia / 2)) And (dPortToCenter < GetDistanceBetweenPoints(oCav1CPt, pRightPt) - dConnCavDrillDia / 2 Or oUtil.IsTendsToZero(dPortToCenter - GetDistanceBetweenPoints(oCav1CPt, pRightPt) + dConnCavDrillDia / 2))) Then

                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                                oPortPtWRTCav1 = pInterSect2

                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, pInterSect1) + dOffsetDistance
                            Else
                                oPortPtWRTCav1 = pCav1PortPt
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav1PortPt.ArrayData(0), pCav1PortPt.ArrayData(1), pCav1PortPt.ArrayData(2))
                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance

                            End If
                        Else
                            oPortPtWRTCav1 = pCav1PortPt
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav1PortPt.ArrayData(0), pCav1PortPt.ArrayData(1), pCav1PortPt.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance
                        End If
                    Else
                        oPortPtWRTCav1 = pCav1PortPt
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav1PortPt.ArrayData(0), pCav1PortPt.ArrayData(1), pCav1PortPt.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffsetDistance
                    End If
                End If
            End If
            ' Drops the reader object. The geometry it produced is already copied into form
            ' fields.
            cdConnCav1 = Nothing
        End If

        ' The cavity 2 block mirrors the cavity 1 block and fills the Cav2 fields. The differences
        ' are noted where they occur.
        If ConnectingCavity2 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then
            Dim cdConnCav2 As New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)

            If cdConnCav2.PrepareCavityForRead = True Then

                Dim dCav2OffSetDist As Double
                If cdConnCav2.IsSunCavity Then
                    dCav2OffSetDist = cdConnCav2.OffsetDistance
                Else
                    dCav2OffSetDist = 0
                End If
                Dim pCav2Cen As SolidWorks.Interop.sldworks.MathPoint
                cdConnCav2.CavityCenterModelCord(pCav2Cen)
                ' Stored in oCav2CPt and oCav2Axis for the combining step and for the cavity 2
                ' depth checks.
                oCav2CPt = pCav2Cen
                Dim pCav2Axis As SolidWorks.Interop.sldworks.MathVector
                cdConnCav2.CavityAxis(pCav2Axis)
                oCav2Axis = pCav2Axis
                ' A parallel cavity 2 is rejected in the same way. Cavity 1 results computed above
                ' stay in their fields.
                If AreCavitiesParallel(oCavityAxis, pCav2Axis) Then
                    ConnectingCavity2 = Nothing
                    MsgBox((resManager.GetString("CannotConnectParallelCavities")) & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.OkOnly, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                End If
                Dim nPortNo2 As Short
                ' Unlike cavity 1, the bottom diameter and depth here come from the cavity's drill
                ' diameter and drill depth, not from the circle at the drill index.
                dCav2BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(cdConnCav2.GetDrillDia), LengthUnit)
                dCavity2Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(cdConnCav2.GetDrillDepth), LengthUnit)
                nPortNo2 = ComboConnectingCavity2Port.Text
                sNetNameCavity2 = cdConnCav2.GetPortNetName(nPortNo2)
                Cavity2Flow = CommonFunctions.EvaluateToDoubleT(cdConnCav2.GetPortFlow(nPortNo2))
                ' Fills Cav2PortDia, Cav2PortDepth, Cav2CavityDiaAtPort and Cav2isBottomPort
                ' through reference arguments.
                GetPortDiaAndDepth(nPortNo2, Cav2PortDia, Cav2PortDepth, Cav2CavityDiaAtPort, Cav2isBottomPort, cdConnCav2, LengthUnit)
                Cav2CavityDiaAtPort = GetDiaIncludingMandatoryUCDia(cdConnCav2, Cav2PortDepth / UnitConverter, Cav2CavityDiaAtPort / UnitConverter) * UnitConverter
                Dim sCav2PortDia As String
                Dim dCav2TempPortDia As Double
                Dim pCav2PortPt As SolidWorks.Interop.sldworks.MathPoint

                sCav2PortDia = cdConnCav2.GetPortDiameter(nPortNo2)
                Cav2NetName = cdConnCav2.GetPortNetName(nPortNo2)
                Cav2TipDepth = GetCavTipDepth(cdConnCav2)
                ' pTopPt and pBottomPt play the roles that pLeftPt and pRightPt play for cavity 1:
                ' they bound the port opening along cavity 2's axis.
                If Cav2isBottomPort = False Then
                    pTopPt = CreatePoint(swMathUtil, pCav2Cen.ArrayData(0) + (Cav2PortDepth - Cav2PortDia / 2) * pCav2Axis.ArrayData(0), pCav2Cen.ArrayData(1) + (Cav2PortDepth - Cav2PortDia / 2) * pCav2Axis.ArrayData(1), pCav2Cen.ArrayData(2) + (Cav2PortDepth - Cav2PortDia / 2) * pCav2Axis.ArrayData(2))
                    pBottomPt = CreatePoint(swMathUtil, pCav2Cen.ArrayData(0) + (Cav2PortDepth + Cav2PortDia / 2) * pCav2Axis.ArrayData(0), pCav2Cen.ArrayData(1) + (Cav2PortDepth + Cav2PortDia / 2) * pCav2Axis.ArrayData(1), pCav2Cen.ArrayData(2) + (Cav2PortDepth + Cav2PortDia / 2) * pCav2Axis.ArrayData(2))
                    dCav2TempPortDia = Cav2PortDia
                    ' The same diameter suggestion as for cavity 1. It runs after cavity 1's, so
                    ' when both cavities are set, cavity 2's suggestion is the one left in the
                    ' text box.
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) = 0 And MOrificePlug.evaluateCircleDia(sCav2PortDia) <> 0 Then
                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = sCav2PortDia
                    ElseIf MOrificePlug.evaluateCircleDia(sCav2PortDia) < MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                        If (sCav2PortDia <> "" And sCav2PortDia <> "0") Then
                            If AllowChangeInConnCavity Then txtDrillDiameter.Text = sCav2PortDia
                        End If
                    Else
                        ' Here the evaluated number of the maximum diameter is written, whereas
                        ' the cavity 1 block writes the raw text.
                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia)

                    End If
                Else
                    Dim dCav2PortOffset As Double
                    ' A "PORT" cavity measures its span start from its insertion depth plus the
                    ' depth of circle 0. Other types use the port depth, and "DH" uses 0.
                    If UCase(cdConnCav2.CavityType).ToUpperInvariant = "PORT" Then
                        dCav2PortOffset = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(cdConnCav2.InsertionDepth) + oUtil.EvaluateCircleDia(cdConnCav2.GetCircleDepth(0)), LengthUnit)
                    Else
                        If UCase(cdConnCav2.CavityType) <> "DH" Then
                            dCav2PortOffset = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(cdConnCav2.GetPortDepth(nPortNo2)) + oUtil.EvaluateCircleDia(cdConnCav2.GetCircleDepth(0)), LengthUnit)
                        Else
                            dCav2PortOffset = 0
                        End If
                    End If
                    Dim sortkey As Int16 = 12
                    Do While cdConnCav2.GetCircleDia(sortkey) = "" And sortkey >= 0
                        sortkey = sortkey - 1
                    Loop

                    dCav2TempPortDia = MOrificePlug.evaluateCircleDia(cdConnCav2.GetCircleDia(sortkey)) * UnitConverter
                    ' The bottom-port span for cavity 2 runs from the port offset to the port
                    ' depth plus the tip depth.
                    pTopPt = CreatePoint(swMathUtil, pCav2Cen.ArrayData(0) + (dCav2PortOffset) * pCav2Axis.ArrayData(0), pCav2Cen.ArrayData(1) + (dCav2PortOffset) * pCav2Axis.ArrayData(1), pCav2Cen.ArrayData(2) + (dCav2PortOffset) * pCav2Axis.ArrayData(2))
                    pBottomPt = CreatePoint(swMathUtil, pCav2Cen.ArrayData(0) + (Cav2PortDepth + Cav2TipDepth) * pCav2Axis.ArrayData(0), pCav2Cen.ArrayData(1) + (Cav2PortDepth + Cav2TipDepth) * pCav2Axis.ArrayData(1), pCav2Cen.ArrayData(2) + (Cav2PortDepth + Cav2TipDepth) * pCav2Axis.ArrayData(2))
                    If AllowChangeInConnCavity Then txtDrillDiameter.Text = MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia)
                End If
                ' Finds the deepest non-empty circle of cavity 2 to get its bottom depth, with the
                ' same rule for indexes 0 and 12.
                Dim sortkeyval2 As Int16 = 12
                Do While cdConnCav2.GetCircleDia(sortkeyval2) = "" And sortkeyval2 >= 0
                    sortkeyval2 = sortkeyval2 - 1
                Loop
                Dim dCav2BottomCenter As Double
                If sortkeyval2 = 0 Or sortkeyval2 = 12 Then
                    dCav2BottomCenter = MOrificePlug.evaluateCircleDia(cdConnCav2.GetCircleDepth(sortkeyval2)) * UnitConverter
                Else
                    dCav2BottomCenter = (MOrificePlug.evaluateCircleDia(cdConnCav2.GetCircleDepth(sortkeyval2)) + MOrificePlug.evaluateCircleDia(cdConnCav2.GetCircleDepth(0))) * UnitConverter
                End If


                ' The drill diameter is read again, because the cavity 2 suggestion above may have
                ' changed the text box.
                Dim dConnCavDrillDia As Double = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter
                dMaxOffset2 = GetMaxOffset(Cav2CavityDiaAtPort, dConnCavDrillDia)
                If Cav2isBottomPort Then
                    ' Same pull-back rule for a bottom port as for cavity 1: the port point moves
                    ' up by half of (port diameter − drill diameter) when the port is no wider
                    ' than circle 12.
                    If MOrificePlug.evaluateCircleDia(CStr(Cav2PortDia)) <= MOrificePlug.evaluateCircleDia(oCavityStruct.GetCircleDia(12)) * UnitConverter Then
                        pCav2PortPt = CreatePoint(swMathUtil, pCav2Cen.ArrayData(0) + (dCav2BottomCenter - (Cav2PortDia - dConnCavDrillDia) / 2) * pCav2Axis.ArrayData(0), pCav2Cen.ArrayData(1) + (dCav2BottomCenter - (Cav2PortDia - dConnCavDrillDia) / 2) * pCav2Axis.ArrayData(1), pCav2Cen.ArrayData(2) + (dCav2BottomCenter - (Cav2PortDia - dConnCavDrillDia) / 2) * pCav2Axis.ArrayData(2))
                    Else
                        pCav2PortPt = CreatePoint(swMathUtil, pCav2Cen.ArrayData(0) + (dCav2BottomCenter) * pCav2Axis.ArrayData(0), pCav2Cen.ArrayData(1) + (dCav2BottomCenter) * pCav2Axis.ArrayData(1), pCav2Cen.ArrayData(2) + (dCav2BottomCenter) * pCav2Axis.ArrayData(2))
                    End If
                    If IsCC <> True Then
                        ' This bottom-port case pairs the new hole's axis through the current
                        ' center with cavity 2's axis, as the cavity 1 block does.
                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), oCav2CPt, CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), pInterSect1, pInterSect2, dMua, dMub)
                        'MDT-3931
                        Dim dPortToCenter As Double
                        ' Depth along cavity 2's axis from its center to the crossing with the new
                        ' axis.
                        dPortToCenter = GetDistanceBetweenPoints(oCav2CPt, pInterSect2)
                        ' Keeps the current center when the gap is within dMaxOffset2 and the
                        ' crossing lies past pTopPt. Otherwise the hole snaps to the bottom port
                        ' point.
                        If GetDistanceBetweenPoints(pInterSect1, pInterSect2) <= dMaxOffset2 And dPortToCenter > GetDistanceBetweenPoints(oCav2CPt, pTopPt) Then
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                            oPortPtWRTCav2 = pInterSect2

                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, pInterSect1) + dOffsetDistance

                        Else
                            oPortPtWRTCav2 = pCav2PortPt
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav2PortPt.ArrayData(0), pCav2PortPt.ArrayData(1), pCav2PortPt.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance

                        End If
                    Else
                        ' In IsCC mode cavity 2 is always anchored at its port point.
                        oPortPtWRTCav2 = pCav2PortPt
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav2PortPt.ArrayData(0), pCav2PortPt.ArrayData(1), pCav2PortPt.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance
                    End If
                Else

                    ' For a side port, the port point lies on cavity 2's axis at the port depth.
                    pCav2PortPt = CreatePoint(swMathUtil, pCav2Cen.ArrayData(0) + (Cav2PortDepth) * pCav2Axis.ArrayData(0), pCav2Cen.ArrayData(1) + (Cav2PortDepth) * pCav2Axis.ArrayData(1), pCav2Cen.ArrayData(2) + (Cav2PortDepth) * pCav2Axis.ArrayData(2))
                    If IsCC <> True Then
                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), oCav2CPt, CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), pInterSect1, pInterSect2, dMua, dMub)
                        Dim dPortToCenter As Double
                        dPortToCenter = GetDistanceBetweenPoints(oCav2CPt, pInterSect2)
                        ' The crossing must fall strictly between the top and bottom edges, and
                        ' the axes must come within dMaxOffset2.
                        If (dPortToCenter > GetDistanceBetweenPoints(oCav2CPt, pTopPt) And dPortToCenter < GetDistanceBetweenPoints(oCav2CPt, pBottomPt) And GetDistanceBetweenPoints(pInterSect1, pInterSect2) <= dMaxOffset2) Then
                            ' The full drill must also fit between the edges, with IsTendsToZero
                            ' allowing it to touch them, before the current center is kept for
                            ' cavity 2.
                            If ((dPortToCenter > GetDistanceBetweenPoints(oCav2CPt, pTopPt) + dConnCavDrillDia / 2 Or oUtil.IsTendsToZero(dPortToCenter - GetDistanceBetweenPoints(oCav2CPt, pTopPt) - dConnCavDrillDia / 2)) And (dPortToCenter < GetDistanceBetweenPoints(oCav2CPt, pBottomPt) - dConnCavDrillDia / 2 Or oUtil.IsTendsToZero(dPortToCenter - GetDistanceBetweenPoints(oCav2CPt, pBottomPt) + dConnCavDrillDia / 2))) Then

                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                                oPortPtWRTCav2 = pInterSect2
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, pInterSect1) + dOffsetDistance


                            Else
                                oPortPtWRTCav2 = pCav2PortPt
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav2PortPt.ArrayData(0), pCav2PortPt.ArrayData(1), pCav2PortPt.ArrayData(2))
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance

                            End If
                        Else
                            oPortPtWRTCav2 = pCav2PortPt
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav2PortPt.ArrayData(0), pCav2PortPt.ArrayData(1), pCav2PortPt.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance

                        End If
                    Else
                        oPortPtWRTCav2 = pCav2PortPt
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pCav2PortPt.ArrayData(0), pCav2PortPt.ArrayData(1), pCav2PortPt.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffsetDistance
                    End If
                End If
            End If

            ' Releases the cavity 2 reader.
            cdConnCav2 = Nothing

        End If

        ' "And" binds tighter than "Or": the condition is (flow 2 < flow 1 And flow 2 > 0) Or flow
        ' 1 = 0. In that case cavity 2's net is preferred, then cavity 1's, then the new cavity's
        ' own net. For example, flows 5 and 3 pick cavity 2's net. These flow and net fields are
        ' not reset at the top of this method.
        If Cavity2Flow < Cavity1Flow And Cavity2Flow > 0 Or Cavity1Flow = 0 Then
            If sNetNameCavity2 = "" Then
                If sNetNameCavity1 = "" Then
                    sFinalNetName = sNetNameCavity
                Else
                    sFinalNetName = sNetNameCavity1
                End If
            Else
                sFinalNetName = sNetNameCavity2
            End If
        Else
            If sNetNameCavity1 = "" Then
                If sNetNameCavity2 = "" Then
                    sFinalNetName = sNetNameCavity
                Else
                    sFinalNetName = sNetNameCavity2
                End If
            Else
                sFinalNetName = sNetNameCavity1
            End If
        End If
        Dim CtempNetColor As New VESTNetColor980.CNetColor
        Dim CSNetColor As Integer
        ' Looks up the color of the chosen net through the net color helper.
        CtempNetColor.GetNetColor(sFinalNetName, CSNetColor, swApp, partDoc)
        CtempNetColor = Nothing

        ' Both cavities are connected only when both objects and both port numbers are present.
        ' Otherwise the single-cavity branch below applies.
        If ConnectingCavity2 IsNot Nothing And ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            'MDT-3931
            If AreCavitiesParallel(oCav1Axis, oCav2Axis) Then

                ' Parallel cavities where cavity 1 has a bottom port: the new axis is dropped from
                ' cavity 2's anchor, with dFinalDepth as its length (whatever value that field
                ' holds now), and intersected with cavity 1's port span from pLeftPt to pRightPt.
                If Cav1isBottomPort = True Then

                    GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav2.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav2.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), pLeftPt, pRightPt, pInterSectPt1, pInterSectPt2, dMua, dMub)
                    ' With a positive dMub the cavity 2 anchor becomes the center. The depth is
                    ' the larger of the distance to cavity 1's crossing and Cav2DistanceToCenter,
                    ' and CalculateDepthWRT1 records which one was used.
                    If dMub > 0 Then
                        oNewCavityCenterPt = oCavPtWRTCav2

                        If GetDistanceBetweenPoints(oNewCavityCenterPt, pInterSectPt2) > Cav2DistanceToCenter Then
                            dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, pInterSectPt2)
                            CalculateDepthWRT1 = True
                        Else
                            dFinalDepth = Cav2DistanceToCenter
                            CalculateDepthWRT1 = False
                        End If

                        ' Both cavity depths are refreshed for the later intersection work: cavity
                        ' 1's to the crossing point, cavity 2's to its port point.
                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, pInterSectPt2)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                    Else

                        ' Otherwise the center is slid along cavity 2's axis by the distance from
                        ' the crossing to pLeftPt plus half the drill, but only if that stays
                        ' inside cavity 2's span. For example, 3 + 2 = 5 against a span of 8 is
                        ' accepted.
                        If GetDistanceBetweenPoints(pInterSectPt2, pLeftPt) + ((MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter) / 2) < GetDistanceBetweenPoints(pTopPt, pBottomPt) Then
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pInterSectPt1.ArrayData(0) + ((GetDistanceBetweenPoints(pInterSectPt2, pLeftPt) + ((MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter) / 2)) * oCav2Axis.ArrayData(0)), pInterSectPt1.ArrayData(1) + ((GetDistanceBetweenPoints(pInterSectPt2, pLeftPt) + ((MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter) / 2)) * oCav2Axis.ArrayData(1)), pInterSectPt1.ArrayData(2) + ((GetDistanceBetweenPoints(pInterSectPt2, pLeftPt) + ((MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter) / 2)) * oCav2Axis.ArrayData(2)))
                            If GetDistanceBetweenPoints(oNewCavityCenterPt, pInterSectPt2) > Cav2DistanceToCenter Then
                                dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, pInterSectPt2)
                                CalculateDepthWRT1 = True
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                                CalculateDepthWRT1 = False
                            End If
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, pInterSectPt2)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                        Else
                            ' When the slide would leave cavity 2's span, the code falls back to
                            ' the cavity 1 anchor and its distance.
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            CalculateDepthWRT1 = True
                        End If
                    End If
                Else
                    ' The mirror case, where cavity 2 has the bottom port: the new axis from
                    ' cavity 1's anchor is tested against cavity 2's span from pTopPt to
                    ' pBottomPt.
                    If Cav2isBottomPort = True Then
                        'Bug #340 - After creation of EEhole and connection,Connection hole created
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav1.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav1.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), pTopPt, pBottomPt, pInterSectPt1, pInterSectPt2, dMua, dMub)
                        If dMub > 0 Then
                            oNewCavityCenterPt = oCavPtWRTCav1
                            ' The depth is only updated when the two anchors lie within
                            ' Cav1DistanceToCenter of each other. Otherwise the center moves to
                            ' cavity 1's anchor, but dFinalDepth keeps its earlier value.
                            If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) <= Cav1DistanceToCenter Then
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, pInterSectPt2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, pInterSectPt2)
                                    CalculateDepthWRT1 = False
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                    CalculateDepthWRT1 = True
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, pInterSectPt2)
                            End If
                        Else
                            ' Slides the center along cavity 1's axis by the distance from the
                            ' crossing to pTopPt plus half the drill, when that still fits within
                            ' cavity 1's span from pLeftPt to pRightPt.
                            If (GetDistanceBetweenPoints(pInterSectPt2, pTopPt) + ((MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter) / 2)) < GetDistanceBetweenPoints(pLeftPt, pRightPt) Then

                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, pInterSectPt1.ArrayData(0) + ((GetDistanceBetweenPoints(pInterSectPt2, pTopPt) + ((MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter) / 2)) * oCav1Axis.ArrayData(0)), pInterSectPt1.ArrayData(1) + ((GetDistanceBetweenPoints(pInterSectPt2, pTopPt) + ((MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter) / 2)) * oCav1Axis.ArrayData(1)), pInterSectPt1.ArrayData(2) + ((GetDistanceBetweenPoints(pInterSectPt2, pTopPt) + ((MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter) / 2)) * oCav1Axis.ArrayData(2)))
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, pInterSectPt2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, pInterSectPt2)
                                    CalculateDepthWRT1 = False
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                    CalculateDepthWRT1 = True
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, pInterSectPt2)
                            Else
                                ' When the slide doesn't fit, the cavity 1 anchor and distance are
                                ' used.
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                                CalculateDepthWRT1 = True
                            End If
                        End If
                    Else
                        ' Two side ports on parallel cavities: when the anchors are closer than
                        ' one drill diameter, the midpoint, projected onto the face, serves both
                        ' cavities, and the deeper distance sets the depth. Otherwise cavity 1's
                        ' anchor wins.
                        If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) < MOrificePlug.evaluateCircleDia(Trim(txtDrillDiameter.Text)) * UnitConverter Then
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, (oCavPtWRTCav1.ArrayData(0) + oCavPtWRTCav2.ArrayData(0)) / 2, (oCavPtWRTCav1.ArrayData(1) + oCavPtWRTCav2.ArrayData(1)) / 2, (oCavPtWRTCav1.ArrayData(2) + oCavPtWRTCav2.ArrayData(2)) / 2)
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
                ' Non-parallel cavities: the helper returns a center that meets both ports and
                ' refills dCavity1Depth and dCavity2Depth. The center is then mapped with the
                ' coordinate system's transform, the same one whose inverse later gives the X and
                ' Y text values.
                GetUpdatedCenterPointForConnect(oNewCavityCenterPt, oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtDrillDiameter.Text), LengthUnit), oCav1CPt, oCav2CPt, Cav1PortDepth, Cav2PortDepth, oCav1Axis, oCav2Axis, Cav1isBottomPort, Cav2isBottomPort, dCavity1Depth, dCavity2Depth)
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation())
                ' The center has moved, so the distances to the cavities are taken from it again.
                Cav1DistanceToCenter = dCavity1Depth + dOffsetDistance : Cav2DistanceToCenter = dCavity2Depth + dOffsetDistance
                ' The deeper of the two cavities sets the depth and CalculateDepthWRT1. When
                ' cavity 1 is not deeper, cavity 2 is taken only if it is fully selected, so equal
                ' depths give cavity 2.
                If dCavity1Depth > dCavity2Depth Then
                    CalculateDepthWRT1 = True
                    dFinalDepth = dCavity1Depth + dOffsetDistance
                ElseIf ConnectingCavity2 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then

                    CalculateDepthWRT1 = False
                    dFinalDepth = dCavity2Depth + dOffsetDistance
                End If

            End If

        Else

            ' Single connection: the selected cavity's anchor and distance become the center and
            ' depth.
            If ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then

                oNewCavityCenterPt = oCavPtWRTCav1
                dFinalDepth = Cav1DistanceToCenter
                CalculateDepthWRT1 = True

            Else

                ' This branch is also reached when neither cavity is selected. The cavity 2 anchor
                ' used then is whatever an earlier call left in it.
                oNewCavityCenterPt = oCavPtWRTCav2
                dFinalDepth = Cav2DistanceToCenter
                CalculateDepthWRT1 = False

            End If
        End If

        ' GetFinalDiameter's result is doubled and taken out of internal units to give the largest
        ' diameter that fits the port spans at this center. Zero means there is no limit.
        Dim dNewDiaOfCenDepth As Double = 2 * GetFinalDiameter(oNewCavityCenterPt, pLeftPt, pRightPt, pTopPt, pBottomPt, Cav1isBottomPort, Cav2isBottomPort) / UnitConverter

        If dNewDiaOfCenDepth <> 0 Then

            ' The text box value is kept when it already fits. Otherwise the limit becomes the
            ' diameter and is written back rounded to 4 places. For example, a text value of 6
            ' with a limit of 5.2 gives 5.2.
            If dNewDiaOfCenDepth > MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) Then
                dFinalDia = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text)
            Else
                dFinalDia = dNewDiaOfCenDepth
                txtDrillDiameter.Text = CStr(Math.Round(dFinalDia, 4))
            End If
        End If
        ' When the new hole has a maximum circle 12 diameter, the final diameter is capped at it.
        ' A zero diameter, because no limit was found, passes through unchanged.
        If oCavityStruct.MaxCircle12Dia <> "" Then

            If dFinalDia > MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                dFinalDia = MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia)
            Else
                'nothing
            End If
        End If

        ' A zero diameter falls back to the text box value. Otherwise the text box is synced to
        ' the diameter when the two differ at 4 decimal places.
        If MOrificePlug.IsTendsToZero(dFinalDia) Then
            dFinalDia = oUtil.EvaluateCircleDia(txtDrillDiameter.Text)
        Else
            If MOrificePlug.IsTendsToZero(Math.Round(MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text), 4) - Math.Round(dFinalDia, 4)) = False Then
                If AllowChangeInConnCavity Then txtDrillDiameter.Text = CStr(Math.Round(dFinalDia, 4))
            End If
        End If
        ' If the diameter is still zero, for example because the text box was empty, the new
        ' hole's own drill diameter is used.
        If MOrificePlug.IsTendsToZero(dFinalDia) Then
            dFinalDia = MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia)
        End If

        ' The original drill diameter is kept so that oCavityStruct can be given it back after the
        ' preview, which is drawn with the optimized diameter.
        Dim dBottomPortDia As Double = oUtil.EvaluateCircleDia(oCavityStruct.GetDrillDia)
        Dim dBottomPortDepth As Double = oUtil.EvaluateCircleDia(oCavityStruct.GetDrillDepth)
        Dim dStep1Depth As Double = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityStruct.GetPortDepth(1)) + oUtil.EvaluateCircleDia(oCavityStruct.GetCircleDepth(0)), LengthUnit)
        ' Connecting needs a positive drill depth that is not shallower than the first step, which
        ' is the port 1 depth plus the circle 0 depth. Both failures exit after the text box and
        ' center have already been updated.
        If dBottomPortDepth <= 0 Then
            MsgBox(resManager.GetString("ThisCommandDoesntSupportCavitiesWithoutStep12"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        ElseIf dBottomPortDepth < dStep1Depth Then
            MsgBox(resManager.GetString("CannotConnectCavity"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
        ' The X and Y fields show the center in the coordinate system's local frame, so the
        ' inverse transform is applied first. The forward transform is applied again afterwards.
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
        Dim dPt As Double() = oNewCavityCenterPt.ArrayData
        ' IsUserModified is cleared while the code writes X and Y and is set again right after, so
        ' anything reading the flag sees these writes as made by the code.
        IsUserModified = False
        txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
        txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
        IsUserModified = True
        Try
            ' Reassigns the same coordinates to the point. Any error here is ignored.
            oNewCavityCenterPt.ArrayData = dPt : dPt = Nothing
        Catch ex As Exception

        End Try

        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)

        ' bByNominalVelocity stays True unless the optimizer returns a diameter. That flag decides
        ' whether the standard-tool pick after skipPortDia still has to run.
        Dim sOptimizedDia As String = CStr(Math.Round(dFinalDia, 4))
        Dim bByNominalVelocity As Boolean = True
        Try
            ' Optimization runs only when the diameter-optimization box is checked, changes are
            ' allowed, and the selection validates.
            If chkEEDiaOpt.Checked = True And (AllowChangeInConnCavity = True) Then
                If ValidateSelection(False) = True Then
                    Dim cvdConnCav1 As VESTReadCavityData980.Extensions.classes.CavityData, cvdConnCav2 As VESTReadCavityData980.Extensions.classes.CavityData
                    ' Readers are built only for the selected cavities. An unselected cavity's
                    ' reader stays Nothing and is passed to the helpers like that.
                    If ConnectingCavity1 IsNot Nothing Then
                        cvdConnCav1 = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    End If
                    If ConnectingCavity2 IsNot Nothing Then
                        cvdConnCav2 = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    End If
                    ' Wherever no port item is selected, port 1 is passed instead.
                    If ValidateFlownType(cvdConnCav1, cvdConnCav2, CInt(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem)), CInt(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem))) Then
                        Dim dMaxPortDiaAllowedForConnCav As Double
                        Dim dNewCavityFlow As Double
                        ' Free6 = "1" chooses the X-port helper, and any other value chooses the
                        ' nominal-velocity helper. dNewCavityFlow is passed to the helper and is
                        ' then used below as a further upper bound.
                        If oCavityStruct.Free6 = "1" Then
                            dMaxPortDiaAllowedForConnCav = Insert_Construction_Holes.GetMaxOptimumXPortDrillDia(cvdConnCav1, cvdConnCav2, CType(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), Integer), CType(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), Integer), chkEEDiaOpt.Checked, LengthUnit, objEEOpt, dNewCavityFlow, False)
                        Else
                            dMaxPortDiaAllowedForConnCav = Insert_Construction_Holes.GetMaxOptimumDiaByNominalVelocity(cvdConnCav1, cvdConnCav2, CType(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), Integer), CType(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), Integer), chkEEDiaOpt.Checked, LengthUnit, objEEOpt, dNewCavityFlow)
                        End If
                        ' A positive result replaces the diameter, rounded to 4 places and snapped
                        ' to a standard tool when that option is on. A zero or negative result
                        ' jumps to skipPortDia, which also skips the rank and flow updates below.
                        If dMaxPortDiaAllowedForConnCav > 0 Then
                            bByNominalVelocity = False
                            dFinalDia = dMaxPortDiaAllowedForConnCav

                            sOptimizedDia = CStr(Math.Round(dFinalDia, 4))
                            If oLayoutVariables.UseStandardDiameter Then
                                'Pick optimized dia from 
                                PickTool(swApp, LengthUnit, sOptimizedDia, dFinalDepth, True, False)
                            End If
                            dMaxPortDiaAllowedForConnCav = CommonFunctions.CDouble(sOptimizedDia)
                            dFinalDia = dMaxPortDiaAllowedForConnCav
                        Else
                            bByNominalVelocity = True
                            GoTo skipPortDia
                        End If

                        ' Caps the optimized diameter at dNewCavityFlow and snaps it to a standard
                        ' tool again when that option is on.
                        If dMaxPortDiaAllowedForConnCav > dNewCavityFlow Then 'MDT-3902
                            dMaxPortDiaAllowedForConnCav = dNewCavityFlow
                            sOptimizedDia = CStr(Math.Round(dMaxPortDiaAllowedForConnCav, 4))
                            If oLayoutVariables.UseStandardDiameter Then
                                'Pick optimized dia from 
                                PickTool(swApp, LengthUnit, sOptimizedDia, dFinalDepth, False, False)
                            End If
                            dMaxPortDiaAllowedForConnCav = CommonFunctions.CDouble(sOptimizedDia)
                            dFinalDia = dMaxPortDiaAllowedForConnCav
                        End If
                        ' Caps it again at the new hole's maximum circle 12 diameter, with the
                        ' same rounding and standard-tool snap.
                        If oCavityStruct.MaxCircle12Dia <> "" Then

                            If dMaxPortDiaAllowedForConnCav > MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                                dMaxPortDiaAllowedForConnCav = MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia)
                                sOptimizedDia = CStr(Math.Round(dMaxPortDiaAllowedForConnCav, 4))
                                If oLayoutVariables.UseStandardDiameter Then
                                    'Pick optimized dia from 
                                    PickTool(swApp, LengthUnit, sOptimizedDia, dFinalDepth, False, False)
                                End If
                                dMaxPortDiaAllowedForConnCav = CommonFunctions.CDouble(sOptimizedDia)
                                dFinalDia = dMaxPortDiaAllowedForConnCav
                            End If
                        End If
                        If bByNominalVelocity = False Then
                            dFinalDia = dMaxPortDiaAllowedForConnCav
                            sOptimizedDia = CStr(Math.Round(dFinalDia, 4))
                            ' A positive LastStepDia must stay above the connecting hole's
                            ' diameter. For example, LastStepDia 8 with an optimized 8.5 gives
                            ' 7.9999.
                            If LastStepDia < MOrificePlug.evaluateCircleDia(sOptimizedDia) And LastStepDia > 0 Then
                                sOptimizedDia = CStr(Math.Round((LastStepDia - 0.0001), 4))
                            End If
                        End If

                        ' The rank defaults to 3 if GetNewCavityRank throws. The flow and type
                        ' come back from the same call.
                        Dim nCavityRank As Integer = 3
                        Dim dCavityFlow As Double
                        Dim dCavityType As String
                        Try
                            nCavityRank = GetNewCavityRank(cvdConnCav1, CType(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), Integer), cvdConnCav2, CType(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), Integer), dCavityFlow, dCavityType)
                        Catch ex As Exception

                        End Try

                        ' The rank of port 1 is always set. Its flow and type are replaced only
                        ' when Free6 is "1" or when port 1 has no positive flow yet.
                        oCavityStruct.SetPortRank(1, nCavityRank)
                        Try
                            If oCavityStruct.Free6 = "1" Or Not (oCavityStruct.GetPortFlow(1) > 0) Then
                                oCavityStruct.SetPortFlow(1, dCavityFlow)
                                oCavityStruct.SetPortType(1, dCavityType)
                            End If
                        Catch ex As Exception

                        End Try

                        cvdConnCav1 = Nothing
                        cvdConnCav2 = Nothing

                    End If
                End If
            End If
        Catch ex As Exception

        End Try
' Reached by the normal path and by the jump taken when the optimizer returns nothing.
skipPortDia:

        ' The LastStepDia cap is applied again here on every path, this time without rounding to 4
        ' places.
        If LastStepDia < MOrificePlug.evaluateCircleDia(sOptimizedDia) And LastStepDia > 0 Then
            sOptimizedDia = CStr(LastStepDia - 0.0001)
        End If
        ' On the velocity path the diameter hasn't been snapped to a standard tool yet, so it is
        ' snapped here.
        If oLayoutVariables.UseStandardDiameter And bByNominalVelocity = True Then
            'Pick optimized dia from 
            PickTool(swApp, LengthUnit, sOptimizedDia, dFinalDepth, False, False)
        End If


        ' The text box is overwritten only when it differs from the chosen diameter beyond the
        ' IsTendsToZero tolerance.
        If MOrificePlug.IsTendsToZero(MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) - MOrificePlug.evaluateCircleDia(sOptimizedDia)) = False Then
            If AllowChangeInConnCavity Then txtDrillDiameter.Text = sOptimizedDia
        End If

        ' The depth deltas are cleared before the depth-extension step below fills them.
        deltaDepthEE = 0 : deltaDepthEE1 = 0 : deltaDepthEE2 = 0

        ' oCavityStruct gets the diameter and center before GetDeltaConnDepthForEE reads it.
        oCavityStruct.SetDrillDia(sOptimizedDia)
        oCavityStruct.SetCavityCenterModelCord(oNewCavityCenterPt)

        ' When cavity 1 governs the depth, cavity 2's delta is found first, and then cavity 1's
        ' crossing is checked against the final depth.
        If CalculateDepthWRT1 = True Then
            If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then
                cdConnCav = New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                ' Fills deltaDepthEE2 for cavity 2's port. The tolerance 0.00005 is taken out of
                ' internal units.
                GetDeltaConnDepthForEE(oCavityStruct, cdConnCav, ComboConnectingCavity2Port.Text, deltaDepthEE2, Me.optQD.Checked, 0.00005 / UnitConverter)
                cdConnCav = Nothing

            End If
            If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then
                ' Intersects the new axis, with the final depth as its length, against cavity 1's
                ' axis. The gap stored next is the distance between the two closest points.
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), pInterSectPt1, pInterSectPt2, dMua, dMub)

                Dim dCavity1DistanceToCenter As Double
                dCavity1DistanceToCenter = GetDistanceBetweenPoints(pInterSectPt1, pInterSectPt2)

                Dim cdPrimCav1 As New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

                If cdPrimCav1.PrepareCavityForRead = True Then

                End If
                Dim dPrimOffsetDist1 As Double = 0
                ' A gap that rounds to zero at 4 decimal places means the axes meet, and the
                ' extension depends on the bottom port and on the diameters.
                If System.Math.Abs(System.Math.Round(dCavity1DistanceToCenter, 4)) = 0 Then
                    If Cav1isBottomPort = True Then
                        If chkEEDepthOpt.Checked Then
                            ' With depth optimization on, the cavity must reach more than 1e-5
                            ' past dCavity1Depth plus half its own drill diameter. deltaDepthEE is
                            ' still zero from the reset above at this point, so the offsets here
                            ' equal Cav1DistanceToCenter.
                            If CommonFunctions.CDouble(cdPrimCav1.GetDrillDepth) * UnitConverter > (dCavity1Depth + (((CommonFunctions.CDouble(cdPrimCav1.GetDrillDia)) * UnitConverter) * 0.5)) + 1.0E-05 Then
                                If CommonFunctions.CDouble(cdPrimCav1.GetDrillDia) >= CommonFunctions.CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                    deltaDepthEE = 0
                                    dPrimOffsetDist1 = Cav1DistanceToCenter
                                Else
                                    dPrimOffsetDist1 = Cav1DistanceToCenter + deltaDepthEE * UnitConverter
                                End If
                                If CommonFunctions.CDouble(cdPrimCav1.GetDrillDia) <= CommonFunctions.CDouble(oCavityStruct.GetDrillDia) Then deltaDepthEE1 = 0
                            Else
                                ' When the cavity isn't deep enough, cavity 1's delta is cleared
                                ' if cavity 2 is farther away and the new drill is at least as
                                ' wide. Otherwise the offset is set.
                                If ConnectingCavity2 IsNot Nothing And Cav2DistanceToCenter > Cav1DistanceToCenter And CommonFunctions.CDouble(cdPrimCav1.GetDrillDia) <= CommonFunctions.CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE1 = 0

                                Else
                                    dPrimOffsetDist1 = Cav1DistanceToCenter + deltaDepthEE * UnitConverter

                                End If
                            End If
                        Else
                            ' Without depth optimization, drills within 8 percent of each other
                            ' get an extra 10 percent of the new diameter. For example, a cavity
                            ' of 10 and a new drill of 9.5 differ by 0.5, which is under 0.8, so
                            ' the extension is 0.95 (scaled by UnitConverter).
                            If System.Math.Abs(MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) - MOrificePlug.evaluateCircleDia(cdPrimCav1.GetDrillDia)) < (8.0 / 100) * MOrificePlug.evaluateCircleDia(cdPrimCav1.GetDrillDia) Then
                                dPrimOffsetDist1 = Cav1DistanceToCenter + (10.0 / 100) * MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) * UnitConverter

                            End If
                        End If
                    End If


                Else
                    ' When the axes miss each other, the offset helper works out deltaDepthEE from
                    ' the gap, the new diameter in internal units and the cavity diameter at the
                    ' port. The EE variant also takes the new hole's tip depth.
                    If chkEEDepthOpt.Checked Then

                        CalCulateOffsetDepthEE(deltaDepthEE, dCavity1DistanceToCenter, dFinalDia * UnitConverter, Cav1CavityDiaAtPort, MOrificePlug.TipDepth(oCavityStruct) * UnitConverter)

                    Else
                        CalCulateOffsetDepth(deltaDepthEE, dCavity1DistanceToCenter, dFinalDia * UnitConverter, Cav1CavityDiaAtPort)
                    End If
                    dPrimOffsetDist1 = Cav1DistanceToCenter + deltaDepthEE

                End If

                ' The extended offset replaces the final depth only when cavity 1 is the farther
                ' cavity and the offset is positive.
                If Cav1DistanceToCenter > Cav2DistanceToCenter And dPrimOffsetDist1 > 0 Then
                    dFinalDepth = dPrimOffsetDist1
                End If
                ' With depth optimization on, cavity 1's connection delta is filled into
                ' deltaDepthEE1.
                If chkEEDepthOpt.Checked Then
                    cdConnCav = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

                    GetDeltaConnDepthForEE(oCavityStruct, cdConnCav, ComboConnectingCavity1Port.Text, deltaDepthEE1, Me.optQD.Checked, 0.00005 / UnitConverter)
                    cdConnCav = Nothing
                End If
                cdPrimCav1 = Nothing
            End If

        Else

            ' When cavity 2 governs, cavity 1's delta is found first, and then cavity 2's crossing
            ' is checked.
            If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then
                cdConnCav = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                GetDeltaConnDepthForEE(oCavityStruct, cdConnCav, ComboConnectingCavity1Port.Text, deltaDepthEE1, Me.optQD.Checked, 0.00005 / UnitConverter)
                cdConnCav = Nothing
            End If

            If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then
                ' Intersects the new axis against cavity 2's axis and stores the gap between them.
                ' dCavity2Depth is reset to the depth of the crossing along cavity 2.
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCav2CPt, CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), pInterSectPt1, pInterSectPt2, dMua, dMub)
                Dim dCavity1DistanceToCenter As Double
                dCavity1DistanceToCenter = GetDistanceBetweenPoints(pInterSectPt1, pInterSectPt2)
                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, pInterSectPt2)
                Dim dPrimOffsetDist2 As Double = 0
                Dim cdPrimCav2 As New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                If cdPrimCav2.PrepareCavityForRead = True Then

                End If
                ' Here the test for meeting axes rounds to 5 decimal places, where the cavity 1
                ' branch rounds to 4.
                If System.Math.Abs(System.Math.Round(dCavity1DistanceToCenter, 5)) = 0 Then
                    If Cav2isBottomPort = True Then
                        If chkEEDepthOpt.Checked Then
                            ' Same depth test as for cavity 1: the cavity must extend beyond
                            ' dCavity2Depth plus half its drill diameter, plus 1e-5.
                            If CommonFunctions.CDouble(cdPrimCav2.GetDrillDepth) * UnitConverter > (dCavity2Depth + (((CommonFunctions.CDouble(cdPrimCav2.GetDrillDia)) * UnitConverter) * 0.5)) + 1.0E-05 Then
                                If CommonFunctions.CDouble(cdPrimCav2.GetDrillDia) >= CommonFunctions.CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                    deltaDepthEE = 0

                                    dPrimOffsetDist2 = Cav2DistanceToCenter
                                Else
                                    dPrimOffsetDist2 = Cav2DistanceToCenter + deltaDepthEE * UnitConverter
                                End If

                                If CommonFunctions.CDouble(cdPrimCav2.GetDrillDia) <= CommonFunctions.CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE2 = 0

                                End If
                            Else

                                ' When cavity 2 isn't deep enough, its delta is cleared if cavity
                                ' 1 is farther away and the new drill is at least as wide.
                                ' Otherwise the offset is set.
                                If Cav1DistanceToCenter > Cav2DistanceToCenter And CommonFunctions.CDouble(cdPrimCav2.GetDrillDia) <= CommonFunctions.CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE2 = 0

                                Else
                                    dPrimOffsetDist2 = Cav2DistanceToCenter + deltaDepthEE * UnitConverter
                                End If
                            End If

                        Else

                            ' Same 8 percent and 10 percent rule as for cavity 1, but against
                            ' cavity 2's drill diameter.
                            If System.Math.Abs(MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) - MOrificePlug.evaluateCircleDia(cdPrimCav2.GetDrillDia)) < (8.0 / 100) * MOrificePlug.evaluateCircleDia(cdPrimCav2.GetDrillDia) Then
                                dPrimOffsetDist2 = Cav2DistanceToCenter + (10.0 / 100) * MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) * UnitConverter

                            End If
                        End If
                    End If


                Else

                    If chkEEDepthOpt.Checked Then

                        CalCulateOffsetDepthEE(deltaDepthEE, dCavity1DistanceToCenter, dFinalDia * UnitConverter, Cav2CavityDiaAtPort, MOrificePlug.TipDepth(oCavityStruct) * UnitConverter)

                    Else
                        CalCulateOffsetDepth(deltaDepthEE, dCavity1DistanceToCenter, dFinalDia * UnitConverter, Cav2CavityDiaAtPort)
                    End If
                    ' The offset uses the first delta. The second call after it swaps the two
                    ' diameters and uses cavity 2's tip depth, so deltaDepthEE is left holding
                    ' that swapped result.
                    dPrimOffsetDist2 = Cav2DistanceToCenter + deltaDepthEE

                    If chkEEDepthOpt.Checked Then

                        CalCulateOffsetDepthEE(deltaDepthEE, dCavity1DistanceToCenter, Cav2CavityDiaAtPort, dFinalDia * UnitConverter, MOrificePlug.TipDepth(cdPrimCav2) * UnitConverter)

                    Else
                        CalCulateOffsetDepth(deltaDepthEE, dCavity1DistanceToCenter, Cav2CavityDiaAtPort, dFinalDia * UnitConverter)
                    End If

                End If


                ' The extended offset replaces the final depth only when cavity 2 is the farther
                ' cavity and the offset is positive.
                If Cav2DistanceToCenter > Cav1DistanceToCenter And dPrimOffsetDist2 > 0 Then
                    dFinalDepth = dPrimOffsetDist2
                End If
                ' With depth optimization on, cavity 2's connection delta is filled into
                ' deltaDepthEE2.
                If chkEEDepthOpt.Checked Then
                    cdConnCav = New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    GetDeltaConnDepthForEE(oCavityStruct, cdConnCav, ComboConnectingCavity2Port.Text, deltaDepthEE2, Me.optQD.Checked, 0.00005 / UnitConverter)
                    cdConnCav = Nothing
                End If
            End If
        End If

        If showGraphics = True Then

            ' Depth goes back out of internal units. The net name goes only to the first port with
            ' zero diameter.
            oCavityStruct.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))
            oCavityStruct.SetDrillDia(sOptimizedDia)
            For j As Int32 = 1 To oCavityStruct.NumberofPorts
                If MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(j)) = 0 Then
                    oCavityStruct.SetPortNetName(j, sFinalNetName)
                    Exit For
                End If
            Next
            If showGraphics = True Then
                oCavityStruct.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))
                oCavityStruct.SetDrillDia(sOptimizedDia)
                For i As Int32 = 1 To oCavityStruct.NumberofPorts
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(i)) = 0 Then
                        oCavityStruct.SetPortNetName(i, sFinalNetName)
                        Exit For
                    End If
                Next

                ' Any earlier preview is cleaned up before a new graphics object is created.
                If oGraphics IsNot Nothing Then oGraphics.CleanUP() : oGraphics = Nothing
                oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)

                ' The preview is built at the insertion point and then moved by (new center −
                ' insertion point) with an identity rotation and scale 1. For example, an
                ' insertion point at the origin and a center at (0.01, 0.02, 0) shift the preview
                ' by that vector.
                oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert, False, False)
                oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oPointToInsert.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), -oPointToInsert.ArrayData(1) + oNewCavityCenterPt.ArrayData(1), -oPointToInsert.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1))
                oGraphics.showGraphics()

                ' The original drill diameter is put back after the preview, so oCavityStruct
                ' keeps it while the preview shows the optimized diameter.
                oCavityStruct.SetDrillDia(CStr(dBottomPortDia))
            End If
            oCavityStruct.SetDrillDia(CStr(dBottomPortDia))
            ' Sets the final net name on the first port with zero diameter once more, after the
            ' diameter has been restored.
            For i As Int32 = 1 To oCavityStruct.NumberofPorts
                If MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(i)) = 0 Then
                    oCavityStruct.SetPortNetName(i, sFinalNetName)
                    Exit For
                End If
            Next
        End If

        ' Releases the local geometry references. The results are already held in form fields and
        ' in oCavityStruct.
        pInterSect1 = Nothing
        pInterSect2 = Nothing
        cdConnCav = Nothing
        pLeftPt = Nothing
        pTopPt = Nothing
        pRightPt = Nothing
        pBottomPt = Nothing
        pInterSectPt1 = Nothing
        pInterSectPt2 = Nothing

    End Sub
End Class
