' Builds and copies the SolidWorks geometry attached to a cavity in a manifold part: embossed text
' beside a cavity, an envelope outline around a component feature, and undercut features recreated
' on a parent cavity. Each routine finds its target feature in the shared partDoc, then hands the
' geometry work to a VEST helper object, working in the shared LengthUnit and converting to
' internal units where needed. PopulateDataForOringAndUnderCutsOfCavity sorts a cavity list into
' the O-rings, undercuts and slots of one parent. Its undercut structures, with Free1 naming the
' parent and Free5 holding the offset, are the shape CopyUnderCutIfExistForCavity reads.
Imports VESTCavityStructure980
Imports System.IO
Imports VESTCavityGraphics980
Imports VESTReadCavityData980
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VESTCreateSlot980
Imports VESTOringGroove980
Imports VESTVirtualFeature980
Imports VESTAssyEnvelope980
Imports VESTNetColor980
Imports VESTMDToolsSettings980

Partial Public Class CavityByRevolution

#Region "MemberDeclarations"

#End Region

    ''' <summary>
    ''' Places embossed text next to a cavity on the given face. It returns at once without
    ''' EmbossText and does nothing when the cavity's feature cannot be found. The offset from
    ''' oPoint depends on the side DecideFaceSide reports.
    ''' </summary>
    Public Sub CreateStampingInVirtualModeForOR(ByRef oCavityStruct As CCavityStructure, ByVal oPoint As MathPoint, ByVal oface As Face2, ByVal ParentCavityData As VESTReadCavityData980.Extensions.classes.CavityData, Optional ByVal EmbossText As VESTManifold980.EmbossText = Nothing)
        Dim oFeature
        Dim swStamping As VESTEmbossText980.Stamping

        If EmbossText Is Nothing Then
            Exit Sub
        End If

        ' Footprint features are named ComponentID-PortApplicationName and other cavities just
        ' ComponentID; CreateVirtualComponentOutline uses the same lookup.
        If oCavityStruct.IsFootPrint = False Then
            oFeature = partDoc.FeatureByName(oCavityStruct.ComponentID)
        Else
            oFeature = partDoc.FeatureByName(oCavityStruct.ComponentID & "-" & oCavityStruct.PortApplicationName)
        End If

        ' Redraws are switched off before the Try, so the Finally turns them back on for every
        ' path, including a missing feature or an exception from the stamping helper.
        oModelView.EnableGraphicsUpdate = False

        Try
        If oFeature IsNot Nothing Then

            swStamping = New VESTEmbossText980.Stamping(swApp, partDoc, partDoc, LengthUnit)
            swStamping.StampingTextSize = EmbossText.TextHeight
            ' An empty font falls back to Arial, and because VB compares a Nothing string as equal
            ' to String.Empty, a missing font does too.
            swStamping.StampingTextFontName = IIf(EmbossText.Font <> String.Empty, EmbossText.Font, "Arial")
            swStamping.TxtRotation = CDouble(EmbossText.Rotation).ToString

            Dim dx As Double = 0
            Dim dy As Double = 0
            Dim dz As Double = 0
            Dim isAssignedX As Boolean = False
            Dim isAssignedY As Boolean = False
            Dim isAssignedZ As Boolean = False

            ' Each side moves the text out along one axis by the cavity radius plus one text
            ' height, less 0.00075. It centres the text along another axis by half an estimated
            ' width of TextHeight x character count x 0.6667. Take side B, Circle0Dia evaluating
            ' to 10, TextHeight to 2, a two-letter text, and millimetres converted to metres: dy =
            ' 0.007 - 0.00075 = 0.00625 and dx = -0.0026668 / 2 = -0.0013334.
            Select Case DecideFaceSide(oface)
                Case "B"
                    dy = ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5) + MOrificePlug.evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dx = -(ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit)) / 2
                    isAssignedY = True
                    isAssignedX = True

                Case "C"
                    dz = ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5) + MOrificePlug.evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dx = -(ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit)) / 2
                    isAssignedZ = True
                    isAssignedX = True

                Case "D"
                    dy = ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5) + MOrificePlug.evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dz = -(ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit)) / 2
                    isAssignedY = True
                    isAssignedZ = True

                Case "E"
                    dy = ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5) + MOrificePlug.evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dz = (ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit)) / 2
                    isAssignedY = True
                    isAssignedZ = True

                Case "F"
                    dy = ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5) + MOrificePlug.evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dx = (ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit)) / 2
                    isAssignedY = True
                    isAssignedX = True

                Case Else
                    ' Any other side pushes the text along negative Z, so 0.00075 is added instead
                    ' of subtracted, which keeps the same net distance.
                    dz = -(ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5) + MOrificePlug.evaluateCircleDia(EmbossText.TextHeight), LengthUnit)) + 0.00075
                    dx = -(ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit)) / 2
                    isAssignedZ = True
                    isAssignedX = True
            End Select

            '' Get Location for Emboss Text
            Dim dDimPoint As Double() = New Double(2) {oPoint.ArrayData(0) + dx,
                                                        oPoint.ArrayData(1) + dy,
                                                        oPoint.ArrayData(2) + dz}

            ' Only axes that received an offset are snapped: converted to LengthUnit, rounded to
            ' nDecimalLocation places and converted back. An untouched axis keeps the point's
            ' exact coordinate.
            If isAssignedX = True Then
                dDimPoint(0) = GetValueFromInternalUnit(dDimPoint(0), LengthUnit)
                dDimPoint(0) = ChangeValueInInternalUnit(System.Math.Round(dDimPoint(0), nDecimalLocation), LengthUnit)
            End If
            If isAssignedY = True Then
                dDimPoint(1) = GetValueFromInternalUnit(dDimPoint(1), LengthUnit)
                dDimPoint(1) = ChangeValueInInternalUnit(System.Math.Round(dDimPoint(1), nDecimalLocation), LengthUnit)
            End If

            If isAssignedZ = True Then
                dDimPoint(2) = GetValueFromInternalUnit(dDimPoint(2), LengthUnit)
                dDimPoint(2) = ChangeValueInInternalUnit(System.Math.Round(dDimPoint(2), nDecimalLocation), LengthUnit)
            End If

            Dim oEmbossPoint2 As SolidWorks.Interop.sldworks.MathPoint = swMathUtil.CreatePoint(dDimPoint)
            swStamping.CreateStampingText(oEmbossPoint2, oface, EmbossText.Text, oFeature, CDouble(EmbossText.Rotation), False, Nothing, True, Nothing, 0.00001)
            swStamping = Nothing
            EmbossText = Nothing
            oEmbossPoint2 = Nothing
            oModelView.EnableGraphicsUpdate = True
        End If
        Finally
            oModelView.EnableGraphicsUpdate = True
        End Try

    End Sub

    ''' <summary>
    ''' Draws an envelope around a component feature from the data in Free9. It acts only on
    ''' non-footprint cavities, or on a footprint's own cavity (CavityID equal to FootPrintID,
    ''' ignoring case), and skips BH cavities unless they are footprints.
    ''' </summary>
    Public Sub CreateVirtualComponentOutline(ByRef oCavityStruct As CCavityStructure)
        Dim oFeature

        If oCavityStruct.IsFootPrint = False Then
            oFeature = partDoc.FeatureByName(oCavityStruct.ComponentID)

        Else
            oFeature = partDoc.FeatureByName(oCavityStruct.ComponentID & "-" & oCavityStruct.PortApplicationName)

        End If

        If oFeature IsNot Nothing Then
            If oCavityStruct.IsFootPrint = False Or oCavityStruct.CavityID.ToLowerInvariant = oCavityStruct.FootPrintID.ToLowerInvariant Then

                If oCavityStruct.CavityType.ToLowerInvariant <> "BH".ToLowerInvariant Or oCavityStruct.IsFootPrint Then

                    ' A Nothing Free9 is written back as an empty string, so the caller's
                    ' structure holds String.Empty afterwards.
                    If oCavityStruct.Free9 Is Nothing Then
                        oCavityStruct.Free9 = String.Empty
                    End If

                    If oCavityStruct.Free9 <> String.Empty Then
                        Dim swEnvelope = New CreateEnvelope(swApp, partDoc, LengthUnit)
                        swEnvelope.CreateEnvelope(oFeature, oCavityStruct.Free9, False, True)
                        swEnvelope = Nothing
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends one line to a fixed log file; in append mode the StreamWriter creates the file if it
    ''' is absent, and the Using block closes it after each call.
    ''' </summary>
    Private Sub WriteToLog(Str As String)

        Using sw As StreamWriter = New StreamWriter("C:\VEST\ConvertManifold.txt", True)
            sw.WriteLine(Str)
        End Using

    End Sub

    ''' <summary>
    ''' Adds the O-rings, undercuts and, optionally, slots whose Free1 names ParentCavityID to the
    ''' caller's collections. OringColl and oUnderCutCavityColl must already exist, because items
    ''' are added, not replaced.
    ''' </summary>
    Public Sub PopulateDataForOringAndUnderCutsOfCavity(ByVal ParentCavityID As String, ByVal AllCavityCollection As Collection,
                                                       ByRef OringColl As Collection, ByRef oUnderCutCavityColl As Collection,
                                                       Optional ByRef oSlotCavityCollection As Collection = Nothing,
                                                       Optional ByVal CutAndPaste As Boolean = False, Optional IsChangeModelCord As Boolean = False,
                                                       Optional ByVal oCavityCP As MathPoint = Nothing, Optional ByVal OtherCavityID As String = "",
                                                       Optional AddBuiltInCav As Boolean = True)

        Dim ORColl As New Collection
        Dim UCColl As New Collection
        Dim SLOTColl As New Collection

        ' The first pass splits the list by cavity type, ignoring case; cavities of any other type
        ' are dropped here.
        For Each oCavityData As VESTReadCavityData980.Extensions.classes.CavityData In AllCavityCollection
            If oCavityData.CavityType.ToUpperInvariant = "UNDERCUT".ToUpperInvariant Then
                UCColl.Add(oCavityData)
            ElseIf oCavityData.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant Then
                SLOTColl.Add(oCavityData)
            ElseIf oCavityData.CavityType.ToUpperInvariant = "ORING".ToUpperInvariant Then
                ORColl.Add(oCavityData)
            End If
        Next

        Try
            ' Every O-ring is converted to a CORing, but only those whose Free1 equals
            ' ParentCavityID exactly, case included, are returned.
            For Each oCavityData As VESTReadCavityData980.Extensions.classes.CavityData In ORColl
                Dim oOringGroove As New VESTManifold980.CORing
                oCavityData.PopulateCavityObject(oOringGroove)
                If oCavityData.Free1 = ParentCavityID Then
                    oOringGroove.IsBuiltInOR = oCavityData.IsBulitInOR
                    OringColl.Add(oOringGroove)
                End If
            Next


            Dim uct As Integer = 0
            For Each oCavityData As VESTReadCavityData980.Extensions.classes.CavityData In UCColl

                If Not AddBuiltInCav AndAlso oCavityData.IsBulitInUC Then Continue For


                Dim oUCCavStruct As New VESTCavityStructure980.CCavityStructure

                ' Undercut parents match after trimming and ignoring case on both sides, unlike
                ' the O-ring and slot checks.
                If Trim(oCavityData.Free1).ToUpperInvariant = Trim(ParentCavityID).ToUpperInvariant And UCase(oCavityData.CavityType) = UCase("UNDERCUT") Then


                    CopyDataInStructureFromCavity(oCavityData, oUCCavStruct, False, False)
                    oUCCavStruct.IsBuiltInUC = oCavityData.IsBulitInUC

                    ' Only non-virtual undercuts get Free5 recomputed from the model as the
                    ' undercut offset; virtual ones keep what CopyDataInStructureFromCavity
                    ' copied.
                    If oCavityData.IsVirtual = False Then
                        oUCCavStruct.Free5 = CommonFunctions.GetUnderOffset(oCavityData, LengthUnit)
                    End If

                    oUnderCutCavityColl.Add(oUCCavStruct)
                    oUCCavStruct = Nothing
                End If
                oCavityData = Nothing
            Next


            ' Slots are gathered only when the caller wants them back or is cutting them out of
            ' the model.
            If oSlotCavityCollection IsNot Nothing Or CutAndPaste Then
                For Each oCavityData As VESTReadCavityData980.Extensions.classes.CavityData In SLOTColl

                    ' Only the slot's Free1 is trimmed and case is kept, so ParentCavityID must
                    ' match it exactly.
                    If Trim(oCavityData.Free1) = ParentCavityID And UCase(oCavityData.CavityType) = "SLOT" Then
                        Dim oSlotCavStruct As New VESTCavityStructure980.CCavityStructure
                        CopyDataInStructureFromCavity(oCavityData, oSlotCavStruct, False, False)

                        oSlotCavStruct.IsBuiltInUC = oCavityData.IsBulitInUC

                        If oSlotCavityCollection IsNot Nothing Then
                            oSlotCavityCollection.Add(oSlotCavStruct)
                        End If
                        ' In cut-and-paste mode the slot's feature is deleted from the part after
                        ' its data is copied into oSlotCavStruct; the delete result is not acted
                        ' on.
                        If CutAndPaste Then

                            If (DeleteCavityOrFootPrint(swApp, partDoc, oCavityData.swFeature, True, True, True)) Then
                            End If
                        End If
                        oSlotCavStruct = Nothing
                    End If
                Next
            End If

        Catch ex As Exception
            ' Errors are shown rather than rethrown, and items already added to the output
            ' collections stay there.
            MsgBox("Error in Populating O-Ring and Undercut information. " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Recreates on the parent cavity each undercut in oUnderCutCavityColl whose Free1 matches
    ''' ParentCavityID, ignoring case. Without CutAndPaste each copy gets a fresh GUID and the
    ''' component ID ParentComponentID_UC_n, counting from 0, so parent P1 with two matches yields
    ''' P1_UC_0 and P1_UC_1. With CutAndPaste the stored IDs are reused.
    ''' </summary>
    Private Sub CopyUnderCutIfExistForCavity(ByVal ParentCavityID As String, ByVal ParentComponentID As String, ByVal CutAndPaste As Boolean, ByRef oUnderCutCavityColl As Collection, Optional ByVal ParentCavity As VESTReadCavityData980.Extensions.classes.CavityData = Nothing)
        Dim cnt As Short = 0
        Dim ucFeat As Feature = Nothing
        Try
            If oUnderCutCavityColl IsNot Nothing Then
                Dim TotalUndercutsUCColl As Short = oUnderCutCavityColl.Count
                ' The Collection is 1-based and its items are read late-bound by member name.
                For i As Short = 1 To TotalUndercutsUCColl
                    If ParentCavityID.ToUpperInvariant = oUnderCutCavityColl(i).Free1.ToString.ToUpperInvariant Then
                        Dim ParentC As VESTReadCavityData980.Extensions.classes.CavityData
                        ' Without a supplied ParentCavity, the parent is looked up by GUID once
                        ' per matching undercut.
                        If ParentCavity Is Nothing Then
                            ParentC = GetCavityDataWithGUID(swApp, partDoc, ParentCavityID)
                        Else
                            ParentC = ParentCavity
                        End If
                        Dim prntCompID As String = oUnderCutCavityColl(i).ComponentID
                        Dim prntCavID As String = oUnderCutCavityColl(i).CavityID
                        Dim utilClass As New VESTReadCavityData980.Extensions.classes.Utility
                        Dim Under_x, Under_d, Under_y, Under_a As Double
                        Under_x = MOrificePlug.evaluateCircleDia(oUnderCutCavityColl(i).Free5)
                        Under_d = MOrificePlug.evaluateCircleDia(oUnderCutCavityColl(i).Circle0Dia)
                        Under_y = MOrificePlug.evaluateCircleDia(oUnderCutCavityColl(i).Circle0Depth)
                        Under_a = MOrificePlug.evaluateCircleDia(oUnderCutCavityColl(i).Circle0Angle)
                        If CutAndPaste = False Then
                            prntCompID = ParentComponentID & "_" & "UC" & "_" & cnt.ToString
                            cnt += 1
                            ' Just copy Undercut Info. and Revolve with New ID
                            prntCavID = GetGUID()
                        End If

                        Dim oSlots As New VESTCreateSlot980.Slots(swApp, partDoc, "1000")
                        ' Virtual parents get a VirtualUC from the unconverted values with the
                        ' diameter doubled. Real parents get internal-unit values with the
                        ' diameter halved, passed to DrawUndercutFeature. ucFeat comes from
                        ' CreateUC in the first branch and is passed to DrawUndercutFeature in the
                        ' second.
                        If ParentC.IsVirtual = True Then
                            Dim oVirtualUCObj As New VESTVirtualFeature980.VirtualUC(swApp, swApp.ActiveDoc, LengthUnit, ParentC, Under_d * 2, Under_a, Under_x, Under_y, MOrificePlug.evaluateCircleDia(oUnderCutCavityColl(i).AngleAlpha), prntCompID, oUnderCutCavityColl(i).CavityIDMachining, oUnderCutCavityColl(i).Port1NetName, oUnderCutCavityColl(i).IsBuiltInUC)
                            oVirtualUCObj.CavityID = prntCavID
                            ucFeat = oVirtualUCObj.CreateUC(True)
                            oVirtualUCObj = Nothing
                        Else
                            Under_x = utilClass.ChangeValueInInternalUnit(Under_x, LengthUnit)
                            Under_d = utilClass.ChangeValueInInternalUnit(Under_d, LengthUnit) / 2
                            Under_y = utilClass.ChangeValueInInternalUnit(Under_y, LengthUnit)
                            Under_a = utilClass.ChangeValueInInternalUnit(Under_a, LengthUnit)
                            oSlots.DrawUndercutFeature(ParentC.swFeature, prntCompID, Under_x, Under_a, Under_y, Under_d, MOrificePlug.evaluateCircleDia(oUnderCutCavityColl(i).AngleAlpha), oUnderCutCavityColl(i).Port1NetName, prntCavID, oUnderCutCavityColl(i).CavityIDMachining, False, ucFeat, oUnderCutCavityColl(i).IsBuiltInUC, True)
                            oSlots = Nothing
                        End If

                        ' Reads back the new feature's cavity data and copies the seven machining
                        ' steps (operation, tool, diameter, depth) from the source undercut.
                        ' Update(True) runs whether or not PrepareCavityForRead succeeded.
                        If ucFeat IsNot Nothing Then
                            Dim oNewCAv As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ucFeat, partDoc, LengthUnit)
                            If (oNewCAv.PrepareCavityForRead) Then

                                For i1 As Short = 1 To 7
                                    oNewCAv.SetMachineOperation(i1, oUnderCutCavityColl(i).GetMachineOperation(i1))
                                    oNewCAv.SetMachineTool(i1, oUnderCutCavityColl(i).GetMachineTool(i1))
                                    oNewCAv.SetMachineDia(i1, oUnderCutCavityColl(i).GetMachineDia(i1))
                                    oNewCAv.SetMachineDepth(i1, oUnderCutCavityColl(i).GetMachineDepth(i1))
                                Next
                            End If
                            oNewCAv.Update(True)
                        End If

                    End If
                Next

            End If

        Catch ex As Exception

            ' A failure stops the remaining undercuts and is reported through Err.Description,
            ' which VB fills from the caught exception.
            MsgBox("The following error occurred while copying the Cavity UnderCut" & vbNewLine & Err.Description & ".", , "MDTools")

        End Try

    End Sub

End Class
