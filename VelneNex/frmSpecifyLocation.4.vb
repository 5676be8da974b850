' Sets a new cavity's drill diameter and depth so it meets up to two chosen existing cavities, and
' lengthens or shortens those cavities where the axes cross or pass at an offset. UpdateCavities
' reads the form controls and shared form state, such as the final diameter and depth, axes, start
' points, distances to center and EE deltas. It measures each connection geometrically, then
' writes depths, net names, port types, flows and a rank back to the cavity data objects. Cavity 1
' is handled before cavity 2, and the second measurement uses any depth the first one set.
' GetMinimumCavityDepth gives the floor used to clamp the new depth and any shortened existing
' depth.
Imports SWCommands = SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions
Imports VESTCavityStructure980
Imports VESTDatabaseUtility980
Imports VESTEmbossText980
Imports VESTVirtualFeature980.clsVirtualCavity
Imports VESTReadCavityBase
Imports System.Math
Imports TeltaTo980
Imports VESTMDToolsSettings980.modGlobal.UserDefinitions
Imports VESTCavityGraphics980
Imports VESTColorCavity980

Partial Public Class frmSpecifyLocation
    Inherits Form

    ''' <summary>
    ''' Updates the Cavity related parameters as per current settings.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateCavities()
        Dim oCav1CP As MathPoint
        Dim oCav2CP As MathPoint
        Dim dOldOffset1 As Double
        Dim dOldOffset2 As Double
        Dim dNewDrillDia As Double
        ' Candidate depth for the new cavity along its own axis. Each connection block may propose
        ' one, and it is reset to zero between the blocks so each block's proposal is judged
        ' alone.
        Dim dIncreasedDistance As Double
        Dim dIntersectAngle1 As Double
        Dim dIntersectAngle2 As Double
        ' Set when an existing cavity already drills past the new one by more than half its own
        ' diameter; such a cavity is then skipped by the EE shortening step below.
        Dim bIncreaseCav1Depth As Boolean = False
        Dim bIncreaseCav2Depth As Boolean = False
        Dim dMinHeight As Double
        Dim oConnectCav1Data As VESTReadCavityData980.Extensions.classes.CavityData
        Dim oConnectCav2Data As VESTReadCavityData980.Extensions.classes.CavityData
        ' Filled by GetNewCavityRank together with sFlowType; if that call throws it stays 0,
        ' which skips the flow defaults for the connected ports.
        Dim dFinal_Port_Flow As Double
        Dim sFlowType As String
        Dim iRank As Integer

        ' Text that evaluates to 0 leaves dFinalDia at its previous value.
        If evaluateCircleDia(txtDrillDiameter.Text) <> 0 Then
            dFinalDia = evaluateCircleDia(txtDrillDiameter.Text)
        End If

        ' Scaled by UnitConverter, the same factor applied to the drill dimensions read from
        ' cavity data below, so the comparisons in this routine share one unit.
        dNewDrillDia = dFinalDia * UnitConverter

        ' Without a positive depth there is no axis segment to intersect, so nothing is changed.
        If dFinalDepth > 0 Then
            If ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
                Dim dDistanceBetnCav1 As Double
                Dim oIntersectionPnt1 As MathPoint
                Dim oIntersectionPnt2 As MathPoint
                Dim oNewCenterPt As MathPoint
                Dim oNewCenterPt1 As MathPoint
                ' End of the new drill: start point plus dFinalDepth times each axis component.
                ' The next point does the same for cavity 1 with its current depth, giving two
                ' axis segments.
                oNewCenterPt = CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0)), oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1)), oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2)))
                oNewCenterPt1 = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + (dCavity1Depth * oCav1Axis.ArrayData(0)), oCav1CPt.ArrayData(1) + (dCavity1Depth * oCav1Axis.ArrayData(1)), oCav1CPt.ArrayData(2) + (dCavity1Depth * oCav1Axis.ArrayData(2)))
                ' The intersection returns one point on each segment. Their separation is the
                ' offset between the axes, and the distance from oCav1CPt to oIntersectionPnt2
                ' becomes dCavity1Depth.
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, oNewCenterPt, oCav1CPt, oNewCenterPt1, oIntersectionPnt1, oIntersectionPnt2, dIntersectAngle1, dIntersectAngle2)
                dDistanceBetnCav1 = GetDistanceBetweenPoints(oIntersectionPnt1, oIntersectionPnt2)
                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oIntersectionPnt2)
                oConnectCav1Data = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                ' If the existing cavity cannot be read, the routine stops before any cavity data
                ' is written.
                If oConnectCav1Data.PrepareCavityForRead = False Then Exit Sub
                ' Rounded to five decimals, so an offset such as 0.000004 counts as a true
                ' intersection.
                If Round(Abs(dDistanceBetnCav1), 5) = 0 Then
                    If Cav1isBottomPort = True Then
                        If chkEEDepthOpt.Checked = True Then
                            ' Example: existing depth 20 and drill diameter 8 (after
                            ' UnitConverter) against a meeting depth of 15 gives 20 > 15 + 4 +
                            ' 0.00001. The existing hole already runs past the far wall of the new
                            ' one and is flagged.
                            If CDouble(oConnectCav1Data.GetDrillDepth) * UnitConverter > dCavity1Depth + ((CDouble(oConnectCav1Data.GetDrillDia) * UnitConverter) * 0.5) + 0.00001 Then
                                bIncreaseCav1Depth = True
                                ' oCavityStruct still holds the diameter from before the new value
                                ' is written back later in this routine. When the existing drill
                                ' is at least as wide, both EE deltas are cleared and the new
                                ' cavity ends exactly at the center distance; otherwise it goes
                                ' deltaDepthEE further.
                                If CDouble(oConnectCav1Data.GetDrillDia) >= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                    deltaDepthEE = 0
                                    dIncreasedDistance = Cav1DistanceToCenter
                                Else
                                    dIncreasedDistance = Cav1DistanceToCenter + deltaDepthEE * UnitConverter
                                End If

                                If CDouble(oConnectCav1Data.GetDrillDia) <= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                End If
                            End If
                        ElseIf ConnectingCavity2 IsNot Nothing And Cav2DistanceToCenter > Cav1DistanceToCenter And CDouble(oConnectCav1Data.GetDrillDia) <= CDouble(oCavityStruct.GetDrillDia) Then
                            deltaDepthEE1 = 0
                        Else
                            dIncreasedDistance = Cav1DistanceToCenter + deltaDepthEE * UnitConverter
                            dCavity1Depth = dCavity1Depth + deltaDepthEE1 * UnitConverter
                        End If
                    Else
                        ' Side-port case. Diameters within 8% of the existing one count as
                        ' matching. For example, 10 against 10.5 gives |10 - 10.5| = 0.5 < 0.84,
                        ' so both cavities are extended by a tenth of the new diameter, 1.0 before
                        ' UnitConverter.
                        If Math.Abs(evaluateCircleDia(oCavityStruct.GetDrillDia()) - evaluateCircleDia(oConnectCav1Data.GetDrillDia())) < 0.08 * evaluateCircleDia(oConnectCav1Data.GetDrillDia()) Then
                            dIncreasedDistance = Cav1DistanceToCenter + (0.1 * evaluateCircleDia(oCavityStruct.GetDrillDia()) * UnitConverter)
                            dCavity1Depth = dCavity1Depth + (0.1 * evaluateCircleDia(oCavityStruct.GetDrillDia()) * UnitConverter)
                            ' For an exit or plenum port the extension of cavity 1 is taken back:
                            ' with the numbers above its depth goes +1 then -1, and the new cavity
                            ' stops at the center distance. A beaded existing cavity is refused
                            ' with a message. Any other port type keeps both extensions.
                            Select Case oConnectCav1Data.GetPortType(oConnectCav1Data.GetPortNumberForNet(sFinalNetName, swApp))
                                Case "Exit Only", "Exit only", "Plenum"
                                    'Cases for exit end with plug
                                    If oConnectCav1Data.Beaded = True Then
                                        'Error Msg  description :-To connect selected cavity with existing the Plenum end plenum diameter should be less than exit end diameter.
                                        MsgBox("To connect selected cavity with existing the Plenum end plenum diameter should be less than exit end diameter.", MsgBoxStyle.Critical, "MDTools")
                                        Exit Sub
                                    End If
                                    dIncreasedDistance = Cav1DistanceToCenter
                                    dCavity1Depth = dCavity1Depth - (0.1 * evaluateCircleDia(oCavityStruct.GetDrillDia()) * UnitConverter)
                            End Select
                        End If
                    End If
                Else
                    ' Axes that miss each other by more than dMaxOffset1 cannot be joined.
                    If dDistanceBetnCav1 > dMaxOffset1 Then
                        MsgBox(resManager.GetString("CannotConnectSelectedCavities"), MsgBoxStyle.Critical, "MDTools")
                        Exit Sub
                    Else
                        ' The offset calculation runs twice. The first call has the new drill
                        ' diameter leading, and its result is added to the new cavity's distance.
                        ' The second call swaps the diameters, and its result is added to cavity
                        ' 1's depth. dOldOffset1 carries each result and is overwritten by the
                        ' second call. The EE variant also takes the tip depth of the cavity being
                        ' extended.
                        If chkEEDepthOpt.Checked = True Then
                            frmConnectCavities.CalCulateOffsetDepthEE(dOldOffset1, dDistanceBetnCav1, dNewDrillDia, Cav1CavityDiaAtPort, TipDepth(oCavityStruct) * UnitConverter)
                        Else
                            CalCulateOffsetDepth(dOldOffset1, dDistanceBetnCav1, dNewDrillDia, Cav1CavityDiaAtPort)
                        End If

                        dIncreasedDistance = Cav1DistanceToCenter + dOldOffset1

                        If chkEEDepthOpt.Checked = True Then
                            frmConnectCavities.CalCulateOffsetDepthEE(dOldOffset1, dDistanceBetnCav1, Cav1CavityDiaAtPort, dNewDrillDia, TipDepth(oConnectCav1Data) * UnitConverter)
                        Else
                            CalCulateOffsetDepth(dOldOffset1, dDistanceBetnCav1, Cav1CavityDiaAtPort, dNewDrillDia)
                        End If

                        dCavity1Depth = dCavity1Depth + dOldOffset1

                        ' Same overrun test as in the intersecting case, applied after the offset
                        ' extension.
                        If chkEEDepthOpt.Checked = True Then
                            If CDouble(oConnectCav1Data.GetDrillDepth) * UnitConverter > dCavity1Depth + ((CDouble(oConnectCav1Data.GetDrillDia) * UnitConverter) * 0.5) + 0.00001 Then
                                bIncreaseCav1Depth = True
                            End If
                        End If
                    End If
                End If
            End If
            ' Only the cavity farther from the center decides the new cavity's depth. A zero
            ' candidate, from a branch that proposed none, leaves dFinalDepth as it was.
            If Cav1DistanceToCenter > Cav2DistanceToCenter And dIncreasedDistance > 0 Then dFinalDepth = dIncreasedDistance
            ' Cleared so a value left by cavity 1 cannot be applied by the cavity 2 test.
            dIncreasedDistance = 0
            If ConnectingCavity2 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then
                Dim dDistanceBetnCav2 As Double
                Dim oIntersectionPnt1 As MathPoint
                Dim oIntersectionPnt2 As MathPoint
                Dim oNewCenterPt As MathPoint
                Dim oNewCenterPt1 As MathPoint
                ' Uses dFinalDepth as possibly lengthened by the cavity 1 block.
                oNewCenterPt = CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0)), oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1)), oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2)))
                oNewCenterPt1 = CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + (dCavity2Depth * oCav2Axis.ArrayData(0)), oCav2CPt.ArrayData(1) + (dCavity2Depth * oCav2Axis.ArrayData(1)), oCav2CPt.ArrayData(2) + (dCavity2Depth * oCav2Axis.ArrayData(2)))
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, oNewCenterPt, oCav2CPt, oNewCenterPt1, oIntersectionPnt1, oIntersectionPnt2, dIntersectAngle1, dIntersectAngle2)
                dDistanceBetnCav2 = GetDistanceBetweenPoints(oIntersectionPnt1, oIntersectionPnt2)
                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oIntersectionPnt2)
                oConnectCav2Data = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                If oConnectCav2Data.PrepareCavityForRead = False Then Exit Sub
                If Round(Abs(dDistanceBetnCav2), 5) = 0 Then
                    If Cav2isBottomPort = True Then
                        If chkEEDepthOpt.Checked = True Then
                            If CDouble(oConnectCav2Data.GetDrillDepth) * UnitConverter > dCavity2Depth + ((CDouble(oConnectCav2Data.GetDrillDia) * UnitConverter) * 0.5) + 0.00001 Then
                                bIncreaseCav2Depth = True
                                If CDouble(oConnectCav2Data.GetDrillDia) >= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                    deltaDepthEE = 0
                                    dIncreasedDistance = Cav2DistanceToCenter
                                Else
                                    dIncreasedDistance = Cav2DistanceToCenter + deltaDepthEE * UnitConverter
                                End If
                                If CDouble(oConnectCav2Data.GetDrillDia) <= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                End If
                            End If
                        ElseIf Cav1DistanceToCenter > Cav2DistanceToCenter And CDouble(oConnectCav2Data.GetDrillDia) <= CDouble(oCavityStruct.GetDrillDia) Then
                            deltaDepthEE2 = 0
                        Else
                            dCavity2Depth = dCavity2Depth + deltaDepthEE2 * UnitConverter
                        End If
                    Else
                        ' Same 8% match and tenth-of-diameter extension as for cavity 1; inlet
                        ' ports fall to Case Else and keep the extension.
                        If Math.Abs(evaluateCircleDia(oCavityStruct.GetDrillDia()) - evaluateCircleDia(oConnectCav2Data.GetDrillDia())) < (0.08 * evaluateCircleDia(oConnectCav2Data.GetDrillDia())) Then
                            dIncreasedDistance = Cav2DistanceToCenter + 0.1 * evaluateCircleDia(oCavityStruct.GetDrillDia) * UnitConverter
                            dCavity2Depth = dCavity2Depth + 0.1 * evaluateCircleDia(oCavityStruct.GetDrillDia) * UnitConverter
                            Select Case oConnectCav2Data.GetPortType(oConnectCav2Data.GetPortNumberForNet(sFinalNetName, swApp))
                                Case "Exit only", "Exit Only", "Plenum"
                                    'Cases for exit end with plug
                                    If oConnectCav2Data.Beaded = True Then
                                        'Error Msg  description :-To connect selected cavity with existing the Plenum end plenum diameter should be less than exit end diameter.
                                        MsgBox("To connect selected cavity with existing the Plenum end plenum diameter should be less than exit end diameter.", MsgBoxStyle.Critical, "MDTools")
                                        Exit Sub
                                    End If
                                    dIncreasedDistance = Cav2DistanceToCenter
                                    dCavity2Depth = dCavity2Depth - 0.1 * evaluateCircleDia(oCavityStruct.GetDrillDia) * UnitConverter
                                Case Else
                                    'Case for inlet ends.
                            End Select
                        End If
                    End If
                Else

                    ' Same offset limit and two-way offset calculation as for cavity 1, using
                    ' dMaxOffset2 and dOldOffset2.
                    If dDistanceBetnCav2 > dMaxOffset2 Then
                        MsgBox(resManager.GetString("CannotConnectSelectedCavities"), MsgBoxStyle.Critical, "MDTools")
                        Exit Sub
                    Else
                        If chkEEDepthOpt.Checked = True Then
                            frmConnectCavities.CalCulateOffsetDepthEE(dOldOffset2, dDistanceBetnCav2, dNewDrillDia, Cav2CavityDiaAtPort, TipDepth(oCavityStruct) * UnitConverter)
                        Else
                            CalCulateOffsetDepth(dOldOffset2, dDistanceBetnCav2, dNewDrillDia, Cav2CavityDiaAtPort)
                        End If

                        dIncreasedDistance = Cav2DistanceToCenter + dOldOffset2

                        If chkEEDepthOpt.Checked = True Then
                            frmConnectCavities.CalCulateOffsetDepthEE(dOldOffset2, dDistanceBetnCav2, Cav2CavityDiaAtPort, dNewDrillDia, TipDepth(oConnectCav2Data) * UnitConverter)
                        Else
                            CalCulateOffsetDepth(dOldOffset2, dDistanceBetnCav2, Cav2CavityDiaAtPort, dNewDrillDia)
                        End If


                        dCavity2Depth = dCavity2Depth + dOldOffset2
                        If chkEEDepthOpt.Checked = True Then
                            If CDouble(oConnectCav2Data.GetDrillDepth) * UnitConverter > dCavity2Depth + ((CDouble(oConnectCav2Data.GetDrillDia) * UnitConverter) * 0.5) + 0.00001 Then
                                bIncreaseCav2Depth = True
                            End If
                        End If
                    End If
                End If
            End If
            ' Applied only when cavity 2 is farther. With equal distances neither candidate is
            ' used.
            If Cav2DistanceToCenter > Cav1DistanceToCenter And dIncreasedDistance > 0 Then dFinalDepth = dIncreasedDistance
        Else
            Exit Sub
        End If

        ' The minimum comes from the cavity's own circle table and is converted to internal units.
        ' A depth below it is raised to 0.0001 past it.
        dMinHeight = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(oCavityStruct), LengthUnit)
        If dFinalDepth < dMinHeight Then dFinalDepth = dMinHeight + 0.0001

        ' When the diameter still equals the typed value, the text itself is stored, keeping the
        ' form the user entered; otherwise the numeric value is stored.
        If dFinalDia = evaluateCircleDia(txtDrillDiameter.Text) Then
            oCavityStruct.SetDrillDia(txtDrillDiameter.Text)
        Else
            oCavityStruct.SetDrillDia(dFinalDia)
        End If

        ' Fresh data objects replace the ones used for measuring, and all setters below act on
        ' these.
        If ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then

            oConnectCav1Data = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
        End If
        If ConnectingCavity2 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then
            oConnectCav2Data = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
        End If


        '-------Fix for CR 1435924 --iRank calculation changed------------------------
        iRank = 3
        ' Rank 3 is the default if the calculation throws. This first call runs before the ports
        ' are changed, so its flow value and flow type can drive the port updates. A missing port
        ' selection counts as port 1.
        Try
            iRank = GetNewCavityRank(oConnectCav1Data, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), oConnectCav2Data, IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), dFinal_Port_Flow, sFlowType)
        Catch ex As Exception
        End Try

        ' Every write-back to cavity 1, including net name, port type and flow, sits inside the
        ' bottom-port test.
        If ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            If Cav1isBottomPort Then
                If Cav1isBottomPort = True Then
                    ' An empty stored depth skips the depth update but not the net, type and flow
                    ' steps.
                    If oConnectCav1Data.GetDrillDepth <> "" Then
                        ' A deeper result always lengthens the cavity. It is rounded to
                        ' nDecimalDepth and passed through GetDrillDepthAccToPrecision with
                        ' dFinalDia and the drill's circle angle.
                        If dCavity1Depth > oUtil.ChangeValueInInternalUnit(oConnectCav1Data.GetDrillDepth, LengthUnit) Then
                            dCavity1Depth = oLayoutVariables.GetDrillDepthAccToPrecision(Round(oUtil.GetValueFromInternalUnit(dCavity1Depth, LengthUnit), nDecimalDepth), dFinalDia, oConnectCav1Data.GetCircleAngle(oConnectCav1Data.GetDrillIndex()), nDecimalDepth)
                            'Setting the fullbore depth when user wants the exact depth matching after connecting the cavities.
                            If oLayoutVariables.IsFullBoreDepth Then dCavity1Depth = Round(dCavity1Depth, nDecimalDepth)
                            oConnectCav1Data.SetDrillDepth(dCavity1Depth)
                        Else
                            ' A shallower result shortens the cavity only with the EE depth option
                            ' and when the hole did not already run past the new cavity. The depth
                            ' is first kept above the cavity's own minimum depth.
                            If chkEEDepthOpt.Checked = True And bIncreaseCav1Depth = False Then
                                dMinHeight = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(oConnectCav1Data), LengthUnit)
                                If dCavity1Depth < dMinHeight Then dCavity1Depth = dMinHeight + 0.0001 ' set the height slightly above the tip of the drill.

                                dCavity1Depth = oLayoutVariables.GetDrillDepthAccToPrecision(Round(oUtil.GetValueFromInternalUnit(dCavity1Depth, LengthUnit), nDecimalDepth), dFinalDia, oConnectCav1Data.GetCircleAngle(oConnectCav1Data.GetDrillIndex()), nDecimalDepth)
                                'Setting the fullbore depth when user wants the exact depth matching after connecting the cavities.
                                If oLayoutVariables.IsFullBoreDepth Then dCavity1Depth = Round(dCavity1Depth, nDecimalDepth)
                                oConnectCav1Data.SetDrillDepth(dCavity1Depth)
                            End If
                        End If
                    End If
                    ' Joins the chosen port to the new cavity's net. The port type is replaced
                    ' only when ValidationForNetTypeOnConnect accepts the flow type.
                    oConnectCav1Data.SetPortNetName(ComboConnectingCavity1Port.Text, sFinalNetName)
                    If ValidationForNetTypeOnConnect(oConnectCav1Data.GetPortType(ComboConnectingCavity1Port.SelectedItem), sFlowType) Then
                        oConnectCav1Data.SetPortType(ComboConnectingCavity1Port.Text, sFlowType)
                    End If
                    'Adding the Port flow for the added ports default to the Max port flow if the Port flow is not given by the user.
                    If dFinal_Port_Flow > 0.0 Then
                        If Not oConnectCav1Data Is Nothing Then
                            If oConnectCav1Data.GetPortFlow(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem)) <= 0 Then
                                oConnectCav1Data.SetPortFlow(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), dFinal_Port_Flow)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If ConnectingCavity2 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then
            If Cav2isBottomPort Then
                If Cav2isBottomPort = True Then
                    If oConnectCav2Data.GetDrillDepth <> "" Then
                        If dCavity2Depth > oUtil.ChangeValueInInternalUnit(oConnectCav2Data.GetDrillDepth, LengthUnit) Then
                            dCavity2Depth = oLayoutVariables.GetDrillDepthAccToPrecision(Round(oUtil.GetValueFromInternalUnit(dCavity2Depth, LengthUnit), nDecimalDepth), dFinalDia, oConnectCav2Data.GetCircleAngle(oConnectCav2Data.GetDrillIndex()), nDecimalDepth)
                            'Setting the fullbore depth when user wants the exact depth matching after connecting the cavities.
                            If oLayoutVariables.IsFullBoreDepth Then dCavity2Depth = Round(dCavity2Depth, nDecimalDepth)
                            oConnectCav2Data.SetDrillDepth(dCavity2Depth)
                        Else
                            If chkEEDepthOpt.Checked = True And bIncreaseCav2Depth = False Then
                                dMinHeight = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(oConnectCav2Data), LengthUnit)
                                If dCavity2Depth < dMinHeight Then dCavity2Depth = dMinHeight + 0.0001 ' set the height slightly above the tip of the drill.

                                ' Here the precision step is given cavity 2's own drill diameter
                                ' rather than dFinalDia.
                                dCavity2Depth = oLayoutVariables.GetDrillDepthAccToPrecision(Round(oUtil.GetValueFromInternalUnit(dCavity2Depth, LengthUnit), nDecimalDepth), oConnectCav2Data.GetDrillDia(), oConnectCav2Data.GetCircleAngle(oConnectCav2Data.GetDrillIndex()), nDecimalDepth)
                                'Setting the fullbore depth when user wants the exact depth matching after connecting the cavities.
                                If oLayoutVariables.IsFullBoreDepth Then dCavity2Depth = Round(dCavity2Depth, nDecimalDepth)
                                oConnectCav2Data.SetDrillDepth(dCavity2Depth)
                            End If
                        End If
                    End If
                    oConnectCav2Data.SetPortNetName(ComboConnectingCavity2Port.Text, sFinalNetName)
                    If ValidationForNetTypeOnConnect(oConnectCav2Data.GetPortType(ComboConnectingCavity2Port.SelectedItem), sFlowType) Then
                        oConnectCav2Data.SetPortType(ComboConnectingCavity2Port.Text, sFlowType)
                    End If

                    'Adding the Port flow for the added ports default to the Max port flow if the Port flow is not given by the user.
                    If dFinal_Port_Flow > 0.0 Then
                        If Not oConnectCav2Data Is Nothing Then
                            If oConnectCav2Data.GetPortFlow(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem)) <= 0 Then
                                oConnectCav2Data.SetPortFlow(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), dFinal_Port_Flow)
                            End If
                        End If
                    End If
                End If
            End If


        End If

        '-------Fix for CR 1435924 --iRank calculation changed------------------------
        Try
            ' Recomputed now that the connected ports carry the new net, type and flow. If it
            ' throws, the earlier rank is kept.
            iRank = GetNewCavityRank(oConnectCav1Data, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), oConnectCav2Data, IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), dFinal_Port_Flow, sFlowType)
        Catch ex As Exception
        End Try

        ' The rank goes on port 1 of the new cavity.
        oCavityStruct.SetPortRank(1, iRank)

        'Connection can only be done with Orifice cavity side port.
        'Hence higher flow value should always be for this cavity.
        'This code will shoot up the port flow value for this cavity if port flow is not already set .
        'Ref code in this module for Cav* port is insufficient as that is ever executed for ConnectCavities command.
        Try
            ' With the EE depth option the flow is always overwritten; otherwise only an unset
            ' flow is filled. The type changes only with the EE diameter option. Errors here are
            ' swallowed.
            If (chkEEDepthOpt.Checked = True) Or (Not oCavityStruct.GetPortFlow(1) > 0) Then
                oCavityStruct.SetPortFlow(1, dFinal_Port_Flow)
                If chkEEDiaOpt.Checked = True Then
                    oCavityStruct.SetPortType(1, sFlowType)
                End If
            End If
        Catch ex As Exception
        End Try

        'If cavity is virtual then call update
        If Not oConnectCav1Data Is Nothing Then
            ' invokeCavityToUpdate is raised only for the duration of Update(True) on virtual or
            ' advanced-hole cavities.
            If (IsVirtualCavity Or oConnectCav1Data.IsAdvanceHoleCavity) And Not oConnectCav1Data Is Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
                invokeCavityToUpdate = True
                oConnectCav1Data.Update(True)
                invokeCavityToUpdate = False
            End If
        End If

        If Not oConnectCav2Data Is Nothing Then
            If (IsVirtualCavity Or oConnectCav2Data.IsAdvanceHoleCavity) And Not oConnectCav2Data Is Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then
                invokeCavityToUpdate = True
                oConnectCav2Data.Update(True)
                invokeCavityToUpdate = False
            End If
        End If

        oConnectCav1Data = Nothing
        oConnectCav2Data = Nothing
        Try
            ' Coloring is skipped for virtual cavities and when cavity 1 is an AdvHoleWzd feature,
            ' compared case-insensitively. That test on cavity 1 also decides whether cavity 2 is
            ' colored. Coloring errors are swallowed.
            If Not IsVirtualCavity AndAlso (ConnectingCavity1 Is Nothing OrElse ConnectingCavity1.GetTypeName().ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant) Then
                Dim oColorCavity As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                If ConnectingCavity1 IsNot Nothing Then
                    oColorCavity.ColorCavityWithCavityObject(ConnectingCavity1, "", Nothing, Nothing, True)
                End If
                If ConnectingCavity2 IsNot Nothing Then
                    oColorCavity.ColorCavityWithCavityObject(ConnectingCavity2, "", Nothing, Nothing, True)
                End If
                oColorCavity = Nothing
            End If
        Catch ex As Exception
            'This catch block has been added to list exaption from color cavity.
        End Try
        oCav1CP = Nothing
        oCav2CP = Nothing
        oConnectCav1Data = Nothing
        oConnectCav2Data = Nothing
    End Sub

    ''' <summary>
    ''' Sums circle depths from the cavity's table and adds a cone height tapering to the slot-12
    ''' diameter. Returns 0 when slot 12 has no diameter. Values are parsed through
    ''' evaluateCircleDia.
    ''' </summary>
    Private Function GetMinimumCavityDepth(ByVal oCavData As VESTCavityStructure980.CCavityStructure) As Double
        Dim iSlotIndex As Short

        If oCavData.GetCircleDia(12) = "" Then Return 0

        ' Scans down from slot 11 to the last slot with a diameter. The loop stops only on a
        ' populated slot, so one must exist at index 11 or below.
        iSlotIndex = 11
        Do While oCavData.GetCircleDia(iSlotIndex) = ""
            iSlotIndex = iSlotIndex - 1
        Loop
        ' For a slot above 0, that slot's depth and slot 0's depth are summed; slot 0 alone uses
        ' only its own depth.
        If iSlotIndex <> 0 Then
            ' An angle of 90 degrees adds nothing; otherwise (diameter difference) / (2 * tan
            ' angle) is added, with the angle converted from degrees. Example: slot diameter 10,
            ' slot-12 diameter 4 and angle 60 give 6 / (2 * 1.732) = 1.732.
            If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(iSlotIndex)) - 90) Then
                Return evaluateCircleDia(oCavData.GetCircleDepth(iSlotIndex)) + evaluateCircleDia(oCavData.GetCircleDepth(0))
            Else
                Return evaluateCircleDia(oCavData.GetCircleDepth(iSlotIndex)) + evaluateCircleDia(oCavData.GetCircleDepth(0)) + ((evaluateCircleDia(oCavData.GetCircleDia(iSlotIndex)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(iSlotIndex)) * Math.PI / 180)))
            End If
        Else
            ' Same cone rule applied to slot 0 alone.
            If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(iSlotIndex)) - 90) Then
                Return evaluateCircleDia(oCavData.GetCircleDepth(iSlotIndex))
            Else
                Return evaluateCircleDia(oCavData.GetCircleDepth(iSlotIndex)) + ((evaluateCircleDia(oCavData.GetCircleDia(iSlotIndex)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(iSlotIndex)) * Math.PI / 180)))
            End If
        End If


    End Function
End Class
