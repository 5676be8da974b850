' Builds a revolved-cut cavity in the active SolidWorks part from a cavity structure; when the
' structure is a footprint, it repeats the build for each member cavity, each placed at an offset
' from one shared reference point. For each cavity the code puts a point on the picked face and
' adds an offset plane, which stays on the face unless the cavity is a sun cavity. It then draws a
' placement sketch of dimensioned reference lines aligned to a model axis, adds a work plane
' through one of those lines, and revolves the profile drawn there a full turn. The cut is named,
' given an attribute instance and appended to featureColl for coloring, and its axis and center
' are written back onto the structure. Much of the work goes through class-level fields (partDoc,
' swSketch, Transform, parentFeature, the alpha, beta and footprint angle dimensions and their
' names). The steps must run in this order, because selections, InsertSketch2 toggling and
' GetLastFeatureAdded all act on whatever was created last.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Math
Imports VESTCavityGraphics980.clsAPIToGraphics
Imports VESTEmbossText980.clsEmboss
Imports VESTCavityGraphics980
Imports VestDRC980
Partial Public Class CavityByRevolution
    ''' <summary>
    ''' Returns True once the cut, or for a footprint every member cut, has been built, and False on
    ''' any early exit or exception. Several ByRef arguments come back changed: SketchName gets the
    ''' name of the first face sketch, and Attname gets the unique attribute name actually used. In
    ''' the footprint path oSelectionPoint is moved to each member's point in turn, so the caller
    ''' sees the last one. cavityStructure is reassigned inside the footprint loop and is restored
    ''' to the caller's object only when that path ends normally.
    ''' </summary>
    Private Function CreateCavityFromStructureData(ByRef oSelectionFace As Face2,
                                                   ByRef oSelectionPoint As MathPoint,
                                                   ByRef cavityStructure As VESTCavityStructure980.CCavityStructure,
                                                   ByRef strComponentFootprintID As String,
                                                   ByRef Attname As String,
                                                   Optional ByRef oCavityStructColl As VESTCavityStructure980.CCavityStructs = Nothing,
                                                   Optional ByRef IsDataFromXML As Boolean = False,
                                                   Optional ByRef strFPcavitiesNames As Object = Nothing,
                                                   Optional ByRef SketchName As String = "",
                                                   Optional ByVal SuppressCavityFailureMsg As Boolean = False) As Boolean
        ' Keeps the caller's structure because the footprint loop reuses cavityStructure for each
        ' member. This saved reference supplies FootPrintOEMName to the members, is passed to the
        ' final UpdateAddedOperations call, and restores cavityStructure at the end.
        Dim oRetCavityStructure As VESTCavityStructure980.CCavityStructure
        oRetCavityStructure = cavityStructure

        ' Local write position into the class-level featureColl array. Because it starts at 0,
        ' each call fills featureColl again from slot 0, and ReDim Preserve at that index drops
        ' entries left by earlier calls. The coloring loops therefore see only the features made
        ' in this call.
        Dim index As Integer = 0
        Dim boolIsColored As Boolean = False
        Dim strPortParamName As String
        Dim arrCavityType(2) As Double
        Dim varsk4Pts As Object
        Dim boolIsFootPrint As Boolean
        Dim strComponentFPName As String
        Dim i As Integer
        Dim boolstatus As Boolean
        Dim vertDimVal As Double
        Dim secOriginalX As Double
        Dim swEntity As Entity
        Dim swDim As Dimension
        Dim retMathPoint3 As MathPoint
        Dim swSkPt As SketchPoint
        Dim swSkPt0 As SketchPoint
        Dim swSkPt1 As SketchPoint
        Dim returnAxis As MathVector
        Dim oEnvelopeFeat As Feature
        Dim retMathPoint2 As MathPoint
        Dim swPlane As RefPlane
        Dim swFeat As Feature
        Dim oFeat As Feature
        Dim retMathPoint4 As MathPoint
        Dim swMathPtOnPlane As MathPoint
        Dim swSkLine0 As SketchSegment
        Dim swSkLine1 As SketchSegment
        Dim swSkLine As SketchSegment
        Dim swSkLine2 As SketchSegment
        Dim swMathPt As MathPoint
        Dim swMathPt2 As MathPoint
        Dim swMathPt3 As MathPoint
        Dim swMathPt4 As MathPoint
        Dim swMathPt5 As MathPoint
        Dim swMathPt6 As MathPoint
        Dim skStartPoint As SketchPoint
        Dim skEndPoint As SketchPoint
        Dim swSkCircle As SketchSegment = Nothing
        Dim swMathVec As MathVector
        Dim swPtToTransfer As SketchPoint
        Dim angAlpha As Double
        Dim swTempMathPt As MathPoint
        Dim swAlphaDim As Dimension
        Dim swPlacementFeat As Feature
        Dim swDimension As Dimension
        Dim Free3Value As Double
        Dim swCenterMathPt As MathPoint
        Dim swAxisMathPt As MathPoint
        Dim workPlaneName As String
        Dim swMathPtY As MathPoint
        Dim swTransform As MathTransform
        Dim arrYDir() As Double
        Dim swWorkPlane As RefPlane
        Dim cutFeatName As String
        Dim lErrors As Integer
        Dim lWarnings As Integer
        Dim strPortAppName As String
        Dim swAttr As SolidWorks.Interop.sldworks.Attribute
        Dim swCavityAttDef As AttributeDef
        Dim attSuffix As Short
        Dim attNameWIthSuffix As String

        ' Any exception ends the function with False and, unless messages are suppressed, a
        ' message.
        Try
            ' A sun cavity gets a non-zero plane offset: the depth of circle 0 plus the depth of
            ' circle LSCircleNumber, minus Free3 when it is set, otherwise minus LSDepth when that
            ' is positive. Example: depths that evaluate to 10 and 5, an empty Free3 and an
            ' LSDepth of 3 give the internal-unit value of 15 minus that of 3. Every other cavity
            ' keeps the plane on the face (0).
            If cavityStructure.IsSunCavity = True Then
                Dim dblFree3 As Double = 0
                Dim dblZOffset As Double = 0
                Dim dblCurLSDepth As Double = 0
                If evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                    dblFree3 = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
                Else
                    dblFree3 = 0
                End If
                dblCurLSDepth = cavityStructure.LSCircleNumber
                ' LSCircleNumber goes through a Double and CType to Short, which rounds to the
                ' nearest whole number with halves going to even, so 2.5 selects circle 2.
                dblZOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Depth) + evaluateCircleDia(cavityStructure.GetCircleDepth(CType(dblCurLSDepth, Short))), LengthUnit)
                If cavityStructure.Free3 <> "" Then
                    Free3Value = dblZOffset - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                Else
                    Free3Value = dblZOffset - dblFree3
                End If
            Else
                Free3Value = 0
            End If

            ' Both values are read before the footprint loop overwrites cavityStructure. The
            ' branch chosen later, and the flag and name passed to AddAttributeFromCavityStruct
            ' for every member, therefore come from the outer structure.
            boolIsFootPrint = cavityStructure.IsFootPrint
            strComponentFPName = cavityStructure.CavityID
            ' Vector from the picked face's normal. It is later passed to GetPointPerToFace to get
            ' a reference point off the face, and that point decides whether the profile sketch
            ' needs a Y flip.
            returnAxis = swMathUtil.CreateVector(oSelectionFace.Normal)

            'selecting the selectionFace
            partDoc.ClearSelection2(True)
            ' A first sketch is opened on the picked face, and one point is placed at the picked
            ' location, converted into that sketch's coordinates through ModelToSketchTransform.
            ' This point (swSkPt) is the one the placement sketch origin is later related to.
            swEntity = oSelectionFace
            boolstatus = swEntity.Select4(False, swSelData)
            'enabling sketch on the selection face
            partDoc.InsertSketch2(True)
            swSketch = partDoc.GetActiveSketch2
            swEntity = Nothing
            Transform = swSketch.ModelToSketchTransform
            'Getting machine point of oSelectionPoint
            retMathPoint2 = oSelectionPoint.MultiplyTransform(Transform)
            'Create a sketch point
            swSkPt = partDoc.CreatePoint2(retMathPoint2.ArrayData(0), retMathPoint2.ArrayData(1), retMathPoint2.ArrayData(2))

            ' InsertSketch2 toggles sketch mode, so this call closes the face sketch.
            ' GetLastFeatureAdded then returns that sketch, and its name goes back to the caller
            ' through SketchName.
            partDoc.InsertSketch2(True)
            otempFeat = partDoc.Extension.GetLastFeatureAdded
            SketchName = otempFeat.Name
            ' Each helper feature is tagged with a reference ID made from a prefix, the footprint
            ' ID and the port application name, with CavityID as the value. A failed tag returns
            ' False with no message.
            If AddRefIDToFeature(otempFeat, "Cavity-ID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) = True Then


            Else
                CreateCavityFromStructureData = False
                Exit Function
            End If


            'Creating offset plane on the face
            partDoc.ClearSelection2(True)
            swEntity = oSelectionFace
            boolstatus = swEntity.Select4(False, swSelData)
            swEntity = Nothing

            ' The face is selected again and an offset plane is made at distance 0. Its D1
            ' dimension is then set with SetSystemValue3 to Free3Value, which is already in system
            ' units. The D1 name is kept in strPortParamName for the attribute data.
            swPlane = partDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0, LengthUnit), False, False)
            swFeat = partDoc.Extension.GetLastFeatureAdded()

            swDim = swFeat.Parameter("D1")
            strPortParamName = swDim.Name
            swDim.SetSystemValue3(Free3Value, SwThisConfiguration, "")
            swDim = Nothing

            If AddRefIDToFeature(swFeat, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) = True Then

            Else
                CreateCavityFromStructureData = False
                Exit Function
            End If

            swFeat.SetUIState(swIsClearSketchOrRefsVisible, True)
            partDoc.ClearSelection2(True)
            ' The placement sketch is built on this offset plane. If the plane cannot be selected,
            ' the Else at the end of this block returns False.
            If swFeat.Select2(False, Nothing) Then
                'enabling sketch on the plane
                partDoc.InsertSketch2(True)
                swSketch = partDoc.GetActiveSketch2
                swSketchRelMan = swSketch.RelationManager
                Transform = swSketch.ModelToSketchTransform


                'Getting machine point of oSelectionPoint
                retMathPoint2 = oSelectionPoint.MultiplyTransform(Transform)

                ' A point is made at the sketch origin and the sketch is closed. The whole sketch
                ' is then selected and translated by the picked point's sketch coordinates, so the
                ' origin point lands on the picked location. The transform is read again from the
                ' moved sketch.
                swSkPt0 = partDoc.CreatePoint2(0, 0, 0)
                partDoc.InsertSketch2(True)
                otempFeat = partDoc.Extension.GetLastFeatureAdded()
                otempFeat.Select2(False, Nothing)
                partDoc.SketchModifyTranslate(0, 0, retMathPoint2.ArrayData(0), retMathPoint2.ArrayData(1))
                swSketch = otempFeat.GetSpecificFeature2
                Transform = swSketch.ModelToSketchTransform
                ' AxisToProject returns a name that is compared with X, Y and Z. For X, a model
                ' point one unit past the picked X on the X axis is mapped into the sketch. When
                ' DecideFaceSide reports F, the sketch is turned by π if that point's sketch X is
                ' positive; for any other side it is turned if the X is negative. Y needs no turn.
                workPlaneName = AxisToProject(swSketch)
                If workPlaneName = "X" Then
                    arrCavityType(0) = oSelectionPoint.ArrayData(0) + 1
                    arrCavityType(1) = 0
                    arrCavityType(2) = 0
                    swAxisMathPt = swMathUtil.CreatePoint(arrCavityType)
                    swAxisMathPt = swAxisMathPt.MultiplyTransform(Transform)
                    If DecideFaceSide(oSelectionFace) = "F" Then
                        If swAxisMathPt.ArrayData(0) > 0 Then
                            otempFeat.Select2(False, Nothing)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If

                    Else
                        If swAxisMathPt.ArrayData(0) < 0 Then
                            otempFeat.Select2(False, Nothing)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If
                    End If
                ElseIf workPlaneName = "Y" Then
                ElseIf workPlaneName = "Z" Then
                    ' For Z the test point is the model point (0,0,1). For side E the sketch is
                    ' turned by π when its sketch X is positive; for any other side it is turned
                    ' when that X is negative.
                    arrCavityType(0) = 0
                    arrCavityType(1) = 0
                    arrCavityType(2) = 1
                    swAxisMathPt = swMathUtil.CreatePoint(arrCavityType)
                    swAxisMathPt = swAxisMathPt.MultiplyTransform(Transform)
                    If DecideFaceSide(oSelectionFace) = "E" Then
                        If swAxisMathPt.ArrayData(0) > 0 Then
                            otempFeat.Select2(False, Nothing)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If
                    Else
                        If swAxisMathPt.ArrayData(0) < 0 Then
                            otempFeat.Select2(False, Nothing)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If
                    End If
                End If

                swAxisMathPt = Nothing
                ' Reopens the placement sketch for editing in its final position and orientation.
                ' InvTransform maps its sketch coordinates back to model space for every point
                ' captured below.
                partDoc.EditSketch()
                swSketch = partDoc.GetActiveSketch2
                'Getting back to 2D sketch
                Transform = swSketch.ModelToSketchTransform
                InvTransform = Transform.Inverse
                ' Keeps this origin point for the BH1 envelope in the footprint loop, which makes
                ' an envelope point coincident with it. swSkPt0 itself is reassigned for each
                ' member.
                swSkPt1 = swSkPt0

                swsketchrel = AddRelationOfType(swSkPt0, swSkPt, swConstraintType_e.swConstraintType_COINCIDENT)

                arrCavityType(0) = swSkPt0.X
                arrCavityType(1) = swSkPt0.Y
                arrCavityType(2) = swSkPt0.Z
                ' The origin's model coordinates become swCenterMathPt, which is reused as the
                ' translation target for the profile sketch on the work plane. GetPointPerToFace
                ' then takes it with returnAxis and the value 1 to produce retMathPoint4.
                swCenterMathPt = swMathUtil.CreatePoint(arrCavityType)
                swCenterMathPt = swCenterMathPt.MultiplyTransform(InvTransform)
                swMathPtOnPlane = swCenterMathPt

                'point normal to face
                retMathPoint4 = GetPointPerToFace(swMathPtOnPlane, returnAxis, 1)

                ' Half of vertDimVal is the drawn length of each reference line. Example: if
                ' Circle0Dia converts to 0.01, line0 runs 0.005 from the origin at 0.1745 rad
                ' (10°) and ends near (x0+0.00492, y0+0.00087).
                vertDimVal = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit)
                ' A non-zero start angle keeps line0 apart from the nearly horizontal reference
                ' line, so an angle dimension can be placed between them before it is set to 0.
                secOriginalX = 0.17453292519943278

                swSkLine0 = partDoc.CreateLine2(swSkPt0.X, swSkPt0.Y, 0, swSkPt0.X + (vertDimVal * Cos(secOriginalX)) / 2, swSkPt0.Y + (vertDimVal * Sin(secOriginalX)) / 2, 0)
                skStartPoint = swSkLine0.GetStartPoint2
                skEndPoint = swSkLine0.GetEndPoint2

                ' The length dimension is placed at the line's midpoint. If CreateDimensionNew
                ' returns Nothing it is tried once more, and a second Nothing aborts with False.
                ' Every length dimension in this block follows the same retry pattern.
                swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)


                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                End If


                If swDisplayDimension Is Nothing Then
                    CreateCavityFromStructureData = False
                    Exit Function
                End If

                'Added relation between the sketch point and origin point
                swsketchrel = AddRelationOfType(skStartPoint, swSkPt0, swConstraintType_e.swConstraintType_COINCIDENT)

                ' line1 shares line0's start and points at 10° + π/2, so it starts out
                ' perpendicular to line0. A PERPENDICULAR relation below keeps it that way.
                swSkLine1 = partDoc.CreateLine2(skStartPoint.X, skStartPoint.Y, 0, swSkPt0.X + (vertDimVal * Cos(1.570796326794895 + secOriginalX)) / 2, swSkPt0.Y + (vertDimVal * Sin(1.570796326794895 + secOriginalX)) / 2, 0)

                ' swSkLine is the reference line. It runs from the origin to a point half a
                ' diameter beyond line0's end in X, at line0's end height, so it is close to
                ' horizontal. It later becomes construction geometry parallel to the projected
                ' axis.
                swSkLine = partDoc.CreateLine2(skStartPoint.X, skStartPoint.Y, 0, skEndPoint.X + (vertDimVal / 2), skEndPoint.Y, 0)

                ' line2 starts at the origin at 10° + π/3 (about 70°). Its endpoints are saved
                ' later as swMathPt5 and swMathPt6, and they set the orientation of the footprint
                ' reference sketch and of the envelope.
                swSkLine2 = partDoc.CreateLine2(skStartPoint.X, skStartPoint.Y, 0, skStartPoint.X + (vertDimVal * Cos(secOriginalX + 1.0471975511965967)) / 2, skStartPoint.Y + (vertDimVal * Sin(secOriginalX + 1.0471975511965967)) / 2, 0)
                skStartPoint = swSkLine1.GetStartPoint2
                skEndPoint = swSkLine1.GetEndPoint2

                swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                End If

                If swDisplayDimension Is Nothing Then
                    CreateCavityFromStructureData = False
                    Exit Function
                End If

                skStartPoint = swSkLine.GetStartPoint2
                skEndPoint = swSkLine.GetEndPoint2
                swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                End If

                If swDisplayDimension Is Nothing Then
                    CreateCavityFromStructureData = False
                    Exit Function
                End If


                skStartPoint = swSkLine2.GetStartPoint2
                skEndPoint = swSkLine2.GetEndPoint2
                swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                End If

                If swDisplayDimension Is Nothing Then
                    CreateCavityFromStructureData = False
                    Exit Function
                End If

                ' Only the names X, Y and Z from AxisToProject are accepted. Any other value shows
                ' the model-data message, unless suppressed, and returns False.
                swSkLine.ConstructionGeometry = True 'to make that line (which originates from origin) as construction line
                If workPlaneName = "X" Then

                    Call AddRelationOfType(XAxis, swSkLine, swConstraintType_e.swConstraintType_PARALLEL)
                ElseIf workPlaneName = "Y" Then

                    Call AddRelationOfType(YAxis, swSkLine, swConstraintType_e.swConstraintType_PARALLEL)
                ElseIf workPlaneName = "Z" Then

                    Call AddRelationOfType(ZAxis, swSkLine, swConstraintType_e.swConstraintType_PARALLEL)
                Else
                    If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("ProblemWithModelData"), vbCritical + vbOKOnly, "MDTools")
                    CreateCavityFromStructureData = False
                    Exit Function
                End If

                ' Because line1 is held perpendicular to line0, any change to line0's angle turns
                ' line1 with it. line1 therefore carries the orientation that the work plane is
                ' built on.
                Call AddRelationOfType(swSkLine0, swSkLine1, swConstraintType_e.swConstraintType_PERPENDICULAR)

                skStartPoint = swSkLine0.GetEndPoint2
                skEndPoint = swSkLine.GetEndPoint2
                ' Angle dimension between the reference line and line0, placed midway between
                ' their ends, with up to three attempts. Its Dimension is stored in the class
                ' fields AngAlphaParameter and strAngAlphaParamName for the attribute, and it is
                ' set to 0 so that line0 lies along the reference line.
                swDisplayDimension = CreateDimensionNew(swSkLine, swSkLine0, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(swSkLine, swSkLine0, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                End If

                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(swSkLine, swSkLine0, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                End If

                If swDisplayDimension Is Nothing Then
                    CreateCavityFromStructureData = False
                    Exit Function
                End If

                AngAlphaParameter = swDisplayDimension.GetDimension
                strAngAlphaParamName = AngAlphaParameter.Name
                swAlphaDim = swDisplayDimension.GetDimension
                swDimension = swAlphaDim
                swDimension.Value = 0

                skStartPoint = swSkLine.GetEndPoint2
                skEndPoint = swSkLine2.GetEndPoint2

                ' Angle between the reference line and line2, placed at the reference line's end
                ' X. It is stored as FPAngParam and strFPConLn and set to 0. After the footprint
                ' loop, FPAngParam may be set from FPEnvelopeAngle.
                swDisplayDimension = CreateDimensionNew(swSkLine, swSkLine2, skStartPoint.X, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)


                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(swSkLine, swSkLine2, skStartPoint.X, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                End If

                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(swSkLine, swSkLine2, skStartPoint.X, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                End If

                If swDisplayDimension Is Nothing Then
                    CreateCavityFromStructureData = False
                    Exit Function
                End If


                FPAngParam = swDisplayDimension.GetDimension
                strFPConLn = FPAngParam.Name
                FPAngParam.Value = 0

                ' Captures line1's and line2's endpoints in model coordinates before the sketch
                ' closes. line1's pair gives the profile direction on the work plane; line2's
                ' pair, kept as swMathPt5 and swMathPt6, is reused by the footprint path.
                arrCavityType(0) = swSkLine1.GetStartPoint2.X
                arrCavityType(1) = swSkLine1.GetStartPoint2.Y
                arrCavityType(2) = swSkLine1.GetStartPoint2.Z
                swMathPt = swMathUtil.CreatePoint(arrCavityType)
                swMathPt = swMathPt.MultiplyTransform(InvTransform)

                arrCavityType(0) = swSkLine1.GetEndPoint2.X
                arrCavityType(1) = swSkLine1.GetEndPoint2.Y
                arrCavityType(2) = swSkLine1.GetEndPoint2.Z
                swMathPt2 = swMathUtil.CreatePoint(arrCavityType)
                swMathPt2 = swMathPt2.MultiplyTransform(InvTransform)

                arrCavityType(0) = swSkLine2.GetStartPoint2.X
                arrCavityType(1) = swSkLine2.GetStartPoint2.Y
                arrCavityType(2) = swSkLine2.GetStartPoint2.Z
                swMathPt3 = swMathUtil.CreatePoint(arrCavityType)
                swMathPt3 = swMathPt3.MultiplyTransform(InvTransform)

                arrCavityType(0) = swSkLine2.GetEndPoint2.X
                arrCavityType(1) = swSkLine2.GetEndPoint2.Y
                arrCavityType(2) = swSkLine2.GetEndPoint2.Z
                swMathPt4 = swMathUtil.CreatePoint(arrCavityType)
                swMathPt4 = swMathPt4.MultiplyTransform(InvTransform)

                swMathPt6 = swMathPt4
                swMathPt5 = swMathPt3

                ' Closes the placement sketch. otempFeat still refers to it, because no feature
                ' has been added since the translate step.
                partDoc.InsertSketch2(True)
            Else
                CreateCavityFromStructureData = False
                Exit Function
            End If

            ' swPlacementFeat keeps the placement sketch so it can be hidden after the cut. It is
            ' also used just below to carry a Y direction into model space.
            swPlacementFeat = otempFeat

            If AddRefIDToFeature(otempFeat, "PLANEPLACEMENTSKETCH-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) = True Then
            Else
                CreateCavityFromStructureData = False
                Exit Function
            End If

            ' The placement sketch point (0,1,0) is mapped to model coordinates. The footprint
            ' path maps it into each new reference sketch and flips that sketch in Y unless the
            ' point comes back at Y=1, so those sketches share the placement sketch's Y sense.
            arrYDir = New Double(2) {}
            arrYDir(0) = 0
            arrYDir(1) = 1
            arrYDir(2) = 0

            swMathPtY = swMathUtil.CreatePoint(arrYDir)
            swTransform = swPlacementFeat.GetSpecificFeature2.ModelToSketchTransform
            swMathPtY = swMathPtY.MultiplyTransform(swTransform.Inverse)

            'Selecting the plane to perform rotate operation about it
            boolstatus = swSkLine1.Select4(False, swSelData)

            ' line1 and the offset plane are selected together and a plane at π/2 is created,
            ' giving a work plane through line1 at a right angle to the offset plane. Its D1 angle
            ' is kept as AngBetaDimension.
            boolstatus = partDoc.Extension.SelectByID2(swFeat.Name, "PLANE", 0, 0, 0, True, 0, Nothing, 0)
            swWorkPlane = partDoc.CreatePlaneAtAngle3(1.570796326794895, False, False)
            oWorkPlaneFeature = partDoc.Extension.GetLastFeatureAdded()

            AngBetaDimension = oWorkPlaneFeature.Parameter("D1")
            strAngBetaParamName = AngBetaDimension.Name


            If AddRefIDToFeature(oWorkPlaneFeature, "WORKPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) = True Then


            Else
                CreateCavityFromStructureData = False
                Exit Function
            End If

            oWorkPlaneFeature.SetUIState(swIsClearSketchOrRefsVisible, True)

            ' The profile sketch is built on the work plane. If the plane cannot be selected, the
            ' work-plane message is shown (unless suppressed) and False is returned.
            If oWorkPlaneFeature.Select2(False, Nothing) Then
                'enabling sketch on the plane
                partDoc.InsertSketch2(True)
                swSketch = partDoc.GetActiveSketch2
                Transform = swSketch.ModelToSketchTransform

                ' The center and line1's endpoints are expressed in the work plane's sketch
                ' coordinates. line1's normalised direction then gives the turn angle for the
                ' profile sketch.
                retMathPoint2 = swCenterMathPt.MultiplyTransform(Transform)
                swMathPt = swMathPt.MultiplyTransform(Transform)
                swMathPt2 = swMathPt2.MultiplyTransform(Transform)

                arrCavityType(0) = swMathPt2.ArrayData(0) - swMathPt.ArrayData(0)
                arrCavityType(1) = swMathPt2.ArrayData(1) - swMathPt.ArrayData(1)
                arrCavityType(2) = swMathPt2.ArrayData(2) - swMathPt.ArrayData(2)
                swMathVec = swMathUtil.CreateVector(arrCavityType)

                swMathVec = swMathVec.Normalise
                ' The arccos of the X component gives an angle from 0 to π, and the cosine and
                ' sine checks extend it to the full circle. Example: the direction (0.5, −0.866)
                ' gives 1.0472; the cosine matches, but the sine 0.866 does not, so angAlpha
                ' becomes 2π − 1.0472 ≈ 5.236. Both checks compare values rounded to five places
                ' through IsTendsToZero.
                angAlpha = utility.ArcCos(Round(swMathVec.ArrayData(0), 7))
                'Checking bounds of Acos
                If IsTendsToZero(Round(utility.CosAngle(angAlpha), 5) - Round(swMathVec.ArrayData(0), 5)) = False Then
                    angAlpha = 3.14159265358979 - angAlpha
                End If

                If IsTendsToZero(Round(utility.SinAngle(angAlpha), 5) - Round(swMathVec.ArrayData(1), 5)) = False Then
                    angAlpha = 6.28318530717958 - angAlpha
                End If

                ' A point is made at the new sketch's origin, the sketch is closed, and it is then
                ' translated to the cavity center. swTempMathPt, (0,1,0), is the sketch position
                ' that the off-face reference point is expected to reach.
                swPtToTransfer = partDoc.CreatePoint2(0, 0, 0)
                arrCavityType(0) = 0
                arrCavityType(1) = 1
                arrCavityType(2) = 0
                swTempMathPt = swMathUtil.CreatePoint(arrCavityType)

                partDoc.InsertSketch2(True)
                otempFeat = partDoc.Extension.GetLastFeatureAdded
                boolstatus = otempFeat.Select2(False, Nothing)
                partDoc.SketchModifyTranslate(0, 0, retMathPoint2.ArrayData(0), retMathPoint2.ArrayData(1))
                ' The sketch is turned by angAlpha unless the angle is exactly 0. At 0 it is
                ' flipped in X only when the direction's X, rounded, is not 1.
                If angAlpha = 0 Then
                    If IsTendsToZero(Round(swMathVec.ArrayData(0), 5) - 1) = False Then
                        partDoc.SketchModifyFlip(swSketchModifyFlipX)
                    End If
                Else
                    partDoc.SketchModifyRotate(0, 0, angAlpha)
                End If

                swSketch = otempFeat.GetSpecificFeature2
                Transform = swSketch.ModelToSketchTransform
                ' The off-face reference point is mapped into the turned sketch. If IsPointsEqual
                ' does not find it at (0,1,0), the sketch is flipped in Y.
                retMathPoint4 = retMathPoint4.MultiplyTransform(Transform)

                If IsPointsEqual(retMathPoint4, swTempMathPt) Then

                Else

                    partDoc.SketchModifyFlip(swSketchModifyFlipY)

                End If

                boolstatus = otempFeat.Select2(False, Nothing)

                partDoc.EditSketch()
                ' With the sketch reopened and selected, CreateCavityWithParam receives the
                ' structure, the placement origin point and line1, and builds the profile that is
                ' revolved below. swSkCircle goes in as Nothing and is later handed to
                ' GetCavityAxis. A False result aborts with False.
                If CreateCavityWithParam(cavityStructure, swSkPt0, swSkCircle, swSkLine1) = False Then

                    CreateCavityFromStructureData = False
                    Exit Function


                End If

            Else
                If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), vbCritical + vbOKOnly, "MDTools")
                CreateCavityFromStructureData = False
                Exit Function
            End If

            ' The last feature is expected to be the profile sketch. Cutting goes ahead only when
            ' CheckFeatureUse returns 0; otherwise the unfit-sketch message is shown and False is
            ' returned.
            otempFeat = partDoc.Extension.GetLastFeatureAdded
            cutFeatName = otempFeat.Name

            swSketch = otempFeat.GetSpecificFeature2
            If swSketch.CheckFeatureUse(swSketchFeatMaterialSheet, lErrors, lWarnings) = 0 Then
                swfeatmngr = partDoc.FeatureManager
                partDoc.ClearSelection2(True)
                swApp.AllowFailedFeatureCreation(True)
                swSelMgr.EnableContourSelection = True
                boolstatus = partDoc.Extension.SelectByID2(cutFeatName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                swSelMgr.EnableContourSelection = False

                ' The profile is selected as a contour, then Line1 of that sketch is added with
                ' mark 4 as the revolve axis, and FeatureRevolveCut turns it a full 2π.
                ' AllowFailedFeatureCreation is on only around this call and is switched off on
                ' both outcomes.
                boolstatus = partDoc.Extension.SelectByID2("Line1@" & cutFeatName, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)
                oRevfeature = swfeatmngr.FeatureRevolveCut(6.28318530717958, False, 0, 0, 0, True, True)
                If oRevfeature Is Nothing Then
                    If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("UnableToCreateCavity") & vbCrLf & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), vbCritical + vbOKOnly, "MDTools")
                    swApp.AllowFailedFeatureCreation(False)

                    CreateCavityFromStructureData = False
                    Exit Function
                End If
                swApp.AllowFailedFeatureCreation(False)

            Else
                If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), vbCritical + vbOKOnly, "MDTools")
                CreateCavityFromStructureData = False
                Exit Function
            End If

            ' When the port application name is blank or only whitespace, naming uses the cavity
            ' type passed through UCaseN instead. If NameCavity fails, a message is shown and
            ' False is returned.
            strPortAppName = cavityStructure.PortApplicationName

            If strPortAppName.Trim = String.Empty Then
                strPortAppName = UCaseN(cavityStructure.CavityType)
            End If

            If NameCavity(strComponentFootprintID, strPortAppName, oRevfeature, IsDataFromXML) = False Then
                If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), vbCritical + vbOKOnly, resManager.GetString("InsertCavity"))
                CreateCavityFromStructureData = False
                Exit Function
            End If

            ' The beta angle is applied only after the cut exists, so the work plane is re-angled
            ' afterwards. Example: AngleBeta 30 sets D1 to 60; an AngleBeta of 0 leaves the plane
            ' at its created right angle.
            If cavityStructure.AngleBeta <> 0 Then
                AngBetaDimension.Value = 90 - cavityStructure.AngleBeta
            End If

            'Create cavity attributes
            swCavityAttDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")
            ' Finds a free name by adding -1, -2 and so on until FeatureManager reports the name
            ' unused. Example: if Att and Att-1 are both taken, the loop tries Att-1 and then
            ' Att-2, and stops there. The result goes back to the caller through Attname.
            attSuffix = 1

            attNameWIthSuffix = Attname
            While (partDoc.FeatureManager.IsNameUsed(swFeatMgr_e.swFmFeature, attNameWIthSuffix))
                attNameWIthSuffix = Attname & "-" & CStr(attSuffix)
                attSuffix = attSuffix + 1
            End While
            Attname = attNameWIthSuffix

            ' CreateInstance5 attaches an attribute instance to the revolve cut. If none comes
            ' back, CreateAttributeFromCavityStructNew prepares the definition from the structure,
            ' the instance is created again and AddAttributeFromCavityStruct fills it. A failed
            ' fill only shows a message; the function goes on.
            swAttr = swCavityAttDef.CreateInstance5(partDoc, oRevfeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)

            If swAttr Is Nothing Then
                Dim boolSuccess As Boolean
                CreateAttributeFromCavityStructNew(cavityStructure, swCavityAttDef)
                swAttr = swCavityAttDef.CreateInstance5(partDoc, oRevfeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)
                boolSuccess = AddAttributeFromCavityStruct(cavityStructure, oParametersName, swAttr, strComponentFPName, strAngAlphaParamName, strAngBetaParamName, strPortParamName, strFPConLn, oPortDimParametersName, boolIsFootPrint)
                If boolSuccess = False Then
                    If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), vbCritical + vbOKOnly, resManager.GetString("InsertCavity"))
                End If
            Else
                ' An instance that exists but has no CavityID parameter is deleted and rebuilt the
                ' same way. An instance that already has CavityID is kept as it is and is not
                ' filled again.
                Dim swAttParamTestCavID As Parameter
                swAttParamTestCavID = swAttr.GetParameter("CavityID")
                If swAttParamTestCavID Is Nothing Then
                    boolstatus = swAttr.Delete(True)
                    Dim boolSuccess As Boolean
                    CreateAttributeFromCavityStructNew(cavityStructure, swCavityAttDef)
                    swAttr = swCavityAttDef.CreateInstance5(partDoc, oRevfeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)
                    boolSuccess = AddAttributeFromCavityStruct(cavityStructure, oParametersName, swAttr, strComponentFPName, strAngAlphaParamName, strAngBetaParamName, strPortParamName, strFPConLn, oPortDimParametersName, boolIsFootPrint)
                    If boolSuccess = False Then
                        If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), vbCritical + vbOKOnly, resManager.GetString("InsertCavity"))
                    End If
                End If

            End If

            swAttr = Nothing
            swCavityAttDef = Nothing

            ' swSkPt0's coordinates are converted with the inverse of the current swSketch
            ' transform into retMathPoint3, which is stored as the cavity's model-space center.
            Transform = swSketch.ModelToSketchTransform

            'Getting sketch to model transform
            Transform = Transform.Inverse
            arrCavityType(0) = swSkPt0.X
            arrCavityType(1) = swSkPt0.Y
            arrCavityType(2) = swSkPt0.Z

            retMathPoint3 = swMathUtil.CreatePoint(arrCavityType)
            retMathPoint3 = retMathPoint3.MultiplyTransform(Transform)


            Dim swVectorZ As MathVector
            swVectorZ = Nothing
            ' GetCavityAxis fills swVectorZ from swSkCircle and the sketch-to-model transform. The
            ' axis and center are then set on the structure object the caller passed in.
            Call GetCavityAxis(swSkCircle, swVectorZ, Transform)


            cavityStructure.SetCavityAxis(swVectorZ)
            cavityStructure.SetCavityCenterModelCord(retMathPoint3)


            ' parentFeature is a class-level field holding the first cut. UpdateAddedOperations
            ' and the suppression calls use it in the non-footprint path, and the footprint path
            ' uses it at its end.
            parentFeature = oRevfeature

            ' The offset plane and work plane are hidden together, since the second Select2 adds
            ' to the selection. The placement sketch is then selected on its own and hidden.
            boolstatus = swFeat.Select2(False, Nothing)

            boolstatus = oWorkPlaneFeature.Select2(True, Nothing)
            partDoc.BlankRefGeom()
            boolstatus = swPlacementFeat.Select2(False, Nothing)
            partDoc.BlankSketch()


            Dim oAppCavData As VESTReadCavityData980.Extensions.classes.CavityData
            oAppCavData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, parentFeature, partDoc, LengthUnit)
            ' AngleAlpha is set on the CavityData object only when the structure's alpha rounds to
            ' a non-zero value at one decimal: 0.04 is skipped, while 0.06 is applied.
            If Round(cavityStructure.AngleAlpha, 1) <> 0 Then
                oAppCavData.AngleAlpha = cavityStructure.AngleAlpha
            End If

            oAppCavData = Nothing

            ' The first cut goes into featureColl so the coloring loop can reach it.
            ReDim Preserve featureColl(index)
            featureColl(index) = oRevfeature
            index = index + 1
            swDimension = Nothing
            Dim evarsk4Pts(1) As Integer
            Dim tvarsk4Pts(1) As Integer
            Dim cavityAttributeValue(8) As Double
            Dim cavityPt As Object
            Dim cavityPtID As Object
            Dim swSkPt2 As SketchPoint
            Dim swSkPt4 As SketchPoint
            Dim swAxisMathPt2 As MathPoint
            Dim strSketchName As String
            Dim strAttName As String
            Dim icounter As Short
            Dim iPt As Integer

            '-------FOOTPRINT--------------------------------------------------------------------------------------------

            If boolIsFootPrint = False Then

                ' Non-footprint end. True is set before coloring, and errors from the unlock,
                ' rebuild or coloring are absorbed by the inner Try, so they do not change the
                ' result.
                CreateCavityFromStructureData = True
                boolIsColored = False
                Try
                    partDoc.UnLock()
                    ' Coloring is skipped when the class flag SkipColoringOnInsert is True.
                    ' Otherwise the part is rebuilt, pending events are processed, and each cut in
                    ' featureColl is colored.
                    If SkipColoringOnInsert <> True Then
                        partDoc.EditRebuild3()
                        Application.DoEvents()
                        Dim oAppColorCavity As VESTColorCavity980.Coloring
                        oAppColorCavity = New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                        For index = LBound(featureColl) To UBound(featureColl)
                            oAppColorCavity.ColorCavityWithCavityObject(featureColl(index))
                        Next index
                        oAppColorCavity = Nothing
                    End If
                Catch ex As Exception
                End Try
                ' This path passes the cut feature to UpdateAddedOperations, while the footprint
                ' loop passes a CavityData object.
                UpdateAddedOperations(parentFeature, cavityStructure)

                ' When Free8, trimmed and passed through UCaseN, equals FALSE,
                ' SuppressUnSuppressCavityOrFP is called for the cut with False; any other value
                ' leaves the cut unchanged.
                If UCaseN(cavityStructure.Free8.Trim) = "FALSE" Then
                    Dim oAppLayoutVariable1 As VESTReadCavityData980.Extensions.classes.LayoutVariables
                    oAppLayoutVariable1 = New VESTReadCavityData980.Extensions.classes.LayoutVariables()
                    oAppLayoutVariable1.SuppressUnSuppressCavityOrFP(swApp, parentFeature, False)
                    oAppLayoutVariable1 = Nothing
                End If

                ' This return means the final UnLock and cleanup near the end of the function run
                ' only for footprints.
                Exit Function

            Else

                ' Footprint path. After a rebuild, boolIsColored records whether the outer Free8
                ' is FALSE, and that decides the footprint-wide SuppressUnSuppressCavityOrFP call
                ' made with True after the loop.
                partDoc.EditRebuild3()
                If UCaseN(cavityStructure.Free8.Trim) = "FALSE" Then
                    boolIsColored = True
                Else
                    boolIsColored = False
                End If


                oCavityFeatColl = New Collection

                partDoc.ClearSelection2(True)

                ' A reference sketch is made on the face with one point at the picked location.
                ' Its orientation comes from line2 of the first placement sketch, and each member
                ' is later placed at an offset from that point.
                swEntity = oSelectionFace
                boolstatus = swEntity.Select4(False, swSelData)
                swEntity = Nothing

                angAlpha = 0

                partDoc.InsertSketch2(True)
                swSketch = partDoc.GetActiveSketch2
                Transform = swSketch.ModelToSketchTransform
                retMathPoint2 = oSelectionPoint.MultiplyTransform(Transform)

                swSkPt2 = partDoc.CreatePoint2(retMathPoint2.ArrayData(0), retMathPoint2.ArrayData(1), retMathPoint2.ArrayData(2))
                swMathPt3 = swMathPt5.MultiplyTransform(Transform)
                swMathPt4 = swMathPt6.MultiplyTransform(Transform)

                arrCavityType(0) = swMathPt4.ArrayData(0) - swMathPt3.ArrayData(0)
                arrCavityType(1) = swMathPt4.ArrayData(1) - swMathPt3.ArrayData(1)
                arrCavityType(2) = swMathPt4.ArrayData(2) - swMathPt3.ArrayData(2)

                swMathVec = swMathUtil.CreateVector(arrCavityType)


                swMathVec = swMathVec.Normalise


                ' Line2's saved model endpoints, mapped into this sketch, give the direction whose
                ' X component sets the turn. A negative X is folded unless the angle is π: X =
                ' −0.5 gives arccos 2.094, which is replaced by π − 2.094 ≈ 1.047, while X = −1
                ' gives π and stays.
                angAlpha = utility.ArcCos(Round(swMathVec.ArrayData(0), 5))

                If swMathVec.ArrayData(0) < 0 And utility.IsTendsToZero(angAlpha - 3.14159265358979) = False Then
                    angAlpha = 3.14159265358979 - angAlpha

                End If


                ' The sketch is closed, selected, moved so that its origin sits at the picked
                ' point, and turned by angAlpha.
                partDoc.InsertSketch2(True)

                oFeat = partDoc.Extension.GetLastFeatureAdded
                boolstatus = oFeat.Select2(False, Nothing)

                partDoc.SketchModifyTranslate(0, 0, retMathPoint2.ArrayData(0), retMathPoint2.ArrayData(1))
                partDoc.SketchModifyRotate(0, 0, angAlpha)

                ' swMathPtY, the placement sketch's Y point in model space, is mapped into this
                ' sketch, which is flipped in Y unless that point's rounded Y is 1. The point is
                ' then mapped back to model space with the same transform, so the BH1 envelope can
                ' repeat the test.
                swTransform = oFeat.GetSpecificFeature2.ModelToSketchTransform
                swMathPtY = swMathPtY.MultiplyTransform(swTransform)
                If utility.IsTendsToZero(Round(swMathPtY.ArrayData(1), 5) - 1) = False Then
                    partDoc.SketchModifyFlip(swSketchModifyFlipY)
                End If

                swMathPtY = swMathPtY.MultiplyTransform(swTransform.Inverse)

                partDoc.EditSketch()
                swSketch = partDoc.GetActiveSketch2
                ' After reopening, the last entry from GetSketchPoints is taken as the sketch's
                ' point. Its two-part ID is stored in tvarsk4Pts so that each loop pass can find
                ' the same point after reopening the sketch.
                varsk4Pts = swSketch.GetSketchPoints()

                skStartPoint = varsk4Pts(UBound(varsk4Pts))

                cavityPt = skStartPoint.GetID
                tvarsk4Pts(0) = cavityPt(0)
                tvarsk4Pts(1) = cavityPt(1)

                ' That point is made coincident with swSkPt from the first face sketch, which ties
                ' the footprint reference to the original pick.
                boolstatus = skStartPoint.Select4(False, swSelData)
                boolstatus = swSkPt.Select4(True, swSelData)

                partDoc.SketchAddConstraints("sgCOINCIDENT")

                partDoc.InsertSketch2(True)


                If AddRefIDToFeature(oFeat, "FOOTPRINTREFFEATUREID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) = True Then

                Else
                    CreateCavityFromStructureData = False
                    Exit Function
                End If
                ' FPEnvelopeID keeps the outer structure's CavityID for the BH1 envelope tag,
                ' because cavityStructure changes inside the loop.
                FPEnvelopeID = cavityStructure.CavityID


                ' One pass per member, counting from 1. oCavityStructColl must be supplied, not
                ' left as Nothing, whenever the structure is a footprint. With IsDataFromXML,
                ' strFPcavitiesNames is read from 0 at i − 1, and an empty entry falls back to the
                ' footprint ID plus the port application name. The attribute name is always Att
                ' plus the sketch name.
                For i = 1 To oCavityStructColl.Count

                    cavityStructure = oCavityStructColl.Item(i)


                    If IsDataFromXML Then
                        If strFPcavitiesNames(i - 1) <> "" Then
                            strSketchName = strFPcavitiesNames(i - 1)
                            strAttName = "Att" & strSketchName
                        Else
                            strSketchName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
                            strAttName = "Att" & strSketchName
                        End If
                    Else
                        strSketchName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
                        strAttName = "Att" & strSketchName

                    End If


                    ' Copies the outer FootPrintOEMName to each member when it is set; any error
                    ' during the copy is ignored.
                    Try
                        If Not oRetCavityStructure Is Nothing Then

                            If Not oRetCavityStructure.FootPrintOEMName Is Nothing Then
                                cavityStructure.FootPrintOEMName = oRetCavityStructure.FootPrintOEMName
                            End If

                        End If

                    Catch
                    End Try


                    ' The same offset calculation as for the outer structure, now using the
                    ' member's own depths, LSDepth and Free3.
                    If cavityStructure.IsSunCavity = True Then
                        Dim dblFree3 As Double = 0
                        Dim dblZOffset As Double = 0
                        Dim dblCurLSDepth As Double = 0
                        If evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                            dblFree3 = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
                        Else
                            dblFree3 = 0
                        End If
                        dblCurLSDepth = cavityStructure.LSCircleNumber
                        dblZOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Depth) + evaluateCircleDia(cavityStructure.GetCircleDepth(CType(dblCurLSDepth, Short))), LengthUnit)
                        If cavityStructure.Free3 <> "" Then
                            Free3Value = dblZOffset - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                        Else
                            Free3Value = dblZOffset - dblFree3
                        End If
                    Else
                        Free3Value = 0
                    End If

                    ' Reopens the reference sketch and walks its points until one ID matches the
                    ' stored pair. The loop ends by pushing iPt past the upper bound, which leaves
                    ' skStartPoint on the match.
                    boolstatus = oFeat.Select2(False, Nothing)
                    partDoc.EditSketch()
                    swSketch = partDoc.GetActiveSketch2
                    Transform = swSketch.ModelToSketchTransform
                    varsk4Pts = swSketch.GetSketchPoints()

                    iPt = 0
                    skStartPoint = varsk4Pts(iPt)
                    cavityPtID = skStartPoint.GetID
                    evarsk4Pts(0) = cavityPtID(0)
                    evarsk4Pts(1) = cavityPtID(1)

                    While iPt <= UBound(varsk4Pts)
                        If evarsk4Pts(0) = tvarsk4Pts(0) And evarsk4Pts(1) = tvarsk4Pts(1) Then
                            iPt = UBound(varsk4Pts) + 1
                        Else
                            iPt = iPt + 1
                            skStartPoint = varsk4Pts(iPt)
                            cavityPtID = skStartPoint.GetID
                            evarsk4Pts(0) = cavityPtID(0)
                            evarsk4Pts(1) = cavityPtID(1)
                        End If
                    End While

                    ' A new point is placed at the member's X and Y offsets from the reference
                    ' point. An offset that is present and evaluates non-zero gets a horizontal or
                    ' vertical dimension. An empty or zero X gets a vertical-points relation (same
                    ' X), and an empty or zero Y gets a horizontal-points relation (same Y).
                    ' Example: X "5" and Y "" give a horizontal dimension plus a horizontal-points
                    ' relation.
                    swSkPt4 = partDoc.CreatePoint2(skStartPoint.X + utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit), skStartPoint.Y + utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit), 0)
                    boolstatus = skStartPoint.Select4(False, swSelData)
                    boolstatus = swSkPt4.Select4(True, swSelData)
                    If cavityStructure.CavityXDim <> "" Then
                        If utility.EvaluateCircleDia(cavityStructure.CavityXDim) <> 0 Then
                            swDisplayDimension = partDoc.AddHorizontalDimension2((skStartPoint.X + swSkPt4.X) / 2, skStartPoint.Y, 0)
                        Else
                            partDoc.SketchAddConstraints("sgVERTPOINTS")
                        End If
                    Else
                        partDoc.SketchAddConstraints("sgVERTPOINTS")
                    End If

                    boolstatus = skStartPoint.Select4(False, swSelData)
                    boolstatus = swSkPt4.Select4(True, swSelData)
                    If cavityStructure.CavityYDim <> "" Then
                        If utility.EvaluateCircleDia(cavityStructure.CavityYDim) <> 0 Then
                            swDisplayDimension = partDoc.AddVerticalDimension2(swSkPt4.X, (skStartPoint.Y + swSkPt4.Y) / 2, 0)
                        Else
                            partDoc.SketchAddConstraints("sgHORIZPOINTS")
                        End If
                    Else
                        partDoc.SketchAddConstraints("sgHORIZPOINTS")
                    End If


                    ' The new point becomes swSkPt for this member's coincident relation. Its
                    ' position is written into the caller's oSelectionPoint (ByRef) and converted
                    ' to model space with the reference sketch's transform, so the rest of this
                    ' pass uses it as the pick location.
                    swSkPt = swSkPt4
                    ConvertSketchPointtoMathPoint(swSkPt4, oSelectionPoint)

                    oSelectionPoint = oSelectionPoint.MultiplyTransform(Transform.Inverse)

                    ' Closes the reference sketch. The member then gets its own offset plane on
                    ' the face, with D1 set to its Free3Value and its own OFFSETPLANEID tag.
                    partDoc.InsertSketch2(True)

                    swEntity = oSelectionFace
                    boolstatus = swEntity.Select4(False, swSelData)
                    swEntity = Nothing
                    swPlane = partDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0, LengthUnit), False, False)
                    swFeat = partDoc.Extension.GetLastFeatureAdded()
                    swDim = swFeat.Parameter("D1")
                    strPortParamName = swDim.Name
                    swDim.SetSystemValue3(Free3Value, SwThisConfiguration, "")
                    swDim = Nothing


                    If AddRefIDToFeature(swFeat, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) = True Then
                    Else
                        CreateCavityFromStructureData = False
                        Exit Function
                    End If

                    swFeat.SetUIState(swIsClearSketchOrRefsVisible, True)
                    partDoc.ClearSelection2(True)
                    ' The member's placement sketch repeats the first cavity's construction on its
                    ' own plane. The orientation test differs: for X the point is (100,0,0) and no
                    ' face side is checked, and for both X and Z the sketch is turned by π only
                    ' when the sketch X is negative.
                    If swFeat.Select2(False, Nothing) Then
                        partDoc.InsertSketch2(True)
                        swSketch = partDoc.GetActiveSketch2
                        swSketchRelMan = swSketch.RelationManager
                        Transform = swSketch.ModelToSketchTransform


                        InvTransform = Transform.Inverse

                        retMathPoint2 = oSelectionPoint.MultiplyTransform(Transform)
                        swSkPt0 = partDoc.CreatePoint2(0, 0, 0)

                        partDoc.InsertSketch2(True)
                        otempFeat = partDoc.Extension.GetLastFeatureAdded
                        otempFeat.Select2(False, Nothing)
                        ' oSelectionPoint now holds the member's point, so the new placement
                        ' sketch is moved there.
                        partDoc.SketchModifyTranslate(0, 0, retMathPoint2.ArrayData(0), retMathPoint2.ArrayData(1))
                        swSketch = otempFeat.GetSpecificFeature2
                        Transform = swSketch.ModelToSketchTransform

                        If workPlaneName = "X" Then

                            arrCavityType(0) = 100
                            arrCavityType(1) = 0
                            arrCavityType(2) = 0
                            swAxisMathPt2 = swMathUtil.CreatePoint(arrCavityType)
                            swAxisMathPt2 = swAxisMathPt2.MultiplyTransform(Transform)
                            If swAxisMathPt2.ArrayData(0) < 0 Then
                                otempFeat.Select2(False, Nothing)
                                partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                            End If
                        ElseIf workPlaneName = "Y" Then
                        ElseIf workPlaneName = "Z" Then
                            arrCavityType(0) = 0
                            arrCavityType(1) = 0
                            arrCavityType(2) = 1
                            swAxisMathPt2 = swMathUtil.CreatePoint(arrCavityType)
                            swAxisMathPt2 = swAxisMathPt2.MultiplyTransform(Transform)
                            If swAxisMathPt2.ArrayData(0) < 0 Then
                                otempFeat.Select2(False, Nothing)
                                partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                            End If
                        End If

                        swAxisMathPt2 = Nothing
                        partDoc.EditSketch()
                        swSketch = partDoc.GetActiveSketch2
                        'Getting back to 2D sketch
                        varsk4Pts = swSketch.GetSketchPoints()

                        ' The origin point made above is taken as the last entry of the reopened
                        ' sketch's points, and it becomes this member's swSkPt0.
                        swSkPt0 = varsk4Pts(UBound(varsk4Pts))

                        Transform = swSketch.ModelToSketchTransform
                        InvTransform = Transform.Inverse

                        ' The relation uses this member's new offset point (swSkPt), not the
                        ' original pick.
                        swsketchrel = AddRelationOfType(swSkPt0, swSkPt, swConstraintType_e.swConstraintType_COINCIDENT)
                        arrCavityType(0) = swSkPt0.X
                        arrCavityType(1) = swSkPt0.Y
                        arrCavityType(2) = swSkPt0.Z
                        swCenterMathPt = swMathUtil.CreatePoint(arrCavityType)
                        swCenterMathPt = swCenterMathPt.MultiplyTransform(InvTransform)
                        swMathPtOnPlane = swCenterMathPt
                        retMathPoint4 = GetPointPerToFace(swMathPtOnPlane, returnAxis, 1) 'point normal to face
                        vertDimVal = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit) * 4 / 9
                        secOriginalX = 0.17453292519943278

                        swSkLine0 = partDoc.CreateLine2(swSkPt0.X, swSkPt0.Y, 0, swSkPt0.X + (vertDimVal * Cos(secOriginalX)) / 2, swSkPt0.Y + (vertDimVal * Sin(secOriginalX)) / 2, 0)
                        skStartPoint = swSkLine0.GetStartPoint2
                        skEndPoint = swSkLine0.GetEndPoint2

                        swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)


                        If swDisplayDimension Is Nothing Then
                            swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                        End If


                        If swDisplayDimension Is Nothing Then
                            CreateCavityFromStructureData = False
                            Exit Function
                        End If

                        swsketchrel = AddRelationOfType(skStartPoint, swSkPt0, swConstraintType_e.swConstraintType_COINCIDENT)

                        swSkLine1 = partDoc.CreateLine2(skStartPoint.X, skStartPoint.Y, 0, swSkPt0.X + (vertDimVal * Cos(1.570796326794895 + secOriginalX)) / 2, swSkPt0.Y + (vertDimVal * Sin(1.570796326794895 + secOriginalX)) / 2, 0)

                        swSkLine = partDoc.CreateLine2(skStartPoint.X, skStartPoint.Y, 0, skEndPoint.X + (vertDimVal / 2), skEndPoint.Y, 0)

                        swSkLine2 = partDoc.CreateLine2(skStartPoint.X, skStartPoint.Y, 0, skStartPoint.X + (vertDimVal * Cos(secOriginalX + 1.0471975511965967)) / 2, skStartPoint.Y + (vertDimVal * Sin(secOriginalX + 1.0471975511965967)) / 2, 0)

                        skStartPoint = swSkLine1.GetStartPoint2
                        skEndPoint = swSkLine1.GetEndPoint2
                        swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                        If swDisplayDimension Is Nothing Then
                            swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                        End If
                        If swDisplayDimension Is Nothing Then
                            CreateCavityFromStructureData = False
                            Exit Function
                        End If


                        skStartPoint = swSkLine.GetStartPoint2
                        skEndPoint = swSkLine.GetEndPoint2
                        swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)


                        If swDisplayDimension Is Nothing Then
                            swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                        End If

                        If swDisplayDimension Is Nothing Then
                            CreateCavityFromStructureData = False
                            Exit Function
                        End If


                        skStartPoint = swSkLine2.GetStartPoint2
                        skEndPoint = swSkLine2.GetEndPoint2
                        swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)

                        If swDisplayDimension Is Nothing Then
                            swDisplayDimension = CreateDimensionNew(skStartPoint, skEndPoint, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)


                        End If

                        If swDisplayDimension Is Nothing Then
                            CreateCavityFromStructureData = False
                            Exit Function
                        End If

                        swSkLine.ConstructionGeometry = True 'to make that line (which originates from origin) as construction line
                        If workPlaneName = "X" Then

                            Call AddRelationOfType(XAxis, swSkLine, swConstraintType_e.swConstraintType_PARALLEL)
                        ElseIf workPlaneName = "Y" Then

                            Call AddRelationOfType(YAxis, swSkLine, swConstraintType_e.swConstraintType_PARALLEL)
                        ElseIf workPlaneName = "Z" Then

                            Call AddRelationOfType(ZAxis, swSkLine, swConstraintType_e.swConstraintType_PARALLEL)
                        Else
                            MsgBox(resManager.GetString("ProblemWithModelData"), vbCritical + vbOKOnly, "MDTools")
                            CreateCavityFromStructureData = False
                            Exit Function

                        End If


                        Call AddRelationOfType(swSkLine0, swSkLine1, swConstraintType_e.swConstraintType_PERPENDICULAR)

                        skStartPoint = swSkLine0.GetEndPoint2
                        skEndPoint = swSkLine.GetEndPoint2
                        ' Angle dimension between line0 and the reference line, with the two lines
                        ' in the opposite order to the first cavity, and up to three attempts.
                        swDisplayDimension = CreateDimensionNew(swSkLine0, swSkLine, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)


                        If swDisplayDimension Is Nothing Then
                            swDisplayDimension = CreateDimensionNew(swSkLine0, swSkLine, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                        End If

                        If swDisplayDimension Is Nothing Then
                            swDisplayDimension = CreateDimensionNew(swSkLine0, swSkLine, (skStartPoint.X + skEndPoint.X) / 2, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                        End If

                        If swDisplayDimension Is Nothing Then
                            CreateCavityFromStructureData = False
                            Exit Function
                        End If

                        AngAlphaParameter = swDisplayDimension.GetDimension

                        strAngAlphaParamName = AngAlphaParameter.Name

                        swAlphaDim = swDisplayDimension.GetDimension
                        swDimension = swAlphaDim
                        ' For cavity types BH and LP the alpha angle keeps the value it was
                        ' created with; every other type has it set to 0.
                        If cavityStructure.CavityType.ToUpperInvariant.Trim = "BH" Or cavityStructure.CavityType.ToUpperInvariant.Trim = "LP" Then
                        Else
                            swDimension.Value = 0
                        End If

                        skStartPoint = swSkLine.GetEndPoint2
                        skEndPoint = swSkLine2.GetEndPoint2

                        swDisplayDimension = CreateDimensionNew(swSkLine, swSkLine2, skStartPoint.X, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)


                        If swDisplayDimension Is Nothing Then
                            swDisplayDimension = CreateDimensionNew(swSkLine, swSkLine2, skStartPoint.X, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                        End If

                        If swDisplayDimension Is Nothing Then
                            ' The third attempt passes the two lines in swapped order before
                            ' giving up.
                            swDisplayDimension = CreateDimensionNew(swSkLine2, swSkLine, skStartPoint.X, (skStartPoint.Y + skEndPoint.Y) / 2, 0, InvTransform)
                        End If

                        If swDisplayDimension Is Nothing Then
                            CreateCavityFromStructureData = False
                            Exit Function
                        End If
                        FPAngParam = swDisplayDimension.GetDimension
                        strFPConLn = FPAngParam.Name
                        FPAngParam.Value = 0


                        ' line1 and line2 endpoints in model space. Unlike the first cavity,
                        ' line2's points are not copied to swMathPt5 and swMathPt6, so the BH1
                        ' envelope stays tied to the first cavity's line2.
                        arrCavityType(0) = swSkLine1.GetStartPoint2.X
                        arrCavityType(1) = swSkLine1.GetStartPoint2.Y
                        arrCavityType(2) = swSkLine1.GetStartPoint2.Z

                        swMathPt = swMathUtil.CreatePoint(arrCavityType)
                        swMathPt = swMathPt.MultiplyTransform(InvTransform)

                        arrCavityType(0) = swSkLine1.GetEndPoint2.X
                        arrCavityType(1) = swSkLine1.GetEndPoint2.Y
                        arrCavityType(2) = swSkLine1.GetEndPoint2.Z
                        swMathPt2 = swMathUtil.CreatePoint(arrCavityType)
                        swMathPt2 = swMathPt2.MultiplyTransform(InvTransform)

                        arrCavityType(0) = swSkLine2.GetStartPoint2.X
                        arrCavityType(1) = swSkLine2.GetStartPoint2.Y
                        arrCavityType(2) = swSkLine2.GetStartPoint2.Z
                        swMathPt3 = swMathUtil.CreatePoint(arrCavityType)
                        swMathPt3 = swMathPt3.MultiplyTransform(InvTransform)

                        arrCavityType(0) = swSkLine2.GetEndPoint2.X
                        arrCavityType(1) = swSkLine2.GetEndPoint2.Y
                        arrCavityType(2) = swSkLine2.GetEndPoint2.Z
                        swMathPt4 = swMathUtil.CreatePoint(arrCavityType)
                        swMathPt4 = swMathPt4.MultiplyTransform(InvTransform)

                        partDoc.InsertSketch2(True)
                    Else
                        CreateCavityFromStructureData = False
                        Exit Function
                    End If


                    ' The member's placement sketch is taken as the feature that follows its
                    ' offset plane, not as the last added feature.
                    otempFeat = swFeat.GetNextFeature
                    swPlacementFeat = otempFeat

                    If AddRefIDToFeature(otempFeat, "PLANEPLACEMENTSKETCH-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) = True Then

                    Else
                        CreateCavityFromStructureData = False
                        Exit Function
                    End If

                    boolstatus = swSkLine1.Select4(False, swSelData)

                    ' Work plane through line1 at π/2 to the member's offset plane. Its D1
                    ' replaces AngBetaDimension and strAngBetaParamName for this member.
                    boolstatus = partDoc.Extension.SelectByID2(swFeat.Name, "PLANE", 0, 0, 0, True, 0, Nothing, 0)
                    swWorkPlane = partDoc.CreatePlaneAtAngle3(1.570796326794895, False, False)
                    oWorkPlaneFeature = partDoc.Extension.GetLastFeatureAdded()

                    AngBetaDimension = oWorkPlaneFeature.Parameter("D1")
                    strAngBetaParamName = AngBetaDimension.Name


                    If AddRefIDToFeature(oWorkPlaneFeature, "WORKPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) = True Then

                    Else
                        CreateCavityFromStructureData = False
                        Exit Function
                    End If
                    oWorkPlaneFeature.SetUIState(swIsClearSketchOrRefsVisible, True)
                    If oWorkPlaneFeature.Select2(False, Nothing) Then
                        'enabling sketch on the plane
                        partDoc.InsertSketch2(True)
                        swSketch = partDoc.GetActiveSketch2
                        Transform = swSketch.ModelToSketchTransform

                        ' The center and line1's start and end are expressed in the member work
                        ' plane's coordinates.
                        retMathPoint2 = swCenterMathPt.MultiplyTransform(Transform)
                        swMathPt = swMathPt.MultiplyTransform(Transform)
                        swMathPt2 = swMathPt2.MultiplyTransform(Transform)

                        arrCavityType(0) = swMathPt2.ArrayData(0) - swMathPt.ArrayData(0)
                        arrCavityType(1) = swMathPt2.ArrayData(1) - swMathPt.ArrayData(1)
                        arrCavityType(2) = swMathPt2.ArrayData(2) - swMathPt.ArrayData(2)
                        swMathVec = swMathUtil.CreateVector(arrCavityType)

                        swMathVec = swMathVec.Normalise
                        ' The same full-circle angle recovery as before, except that the arccos
                        ' result is rounded to seven places and swMathPt and swMathPt2 are
                        ' returned to model space.
                        angAlpha = Round(utility.ArcCos(Round(swMathVec.ArrayData(0), 7)), 7)
                        'Checking bounds of Acos

                        swMathPt = swMathPt.MultiplyTransform(Transform.Inverse)
                        swMathPt2 = swMathPt2.MultiplyTransform(Transform.Inverse)
                        If IsTendsToZero(Round(utility.CosAngle(angAlpha), 5) - Round(swMathVec.ArrayData(0), 5)) = False Then
                            angAlpha = 3.14159265358979 - angAlpha
                        End If

                        If IsTendsToZero(Round(utility.SinAngle(angAlpha), 5) - Round(swMathVec.ArrayData(1), 5)) = False Then
                            angAlpha = 6.28318530717958 - angAlpha
                        End If
                        swPtToTransfer = partDoc.CreatePoint2(0, 0, 0)

                        arrCavityType(0) = 0
                        arrCavityType(1) = 1
                        arrCavityType(2) = 0
                        swTempMathPt = swMathUtil.CreatePoint(arrCavityType)

                        partDoc.InsertSketch2(True)
                        otempFeat = partDoc.Extension.GetLastFeatureAdded
                        boolstatus = otempFeat.Select2(False, Nothing)
                        partDoc.SketchModifyTranslate(0, 0, retMathPoint2.ArrayData(0), retMathPoint2.ArrayData(1))

                        ' The same zero-angle X flip and off-face Y flip as for the first cavity,
                        ' using this member's center and retMathPoint4.
                        If angAlpha = 0 Then
                            If IsTendsToZero(Round(swMathVec.ArrayData(0), 5) - 1) = False Then
                                partDoc.SketchModifyFlip(swSketchModifyFlipX)
                            End If
                        Else
                            partDoc.SketchModifyRotate(0, 0, angAlpha)
                        End If


                        swSketch = otempFeat.GetSpecificFeature2

                        Transform = swSketch.ModelToSketchTransform

                        retMathPoint4 = retMathPoint4.MultiplyTransform(Transform)

                        If IsPointsEqual(retMathPoint4, swTempMathPt) Then

                        Else
                            partDoc.SketchModifyFlip(swSketchModifyFlipY)

                        End If

                        boolstatus = otempFeat.Select2(False, Nothing)

                        partDoc.EditSketch()

                        ' Marks the member as part of a footprint before its profile is built.
                        cavityStructure.IsFootPrint = True
                        If CreateCavityWithParam(cavityStructure, swSkPt0, swSkCircle, swSkLine1) = False Then

                            CreateCavityFromStructureData = False
                            Exit Function
                        End If
                    Else
                        If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), vbCritical + vbOKOnly, "MDTools")
                        CreateCavityFromStructureData = False
                        Exit Function

                    End If

                    ' The same sketch check and full revolve cut as for the first cavity. The cut
                    ' is then renamed directly to strSketchName rather than through NameCavity.
                    otempFeat = partDoc.Extension.GetLastFeatureAdded
                    cutFeatName = otempFeat.Name

                    swSketch = otempFeat.GetSpecificFeature2

                    If swSketch.CheckFeatureUse(swSketchFeatMaterialSheet, lErrors, lWarnings) = 0 Then
                        swfeatmngr = partDoc.FeatureManager
                        partDoc.ClearSelection2(True)
                        swApp.AllowFailedFeatureCreation(True)
                        swSelMgr.EnableContourSelection = True
                        boolstatus = partDoc.Extension.SelectByID2(cutFeatName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                        swSelMgr.EnableContourSelection = False

                        boolstatus = partDoc.Extension.SelectByID2("Line1@" & cutFeatName, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)
                        oRevfeature = swfeatmngr.FeatureRevolveCut(6.28318530717958, False, 0, 0, 0, True, True)
                        If oRevfeature Is Nothing Then
                            If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("UnableToCreateCavity") & vbCrLf & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), vbCritical + vbOKOnly, "MDTools")
                            swApp.AllowFailedFeatureCreation(False)
                            CreateCavityFromStructureData = False
                            Exit Function
                        End If
                        swApp.AllowFailedFeatureCreation(False)
                    Else
                        If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), vbCritical + vbOKOnly, "MDTools")
                        CreateCavityFromStructureData = False
                        Exit Function
                    End If

                    oRevfeature.Name = strSketchName

                    ' Only a member whose port application name is BH1 gets an envelope sketch. It
                    ' is a face sketch with one origin point, moved to the start of the first
                    ' cavity's line2 (that cavity's center), turned by that line's angle, and
                    ' checked against swMathPtY for a Y flip.
                    If UCaseN(cavityStructure.PortApplicationName) = "BH1" Then
                        swEntity = oSelectionFace
                        boolstatus = swEntity.Select4(False, swSelData)
                        swEntity = Nothing
                        'enabling sketch on the plane
                        partDoc.InsertSketch2(True)
                        swSketch = partDoc.GetActiveSketch2
                        Transform = swSketch.ModelToSketchTransform
                        skStartPoint = partDoc.CreatePoint2(0, 0, 0)

                        partDoc.InsertSketch2(True)
                        retMathPoint2 = swMathPt5.MultiplyTransform(Transform)
                        swMathPt = swMathPt5.MultiplyTransform(Transform)
                        swMathPt2 = swMathPt6.MultiplyTransform(Transform)

                        arrCavityType(0) = swMathPt2.ArrayData(0) - swMathPt.ArrayData(0)
                        arrCavityType(1) = swMathPt2.ArrayData(1) - swMathPt.ArrayData(1)
                        arrCavityType(2) = swMathPt2.ArrayData(2) - swMathPt.ArrayData(2)
                        swMathVec = swMathUtil.CreateVector(arrCavityType)

                        swMathVec = swMathVec.Normalise
                        ' X-component folding as in the reference sketch: a negative X whose angle
                        ' is not π is replaced by π minus the arccos.
                        angAlpha = utility.ArcCos(Round(swMathVec.ArrayData(0), 5))

                        If swMathVec.ArrayData(0) < 0 And IsTendsToZero(angAlpha - 3.14159265358979) = False Then
                            angAlpha = 3.14159265358979 - angAlpha
                        End If
                        otempFeat = partDoc.Extension.GetLastFeatureAdded
                        boolstatus = otempFeat.Select2(False, Nothing)
                        partDoc.SketchModifyTranslate(0, 0, retMathPoint2.ArrayData(0), retMathPoint2.ArrayData(1))
                        partDoc.SketchModifyRotate(0, 0, angAlpha)
                        oEnvelopeFeat = partDoc.Extension.GetLastFeatureAdded
                        swTransform = oEnvelopeFeat.GetSpecificFeature2.ModelToSketchTransform
                        swMathPtY = swMathPtY.MultiplyTransform(swTransform)
                        If utility.IsTendsToZero(Round(swMathPtY.ArrayData(1), 5) - 1) = False Then
                            partDoc.SketchModifyFlip(swSketchModifyFlipY)
                        End If

                        ' All nine entries are zeroed before being passed as material property
                        ' values to the envelope sketch feature.
                        For icounter = 0 To 8
                            cavityAttributeValue(icounter) = 0

                        Next

                        oEnvelopeFeat.SetMaterialPropertyValues2(cavityAttributeValue, 2, "")

                        ' The envelope is tagged EID with the outer footprint's CavityID
                        ' (FPEnvelopeID), not the member's own ID.
                        If AddRefIDToFeature(oEnvelopeFeat, "EID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, FPEnvelopeID) = True Then
                        Else
                            CreateCavityFromStructureData = False
                            Exit Function
                        End If
                        partDoc.EditSketch()
                        swSketch = partDoc.GetActiveSketch2
                        varsk4Pts = swSketch.GetSketchPoints()
                        ' Reopens the envelope sketch, takes its last point and makes it
                        ' coincident with swSkPt1, the first cavity's placement origin.
                        ' CreateEnvelope then builds on it with option A before the sketch is
                        ' closed.
                        skStartPoint = varsk4Pts(UBound(varsk4Pts))

                        boolstatus = skStartPoint.Select4(False, swSelData)
                        boolstatus = swSkPt1.Select4(True, swSelData)

                        partDoc.SketchAddConstraints("sgCOINCIDENT")
                        CreateEnvelope(cavityStructure, swSkPt1, "A")
                        partDoc.InsertSketch2(True)
                    End If

                    ' Each member's work plane gets the same 90 − AngleBeta rule, using the
                    ' member's own beta.
                    If cavityStructure.AngleBeta <> 0 Then
                        AngBetaDimension.Value = 90 - cavityStructure.AngleBeta
                    End If

                    'Create cavity attributes
                    swCavityAttDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")
                    ' Unique member attribute name, found with the same suffix search as before,
                    ' starting from Att plus the sketch name.
                    attSuffix = 1

                    attNameWIthSuffix = strAttName

                    While (partDoc.FeatureManager.IsNameUsed(swFeatMgr_e.swFmFeature, attNameWIthSuffix))
                        attNameWIthSuffix = strAttName & "-" & CStr(attSuffix)
                        attSuffix = attSuffix + 1
                    End While

                    strAttName = attNameWIthSuffix


                    ' The same create-or-rebuild logic as for the first cavity. Every member's
                    ' attribute is filled with the outer strComponentFPName and boolIsFootPrint,
                    ' and with the alpha, beta, port and footprint-angle names from this member's
                    ' features.
                    swAttr = swCavityAttDef.CreateInstance5(partDoc, oRevfeature, strAttName, 1, swInConfigurationOpts_e.swThisConfiguration)

                    If swAttr Is Nothing Then
                        Dim boolSuccess As Boolean
                        CreateAttributeFromCavityStructNew(cavityStructure, swCavityAttDef)
                        swAttr = swCavityAttDef.CreateInstance5(partDoc, oRevfeature, strAttName, 1, swInConfigurationOpts_e.swThisConfiguration)
                        boolSuccess = AddAttributeFromCavityStruct(cavityStructure, oParametersName, swAttr, strComponentFPName, strAngAlphaParamName, strAngBetaParamName, strPortParamName, strFPConLn, oPortDimParametersName, boolIsFootPrint)
                        If boolSuccess = False Then
                            If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), vbCritical + vbOKOnly, resManager.GetString("InsertCavity"))
                        End If
                    Else
                        Dim swAttParamTestCavID As Parameter
                        swAttParamTestCavID = swAttr.GetParameter("CavityID")
                        If swAttParamTestCavID Is Nothing Then
                            boolstatus = swAttr.Delete(True)
                            Dim boolSuccess As Boolean
                            CreateAttributeFromCavityStructNew(cavityStructure, swCavityAttDef)
                            swAttr = swCavityAttDef.CreateInstance5(partDoc, oRevfeature, strAttName, 1, swInConfigurationOpts_e.swThisConfiguration)
                            boolSuccess = AddAttributeFromCavityStruct(cavityStructure, oParametersName, swAttr, strComponentFPName, strAngAlphaParamName, strAngBetaParamName, strPortParamName, strFPConLn, oPortDimParametersName, boolIsFootPrint)
                            If boolSuccess = False Then
                                If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), vbCritical + vbOKOnly, resManager.GetString("InsertCavity"))
                            End If
                        End If
                    End If

                    swAttr = Nothing
                    swCavityAttDef = Nothing

                    ' The center and axis are stored on the member structure using the
                    ' sketch-to-model transform of the current swSketch.
                    Transform = swSketch.ModelToSketchTransform

                    'Getting sketch to model transform
                    Transform = Transform.Inverse
                    arrCavityType(0) = swSkPt0.X
                    arrCavityType(1) = swSkPt0.Y
                    arrCavityType(2) = swSkPt0.Z

                    retMathPoint3 = swMathUtil.CreatePoint(arrCavityType)
                    retMathPoint3 = retMathPoint3.MultiplyTransform(Transform)

                    Call GetCavityAxis(swSkCircle, swVectorZ, Transform)

                    cavityStructure.SetCavityAxis(swVectorZ)
                    cavityStructure.SetCavityCenterModelCord(retMathPoint3)

                    ' Each member cut is appended after the first cut in featureColl.
                    ReDim Preserve featureColl(index)
                    featureColl(index) = oRevfeature

                    index = index + 1
                    ' The member's offset plane and work plane are hidden. The placement sketch is
                    ' added to the selection before BlankSketch.
                    boolstatus = swFeat.Select2(False, Nothing)

                    boolstatus = oWorkPlaneFeature.Select2(True, Nothing)
                    partDoc.BlankRefGeom()
                    boolstatus = swPlacementFeat.Select2(True, Nothing)
                    partDoc.BlankSketch()


                    Dim oAppCavData3 As VESTReadCavityData980.Extensions.classes.CavityData
                    oAppCavData3 = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oRevfeature, partDoc, LengthUnit)
                    ' Each member gets a CavityData object with AngleAlpha set whatever its value,
                    ' and UpdateAddedOperations receives that object.
                    oAppCavData3.AngleAlpha = cavityStructure.AngleAlpha
                    UpdateAddedOperations(oAppCavData3, cavityStructure)
                    oAppCavData3 = Nothing

                    ' A member whose Free8 is FALSE is passed on its own to
                    ' SuppressUnSuppressCavityOrFP with False, separately from the footprint-wide
                    ' call after the loop.
                    If UCaseN(cavityStructure.Free8.Trim) = "FALSE" Then

                        Dim oAppLayoutVariables2 As VESTReadCavityData980.Extensions.classes.LayoutVariables
                        oAppLayoutVariables2 = New VESTReadCavityData980.Extensions.classes.LayoutVariables()

                        oAppLayoutVariables2.SuppressUnSuppressCavityOrFP(swApp, oRevfeature, False)
                        oAppLayoutVariables2 = Nothing

                    End If

                    ' The part is rebuilt once per member, before the next member reopens the
                    ' reference sketch.
                    partDoc.EditRebuild3()
                    swDimension = Nothing
                Next i

                ' Hides the footprint reference sketch after all members are cut.
                boolstatus = oFeat.Select2(False, Nothing)
                partDoc.BlankSketch()


                ' cavityStructure is the last member at this point, so its FPEnvelopeAngle, when
                ' numeric, drives FPAngParam, the footprint angle of the last placement sketch
                ' built. An empty or non-numeric value leaves that angle at 0.
                If cavityStructure.FPEnvelopeAngle.Trim <> "" And IsNumeric(cavityStructure.FPEnvelopeAngle) Then
                    FPAngParam.Value = cavityStructure.FPEnvelopeAngle
                End If

                'COLORING__________________________________________________________________________________________________

                Dim oAppColorCavity3 As VESTColorCavity980.Coloring

                Try
                    If SkipColoringOnInsert <> True Then
                        Application.DoEvents()             'those exactly two line, are making the color to be applied !!!! do not delete !!
                        Application.DoEvents()             'those exactly two line, are making the color to be applied !!!! do not delete !!

                        oAppColorCavity3 = New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                        ' Colors every cut in featureColl, the first cavity and then the members,
                        ' with extra event processing around each call; any exception is ignored.
                        For index = LBound(featureColl) To UBound(featureColl)

                            Application.DoEvents()
                            Application.DoEvents()

                            oAppColorCavity3.ColorCavityWithCavityObject(featureColl(index))

                            Application.DoEvents()
                            Application.DoEvents()

                        Next index
                        oAppColorCavity3 = Nothing
                    End If
                Catch ex As Exception
                End Try

                ' Passes the original structure saved at the start, because cavityStructure now
                ' refers to the last member.
                UpdateAddedOperations(parentFeature, oRetCavityStructure)
                ' When the outer Free8 was FALSE, the footprint is passed, through parentFeature,
                ' to SuppressUnSuppressCavityOrFP with True.
                If boolIsColored = True Then
                    Dim oAppLayoutVariables As VESTReadCavityData980.Extensions.classes.LayoutVariables
                    oAppLayoutVariables = New VESTReadCavityData980.Extensions.classes.LayoutVariables()
                    oAppLayoutVariables.SuppressUnSuppressCavityOrFP(swApp, parentFeature, True)

                    oAppLayoutVariables = Nothing
                End If

            End If

            ' Reached only on the footprint path: unlocks the part, reports success, clears the
            ' working references and puts the caller's original structure back into
            ' cavityStructure.
            partDoc.UnLock()
            CreateCavityFromStructureData = True
            retMathPoint3 = Nothing
            swSkPt = Nothing
            swSkPt0 = Nothing
            returnAxis = Nothing
            cavityStructure = oRetCavityStructure
        Catch ex As Exception
            CreateCavityFromStructureData = False
            If SuppressCavityFailureMsg = False Then MsgBox(resManager.GetString("UnableToCreateCavity") & vbCrLf & ex.Message, vbCritical + vbOKOnly, "MDTools")
        End Try

    End Function


End Class
