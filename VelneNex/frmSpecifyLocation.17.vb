' Checks whether a cavity placed at a chosen location on a block face would leave the part or run
' into other geometry. GetFPPoints offsets the chosen point by the cavity's X and Y dimensions
' along two axes picked by the face letter, and optionally rotates that point about the face
' normal. It then casts a face-selection ray through the point with the SolidWorks
' MultiSelectByRay call. The selection helpers judge the faces the ray picks, and the answer comes
' back through ByRef flags and a cavity-type string. It reads shared state (swApp, swMathUtil,
' oUtil, LengthUnit, oCavityStruct, mdlInsertCavity.oFaceToInsert), which must be set before it
' runs.
Imports VESTDatabaseUtility980
Imports System.Math
Imports VestLocalization
Imports VESTCavityGraphics980
Imports VESTCavityStructure980
Imports TeltaTo980
Imports VESTReadCavityData980
Imports VESTCavityBrowser980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTMDToolsSettings980
Imports VESTVirtualFeature980
Imports VESTExtrudeSketch980
Imports ColorCavity
Imports VESTLockCheck980

Imports System.Windows.Forms
Imports VESTCavityBrowser980.frmCavityBrowser
Imports VESTAssyEnvelope980


Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' isFPoutside is set True with cavitytype = CavityType when the offset point is judged off the
    ''' part. isFPIntersecting is set True with cavitytype = PortApplicationName when an
    ''' intersection is reported. Neither flag is ever set to False here, so the caller must
    ''' initialise both. An unrecognised FaceSide matches no case and leaves every output untouched.
    ''' </summary>
    Private Sub GetFPPoints(ByVal FaceSide As String, ByVal oSelectionPoint As MathPoint, ByVal cavityStructure As CCavityStructure, ByRef isFPoutside As Boolean, ByRef isFPIntersecting As Boolean, ByRef cavitytype As String, Optional ByVal isFPOnCutFace As Boolean = False)

        Dim swModel As ModelDoc2
        ' The ray is cast against whichever document is active when this runs, and that document's
        ' selection is the one appended to and cleared below.
        swModel = swApp.ActiveDoc

        Dim isFPselected As Boolean = False
        ' rayDir uses the MultiSelectByRay parameter layout: elements 0 to 2 are the ray origin, 3
        ' to 5 the direction, and 6 the radius around the ray within which faces are picked.
        Dim rayDir(6) As Double
        ' This value ends up in rayDir(6) as the pick radius, so it is in the same units as the
        ' ray coordinates.
        Dim clearance As Double = 0.0045 'define the tolerance 
        Dim normVector As MathVector
        ' The direction is the negated normal of the face the cavity is being inserted on; a
        ' normal of (0, 0, 1) gives a ray direction of (0, 0, -1).
        normVector = swMathUtil.CreateVector(mdlInsertCavity.oFaceToInsert.Normal)
        Dim rayTempArray(2) As Double
        rayTempArray(0) = normVector.ArrayData(0) * -1
        rayTempArray(1) = normVector.ArrayData(1) * -1
        rayTempArray(2) = normVector.ArrayData(2) * -1
        Dim rayVector As MathVector
        rayVector = swMathUtil.CreateVector(rayTempArray)
        ' Direction and radius are filled once here and shared by every face case, including the
        ' second casts in the BH branches, which only rewrite elements 0 to 2.
        rayDir(3) = rayVector.ArrayData(0)
        rayDir(4) = rayVector.ArrayData(1)
        rayDir(5) = rayVector.ArrayData(2)
        rayDir(6) = clearance
        Dim arrFPCentre(2) As Double
        ' fpLocatorPoint is the offset point whose coordinates become the ray origin; each case
        ' builds its own from arrFPCentre.
        Dim fpLocatorPoint As MathPoint

        ' Each face letter maps the X and Y offsets onto a different pair of model axes with its
        ' own signs. Otherwise all six cases run the same steps: BH pre-check, ray cast, outside
        ' test, BH intersection check and re-cast, selection processing, then clear.
        Select Case FaceSide

            Case "B"
                ' Face B adds both offsets in the XY plane and keeps Z. A selection point (0.010,
                ' 0.020, 0.050) with converted X and Y offsets of 0.003 and 0.004 gives the centre
                ' (0.013, 0.024, 0.050).
                arrFPCentre(0) = EvaluateToDoubleT(oSelectionPoint.ArrayData(0)) + oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                arrFPCentre(1) = EvaluateToDoubleT(oSelectionPoint.ArrayData(1)) + oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                arrFPCentre(2) = EvaluateToDoubleT(oSelectionPoint.ArrayData(2))

                ' The coordinates are wrapped in a MathPoint so they can go through the optional
                ' rotation and be read back through ArrayData.
                fpLocatorPoint = CreatePoint(swMathUtil, arrFPCentre(0), arrFPCentre(1), arrFPCentre(2))

                ' This test reads the form-level oCavityStruct, not the cavityStructure parameter.
                ' When its FPEnvelopeAngle is non-empty, the offset point is replaced by
                ' GetPointAccordingToRotation's result, built from the selection point and the
                ' unreversed normal.
                If oCavityStruct.FPEnvelopeAngle <> "" Then
                    fpLocatorPoint = GetPointAccordingToRotation(oSelectionPoint, normVector, fpLocatorPoint)
                End If

                rayDir(0) = fpLocatorPoint.ArrayData(0)
                rayDir(1) = fpLocatorPoint.ArrayData(1)
                ' For face B the origin keeps the point's X and Y, but Z is forced to 0. The
                ' example therefore casts from (0.013, 0.024, 0) along the reversed normal.
                rayDir(2) = 0

                ' Cavity types are compared after ToUpperInvariant, so "bh" and "BH" take the same
                ' path.
                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    ' First BH check, with the last argument True, runs before any ray is cast for
                    ' this point. If it reports True, the point counts as outside and the method
                    ' returns at once.
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, True) = True Then
                        'ask this call whether to continue or not
                        swModel.ClearSelection2(True)
                        ' Outside results report the cavity type, while the intersection results
                        ' further down report the port application name instead.
                        isFPoutside = True : cavitytype = cavityStructure.CavityType
                        Return
                    End If
                End If

                ' Type 2 selects faces and True appends to the existing selection, so each face
                ' found within the pick radius along the ray is added. The return is False when
                ' nothing gets selected.
                isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)
                ' A miss means the point is off the part for every type except BH. A BH skips this
                ' exit and is judged by its second check instead.
                If (isFPselected = False And cavityStructure.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant) Then
                    cavitytype = cavityStructure.CavityType
                    isFPoutside = True : Exit Sub
                End If

                'Added for BHs
                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    ' Second BH check, with the last argument False, runs after the cast. True
                    ' means the BH is reported as intersecting, and the method returns with
                    ' isFPIntersecting set.
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, False) = True Then

                        swModel.ClearSelection2(True)
                        isFPIntersecting = True : cavitytype = cavityStructure.PortApplicationName
                        Return
                    Else
                        ' Otherwise the selection is cleared and the identical ray is cast again,
                        ' so the processing below sees a single fresh set of faces from this ray.
                        ' The result of this cast is not tested.
                        swModel.ClearSelection2(True)
                        rayDir(0) = fpLocatorPoint.ArrayData(0)
                        rayDir(1) = fpLocatorPoint.ArrayData(1)
                        rayDir(2) = 0
                        isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)
                    End If
                End If

                ' On a cut face the picked faces are judged by ProcessSelectionMgr against
                ' oFaceToInsert; otherwise ProcessSelectionMangerForIntersection decides using the
                ' face letter. If isFPOnCutFace is True and ProcessSelectionMgr returns False, the
                ' ElseIf is not evaluated and the case falls through with no flag set.
                If isFPOnCutFace = True Then
                    If ProcessSelectionMgr(oFaceToInsert) = True Then
                        swModel.ClearSelection2(True)
                        cavitytype = cavityStructure.PortApplicationName
                        isFPIntersecting = True
                        Return
                    End If
                ElseIf ProcessSelectionMangerForIntersection(FaceSide) = True Then
                    swModel.ClearSelection2(True)
                    isFPIntersecting = True
                    cavitytype = cavityStructure.PortApplicationName
                    Return
                End If
                ' Reaching this point means nothing was reported. The selection is cleared and
                ' both flags keep the caller's values.
                swModel.ClearSelection2(True)

            Case "F"
                ' Face F mirrors B along X by subtracting the X offset. The example point gives
                ' (0.007, 0.024, 0.050).
                arrFPCentre(0) = EvaluateToDoubleT(oSelectionPoint.ArrayData(0)) - oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                arrFPCentre(1) = EvaluateToDoubleT(oSelectionPoint.ArrayData(1)) + oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                arrFPCentre(2) = EvaluateToDoubleT(oSelectionPoint.ArrayData(2))
                fpLocatorPoint = CreatePoint(swMathUtil, arrFPCentre(0), arrFPCentre(1), arrFPCentre(2))

                If oCavityStruct.FPEnvelopeAngle <> "" Then
                    fpLocatorPoint = GetPointAccordingToRotation(oSelectionPoint, normVector, fpLocatorPoint)
                End If
                ' Unlike B, F keeps all three coordinates of the offset point in the ray origin.
                rayDir(0) = fpLocatorPoint.ArrayData(0)
                rayDir(1) = fpLocatorPoint.ArrayData(1)
                rayDir(2) = fpLocatorPoint.ArrayData(2)


                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, True) = True Then
                        'ask this call whether to continue or not
                        swModel.ClearSelection2(True)
                        isFPoutside = True : cavitytype = cavityStructure.CavityType
                        Return
                    End If
                End If

                ' Same cast as for B, but from the full three-dimensional origin.
                isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)
                If (isFPselected = False And cavityStructure.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant) Then
                    isFPoutside = True : cavitytype = cavityStructure.CavityType
                    Exit Sub
                End If
                'Added for BHs
                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, False) = True Then

                        swModel.ClearSelection2(True)
                        isFPIntersecting = True : cavitytype = cavityStructure.PortApplicationName
                        Return
                    Else
                        ' The re-cast rebuilds the same full-coordinate origin used by the first F
                        ' cast.
                        swModel.ClearSelection2(True)
                        rayDir(0) = fpLocatorPoint.ArrayData(0)
                        rayDir(1) = fpLocatorPoint.ArrayData(1)
                        rayDir(2) = fpLocatorPoint.ArrayData(2)
                        isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)
                    End If
                End If


                If isFPOnCutFace = True Then
                    If ProcessSelectionMgr(oFaceToInsert) = True Then
                        swModel.ClearSelection2(True)
                        cavitytype = cavityStructure.PortApplicationName
                        isFPIntersecting = True
                        Return
                    End If
                ElseIf ProcessSelectionMangerForIntersection(FaceSide) = True Then
                    swModel.ClearSelection2(True)
                    isFPIntersecting = True
                    cavitytype = cavityStructure.PortApplicationName
                    Return
                End If
                ' Clearing here leaves no selection behind for the next check.
                swModel.ClearSelection2(True)

            Case "A"

                ' Face A works in the XZ plane, adding the X offset to x and subtracting the Y
                ' offset from z. The example gives (0.013, 0.020, 0.046).
                arrFPCentre(0) = EvaluateToDoubleT(oSelectionPoint.ArrayData(0)) + oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                arrFPCentre(1) = EvaluateToDoubleT(oSelectionPoint.ArrayData(1))
                arrFPCentre(2) = EvaluateToDoubleT(oSelectionPoint.ArrayData(2)) - oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)

                fpLocatorPoint = CreatePoint(swMathUtil, arrFPCentre(0), arrFPCentre(1), arrFPCentre(2))

                If oCavityStruct.FPEnvelopeAngle <> "" Then
                    fpLocatorPoint = GetPointAccordingToRotation(oSelectionPoint, normVector, fpLocatorPoint)
                End If
                rayDir(0) = fpLocatorPoint.ArrayData(0)
                ' For A the origin's Y is forced to 0, where B zeroes Z instead.
                rayDir(1) = 0
                rayDir(2) = fpLocatorPoint.ArrayData(2)

                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, True) = True Then
                        'ask this call whether to continue or not
                        swModel.ClearSelection2(True)
                        isFPoutside = True : cavitytype = cavityStructure.CavityType
                        Return
                    End If
                End If

                isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)
                ' As with B and F, only non-BH types exit as outside on a missed ray.
                If (isFPselected = False And cavityStructure.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant) Then
                    isFPoutside = True : cavitytype = cavityStructure.CavityType
                    Exit Sub

                End If
                'Added for BHs
                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, False) = True Then

                        swModel.ClearSelection2(True)
                        isFPIntersecting = True : cavitytype = cavityStructure.PortApplicationName
                        Return
                    Else
                        swModel.ClearSelection2(True)
                        rayDir(0) = fpLocatorPoint.ArrayData(0)
                        ' The re-cast keeps Y at 0 so it matches the first A cast.
                        rayDir(1) = 0
                        rayDir(2) = fpLocatorPoint.ArrayData(2)
                        isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)
                    End If
                End If

                ' Same selection processing as the other faces; its result decides between an
                ' intersection report and the clear below.
                If isFPOnCutFace = True Then
                    If ProcessSelectionMgr(oFaceToInsert) = True Then
                        swModel.ClearSelection2(True)
                        cavitytype = cavityStructure.PortApplicationName
                        isFPIntersecting = True
                        Return
                    End If
                ElseIf ProcessSelectionMangerForIntersection(FaceSide) = True Then
                    swModel.ClearSelection2(True)
                    isFPIntersecting = True
                    cavitytype = cavityStructure.PortApplicationName
                    Return
                End If
                swModel.ClearSelection2(True)

            Case "C"

                ' Face C adds both offsets in the XZ plane. The example gives (0.013, 0.020,
                ' 0.054), which differs from A only in the sign of the z offset.
                arrFPCentre(0) = EvaluateToDoubleT(oSelectionPoint.ArrayData(0)) + oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                arrFPCentre(1) = EvaluateToDoubleT(oSelectionPoint.ArrayData(1))
                arrFPCentre(2) = EvaluateToDoubleT(oSelectionPoint.ArrayData(2)) + oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                fpLocatorPoint = CreatePoint(swMathUtil, arrFPCentre(0), arrFPCentre(1), arrFPCentre(2))

                If oCavityStruct.FPEnvelopeAngle <> "" Then
                    fpLocatorPoint = GetPointAccordingToRotation(oSelectionPoint, normVector, fpLocatorPoint)
                End If
                ' C, like F and E, uses the full offset point as the ray origin.
                rayDir(0) = fpLocatorPoint.ArrayData(0)
                rayDir(1) = fpLocatorPoint.ArrayData(1)
                rayDir(2) = fpLocatorPoint.ArrayData(2)

                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, True) = True Then
                        'ask this call whether to continue or not
                        swModel.ClearSelection2(True)
                        isFPoutside = True : cavitytype = cavityStructure.CavityType
                        Return
                    End If
                End If

                isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)

                ' A miss exits as outside here too, except for BH.
                If (isFPselected = False And cavityStructure.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant) Then
                    isFPoutside = True : cavitytype = cavityStructure.CavityType
                    Exit Sub
                End If
                'Added for BHs
                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, False) = True Then

                        swModel.ClearSelection2(True)
                        isFPIntersecting = True : cavitytype = cavityStructure.PortApplicationName
                        Return
                    Else
                        swModel.ClearSelection2(True)
                        rayDir(0) = fpLocatorPoint.ArrayData(0)
                        rayDir(1) = fpLocatorPoint.ArrayData(1)
                        rayDir(2) = fpLocatorPoint.ArrayData(2)
                        isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)
                    End If
                End If
                ' Selection processing and clearing follow the same rules as for B.
                If isFPOnCutFace = True Then
                    If ProcessSelectionMgr(oFaceToInsert) = True Then
                        swModel.ClearSelection2(True)
                        cavitytype = cavityStructure.PortApplicationName
                        isFPIntersecting = True
                        Return
                    End If
                ElseIf ProcessSelectionMangerForIntersection(FaceSide) = True Then
                    swModel.ClearSelection2(True)
                    isFPIntersecting = True
                    cavitytype = cavityStructure.PortApplicationName
                    Return
                End If
                swModel.ClearSelection2(True)

            Case "D"

                ' Face D leaves x unchanged, adds the Y offset to y and adds the X offset to z,
                ' swapping which dimension drives which axis compared with A and C. The example
                ' gives (0.010, 0.024, 0.053).
                arrFPCentre(0) = EvaluateToDoubleT(oSelectionPoint.ArrayData(0))
                arrFPCentre(1) = EvaluateToDoubleT(oSelectionPoint.ArrayData(1)) + oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                arrFPCentre(2) = EvaluateToDoubleT(oSelectionPoint.ArrayData(2)) + oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                fpLocatorPoint = CreatePoint(swMathUtil, arrFPCentre(0), arrFPCentre(1), arrFPCentre(2))

                If oCavityStruct.FPEnvelopeAngle <> "" Then
                    fpLocatorPoint = GetPointAccordingToRotation(oSelectionPoint, normVector, fpLocatorPoint)
                End If
                ' For D the origin's X is forced to 0, the counterpart of B zeroing Z and A
                ' zeroing Y.
                rayDir(0) = 0
                rayDir(1) = fpLocatorPoint.ArrayData(1)
                rayDir(2) = fpLocatorPoint.ArrayData(2)

                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, True) = True Then
                        'ask this call whether to continue or not  
                        swModel.ClearSelection2(True)
                        isFPoutside = True : cavitytype = cavityStructure.CavityType
                        Return
                    End If
                End If

                isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)

                If (isFPselected = False And cavityStructure.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant()) Then
                    isFPoutside = True : cavitytype = cavityStructure.CavityType
                    Exit Sub
                End If

                'Added for BHs 
                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpper Then
                    ' Same second BH check as for the other faces, reached only for BH types after
                    ' the first cast.
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, False) = True Then


                        swModel.ClearSelection2(True)
                        isFPIntersecting = True : cavitytype = cavityStructure.PortApplicationName
                        Return
                    Else
                        swModel.ClearSelection2(True)
                        ' The re-cast keeps X at 0 so it matches the first D cast.
                        rayDir(0) = 0
                        rayDir(1) = fpLocatorPoint.ArrayData(1)
                        rayDir(2) = fpLocatorPoint.ArrayData(2)
                        isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)
                    End If
                End If
                If isFPOnCutFace = True Then
                    If ProcessSelectionMgr(oFaceToInsert) = True Then
                        swModel.ClearSelection2(True)
                        cavitytype = cavityStructure.PortApplicationName
                        isFPIntersecting = True
                        Return
                    End If
                ElseIf ProcessSelectionMangerForIntersection(FaceSide) = True Then
                    swModel.ClearSelection2(True)
                    isFPIntersecting = True
                    cavitytype = cavityStructure.PortApplicationName
                    Return
                End If
                swModel.ClearSelection2(True)

            Case "E"

                ' Face E adds the Y offset to y and subtracts the X offset from z, mirroring D
                ' along Z. The example gives (0.010, 0.024, 0.047).
                arrFPCentre(0) = EvaluateToDoubleT(oSelectionPoint.ArrayData(0))
                arrFPCentre(1) = EvaluateToDoubleT(oSelectionPoint.ArrayData(1)) + oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                arrFPCentre(2) = EvaluateToDoubleT(oSelectionPoint.ArrayData(2)) - oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                fpLocatorPoint = CreatePoint(swMathUtil, arrFPCentre(0), arrFPCentre(1), arrFPCentre(2))

                If oCavityStruct.FPEnvelopeAngle <> "" Then
                    fpLocatorPoint = GetPointAccordingToRotation(oSelectionPoint, normVector, fpLocatorPoint)
                End If
                ' E keeps the full offset point as the ray origin.
                rayDir(0) = fpLocatorPoint.ArrayData(0)
                rayDir(1) = fpLocatorPoint.ArrayData(1)
                rayDir(2) = fpLocatorPoint.ArrayData(2)

                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, True) = True Then
                        'ask this call whether to continue or not
                        swModel.ClearSelection2(True)
                        isFPoutside = True : cavitytype = cavityStructure.CavityType
                        Return
                    End If
                End If

                ' Cast, outside test and BH checks match the other faces from here on.
                isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)

                If (isFPselected = False And cavityStructure.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant) Then
                    isFPoutside = True : cavitytype = cavityStructure.CavityType
                    Exit Sub
                End If
                'Added for BHs
                If cavityStructure.CavityType.ToUpperInvariant = "BH".ToUpper Then
                    If AreBHsOutsideBlockOrIntersectingWithOtherCavity(FaceSide, rayDir, fpLocatorPoint, swModel, cavityStructure, False) = True Then

                        swModel.ClearSelection2(True)
                        isFPIntersecting = True : cavitytype = cavityStructure.PortApplicationName
                        Return
                    Else
                        swModel.ClearSelection2(True)
                        rayDir(0) = fpLocatorPoint.ArrayData(0)
                        rayDir(1) = fpLocatorPoint.ArrayData(1)
                        rayDir(2) = fpLocatorPoint.ArrayData(2)
                        isFPselected = swModel.MultiSelectByRay(rayDir, 2, True)
                    End If
                End If
                ' Cut-face and intersection processing run exactly as in the other cases.
                If isFPOnCutFace = True Then
                    If ProcessSelectionMgr(oFaceToInsert) = True Then
                        swModel.ClearSelection2(True)
                        cavitytype = cavityStructure.PortApplicationName
                        isFPIntersecting = True
                        Return
                    End If
                ElseIf ProcessSelectionMangerForIntersection(FaceSide) = True Then
                    swModel.ClearSelection2(True)
                    isFPIntersecting = True
                    cavitytype = cavityStructure.PortApplicationName
                    Return
                End If
                ' With no intersection reported, E ends like every other case by clearing the
                ' selection and leaving the flags unchanged.
                swModel.ClearSelection2(True)

        End Select


    End Sub


End Class
