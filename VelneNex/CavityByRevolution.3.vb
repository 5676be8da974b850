' Adds O-ring grooves and machining data to cavity features in the active part, and copies
' undercuts and O-rings when a cavity is pasted or cut-and-pasted. Groove and machining values
' come from the cavity library and add-on tables, are passed through evaluateCircleDia, and then
' go to the groove, virtual-feature or slot builders. Each new feature is wrapped in a CavityData
' so its machining slots and machining ID can be written afterwards. Every method works through
' the class's swApp, the active document and LengthUnit, which sets the unit conversions. A helper
' also shifts a slot's centre so that it keeps its offset from its parent cavity when that cavity
' moves.
#Region "Imports"
Imports myConstants = VelneNex.EnumAndConst
Imports VelneNex.MOrificePlug
Imports VESTReadCavityData980.Extensions.classes
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports system.IO
Imports System.Text
Imports System.Data
Imports VestLocalization
Imports VESTCavityStructure980
Imports VESTReadCavityData980
Imports VESTColorCavity980
Imports VESTDatabaseutility980
Imports VESTManifold980
Imports VESTORingGroove980


#End Region

Partial Public Class CavityByRevolution

#Region "Variable Settings"

#End Region


#Region "Insert ORing for manually created Footprints"
    ''' <summary>
    ''' Inserts the library-defined O-ring groove for a cavity created by hand. It does nothing
    ''' unless the library lookup succeeds and the add-on tables list a groove for the cavity's
    ''' library code, cavity index and footprint index.
    ''' </summary>
    Public Sub CheckAndInsertORingForCavityStructure(ByVal oCavityStruct As CCavityStructure, ByVal swFeat As Feature, ByVal oCavityLibrary As CavityLibrary, ByVal oCavityAddon As CavityAddOns)
        Dim sPortAppli As String = oCavityStruct.PortApplicationName
        ' A footprint whose cavity type is BH, compared without regard to case, leaves here and
        ' gets no groove.
        If oCavityStruct.IsFootPrint Then
            If (oCavityStruct.CavityType.ToUpperInvariant = "BH".ToUpperInvariant) Then
                If oCavityStruct.PortApplicationName.ToUpperInvariant <> oCavityStruct.CavityType.ToUpperInvariant Then
                    sPortAppli = oCavityStruct.CavityType.ToUpperInvariant
                End If
                Exit Sub
            End If
        End If
        Dim oLayoutVariavbleList As New LayoutVariables(Nothing, Nothing)

        Dim oCavOringProperty As New CavityOringGrooveProperty
        ' The library lookup fills oCavOringProperty, and the rest of the method runs only when it
        ' returns True.
        If FindInformationNeededForThisCavity(oCavityStruct.CavityName, oCavityStruct.LibraryName, sPortAppli, oCavOringProperty, oCavityLibrary) Then
            Try
                If oCavityAddon.IsOringGrooveExistForCavity(oCavOringProperty.LibraryCode, oCavOringProperty.CavityIndex, oCavOringProperty.FootprintIndex) Then
                    ' The O-ring index found here keys both the groove geometry and the machining
                    ' table read below.
                    oCavOringProperty.OringIndex = oCavityAddon.GetOringIndexForCavity(oCavOringProperty.LibraryCode, oCavOringProperty.CavityIndex, oCavOringProperty.FootprintIndex)

                    Dim oOringProp As New OringGrooveProperty
                    Dim oTotalMachiningDT As New DataTable
                    oOringProp = oCavityAddon.GetOringGrooveInfo(oCavOringProperty.OringIndex)
                    oCavityAddon.GetOringMachiningInfo(oTotalMachiningDT, oCavOringProperty.OringIndex)

                    ' The locals are named after the argument positions they fill, not after the
                    ' properties they read; for example, GrooveRadius holds GrooveWidth. The first
                    ' argument of CreateOringGroove thus gets the GrooveRadius property, as in the
                    ' pasted O-ring path further down.
                    Dim GroveOuterDia As Double = evaluateCircleDia(oOringProp.GrooveOuterDia)
                    Dim GrooveRadius As Double = evaluateCircleDia(oOringProp.GrooveWidth)
                    Dim GrooveWidth As Double = evaluateCircleDia(oOringProp.GrooveLength)
                    Dim GrooveDepth As Double = evaluateCircleDia(oOringProp.GrooveRadius)
                    Dim IsCounterBore = oOringProp.IsCounterBore

                    Dim oOringGroove As New OringGroove(swApp, swApp.ActiveDoc, LengthUnit)

                    ' Wraps the parent cavity feature so the groove is built relative to it.
                    Dim oCavDataFeature As New CavityData(swApp, swFeat, swApp.ActiveDoc, LengthUnit)  ' to reference the main feature

                    Dim sOringMachID As String = String.Empty
                    Dim oorinFeature As Feature
                    Dim arrCavMach() As String

                    ' The new groove feature is read back through oorinFeature, and the machining
                    ' block below writes to that feature.
                    oOringGroove.CreateOringGroove(oCavDataFeature, GrooveDepth, GroveOuterDia, GrooveRadius, GrooveWidth, oOringProp.DashNumber, IsCounterBore, evaluateCircleDia(oCavityStruct.Circle0Dia), sOringMachID,
                                                           oorinFeature, , "?", Nothing, True)

                    oOringGroove = Nothing
                    Try
                        If oTotalMachiningDT.Rows.Count > 0 Then
                            For i As Integer = 0 To oTotalMachiningDT.Rows.Count - 1  '== should be one row for this oring information
                                ' Each table row takes four slots in the order operation, tool,
                                ' diameter, depth. Row 0 fills indices 0 to 3 and row 1 fills 4 to
                                ' 7, so two rows give an upper bound of 7.
                                ReDim Preserve arrCavMach(4 * i + 3)
                                ' DBNull cells become empty strings, so the Trim calls below have
                                ' text to work on for every row that was read.
                                If IsDBNull(oTotalMachiningDT.Rows(i).Item("MachiningOperation")) Then
                                    arrCavMach(4 * i + 0) = ""
                                Else
                                    arrCavMach(4 * i + 0) = oTotalMachiningDT.Rows(i).Item("MachiningOperation")
                                End If
                                If IsDBNull(oTotalMachiningDT.Rows(i).Item("MachiningToolName")) Then
                                    arrCavMach(4 * i + 1) = ""
                                Else
                                    arrCavMach(4 * i + 1) = oTotalMachiningDT.Rows(i).Item("MachiningToolName")
                                End If
                                If IsDBNull(oTotalMachiningDT.Rows(i).Item("MachiningDiameter")) Then
                                    arrCavMach(4 * i + 2) = ""
                                Else
                                    arrCavMach(4 * i + 2) = oTotalMachiningDT.Rows(i).Item("MachiningDiameter")
                                End If
                                If IsDBNull(oTotalMachiningDT.Rows(i).Item("MachiningDepth")) Then
                                    arrCavMach(4 * i + 3) = ""
                                Else
                                    arrCavMach(4 * i + 3) = oTotalMachiningDT.Rows(i).Item("MachiningDepth")
                                End If
                            Next
                        Else
                            ' An empty table leaves eight slots that are never assigned.
                            ReDim arrCavMach(7)
                        End If
                        oTotalMachiningDT = Nothing
                    Catch ex As Exception
                    End Try
                    Try

                        ' Any failure while writing the machining data is ignored here, so the
                        ' groove stays in place even without its machining values.
                        Dim oCavData As New CavityData(swApp, oorinFeature, swApp.ActiveDoc, LengthUnit)
                        ' Only the first two rows are used. An upper bound of 3 means one row,
                        ' which fills machining slot 1, and 7 means two rows, which also fills
                        ' slot 2.
                        If UBound(arrCavMach) >= 3 Then
                            oCavData.SetMachineOperation(1, arrCavMach(0).Trim)
                            oCavData.SetMachineTool(1, arrCavMach(1).Trim)
                            oCavData.SetMachineDia(1, arrCavMach(2).Trim)
                            oCavData.SetMachineDepth(1, arrCavMach(3).Trim)
                        End If
                        If UBound(arrCavMach) >= 7 Then
                            oCavData.SetMachineOperation(2, arrCavMach(4).Trim)
                            oCavData.SetMachineTool(2, arrCavMach(5).Trim)
                            oCavData.SetMachineDia(2, arrCavMach(6).Trim)
                            oCavData.SetMachineDepth(2, arrCavMach(7).Trim)
                        End If
                        oCavData = Nothing
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' Shows a localized message followed by the error description. The groove may
                ' already exist when this runs.
                MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityOringGroove") + vbCrLf + Err.Description, , "MDTools")
            End Try
        End If
    End Sub


    'Cutting and pasting cavity
    Public Sub CopyUCOringIfExistsForCavity(ByVal oSourceCavID As String, ByVal oDestinationCavData As CavityData, ByVal UCcoll As Collection,
                                            ByVal OringColl As Collection, ByVal copyAllUC As Boolean, ByVal CutAndPaste As Boolean)

        ' Copies every undercut and O-ring whose ParentCavityID equals oSourceCavID onto the
        ' destination cavity. Built-in items are skipped unless copyAllUC is set. When CutAndPaste
        ' is False the copies get new component IDs, a new GUID and a machining ID of "?".
        Dim ucOffset, ucDia, ucDepth, ucHeight As Double
        Dim ucComponentID, FREE9 As String
        Dim ortndz As Integer
        Try
            Dim swUCATure As Feature
            ortndz = 1

            If UCcoll.Count > 0 Then

                ' Counter used only to number the new undercut names. It advances only when names
                ' are regenerated, that is, when CutAndPaste is False.
                Dim i As Short = 0 ' The newly created ucs are getting sequential number
                For Each oUC As CUnderCut In UCcoll

                    ' Both the undercut and O-ring loops use this filter: the parent must match,
                    ' and the item must not be built in unless copyAllUC is set.
                    If (oUC.ParentCavityID = oSourceCavID) And ((Not oUC.IsBuiltInCavity) Or copyAllUC) Then
                        ucOffset = evaluateCircleDia(oUC.OffsetDistance)
                        ucDia = evaluateCircleDia(oUC.Diameter)
                        ucDepth = evaluateCircleDia(oUC.Depth)
                        ' For this destination type, the depth is re-based from the LS circle's
                        ' depth to LSDepth. Example: a depth of 30, an LS circle depth of 20 and
                        ' an LSDepth of 25 give 30 - 20 + 25 = 35.
                        If oDestinationCavData.IsSunCavity Then
                            ucDepth -= oDestinationCavData.GetCircleDepth(oDestinationCavData.LSCircleNumber)
                            ucDepth += evaluateCircleDia(oDestinationCavData.LSDepth)  'This to make the UC depth equal to same as LS-depth after  cutting
                        End If

                        ucHeight = evaluateCircleDia(oUC.Height)

                        ucComponentID = oUC.ComponentID
                        FREE9 = oUC.Free9
                        If Not CutAndPaste Then

                            If oDestinationCavData.IsFootPrint Then
                                ' Example: ComponentID P1 and port application A give P1-A_UC_0,
                                ' then P1-A_UC_1. A non-footprint destination gives P1_UC_0.
                                ucComponentID = oDestinationCavData.ComponentID + "-" + oDestinationCavData.PortApplicationName + "_UC_" + i.ToString
                            Else
                                ucComponentID = oDestinationCavData.ComponentID + "_UC_" + i.ToString
                            End If
                            i += 1
                            FREE9 = GetGUID()
                            ' This writes "?" into the source undercut object itself, and the
                            ' builders below take the machining ID from it.
                            oUC.MachiningID = "?"
                        End If


                        ' The virtual builder takes the values in document units. The solid path
                        ' below converts them with LengthUnit first.
                        If oDestinationCavData.IsVirtual Then
                            Dim ovirtUC As New VESTVirtualFeature980.VirtualUC(swApp, swApp.ActiveDoc, LengthUnit, oDestinationCavData, ucDia, ucHeight, ucOffset, ucDepth, evaluateCircleDia(oUC.Rotation),
                       ucComponentID, oUC.MachiningID, oUC.NetName, oUC.IsBuiltInCavity)
                            ovirtUC.CavityID = FREE9
                            swUCATure = ovirtUC.CreateUC(True)
                            ovirtUC = Nothing
                        Else
                            Dim oUtil As New VESTReadCavityData980.Extensions.classes.Utility
                            ucOffset = oUtil.ChangeValueInInternalUnit(ucOffset, LengthUnit)
                            ' The diameter is halved, so DrawUndercutFeature receives a radius in
                            ' internal units.
                            ucDia = oUtil.ChangeValueInInternalUnit(ucDia, LengthUnit) / 2
                            ucDepth = oUtil.ChangeValueInInternalUnit(ucDepth, LengthUnit)
                            ucHeight = oUtil.ChangeValueInInternalUnit(ucHeight, LengthUnit)
                            oUtil = Nothing

                            Dim oCreateSlot As New VESTCreateSlot980.Slots(swApp, swApp.ActiveDoc, "1000")
                            oCreateSlot.DrawUndercutFeature(oDestinationCavData.swFeature, ucComponentID, ucOffset, ucHeight, ucDepth, ucDia, oUC.Rotation,
                                                            oUC.NetName, FREE9, oUC.MachiningID, False, swUCATure, oUC.IsBuiltInCavity, False)
                            oCreateSlot = Nothing
                        End If
                        ' The part is rebuilt before the new undercut's data is read, so the
                        ' feature exists when its machining slots are written.
                        partDoc.EditRebuild3()
                        If Not swUCATure Is Nothing Then
                            'To Populate the machining information
                            Dim oUCData As New CavityData(swApp, swUCATure, partDoc, LengthUnit)
                            If oUCData.PrepareCavityForRead Then
                                ' Copies all seven machining slots from the source undercut,
                                ' operation, tool, diameter and depth for each.
                                For ocntr As Short = 1 To 7
                                    oUCData.SetMachineOperation(ocntr, oUC.GetMachineOperation(ocntr))
                                    oUCData.SetMachineTool(ocntr, oUC.GetMachineTool(ocntr))
                                    oUCData.SetMachineDia(ocntr, oUC.GetMachineDia(ocntr))
                                    oUCData.SetMachineDepth(ocntr, oUC.GetMachineDepth(ocntr))
                                Next

                            End If
                            ' Update runs even when PrepareCavityForRead returned False.
                            oUCData.Update(True)
                        End If
                        ortndz += 1
                    End If
                Next
            End If
            '=========================== Copy Insert ==================================
            ortndz = 1
            If OringColl.Count > 0 Then

                For Each oOR As CORing In OringColl
                    If (oOR.ParentCavityID = oSourceCavID) And ((Not oOR.IsBuiltInOR) Or copyAllUC) Then
                        Dim swOringFeat As Feature
                        Dim oOringGroove As New OringGroove(swApp, swApp.ActiveDoc, LengthUnit)
                        Dim oLayoutVariavbleList As New LayoutVariables(swApp, swApp.ActiveDoc)

                        ' The separate-ID setting is read from the document's layout variables for
                        ' each O-ring and handed to the groove builders.
                        Dim bSeparateIDForOring As Boolean = oLayoutVariavbleList.IsSeparateIDForOring
                        oLayoutVariavbleList = Nothing
                        oOringGroove.bIsBuiltInOR = oOR.IsBuiltInOR

                        Dim CompId As String = oOR.ComponentID
                        If Not CutAndPaste Then
                            If oDestinationCavData.IsFootPrint Then
                                ' Example: P1 with port application A gives "P1-A O-ring", and a
                                ' non-footprint destination gives "P1 O-ring". A cut-and-paste
                                ' keeps the original ID.
                                CompId = oDestinationCavData.ComponentID + "-" + oDestinationCavData.PortApplicationName + " O-ring"

                            Else
                                CompId = oDestinationCavData.ComponentID + " O-ring"
                            End If
                        End If

                        Dim oMachID As String = oOR.MachiningID
                        ' Only a cut-and-paste with a non-blank machining ID keeps that ID; every
                        ' other case uses "?".
                        If (oMachID.Trim = "") Or (Not CutAndPaste) Then oMachID = "?"
                        If oDestinationCavData.IsVirtual Then
                            ' Packs both machining sets into eight slots in the order operation,
                            ' tool, diameter, depth, so the virtual builder gets them in one
                            ' array.
                            Dim orinmachs(7) As String
                            orinmachs(0) = oOR.MachineOperation1
                            orinmachs(1) = oOR.MachineTool1
                            orinmachs(2) = oOR.MachineDia1
                            orinmachs(3) = oOR.MachineDepth1
                            orinmachs(4) = oOR.MachineOperation2
                            orinmachs(5) = oOR.MachineTool2
                            orinmachs(6) = oOR.MachineDia2
                            orinmachs(7) = oOR.MachineDepth2
                            oOringGroove.CreateOringVirtualGroove(oDestinationCavData, oOR.GrooveRadius, oOR.Diameter, oOR.GrooveWidth, oOR.GrooveDepth, oOR.OringDashNumber, oOR.IsCounterbore, evaluateCircleDia(oDestinationCavData.Circle0Dia), CompId, swOringFeat, orinmachs, bSeparateIDForOring, oMachID, Nothing, True)

                            ' The machining ID is written to the virtual groove after it is
                            ' created. Failures here are ignored so that the loop goes on to the
                            ' next O-ring.
                            Try
                                If Not swOringFeat Is Nothing Then
                                    Dim oOrinCavData As New CavityData(swApp, swOringFeat, swApp.ActiveDoc, LengthUnit)
                                    If oOrinCavData.PrepareCavityForRead Then
                                        oOrinCavData.CavityIDMachining = oMachID
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                        Else
                            ' Solid grooves get their two machining sets and their machining ID
                            ' written onto the new feature, rather than passed in at creation as
                            ' the virtual grooves are.
                            oOringGroove.CreateOringGroove(oDestinationCavData, oOR.GrooveRadius, oOR.Diameter, oOR.GrooveWidth, oOR.GrooveDepth, oOR.OringDashNumber, oOR.IsCounterbore, evaluateCircleDia(oDestinationCavData.Circle0Dia), CompId, swOringFeat, bSeparateIDForOring, oMachID, Nothing, True)
                            oOringGroove = Nothing
                            If Not swOringFeat Is Nothing Then
                                Dim oOrinCavData As New CavityData(swApp, swOringFeat, swApp.ActiveDoc, LengthUnit)
                                If oOrinCavData.PrepareCavityForRead Then
                                    oOrinCavData.SetMachineOperation(1, oOR.MachineOperation1)
                                    oOrinCavData.SetMachineTool(1, oOR.MachineTool1)
                                    oOrinCavData.SetMachineDia(1, oOR.MachineDia1)
                                    oOrinCavData.SetMachineDepth(1, oOR.MachineDepth1)

                                    oOrinCavData.SetMachineOperation(2, oOR.MachineOperation2)
                                    oOrinCavData.SetMachineTool(2, oOR.MachineTool2)
                                    oOrinCavData.SetMachineDia(2, oOR.MachineDia2)
                                    oOrinCavData.SetMachineDepth(2, oOR.MachineDepth2)
                                    oOrinCavData.CavityIDMachining = oMachID
                                End If
                                oOrinCavData = Nothing

                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any exception stops the rest of the copy. Items created before the failure stay in
            ' the part.
            MsgBox(ex.Message)
        End Try

    End Sub

    ' Added to insert the Cavity between the face created by Evaluate3dPoint
    Private Function checkIfPointLiesOnFace(ByRef oface As SolidWorks.Interop.sldworks.Face2, ByRef oPoint As SolidWorks.Interop.sldworks.MathPoint) As Boolean

        ' Treats the point as lying on the face when the closest point on the face matches it in
        ' X, Y and Z, each difference judged by IsTendsToZero. Neither ByRef argument is changed.
        Dim vPointArray As Object
        vPointArray = oface.GetClosestPointOn(oPoint.ArrayData(0), oPoint.ArrayData(1), oPoint.ArrayData(2))

        If IsTendsToZero(oPoint.ArrayData(0) - vPointArray(0)) And IsTendsToZero(oPoint.ArrayData(1) - vPointArray(1)) And IsTendsToZero(oPoint.ArrayData(2) - vPointArray(2)) Then
            checkIfPointLiesOnFace = True
        Else
            checkIfPointLiesOnFace = False
        End If
        vPointArray = Nothing
    End Function

    ''' <summary>
    ''' Moves a slot's centre so that it keeps its offset from its parent cavity's centre once that
    ''' centre is placed at TargetPoint. Example: parent at (0,0,0), slot at (0.01,0,0) and target
    ''' at (0.05,0,0) put the slot at (0.06,0,0) in internal units, which is then converted back.
    ''' </summary>
    Public Sub ChangeSlotCPAccordingToOffset(ByVal ParentCavityData As CavityData, ByVal cSlotData As CSlot, ByVal TargetPoint As SolidWorks.Interop.sldworks.MathPoint)
        Dim oUtil As New VESTReadCavityData980.Extensions.classes.Utility
        Dim oMathUtility As SolidWorks.Interop.sldworks.MathUtility = swApp.GetMathUtility
        Dim pPoint, pWorldCode As SolidWorks.Interop.sldworks.MathPoint
        ' The parent centre is subtracted from an internal-unit point below, so it has to be in
        ' internal units too, and TargetPoint must be in those units as well.
        ParentCavityData.CavityCenterModelCord(pPoint)
        Dim pCode(2) As Double
        pCode(0) = oUtil.ChangeValueInInternalUnit(cSlotData.SlotCenterModelCord.X, LengthUnit)
        pCode(1) = oUtil.ChangeValueInInternalUnit(cSlotData.SlotCenterModelCord.Y, LengthUnit)
        pCode(2) = oUtil.ChangeValueInInternalUnit(cSlotData.SlotCenterModelCord.Z, LengthUnit)
        pWorldCode = oMathUtility.CreatePoint(pCode)

        ' The offset vector runs from the parent centre to the slot centre.
        Dim vOffset As SolidWorks.Interop.sldworks.MathVector = pWorldCode.ConvertToVector().Subtract(pPoint.ConvertToVector)
        Dim VActualPoint As SolidWorks.Interop.sldworks.MathPoint = TargetPoint.AddVector(vOffset)
        Dim vOffsetActualArray(2) As Double
        ' Converts the shifted point back to document units before storing it, because
        ' SlotCenterModelCord is read in those units above.
        vOffsetActualArray(0) = oUtil.GetValueFromInternalUnit(VActualPoint.ArrayData(0), LengthUnit)
        vOffsetActualArray(1) = oUtil.GetValueFromInternalUnit(VActualPoint.ArrayData(1), LengthUnit)
        vOffsetActualArray(2) = oUtil.GetValueFromInternalUnit(VActualPoint.ArrayData(2), LengthUnit)
        VActualPoint = oMathUtility.CreatePoint(vOffsetActualArray)
        cSlotData.SlotCenterModelCord = oUtil.MathPointToUnitPoint(VActualPoint)
        oUtil = Nothing
        oMathUtility = Nothing
    End Sub
#End Region


End Class
