' Builds a revolved cavity as one SolidWorks Advanced Hole feature by turning a table of up to 13
' diameter/limit/angle rows into an ordered list of cylinder and cone-frustum hole elements.
' CreateCavityWithParamHole first selects the placement face or offset plane. It then reads the
' rows and the sorted step pairs produced by ExtractCavityData and walks the rows in order,
' keeping a running depth cursor (PrevLimDiaHole) that records where the last element ended. Each
' element built by the CreateCylinder/CreateConeFrustum helpers is appended to advHoleArr. The
' list only becomes geometry when it is wrapped and passed to the feature manager's AdvancedHole
' call; in edit mode the list is handed back without creating a feature.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Math

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Returns True once the Advanced Hole feature is created, or once the element list is built
    ''' when foredit is True. Returns False when selection fails, when the picked face belongs to a
    ''' hole-wizard, emboss or revolved-cut feature, when IsDiaDifferenceValid rejects the data, or
    ''' when AdvancedHole returns Nothing (ToShift is then set to 1). advHoleArr is ByRef and is
    ''' only ever grown, so new elements follow anything the caller already put in it, and the
    ''' caller reads the full list from it afterwards, which is how edit mode gets its result.
    ''' </summary>
    Private Function CreateCavityWithParamHole(ByRef oCavityStruct As VESTCavityStructure980.CCavityStructure, _
                ByRef oPt1 As MathPoint, _
                ByRef Axis As SketchSegment, _
                ByRef oLnForPl As SketchSegment, _
                ByRef OffsetPlaneFeature As Feature, _
                ByVal oFaceNorm As MathVector, _
                Optional ByVal foredit As Boolean = False, _
                Optional ByRef advHoleArr() As AdvancedHoleElementData = Nothing, _
                Optional ByRef ToShift As Short = 0, _
                Optional oFaceName As String = Nothing) As Boolean

        ' Any runtime error, including a failed COM call, moves on to the next statement instead
        ' of leaving the function, so the result is decided by the explicit checks below; the
        ' leftover error is cleared at the end.
        On Error Resume Next
        ' Class-level collections are replaced on every call; the ReDim without Preserve below
        ' likewise gives oPortDimParametersName a fresh 7-by-3 array.
        oParametersName = New Collection
        Dim retval As Boolean
        ' Row n of DiaAngHDataActual (n = 0..12) is read as diameter in column 0, axial limit in
        ' column 1 and an angle in radians in column 2 (it is compared with pi/2 and passed to
        ' Tan); a zero diameter marks an empty row. DiaAngHDataSort holds step start and end
        ' positions in columns 0 and 1 and is read at rows 1..numDiaSort only.
        Dim DiaAngHDataActual(12, 2) As Double
        Dim DiaAngHDataSort(6, 2) As Double
        Dim numDiaSort As Short
        Dim k As Short
        Dim BetaLim As Double
        Dim i As Short
        Dim NumOfPort As Short
        Dim TapPortIndex As Short
        Dim PrevPortLim As Double
        Dim TapDepth As Double
        Dim PrevLimDiaHole As Double
        Dim AngTapDia(12) As Short
        ReDim oPortDimParametersName(6, 2)
        Dim ptreleaceDia As Double
        Dim ptreleaceDia1 As Double
        Dim PrevTapHoleFlangeLim As Double
        Dim currLimDiaHole As Double
        Dim InterAdd As Double = 0.5
        Dim LessDiaVal As Short
        Dim Tap(12) As Double
        Dim oFaceNorAc(2) As Double
        Dim AssyWrapperArray() As System.Runtime.InteropServices.DispatchWrapper = Nothing
        Dim ApInfo As Object
        Dim TapHoleNoRem As Boolean
        Dim PrevTapDia As Double
        Dim TempDia As Double
        Dim DiaDiff As Double
        Dim tapt As Double
        Dim tapt1 As Double
        Dim DiaAngHoleToNoPortBetween As Double
        Dim AngleHoleThis As Double
        Dim currTapDia As Double
        Dim StepHole As Double
        Dim FirS As Boolean
        Dim CallCylAfterTap As Boolean
        Dim SideStep As Boolean
        Dim NextStepZeroExt As Boolean
        Dim StepHoleLim As Double
        Dim IsStepDepthMoreThanRadius As Boolean
        Dim PortDia As Double
        Dim NotLimit As Boolean

        ' Face or plane selection happens only when creating a new feature; in edit mode nothing
        ' is selected and only the element list is built.
        If foredit = False Then
            ' Offset holes and sun cavities are placed on the offset plane, selected by name at
            ' oPt1; other cavities select the face hit by a ray from oPt1 along oFaceNorm, with
            ' 0.0045 passed as the ray radius. Except on the refusal path, the selection made here
            ' stays active for the AdvancedHole call at the end.
            If IsOffsetHole Then
                retval = partDoc.Extension.SelectByID2(OffsetPlaneFeature.Name, "PLANE", oPt1.ArrayData(0), _
                                                           oPt1.ArrayData(1), oPt1.ArrayData(2), False, 256, Nothing, 0)
            ElseIf oCavityStruct.IsSunCavity = True Then
                retval = partDoc.Extension.SelectByID2(OffsetPlaneFeature.Name, "PLANE", oPt1.ArrayData(0), _
                                                       oPt1.ArrayData(1), oPt1.ArrayData(2), False, 256, Nothing, 0)
            Else
                retval = partDoc.Extension.SelectByRay(oPt1.ArrayData(0), oPt1.ArrayData(1), oPt1.ArrayData(2), _
                                                     oFaceNorm.ArrayData(0), oFaceNorm.ArrayData(1), oFaceNorm.ArrayData(2), _
                                                       0.0045, swSelectType_e.swSelFACES, False, 256, 0)
            End If

            ' Without a selection there is nowhere to place the feature, so the function gives up
            ' before any element is built.
            If retval = False Then
                CreateCavityWithParamHole = False
                Exit Function
            End If
            Dim oSelectionMgr As SelectionMgr = partDoc.SelectionManager
            If oSelectionMgr Is Nothing = False Then
                ' Selection indices are 1-based, so passing the count fetches the most recently
                ' selected object, which is the one picked just above.
                Dim oFaceObject As Face2 = oSelectionMgr.GetSelectedObject5(oSelectionMgr.GetSelectedObjectCount)
                If oFaceObject Is Nothing = False Then
                    Dim oFeature As Feature = oFaceObject.GetFeature
                    If oFeature Is Nothing = False Then
                        ' Both sides are upper-cased, so the type test ignores case. Besides
                        ' hole-wizard faces, faces of emboss and revolved-cut features are refused
                        ' too, and the selection is cleared so nothing stays picked after the
                        ' refusal.
                        If oFeature.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Or oFeature.GetTypeName.ToUpperInvariant = "Emboss".ToUpperInvariant Or oFeature.GetTypeName.ToUpperInvariant = "RevCut".ToUpperInvariant Then
                            'Preventing Cavity By Revolution When Selected Face of Advanced Hole Wizard
                            partDoc.ClearSelection2(True)
                            CreateCavityWithParamHole = False
                            oSelectionMgr = Nothing
                            oFaceObject = Nothing
                            oFeature = Nothing
                            Exit Function
                        End If
                        oSelectionMgr = Nothing
                        oFaceObject = Nothing
                        oFeature = Nothing
                    End If
                End If
            End If

        End If

        ' Degrees to radians: an AngleBeta of 30 gives 30 × 3.14159265358979 / 180 ≈ 0.5236.
        BetaLim = (oCavityStruct.AngleBeta * 3.14159265358979) / 180.0

        ' After this call the code reads DiaAngHDataActual, DiaAngHDataSort and numDiaSort as the
        ' cavity description; every depth and diameter below comes from these arrays.
        Call ExtractCavityData(oCavityStruct, DiaAngHDataActual, DiaAngHDataSort, numDiaSort, LessDiaVal)

        ' Data failing the diameter-difference check is rejected before any element is appended,
        ' so advHoleArr is left as the caller passed it.
        If IsDiaDifferenceValid(DiaAngHDataActual) = False Then
            CreateCavityWithParamHole = False
            Exit Function
        End If

        ' PrevPortLim is the axial position where the current row's straight section begins.
        ' PrevTapDia, which starts at 0, holds the diameter of the last segment cut, and the
        ' same-diameter checks below only fire once it is positive.
        PrevPortLim = 0
        TapHoleNoRem = False
        CallCylAfterTap = True 'for italian planest problem
        ' Cone angles in degrees for the tiny transition cones. 27 is used by default, and 45 only
        ' where CheckPortExistsInBetwennStepAndEndInMiddleCone returns True; each is converted to
        ' internal units where it is used.
        DiaAngHoleToNoPortBetween = 27
        AngleHoleThis = 45
        IsStepDepthMoreThanRadius = False
        PortDia = 0
        NotLimit = False

        ' PrevLimDiaHole is the depth cursor: an element's depth is its end position minus this
        ' value, and the cursor moves to that end right after. Example: with the cursor at 0.01, a
        ' step ending at 0.015 gives a 0.005 deep element and leaves the cursor at 0.015.
        PrevLimDiaHole = 0
        NumOfPort = 0
        'Some Logic to place taparing cylinder
        While (NumOfPort <= 12)
            ' Rows 0 to 12 are visited in order, and per-row flags are cleared here.
            ' NextStepZeroExt marks that a partly contained step was cut (it also limits the
            ' last-row branch to one use). FirS marks a step that started strictly inside the row,
            ' and TapHoleNoRem a fully contained step; TapDepth is found again below.
            NextStepZeroExt = False
            TapHoleNoRem = False
            FirS = False
            TapDepth = 0

            ' This parses as (PrevTapHoleFlangeLim = 0) = False. A nonzero flange limit left by
            ' the previous row becomes this row's starting limit, and it has to be read before it
            ' is cleared a few statements later.
            If PrevTapHoleFlangeLim = 0 = False Then
                PrevPortLim = PrevTapHoleFlangeLim
            End If

            CallCylAfterTap = True

            currLimDiaHole = 0
            PrevTapHoleFlangeLim = 0
            ' Empty rows add nothing and go straight to the next row. Because PrevTapHoleFlangeLim
            ' was just cleared, the next non-empty row keeps the PrevPortLim it had before.
            If (DiaAngHDataActual(NumOfPort, 0) = 0) = False Then
                'If creating cone/frustum with more than one port we first need to create normal frustums with bolts 
                'must save the diameter for next hole
                PortDia = DiaAngHDataActual(NumOfPort, 0)
                ' currLimDiaHole is the axial end of this row's straight section. PortDia keeps
                ' the row's diameter as read, before any swap below changes the array entry.
                currLimDiaHole = DiaAngHDataActual(NumOfPort, 1)
                ' TapDepth receives the diameter of the first later non-empty row, and setting k
                ' to 13 ends the scan. If no later row exists it stays 0, which selects the
                ' no-later-port branches below. Example: with rows 0 and 3 non-empty, at row 0
                ' TapDepth is row 3's diameter and TapPortIndex is 3.
                For k = NumOfPort To 12
                    If TapDepth = 0 And Not (DiaAngHDataActual(k, 0) = 0) And (Not NumOfPort = k) Then
                        TapDepth = DiaAngHDataActual(k, 0)
                        TapPortIndex = k
                        k = 13
                    End If
                Next

                ' An angle of pi/2 means no taper, so the flange limit equals the row limit.
                ' Otherwise the taper from this diameter down to TapDepth runs (D − TapDepth) /
                ' (2·tan angle) further. Worked: D 0.02, TapDepth 0.01, angle pi/4 and limit 0.03
                ' give 0.03 + 0.01/2 = 0.035.
                If IsTendsToZero(DiaAngHDataActual(NumOfPort, 2) - 1.570796326794895) Then
                    PrevTapHoleFlangeLim = currLimDiaHole
                    CallCylAfterTap = True
                Else
                    PrevTapHoleFlangeLim = currLimDiaHole + (DiaAngHDataActual(NumOfPort, 0) - TapDepth) / (2 * Tan(DiaAngHDataActual(NumOfPort, 2)))
                    CallCylAfterTap = False

                End If

                ' The taper is clipped so it never runs past the next row's limit: with the 0.035
                ' above and a next row ending at 0.032, PrevTapHoleFlangeLim becomes 0.032. Row 12
                ' has no next row and is not clipped.
                If NumOfPort <> 12 Then
                    If Not DiaAngHDataActual(NumOfPort + 1, 0) = 0 Then
                        If PrevTapHoleFlangeLim > DiaAngHDataActual(NumOfPort + 1, 1) Then
                            PrevTapHoleFlangeLim = DiaAngHDataActual(NumOfPort + 1, 1)
                        End If
                    End If
                End If

                'nothing is added if the holes are of same dia
                If Not IsTendsToZero(PrevPortLim - currLimDiaHole) Then

                    ' tapt and tapt1 are the same tiny length used two ways. tapt1 is the depth of
                    ' each transition cone, and tapt is subtracted from the diameter after one.
                    ' The resulting D − tapt value is what the same-diameter checks further down
                    ' detect, by rounding a difference to 7 places.
                    tapt = 0.0000002
                    tapt1 = 0.0000002
                    ' Each sorted step pair is tested against this row's straight span from
                    ' PrevPortLim to currLimDiaHole. Pairs inside the span are cut in, and pairs
                    ' that only overlap it fall to the Else branches. Every cut moves the cursor,
                    ' so the order of DiaAngHDataSort decides the element order.
                    For i = 1 To numDiaSort

                        ' This is a pair lying fully inside the span, with ends counted as inside
                        ' within tolerance. A start that coincides with PrevPortLim is moved 1e-6
                        ' later, and an end that coincides with currLimDiaHole is moved 1e-6
                        ' earlier, so no element gets zero depth.
                        If (DiaAngHDataSort(i, 0) > PrevPortLim Or IsTendsToZero(DiaAngHDataSort(i, 0) - PrevPortLim)) And (DiaAngHDataSort(i, 1) < currLimDiaHole Or IsTendsToZero(DiaAngHDataSort(i, 1) - currLimDiaHole)) Then
                            SideStep = False
                            If (IsTendsToZero(DiaAngHDataSort(i, 0) - PrevPortLim)) Then
                                StepHole = PrevPortLim + 0.000001
                            Else
                                StepHole = DiaAngHDataSort(i, 0)
                            End If

                            If (IsTendsToZero(DiaAngHDataSort(i, 1) - currLimDiaHole)) Then
                                currTapDia = (currLimDiaHole - 0.000001)
                            Else
                                currTapDia = DiaAngHDataSort(i, 1)
                            End If

                            ' Detects a row whose diameter equals the previous one's: PrevTapDia
                            ' was set to that diameter minus tapt, so the rounded difference
                            ' equals tapt. Example: a previous D of 0.02 leaves PrevTapDia at
                            ' 0.0199998, and a current D of 0.02 differs by 0.0000002 and matches.
                            ' The values are then swapped, so the row temporarily uses the reduced
                            ' diameter and PrevTapDia holds the original.
                            If PrevTapDia > 0 And (System.Math.Round(DiaAngHDataActual(NumOfPort, 0) - PrevTapDia, 7) = System.Math.Round(tapt, 7)) Then
                                TempDia = DiaAngHDataActual(NumOfPort, 0) 'backing up
                                DiaAngHDataActual(NumOfPort, 0) = PrevTapDia
                                PrevTapDia = TempDia
                                SideStep = True
                            End If

                            ' A side step first appends an extra transition cone at PrevTapDia, so
                            ' the cylinder after it is shortened by two cone depths instead of
                            ' one. The first element of an empty list is never shortened.
                            If SideStep Then
                                'This portion in several notes and lines should have a straight connection 
                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, PrevTapDia, tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                Else
                                    ReDim Preserve advHoleArr(advHoleArr.Length)
                                    advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, PrevTapDia, tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                End If

                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHole - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                Else
                                    ReDim Preserve advHoleArr(advHoleArr.Length)
                                    advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHole - PrevLimDiaHole - (2 * tapt1), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                End If

                            Else
                                ' A cylinder of the row diameter runs from the cursor to the step
                                ' start, and it is shortened by tapt1 whenever the list already
                                ' holds elements.
                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHole - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                Else
                                    ReDim Preserve advHoleArr(advHoleArr.Length)
                                    advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHole - PrevLimDiaHole - tapt1, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                End If
                            End If
                            'cone should be printed just before the port with lower dia printed
                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                            Else
                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                            End If
                            ' After the cone, the step section uses the diameter reduced by tapt
                            ' and runs from the step start to the step end. Worked: cursor 0, pair
                            ' 0.01–0.015 and D 0.02 give a 0.02 × 0.01 cylinder, a cone, then a
                            ' 0.0199998 × 0.005 cylinder, leaving the cursor at 0.015.
                            PrevTapDia = DiaAngHDataActual(NumOfPort, 0) - tapt
                            ' Every assignment to DiaDiff is followed by copying it into
                            ' PrevLimDiaHole, and some later branches read DiaDiff as the cursor.
                            DiaDiff = Abs(StepHole)
                            PrevLimDiaHole = DiaDiff

                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, currTapDia - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                            Else
                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, currTapDia - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                            End If

                            ' TapHoleNoRem records that a contained step was cut, which later
                            ' selects a far-side cone. PrevTapDia reverts to the diameter the
                            ' array entry now holds.
                            TapHoleNoRem = True
                            SideStep = False

                            PrevTapDia = DiaAngHDataActual(NumOfPort, 0)
                            DiaDiff = Abs(currTapDia)
                            PrevLimDiaHole = DiaDiff
                        Else
                            ' This is a pair starting inside the span and ending beyond the row
                            ' limit. The ElseIf that follows covers a pair ending inside the span
                            ' but starting before PrevPortLim: that pair gets one cylinder up to
                            ' its end and no cone.
                            If (DiaAngHDataSort(i, 0) > PrevPortLim Or IsTendsToZero(DiaAngHDataSort(i, 0) - PrevPortLim)) And DiaAngHDataSort(i, 0) < currLimDiaHole And (DiaAngHDataSort(i, 1) > currLimDiaHole) Then
                                'current hole heigher port
                                If NumOfPort = 12 And NextStepZeroExt = False Then
                                    If Abs(DiaAngHDataSort(i, 0) - PrevPortLim) <= 2 * tapt Then
                                        StepHoleLim = PrevPortLim + (2 * tapt)
                                    Else
                                        StepHoleLim = DiaAngHDataSort(i, 0)
                                    End If

                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHoleLim - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHoleLim - PrevLimDiaHole - tapt1, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                    End If

                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                    End If
                                    PrevTapDia = DiaAngHDataActual(NumOfPort, 0) - tapt
                                    DiaDiff = Abs(StepHoleLim)
                                    PrevLimDiaHole = DiaDiff

                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        If NumOfPort = 12 Then
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                        Else
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                        End If
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        If NumOfPort = 12 Then
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                        Else
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                        End If

                                    End If


                                    PrevTapDia = DiaAngHDataActual(NumOfPort, 0) - tapt
                                    DiaDiff = Abs(currLimDiaHole)
                                    PrevLimDiaHole = DiaDiff
                                    NextStepZeroExt = True
                                Else
                                    ' A step starting at PrevPortLim gets a 1e-6 cylinder of the
                                    ' row diameter, then a reduced-diameter cylinder that runs to
                                    ' the row limit.
                                    If (IsTendsToZero(DiaAngHDataSort(i, 0) - PrevPortLim)) Then
                                        StepHoleLim = PrevPortLim + 0.000001

                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHoleLim - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHoleLim - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                        End If
                                        PrevTapDia = DiaAngHDataActual(NumOfPort, 0) - tapt
                                        DiaDiff = Abs(StepHoleLim)
                                        PrevLimDiaHole = DiaDiff

                                        'this is condition for opposite flange for taper 
                                        If NumOfPort > 0 = True And NumOfPort < 12 = True And TapDepth = 0 And IsTendsToZero(currLimDiaHole - PrevTapHoleFlangeLim) = False Then
                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                            End If
                                            PrevTapDia = DiaAngHDataActual(NumOfPort, 0) - tapt
                                            DiaDiff = Abs(PrevTapHoleFlangeLim)
                                            PrevLimDiaHole = DiaDiff

                                        Else
                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, PrevTapDia, Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                            End If
                                            PrevTapDia = DiaAngHDataActual(NumOfPort, 0) - tapt
                                            DiaDiff = Abs(currLimDiaHole)
                                            PrevLimDiaHole = DiaDiff
                                            NextStepZeroExt = True
                                        End If
                                    Else
                                        ' A step starting strictly inside the span is cut up to
                                        ' its start and then capped by a transition cone. The
                                        ' cone's angle is 45 degrees when
                                        ' CheckPortExistsInBetwennStepAndEndInMiddleCone returns
                                        ' True and 27 otherwise, and FirS records this case for
                                        ' the closing code below.
                                        StepHoleLim = DiaAngHDataSort(i, 0)

                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHoleLim - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHoleLim - PrevLimDiaHole - tapt1, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                        End If

                                        If CheckPortExistsInBetwennStepAndEndInMiddleCone(currLimDiaHole, PrevTapHoleFlangeLim, DiaAngHDataSort(i, 1)) Then
                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(AngleHoleThis, swAngleUnit_e.swDEGREES), LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(AngleHoleThis, swAngleUnit_e.swDEGREES), LengthUnit)
                                            End If
                                        Else
                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                            End If
                                        End If

                                        PrevTapDia = DiaAngHDataActual(NumOfPort, 0) - tapt
                                        DiaDiff = Abs(StepHoleLim)
                                        PrevLimDiaHole = DiaDiff
                                        FirS = True
                                        NextStepZeroExt = True
                                    End If
                                End If
                            ElseIf DiaAngHDataSort(i, 1) > PrevPortLim = True And IsTendsToZero(DiaAngHDataSort(i, 1) - PrevPortLim) = False And (DiaAngHDataSort(i, 1) < currLimDiaHole Or IsTendsToZero(DiaAngHDataSort(i, 1) - currLimDiaHole)) Then
                                'for step diameter greater than previous cylinder

                                If IsTendsToZero(DiaAngHDataSort(i, 1) - currLimDiaHole) Then
                                    ' The 1e-6 nudge keeps the cylinder's end strictly before the
                                    ' row limit, as in the fully contained case.
                                    StepHoleLim = currLimDiaHole - 0.000001
                                Else
                                    StepHoleLim = DiaAngHDataSort(i, 1)
                                End If

                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHoleLim - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                Else
                                    ReDim Preserve advHoleArr(advHoleArr.Length)
                                    advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), StepHoleLim - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                End If

                                PrevTapDia = DiaAngHDataActual(NumOfPort, 0) - tapt
                                DiaDiff = Abs(StepHoleLim)
                                PrevLimDiaHole = DiaDiff
                                NextStepZeroExt = True

                            End If
                        End If
                    Next

                    ' After the pairs are handled, whatever is left between the cursor and the row
                    ' limit is filled. Nothing is added if the cursor already sits at
                    ' currLimDiaHole.
                    If Not IsTendsToZero(PrevLimDiaHole - currLimDiaHole) Then
                        ' For the first row with no later port, a single cylinder over the row's
                        ' full limit is the whole cavity. Outside edit mode the feature is created
                        ' at once, and in both modes the function returns True without visiting
                        ' the other rows.
                        If NumOfPort = 0 And TapDepth = 0 Then
                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), DiaAngHDataActual(NumOfPort, 1), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                            Else
                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), DiaAngHDataActual(NumOfPort, 1), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                            End If

                            PrevLimDiaHole = currLimDiaHole
                            If foredit = False Then
                                AssyWrapperArray = ObjectArrayToDispatchWrapperArray(advHoleArr)
                                oAdvHolefeature = swfeatmngr.AdvancedHole(AssyWrapperArray, Nothing, False, False, ApInfo)
                                If oAdvHolefeature Is Nothing = True Then
                                    ToShift = 1
                                    CreateCavityWithParamHole = False
                                    Exit Function

                                End If

                            End If
                            Return True
                        End If

                        'cylinder after tap
                        If NumOfPort > 0 = True And NumOfPort < 12 = True And TapDepth = 0 Then

                            ' Middle rows with no later port get a cylinder from the cursor to the
                            ' row limit, and the cursor is then placed at the flange limit.
                            If IsTendsToZero(PrevLimDiaHole - PrevTapHoleFlangeLim) = False Then

                                If IsTendsToZero(currLimDiaHole - PrevTapHoleFlangeLim) = False Then

                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                    End If

                                Else
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), Abs(currLimDiaHole - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                    End If
                                End If
                                PrevTapDia = DiaAngHDataActual(NumOfPort, 0)
                                DiaDiff = PrevTapHoleFlangeLim
                                PrevLimDiaHole = DiaDiff
                            End If
                        Else
                            ' On the last row, when the cursor already lies past the row limit,
                            ' the span from the cursor to the flange limit is closed by a cone at
                            ' the row's own angle; otherwise a cylinder reaches the row limit.
                            ' Either way the cursor ends at currLimDiaHole.
                            If NumOfPort = 12 Then
                                If currLimDiaHole - DiaDiff < 0 Then
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), PrevTapHoleFlangeLim - DiaDiff, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), PrevTapHoleFlangeLim - DiaDiff, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    End If
                                Else
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), currLimDiaHole - DiaDiff, DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), currLimDiaHole - DiaDiff, DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                    End If
                                End If
                                PrevTapDia = DiaAngHDataActual(NumOfPort, 0)
                                DiaDiff = currLimDiaHole
                                PrevLimDiaHole = DiaDiff
                            Else
                                ' This handles other rows when the cursor is still short of the
                                ' row limit. The same-diameter swap is repeated here, and it sets
                                ' NotLimit when it fires.
                                If DiaDiff < currLimDiaHole Then
                                    NotLimit = False
                                    If PrevTapDia > 0 And System.Math.Round(DiaAngHDataActual(NumOfPort, 0) - PrevTapDia, 7) = System.Math.Round(tapt, 7) Then
                                        NotLimit = True
                                        TempDia = DiaAngHDataActual(NumOfPort, 0) 'backing up
                                        DiaAngHDataActual(NumOfPort, 0) = PrevTapDia
                                        PrevTapDia = TempDia
                                    End If

                                    ' After a same-diameter swap a near-side transition cone is
                                    ' added, unless a step already ended in a cone (FirS).
                                    ' Otherwise, after a contained step, a far-side cone at the
                                    ' row diameter is added.
                                    If NotLimit And Not FirS Then
                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, PrevTapDia, tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, PrevTapDia, tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                        End If
                                    ElseIf TapHoleNoRem Then
                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateConeFrustumFarSideUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumFarSideUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), tapt1, utility.ChangeValueInInternalUnitAngle(DiaAngHoleToNoPortBetween, swAngleUnit_e.swDEGREES), LengthUnit)
                                        End If
                                    End If

                                    ' With a real taper and no later port, the closing cylinder
                                    ' passes False and the cursor jumps to the flange limit. In
                                    ' the other cases it passes True and the cursor stops at the
                                    ' row limit.
                                    If Not IsTendsToZero(currLimDiaHole - PrevTapHoleFlangeLim) And Not (NumOfPort = 12) And TapDepth = 0 Then
                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), Abs(currLimDiaHole - DiaDiff), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), Abs(currLimDiaHole - DiaDiff), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                        End If
                                        PrevTapDia = DiaAngHDataActual(NumOfPort, 0)
                                        DiaDiff = PrevTapHoleFlangeLim
                                        PrevLimDiaHole = DiaDiff
                                    Else
                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), Abs(currLimDiaHole - DiaDiff), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                        Else
                                            ' And binds tighter than Or, so this test reads (Not
                                            ' FirS And NextStepZeroExt) Or TapHoleNoRem; in those
                                            ' cases one cone depth tapt1 is taken off the
                                            ' cylinder.
                                            If Not FirS And NextStepZeroExt Or TapHoleNoRem Then
                                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), Abs(currLimDiaHole - DiaDiff - tapt1), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), Abs(currLimDiaHole - DiaDiff), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                            End If
                                        End If
                                        PrevTapDia = DiaAngHDataActual(NumOfPort, 0)
                                        DiaDiff = currLimDiaHole
                                        PrevLimDiaHole = DiaDiff
                                    End If
                                    NotLimit = False
                                End If
                            End If
                        End If

                    End If
                End If

                'Some Logic to place cone only there is change in beta limit if slope is not constant

                Dim ConeChk1 As Boolean = False
                Dim ConeChk2 As Boolean = False
                ' With no taper (row limit equal to flange limit within tolerance), the taper
                ' section is skipped and the next row starts.
                If IsTendsToZero(currLimDiaHole - PrevTapHoleFlangeLim) = True Then
                    GoTo color2
                End If

                ' This is a second pass over the step pairs, now against the taper span from
                ' currLimDiaHole to PrevTapHoleFlangeLim. Inside the taper, the diameter at axial
                ' position x is TapDepth + 2·(flange limit − x)·tan angle, which at x =
                ' currLimDiaHole gives back the row diameter.
                For i = 1 To numDiaSort

                    'SAME CONDITION AS FIRST SORT BUT INSTEAD OF PORT DIA THIS TIME SECOND DIA IS USED AND REPLACED
                    If IsTendsToZero(DiaAngHDataSort(i, 0) - currLimDiaHole) = False And IsTendsToZero(DiaAngHDataSort(i, 1) - PrevTapHoleFlangeLim) = False And DiaAngHDataSort(i, 0) > currLimDiaHole And DiaAngHDataSort(i, 1) < PrevTapHoleFlangeLim Then
                        ' This is a pair lying strictly inside the taper, with key as its start
                        ' and key1 as its end.
                        Dim key As Double = DiaAngHDataSort(i, 0)
                        Dim key1 As Double = DiaAngHDataSort(i, 1)

                        ' Worked: TapDepth 0.01, flange limit 0.035, key 0.032 and angle pi/4 give
                        ' 0.01 + 2·0.003·1 = 0.016 as the diameter at the step start.
                        ptreleaceDia = TapDepth + ((2 * (PrevTapHoleFlangeLim - key) * (Tan(DiaAngHDataActual(NumOfPort, 2)))))
                        IsStepDepthMoreThanRadius = False
                        ' The flag is set when the cursor still sits exactly on the row limit, so
                        ' nothing of the taper has been cut yet. In that case the segments are
                        ' cone frustums at the row angle instead of cylinders at the interpolated
                        ' diameters.
                        If IsTendsToZero(PrevTapHoleFlangeLim - currLimDiaHole) = False And currLimDiaHole = PrevLimDiaHole Then
                            IsStepDepthMoreThanRadius = True
                        End If

                        If IsStepDepthMoreThanRadius = True Then
                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), key - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                            Else
                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), key - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                            End If

                        Else
                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                If NumOfPort = 12 Then
                                    advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia, key - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                Else
                                    advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia, key - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                End If
                            Else

                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                If NumOfPort = 12 Then
                                    advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia, key - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                Else
                                    advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia, key - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                End If

                            End If

                        End If
                        ' After the first segment the cursor is at key. In the cone case the
                        ' diameter carried into the next segment is reduced by tapt.
                        PrevTapDia = ptreleaceDia
                        DiaDiff = Abs(key)
                        PrevLimDiaHole = DiaDiff
                        If IsStepDepthMoreThanRadius = True Then
                            ptreleaceDia = ptreleaceDia - tapt
                        End If

                        ' This is the taper diameter at the pair's end, used by the cylinder from
                        ' key to key1; the cone case keeps the reduced ptreleaceDia instead.
                        ptreleaceDia1 = TapDepth + ((2 * (PrevTapHoleFlangeLim - key1) * (Tan(DiaAngHDataActual(NumOfPort, 2)))))

                        If IsStepDepthMoreThanRadius = True Then
                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, ptreleaceDia, Abs(key1 - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                            Else
                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, ptreleaceDia, Abs(key1 - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                            End If
                        Else
                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                If NumOfPort = 12 Then
                                    advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia1, Abs(key1 - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                Else
                                    advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia1, Abs(key1 - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                End If
                            Else
                                ReDim Preserve advHoleArr(advHoleArr.Length)
                                If NumOfPort = 12 Then
                                    advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia1, Abs(key1 - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                Else
                                    advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia1, Abs(key1 - PrevLimDiaHole), DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                End If
                            End If

                        End If


                        ' The cursor ends at key1, and PrevTapDia at the taper diameter there,
                        ' ready for the next pair or the closing cone.
                        IsStepDepthMoreThanRadius = False
                        PrevTapDia = ptreleaceDia1
                        DiaDiff = Abs(key1)
                        PrevLimDiaHole = DiaDiff
                    Else
                        ' This is a pair starting inside the taper and running to or past the
                        ' flange limit. ConeOut3 marks a start on the row limit and ConeOut2 a
                        ' cursor already beyond the row limit; either of these, or a cursor
                        ' exactly on the row limit, chooses a cone.
                        If DiaAngHDataSort(i, 0) > currLimDiaHole And DiaAngHDataSort(i, 0) < PrevTapHoleFlangeLim And (DiaAngHDataSort(i, 1) > PrevTapHoleFlangeLim Or IsTendsToZero(DiaAngHDataSort(i, 1) - PrevTapHoleFlangeLim)) Then
                            'current dthe hole is heiger the port hole then
                            Dim keys As Double
                            Dim ConeOut2 As Boolean = False
                            Dim ConeOut3 As Boolean = False

                            If IsTendsToZero(DiaAngHDataSort(i, 0) - currLimDiaHole) Then
                                ConeOut3 = True
                            End If
                            keys = DiaAngHDataSort(i, 0)
                            ptreleaceDia = TapDepth + ((2 * (PrevTapHoleFlangeLim - keys) * (Tan(DiaAngHDataActual(NumOfPort, 2)))))

                            IsStepDepthMoreThanRadius = False
                            If IsTendsToZero(PrevTapHoleFlangeLim - currLimDiaHole) = False And currLimDiaHole = PrevLimDiaHole Then
                                IsStepDepthMoreThanRadius = True
                            End If

                            If IsStepDepthMoreThanRadius = False Then
                                If IsTendsToZero(PrevTapHoleFlangeLim - currLimDiaHole) = False And currLimDiaHole < PrevLimDiaHole Then
                                    IsStepDepthMoreThanRadius = True
                                    ConeOut2 = True
                                End If
                            End If

                            If IsStepDepthMoreThanRadius = True Then
                                'Outside Cone
                                If ConeOut3 Then
                                    ' The cone runs from the cursor all the way to the flange
                                    ' limit, and the cursor is placed there afterwards.
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), PrevTapHoleFlangeLim - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), PrevTapHoleFlangeLim - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    End If
                                ElseIf ConeOut2 Then
                                    ' The cone starts at PrevTapDia, the diameter where the
                                    ' previous segment ended, and reaches the step start.
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, PrevTapDia, keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, PrevTapDia, keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    End If
                                Else
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    End If
                                End If

                            Else
                                ' Without a cone, a cylinder of the row diameter reaches the step
                                ' start, and row 12 passes False.
                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    If NumOfPort = 12 Then
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                    Else
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                    End If
                                Else
                                    ReDim Preserve advHoleArr(advHoleArr.Length)
                                    If NumOfPort = 12 Then
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                    Else
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                    End If
                                End If
                            End If

                            ' PrevTapDia becomes the taper diameter at the step start, reduced by
                            ' tapt when a cone other than the full-length one was used.
                            If IsStepDepthMoreThanRadius And Not ConeOut3 Then
                                PrevTapDia = ptreleaceDia - tapt
                            Else
                                PrevTapDia = ptreleaceDia
                            End If

                            If ConeOut3 Then
                                DiaDiff = Abs(PrevTapHoleFlangeLim)
                            Else
                                DiaDiff = Abs(keys)
                            End If
                            PrevLimDiaHole = DiaDiff
                            IsStepDepthMoreThanRadius = False
                            ConeOut2 = False
                            ConeOut3 = False

                        Else
                            ' This is a pair ending inside the taper and starting at or before the
                            ' row limit. The segment runs from the cursor to the pair's end and
                            ' uses the taper diameter at that end.
                            If IsTendsToZero(DiaAngHDataSort(i, 1) - currLimDiaHole) = False And DiaAngHDataSort(i, 1) > currLimDiaHole And (DiaAngHDataSort(i, 1) < PrevTapHoleFlangeLim And IsTendsToZero(DiaAngHDataSort(i, 1) - PrevTapHoleFlangeLim) = False) And (DiaAngHDataSort(i, 0) < currLimDiaHole Or IsTendsToZero(DiaAngHDataSort(i, 0) - currLimDiaHole)) Then
                                Dim keys As Double = DiaAngHDataSort(i, 1)
                                ptreleaceDia = TapDepth + ((2 * (PrevTapHoleFlangeLim - keys) * (Tan(DiaAngHDataActual(NumOfPort, 2)))))

                                IsStepDepthMoreThanRadius = False
                                If IsTendsToZero(PrevTapHoleFlangeLim - currLimDiaHole) = False And currLimDiaHole = PrevLimDiaHole Then
                                    IsStepDepthMoreThanRadius = True
                                End If

                                If IsStepDepthMoreThanRadius = True Then
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                                    End If

                                Else
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        If NumOfPort = 12 Then
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia, keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                        Else
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia, keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                        End If
                                    Else
                                        ReDim Preserve advHoleArr(advHoleArr.Length)
                                        If NumOfPort = 12 Then
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia, keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), False, LengthUnit)
                                        Else
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, ptreleaceDia, keys - PrevLimDiaHole, DiaAngHDataActual(NumOfPort, 2), True, LengthUnit)
                                        End If
                                    End If

                                End If

                                If IsStepDepthMoreThanRadius Then
                                    ' If PortDia still equals the array's diameter, no swap
                                    ' happened in this row, and the next diameter is reduced by
                                    ' two tapt instead of one.
                                    If IsTendsToZero(PortDia - DiaAngHDataActual(NumOfPort, 0)) Then
                                        PrevTapDia = ptreleaceDia - tapt * 2
                                    Else
                                        PrevTapDia = ptreleaceDia - tapt
                                    End If
                                Else
                                    PrevTapDia = ptreleaceDia
                                End If

                                DiaDiff = Abs(keys)
                                PrevLimDiaHole = DiaDiff
                                IsStepDepthMoreThanRadius = False
                            End If
                        End If
                    End If

                Next

                ' If the cursor has not reached the flange limit, a closing cone at the row angle
                ' tapers down toward the next row's diameter; row 12 never gets one.
                If Not IsTendsToZero(PrevLimDiaHole - PrevTapHoleFlangeLim) = True Then
                    If NumOfPort = 12 = False Then

                        ' This test is wider than the same-diameter test above: any row diameter
                        ' larger than PrevTapDia (to 7 places) is swapped. The closing cone
                        ' therefore starts at PrevTapDia, and PrevTapDia holds the row's own
                        ' diameter afterwards.
                        If PrevTapDia > 0 And (System.Math.Round(DiaAngHDataActual(NumOfPort, 0) - PrevTapDia, 7) = System.Math.Round(tapt, 7) OrElse System.Math.Round(DiaAngHDataActual(NumOfPort, 0) - PrevTapDia, 7) > 0) Then
                            TempDia = DiaAngHDataActual(NumOfPort, 0) 'Backed Up
                            DiaAngHDataActual(NumOfPort, 0) = PrevTapDia
                            PrevTapDia = TempDia
                        End If

                        ' tan(pi/2 − a) equals 1/tan(a), so this is the same run as the
                        ' flange-limit formula: D 0.02, TapDepth 0.01 and a = pi/4 give 0.005. The
                        ' result is clipped to the distance still left to the flange limit, for
                        ' example 0.003 when the cursor is at 0.032 and the limit is at 0.035.
                        Dim ConeDepth As Double = Tan(1.570796326794895 - DiaAngHDataActual(NumOfPort, 2)) * ((DiaAngHDataActual(NumOfPort, 0) - TapDepth) / 2)
                        If ConeDepth > PrevTapHoleFlangeLim - PrevLimDiaHole Then
                            ConeDepth = PrevTapHoleFlangeLim - PrevLimDiaHole
                        End If

                        If advHoleArr Is Nothing Then
                            ReDim advHoleArr(0)
                            advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), ConeDepth, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                        Else
                            ReDim Preserve advHoleArr(advHoleArr.Length)
                            advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAngHDataActual(NumOfPort, 0), ConeDepth, DiaAngHDataActual(NumOfPort, 2), LengthUnit)
                        End If

                        ' The next row starts from the narrow end of this cone, so PrevTapDia
                        ' becomes TapDepth, the next port's diameter.
                        PrevTapDia = TapDepth
                        DiaDiff = DiaDiff + System.Math.Abs(ConeDepth)

                        ' A cursor more than 1e-6 away from the flange limit is snapped onto it,
                        ' so the cursor agrees with the next row's PrevPortLim, which is taken
                        ' from this flange limit.
                        If System.Math.Abs(DiaDiff - PrevTapHoleFlangeLim) > 0.000001 Then
                            DiaDiff = PrevTapHoleFlangeLim
                        End If
                        PrevLimDiaHole = DiaDiff

                    End If
                End If
            End If
' Empty rows, skipped tapers and finished rows all arrive here, and this is the only place the row
' index advances.
color2:
            NumOfPort = NumOfPort + 1
        End While

        ' After all rows, the accumulated elements are wrapped as dispatch objects for the COM
        ' call and become one Advanced Hole feature on the current selection. On failure ToShift
        ' is set to 1 and False is returned; in edit mode no feature is made and the list stays in
        ' advHoleArr.
        If foredit = False Then
            AssyWrapperArray = ObjectArrayToDispatchWrapperArray(advHoleArr)
            oAdvHolefeature = swfeatmngr.AdvancedHole(AssyWrapperArray, Nothing, False, False, ApInfo)
            If oAdvHolefeature Is Nothing = True Then
                ToShift = 1
                CreateCavityWithParamHole = False
                Exit Function
            End If
        End If
        CreateCavityWithParamHole = True

        ' Clears any error that On Error Resume Next let through, so callers do not see a stale
        ' Err; this does not affect the returned value.
        If Err.Number Then Err.Clear()
    End Function

End Class
