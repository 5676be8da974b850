' Connecting a new cavity to up to two existing cavities happens here, by working out the new
' cavity's final drill depth and the connecting cavities' depths from where the drill axes meet or
' pass nearest each other, then writing the results back to the model. UpdateCavities reads and
' changes many form-level fields, among them dFinalDepth, dFinalDia, dCavity1Depth, dCavity2Depth,
' the deltaDepthEE values and IsVirtualCavity, so each stage sees the values the stage before it
' left. The depth work runs first for cavity 1 and then for cavity 2. After that it writes the
' drill diameter and depth, moves the cavity, sets net names, ranks and flows, rebuilds, resolves
' failing features and recolours. Once graphics and the feature tree are turned off, every exit
' has to turn them back on.
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.classes
Imports VESTColorCavity980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst


Partial Friend Class frmConnectCavities
    Inherits Form

#Region "Update Method"
    Private Sub UpdateCavities(ByRef Cancel As Boolean)
        ' A blank or zero diameter in the text box leaves dFinalDia at whatever value it already
        ' held, so a previously chosen diameter survives an empty entry.
        If Not (evaluateCircleDia(txtDrillDiameter.Text) = 0) Then
            'Fix for DTS-992 and DTS-993
            dFinalDia = evaluateCircleDia(txtDrillDiameter.Text)
        End If

        ' dOffsetDepth is the candidate new depth for the new cavity coming from one connection.
        ' It stays 0 when a branch computes nothing, and a 0 is never applied to dFinalDepth.
        Dim dOffsetDepth As Double
        ' dCavOffDepth2 receives the extra depth from each CalCulateOffsetDepth or
        ' CalCulateOffsetDepthEE call. It is overwritten by the second call of each pair, so its
        ' first value has to be used before that call.
        Dim dCavOffDepth2 As Double
        Dim dConn1CenterPt As MathPoint
        Dim dNewCavityCenterPt As MathPoint
        Dim dConnCavity1CentrPt As MathPoint
        Dim dCavity1intersecPt1 As MathPoint
        Dim dCavity1intersecPt2 As MathPoint
        ' clearanceDistBetCent is the distance between the two points that GetIntersectionPoints
        ' returns; 0 means the two axes actually meet.
        Dim clearanceDistBetCent As Double
        Dim ConnectingCavityCavDataConn1 As CavityData
        Dim ConnectingCavityCavDataConn2 As CavityData
        Dim ConnectingCavityCavDataConn As CavityData
        Dim MinimumCavityDepth As Double
        Dim MaximumDrillDiameter As Double
        Dim LCavityDepth As Double
        Dim dZC1 As Double
        Dim dXc1 As Double
        Dim dConn2CenterPt As MathPoint
        ' NewCavityRank keeps the default set below whenever the rank lookup throws.
        Dim NewCavityRank As Integer
        Dim dValue As Double
        Dim szCavityZone As String
        Dim IsEEDepthRequired As Boolean
        Dim IsEEDepth2Required As Boolean


        'Incorrect drill diameter is considered to evaluate consecutive hole offset spacing if hole diameters are different,(DRC error :50230 keeps appearing)
        Dim dFinalDrillDiameter As Double = dFinalDia * UnitConverter

        ' These flags record that an EE connecting drill already reaches past the new hole; they
        ' later stop that cavity's depth from being reduced to its minimum.
        IsEEDepthRequired = False
        IsEEDepth2Required = False

        ' A positive current depth is required. Otherwise the user is told the cavities cannot be
        ' connected and nothing in the model changes.
        If dFinalDepth > 0 Then

            ' The cavity 1 stage runs only when a cavity is selected and its port combo holds
            ' non-blank text.
            If (Not (ConnectingCavity1 Is Nothing)) And (Trim(ComboConnectingCavity1Port.Text) <> "") Then

                ' Each coordinate is centre plus depth times axis component. For example, centre
                ' (0,0,0), axis (0,0,-1) and depth 0.02 give (0,0,-0.02). Together with the
                ' centre, this gives a segment along the new drill.
                dConn1CenterPt = CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))
                ' This builds the matching segment along connecting cavity 1, running from its
                ' port centre to its current depth.
                dConnCavity1CentrPt = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2))

                'Check if New Cavity axis intersects the drill axis of the connecting cavities

                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, dConn1CenterPt, oCav1CPt, dConnCavity1CentrPt, dCavity1intersecPt1, dCavity1intersecPt2, dZC1, dXc1)

                ' A zero distance means the two drill axes intersect. Any other value is the
                ' offset between them at their nearest points.
                clearanceDistBetCent = GetDistanceBetweenPoints(dCavity1intersecPt1, dCavity1intersecPt2)
                ' The connecting cavity's depth is reset to reach the point found on its own axis,
                ' and it is measured from its port centre.
                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, dCavity1intersecPt2)


                ' A fresh CavityData is read here so the drill depth and diameter below reflect
                ' the model and not values cached elsewhere.
                ConnectingCavityCavDataConn = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

                If ConnectingCavityCavDataConn.PrepareCavityForRead = True Then
                End If
                'Added for DTS-681
                If Math.Abs(Math.Round(clearanceDistBetCent, 4)) = 0 Then
                    ' In the intersecting case, only a bottom port changes any depth; a side port
                    ' that meets the axis exactly is left as computed.
                    If Cav1isBottomPort Then
                        If chkEEDepthOpt.Checked Then
                            ' The test asks whether the connecting drill reaches beyond the
                            ' intersection by more than half its own diameter. For example, depth
                            ' 30, intersection 25 and diameter 6 give 25 + 3 = 28, which is less
                            ' than 30, so the EE depth is flagged as required.
                            If CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDepth) * UnitConverter > (dCavity1Depth + CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) * UnitConverter * 0.5 + 0.00001) Then
                                IsEEDepthRequired = True
                                ' When the connecting drill is at least as wide as the new one,
                                ' both EE deltas are cleared and the new cavity ends exactly at
                                ' the centre distance. A narrower connecting drill adds
                                ' deltaDepthEE.
                                If CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) >= CommonFunctions.CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                    deltaDepthEE = 0
                                    dOffsetDepth = Cav1DistanceToCenter
                                Else
                                    dOffsetDepth = Cav1DistanceToCenter + deltaDepthEE * UnitConverter
                                End If
                                ' Because of the >= and <= tests, equal diameters clear
                                ' deltaDepthEE, deltaDepthEE1 and deltaDepthEE2 as well.
                                If CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) <= CommonFunctions.CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                End If
                            Else
                                ' When cavity 2 lies farther away and the connecting drill is not
                                ' wider, dOffsetDepth stays 0, so the depth is left for the cavity
                                ' 2 stage to decide.
                                If ConnectingCavity2 IsNot Nothing And Cav2DistanceToCenter > Cav1DistanceToCenter And CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) <= CommonFunctions.CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                Else
                                    dOffsetDepth = Cav1DistanceToCenter + deltaDepthEE * UnitConverter
                                    dCavity1Depth = dCavity1Depth + deltaDepthEE1 * UnitConverter
                                End If
                            End If
                        Else
                            ' Near-equal diameters are those within 8% of the connecting diameter.
                            ' Both holes are then lengthened by 10% of the new diameter. For
                            ' example, 10 against 10.5 gives a difference of 0.5, which is under
                            ' 0.84, so 1.0 (times UnitConverter) is added to each.
                            If Math.Abs(evaluateCircleDia(oCavDataConnCavity.GetDrillDia) - evaluateCircleDia(ConnectingCavityCavDataConn.GetDrillDia)) < 0.08 * evaluateCircleDia(ConnectingCavityCavDataConn.GetDrillDia) Then
                                dOffsetDepth = Cav1DistanceToCenter + 0.1 * evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter
                                dCavity1Depth = dCavity1Depth + 0.1 * evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter
                            End If
                        End If
                    End If
                Else
                    ' This exits before any model change when the axes pass farther apart than the
                    ' allowed maximum offset.
                    If clearanceDistBetCent > dMaxOffset1 Then
                        MsgBox(resManager.GetString("CannotConnectSelectedCavities"), MsgBoxStyle.Critical, "MDTools")
                        Exit Sub
                    End If
                    ' The first call gives the extra depth the new drill needs to break into the
                    ' connecting hole. The new drill diameter is passed before the port diameter.
                    If chkEEDepthOpt.Checked Then
                        'EE Holes are not straight they are slightly arc shaped. So the Cos calculations are typically off since the
                        ',the angle calculation do not works if the 2 holes are with different diameters. Hence a div/0 error gets generated.
                        CalCulateOffsetDepthEE(dCavOffDepth2, clearanceDistBetCent, dFinalDrillDiameter, Cav1CavityDiaAtPort, TipDepth(oCavDataConnCavity) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(dCavOffDepth2, clearanceDistBetCent, dFinalDrillDiameter, Cav1CavityDiaAtPort)

                    End If

                    ' The new cavity's candidate depth is the distance to the connecting centre
                    ' plus that extra depth.
                    dOffsetDepth = Cav1DistanceToCenter + dCavOffDepth2

                    If chkEEDepthOpt.Checked Then
                        ' The arguments are swapped here, so the result is the extra depth the
                        ' connecting cavity needs to reach the new drill. The tip depth passed
                        ' belongs to the connecting cavity.
                        CalCulateOffsetDepthEE(dCavOffDepth2, clearanceDistBetCent, Cav1CavityDiaAtPort, dFinalDrillDiameter, TipDepth(ConnectingCavityCavDataConn) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(dCavOffDepth2, clearanceDistBetCent, Cav1CavityDiaAtPort, dFinalDrillDiameter)
                    End If
                    ' The connecting cavity 1 depth now ends past the offset axis by the amount
                    ' just computed.
                    dCavity1Depth = dCavity1Depth + dCavOffDepth2
                    'Added for DTS-681
                    If chkEEDepthOpt.Checked Then
                        ' The same reach test as in the intersecting case is repeated, this time
                        ' against the deepened connecting depth.
                        If CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDepth) * UnitConverter > (dCavity1Depth + CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) * UnitConverter * 0.5 + 0.00001) Then
                            IsEEDepthRequired = True
                        End If
                    End If
                End If

            End If

            ' Only the farther connection sets the new depth. With equal distances neither this
            ' line nor the cavity 2 check applies, and dFinalDepth keeps its earlier value.
            If Cav1DistanceToCenter > Cav2DistanceToCenter And dOffsetDepth > 0 Then
                dFinalDepth = dOffsetDepth
            End If
            ' The value is cleared so that a cavity 1 result cannot pass the cavity 2 test below.
            dOffsetDepth = 0
            If (Not (ConnectingCavity2 Is Nothing)) And (Trim(ComboConnectingCavity2Port.Text) <> "") Then

                ' This uses dFinalDepth as possibly updated by cavity 1, so the order of the two
                ' stages affects the segment built here.
                dNewCavityCenterPt = CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))
                dConn2CenterPt = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2))

                'Check if New Cavity axis intersects the drill axis of the connecting cavities
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, dNewCavityCenterPt, oCav2CPt, dConn2CenterPt, dCavity1intersecPt1, dCavity1intersecPt2, dZC1, dXc1)

                ' This stage reuses cavity 1's intersection variables, so any cavity 1 points are
                ' overwritten from here on.
                clearanceDistBetCent = GetDistanceBetweenPoints(dCavity1intersecPt1, dCavity1intersecPt2)
                ' The cavity 2 depth is reset to the point on its own axis, and it is measured
                ' from its port centre.
                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, dCavity1intersecPt2)

                ' ConnectingCavityCavDataConn now refers to cavity 2. Cavity 1's wrapper from the
                ' first stage is no longer held in it.
                ConnectingCavityCavDataConn = New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)

                If ConnectingCavityCavDataConn.PrepareCavityForRead = True Then
                End If
                'Added for DTS-681
                If Math.Abs(Math.Round(clearanceDistBetCent, 5)) = 0 Then
                    ' Here the clearance is rounded to five decimals, while cavity 1 uses four. A
                    ' clearance of 0.00004 therefore counts as intersecting for cavity 1 but not
                    ' for cavity 2.
                    If Cav2isBottomPort Then
                        If chkEEDepthOpt.Checked Then
                            ' This mirrors the cavity 1 reach test but sets IsEEDepth2Required and
                            ' deltaDepthEE2.
                            If CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDepth) * UnitConverter > (dCavity2Depth + CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) * UnitConverter * 0.5 + 0.00001) Then
                                IsEEDepth2Required = True
                                If CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) >= CommonFunctions.CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                    deltaDepthEE = 0
                                    dOffsetDepth = Cav2DistanceToCenter
                                Else
                                    dOffsetDepth = Cav2DistanceToCenter + deltaDepthEE * UnitConverter
                                End If
                                If CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) <= CommonFunctions.CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                End If
                            Else
                                ' When cavity 1 is farther away and this connecting drill is not
                                ' wider, only deltaDepthEE2 is cleared and no depth is proposed.
                                If Cav1DistanceToCenter > Cav2DistanceToCenter And CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) <= CommonFunctions.CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                Else
                                    dOffsetDepth = Cav2DistanceToCenter + deltaDepthEE * UnitConverter
                                    dCavity2Depth = dCavity2Depth + deltaDepthEE2 * UnitConverter
                                End If
                            End If
                        Else
                            ' This is the same near-equal diameter rule as for cavity 1: within 8%
                            ' adds 10% of the new diameter to both depths.
                            If Math.Abs(evaluateCircleDia(oCavDataConnCavity.GetDrillDia) - evaluateCircleDia(ConnectingCavityCavDataConn.GetDrillDia)) < 0.08 * evaluateCircleDia(ConnectingCavityCavDataConn.GetDrillDia) Then
                                dOffsetDepth = Cav2DistanceToCenter + 0.1 * evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter
                                dCavity2Depth = dCavity2Depth + 0.1 * evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter
                            End If
                        End If
                    End If
                Else
                    ' Unlike the cavity 1 exit, this exit comes after dFinalDepth may already have
                    ' been changed, though still before any model change.
                    If clearanceDistBetCent > dMaxOffset2 Then
                        MsgBox(resManager.GetString("CannotConnectSelectedCavities"), MsgBoxStyle.Critical, "MDTools")
                        Exit Sub
                    End If
                    ' As for cavity 1, the first call sizes the new cavity's extra depth and the
                    ' swapped call sizes the connecting cavity's.
                    If chkEEDepthOpt.Checked Then
                        'EE Holes are not straight they are slightly arc shaped. So the Cos calculations are typically off since the
                        ',the angle calculation do not works if the 2 holes are with different diameters. Hence a div/0 error gets generated.
                        CalCulateOffsetDepthEE(dCavOffDepth2, clearanceDistBetCent, dFinalDrillDiameter, Cav2CavityDiaAtPort, TipDepth(oCavDataConnCavity) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(dCavOffDepth2, clearanceDistBetCent, dFinalDrillDiameter, Cav2CavityDiaAtPort)
                    End If

                    ' This is the cavity 2 candidate depth for the new cavity: centre distance
                    ' plus the extra depth.
                    dOffsetDepth = Cav2DistanceToCenter + dCavOffDepth2

                    If chkEEDepthOpt.Checked Then
                        CalCulateOffsetDepthEE(dCavOffDepth2, clearanceDistBetCent, Cav2CavityDiaAtPort, dFinalDrillDiameter, TipDepth(ConnectingCavityCavDataConn) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(dCavOffDepth2, clearanceDistBetCent, Cav2CavityDiaAtPort, dFinalDrillDiameter)
                    End If


                    ' The connecting cavity 2 depth is extended past the offset axis by the second
                    ' result.
                    dCavity2Depth = dCavity2Depth + dCavOffDepth2
                    If chkEEDepthOpt.Checked Then
                        If CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDepth) * UnitConverter > (dCavity2Depth + CommonFunctions.CDouble(ConnectingCavityCavDataConn.GetDrillDia) * UnitConverter * 0.5 + 0.00001) Then
                            IsEEDepth2Required = True
                        End If
                    End If

                End If
            End If

            ' Cavity 2 sets the final depth only when it lies strictly farther away than cavity 1.
            If Cav2DistanceToCenter > Cav1DistanceToCenter And dOffsetDepth > 0 Then
                dFinalDepth = dOffsetDepth
            End If


        Else
            ' A non-positive starting depth cannot be connected, and the method exits before any
            ' model change.
            MsgBox(resManager.GetString("CannotConnectSelectedCavities"), MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End If

        'for DTS-681, the minimum possible cavity depth value is compared with the final cavity depth value.
        'If the final cavity depth is lesser than the minimum possible cavity depth, the cavity depth value is forcefully increased.
        MinimumCavityDepth = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(oCavDataConnCavity), LengthUnit)

        ' The depth is raised to just above the minimum for this cavity. For example, a minimum of
        ' 0.012 and a computed 0.010 give 0.0121.
        If dFinalDepth < MinimumCavityDepth Then
            dFinalDepth = MinimumCavityDepth + 0.0001
        End If

        ' The depth is converted from internal units to the document's length unit and rounded to
        ' the depth precision before the precision rule below is applied.
        LCavityDepth = Math.Round(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit), nDecimalDepth)

        ' Only a cavity with a positive drill index is checked against a maximum diameter. When
        ' the check fails, the diameter text is selected and focused so the user can correct it,
        ' and nothing is written.
        If oCavDataConnCavity.GetDrillIndex > 0 Then
            MaximumDrillDiameter = GetMaximumDrillDiameter(oCavDataConnCavity)
            If MaximumDrillDiameter < dFinalDia Then
                MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & MaximumDrillDiameter & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                txtDrillDiameter.SelectionStart = 0
                txtDrillDiameter.SelectionLength = Len(txtDrillDiameter.Text)
                txtDrillDiameter.Focus()
                Exit Sub
            End If
            oCavDataConnCavity.SetDrillDia(dFinalDia)
        Else
            oCavDataConnCavity.SetDrillDia(dFinalDia)
        End If

        ' The depth is snapped by the precision rule using the new diameter and the drill's circle
        ' angle. The diameter must therefore be set first, and the depth after it.
        LCavityDepth = oLayoutVariables.GetDrillDepthAccToPrecision(LCavityDepth, dFinalDia, CommonFunctions.EvaluateToDoubleT(oCavDataConnCavity.GetCircleAngle(oCavDataConnCavity.GetDrillIndex)), nDecimalDepth)
        oCavDataConnCavity.SetDrillDepth(LCavityDepth)

        ' From here on the document runs in batch mode with the feature tree and graphics off. Any
        ' early exit has to restore all six settings, as the two move failures below do.
        partDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)

        partDoc.FeatureManager.EnableFeatureTree = False
        partDoc.FeatureManager.EnableFeatureTreeWindow = False
        partDoc.ActiveView.EnableGraphicsUpdate = False

        ' A footprint is moved through its child cavity, while a plain cavity is moved directly.
        ' Both move to the new cavity centre.
        If oCavDataConnCavity.IsFootPrint Then
            If oCavDataConnCavity.MoveFootprintUsingChildCavity(oNewCavityCenterPt, oCavDataConnCavity.IsSunCavity) = False Then
                MsgBox(resManager.GetString("ErrorOccuredInMovingThePoint"), MsgBoxStyle.Critical, "MDTools")
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                partDoc.ActiveView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                Exit Sub
            End If
        Else
            If oCavDataConnCavity.MoveCavity(oNewCavityCenterPt, oCavDataConnCavity.IsSunCavity) = False Then
                MsgBox(resManager.GetString("ErrorOccuredInMovingThePoint"), MsgBoxStyle.Critical, "MDTools")
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                partDoc.ActiveView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                Exit Sub
            End If
        End If

        ' A PORT cavity has its net name on port 1. Any other cavity gets the name only on the
        ' first port whose diameter evaluates to 0, and gets none if no port matches.
        If oCavDataConnCavity.CavityType.ToUpperInvariant = "PORT" Then
            oCavDataConnCavity.SetPortNetName(1, sFinalNetName)
        Else
            For i As Integer = 1 To oCavDataConnCavity.NumberOfPorts
                'Bug 10383 - Cannot modify the net name of the ports of connected cavity.
                If evaluateCircleDia(oCavDataConnCavity.GetPortDiameter(i)) = 0 Then
                    oCavDataConnCavity.SetPortNetName(i, sFinalNetName)
                    Exit For
                End If
            Next
        End If


        ' New wrappers are read after the new cavity has moved. They stay Nothing for a side that
        ' has no selection.
        If (Not (ConnectingCavity1 Is Nothing)) And (Trim(ComboConnectingCavity1Port.Text) <> "") Then
            ConnectingCavityCavDataConn1 = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
        End If

        If (Not (ConnectingCavity2 Is Nothing)) And (Trim(ComboConnectingCavity2Port.Text) <> "") Then
            ConnectingCavityCavDataConn2 = New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
        End If

        ' Rank 3 is the fallback if GetNewCavityRank throws. The dValue and szCavityZone passed in
        ' are used later as port flow and port type.
        NewCavityRank = 3

        Try
            ' A port combo with no selected item counts as port 1.
            NewCavityRank = CommonFunctions.GetNewCavityRank(ConnectingCavityCavDataConn1, CInt(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem)), ConnectingCavityCavDataConn2, CInt(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem)), dValue, szCavityZone)
        Catch ex As Exception

        End Try

        If (Not (ConnectingCavity1 Is Nothing)) And (Trim(ComboConnectingCavity1Port.Text) <> "") Then
            ' Only a bottom port has its depth rewritten here. A side port keeps its drill depth.
            If Cav1isBottomPort Then    'Fix for MTC-565
                ' A blank depth is skipped; CDbl on an empty string would throw.
                If ConnectingCavityCavDataConn1.GetDrillDepth <> "" Then
                    ' If the computed depth is greater than the current drill depth, the
                    ' connecting drill is deepened to it, snapped by its own diameter and angle.
                    If dCavity1Depth > oUtil.ChangeValueInInternalUnit(CDbl(ConnectingCavityCavDataConn1.GetDrillDepth), LengthUnit) Then
                        LCavityDepth = Math.Round(oUtil.GetValueFromInternalUnit(dCavity1Depth, LengthUnit), nDecimalDepth)
                        LCavityDepth = oLayoutVariables.GetDrillDepthAccToPrecision(LCavityDepth, CommonFunctions.EvaluateToDoubleT(ConnectingCavityCavDataConn1.GetDrillDia), CommonFunctions.EvaluateToDoubleT(ConnectingCavityCavDataConn1.GetCircleAngle(ConnectingCavityCavDataConn1.GetDrillIndex)), nDecimalDepth)
                        ConnectingCavityCavDataConn1.SetDrillDepth(LCavityDepth)
                    Else

                        ' Otherwise, with the EE option on and no overshoot flagged, the depth is
                        ' set to the computed value, raised to the minimum if needed. This can
                        ' make the connecting drill shallower.
                        If chkEEDepthOpt.Checked And Not IsEEDepthRequired Then

                            MinimumCavityDepth = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(ConnectingCavityCavDataConn1), LengthUnit)
                            If dCavity1Depth < MinimumCavityDepth Then
                                dCavity1Depth = MinimumCavityDepth + 0.0001
                            End If

                            LCavityDepth = Math.Round(oUtil.GetValueFromInternalUnit(dCavity1Depth, LengthUnit), nDecimalDepth)
                            LCavityDepth = oLayoutVariables.GetDrillDepthAccToPrecision(LCavityDepth, CommonFunctions.EvaluateToDoubleT(ConnectingCavityCavDataConn1.GetDrillDia), CommonFunctions.EvaluateToDoubleT(ConnectingCavityCavDataConn1.GetCircleAngle(ConnectingCavityCavDataConn1.GetDrillIndex)), nDecimalDepth)
                            ConnectingCavityCavDataConn1.SetDrillDepth(LCavityDepth)
                        Else
                        End If
                    End If
                End If
            End If

            ' The port is addressed by the combo text, while flow and type below use the selected
            ' item.
            ConnectingCavityCavDataConn1.SetPortNetName(ComboConnectingCavity1Port.Text, sFinalNetName)
            ' IsVirtualCavity is set only here. With no cavity 1 connection it keeps whatever
            ' value it already had.
            IsVirtualCavity = ConnectingCavityCavDataConn1.IsVirtual
            If dValue > 0 Then
                If Not ConnectingCavityCavDataConn1 Is Nothing Then
                    Dim iSelectedIndex As Integer
                    iSelectedIndex = CInt(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem))
                    ' Flow and zone are written only to a port that has no positive flow, so an
                    ' existing flow is never overwritten.
                    If Not (ConnectingCavityCavDataConn1.GetPortFlow(iSelectedIndex) > 0) Then
                        ConnectingCavityCavDataConn1.SetPortFlow(iSelectedIndex, dValue)
                        ConnectingCavityCavDataConn1.SetPortType(iSelectedIndex, szCavityZone)
                    End If
                End If
            End If
        End If

        If (Not (ConnectingCavity2 Is Nothing)) And (Trim(ComboConnectingCavity2Port.Text) <> "") Then
            If Cav2isBottomPort Then    'Fix for MTC-565
                ' This is the same depth rule as for cavity 1, applied to connecting cavity 2 and
                ' its flag.
                If ConnectingCavityCavDataConn2.GetDrillDepth <> "" Then
                    If dCavity2Depth > oUtil.ChangeValueInInternalUnit(CDbl(ConnectingCavityCavDataConn2.GetDrillDepth), LengthUnit) Then
                        LCavityDepth = Math.Round(oUtil.GetValueFromInternalUnit(dCavity2Depth, LengthUnit), nDecimalDepth)
                        LCavityDepth = oLayoutVariables.GetDrillDepthAccToPrecision(LCavityDepth, CommonFunctions.EvaluateToDoubleT(ConnectingCavityCavDataConn2.GetDrillDia), CommonFunctions.EvaluateToDoubleT(ConnectingCavityCavDataConn2.GetCircleAngle(ConnectingCavityCavDataConn2.GetDrillIndex)), nDecimalDepth)
                        ConnectingCavityCavDataConn2.SetDrillDepth(LCavityDepth)
                    Else

                        If chkEEDepthOpt.Checked And Not IsEEDepth2Required Then

                            MinimumCavityDepth = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(ConnectingCavityCavDataConn2), LengthUnit)
                            If dCavity2Depth < MinimumCavityDepth Then
                                dCavity2Depth = MinimumCavityDepth + 0.0001
                            End If
                            LCavityDepth = Math.Round(oUtil.GetValueFromInternalUnit(dCavity2Depth, LengthUnit), nDecimalDepth)
                            LCavityDepth = oLayoutVariables.GetDrillDepthAccToPrecision(LCavityDepth, CommonFunctions.EvaluateToDoubleT(ConnectingCavityCavDataConn2.GetDrillDia), CommonFunctions.EvaluateToDoubleT(ConnectingCavityCavDataConn2.GetCircleAngle(ConnectingCavityCavDataConn2.GetDrillIndex)), nDecimalDepth)
                            ConnectingCavityCavDataConn2.SetDrillDepth(LCavityDepth)
                        Else
                        End If
                    End If
                End If
            End If

            ' The net name for cavity 2 is set through the port text, and flow is written only
            ' where none exists.
            ConnectingCavityCavDataConn2.SetPortNetName(ComboConnectingCavity2Port.Text, sFinalNetName)
            If dValue > 0 Then
                If Not ConnectingCavityCavDataConn2 Is Nothing Then
                    Dim iSelectedIndex As Integer
                    iSelectedIndex = CInt(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem))
                    If Not (ConnectingCavityCavDataConn2.GetPortFlow(iSelectedIndex) > 0) Then
                        ConnectingCavityCavDataConn2.SetPortFlow(iSelectedIndex, dValue)
                        ConnectingCavityCavDataConn2.SetPortType(iSelectedIndex, szCavityZone)
                    End If
                End If
            End If
        End If

        Try
            ' The rest of the writes run only when the selection still validates. The rank is
            ' recomputed because the connecting cavities' depths and names have just changed.
            If ValidateSelection(False) = True Then

                Try
                    NewCavityRank = CommonFunctions.GetNewCavityRank(ConnectingCavityCavDataConn1, CInt(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem)), ConnectingCavityCavDataConn2, CInt(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem)), dValue, szCavityZone)
                Catch ex As Exception

                End Try

                ' The rank goes on port 1 of the new cavity.
                oCavDataConnCavity.SetPortRank(1, NewCavityRank)


                If objEEOpt.EEDiaOptimized Then
                    Try
                        ' Flow is overwritten when Free6 is 1 or when no positive flow exists. A
                        ' Free6 value that cannot convert throws here and is swallowed, leaving
                        ' the flow as it was.
                        If (CDbl(oCavDataConnCavity.Free6) = 1 Or Not (oCavDataConnCavity.GetPortFlow(1) > 0)) Then
                            oCavDataConnCavity.SetPortFlow(1, dValue)
                            oCavDataConnCavity.SetPortType(1, szCavityZone)
                        End If
                    Catch ex As Exception

                    End Try
                End If

                ' Virtual cavities are pushed with Update(True). Their CavityData values are
                ' written back this way, and the cavity is not rebuilt as a solid feature.
                If IsVirtualCavity = True Then
                    oCavDataConnCavity.Update(True)
                End If
                If IsVirtualCavity = True And Not ConnectingCavityCavDataConn1 Is Nothing Then
                    ConnectingCavityCavDataConn1.Update(True)
                End If
                If IsVirtualCavity = True And Not ConnectingCavityCavDataConn2 Is Nothing Then
                    ConnectingCavityCavDataConn2.Update(True)
                End If

                '-Controlling the depth of EE port using IA
                If oCavDataConnCavity.IsAdvanceHoleCavity Then
                    oCavDataConnCavity.Update(False)
                End If

                If ConnectingCavityCavDataConn1 IsNot Nothing AndAlso ConnectingCavityCavDataConn1.IsAdvanceHoleCavity Then
                    ConnectingCavityCavDataConn1.Update(False)
                End If

                If Not ConnectingCavityCavDataConn2 Is Nothing Then
                    If ConnectingCavityCavDataConn2.IsAdvanceHoleCavity Then
                        ConnectingCavityCavDataConn2.Update(False)

                    End If
                End If


                ' For a real cavity, a failing feature of its own is fixed directly. Otherwise the
                ' block is searched for a failed feature, and that feature's name is passed with
                ' the flag saying whether it is a solidify feature.
                If oCavDataConnCavity.IsVirtual = False Then
                    'Bug 10659 - Allow moving of EE holes in A.H cavity without changing cavity diameter
                    Try
                        'Solidify
                        Dim clsLayoutVar As New LayoutVariables(swApp, partDoc)
                        If oCavDataConnCavity.swFeature.GetErrorCode() <> swFeatureError_e.swFeatureErrorNone Then
                            clsLayoutVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavDataConnCavity.swFeature, oCavDataConnCavity.swFeature.Name, False)
                        Else
                            Dim bIsSolidifyFeature As Boolean = False
                            Dim szFailedFeatureName As String = clsLayoutVar.GetFeatureFailedInBlock(swApp, partDoc, bIsSolidifyFeature)
                            If szFailedFeatureName IsNot Nothing And szFailedFeatureName <> "" Then
                                clsLayoutVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavDataConnCavity.swFeature, szFailedFeatureName, bIsSolidifyFeature)
                            End If
                        End If
                        'End Solidify
                        clsLayoutVar = Nothing
                    Catch ex As Exception

                    End Try
                End If


                ' The connecting wrappers are released only on the validated path.
                ConnectingCavityCavDataConn1 = Nothing
                ConnectingCavityCavDataConn2 = Nothing
            End If
        Catch ex As Exception

        End Try


        ' The undo step is named with the localized connect-to-cavity text. This happens whether
        ' or not validation passed.
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ConnecttoCavity"))

        ' The rebuild must come before the error checks below, since GetErrorCode2 reports the
        ' state after it.
        partDoc.EditRebuild3()

        If IsVirtualCavity = True Then
            ' After connecting a virtual cavity, the undo list is cleared.
            partDoc.ClearUndoList()
        End If

        Try
            ' bIsSolidifyFeature is set to True before each GetErrorCode2 call and read
            ' afterwards. The centre point is shifted only when the failing feature is not a
            ' solidify feature.
            Dim bIsSolidifyFeature As Boolean = True
            Try

                'solidify feature failure check
                If ConnectingCavity.GetErrorCode2(bIsSolidifyFeature) <> swFeatureError_e.swFeatureErrorNone Then
                    If bIsSolidifyFeature = False Then
                        Dim clsLayoutVar As New LayoutVariables(swApp, partDoc)
                        clsLayoutVar.ShiftCavityCenterPointToResolveFeatureError(ConnectingCavity, LengthUnit)
                        clsLayoutVar = Nothing
                    End If
                End If

            Catch ex As Exception

            End Try


            Try
                If Not ConnectingCavity1 Is Nothing Then
                    ' The flag is reset because the previous check may have left it False.
                    bIsSolidifyFeature = True
                    'solidify feature failure check
                    If ConnectingCavity1.GetErrorCode2(bIsSolidifyFeature) <> swFeatureError_e.swFeatureErrorNone Then
                        If bIsSolidifyFeature = False Then
                            Dim clsLayoutVar As New LayoutVariables(swApp, partDoc)
                            clsLayoutVar.ShiftCavityCenterPointToResolveFeatureError(ConnectingCavity1, LengthUnit)
                            clsLayoutVar = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try


            Try
                If Not ConnectingCavity2 Is Nothing Then
                    bIsSolidifyFeature = True
                    'solidify feature failure check
                    If ConnectingCavity2.GetErrorCode2(bIsSolidifyFeature) <> swFeatureError_e.swFeatureErrorNone Then
                        If bIsSolidifyFeature = False Then
                            Dim clsLayoutVar As New LayoutVariables(swApp, partDoc)
                            clsLayoutVar.ShiftCavityCenterPointToResolveFeatureError(ConnectingCavity2, LengthUnit)
                            clsLayoutVar = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        'End of solidify feature failure check

        'Restoring WELRITOCavity928  functionality
        If IsVirtualCavity = False Then
            ' Only non-virtual cavities are recoloured: the new cavity and each connected cavity
            ' that exists.
            Try
                Dim clsColor As New Coloring(swApp, partDoc, LengthUnit)
                clsColor.ColorCavityWithCavityObject(ConnectingCavity, "", Nothing, Nothing, True)

                If Not ConnectingCavity1 Is Nothing Then
                    clsColor.ColorCavityWithCavityObject(ConnectingCavity1, "", Nothing, Nothing, True)
                End If
                If Not ConnectingCavity2 Is Nothing Then
                    clsColor.ColorCavityWithCavityObject(ConnectingCavity2, "", Nothing, Nothing, True)
                End If
                clsColor = Nothing
            Catch ex As Exception

            End Try
        End If

        ' Batch mode is undone in the reverse order from how it was set, which brings back the
        ' feature tree, graphics and normal add behaviour.
        partDoc.FeatureManager.EnableFeatureTree = True
        partDoc.FeatureManager.EnableFeatureTreeWindow = True
        partDoc.ActiveView.EnableGraphicsUpdate = True

        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)

        partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
        ' Cancel becomes True only on this full path. Every earlier exit leaves it as the caller
        ' passed it.
        Cancel = True

        ' The last intersection points and the wrapper are released because they are no longer
        ' needed.
        dCavity1intersecPt1 = Nothing
        dCavity1intersecPt2 = Nothing
        ConnectingCavityCavDataConn = Nothing

    End Sub
#End Region

End Class
