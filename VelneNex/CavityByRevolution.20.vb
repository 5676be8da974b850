' Builds cavity features in a SolidWorks part from cavity-structure data. A call can produce one
' of three things: a single hole, a sun cavity with its hidden offset plane, or a footprint whose
' member cavities are laid out around one movable stabiliser sketch point. Each cavity is first
' tried as a parametric hole through CreateCavityWithParamHole. If that fails, or if AngleBeta is
' positive, the code falls back to a revolve cut driven by a hand-built sketch on an angled work
' plane. Footprint members are tied to points in the stabiliser sketch by coincident relations,
' and bolt holes of the same kind are merged into shared group features. Results pass through
' shared class state (partDoc, swSketch, oAdvHolefeature, parentFeature, featureColl,
' oWorkPlaneFeature) and are then named, given attributes, coloured, rebuilt and optionally
' suppressed.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTColorCavity980
Imports VESTReadCavityData980.Extensions.classes

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Returns True once the cavity, or the whole footprint with its members, has been built, and
    ''' returns False at any step that fails. The outer Catch swallows exceptions, so the result
    ''' stays at whatever was last assigned. Several ByRef arguments change for the caller: Attname
    ''' ends as the last unique attribute name used, oSelectionFace may be replaced by a re-found
    ''' face, and oSelectionPoint is overwritten on the revolve path. cavityStructure is reused as a
    ''' loop variable but is set back to the original on success.
    ''' </summary>
    Private Function CreateCavityFromStructureDataHole(ByRef oSelectionFace As Face2, ByRef oSelectionPoint As MathPoint, _
                                                       ByRef cavityStructure As CCavityStructure, ByRef strComponentFootprintID As String, ByRef Attname As String, _
                                                       Optional ByRef oCavityStructColl As CCavityStructs = Nothing, Optional ByRef IsDataFromXML As Boolean = False, Optional ByRef strFPcavitiesNames As Object = Nothing, Optional ByRef SketchName As String = "", Optional ByVal SuppressCavityFailureMsg As Boolean = False, Optional ByVal skipRebuild As Boolean = False) As Boolean

        ' For a footprint this holds the member count plus one, which is the number of entries
        ' oCavitiesColl_Suppress reaches if the footprint and every member are queued. It is
        ' compared with that count in the final suppression step.
        Dim j As Short
        Dim strLSDepth As String
        Dim newFaceFeature As Feature
        Dim oPoint As MathPoint
        Dim oLSPlane As RefPlane
        Dim oLSFeature As Feature
        Dim oLine2 As SketchSegment
        Dim objSketchPoint As SketchPoint
        Dim oBoltHoleGroupFeature As Feature
        Dim rp1 As Integer
        Dim rp2 As Integer
        Dim count As Short
        Dim FPCavityPoint As SketchPoint
        Dim oFPCenterPoint As MathPoint
        Dim oSabilizerFeature As Feature
        Dim GenPoint As MathPoint
        ' Set when any footprint member has Free8 equal to TRUE; it decides which of the final
        ' suppression branches runs.
        Dim IsSunCavitySuppressd As Boolean = False
        ' CavityIDs of footprint members whose Free8 is neither empty nor TRUE; only features
        ' built for these members are queued for suppression.
        Dim oCavitiesColl As New Collection
        ' Features to suppress at the end, keyed by CavityID. A second Add with the same key
        ' throws and ends in the outer Catch with the result still False.
        Dim oCavitiesColl_Suppress As New Collection
        ' Keeps the caller's structure, because cavityStructure is reassigned to each footprint
        ' member in the loops and must be restored before returning.
        Dim ActualCavity As CCavityStructure = cavityStructure
        Dim i As Integer = 0
        Dim IsSuppress As Boolean = False
        Dim myValues As Double() = New Double(2) {}
        Dim sketchPoints As Object
        Dim IsFootPrint As Boolean
        Dim strCavityID As String
        Dim m As Integer
        Dim blnstatus As Boolean
        Dim swEntity As Entity
        Dim Dim1 As Dimension
        Dim oPoint1 As MathPoint
        Dim ActualPoint As SketchPoint
        Dim oCenterPoint As SketchPoint
        Dim oSketchPoint As SketchPoint
        Dim NormalVector As MathVector
        Dim oTempFeatureM As Feature = Nothing
        Dim EndPoint As SketchPoint
        Dim StartPoint As SketchPoint
        Dim oLineRev As SketchSegment = Nothing
        Dim dAngle As Double
        ' Offset of the hidden plane from the selected face: the computed sun depth for a sun
        ' cavity, zero otherwise. It is recomputed for each member.
        Dim dLSPlaneDistance As Double
        Dim CBDepth As Double
        Dim OLDepth As Double
        Dim sDepth As Double
        Dim LsCircleDepth As Double
        Dim alltotelSuntoldepth As Double
        Dim dLSCircleNumber As Double
        Dim ActualFaceSide As String = ""
        ' True unless DecideFlatFaceSide rejects the face. When True, member positions are built
        ' from the face side letter and rotated by HeadMatrix; when False, they are mapped back
        ' from stabiliser-sketch coordinates.
        Dim IsCreateFaceDirectionSwitched As Boolean = True
        Dim WorkFeat1 As Feature
        Dim otempSketch As Sketch
        Dim LP1Points As Object
        Dim selectSketch As Sketch = Nothing
        Dim tempPoint As SketchPoint
        ' Captures the bolt-hole member whose PortApplicationName is BH1; when set, an envelope
        ' sketch is drawn around the footprint near the end.
        Dim FPBasistempCavities As CCavityStructure = Nothing
        Dim LSCavityFeat As Feature
        Dim oNewCavityFeatureColl As New Collection
        Dim listOfFace As Object
        Dim BoltHoleGroupColl As New Collection
        ' Parallel to BHs: slot n holds the model positions (three-element Double arrays) of group
        ' n's members in discovery order. Both arrays start with one empty slot, recognised by
        ' BHs(0).CavityID being Nothing.
        Dim ACHFeatureColl(0) As Collection
        ' One entry per distinct bolt-hole kind; IsBHSame decides whether a new bolt hole joins an
        ' existing entry or opens a new one.
        Dim BHs(0) As BoltHole
        Dim bgCount As Short = 0
        Dim oMPoint As MathPoint
        Dim oAxisProbePoint As MathPoint
        Dim BoltHoleProjectingAxis As String
        Dim oMPoint6 As MathPoint
        Dim LP2 As MathPoint
        Dim oLine As SketchSegment
        Dim oLine1 As SketchSegment
        Dim xSketchPointDist As Double
        Dim BoltHoleAngle As Double
        Dim oLineStartPoint As MathPoint
        Dim oLineEndPoint As MathPoint
        Dim oConLnStartPoint As MathPoint
        Dim oConLnEndPoint As MathPoint
        Dim oDirectionVector As MathVector
        Dim tFeature As Feature
        Dim dimension1 As Dimension
        Dim oDimension As Dimension
        Dim oMPoint5 As MathPoint
        Dim oWorkPlaneSketchPoint As SketchPoint
        Dim oAnglePlane As RefPlane
        ' Members that must be cut by revolve instead of a parametric hole: those with AngleBeta
        ' above zero and those whose parametric hole could not be created.
        Dim oCTRevolePosn As Collection = Nothing
        ' Base for the feature name: PortApplicationName, replaced by the upper-cased CavityType
        ' when it is blank.
        Dim BTLCavityName As String = cavityStructure.PortApplicationName
        Dim atr1 As SolidWorks.Interop.sldworks.Attribute
        Dim defi1 As AttributeDef
        Dim fin1 As String
        Dim param2 As Parameter
        Dim strCv As String
        Dim strAttr As String
        Dim oCCRFeature As Feature = Nothing
        ' Set whenever the footprint's own cavity came from the revolve fallback or its stabiliser
        ' sketch was already translated. Later steps then read the sketch from oCCRFeature instead
        ' of the parent's first sub-feature, and the second translation is skipped.
        Dim blnAdvanceMacroFailure As Boolean = False

        ' Counted before the loops reassign cavityStructure; oCavityStructColl must be supplied
        ' for a footprint or this throws.
        If cavityStructure.IsFootPrint Then
            j = CShort(oCavityStructColl.Count + 1)
        End If

        Dim BPEx As Double()
        Dim ReverseNormalVector As MathVector
        Dim blnIsOffsetHole As Boolean
        Dim EntityM As Entity
        ' Rotation about the selection point by the footprint angle around the face normal;
        ' applied to member positions when IsCreateFaceDirectionSwitched is True.
        Dim HeadMatrix As MathTransform
        ' Stabiliser-sketch points keyed by member CavityID; each member cavity is later tied to
        ' its own point by a coincident relation.
        Dim EnvelopdataColl As Collection
        Dim BHLPNM As Object
        Dim BoltHoleName As Object
        Dim oTempAxis As MathVector
        Dim FeatName As String

        Try
            ' Sun-cavity plane depth = (Circle0Depth + depth of circle LSCircleNumber) minus Free3
            ' when Free3 is given, minus LSDepth, all converted by LengthUnit. Example: 2 + 10 =
            ' 12, Free3 3 gives 9, LSDepth 4 gives a distance of 5.
            If cavityStructure.IsSunCavity Then
                CBDepth = 0
                OLDepth = 0
                sDepth = 0
                LsCircleDepth = 0
                ' A non-positive LSDepth counts as zero, so the plane sits at the full circle
                ' depth.
                If MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                    sDepth = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
                Else
                    sDepth = 0.0
                End If
                dLSCircleNumber = cavityStructure.LSCircleNumber
                LsCircleDepth = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth) + MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(CShort(dLSCircleNumber))), LengthUnit)
                CBDepth = LsCircleDepth
                ' An empty Free3 skips the OLDepth step and subtracts LSDepth straight from the
                ' circle depth.
                If (Not cavityStructure.Free3 = "") Then
                    OLDepth = LsCircleDepth - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                    alltotelSuntoldepth = OLDepth - sDepth
                Else
                    alltotelSuntoldepth = CBDepth - sDepth
                End If
                dLSPlaneDistance = alltotelSuntoldepth
            Else
                dLSPlaneDistance = 0
            End If

            IsFootPrint = cavityStructure.IsFootPrint
            strCavityID = cavityStructure.CavityID
            ' The face normal drives the rotation matrix and the perpendicular probe; its negation
            ' (BPEx) is the drilling direction passed to the hole and attribute calls.
            NormalVector = swMathUtil.CreateVector(oSelectionFace.Normal)
            'Get ActualSide of Cavity in Block
            ActualFaceSide = DecideActualFaceSide(oSelectionFace)
            partDoc.ClearSelection2(False)
            BPEx = {NormalVector.ArrayData(0) * -1, NormalVector.ArrayData(1) * -1, NormalVector.ArrayData(2) * -1}
            ReverseNormalVector = swMathUtil.CreateVector(BPEx)
            If cavityStructure.IsSunCavity Then
                'FOR SUN CAVITY
                Try
                    swEntity = CType(oSelectionFace, Entity)
                    blnstatus = swEntity.Select4(False, swSelData)
                    swEntity = Nothing
                Catch ex As Exception
                    listOfFace = GetFacesFromExistingBody(partDoc)
                    oSelectionFace = getBlockFaceByName(listOfFace, ActualFaceSide)
                    swEntity = CType(oSelectionFace, Entity)
                    blnstatus = swEntity.Select4(False, swSelData)
                    swEntity = Nothing
                End Try

                ' The plane is created at zero offset and only then moved via its D1 dimension.
                ' Keeping that dimension's name in strLSDepth lets the attributes refer to it
                ' later.
                oLSPlane = CType(partDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0, LengthUnit), False, False), RefPlane)
                oLSFeature = partDoc.Extension.GetLastFeatureAdded()
                Dim1 = oLSFeature.Parameter("D1")
                strLSDepth = Dim1.Name
                Dim1.SetSystemValue3(dLSPlaneDistance, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
                Dim1 = Nothing
                'Adding RefIDs to Support the Envelope Point Injection in case of Parameter Linked Hole Creation failure
                If AddRefIDToFeature(oLSFeature, ("OFFSETPLANEID-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName), (cavityStructure.CavityID)) = False Then
                    Return False
                End If
                oLSFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

            End If
            bgCount = 0
            ' Footprint stabiliser: a sketch on the face holding one point at the sketch origin.
            ' Member points are added to it later, so moving or rotating this sketch moves every
            ' member.
            If cavityStructure.IsFootPrint Then
                swEntity = CType(oSelectionFace, Entity)
                blnstatus = swEntity.Select4(False, swSelData)
                swEntity = Nothing
                'FOR SKETCH ON FACE, CREATE NEW SKETCH
                partDoc.InsertSketch2(True)
                selectSketch = partDoc.GetActiveSketch2()
                'convert oSelectionPoint to the sketch transformation
                Transform = selectSketch.ModelToSketchTransform
                oPoint = CType(oSelectionPoint.MultiplyTransform(Transform), MathPoint)
                objSketchPoint = CType(partDoc.CreatePoint2(0, 0, 0), SketchPoint)
                partDoc.InsertSketch2(True)
                otempFeat = partDoc.Extension.GetLastFeatureAdded
                oSabilizerFeature = otempFeat
                ' The stabiliser is translated here only when the footprint goes straight to the
                ' revolve fallback; otherwise it is translated once, either after a failed
                ' parametric hole or after the rotation matrix is built.
                If (cavityStructure.AngleBeta > 0.0 Or IsFeatureFailedCCR = True) Then
                    blnstatus = otempFeat.Select2(False, 0)
                    partDoc.SketchModifyTranslate(0, 0, oPoint.ArrayData(0), oPoint.ArrayData(1))
                End If
                ' Holds the stabiliser sketch feature for the later translate, rotate,
                ' member-point and hide steps.
                oTempFeatureM = partDoc.Extension.GetLastFeatureAdded()
            End If
            ' IsOffsetHole is shared state; when set, a hidden plane coincident with the face is
            ' added and oLSPlane/oLSFeature are replaced by it.
            If IsOffsetHole = True Then
                EntityM = CType(oSelectionFace, Entity)
                If EntityM IsNot Nothing Then
                    blnstatus = EntityM.Select2(True, 0)
                    oLSPlane = partDoc.FeatureManager.InsertRefPlane(CInt(swRefPlaneReferenceConstraints_e.swRefPlaneReferenceConstraint_Coincident), 0, 0, 0, 0, 0)
                End If
                partDoc.ClearSelection2(True)
                If oLSPlane IsNot Nothing Then
                    oLSFeature = partDoc.Extension.GetLastFeatureAdded()
                    oLSFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)
                End If
            End If
            blnIsOffsetHole = False
            'Modified for Advance Macro failure
            If cavityStructure.AngleBeta > 0.0 Or IsFeatureFailedCCR = True Then
                blnAdvanceMacroFailure = True
                If Not CreateIntoRevolveIfAdvancefailed(oSelectionFace, oSelectionPoint, cavityStructure, _
                                         strComponentFootprintID, Attname, oPoint, oLSPlane, oLSFeature, NormalVector, oLineRev, BTLCavityName, _
                                         i, oCCRFeature, oWorkPlaneFeature, strCavityID, _
                                         IsFootPrint, oCavityStructColl, False, Nothing, "", False, False) Then

                    Return False
                End If
            Else

                ' On success the newest feature is the hole, and its first sub-feature is the
                ' hole's placement sketch, which receives the Cavity-ID reference.
                If (CreateCavityWithParamHole(cavityStructure, oSelectionPoint, oLineRev, oLine2, oLSFeature, ReverseNormalVector, False, Nothing, bgCount, Nothing)) Then
                    otempFeat = partDoc.Extension.GetLastFeatureAdded
                    otempFeat = otempFeat.GetFirstSubFeature()

                    'Adding RefIDs to Support the Envelope Point Injection in case of Parameter Linked Hole Creation failure
                    If AddRefIDToFeature(otempFeat, ("Cavity-ID-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName), (cavityStructure.CavityID)) = False Then
                        Return False
                    End If

                    ' Plain holes that are neither sun nor footprint have their placement sketch
                    ' selected, shown and deselected.
                    If Not cavityStructure.IsSunCavity And Not cavityStructure.IsFootPrint Then
                        Dim oHoleSketch As Sketch
                        oHoleSketch = otempFeat.GetSpecificFeature2
                        CObj(oHoleSketch).Select2(False, 0) 'removing selection sketch colouring
                        partDoc.UnblankSketch()
                        partDoc.ClearSelection2(False)
                    End If
                    'Naming the Advance hole Cavities Based on Coverted BTLx preset value
                    BTLCavityName = cavityStructure.PortApplicationName
                    ' Example: PortApplicationName "  " with CavityType "cb" gives the name base
                    ' "CB".
                    If BTLCavityName.Trim = String.Empty Then
                        BTLCavityName = UCaseN(cavityStructure.CavityType)
                    End If
                    ' NameCavity renames the hole feature held in oAdvHolefeature; a naming
                    ' failure aborts the whole insert.
                    If (Not NameCavity(strComponentFootprintID, BTLCavityName, oAdvHolefeature, IsDataFromXML)) Then
                        If SuppressCavityFailureMsg = False Then
                            MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        End If
                        Return False
                    End If
                    'For creating sun cavity FP for Advanced hole and updating sketch of cavity feature
                    If cavityStructure.IsSunCavity Then
                        Dim ActualSketch As Sketch
                        Dim swfeat As Feature
                        Dim FirstPoint As SketchPoint
                        Dim oPoint7 As SketchPoint

                        swfeat = oAdvHolefeature.GetFirstSubFeature

                        ActualSketch = swfeat.GetSpecificFeature2

                        Transform = ActualSketch.ModelToSketchTransform
                        sketchPoints = ActualSketch.GetSketchPoints
                        ' Index 0 and UBound pick the first and last sketch points; the code
                        ' relies on the hole sketch containing at least one point.
                        FirstPoint = sketchPoints(0)

                        Try
                            swEntity = CType(oSelectionFace, Entity)
                            blnstatus = swEntity.Select4(False, swSelData)
                            swEntity = Nothing

                            partDoc.InsertSketch2(True)
                        Catch ex As Exception
                            listOfFace = GetFacesFromExistingBody(partDoc)
                            oSelectionFace = getBlockFaceByName(listOfFace, ActualFaceSide)
                            swEntity = CType(oSelectionFace, Entity)
                            blnstatus = swEntity.Select4(False, swSelData)
                            swEntity = Nothing

                            partDoc.InsertSketch2(True)
                        End Try

                        swSketch = partDoc.GetActiveSketch2
                        Transform = swSketch.ModelToSketchTransform
                        oPoint7 = CType(partDoc.CreatePoint2(FirstPoint.X, FirstPoint.Y, FirstPoint.Z), SketchPoint)
                        partDoc.InsertSketch2(True)
                        swSketchRelMan = swSketch.RelationManager

                        Dim ExtraPoint As SketchPoint
                        ExtraPoint = sketchPoints(UBound(sketchPoints))

                        partDoc.EditSketch()

                        ' The coincident relation is added while the sketch is in edit mode, after
                        ' EditSketch.
                        AddRelationOfType(ExtraPoint, oPoint7, swConstraintType_e.swConstraintType_COINCIDENT)

                        blnstatus = partDoc.Extension.SelectByID2(CObj(swSketch).Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                        partDoc.UnblankSketch()
                        partDoc.ClearSelection2(False)

                        ActualSketch = Nothing
                        swfeat = Nothing
                        sketchPoints = Nothing
                        ExtraPoint = Nothing
                        swSketchRelMan = Nothing

                        partDoc.InsertSketch2(True)
                    End If
                    'Rename Advance Hole Feature
                    defi1 = swApp.DefineAttribute("MDToolsS / WCCavityAttributes5_1")

                    count = 1

                    fin1 = Attname

                    ' Appends -1, -2, … until the name is free. Example: if AttA and AttA-1 exist,
                    ' the attribute is named AttA-2, and Attname, being ByRef, returns that to the
                    ' caller.
                    Do While (partDoc.FeatureManager.IsNameUsed(swNameType_e.swAttributeName, fin1))
                        fin1 = Attname + "-" + CStr(count)
                        count = count + 1
                    Loop

                    Attname = fin1

                    ' A Nothing result means the definition does not match; the parameters are
                    ' re-declared from the structure, the instance is recreated, and the structure
                    ' values are written.
                    atr1 = defi1.CreateInstance5(partDoc, oAdvHolefeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)
                    If atr1 Is Nothing Then
                        'Reset the attribute parameter sequence if there was change in structure
                        CreateAttributeFromCavityStructAdvHole(cavityStructure, defi1)

                        atr1 = defi1.CreateInstance5(partDoc, oAdvHolefeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)

                        If Not AddAttributeFromCavityStructAdvHole(cavityStructure, ReverseNormalVector, atr1, strLSDepth) Then
                            If SuppressCavityFailureMsg = False Then
                                MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        End If
                    Else

                        param2 = atr1.GetParameter("FeatureCavityStructure")

                        ' An instance without the FeatureCavityStructure parameter has an outdated
                        ' layout; it is deleted and rebuilt with the current parameter set.
                        If param2 Is Nothing Then
                            'Reset the attribute parameter sequence if there was change in structure
                            blnstatus = atr1.Delete(True)

                            CreateAttributeFromCavityStructAdvHole(cavityStructure, defi1)

                            atr1 = defi1.CreateInstance5(partDoc, oAdvHolefeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)

                            If Not AddAttributeFromCavityStructAdvHole(cavityStructure, ReverseNormalVector, atr1, strLSDepth) Then
                                If SuppressCavityFailureMsg = False Then
                                    MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                                End If
                            End If

                        End If

                    End If

                    atr1 = Nothing
                    defi1 = Nothing

                    ' parentFeature is shared state; the footprint stage, UpdateAddedOperations
                    ' and suppression all work on this feature.
                    parentFeature = oAdvHolefeature

                    If cavityStructure.IsSunCavity Then
                        blnstatus = oLSFeature.Select2(False, 0)
                    End If

                    ' For a sun cavity the hidden offset plane is selected first, so BlankRefGeom
                    ' hides it.
                    partDoc.BlankRefGeom()

                    Dim CavityData123 As New CavityData(swApp, parentFeature, partDoc, LengthUnit)

                    ' AngleAlpha is stored only when it is non-zero to one decimal place. Example:
                    ' 0.04 rounds to 0 and is skipped; 0.2 is written.
                    If Not (Math.Round(cavityStructure.AngleAlpha, 1) = 0) Then
                        CavityData123.AngleAlpha = CStr(cavityStructure.AngleAlpha)
                    End If
                    ' featureColl grows by one slot per created feature; i is its next free index,
                    ' and all entries are coloured later.
                    ReDim Preserve featureColl(i)
                    featureColl(i) = oAdvHolefeature
                    i = i + 1
                Else
                    ' The parametric hole failed on a footprint, so the stabiliser is translated
                    ' here and blnAdvanceMacroFailure stops a second translation.
                    If (IsFootPrint) Then
                        blnAdvanceMacroFailure = True
                        blnstatus = oSabilizerFeature.Select2(False, 0)
                        partDoc.SketchModifyTranslate(0, 0, oPoint.ArrayData(0), oPoint.ArrayData(1))
                    End If

                    If Not CreateIntoRevolveIfAdvancefailed(oSelectionFace, oSelectionPoint, cavityStructure, _
                                                             strComponentFootprintID, Attname, oPoint, oLSPlane, oLSFeature, NormalVector, oLineRev, BTLCavityName, _
                                                             i, oCCRFeature, oWorkPlaneFeature, strCavityID, _
                                                             IsFootPrint, oCavityStructColl, False, Nothing, "", False, False) Then

                        Return False
                    End If
                End If
            End If
            ' A single cavity ends here with True; only footprints continue to member layout.
            If IsFootPrint = False Then
                CreateCavityFromStructureDataHole = True
                IsSuppress = False
                If blnIsOffsetHole Then
                    layoutVariables.MoveCavityToPoint(swApp, oAdvHolefeature, oSelectionPoint)
                    If oAdvHolefeature.GetFaceCount = 0 Then
                        layoutVariables.MoveCavityToPoint(swApp, oAdvHolefeature, oFPCenterPoint)
                        oFPCenterPoint = Nothing
                    End If
                End If
                Try
                    partDoc.UnLock()
                    ' Colouring is skipped during conversion or when SkipColoringOnInsert is set;
                    ' errors in rebuild or colouring are ignored.
                    If (IsCallFromConvert = False) Then
                        If SkipColoringOnInsert = False Then
                            partDoc.EditRebuild3()
                            System.Windows.Forms.Application.DoEvents() 'This statement was added to solve the problem of hanging SolidWorks during conversion
                            Dim objCavityColr As New Coloring(swApp, partDoc, LengthUnit)
                            ' i is reused as the loop index over every created feature.
                            For i = LBound(featureColl) To UBound(featureColl)
                                objCavityColr.ColorCavityWithCavityObject(featureColl(i), "", Nothing, Nothing, True)
                            Next
                            objCavityColr = Nothing
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' Runs even when colouring was skipped, on the original structure.
                UpdateAddedOperations(parentFeature, cavityStructure)

                'Suppress the sun cavity. Added to suppress the parent footprint when inserting sun cavity.
                If UCaseN(cavityStructure.Free8.Trim) = "FALSE" Then
                    Dim layoutVariables4 As New LayoutVariables(Nothing, Nothing)
                    layoutVariables4.SuppressUnSuppressCavityOrFP(swApp, parentFeature, False)
                    layoutVariables4 = Nothing
                End If
                ' Exit Function keeps the True assigned above.
                Exit Function

            End If

            ' A footprint whose own Free8 is FALSE is queued for suppression under its CavityID.
            If UCaseN(cavityStructure.Free8.Trim) = "FALSE" Then
                IsSuppress = True
                oCavitiesColl_Suppress.Add(parentFeature, cavityStructure.CavityID)
            Else
                IsSuppress = False
            End If
            ' oCavityFeatColl is shared state and starts empty for every footprint.
            oCavityFeatColl = New Collection
            partDoc.ClearSelection2(False)
            otempFeat = parentFeature.GetFirstSubFeature()
            'Added for Advance Macro failure
            If blnAdvanceMacroFailure Then
                otempFeat = oCCRFeature
            End If

            otempSketch = otempFeat.GetSpecificFeature2()

            dAngle = 0
            swSketch = selectSketch

            ' Faces rejected by DecideFlatFaceSide lay out members in stabiliser-sketch space
            ' instead of by side letter.
            If DecideFlatFaceSide(oSelectionFace) = False Then
                IsCreateFaceDirectionSwitched = False
            End If

            ' Footprint angle in degrees, made non-negative and turned into radians. Example: -90
            ' becomes 270, then 4.712. Values above 360 are not reduced, and non-numeric text
            ' gives 0.
            FootPrintRotation = MOrificePlug.evaluateCircleDia(cavityStructure.FPEnvelopeAngle)

            If CStr(FootPrintRotation) = "" Then
                dAngle = 0
            Else
                If IsNumeric(Trim(CStr(FootPrintRotation))) Then
                    dAngle = CDbl(Trim(CStr(FootPrintRotation)))

                    If dAngle <= 0 Then
                        Do While dAngle < 0
                            dAngle = dAngle + 360
                        Loop
                    End If

                    dAngle = (dAngle * 3.14159265358979) / 180
                Else
                    dAngle = 0
                End If
            End If

            ' The rotation is built once from the selection point, angle and face normal, then
            ' reused for every member and bolt-hole position.
            HeadMatrix = GetRotationTransformMatrix(oSelectionPoint, dAngle, swMathUtil, NormalVector)

            blnstatus = oTempFeatureM.Select2(False, 0)
            ' The stabiliser is translated onto the selection point unless an earlier branch
            ' already did it.
            If Not blnAdvanceMacroFailure Then
                partDoc.SketchModifyTranslate(0, 0, oPoint.ArrayData(0), oPoint.ArrayData(1))
            End If
            'Flip flat side footprint cavity.
            If ActualFaceSide = "C" Then dAngle = dAngle + 3.14159265358979
            ' Rotates the selected stabiliser sketch about its origin. Example: on side C with
            ' 90°, the rotation is π/2 + π = 3π/2.
            partDoc.SketchModifyRotate(0, 0, dAngle)

            ' ActualPoint is the footprint hole's own placement point.
            LP1Points = Nothing
            LP1Points = otempSketch.GetSketchPoints2()
            ActualPoint = LP1Points(0)

            ' Tags the stabiliser sketch so the footprint's reference geometry can be found by ID.
            If AddRefIDToFeature(oTempFeatureM, ("FOOTPRINTREFFEATUREID-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName), (cavityStructure.CavityID)) = False Then
                Return False
            End If
            partDoc.ClearSelection2(True)

            ' In the footprint hole's sketch, its first point is made coincident with the
            ' stabiliser's origin point (the last point of selectSketch). The hole then follows
            ' the stabiliser.
            blnstatus = otempFeat.Select2(False, 0)
            partDoc.EditSketch()
            sketchPoints = swSketch.GetSketchPoints
            EndPoint = sketchPoints(UBound(sketchPoints))
            blnstatus = EndPoint.Select4(False, swSelData)

            blnstatus = ActualPoint.Select4(True, swSelData)

            ' Both points must be selected, the stabiliser point first and the hole point
            ' appended, before the coincident constraint is added.
            partDoc.SketchAddConstraints("sgCOINCIDENT")

            partDoc.InsertSketch2(True)

            ' FPEnvelopeID keeps the footprint's CavityID for the envelope sketch reference
            ' created later.
            FPEnvelopeID = cavityStructure.CavityID
            EnvelopdataColl = New Collection
            blnstatus = oTempFeatureM.Select2(False, 0)
            partDoc.EditSketch()
            ' One stabiliser point per member, offset from the origin point by CavityXDim and
            ' CavityYDim. Example: XDim 20 and YDim -10 give a point at (20, -10) in converted
            ' units. A repeated CavityID throws on Add.
            For m = 1 To oCavityStructColl.Count
                cavityStructure = oCavityStructColl.Item(m)

                FPCavityPoint = CType(partDoc.CreatePoint2(EndPoint.X + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit), EndPoint.Y + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit), 0), SketchPoint)
                EnvelopdataColl.Add(FPCavityPoint, cavityStructure.CavityID)

                'Delete if specified cavity is sun cavity of footprint
                If UCaseN(cavityStructure.Free8.Trim) = "TRUE" Then
                    IsSunCavitySuppressd = True
                Else
                    ' Members with an empty Free8 are never added, so they are never suppressed
                    ' individually.
                    If UCaseN(cavityStructure.Free8.Trim) IsNot Nothing And UCaseN(cavityStructure.Free8.Trim) <> "" Then
                        oCavitiesColl.Add(cavityStructure.CavityID, cavityStructure.CavityID)
                    End If
                End If
            Next

            partDoc.InsertSketch2(True)
            ' Filled during the member loop and processed after the bolt-hole groups.
            oCTRevolePosn = New Collection
            For m = 1 To oCavityStructColl.Count
                cavityStructure = oCavityStructColl.Item(m)
                ' Every member receives the footprint's angle so that later steps see one common
                ' rotation.
                cavityStructure.FPEnvelopeAngle = CStr(MOrificePlug.evaluateCircleDia(ActualCavity.FPEnvelopeAngle))    'passing the rotation angle to all cavities
                ' XML data supplies names through a zero-based array, hence m - 1 for the
                ' one-based collection; an empty entry falls back to
                ' footprintID-PortApplicationName.
                If IsDataFromXML = True Then

                    If strFPcavitiesNames(m - 1) <> "" Then
                        strCv = CStr(strFPcavitiesNames(m - 1))
                        strAttr = "Att" + strCv
                    Else
                        strCv = strComponentFootprintID + "-" + cavityStructure.PortApplicationName
                        strAttr = "Att" + strCv
                    End If
                Else
                    strCv = strComponentFootprintID + "-" + cavityStructure.PortApplicationName
                    strAttr = "Att" + strCv
                End If

                ' Copies the footprint's OEM name onto each member; errors here are ignored.
                Try
                    If ActualCavity IsNot Nothing Then
                        If ActualCavity.FootPrintOEMName IsNot Nothing Then
                            cavityStructure.FootPrintOEMName = ActualCavity.FootPrintOEMName
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' Same sun-depth rule as for the footprint itself, but applied to this member's
                ' circles and Free3.
                CBDepth = 0
                OLDepth = 0
                sDepth = 0
                LsCircleDepth = 0
                If cavityStructure.IsSunCavity Then
                    If MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                        sDepth = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
                    Else
                        sDepth = 0.0
                    End If
                    dLSCircleNumber = cavityStructure.LSCircleNumber
                    LsCircleDepth = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth) + MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(CShort(dLSCircleNumber))), LengthUnit)
                    CBDepth = LsCircleDepth
                    If (Not cavityStructure.Free3 = "") Then
                        OLDepth = LsCircleDepth - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                        dLSPlaneDistance = OLDepth - sDepth
                    Else
                        dLSPlaneDistance = CBDepth - sDepth
                    End If

                Else
                    dLSPlaneDistance = 0
                End If

                ' Angled members skip the parametric hole and go straight to the revolve queue.
                If cavityStructure.AngleBeta > 0 Then
                    oCTRevolePosn.Add(cavityStructure)
                    Continue For
                End If

                Dim myValues2(2) As Double

                Try
                    ' The offset is added to the stabiliser's origin point in sketch space, and
                    ' the result is mapped back to model coordinates through the inverse of that
                    ' sketch's transform.
                    If IsCreateFaceDirectionSwitched = False Then
                        myValues2(0) = utility.ChangeValueInInternalUnit(objSketchPoint.X, LengthUnit) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                        myValues2(1) = utility.ChangeValueInInternalUnit(objSketchPoint.Y, LengthUnit) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                        myValues2(2) = utility.ChangeValueInInternalUnit(objSketchPoint.Z, LengthUnit)

                        Dim tempMPoint As MathPoint
                        tempMPoint = swMathUtil.CreatePoint(myValues2)
                        Dim tPtdSktTransform As MathTransform

                        tPtdSktTransform = oTempFeatureM.GetSpecificFeature2().ModelToSketchTransform

                        tPtdSktTransform = tPtdSktTransform.Inverse()
                        'To get the point with respect to the base body
                        tempMPoint = tempMPoint.MultiplyTransform(tPtdSktTransform)

                        myValues2(0) = tempMPoint.ArrayData(0)
                        myValues2(1) = tempMPoint.ArrayData(1)
                        myValues2(2) = tempMPoint.ArrayData(2)

                    Else
                        ' Each face side maps the member's X and Y offsets onto different model
                        ' axes and signs. Example: on side F, X is subtracted from model x; on
                        ' side A, Y is subtracted from model z. Any other letter leaves the
                        ' position at the origin.
                        Select Case ActualFaceSide
                            Case "B"
                                myValues2(0) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(0))) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                                myValues2(1) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(1))) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                                myValues2(2) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(2)))
                            Case "F"
                                myValues2(0) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(0))) - utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                                myValues2(1) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(1))) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                                myValues2(2) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(2)))
                            Case "A"
                                myValues2(0) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(0))) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                                myValues2(1) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(1)))
                                myValues2(2) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(2))) - utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                            Case "C"
                                myValues2(0) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(0))) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                                myValues2(1) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(1)))
                                myValues2(2) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(2))) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                            Case "D"
                                myValues2(0) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(0)))
                                myValues2(1) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(1))) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                                myValues2(2) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(2))) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                            Case "E"
                                myValues2(0) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(0)))
                                myValues2(1) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(1))) + utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit)
                                myValues2(2) = EvaluateToDoubleT(CStr(oSelectionPoint.ArrayData(2))) - utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit)
                        End Select

                    End If

                    'Add sketch point on selected face and call function to create cavity
                    If cavityStructure.IsSunCavity = True Then
                        partDoc.ClearSelection2(True)
                        Try
                            swEntity = CType(oSelectionFace, Entity)
                            blnstatus = swEntity.Select4(False, swSelData)
                            swEntity = Nothing
                        Catch ex As Exception
                            listOfFace = GetFacesFromExistingBody(partDoc)
                            oSelectionFace = getBlockFaceByName(listOfFace, ActualFaceSide)
                            swEntity = CType(oSelectionFace, Entity)
                            blnstatus = swEntity.Select4(False, swSelData)
                            swEntity = Nothing
                        End Try

                        ' A sun member gets its own hidden offset plane at its own depth, tagged
                        ' with its own port name.
                        oLSPlane = CType(partDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0, LengthUnit), False, False), RefPlane)
                        oLSFeature = partDoc.Extension.GetLastFeatureAdded()
                        Dim1 = oLSFeature.Parameter("D1")
                        strLSDepth = Dim1.Name
                        Dim1.SetSystemValue3(dLSPlaneDistance, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
                        Dim1 = Nothing
                        'Adding RefIDs to Support the Envelope Point Injection in case of Parameter Linked Hole Creation failure
                        If AddRefIDToFeature(oLSFeature, ("OFFSETPLANEID-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName), (cavityStructure.CavityID)) = False Then
                            Return False
                        End If
                        oLSFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)
                    End If

                    'Bolt holes are collected into groups and created together later
                    If UCaseN(cavityStructure.CavityType).ToUpperInvariant = ("BH").ToUpperInvariant Then
                        ' The key is the position text "x-y-z", so two bolt holes at the same
                        ' point throw, and the inner Catch skips the rest of this block.
                        BoltHoleGroupColl.Add(cavityStructure.CavityID, CStr(myValues2(0)) + "-" + CStr(myValues2(1)) + "-" + CStr(myValues2(2)))
                        Dim bho As New BoltHole
                        PopulateABH(bho, cavityStructure)
                        ' An empty first slot means no group exists yet, so this bolt hole founds
                        ' group 0.
                        If BHs(0).CavityID Is Nothing Then
                            PopulateBHs(BHs, 0, cavityStructure)
                            ACHFeatureColl(0) = New Collection
                            ACHFeatureColl(0).Add(myValues2)
                        Else
                            Dim IsBoltHole As Boolean = False

                            ' The first group for which IsBHSame matches receives the position and
                            ' the structure; the CavityID keys the structure collection.
                            For i1 As Short = LBound(BHs) To UBound(BHs)

                                If IsBHSame(bho, BHs(i1)) Then

                                    ACHFeatureColl(i1).Add(myValues2)
                                    BHs(i1).CavityStructures.Add(cavityStructure, cavityStructure.CavityID)

                                    IsBoltHole = True
                                    Exit For
                                End If

                            Next
                            ' No match opens a new group at the end of both arrays, keeping them
                            ' the same length.
                            If IsBoltHole = False Then
                                ReDim Preserve ACHFeatureColl(ACHFeatureColl.Length)
                                ACHFeatureColl(ACHFeatureColl.Length - 1) = New Collection
                                ACHFeatureColl(ACHFeatureColl.Length - 1).Add(myValues2)

                                ReDim Preserve BHs(BHs.Length)
                                BHs(BHs.Length - 1) = bho

                            End If

                        End If
                        ' The BH1 member serves as the basis for the footprint envelope.
                        If UCaseN(cavityStructure.PortApplicationName) = "BH1" Then
                            FPBasistempCavities = cavityStructure
                        End If
                        Continue For
                    End If
                    ' Only non-bolt-hole members reach this point; bolt holes were queued and
                    ' skipped with Continue For.
                    GenPoint = swMathUtil.CreatePoint(myValues2)

                Catch ex As Exception
                End Try
                bgCount = 0
                ' Side-letter positions were computed without the footprint angle, so the rotation
                ' is applied here.
                If IsCreateFaceDirectionSwitched = True Then
                    GenPoint = GenPoint.MultiplyTransform(HeadMatrix)
                End If

                blnIsOffsetHole = False

                ' A failed parametric hole puts the member on the revolve queue instead of
                ' aborting the footprint.
                If Not CreateCavityWithParamHole(cavityStructure, GenPoint, oLineRev, oLine2, oWorkPlaneFeature, ReverseNormalVector, False, Nothing, bgCount, ActualFaceSide) Then
                    oCTRevolePosn.Add(cavityStructure)
                    Continue For
                End If

                GenPoint = Nothing
                ' The newest feature's first sub-feature is the member hole's placement sketch,
                ' used below for the coincident tie.
                otempFeat = partDoc.Extension.GetLastFeatureAdded
                otempFeat = otempFeat.GetFirstSubFeature()

                'Naming the Advance hole Cavities Based on Coverted BTLx preset value
                BTLCavityName = cavityStructure.PortApplicationName
                If BTLCavityName.Trim = String.Empty Then
                    BTLCavityName = UCaseN(cavityStructure.CavityType)
                End If

                If (Not NameCavity(strComponentFootprintID, BTLCavityName, oAdvHolefeature, IsDataFromXML)) Then
                    If SuppressCavityFailureMsg = False Then
                        MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                    End If
                    Return False
                End If
                ' Each successful member hole is recorded for colouring.
                ReDim Preserve featureColl(i)
                featureColl(i) = oAdvHolefeature
                i = i + 1
                ' Same face-sketch link as for a sun footprint, except that this sketch is hidden
                ' afterwards.
                If cavityStructure.IsSunCavity Then
                    Dim ActualSketch As Sketch
                    Dim swfeat As Feature
                    Dim FirstPoint As SketchPoint
                    Dim oPoint7 As SketchPoint

                    swfeat = oAdvHolefeature.GetFirstSubFeature

                    ActualSketch = swfeat.GetSpecificFeature2

                    Transform = ActualSketch.ModelToSketchTransform
                    sketchPoints = ActualSketch.GetSketchPoints
                    FirstPoint = sketchPoints(0)

                    Try
                        swEntity = CType(oSelectionFace, Entity)
                        blnstatus = swEntity.Select4(False, swSelData)
                        swEntity = Nothing

                        partDoc.InsertSketch2(True)
                    Catch ex As Exception
                        listOfFace = GetFacesFromExistingBody(partDoc)
                        oSelectionFace = getBlockFaceByName(listOfFace, ActualFaceSide)
                        swEntity = CType(oSelectionFace, Entity)
                        blnstatus = swEntity.Select4(False, swSelData)
                        swEntity = Nothing

                        partDoc.InsertSketch2(True)
                    End Try

                    swSketch = partDoc.GetActiveSketch2
                    Transform = swSketch.ModelToSketchTransform
                    oPoint7 = CType(partDoc.CreatePoint2(FirstPoint.X, FirstPoint.Y, FirstPoint.Z), SketchPoint)
                    partDoc.InsertSketch2(True)
                    swSketchRelMan = swSketch.RelationManager

                    Dim ExtraPoint As SketchPoint
                    ExtraPoint = sketchPoints(UBound(sketchPoints))

                    partDoc.EditSketch()

                    AddRelationOfType(ExtraPoint, oPoint7, swConstraintType_e.swConstraintType_COINCIDENT)

                    blnstatus = partDoc.Extension.SelectByID2(CObj(swSketch).Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    partDoc.BlankSketch()
                    partDoc.ClearSelection2(False)

                    ActualSketch = Nothing
                    swfeat = Nothing
                    sketchPoints = Nothing
                    ExtraPoint = Nothing
                    swSketchRelMan = Nothing

                    partDoc.InsertSketch2(True)
                End If
                'Rename Advance Hole Feature
                defi1 = swApp.DefineAttribute("MDToolsS / WCCavityAttributes5_1")

                count = 1

                fin1 = Attname

                ' Attname keeps growing across members. Example: with AttA taken, the next member
                ' tries AttA, which is used, and gets AttA-1; the member after that tries AttA-1
                ' and gets AttA-1-2.
                Do While (partDoc.FeatureManager.IsNameUsed(swNameType_e.swAttributeName, fin1))
                    fin1 = Attname + "-" + CStr(count)
                    count = count + 1
                Loop

                Attname = fin1

                atr1 = defi1.CreateInstance5(partDoc, oAdvHolefeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)
                If atr1 Is Nothing Then
                    'Reset the attribute parameter sequence if there was change in structure
                    CreateAttributeFromCavityStructAdvHole(cavityStructure, defi1)

                    atr1 = defi1.CreateInstance5(partDoc, oAdvHolefeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)

                    If Not AddAttributeFromCavityStructAdvHole(cavityStructure, ReverseNormalVector, atr1, strLSDepth) Then
                        If SuppressCavityFailureMsg = False Then
                            MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        End If
                    End If
                Else

                    param2 = atr1.GetParameter("FeatureCavityStructure")

                    If param2 Is Nothing Then
                        'Reset the attribute parameter sequence if there was change in structure
                        blnstatus = atr1.Delete(True)

                        CreateAttributeFromCavityStructAdvHole(cavityStructure, defi1)

                        atr1 = defi1.CreateInstance5(partDoc, oAdvHolefeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)

                        If Not AddAttributeFromCavityStructAdvHole(cavityStructure, ReverseNormalVector, atr1, strLSDepth) Then
                            If SuppressCavityFailureMsg = False Then
                                MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        End If

                    End If

                End If

                atr1 = Nothing
                defi1 = Nothing
                If blnIsOffsetHole = True Then
                    layoutVariables.MoveCavityToPoint(swApp, oAdvHolefeature, GenPoint)
                    If oAdvHolefeature.GetFaceCount = 0 Then
                        layoutVariables.MoveCavityToPoint(swApp, oAdvHolefeature, oFPCenterPoint)
                        oFPCenterPoint = Nothing
                    End If
                End If

                ' Members marked for suppression contribute their hole feature to the final
                ' suppression list.
                If oCavitiesColl.Contains(cavityStructure.CavityID) Then
                    oCavitiesColl_Suppress.Add(oAdvHolefeature, cavityStructure.CavityID)
                End If

                ' The stabiliser point created for this member is read back by CavityID.
                FPCavityPoint = CType(EnvelopdataColl.Item(cavityStructure.CavityID), SketchPoint)
                If cavityStructure.IsSunCavity Then
                    otempSketch = GetSunCavitySelectionSketch(oAdvHolefeature)
                Else
                    otempSketch = otempFeat.GetSpecificFeature2()
                End If

                ' The hole sketch's first point is made coincident with the member's stabiliser
                ' point, so rotating or moving the stabiliser carries the hole. Without a sketch,
                ' the tie and the rename are both skipped.
                If Not otempSketch Is Nothing Then
                    LP1Points = otempSketch.GetSketchPoints2()
                    ActualPoint = LP1Points(0)
                    swSketchRelMan = otempSketch.RelationManager

                    blnstatus = ActualPoint.Select4(False, swSelData)
                    partDoc.EditSketch()
                    blnstatus = FPCavityPoint.Select4(True, swSelData)
                    swsketchrel = AddRelationOfType(ActualPoint, FPCavityPoint, swConstraintType_e.swConstraintType_COINCIDENT)

                    'hide footprint sketch
                    partDoc.InsertSketch2(False)
                    partDoc.ClearSelection2(False)
                    LP1Points = Nothing
                    otempSketch = Nothing
                    ' The feature is renamed to the member name chosen above.
                    oAdvHolefeature.Name = strCv

                End If

            Next

            ' Each group becomes one hole feature. The first position creates the feature, and the
            ' remaining positions become extra points in that feature's sketch.
            For BHCount As Short = LBound(BHs) To UBound(BHs)

                Dim bho As BoltHole = BHs(BHCount)
                If Not bho.CavityID Is Nothing Then
                    Dim ActualCavityNum As Short = 0
                    ' Free6 of the group's first structure collects an ID:port list for every
                    ' member and is cleared before the list is rebuilt.
                    bho.CavityStructures.Item(ActualCavityNum + 1).Free6 = ""
                    Dim AllBoltHoleMachiningSesc As New Dictionary(Of String, Object)
                    ' ActualCavityNum counts positions from 1, pairing the n-th position with the
                    ' n-th structure in CavityStructures; both were appended in the same order.
                    For Each ActualPosiyionArray As Double() In ACHFeatureColl(BHCount)
                        ActualCavityNum = ActualCavityNum + 1

                        ' oBoltHoleGroupFeature is Nothing only for the first position of each
                        ' group, because it is reset after the group is finished.
                        If oBoltHoleGroupFeature Is Nothing Then
                            Dim GroupBaseRefPoint As MathPoint
                            GroupBaseRefPoint = swMathUtil.CreatePoint(ActualPosiyionArray)

                            If IsCreateFaceDirectionSwitched = True Then
                                GroupBaseRefPoint = GroupBaseRefPoint.MultiplyTransform(HeadMatrix)
                            End If

                            ' The group's feature is built from the structure keyed by the group's
                            ' own CavityID; a failure aborts the whole insert.
                            If Not CreateCavityWithParamHole(bho.CavityStructures.Item(bho.CavityID), GroupBaseRefPoint, oLineRev, oLine2, oWorkPlaneFeature, ReverseNormalVector, False, Nothing, 0, Nothing) Then
                                Return False
                            End If
                            oBoltHoleGroupFeature = oAdvHolefeature

                            System.Windows.Forms.Application.DoEvents()
                            LSCavityFeat = oBoltHoleGroupFeature.GetFirstSubFeature()
                            blnstatus = LSCavityFeat.Select2(False, 0)
                            partDoc.EditSketch()
                            swSketch = LSCavityFeat.GetSpecificFeature2()
                            Transform = swSketch.ModelToSketchTransform
                            ' The selection point is converted to the group sketch's coordinates,
                            ' and the sketch is then translated by it.
                            oPoint = oSelectionPoint.MultiplyTransform(Transform)

                            blnstatus = LSCavityFeat.Select2(False, 0)

                            partDoc.SketchModifyTranslate(0, 0, oPoint.ArrayData(0), oPoint.ArrayData(1))

                            LP1Points = swSketch.GetSketchPoints2
                            tempPoint = LP1Points(0)
                            BHLPNM = tempPoint
                            ' Each point's persistent reference is stored so that the machining
                            ' data can find that exact sketch point again.
                            BoltHoleName = partDoc.Extension.GetPersistReference3(BHLPNM)

                            ' The key joins CavityID, port, machining ID, X and Y offsets and the
                            ' dimensioned flag with colons; a repeated key throws.
                            AllBoltHoleMachiningSesc.Add(bho.CavityStructures.Item(ActualCavityNum).CavityID + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).PortApplicationName + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).CavityIDMachining + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).CavityXDim + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).CavityYDim + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).IsDimensionedFromThisCav.ToString, BoltHoleName)
                            ' Example: the first member with CavityID 7 and port BH1 sets Free6 to
                            ' "7:BH1".
                            If bho.CavityStructures.Item(ActualCavityNum).Free6 = "" Or bho.CavityStructures.Item(ActualCavityNum).Free6 Is Nothing Then

                                bho.CavityStructures.Item(ActualCavityNum).Free6 = bho.CavityStructures.Item(ActualCavityNum).CavityID + ":" + bho.CavityStructures.Item(ActualCavityNum).PortApplicationName

                            End If
                            GroupBaseRefPoint = Nothing
                        Else
                            ' Later positions are added as plain points inside the group sketch,
                            ' which stays in edit mode from the first position.
                            Dim GroupBaseContrBox As MathPoint
                            GroupBaseContrBox = swMathUtil.CreatePoint(ActualPosiyionArray)

                            If IsCreateFaceDirectionSwitched = True Then
                                GroupBaseContrBox = GroupBaseContrBox.MultiplyTransform(HeadMatrix)
                            End If
                            Transform = swSketch.ModelToSketchTransform
                            Dim oGroupSketchMPoint As MathPoint
                            oGroupSketchMPoint = GroupBaseContrBox.MultiplyTransform(Transform)

                            Dim bgPoints As SketchPoint
                            bgPoints = partDoc.SketchManager.CreatePoint(oGroupSketchMPoint.ArrayData(0), oGroupSketchMPoint.ArrayData(1), oGroupSketchMPoint.ArrayData(2))
                            BHLPNM = bgPoints
                            BoltHoleName = partDoc.Extension.GetPersistReference3(BHLPNM)

                            AllBoltHoleMachiningSesc.Add(bho.CavityStructures.Item(ActualCavityNum).CavityID + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).PortApplicationName + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).CavityIDMachining + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).CavityXDim + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).CavityYDim + ":" _
                                + bho.CavityStructures.Item(ActualCavityNum).IsDimensionedFromThisCav.ToString, BoltHoleName)

                            ' Example: after "7:BH1", a member 8:BH2 extends Free6 to
                            ' "7:BH1;8:BH2".
                            If bho.CavityStructures.Item(1).Free6 <> "" Or bho.CavityStructures.Item(1).Free6 IsNot Nothing Then
                                bho.CavityStructures.Item(1).Free6 = bho.CavityStructures.Item(1).Free6 + ";" + bho.CavityStructures.Item(ActualCavityNum).CavityID + ":" + bho.CavityStructures.Item(ActualCavityNum).PortApplicationName
                            End If
                        End If

                    Next
                    'Advance hole Naming function
                    If (Not NameCavity(strComponentFootprintID, "BHGroup" + CStr(BHCount + 1), oAdvHolefeature, IsDataFromXML)) Then
                        If SuppressCavityFailureMsg = False Then
                            MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        End If
                        Return False
                    End If

                    ReDim Preserve featureColl(i)
                    featureColl(i) = oAdvHolefeature
                    i = i + 1

                    defi1 = swApp.DefineAttribute("MDToolsS / WCCavityAttributes5_1")

                    ' count is not reset here, so the suffix continues from the last value used in
                    ' the member loop.
                    fin1 = Attname

                    Do While (partDoc.FeatureManager.IsNameUsed(swNameType_e.swAttributeName, fin1))
                        fin1 = Attname + "-" + CStr(count)
                        count = count + 1
                    Loop

                    Attname = fin1

                    atr1 = defi1.CreateInstance5(partDoc, oAdvHolefeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)
                    If atr1 Is Nothing Then
                        'Reset the attribute parameter sequence if there was change in structure
                        CreateAttributeFromCavityStructAdvHole(bho.CavityStructures.Item(1), defi1)

                        atr1 = defi1.CreateInstance5(partDoc, oAdvHolefeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)

                        If Not AddAttributeFromCavityStructAdvHole(bho.CavityStructures.Item(1), ReverseNormalVector, atr1, strLSDepth) Then
                            If SuppressCavityFailureMsg = False Then
                                MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        End If
                    Else

                        param2 = atr1.GetParameter("FeatureCavityStructure")

                        If param2 Is Nothing Then
                            'Reset the attribute parameter sequence if there was change in structure
                            blnstatus = atr1.Delete(True)

                            CreateAttributeFromCavityStructAdvHole(bho.CavityStructures.Item(1), defi1)

                            atr1 = defi1.CreateInstance5(partDoc, oAdvHolefeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)

                            If Not AddAttributeFromCavityStructAdvHole(bho.CavityStructures.Item(1), ReverseNormalVector, atr1, strLSDepth) Then
                                If SuppressCavityFailureMsg = False Then
                                    MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                                End If
                            End If

                        End If

                    End If

                    atr1 = Nothing
                    defi1 = Nothing

                    ' After the sketch is solved and closed, it is reopened so that each of its
                    ' points can be tied to its member's stabiliser point.
                    swSketch.SetAutomaticSolve(True)
                    partDoc.InsertSketch2(True)
                    swSketchRelMan = swSketch.RelationManager
                    LP1Points = swSketch.GetSketchPoints2
                    blnstatus = partDoc.Extension.SelectByID2(CObj(swSketch).Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    partDoc.EditSketch()
                    ' Point m pairs with structure m + 1; the group sketch is expected to hold no
                    ' more points than the group has structures.
                    For m = 0 To UBound(LP1Points)
                        tempPoint = LP1Points(m)
                        FPCavityPoint = CType(EnvelopdataColl.Item(bho.CavityStructures.Item(m + 1).CavityID), SketchPoint)
                        swsketchrel = AddRelationOfType(tempPoint, FPCavityPoint, swConstraintType_e.swConstraintType_COINCIDENT)
                    Next

                    partDoc.InsertSketch2(True)
                    partDoc.ClearSelection2(False)

                    ' Cleared so that the next group creates its own feature.
                    oBoltHoleGroupFeature = Nothing

                    ' Stores the per-point machining dictionary and the group's footprint ID,
                    ' version and face side on the group feature.
                    Call AddAttributesForFPBHs(oAdvHolefeature, swSketch, AllBoltHoleMachiningSesc, bho.CavityStructures.Item(1).FootPrintID, bho.CavityStructures.Item(1).CavityVersion, ActualFaceSide)

                    ' Suppression queueing for groups is skipped during conversion.
                    If IsCallFromConvert = False Then
                        'Adding Feature for Coloring
                        If oCavitiesColl.Contains(bho.CavityID) = True Then
                            oCavitiesColl_Suppress.Add(oAdvHolefeature, bho.CavityID)
                        End If
                    End If
                End If
            Next

            'Cavities that could not be created as parametric holes are created by revolve cut
            If oCTRevolePosn.Count <> 0 Then
                If oCTRevolePosn IsNot Nothing Then
                    For m = 1 To oCTRevolePosn.Count
                        ' Each queued member is cut by revolve using a sketch built on hidden
                        ' planes.
                        cavityStructure = oCTRevolePosn.Item(m)
                        cavityStructure.FPEnvelopeAngle = CStr(MOrificePlug.evaluateCircleDia(ActualCavity.FPEnvelopeAngle))    'passing the rotation angle to all cavities

                        ' The name index is found by identity in the original collection, because
                        ' queued members are no longer at their loop position; no match uses index
                        ' 0.
                        If IsDataFromXML = True Then
                            Dim nameIdx As Integer = 0
                            For k As Integer = 1 To oCavityStructColl.Count
                                If oCavityStructColl.Item(k) Is cavityStructure Then nameIdx = k - 1
                            Next

                            If strFPcavitiesNames(nameIdx) <> "" Then
                                strCv = CStr(strFPcavitiesNames(nameIdx))
                                strAttr = "Att" + strCv
                            Else
                                strCv = strComponentFootprintID + "-" + cavityStructure.PortApplicationName
                                strAttr = "Att" + strCv
                            End If
                        Else
                            strCv = strComponentFootprintID + "-" + cavityStructure.PortApplicationName
                            strAttr = "Att" + strCv
                        End If
                        Try
                            If ActualCavity IsNot Nothing Then
                                If ActualCavity.FootPrintOEMName IsNot Nothing Then
                                    cavityStructure.FootPrintOEMName = ActualCavity.FootPrintOEMName
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        ' Same sun-depth rule once more; non-sun members get a zero-offset plane.
                        CBDepth = 0
                        OLDepth = 0
                        sDepth = 0
                        LsCircleDepth = 0

                        If cavityStructure.IsSunCavity Then
                            If MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                                sDepth = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
                            Else
                                sDepth = 0.0
                            End If
                            dLSCircleNumber = cavityStructure.LSCircleNumber

                            LsCircleDepth = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth) + MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(CShort(dLSCircleNumber))), LengthUnit)
                            CBDepth = LsCircleDepth

                            If (Not cavityStructure.Free3 = "") Then
                                OLDepth = LsCircleDepth - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                                dLSPlaneDistance = OLDepth - sDepth
                                alltotelSuntoldepth = OLDepth - sDepth
                            Else
                                dLSPlaneDistance = CBDepth - sDepth
                                alltotelSuntoldepth = CBDepth - sDepth
                            End If
                            dLSPlaneDistance = alltotelSuntoldepth
                        Else
                            dLSPlaneDistance = 0
                        End If
                        ' Decides which model axis the construction line must be parallel to; it
                        ' is recomputed once the placement sketch exists.
                        BoltHoleProjectingAxis = AxisToProject(swSketch) 'Check which axis the Hole should be projected
                        Try

                            ' The stabiliser sketch is opened so that the member's stabiliser
                            ' point can be read.
                            blnstatus = oTempFeatureM.Select2(False, 0)
                            partDoc.EditSketch()
                            Dim tempCount As Short

                            tempCount = CShort(EnvelopdataColl.Count)

                            For P As Short = 1 To tempCount

                                If EnvelopdataColl.Contains(cavityStructure.CavityID) Then
                                    FPCavityPoint = CType(EnvelopdataColl.Item(cavityStructure.CavityID), SketchPoint)
                                    Exit For
                                End If

                            Next
                            ActualPoint = FPCavityPoint

                            ' The ByRef oSelectionPoint is overwritten with this member's point,
                            ' mapped from stabiliser-sketch to model coordinates.
                            ConvertSketchPointtoMathPoint(FPCavityPoint, oSelectionPoint)
                            Transform = oTempFeatureM.GetSpecificFeature2().ModelToSketchTransform

                            oSelectionPoint = CType(oSelectionPoint.MultiplyTransform(Transform.Inverse()), MathPoint)

                            partDoc.InsertSketch2(True)

                            swEntity = CType(oSelectionFace, Entity)
                            ' The selection data is created on demand from the selection manager
                            ' if no earlier step has set it.
                            If swSelData Is Nothing Then
                                If swSelMgr Is Nothing Then swSelMgr = partDoc.SelectionManager
                                swSelData = swSelMgr.CreateSelectData()
                            End If
                            Try
                                blnstatus = swEntity.Select4(False, swSelData)
                            Catch ex As Exception
                                listOfFace = GetFacesFromExistingBody(partDoc)
                                oSelectionFace = getBlockFaceByName(listOfFace, ActualFaceSide)
                                swEntity = CType(oSelectionFace, Entity)
                                blnstatus = swEntity.Select4(False, swSelData)
                                swEntity = Nothing
                            End Try

                            swEntity = Nothing

                            ' Hidden plane at the member's depth (zero offset for non-sun
                            ' members); the placement sketch is drawn on it.
                            oLSPlane = CType(partDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0, LengthUnit), False, False), RefPlane)
                            oLSFeature = partDoc.Extension.GetLastFeatureAdded()
                            Dim1 = oLSFeature.Parameter("D1")
                            strLSDepth = Dim1.Name
                            Dim1.SetSystemValue3(dLSPlaneDistance, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
                            Dim1 = Nothing

                            'Adding RefIDs to Support the Envelope Point Injection in case of Parameter Linked Hole Creation failure
                            If AddRefIDToFeature(oLSFeature, ("OFFSETPLANEID-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName), (cavityStructure.CavityID)) = False Then
                                Return False
                            End If
                            oLSFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)
                            partDoc.ClearSelection2(True)
                            ' Placement sketch: an origin point is translated onto the member
                            ' position, oriented, and given the angle construction.
                            If oLSFeature.Select2(False, 0) Then
                                partDoc.InsertSketch2(True)
                                swSketch = partDoc.GetActiveSketch2()
                                swSketchRelMan = swSketch.RelationManager
                                Transform = swSketch.ModelToSketchTransform
                                InvTransform = CType(Transform.Inverse(), MathTransform)
                                oPoint = oSelectionPoint.MultiplyTransform(Transform)
                                oCenterPoint = CType(partDoc.CreatePoint2(0, 0, 0), SketchPoint)
                                partDoc.InsertSketch2(True)
                                otempFeat = partDoc.Extension.GetLastFeatureAdded()
                                otempFeat.Select2(False, 0)
                                partDoc.SketchModifyTranslate(0, 0, oPoint.ArrayData(0), oPoint.ArrayData(1))

                                swSketch = otempFeat.GetSpecificFeature2()
                                BoltHoleProjectingAxis = AxisToProject(swSketch)
                                Transform = swSketch.ModelToSketchTransform

                                ' A probe 100 units along model X is taken into sketch space. The
                                ' sketch is turned by π when the probe points the wrong way for
                                ' the face: positive for side F, negative otherwise.
                                If BoltHoleProjectingAxis = "X" Then
                                    myValues(0) = 100
                                    myValues(1) = 0
                                    myValues(2) = 0

                                    oAxisProbePoint = swMathUtil.CreatePoint(myValues)
                                    oAxisProbePoint = oAxisProbePoint.MultiplyTransform(Transform)

                                    If DecideFaceSide(oSelectionFace) = "F" Then
                                        If oAxisProbePoint.ArrayData(0) > 0 Then
                                            otempFeat.Select2(False, 0)
                                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                                        End If
                                    Else
                                        If oAxisProbePoint.ArrayData(0) < 0 Then
                                            otempFeat.Select2(False, 0)
                                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                                        End If
                                    End If

                                ElseIf BoltHoleProjectingAxis = "Y" Then
                                ElseIf BoltHoleProjectingAxis = "Z" Then
                                    myValues(0) = 0
                                    myValues(1) = 0
                                    myValues(2) = 1

                                    oAxisProbePoint = swMathUtil.CreatePoint(myValues)
                                    oAxisProbePoint = oAxisProbePoint.MultiplyTransform(Transform)

                                    If DecideFaceSide(oSelectionFace) = "E" Then
                                        If oAxisProbePoint.ArrayData(0) > 0 Then
                                            otempFeat.Select2(False, 0)
                                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                                        End If
                                    Else
                                        If oAxisProbePoint.ArrayData(0) < 0 Then
                                            otempFeat.Select2(False, 0)
                                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                                        End If
                                    End If

                                End If

                                oAxisProbePoint = Nothing
                                partDoc.EditSketch()
                                swSketch = partDoc.GetActiveSketch2
                                sketchPoints = swSketch.GetSketchPoints
                                ' The last sketch point is the translated origin point, which
                                ' becomes the cavity centre.
                                oCenterPoint = sketchPoints(UBound(sketchPoints))
                                Transform = swSketch.ModelToSketchTransform
                                InvTransform = CType(Transform.Inverse, MathTransform)

                                ' The centre is made coincident with the member's stabiliser
                                ' point, so this sketch follows the footprint.
                                swsketchrel = AddRelationOfType(oCenterPoint, ActualPoint, swConstraintType_e.swConstraintType_COINCIDENT)

                                myValues(0) = oCenterPoint.X
                                myValues(1) = oCenterPoint.Y
                                myValues(2) = oCenterPoint.Z

                                oMPoint = swMathUtil.CreatePoint(myValues)
                                oMPoint = oMPoint.MultiplyTransform(InvTransform)

                                LP2 = oMPoint
                                ' A point derived from the centre and the face normal; its sketch
                                ' position on the work plane later decides the vertical flip.
                                oMPoint6 = GetPointPerToFace(LP2, NormalVector, 1)

                                ' Construction size is 4/9 of the first circle's diameter.
                                ' Example: diameter 18 gives 8, so each drawn line is 4 long.
                                xSketchPointDist = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit) * 4 / 9

                                ' A 10° start angle keeps the lines off the axes so the later
                                ' relations have room to move them.
                                BoltHoleAngle = (10 * 3.14159265358979) / 180

                                ' oLine runs from the centre at 10°.
                                oLine = CType(partDoc.CreateLine2(oCenterPoint.X, oCenterPoint.Y, 0, _
                                oCenterPoint.X + ((xSketchPointDist * Math.Cos(BoltHoleAngle)) / 2), _
                                oCenterPoint.Y + ((xSketchPointDist * Math.Sin(BoltHoleAngle)) / 2), _
                                0), SketchSegment)

                                ' Note the swap: EndPoint holds the line's start and StartPoint
                                ' its end.
                                EndPoint = CType(CObj(oLine).GetStartPoint2, SketchPoint)
                                StartPoint = CType(CObj(oLine).GetEndPoint2, SketchPoint)

                                ' Each line gets a length dimension. The call is retried once, and
                                ' a second Nothing aborts the member with False.
                                swDisplayDimension = CreateDimensionNew(EndPoint, StartPoint, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                If swDisplayDimension Is Nothing Then
                                    swDisplayDimension = CreateDimensionNew(EndPoint, StartPoint, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                End If

                                If swDisplayDimension Is Nothing Then
                                    Return False
                                End If
                                swsketchrel = AddRelationOfType(EndPoint, oCenterPoint, swConstraintType_e.swConstraintType_COINCIDENT)

                                ' oLine2 leaves the same start toward 100° (10° + 90°); it later
                                ' defines the work plane and the revolve profile.
                                oLine2 = CType(partDoc.CreateLine2(EndPoint.X, EndPoint.Y, 0, _
                                oCenterPoint.X + ((xSketchPointDist * Math.Cos(3.14159265358979 / 2 + BoltHoleAngle)) / 2), _
                                oCenterPoint.Y + ((xSketchPointDist * Math.Sin(3.14159265358979 / 2 + BoltHoleAngle)) / 2), _
                                0), SketchSegment)

                                ' oLine1 is drawn horizontally; it becomes the construction line
                                ' parallel to the projecting axis.
                                oLine1 = CType(partDoc.CreateLine2(EndPoint.X, EndPoint.Y, 0, _
                                StartPoint.X + (xSketchPointDist / 2), _
                                StartPoint.Y, _
                                0), SketchSegment)

                                ' FPConLn is drawn at 70° (10° + 60°); its angle to oLine1 is
                                ' dimensioned and set to 0.
                                FPConLn = CType(partDoc.CreateLine2(EndPoint.X, EndPoint.Y, 0, _
                                EndPoint.X + ((xSketchPointDist * Math.Cos(BoltHoleAngle + (3.14159265358979 / 3))) / 2), _
                                EndPoint.Y + ((xSketchPointDist * Math.Sin(BoltHoleAngle + (3.14159265358979 / 3))) / 2), _
                                0), SketchSegment)

                                EndPoint = CType(CObj(oLine2).GetStartPoint2, SketchPoint)
                                StartPoint = CType(CObj(oLine2).GetEndPoint2, SketchPoint)

                                swDisplayDimension = CreateDimensionNew(EndPoint, StartPoint, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                If swDisplayDimension Is Nothing Then
                                    swDisplayDimension = CreateDimensionNew(EndPoint, StartPoint, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                End If

                                If swDisplayDimension Is Nothing Then
                                    Return False
                                End If

                                EndPoint = CType(CObj(oLine1).GetStartPoint2, SketchPoint)
                                StartPoint = CType(CObj(oLine1).GetEndPoint2, SketchPoint)

                                swDisplayDimension = CreateDimensionNew(EndPoint, StartPoint, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                If swDisplayDimension Is Nothing Then
                                    swDisplayDimension = CreateDimensionNew(EndPoint, StartPoint, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                End If

                                If swDisplayDimension Is Nothing Then
                                    Return False
                                End If

                                EndPoint = CType(CObj(FPConLn).GetStartPoint2, SketchPoint)
                                StartPoint = CType(CObj(FPConLn).GetEndPoint2, SketchPoint)

                                swDisplayDimension = CreateDimensionNew(EndPoint, StartPoint, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                If swDisplayDimension Is Nothing Then
                                    swDisplayDimension = CreateDimensionNew(EndPoint, StartPoint, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                End If

                                If swDisplayDimension Is Nothing Then
                                    Return False
                                End If

                                ' As construction geometry, oLine1 serves only as the reference
                                ' for the parallel relation and the angle dimensions.
                                oLine1.ConstructionGeometry = True

                                ' An axis name other than X, Y or Z means the model data cannot be
                                ' handled; the user is told and the member aborts.
                                If BoltHoleProjectingAxis = "X" Then
                                    AddRelationOfType(XAxis, oLine1, swConstraintType_e.swConstraintType_PARALLEL)
                                ElseIf BoltHoleProjectingAxis = "Y" Then
                                    AddRelationOfType(YAxis, oLine1, swConstraintType_e.swConstraintType_PARALLEL)
                                ElseIf BoltHoleProjectingAxis = "Z" Then
                                    AddRelationOfType(ZAxis, oLine1, swConstraintType_e.swConstraintType_PARALLEL)
                                Else
                                    MsgBox(resManager.GetString("ProblemWithModelData"), MsgBoxStyle.Critical, "MDTools")
                                    Return False
                                End If
                                ' Keeping oLine perpendicular to oLine2 means the alpha angle on
                                ' oLine also turns oLine2.
                                AddRelationOfType(oLine, oLine2, swConstraintType_e.swConstraintType_PERPENDICULAR)

                                EndPoint = CType(CObj(oLine).GetEndPoint2, SketchPoint)
                                StartPoint = CType(CObj(oLine1).GetEndPoint2, SketchPoint)

                                ' The angle between oLine and oLine1 is the alpha dimension. It is
                                ' tried up to three times, and its name is kept for the
                                ' attributes.
                                swDisplayDimension = CreateDimensionNew(oLine, oLine1, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                If swDisplayDimension Is Nothing Then
                                    swDisplayDimension = CreateDimensionNew(oLine, oLine1, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                End If

                                If swDisplayDimension Is Nothing Then
                                    swDisplayDimension = CreateDimensionNew(oLine, oLine1, ((EndPoint.X + StartPoint.X) / 2), ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                End If

                                If swDisplayDimension Is Nothing Then
                                    Return False
                                End If

                                AngAlphaParameter = swDisplayDimension.GetDimension
                                strAngAlphaParamName = AngAlphaParameter.Name
                                oDimension = CType(swDisplayDimension.GetDimension, Dimension)
                                dimension1 = oDimension

                                'Removing setting 0 angle
                                If (Not (cavityStructure.CavityType.ToUpperInvariant.Trim = "BH" Or cavityStructure.CavityType.ToUpperInvariant.Trim = "LP")) Then
                                    ' Other cavity types get their alpha angle set to 0; BH and LP
                                    ' keep the drawn value.
                                    dimension1.Value = 0
                                End If

                                'Dimension CircleDimension
                                EndPoint = CType(CObj(oLine1).GetEndPoint2, SketchPoint)
                                StartPoint = CType(CObj(FPConLn).GetEndPoint2, SketchPoint)

                                ' The third attempt swaps the two lines in case the first order is
                                ' rejected.
                                swDisplayDimension = CreateDimensionNew(oLine1, FPConLn, EndPoint.X, ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                If swDisplayDimension Is Nothing Then
                                    swDisplayDimension = CreateDimensionNew(oLine1, FPConLn, EndPoint.X, ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                End If

                                If swDisplayDimension Is Nothing Then
                                    swDisplayDimension = CreateDimensionNew(FPConLn, oLine1, EndPoint.X, ((EndPoint.Y + StartPoint.Y) / 2), 0, InvTransform, False)
                                End If

                                If swDisplayDimension Is Nothing Then
                                    Return False
                                End If
                                FPAngParam = CType(swDisplayDimension.GetDimension, Dimension)
                                strFPConLn = FPAngParam.Name
                                ' Named for the attributes and started at 0, so FPConLn lies along
                                ' the construction line.
                                FPAngParam.Value = 0

                                ' The end points of oLine2 and FPConLn are stored in model
                                ' coordinates; oLine2's are reused to orient the work-plane
                                ' sketch.
                                myValues(0) = CObj(oLine2).GetStartPoint2().X
                                myValues(1) = CObj(oLine2).GetStartPoint2().Y
                                myValues(2) = CObj(oLine2).GetStartPoint2().Z

                                oLineStartPoint = swMathUtil.CreatePoint(myValues)
                                oLineStartPoint = oLineStartPoint.MultiplyTransform(InvTransform)

                                myValues(0) = CObj(oLine2).GetEndPoint2().X
                                myValues(1) = CObj(oLine2).GetEndPoint2().Y
                                myValues(2) = CObj(oLine2).GetEndPoint2().Z

                                oLineEndPoint = swMathUtil.CreatePoint(myValues)
                                oLineEndPoint = oLineEndPoint.MultiplyTransform(InvTransform)

                                myValues(0) = CObj(FPConLn).GetStartPoint2().X
                                myValues(1) = CObj(FPConLn).GetStartPoint2().Y
                                myValues(2) = CObj(FPConLn).GetStartPoint2().Z

                                oConLnStartPoint = swMathUtil.CreatePoint(myValues)
                                oConLnStartPoint = oConLnStartPoint.MultiplyTransform(InvTransform)

                                myValues(0) = CObj(FPConLn).GetEndPoint2().X
                                myValues(1) = CObj(FPConLn).GetEndPoint2().Y
                                myValues(2) = CObj(FPConLn).GetEndPoint2().Z

                                oConLnEndPoint = swMathUtil.CreatePoint(myValues)
                                oConLnEndPoint = oConLnEndPoint.MultiplyTransform(InvTransform)
                                partDoc.InsertSketch2(True)
                            Else
                                Return False
                            End If

                            ' The placement sketch is the feature right after the offset plane; it
                            ' is tagged and later hidden.
                            otempFeat = oLSFeature.GetNextFeature
                            tFeature = otempFeat

                            If AddRefIDToFeature(otempFeat, ("PLANEPLACEMENTSKETCH-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName), (cavityStructure.CavityID)) = False Then
                                Return False
                            End If

                            ' A plane through oLine2 at 90° to the offset plane becomes the work
                            ' plane, with oLine2 selected before the plane.
                            blnstatus = oLine2.Select4(False, swSelData)

                            blnstatus = partDoc.Extension.SelectByID2(oLSFeature.Name, "PLANE", 0, 0, 0, True, 0, Nothing, 0)

                            oAnglePlane = CType(partDoc.CreatePlaneAtAngle3(3.14159265358979 / 2, False, False), RefPlane)

                            'Add sketch point on selected plane and call function to create cavity
                            oWorkPlaneFeature = partDoc.Extension.GetLastFeatureAdded()
                            ' The work plane's D1 is the beta dimension; its name goes into the
                            ' attributes and its value is set after the cut.
                            AngBetaDimension = oWorkPlaneFeature.Parameter("D1")

                            strAngBetaParamName = AngBetaDimension.Name

                            If AddRefIDToFeature(oWorkPlaneFeature, ("WORKPLANEID-" + strComponentFootprintID + "-" + cavityStructure.PortApplicationName), (cavityStructure.CavityID)) = False Then
                                Return False
                            End If
                            oWorkPlaneFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

                            ' Work-plane sketch: an origin point is moved to the centre and turned
                            ' so that its X axis follows oLine2.
                            If oWorkPlaneFeature.Select2(False, 0) Then
                                partDoc.InsertSketch2(True)
                                swSketch = partDoc.GetActiveSketch2()
                                Transform = swSketch.ModelToSketchTransform

                                oPoint = oMPoint.MultiplyTransform(Transform)
                                oLineStartPoint = oLineStartPoint.MultiplyTransform(Transform)
                                oLineEndPoint = oLineEndPoint.MultiplyTransform(Transform)

                                ' Direction of oLine2 in work-plane sketch coordinates, normalised
                                ' before the angle is taken.
                                myValues(0) = oLineEndPoint.ArrayData(0) - oLineStartPoint.ArrayData(0)
                                myValues(1) = oLineEndPoint.ArrayData(1) - oLineStartPoint.ArrayData(1)
                                myValues(2) = oLineEndPoint.ArrayData(2) - oLineStartPoint.ArrayData(2)

                                oDirectionVector = swMathUtil.CreateVector(myValues)

                                oDirectionVector = oDirectionVector.Normalise

                                ' The angle comes from ArcCos of the x component, rounded to 7
                                ' places, so it lies between 0 and π before the quadrant checks.
                                dAngle = Math.Round(utility.ArcCos(Math.Round(oDirectionVector.ArrayData(0), 7)), 7)

                                'Convert factor to transform
                                oLineStartPoint = oLineStartPoint.MultiplyTransform(Transform.Inverse())
                                oLineEndPoint = oLineEndPoint.MultiplyTransform(Transform.Inverse())
                                ' When the cosine test fails, π minus the angle is used instead.
                                If IsTendsToZero(Math.Round(utility.CosAngle(dAngle), 5) - Math.Round(oDirectionVector.ArrayData(0), 5)) Then

                                Else
                                    dAngle = 3.14159265358979 - dAngle
                                End If

                                ' A sine mismatch means the direction points below the axis.
                                ' Example: direction (0, -1) gives π/2, sin(π/2) = 1 ≠ -1, so the
                                ' angle becomes 3π/2.
                                If IsTendsToZero(Math.Round(utility.SinAngle(dAngle), 5) - Math.Round(oDirectionVector.ArrayData(1), 5)) Then

                                Else
                                    dAngle = (2 * 3.14159265358979) - dAngle
                                End If

                                ' The point created here, at the sketch origin, is the one
                                ' translated and rotated below.
                                oWorkPlaneSketchPoint = CType(partDoc.CreatePoint2(0, 0, 0), SketchPoint)

                                myValues(0) = 0
                                myValues(1) = 1
                                myValues(2) = 0

                                oMPoint5 = swMathUtil.CreatePoint(myValues)
                                partDoc.InsertSketch2(True)

                                otempFeat = partDoc.Extension.GetLastFeatureAdded()
                                blnstatus = otempFeat.Select2(False, 0)
                                ' The sketch is translated to the centre, then rotated by the
                                ' angle, or flipped left-right when the angle is 0 but the
                                ' direction is not +X.
                                partDoc.SketchModifyTranslate(0, 0, oPoint.ArrayData(0), oPoint.ArrayData(1))
                                If dAngle = 0 Then
                                    If IsTendsToZero(Math.Round(oDirectionVector.ArrayData(0), 5) - 1) Then

                                    Else
                                        partDoc.SketchModifyFlip(1) ' right to left
                                    End If
                                Else
                                    partDoc.SketchModifyRotate(0, 0, dAngle)
                                End If

                                swSketch = otempFeat.GetSpecificFeature2()
                                Transform = swSketch.ModelToSketchTransform
                                ' If the perpendicular probe does not land at (0, 1, 0) in the new
                                ' sketch, the sketch is flipped top to bottom so the profile faces
                                ' away from the face.
                                oMPoint6 = oMPoint6.MultiplyTransform(Transform)

                                If IsPointsEqual(oMPoint6, oMPoint5) = True Then
                                Else
                                    partDoc.SketchModifyFlip(2) 'Up to Down
                                End If

                                blnstatus = otempFeat.Select2(False, 0)
                                partDoc.EditSketch()
                                ' The member is marked as a footprint before the profile is drawn
                                ' by CreateCavityWithParam.
                                cavityStructure.IsFootPrint = True

                                ' Draws the cavity profile in the open work-plane sketch around
                                ' the centre; a failure aborts with False.
                                If (CreateCavityWithParam(cavityStructure, oCenterPoint, oLineRev, oLine2)) = False Then
                                    Return False
                                End If
                            Else
                                If Not SuppressCavityFailureMsg Then
                                    MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), MsgBoxStyle.Critical, "MDTools")
                                End If
                                Return False
                            End If

                            ' The newest feature is the profile sketch, which the revolve cut
                            ' uses.
                            otempFeat = partDoc.Extension.GetLastFeatureAdded()
                            FeatName = otempFeat.Name

                            swSketch = otempFeat.GetSpecificFeature2

                            ' CheckFeatureUse must return 0 for the value passed; otherwise the
                            ' user is told the sketch is unfit and the member aborts.
                            If swSketch.CheckFeatureUse(13, rp1, rp2) = 0 Then
                                swfeatmngr = partDoc.FeatureManager
                                partDoc.ClearSelection2(True)
                                ' Failed-feature creation is switched on only around the cut and
                                ' switched off again on both outcomes.
                                swApp.AllowFailedFeatureCreation(True)
                                swSelMgr.EnableContourSelection = True
                                blnstatus = partDoc.Extension.SelectByID2(FeatName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                                swSelMgr.EnableContourSelection = False

                                ' The sketch's Line1 is added to the selection, giving the cut a
                                ' profile and a line to turn about.
                                blnstatus = partDoc.Extension.SelectByID2("Line1@" + FeatName, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)
                                ' A full 2π revolve cut; Nothing means no cut was made, which
                                ' aborts the whole insert with False.
                                oRevfeature = swfeatmngr.FeatureRevolveCut(2 * 3.14159265358979, False, 0, 0, 0, True, True)
                                If oRevfeature Is Nothing Then
                                    swApp.AllowFailedFeatureCreation(False)
                                    If Not SuppressCavityFailureMsg Then
                                        MsgBox(resManager.GetString("UnableToCreateCavity") + vbCrLf + resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), MsgBoxStyle.Critical, "MDTools")
                                    End If
                                    Return False
                                End If
                                swApp.AllowFailedFeatureCreation(False)

                            Else
                                If Not SuppressCavityFailureMsg Then
                                    MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.Critical, "MDTools")
                                End If
                                Return False
                            End If
                            'Renaming of Cavity Feature
                            oRevfeature.Name = strCv

                            ' The work-plane angle is set to 90 minus AngleBeta. Example: beta 30
                            ' gives 60.
                            If cavityStructure.AngleBeta <> 0 Then
                                AngBetaDimension.Value = 90 - cavityStructure.AngleBeta
                            End If

                            ReDim Preserve featureColl(i)
                            featureColl(i) = oRevfeature
                            i = i + 1

                            'Setting Attribute, Defining custom property
                            defi1 = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")

                            count = 1

                            fin1 = strAttr

                            Do While (partDoc.FeatureManager.IsNameUsed(swNameType_e.swAttributeName, fin1))
                                fin1 = strAttr + "-" + CStr(count)
                                count = count + 1
                            Loop

                            strAttr = fin1

                            atr1 = defi1.CreateInstance5(partDoc, oRevfeature, strAttr, 1, swInConfigurationOpts_e.swThisConfiguration)
                            If atr1 Is Nothing Then
                                'Reset the attribute parameter sequence if there was change in structure
                                CreateAttributeFromCavityStructNew(cavityStructure, defi1)

                                atr1 = defi1.CreateInstance5(partDoc, oRevfeature, strAttr, 1, swInConfigurationOpts_e.swThisConfiguration)

                                ' The parameter names gathered during the build (alpha, beta, sun
                                ' depth, FPConLn) tie the attribute values to the live dimensions.
                                If Not AddAttributeFromCavityStruct(cavityStructure, oParametersName, atr1, strCavityID, strAngAlphaParamName, strAngBetaParamName, strLSDepth, strFPConLn, oPortDimParametersName, IsFootPrint) Then
                                    If SuppressCavityFailureMsg = False Then
                                        MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                                    End If
                                End If
                            Else

                                param2 = atr1.GetParameter("CavityID")

                                If param2 Is Nothing Then
                                    'Reset the attribute parameter sequence if there was change in structure
                                    blnstatus = atr1.Delete(True)

                                    CreateAttributeFromCavityStructNew(cavityStructure, defi1)

                                    atr1 = defi1.CreateInstance5(partDoc, oRevfeature, strAttr, 1, swInConfigurationOpts_e.swThisConfiguration)

                                    If Not AddAttributeFromCavityStruct(cavityStructure, oParametersName, atr1, strCavityID, strAngAlphaParamName, strAngBetaParamName, strLSDepth, strFPConLn, oPortDimParametersName, IsFootPrint) Then
                                        If SuppressCavityFailureMsg = False Then
                                            MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                                        End If
                                    End If

                                End If

                            End If

                            atr1 = Nothing
                            defi1 = Nothing

                            ' The centre and axis are mapped from profile-sketch to model
                            ' coordinates and stored on the member structure.
                            Transform = swSketch.ModelToSketchTransform
                            Transform = Transform.Inverse()

                            myValues(0) = oCenterPoint.X
                            myValues(1) = oCenterPoint.Y
                            myValues(2) = oCenterPoint.Z

                            oPoint1 = swMathUtil.CreatePoint(myValues)
                            oPoint1 = oPoint1.MultiplyTransform(Transform)

                            oTempAxis = Nothing
                            ' GetCavityAxis fills oTempAxis from oLineRev using the inverse
                            ' transform.
                            GetCavityAxis(oLineRev, oTempAxis, Transform)

                            cavityStructure.SetCavityAxis(oTempAxis)
                            cavityStructure.SetCavityCenterModelCord(oPoint1)

                            ' Same alpha rule as for parametric holes; only a value non-zero to
                            ' one decimal place is written.
                            Dim CavityData1 As New CavityData(swApp, oRevfeature, partDoc, LengthUnit)

                            If Not (Math.Round(cavityStructure.AngleAlpha, 1) = 0) Then
                                CavityData1.AngleAlpha = CStr(cavityStructure.AngleAlpha)
                            End If
                            CavityData1 = Nothing

                            If Not (IsCallFromConvert) Then

                                Dim objCavityColr As Coloring
                                objCavityColr = New Coloring(swApp, partDoc, LengthUnit)
                                If objCavityColr.ColorCavityWithCavityObject(oRevfeature, "", Nothing, Nothing, True) = True Then
                                End If
                                objCavityColr = Nothing

                            End If

                            If oCavitiesColl.Contains(cavityStructure.CavityID) = True Then
                                oCavitiesColl_Suppress.Add(oRevfeature, cavityStructure.CavityID)
                            End If

                        Catch ex As Exception
                            oWorkPlaneFeature = Nothing
                            oLine2 = Nothing
                            oLineRev = Nothing
                            Continue For
                        End Try

                        ' The placement sketch is hidden and the shared references are cleared so
                        ' the next member starts fresh.
                        tFeature.Select2(False, 0)
                        partDoc.BlankSketch()
                        partDoc.ClearSelection2(True)
                        oLineRev = Nothing
                        oLine2 = Nothing
                        oWorkPlaneFeature = Nothing
                    Next

                End If

            End If
            ' The envelope is drawn only when a BH1 bolt hole was found; its sketch is tied to the
            ' footprint hole's first point.
            If FPBasistempCavities IsNot Nothing Then
                WorkFeat1 = parentFeature.GetFirstSubFeature

                If blnAdvanceMacroFailure Then
                    WorkFeat1 = oCCRFeature
                End If

                otempSketch = WorkFeat1.GetSpecificFeature2

                LP1Points = otempSketch.GetSketchPoints2
                oSketchPoint = LP1Points(0)

                Try
                    swEntity = CType(oSelectionFace, Entity)
                    blnstatus = swEntity.Select4(False, swSelData)
                    swEntity = Nothing
                    partDoc.InsertSketch2(True)
                Catch ex As Exception
                    listOfFace = GetFacesFromExistingBody(partDoc)
                    oSelectionFace = getBlockFaceByName(listOfFace, ActualFaceSide)
                    swEntity = CType(oSelectionFace, Entity)
                    blnstatus = swEntity.Select4(False, swSelData)
                    swEntity = Nothing
                    partDoc.InsertSketch2(True)
                End Try

                swSketch = partDoc.GetActiveSketch2
                Transform = swSketch.ModelToSketchTransform
                StartPoint = CType(partDoc.CreatePoint2(0, 0, 0), SketchPoint)
                partDoc.InsertSketch2(True)

                ' All nine material property values are set to zero on the envelope sketch
                ' feature.
                Dim pt2(8) As Double
                Dim count2 As Short
                newFaceFeature = partDoc.Extension.GetLastFeatureAdded()

                For count2 = 0 To 8
                    pt2(count2) = 0
                Next
                newFaceFeature.SetMaterialPropertyValues2(pt2, swInConfigurationOpts_e.swAllConfiguration, "")

                ' The envelope sketch is tagged with the footprint's own CavityID saved in
                ' FPEnvelopeID.
                If AddRefIDToFeature(newFaceFeature, "EID-" + strComponentFootprintID + "-" + ActualCavity.PortApplicationName, FPEnvelopeID) = False Then
                    Return False
                End If

                partDoc.EditSketch()

                swSketch = partDoc.GetActiveSketch2

                sketchPoints = swSketch.GetSketchPoints()
                ' The last point of the new sketch, its origin point, is made coincident with the
                ' footprint hole's point before CreateEnvelope draws the outline.
                StartPoint = sketchPoints(UBound(sketchPoints))

                blnstatus = StartPoint.Select4(False, swSelData)
                blnstatus = oSketchPoint.Select4(True, swSelData)

                partDoc.SketchAddConstraints("sgCOINCIDENT")

                CreateEnvelope(FPBasistempCavities, oSketchPoint, ActualFaceSide)

                partDoc.InsertSketch2(True)
                partDoc.ClearSelection2(True)
            End If

            ' Same angle conversion as before, repeated because dAngle was overwritten during the
            ' revolve steps.
            If CStr(FootPrintRotation) = "" Then
                dAngle = 0.0
            Else
                If IsNumeric(Trim(CStr(FootPrintRotation))) Then
                    dAngle = CDbl(Trim(CStr(FootPrintRotation)))

                    If dAngle <= 0 Then
                        Do While dAngle < 0
                            dAngle = dAngle + 360
                        Loop
                    End If

                    dAngle = (dAngle * 3.14159265358979) / 180
                Else
                    dAngle = 0.0
                End If
            End If

            'Add rotation of angle
            If Not FootPrintRotation = 0 Then

                If Not newFaceFeature Is Nothing Then
                    blnstatus = newFaceFeature.Select2(False, 0)
                    ' On side C, π is added and then subtracted again, so the sketch turns by the
                    ' plain footprint angle. Example: 90° rotates by π/2 on every side.
                    If ActualFaceSide = "C" Then
                        dAngle += 3.14159265358979
                        partDoc.SketchModifyRotate(0, 0, dAngle - 3.14159265358979)
                    Else
                        partDoc.SketchModifyRotate(0, 0, dAngle)
                    End If
                End If

            End If

            ' The stabiliser sketch is hidden once every member is tied to it.
            If Not oTempFeatureM Is Nothing Then
                blnstatus = oTempFeatureM.Select2(False, 0)
                partDoc.BlankSketch()
            End If

            ' Every created feature is coloured unless this is a conversion or colouring is
            ' skipped; errors are ignored.
            Try
                If Not (IsCallFromConvert) Then
                    If Not SkipColoringOnInsert Then
                        System.Windows.Forms.Application.DoEvents() 'This statement was added to solve the problem of hanging SolidWorks during conversion
                        System.Windows.Forms.Application.DoEvents()

                        Dim objCavityColr As New Coloring(swApp, partDoc, LengthUnit)

                        For i = LBound(featureColl) To UBound(featureColl)
                            System.Windows.Forms.Application.DoEvents() 'This statement was added to solve the problem of hanging SolidWorks during conversion
                            System.Windows.Forms.Application.DoEvents()
                            objCavityColr.ColorCavityWithCavityObject(featureColl(i), "", Nothing, Nothing, True)
                            System.Windows.Forms.Application.DoEvents()
                            System.Windows.Forms.Application.DoEvents()
                        Next

                        objCavityColr = Nothing

                    End If
                End If
            Catch ex As Exception
            End Try

            ' A caller inserting several footprints in a row can skip the rebuild and rebuild once
            ' at the end.
            If Not skipRebuild Then
                partDoc.EditRebuild3()
            End If
            ' Uses the original footprint structure, since cavityStructure now points at a member.
            UpdateAddedOperations(parentFeature, ActualCavity)

            If Not (IsCallFromConvert) Then

                'Added code to suppress the sun cavities.
                Dim layoutVariables3 As New LayoutVariables(Nothing, Nothing)
                ' Footprint marked FALSE with no member marked TRUE: the footprint is suppressed
                ' and its suppressed cavities are drawn as circles.
                If (IsSuppress And (Not IsSunCavitySuppressd)) Then
                    layoutVariables3.SuppressUnSuppressCavityOrFP(swApp, parentFeature, False)
                    DisplayCircleForSuppressedFPCavities.DisplaySuppressesFootprintCavityAsCircle(parentFeature, swApp, partDoc, False, False)
                    layoutVariables3 = Nothing

                ElseIf j = oCavitiesColl_Suppress.Count And IsSuppress Then
                    layoutVariables3.SuppressUnSuppressCavityOrFP(swApp, parentFeature, True)
                    layoutVariables3 = Nothing
                ElseIf (IsSuppress Or IsSunCavitySuppressd) Then
                    Dim count1 As Short
                    If (Not oCavitiesColl_Suppress Is Nothing And oCavitiesColl_Suppress.Count <> 0) Then
                        count1 = CShort(oCavitiesColl_Suppress.Count)
                        For cnt As Short = 1 To count1
                            layoutVariables3.SuppressUnSuppressCavityOrFP(swApp, CType(oCavitiesColl_Suppress.Item(cnt), Feature), False)
                        Next
                    End If
                    layoutVariables3 = Nothing

                End If
            End If

            ' The document is unlocked on the footprint path before success is reported.
            partDoc.UnLock()

            CreateCavityFromStructureDataHole = True
            oPoint1 = Nothing
            ActualPoint = Nothing
            oCenterPoint = Nothing
            NormalVector = Nothing
            ReverseNormalVector = Nothing
            ' The ByRef cavityStructure is set back to the caller's object; without this, the
            ' caller would see the last member processed.
            cavityStructure = ActualCavity

        Catch ex As Exception
        End Try

        ' These run whether or not an exception was caught; on the footprint path, an exception
        ' before the end leaves the result False.
        oNewCavityFeatureColl = Nothing
        Erase ACHFeatureColl
        BoltHoleGroupColl = Nothing

    End Function

End Class
