' Handles the OK button of the add-drill dialog: it validates the diameter, angle and depth
' entered for a new drill step, then inserts that drill into the selected cavity and rebuilds the
' cavity in the part. The handler writes the machining rows back to oCavData and records a drill
' operation there. It copies the cavity into a CCavityStructure, shifts circle slots so the new
' drill sits in the right place, and corrects the depth when it is measured to the tip. Footprint
' siblings, advanced-hole features, undercut equations, undo recording for virtual cavities and
' drawing change identifiers are then handled in that order before the form closes. Option Strict
' Off is what allows the late-bound add-in call at the end.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports VestLocalization.Localizer
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980
Imports VESTColorCavity980

Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each check below ends in the same way when it fails: it shows a message, keeps the dialog
    ''' visible, focuses the faulty box and exits before anything is written. So a rejected entry
    ''' leaves oCavData and the part untouched. Past the checks, the order matters: machining rows
    ''' are stored first, then the operation is added, then the structure is rebuilt and applied.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim i As Short
        Dim drillgiv, drillinternal As Double

        ' Circle slot index that the new drill operation is recorded against in oCavData; it is
        ' chosen by the same cases that later place the drill circle in oCavityStruct.
        Dim ToStep As Integer

        If Trim(TextDia.Text) = "" Then
            MsgBox(resManager.GetString("PleaseEnterTheDrillDiameter"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        ' Text that is not a plain number is still accepted if evaluateCircleDia can turn it into
        ' a nonzero value, so diameters given in any form that function understands get through
        ' this check.
        If Not IsNumeric(TextDia.Text) Then
            If evaluateCircleDia(TextDia.Text) = 0 Then
                MsgBox(resManager.GetString("PleaseEnterTheNumericValue"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                TextDia.Focus()
                Exit Sub
            End If
        End If
        If evaluateCircleDia(TextDia.Text) <= 0 Then
            MsgBox(resManager.GetString("DrillDiameterShouldBeGreaterThan"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        ' The angle must lie in the half-open range (0, 90]: an entry of 90 passes, and 0 or a
        ' negative value is rejected. Text that is not numeric gets a separate message naming the
        ' same range.
        If IsNumeric(TextAngle.Text) Then
            drillAngle = CDbl(TextAngle.Text)
            If drillAngle > 90 Or drillAngle <= 0 Then
                MsgBox(resManager.GetString("DrillAngleShouldBeInTheRangeOf") & " (" & resManager.GetString("A1") & " - " & resManager.GetString("AAS") & " " & resManager.GetString("A90") & ").", MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                TextAngle.Focus()
                Exit Sub
            End If
        Else
            MsgBox(resManager.GetString("DrillAngleShouldBeNumericValueInTheRangeOf") & " (" & resManager.GetString("A1") & " - " & resManager.GetString("AAS") & " " & resManager.GetString("A90") & ").", MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextAngle.Focus()
            Exit Sub
        End If
        drillgiv = evaluateCircleDia(TextDia.Text)
        ' A drill whose diameter equals the current last circle's diameter is refused, and the
        ' message names that step number (lastCircle) so the user knows which step clashes.
        If drillgiv = lastCircleDia Then
            MsgBox(resManager.GetString("NewDrillDiameterIsSameAsStep") & lastCircle & " " & resManager.GetString("Diameter1") & vbCrLf & resManager.GetString("PleaseEnterDifferentDrillDiameter"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        If drillgiv = 0 Then
            MsgBox(resManager.GetString("DrillDiameterShouldBeGreaterThan"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        ' The upper diameter bound is inclusive only when Label6 shows "<=". For example, with
        ' MaxDrillDia = 10, an entry of 10 passes under "<=" and is rejected otherwise. A
        ' MaxDrillDia of 0 is not read as "no limit": it rejects every entry.
        If MaxDrillDia <> 0 Then
            If Not (drillgiv < MaxDrillDia Or (drillgiv = MaxDrillDia And Label6.Text = "<=")) Then
                MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & Math.Round(MaxDrillDia, 3) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                TextDia.Focus()
                Exit Sub
            End If
        Else
            MsgBox(resManager.GetString("DrillDiameterShouldBeGreaterThan"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        ' Depth limits are exclusive and are skipped when their bound is 0. They test the
        ' class-level drillDepth rather than TextDepth. The message rounds the bound to 3 decimals
        ' for depth-to-tip and to 5 decimals otherwise.
        If MaxDrillDepth <> 0 Then
            If Not (drillDepth < MaxDrillDepth) Then
                If DepthToTip Then
                    MsgBox(resManager.GetString("DrillDepthShouldBeLessThan") & Math.Round(MaxDrillDepth, 3) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                Else
                    MsgBox(resManager.GetString("DrillDepthShouldBeLessThan") & Math.Round(MaxDrillDepth, 5) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                End If
                Me.Visible = True
                TextDepth.Focus()
                Exit Sub
            End If
        End If
        If MinDrillDepth <> 0 Then
            If Not (drillDepth > MinDrillDepth) Then
                If DepthToTip Then
                    MsgBox(resManager.GetString("DrillDepthShouldBeGreaterThan") & Math.Round(MinDrillDepth, 3) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                Else
                    MsgBox(resManager.GetString("DrillDepthShouldBeGreaterThan") & Math.Round(MinDrillDepth, 5) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                End If
                Me.Visible = True
                TextDepth.Focus()
                Exit Sub
            End If
        End If
        ' Depth and diameter are each capped below 10000 in internal units. The message converts
        ' that cap back into the user's LengthUnit so it reads in familiar units.
        If oUtil.ChangeValueInInternalUnit(drillDepth, LengthUnit) >= 10000 Then
            If DepthToTip Then
                MsgBox(resManager.GetString("DrillDepthShouldBeLessThan") & Math.Round(oUtil.GetValueFromInternalUnit(10000, LengthUnit), 3) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            Else
                MsgBox(resManager.GetString("DrillDepthShouldBeLessThan") & Math.Round(oUtil.GetValueFromInternalUnit(10000, LengthUnit), 5) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            End If
            Me.Visible = True
            TextDepth.Focus()
            Exit Sub
        End If
        If oUtil.ChangeValueInInternalUnit(drillgiv, LengthUnit) >= 10000 Then
            MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & Math.Round(oUtil.GetValueFromInternalUnit(10000, LengthUnit), 3) & ".", MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If

        ' Both buttons are disabled from here on so a second click cannot start another insertion
        ' while the model is being changed; the form closes at the end rather than re-enabling
        ' them.
        cmdOK.Enabled = False
        cmdCancel.Enabled = False

        ' Only cases 1 to 6 exist, so at most six grid rows are copied into oCavData however large
        ' TotalNumberOfOperations is; a value of i above 6 simply matches nothing.
        For i = 1 To TotalNumberOfOperations + 1

            Select Case i
                Case 1
                    oCavData.SetMachineDepth(1, txtMachineDepth1.Text)
                    oCavData.SetMachineDia(1, txtMachineDia1.Text)
                    oCavData.SetMachineOperation(1, txtMachineOperation1.Text)
                    oCavData.SetMachineTool(1, txtMachineTool1.Text)
                Case 2
                    oCavData.SetMachineDepth(2, txtMachineDepth2.Text)
                    oCavData.SetMachineDia(2, txtMachineDia2.Text)
                    oCavData.SetMachineOperation(2, txtMachineOperation2.Text)
                    oCavData.SetMachineTool(2, txtMachineTool2.Text)
                Case 3
                    oCavData.SetMachineDepth(3, txtMachineDepth3.Text)
                    oCavData.SetMachineDia(3, txtMachineDia3.Text)
                    oCavData.SetMachineOperation(3, txtMachineOperation3.Text)
                    oCavData.SetMachineTool(3, txtMachineTool3.Text)
                Case 4
                    oCavData.SetMachineDepth(4, txtMachineDepth4.Text)
                    oCavData.SetMachineDia(4, txtMachineDia4.Text)
                    oCavData.SetMachineOperation(4, txtMachineOperation4.Text)
                    oCavData.SetMachineTool(4, txtMachineTool4.Text)
                Case 5
                    oCavData.SetMachineDepth(5, txtMachineDepth5.Text)
                    oCavData.SetMachineDia(5, txtMachineDia5.Text)
                    oCavData.SetMachineOperation(5, txtMachineOperation5.Text)
                    oCavData.SetMachineTool(5, txtMachineTool5.Text)
                Case 6
                    oCavData.SetMachineDepth(6, txtMachineDepth6.Text)
                    oCavData.SetMachineDia(6, txtMachineDia6.Text)
                    oCavData.SetMachineOperation(6, txtMachineOperation6.Text)
                    oCavData.SetMachineTool(6, txtMachineTool6.Text)
            End Select
        Next
        ' The row selected by the position option is then overwritten with the separate TextMS*
        ' fields. Slot 7 can be written only through this path, since the loop above never reaches
        ' it.
        If optPosition1.Checked Then
            oCavData.SetMachineDepth(1, TextMSDepth.Text)
            oCavData.SetMachineDia(1, TextMSDia.Text)
            oCavData.SetMachineOperation(1, TextMSOperation.Text)
            oCavData.SetMachineTool(1, TextMSToolName.Text)
        ElseIf optPosition2.Checked Then
            oCavData.SetMachineDepth(2, TextMSDepth.Text)
            oCavData.SetMachineDia(2, TextMSDia.Text)
            oCavData.SetMachineOperation(2, TextMSOperation.Text)
            oCavData.SetMachineTool(2, TextMSToolName.Text)
        ElseIf optPosition3.Checked Then
            oCavData.SetMachineDepth(3, TextMSDepth.Text)
            oCavData.SetMachineDia(3, TextMSDia.Text)
            oCavData.SetMachineOperation(3, TextMSOperation.Text)
            oCavData.SetMachineTool(3, TextMSToolName.Text)
        ElseIf optPosition4.Checked Then
            oCavData.SetMachineDepth(4, TextMSDepth.Text)
            oCavData.SetMachineDia(4, TextMSDia.Text)
            oCavData.SetMachineOperation(4, TextMSOperation.Text)
            oCavData.SetMachineTool(4, TextMSToolName.Text)
        ElseIf optPosition5.Checked Then
            oCavData.SetMachineDepth(5, TextMSDepth.Text)
            oCavData.SetMachineDia(5, TextMSDia.Text)
            oCavData.SetMachineOperation(5, TextMSOperation.Text)
            oCavData.SetMachineTool(5, TextMSToolName.Text)
        ElseIf optPosition6.Checked Then
            oCavData.SetMachineDepth(6, TextMSDepth.Text)
            oCavData.SetMachineDia(6, TextMSDia.Text)
            oCavData.SetMachineOperation(6, TextMSOperation.Text)
            oCavData.SetMachineTool(6, TextMSToolName.Text)
        ElseIf optPosition7.Checked Then
            oCavData.SetMachineDepth(7, TextMSDepth.Text)
            oCavData.SetMachineDia(7, TextMSDia.Text)
            oCavData.SetMachineOperation(7, TextMSOperation.Text)
            oCavData.SetMachineTool(7, TextMSToolName.Text)
        End If
        ' ToStep picks the slot for the new operation. Example: with secondlastCircle = 3 and
        ' drillDia larger than lastCircleDia, the step is 4, just after the second-last circle.
        ' When drillDia is not larger, the step is lastCircle if secondlastCircle is nonzero, and
        ' 12 otherwise.
        If secondlastCircle <> 0 Then


            If drillDia > lastCircleDia Then

                ToStep = secondlastCircle + 1

            Else

                ToStep = lastCircle

            End If

        Else
            If lastCircle = 0 Then

                If drillDia > lastCircleDia Then
                    ToStep = secondlastCircle
                Else
                    ToStep = 12
                End If

            Else

                If drillDia > lastCircleDia Then
                    ToStep = secondlastCircle + 1
                Else
                    ToStep = 12
                End If
            End If

        End If


        ' Records a drill operation at ToStep. AddOperation receives True as its second argument,
        ' and this happens before the structure is copied from oCavData below.
        Dim oAddedOper As New CCavityStructure.AddedOperation
        oAddedOper.StepIndex = ToStep
        oAddedOper.OperationType = CCavityStructure.OpType.Drill
        oCavData.AddOperation(oAddedOper, True)

        Dim oCavityStruct As New CCavityStructure
        Dim ocstructs As New CCavityStructs
        Dim oCavstructWithoutFP As New CCavityStructs

        ' A standalone cavity and a footprint parent (CavityID equal to FootPrintID) copy with the
        ' third flag False; only a footprint child copies with it set to True.
        If oCavData.IsFootPrint = False Then
            CopyDataInStructureFromCavity(oCavData, oCavityStruct, False, False)
        ElseIf oCavData.CavityID = oCavData.FootPrintID Then
            CopyDataInStructureFromCavity(oCavData, oCavityStruct, False, False)

        Else
            CopyDataInStructureFromCavity(oCavData, oCavityStruct, True, False)
        End If

        ' The same case split as for ToStep places the drill's diameter, depth and angle into the
        ' circle slots of oCavityStruct, moving an existing circle out of the way when the drill
        ' goes before it.
        If secondlastCircle <> 0 Then

            If drillDia > lastCircleDia Then

                oCavityStruct.SetCircleDia((secondlastCircle + 1), drillDia)
                ' When written into a new slot after the second-last circle, the depth is stored
                ' relative to circle 0: drillDepth plus offsetDepth minus circle 0's depth.
                oCavityStruct.SetCircleDepth((secondlastCircle + 1), drillDepth + offsetDepth - oCavityStruct.GetCircleDepth(0))
                oCavityStruct.SetCircleAngle((secondlastCircle + 1), drillAngle)
            Else

                ' When the drill is not larger than the last circle, the old last circle first
                ' moves up to slot secondlastCircle+1 (its depth becomes relative to circle 0).
                ' The drill then takes over the lastCircle slot at drillDepth+offsetDepth.
                oCavityStruct.SetCircleDia((secondlastCircle + 1), oCavityStruct.GetCircleDia(lastCircle))
                oCavityStruct.SetCircleDepth((secondlastCircle + 1), oCavityStruct.GetCircleDepth(lastCircle) - oCavityStruct.GetCircleDepth(0))
                oCavityStruct.SetCircleAngle((secondlastCircle + 1), oCavityStruct.GetCircleAngle(lastCircle))

                oCavityStruct.SetCircleDia(lastCircle, drillDia)
                oCavityStruct.SetCircleDepth(lastCircle, drillDepth + offsetDepth)
                oCavityStruct.SetCircleAngle(lastCircle, drillAngle)
            End If
        Else

            If lastCircle = 0 Then


                ' With no last circle, a larger drill pushes the circle at secondlastCircle out to
                ' slot 12 and takes its place. A smaller drill goes straight into slot 12.
                If drillDia > lastCircleDia Then

                    oCavityStruct.SetCircleDia(12, oCavityStruct.GetCircleDia(secondlastCircle))
                    oCavityStruct.SetCircleDepth(12, oCavityStruct.GetCircleDepth(secondlastCircle))
                    oCavityStruct.SetCircleAngle(12, oCavityStruct.GetCircleAngle(secondlastCircle))

                    oCavityStruct.SetCircleDia(secondlastCircle, drillDia)
                    oCavityStruct.SetCircleDepth(secondlastCircle, drillDepth + offsetDepth)
                    oCavityStruct.SetCircleAngle(secondlastCircle, drillAngle)


                Else

                    oCavityStruct.SetCircleDia(12, drillDia)
                    oCavityStruct.SetCircleDepth(12, drillDepth + offsetDepth)
                    oCavityStruct.SetCircleAngle(12, drillAngle)
                End If


            Else

                ' With a last circle but no second-last one, secondlastCircle+1 is slot 1. A
                ' larger drill lands there; otherwise the last circle moves to slot 1 and the
                ' drill fills slot 12.
                If drillDia > lastCircleDia Then

                    oCavityStruct.SetCircleDia((secondlastCircle + 1), drillDia)
                    oCavityStruct.SetCircleDepth((secondlastCircle + 1), drillDepth + offsetDepth - oCavityStruct.GetCircleDepth(0))
                    oCavityStruct.SetCircleAngle((secondlastCircle + 1), drillAngle)
                Else

                    oCavityStruct.SetCircleDia((secondlastCircle + 1), oCavityStruct.GetCircleDia(lastCircle))
                    oCavityStruct.SetCircleDepth((secondlastCircle + 1), oCavityStruct.GetCircleDepth(lastCircle) - oCavityStruct.GetCircleDepth(0))
                    oCavityStruct.SetCircleAngle((secondlastCircle + 1), oCavityStruct.GetCircleAngle(lastCircle))

                    oCavityStruct.SetCircleDia(12, drillDia)
                    oCavityStruct.SetCircleDepth(12, drillDepth + offsetDepth)
                    oCavityStruct.SetCircleAngle(12, drillAngle)
                End If

            End If
        End If
        '''''Code added on August 12, 2010.
        '''''to calculate drill length and subtract it from depth if drill Depth is measured from depth to tip

        If depthToTipCheckBox.Checked = True Then

            Dim tipangle As Double
            Dim drillbase As Double
            Dim coneheight As Double
            getDrillData(drillbase, drillinternal, tipangle, oCavityStruct)

            ' Cone height is the drill radius times the cotangent of tipangle. Example: drillbase
            ' 10 and tipangle 45 give 5 × cos45/sin45 ≈ 5, and rounding to 4 decimals removes the
            ' floating-point noise so it stores as 5.
            coneheight = (drillbase / 2) * (Math.Cos(tipangle * (Math.PI / 180)) / Math.Sin(tipangle * (Math.PI / 180)))
            coneheight = Math.Round(coneheight, 4)


            ' For a sun cavity the offset distance is added back before subtracting the cone.
            ' Example: TextDepth 20 with cone 5 gives Circle12Depth "15" for a plain cavity.
            If oCavityStruct.IsSunCavity = True Then

                oCavityStruct.Circle12Depth = CStr(evaluateCircleDia(TextDepth.Text) + evaluateCircleDia(oCavityStruct.OffsetDistance) - coneheight)

            Else

                oCavityStruct.Circle12Depth = CStr(evaluateCircleDia(TextDepth.Text) - coneheight)

            End If

        End If

        ' Footprint parents keep their own structure for rebuilding, while ocstructs receives the
        ' footprint structures from PopulateFPDataNew. A footprint child instead rebuilds the
        ' whole footprint set.
        If oCavData.IsFootPrint = True Then
            If oCavData.CavityID = oCavData.FootPrintID Then
                PopulateFPDataNew(swApp, partDoc, oCavData, ocstructs, LengthUnit, False, False)
                If oCavData.IsAdvanceHoleCavity = True And oCavityStruct.CavityVersion >= 6 Then
                    oCavityStruct.FPEnvelopeAngle = oCavData.FPEnvelopeAngle
                End If
                oCavstructWithoutFP.Add(oCavityStruct, "")
            Else
                Dim PartialFPstructs As New CCavityStructs

                PopulateFPDataNew(swApp, partDoc, oCavData, PartialFPstructs, LengthUnit, False, False)
                ' The loop counter i is reused here. The sibling whose PortApplicationName matches
                ' this cavity is replaced by the edited oCavityStruct, stamped with the footprint
                ' ID; every other sibling is kept as read from the part.
                For i = 1 To PartialFPstructs.Count
                    If PartialFPstructs.Item(i).PortApplicationName = oCavData.PortApplicationName Then

                        oCavityStruct.FootPrintID = oCavData.FootPrintID

                        ocstructs.Add(oCavityStruct, "")
                        oCavstructWithoutFP.Add(oCavityStruct, "")
                    Else
                        ocstructs.Add(PartialFPstructs.Item(i), "")
                    End If
                Next
                ' After the siblings are collected, oCavityStruct is reloaded from the footprint
                ' parent cavity. CopyCavity therefore works from the parent, with the edited child
                ' carried inside ocstructs.
                oCavityStruct = Nothing
                oCavityStruct = New CCavityStructure
                Dim oFPParentFeat As Feature
                Dim oFPParentCavityData As CavityData
                oCavData.GetFootPrintParentCavity(oFPParentFeat)
                oFPParentCavityData = New CavityData(swApp, oFPParentFeat, partDoc, LengthUnit)

                If oFPParentCavityData.PrepareCavityForRead = True Then


                    CopyDataInStructureFromCavity(oFPParentCavityData, oCavityStruct, True, False)
                    If oCavData.IsAdvanceHoleCavity = False And oCavData.IsVirtual = False And oCavityStruct.CavityVersion >= 6 Then
                        oCavityStruct.FPEnvelopeAngle = oFPParentCavityData.FPEnvelopeAngle
                        oCavityStruct.FootPrintID = oFPParentCavityData.FootPrintID
                    End If
                    ' oPoint and oface are taken from the parent cavity and become the placement
                    ' point and face that CopyCavity uses below.
                    oFPParentCavityData.CavityCenterModelCord(oPoint)
                    oFPParentCavityData.GetCavityFace(oface)
                End If
                oFPParentCavityData = Nothing
                PartialFPstructs = Nothing
                oFPParentFeat = Nothing
            End If
        Else
            oCavstructWithoutFP.Add(oCavityStruct, "")
        End If
        ' Undo recording for a virtual cavity starts before any geometry changes, so everything up
        ' to FinishRecordingUndoObject2 below forms one undoable step.
        If oCavData.IsVirtual = True Then
            partDoc.Extension.StartRecordingUndoObject()
        End If
        IsVirtualCavity = oCavData.IsVirtual
        ' Ordinary cavities are rebuilt by CopyCavity from the structure set. Advanced-hole
        ' cavities instead have their existing hole feature edited in place, and only when at
        ' least one structure was collected.
        If oCavData.IsAdvanceHoleCavity = False Then
            CopyCavity(swApp, partDoc, oCav, oPoint, oface, LengthUnit, "", True, oCavityStruct, ocstructs, True)
        ElseIf oCavstructWithoutFP.Count > 0 Then

            Dim oOpHP As CavityByRevolution
            Dim aHoleStructs() As AdvancedHoleElementData
            Dim feat As Feature = oCavData.swFeature
            ' In the SolidWorks API, AccessSelections must be called on the feature data before
            ' ModifyDefinition can apply changes to it.
            Dim FD As AdvancedHoleFeatureData = feat.GetDefinition
            FD.AccessSelections(partDoc, Nothing)

            aHoleStructs = Nothing


            oOpHP = New CavityByRevolution(swApp, partDoc, LengthUnit)
            ' Regenerates the hole element array from the first structure; those elements then
            ' become the near-side elements of the existing feature.
            oOpHP.EditCreateCavityWithParamHole(oCavstructWithoutFP.Item(1), True, aHoleStructs)
            FD.SetNearSideElements(aHoleStructs)
            feat.ModifyDefinition(FD, partDoc, Nothing)
            ' For a footprint, the stored structure's FootPrintID is set from oCavityStruct's
            ' CavityID. In the parent case that is the same structure, in the child case it is the
            ' reloaded parent.
            If oCavstructWithoutFP.Item(1).IsFootPrint = True Then
                oCavstructWithoutFP.Item(1).FootPrintID = oCavityStruct.CavityID
            End If
            ' The serialized structure is saved on the feature as the "FeatureCavityStructure"
            ' attribute so it can be read back later.
            SetVirtualCavAttribute(swApp, partDoc, feat, "FeatureCavityStructure", oCavstructWithoutFP.Item(1).GetString)

            'CREATING INTEGRATION.        
            Dim UCcol As Collection
            ' Undercuts attached to the cavity may carry dimensions that must follow the cavity's
            ' circle-0 depth; this block relinks them through equations.
            UCcol = CType(oCavData.GetAllUnderCutsAttachedToCavity, Collection)
            If UCcol.Count > 0 Then
                Dim oUCfeat As Feature, phase0Axis As MathVector, DispDim As DisplayDimension
                Dim oDim As Dimension, vec As MathVector
                For Each oUCfeat In UCcol
                    DispDim = oUCfeat.GetFirstDisplayDimension
                    oCavData.CavityAxis(phase0Axis)

                    ' Walks every display dimension of the undercut, stopping at the first one
                    ' that matches both the cavity axis direction and the circle-0 depth.
                    Do While Not DispDim Is Nothing
                        oDim = DispDim.GetDimension
                        If oDim IsNot Nothing Then

                            vec = oDim.DimensionLineDirection
                            ' If vector of regenerated dimension direction line and
                            ' vector of cavity dimension direction line is same then this 
                            ' dimension has created by the add-in and so it is to be updated.

                            If oUtil.IsTendsToZero(vec.ArrayData(0) - phase0Axis.ArrayData(0)) And _
                               oUtil.IsTendsToZero(vec.ArrayData(1) - phase0Axis.ArrayData(1)) And _
                               oUtil.IsTendsToZero(vec.ArrayData(2) - phase0Axis.ArrayData(2)) Then
                                ' A dimension qualifies only when its direction equals the cavity
                                ' axis component by component and its system value equals
                                ' Circle0Depth converted to internal units, each within
                                ' IsTendsToZero tolerance.
                                If oUtil.IsTendsToZero(oUtil.ChangeValueInInternalUnit(oCavstructWithoutFP.Item(1).Circle0Depth, LengthUnit) - oDim.SystemValue) Then
                                    partDoc.ClearSelection2(True)
                                    Dim eqMgr As SolidWorks.Interop.sldworks.EquationMgr
                                    eqMgr = partDoc.GetEquationMgr

                                    Dim selected As Boolean = partDoc.Extension.SelectByID2(DispDim.GetNameForSelection, "DIMENSION", 0.0, 0.0, 0.0, False, 0, Nothing, 0)
                                    Dim myDimName As String
                                    myDimName = oCavData.GetCircleDepthParamName(0)
                                    If myDimName <> String.Empty Then
                                        Dim myCavData As New CavityData(swApp, oUCfeat, partDoc, LengthUnit)
                                        If myCavData.PrepareCavityForRead = True Then
                                            If (myCavData.Free10 <> "") Then
                                                eqMgr.Delete(myCavData.Free10)
                                                Dim equation As String
                                                ' The equation named by the undercut's Free10 is
                                                ' deleted and re-added in the form "dimension" =
                                                ' "paramName@sketchName", tying the undercut
                                                ' dimension to the cavity's profile sketch
                                                ' parameter.
                                                equation = """" + DispDim.GetNameForSelection + """" + " = " + """" + myDimName + "@" + oCavData.GetProfileSketchName + """"
                                                eqMgr.Add2(myCavData.Free10, equation, True)
                                            End If
                                        End If
                                        myCavData = Nothing
                                    End If

                                    eqMgr = Nothing
                                    Exit Do
                                End If

                                ' We don't know sldworks structure of cavity valve so only dimension to dimension relation will work.

                            End If
                        End If
                        DispDim = oUCfeat.GetNextDisplayDimension(DispDim)
                    Loop
                Next
                ' One rebuild after all undercuts lets the new equations take effect together.
                partDoc.EditRebuild3()

            End If

            ' Coloring errors are swallowed, and its result is ignored, so a coloring failure
            ' never stops the drill insertion.
            Try
                If Not oCavData.swFeature Is Nothing Then

                    '' The function ColorCavityWithCavityObject() will find the referenced face to color the 
                    '' cavity. If it gets successfully then colors the cavity otherwise will color the cavity as 
                    '' face(s) / body by body.

                    Dim oColoring As Coloring

                    oColoring = New Coloring(swApp, partDoc, LengthUnit)
                    Dim oMyCavityColor As Coloring = oColoring
                    If oMyCavityColor.ColorCavityWithCavityObject(oCavData.swFeature, "", Nothing, Nothing, True) = True Then

                    End If
                    oColoring = Nothing

                End If

            Catch ex As Exception

            End Try

        End If

        ' Closes the undo step opened above under the localized "AddDrill" name, then clears the
        ' undo list.
        If oCavData.IsVirtual = True Then
            partDoc.EditRebuild3()
            partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("AddDrill"), True)
            partDoc.ClearUndoList()
        End If
        ' For real cavities the drawing change identifier is updated; each flag below reflects a
        ' property of the cavity that the drawing annotations depend on.
        If oCavData.IsVirtual = False Then
            Dim IsFootPrint As Boolean
            Dim IsMaxMatCondition As Boolean
            Dim IsAngleBeta As Boolean = False
            Dim IsUnderCut As Boolean = False
            Dim IsAdditionalProfileModify As Boolean = False
            IsFootPrint = oCavData.IsFootPrint
            ' Max material condition is flagged only when Free6 is exactly "1"; a positive
            ' AngleBeta sets the angle flag.
            IsMaxMatCondition = IIf(oCavData.Free6 = "1", True, False)
            Dim AngleBeta As Double
            AngleBeta = EvaluateToDouble(oCavData.AngleBeta)
            If AngleBeta > 0 Then
                IsAngleBeta = True
            End If

            Dim UndercutsAttached As Collection = New Microsoft.VisualBasic.Collection

            UndercutsAttached = oCavData.GetUndercutsAttachedWithThisCavity

            If Not UndercutsAttached Is Nothing Then
                If UndercutsAttached.Count > 0 Then
                    IsUnderCut = True
                End If
            End If

            ''''This is to set IsAdditionalProfileModify to True, if stamping is there.
            ''''When drill data is changed or drill is added, annotation needs to be changed in 
            ''''the drawing for stamping 
            ''''get the revision value of the part and find out if N (zone number is changed) or T (stampingname is changed) is there and then set 
            ''''IsAdditionalProfileModify as true.

            Try
                ' Stamping counts as modified if the part's change identifier already holds N or
                ' T. Otherwise a stamping attached to the cavity or its footprint sets the flag.
                ' Any exception leaves the flag as already set.
                If oCavData.IsAdvanceHoleCavity = False Then
                    Dim RevVal As String
                    RevVal = DrawingAnnotations.GetChangeIdentifierValue(partDoc)
                    If RevVal <> "" Then
                        If RevVal.Contains("N") Or RevVal.Contains("T") Then
                            IsAdditionalProfileModify = True
                            RevVal = Nothing
                            ' Skips the stamping lookup once the identifier already shows N or T,
                            ' since the flag cannot change further.
                            GoTo CheckModifyAnnotaion
                        End If
                    End If
                    Dim swFeatCav As Feature
                    swFeatCav = partDoc.FeatureByName(oCavData.swFeature.Name)
                    If Not swFeatCav Is Nothing Then
                        Dim oCavData1 As CavityData

                        ' The feature is looked up again by name and read in meters, without a
                        ' part document, just for the stamping check.
                        oCavData1 = New CavityData(swApp, swFeatCav, Nothing, swLengthUnit_e.swMETER)

                        Dim oCavLayout As LayoutVariables
                        oCavLayout = New LayoutVariables(swApp, partDoc)
                        Dim AttachedStampings As Collection = New Microsoft.VisualBasic.Collection


                        If oCavLayout.IsStampingAttachedToCavityOrFP(oCavData1, AttachedStampings) = True Then
                            IsAdditionalProfileModify = True

                        End If
                        oCavLayout = Nothing
                        AttachedStampings = Nothing
                    End If
                    swFeatCav = Nothing
                End If
            Catch ex As Exception

            End Try
CheckModifyAnnotaion:
            ' Code 3 is passed together with the collected flags; IsAdditionalProfileModify is
            ' supplied in two argument positions.
            DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, 3, IsFootPrint, IsMaxMatCondition, IsAngleBeta, False, IsAdditionalProfileModify, IsUnderCut, IsAdditionalProfileModify, False)
        End If
        oCavityStruct = Nothing
        ocstructs = Nothing

        Try
            Dim AddinObj As Object
            ' The add-in object is fetched by its ProgID and called late-bound; failures are
            ' ignored so the form still closes.
            AddinObj = swApp.GetAddInObject("VESTMDTools980.SwAddin")
            AddinObj.ActivateBrowser()
        Catch ex As Exception
        End Try

        Me.Close()


    End Sub

End Class
