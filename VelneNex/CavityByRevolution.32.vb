' Builds one revolved-cut cavity on a chosen face of the open part and records it. The face gets a
' point sketch, then a hidden offset plane at a depth taken from the cavity's circle data holds a
' dimensioned placement sketch whose angle dimensions carry alpha and footprint rotation. A hidden
' work plane is set at 90 degrees through one placement line; CreateCavityWithParam draws the
' profile there, and that sketch is revolved 360 degrees as a cut. The cut is then named, given an
' attribute that stores the cavity data and the dimension names, colored, and added to
' featureColl. State is shared with the rest of the class through partDoc, swApp, swMathUtil,
' Transform, otempFeat and swSketch, and each stage relies on the feature or sketch the stage
' before it left behind.
Imports VESTReadCavityData980
Imports MDTools
Imports System.Windows.Forms
Imports VelneNex.CommonFunctions
Imports QuadeRex
Imports VESTCavityStructure980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports CavityPlacementTools980
Imports Microsoft.Win32
Imports CybeTo
Imports CreateSlotFeature980
Imports CALVAVIA
Imports teltaTo
Imports BriraVel
Imports VESTVirtualFeature980
Imports TelleNia

Imports VESTManifold980
Imports ZaldeNor
Imports System.Windows.Controls
Imports System.Windows.Media
Imports CavityXSectionControl980
Imports VESTDatabaseutility980
Imports EvteVex
Imports VestLocalization

Partial Public Class CavityByRevolution


    Private Function CreateIntoRevolveIfAdvancefailed(ByRef oSelectionFace As SolidWorks.Interop.sldworks.Face2, ByRef oSelectionPoint As SolidWorks.Interop.sldworks.MathPoint, ByRef cavityStructure As VESTCavityStructure980.CCavityStructure, ByRef strComponentFootprintID As String, ByRef Attname As String, ByRef oMathPt As SolidWorks.Interop.sldworks.MathPoint, ByRef oOffsetPlane As SolidWorks.Interop.sldworks.RefPlane, ByRef oOffsetPlaneFeature As SolidWorks.Interop.sldworks.Feature, ByRef oFaceNorm As SolidWorks.Interop.sldworks.MathVector, ByRef oAxis As SolidWorks.Interop.sldworks.SketchSegment, ByVal strPAN As String, ByRef fCount As Integer, ByRef altFeature As SolidWorks.Interop.sldworks.Feature, ByRef oWorkPlaneFeature As Feature, ByVal strFootPID As String, ByVal bIsFootprint As Boolean, Optional ByVal oCavityStructColl As CCavityStructs = Nothing, Optional ByRef IsDataFromXML As Boolean = False, Optional ByRef strFPcavitiesNames As Object = Nothing, Optional ByRef SketchName As String = "", Optional ByVal SuppressCavityFailureMsg As Boolean = False, Optional ByVal skipRebuild As Boolean = False) As Boolean

        Const PI As Double = 3.14159265358979

        Dim iCircleRevolve As Integer, iCircleRevolveCavity As Integer

        Dim PlaneToLine As Double

        Dim ang As Double

        Dim swSketchSegment As SolidWorks.Interop.sldworks.SketchSegment
        Dim sketchSeg2 As SolidWorks.Interop.sldworks.SketchSegment

        Dim cEntity As SolidWorks.Interop.sldworks.Entity

        Dim sponeMore As SketchPoint
        Dim lPoint As SketchPoint

        Dim oFaceSketch As SolidWorks.Interop.sldworks.Sketch
        Dim oPoint1 As SolidWorks.Interop.sldworks.MathPoint
        Dim mPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim oPoint1Lower As SolidWorks.Interop.sldworks.MathPoint
        Dim oPoint2Lower As SolidWorks.Interop.sldworks.MathPoint
        Dim swDimension As SolidWorks.Interop.sldworks.Dimension
        Dim oWorkPlane As SolidWorks.Interop.sldworks.RefPlane
        Dim customAttribObject As SolidWorks.Interop.sldworks.Attribute

        Dim CirNoDec As Double
        Dim dLSEndCircleDimension As Double

        Dim dLSEndCircleDimensionMM As Double

        Dim libResult As Boolean = False

        Dim oMthPoint(2) As Double

        ' Only sun cavities get a nonzero plane offset. With Circle0Depth evaluating to 10, the
        ' LSCircleNumber circle's depth to 5 and Free3 = "3", PlaneToLine is the converted 15
        ' minus the converted 3. All other cavities keep the plane on the face itself.
        If cavityStructure.IsSunCavity Then

            dLSEndCircleDimension = 0
            dLSEndCircleDimensionMM = 0


            ' A non-positive evaluated LSDepth counts as zero, so the fallback at the Else branch
            ' below subtracts nothing from the circle-depth sum.
            If MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                dLSEndCircleDimension = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)

            Else
                dLSEndCircleDimension = 0
            End If


            ' CShort turns the stored circle number into the index that GetCircleDepth expects. A
            ' value outside the Short range throws an overflow.
            CirNoDec = cavityStructure.LSCircleNumber
            dLSEndCircleDimensionMM = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth) + MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(CShort(CirNoDec))), LengthUnit)

            ' Free3 text, when present, takes the place of the LS end circle as the amount
            ' subtracted. CDbl throws if that text is not numeric.
            If cavityStructure.Free3 <> "" Then
                PlaneToLine = dLSEndCircleDimensionMM - utility.ChangeValueInInternalUnit(CDbl(cavityStructure.Free3), LengthUnit)
            Else
                PlaneToLine = dLSEndCircleDimensionMM - dLSEndCircleDimension
            End If

        Else
            PlaneToLine = 0
        End If

        ' The face must be the only selected item before InsertSketch2, so that the new sketch
        ' opens on it.
        partDoc.ClearSelection2(True)
        cEntity = oSelectionFace
        cEntity.Select4(False, swSelData)

        cEntity = Nothing

        'Insert a Sketch on the selected Face
        partDoc.InsertSketch2(True)

        ' For footprint cavities the caller's oMathPt is used as is. Otherwise the model-space
        ' selection point is mapped into this face sketch's coordinates.
        If Not cavityStructure.IsFootPrint Then
            oFaceSketch = partDoc.GetActiveSketch2()
            Transform = oFaceSketch.ModelToSketchTransform
            oMathPt = oSelectionPoint.MultiplyTransform(Transform)
        End If
        lPoint = partDoc.CreatePoint2(oMathPt.ArrayData(0), oMathPt.ArrayData(1), oMathPt.ArrayData(2))

        ' InsertSketch2 toggles sketch mode, so this call closes the face sketch. That makes it
        ' the last feature added, and it is returned through altFeature and SketchName.
        partDoc.InsertSketch2(True)
        otempFeat = partDoc.Extension.GetLastFeatureAdded
        altFeature = otempFeat

        libResult = otempFeat.Select2(False, 0)
        SketchName = otempFeat.Name

        ' The tag has the form "Cavity-ID-<footprint ID>-<port application name>", so a footprint
        ' "FP1" with port "P" gives "Cavity-ID-FP1-P". The method stops with False if tagging
        ' fails.
        If AddRefIDToFeature(otempFeat, "Cavity-ID-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName, cavityStructure.CavityID) = False Then Return False

        partDoc.ClearSelection2(True)
        cEntity = oSelectionFace
        cEntity.Select4(False, swSelData)

        cEntity = Nothing

        ' The plane is created at zero offset. Its D1 dimension is then set to PlaneToLine in
        ' system units, and the dimension's name is kept for the cavity attribute.
        oOffsetPlane = partDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0, LengthUnit), False, False)


        oOffsetPlaneFeature = partDoc.Extension.GetLastFeatureAdded

        Dim offsetPlaneParameter As SolidWorks.Interop.sldworks.Dimension
        offsetPlaneParameter = oOffsetPlaneFeature.Parameter("D1")
        Dim offsetDimensionName As String = offsetPlaneParameter.Name

        offsetPlaneParameter.SetSystemValue3(PlaneToLine, 1, "")

        offsetPlaneParameter = Nothing

        If AddRefIDToFeature(oOffsetPlaneFeature, "OFFSETPLANEID-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName, cavityStructure.CavityID) = False Then Return False

        oOffsetPlaneFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

        partDoc.ClearSelection2(True)
        ' Everything that needs the offset plane runs only if the plane can be selected; otherwise
        ' the method returns False.
        If oOffsetPlaneFeature.Select2(False, 0) = True Then

            partDoc.InsertSketch2(True)
            swSketch = partDoc.GetActiveSketch2
            swSketchRelMan = swSketch.RelationManager
            Transform = swSketch.ModelToSketchTransform
            oMathPt = oSelectionPoint.MultiplyTransform(Transform)

            ' The placement origin is drawn at the sketch origin. After the sketch is closed, the
            ' whole sketch is translated so the origin lands on the selection point expressed in
            ' this plane's coordinates.
            sponeMore = partDoc.CreatePoint2(0, 0, 0)

            partDoc.InsertSketch2(True)
            otempFeat = partDoc.Extension.GetLastFeatureAdded

            otempFeat.Select2(False, 0)
            partDoc.SketchModifyTranslate(0, 0, oMathPt.ArrayData(0), oMathPt.ArrayData(1))
            Transform = swSketch.ModelToSketchTransform

            Dim lAxis As String
            Dim oMPoint As SolidWorks.Interop.sldworks.MathPoint

            ' AxisToProject decides how the placement sketch is oriented. For "X" and "Z", a
            ' reference model point is mapped into the sketch, and the sketch is rotated 180
            ' degrees when the sign of its x coordinate disagrees with the face side from
            ' DecideFaceSide ("F" for X, "E" for Z). "Y" leaves the sketch unrotated.
            lAxis = AxisToProject(swSketch)
            If lAxis = "X" Then
                oMthPoint(0) = oSelectionPoint.ArrayData(0) + 1
                oMthPoint(1) = 0
                oMthPoint(2) = 0

                oMPoint = swMathUtil.CreatePoint(oMthPoint)
                oMPoint = oMPoint.MultiplyTransform(Transform)
                If DecideFaceSide(oSelectionFace) = "F" Then
                    If oMPoint.ArrayData(0) > 0 Then
                        otempFeat.Select2(False, 0)
                        partDoc.SketchModifyRotate(0, 0, PI)
                    End If
                Else
                    If oMPoint.ArrayData(0) < 0 Then
                        otempFeat.Select2(False, 0)
                        partDoc.SketchModifyRotate(0, 0, PI)
                    End If
                End If
            ElseIf lAxis = "Y" Then

            ElseIf lAxis = "Z" Then

                oMthPoint(0) = 0
                oMthPoint(1) = 0
                oMthPoint(2) = 1

                oMPoint = swMathUtil.CreatePoint(oMthPoint)
                oMPoint = oMPoint.MultiplyTransform(Transform)
                If DecideFaceSide(oSelectionFace) = "E" Then
                    If oMPoint.ArrayData(0) > 0 Then
                        otempFeat.Select2(False, 0)
                        partDoc.SketchModifyRotate(0, 0, PI)
                    End If
                Else
                    If oMPoint.ArrayData(0) < 0 Then
                        otempFeat.Select2(False, 0)
                        partDoc.SketchModifyRotate(0, 0, PI)
                    End If
                End If
            End If
            oMPoint = Nothing

            ' This reopens the placement sketch that was just moved. InvTransform maps sketch
            ' coordinates back to model space for dimension placement and point conversion.
            partDoc.EditSketch()

            swSketch = partDoc.GetActiveSketch2
            Transform = swSketch.ModelToSketchTransform
            InvTransform = Transform.Inverse

            Dim spline As SketchPoint
            spline = sponeMore

            ' This ties the placement origin to the face-sketch point lPoint. oPoint1 keeps the
            ' origin's model position, which is later re-expressed in the work-plane sketch.
            swsketchrel = AddRelationOfType(sponeMore, lPoint, swConstraintType_e.swConstraintType_COINCIDENT)

            oMthPoint(0) = sponeMore.X
            oMthPoint(1) = sponeMore.Y
            oMthPoint(2) = sponeMore.Z

            Dim oPoint As SolidWorks.Interop.sldworks.MathPoint
            oPoint = swMathUtil.CreatePoint(oMthPoint)
            oPoint1 = oPoint.MultiplyTransform(InvTransform)

            Dim oPointlocal As SolidWorks.Interop.sldworks.MathPoint
            oPointlocal = oPoint1

            mPoint = GetPointPerToFace(oPointlocal, oFaceNorm, 1)

            'Draw Line1
            Dim Pt As Double
            Dim Arc As Double

            ' Pt is the converted Circle0Dia, and every line below is drawn half that long from
            ' the origin. With Pt = 0.02 and Arc = 10 degrees, the first line ends at (0.00985,
            ' 0.00174) from the origin. These starting angles only seed the geometry; the
            ' dimensions and relations set later fix the final directions.
            Pt = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit)

            Arc = 10 * (PI / 180)
            swSketchSegment = partDoc.CreateLine2(sponeMore.X, sponeMore.Y, 0, sponeMore.X + Pt * Math.Cos(Arc) / 2, sponeMore.Y + Pt * Math.Sin(Arc) / 2, 0)

            Dim spOne As SketchPoint
            Dim sp2 As SketchPoint

            spOne = swSketchSegment.GetStartPoint2
            sp2 = swSketchSegment.GetEndPoint2

            ' Each dimension is attempted twice. If both attempts fail, sketch mode is closed and
            ' False is returned, so the caller never gets a half-built placement sketch in edit
            ' mode.
            swDisplayDimension = CreateDimensionNew(spOne, sp2, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            If swDisplayDimension Is Nothing Then
                swDisplayDimension = CreateDimensionNew(spOne, sp2, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            End If
            If swDisplayDimension Is Nothing Then
                partDoc.InsertSketch2(True)
                Return False
            End If


            swsketchrel = AddRelationOfType(spOne, sponeMore, swConstraintType_e.swConstraintType_COINCIDENT)

            ' sketchSeg2 is drawn at 100 degrees and later made perpendicular to the first line.
            ' It becomes the hinge of the work plane and is passed to CreateCavityWithParam.
            sketchSeg2 = partDoc.CreateLine2(spOne.X, spOne.Y, 0, sponeMore.X + Pt * Math.Cos(((90 * PI) / 180) + Arc) / 2, sponeMore.Y + Pt * Math.Sin(((90 * PI) / 180) + Arc) / 2, 0)

            Dim sketchSeg3 As SketchSegment
            ' sketchSeg3 is the horizontal reference line from the origin. It becomes construction
            ' geometry parallel to the projected axis, and both angle dimensions below are
            ' measured from it.
            sketchSeg3 = partDoc.CreateLine2(spOne.X, spOne.Y, 0, sp2.X + Pt / 2, sp2.Y, 0)

            ' FPConLn starts at 70 degrees. Its angle to sketchSeg3 later carries the footprint
            ' envelope rotation.
            FPConLn = partDoc.CreateLine2(spOne.X, spOne.Y, 0, spOne.X + Pt * Math.Cos(Arc + ((60 * PI) / 180)) / 2, spOne.Y + Pt * Math.Sin(Arc + ((60 * PI) / 180)) / 2, 0)

            spOne = sketchSeg2.GetStartPoint2
            sp2 = sketchSeg2.GetEndPoint2

            swDisplayDimension = CreateDimensionNew(spOne, sp2, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            If swDisplayDimension Is Nothing Then
                swDisplayDimension = CreateDimensionNew(spOne, sp2, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            End If
            If swDisplayDimension Is Nothing Then
                partDoc.InsertSketch2(True)
                Return False
            End If


            spOne = sketchSeg3.GetStartPoint2
            sp2 = sketchSeg3.GetEndPoint2

            swDisplayDimension = CreateDimensionNew(spOne, sp2, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            If swDisplayDimension Is Nothing Then
                swDisplayDimension = CreateDimensionNew(spOne, sp2, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            End If
            If swDisplayDimension Is Nothing Then
                partDoc.InsertSketch2(True)
                Return False
            End If


            spOne = FPConLn.GetStartPoint2
            sp2 = FPConLn.GetEndPoint2

            swDisplayDimension = CreateDimensionNew(spOne, sp2, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            If swDisplayDimension Is Nothing Then
                swDisplayDimension = CreateDimensionNew(spOne, sp2, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            End If
            If swDisplayDimension Is Nothing Then
                partDoc.InsertSketch2(True)
                Return False
            End If

            sketchSeg3.ConstructionGeometry = True
            ' The reference line is made parallel to whichever axis AxisToProject reported. An
            ' unrecognised axis string ends the method with an optional message and False.
            If lAxis = "X" Then
                AddRelationOfType(XAxis, sketchSeg3, swConstraintType_e.swConstraintType_PARALLEL)
            ElseIf lAxis = "Y" Then
                AddRelationOfType(YAxis, sketchSeg3, swConstraintType_e.swConstraintType_PARALLEL)
            ElseIf lAxis = "Z" Then
                AddRelationOfType(ZAxis, sketchSeg3, swConstraintType_e.swConstraintType_PARALLEL)
            Else
                If Not SuppressCavityFailureMsg Then
                    MsgBox(resManager.GetString("ProblemWithModelData"), MsgBoxStyle.Critical, "MDTools") ' "Error  in model data. Inserting Cavity failed"
                End If
                Return False
            End If

            AddRelationOfType(swSketchSegment, sketchSeg2, swConstraintType_e.swConstraintType_PERPENDICULAR)

            spOne = swSketchSegment.GetEndPoint2

            sp2 = sketchSeg3.GetEndPoint2

            ' This is the alpha angle between the reference line and the first line, tried up to
            ' three times. Setting it to 0 lays the first line along the axis, so sketchSeg2, held
            ' perpendicular to it, stands across the axis. The dimension name is saved for the
            ' attribute.
            swDisplayDimension = CreateDimensionNew(sketchSeg3, swSketchSegment, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            If swDisplayDimension Is Nothing Then
                swDisplayDimension = CreateDimensionNew(sketchSeg3, swSketchSegment, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            End If
            If swDisplayDimension Is Nothing Then
                swDisplayDimension = CreateDimensionNew(sketchSeg3, swSketchSegment, (spOne.X + sp2.X) / 2, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            End If
            If swDisplayDimension Is Nothing Then
                Return False
            End If


            AngAlphaParameter = swDisplayDimension.GetDimension
            strAngAlphaParamName = AngAlphaParameter.Name

            swDimension = swDisplayDimension.GetDimension()

            With swDimension
                .Value = 0.0#
            End With

            spOne = sketchSeg3.GetEndPoint2
            sp2 = FPConLn.GetEndPoint2

            ' This is the footprint angle between the reference line and FPConLn. Its name goes
            ' into strFPConLn for the attribute, and it is zeroed before the real rotation is
            ' applied.
            swDisplayDimension = CreateDimensionNew(sketchSeg3, FPConLn, spOne.X, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            If swDisplayDimension Is Nothing Then
                swDisplayDimension = CreateDimensionNew(sketchSeg3, FPConLn, spOne.X, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            End If
            If swDisplayDimension Is Nothing Then
                swDisplayDimension = CreateDimensionNew(sketchSeg3, FPConLn, spOne.X, (spOne.Y + sp2.Y) / 2, 0, InvTransform, False)
            End If
            If swDisplayDimension Is Nothing Then
                Return False
            End If

            FPAngParam = swDisplayDimension.GetDimension
            strFPConLn = FPAngParam.Name

            FPAngParam.Value = 0

            Dim dAngle As Double
            ' A negative rotation is raised into the range from 0 to 360 by adding 360 repeatedly,
            ' then converted to radians. For example, -450 becomes 270 and then about 4.712. A
            ' value above 360 is not reduced, and a non-numeric value gives 0.
            FootPrintRotation = MOrificePlug.evaluateCircleDia(cavityStructure.FPEnvelopeAngle)
            If CStr(FootPrintRotation) = "" Then
                dAngle = 0
            Else
                If IsNumeric(Trim(CStr(FootPrintRotation))) Then
                    dAngle = CDbl(Trim(CStr(FootPrintRotation)))
                    If dAngle <= 0 Then
                        Do While dAngle < 0
                            dAngle += 360
                        Loop
                    End If
                    dAngle = dAngle * PI / 180

                Else
                    dAngle = 0
                End If
            End If

            ' SetSystemValue3 takes radians for an angle, which is why dAngle was converted. The
            ' return code is not acted on.
            If FPAngParam.SetSystemValue3(dAngle, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "") = 0 Then

            End If

            'Calculate AngBeta
            '--------------------
            oMthPoint(0) = sketchSeg2.GetStartPoint2.X
            oMthPoint(1) = sketchSeg2.GetStartPoint2.Y
            oMthPoint(2) = sketchSeg2.GetStartPoint2.Z

            ' The endpoints of sketchSeg2 are converted to model space here. Once the work plane
            ' exists, they are re-expressed in its sketch to find the line's direction there.
            oPoint1Lower = swMathUtil.CreatePoint(oMthPoint)
            oPoint1Lower = oPoint1Lower.MultiplyTransform(InvTransform)

            oMthPoint(0) = sketchSeg2.GetEndPoint2.X
            oMthPoint(1) = sketchSeg2.GetEndPoint2.Y
            oMthPoint(2) = sketchSeg2.GetEndPoint2.Z

            oPoint2Lower = swMathUtil.CreatePoint(oMthPoint)
            oPoint2Lower = oPoint2Lower.MultiplyTransform(InvTransform)

            oMthPoint(0) = FPConLn.GetStartPoint2.X
            oMthPoint(1) = FPConLn.GetStartPoint2.Y
            oMthPoint(2) = FPConLn.GetStartPoint2.Z

            Dim oPoint3Lower As SolidWorks.Interop.sldworks.MathPoint
            oPoint3Lower = swMathUtil.CreatePoint(oMthPoint)
            oPoint3Lower = oPoint3Lower.MultiplyTransform(InvTransform)

            oMthPoint(0) = FPConLn.GetEndPoint2.X
            oMthPoint(1) = FPConLn.GetEndPoint2.Y
            oMthPoint(2) = FPConLn.GetEndPoint2.Z

            Dim oPoint4Lower As SolidWorks.Interop.sldworks.MathPoint
            oPoint4Lower = swMathUtil.CreatePoint(oMthPoint)
            oPoint4Lower = oPoint4Lower.MultiplyTransform(InvTransform)

            Dim oPointOne As SolidWorks.Interop.sldworks.MathPoint
            Dim oPointTwo As SolidWorks.Interop.sldworks.MathPoint
            oPointOne = oPoint4Lower
            oPointTwo = oPoint3Lower

            ' Closing the placement sketch leaves otempFeat pointing at it. weldline keeps that
            ' reference after otempFeat is reused for later sketches.
            partDoc.InsertSketch2(True)


        Else
            Return False
        End If


        Dim weldline As Feature

        weldline = otempFeat

        If AddRefIDToFeature(otempFeat, "PLANEPLACEMENTSKETCH-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName, cavityStructure.CavityID) = False Then Return False

        Dim ond(2) As Double
        ond(0) = 0
        ond(1) = 1
        ond(2) = 0
        Dim ptdd As SolidWorks.Interop.sldworks.MathPoint
        ptdd = swMathUtil.CreatePoint(ond)

        Dim transf As SolidWorks.Interop.sldworks.MathTransform
        transf = weldline.GetSpecificFeature2().ModelToSketchTransform
        ptdd = ptdd.MultiplyTransform(transf.Inverse)

        ' sketchSeg2 and the offset plane are selected together, so CreatePlaneAtAngle3 builds a
        ' plane through the line at 90 degrees to the offset plane. The plane's D1 is the beta
        ' angle adjusted after the cut.
        libResult = sketchSeg2.Select4(False, swSelData)
        libResult = partDoc.Extension.SelectByID2(oOffsetPlaneFeature.Name, "PLANE", 0.0#, 0.0#, 0.0#, True, 0, Nothing, 0)

        oWorkPlane = partDoc.CreatePlaneAtAngle3(PI / 2, False, False)

        oWorkPlaneFeature = partDoc.Extension.GetLastFeatureAdded

        AngBetaDimension = oWorkPlaneFeature.Parameter("D1")
        strAngBetaParamName = AngBetaDimension.Name

        If AddRefIDToFeature(oWorkPlaneFeature, "WORKPLANEID-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName, cavityStructure.CavityID) = False Then Return False
        oWorkPlaneFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

        If oWorkPlaneFeature.Select2(False, 0) = True Then

            partDoc.InsertSketch2(True)
            swSketch = partDoc.GetActiveSketch2
            Transform = swSketch.ModelToSketchTransform

            ' These transforms move the placement origin and sketchSeg2's endpoints into the
            ' work-plane sketch. The normalised difference of the endpoints gives the line
            ' direction in that sketch.
            oMathPt = oPoint1.MultiplyTransform(Transform)
            oPoint1Lower = oPoint1Lower.MultiplyTransform(Transform)
            oPoint2Lower = oPoint2Lower.MultiplyTransform(Transform)

            oMthPoint(0) = oPoint2Lower.ArrayData(0) - oPoint1Lower.ArrayData(0)
            oMthPoint(1) = oPoint2Lower.ArrayData(1) - oPoint1Lower.ArrayData(1)
            oMthPoint(2) = oPoint2Lower.ArrayData(2) - oPoint1Lower.ArrayData(2)

            Dim oLineVector As SolidWorks.Interop.sldworks.MathVector
            oLineVector = swMathUtil.CreateVector(oMthPoint)
            oLineVector = oLineVector.Normalise()

            ' The angle starts from the arccosine of x and is corrected twice: to pi minus the
            ' angle if the cosine disagrees with x, then to 2pi minus the angle if the sine
            ' disagrees with y. For direction (0.5, -0.866), an ArcCos result of pi/3 matches x
            ' but its sine does not match y, so the final angle is 5pi/3. Both comparisons are
            ' rounded to 5 places.
            ang = utility.ArcCos(Math.Round(oLineVector.ArrayData(0), 7))

            If IsTendsToZero(Math.Round(utility.CosAngle(ang), 5) - Math.Round(oLineVector.ArrayData(0), 5)) = False Then

                ang = PI - ang
            End If

            If IsTendsToZero(Math.Round(utility.SinAngle(ang), 5) - Math.Round(oLineVector.ArrayData(1), 5)) = False Then

                ang = (360 * PI / 180) - ang

            End If


            Dim lPointLower As SketchPoint

            ' The profile sketch starts with one point at its origin. Once closed, the sketch is
            ' translated onto the placement origin and rotated by ang, so its x axis runs along
            ' sketchSeg2.
            lPointLower = partDoc.CreatePoint2(0, 0, 0)

            oMthPoint(0) = 0
            oMthPoint(1) = 1
            oMthPoint(2) = 0
            Dim ptddLower As SolidWorks.Interop.sldworks.MathPoint
            ptddLower = swMathUtil.CreatePoint(oMthPoint)

            partDoc.InsertSketch2(True)
            otempFeat = partDoc.Extension.GetLastFeatureAdded
            libResult = otempFeat.Select2(False, 0)
            partDoc.SketchModifyTranslate(0, 0, oMathPt.ArrayData(0), oMathPt.ArrayData(1))

            ' A zero angle cannot be rotated, so the sketch is flipped instead unless the
            ' direction is already +X.
            If ang = 0 Then
                If IsTendsToZero(Math.Round(oLineVector.ArrayData(0), 5) - 1) = False Then
                    partDoc.SketchModifyFlip(1)
                End If
            Else
                partDoc.SketchModifyRotate(0, 0, ang)
            End If

            swSketch = otempFeat.GetSpecificFeature2
            Transform = swSketch.ModelToSketchTransform

            mPoint = mPoint.MultiplyTransform(Transform)
            If IsPointsEqual(mPoint, ptddLower) = True Then

            Else

            End If

            libResult = otempFeat.Select2(False, 0)
            ' The profile sketch is reopened for CreateCavityWithParam, which works with the
            ' placement origin, sketchSeg2 and the oAxis output. The method expects that call to
            ' leave the profile as the last feature added.
            partDoc.EditSketch() 'exit the weldline sketch

            If Not CreateCavityWithParam(cavityStructure, sponeMore, oAxis, sketchSeg2) Then
                Return False
            End If

        Else
            If Not SuppressCavityFailureMsg Then
                MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), MsgBoxStyle.Critical, "MDTools")  'Working Plane Does Not Exist
            End If
            Return False
        End If

        Dim nScketchName As String

        otempFeat = partDoc.Extension.GetLastFeatureAdded
        nScketchName = otempFeat.Name
        Dim blnResult As Boolean

        swSketch = otempFeat.GetSpecificFeature2

        ' The revolve is attempted only when CheckFeatureUse reports 0 for the profile sketch; any
        ' other result ends the method with an optional message.
        If swSketch.CheckFeatureUse(13, iCircleRevolve, iCircleRevolveCavity) = 0 Then

            swfeatmngr = partDoc.FeatureManager
            partDoc.ClearSelection2(True)

            ' Failed-feature creation stays allowed only for the duration of the cut and is
            ' switched off again on both outcomes. Contour selection is on while the sketch is
            ' picked and off before "Line1" of the sketch is appended with mark 4 as the revolve
            ' axis.
            swApp.AllowFailedFeatureCreation(True)
            swSelMgr.EnableContourSelection = True
            blnResult = partDoc.Extension.SelectByID2(nScketchName, "SKETCH", 0.0#, 0.0#, 0.0#, False, 0, Nothing, 0)

            swSelMgr.EnableContourSelection = False
            blnResult = partDoc.Extension.SelectByID2("Line1@" & nScketchName, "EXTSKETCHSEGMENT", 0.0#, 0.0#, 0.0#, True, 4, Nothing, 0)

            ' 2 * PI makes the cut a full 360-degree revolution. Nothing returned means no cut was
            ' made, so the method gives up with False.
            oRevfeature = swfeatmngr.FeatureRevolveCut(2 * PI, False, 0, 0, 0, True, True)

            If oRevfeature Is Nothing Then

                If Not SuppressCavityFailureMsg Then
                    MsgBox(resManager.GetString("UnableToCreateCavity") & vbNewLine & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), MsgBoxStyle.Critical, "MDTools")  ' "Unable to Create Cavity"
                End If
                swApp.AllowFailedFeatureCreation(False)
                Return False
            End If
            swApp.AllowFailedFeatureCreation(False)

        Else
            If Not SuppressCavityFailureMsg Then
                MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.Critical, "MDTools") ' "Sketch is not fit for this feature operation "
            End If
            Return False
        End If


        ' An empty port application name falls back to the upper-cased cavity type for naming.
        ' strPAN is ByVal, so the caller's value is unchanged.
        strPAN = cavityStructure.PortApplicationName

        If strPAN.Trim = String.Empty Then
            strPAN = UCaseN(cavityStructure.CavityType)
        End If

        If NameCavity(strComponentFootprintID, strPAN, oRevfeature, IsDataFromXML) = False Then
            If Not SuppressCavityFailureMsg Then
                MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity")) ' "Error naming the cavity feature""
            End If
            Return False
        End If

        ' The work plane starts at 90 degrees, so a beta of 30 sets it to 60. A beta of 0 leaves
        ' it at 90.
        If cavityStructure.AngleBeta <> 0.0# Then
            AngBetaDimension.Value = 90 - cavityStructure.AngleBeta
        End If
        Dim customAttribDefinition As SolidWorks.Interop.sldworks.AttributeDef
        customAttribDefinition = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")

        'Set att name incase duplicates
        Dim tempAttname As String = Attname
        Dim tempSuffix As Short = 1

        ' The attribute name is made unique by adding a suffix: if "Cav" is taken, "Cav-1" is
        ' tried next, then "Cav-2". The final name is handed back through Attname.
        Do While ((partDoc.FeatureManager.IsNameUsed(1, tempAttname)))
            tempAttname = Attname & "-" & tempSuffix
            tempSuffix = tempSuffix + 1
        Loop
        Attname = tempAttname
        customAttribObject = customAttribDefinition.CreateInstance5(partDoc, oRevfeature, Attname, swInConfigurationOpts_e.swThisConfiguration, 1)
        ' If no instance could be created, the definition's parameters are built from the cavity
        ' structure, the instance is created again, and it is filled with the cavity data and the
        ' saved dimension names.
        If customAttribObject Is Nothing Then
            EnumAndConst.CreateAttributeFromCavityStructNew(cavityStructure, customAttribDefinition) 'Passing the attributedefinition by reference

            customAttribObject = customAttribDefinition.CreateInstance5(partDoc, oRevfeature, Attname, swInConfigurationOpts_e.swThisConfiguration, 1)
            ' A failure to fill the attribute only shows a message. The method still goes on and
            ' returns True.
            If EnumAndConst.AddAttributeFromCavityStruct(cavityStructure, oParametersName, customAttribObject, strFootPID, strAngAlphaParamName, strAngBetaParamName, offsetDimensionName, strFPConLn, oPortDimParametersName, bIsFootprint) = False Then
                If Not SuppressCavityFailureMsg Then
                    MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity")) 'Data could not be set to the cavity
                End If
            End If
        Else
            Dim sParamater As SolidWorks.Interop.sldworks.Parameter
            sParamater = customAttribObject.GetParameter("CavityID")
            ' An existing instance without a CavityID parameter is deleted and rebuilt the same
            ' way. An instance that has CavityID is left as it is.
            If sParamater Is Nothing Then

                blnResult = customAttribObject.Delete(True)
                EnumAndConst.CreateAttributeFromCavityStructNew(cavityStructure, customAttribDefinition) 'Passing the attributedefinition by reference
                customAttribObject = customAttribDefinition.CreateInstance5(partDoc, oRevfeature, Attname, swInConfigurationOpts_e.swThisConfiguration, 1)
                If EnumAndConst.AddAttributeFromCavityStruct(cavityStructure, oParametersName, customAttribObject, strFootPID, strAngAlphaParamName, strAngBetaParamName, offsetDimensionName, strFPConLn, oPortDimParametersName, bIsFootprint) = False Then
                    If Not SuppressCavityFailureMsg Then
                        MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity")) 'Data could not be set to the cavity
                    End If
                End If
            End If
        End If
        customAttribObject = Nothing

        customAttribDefinition = Nothing

        ' swSketch still refers to the profile sketch from the cut step. Its inverse transform
        ' maps sponeMore to model space for the stored cavity centre, and GetCavityAxis fills
        ' oVector from oAxis for the stored axis.
        Transform = swSketch.ModelToSketchTransform
        Transform = Transform.Inverse

        oMthPoint(0) = sponeMore.X
        oMthPoint(1) = sponeMore.Y
        oMthPoint(2) = sponeMore.Z

        Dim oPointA As SolidWorks.Interop.sldworks.MathPoint
        oPointA = swMathUtil.CreatePoint(oMthPoint)
        oPointA = oPointA.MultiplyTransform(Transform)
        Dim oVector As SolidWorks.Interop.sldworks.MathVector
        oVector = Nothing

        GetCavityAxis(oAxis, oVector, Transform)

        cavityStructure.SetCavityAxis(oVector)
        cavityStructure.SetCavityCenterModelCord(oPointA)

        ' Coloring is skipped when the call comes from a conversion run.
        If IsCallFromConvert = False Then


            Dim coloring As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
            ' Color the Revolved Cut Cavity
            If coloring.ColorCavityWithCavityObject(oRevfeature) Then

            End If

            coloring = Nothing
        End If


        parentFeature = oRevfeature

        ' Both hidden planes are selected together so one BlankRefGeom call hides them, and the
        ' placement sketch is then blanked separately.
        libResult = oOffsetPlaneFeature.Select2(False, 0)
        libResult = oWorkPlaneFeature.Select2(True, 0)

        partDoc.BlankRefGeom()

        libResult = weldline.Select2(False, 0)

        partDoc.BlankSketch()

        Dim reftemp1 As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, parentFeature, partDoc, LengthUnit)

        ' Alpha is written through CavityData only when it is nonzero after rounding to one
        ' decimal. For example, 0.04 is skipped and 0.3 is written.
        If Math.Round(cavityStructure.AngleAlpha, 1) <> 0.0# Then
            reftemp1.AngleAlpha = CStr(cavityStructure.AngleAlpha)
        End If
        reftemp1 = Nothing

        ' fCount is the next free index. With fCount = 2, the array is grown to indices 0 through
        ' 2, the cut is stored at index 2, and fCount becomes 3 for the caller.
        ReDim Preserve featureColl(fCount)
        featureColl(fCount) = oRevfeature
        fCount = fCount + 1

        swDimension = Nothing
        Return True
    End Function

End Class
