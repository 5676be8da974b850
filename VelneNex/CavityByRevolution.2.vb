' Inserts one cavity into the active SolidWorks part at a preselected face and point, then adds
' its follow-up features. InsertCavity first copies pending depth, diameter and net-name overrides
' from shared fields onto the cavity structure. It then locks the part, opens an undo record,
' freezes the feature tree and graphics, and picks a creation routine by CavityVersion. After
' creation it finds the new feature by name, runs the feature-error handling and hole-wizard
' recolouring, adds mandatory O-rings, undercuts, an envelope and optional embossed text, and
' finally restores the UI state and closes the undo record. The face, point, part, view and
' browser it uses are fields that must be set before the call.
Imports SolidWorks.Interop.sldworks
Imports MDTools
Imports VestLocalization
Imports VESTCavityObjects980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTDatabaseUtility980
Imports VESTMDToolsSettings980
Imports TeltaTo980
Imports VESTColorCavity980
Imports VESTEmbossText980
Imports VESTCavityStructure980
Imports CavityXSectionControl980
Imports VESTDRC980
Imports VESTCavityBrowser980
Imports SolidWorks.Interop.swconst
Imports VESTVirtualFeature980
Imports VESTAssyEnvelope980
Imports VESTLockCheck980
Imports VESTORingGroove980

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Returns True on every exit, including when no face or point is selected and when creation
    ''' fails. It also writes the port name fields, strComponentFootprintID, strCavName and Attname,
    ''' which the class's other members read.
    ''' </summary>
    Friend Function InsertCavity(ByRef oCavityStruct As CCavityStructure, ByRef oFootPrintStructure As CCavityStructs, ByRef strCavityName As String, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, Optional ByVal EmbossText As VESTManifold980.EmbossText = Nothing) As Boolean

        ' Any failing call is skipped and execution carries on, so the restore and cleanup steps
        ' at the end still run after an earlier API call has failed.
        On Error Resume Next

        ' The twelve port name and net-name fields are blanked at the start of each insertion so
        ' no value from a previously inserted cavity remains in them.
        strP1Name = ""
        strP1NetName = ""
        strP2Name = ""
        strP2NetName = ""
        strP3Name = ""
        strP3NetName = ""
        strP4Name = ""
        strP4NetName = ""
        strP5Name = ""
        strP5Netname = ""
        strP6Name = ""
        strP6NetName = ""

        ' The component ID is later combined with PortApplicationName to build the attribute name
        ' and the name the created feature is looked up by.
        strComponentFootprintID = oCavityStruct.ComponentID
        strCavName = strCavityName

        Dim oCavFM As FeatureManager
        Dim oSelFeat As Feature
        Dim mathArray(2) As Double
        Dim blnCreateCavity As Boolean = False

        ' The depth override goes to Circle0 when neither Circle1Dia nor Circle12Dia is set, or to
        ' Circle12 when Circle12Dia is set. If only Circle1Dia is set, nothing changes. For
        ' example, NewCavityDepth 10 with both strings empty sets Circle0Depth to 10 and
        ' Circle0Dia to NewCavityDia.
        If NewCavityDepth > 0 Then
            '-1 is checked when depth is not specified
            If oCavityStruct.Circle1Dia = "" And oCavityStruct.Circle12Dia = "" Then
                oCavityStruct.Circle0Depth = NewCavityDepth
                oCavityStruct.Circle0Dia = NewCavityDia
            ElseIf oCavityStruct.Circle12Dia <> "" Then
                oCavityStruct.Circle12Depth = NewCavityDepth
                oCavityStruct.Circle12Dia = NewCavityDia
            End If
        End If

        ' Type names are compared case-insensitively. DH and PORT cavities get the net name on
        ' port 1 only. CV cavities get it on every port whose diameter evaluates to 0 but whose
        ' depth does not. Any other type is left unchanged.
        If NewCavityNetname <> "" Then
            If oCavityStruct.CavityType.ToUpperInvariant = "DH" Then
                oCavityStruct.Port1NetName = NewCavityNetname
            ElseIf oCavityStruct.CavityType.ToUpperInvariant = "PORT" Then
                oCavityStruct.Port1NetName = NewCavityNetname
            ElseIf oCavityStruct.CavityType.ToUpperInvariant = "CV" Then
                If (evaluateCircleDia(oCavityStruct.Port1Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port1Depth) <> 0) Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                End If
                If (evaluateCircleDia(oCavityStruct.Port2Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port2Depth) <> 0) Then
                    oCavityStruct.Port2NetName = NewCavityNetname
                End If
                If (evaluateCircleDia(oCavityStruct.Port3Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port3Depth) <> 0) Then
                    oCavityStruct.Port3NetName = NewCavityNetname
                End If
                If (evaluateCircleDia(oCavityStruct.Port4Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port4Depth) <> 0) Then
                    oCavityStruct.Port4NetName = NewCavityNetname
                End If
                If (evaluateCircleDia(oCavityStruct.Port5Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port5Depth) <> 0) Then
                    oCavityStruct.Port5NetName = NewCavityNetname
                End If
                If (evaluateCircleDia(oCavityStruct.Port6Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port6Depth) <> 0) Then
                    oCavityStruct.Port6NetName = NewCavityNetname
                End If
            End If

        End If

        ' The two calls differ only in the fifth flag, which is True for PORT cavities alone.
        If UCaseN(oCavityStruct.CavityType) = "PORT" Then
            DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.ChangeAddedCavity, False, True, False, False, False, False, False, False)
        Else
            DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.ChangeAddedCavity, False, False, False, False, False, False, False, False)
        End If

        Dim j As Integer
        ' The collection is indexed from 1, and an empty footprint collection skips the loop.
        For j = 1 To oFootPrintStructure.Count()
            oFootPrintStructure(j).CavityName = oCavityStruct.CavityName
        Next

        ' Both checks come before the part is locked and the undo record is opened, so these early
        ' exits leave nothing to restore. A missing face returns silently, while a missing point
        ' also shows a message.
        Dim oInsertFace As Face2
        oInsertFace = oFaceToInsert
        Dim oPoint As MathPoint = oPointToInsert
        If oInsertFace Is Nothing Then
            InsertCavity = True
            Exit Function
        End If
        If oPoint Is Nothing Then
            MsgBox(resManager.GetString("NoPointSelected"), vbCritical, "MDTools")
            InsertCavity = True
            Exit Function
        End If


        ' Everything switched on or off from here to DoEvents is reversed on both exit paths
        ' below. Any new early exit after this point must do the same, or the part stays locked
        ' and the tree and graphics stay frozen.
        partDoc.Lock()
        oCavFM = partDoc.FeatureManager

        partDoc.Extension.StartRecordingUndoObject()

        oModelView.SuppressWaitCursorDuringRedraw = False

        oCavFM.EnableFeatureTree = False
        oCavFM.EnableFeatureTreeWindow = False
        oModelView.EnableGraphicsUpdate = False

        ' New entities go straight into the model database without being displayed while the
        ' cavity is built. The final block switches both settings back.
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)
        If Not objMDToolsBrowser Is Nothing Then
            objMDToolsBrowser.differUpdate = True
        End If
        System.Windows.Forms.Application.DoEvents()
        'Need to add important Axis Planes. DRC Tests uses the planes to identify the asymmetry in the assembly
        Call CreateAxisPlanes()
        System.Windows.Forms.Application.DoEvents()
        ' Same ID-dash-application pattern as the feature name looked up after creation.
        Attname = "Att" & strComponentFootprintID & "-" & oCavityStruct.PortApplicationName
        System.Windows.Forms.Application.DoEvents()
        ' CavityVersion is compared as a string, character by character. For example, "6.0" takes
        ' the first branch and "3.0" the second, while "2.0" or lower creates nothing, so
        ' blnCreateCavity stays False. Above 5.0, a non-footprint cavity with a positive AngleBeta
        ' uses CreateCavityFromStructureData, and all others use the Hole variant.
        If CavityVersion > "5.0" Then
            If oCavityStruct.AngleBeta > 0 And Not oCavityStruct.IsFootPrint Then
                blnCreateCavity = CreateCavityFromStructureData(oInsertFace, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFootPrintStructure, False, Nothing, "", False)
            Else
                blnCreateCavity = CreateCavityFromStructureDataHole(oInsertFace, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFootPrintStructure, False, Nothing, "", False, False)
            End If
        ElseIf CavityVersion > "2.0" Then
            blnCreateCavity = CreateCavityFromStructureData(oInsertFace, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFootPrintStructure, False, Nothing, "", False)
        End If

        ' Creation failed: the UI and document state set above is restored, the undo record is
        ' closed and the browser is refreshed, without any of the follow-up features.
        If blnCreateCavity = False Then
            InsertCavity = True
            oCavFM.EnableFeatureTree = True
            oCavFM.EnableFeatureTreeWindow = True
            oModelView.EnableGraphicsUpdate = True
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)
            oModelView.SuppressWaitCursorDuringRedraw = True
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertCavity"))
            partDoc.UnLock()
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.differUpdate = False
            End If
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.UpdateBrowser()
            End If
            Exit Function
        End If

        Dim oCavFeat As Object
        Dim boolTest As Boolean = False
        ' The feature is first sought by "<ComponentID>-<PortApplicationName>", then by the
        ' component ID alone. The part is handled as Object for a late-bound call.
        oCavFeat = CType(partDoc, Object).FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)

        If oCavFeat Is Nothing Then
            oCavFeat = CType(partDoc, Object).FeatureByName(strComponentFootprintID)
        End If
        oCavityStruct.ComponentID = strComponentFootprintID

        ' If the found feature reports an error code, it is passed to
        ' ShiftCavityCenterOrIncreaseiaToResolveFeatureError. Otherwise LayoutVariables is asked
        ' for a failed feature in the block, and that one is handled instead.
        If Not (oCavFeat Is Nothing) Then
            Dim oLayVar As New LayoutVariables(swApp, partDoc)
            Dim oColoring As Coloring
            If oCavFeat.GetErrorCode() <> 0 Then
                oSelFeat = oCavFeat
                Dim oCavData As New CavityData(swApp, oSelFeat, partDoc, LengthUnit)
                oCavFeat = oSelFeat
                oLayVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavFeat, oCavFeat.Name, False)

                Dim oCavityFeature As Feature = swApp.ActiveDoc.FeatureByName(oCavData.swFeature.Name)
                ' boolTest becomes True for any feature that is not an AdvHoleWzd type, and only
                ' hole-wizard features are recoloured afterwards.
                If oCavityFeature.GetTypeName().Trim().ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant Then
                    boolTest = True
                End If
                oCavityFeature = Nothing

                If boolTest = False Then
                    oColoring = New Coloring(swApp, partDoc, LengthUnit)
                    Dim oQueryOver As SortedList(Of String, String)
                    Dim oQueryOut As SortedList(Of String, String)
                    ' The colouring result is ignored, and the two query lists are passed
                    ' uninitialised.
                    If oColoring.ColorCavityWithCavityObject(oCavFeat, "", oQueryOver, oQueryOut, True) = True Then
                    End If
                End If
            Else
                Dim boolHasAdvDimBKFailed As Boolean

                ' Only a non-empty returned name leads to a lookup. The boolHasAdvDimBKFailed
                ' value is passed on to the handling call unchanged.
                Dim strFeatureFailedInBlock = oLayVar.GetFeatureFailedInBlock(swApp, partDoc, boolHasAdvDimBKFailed)

                Dim oFeat As Object
                If Not strFeatureFailedInBlock Is Nothing And Not strFeatureFailedInBlock = "" Then

                    oFeat = CType(partDoc, Object).FeatureByName(strFeatureFailedInBlock)

                    Dim oCavData As New CavityData(swApp, oFeat, partDoc, LengthUnit)
                    oLayVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oFeat, strFeatureFailedInBlock, boolHasAdvDimBKFailed)

                    Dim oCavityFeature As Feature = swApp.ActiveDoc.FeatureByName(oCavData.swFeature.Name)
                    If oCavityFeature.GetTypeName().Trim().ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant Then
                        boolTest = True
                    End If
                    oCavityFeature = Nothing

                    If boolTest = False Then
                        oColoring = New Coloring(swApp, partDoc, LengthUnit)
                        Dim oQueryOver As SortedList(Of String, String)
                        Dim oQueryOut As SortedList(Of String, String)
                        If oColoring.ColorCavityWithCavityObject(oFeat, "", oQueryOut, oQueryOver, True) = True Then
                        End If
                    End If

                End If

                oFeat = Nothing

            End If
            oColoring = Nothing
            oLayVar = Nothing
        End If

        System.Windows.Forms.Application.DoEvents()

        ' O-ring first, then undercut, both after feature-error handling so they see the final
        ' cavity feature.
        Call InsertMandatoryORingIfExistForCavity(oCavityStruct, oFootPrintStructure)

        Call InsertMandatoryUnderCutIfExistForCavity(oCavityStruct, oFootPrintStructure)

        ' An envelope is made for a non-footprint cavity, or for the footprint entry whose
        ' CavityID equals FootPrintID ignoring case. It is skipped for BH types unless the entry
        ' is a footprint, and whenever Free9 is empty. A Nothing Free9 is normalised to empty
        ' first so the comparison cannot fail.
        If oCavityStruct.IsFootPrint = False Or oCavityStruct.CavityID.ToLowerInvariant = oCavityStruct.FootPrintID.ToLowerInvariant Then
            If oCavityStruct.CavityType.ToLowerInvariant <> "BH".ToLowerInvariant Or oCavityStruct.IsFootPrint = True Then
                If oCavityStruct.Free9 Is Nothing Then oCavityStruct.Free9 = String.Empty
                If oCavityStruct.Free9 <> String.Empty Then
                    Dim oEnve As New VESTAssyEnvelope980.CreateEnvelope(swApp, partDoc, LengthUnit)

                    oEnve.CreateEnvelope(oCavFeat, oCavityStruct.Free9, False, True)

                    oEnve = Nothing
                End If
            End If
        End If


        ' Looked up again with the same two names so the stamping below gets the feature as it
        ' stands after the O-ring, undercut and envelope steps.
        oCavFeat = CType(partDoc, Object).FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)

        If oCavFeat Is Nothing Then
            oCavFeat = CType(partDoc, Object).FeatureByName(strComponentFootprintID)

        End If


        If EmbossText IsNot Nothing Then
            oModelView.EnableGraphicsUpdate = False
            Dim oStamping As VESTEmbossText980.Stamping = New VESTEmbossText980.Stamping(swApp, partDoc, partDoc, LengthUnit)

            oStamping.StampingTextSize = EmbossText.TextHeight
            ' The font falls back to Arial when none is given. The rotation is stored as text.
            oStamping.StampingTextFontName = IIf(EmbossText.Font <> String.Empty, EmbossText.Font, "Arial")
            oStamping.TxtRotation = CDouble(EmbossText.Rotation).ToString


            Dim dYOffset As Double = 0
            Dim dXOffset As Double = 0
            Dim dZOffset As Double = 0

            Dim reverseX As Boolean = False
            Dim reverseY As Boolean = False
            Dim reverseZ As Boolean = False

            ' DecideFaceSide picks the two offset axes and their signs. The radial offset is half
            ' Circle0Dia plus the text height, converted to internal units, plus 0.00075. The
            ' lateral offset is height times character count times 0.6667, halved. For example,
            ' diameter 10, height 2 and text "P1" give 7 for the radial offset and 1.3334 for the
            ' lateral one, before conversion.
            Select Case DecideFaceSide(oInsertFace)
                Case "B"
                    dYOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dXOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    reverseY = True
                    reverseX = True


                Case "C"
                    dZOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dXOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    reverseZ = True
                    reverseX = True

                Case "D"
                    'Reverse Y and Z
                    dYOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    ' Face D offsets the text along negative Z rather than X, and face E uses
                    ' positive Z.
                    dZOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2

                    reverseY = True
                    reverseZ = True
                Case "E"
                    dYOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dZOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    reverseY = True
                    reverseZ = True
                Case "F"
                    dYOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dXOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    reverseY = True
                    reverseX = True
                Case Else
                    ' For any other side letter, the radial offset is positive along Z.
                    dZOffset = utility.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) + 0.00075
                    dXOffset = -utility.ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    reverseZ = True
                    reverseX = True
            End Select

            ' The offsets are added to the original insertion point's coordinates.
            mathArray(0) = oPointToInsert.ArrayData(0) + dXOffset
            mathArray(1) = oPointToInsert.ArrayData(1) + dYOffset
            mathArray(2) = oPointToInsert.ArrayData(2) + dZOffset

            'Round of value since Coordinates can not be set to more than 5 decimal appropriately()
            If reverseX Then
                mathArray(0) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(mathArray(0), LengthUnit), nDecimalLocation), LengthUnit)
            End If
            If reverseY Then
                mathArray(1) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(mathArray(1), LengthUnit), nDecimalLocation), LengthUnit)
            End If
            If reverseZ Then
                mathArray(2) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(mathArray(2), LengthUnit), nDecimalLocation), LengthUnit)
            End If

            Dim pt As MathPoint = swMathUtil.CreatePoint(mathArray)
            ' The rotation is rounded to an integer by CInt, which rounds halves to even. The last
            ' argument is passed as 0.00001.
            oStamping.CreateStampingText(pt, oInsertFace, EmbossText.Text, oCavFeat, CInt(CDouble(EmbossText.Rotation)), False, Nothing, True, Nothing, 0.00001)
            oStamping = Nothing
            EmbossText = Nothing
            pt = Nothing
        End If

        ' Normal exit: this restores everything set before creation and also makes the status bar
        ' visible, which the failure path does not do.
        partDoc.UnLock()
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        oCavFM.EnableFeatureTree = True
        oCavFM.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        oModelView.SuppressWaitCursorDuringRedraw = True
        swApp.IFrameObject.GetStatusBarPane.Visible = True
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertCavity"))
        oCavFM = Nothing
        oInsertFace = Nothing
        oPoint = Nothing
        ' differUpdate is set at the start and cleared here, bracketing the insertion before the
        ' browser is refreshed once.
        If Not objMDToolsBrowser Is Nothing Then
            objMDToolsBrowser.differUpdate = False
        End If
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()

        oCavFeat = Nothing


        ' Reached after all steps, whether or not any of the follow-up calls failed.
        InsertCavity = True
    End Function

End Class
