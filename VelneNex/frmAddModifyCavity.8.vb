' Handles the OK button of the add/modify cavity form: it validates the port and net grid, the
' construction-port pressure rating, the step diameters against a maximum, the alpha and beta
' angles and the component ID, and only then starts changing the part. Edits run inside one undo
' record, with the feature tree and graphics turned off. Each text box's Tag holds its value as
' loaded, so only fields whose text differs from the Tag are written into CavityDataToEdit before
' Update applies them to the model. Feature errors are then resolved, the cavity is recoloured,
' and the document state is restored either at the end of the handler or by RestoreEditState on a
' failure path.
Imports VestLocalization.ResourceHandler
Imports VestLocalization.VestException

Imports VESTCavityStructure980.My.Resources
Imports VESTLockCheck980.VestLock

Imports VESTReadCavityData980
Imports VESTReadCavityData980.EnumAndConst
Imports VESTReadCavityData980.Extensions.classes

Imports VESTCavityBrowser980.CavityBrowseData

Imports system.Math
Imports VESTCavityStructure980.CommonFunctions
Imports VESTReadCavityData980.Extensions
Imports VESTDatabaseutility980.Utility
Imports VESTNetColor980
Imports VESTNetColor980.CNetColor
Imports VESTCreateSlot980
Imports VESTAssyEnvelope980
Imports VESTManifold980
Imports VESTVirtualFeature980.VirtualFeature
Imports VESTDRC980.DRC
Imports SolidWorks.Interop.swconst


Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form


#Region "Click Events"

    '+++ Handles cmdOk (Update Cavity)
    Private Sub cmdOK_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdOK.Click

        '++++++++ check if two port has been detected not defined
        Try
            ' For CV cavities, the first NumberOfPorts rows are checked; read-only rows are
            ' skipped. Port cells 1 and 2 must both be non-null and must not both be blank,
            ' otherwise a message is shown and nothing is saved.
            If Not dataGridNetInfo.Rows Is Nothing Then
                If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant() = "CV".ToLowerInvariant() Then
                    For ndxRow As Int16 = 0 To cavity.NumberOfPorts - 1
                        Dim dgvRow As DataGridViewRow = dataGridNetInfo.Rows(ndxRow)
                        If dgvRow.ReadOnly = True Then Continue For
                        If dgvRow.Cells(1).Value Is Nothing Then
                            ' ndxRow is zero-based, so the first row is reported as port 1; the
                            ' blank check below reports the row's own cell 0 value instead.
                            MsgBox(resManager.GetString("PleaseEnterPort1") & ndxRow + 1 & " " & resManager.GetString("Details1"), MsgBoxStyle.Critical, "MDTools")
                            Exit Sub
                        End If
                        If dgvRow.Cells(2).Value Is Nothing Then
                            MsgBox(resManager.GetString("PleaseEnterPort1") & ndxRow + 1 & " " & resManager.GetString("Details1"), MsgBoxStyle.Critical, "MDTools")
                            Exit Sub
                        End If
                        ' Null cells were rejected just above, so ToString is safe here; the
                        ' message appears only when both cells are blank after trimming.
                        If dgvRow.Cells(1).Value.ToString.Trim = "".Trim And dgvRow.Cells(2).Value.ToString.Trim = "".Trim Then
                            MsgBox(resManager.GetString("PleaseEnterPort1") & dgvRow.Cells(0).Value & " " & resManager.GetString("Details1"), MsgBoxStyle.Critical, "MDTools")
                            Exit Sub
                        End If
                    Next
                End If
            End If


            ' Each editable row without error text pushes its connection type to its net, but only
            ' when the net name in Column2 is a key of CavityNetInfoColl. A row with error text
            ' stops the whole save, and the connection-type error is reported before the Column2
            ' error.
            Dim dgvRowstrConnType As String '++++ connection type
            If dataGridNetInfo.Rows.Count > 0 Then
                dgvRowstrConnType = String.Empty  'Connection type like OTS/OTV etc

                If CavityNetInfoColl IsNot Nothing Then

                    For Each dgvRow As DataGridViewRow In dataGridNetInfo.Rows 'Net info table row collection
                        If dgvRow.ReadOnly = True Then Continue For
                        If dgvRow.Cells(clmConnType.Index).ErrorText Is String.Empty And dgvRow.Cells(Column2.Index).ErrorText Is String.Empty Then

                            If CavityNetInfoColl.Contains(dgvRow.Cells(Column2.Index).Value) Then
                                dgvRowstrConnType = CavityNetInfoColl(dgvRow.Cells(Column2.Index).Value)
                                oNetInfo.SetNetType(swApp, dgvRow.Cells(Column2.Index).Value, dgvRowstrConnType, partDoc)
                            End If

                        Else
                            If dgvRow.Cells(clmConnType.Index).ErrorText IsNot String.Empty Then
                                MsgBox(dgvRow.Cells(clmConnType.Index).ErrorText, MsgBoxStyle.OkOnly, "MDTools")
                                Exit Sub
                            Else
                                MsgBox(dgvRow.Cells(Column2.Index).ErrorText, MsgBoxStyle.OkOnly, "MDTools")
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If


            ' The construction-port pressure check runs only when the part's energy-efficiency
            ' options enable it, a max pressure is entered and the first grid row names a net in
            ' cell 5; only row 0 is consulted.
            Dim oLayoutVar As New LayoutVariables(swApp, partDoc)
            Dim oEnergyEfficiencyOptions As EEOptions = oLayoutVar.GetEnergyEfficiencyOptionsFromPart(swApp, partDoc)
            Dim checkXPortRatingAtInsertion As Boolean = oEnergyEfficiencyOptions.CheckXPortRatingAtInsertion
            If cavity.IsConstructionPort AndAlso checkXPortRatingAtInsertion AndAlso txtMaxPressure.Text.Trim <> "" AndAlso dataGridNetInfo.Rows(0).Cells(5).Value.ToString.Trim <> "" Then

                ' If the part stores readable HI manifold data, its length unit is passed to the
                ' pressure conversions below; otherwise the flag stays False and the unit stays
                ' blank.
                Dim HIManifoldParameters As String = GetStoredManifoldDataHI(partDoc)
                Dim mnfData As Manifold = Nothing
                Dim HIManifoldValues As Boolean = False
                Dim strHIManifoldLengthUnit As String = ""
                If HIManifoldParameters.Trim <> String.Empty Then
                    mnfData = New Manifold
                    If mnfData.ReadFromXMLString(HIManifoldParameters.Trim) Then
                        HIManifoldValues = True
                        strHIManifoldLengthUnit = mnfData.LengthUnit.Trim
                    End If
                End If
                ' The manifold object is needed only to read its length unit, so it is released at
                ' once.
                mnfData = Nothing

                'get the net max pressure
                Dim oNetCol As New CNetColor
                Dim strpressureUnit As String = GetpartPressureUnit(swApp, partDoc).Trim
                Dim strMaxStoredPressure As String

                ' IIf evaluates both of its branches, but the enclosing condition already
                ' guarantees that the text is not blank, so the conversion input is never empty.
                Dim dMaxPressure As Double = IIf(txtMaxPressure.Text.Trim <> "", ConvertPressureToCurrentUnit(swApp, txtMaxPressure.Text.Trim, strpressureUnit, HIManifoldValues, strHIManifoldLengthUnit), 0)

                ' strMaxStoredPressure receives the net's stored maximum pressure here, and both
                ' values are converted to the part's pressure unit before they are compared.
                oNetCol.GetNetMaxPressure(swApp, dataGridNetInfo.Rows(0).Cells(5).Value.ToString, strMaxStoredPressure, partDoc)
                Dim dstoredMaxPressure As Double = ConvertPressureToCurrentUnit(swApp, strMaxStoredPressure.Trim, strpressureUnit, HIManifoldValues, strHIManifoldLengthUnit)
                ' Example: a port rated 200 against a net operating at 250 in the same unit raises
                ' the warning; No returns focus to the pressure box and aborts, Yes continues.
                If dMaxPressure < dstoredMaxPressure Then
                    If Windows.Forms.MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & dMaxPressure & " " & strpressureUnit & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & dstoredMaxPressure & " " & strpressureUnit & ")." & vbNewLine & resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                        txtMaxPressure.Focus()
                        Exit Sub
                    End If
                End If
            End If
            oEnergyEfficiencyOptions = Nothing


            ' Result keeps its default value unless a diameter prompt is shown, so the No check
            ' below passes when no prompt appeared.
            Dim Result As MsgBoxResult

            ''the beta angle can be blank so we should set it to zero so that we can enable alpha angle
            If MOrificePlug.evaluateCircleDia(txtAngleBeta.Text) = 0.0 Then
                ' Alpha is forced to zero whenever beta evaluates to zero, including a blank beta.
                Me.txtAngleAlpha.Text = "0"
            End If

            ' A False result from ValidatePortInfo aborts before the part is touched.
            If ValidatePortInfo() = False Then Exit Sub


            ' The maximum-diameter check applies only when a positive step 12 limit is stored.
            ' Step 12's diameter is compared first; when steps 1 and 12 both evaluate to zero,
            ' step 0's diameter is compared instead.
            If MOrificePlug.evaluateCircleDia(CavityDataToEdit.MaxCircle12Dia) > 0 Then

                If MOrificePlug.evaluateCircleDia(txtCircleDia(12).Text) > MOrificePlug.evaluateCircleDia(CavityDataToEdit.MaxCircle12Dia) Then
                    ' Example: a limit of 10 and a step 12 diameter of 12 ask whether to continue;
                    ' answering No aborts.
                    Result = MsgBox(resManager.GetString("kStep") & resManager.GetString("A12") & resManager.GetString("DiameterIsGreaterThanThe") & " " & maxDrillDiaStr & resManager.GetString("AS4") & vbNewLine & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, "MDTools")
                ElseIf MOrificePlug.evaluateCircleDia(txtCircleDia(1).Text) = 0 And MOrificePlug.evaluateCircleDia(txtCircleDia(12).Text) = 0 Then
                    If MOrificePlug.evaluateCircleDia(txtCircleDia(0).Text) > MOrificePlug.evaluateCircleDia(CavityDataToEdit.MaxCircle12Dia) Then
                        Result = MsgBox(resManager.GetString("kStep") & resManager.GetString("A0") & resManager.GetString("DiameterIsGreaterThanThe") & " " & maxDrillDiaStr & resManager.GetString("AS4") & vbNewLine & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, "MDTools")
                    End If
                End If
                If Result = MsgBoxResult.No Then Exit Sub
            End If


            ' The Validating handlers are called directly with fresh, uncancelled event arguments;
            ' if either one sets Cancel, the save is aborted.
            Dim Cancel As Boolean = False
            Dim eAlpha As New System.ComponentModel.CancelEventArgs(Cancel)
            txtAngleAlpha_Validating(txtAngleAlpha, eAlpha)
            Dim eBeta As New System.ComponentModel.CancelEventArgs(Cancel)
            txtAngleBeta_Validating(txtAngleBeta, eBeta)
            Cancel = eAlpha.Cancel Or eBeta.Cancel

            If Cancel = True Then Exit Sub
            If Trim(txtCavityID.Text) = "" Then
                MsgBox(resManager.GetString("TheComponentIdCannotBeBlank"), MsgBoxStyle.Information, "MDTools")
                txtCavityID.SelectionStart = 0
                txtCavityID.SelectionLength = Len(txtCavityID.Text)
                txtCavityID.Focus()
                Exit Sub
            ElseIf txtCavityID.Tag.ToString.Trim.ToUpperInvariant <> txtCavityID.Text.Trim.ToUpperInvariant Then
                If EnumAndConst.CheckDuplicateCompID(swApp, txtCavityID.Text.Trim) Then
                    MsgBox(resManager.GetString("TheComponentId") & " " & txtCavityID.Text & " " & resManager.GetString("AlreadyExists") & vbNewLine & resManager.GetString("PleaseEnterADifferentComponentId"), MsgBoxStyle.Information, "MDTools")
                    txtCavityID.Focus()
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            ' Any exception during validation aborts before undo recording starts, so no document
            ' state needs restoring on this path.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End Try

        'overcome forceful refreshing
        partDoc.Extension.StartRecordingUndoObject()
        partDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)
        partDoc.FeatureManager.EnableFeatureTree = False
        partDoc.FeatureManager.EnableFeatureTreeWindow = False
        partDoc.ActiveView.EnableGraphicsUpdate = False

        Dim iCtr As Integer

        '+++ change the cavity dimensions as per the specifications
        Try
            ' For a CV cavity, the first editable row whose cell 1 evaluates to zero and whose
            ' cell 2 is positive has cell 2 kept at least dMin away from every enabled, positive
            ' step depth. Errors here are ignored.
            If Not dataGridNetInfo.Rows Is Nothing Then
                If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant() = "CV".ToLowerInvariant() Then
                    For Each dgvRow As DataGridViewRow In dataGridNetInfo.Rows 'Net info table row collection
                        If dgvRow.ReadOnly = True Then Continue For
                        If MOrificePlug.evaluateCircleDia(dgvRow.Cells(1).Value.ToString.Trim) = 0 And MOrificePlug.evaluateCircleDia(dgvRow.Cells(2).Value.ToString.Trim) > 0 Then
                            Dim dValue As Double = MOrificePlug.evaluateCircleDia(dgvRow.Cells(2).Value.ToString.Trim)
                            ' This starting difference is larger than any real gap, so the first
                            ' qualifying step depth always becomes the nearest one.
                            Dim dDiff As Double = 99999
                            Dim dValue1 As Double
                            Dim dMin As Double
                            ' The tolerance is 0.0001 in inches and 0.001 in other units.
                            If LengthUnit = swLengthUnit_e.swINCHES Then
                                dMin = 0.0001
                            Else
                                dMin = 0.001
                            End If

                            For iCtr = 0 To 12
                                If txtCircleDepth(iCtr).Enabled = True And CDbl(MOrificePlug.evaluateCircleDia(txtCircleDepth(iCtr).Text)) > 0 Then
                                    If Math.Abs(dValue - evaluateCircleDia(txtCircleDepth(iCtr).Text)) < dDiff Then
                                        dValue1 = evaluateCircleDia(txtCircleDepth(iCtr).Text)
                                        dDiff = Math.Abs(dValue - dValue1)
                                    End If
                                End If
                            Next
                            ' A gap of at least dMin leaves the value unchanged; only a nearer
                            ' value is nudged.
                            If dDiff >= dMin Then
                            Else
                                Dim iSign As Integer = 1
                                If dValue < dValue1 Then
                                    iSign = -1
                                End If
                                ' The value moves away from the nearest depth. Example in inches:
                                ' 1.25 against a step depth of 1.25005 gives a gap of 0.00005,
                                ' below 0.0001, and dValue is smaller, so the cell becomes 1.2499.
                                dgvRow.Cells(2).Value = dValue + dMin * iSign
                            End If
                            ' Only the first qualifying row is adjusted.
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch
        End Try

        ' A changed ID is written to the cavity data, and for a footprint cavity it is also
        ' written to the footprint record.
        If txtCavityID.Tag.ToString.Trim.ToUpperInvariant <> txtCavityID.Text.Trim.ToUpperInvariant Then
            CavityDataToEdit.ComponentID = txtCavityID.Text.Trim
            ' update the footprint item of the cavity
            If CavityDataToEdit.IsFootPrint Then
                updateFootPrintComponentID(CavityDataToEdit.ComponentID, CavityDataToEdit.FootPrintID)
            End If
        End If

        ''create a var that holds the new diameter and depth variables

        Dim MyCircleValues(12, 2) As Double 'dim the array will ensure it is blank!
        'cannot create if error depth of preexisting item!
        Try
            ' MyCircleValues holds the original geometry of the 13 steps in internal units: column
            ' 0 is the diameter, column 1 the depth and column 2 the angle in radians. Steps 0 and
            ' 12 take their depths straight from the Tags; a Tag that cannot be evaluated leaves
            ' the slot at 0.
            MyCircleValues(0, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(0).Tag.ToString), LengthUnit)
            MyCircleValues(12, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(12).Tag.ToString), LengthUnit)
        Catch
        End Try
        'Move the attached Undercuts and Notches
        Dim dDeltaZ As Double = CDbl(evaluateCircleDia(txtCircleDepth(0).Text)) - CDbl(evaluateCircleDia(CavityDataToEdit.Circle0Depth))
        ' The difference between the new step 0 depth and the stored one, converted to internal
        ' units. Example: a change from 5 to 7 gives 2 in display units. Attached undercuts and
        ' notches are shifted by this amount before the cavity itself is updated.
        dDeltaZ = oUtility.ChangeValueInInternalUnit(dDeltaZ, LengthUnit)

        CommonFunctions.MovedAttachedUnderCut(swApp, partDoc, CavityDataToEdit, dDeltaZ)
        'Moveing Attached Undercuts and Notches code end

        Dim circleNo As Integer
        ' Holds the minimum drill depth plus the cone compensation for the highest populated step.
        ' Step 12 is raised to this depth when its own depth is smaller.
        Dim dBetaDepth As Double

        ' The closing block of this Try restores the document and closes the form; any exception
        ' is routed to RestoreEditState and leaves the form open.
        Try
            Dim bAdvanceHoleFeatureFailed As Boolean = False
            ' Angle handling applies only to DH, PORT and CV cavities. Failures while loading
            ' attached undercuts are ignored.
            If (UCaseN(strCavityType) = "DH" Or UCaseN(strCavityType) = "PORT" Or UCaseN(strCavityType) = "CV") Then
                Try
                    CavityDataToEdit.PopulateAttachedUCs()
                Catch ex As Exception

                End Try
                ' A blank alpha is stored as 0.
                If Trim(txtAngleAlpha.Text) <> "" Then
                    CavityDataToEdit.AngleAlpha = Trim(txtAngleAlpha.Text)
                Else
                    CavityDataToEdit.AngleAlpha = CStr(0)
                End If
                If Trim(txtAngleBeta.Text) <> "" Then
                    ' Depths are recomputed only when beta differs from the value loaded into the
                    ' Tag. For an advance-hole cavity, a beta change also turns off the
                    ' recolouring at the end.
                    If Trim(txtAngleBeta.Text) <> Trim(txtAngleBeta.Tag) Then
                        If CavityDataToEdit.IsAdvanceHoleCavity Then
                            bAdvanceHoleFeatureFailed = True
                        End If
                        CavityDataToEdit.AngleBeta = Trim(txtAngleBeta.Text)
                        Dim dZeroDepth As Double
                        If (UCaseN(strCavityType) = "PORT" Or UCaseN(strCavityType) = "CV") And Round(oUtility.EvaluateCircleDia(CavityDataToEdit.Circle0Depth), 3) > 0 Then
                            Dim dBetaAngle As Double = oUtility.EvaluateCircleDia(txtAngleBeta.Text)
                            ' Removes the old beta's tip contribution from step 0's depth, then
                            ' reapplies the new angle. Example: depth 10, diameter 4, old beta 0
                            ' and new beta 60 give a base of 10 and a new depth of 10/cos60 +
                            ' 4*tan60/2 = 20 + 3.464 = 23.464. This runs only for PORT or CV
                            ' cavities whose step 0 depth, rounded to 3 decimals, is positive.
                            dZeroDepth = (oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDepth(0)) - oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDia(0)) * Tan(oUtility.EvaluateCircleDia(txtAngleBeta.Tag) * 3.14159265358979 / 180.0) / 2.0) * Cos(oUtility.EvaluateCircleDia(txtAngleBeta.Tag) * 3.14159265358979 / 180.0)
                            CavityDataToEdit.SetCircleDepth(0, dZeroDepth / Cos(dBetaAngle * 3.14159265358979 / 180.0) + oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDia(0)) * Tan(dBetaAngle * 3.14159265358979 / 180.0) / 2.0)
                            _txtCircleDepth_0.Text = CStr(Math.Round(CDbl(CavityDataToEdit.GetCircleDepth(0)), nDecimalDepth))
                            ' Setting both Text and Tag makes the step loop below treat step 0's
                            ' depth as unchanged, so the recomputed value is not overwritten.
                            _txtCircleDepth_0.Tag = _txtCircleDepth_0.Text
                            'find the highest circle
                            For iCtr = 11 To 1 Step -1
                                If oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDia(iCtr).Trim) > 0 Then
                                    circleNo = iCtr
                                    Exit For
                                End If
                            Next
                            MDToolslengthUnit = LengthUnit
                            dBetaDepth = CavityDataToEdit.GetMinDrillDepth + GetConecompensation(circleNo, 12)
                            If dBetaDepth > evaluateCircleDia(_txtCircleDepth_12.Text) Then
                                ' Step 12 is raised to cover the minimum drill depth plus cone
                                ' compensation. Adding 0.0001 after rounding up keeps it just past
                                ' the required value: 30.1234 with two decimals becomes 30.1301.
                                CavityDataToEdit.SetCircleDepth(12, Math.Ceiling(dBetaDepth * 10 ^ nDecimalDepth) / 10 ^ nDecimalDepth + 0.0001)
                                _txtCircleDepth_12.Text = CStr(Math.Round(evaluateCircleDia(CavityDataToEdit.GetCircleDepth(12)), nDecimalDepth))
                                _txtCircleDepth_12.Tag = _txtCircleDepth_12.Text
                            End If
                        End If
                        ' The new beta becomes the baseline, so saving again without changes does
                        ' not repeat the depth correction.
                        txtAngleBeta.Tag = txtAngleBeta.Text
                    End If
                Else
                    ' A blank beta is stored as 0.
                    CavityDataToEdit.AngleBeta = CStr(0)
                End If
            End If 'end of check for CV/ Port/DH

            MDToolslengthUnit = LengthUnit
            Dim IndexCtr As Short
            For IndexCtr = 0 To 12
                Try
                    ' The original values come from the Tags, not from the edited text, so port
                    ' dimensions can later be updated against the geometry as it was before the
                    ' edit.
                    MyCircleValues(IndexCtr, 0) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDia(IndexCtr).Tag.ToString), LengthUnit)
                Catch
                End Try
                Try
                    If (IndexCtr = 0 Or IndexCtr = 12) Then
                    Else
                        ' Intermediate step depths are made absolute by adding step 0's internal
                        ' depth. Steps 0 and 12 keep the values set earlier.
                        MyCircleValues(IndexCtr, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(IndexCtr).Tag.ToString), LengthUnit) + MyCircleValues(0, 1)
                    End If
                Catch
                End Try
                Try
                    ' Degrees to radians: 90 becomes about 1.5708.
                    MyCircleValues(IndexCtr, 2) = evaluateCircleDia(txtCircleAngle(IndexCtr).Tag.ToString) * Math.PI / 180
                Catch
                End Try
                ' Only enabled steps are written, and only fields whose text differs from the Tag.
                ' The diameter is passed as text, while depth and angle are passed as evaluated
                ' numbers.
                If txtCircleDia(IndexCtr).Enabled = True Then
                    If Trim(txtCircleDia(IndexCtr).Text).ToString <> txtCircleDia(IndexCtr).Tag.ToString Then
                        CavityDataToEdit.SetCircleDia(IndexCtr, txtCircleDia(IndexCtr).Text)
                    End If
                    If (Trim(txtCircleDepth(IndexCtr).Text) <> txtCircleDepth(IndexCtr).Tag) Then
                        CavityDataToEdit.SetCircleDepth(IndexCtr, oUtility.EvaluateCircleDia(txtCircleDepth(IndexCtr).Text))
                    End If
                    If (Trim(txtCircleAngle(IndexCtr).Text) <> txtCircleAngle(IndexCtr).Tag) Then
                        CavityDataToEdit.SetCircleAngle(IndexCtr, oUtility.EvaluateCircleDia(txtCircleAngle(IndexCtr).Text))
                    End If
                End If
            Next
            ' The machining ID is written on every save, whether or not it changed.
            CavityDataToEdit.CavityIDMachining = txtCavityMcID.Text
            ' The 7 machining rows are one-based in the cavity data and zero-based in the control
            ' arrays, so row 1 maps to index 0.
            For IndexCtr = 1 To 7
                If (Trim(txtMachineOperation(CInt(IndexCtr) - 1).Text) <> txtMachineOperation(CInt(IndexCtr) - 1).Tag) Then CavityDataToEdit.SetMachineOperation(IndexCtr, txtMachineOperation(CInt(IndexCtr) - 1).Text)
                If (Trim(txtMachineTool(CInt(IndexCtr) - 1).Text) <> txtMachineTool(CInt(IndexCtr) - 1).Tag) Then CavityDataToEdit.SetMachineTool(IndexCtr, txtMachineTool(CInt(IndexCtr) - 1).Text)
                If (Trim(txtMachineDia(CInt(IndexCtr) - 1).Text) <> txtMachineDia(CInt(IndexCtr) - 1).Tag) Then CavityDataToEdit.SetMachineDia(IndexCtr, txtMachineDia(CInt(IndexCtr) - 1).Text)
                If (Trim(txtMachineDepth(CInt(IndexCtr) - 1).Text) <> txtMachineDepth(CInt(IndexCtr) - 1).Tag) Then CavityDataToEdit.SetMachineDepth(IndexCtr, txtMachineDepth(CInt(IndexCtr) - 1).Text)
            Next


            'Port Plug Data
            'write the port data that was entered

            If Not dataGridNetInfo.Rows Is Nothing Then
                ' For CV cavities, port dimensions are updated from cells 1 and 2, together with
                ' the original step geometry. A row with both cells blank shows a message and
                ' stops processing the remaining rows, but the save itself continues.
                If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant() = "CV".ToLowerInvariant() Then
                    For Each dgvRow As DataGridViewRow In dataGridNetInfo.Rows 'Net info table row collection

                        If dgvRow.ReadOnly = True Then Continue For

                        If (dgvRow.Cells(1).Value.ToString.Trim = "".Trim And dgvRow.Cells(2).Value.ToString.Trim = "".Trim) Then
                            MsgBox(resManager.GetString("PleaseEnterPort1") & " " & dgvRow.Cells(0).Value & " " & resManager.GetString("Details1"), MsgBoxStyle.OkOnly)
                            Exit For
                        Else
                            CavityDataToEdit.UpdatePortDimensionWithoutValidation(dgvRow.Cells(0).Value, dgvRow.Cells(1).Value.ToString, dgvRow.Cells(2).Value.ToString, MyCircleValues)
                            Dim dPortFlow As Double
                            ' A null flow is stored as 0. A blank flow passes the check and goes
                            ' through evaluateCircleDia. Any other non-numeric or negative value
                            ' restores the document state and aborts.
                            If dgvRow.Cells(3).Value Is Nothing Then
                                dPortFlow = 0
                            Else
                                If (Not IsNumeric(dgvRow.Cells(3).Value) OrElse dgvRow.Cells(3).Value < 0) And dgvRow.Cells(3).Value.ToString() <> "" Then
                                    MsgBox(resManager.GetString("EnterAPositiveNumericValueForFlow"), MsgBoxStyle.Information, "MDTools")
                                    RestoreEditState()
                                    Exit Sub
                                End If
                                dPortFlow = evaluateCircleDia(dgvRow.Cells(3).Value.ToString)
                            End If
                            ' Cell 0 identifies the port for each setter; cells 4, 5 and 6 give
                            ' its type, net name and connecting cavity.
                            CavityDataToEdit.SetPortFlow(dgvRow.Cells(0).Value, dPortFlow)
                            CavityDataToEdit.SetPortType(dgvRow.Cells(0).Value, dgvRow.Cells(4).Value)
                            CavityDataToEdit.SetPortNetName(dgvRow.Cells(0).Value, dgvRow.Cells(5).Value)
                            CavityDataToEdit.SetPortConnectingCavity(dgvRow.Cells(0).Value, dgvRow.Cells(6).Value)
                        End If

                    Next
                ElseIf dataGridNetInfo.Rows.Count > 0 Then
                    ' Non-CV cavities get the same flow, type, net and connecting-cavity updates,
                    ' without any port dimensions.
                    For Each dgvRow As DataGridViewRow In dataGridNetInfo.Rows 'Net info table row collection
                        If dgvRow.ReadOnly = True Then Continue For

                        Dim dPortFlow As Double
                        If dgvRow.Cells(3).Value Is Nothing Then
                            dPortFlow = 0
                        Else
                            If (Not IsNumeric(dgvRow.Cells(3).Value) OrElse dgvRow.Cells(3).Value < 0) And dgvRow.Cells(3).Value.ToString() <> "" Then
                                MsgBox(resManager.GetString("EnterAPositiveNumericValueForFlow"), MsgBoxStyle.Information, "MDTools")
                                RestoreEditState()
                                Exit Sub
                            End If
                            dPortFlow = evaluateCircleDia(dgvRow.Cells(3).Value.ToString)
                        End If

                        CavityDataToEdit.SetPortFlow(dgvRow.Cells(0).Value, dPortFlow)
                        CavityDataToEdit.SetPortType(dgvRow.Cells(0).Value, dgvRow.Cells(4).Value)
                        CavityDataToEdit.SetPortNetName(dgvRow.Cells(0).Value, dgvRow.Cells(5).Value)
                        CavityDataToEdit.SetPortConnectingCavity(dgvRow.Cells(0).Value, dgvRow.Cells(6).Value)
                    Next
                End If
            End If

            'Thread values
            If (Trim(txtThreadCircle.Text) <> txtThreadCircle.Tag) Then CavityDataToEdit.ThreadCircle = Trim(txtThreadCircle.Text)
            ' The primary and secondary thread fields are each written only when they differ from
            ' their Tags.
            If (Trim(txtThreadSize.Text) <> txtThreadSize.Tag) Then CavityDataToEdit.ThreadSize = Trim(txtThreadSize.Text)
            If (Trim(txtThreadPitch.Text) <> txtThreadPitch.Tag) Then CavityDataToEdit.ThreadPitch = Trim(txtThreadPitch.Text)
            If (Trim(txtThreadClass.Text) <> txtThreadClass.Tag) Then CavityDataToEdit.ThreadClass = Trim(txtThreadClass.Text)
            If (Trim(txtThreadCircle1.Text) <> txtThreadCircle1.Tag) Then CavityDataToEdit.ThreadCircle1 = Trim(txtThreadCircle1.Text)
            If (Trim(txtThreadSize1.Text) <> txtThreadSize1.Tag) Then CavityDataToEdit.ThreadSize1 = Trim(txtThreadSize1.Text)
            If (Trim(txtThreadPitch1.Text) <> txtThreadPitch1.Tag) Then CavityDataToEdit.ThreadPitch1 = Trim(txtThreadPitch1.Text)
            If (Trim(txtThreadClass1.Text) <> txtThreadClass1.Tag) Then CavityDataToEdit.ThreadClass1 = Trim(txtThreadClass1.Text)

            ' Set when a sun-cavity depth change affects a non-virtual advance-hole cavity; the
            ' part is then rebuilt after Update.
            Dim bDHFeatureFailed As Boolean = False


            ' Only one group is saved: the plug group when it is enabled, otherwise the sun-cavity
            ' group.
            If (PortPlugDetailGroupBox.Enabled = True) Then  'Add code here to set value on the plug cavity class
                If Trim(txtPlugHeadHeight.Text) <> Trim(txtPlugHeadHeight.Tag) Then CavityDataToEdit.PlugHeadHeight = Trim(txtPlugHeadHeight.Text)
                If Trim(txtInsertionDepth.Text) <> Trim(txtInsertionDepth.Tag) Then CavityDataToEdit.InsertionDepth = Trim(txtInsertionDepth.Text)
                If Trim(txtMaxPressure.Text) <> Trim(txtMaxPressure.Tag) Then CavityDataToEdit.MaxPressure = Trim(txtMaxPressure.Text)

            ElseIf sunCavityGroupBox.Enabled = True Then
                Try

                    ' A change to the LS depth, to step 0's depth or to the LS step's depth
                    ' recomputes the offset from the cavity's stored values. Example: 10 + 5 - 12
                    ' gives 3. Step 13's depth receives the LS depth. Conversion errors are
                    ' ignored.
                    If Trim(txtLSDepth.Text) <> Trim(txtLSDepth.Tag) Or Trim(txtCircleDepth(0).Text) <> Trim(txtCircleDepth(0).Tag) Or Trim(txtCircleDepth(cavity.LSCircleNumber).Text) <> Trim(txtCircleDepth(cavity.LSCircleNumber).Tag) Then
                        CavityDataToEdit.OffsetDistance = CDbl(cavity.Circle0Depth) + CDbl(cavity.GetCircleDepth(cavity.LSCircleNumber)) - txtLSDepth.Text
                        CavityDataToEdit.SetCircleDepth(13, txtLSDepth.Text)
                        If Not CavityDataToEdit.IsVirtual And CavityDataToEdit.IsAdvanceHoleCavity Then
                            bDHFeatureFailed = True
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            ' The comments text is stored in Free7 on every save.
            CavityDataToEdit.Free7 = TxtComments.Text

            ' Applies all the values collected above to the model.
            CavityDataToEdit.Update(True)

            If bDHFeatureFailed Then
                partDoc.EditRebuild3()
            End If


            ' Lets pending window messages be processed before the feature's error state is read.
            Application.DoEvents()

            ''++++ retract the cavity if necessary
            If Not CavityDataToEdit.IsVirtual Then
                Dim oLayoutvar As New LayoutVariables(swApp, partDoc)

                ' When the cavity feature reports an error, the layout code tries to resolve it.
                ' The feature is then looked up again by name, and recolouring is skipped if its
                ' type is not AdvHoleWzd.
                If CavityDataToEdit.swFeature.GetErrorCode <> 0 Then
                    oLayoutvar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, CavityDataToEdit.swFeature, CavityDataToEdit.swFeature.Name)
                    ''++++ check if the feature is Advance Hole Wizard or not
                    Dim swFeature As SolidWorks.Interop.sldworks.Feature = swApp.ActiveDoc.FeatureByName(CavityDataToEdit.swFeature.Name)
                    If swFeature.GetTypeName.Trim.ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant Then
                        bAdvanceHoleFeatureFailed = True
                    End If
                    swFeature = Nothing
                Else
                    ''++++ retract the cavity if necessary

                    Dim bGetErrorBlock As Boolean = False
                    ' Without an error on the cavity itself, the code checks whether another
                    ' feature in the block failed and resolves that one by name. The same type
                    ' test then decides whether recolouring is skipped.
                    Dim strFeatureFailedInBlock As String = oLayoutvar.GetFeatureFailedInBlock(swApp, partDoc, bGetErrorBlock)
                    If Not strFeatureFailedInBlock Is Nothing And strFeatureFailedInBlock <> "" Then
                        oLayoutvar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, CavityDataToEdit.swFeature, strFeatureFailedInBlock, bGetErrorBlock)
                    End If
                    Dim swFeature As SolidWorks.Interop.sldworks.Feature = swApp.ActiveDoc.FeatureByName(CavityDataToEdit.swFeature.Name)
                    If swFeature.GetTypeName.Trim.ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant Then
                        bAdvanceHoleFeatureFailed = True
                    End If
                    swFeature = Nothing
                End If

                oLayoutvar = Nothing
            End If

            ''+++ updating the color
            If Not CavityDataToEdit.IsVirtual And (bAdvanceHoleFeatureFailed = False) Then
                Dim oColorCavity As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)

                If Not oColorCavity.ColorCavityWithCavityObject(feature, "") Then
                    MsgBox(resManager.GetString("ErrorOccuredWhileUpdatingTheColor") & vbNewLine & Err.Description, MsgBoxStyle.Critical, "MDTools")
                End If
                oColorCavity = Nothing
            End If

            ' For sun cavities, the state of the dimension-from-LS checkbox is saved as a user
            ' setting.
            If CavityDataToEdit.IsSunCavity Then
                My.Settings.DimensionFromLS = ChkDimFrmLS.Checked
                My.Settings.Save()
            End If

            ' Reverses the batch-edit settings and closes the undo record under the localized
            ' "EditCavity" name, so the whole edit undoes as a single step.
            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True
            partDoc.ActiveView.EnableGraphicsUpdate = True
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)
            partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("EditCavity"))
            Me.Close()

        Catch ex As Exception
            ' After any failure during the update, the document is returned to normal editing and
            ' the form stays open.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
            RestoreEditState()
        End Try
    End Sub

    ''' <summary>
    ''' Undoes the batch-edit settings made before the update and finishes the undo record, without
    ''' closing the form. It is used where the update is abandoned after recording has started.
    ''' </summary>
    Private Sub RestoreEditState()
        partDoc.FeatureManager.EnableFeatureTree = True
        partDoc.FeatureManager.EnableFeatureTreeWindow = True
        partDoc.ActiveView.EnableGraphicsUpdate = True
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("EditCavity"))
    End Sub


#End Region


End Class
