' Rebuilds a revolved cavity on a chosen face of a SolidWorks part, carries settings from an old
' cavity structure over to its replacement, and stamps text beside a cavity. ReCreateCavity locks
' the part and pauses the feature tree and graphics. It then either inserts a virtual footprint or
' creates real features through one of two creation routines, picked by whether any structure has
' a positive AngleBeta, and finally restores the display state and rebuilds. The two GetBack
' functions fill a new structure from an old structure or from cavity data read back from the
' model. CreateStampingInVirtualMode places emboss text relative to the cavity point, using the
' shared partDoc, oModelView, swApp, swMathUtil and LengthUnit members.
Imports VESTManifold980
Imports VESTEmbossText980
Imports VESTReadCavityData980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Windows
Imports System.Windows.Media.Media3D
Imports VESTCreateSlot980
Imports VESTORingGroove980

Partial Public Class CavityByRevolution
    Public Function ReCreateCavity(ByVal oface As Face2, ByVal oPoint As MathPoint, ByRef oCavityStruct As VESTCavityStructure980.CCavityStructure, ByRef StrComponentID As String, ByRef oCavityStructColl As VESTCavityStructure980.CCavityStructs, Optional ByVal skipRebuild As Boolean = False, Optional ByVal IsVirtualDesignMode As Boolean = False) As Boolean

        ' Without a document the function returns False, the Boolean default, before anything is
        ' locked or changed.
        If partDoc Is Nothing Then
            Exit Function
        Else
            ' Only part documents go on; any other document type returns False here as well.
            If partDoc.GetType <> swDocumentTypes_e.swDocPART Then Exit Function
        End If

        ' Each path below that leaves after this Lock also calls UnLock and re-enables the tree
        ' and graphics, so any new early return must do the same.
        partDoc.Lock()


        Dim skipName As String

        Dim swFeatMgr As FeatureManager

        swFeatMgr = partDoc.FeatureManager

        oModelView.SuppressWaitCursorDuringRedraw = False

        'CR-22817-PRO-E model should display the rebuild errors of all the features when switching to a new window. 
        partDoc.SetAddToDB(True)
        ' Entities are added straight to the database without being drawn until these two settings
        ' are reversed on the failure path or at the common end.
        partDoc.SetDisplayWhenAdded(False)

        ' The feature tree stays frozen while features are created, and both exits below re-enable
        ' it.
        swFeatMgr.EnableFeatureTree = False
        swFeatMgr.EnableFeatureTreeWindow = False

        oModelView.EnableGraphicsUpdate = False

        ' Virtual design mode builds the footprint through VirtualFootprint instead of creating
        ' features. It skips the success check and always reaches the common restore, returning
        ' True.
        If IsVirtualDesignMode = True Then

            Dim newStructureColl() As VESTCavityStructure980.CCavityStructure

            ' Both operands of And are evaluated, so oCavityStruct must not be Nothing even when
            ' the collection is. If the collection is Nothing or the cavity is not a footprint,
            ' newStructureColl stays Nothing and is passed on as such.
            If Not oCavityStructColl Is Nothing And oCavityStruct.IsFootPrint Then
                'Adding To the footprint collection
                For i As Integer = 1 To oCavityStructColl.Count Step 1
                    ' The new instance is replaced at once by the collection item on the next
                    ' line.
                    Dim FootprintComponent As New VESTCavityStructure980.CCavityStructure
                    FootprintComponent = oCavityStructColl.Item(i)
                    ' The collection is 1-based and the array 0-based, so item i lands at index
                    ' i-1, and the array grows by one slot each pass; a count of 3 fills indices 0
                    ' to 2.
                    ReDim Preserve newStructureColl(i - 1)
                    ' Every member of the footprint is tagged with the parent's CavityID so it can
                    ' be grouped with it.
                    FootprintComponent.FootPrintID = oCavityStruct.CavityID
                    changePortInformation(FootprintComponent)
                    newStructureColl(i - 1) = FootprintComponent
                Next
            End If

            changePortInformation(oCavityStruct)

            If (oCavityStruct.IsFootPrint) Then
                ' A footprint parent records its own CavityID as its FootPrintID.
                oCavityStruct.FootPrintID = oCavityStruct.CavityID
            End If

            oCavityStruct.ComponentID = StrComponentID
            Dim oFootprint As VESTVirtualFeature980.VirtualFootprint
            oFootprint = New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, newStructureColl)
            If oFootprint IsNot Nothing Then
                oFootprint.ComponetID = StrComponentID
                ' The stored envelope angle is evaluated to a number with evaluateCircleDia before
                ' it is handed over as the insertion angle.
                oFootprint.InsertCavity(oface, oPoint, evaluateCircleDia(oCavityStruct.FPEnvelopeAngle), True, True)
            End If
            oFootprint = Nothing

        Else
            CreateAxisPlanes()

            ' The same skip name goes to both creation routines; component "C1" with port
            ' application "P" gives "AttC1-P".
            skipName = "Att" & StrComponentID & "-" & oCavityStruct.PortApplicationName

            Dim bCavityCreated As Boolean = False
            Dim bHasAngleBeta As Boolean = False

            ' A positive AngleBeta on the main structure, or on the first collection item that has
            ' one, selects the angled path and copies that structure's CavityVersion into the
            ' shared EnumAndConst.CavityVersion.
            If oCavityStruct.AngleBeta > 0 Then
                bHasAngleBeta = True
                EnumAndConst.CavityVersion = oCavityStruct.CavityVersion
            End If

            If bHasAngleBeta = False Then
                If Not oCavityStructColl Is Nothing Then
                    ' The collection is 1-based; the CShort conversion limits the count to the
                    ' Short range.
                    For iColl As Short = 1 To CShort(oCavityStructColl.Count)
                        If oCavityStructColl.Item(iColl).AngleBeta > 0 Then
                            bHasAngleBeta = True
                            EnumAndConst.CavityVersion = oCavityStructColl.Item(iColl).CavityVersion
                            Exit For
                        End If
                    Next
                End If
            End If

            ' Footprints always take the hole routine, even when a beta angle exists, and only
            ' that routine receives skipRebuild.
            If bHasAngleBeta And Not oCavityStruct.IsFootPrint Then
                bCavityCreated = CreateCavityFromStructureData(oface, oPoint, oCavityStruct, StrComponentID, skipName, oCavityStructColl, False, Nothing, "", False)
            Else
                bCavityCreated = CreateCavityFromStructureDataHole(oface, oPoint, oCavityStruct, StrComponentID, skipName, oCavityStructColl, False, Nothing, "", False, skipRebuild)
            End If

            ' On failure the display state is restored as at the normal end, but no change
            ' identifier is stored and no rebuild runs, and the function returns False.
            If Not bCavityCreated Then
                swFeatMgr.EnableFeatureTree = True
                swFeatMgr.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True

                'CR-22817-PRO-E model should display the rebuild errors of all the features when switching to a new window. 
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)

                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.UnLock()
                Exit Function
            End If
        End If
        'Feature #21760 20-Oct-2015
        'REplace changecode with eChangeInPart ChangedInSimilarcavity
        'Simple cavities need also to be considered Tapped cavities condition is not required
        '36189 on 11 Nov, 2016
        DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.ChangedInSimilarcavity, False, False, False, False, False, False, False, False)
        ' The change identifier above is recorded before the database and display settings set at
        ' the start are reversed.
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)

        swFeatMgr.EnableFeatureTree = True
        swFeatMgr.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        oModelView.SuppressWaitCursorDuringRedraw = True
        partDoc.UnLock()

        ' With skipRebuild True the part is left unrebuilt, and rebuilding is up to the caller.
        If skipRebuild = False Then
            partDoc.EditRebuild3()
        End If

        swFeatMgr = Nothing

        ' True is reached both after a virtual footprint insertion and after a successful feature
        ' creation.
        ReCreateCavity = True

    End Function
    ''' <summary>
    ''' Copies identity, angles, port data, spot face depth, drill depth and drill diameter from the
    ''' old structure into the new one, clamping depth and diameter to what the new structure
    ''' allows. Any exception is swallowed, and the function then returns False.
    ''' </summary>
    Private Function GetBackCavityParameterFromOldcavityToNewcavity(ByVal oOldCavityStruct As VESTCavityStructure980.CCavityStructure, ByRef newCavStructure As VESTCavityStructure980.CCavityStructure, ByVal RetainSpotFace As Boolean, ByVal RetainDrillDia As Boolean, ByVal RetainDrillDepth As Boolean) As Boolean
        Try
            If oOldCavityStruct IsNot Nothing And Not newCavStructure Is Nothing Then
                newCavStructure.CavityIDMachining = oOldCavityStruct.CavityIDMachining
                newCavStructure.AngleAlpha = oOldCavityStruct.AngleAlpha
                newCavStructure.AngleBeta = oOldCavityStruct.AngleBeta
                ' Non-CV cavities copy only port 1. CV cavities copy every port up to the new
                ' structure's NumberofPorts, reading the old structure at the same index.
                If Not newCavStructure.CavityType = "CV" Then
                    newCavStructure.SetPortNetName(1, oOldCavityStruct.GetPortNetName(1))

                    ' The net name is already set when type or flow fails, so a single-port old
                    ' structure still passes its name on.
                    Try
                        newCavStructure.SetPortType(1, oOldCavityStruct.GetPortType(1))
                        newCavStructure.SetPortFlow(1, oOldCavityStruct.GetPortFlow(1))

                    Catch ex As Exception
                        'Do Nothing
                        ' Single port structure does not carry the portFlow and PortType
                    End Try
                Else
                    'Only for the CV cases GetBack the port Type of all the ports on CV
                    For iStct As Integer = 1 To newCavStructure.NumberofPorts Step 1
                        newCavStructure.SetPortNetName(iStct, oOldCavityStruct.GetPortNetName(iStct))

                        Try
                            newCavStructure.SetPortType(iStct, oOldCavityStruct.GetPortType(iStct))
                            newCavStructure.SetPortFlow(iStct, oOldCavityStruct.GetPortFlow(iStct))

                        Catch ex As Exception
                            'Do Nothing
                            ' Single port structure does not carry the portFlow and PortType
                        End Try
                    Next
                End If

                ' Spot face depth is carried over only when both old and new types are CV or PORT.
                ' If only one of the two is a sun cavity, nothing is copied.
                If RetainSpotFace = True Then
                    If (UCaseN(oOldCavityStruct.CavityType) = "CV" Or UCaseN(oOldCavityStruct.CavityType) = "PORT") Then
                        If (UCaseN(newCavStructure.CavityType) = "CV" Or UCaseN(newCavStructure.CavityType) = "PORT") Then
                            'For Non-Sun Cases
                            If oOldCavityStruct.IsSunCavity = False And newCavStructure.IsSunCavity = False Then
                                newCavStructure.Circle0Depth = oOldCavityStruct.Circle0Depth
                            ElseIf oOldCavityStruct.IsSunCavity And newCavStructure.IsSunCavity Then
                                ' Both sun cavities: the old height is clamped into the range
                                ' LSDepth to the new height and stored in Free3. Example: old 2 +
                                ' 10 - 1 = 11, new 3 + 6 = 9, LSDepth 5; 11 is not below 5 but
                                ' exceeds 9, so Free3 = 9.
                                Dim oldCavityTotalCircleZeroHeight As Double = evaluateCircleDia(oOldCavityStruct.Circle0Depth) + evaluateCircleDia(oOldCavityStruct.GetCircleDepth(oOldCavityStruct.LSCircleNumber)) - evaluateCircleDia(oOldCavityStruct.OffsetDistance)
                                Dim newCavityTotalCircleZeroHeight As Double = evaluateCircleDia(newCavStructure.Circle0Depth) + evaluateCircleDia(newCavStructure.GetCircleDepth(newCavStructure.LSCircleNumber))
                                If oldCavityTotalCircleZeroHeight < newCavStructure.LSDepth Then
                                    newCavStructure.Free3 = newCavStructure.LSDepth
                                ElseIf oldCavityTotalCircleZeroHeight > newCavityTotalCircleZeroHeight Then
                                    newCavStructure.Free3 = newCavityTotalCircleZeroHeight
                                Else
                                    newCavStructure.Free3 = oldCavityTotalCircleZeroHeight
                                End If


                            End If

                        End If
                    End If
                End If

                If RetainDrillDepth = True Then
                    ' BH and LP footprint cavities keep the new structure's own drill depth.
                    If Not ((UCaseN(oOldCavityStruct.CavityType) = "BH" Or UCaseN(oOldCavityStruct.CavityType) = "LP") And oOldCavityStruct.IsFootPrint) Then

                        'ReCheck the Minimum drill Depth Settings based on New Structure
                        'in case of Sun cavity offset is also taken care while collecting the
                        'minimum drill depth and here also offset is added
                        MDToolslengthUnit = LengthUnit
                        ' MDToolslengthUnit is set just before this call so the minimum is
                        ' computed in the current length unit.
                        Dim dNewMinDrillDepth As Double = GetMinDrillDepth(newCavStructure)
                        Dim dOldDrillDepth As Double = evaluateCircleDia(oOldCavityStruct.GetDrillDepth)
                        Dim dNewDrillDepth As Double = evaluateCircleDia(newCavStructure.GetDrillDepth)
                        '            Revision        : 5.2
                        '            Version         : CR-23366
                        '            Description     : When we create the new CAvity with re-attach having suncavity structure with different selection other than circle 6
                        '                              then we will get the issue, So we have added the ceaterdia in the total heigh of the circle
                        If oOldCavityStruct.IsSunCavity Then
                            ' For an old sun cavity, the part of the depth above the Free3 level
                            ' is removed before comparing. Example: 2 + 10 - 9 = 3, so an old
                            ' depth of 20 becomes 17.
                            Dim dZeroHeight As Double = evaluateCircleDia(oOldCavityStruct.Circle0Depth) + evaluateCircleDia(oOldCavityStruct.GetCircleDepth(oOldCavityStruct.LSCircleNumber)) - evaluateCircleDia(oOldCavityStruct.Free3)
                            dOldDrillDepth = dOldDrillDepth - dZeroHeight
                        End If

                        ' Non-sun result is the larger of old depth and new minimum; old 17
                        ' against minimum 12 keeps 17.
                        If Not newCavStructure.IsSunCavity Then
                            If dOldDrillDepth > dNewMinDrillDepth Then
                                newCavStructure.SetDrillDepth(dOldDrillDepth)
                            Else
                                newCavStructure.SetDrillDepth(dNewMinDrillDepth)
                            End If
                        Else
                            ' For a new sun cavity the comparison leaves the offset out, and the
                            ' offset is added back on success. With offset 1 and minimum 12, 17 >
                            ' 11 gives 18; otherwise the minimum is used.
                            If dOldDrillDepth > (dNewMinDrillDepth - evaluateCircleDia(newCavStructure.OffsetDistance)) Then
                                newCavStructure.SetDrillDepth(dOldDrillDepth + evaluateCircleDia(newCavStructure.OffsetDistance))
                            Else
                                newCavStructure.SetDrillDepth(dNewMinDrillDepth)
                            End If
                        End If
                    End If
                End If

                If RetainDrillDia = True Then
                    If Not ((UCaseN(oOldCavityStruct.CavityType) = "BH" Or UCaseN(oOldCavityStruct.CavityType) = "LP") And oOldCavityStruct.IsFootPrint) Then
                        ' The old drill diameter is kept only if it fits within the new
                        ' MaxCircle12Dia. Old 8 against a maximum of 6 leaves the new structure's
                        ' own diameter.
                        Dim dOldDrillDia As Double = evaluateCircleDia(oOldCavityStruct.GetDrillDia)
                        Dim dNewMaxDrillDia As Double = evaluateCircleDia(newCavStructure.MaxCircle12Dia)
                        If dOldDrillDia <= dNewMaxDrillDia Then
                            newCavStructure.SetDrillDia(dOldDrillDia)
                        End If
                    End If
                End If
                newCavStructure.Free6 = oOldCavityStruct.Free6
            End If
            ' This line runs outside the null check, so a Nothing structure throws here and the
            ' Catch makes the function return False.
            newCavStructure.CavityID = oOldCavityStruct.CavityID
            Return True
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Fills a new structure for a footprint cavity from cavity data read back from the model. It
    ''' returns True whether or not either argument is Nothing.
    ''' </summary>
    Private Function GetBackCavityParameterForFpCavity(ByVal oOldCavityData As VESTReadCavityData980.Extensions.classes.CavityData, ByRef newCavStructure As VESTCavityStructure980.CCavityStructure) As Boolean
        If Not oOldCavityData Is Nothing And Not newCavStructure Is Nothing Then
            newCavStructure.IsFootPrint = oOldCavityData.IsFootPrint
            newCavStructure.FootPrintID = oOldCavityData.FootPrintID
            newCavStructure.CavityID = oOldCavityData.CavityID
            newCavStructure.PortApplicationName = oOldCavityData.PortApplicationName
            newCavStructure.FootPrintOEMName = oOldCavityData.FootPrintOEMName
            ' The rotation read from the data becomes FPEnvelopeAngle, which ReCreateCavity later
            ' evaluates as the insertion angle.
            newCavStructure.FPEnvelopeAngle = oOldCavityData.GetFootprintRotationAngle
            newCavStructure.CavityIDMachining = oOldCavityData.CavityIDMachining
            newCavStructure.AngleAlpha = oOldCavityData.AngleAlpha
            newCavStructure.AngleBeta = oOldCavityData.AngleBeta
            ' All six port net names are copied through fixed properties, whatever the port count.
            newCavStructure.Port1NetName = oOldCavityData.Port1NetName
            newCavStructure.Port2NetName = oOldCavityData.Port2NetName
            newCavStructure.Port3NetName = oOldCavityData.Port3NetName
            newCavStructure.Port4NetName = oOldCavityData.Port4NetName
            newCavStructure.Port5NetName = oOldCavityData.Port5NetName
            newCavStructure.Port6NetName = oOldCavityData.Port6NetName
            'Assign the New Drill Depth if the Max Circle Height is Higher

            If evaluateCircleDia(oOldCavityData.GetDrillDepth) > evaluateCircleDia(newCavStructure.GetDrillDepth) Then
                newCavStructure.SetDrillDepth(oOldCavityData.GetDrillDepth)
            End If
        End If
        Return True
    End Function

    Public Sub CreateStampingInVirtualMode(ByRef oCavityStruct As VESTCavityStructure980.CCavityStructure, ByVal oPoint As MathPoint, ByVal oface As Face2, Optional ByVal EmbossText As VESTManifold980.EmbossText = Nothing)
        ' Without emboss text nothing is stamped and the graphics setting is left untouched.
        If EmbossText Is Nothing Then
            Exit Sub
        End If

        Dim oEmbossFeature As Object
        ' The text is attached to the feature named by the component ID, with "-" and the port
        ' application name appended for footprints. CObj lets FeatureByName be called late-bound.
        If oCavityStruct.IsFootPrint = False Then
            oEmbossFeature = CObj(partDoc).FeatureByName(oCavityStruct.ComponentID)
        Else
            oEmbossFeature = CObj(partDoc).FeatureByName(oCavityStruct.ComponentID & "-" & oCavityStruct.PortApplicationName)
        End If

        ' Graphics stay off while the stamp is built and are switched back on in both branches
        ' below.
        oModelView.EnableGraphicsUpdate = False

        If Not oEmbossFeature Is Nothing Then
            Dim oStamping As New VESTEmbossText980.Stamping(swApp, partDoc, partDoc, LengthUnit)

            oStamping.StampingTextSize = EmbossText.TextHeight
            ' Both IIf arguments are evaluated; an empty font name falls back to Arial.
            oStamping.StampingTextFontName = IIf(EmbossText.Font <> String.Empty, EmbossText.Font, "Arial")
            oStamping.TxtRotation = CDouble(EmbossText.Rotation).ToString

            Dim dTextOffsetX As Double = 0
            Dim dTextOffsetY As Double = 0
            Dim dTextOffsetZ As Double = 0

            Dim IsChangeX As Boolean = False
            Dim IsChangeY As Boolean = False
            Dim IsChangeZ As Boolean = False

            ' The face side letter picks two axes. One axis pushes the text past the cavity by
            ' half Circle0Dia plus the text height plus 750/1000000 internal units. The other
            ' shifts it by half an estimated width of height × characters × 0.6667. Example in mm:
            ' Circle0Dia 10 and height 2 give 7 plus that margin; "P1" gives 2 × 2 × 0.6667 ≈
            ' 2.667, halved to about 1.333.
            Select Case DecideFaceSide(oface)
                Case "B"

                    'Left)

                    dTextOffsetY = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 750 / 1000000
                    dTextOffsetX = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    IsChangeY = True
                    IsChangeX = True

                Case "C"

                    'Back)
                    dTextOffsetZ = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 750 / 1000000
                    dTextOffsetX = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    IsChangeZ = True
                    IsChangeX = True

                Case "D"

                    'Bottom)
                    dTextOffsetY = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 750 / 1000000
                    dTextOffsetZ = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    IsChangeY = True
                    IsChangeZ = True

                Case "E"

                    'End Left)
                    dTextOffsetY = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 750 / 1000000
                    dTextOffsetZ = ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    IsChangeY = True
                    IsChangeZ = True

                Case "F"

                    'End Right)
                    dTextOffsetY = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 750 / 1000000
                    dTextOffsetX = ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    IsChangeY = True
                    IsChangeX = True

                ' Any letter other than B to F takes this case, which pushes along positive Z
                ' instead of negative.
                Case Else

                    'Face)
                    dTextOffsetZ = ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) + 750 / 1000000
                    dTextOffsetX = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    IsChangeZ = True
                    IsChangeX = True

            End Select

            Dim arrPoint(2) As Double
            ' The offsets are added to the cavity point's coordinates, which are in internal
            ' units.
            arrPoint(0) = oPoint.ArrayData(0) + dTextOffsetX
            arrPoint(1) = oPoint.ArrayData(1) + dTextOffsetY
            arrPoint(2) = oPoint.ArrayData(2) + dTextOffsetZ

            'weback 522 even number increment issue code
            '5.1 real mm value with 5 decimal places give exact value.
            If IsChangeX = True Then
                arrPoint(0) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(arrPoint(0), LengthUnit), nDecimalLocation), LengthUnit)
            End If

            If IsChangeY = True Then
                arrPoint(1) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(arrPoint(1), LengthUnit), nDecimalLocation), LengthUnit)
            End If

            If IsChangeZ = True Then
                arrPoint(2) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(arrPoint(2), LengthUnit), nDecimalLocation), LengthUnit)
            End If


            Dim oMathPoint As SolidWorks.Interop.sldworks.MathPoint
            ' The rounded coordinates become a MathPoint through the shared math utility, as
            ' CreateStampingText expects.
            oMathPoint = swMathUtil.CreatePoint(arrPoint)


            ' The rotation string goes through CDouble and then CInt, which rounds to the nearest
            ' whole number before it is passed on.
            oStamping.CreateStampingText(oMathPoint, oface, EmbossText.Text, oEmbossFeature, CInt(CDouble(EmbossText.Rotation)), False, Nothing, True, Nothing, 0.00001)

            oStamping = Nothing
            ' EmbossText is passed ByVal, so clearing it here affects only the local reference.
            EmbossText = Nothing
            oMathPoint = Nothing
            oModelView.EnableGraphicsUpdate = True
        Else
            oModelView.EnableGraphicsUpdate = True
        End If
    End Sub

End Class
