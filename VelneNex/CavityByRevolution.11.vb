' Places an orifice plug cavity on the face of the currently selected cavity. It can stack the
' plug at the bottom of that cavity, or merge both contours into one combined CV cavity. The
' method reads the shared selectedCavityData, swApp, partDoc, LengthUnit and resManager state,
' builds the net name order, and deepens the plug so its cone clears the host's last step. It then
' hands the prepared cavity to CreateOrificePlugOnCavityHI. In the merge path the host feature is
' deleted before the combined cavity is created, so the face is first held as a safe entity, and
' added operations, envelope angle and last-step data are saved for re-adding.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions
Imports CavityXSectionControl980
Imports VESTCreateSlot980
Imports VESTNetColor980
Imports VESTLockCheck980
Imports VESTReadCavityData980
Imports VESTManifold980
Imports VESTDatabaseUtility980
Imports VESTCavityGraphics980
Imports VESTDRC980
Imports VESTCavityStructure980
Imports VESTORingGroove980
Imports VESTEmbossText980
Imports VESTAssyEnvelope980
Imports VESTCavityBrowser980
Imports TeltaTo980
Imports VESTVirtualFeature980

Partial Public Class CavityByRevolution
    ''' <summary>
    ''' Returns False only when the host face or its centre point cannot be found. Every other exit
    ''' returns True, including a refused merge and a cancelled machining sequence dialog, so
    ''' callers cannot tell those cases apart by the result. dAngleBeta, dAngleAlpha and oEmbossText
    ''' are passed through unchanged to CreateOrificePlugOnCavityHI.
    ''' </summary>
    Private Function CreatePlaneOrificePlugOnCavityHI(ByRef oOrificePlugFormObj As frmSelectOrificeCavity, ByRef orificePlugCavity As VESTManifold980.Cavity, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, Optional ByRef oEmbossText As VESTManifold980.EmbossText = Nothing) As Boolean
        Dim FaceObj As Face2 = Nothing
        If (Not selectedCavityData.GetCavityFace(FaceObj)) Then
            MsgBox(resManager.GetString("CouldNotFindFaceObject"), MsgBoxStyle.Critical, "MDTools")
            Return False
        End If

        Dim oCavity As VESTReadCavityData980.Extensions.classes.CavityData = selectedCavityData
        Dim swMath As SolidWorks.Interop.sldworks.MathUtility = swApp.GetMathUtility()
        ' The plug is inserted at the host cavity's centre on that face. In the footprint paths
        ' below, this point is later converted into model coordinates.
        Dim InsertionPointObj As MathPoint = oCavity.getCavityCenterPointOnFace(swMath)
        If InsertionPointObj Is Nothing Then
            MsgBox(resManager.GetString("CouldNotFindInsertionPoint"), MsgBoxStyle.Critical, "MDTools")
            Return False
        End If

        Dim cntr As Integer
        ' added new logic for making sequence of the Ports in the Net name collection
        NetNameColl = New Collection
        If UCaseN(orificePlugCavity.CavityType) = UCaseN("Port") Then
            NetNameColl.Add(Item:=orificePlugCavity.GetPortNetName(1))
        ElseIf UCaseN(orificePlugCavity.CavityType) = UCaseN("CV") Then
            For cntr = 1 To orificePlugCavity.NumberOfPorts
                NetNameColl.Add(Item:=orificePlugCavity.GetPortNetName(cntr))
            Next cntr
        End If
        ' A DH or PORT host adds only its first net. For other hosts the order depends on port 1's
        ' diameter: zero keeps ascending order, while any non-zero value reverses it, so a 3-port
        ' host with a port 1 diameter adds nets 3, 2, 1.
        If UCaseN(Trim(selectedCavityData.CavityType)) = "DH" Or UCaseN(Trim(selectedCavityData.CavityType)) = "PORT" Then
            NetNameColl.Add(Item:=selectedCavityData.GetPortNetName(1))
        ElseIf evaluateCircleDia(selectedCavityData.GetPortDiameter(1).Trim) = 0 Then
            For cntr = 1 To selectedCavityData.NumberOfPorts
                NetNameColl.Add(Item:=selectedCavityData.GetPortNetName(cntr))
            Next cntr
        Else
            For cntr = selectedCavityData.NumberOfPorts To 1 Step -1
                NetNameColl.Add(Item:=selectedCavityData.GetPortNetName(cntr))
            Next cntr
        End If
        Dim TotalCavityHeight As Double
        ' This is the plug depth before any adjustment. Both branches later pass the growth of
        ' Circle0Depth beyond this value to UpdateLastStepDepth.
        TotalCavityHeight = evaluateCircleDia(orificePlugCavity.Circle0Depth)

        ' Despite its name, this holds the plug's first non-zero circle diameter, searching from
        ' circle 1 upward. It is the narrower end of the plug's first cone.
        Dim PrevStepDepth As Double = 0
        cntr = 1
        Do While PrevStepDepth = 0
            PrevStepDepth = evaluateCircleDia(orificePlugCavity.GetCircleDia(cntr))
            cntr += 1
        Loop
        ' Cone angle of the plug's first step in degrees, taken from its depth over its radial
        ' step. Example: Circle0Depth 2, Circle0Dia 10 and first diameter 6 give atan(2 / 2) = 45.
        Dim BetaAngleToApply As Double = Math.Atan(evaluateCircleDia(orificePlugCavity.Circle0Depth) / ((evaluateCircleDia(orificePlugCavity.Circle0Dia) - PrevStepDepth) / 2)) * 180 / 3.14159265358979
        ' Walks down from circle 12 to the host's last filled angle. Alpha is 90 minus that angle.
        cntr = 12
        Do While selectedCavityData.GetCircleAngle(cntr) = ""
            cntr = cntr - 1
        Loop
        Dim AlphaAngleForPartCav As Double = 90 - evaluateCircleDia(selectedCavityData.GetCircleAngle(cntr))

        ' When alpha exceeds the plug's cone angle, the plug is deepened to its radial step times
        ' tan(alpha), plus 0.01 in inches or 0.254 otherwise. Example: radial step 2 and alpha 60
        ' give 0.01 + 2 × tan 60 ≈ 3.474 inches.
        If AlphaAngleForPartCav > BetaAngleToApply Then
            If LengthUnit = swLengthUnit_e.swINCHES Then
                orificePlugCavity.Circle0Depth = CStr(0.01 + ((evaluateCircleDia(orificePlugCavity.Circle0Dia) - PrevStepDepth) / 2 * Math.Tan(AlphaAngleForPartCav * 3.14159265358979 / 180)))
            Else
                orificePlugCavity.Circle0Depth = CStr(0.254 + ((evaluateCircleDia(orificePlugCavity.Circle0Dia) - PrevStepDepth) / 2 * Math.Tan(AlphaAngleForPartCav * 3.14159265358979 / 180)))
            End If
        End If
        Dim cntr_a As Integer
        'Merging cavities 

        Dim arrNewData(12, 2) As String
        ' arrNewData holds up to 13 merged contour rows, each stored as diameter, depth and angle
        ' strings in columns 0, 1 and 2. Row 12 receives the final step.
        Dim CodeData As New CCavityStructure()
        Dim oFeature As Feature = Nothing
        Dim oCavityStructs As New CCavityStructs()
        Dim SelectCircle As Entity
        Dim ocav As VESTReadCavityData980.Extensions.classes.CavityData

        ' Merge path: the host and plug contours are combined into one cavity, the host feature is
        ' removed, and the combined cavity is created in its place.
        If oOrificePlugFormObj.optMergeCavities.CheckState = CheckState.Checked Then

            'check for merge
            'Initial checks
            If NumberOfFreeStepsInParent(selectedCavityData) < NumberOfFilledStepsInCavity(orificePlugCavity) Then
                'Cavity can not be merged 
                MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                ' Refusals in this block show a message and return True, leaving the model
                ' untouched.
                Return True
            End If
            ' Port limits for the merged CV: two CV cavities may have at most 6 ports together.
            ' When only one side is a CV, that side may have at most 5 ports.
            If UCaseN(selectedCavityData.CavityType) = "CV" Then
                If UCaseN(orificePlugCavity.CavityType) = "CV" Then
                    If selectedCavityData.NumberOfPorts + orificePlugCavity.NumberOfPorts > 6 Then
                        'Can not merge
                        MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                        Return True
                    End If
                Else
                    If selectedCavityData.NumberOfPorts > 5 Then
                        'Can not merge
                        MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                        Return True
                    End If

                End If
            Else 'Not a CV cavity
                If UCaseN(orificePlugCavity.CavityType) = "CV" Then
                    If orificePlugCavity.NumberOfPorts > 5 Then
                        'Can not merge
                        MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                        Return True
                    End If

                End If
            End If

            'Check if there are free steps in parent cavity and steps and free ops in pasting cavity
            'Check free ops in parent cavity
            Dim NumberFreeOps As Short = 0
            ' Despite the variable's name, this counts operation slots 1 to 7 in both cavities
            ' that have any of diameter, depth, tool or operation filled. More than 7 in total
            ' refuses the merge.
            For cntr = 1 To 7
                If Trim(selectedCavityData.GetMachineDia(cntr)) <> "" Or Trim(selectedCavityData.GetMachineDepth(cntr)) <> "" Or Trim(selectedCavityData.GetMachineTool(cntr)) <> "" Or Trim(selectedCavityData.GetMachineOperation(cntr)) <> "" Then
                    NumberFreeOps += 1
                End If
            Next
            'Check free ops in PASTING cavity
            For cntr = 1 To 7
                If Trim(orificePlugCavity.GetMachineDia(cntr)) <> "" Or Trim(orificePlugCavity.GetMachineDepth(cntr)) <> "" Or Trim(orificePlugCavity.GetMachineTool(cntr)) <> "" Or Trim(orificePlugCavity.GetMachineOperation(cntr)) <> "" Then
                    NumberFreeOps += 1
                End If
            Next
            If NumberFreeOps > 7 Then
                'Can not merge
                MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical, "MDTools")
                Return True
            End If

            'collect parent cavity data
            cntr = 0
            cntr_a = 0
            ' Host circles with a diameter are packed into consecutive rows, skipping empty ones.
            ' Step 12's depth is stored as its depth minus circle 0's depth.
            If UCaseN(selectedCavityData.CavityType) <> "DH" Then
                Do While cntr <= 12
                    If Trim(selectedCavityData.GetCircleDia(cntr)) <> "" Then
                        arrNewData(cntr_a, 0) = selectedCavityData.GetCircleDia(cntr)
                        If cntr <> 12 Then
                            arrNewData(cntr_a, 1) = selectedCavityData.GetCircleDepth(cntr)
                        Else
                            arrNewData(cntr_a, 1) = evaluateCircleDia(Trim(selectedCavityData.GetCircleDepth(cntr))) - _
                                    utility.EvaluateCircleDia(Trim(selectedCavityData.GetCircleDepth(0)))
                        End If
                        arrNewData(cntr_a, 2) = selectedCavityData.GetCircleAngle(cntr)
                        cntr_a += 1
                    End If
                    cntr += 1
                Loop
            Else '(only positon 0 and 12 have values) 
                'Create a 0 and a 12
                arrNewData(0, 0) = CStr(1.001 * utility.EvaluateCircleDia(Trim(selectedCavityData.GetCircleDia(0))))
                ' A DH host gets a synthetic first row, 0.1 percent wider than circle 0, at depth
                ' 0 with a 90 degree angle.
                arrNewData(0, 1) = CStr(0)
                arrNewData(0, 2) = CStr(90)
                ' With no circle 12, circle 0's own data becomes row 1, giving two rows. Otherwise
                ' cntr is still 0, so the loop copies every filled circle from 0 onward into rows
                ' starting at 1, keeping depths as read.
                If selectedCavityData.GetCircleDia(12) = "" Then
                    'add step at 12
                    arrNewData(1, 0) = selectedCavityData.GetCircleDia(0)
                    arrNewData(1, 1) = selectedCavityData.GetCircleDepth(0)
                    arrNewData(1, 2) = selectedCavityData.GetCircleAngle(0)
                    cntr_a = 2
                    cntr = 1

                Else
                    'already exists a 12 (probably came here a part cavity merge for DH)
                    cntr_a = 1
                    Do While cntr <= 12
                        If Trim(selectedCavityData.GetCircleDia(cntr)) <> "" Then
                            arrNewData(cntr_a, 0) = selectedCavityData.GetCircleDia(cntr)
                            arrNewData(cntr_a, 1) = selectedCavityData.GetCircleDepth(cntr)
                            arrNewData(cntr_a, 2) = selectedCavityData.GetCircleAngle(cntr)
                            cntr_a += 1
                        End If
                        cntr += 1
                    Loop

                End If
            End If
            Dim lowStepNumber As Short
            ' Number of host rows, passed to UpdateMergeOrificeCavityDataV1.
            lowStepNumber = cntr_a
            'Update orifice cavity to calculate the last step depth
            UpdateLastStepDepth(orificePlugCavity, evaluateCircleDia(orificePlugCavity.Circle0Depth) - TotalCavityHeight)
            'update total filled cav height to be used later for last step depth and so on. Ignore the 0th point
            TotalCavityHeight = evaluateCircleDia(orificePlugCavity.Circle0Depth)

            ' UpdateLastStepDepth above received only the deepening from the alpha check, which is
            ' zero when none was needed. TotalCavityHeight was then reset to the current plug
            ' depth.
            Dim SumOfHights As Double
            'get the additional step depth
            If utility.IsTendsToZero(evaluateCircleDia(arrNewData(cntr_a - 1, 2)) - 90) Then
                SumOfHights = evaluateCircleDia(arrNewData(cntr_a - 1, 1))

            Else
                SumOfHights = Math.Round(evaluateCircleDia(arrNewData(cntr_a - 1, 1)) + (evaluateCircleDia(arrNewData(cntr_a - 1, 0)) - evaluateCircleDia(orificePlugCavity.Circle0Dia)) / (2 * Math.Tan(evaluateCircleDia(arrNewData(cntr_a - 1, 2)) * Math.PI / 180)), 5)
            End If
            ' pntr marks the row where plug data begins. It is used below to re-attach operations
            ' from the host's last step.
            Dim pntr As Integer = cntr_a
            'add all the non-empty data to the orifice contour array
            cntr = 0
            ' Plug rows are appended after the host rows and shifted down by SumOfHights. Circle 0
            ' keeps its relative depth. Circle 12 also adds the host's circle 0 depth unless the
            ' host is DH. Intermediate circles also add the full plug height.
            Do While cntr <= 12
                If Trim(orificePlugCavity.GetCircleDia(cntr)) <> "" Then
                    If (cntr = 0) Or (cntr = 12) Then
                        arrNewData(cntr_a, 0) = orificePlugCavity.GetCircleDia(cntr)
                        If cntr <> 12 Then
                            arrNewData(cntr_a, 1) = orificePlugCavity.GetCircleDepth(cntr) + SumOfHights
                        Else
                            If UCaseN(selectedCavityData.CavityType) <> "DH" Then
                                arrNewData(cntr_a, 1) = orificePlugCavity.GetCircleDepth(cntr) + SumOfHights + evaluateCircleDia(selectedCavityData.GetCircleDepth(0))
                            Else
                                arrNewData(cntr_a, 1) = orificePlugCavity.GetCircleDepth(cntr) + SumOfHights
                            End If

                        End If
                        arrNewData(cntr_a, 2) = orificePlugCavity.GetCircleAngle(cntr)
                    Else
                        'add to the array UpdateLastStepDepth
                        arrNewData(cntr_a, 0) = orificePlugCavity.GetCircleDia(cntr)
                        arrNewData(cntr_a, 1) = evaluateCircleDia(orificePlugCavity.GetCircleDepth(cntr)) + SumOfHights + TotalCavityHeight
                        arrNewData(cntr_a, 2) = orificePlugCavity.GetCircleAngle(cntr)
                    End If
                    cntr_a += 1
                End If
                cntr += 1
            Loop

            ' The last filled row is moved into row 12 and its old slot set to zeros, leaving the
            ' rows in between unset. Example: 9 rows (0 to 8) move row 8 to row 12. With exactly
            ' 13 rows, the last one already sits in row 12.
            If cntr_a <> 13 Then
                'shift the last step to the 12 and make 0 of the last filled step
                arrNewData(12, 0) = arrNewData(cntr_a - 1, 0)
                arrNewData(12, 1) = arrNewData(cntr_a - 1, 1)
                arrNewData(12, 2) = arrNewData(cntr_a - 1, 2)
                arrNewData(cntr_a - 1, 0) = CStr(0)
                arrNewData(cntr_a - 1, 1) = CStr(0)
                arrNewData(cntr_a - 1, 2) = CStr(0)
            End If
            Dim pstr As String = selectedCavityData.AddedOrificeData
            ' pstr starts from the host's AddedOrificeData and is passed with the plug's name,
            ' starting row pntr, step and port counts and ID. The same pstr is stored below for
            ' re-adding after the merge.
            AddNewOrificeData(pstr, orificePlugCavity.CavityName, pntr, orificePlugCavity.NumberOfSteps, orificePlugCavity.NumberOfPorts, True, orificePlugCavity.CavityID)
            UpdateMergeOrificeCavityDataV1(orificePlugCavity, arrNewData, SumOfHights, TotalCavityHeight, lowStepNumber)
            frmMachiningSequence.SetResourceManager(resManager)
            ' The machining sequence dialog edits the merged cavity; it is owned by the plug form
            ' and given the SolidWorks view handle. Cancel returns True with nothing deleted. OK
            ' keeps the host face as a safe entity so it can still be used after the host feature
            ' is deleted below.
            Dim oFormStruct As New frmMachiningSequence(orificePlugCavity)
            oFormStruct.SWHandle = CType(swApp.ActiveDoc.ActiveView.GetViewHWnd(), Integer)
            oFormStruct.SWApp = swApp
            If oFormStruct.ShowDialog(oOrificePlugFormObj) = Windows.Forms.DialogResult.OK Then
                SelectCircle = FaceObj
                SelectCircle = SelectCircle.GetSafeEntity()
            Else

                Return True
            End If
            ' Merged name: the host name plus "-" and the plug name, or the host name directly
            ' followed by "Orifice" when the plug has no name. For example, host C1 with an empty
            ' plug name gives C1Orifice. A footprint host keeps its own names.
            If Not selectedCavityData.IsFootPrint Then
                orificePlugCavity.CavityName = selectedCavityData.CavityName & IIf(Trim(orificePlugCavity.CavityName) <> "", "-" & orificePlugCavity.CavityName, "Orifice")
                orificePlugCavity.FootPrintOEMName = selectedCavityData.FootPrintOEMName & IIf(Trim(orificePlugCavity.FootPrintOEMName) <> "", "-" & orificePlugCavity.FootPrintOEMName, "Orifice")
            Else
                orificePlugCavity.CavityName = selectedCavityData.CavityName
                orificePlugCavity.FootPrintOEMName = selectedCavityData.FootPrintOEMName
            End If
            ' The result is always a CV carrying the host's IDs. PortApplicationName is set to CV
            ' and then replaced by the host's value, so the host's value is what remains.
            orificePlugCavity.CavityType = "CV"
            orificePlugCavity.PortApplicationName = "CV"
            'The following values are assigned so that when populating the data in the struct, the struct fields do not return null value
            orificePlugCavity.ComponentID = selectedCavityData.ComponentID
            orificePlugCavity.CavityID = selectedCavityData.CavityID
            orificePlugCavity.FootPrintID = selectedCavityData.FootPrintID
            orificePlugCavity.PortApplicationName = selectedCavityData.PortApplicationName
            orificePlugCavity.Free6 = selectedCavityData.Free6

            ' Applies when the host's CavityID differs from its FootPrintID. The parent cavity
            ' feature's data and rotation angle are copied into CodeData, and the insertion point
            ' is converted into model coordinates through that cavity.
            If selectedCavityData.IsFootPrint Then  'If the selected feature is a FP, populate the respective parent cavity in the structure before populating the CavityStructs
                If selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                    selectedCavityData.GetFootPrintParentCavity(oFeature)
                    ocav = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oFeature, partDoc, LengthUnit)
                    CopyDataInStructureFromCavity(ocav, CodeData, True, False)
                    CodeData.FPEnvelopeAngle = ocav.GetFootprintRotationAngle
                    ocav.CavityCenterModelCord(InsertionPointObj)
                    ocav.GetCavityFace(FaceObj)
                    oFeature = Nothing
                    ocav = Nothing
                End If

                ' This is a plain Boolean And. Since this branch runs only when the merge option
                ' is checked, the footprint data is populated with the True flag exactly when the
                ' host is an advanced hole cavity.
                If (oOrificePlugFormObj.optMergeCavities.Checked And selectedCavityData.IsAdvanceHoleCavity) = False Then
                    PopulateFPDataNew(swApp, partDoc, selectedCavityData, oCavityStructs, LengthUnit, False, False)
                Else
                    PopulateFPDataNew(swApp, partDoc, selectedCavityData, oCavityStructs, LengthUnit, True, False)
                End If
            End If
            'Storing added Operations in Structure so that they can be re-added after merging
            tmpStructureToStoreAddedOP = New CCavityStructure
            ' The host's added operations, orifice data and angles are saved in the shared
            ' tmpStructureToStoreAddedOP so they can be re-applied to the merged cavity after the
            ' host is deleted.
            tmpStructureToStoreAddedOP.AddedOrificeData = pstr
            tmpStructureToStoreAddedOP.NoOfAddedOperation = selectedCavityData.NoOfOperationsAdded
            cntr_a = 1
            Do
                Dim tmpAddedOperation As CCavityStructure.AddedOperation = selectedCavityData.GetAddedOperation(cntr_a)
                ' Slots with StepIndex -1 are skipped. An operation on step 12 moves to row pntr −
                ' 1, the host's last row, because row 12 now holds the plug's last step; with pntr
                ' 5 it lands on step 4.
                If tmpAddedOperation.StepIndex <> -1 Then
                    If tmpAddedOperation.StepIndex = 12 Then
                        tmpAddedOperation.StepIndex = pntr - 1
                    End If
                    tmpStructureToStoreAddedOP.SetAddedOperation(cntr_a, tmpAddedOperation)
                End If
                cntr_a += 1
            Loop Until cntr_a > 12
            ' For a host that is not an advanced hole cavity, the angle string names a dimension
            ' in the parent offset sketch. Its system value in radians is converted to degrees and
            ' corrected by GetCorrectFPEnvelopeAngle. A missing name, sketch, dimension or value
            ' gives 0, and any exception leaves the angle at the 0 set first.
            If Not selectedCavityData.IsAdvanceHoleCavity Then
                Try
                    tmpStructureToStoreAddedOP.FPEnvelopeAngle = 0
                    Dim parentRotationAngle As String
                    If selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                        parentRotationAngle = selectedCavityData.GetFootprintRotationAngle()

                    Else
                        parentRotationAngle = selectedCavityData.FPEnvelopeAngle
                    End If
                    Dim newRotationAngle As Double = 0

                    Dim parentEnvSketch As Sketch
                    Dim iFeat As Feature
                    Dim ParentRotationAnglerDim As Dimension
                    Dim parentRotationAngleArray
                    If parentRotationAngle = "" Then
                        newRotationAngle = 0
                    Else
                        If selectedCavityData.GetParentCavityOffsetSketchForFootPrint(parentEnvSketch) = True Then
                            iFeat = parentEnvSketch
                            ParentRotationAnglerDim = iFeat.Parameter(parentRotationAngle)
                            If Not ParentRotationAnglerDim Is Nothing Then
                                parentRotationAngleArray = ParentRotationAnglerDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                                If Not IsNothing(parentRotationAngleArray) Then
                                    newRotationAngle = (parentRotationAngleArray(0) * 180) / Math.PI
                                Else
                                    newRotationAngle = 0
                                End If
                            Else
                                newRotationAngle = 0
                            End If
                        Else
                            newRotationAngle = 0
                        End If
                        parentEnvSketch = Nothing
                        iFeat = Nothing
                        ParentRotationAnglerDim = Nothing
                    End If
                    tmpStructureToStoreAddedOP.FPEnvelopeAngle = selectedCavityData.GetCorrectFPEnvelopeAngle(newRotationAngle, True).ToString

                Catch ex As Exception

                End Try

            Else
                ' An advanced hole host copies its stored angle only when it is itself the
                ' footprint envelope.
                If selectedCavityData.CavityID = selectedCavityData.FootPrintID Then
                    tmpStructureToStoreAddedOP.FPEnvelopeAngle = selectedCavityData.FPEnvelopeAngle
                End If
            End If


            ' Free3 keeps the host's LS circle depth minus OffsetDistance. For a non-zero circle
            ' number, Circle0Depth is added as well. Failures are ignored and leave the fields set
            ' before the failure in place.
            Try
                tmpStructureToStoreAddedOP.IsSunCavity = selectedCavityData.IsSunCavity
                tmpStructureToStoreAddedOP.LSCircleNumber = selectedCavityData.LSCircleNumber
                tmpStructureToStoreAddedOP.LSDepth = selectedCavityData.LSDepth
                If tmpStructureToStoreAddedOP.LSCircleNumber <> 0 Then
                    tmpStructureToStoreAddedOP.Free3 = evaluateCircleDia(selectedCavityData.Circle0Depth) + evaluateCircleDia(selectedCavityData.GetCircleDepth(tmpStructureToStoreAddedOP.LSCircleNumber)) - evaluateCircleDia(selectedCavityData.OffsetDistance)
                Else
                    tmpStructureToStoreAddedOP.Free3 = evaluateCircleDia(selectedCavityData.GetCircleDepth(tmpStructureToStoreAddedOP.LSCircleNumber)) - evaluateCircleDia(selectedCavityData.OffsetDistance)
                End If

            Catch ex As Exception

            End Try

            ' Feature tree and graphics updates stay off during deletion and are turned back on
            ' below, before the new cavity is built.
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            partDoc.ActiveView.EnableGraphicsUpdate = False
            Dim x, v As Double
            ' The host's X and Y dimensions are read now, while its feature still exists.
            x = evaluateCircleDia(selectedCavityData.CavityXDim)
            v = evaluateCircleDia(selectedCavityData.CavityYDim)

            ' A host that is not an advanced hole cavity is deleted outright. For an advanced hole
            ' host, only its emboss text sketches are deleted, after recording them in
            ' AttachedStampings.
            If (oOrificePlugFormObj.optMergeCavities.Checked And selectedCavityData.IsAdvanceHoleCavity) = False Then
                layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, selectedFeature, True, True, True)
            Else
                'Creating dictionary to store EmbossText attached to Sketch
                AttachedStampings = New Dictionary(Of String, String)
                Dim intFPEnvelopeValueToRemove As Short
                'Read Emboss Text
                If orificePlugCavity.IsFootPrint Then
                    Dim Count As Short = oCavityStructs.Count
                    For cntr = 1 To Count
                        If oCavityStructs(cntr).CavityID.Trim.ToUpperInvariant = oCavityStructs(cntr).FootPrintID.Trim.ToUpperInvariant Then
                            intFPEnvelopeValueToRemove = cntr
                        End If
                        ReadEmbossText(AttachedStampings, partDoc, oCavityStructs(cntr))
                    Next
                    oCavityStructs.Remove(intFPEnvelopeValueToRemove)
                Else
                    ReadEmbossText(AttachedStampings, partDoc, orificePlugCavity)
                End If

                ' Each recorded sketch is selected by name and deleted together with its absorbed
                ' and child features. The selection is cleared after each deletion.
                For cntr = 0 To AttachedStampings.Count - 1
                    Dim bRet = partDoc.Extension.SelectByID2(AttachedStampings.Keys(cntr), "SKETCH", 0.0, 0.0, 0.0, False, 0, Nothing, 0)
                    bRet = partDoc.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Absorbed Or swDeleteSelectionOptions_e.swDelete_Children)
                    partDoc.ClearSelection2(True)
                Next
            End If

            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True
            partDoc.ActiveView.EnableGraphicsUpdate = True

            ' The face reference is restored from the safe entity taken before the deletion.
            FaceObj = SelectCircle
            SelectCircle = Nothing

            ' The merge call passes the saved structures, CodeData and host dimensions. The
            ' rebuild afterwards regenerates the part.
            CreateOrificePlugOnCavityHI(oOrificePlugFormObj, orificePlugCavity, FaceObj, InsertionPointObj, dAngleBeta, dAngleAlpha, oCavityStructs, CodeData, x, v, oEmbossText)
            partDoc.GraphicsRedraw2()
            partDoc.EditRebuild3()
            oCavityStructs = Nothing
            CodeData = Nothing
            oFormStruct = Nothing
        Else 'just change the corner against last settings
            ' Stacking path: the plug's depth grows by the height that GetCavityHeightForOrifice
            ' derives from the plug diameter and the host. An empty depth is replaced by that
            ' height.
            If Trim(orificePlugCavity.Circle0Depth) <> "" Then
                orificePlugCavity.Circle0Depth = evaluateCircleDia(orificePlugCavity.Circle0Depth) + GetCavityHeightForOrifice(swApp, partDoc, LengthUnit, evaluateCircleDia(orificePlugCavity.Circle0Dia), selectedCavityData)
            Else
                orificePlugCavity.Circle0Depth = GetCavityHeightForOrifice(swApp, partDoc, LengthUnit, evaluateCircleDia(orificePlugCavity.Circle0Dia), selectedCavityData)
            End If

            'insert point in model coord for footprints
            If selectedCavityData.IsFootPrint And Not selectedCavityData.IsVirtual Then selectedCavityData.CavityCenterModelCord(InsertionPointObj)
            'update the depth of the last step (in this case, always step 12)
            UpdateLastStepDepth(orificePlugCavity, CDbl(orificePlugCavity.Circle0Depth) - TotalCavityHeight)
            ' UpdateLastStepDepth above received the full growth over the original plug depth,
            ' covering both the alpha deepening and the added height. For a virtual sun cavity, a
            ' positive OffsetDistance is then subtracted from whichever of circle 12 and circle 0
            ' depths are positive.
            If selectedCavityData.IsSunCavity And selectedCavityData.IsVirtual Then
                Dim DistDifference As Double
                DistDifference = evaluateCircleDia(selectedCavityData.OffsetDistance)

                If DistDifference > 0 Then

                    If evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                        orificePlugCavity.Circle12Depth = CStr(Math.Round(evaluateCircleDia(orificePlugCavity.Circle12Depth) - DistDifference, nDecimalDepth))

                    End If
                    If evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        ' Circle0Depth is rounded to 4 places when circle 12 still has a positive
                        ' depth, otherwise to nDecimalDepth places.
                        If evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                            orificePlugCavity.Circle0Depth = CStr(Math.Round(evaluateCircleDia(orificePlugCavity.Circle0Depth) - DistDifference, 4))

                        Else
                            orificePlugCavity.Circle0Depth = CStr(Math.Round(evaluateCircleDia(orificePlugCavity.Circle0Depth) - DistDifference, nDecimalDepth))

                        End If
                    End If
                End If
            Else
                ' Without the sun offset the depths are only rounded, following the same 4-place
                ' rule for Circle0Depth.
                If evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                    orificePlugCavity.Circle12Depth = CStr(Math.Round(evaluateCircleDia(orificePlugCavity.Circle12Depth), nDecimalDepth))
                    If evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        orificePlugCavity.Circle0Depth = CStr(Math.Round(evaluateCircleDia(orificePlugCavity.Circle0Depth), 4))
                    End If

                Else
                    If evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        orificePlugCavity.Circle0Depth = CStr(Math.Round(evaluateCircleDia(orificePlugCavity.Circle0Depth), nDecimalDepth))
                    End If
                End If
            End If
            'Create orifice
            CreateOrificePlugOnCavityHI(oOrificePlugFormObj, orificePlugCavity, FaceObj, InsertionPointObj, dAngleBeta, dAngleAlpha, Nothing, Nothing, 0, 0, oEmbossText)
        End If
        ' Only local references are released. Shared state such as NetNameColl and
        ' tmpStructureToStoreAddedOP stays as set for later code.
        oCavityStructs = Nothing
        FaceObj = Nothing

        InsertionPointObj = Nothing
        SelectCircle = Nothing
        ocav = Nothing
        CodeData = Nothing
        oFeature = Nothing
        Return True

    End Function


End Class
