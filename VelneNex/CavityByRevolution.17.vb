' Builds a dimensioned half-profile of a cavity inside the currently active sketch, so that every
' diameter, depth, cone angle and port edge ends up driven by a named dimension.
' CreateCavityWithParam takes the rows that ExtractCavityData fills in and draws a seed section on
' the cavity plane. It then walks up to thirteen rows, adding a straight stretch for each
' non-empty row followed by a cone or flat step, and marks port start and end points along the
' way. Dimension names are recorded with role tags in oParametersName, or for ports in
' oPortDimParametersName. Every exit closes the sketch and restores user preference toggle 9, the
' early ones through EndCavityBuildFailed.
Imports SolidWorks.Interop.swconst
Imports VelneNex.MFeature
Imports VelneNex.MCavityStructure
Imports VelneNex.MOrificePlug

Partial Public Class CavityByRevolution

#Region " Create Cavity with parameterized dimensions "
    'To create interliner semi-parameterized, I need to get the location of each parameter
    Public Function CreateCavityWithParam(ByRef oCavityStruct As VESTCavityStructure980.CCavityStructure, ByRef oPt1 As SolidWorks.Interop.sldworks.SketchPoint, ByRef Axis As SolidWorks.Interop.sldworks.SketchSegment, ByRef oLnForPl As SolidWorks.Interop.sldworks.SketchSegment) As Boolean
        ' With this in force, failing sketch API calls do not throw; execution goes on to the next
        ' line. A failed step therefore only stops the build where a result is explicitly tested
        ' for Nothing, and Err is cleared at the very end.
        On Error Resume Next
        ' Reads the current value of user preference toggle 9 and turns it off while the
        ' sketch is built. The saved value is written back before the function returns.
        Dim _blnRestoreModelMgrTreeItemSelect As Integer = swApp.GetUserPreferenceToggle(9)
        swApp.SetUserPreferenceToggle(9, False)
        ' Recreated on every call, so it only holds this build's entries. Each entry is a
        ' dimension name, a semicolon, then a role tag with a row index, such as CircleDia_0,
        ' CircleDepth_3 or CircleAngle_3.
        oParametersName = New Collection

        ' Thirteen rows of three columns. Column 0 is a diameter (the seed line below is drawn at
        ' half of it), column 1 is the depth where that row's straight stretch ends and its cone
        ' begins, and column 2 is the cone angle in radians as fed to Math.Tan. A row with 0 in
        ' column 0 is skipped entirely.
        Dim arrCircleDim(12, 2) As Double ' 1-st points radius, 2-nd = coordinate of the start point by Y , 3-d = angle of cone
        ' Port rows 1 to nNumPortPoints are read: column 0 is the depth where the port starts,
        ' column 1 the depth where it ends, and column 2 the row of oPortDimParametersName that
        ' receives its dimension names. Row 0 is never visited by the loops.
        Dim portDimPointBetweenRadius(6, 2) As Double
        Dim nNumPortPoints As Short
        Dim nIndex As Short
        Dim dWidth As Double
        'revers angle 
        Dim angleRev As Double
        ' Depth where the current row's straight stretch ends and its cone starts (column 1 of the
        ' row).
        Dim nNextPoint As Double
        ' Depth where the previous non-empty row's cone ended, which is where the current row's
        ' straight stretch begins; 0 for the first row.
        Dim nLastDiamCircPoint As Double
        ' Depth where the current row's cone ends; the next iteration copies it into
        ' nLastDiamCircPoint.
        Dim dCurrintPrevPoint As Double
        ' Diameter of the next non-empty row after the current one, or 0 when there is none, in
        ' which case the cone or step runs all the way to the axis at dStartX.
        Dim nIntrPoint As Double
        Dim bConePortIndex As Short
        ' Row index of the next non-empty row; diameter dimensions drawn at the end of a cone are
        ' tagged with this index, not the current one.
        Dim bConePortIndexToProcess As Short
        Dim ppt As Object
        ' Only receives the Select4 results; nothing reads it.
        Dim bIsAllSmall As Boolean
        Dim dStartX As Double
        ' Absolute sketch Y of the latest profile point, i.e. the depth reached so far; it is
        ' compared with a row's target depth to decide whether a closing line is still needed.
        Dim nSecondArrayIndex As Double
        ' Column 1 of each row receives the name of a port's start-depth dimension and column 2
        ' the name of its end-depth dimension.
        oPortDimParametersName = New String(6, 2) {}
        Dim dAngle1 As Double
        Dim dAngle2 As Double
        ' X position, in inches, of the next depth dimension's text; each dimension adds 0.1
        ' before use so the texts are staggered instead of stacked.
        Dim dblPercentLength As Double
        Dim sketchSegmentPerepndic As SolidWorks.Interop.sldworks.SketchSegment
        Dim geomLineSeg As SolidWorks.Interop.sldworks.SketchSegment
        ' Reference line every depth dimension is measured from; it stays Nothing until the first
        ' row sets it, either to the seed construction line or to a new construction line.
        Dim LineSegForDim As SolidWorks.Interop.sldworks.SketchSegment = Nothing
        Dim sketchSegment As SolidWorks.Interop.sldworks.SketchSegment
        Dim startPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim endPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim startSketchPt As SolidWorks.Interop.sldworks.SketchPoint 'point on the cavity plane
        Dim widthLineSeg As SolidWorks.Interop.sldworks.SketchSegment
        Dim swDispDim As SolidWorks.Interop.sldworks.DisplayDimension = Nothing
        Dim dimBetweenPt As SolidWorks.Interop.sldworks.Dimension
        Dim dimBetweenPt2 As SolidWorks.Interop.sldworks.Dimension
        ' Holds a dimension that already fixes a row boundary because a port point landed exactly
        ' on it; the closing step reuses it instead of adding a second, conflicting dimension, and
        ' it is set back to Nothing when the depth has already been named.
        Dim angleDimension1 As SolidWorks.Interop.sldworks.Dimension = Nothing
        dblPercentLength = 0.5
        Dim angleDimension2 As SolidWorks.Interop.sldworks.Dimension
        Dim DimCirc As SolidWorks.Interop.sldworks.Dimension
        Dim circleDia As SolidWorks.Interop.sldworks.Dimension
        Dim dimWidth As SolidWorks.Interop.sldworks.Dimension
        ' Outer point of the seed section on the cavity plane; its Y together with the current
        ' point's Y places depth-dimension text halfway between them.
        Dim centerSketchPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim dbMiddle As Double
        Dim bPrevPortIndex As Short

        angleRev = oCavityStruct.AngleBeta * 3.14159265358979 / 180

        Dim startPt As SolidWorks.Interop.sldworks.SketchPoint
        Dim dMaxRadius As Double
        Dim bIsPreveousProcessed As Boolean 'back port point already have vertical dimensions

        ' Fills the diameter table, the port table and the port count from the structure; apart
        ' from IsFootPrint, everything below works only from these arrays.
        ExtractCavityData(oCavityStruct, arrCircleDim, portDimPointBetweenRadius, nNumPortPoints, bPrevPortIndex)

        ' Height of the seed section: a quarter of the first diameter plus the diameter times tan
        ' 70°. For a diameter of 0.01 m that is 0.0025 + 0.01 × 2.7475 ≈ 0.02997 m.
        dWidth = arrCircleDim(0, 0) / 4 + arrCircleDim(0, 0) * Math.Tan(70 * 3.14159265358979 / 180)

        ' Requires an open sketch; the inverse transform is handed to every dimension helper
        ' together with the sketch-space text positions.
        swSketch = partDoc.GetActiveSketch2
        Transform = swSketch.ModelToSketchTransform
        InvTransform = Transform.Inverse

        ' get start point for all dimension;
        ppt = swSketch.GetSketchPoints
        ' The last entry of the sketch's point list is taken as the start point, so the newest
        ' point in the sketch has to be the one on the cavity plane; it is tied to oPt1 straight
        ' away.
        startSketchPt = ppt(UBound(ppt))
        swSketchRelMan = swSketch.RelationManager
        swsketchrel = AddRelationOfType(oPt1, startSketchPt, swConstraintType_e.swConstraintType_COINCIDENT)
        ' X of the axis; every point on a cone or step is placed at dStartX plus half its
        ' diameter.
        dStartX = startSketchPt.X
        '-----------------Drawing inteliner cavity starts here-----------------

        '__________Start with drawing seed circle__________

        'draw vertical line from cavity plane
        sketchSegmentPerepndic = partDoc.CreateLine2(startSketchPt.X, startSketchPt.Y, 0, startSketchPt.X, startSketchPt.Y + dWidth, 0)
        'this line perpendicular to cavity plane
        swsketchrel = AddRelationOfType(sketchSegmentPerepndic, oLnForPl, swConstraintType_e.swConstraintType_PERPENDICULAR)

        ' coincident relation between start of the line and oPt1
        startPt = CObj(sketchSegmentPerepndic).getstartPoint2
        ' Pinning the vertical line's start to oPt1 as well keeps the whole seed anchored to the
        ' cavity plane point even after the solver moves things.
        swsketchrel = AddRelationOfType(startPt, oPt1, swConstraintType_e.swConstraintType_COINCIDENT)

        'add linear dimension for line with interior width
        sketchSegment = sketchSegmentPerepndic
        ' Reads the live end points rather than the coordinates passed in, because the relations
        ' just added may have moved the line.
        startPoint = CObj(sketchSegment).GetStartPoint2
        endPoint = CObj(sketchSegment).GetEndPoint2
        dbMiddle = (endPoint.Y + startPoint.Y) / 2
        ' Text sits half an inch (0.0254 / 2 m) left of the line's top end and halfway up its
        ' length.
        swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
        ' Single retry with the same arguments; the same retry-once pattern is used for nearly
        ' every dimension below.
        If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
        If swDisplayDimension Is Nothing Then
            ' Leaves through the helper so the sketch is closed and toggle 9 is restored before
            ' False is returned.
            Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
        End If
        ' Kept only until the cleanup below; the width is not registered in oParametersName.
        dimWidth = swDisplayDimension.GetDimension

        ' draw line with length = radius of seed circle
        widthLineSeg = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X + arrCircleDim(0, 0) / 2, endPoint.Y, 0)
        'perpendicular to the first line
        swsketchrel = AddRelationOfType(widthLineSeg, sketchSegmentPerepndic, swConstraintType_e.swConstraintType_PERPENDICULAR)
        sketchSegment = widthLineSeg
        startPoint = CObj(sketchSegment).GetStartPoint2
        endPoint = CObj(sketchSegment).GetEndPoint2
        ' Bold linear dimension on the half-diameter line, text half an inch above its middle;
        ' this becomes the first diameter parameter.
        swDisplayDimension = CreateDimensionBold(startPoint, endPoint, (endPoint.X + startPoint.X) / 2, (endPoint.Y + startPoint.Y) / 2 + 0.0254 / 2, 0, InvTransform)
        DimCirc = swDisplayDimension.GetDimension
        strCircle0ParamName = DimCirc.Name
        ' bConePortIndex has not been assigned yet and still holds 0, so this registers as
        ' CircleDia_0.
        oParametersName.Add(strCircle0ParamName & ";CircleDia_" & bConePortIndex)

        'draw seed circle by travel second point of circ
        sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X, endPoint.Y - dWidth, 0)
        'its should be same as first line
        swsketchrel = AddRelationOfType(sketchSegment, sketchSegmentPerepndic, swConstraintType_e.swConstraintType_PARALLEL)
        ' Selecting the new line alone, then adding the vertical reference to the selection, lets
        ' SketchAddConstraints make them equal in length, so the return line drops exactly dWidth
        ' back to plane level.
        bIsAllSmall = sketchSegment.Select4(False, swSelData)
        bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
        partDoc.SketchAddConstraints("sgSAMELENGTH")
        ' The outer point of the seed on the cavity plane; the row loop starts drawing from here.
        endPoint = CObj(sketchSegment).GetEndPoint2
        'circle came to center by lines
        geomLineSeg = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, startSketchPt.X, startSketchPt.Y, 0)
        ' The construction line runs from the outer point back to the start point; its end is tied
        ' to oPt1 so the line always spans the half-diameter along the plane.
        startPt = CObj(geomLineSeg).getendpoint2
        swsketchrel = AddRelationOfType(startPt, oPt1, swConstraintType_e.swConstraintType_COINCIDENT)
        geomLineSeg.ConstructionGeometry = True
        ' Start of the construction line, i.e. the seed's outer point on the plane.
        centerSketchPoint = CObj(geomLineSeg).GetStartPoint2

        'loop through all size of cone and cut it by planes
        nLastDiamCircPoint = 0
        nSecondArrayIndex = 0

        ' Rows are walked in order 0 to 12; each non-empty row contributes a straight stretch
        ' followed by a cone or flat step, continuing from the previous row's last point.
        For bConePortIndex = 0 To 12
            bIsPreveousProcessed = False

            nIntrPoint = 0

            ' Empty rows reset dCurrintPrevPoint to 0 below; this test keeps such rows from wiping
            ' out the last real cone-end depth.
            If Not dCurrintPrevPoint = 0 Then nLastDiamCircPoint = dCurrintPrevPoint
            nNextPoint = 0
            dCurrintPrevPoint = 0
            ' data is exist
            If Not arrCircleDim(bConePortIndex, 0) = 0 Then

                ' Depth where this row's straight stretch ends.
                nNextPoint = arrCircleDim(bConePortIndex, 1)
                'if next point is exist 
                For nIndex = bConePortIndex To 12
                    If nIntrPoint = 0 And Not arrCircleDim(nIndex, 0) = 0 And Not bConePortIndex = nIndex Then
                        nIntrPoint = arrCircleDim(nIndex, 0)
                        bConePortIndexToProcess = nIndex
                        nIndex = 13 ' choose first existant point
                    End If
                Next

                ' A cone angle of π/2 means a flat step across the axis, so the cone has zero
                ' length and ends at the same depth it starts.
                If IsTendsToZero(arrCircleDim(bConePortIndex, 2) - 3.14159265358979 / 2) Then
                    dCurrintPrevPoint = nNextPoint
                Else
                    ' Axial cone length is the radial drop divided by tan of the angle. For a
                    ' diameter of 0.02 stepping down to 0.01 at 45°, (0.02 − 0.01) / (2 × 1) =
                    ' 0.005, so the cone ends 0.005 deeper than nNextPoint.
                    dCurrintPrevPoint = nNextPoint + (arrCircleDim(bConePortIndex, 0) - nIntrPoint) / (2 * Math.Tan(arrCircleDim(bConePortIndex, 2)))
                End If

                ' The previous cone already ends at this row's start depth, so no straight stretch
                ' is drawn; for row 0 the seed construction line becomes the depth reference.
                If IsTendsToZero(nLastDiamCircPoint - nNextPoint) Then
                    If bConePortIndex = 0 Then
                        LineSegForDim = geomLineSeg
                    End If
                Else
                    ' Gap size used for the tiny arcs and offsets that mark port edges: 1e-7 m, or
                    ' 2e-7 m for a footprint structure.
                    Dim someSmall As Double = 1.0E-07 * IIf(oCavityStruct.IsFootPrint, 2, 1)
                    ' Each port is tested against this row's straight stretch, from
                    ' nLastDiamCircPoint to nNextPoint: first lying wholly inside it, then
                    ' starting inside and running past its end, then ending inside it after
                    ' starting higher up.
                    For nIndex = 1 To nNumPortPoints

                        'draw line from start point with circle from port
                        If (portDimPointBetweenRadius(nIndex, 0) > nLastDiamCircPoint Or _
                            IsTendsToZero(portDimPointBetweenRadius(nIndex, 0) - nLastDiamCircPoint)) And _
                           (portDimPointBetweenRadius(nIndex, 1) < nNextPoint Or _
                           IsTendsToZero(portDimPointBetweenRadius(nIndex, 1) - nNextPoint)) Then
                            Dim ptLocalPt As Double
                            ' A port start lying on the stretch's top is moved 0.000001 deeper so
                            ' its mark does not sit on the existing corner.
                            If IsTendsToZero(portDimPointBetweenRadius(nIndex, 0) - nLastDiamCircPoint) Then
                                ptLocalPt = nLastDiamCircPoint + 0.000001
                            Else
                                ptLocalPt = portDimPointBetweenRadius(nIndex, 0)
                            End If
                            Dim ptLocalPtY As Double
                            ' Likewise, a port end lying on the stretch's bottom is moved 0.000001
                            ' shallower.
                            If IsTendsToZero(portDimPointBetweenRadius(nIndex, 1) - nNextPoint) Then
                                ptLocalPtY = nNextPoint - 0.000001
                            Else
                                ptLocalPtY = portDimPointBetweenRadius(nIndex, 1)
                            End If
                            'port start --------- Start Point
                            sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X, -ptLocalPt + someSmall, 0)
                            ' Kept so the segment drawn after the port mark can be made colinear
                            ' with it.
                            Dim startSeg1 As SolidWorks.Interop.sldworks.SketchSegment = sketchSegment
                            endPoint = CObj(sketchSegment).GetEndPoint2
                            ' Forcing this segment parallel to the vertical reference keeps the
                            ' straight stretch vertical however the dimensions change it.
                            bIsAllSmall = sketchSegment.Select4(False, swSelData)
                            bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgPARALLEL")
                            'First inter space  -------------- End Point
                            dblPercentLength += 0.1
                            ' Depth of the port start, measured from LineSegForDim. The first such
                            ' dimension goes at 0.6 × 0.0254 = 0.01524 m, the next at 0.7 ×
                            ' 0.0254, and so on.
                            swDispDim = CreateDimensionNew(LineSegForDim, _
                                                           endPoint, _
                                                           dblPercentLength * 0.0254, _
                                                           (centerSketchPoint.Y + endPoint.Y) / 2, _
                                                           0, _
                                                           InvTransform)
                            If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            dimBetweenPt = swDispDim.GetDimension
                            ' Column 2 of the port row selects which row of oPortDimParametersName
                            ' receives this start-depth name.
                            oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 1) = dimBetweenPt.Name

                            'radius -------------- End Point-- radial
                            Dim arcSegmeen As SolidWorks.Interop.sldworks.SketchSegment = partDoc.CreateArc2(endPoint.X + someSmall * 10, -ptLocalPt, 0, _
                                                                                                             endPoint.X, -ptLocalPt + someSmall, 0, _
                                                                                                             endPoint.X, -ptLocalPt - someSmall, 0, _
                                                                                                             1)
                            ' The arc's centre lies 10 × someSmall right of the line at the port
                            ' depth, and it spans from someSmall above to someSmall below it. With
                            ' someSmall = 1e-7 its radius is about 1.005e-6 m: a tiny notch that
                            ' gives the port edge its own sketch entities.
                            startPoint = CObj(arcSegmeen).GetStartPoint2
                            endPoint = CObj(arcSegmeen).GetEndPoint2
                            dbMiddle = (endPoint.Y + startPoint.Y) / 2

                            ' dimension 
                            swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                            If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                            CreateRadialDimension(partDoc, arcSegmeen, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)

                            'mass between line
                            endPoint = CObj(arcSegmeen).GetEndPoint2
                            ' Continues down from the notch to just past the port end (2 ×
                            ' someSmall shallower), at the same X as the arc's start.
                            sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, startPoint.X, -ptLocalPtY + someSmall * 2, 0)
                            startPoint = CObj(sketchSegment).GetStartPoint2
                            endPoint = CObj(sketchSegment).GetEndPoint2
                            bIsAllSmall = sketchSegment.Select4(False, swSelData)
                            bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgPARALLEL")
                            ' Making this piece colinear with the piece above the notch keeps both
                            ' halves of the wall on one vertical line.
                            bIsAllSmall = startSeg1.Select4(False, swSelData)
                            bIsAllSmall = sketchSegment.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgCOLINEAR")

                            'second inter space  -------------- End Point
                            nSecondArrayIndex = Math.Abs(endPoint.Y)

                            dblPercentLength += 0.1
                            ' Depth of the port end, measured from the same reference line,
                            ' staggered another 0.1 inch to the right.
                            swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            dimBetweenPt2 = swDispDim.GetDimension
                            ' The end-depth name goes in column 2 of the same row.
                            oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 2) = dimBetweenPt2.Name

                            ' circle depth
                            If IsTendsToZero(nNextPoint - portDimPointBetweenRadius(nIndex, 1)) Then
                                ' When the port end coincides with this row's target depth, this
                                ' dimension already fixes that depth; it is kept so the closing
                                ' step reuses it instead of adding a duplicate.
                                angleDimension1 = dimBetweenPt2
                            End If
                            ' Marks that this row already received port geometry, which the last
                            ' row's branch below checks.
                            bIsPreveousProcessed = True

                            Dim arcSegmeen2 As SolidWorks.Interop.sldworks.SketchSegment = partDoc.CreateArc2(endPoint.X + someSmall * 10, -ptLocalPtY + someSmall, 0, _
                                                                                                              endPoint.X, -ptLocalPtY + someSmall * 2, 0, _
                                                                                                              endPoint.X, -ptLocalPtY, 0, _
                                                                                                              1)
                            ' Second notch at the port end, built like the first.
                            startPoint = CObj(arcSegmeen2).GetStartPoint2
                            endPoint = CObj(arcSegmeen2).GetEndPoint2
                            dbMiddle = (endPoint.Y + startPoint.Y) / 2

                            ' dimension 
                            swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                            If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                            CreateRadialDimension(partDoc, arcSegmeen2, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)

                        ElseIf (portDimPointBetweenRadius(nIndex, 0) > nLastDiamCircPoint Or IsTendsToZero(portDimPointBetweenRadius(nIndex, 0) - nLastDiamCircPoint)) And _
                                    portDimPointBetweenRadius(nIndex, 0) < nNextPoint And _
                                    portDimPointBetweenRadius(nIndex, 1) > nNextPoint Then
                            Dim ptLocalPt As Double
                            'port start by start point ------------ Start Point
                            If bConePortIndex = 12 And Not bIsPreveousProcessed Then
                                ' Only for the last row with no port drawn yet: a start within 2 ×
                                ' someSmall of the stretch's top is pushed 3 × someSmall deeper so
                                ' it stays clear of the corner.
                                If System.Math.Abs(portDimPointBetweenRadius(nIndex, 0) - nLastDiamCircPoint) <= 2 * someSmall Then
                                    ptLocalPt = nLastDiamCircPoint + 3 * someSmall
                                Else
                                    ptLocalPt = portDimPointBetweenRadius(nIndex, 0)
                                End If

                                ' Line from the current point down to the port start, ending
                                ' someSmall short so the notch can span the port depth.
                                sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X, -ptLocalPt + someSmall, 0)
                                Dim startSeg1 As SolidWorks.Interop.sldworks.SketchSegment = sketchSegment
                                endPoint = CObj(sketchSegment).GetEndPoint2

                                bIsAllSmall = sketchSegment.Select4(False, swSelData)
                                bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
                                partDoc.SketchAddConstraints("sgPARALLEL")
                                'First inter space  -------------- End Point
                                dblPercentLength += 0.1
                                swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                If swDispDim Is Nothing Then
                                    Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                                End If
                                dimBetweenPt = swDispDim.GetDimension
                                ' Start-depth name for this port, in column 1.
                                oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 1) = dimBetweenPt.Name

                                Dim arcSegmeen2 As SolidWorks.Interop.sldworks.SketchSegment = partDoc.CreateArc2(endPoint.X + someSmall * 10, -ptLocalPt, 0, _
                                                                                                                  endPoint.X, -ptLocalPt + someSmall, 0, _
                                                                                                                  endPoint.X, -ptLocalPt - someSmall, 0, _
                                                                                                                  1)
                                ' Only this branch tests the arc for Nothing before reading its
                                ' ends.
                                If arcSegmeen2 IsNot Nothing Then
                                    startPoint = CObj(arcSegmeen2).GetStartPoint2
                                    endPoint = CObj(arcSegmeen2).GetEndPoint2
                                    dbMiddle = (endPoint.Y + startPoint.Y) / 2

                                    ' dimension 
                                    swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                                    If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                                    CreateRadialDimension(partDoc, arcSegmeen2, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                                End If

                                'full circle
                                sketchSegment = partDoc.CreateLine2(endPoint.X, -ptLocalPt - someSmall, 0, endPoint.X, -nNextPoint, 0)
                                ' The port runs past this stretch, so the wall is continued to the
                                ' row's full depth right away; the line starts someSmall below the
                                ' port depth, at the bottom of the notch.
                                startPoint = CObj(sketchSegment).GetStartPoint2
                                endPoint = CObj(sketchSegment).GetEndPoint2

                                bIsAllSmall = sketchSegment.Select4(False, swSelData)
                                bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
                                partDoc.SketchAddConstraints("sgPARALLEL")
                                bIsAllSmall = startSeg1.Select4(False, swSelData)
                                bIsAllSmall = sketchSegment.Select4(True, swSelData)
                                ' Colinear with the piece above the notch, as in the other
                                ' branches.
                                partDoc.SketchAddConstraints("sgCOLINEAR")

                                'second inter space  -------------- End Point
                                nSecondArrayIndex = Math.Abs(endPoint.Y)

                                ' Depth dimension for this row's end. Rows 0 and 12 measure from
                                ' the seed construction line, all others from LineSegForDim; up to
                                ' three attempts are made before giving up.
                                dblPercentLength += 0.1
                                'depth 
                                If (bConePortIndex = 0 Or bConePortIndex = 12) Then
                                    swDispDim = CreateDimensionNew(geomLineSeg, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                Else
                                    swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                End If
                                If swDispDim Is Nothing Then
                                    If (bConePortIndex = 0 Or bConePortIndex = 12) Then
                                        swDispDim = CreateDimensionNew(geomLineSeg, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                    Else
                                        swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                    End If
                                End If
                                If swDispDim Is Nothing Then
                                    If (bConePortIndex = 0 Or bConePortIndex = 12) Then
                                        swDispDim = CreateDimensionNew(geomLineSeg, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                    Else
                                        swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                    End If
                                End If
                                If swDispDim Is Nothing Then
                                    Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                                End If
                                DimCirc = swDispDim.GetDimension
                                ' Registers the row's depth, so CircleDepth_n always comes from
                                ' the dimension placed right here.
                                oParametersName.Add(DimCirc.Name & ";CircleDepth_" & bConePortIndex)
                                ' Cleared because this row's depth already has its own dimension;
                                ' the check after the port loop then finds nothing to reuse and
                                ' adds no duplicate.
                                angleDimension1 = Nothing
                                bIsPreveousProcessed = True
                            ElseIf IsTendsToZero(portDimPointBetweenRadius(nIndex, 0) - nLastDiamCircPoint) Then

                                ' Port start coincides with the stretch's top: it is moved
                                ' 0.000001 deeper, then handled like the previous branch.
                                ptLocalPt = nLastDiamCircPoint + 0.000001
                                sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X, -ptLocalPt + someSmall, 0)
                                Dim startSeg1 As SolidWorks.Interop.sldworks.SketchSegment = sketchSegment
                                endPoint = CObj(sketchSegment).GetEndPoint2

                                bIsAllSmall = sketchSegment.Select4(False, swSelData)
                                bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
                                partDoc.SketchAddConstraints("sgPARALLEL")
                                'First inter space  -------------- End Point
                                dblPercentLength += 0.1
                                swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                If swDispDim Is Nothing Then
                                    Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                                End If
                                dimBetweenPt = swDispDim.GetDimension
                                ' Start-depth name, column 1.
                                oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 1) = dimBetweenPt.Name

                                Dim arcSegmeen2 As SolidWorks.Interop.sldworks.SketchSegment = partDoc.CreateArc2(endPoint.X + someSmall * 10, -ptLocalPt, 0, _
                                                                                                                  endPoint.X, -ptLocalPt + someSmall, 0, _
                                                                                                                  endPoint.X, -ptLocalPt - someSmall, 0, _
                                                                                                                  1)
                                startPoint = CObj(arcSegmeen2).GetStartPoint2
                                endPoint = CObj(arcSegmeen2).GetEndPoint2
                                dbMiddle = (endPoint.Y + startPoint.Y) / 2

                                ' dimension 
                                swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                                If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                                CreateRadialDimension(partDoc, arcSegmeen2, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)

                                'full circle
                                sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X, -nNextPoint, 0)
                                ' Wall from the notch's end down to the row's full depth.
                                startPoint = CObj(sketchSegment).GetStartPoint2
                                endPoint = CObj(sketchSegment).GetEndPoint2

                                bIsAllSmall = sketchSegment.Select4(False, swSelData)
                                bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
                                partDoc.SketchAddConstraints("sgPARALLEL")
                                bIsAllSmall = startSeg1.Select4(False, swSelData)
                                bIsAllSmall = sketchSegment.Select4(True, swSelData)
                                partDoc.SketchAddConstraints("sgCOLINEAR")

                                'second inter space  -------------- End Point
                                nSecondArrayIndex = Math.Abs(endPoint.Y)
                                ' Depth dimension for the row end, with the same choice of
                                ' reference line and the same three attempts as above.
                                dblPercentLength += 0.1
                                If bConePortIndex = 0 Or bConePortIndex = 12 Then
                                    swDispDim = CreateDimensionNew(geomLineSeg, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                Else
                                    swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                End If
                                If swDispDim Is Nothing Then
                                    If bConePortIndex = 0 Or bConePortIndex = 12 Then
                                        swDispDim = CreateDimensionNew(geomLineSeg, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                    Else
                                        swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                    End If
                                End If
                                If swDispDim Is Nothing Then
                                    If bConePortIndex = 0 Or bConePortIndex = 12 Then
                                        swDispDim = CreateDimensionNew(geomLineSeg, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                    Else
                                        swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                    End If
                                End If
                                If swDispDim Is Nothing Then
                                    Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                                End If
                                DimCirc = swDispDim.GetDimension
                                ' Depth registered here; clearing angleDimension1 keeps the
                                ' closing step from adding it again.
                                oParametersName.Add(DimCirc.Name & ";CircleDepth_" & bConePortIndex)
                                angleDimension1 = Nothing
                                bIsPreveousProcessed = True
                            Else
                                'port start by start point ------------ Start Point
                                ptLocalPt = portDimPointBetweenRadius(nIndex, 0)

                                ' General case: the port starts inside the stretch and runs beyond
                                ' it. Only the start is marked here; the closing step after the
                                ' loop draws the rest down to the row depth.
                                sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X, -ptLocalPt + someSmall, 0)
                                Dim startSeg1 As SolidWorks.Interop.sldworks.SketchSegment = sketchSegment
                                endPoint = CObj(sketchSegment).GetEndPoint2

                                'First inter space  -------------- End Point
                                dblPercentLength += 0.1
                                ' Two tries in the usual order, then a third with the point and
                                ' line swapped. If all three fail the build goes on without
                                ' recording a name.
                                swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(endPoint, LineSegForDim, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                                If Not swDispDim Is Nothing Then
                                    dimBetweenPt = swDispDim.GetDimension
                                    oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 1) = dimBetweenPt.Name
                                    ' A start within tolerance of this row's depth already fixes
                                    ' that depth, so it is kept for reuse by the closing step.
                                    If IsTendsToZero(nNextPoint - portDimPointBetweenRadius(nIndex, 0)) Then
                                        angleDimension1 = dimBetweenPt
                                    End If
                                End If

                                ' Notch at the port start, as in the other branches.
                                Dim arcSegmeen2 As SolidWorks.Interop.sldworks.SketchSegment = partDoc.CreateArc2(endPoint.X + someSmall * 10, -ptLocalPt, 0, _
                                                                                                                  endPoint.X, -ptLocalPt + someSmall, 0, _
                                                                                                                  endPoint.X, -ptLocalPt - someSmall, 0, _
                                                                                                                  1)
                                startPoint = CObj(arcSegmeen2).GetStartPoint2
                                endPoint = CObj(arcSegmeen2).GetEndPoint2
                                dbMiddle = (endPoint.Y + startPoint.Y) / 2

                                ' dimension 
                                swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                                If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                                CreateRadialDimension(partDoc, arcSegmeen2, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)

                                ' Parallel and colinear constraints applied through the selection,
                                ' as in the other branches.
                                bIsAllSmall = sketchSegment.Select4(False, swSelData)
                                bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
                                partDoc.SketchAddConstraints("sgPARALLEL")
                                bIsAllSmall = startSeg1.Select4(False, swSelData)
                                bIsAllSmall = sketchSegment.Select4(True, swSelData)
                                partDoc.SketchAddConstraints("sgCOLINEAR")

                                ' Depth reached is the notch's lower end, so the closing step
                                ' still draws down to nNextPoint.
                                nSecondArrayIndex = Math.Abs(endPoint.Y)
                                bIsPreveousProcessed = True
                            End If

                        ElseIf portDimPointBetweenRadius(nIndex, 1) > nLastDiamCircPoint And _
                               Not IsTendsToZero(portDimPointBetweenRadius(nIndex, 1) - nLastDiamCircPoint) And _
                               (portDimPointBetweenRadius(nIndex, 1) < nNextPoint Or IsTendsToZero(portDimPointBetweenRadius(nIndex, 1) - nNextPoint)) Then
                            ' start by y
                            Dim ptLocalPtY As Double
                            ' Port begins above this stretch and ends inside it; only its end gets
                            ' a mark. An end exactly on the row depth is moved 0.000001 shallower.
                            If IsTendsToZero(portDimPointBetweenRadius(nIndex, 1) - nNextPoint) Then
                                ptLocalPtY = nNextPoint - 0.000001
                            Else
                                ptLocalPtY = portDimPointBetweenRadius(nIndex, 1)
                            End If

                            ' Line down to 2 × someSmall short of the port end, leaving room for
                            ' the notch drawn below it.
                            sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X, -ptLocalPtY + someSmall * 2, 0)
                            Dim startSeg1 As SolidWorks.Interop.sldworks.SketchSegment = sketchSegment
                            startPoint = CObj(sketchSegment).GetStartPoint2
                            endPoint = CObj(sketchSegment).GetEndPoint2

                            bIsAllSmall = sketchSegment.Select4(False, swSelData)
                            bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgPARALLEL")
                            ' Colinear with itself here, since startSeg1 is this same segment.
                            bIsAllSmall = startSeg1.Select4(False, swSelData)
                            bIsAllSmall = sketchSegment.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgCOLINEAR")

                            dblPercentLength += 0.1
                            ' End-depth dimension for this port, measured from the reference line.
                            swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            dimBetweenPt2 = swDispDim.GetDimension
                            ' End-depth name, column 2.
                            oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 2) = dimBetweenPt2.Name
                            ' circle depth
                            If IsTendsToZero(nNextPoint - portDimPointBetweenRadius(nIndex, 1)) Then
                                ' An end on the row depth fixes that depth, so it is kept for the
                                ' closing step.
                                angleDimension1 = dimBetweenPt2
                            End If
                            nSecondArrayIndex = Math.Abs(endPoint.Y)

                            ' This notch starts at the current point and goes 2 × someSmall
                            ' deeper, with its centre 10 × someSmall to the right.
                            Dim arcSegmeen2 As SolidWorks.Interop.sldworks.SketchSegment = partDoc.CreateArc2(endPoint.X + someSmall * 10, endPoint.Y - someSmall, 0, _
                                                                                                              endPoint.X, endPoint.Y, 0, _
                                                                                                              endPoint.X, endPoint.Y - someSmall * 2, 0, _
                                                                                                              1)
                            startPoint = CObj(arcSegmeen2).GetStartPoint2
                            endPoint = CObj(arcSegmeen2).GetEndPoint2
                            dbMiddle = (endPoint.Y + startPoint.Y) / 2

                            ' dimension 
                            swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                            If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(startPoint, endPoint, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                            CreateRadialDimension(partDoc, arcSegmeen2, endPoint.X - 0.0254 / 2, dbMiddle, 0, InvTransform)
                            ' Selected-pair colinear constraint, as above.
                            bIsAllSmall = startSeg1.Select4(False, swSelData)
                            bIsAllSmall = sketchSegment.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgCOLINEAR")
                            bIsPreveousProcessed = True
                        End If
                    Next

                    ' If the profile has not yet reached this row's depth, a last straight piece
                    ' is drawn down to it, with a depth dimension. There are up to four attempts,
                    ' the last with point and line swapped.
                    If Not IsTendsToZero(nSecondArrayIndex - nNextPoint) Then
                        sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X, -nNextPoint, 0)
                        endPoint = CObj(sketchSegment).GetEndPoint2
                        nSecondArrayIndex = Math.Abs(endPoint.Y)
                        bIsAllSmall = sketchSegment.Select4(False, swSelData)
                        bIsAllSmall = sketchSegmentPerepndic.Select4(True, swSelData)
                        partDoc.SketchAddConstraints("sgPARALLEL")
                        dblPercentLength += 0.1
                        ' depth 
                        If bConePortIndex = 0 Or bConePortIndex = 12 Then
                            swDispDim = CreateDimensionNew(geomLineSeg, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                        Else
                            swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                        End If
                        If swDispDim Is Nothing Then
                            If bConePortIndex = 0 Or bConePortIndex = 12 Then
                                swDispDim = CreateDimensionNew(geomLineSeg, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            Else
                                swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            End If
                        End If
                        If swDispDim Is Nothing Then
                            If bConePortIndex = 0 Or bConePortIndex = 12 Then
                                swDispDim = CreateDimensionNew(geomLineSeg, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            Else
                                swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            End If
                        End If
                        If swDispDim Is Nothing Then
                            If bConePortIndex = 0 Or bConePortIndex = 12 Then
                                swDispDim = CreateDimensionNew(endPoint, geomLineSeg, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            Else
                                swDispDim = CreateDimensionNew(endPoint, LineSegForDim, dblPercentLength * 0.0254, (centerSketchPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            End If
                        End If
                        If swDispDim Is Nothing Then
                            Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                        End If
                        DimCirc = swDispDim.GetDimension
                        ' Registered as this row's depth.
                        oParametersName.Add(DimCirc.Name & ";CircleDepth_" & bConePortIndex)
                    Else
                        ' The depth was already reached by a port mark; its dimension, when one
                        ' was kept, is registered as the row's depth instead of adding a new one.
                        If angleDimension1 IsNot Nothing Then
                            DimCirc = angleDimension1
                            oParametersName.Add(DimCirc.Name & ";CircleDepth_" & bConePortIndex)
                        End If
                    End If
                End If

                ' if no line for dimensions exists yet, create it from the first circle
                If bConePortIndex = 0 And LineSegForDim Is Nothing Then
                    ' Only when row 0 has a straight stretch: a construction line from the current
                    ' point toward the axis, parallel to the seed construction line and equal to
                    ' it, becomes the reference for all later depth dimensions.
                    LineSegForDim = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, endPoint.X - arrCircleDim(0, 0) / 2, endPoint.Y, 0)
                    swsketchrel = AddRelationOfType(geomLineSeg, LineSegForDim, swConstraintType_e.swConstraintType_PARALLEL)
                    bIsAllSmall = LineSegForDim.Select4(False, swSelData)
                    bIsAllSmall = geomLineSeg.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgSAMELENGTH")
                    LineSegForDim.ConstructionGeometry = True
                End If

                ' Zero-length cone (a flat step): a single line goes in from the current point to
                ' the next row's radius, or to the axis when there is no next row.
                If IsTendsToZero(nNextPoint - dCurrintPrevPoint) Then
                    If bConePortIndex = 0 And nIntrPoint = 0 Then
                        ' Row 0 with no later row: the line to the axis is tilted down by 0.000254
                        ' m (0.01 inch), and the angle is then driven to exactly π/2 below.
                        sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, dStartX + nIntrPoint / 2, endPoint.Y - 0.000254, 0)
                    Else
                        sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, dStartX + nIntrPoint / 2, endPoint.Y, 0)
                    End If

                    ' Angle between the vertical reference and the step line, retried once; it is
                    ' registered as this row's CircleAngle.
                    angleDimension2 = CreateAngularDimension(sketchSegmentPerepndic, sketchSegment, InvTransform)
                    If angleDimension2 Is Nothing Then angleDimension2 = CreateAngularDimension(sketchSegmentPerepndic, sketchSegment, InvTransform)
                    If angleDimension2 Is Nothing Then
                        Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                    End If
                    oParametersName.Add(angleDimension2.Name & ";CircleAngle_" & bConePortIndex)
                    startPoint = CObj(sketchSegment).GetStartPoint2
                    endPoint = CObj(sketchSegment).GetEndPoint2

                    If Not (nIntrPoint = 0) Then
                        ' Horizontal distance from the step's inner end to the vertical reference,
                        ' text at X = 0.0127 m (half an inch). It is tagged with the next row's
                        ' index because that end sits on the next row's radius.
                        swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                        If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                        If swDisplayDimension Is Nothing Then
                            Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                        End If
                        circleDia = swDisplayDimension.GetDimension
                        oParametersName.Add(circleDia.Name & ";CircleDia_" & bConePortIndexToProcess)
                    Else
                        If bConePortIndex = 0 Then
                            ' Drives the angle to π/2 radians in this configuration only.
                            angleDimension2.SetSystemValue3(3.14159265358979 / 2, swInConfigurationOpts_e.swThisConfiguration, "")
                        End If
                    End If
                Else
                    ' A real cone from nNextPoint down to dCurrintPrevPoint. Each port point lying
                    ' on its surface is placed at the cone's diameter for that depth and gets a
                    ' depth dimension and a horizontal radius dimension.
                    dMaxRadius = endPoint.X
                    'loop through port point
                    For nIndex = 1 To nNumPortPoints
                        'port lies fully on the cone
                        If Not IsTendsToZero(portDimPointBetweenRadius(nIndex, 0) - nNextPoint) And Not IsTendsToZero(portDimPointBetweenRadius(nIndex, 1) - dCurrintPrevPoint) _
                            And portDimPointBetweenRadius(nIndex, 0) > nNextPoint _
                            And portDimPointBetweenRadius(nIndex, 1) < dCurrintPrevPoint Then
                            Dim ptLocalPt As Double = portDimPointBetweenRadius(nIndex, 0)
                            Dim ptLocalPtY As Double = portDimPointBetweenRadius(nIndex, 1)
                            ' Diameter on the cone at the port start depth: the next diameter plus
                            ' twice the remaining axial length times tan(angle). With nIntrPoint
                            ' 0.01, cone end 0.025, port start 0.022 and a 45° angle: 0.01 + 2 ×
                            ' 0.003 × 1 = 0.016, so the point goes 0.008 right of the axis.
                            dAngle1 = nIntrPoint + 2 * (dCurrintPrevPoint - ptLocalPt) * Math.Tan(arrCircleDim(bConePortIndex, 2))
                            sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, dStartX + dAngle1 / 2, -ptLocalPt, 0)
                            startPoint = CObj(sketchSegment).GetStartPoint2
                            endPoint = CObj(sketchSegment).GetEndPoint2
                            dblPercentLength += 0.1
                            ' Depth text placed halfway between this segment's ends, 0.1 inch
                            ' further right than the previous one.
                            swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (startPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (startPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            dimBetweenPt = swDispDim.GetDimension
                            ' Start-depth name for this port, column 1.
                            oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 1) = dimBetweenPt.Name
                            ' Horizontal dimension from the point to the vertical reference, so
                            ' the point's radius is also driven.
                            swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If

                            ' Same formula at the port end depth.
                            dAngle2 = nIntrPoint + 2 * (dCurrintPrevPoint - ptLocalPtY) * Math.Tan(arrCircleDim(bConePortIndex, 2))
                            sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, dStartX + dAngle2 / 2, -ptLocalPtY, 0)
                            startPoint = CObj(sketchSegment).GetStartPoint2
                            endPoint = CObj(sketchSegment).GetEndPoint2
                            nSecondArrayIndex = Math.Abs(endPoint.Y)
                            dblPercentLength += 0.1
                            swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (startPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (startPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            dimBetweenPt2 = swDispDim.GetDimension
                            ' End-depth name, column 2.
                            oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 2) = dimBetweenPt2.Name
                            swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            ' The last radius dimension on this cone is kept; if the cone end is
                            ' already reached, it serves as the next row's diameter.
                            angleDimension1 = swDisplayDimension.GetDimension

                        ElseIf portDimPointBetweenRadius(nIndex, 0) > nNextPoint And portDimPointBetweenRadius(nIndex, 0) < dCurrintPrevPoint And _
                               (portDimPointBetweenRadius(nIndex, 1) > dCurrintPrevPoint Or IsTendsToZero(portDimPointBetweenRadius(nIndex, 1) - dCurrintPrevPoint)) Then
                            ' cut port one dimension
                            Dim ptLocalPt As Double = portDimPointBetweenRadius(nIndex, 0)
                            ' The port starts on the cone and ends past its narrow end, so only
                            ' the start point is placed, with an extra 0.00000254 m added to its
                            ' X.
                            dAngle1 = nIntrPoint + 2 * (dCurrintPrevPoint - ptLocalPt) * Math.Tan(arrCircleDim(bConePortIndex, 2))
                            sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, dStartX + dAngle1 / 2 + 0.00000254, -ptLocalPt, 0)
                            startPoint = CObj(sketchSegment).GetStartPoint2
                            endPoint = CObj(sketchSegment).GetEndPoint2
                            dblPercentLength += 0.1
                            swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (startPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (startPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            dimBetweenPt = swDispDim.GetDimension
                            ' Start-depth name, column 1.
                            oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 1) = dimBetweenPt.Name
                            nSecondArrayIndex = Math.Abs(endPoint.Y)
                            swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            ' Kept for reuse as the next row's diameter if this point turns out to
                            ' be the cone's end.
                            angleDimension1 = swDisplayDimension.GetDimension

                        ElseIf portDimPointBetweenRadius(nIndex, 1) > nNextPoint _
                            And (portDimPointBetweenRadius(nIndex, 1) < dCurrintPrevPoint And Not IsTendsToZero(portDimPointBetweenRadius(nIndex, 1) - dCurrintPrevPoint)) _
                            And (portDimPointBetweenRadius(nIndex, 0) < nNextPoint Or IsTendsToZero(portDimPointBetweenRadius(nIndex, 0) - nNextPoint)) Then
                            ' cut port one dimension
                            Dim ptLocalPtY As Double = portDimPointBetweenRadius(nIndex, 1)
                            ' The port starts at or above the cone's wide end and ends on the
                            ' cone, so only the end point is placed, with the same small X offset.
                            dAngle1 = nIntrPoint + 2 * (dCurrintPrevPoint - ptLocalPtY) * Math.Tan(arrCircleDim(bConePortIndex, 2))
                            sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, dStartX + dAngle1 / 2 + 0.00000254, -ptLocalPtY, 0)
                            startPoint = CObj(sketchSegment).GetStartPoint2
                            endPoint = CObj(sketchSegment).GetEndPoint2
                            nSecondArrayIndex = Math.Abs(endPoint.Y)
                            dblPercentLength += 0.1
                            swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (startPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then swDispDim = CreateDimensionNew(LineSegForDim, endPoint, dblPercentLength * 0.0254, (startPoint.Y + endPoint.Y) / 2, 0, InvTransform)
                            If swDispDim Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            dimBetweenPt2 = swDispDim.GetDimension
                            ' End-depth name, column 2.
                            oPortDimParametersName(portDimPointBetweenRadius(nIndex, 2), 2) = dimBetweenPt2.Name
                            swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            angleDimension1 = swDisplayDimension.GetDimension
                        End If
                    Next

                    ' If the cone end has not been reached, a line goes to the next row's radius
                    ' at the cone-end depth. It gets a CircleAngle dimension, plus a CircleDia for
                    ' the next row unless the cone ends on the axis (nIntrPoint 0).
                    If Not IsTendsToZero(nSecondArrayIndex - dCurrintPrevPoint) Then
                        sketchSegment = partDoc.CreateLine2(endPoint.X, endPoint.Y, 0, dStartX + nIntrPoint / 2, -dCurrintPrevPoint, 0)
                        endPoint = CObj(sketchSegment).GetEndPoint2
                        nSecondArrayIndex = Math.Abs(endPoint.Y)

                        angleDimension2 = CreateAngularDimension(sketchSegmentPerepndic, sketchSegment, InvTransform)
                        If angleDimension2 Is Nothing Then angleDimension2 = CreateAngularDimension(sketchSegmentPerepndic, sketchSegment, InvTransform)
                        If angleDimension2 Is Nothing Then
                            Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                        End If
                        oParametersName.Add(angleDimension2.Name & ";CircleAngle_" & bConePortIndex)
                        startPoint = CObj(sketchSegment).GetStartPoint2
                        endPoint = CObj(sketchSegment).GetEndPoint2

                        If Not (nIntrPoint = 0) Then
                            ' Horizontal dimension from the cone's end to the vertical reference;
                            ' this is the next row's diameter.
                            swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(endPoint, sketchSegmentPerepndic, 0.0127, startPoint.Y, 0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then
                                Return EndCavityBuildFailed(_blnRestoreModelMgrTreeItemSelect)
                            End If
                            circleDia = swDisplayDimension.GetDimension
                            oParametersName.Add(circleDia.Name & ";CircleDia_" & bConePortIndexToProcess)
                        End If
                    Else
                        ' A port point already sits on the cone's end, so its radius dimension is
                        ' registered as the next row's diameter.
                        DimCirc = angleDimension1
                        oParametersName.Add(DimCirc.Name & ";CircleDia_" & bConePortIndexToProcess)
                    End If
                End If
            End If
        Next

        ' Last point of the profile, taken from whatever segment was drawn last.
        endPoint = CObj(sketchSegment).GetEndPoint2
        ' Returned through Axis: a line from the profile's last point back to the start point on
        ' the cavity plane.
        Axis = partDoc.CreateLine2(endPoint.X, endPoint.Y, endPoint.Z, startSketchPt.X, startSketchPt.Y, startSketchPt.Z)

        'axis line is parallel to creator of cone
        swsketchrel = AddRelationOfType(Axis, sketchSegmentPerepndic, swConstraintType_e.swConstraintType_PARALLEL)

        'clear all links
        swDispDim = Nothing : angleDimension1 = Nothing : angleDimension2 = Nothing : startPt = Nothing : sketchSegmentPerepndic = Nothing : geomLineSeg = Nothing : LineSegForDim = Nothing : sketchSegment = Nothing
        ' References to sketch objects are dropped before the sketch is closed.
        startPoint = Nothing : endPoint = Nothing : startSketchPt = Nothing : widthLineSeg = Nothing
        dimBetweenPt = Nothing : dimBetweenPt2 = Nothing : DimCirc = Nothing : circleDia = Nothing : centerSketchPoint = Nothing : dimWidth = Nothing

        'end sketch 
        partDoc.InsertSketch2(True)

        ' Success is reported only after the sketch was closed above.
        CreateCavityWithParam = True

        ' Puts toggle 9 back to the value read at entry.
        swApp.SetUserPreferenceToggle(9, _blnRestoreModelMgrTreeItemSelect)

        ' Clears any error swallowed by On Error Resume Next so it does not leak to the caller.
        If Err.Number Then Err.Clear()
    End Function

    ' Closes the sketch and puts user preference toggle 9 back when the build stops early.
    Private Function EndCavityBuildFailed(ByVal nRestoreToggle As Integer) As Boolean
        ' Lets the toggle restore run even if closing the sketch raises an error.
        On Error Resume Next
        ' Passing True to InsertSketch2 closes the sketch that is currently open.
        partDoc.InsertSketch2(True)
        swApp.SetUserPreferenceToggle(9, nRestoreToggle)
        ' Returning False lets each caller write Return EndCavityBuildFailed(...) in a single
        ' line.
        Return False
    End Function
#End Region

End Class
