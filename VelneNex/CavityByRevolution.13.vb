' Inserts an orifice plug cavity at a picked face and point of the active part, either on its own
' or merged into the selected cavity's footprint, and can emboss text beside it. The form's merge
' option picks one of two paths. Each path copies the plug definition into a temporary cavity
' structure. It then branches on whether the selected cavity is virtual, on the cavity version
' string and on the beta angle, to choose virtual insertion, revolve-based creation, hole-based
' creation or redefinition of an existing advanced hole. The work relies on class state shared
' across CavityByRevolution, such as partDoc, oModelView, selectedCavityData,
' tmpStructureToStoreAddedOP, NetNameColl and CavityVersion. Each model edit runs inside one undo
' object with display and feature tree updates switched off, and these are restored before every
' exit.
Imports SolidWorks.Interop.sldworks
Imports VestLocalization.LanguageSupport
Imports VESTCavityStructure980.CCavityStructs
Imports VESTCavityStructure980.CCavityStructure
Partial Public Class CavityByRevolution
    ''' <summary>
    ''' selectedCavityData must be set before the call. In the merge path,
    ''' tmpStructureToStoreAddedOP must also be set. Several ByRef arguments are written back to the
    ''' caller: oPoint can be replaced by a sketch-space point, EmbossText is set to Nothing once
    ''' text is stamped, and oFPColl is set to Nothing after its items are copied. In the footprint
    ''' merge branches oFPColl must not be Nothing, because its Count is read directly; a Nothing
    ''' collection raises an error that the outer catch reports in a message box.
    ''' </summary>
    Private Sub CreateOrificePlugOnCavityHI(ByRef oOrificePlugFormObj As frmSelectOrificeCavity, _
                                            ByRef orificePlugCavity As VESTManifold980.Cavity, _
                                            ByRef oface As SolidWorks.Interop.sldworks.Face2, _
                                            ByRef oPoint As SolidWorks.Interop.sldworks.MathPoint, _
                                            Optional ByRef dAngleBeta As Double = 0.0#, _
                                            Optional ByRef dAngleAlpha As Double = 0.0#, _
                                            Optional ByRef oFPColl As VESTCavityStructure980.CCavityStructs = Nothing, _
                                            Optional ByRef parentCavityStructure As VESTCavityStructure980.CCavityStructure = Nothing, _
                                            Optional ByRef CavityXDim As Double = 0.0#, _
                                            Optional ByRef CavityYDim As Double = 0.0#, _
                                            Optional ByRef EmbossText As VESTManifold980.EmbossText = Nothing)


        ' These flags let the catch block undo only what was actually started. isUndoRecording
        ' turns true once an undo object is opened. The preference pair records that toggle 196
        ' currently holds a temporary value and what value to put back.
        Dim isUndoRecording As Boolean = False
        Dim isPref196Changed As Boolean = False
        Dim savedPref196 As Boolean = False
        Try

            If oOrificePlugFormObj.optMergeCavities.CheckState = CheckState.Unchecked Then
                ' strComponentFootprintID is a class-level field. Its trimmed value prefixes every
                ' feature and attribute name built below; for example, a component ID of "P1" and
                ' an application name of "CV" give the feature name "P1-CV".
                strComponentFootprintID = Trim(oOrificePlugFormObj.ComponentID)
            Else
                strComponentFootprintID = Trim(oOrificePlugFormObj.ComponentID)
            End If

            ' This check runs after the component ID field is stored, so that field is updated
            ' even when the call ends here without touching the model.
            If oface Is Nothing Then Exit Sub
            ' tmpCavStruc carries the plug's own data. tmpCavStrucC gathers the sibling structures
            ' of a footprint and is handed to the creation routines; in the non-merge path it
            ' stays empty.
            Dim tmpCavStruc As New VESTCavityStructure980.CCavityStructure
            Dim tmpCavStrucC As New VESTCavityStructure980.CCavityStructs
            Dim opSketchPoint As SketchPoint
            Dim oFPSketchPoint As SketchPoint = Nothing
            Dim oCavitySketch As Sketch = Nothing
            Dim oFPSketch As Sketch = Nothing
            Dim oTempColl As Object
            Dim oMathTransfrom As MathTransform
            Dim myCounter As Short


            ' Non-merge path: the plug is inserted as its own cavity, and its sketch point is then
            ' tied to the selected cavity's point.
            If oOrificePlugFormObj.optMergeCavities.Checked = False Then

                ' The structure is filled from the plug definition, and then the angles chosen by
                ' the caller override whatever the definition held.
                CopyDataInStructure(orificePlugCavity, tmpCavStruc, False, True)
                tmpCavStruc.AngleAlpha = dAngleAlpha
                tmpCavStruc.AngleBeta = dAngleBeta
                ' Port and CV cavities need their net names carried over explicitly. A Port copies
                ' only Port1NetName, while a CV copies ports 1 through NumberofPorts, so a CV with
                ' zero ports copies none. Other cavity types copy no net names.
                If UCaseN(tmpCavStruc.CavityType) = UCaseN("Port") Then
                    tmpCavStruc.Port1NetName = orificePlugCavity.Port1NetName
                ElseIf UCaseN(tmpCavStruc.CavityType) = UCaseN("CV") Then
                    Dim intCtr As Integer
                    For intCtr = 1 To tmpCavStruc.NumberofPorts
                        tmpCavStruc.SetPortNetName(intCtr, orificePlugCavity.GetPortNetName(intCtr))
                    Next
                End If
                ' The undo object is opened before any feature is added so that the whole
                ' insertion can be undone as one step. The flag is set next so that the catch
                ' block knows it must close the object.
                partDoc.Extension.StartRecordingUndoObject()
                isUndoRecording = True
                '***********************Start Insert Orificeplug in Virtual Cavity**********************
                'Insert Cavity in Virtual part
                If selectedCavityData.IsVirtual Then
                    ' In a virtual part no solid is cut. A VirtualFootprint inserts the plug with
                    ' zero rotation, Free1 records the selected cavity's ID, and the new feature
                    ' and its parent are cross-referenced by feature IDs.
                    tmpCavStruc.Free1 = selectedCavityData.CavityID
                    tmpCavStruc.ComponentID = strComponentFootprintID
                    '**************INsert fooptprint***********
                    Dim vFP1 As New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, LengthUnit, _
                                                                           tmpCavStruc, Nothing)
                    vFP1.ComponetID = strComponentFootprintID
                    ' The two True arguments and the 0.0 angle are passed straight to
                    ' InsertCavity. This path takes no footprint envelope angle, unlike the merge
                    ' path, which passes FPEnvelopeAngle.
                    vFP1.InsertCavity(oface, oPoint, 0.0#, True, True)

                    '**********'Insert Emboss Text in virtual mode*********
                    Try
                        ' The stamp uses the class fields oPointToInsert and oFaceToInsert, not
                        ' the oface and oPoint parameters. Any exception is swallowed, so a failed
                        ' stamp does not stop the insertion.
                        CreateStampingInVirtualModeForOR(tmpCavStruc, oPointToInsert, oFaceToInsert, selectedCavityData, EmbossText)
                    Catch myExc As Exception
                    End Try

                    '************************************************************************
                    ' Set Attiribute of formal reference to trunk cavity
                    Dim vFP As SolidWorks.Interop.sldworks.Feature = vFP1.GetFeature
                    ' The child feature stores the parent's feature ID as an attribute, and the
                    ' next call records the child's ID in the parent, so the link can be followed
                    ' both ways.
                    SetVirtualCavAttribute(swApp, partDoc, vFP, "VirtualParentFeatureID", selectedCavityData.swFeature.GetID())

                    'Update parent cavity with child (formal cavity) information
                    vFP1.UpdateChildInfoInParent(selectedCavityData.swFeature.GetID(), vFP.GetID())
                    ' The undo object is closed under the localized "InsertOrificePlug" name, and
                    ' then ClearUndoList empties the undo list, including the object just
                    ' recorded.
                    partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("InsertOrificePlug"), True)
                    partDoc.ClearUndoList()
                    vFP1 = Nothing

                Else
                    '****************************Start*INSERT***********
                    oModelView.SuppressWaitCursorDuringRedraw = False
                    ' Batch mode for feature creation: entities go straight to the database, new
                    ' items are not displayed, and the feature tree and graphics stop refreshing.
                    ' Every exit below restores these six settings in the mirrored state.
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    oModelView.EnableGraphicsUpdate = False
                    ' Axis planes are created before any cavity-building routine is called, in
                    ' both paths.
                    CreateAxisPlanes()
                    Dim isOrificeByRevolve As Boolean = False
                    ' The beta angle picks revolve-based geometry: an AngleBeta of 15 sets the
                    ' flag, while 0 or any negative value leaves it false and leads to the
                    ' hole-based routine when the version is above "5.0".
                    If tmpCavStruc.AngleBeta > 0 Then
                        isOrificeByRevolve = True
                    End If

                    ' CavityVersion is compared as a string, character by character, so "5.1"
                    ' passes this test and "5.0" does not.
                    If CavityVersion > "5.0" Then
                        If isOrificeByRevolve And Not tmpCavStruc.IsFootPrint Then
                            ' When this routine fails, the settings are restored, the open undo
                            ' object is closed and the method returns. The same exit block follows
                            ' each creation call below.
                            If Not CreateCavityFromStructureData(oface, oPoint, tmpCavStruc, strComponentFootprintID, _
                                                                 "Att" & CStr(strComponentFootprintID) & "-" & tmpCavStruc.PortApplicationName, tmpCavStrucC, False, Nothing, "", False) Then
                                partDoc.FeatureManager.EnableFeatureTree = True
                                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                oModelView.EnableGraphicsUpdate = True
                                partDoc.SetDisplayWhenAdded(True)
                                partDoc.SetAddToDB(False)
                                oModelView.SuppressWaitCursorDuringRedraw = True
                                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                                tmpCavStruc = Nothing
                                tmpCavStrucC = Nothing
                                Exit Sub
                            End If
                        Else
                            ' IsOffsetHole is class-level state that is set just before the hole
                            ' routine runs. It is true here and false in the merge path.
                            IsOffsetHole = True
                            If Not CreateCavityFromStructureDataHole(oface, oPoint, tmpCavStruc, strComponentFootprintID, "Att" & CStr(strComponentFootprintID) & "-" & tmpCavStruc.PortApplicationName, tmpCavStrucC, False, Nothing, "", False, False) Then
                                partDoc.FeatureManager.EnableFeatureTree = True
                                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                oModelView.EnableGraphicsUpdate = True
                                partDoc.SetDisplayWhenAdded(True)
                                partDoc.SetAddToDB(False)
                                oModelView.SuppressWaitCursorDuringRedraw = True
                                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                                tmpCavStruc = Nothing
                                tmpCavStrucC = Nothing
                                Exit Sub
                            End If
                        End If
                    ElseIf CavityVersion > "2.0" Then
                        If Not CreateCavityFromStructureData(oface, oPoint, tmpCavStruc, strComponentFootprintID, "Att" & CStr(strComponentFootprintID) & "-" & tmpCavStruc.PortApplicationName, tmpCavStrucC, False, Nothing, "", False) Then
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            oModelView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                            tmpCavStruc = Nothing
                            tmpCavStrucC = Nothing
                            Exit Sub
                        End If
                    End If

                    'Stamping
                    Try
                        ' Text is stamped only when the caller supplied EmbossText. The whole
                        ' stamping block sits in a try whose catch is empty, so a stamping error
                        ' leaves the cavity in place and the method continues.
                        If EmbossText IsNot Nothing Then
                            oModelView.EnableGraphicsUpdate = False

                            Dim objStamping As New VESTEmbossText980.Stamping(swApp, partDoc, partDoc, LengthUnit)

                            objStamping.StampingTextSize = EmbossText.TextHeight

                            ' An empty font name falls back to "Arial"; the rotation is passed as
                            ' text after parsing it as a Double.
                            objStamping.StampingTextFontName = IIf(EmbossText.Font <> String.Empty, EmbossText.Font, "Arial")
                            objStamping.TxtRotation = CDouble(EmbossText.Rotation).ToString

                            Dim xOffset As Double = 0.0, yOffset As Double = 0.0, zOffset As Double = 0.0
                            ' In this path the text sits myFactore × 0.001 = 0.00035 past the
                            ' cavity edge, and its estimated width is height × character count ×
                            ' myRatio.
                            Dim myFactore As Double = 0.35
                            Dim myRatio As Double = 0.33335
                            Dim isxChange As Boolean = False
                            Dim isyChange As Boolean = False
                            Dim iszChange As Boolean = False

                            ' The face side letter returned by DecideFaceSide decides which two
                            ' coordinates move and in which direction. One coordinate moves away
                            ' from the cavity by its radius plus the text height, and the other
                            ' shifts back by half the estimated text width. The Else case moves z
                            ' the opposite way from the other cases.
                            Select Case DecideFaceSide(oface)
                                Case "B"
                                    ' Worked case: if evaluateCircleDia yields 10 for Circle0Dia
                                    ' and 2 for TextHeight, and the text is "ABC", then y =
                                    ' converted(10 × 0.5 + 2 = 7) − 0.00035, and x = −converted(2
                                    ' × 3 × 0.33335 = 2.0001) / 2.
                                    yOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - myFactore * 0.001
                                    xOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                        Len(EmbossText.Text) * myRatio, LengthUnit) / 2.0

                                    isyChange = True
                                    isxChange = True
                                Case "C"
                                    zOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - myFactore * 0.001
                                    xOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                        Len(EmbossText.Text) * myRatio, LengthUnit) / 2.0

                                    iszChange = True
                                    isxChange = True
                                Case "D"
                                    yOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - myFactore * 0.001
                                    zOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                        Len(EmbossText.Text) * myRatio, LengthUnit) / 2.0

                                    isyChange = True
                                    iszChange = True
                                Case "E"
                                    yOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - myFactore * 0.001
                                    zOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                        Len(EmbossText.Text) * myRatio, LengthUnit) / 2.0

                                    isyChange = True
                                    iszChange = True
                                Case "F"
                                    yOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - myFactore * 0.001
                                    xOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                        Len(EmbossText.Text) * myRatio, LengthUnit) / 2.0
                                    isyChange = True
                                    isxChange = True
                                Case Else

                                    zOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) + myFactore * 0.001
                                    xOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                        Len(EmbossText.Text) * myRatio, LengthUnit) / 2.0
                                    iszChange = True
                                    isxChange = True
                            End Select

                            ' The stamp point is the picked point plus the offsets, in internal
                            ' units, with no transform applied.
                            Dim myPoint() As Double = New Double(2) {}
                            myPoint(0) = oPoint.ArrayData(0) + xOffset
                            myPoint(1) = oPoint.ArrayData(1) + yOffset
                            myPoint(2) = oPoint.ArrayData(2) + zOffset


                            ' Only the shifted coordinates are rounded. Each is converted to the
                            ' user length unit, rounded to nDecimalLocation decimals and converted
                            ' back, so the stamp lands on a value the user could type.
                            If isxChange Then
                                myPoint(0) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(myPoint(0), LengthUnit), nDecimalLocation), LengthUnit)
                            End If

                            If isyChange Then
                                myPoint(1) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(myPoint(1), LengthUnit), nDecimalLocation), LengthUnit)
                            End If

                            If iszChange Then
                                myPoint(2) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(myPoint(2), LengthUnit), nDecimalLocation), LengthUnit)
                            End If

                            Dim myNewMathPoint As MathPoint

                            myNewMathPoint = swMathUtil.CreatePoint(myPoint)
                            ' The cut feature is found by name as component ID, "-", and the
                            ' application name, with a fallback to the cavity type when the name
                            ' is blank. For example, ID "P1", an empty name and type "CV" give
                            ' "P1-CV".
                            Dim oTempFet As Object = partDoc.FeatureByName(strComponentFootprintID & "-" & IIf(tmpCavStruc.PortApplicationName.Trim <> "", tmpCavStruc.PortApplicationName.Trim, tmpCavStruc.CavityType))
                            ' CInt rounds the parsed rotation to the nearest integer, with halves
                            ' going to the even value, so 12.5 becomes 12. EmbossText is ByRef, so
                            ' clearing it also clears the caller's reference.
                            objStamping.CreateStampingText(myNewMathPoint, oface, EmbossText.Text, oTempFet, CInt(CDouble(EmbossText.Rotation)), False, Nothing, True, Nothing, 0.00001)
                            objStamping = Nothing
                            EmbossText = Nothing
                            myNewMathPoint = Nothing
                        End If

                    Catch ex As Exception
                    End Try

                    ' Display settings are restored here so that preference 196 can be read and
                    ' changed outside batch mode.
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True

                    ' The current value of toggle 196 is saved and the toggle is turned off. The
                    ' saved value is copied to a field, and isPref196Changed is set so the catch
                    ' block can put the value back if the sketch edits below fail.
                    Dim systemOptionState As Boolean = swApp.GetUserPreferenceToggle(196)

                    swApp.SetUserPreferenceToggle(196, False)
                    savedPref196 = systemOptionState
                    isPref196Changed = True

                    ' Batch mode is entered again for the sketch constraint work that follows.
                    oModelView.SuppressWaitCursorDuringRedraw = False
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    oModelView.EnableGraphicsUpdate = False

                    ' When no feature has the expected name, no constraint is added, and only the
                    ' settings, the preference and the undo object are restored.
                    Dim tempFeat As SolidWorks.Interop.sldworks.Feature = partDoc.FeatureByName(strComponentFootprintID & "-" & IIf(tmpCavStruc.PortApplicationName.Trim <> "", tmpCavStruc.PortApplicationName.Trim, tmpCavStruc.CavityType))
                    If Not tempFeat Is Nothing Then
                        Dim newCavity As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, tempFeat, partDoc, LengthUnit)
                        If newCavity.PrepareCavityForRead Then
                        End If
                        newCavity.Free1 = selectedCavityData.CavityID
                        ' The selected cavity is a member of a footprint but not the footprint
                        ' itself, so the matching point must be looked up in the footprint's
                        ' selection sketch rather than taken as its first point.
                        If selectedCavityData.IsFootPrint And selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                            selectedCavityData.GetFootPrintSelectionSketch(oFPSketch)
                            ' The picked point is moved into the footprint sketch's space so that
                            ' it can be compared with sketch point coordinates. Because oPoint is
                            ' ByRef, the caller's point is replaced as well.
                            oMathTransfrom = oFPSketch.ModelToSketchTransform
                            oPoint = oPoint.MultiplyTransform(oMathTransfrom)
                            oTempColl = oFPSketch.GetSketchPoints
                            ' Each sketch point is compared coordinate by coordinate with
                            ' IsTendsToZero. A match ends the loop by pushing myCounter past
                            ' UBound. If no point matches, oFPSketchPoint is left at the last
                            ' point examined.
                            For myCounter = 0 To UBound(oTempColl)
                                oFPSketchPoint = oTempColl(myCounter)
                                If IsTendsToZero(oPoint.ArrayData(0) - oFPSketchPoint.X) And _
                                    IsTendsToZero(oPoint.ArrayData(1) - oFPSketchPoint.Y) And _
                                    IsTendsToZero(oPoint.ArrayData(2) - oFPSketchPoint.Z) Then
                                    myCounter = UBound(oTempColl) + 1
                                End If
                            Next

                            oMathTransfrom = Nothing

                            ' The new cavity's sketch is opened for editing. Its first point is
                            ' selected, and then the footprint point is added to the selection. A
                            ' coincident relation ties the two together, and InsertSketch2 closes
                            ' the sketch.
                            newCavity.GetCavitySelectionSketch(oCavitySketch)
                            oTempColl = oCavitySketch.GetSketchPoints

                            opSketchPoint = oTempColl(0) 'Point on cutCavity
                            otempFeat = oCavitySketch
                            otempFeat.Select2(False, 0)
                            partDoc.EditSketch()
                            swSelData = swSelMgr.CreateSelectData
                            opSketchPoint.Select4(False, swSelData)
                            oFPSketchPoint.Select4(True, swSelData)
                            'Added for recording macro
                            partDoc.SketchAddConstraints("sgCOINCIDENT")
                            partDoc.InsertSketch2(True)


                        Else
                            ' The selected cavity is standalone or is the footprint itself, so the
                            ' first point of its selection sketch serves as the anchor.
                            selectedCavityData.GetCavitySelectionSketch(oFPSketch)
                            oTempColl = oFPSketch.GetSketchPoints

                            oFPSketchPoint = oTempColl(0) 'Point on Footprint

                            newCavity.GetCavitySelectionSketch(oCavitySketch)
                            oTempColl = oCavitySketch.GetSketchPoints

                            opSketchPoint = oTempColl(0) 'Point on cutCavity
                            otempFeat = oCavitySketch
                            otempFeat.Select2(False, 0)
                            partDoc.EditSketch()
                            swSelData = swSelMgr.CreateSelectData
                            opSketchPoint.Select4(False, swSelData)
                            oFPSketchPoint.Select4(True, swSelData)
                            'Added for recording macro
                            partDoc.SketchAddConstraints("sgCOINCIDENT")
                            partDoc.InsertSketch2(True)
                        End If
                        ' An advanced hole cavity is updated after the sketch change so that its
                        ' own data follows the new relation.
                        If newCavity.IsAdvanceHoleCavity Then
                            newCavity.Update(True)
                        End If
                    End If
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    ' The saved preference value is restored and the flag is cleared before
                    ' rebuilding, so the catch block will not restore it a second time.
                    swApp.SetUserPreferenceToggle(196, systemOptionState)
                    isPref196Changed = False
                    partDoc.EditRebuild3()

                    opSketchPoint = Nothing
                    oFPSketchPoint = Nothing
                    oCavitySketch = Nothing
                    oFPSketch = Nothing
                    swSelData = Nothing
                    ' This closes the undo object opened at the start of this path. Unlike the
                    ' virtual case, the undo list is not cleared, so the step stays undoable.
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                End If
            Else

                ' Merge path. How tmpCavStrucC is filled depends on whether the selected cavity is
                ' a footprint and whether it is an advanced hole.
                If selectedCavityData.IsFootPrint And selectedCavityData.IsAdvanceHoleCavity = False Then

                    ' The selected cavity is the footprint itself. Every item of oFPColl is copied
                    ' unchanged, and the plug takes the footprint's current rotation angle as its
                    ' envelope angle.
                    If selectedCavityData.CavityID = selectedCavityData.FootPrintID Then

                        CopyDataInStructure(orificePlugCavity, tmpCavStruc, False, False)
                        tmpCavStruc.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                        tmpCavStruc.AngleAlpha = dAngleAlpha
                        tmpCavStruc.AngleBeta = dAngleBeta
                        tmpCavStruc.FPEnvelopeAngle = CStr(selectedCavityData.GetFootprintRotationAngle)

                        For myCounter = 1 To oFPColl.Count
                            tmpCavStrucC.Add(oFPColl.item(myCounter), "")
                        Next
                        oFPColl = Nothing

                    Else

                        ' The selected cavity is a footprint member. Every item of oFPColl is
                        ' copied in order, except any item whose application name matches the
                        ' plug's, which is replaced by the plug structure.
                        CopyDataInStructure(orificePlugCavity, tmpCavStruc, False, False)
                        tmpCavStruc.AngleAlpha = dAngleAlpha
                        tmpCavStruc.AngleBeta = dAngleBeta
                        tmpCavStruc.CavityXDim = CavityXDim
                        tmpCavStruc.CavityYDim = CavityYDim
                        tmpCavStruc.IsFootPrint = True
                        For myCounter = 1 To oFPColl.Count

                            If oFPColl.item(myCounter).PortApplicationName = tmpCavStruc.PortApplicationName Then
                                tmpCavStruc.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                                tmpCavStrucC.Add(tmpCavStruc, "")
                            Else
                                tmpCavStrucC.Add(oFPColl.item(myCounter), "")
                            End If

                        Next
                        ' From here on, tmpCavStruc points to the caller's parentCavityStructure.
                        ' The component ID, Free6 and added-operation data written below therefore
                        ' change that ByRef object, not the plug copy.
                        tmpCavStruc = parentCavityStructure
                        oFPColl = Nothing
                    End If
                ElseIf selectedCavityData.IsFootPrint And selectedCavityData.IsAdvanceHoleCavity Then
                    ' Advanced hole footprint: the same replacement is made as for a footprint
                    ' member, and then the parent structure is appended as the last item of the
                    ' collection.
                    CopyDataInStructure(orificePlugCavity, tmpCavStruc, False, False)
                    tmpCavStruc.AngleAlpha = dAngleAlpha
                    tmpCavStruc.AngleBeta = dAngleBeta
                    tmpCavStruc.CavityXDim = CavityXDim
                    tmpCavStruc.CavityYDim = CavityYDim
                    tmpCavStruc.IsFootPrint = True
                    For myCounter = 1 To oFPColl.Count
                        If oFPColl.item(myCounter).PortApplicationName = tmpCavStruc.PortApplicationName Then
                            tmpCavStruc.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                            tmpCavStrucC.Add(tmpCavStruc, "")
                        Else
                            tmpCavStrucC.Add(oFPColl.item(myCounter), "")
                        End If
                    Next
                    tmpCavStrucC.Add(parentCavityStructure, "")
                Else

                    ' Not a footprint: only the plug structure is used, and tmpCavStrucC stays
                    ' empty.
                    CopyDataInStructure(orificePlugCavity, tmpCavStruc, False, False)
                    tmpCavStruc.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                    tmpCavStruc.AngleAlpha = dAngleAlpha
                    tmpCavStruc.AngleBeta = dAngleBeta
                End If

                tmpCavStruc.ComponentID = strComponentFootprintID
                tmpCavStruc.Free6 = orificePlugCavity.Free6

                Dim fpAngle As Double
                ' The footprint rotation is parsed through evaluateCircleDia and is used after
                ' creation to turn non-advanced-hole cavities. A value of 0 means no rotation.
                fpAngle = evaluateCircleDia(tmpStructureToStoreAddedOP.FPEnvelopeAngle)

                Try
                    tmpCavStruc.NoOfAddedOperation = tmpStructureToStoreAddedOP.NoOfAddedOperation
                    ' Up to 12 added operations are copied. A slot whose StepIndex is -1 is
                    ' skipped, so the slot in tmpCavStruc keeps what CopyDataInStructure put
                    ' there.
                    For opCounter As Integer = 1 To 12
                        Dim tmpAddO As VESTCavityStructure980.CCavityStructure.AddedOperation = tmpStructureToStoreAddedOP.GetAddedOperation(opCounter)
                        If tmpAddO.StepIndex <> -1 Then tmpCavStruc.SetAddedOperation(opCounter, tmpAddO)
                    Next

                    If selectedCavityData.IsFootPrint And selectedCavityData.IsAdvanceHoleCavity Then
                        tmpCavStruc.FPEnvelopeAngle = tmpStructureToStoreAddedOP.FPEnvelopeAngle
                    End If

                    Try
                        ' These four fields are copied in their own try, so an error here still
                        ' lets the shared structure be cleared below.
                        tmpCavStruc.IsSunCavity = tmpStructureToStoreAddedOP.IsSunCavity
                        tmpCavStruc.LSCircleNumber = tmpStructureToStoreAddedOP.LSCircleNumber
                        tmpCavStruc.LSDepth = tmpStructureToStoreAddedOP.LSDepth
                        tmpCavStruc.Free3 = tmpStructureToStoreAddedOP.Free3
                    Catch ex As Exception
                    End Try

                    ' The shared structure is cleared once it has been consumed. If an earlier
                    ' step in this try throws, the empty catch skips the clear.
                    tmpStructureToStoreAddedOP = Nothing
                Catch ex As Exception

                End Try

                ' Net names from NetNameColl are written onto the highest-numbered ports. For a
                ' footprint member they go onto the collection item whose application name matches
                ' the selected cavity; otherwise they go onto tmpCavStruc itself.
                If Not tmpCavStruc Is Nothing And Not NetNameColl Is Nothing Then
                    If selectedCavityData.IsFootPrint And selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                        For myCounter = 1 To tmpCavStrucC.Count
                            If (tmpCavStrucC.item(myCounter).PortApplicationName = selectedCavityData.PortApplicationName) Then
                                If tmpCavStrucC.item(myCounter).NumberofPorts = 0 Then
                                    tmpCavStrucC.item(myCounter).SetPortNetName(1, NetNameColl.Item(1))
                                Else
                                    Dim TmpNumOfNetName As Integer = NetNameColl.Count
                                    ' Counting down from the last port: with 4 ports and 2 names,
                                    ' port 4 gets name 2 and port 3 gets name 1. With 3 ports and
                                    ' 5 names, ports 3, 2 and 1 get names 5, 4 and 3, and the mCtr
                                    ' > 0 guard skips counts 0 and -1.
                                    For mCtr As Integer = tmpCavStrucC.item(myCounter).NumberofPorts To tmpCavStrucC.item(myCounter).NumberofPorts - NetNameColl.Count + 1 Step -1
                                        If mCtr > 0 Then
                                            tmpCavStrucC.item(myCounter).SetPortNetName(mCtr, NetNameColl.Item(TmpNumOfNetName))
                                            TmpNumOfNetName -= 1
                                        End If
                                    Next
                                End If
                                Exit For
                            End If
                        Next
                    Else
                        ' A cavity with zero ports still gets the first name, set on port 1.
                        If tmpCavStruc.NumberofPorts = 0 Then
                            tmpCavStruc.SetPortNetName(1, NetNameColl.Item(1))
                        Else
                            Dim TmpNumOfNetName As Integer = NetNameColl.Count
                            For myCounter = tmpCavStruc.NumberofPorts To tmpCavStruc.NumberofPorts - NetNameColl.Count + 1 Step -1
                                If myCounter > 0 Then
                                    tmpCavStruc.SetPortNetName(myCounter, NetNameColl.Item(TmpNumOfNetName))
                                    TmpNumOfNetName -= 1
                                End If
                            Next
                        End If
                    End If
                End If

                ' One undo object and batch mode cover the whole merged insertion, including the
                ' virtual early return.
                partDoc.Extension.StartRecordingUndoObject()
                isUndoRecording = True
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False

                '***********************Start Insert Orificeplug in Virtual Cavity**********************
                'Insert Cavity in Virtual part
                If selectedCavityData.IsVirtual Then
                    ' A footprint's siblings are handed to VirtualFootprint as a 0-based array.
                    ' Each sibling is stamped with the selected footprint ID and passed through
                    ' changePortInformation first, and the array grows by one slot per item.
                    Dim arrCavStruc() As VESTCavityStructure980.CCavityStructure = Nothing
                    If Not tmpCavStrucC Is Nothing And tmpCavStruc.IsFootPrint Then
                        For cavCounter As Integer = 1 To tmpCavStrucC.Count
                            Dim tmpCav As New VESTCavityStructure980.CCavityStructure
                            tmpCav = tmpCavStrucC.item(cavCounter)
                            tmpCav.FootPrintID = selectedCavityData.FootPrintID
                            ReDim Preserve arrCavStruc(cavCounter - 1)
                            changePortInformation(tmpCav)
                            arrCavStruc(cavCounter - 1) = tmpCav
                        Next
                    End If

                    '''''''''''''''''''INSERT FEATURE PART
                    tmpCavStruc.ComponentID = strComponentFootprintID
                    tmpCavStruc.FootPrintID = selectedCavityData.FootPrintID
                    If Not tmpCavStruc.IsFootPrint Then
                        ' A plug that is not part of a footprint is always named with application
                        ' name "CV", in both the virtual and the solid branches.
                        tmpCavStruc.PortApplicationName = "CV"
                    End If
                    Dim vFP1 As New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, LengthUnit, _
                                                                           tmpCavStruc, arrCavStruc)
                    vFP1.ComponetID = strComponentFootprintID
                    ' Unlike the non-merge virtual insert, the footprint envelope angle is passed
                    ' as the rotation.
                    vFP1.InsertCavity(oface, oPoint, evaluateCircleDia(tmpCavStruc.FPEnvelopeAngle), True, True)

                    'To Unsupress other Parts in case of virtual mode
                    Try
                        ' Sibling features whose Free7 reads "false" in any letter case, and which
                        ' are not already suppressed, go through
                        ' SupressUnSupressBodiesUsingParent. The fourth argument is True only for
                        ' the first item. Each item has its own try, so one failure does not stop
                        ' the rest.
                        For lCounter As Short = 1 To tmpCavStrucC.Count
                            Try
                                If tmpCavStrucC.item(lCounter).Free7.ToUpperInvariant() = "FALSE".ToUpperInvariant Then
                                    If partDoc.FeatureByName(strComponentFootprintID & "-" & tmpCavStrucC.item(lCounter).PortApplicationName).IsSuppressed = False Then
                                        layoutVariables.SupressUnSupressBodiesUsingParent(partDoc.FeatureByName(strComponentFootprintID & "-" & tmpCavStrucC.item(lCounter).PortApplicationName), partDoc, True, IIf(lCounter <> 1, False, True), True)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try
                    '*******************************************************************************


                    ''''''''''''''''INSERT EMBOSS FEATURE PART
                    Try
                        ' Here the stamp uses the oPoint and oface parameters. A failed stamp is
                        ' ignored.
                        Call CreateStampingInVirtualMode(tmpCavStruc, oPoint, oface, EmbossText)
                    Catch ex As Exception
                    End Try

                    '************************************************************************
                    ' Set Attiribute of formal reference to trunk cavity
                    Dim vFP As SolidWorks.Interop.sldworks.Feature = vFP1.GetFeature
                    SetVirtualCavAttribute(swApp, partDoc, vFP, "VirtualParentFeatureID", selectedCavityData.swFeature.GetID())

                    'Update parent cavity with child (formal cavity) information
                    vFP1.UpdateChildInfoInParent(selectedCavityData.swFeature.GetID(), vFP.GetID())
                    vFP1 = Nothing

                    If Not tmpCavStrucC Is Nothing And tmpCavStruc.IsFootPrint Then
                        For cavCounter As Integer = 1 To tmpCavStrucC.Count
                            Dim tmpCav As New VESTCavityStructure980.CCavityStructure
                            tmpCav = tmpCavStrucC.item(cavCounter)
                        Next
                    End If

                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True

                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                    ' As in the non-merge virtual case, the undo list is cleared right after the
                    ' object is recorded. The method then returns, skipping the solid-part steps
                    ' below.
                    partDoc.ClearUndoList()
                    tmpCavStruc = Nothing
                    tmpCavStrucC = Nothing
                    Exit Sub
                End If
                '************************************************************************
                '*********************INSERT FEATURE IN NON VIR.PART
                If Not tmpCavStruc.IsFootPrint Then
                    tmpCavStruc.PortApplicationName = "CV"
                End If
                ' Solid-part insertion mirrors the non-merge version checks, with one extra branch
                ' that redefines an existing advanced hole instead of creating a new cavity.
                CreateAxisPlanes()
                Dim isOrificeByRevolve As Boolean = False
                If tmpCavStruc.AngleBeta > 0 Then
                    isOrificeByRevolve = True
                End If
                Dim isCutByRevolveHole As Boolean = False
                IsOffsetHole = False
                If CavityVersion > "5.0" Then
                    If isOrificeByRevolve And Not tmpCavStruc.IsFootPrint Then
                        If Not CreateCavityFromStructureData(oface, oPoint, tmpCavStruc, strComponentFootprintID, _
                                                             "Att" & CStr(strComponentFootprintID) & "-" & tmpCavStruc.PortApplicationName, tmpCavStrucC, False, Nothing, "", False) Then
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            oModelView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                            tmpCavStruc = Nothing
                            tmpCavStrucC = Nothing
                            Exit Sub
                        End If
                    ElseIf selectedCavityData.IsAdvanceHoleCavity Then
                        Dim isRedefined As Boolean = False
                        Dim aaFeature As SolidWorks.Interop.sldworks.Feature = Nothing
                        aaFeature = partDoc.FeatureByName(Trim(selectedCavityData.ComponentID & "-" & selectedCavityData.PortApplicationName))
                        Dim oAdvancedHoleData As SolidWorks.Interop.sldworks.AdvancedHoleFeatureData = aaFeature.GetDefinition
                        ' AccessSelections must come before the definition is changed.
                        ' ModifyDefinition applies the change and ends that access when it succeeds.
                        oAdvancedHoleData.AccessSelections(partDoc, Nothing)
                        ' EditCreateCavityWithParamHole fills the element array from the plug
                        ' structure, and the array replaces the hole's near-side elements.
                        Dim oAdancedHoleElement() As SolidWorks.Interop.sldworks.AdvancedHoleElementData = Nothing
                        Call EditCreateCavityWithParamHole(tmpCavStruc, True, oAdancedHoleElement)
                        oAdvancedHoleData.SetNearSideElements(oAdancedHoleElement)

                        ' If ModifyDefinition fails, selection access is released explicitly,
                        ' because only a successful modification ends it. The settings and the
                        ' undo object are then restored before returning.
                        If aaFeature.ModifyDefinition(oAdvancedHoleData, partDoc, Nothing) Then
                            isRedefined = True
                        Else
                            oAdvancedHoleData.ReleaseSelectionAccess()
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            oModelView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                            tmpCavStruc = Nothing
                            tmpCavStrucC = Nothing
                            Exit Sub
                        End If

                        ' After the redefinition, each cavity in the part that belongs to the same
                        ' footprint, and whose type is not "BH", has its stored structure
                        ' attribute rewritten.
                        If selectedCavityData.IsFootPrint Then
                            Dim newLayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                            Dim allCavity As Collection = newLayoutVariables.GetAllCavityDataCollection(swApp, partDoc, CType(-1, SolidWorks.Interop.swconst.swLengthUnit_e))
                            Dim tmpAllCavityData As VESTReadCavityData980.Extensions.classes.CavityData
                            Dim tmpCavStrucData As VESTCavityStructure980.CCavityStructure
                            ' For each cavity, a structure in tmpCavStrucC with the same CavityID,
                            ' ignoring case, is looked for. If none is found, tmpCavStrucData is
                            ' left as Nothing.
                            For Each tmpAllCavityData In allCavity
                                For ctr1 As Integer = 1 To tmpCavStrucC.Count
                                    tmpCavStrucData = New VESTCavityStructure980.CCavityStructure
                                    tmpCavStrucData = tmpCavStrucC.item(ctr1)
                                    If tmpAllCavityData.CavityID.ToUpperInvariant = tmpCavStrucData.CavityID.ToUpperInvariant Then
                                        Exit For
                                    End If
                                    tmpCavStrucData = Nothing
                                Next
                                Try
                                    ' A matched cavity gets its own structure string written on
                                    ' its feature. A same-footprint cavity with no match leads to
                                    ' tmpCavStruc's string being written on the redefined hole
                                    ' feature instead. Errors for a single cavity are ignored.
                                    If tmpAllCavityData.FootPrintID.ToUpperInvariant = selectedCavityData.FootPrintID.ToUpperInvariant And tmpAllCavityData.IsFootPrint And Not tmpCavStrucData Is Nothing And tmpAllCavityData.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant Then
                                        tmpAllCavityData.ComponentID = strComponentFootprintID
                                        tmpCavStrucData.FootPrintID = selectedCavityData.FootPrintID
                                        SetVirtualCavAttribute(swApp, partDoc, tmpAllCavityData.swFeature, "FeatureCavityStructure", tmpCavStrucData.GetString)
                                    ElseIf tmpAllCavityData.FootPrintID.ToUpperInvariant = selectedCavityData.FootPrintID.ToUpperInvariant And tmpAllCavityData.IsFootPrint And tmpAllCavityData.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant Then
                                        tmpAllCavityData.ComponentID = strComponentFootprintID
                                        tmpCavStruc.FootPrintID = selectedCavityData.FootPrintID
                                        SetVirtualCavAttribute(swApp, partDoc, aaFeature, "FeatureCavityStructure", tmpCavStruc.GetString)
                                    End If

                                Catch ex As Exception
                                End Try

                            Next
                        Else
                            ' Standalone advanced hole: the feature is renamed to component ID
                            ' plus "-" plus the application name, marked as type "CV" with the new
                            ' component ID, and given the plug structure as its attribute.
                            selectedCavityData.ComponentID = strComponentFootprintID
                            aaFeature.Name = strComponentFootprintID & "-" & tmpCavStruc.PortApplicationName
                            Dim nFpFoature As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, aaFeature, partDoc, SolidWorks.Interop.swconst.swLengthUnit_e.swMETER)
                            nFpFoature.CavityType = "CV"
                            nFpFoature.ComponentID = strComponentFootprintID
                            nFpFoature.Update(True)
                            nFpFoature = Nothing
                            SetVirtualCavAttribute(swApp, partDoc, aaFeature, "FeatureCavityStructure", tmpCavStruc.GetString)
                        End If

                    Else
                        ' Any other footprint, or a cavity without revolution, is built by the
                        ' hole-based routine, with IsOffsetHole false.
                        IsOffsetHole = False
                        If Not CreateCavityFromStructureDataHole(oface, oPoint, tmpCavStruc, strComponentFootprintID, "Att" & CStr(strComponentFootprintID) & "-" & tmpCavStruc.PortApplicationName, tmpCavStrucC, False, Nothing, "", False, False) Then
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            oModelView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                            tmpCavStruc = Nothing
                            tmpCavStrucC = Nothing
                            Exit Sub
                        End If
                    End If
                ElseIf CavityVersion > "2.0" Then
                    If Not CreateCavityFromStructureData(oface, oPoint, tmpCavStruc, strComponentFootprintID, "Att" & CStr(strComponentFootprintID) & "-" & tmpCavStruc.PortApplicationName, tmpCavStrucC, False, Nothing, "", False) Then
                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                        tmpCavStruc = Nothing
                        tmpCavStrucC = Nothing
                        Exit Sub
                    End If
                End If

                'Stamping
                Try
                    ' Merge-path stamping differs from the non-merge version in three ways: it
                    ' uses the plug's Circle0Dia, a margin of 0.00075 and a width ratio of 0.6667,
                    ' and most of its offsets point the opposite way.
                    If EmbossText IsNot Nothing Then
                        oModelView.EnableGraphicsUpdate = False

                        Dim objStamping As New VESTEmbossText980.Stamping(swApp, partDoc, partDoc, LengthUnit)

                        objStamping.StampingTextSize = EmbossText.TextHeight
                        objStamping.StampingTextFontName = IIf(EmbossText.Font <> String.Empty, EmbossText.Font, "Arial")
                        objStamping.TxtRotation = CDouble(EmbossText.Rotation).ToString

                        Dim xOffset As Double = 0.0, yOffset As Double = 0.0, zOffset As Double = 0.0
                        Dim isxChange As Boolean = False
                        Dim isyChange As Boolean = False
                        Dim iszChange As Boolean = False
                        Select Case DecideFaceSide(oface)
                            Case "B"
                                ' Worked case: with evaluateCircleDia yielding 10 and 2 and the
                                ' text "ABC", y = −converted(7) − 0.00075, and x = −converted(2 ×
                                ' 3 × 0.6667 = 4.0002) / 2.
                                yOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(tmpCavStruc.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                                xOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                    Len(EmbossText.Text) * 0.6667, LengthUnit) / 2.0

                                isyChange = True
                                isxChange = True
                            Case "C"
                                zOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(tmpCavStruc.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                                xOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                    Len(EmbossText.Text) * 0.6667, LengthUnit) / 2.0

                                iszChange = True
                                isxChange = True
                            Case "D"
                                yOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(tmpCavStruc.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                                zOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                    Len(EmbossText.Text) * 0.6667, LengthUnit) / 2.0

                                isyChange = True
                                iszChange = True
                            Case "E"
                                yOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(tmpCavStruc.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                                zOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                                    Len(EmbossText.Text) * 0.6667, LengthUnit) / 2.0

                                isyChange = True
                                iszChange = True
                            Case "F"
                                yOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(tmpCavStruc.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                                xOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                Len(EmbossText.Text) * 0.6667, LengthUnit) / 2.0
                                isyChange = True
                                isxChange = True
                            Case Else
                                zOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(tmpCavStruc.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) + 0.00075
                                xOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * _
                                    Len(EmbossText.Text) * 0.6667, LengthUnit) / 2.0
                                iszChange = True
                                isxChange = True
                        End Select
                        Dim myPoint() As Double = New Double(2) {}

                        myPoint(0) = oPoint.ArrayData(0) + xOffset
                        myPoint(1) = oPoint.ArrayData(1) + yOffset
                        myPoint(2) = oPoint.ArrayData(2) + zOffset

                        If isxChange Then
                            myPoint(0) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(myPoint(0), LengthUnit), nDecimalLocation), LengthUnit)
                        End If
                        If isyChange Then
                            myPoint(1) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(myPoint(1), LengthUnit), nDecimalLocation), LengthUnit)
                        End If
                        If iszChange Then
                            myPoint(2) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(myPoint(2), LengthUnit), nDecimalLocation), LengthUnit)
                        End If

                        Dim myNewMathPoint As MathPoint
                        myNewMathPoint = swMathUtil.CreatePoint(myPoint)

                        ' The feature name has no cavity-type fallback here. A non-footprint plug
                        ' already has application name "CV" at this point.
                        Dim oTempFet As Object = partDoc.FeatureByName(strComponentFootprintID & "-" & tmpCavStruc.PortApplicationName)
                        objStamping.CreateStampingText(myNewMathPoint, oface, EmbossText.Text, oTempFet, CInt(CDouble(EmbossText.Rotation)), False, Nothing, True, Nothing, 0.00001)
                        objStamping = Nothing
                        EmbossText = Nothing
                        myNewMathPoint = Nothing
                    End If

                Catch ex As Exception
                End Try


                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True

                ' The created feature is read back under its expected name. It is used for
                ' footprint rotation and for coloring.
                Dim oFeat As SolidWorks.Interop.sldworks.Feature = partDoc.FeatureByName(strComponentFootprintID & "-" & tmpCavStruc.PortApplicationName)
                Dim newCavity As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oFeat, partDoc, LengthUnit)
                If newCavity.PrepareCavityForRead Then
                End If

                ' Resetting rotation angle
                If Not selectedCavityData.IsAdvanceHoleCavity Then
                    If Not fpAngle = 0 Then
                        RotateFootprintByAngle(swApp, partDoc, oFeat, fpAngle)
                    End If
                End If
                ' The part is rebuilt before coloring. Coloring then runs in batch mode, and an
                ' error while coloring is ignored.
                partDoc.EditRebuild3()
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False

                Dim oColor As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                Try
                    oColor.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True)
                Catch ex As Exception
                    oColor = Nothing
                End Try
                oColor = Nothing
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True

                ' This closes the undo object opened for the merge path. The undo list is left
                ' intact.
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
            End If

            ' These references are released on the normal exit of either path.
            tmpCavStruc = Nothing
            tmpCavStrucC = Nothing
            opSketchPoint = Nothing
            oFPSketchPoint = Nothing
            oCavitySketch = Nothing
            oFPSketch = Nothing
            oMathTransfrom = Nothing

        Catch ex As Exception
            ' The error text is shown first. The undo object is closed and the display settings
            ' are restored only when recording had begun, and preference 196 is restored only when
            ' its temporary value is still in place.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "MDTools")
            If isUndoRecording Then
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
            End If
            If isPref196Changed Then
                swApp.SetUserPreferenceToggle(196, savedPref196)
            End If
        End Try

    End Sub
End Class
