' Works out how deep a cavity drill, and for a connected cavity its drill, must go so that the two
' bores break into each other. It uses drill diameters, drill-point angles and the SolidWorks
' positions and axes of both cavities. GetRecommendedDepth is the entry point: it converts sizes
' to metres, gets two intersection points for the two drill-axis segments, and then treats the
' pair as parallel, meeting or offset. For axes that meet, it calls GetDeltaDepthForEE on a copied
' cavity structure to get the extra depth. GetDeltaConnDepthForEE repeats the same tip-geometry
' rules but yields only the connecting cavity's delta.
Imports VESTCavityStructure980
Imports VESTCavityStructure980.CCavityStructure
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.classes
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Module EEFunctions
    ''' <summary>
    ''' CHANGE LOG
    ''' DATE                 REASON
    ''' 04-11-2014           Issue No. 3775: Created
    ''' </summary>
    Public Function GetDeltaDepthForEE(ByVal oCavity As CCavityStructure, ByVal oConnectingCavity As classes.CavityData,
                                       ByVal PortIndex As Integer, ByRef DeltaConnCavDepth As Double, Optional ByVal IsOffset As Boolean = False,
                                       Optional ByVal TipClearance As Double = 0.01) As Double

        ' Returns the extra depth for the cavity and sets DeltaConnCavDepth for the connecting
        ' cavity, both in the cavities' own units. A tip depth is the cone height D /
        ' (2·tan(angle)), which is zero for a 90° flat bottom, so D=10 at 59° gives about 3.0. Any
        ' exception is swallowed, and the result is whatever had been assigned by then, otherwise
        ' 0.
        Try
            'Revised on 16-04-2019, Issue No. 12540.
            If MOrificePlug.evaluateCircleDia(oConnectingCavity.GetPortDiameter(PortIndex)) <> 0 Then
                DeltaConnCavDepth = 0
                Return DeltaConnCavDepth
            End If
            Dim dConnCavDiameter As Double = MOrificePlug.evaluateCircleDia(oConnectingCavity.GetDrillDia())
            Dim dCavityDiameter As Double
            Dim dCavityAngle As Double
            ' Circle 12 is used when it has a positive diameter; otherwise circle 0 supplies both
            ' the diameter and the angle.
            If MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(12)) > 0 Then
                dCavityDiameter = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(12))
                dCavityAngle = MOrificePlug.evaluateCircleDia(oCavity.GetCircleAngle(12))
            Else
                dCavityDiameter = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(0))
                dCavityAngle = MOrificePlug.evaluateCircleDia(oCavity.GetCircleAngle(0))
            End If

            Dim dCavTipDepth As Double
            If Math.Round(dCavityAngle, 1) = 90 Then dCavTipDepth = 0 Else dCavTipDepth = (dCavityDiameter / (2 * (Math.Tan(dCavityAngle * Math.PI / 180))))

            'Tip depth of connecting cavity at end.
            Dim dConnCavTipDepth As Double
            Dim dConnCavAngle As Double
            If MOrificePlug.evaluateCircleDia(oConnectingCavity.GetCircleDia(12)) > 0 Then
                dConnCavAngle = MOrificePlug.evaluateCircleDia(oConnectingCavity.GetCircleAngle(12))
            Else
                dConnCavAngle = MOrificePlug.evaluateCircleDia(oConnectingCavity.GetCircleAngle(0))
            End If

            If Math.Round(dConnCavAngle, 1) = 90 Then dConnCavTipDepth = 0 Else dConnCavTipDepth = (dConnCavDiameter / (2 * (Math.Tan(dConnCavAngle * Math.PI / 180))))

            ' These exits return DeltaConnCavDepth, so the result is also 0: offsets get no delta,
            ' and no delta is given when either tip cone is at least as deep as the other bore's
            ' diameter.
            If IsOffset = True Then DeltaConnCavDepth = 0 : Return DeltaConnCavDepth
            If dCavTipDepth >= dConnCavDiameter Then DeltaConnCavDepth = 0 : Return DeltaConnCavDepth

            If dConnCavTipDepth >= dCavityDiameter Then DeltaConnCavDepth = 0 : Return DeltaConnCavDepth

            ' Diameters within 8% of the cavity diameter count as equal, e.g. 10 and 9.5 differ by
            ' 0.5 < 0.8, so both depths become 0.1·10 = 1.0.
            If (Math.Abs(dCavityDiameter - dConnCavDiameter) < (0.08 * dCavityDiameter) Or (dCavityDiameter = dConnCavDiameter)) Then
                'Diameters of the two cavities are nearly same.
                GetDeltaDepthForEE = 0.1 * dCavityDiameter
                DeltaConnCavDepth = 0.1 * dCavityDiameter
            ElseIf (dCavityDiameter > dConnCavDiameter) Then
                'Cavity drill diameter is greater than Connecting Cavity Diameter. Cavity drill need to be deep/Connecting Cavity should be raised.
                If (dConnCavTipDepth = 0) Then
                    ' A flat-bottomed connecting drill is given half the cavity diameter.
                    DeltaConnCavDepth = dCavityDiameter / 2
                ElseIf (dCavTipDepth <= (dConnCavDiameter / 2)) Or (dCavTipDepth = 0) Then
                    DeltaConnCavDepth = (dCavityDiameter / 2) - dConnCavTipDepth - TipClearance
                Else
                    ' When the cavity's tip cone reaches past half the connecting diameter, both
                    ' outputs stay zero and the function leaves before the cavity delta below is
                    ' set.
                    DeltaConnCavDepth = 0
                    GetDeltaDepthForEE = 0
                    Exit Function
                End If
                ' The cavity delta is half the smaller diameter less the cavity tip depth and
                ' clearance, e.g. D1=10, D2=6, cavity tip 1.5, clearance 0.01 gives 3 − 1.5 − 0.01
                ' = 1.49.
                GetDeltaDepthForEE = (dConnCavDiameter / 2) - dCavTipDepth - TipClearance
            Else
                'Connecting Cavity drill diameter is greater than Cavity Diameter. Connecting Cavity drill need to be deep/Cavity should be raised.
                If dCavTipDepth = 0 Then
                    ' This mirrors the branch above with the roles swapped: a flat-bottomed cavity
                    ' gets half the connecting diameter, and the connecting delta is set after the
                    ' If.
                    GetDeltaDepthForEE = dConnCavDiameter / 2
                ElseIf dConnCavTipDepth <= (dCavityDiameter / 2) Or (dConnCavTipDepth = 0) Then
                    GetDeltaDepthForEE = (dConnCavDiameter / 2) - dCavTipDepth - TipClearance
                Else
                    DeltaConnCavDepth = 0
                    GetDeltaDepthForEE = 0
                    Exit Function
                End If
                DeltaConnCavDepth = (dCavityDiameter / 2) - dConnCavTipDepth - TipClearance
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the recommended cavity drill depth in model units, never below the cavity's minimum
    ''' drill depth. It also reports the current depth, the axis offset and the distance from the
    ''' cavity center through CurrentDepth, CurrentOffset and C2CDist.
    ''' </summary>
    Public Function GetRecommendedDepth(ByVal swApp As SldWorks,
                                        ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e,
                                        ByVal oCavity As classes.CavityData,
                                        ByVal oConnCavity As classes.CavityData,
                                        ByVal PortIndex As Integer,
                                        ByRef CurrentDepth As Double,
                                        ByRef CurrentOffset As Double,
                                        Optional ByRef C2CDist As Double = 0,
                                        Optional ByRef IsParallel As Boolean = False,
                                        Optional ByVal ConnectionAtMid As Boolean = False) As Double
        Dim swMathUtil As MathUtility = swApp.GetMathUtility

        ' A missing cavity returns 0 and leaves every ByRef argument unchanged.
        If oCavity Is Nothing Or oConnCavity Is Nothing Then Exit Function
        Dim CavityLengthUnit As Double
        ' The factor turns millimetre or inch values into metres, the unit the SolidWorks math
        ' objects use; any unit other than swMM is treated as inches.
        If (LengthUnit = swLengthUnit_e.swMM) Then CavityLengthUnit = 0.001 Else CavityLengthUnit = 0.0254

        'Code to get the depth of cavity
        CurrentDepth = evaluateCircleDia(oCavity.GetDrillDepth()) * CavityLengthUnit
        Dim dConnCavDepth = CDbl(evaluateCircleDia(oConnCavity.GetDrillDepth()) * CavityLengthUnit)

        'Now get the depth of connecting cavity.
        Dim dCavCntr As MathPoint
        Dim dConnCavCntr As MathPoint
        Dim dCavityVector As MathVector
        Dim dConnCavityVector As MathVector
        ' These calls fill the center points and axis vectors through their ByRef arguments.
        oCavity.CavityCenterModelCord(dCavCntr)          'Get the center of cavities.
        oCavity.CavityAxis(dCavityVector)
        oConnCavity.CavityCenterModelCord(dConnCavCntr)
        oConnCavity.CavityAxis(dConnCavityVector)
        Dim dIntersectPnt1, dIntersectPnt2 As MathPoint
        Dim dDist1, dDist2 As Double
        Dim dCavPnt As MathPoint = mdlUCS.CreatePoint(swMathUtil, 0, 0, 0)
        Dim dConnCavPnt As MathPoint = mdlUCS.CreatePoint(swMathUtil, 0, 0, 0)

        ' Each segment ends at drill depth along its axis (center + depth·axis); the two segments
        ' feed GetIntersectionPoints.
        dCavPnt = mdlUCS.CreatePoint(swMathUtil, dCavCntr.ArrayData(0) + (CurrentDepth * dCavityVector.ArrayData(0)),
                                     dCavCntr.ArrayData(1) + (CurrentDepth * dCavityVector.ArrayData(1)),
                                     dCavCntr.ArrayData(2) + (CurrentDepth * dCavityVector.ArrayData(2)))

        dConnCavPnt = mdlUCS.CreatePoint(swMathUtil, dConnCavCntr.ArrayData(0) + (dConnCavDepth * dConnCavityVector.ArrayData(0)),
                                         dConnCavCntr.ArrayData(1) + (dConnCavDepth * dConnCavityVector.ArrayData(1)),
                                         dConnCavCntr.ArrayData(2) + (dConnCavDepth * dConnCavityVector.ArrayData(2)))
        Call EnumAndConst.GetIntersectionPoints(swMathUtil, dCavCntr, dCavPnt, dConnCavCntr, dConnCavPnt, dIntersectPnt1, dIntersectPnt2, dDist1, dDist2)
        ' dC2CDist is the gap between the two returned points, and dC2CDistFromRef is the distance
        ' from the cavity center to the first point.
        Dim dC2CDist As Double = EnumAndConst.GetDistanceBetweenPoints(dIntersectPnt1, dIntersectPnt2)
        Dim dC2CDistFromRef As Double = EnumAndConst.GetDistanceBetweenPoints(dCavCntr, dIntersectPnt1)

        Dim oCavCpy As CCavityStructure = New CCavityStructure
        ' GetDeltaDepthForEE takes a CCavityStructure, so the CavityData is copied into a new one.
        oCavity.CopyDataInStructure(oCavCpy, False)

        Dim dCavityDia As Double = evaluateCircleDia(oCavity.GetDrillDia()) * CavityLengthUnit
        Dim dConnCavityDia As Double
        'Added on 09-04-2019 against Issue No. 12499 to Avoid division by 0 exception by Example Defn 23647
        If evaluateCircleDia(oConnCavity.GetPortDiameter(PortIndex)) = 0 Then
            dConnCavityDia = CDbl(evaluateCircleDia(oConnCavity.GetDrillDia())) * CavityLengthUnit
        Else
            dConnCavityDia = EnumAndConst.GetCavityDiaAtDepth(oConnCavity, CDbl(oConnCavity.GetPortDepth(PortIndex)) + CDbl(oConnCavity.Circle0Depth)) * CavityLengthUnit
        End If

        IsParallel = False
        Dim CavDepth As Double
        ' A cross-product length that rounds to zero at four decimals means the axes are parallel;
        ' IsParallel ends True for every case in this branch.
        If Math.Round(dCavityVector.Cross(dConnCavityVector).GetLength, 4) = 0 Then
            Dim dV2 As MathVector
            ' Cavities on the same apparent face keep their current depth.
            If (oCavity.ApparentFaceLocation = oConnCavity.ApparentFaceLocation) Then
                CavDepth = CurrentDepth
            Else
                dV2 = dConnCavCntr.Subtract(dCavCntr)
                Dim oLayoutVar = New LayoutVariables(Nothing, Nothing)

                ' MinTol is the layout's minimum break tolerance for the active unit, converted to
                ' metres.
                Dim MinTol = If(LengthUnit = swLengthUnit_e.swMM, oLayoutVar.MinBreakToleranceMM * CavityLengthUnit,
                                oLayoutVar.MinBreakToleranceInch * CavityLengthUnit)
                oLayoutVar = Nothing
                Dim CavException = 0.0

                ' When the center-to-center vector also lies along the axis, the bores are
                ' coaxial, the offset is zero and the depth is the center distance.
                If Math.Round(dCavityVector.Cross(dV2.Normalise).GetLength, 4) = 0 Then             'Check if cavities are parallel
                    dC2CDist = 0
                    CavDepth = EnumAndConst.GetDistanceBetweenPoints(dCavCntr, dConnCavCntr)               'Calculate C-C Distance
                Else                        'If the cav and conn cav ref hole axes are parallel. 
                    ' The axial separation of the two centers becomes the starting depth, and the
                    ' part of dV2 across the axis becomes the offset.
                    CavDepth = Math.Abs(dCavityVector.Dot(dV2))
                    ''Now get the offset which is parallel to camera vector and drill vector.
                    dC2CDist = dV2.Subtract(dCavityVector.Normalise.Scale(dCavityVector.Dot(dV2))).GetLength
                    Dim CircleAng1, CircleAng2 As Double
                    Dim CircleDiam1, CircleDiam2 As Double
                    Dim CirclePos1 As Double

                    ' Circle 1 is always the larger bore, and each angle is read at that cavity's
                    ' drill index.
                    If (dCavityDia >= dConnCavityDia) Then
                        CircleDiam1 = dCavityDia : CircleDiam2 = dConnCavityDia
                        CircleAng1 = Math.Round(CDbl(oCavity.GetCircleAngle(oCavity.GetDrillIndex)), 1)
                        CircleAng2 = Math.Round(CDbl(oConnCavity.GetCircleAngle(oConnCavity.GetDrillIndex)), 1)
                    Else
                        CircleDiam1 = dConnCavityDia : CircleDiam2 = dCavityDia
                        CircleAng1 = Math.Round(CDbl(oConnCavity.GetCircleAngle(oConnCavity.GetDrillIndex)), 1)
                        CircleAng2 = Math.Round(CDbl(oCavity.GetCircleAngle(oCavity.GetDrillIndex)), 1)
                    End If

                    ' A positive SideOffset means the smaller bore lies wholly inside the larger
                    ' one's outline. For example, D1=10, D2=4 and offset 1 give 5 − 3 = 2, and at
                    ' 59° CirclePos1 = 2/tan 59° ≈ 1.2.
                    Dim SideOffset As Double = CircleDiam1 / 2 - (dC2CDist + CircleDiam2 / 2)


                    If Math.Round(SideOffset, 5) > 0 Then
                        If CircleAng1 < 90 Then
                            CirclePos1 = SideOffset / (Math.Tan(CircleAng1 * Math.PI / 180))
                        End If
                    ElseIf Math.Round(SideOffset, 5) < 0 Then
                        ' When the smaller bore reaches past the larger, the tolerance is dropped
                        ' and the depth comes from a chord term plus both cones. For example,
                        ' D1=10, D2=6 and offset 4 give SideOffset 2 and CavException = √(36 −
                        ' 16)·1.1 ≈ 4.92. At 59° angles, the second cone adds 2·tan 31° ≈ 1.20,
                        ' and SideOffset |5+4−3| = 6 > 5 folds to 4, adding 4/tan 59° ≈ 2.40.
                        CavException = 0
                        MinTol = 0
                        CirclePos1 = 0
                        SideOffset = Math.Abs(dC2CDist + CircleDiam2 / 2 - CircleDiam1 / 2)
                        CavException = Math.Pow(CircleDiam2, 2) - Math.Pow((CircleDiam2 - SideOffset), 2)
                        If CavException > 0 Then
                            CavException = Math.Sqrt(CavException) * 1.1
                        Else
                            CavException = 0
                        End If
                        SideOffset = Math.Abs(dC2CDist + CircleDiam2 / 2 - CircleDiam1 / 2)
                        'Revised on 04-07-2017 against Issue No. 10606
                        If SideOffset > CircleDiam2 / 2 Then SideOffset = Math.Abs(CircleDiam2 - SideOffset)
                        If (CircleAng2 < 90 And CircleAng2 > 0) Then
                            CirclePos1 = SideOffset * (Math.Tan((90 - CircleAng2) * Math.PI / 180))
                        Else
                            CirclePos1 = 0
                        End If

                        SideOffset = Math.Abs(CircleDiam1 / 2 + dC2CDist - CircleDiam2 / 2)

                        'Revised on 04-07-2017 against Issue No. 10606
                        If SideOffset > CircleDiam1 / 2 Then SideOffset = Math.Abs(CircleDiam1 - SideOffset)

                        If CircleAng1 < 90 Then CirclePos1 = CirclePos1 + (SideOffset / (Math.Tan(CircleAng1 * Math.PI / 180)))

                    Else
                        ' Outlines that exactly touch add nothing.
                        CavException = 0
                        MinTol = 0
                        CirclePos1 = 0
                    End If


                    ' The axial separation is reduced by the connecting drill depth and increased
                    ' by the tolerance, chord allowance and cone depth.
                    CavDepth = CavDepth - dConnCavDepth + MinTol + CavException + CirclePos1
                End If
            End If
            IsParallel = True
        Else
            'If the axes of the cavity under considaration and other cavity under consataration is axial to each other. The back of the flow vector
            ' will be axially away from the center axis from cavity stucture plane by 5mm. At the same time, the back of the tip cavity will be
            '' onnstructure running plane + 5mm. So the EE depth needs to clear the Tap of the connecting cavity.
            If Math.Round(Math.Abs(dC2CDist), 4) <= 0.0001 Then
                ' A tip clearance of 0.00005 m is passed in model units (0.05 for mm), and the
                ' result is converted back to metres. The literal 0 passed ByRef discards the
                ' connecting delta.
                Dim dDeltaConnDepht = GetDeltaDepthForEE(oCavCpy, oConnCavity, PortIndex, 0, , 0.00005 / CavityLengthUnit) * CavityLengthUnit
                Dim CavityBeta = evaluateCircleDia(oCavity.AngleBeta)
                Dim ConnCavBeta = evaluateCircleDia(oConnCavity.AngleBeta)
                ' The extra depth applies only when ConnectionAtMid is set or both beta angles
                ' round to zero; otherwise the current depth stays.
                If ConnectionAtMid Or (Math.Round(CavityBeta, 1) = 0 And Math.Round(ConnCavBeta, 1) = 0) Then
                    ' A tilted cavity lengthens the delta by 1/cos(beta), e.g. beta 60° doubles
                    ' it.
                    If Math.Round(CavityBeta, 1) > 0 Then dDeltaConnDepht = dDeltaConnDepht / (Math.Cos(CavityBeta * Math.PI / 180))
                    If dCavityDia = dConnCavityDia And ConnectionAtMid Then dDeltaConnDepht = 0
                    CavDepth = dC2CDistFromRef + dDeltaConnDepht
                Else
                    CavDepth = CurrentDepth
                End If
            Else
                Dim CavityBeta = evaluateCircleDia(oCavity.AngleBeta)
                Dim ConnCavBeta = evaluateCircleDia(oConnCavity.AngleBeta)
                Dim dOffsetAddDepth As Double
                If ConnectionAtMid Or (Math.Round(CavityBeta, 1) = 0 And Math.Round(ConnCavBeta, 1) = 0) Then
                    ' In the offset case, CalCulateOffsetDepthEE fills the extra depth from the
                    ' offset, both diameters and the cavity tip depth, all in metres.
                    Call frmConnectCavities.CalCulateOffsetDepthEE(dOffsetAddDepth, dC2CDist, dCavityDia, dConnCavityDia, TipDepth(oCavity) * CavityLengthUnit)
                    CavDepth = dC2CDistFromRef + dOffsetAddDepth
                Else
                    CavDepth = CurrentDepth
                End If

            End If
        End If

        ' The outputs go back to model units rounded to four decimals; CurrentOffset reports
        ' dC2CDist as the branch that ran left it.
        CurrentDepth = Math.Round(CurrentDepth / CavityLengthUnit, 4)
        CurrentOffset = Math.Round(dC2CDist / CavityLengthUnit, 4)
        C2CDist = Math.Round(dC2CDistFromRef / CavityLengthUnit, 4)

        ' A depth below the minimum drill depth returns that minimum plus 0.0001 m in model units
        ' (0.1 for mm).
        If Math.Round((CavDepth / CavityLengthUnit), 4) < oCavity.GetMinDrillDepth() Then
            Return Math.Round(oCavity.GetMinDrillDepth() + (0.0001 / CavityLengthUnit), 4)
        Else
            Return Math.Round(CavDepth / CavityLengthUnit, 4)
        End If
    End Function

    ''' <summary>
    ''' Sets only the connecting cavity's delta using the same tip rules. When the port has a
    ''' diameter, DeltaConnCavDepth is left unchanged rather than zeroed, and exceptions are
    ''' swallowed.
    ''' </summary>
    Public Sub GetDeltaConnDepthForEE(ByVal oCavity As CCavityStructure, ByVal oConnectingCavity As classes.CavityData,
                                     ByVal PortIndex As Integer, ByRef DeltaConnCavDepth As Double, Optional ByVal IsOffset As Boolean = False,
                                     Optional ByVal TipClearance As Double = 0.01)

        Try

            If MOrificePlug.evaluateCircleDia(oConnectingCavity.GetPortDiameter(PortIndex)) = 0 Then
                Dim dConnCavDiameter As Double = MOrificePlug.evaluateCircleDia(oConnectingCavity.GetDrillDia())
                Dim dCavityDiameter As Double
                Dim dCavityAngle As Double
                If MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(12)) > 0 Then
                    dCavityDiameter = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(12))
                    dCavityAngle = MOrificePlug.evaluateCircleDia(oCavity.GetCircleAngle(12))
                Else
                    dCavityDiameter = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(0))
                    dCavityAngle = MOrificePlug.evaluateCircleDia(oCavity.GetCircleAngle(0))
                End If

                'Cavity tip depth at end.
                Dim dCavTipDepth As Double
                If Math.Round(dCavityAngle, 1) = 90 Then dCavTipDepth = 0 Else dCavTipDepth = (dCavityDiameter / (2 * (Math.Tan(dCavityAngle * Math.PI / 180))))

                'Tip depth of connecting cavity at end.
                Dim dConnCavTipDepth As Double
                Dim dConnCavAngle As Double
                If MOrificePlug.evaluateCircleDia(oConnectingCavity.GetCircleDia(12)) > 0 Then
                    dConnCavAngle = MOrificePlug.evaluateCircleDia(oConnectingCavity.GetCircleAngle(12))
                Else
                    dConnCavAngle = MOrificePlug.evaluateCircleDia(oConnectingCavity.GetCircleAngle(0))
                End If

                If Math.Round(dConnCavAngle, 1) = 90 Then dConnCavTipDepth = 0 Else dConnCavTipDepth = (dConnCavDiameter / (2 * (Math.Tan(dConnCavAngle * Math.PI / 180))))

                ' These exits match GetDeltaDepthForEE: offsets, and tip cones as deep as the
                ' other bore's diameter, give zero.
                If IsOffset = True Then DeltaConnCavDepth = 0 : Exit Sub
                If dCavTipDepth >= dConnCavDiameter Then DeltaConnCavDepth = 0 : Exit Sub
                If dConnCavTipDepth >= dCavityDiameter Then DeltaConnCavDepth = 0 : Exit Sub

                If (Math.Abs(dCavityDiameter - dConnCavDiameter) < (0.08 * dCavityDiameter) Or (dCavityDiameter = dConnCavDiameter)) Then
                    'Diameters of the two cavities are nearly same.
                    DeltaConnCavDepth = 0.1 * dCavityDiameter
                ElseIf dCavityDiameter > dConnCavDiameter Then
                    'Cavity drill diameter is greater than Connecting Cavity Diameter. Cavity drill need to be deep/Connecting Cavity should be raised.
                    If dConnCavTipDepth = 0 Then
                        DeltaConnCavDepth = dCavityDiameter / 2
                    ElseIf (dCavTipDepth <= (dConnCavDiameter / 2) Or (dCavTipDepth = 0)) Then
                        DeltaConnCavDepth = (dCavityDiameter / 2) - dConnCavTipDepth - TipClearance
                    Else
                        DeltaConnCavDepth = 0
                    End If
                Else
                    'Connecting Cavity drill diameter is greater than Cavity Diameter. Connecting Cavity drill need to be deep/Cavity should be raised.
                    If dCavTipDepth = 0 Then
                        ' Here both sub-branches for a larger connecting drill give half the
                        ' cavity diameter less the connecting tip depth and clearance.
                        DeltaConnCavDepth = (dCavityDiameter / 2) - dConnCavTipDepth - TipClearance
                    ElseIf dConnCavTipDepth <= (dCavityDiameter / 2) Or (dConnCavTipDepth = 0) Then
                        DeltaConnCavDepth = (dCavityDiameter / 2) - dConnCavTipDepth - TipClearance
                    Else
                        DeltaConnCavDepth = 0
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Module
