' Handles the OK button of the location form. It checks the platform revision and the footprint
' placement, then the net names and the drill diameter, and then runs the command held in
' strCommandName: insert, copy, cut or insert from schematic. All of this runs in cmdOK_Click,
' which reads and writes state shared with the rest of the form and the program: oCavityStruct,
' partDoc, the connecting cavities, the drag and triad objects, and the owning insert, copy and
' cut forms. Undo recording starts before any change to the part and is closed either on success
' or in the outer Catch. Graphics and the feature tree are switched off around each UpdateCavities
' call and switched back on afterwards.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980
Imports VESTManifold980
Imports VESTNetColor980
Imports VESTColorCavity980

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form
#Region "Fromcmdok"
    ''' <summary>
    ''' Checks run in a fixed order: revision, footprint placement, net names, drill diameter. The
    ''' first check that fails shows a message and returns. A failed revision check or a declined
    ''' net prompt also closes the form. The other failures leave it open so the user can correct
    ''' the input.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim RevisionNumber As String = ""
        Dim versionNo As String = "27"
        ' The revision reported by the running application is passed with "27" to
        ' CompareSolidWorksVersion. A False result shows the upgrade message and closes the form
        ' before anything else happens.
        RevisionNumber = swApp.RevisionNumber()
        If oLayoutVariables.CompareSolidWorksVersion(RevisionNumber, versionNo) = False Then
            MsgBox(resManager.GetString("Mdtools980SupportsSolidworks2019AndHigher") & resManager.GetString("AS4") & vbCrLf & resManager.GetString("PleaseUpgradeYourSolidworksToUseMdtools980"), MsgBoxStyle.Critical, "MDTools")
            Me.Close()
            Exit Sub
        End If
        Dim bIsSetToHasBlock, bFPOutsideBlock As Boolean
        Dim FPEntity As String
        Dim x As Integer
        Dim cavityIndex As Integer
        Dim sNetName As String
        bIsSetToHasBlock = False
        bFPOutsideBlock = False
        FPEntity = ""
        ' If IsFPOutsideBlock returns True, the flags and FPEntity passed in decide which message
        ' appears, and the handler then ends without inserting and without closing the form.
        If IsFPOutsideBlock(bIsSetToHasBlock, bFPOutsideBlock, FPEntity) Then
            If bIsSetToHasBlock = True Then
                If FPEntity <> "" Then
                    ' FPEntity is compared case-insensitively with BH, DH, CV and Port, and each
                    ' has its own message. Any other value, or an empty one, shows nothing, but
                    ' the handler still ends.
                    If FPEntity.ToUpperInvariant = "BH".ToUpperInvariant Then
                        MsgBox(resManager.GetString("BoltHolesOfTheFootprintAreOusideTheManifold") & " " & resManager.GetString("RelocateTheFootprintSuchThatItIntersectsTheManifold"), MsgBoxStyle.Critical, "MDTools")
                    ElseIf FPEntity.ToUpperInvariant = "DH".ToUpperInvariant Then
                        MsgBox(resManager.GetString("DrillHolesOfTheFootprintAreOusideTheManifold") & " " & resManager.GetString("RelocateTheFootprintSuchThatItIntersectsTheManifold"), MsgBoxStyle.Critical, "MDTools")
                    ElseIf FPEntity.ToUpperInvariant = "CV".ToUpperInvariant Then
                        MsgBox(resManager.GetString("CartridgeValvesOfTheFootprintAreOusideTheManifold") & " " & resManager.GetString("RelocateTheFootprintSuchThatItIntersectsTheManifold"), MsgBoxStyle.Critical, "MDTools")
                    ElseIf FPEntity.ToUpperInvariant = "Port".ToUpperInvariant Then
                        MsgBox(resManager.GetString("The") & " " & FPEntity & " " & resManager.GetString("OfFootprint") & " " & resManager.GetString("DoesNotIntersectTheManifold") & " " & resManager.GetString("RelocateTheFootprintSuchThatItIntersectsTheManifold"), MsgBoxStyle.Critical, "MDTools")
                    End If
                End If
            Else
                ' When the part is not set to a block, the message appears only if bFPOutsideBlock
                ' is set, and the entity name is placed inside the text.
                If bFPOutsideBlock = True Then
                    If FPEntity <> "" Then
                        MsgBox(resManager.GetString("The") & " " & FPEntity & " " & resManager.GetString("OfFootprint") & " " & resManager.GetString("DoesNotIntersectTheManifold") & " " & resManager.GetString("RelocateTheFootprintSuchThatItIntersectsTheManifold"), MsgBoxStyle.Critical, "MDTools")
                    End If
                End If
            End If
        Else
            ' cavityIndex stays 0 unless a port below is picked.
            cavityIndex = 0
            ' For cavity types other than PORT, DH and BH, the first port whose diameter evaluates
            ' to 0 is picked. For example, port diameters 10, 0, 8 give cavityIndex 2. If no port
            ' evaluates to 0, the index stays 0. PORT, DH and BH types always use 1.
            If UCaseN(oCavityStruct.CavityType) <> "PORT" And UCaseN(oCavityStruct.CavityType) <> "DH" And UCaseN(oCavityStruct.CavityType) <> "BH" Then
                For x = 1 To oCavityStruct.NumberofPorts
                    If (evaluateCircleDia(oCavityStruct.GetPortDiameter(x)) = 0) Then
                        cavityIndex = x
                        Exit For
                    End If
                Next
            Else
                cavityIndex = 1
            End If
            ' Reads the net name from the insert form's text box that matches cavityIndex. An
            ' index of 0 or above 6 matches no Case, and BH types are skipped, so sNetName is left
            ' unset. Errors from the form are ignored.
            Try
                If (Not oInsertCavityFormObj Is Nothing) Then
                    If (UCaseN(oCavityStruct.CavityType) <> "BH") Then
                        Select Case cavityIndex
                            Case 1
                                sNetName = oInsertCavityFormObj._txtNetName_0.Text
                            Case 2
                                sNetName = oInsertCavityFormObj._txtNetName_1.Text
                            Case 3
                                sNetName = oInsertCavityFormObj._txtNetName_2.Text
                            Case 4
                                sNetName = oInsertCavityFormObj._txtNetName_3.Text
                            Case 5
                                sNetName = oInsertCavityFormObj._txtNetName_4.Text
                            Case 6
                                sNetName = oInsertCavityFormObj._txtNetName_5.Text
                        End Select
                    End If
                End If
            Catch ex As Exception
            End Try
            '-- Checking netnames of the traversing cavities are equal or not
            If (strCommandName = "Insert Cavity") Then
                ' Runs only when both names are non-blank after trimming. The names are compared
                ' after Trim through UCaseN. If they differ, OK continues and Cancel closes the
                ' form.
                If ((Trim(sOriginalNetName) <> "") And (sNetNameCavity1 <> "")) Then
                    If (UCaseN(Trim(sNetNameCavity1)) <> UCaseN(Trim(sOriginalNetName))) Then
                        If (MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "MDTools") = MsgBoxResult.Ok) Then
                        Else
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' Same check as the Insert Cavity branch, applied to all other commands.
                If ((Trim(sOriginalNetName) <> "") And (sNetNameCavity1 <> "")) Then
                    If UCaseN(Trim(sNetNameCavity1)) <> UCaseN(Trim(sOriginalNetName)) Then
                        If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "MDTools") = MsgBoxResult.Ok Then
                        Else
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' IsOK is set before the diameter checks, so an early exit below leaves it True.
            IsOK = True
            ' Rejects an entered diameter that is empty, "0", or negative, or that tends to zero
            ' once converted to internal units with LengthUnit. The check applies only when the
            ' structure's own drill diameter does not evaluate to 0. For example, with a structure
            ' diameter of 0, an empty box passes.
            If ((txtDrillDiameter.Text = "" Or txtDrillDiameter.Text = "0" Or evaluateCircleDia(txtDrillDiameter.Text) < 0 Or oUtil.IsTendsToZero(oUtil.ChangeValueInInternalUnit(evaluateCircleDia(txtDrillDiameter.Text), LengthUnit))) And Not (evaluateCircleDia(oCavityStruct.GetDrillDia()) = 0)) Then
                MsgBox(resManager.GetString("DrillDiameterShouldBeGreaterThan"), MsgBoxStyle.Information, "MDTools")
                txtDrillDiameter.Focus()
                Exit Sub
            End If
            ' The upper limit applies only when MaxCircle12Dia is positive. The comparison is
            ' strict: with a maximum of 12, an entry of 12 passes and 12.5 is refused.
            If evaluateCircleDia(oCavityStruct.MaxCircle12Dia) > 0 Then
                If evaluateCircleDia(txtDrillDiameter.Text) > evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                    MsgBox(resManager.GetString("DrillDiameterCannotBeGreaterThan") & oCavityStruct.MaxCircle12Dia & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                    txtDrillDiameter.Focus()
                    Exit Sub
                End If
            End If
            ' The entry must be strictly below a positive LastStepDia. For example, with
            ' LastStepDia 8, an entry of 8 is refused and 7.9 passes.
            If LastStepDia > 0 And LastStepDia <= evaluateCircleDia(txtDrillDiameter.Text) Then
                MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & LastStepDia & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                txtDrillDiameter.Focus()
                Exit Sub
            End If
            Try
                ' Drops the drag handler and the triad, and removes the manipulator from the view
                ' before releasing it. Errors here are ignored so that insertion can still go
                ' ahead.
                If (Not swDragHdlr Is Nothing) Then
                    swDragHdlr = Nothing
                End If
                If (Not swManip Is Nothing) Then
                    swManip.Remove()
                    swManip = Nothing
                End If
                If (Not swTriad Is Nothing) Then
                    swTriad = Nothing
                End If
            Catch ex As Exception
            End Try
            Try
                ' Moves the cavity to the typed X and Y only when both are numeric. Otherwise the
                ' handler returns with the form open. Errors raised inside ChangeCavityLocation
                ' are swallowed and processing continues.
                If (IsNumeric(txtXVal.Text) And IsNumeric(txtYVal.Text)) Then
                    ChangeCavityLocation(True, False, False, False, True)
                Else
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            ' Clears the selection checkboxes, marks the form as not cancelled and stops further
            ' selection before the part is changed.
            If (chkSlectface.Checked = True) Then chkSlectface.Checked = False
            If (chkConnectingCavity1.Checked = True) Then chkConnectingCavity1.Checked = False
            If (chkConnectingCavity2.Checked = True) Then chkConnectingCavity2.Checked = False
            If (chkWallThciknessCavity1.Checked = True) Then chkWallThciknessCavity1.Checked = False
            oPartDoc = Nothing
            isCancel = False
            StopSelection = True
            '-- To Disable the OK and Cancel Buttons
            Try
                ' Disables both buttons so a second click cannot start another insertion. The
                ' pressure refusals and the outer Catch turn them back on.
                cmdOK.Enabled = False
                cmdCancel.Enabled = False
            Catch ex As Exception

            End Try
            '-- Before starting actual cavity insertion bottompart hide
            If Not oBottomPrtCav1 Is Nothing Then
                ' Each bottom part is hidden once and its reference set to Nothing, so later code
                ' does not hide it again.
                oBottomPrtCav1.Hide(partDoc)
                oBottomPrtCav1 = Nothing
            End If
            If Not oBottomPrtCav2 Is Nothing Then
                oBottomPrtCav2.Hide(partDoc)
                oBottomPrtCav2 = Nothing
            End If
            Try
                If (strCommandName <> "Insert Cavity") Then
                    ' Undo recording starts for every command except Insert Cavity. It is closed
                    ' at the end of the block or in the outer Catch.
                    partDoc.Extension.StartRecordingUndoObject()
                End If
                If (ConnectingCavity1 IsNot Nothing) Then
                    Dim swFeatVeri As Entity
                    ' GetSafeEntity gives a face reference that stays valid through the rebuild
                    ' UpdateCavities can cause. It is put back into oFaceToInsert after the
                    ' update.
                    swFeatVeri = oFaceToInsert
                    swFeatVeri = swFeatVeri.GetSafeEntity()
                    Dim swFeatMgr As FeatureManager
                    swFeatMgr = partDoc.FeatureManager
                    ' Graphics, the feature tree and display-on-add are switched off around
                    ' UpdateCavities. Because its errors are caught inside, these settings are
                    ' always switched back on below.
                    partDoc.ActiveView.EnableGraphicsUpdate = False
                    swFeatMgr.EnableFeatureTree = False
                    swFeatMgr.EnableFeatureTreeWindow = False
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)
                    Try
                        '-- Update cavities whether its blocked portion of the physical location change or not
                        '-- because block boundary change will change the physical location of the virtual cavity
                        UpdateCavities()
                    Catch ex As Exception
                    End Try
                    partDoc.SetAddToDB(False)
                    partDoc.SetDisplayWhenAdded(True)

                    swFeatMgr.EnableFeatureTree = True
                    swFeatMgr.EnableFeatureTreeWindow = True
                    partDoc.ActiveView.EnableGraphicsUpdate = True
                    oFaceToInsert = swFeatVeri
                End If
                Dim oMU As MathUtility
                ' GetNearestPointOnFace takes the x, y and z of oNewCavityCenterPt with
                ' oFaceToInsert and the math utility, and gives the insertion point used by every
                ' command below.
                oMU = swApp.GetMathUtility()
                oPointToInsert = EnumAndConst.GetNearestPointOnFace(oMU, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                FootPrintRotation = evaluateCircleDia(oCavityStruct.FPEnvelopeAngle)
                ' The default depth is rounded to 5 decimals, so 12.3456789 becomes 12.34568.
                NewCavityDepth = System.Math.Round(CDbl(oCavityStruct.GetDrillDepth()), 5)
                If Not ConnectingCavity1 Is Nothing Then
                    If (evaluateCircleDia(txtDrillDiameter.Text) > 0) Then
                        ' Keeps the larger of dFinalDia and a positive entered diameter. For
                        ' example, dFinalDia 6 with an entry of 5 stores 6, and an entry of 7
                        ' stores the text "7".
                        If dFinalDia <= evaluateCircleDia(txtDrillDiameter.Text) Then
                            oCavityStruct.SetDrillDia(txtDrillDiameter.Text)
                        Else
                            oCavityStruct.SetDrillDia(dFinalDia)
                        End If
                    End If
                    ' When full-bore depth is on, the depth is rounded to nDecimalDepth instead of
                    ' 5 places. GetDrillDepthAccToPrecision then adjusts it using the drill
                    ' diameter and the circle angle at the drill index.
                    If oLayoutVariables.IsFullBoreDepth = True Then
                        NewCavityDepth = System.Math.Round(CDbl(oCavityStruct.GetDrillDepth()), nDecimalDepth)
                    End If
                    Dim drillIndex As Integer = oLayoutVariables.GetDrillIndexFromStructure(oCavityStruct)
                    NewCavityDepth = oLayoutVariables.GetDrillDepthAccToPrecision(NewCavityDepth, oCavityStruct.GetDrillDia(), oCavityStruct.GetCircleAngle(drillIndex), nDecimalDepth)
                End If

                ' Stores the depth for every command, whether or not it was adjusted above.
                oCavityStruct.SetDrillDepth(NewCavityDepth)
                ' The rated-pressure check runs only for Insert Cavity and InsertfromSchematic,
                ' and only when the part's options ask for it and the cavity is a construction
                ' port. Any error inside it is ignored and insertion continues.
                If strCommandName = "Insert Cavity" Or strCommandName = "InsertfromSchematic" Then
                    Try
                        Dim oEnergyEfficiencyOptions As EEOptions
                        oEnergyEfficiencyOptions = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, swApp.ActiveDoc)
                        Dim bReadFromXML As Boolean = False
                        Dim sUnitString As String = ""
                        If oEnergyEfficiencyOptions.CheckXPortRatingAtInsertion = True And cavity.IsConstructionPort = True Then
                            ' If the stored manifold XML parses, its length unit is passed to
                            ' every pressure conversion below. Otherwise bReadFromXML stays False
                            ' and the unit string stays empty.
                            Dim retval As String = GetStoredManifoldDataHI(swApp.ActiveDoc)
                            If retval.Trim <> String.Empty Then
                                Dim oMani As Manifold = New Manifold()
                                If oMani.ReadFromXMLString(retval.Trim) = True Then
                                    bReadFromXML = True
                                    sUnitString = oMani.LengthUnit.Trim()
                                End If
                                oMani = Nothing
                            End If
                            Dim sPressureUnit As String = ""
                            sPressureUnit = GetpartPressureUnit(swApp, swApp.ActiveDoc)
                            Dim structurePressure As Double = ConvertPressureToCurrentUnit(swApp, cavity.MaxPressure, sPressureUnit, bReadFromXML, sUnitString)
                            Dim oNetColor As CNetColor = New CNetColor
                            ' With both nets named and a rated pressure given, the first net's
                            ' pressure is compared. If it converts to 0, the second net's pressure
                            ' is used instead. For example, rated 200, first net 0 and second net
                            ' 250 gives a prompt showing 250.
                            If Cav1NetName.Trim() <> "" And Cav2NetName.Trim() <> "" And cavity.MaxPressure.Trim() <> "" Then
                                Dim St1PressureCavity1 As String
                                Dim St1PressureCavity2 As String
                                Call oNetColor.GetNetMaxPressure(swApp, Cav1NetName, St1PressureCavity1, swApp.ActiveDoc)
                                Call oNetColor.GetNetMaxPressure(swApp, Cav2NetName, St1PressureCavity2, swApp.ActiveDoc)
                                Dim SecondaryPressure As Double = ConvertPressureToCurrentUnit(swApp, St1PressureCavity1, sPressureUnit, bReadFromXML, sUnitString)
                                Dim ThirdPressure As Double = ConvertPressureToCurrentUnit(swApp, St1PressureCavity2, sPressureUnit, bReadFromXML, sUnitString)
                                If (SecondaryPressure = 0) Then
                                    If (ThirdPressure > structurePressure) Then
                                        ' Answering No re-enables both buttons and returns with
                                        ' the form still open, so the user can change the input.
                                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & structurePressure & " " & sPressureUnit & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & ThirdPressure & " " & sPressureUnit & ")." & vbCrLf & resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                                            cmdOK.Enabled = True
                                            cmdCancel.Enabled = True
                                            Exit Sub
                                        End If
                                    End If
                                Else
                                    If (SecondaryPressure > structurePressure) Then
                                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & structurePressure & " " & sPressureUnit & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & SecondaryPressure & " " & sPressureUnit & ")." & vbCrLf & resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                                            cmdOK.Enabled = True
                                            cmdCancel.Enabled = True
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            ElseIf Cav1NetName.Trim() <> "" Then
                                Dim St1PressureCavity1 As String
                                Call oNetColor.GetNetMaxPressure(swApp, Cav1NetName, St1PressureCavity1, swApp.ActiveDoc)
                                Dim SecondaryPressure As Double = ConvertPressureToCurrentUnit(swApp, St1PressureCavity1, sPressureUnit, bReadFromXML, sUnitString)
                                If (SecondaryPressure <> 0) Then
                                    If (SecondaryPressure > structurePressure) Then
                                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & structurePressure & " " & sPressureUnit & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & SecondaryPressure & " " & sPressureUnit & ")." & vbCrLf & resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                                            cmdOK.Enabled = True
                                            cmdCancel.Enabled = True
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            ElseIf Cav2NetName.Trim() <> "" Then
                                Dim St1PressureCavity2 As String
                                Call oNetColor.GetNetMaxPressure(swApp, Cav2NetName, St1PressureCavity2, swApp.ActiveDoc)
                                Dim ThirdPressure As Double = ConvertPressureToCurrentUnit(swApp, St1PressureCavity2, sPressureUnit, bReadFromXML, sUnitString)
                                If (ThirdPressure <> 0) Then
                                    If (ThirdPressure > structurePressure) Then
                                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & structurePressure & " " & sPressureUnit & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & ThirdPressure & " " & sPressureUnit & ")." & vbCrLf & resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                                            cmdOK.Enabled = True
                                            cmdCancel.Enabled = True
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                            ' The net colour helper and the options object are released once the
                            ' check is done.
                            oNetColor = Nothing
                        End If
                        oEnergyEfficiencyOptions = Nothing
                    Catch ex As Exception
                    End Try
                End If


                If (strCommandName = "Insert Cavity") Then
                    ' The revolution builder is created on entry to this branch but is used only
                    ' when neither the virtual path nor the insert form applies.
                    Dim oCavRev As New CavityByRevolution(swApp, partDoc, LengthUnit)
                    If (evaluateCircleDia(txtDrillDiameter.Text) > 0) Then
                        ' Applies the same larger-of rule as above, then records the final
                        ' diameter in NewCavityDia.
                        If dFinalDia <= evaluateCircleDia(txtDrillDiameter.Text) Then
                            oCavityStruct.SetDrillDia(txtDrillDiameter.Text)
                        Else
                            oCavityStruct.SetDrillDia(dFinalDia)
                        End If
                    End If
                    NewCavityDia = oCavityStruct.GetDrillDia()
                    If (IsVirtualCavity = True) Then
                        If objMDToolsBrowser IsNot Nothing Then
                            ' differUpdate is held True while the virtual footprint is built. It
                            ' is reset and the browser refreshed once, after the undo object is
                            ' closed.
                            objMDToolsBrowser.differUpdate = True
                        End If

                        Dim oTempCavityStructColl() As CCavityStructure
                        ' Copies the one-based port collection into a zero-based array, running
                        ' changePortInformation on each item. For example, 3 ports fill indices 0
                        ' to 2. If the cavity is not a footprint, or the collection is Nothing,
                        ' the array stays Nothing and is passed that way.
                        If Not oCavityStructColl Is Nothing And oCavityStruct.IsFootPrint Then
                            Dim PortCount As Integer
                            Dim index As Integer
                            Dim oTempCavityStruct As CCavityStructure
                            PortCount = oCavityStructColl.Count
                            For index = 1 To PortCount
                                oTempCavityStruct = New CCavityStructure
                                oTempCavityStruct = oCavityStructColl.Item(index)
                                ReDim Preserve oTempCavityStructColl(index - 1)
                                '-- But make virtual cavity port information for each port
                                changePortInformation(oTempCavityStruct)
                                oTempCavityStructColl(index - 1) = oTempCavityStruct
                            Next
                        End If
                        If (Not oGraphics Is Nothing) Then
                            ' Clears any preview graphics before the real virtual feature is
                            ' inserted.
                            oGraphics.CleanUP()
                            oGraphics = Nothing
                        End If
                        changePortInformation(oCavityStruct)
                        ' The virtual footprint is built from the main structure and the port
                        ' array, then inserted at the face, point and rotation computed earlier.
                        Dim newVirtualCavity As New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, oTempCavityStructColl)
                        If (Not newVirtualCavity Is Nothing) Then
                            newVirtualCavity.ComponetID = oCavityStruct.ComponentID
                            newVirtualCavity.InsertCavity(oFaceToInsert, oPointToInsert, FootPrintRotation, True, True)
                        End If
                        Try
                            ' Mandatory O-rings are added first, then undercuts. Their errors are
                            ' ignored, so the virtual cavity stays in place even if these fail.
                            InsertMandatoryORingIfExistForVirtualCavity(swApp, oCavityStruct, oCavityStructColl)
                            InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, oCavityStruct, oCavityStructColl)
                        Catch ex As Exception
                        End Try
                        ' Closes the undo object under the InsertCavity label and then clears the
                        ' undo list.
                        partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("InsertCavity"), True)
                        partDoc.ClearUndoList()
                        newVirtualCavity = Nothing
                        If objMDToolsBrowser IsNot Nothing Then
                            objMDToolsBrowser.differUpdate = False
                        End If
                        If objMDToolsBrowser IsNot Nothing Then
                            objMDToolsBrowser.UpdateBrowser()
                        End If
                        ' The insert dialog closes or comes back, as after a cavity not virtual.
                        If oInsertCavityFormObj IsNot Nothing Then oInsertCavityFormObj.InsertSelectedCavity(False)
                    ElseIf oInsertCavityFormObj IsNot Nothing Then
                        ' The insert dialog inserts its cavity, then closes or, in multiple mode,
                        ' comes back for the next one.
                        oInsertCavityFormObj.InsertSelectedCavity(False)
                    Else
                        ' Direct insertion by revolution when there is no insert form. The Boolean
                        ' result is not acted on.
                        If (oCavRev.InsertCavity(oCavityStruct, oCavityStructColl, oCavityStruct.CavityName, 0, 0, Nothing)) Then
                        End If
                    End If
                ElseIf strCommandName = "Copy Cavity" Then
                    ' Copy and cut hand the work to their own forms, which read the location
                    ' already set above.
                    oCopyCavityFormObj.ExecuteCopyCavity(False)
                ElseIf strCommandName = "Cut Cavity" Then
                    oCutCavityFormObj.ExecuteCutCavity(True)
                ElseIf strCommandName = "InsertfromSchematic" Then
                    oInsertCavityFormObj.InsertSelectedCavity(True)
                    ' After a schematic insert, a change identifier is stored that marks the part
                    ' as modified.
                    DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.ePartIsModified, False, False, False, False, False, False, False, False)
                End If

                '-- Update the color of the rotated holes
                Try
                    ' If ConnectingCavity1 is Nothing, its type is not tested and only the second
                    ' connecting cavity is coloured.
                    If Not (IsVirtualCavity) And (ConnectingCavity1 Is Nothing OrElse ConnectingCavity1.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant) Then
                        ' Runs only for non-virtual cavities, and only when the first connecting
                        ' cavity is absent or is an AdvHoleWzd feature. Each connecting cavity
                        ' that exists is recoloured. Errors are ignored.
                        Dim objColoring As New Coloring(swApp, partDoc, LengthUnit)
                        If Not (ConnectingCavity1 Is Nothing) Then
                            objColoring.ColorCavityWithCavityObject(ConnectingCavity1, "", Nothing, Nothing, True)
                        End If
                        If Not (ConnectingCavity2 Is Nothing) Then
                            objColoring.ColorCavityWithCavityObject(ConnectingCavity2, "", Nothing, Nothing, True)
                        End If
                        objColoring = Nothing
                    End If
                Catch ex As Exception
                End Try
                ' Rebuilds the part once every command has finished, before any second update of
                ' virtual cavities.
                partDoc.EditRebuild3()
                If IsVirtualCavity Then

                    ' For virtual cavities with a first connecting cavity, cavities are updated
                    ' again after the rebuild, using the same switch-off and restore sequence as
                    ' before the insertion.
                    If Not ConnectingCavity1 Is Nothing Then
                        Dim oFeatureManager As FeatureManager
                        oFeatureManager = partDoc.FeatureManager
                        partDoc.ActiveView.EnableGraphicsUpdate = False
                        oFeatureManager.EnableFeatureTree = False
                        oFeatureManager.EnableFeatureTreeWindow = False
                        partDoc.SetAddToDB(True)
                        partDoc.SetDisplayWhenAdded(False)
                        Try
                            '-- Update cavities whether its blocked portion of the physical location change or not
                            '-- because block boundary change will change the physical location of the virtual cavity
                            UpdateCavities()
                        Catch ex As Exception
                        End Try
                        partDoc.SetAddToDB(False)
                        partDoc.SetDisplayWhenAdded(True)

                        oFeatureManager.EnableFeatureTree = True
                        oFeatureManager.EnableFeatureTreeWindow = True
                        partDoc.ActiveView.EnableGraphicsUpdate = True
                    End If
                End If
                ' Closes the undo recording started earlier. For virtual cavities the undo list is
                ' then cleared.
                If (strCommandName <> "Insert Cavity") Then
                    partDoc.Extension.FinishRecordingUndoObject(strCommandName)
                    If IsVirtualCavity Then
                        partDoc.ClearUndoList()
                    End If
                End If
                ' The form closes only on this success path. The failure path below leaves it open
                ' with the buttons turned back on.
                Me.Close()
                oPartDoc = Nothing
            Catch ex As Exception
                ' Closes any open undo recording before showing the error, so the part is not left
                ' recording. Errors from closing it are ignored.
                Try
                    If (strCommandName <> "Insert Cavity") Then
                        partDoc.Extension.FinishRecordingUndoObject(strCommandName)
                    End If
                Catch ex2 As Exception
                End Try
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                Try
                    ' Re-enables both buttons so the user can retry after the error message.
                    cmdOK.Enabled = True
                    cmdCancel.Enabled = True
                Catch ex1 As Exception
                End Try
            End Try
        End If
    End Sub
#End Region
End Class
