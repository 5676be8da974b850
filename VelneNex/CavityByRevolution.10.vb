' Inserts an orifice plug cavity onto the cavity held in MOrificePlug.selectedCavityData, in one
' of two ways chosen by the form's merge option. Both ways first check the selected face, the
' insertion point and the plug, collect net names into MOrificePlug.NetNameColl, and may deepen
' the plug's Circle0Depth so it clears the parent's bottom cone. When merging, the parent's and
' plug's circle steps are combined into one 13-row table and a machining sequence dialog is shown.
' The parent's added operations, envelope angle, stampings, undercuts and O-rings are then
' captured, the parent is deleted, and the merged cavity is created in its place with those items
' reattached. Without merging, the plug's depth is raised by the height the parent allows and the
' plug is created as a separate cavity.
Imports VESTDRC980
Imports VESTCavityStructure980
Imports VESTCavityGraphics980
Imports VESTVirtualFeature980
Imports VESTManifold980
Imports VESTReadCavityData980
Imports VESTCavityGraphics980.CavityGraphics
Imports VESTCreateSlot980.CreateSlot
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTEmbossText980.EmbossText
Imports CWApp = VESTLocalization.LocalizationP
Imports System.Text

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Returns False only when a face, insertion point or plug check fails before the model is
    ''' edited; refused merges and a cancelled machining dialog still return True.
    ''' </summary>
    Private Function CreatePlaneOrificePlugOnCavity(ByRef oOrificePlugFormObj As FInsertOrificePlugOnCavity,
                                                ByRef orificePlugCavity As VESTManifold980.Cavity,
                                                Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0) As Boolean
        Dim swTempFace As Face2 = Nothing
        Dim ModelCoord As MathPoint = Nothing
        Dim nActiveStep As Short
        Dim dMaxOpeningDiaOrificePlugCav As Double
        Dim dAngleRequired As Double
        Dim dAngleOfNewCavity As Double
        Dim nStepToPlaceOrifice As Short
        Dim nIndexArrayFilled As Short
        Dim dOrificeHeight As Double
        Dim dCopyDepth As Double
        Dim nBottomStep As Short
        Dim swEntPassedBy As Entity

        Dim ParentCavityData As VESTReadCavityData980.Extensions.classes.CavityData
        Dim ParentCavity As CCavityStructure
        Dim swFeat As Feature
        Dim cavsInstructs As CCavityStructs

        ' This face is both the placement face passed to CreateOrificePlugOnCavity and, in the
        ' merge path, the entity carried through the deletions.
        If Not MOrificePlug.selectedCavityData.GetCavityFace(swTempFace) Then
            MsgBox(resManager.GetString("CouldNotFindFaceObject"), MsgBoxStyle.Critical, "MDTools")
            Return False
        End If

        ModelCoord = MOrificePlug.selectedCavityData.getCavityCenterPointOnFace(swApp.GetMathUtility)

        If ModelCoord Is Nothing Then
            MsgBox(resManager.GetString("CouldNotFindInsertionPoint"), MsgBoxStyle.Critical, "MDTools")
            Return False
        End If

        ' The collection is rebuilt on every call: plug nets come first (Port gives port 1, CV
        ' gives ports 1..NumberOfPorts in order), then the parent's nets are appended below.
        MOrificePlug.NetNameColl = New Collection
        If UCaseN(orificePlugCavity.CavityType) = UCaseN("Port") Then
            MOrificePlug.NetNameColl.Add(orificePlugCavity.GetPortNetName(1))
        ElseIf UCaseN(orificePlugCavity.CavityType) = UCaseN("CV") Then
            For nActiveStep = 1 To orificePlugCavity.NumberOfPorts
                MOrificePlug.NetNameColl.Add(orificePlugCavity.GetPortNetName(nActiveStep))
            Next
        End If

        ' DH and PORT parents add only port 1; a parent whose port 1 diameter evaluates to 0 adds
        ' ports in ascending order, and any other parent adds them descending, e.g. with 3 ports
        ' the order is 3, 2, 1.
        If UCaseN(Trim(MOrificePlug.selectedCavityData.CavityType)) = "DH" Or UCaseN(Trim(MOrificePlug.selectedCavityData.CavityType)) = "PORT" Then
            MOrificePlug.NetNameColl.Add(MOrificePlug.selectedCavityData.GetPortNetName(1))
        ElseIf EvaluateToDoubleT((MOrificePlug.selectedCavityData.GetPortDiameter(1)).Trim) = 0 Then
            For nActiveStep = 1 To MOrificePlug.selectedCavityData.NumberOfPorts
                MOrificePlug.NetNameColl.Add(MOrificePlug.selectedCavityData.GetPortNetName(nActiveStep))
            Next
        Else
            For nActiveStep = MOrificePlug.selectedCavityData.NumberOfPorts To 1 Step -1
                MOrificePlug.NetNameColl.Add(MOrificePlug.selectedCavityData.GetPortNetName(nActiveStep))
            Next
        End If

        ' This check runs after the net names were gathered, so a rejected plug still leaves
        ' NetNameColl filled.
        If UCaseN(orificePlugCavity.CavityType) <> "CV" And UCaseN(orificePlugCavity.CavityType) <> "PORT" Then
            MsgBox(resManager.GetString("OrificePlugCanBeOnlyPortTypesOrCartridgeValveTypes"), MsgBoxStyle.Information, "MDTools")
            Return False
        End If

        ' The parent's smallest diameter must be strictly larger than the plug's largest; equal
        ' values are refused.
        If MOrificePlug.GetMinDiaExistingCavity(MOrificePlug.selectedCavityData) <= MOrificePlug.GetMaxDiaOrificePlug(orificePlugCavity) Then
            MsgBox(resManager.GetString("OrificePlugSpotFaceDiameterCannotBeGreaterThanMinDiameterOfTheFirstCavity"), MsgBoxStyle.Information, "MDTools")
            Return False
        End If

        If orificePlugCavity.IsSunCavity = True Then
            MsgBox(resManager.GetString("SunCavityCannotBeUsedAsOrificePlug"), MsgBoxStyle.Information, "MDTools")
            Return False
        End If

        If orificePlugCavity.IsFootPrint = True Then
            MsgBox(resManager.GetString("CannotInsertAFootprintAsOrificePlug"), MsgBoxStyle.Information, "MDTools")
            Return False
        End If

        ' Keeps the plug's Circle0Depth as read, before any angle correction, so later steps can
        ' pass the change in depth to UpdateLastStepDepth.
        dOrificeHeight = MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth)
        dMaxOpeningDiaOrificePlugCav = 0
        ' Takes the diameter of the first step from 1 to 12 that evaluates to nonzero (a nonzero
        ' Double is True in the If); if every step evaluates to 0 the opening stays 0.
        For nActiveStep = 1 To 12
            dMaxOpeningDiaOrificePlugCav = MOrificePlug.evaluateCircleDia(orificePlugCavity.GetCircleDia(nActiveStep))
            If (dMaxOpeningDiaOrificePlugCav) Then
                Exit For
            End If
        Next

        ' Angle in degrees of the plug's entry chamfer: atan(depth / radial drop), where radial
        ' drop is half of Circle0Dia minus the opening, e.g. depth 1, Circle0Dia 6, opening 4
        ' gives atan(1/1) = 45.
        dAngleRequired = Math.Atan((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) / ((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia) - dMaxOpeningDiaOrificePlugCav) / 2))) * 180 / 3.14159265358979


        ' Only the deepest parent step that has an angle is examined, because Exit For runs
        ' whether or not the depth is changed; 90 minus that angle is the slope compared with the
        ' plug's chamfer.
        For nActiveStep = 12 To 1 Step -1
            If MOrificePlug.selectedCavityData.GetCircleAngle(nActiveStep) = "" Then
                Continue For
            Else
                dAngleOfNewCavity = 90 - MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.GetCircleAngle(nActiveStep))
                ' When the parent's slope is steeper, Circle0Depth becomes a clearance of 0.01
                ' inch (0.254 mm) plus radial drop times tan(slope), e.g. 0.254 + 1 * tan(60) =
                ' 1.986 mm.
                If dAngleOfNewCavity > dAngleRequired Then
                    If LengthUnit = swLengthUnit_e.swINCHES Then
                        orificePlugCavity.Circle0Depth = 0.01 + (MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia) - dMaxOpeningDiaOrificePlugCav) / 2 * Math.Tan(dAngleOfNewCavity * 3.14159265358979 / 180)
                    Else
                        orificePlugCavity.Circle0Depth = 0.254 + (MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia) - dMaxOpeningDiaOrificePlugCav) / 2 * Math.Tan(dAngleOfNewCavity * 3.14159265358979 / 180)
                    End If

                End If
                Exit For
            End If
        Next

        ' Reset per call; filled from the parent's stampings in the merge path and handed to
        ' ConstrainStampingWithCavity once the merged cavity exists.
        AttachedStampings = New Dictionary(Of String, String)
        ' Rows 0 to 12 match the 13 cavity circles; columns hold diameter, depth and angle as
        ' strings, in that order.
        Dim ArrCavityStepData(12, 2) As String

        ParentCavity = New VESTCavityStructure980.CCavityStructure
        swFeat = Nothing
        cavsInstructs = New VESTCavityStructure980.CCavityStructs
        If oOrificePlugFormObj.optMergeCavities.CheckState = CheckState.Checked Then
            ' Each refusal in this block returns True, so the caller treats it as handled rather
            ' than as a failed insert.
            If MOrificePlug.NumberOfFreeStepsInParent(MOrificePlug.selectedCavityData) < MOrificePlug.NumberOfFilledStepsInCavity(orificePlugCavity) Then
                MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                Return True
            End If

            ' Port limits: two CV cavities may hold at most 6 ports together, and a CV paired with
            ' a non-CV cavity may hold at most 5 ports itself.
            If UCaseN(MOrificePlug.selectedCavityData.CavityType) = "CV" Then
                If UCaseN(orificePlugCavity.CavityType) = "CV" Then
                    If MOrificePlug.selectedCavityData.NumberOfPorts + orificePlugCavity.NumberOfPorts > 6 Then
                        MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                        Return True
                    End If
                Else
                    If MOrificePlug.selectedCavityData.NumberOfPorts > 5 Then
                        MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                        Return True
                    End If
                End If
            Else
                If UCaseN(orificePlugCavity.CavityType) = "CV" Then
                    If orificePlugCavity.NumberOfPorts > 5 Then
                        MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                        Return True
                    End If
                End If

            End If

            ' Counts machining rows 1 to 7 in which any of diameter, depth, tool or operation is
            ' non-blank, over both cavities; e.g. 4 + 4 = 8 exceeds the 7 rows available and the
            ' merge is refused.
            Dim nNumberOfAlreadyFilledDrillSteps As Short
            nNumberOfAlreadyFilledDrillSteps = 0
            For nActiveStep = 1 To 7
                If Trim(MOrificePlug.selectedCavityData.GetMachineDia(nActiveStep)) <> "" Or
                    Trim(MOrificePlug.selectedCavityData.GetMachineDepth(nActiveStep)) <> "" Or
                    Trim(MOrificePlug.selectedCavityData.GetMachineTool(nActiveStep)) <> "" Or
                    Trim(MOrificePlug.selectedCavityData.GetMachineOperation(nActiveStep)) <> "" Then
                    nNumberOfAlreadyFilledDrillSteps = nNumberOfAlreadyFilledDrillSteps + 1
                End If
            Next

            For nActiveStep = 1 To 7
                If Trim(orificePlugCavity.GetMachineDia(nActiveStep)) <> "" Or
                    Trim(orificePlugCavity.GetMachineDepth(nActiveStep)) <> "" Or
                    Trim(orificePlugCavity.GetMachineTool(nActiveStep)) <> "" Or
                    Trim(orificePlugCavity.GetMachineOperation(nActiveStep)) <> "" Then
                    nNumberOfAlreadyFilledDrillSteps = nNumberOfAlreadyFilledDrillSteps + 1
                End If
            Next

            If nNumberOfAlreadyFilledDrillSteps > 7 Then
                MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                Return True
            End If

            ' Parent circles are packed into consecutive rows from row 0, skipping blank
            ' diameters; for a non-DH parent the circle 12 depth is stored minus the circle 0
            ' depth.
            nActiveStep = 0
            nIndexArrayFilled = 0
            If UCaseN(MOrificePlug.selectedCavityData.CavityType) <> "DH" Then
                While nActiveStep <= 12
                    If Trim(MOrificePlug.selectedCavityData.GetCircleDia(nActiveStep)) <> "" Then
                        ArrCavityStepData(nIndexArrayFilled, 0) = MOrificePlug.selectedCavityData.GetCircleDia(nActiveStep)
                        If nActiveStep <> 12 Then
                            ArrCavityStepData(nIndexArrayFilled, 1) = MOrificePlug.selectedCavityData.GetCircleDepth(nActiveStep)
                        Else
                            ArrCavityStepData(nIndexArrayFilled, 1) = MOrificePlug.evaluateCircleDia(Trim(MOrificePlug.selectedCavityData.GetCircleDepth(nActiveStep))) - utility.EvaluateCircleDia(Trim(MOrificePlug.selectedCavityData.GetCircleDepth(0)))
                        End If
                        ArrCavityStepData(nIndexArrayFilled, 2) = MOrificePlug.selectedCavityData.GetCircleAngle(nActiveStep)
                        nIndexArrayFilled = nIndexArrayFilled + 1
                    End If
                    nActiveStep = nActiveStep + 1
                End While
            Else
                'Retain data in circle 0
                ArrCavityStepData(0, 0) = 1.001 * utility.EvaluateCircleDia(Trim(MOrificePlug.selectedCavityData.GetCircleDia(0)))
                ' A DH parent gets a leading row 0.1% wider than its circle 0 at depth 0 and angle
                ' 90; its real circles follow from row 1, either circle 0 alone when circle 12 is
                ' blank or every non-blank circle 0 to 12.
                ArrCavityStepData(0, 1) = 0
                ArrCavityStepData(0, 2) = 90
                If MOrificePlug.selectedCavityData.GetCircleDia(12) = "" Then
                    ArrCavityStepData(1, 0) = MOrificePlug.selectedCavityData.GetCircleDia(0)
                    ArrCavityStepData(1, 1) = MOrificePlug.selectedCavityData.GetCircleDepth(0)
                    ArrCavityStepData(1, 2) = MOrificePlug.selectedCavityData.GetCircleAngle(0)
                    nIndexArrayFilled = 2
                    nActiveStep = 1
                Else
                    'Factor in circle 12
                    nIndexArrayFilled = 1
                    While nActiveStep <= 12
                        If Trim(MOrificePlug.selectedCavityData.GetCircleDia(nActiveStep)) <> "" Then
                            ArrCavityStepData(nIndexArrayFilled, 0) = MOrificePlug.selectedCavityData.GetCircleDia(nActiveStep)
                            ArrCavityStepData(nIndexArrayFilled, 1) = MOrificePlug.selectedCavityData.GetCircleDepth(nActiveStep)
                            ArrCavityStepData(nIndexArrayFilled, 2) = MOrificePlug.selectedCavityData.GetCircleAngle(nActiveStep)
                            nIndexArrayFilled = nIndexArrayFilled + 1
                        End If
                        nActiveStep = nActiveStep + 1
                    End While
                End If
            End If

            ' nBottomStep is the number of parent rows, i.e. the row where the plug's steps begin.
            nBottomStep = nIndexArrayFilled
            ' Passes only the depth added by the angle correction above (zero if none), then makes
            ' dOrificeHeight the corrected plug height used for the plug's inner steps.
            MOrificePlug.UpdateLastStepDepth(orificePlugCavity, MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) - dOrificeHeight)
            dOrificeHeight = MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth)

            ' dCopyDepth is where the plug seats: the last parent row's depth if that row is flat
            ' (angle near 90), otherwise that depth plus (last diameter - plug Circle0Dia) / (2 *
            ' tan(angle)), e.g. depth 20, diameters 10 and 8, angle 45 gives 21.
            If utility.IsTendsToZero(MOrificePlug.evaluateCircleDia(ArrCavityStepData(nIndexArrayFilled - 1, 2)) - 90) Then
                dCopyDepth = MOrificePlug.evaluateCircleDia(ArrCavityStepData(nIndexArrayFilled - 1, 1))
            Else
                dCopyDepth = Math.Round(MOrificePlug.evaluateCircleDia(ArrCavityStepData(nIndexArrayFilled - 1, 1)) + ((MOrificePlug.evaluateCircleDia(ArrCavityStepData(nIndexArrayFilled - 1, 0)) - MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia)) / (2 * Math.Tan(MOrificePlug.evaluateCircleDia(ArrCavityStepData(nIndexArrayFilled - 1, 2)) * Math.PI / 180))), 5)
            End If


            ' First plug row; it is recorded with the added orifice data and used to re-point
            ' operations that referred to the parent's bottom step.
            nStepToPlaceOrifice = nIndexArrayFilled

            'Refer to Flat Cavity Circle 0 for following logic
            nActiveStep = 0
            ' Plug circles are appended after the parent rows: circles 0 and 12 are shifted by
            ' dCopyDepth (circle 12 also by the parent's circle 0 depth unless the parent is DH),
            ' and circles 1 to 11 by dCopyDepth plus the plug height.
            While nActiveStep <= 12
                If Trim(orificePlugCavity.GetCircleDia(nActiveStep)) <> "" Then
                    If nActiveStep = 0 Or nActiveStep = 12 Then
                        ArrCavityStepData(nIndexArrayFilled, 0) = orificePlugCavity.GetCircleDia(nActiveStep)
                        If nActiveStep <> 12 Then
                            ArrCavityStepData(nIndexArrayFilled, 1) = CDbl(orificePlugCavity.GetCircleDepth(nActiveStep)) + dCopyDepth
                        Else
                            If UCaseN(MOrificePlug.selectedCavityData.CavityType) <> "DH" Then
                                ArrCavityStepData(nIndexArrayFilled, 1) = CDbl(orificePlugCavity.GetCircleDepth(nActiveStep)) + dCopyDepth + MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.GetCircleDepth(0))
                            Else
                                ArrCavityStepData(nIndexArrayFilled, 1) = CDbl(orificePlugCavity.GetCircleDepth(nActiveStep)) + dCopyDepth
                            End If
                        End If
                        ArrCavityStepData(nIndexArrayFilled, 2) = orificePlugCavity.GetCircleAngle(nActiveStep)
                    Else
                        ArrCavityStepData(nIndexArrayFilled, 0) = orificePlugCavity.GetCircleDia(nActiveStep)
                        ArrCavityStepData(nIndexArrayFilled, 1) = MOrificePlug.evaluateCircleDia(orificePlugCavity.GetCircleDepth(nActiveStep)) + dCopyDepth + dOrificeHeight
                        ArrCavityStepData(nIndexArrayFilled, 2) = orificePlugCavity.GetCircleAngle(nActiveStep)
                    End If
                    nIndexArrayFilled = nIndexArrayFilled + 1
                End If
                nActiveStep = nActiveStep + 1
            End While

            ' Unless all 13 rows are used, the last filled row is moved to row 12 and its old slot
            ' set to zero, so the bottom step always sits in the circle 12 position; e.g. with
            ' rows 0 to 8 filled, row 8 goes to 12.
            If nIndexArrayFilled <> 13 Then
                ArrCavityStepData(12, 0) = ArrCavityStepData(nIndexArrayFilled - 1, 0)
                ArrCavityStepData(12, 1) = ArrCavityStepData(nIndexArrayFilled - 1, 1)
                ArrCavityStepData(12, 2) = ArrCavityStepData(nIndexArrayFilled - 1, 2)
                ArrCavityStepData(nIndexArrayFilled - 1, 0) = 0
                ArrCavityStepData(nIndexArrayFilled - 1, 1) = 0
                ArrCavityStepData(nIndexArrayFilled - 1, 2) = 0
            End If

            Dim strAddedOrificeData As String
            ' AddNewOrificeData receives the parent's orifice record with the plug's name, start
            ' row, step and port counts; the same variable is what is stored on
            ' tmpStructureToStoreAddedOP below.
            strAddedOrificeData = MOrificePlug.selectedCavityData.AddedOrificeData
            AddNewOrificeData(strAddedOrificeData, orificePlugCavity.CavityName, nStepToPlaceOrifice, orificePlugCavity.NumberOfSteps, orificePlugCavity.NumberOfPorts, False, Nothing)
            ' Writes the merged table into the plug cavity, together with the seat depth, plug
            ' height and count of parent rows.
            MOrificePlug.UpdateMergeOrificeCavityData(orificePlugCavity, ArrCavityStepData, dCopyDepth, dOrificeHeight, nBottomStep)

            frmMachiningSequence.SetResourceManager(resManager)
            Dim frmMachineSeqObj As New frmMachiningSequence(orificePlugCavity)
            frmMachineSeqObj.SWHandle = swApp.ActiveDoc.ActiveView.GetViewHWnd()
            frmMachineSeqObj.SWApp = swApp
            ' Cancelling returns before anything in the model is deleted; on OK the face is
            ' converted with GetSafeEntity so it can still be used after the deletions and rebuild
            ' below.
            If frmMachineSeqObj.ShowDialog(oOrificePlugFormObj) = DialogResult.OK Then
                swEntPassedBy = swTempFace
                swEntPassedBy = swEntPassedBy.GetSafeEntity()
            Else
                Return True
            End If

            ' The merged cavity takes the parent's ID, footprint ID, application name and Free6 so
            ' it replaces the parent rather than being a new cavity.
            orificePlugCavity.CavityID = MOrificePlug.selectedCavityData.CavityID
            orificePlugCavity.FootPrintID = MOrificePlug.selectedCavityData.FootPrintID
            orificePlugCavity.PortApplicationName = MOrificePlug.selectedCavityData.PortApplicationName
            orificePlugCavity.Free6 = MOrificePlug.selectedCavityData.Free6

            If MOrificePlug.selectedCavityData.IsFootPrint Then

                ' When the selected cavity is a footprint member other than the footprint's own
                ' cavity, the footprint's parent cavity supplies ParentCavity, its envelope angle,
                ' the centre coordinate and the face.
                If MOrificePlug.selectedCavityData.CavityID <> MOrificePlug.selectedCavityData.FootPrintID Then
                    MOrificePlug.selectedCavityData.GetFootPrintParentCavity(swFeat)
                    ParentCavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, swFeat, partDoc, LengthUnit)
                    mdlCutOrCopyAndPasteCavity.CopyDataInStructureFromCavity(ParentCavityData, ParentCavity, True, False)
                    ParentCavity.FPEnvelopeAngle = ParentCavityData.GetFootprintRotationAngle
                    ParentCavityData.CavityCenterModelCord(ModelCoord)
                    ParentCavityData.GetCavityFace(swTempFace)
                    swFeat = Nothing
                    ParentCavityData = Nothing
                End If
                ' Fills cavsInstructs with the footprint data that the create call needs.
                mdlInsertCavity.PopulateFPDataNew(swApp, partDoc, MOrificePlug.selectedCavityData, cavsInstructs, LengthUnit, False, False)
            End If
            ' Collects data from the parent before it is deleted: orifice record, added
            ' operations, envelope angle, sun flag and LS data.
            tmpStructureToStoreAddedOP = New CCavityStructure
            tmpStructureToStoreAddedOP.AddedOrificeData = strAddedOrificeData


            tmpStructureToStoreAddedOP.NoOfAddedOperation = MOrificePlug.selectedCavityData.NoOfOperationsAdded

            ' StepIndex -1 marks an empty slot; operations on step 12, the parent's old bottom,
            ' move to the row just before the plug, e.g. plug rows starting at 5 move them to 4.
            For nActiveStep = 1 To 12

                Dim CavAddedOperation As CCavityStructure.AddedOperation
                CavAddedOperation = MOrificePlug.selectedCavityData.GetAddedOperation(nActiveStep)
                If (CavAddedOperation.StepIndex <> -1) Then
                    If CavAddedOperation.StepIndex = 12 Then
                        'Update the step index
                        CavAddedOperation.StepIndex = nStepToPlaceOrifice - 1
                    End If
                    tmpStructureToStoreAddedOP.SetAddedOperation(nActiveStep, CavAddedOperation)
                End If

            Next

            ' Reads the rotation angle dimension named by the footprint, or by FPEnvelopeAngle,
            ' from the parent offset sketch; its first system value is in radians and is converted
            ' to degrees before GetCorrectFPEnvelopeAngle. Any failure leaves the angle at 0.
            If Not MOrificePlug.selectedCavityData.IsAdvanceHoleCavity Then

                Try
                    tmpStructureToStoreAddedOP.FPEnvelopeAngle = 0
                    Dim rotAngle As String
                    If MOrificePlug.selectedCavityData.CavityID <> MOrificePlug.selectedCavityData.FootPrintID Then
                        rotAngle = MOrificePlug.selectedCavityData.GetFootprintRotationAngle()
                    Else
                        rotAngle = MOrificePlug.selectedCavityData.FPEnvelopeAngle
                    End If
                    Dim dimValueAtt As Double = 0
                    If rotAngle = "" Then
                        dimValueAtt = 0
                    Else
                        Dim tempSk As Sketch
                        Dim swFeat2 As Feature
                        Dim angleDim As Dimension
                        If MOrificePlug.selectedCavityData.GetParentCavityOffsetSketchForFootPrint(tempSk) Then
                            swFeat2 = tempSk
                            angleDim = swFeat2.Parameter(rotAngle)
                            If angleDim IsNot Nothing Then
                                Dim val As Object = angleDim.GetSystemValue3(1, "")
                                If Not IsNothing(val) Then
                                    dimValueAtt = val(0) * 180 / Math.PI
                                Else
                                    dimValueAtt = 0
                                End If
                            Else
                                dimValueAtt = 0
                            End If
                        Else
                            dimValueAtt = 0
                        End If
                        tempSk = Nothing
                        swFeat2 = Nothing
                        angleDim = Nothing
                    End If

                    tmpStructureToStoreAddedOP.FPEnvelopeAngle = MOrificePlug.selectedCavityData.GetCorrectFPEnvelopeAngle(dimValueAtt, True).ToString
                Catch ex As Exception
                End Try

            ElseIf MOrificePlug.selectedCavityData.CavityID = MOrificePlug.selectedCavityData.FootPrintID Then
                ' Advance-hole cavities take the stored angle directly, but only when the cavity
                ' is its own footprint.
                tmpStructureToStoreAddedOP.FPEnvelopeAngle = MOrificePlug.selectedCavityData.FPEnvelopeAngle
            End If

            Try
                tmpStructureToStoreAddedOP.IsSunCavity = MOrificePlug.selectedCavityData.IsSunCavity
                tmpStructureToStoreAddedOP.LSCircleNumber = MOrificePlug.selectedCavityData.LSCircleNumber
                tmpStructureToStoreAddedOP.LSDepth = MOrificePlug.selectedCavityData.LSDepth
                If tmpStructureToStoreAddedOP.LSCircleNumber <> 0 Then
                    ' Free3 is circle 0 depth plus the LS circle's depth minus the offset, e.g. 2
                    ' + 5 - 1 = 6; with LS circle 0 it is circle 0's depth minus the offset.
                    ' Errors leave these fields as far as they got.
                    tmpStructureToStoreAddedOP.Free3 = MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.Circle0Depth) + MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.GetCircleDepth(tmpStructureToStoreAddedOP.LSCircleNumber)) - MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.OffsetDistance)
                Else
                    tmpStructureToStoreAddedOP.Free3 = MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.GetCircleDepth(tmpStructureToStoreAddedOP.LSCircleNumber)) - MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.OffsetDistance)
                End If
            Catch ex As Exception

            End Try
            ' Tree and graphics updates stay off during the reads and deletions below and are
            ' switched back on before the create call.
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            partDoc.ActiveView.EnableGraphicsUpdate = False

            ' Read before the parent is deleted; these positions are passed to
            ' CreateOrificePlugOnCavity.
            Dim dcircleXValue As Double = MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.CavityXDim)
            Dim dcircleYValue As Double = MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.CavityYDim)

            ' Declaration of Collection variable.
            Dim ORingGroove As New Collection
            Dim UCUts As New Collection
            Dim ORingGrooves As New Collection
            Dim UnderCutObjs As New Collection
            Dim SolidCavs As New Collection
            Dim CavNames As New Collection

            ' Undercuts and O-rings are captured as objects so CopyUCAndOrings can rebuild them on
            ' the new cavity; for a footprint every member that passes PrepareCavityForRead
            ' contributes, keyed "k-" plus its application name.
            If MOrificePlug.selectedCavityData.IsFootPrint Then

                MOrificePlug.selectedCavityData.GetAllCavitiesOfFootprint(SolidCavs)

                If SolidCavs.Count > 0 Then

                    For Each swTmpFeat As Feature In SolidCavs

                        Dim cavCurrCav As VESTReadCavityData980.Extensions.classes.CavityData

                        cavCurrCav = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, swTmpFeat, partDoc, LengthUnit)
                        If cavCurrCav.PrepareCavityForRead() Then
                            CavNames.Add(cavCurrCav.CavityID, "k-" & cavCurrCav.PortApplicationName)
                            UCUts = cavCurrCav.GetAllUnderCutsAttachedToCavity()
                            ORingGroove = cavCurrCav.GetAllORingGroovesAttachedToCavity()

                            For Each swTmpFeat2 As Feature In UCUts
                                Dim cavCurrCav1 As VESTReadCavityData980.Extensions.classes.CavityData
                                cavCurrCav1 = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, swTmpFeat2, partDoc, LengthUnit)
                                Dim undercutObj1 As New VESTManifold980.CUnderCut
                                cavCurrCav1.PopulateCavityObject(undercutObj1)
                                undercutObj1.Free9 = cavCurrCav1.CavityID
                                undercutObj1.Rotation = cavCurrCav1.AngleAlpha
                                UnderCutObjs.Add(undercutObj1)
                            Next

                            For Each swTmpFeat1 As VESTReadCavityData980.Extensions.classes.CavityData In ORingGroove
                                Dim OringObj As New VESTManifold980.CORing
                                swTmpFeat1.PopulateCavityObject(OringObj)
                                OringObj.IsBuiltInOR = swTmpFeat1.IsBulitInOR
                                ORingGrooves.Add(OringObj)
                            Next
                        End If

                    Next

                End If

            Else
                CavNames.Add(MOrificePlug.selectedCavityData.CavityID, "k-" & MOrificePlug.selectedCavityData.CavityType)

                UCUts = MOrificePlug.selectedCavityData.GetAllUnderCutsAttachedToCavity()
                ORingGroove = MOrificePlug.selectedCavityData.GetAllORingGroovesAttachedToCavity()

                For Each swUcFeat As Feature In UCUts
                    Dim cavCurrUC As VESTReadCavityData980.Extensions.classes.CavityData
                    cavCurrUC = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, swUcFeat, partDoc, LengthUnit)
                    Dim undercutObj As New VESTManifold980.CUnderCut
                    cavCurrUC.PopulateCavityObject(undercutObj)
                    undercutObj.Free9 = cavCurrUC.CavityID
                    ' Undercuts on faces E and F keep AngleAlpha as their rotation; on other faces
                    ' it goes through GetCorrectFPEnvelopeAngle. The footprint path above always
                    ' uses AngleAlpha.
                    If cavCurrUC.ApparentFaceLocation = "E" Or cavCurrUC.ApparentFaceLocation = "F" Then
                        undercutObj.Rotation = cavCurrUC.AngleAlpha
                    Else
                        undercutObj.Rotation = cavCurrUC.GetCorrectFPEnvelopeAngle(cavCurrUC.AngleAlpha, True)
                    End If

                    UnderCutObjs.Add(undercutObj)
                Next


                For Each swORFeat As VESTReadCavityData980.Extensions.classes.CavityData In ORingGroove
                    Dim OringObj As New VESTManifold980.CORing
                    swORFeat.PopulateCavityObject(OringObj)
                    OringObj.IsBuiltInOR = swORFeat.IsBulitInOR
                    ORingGrooves.Add(OringObj)
                Next
            End If

            Dim nNumOfEmbss As Short = 0
            Dim StmpgsAttachedToCav As New Collection
            ' Stampings are searched only when the part has embossings; virtual cavities use a
            ' separate lookup. Each stamping found is read into AttachedStampings, and errors are
            ' ignored.
            nNumOfEmbss = GetNumberOfEmbossings(partDoc)
            Try
                If nNumOfEmbss > 0 Then
                    If MOrificePlug.selectedCavityData.IsVirtual Then
                        layoutVariables.IsStampingAttachedToVirtualCavity(swApp, partDoc, MOrificePlug.selectedCavityData, StmpgsAttachedToCav, LengthUnit, Nothing)
                    Else
                        layoutVariables.IsStampingAttachedToCavityOrFP(MOrificePlug.selectedCavityData, StmpgsAttachedToCav)
                    End If
                    If StmpgsAttachedToCav.Count > 0 Then
                        For Each strEmbossText As String In StmpgsAttachedToCav
                            ReadEmbossTextOrificePlug(AttachedStampings, partDoc, strEmbossText, MOrificePlug.selectedCavityData.swFeature, orificePlugCavity)
                        Next
                    End If
                End If
            Catch ex As Exception
            Finally
                nNumOfEmbss = 0
                StmpgsAttachedToCav = Nothing
            End Try

            ' The merge option is already checked in this branch, so this turns on
            ' IsAdvanceHoleCavity alone: other cavities are deleted whole, while an advance-hole
            ' cavity keeps its feature and loses only undercuts (non-port types) and O-ring
            ' grooves that are not built in.
            If Not (oOrificePlugFormObj.optMergeCavities.Checked And MOrificePlug.selectedCavityData.IsAdvanceHoleCavity) Then

                layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, MOrificePlug.selectedFeature, True, True, False)

            Else
                If MOrificePlug.selectedCavityData.CavityType.ToUpper <> "Port".ToUpper() Then
                    UCUts = MOrificePlug.selectedCavityData.GetAllUnderCutsAttachedToCavity()
                    For Each swUCFeat As Feature In UCUts
                        Dim cavCurrFeat As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, swUCFeat, partDoc, LengthUnit)
                        If Not (cavCurrFeat.IsBulitInUC) Then
                            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, swUCFeat, True, True, False)
                        End If
                        cavCurrFeat = Nothing
                    Next
                End If

                Try
                    If (MOrificePlug.selectedCavityData.IsFootPrint) Then
                        MOrificePlug.selectedCavityData.GetAllCavitiesOfFootprint(SolidCavs)
                        If SolidCavs.Count > 0 Then
                            For Each swTmpFeat As Feature In SolidCavs
                                Dim cavCurrCav As VESTReadCavityData980.Extensions.classes.CavityData

                                cavCurrCav = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, swTmpFeat, partDoc, LengthUnit)
                                If cavCurrCav.PrepareCavityForRead() Then
                                    ORingGroove = cavCurrCav.GetAllORingGroovesAttachedToCavity()
                                    For Each swORFeat As VESTReadCavityData980.Extensions.classes.CavityData In ORingGroove
                                        If Not (swORFeat.IsBulitInOR) Then
                                            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, swORFeat.swFeature, True, True, False)
                                        End If
                                        swORFeat = Nothing
                                    Next

                                End If

                            Next
                        End If

                    Else

                        ORingGroove = MOrificePlug.selectedCavityData.GetAllORingGroovesAttachedToCavity()
                        For Each swORFeat As VESTReadCavityData980.Extensions.classes.CavityData In ORingGroove
                            If Not (swORFeat.IsBulitInOR) Then
                                layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, swORFeat.swFeature, True, True, False)
                            End If
                            swORFeat = Nothing
                        Next
                    End If
                Catch ex As Exception

                End Try


            End If


            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True
            partDoc.ActiveView.EnableGraphicsUpdate = True

            ' Restores the placement face from the entity captured after the dialog.
            swTempFace = swEntPassedBy
            swEntPassedBy = Nothing

            ' This overload also gets the footprint data, the parent structure and the X/Y
            ' positions read earlier.
            CreateOrificePlugOnCavity(oOrificePlugFormObj, orificePlugCavity, swTempFace, ModelCoord, dAngleBeta, dAngleAlpha, cavsInstructs, ParentCavity, dcircleXValue, dcircleYValue)
            DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.CavityModified, False, False, False, False, False, False, False, False)

            ' Finds the new feature by strComponentFootprintID plus "-" and either the application
            ' name (footprints) or the cavity type, falling back to the bare ID, so undercuts and
            ' O-rings can be attached to it.
            Dim objFeat As Object
            If orificePlugCavity.IsFootPrint = True Then
                objFeat = CObj(partDoc).FeatureByName(strComponentFootprintID & "-" & orificePlugCavity.PortApplicationName)
            Else
                objFeat = CObj(partDoc).FeatureByName(strComponentFootprintID & "-" & orificePlugCavity.CavityType)
            End If

            If objFeat Is Nothing Then
                objFeat = CObj(partDoc).FeatureByName(strComponentFootprintID)
            End If

            ' A failure here is shown to the user, but stampings are still constrained and the
            ' part is rebuilt.
            Try
                CopyUCAndOrings(CavNames, objFeat, UnderCutObjs, ORingGrooves, False, True)
            Catch ex As Exception
                MsgBox(ex.Message(), MsgBoxStyle.Critical, "MDTools")
            End Try

            If AttachedStampings.Count > 0 Then
                ConstrainStampingWithCavity(swApp, partDoc, AttachedStampings)
            End If


            partDoc.EditRebuild3()
            UpdatedSolidworksGraphicRedraw(partDoc)

            ORingGroove = Nothing
            ORingGrooves = Nothing
            UCUts = Nothing
            UnderCutObjs = Nothing
            cavsInstructs = Nothing
            SolidCavs = Nothing
            objFeat = Nothing
            ParentCavity = Nothing
            frmMachineSeqObj = Nothing

        Else
            ' Without merging, the plug is raised by the height GetCavityHeightForOrifice finds
            ' for its Circle0Dia in the parent; a blank depth becomes that height alone.
            If Trim(orificePlugCavity.Circle0Depth) <> "" Then
                orificePlugCavity.Circle0Depth = MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) + MOrificePlug.GetCavityHeightForOrifice(swApp, partDoc, LengthUnit, MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia), MOrificePlug.selectedCavityData)
            Else
                orificePlugCavity.Circle0Depth = MOrificePlug.GetCavityHeightForOrifice(swApp, partDoc, LengthUnit, MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia), MOrificePlug.selectedCavityData)
            End If

            ' A non-virtual footprint places the plug at the footprint's centre instead of the
            ' face centre found earlier.
            If MOrificePlug.selectedCavityData.IsFootPrint And (Not MOrificePlug.selectedCavityData.IsVirtual) Then
                MOrificePlug.selectedCavityData.CavityCenterModelCord(ModelCoord)
            End If

            ' dOrificeHeight is still the depth as first read, so the difference includes both the
            ' angle correction and the added height.
            MOrificePlug.UpdateLastStepDepth(orificePlugCavity, orificePlugCavity.Circle0Depth - dOrificeHeight)

            ' A virtual sun cavity with a positive offset has that offset taken off each positive
            ' depth, e.g. Circle12Depth 10.5 with offset 2 becomes 8.5; Circle0Depth is rounded to
            ' 4 places when circle 12 is positive, otherwise to nDecimalDepth.
            If MOrificePlug.selectedCavityData.IsSunCavity And MOrificePlug.selectedCavityData.IsVirtual Then
                Dim dOffsetdist As Double = MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.OffsetDistance)
                If dOffsetdist > 0 Then
                    If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                        orificePlugCavity.Circle12Depth = Math.Round((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth) - dOffsetdist), nDecimalDepth)
                    End If
                    If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                            orificePlugCavity.Circle0Depth = Math.Round((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) - dOffsetdist), 4)
                        Else
                            orificePlugCavity.Circle0Depth = Math.Round((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) - dOffsetdist), nDecimalDepth)
                        End If
                    End If
                End If
            Else
                ' All other cavities are only rounded: circle 12 to nDecimalDepth, and circle 0 to
                ' 4 places when circle 12 exists, otherwise to nDecimalDepth.
                If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                    orificePlugCavity.Circle12Depth = Math.Round((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth)), nDecimalDepth)
                    If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        orificePlugCavity.Circle0Depth = Math.Round((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth)), 4)
                    End If
                Else
                    If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        orificePlugCavity.Circle0Depth = Math.Round((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth)), nDecimalDepth)
                    End If
                End If
            End If


            ' The separate plug is created without footprint data or a parent structure.
            CreateOrificePlugOnCavity(oOrificePlugFormObj, orificePlugCavity, swTempFace, ModelCoord, dAngleBeta, dAngleAlpha)
            DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.CavityModified, False, False, False, False, False, False, False, False)
        End If
        ParentCavity = Nothing
        swFeat = Nothing
        ParentCavityData = Nothing
        cavsInstructs = Nothing
        swTempFace = Nothing
        ModelCoord = Nothing
        swEntPassedBy = Nothing

        Return True

    End Function


End Class
