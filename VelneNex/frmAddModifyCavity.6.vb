' Handles the per-step circle depth and angle boxes (steps 0 to 12) and the port fields of the
' cavity form, and maps integer indexes to the designer's individually named controls. Text edits
' run a numeric check, and depth and port-name edits also clear cavityUpdated. Enter handlers
' store the box's text in currentTextBoxText and redraw the preview with that step or port
' dimensioned. Validating handlers run the depth rules across every enabled step, or the range
' rule for one angle box. On failure they cancel the focus change, put back the stored text and
' refocus the box. Preview redraws only happen while cmdPreview's caption equals the "HidePreview"
' resource string.
Imports VESTDRC980
Imports VESTDatabaseUtility980
Imports VESTCavityStructure980


Partial Public Class frmAddModifyCavity
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each depth edit clears cavityUpdated before the numeric check, so any change to a step depth
    ''' marks the cavity as modified whatever the check decides.
    ''' </summary>
    Private Sub txtCircleDepth_4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_4.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(4), False)
    End Sub

    Private Sub txtCircleDepth_5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_5.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(5), False)
    End Sub

    Private Sub txtCircleDepth_6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_6.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(6), False)
    End Sub

    Private Sub txtCircleDepth_7_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_7.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(7), False)
    End Sub

    Private Sub txtCircleDepth_8_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_8.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(8), False)
    End Sub

    Private Sub txtCircleDepth_9_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_9.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(9), False)
    End Sub

    Private Sub txtCircleDepth_10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_10.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(10), False)
    End Sub

    Private Sub txtCircleDepth_11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_11.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(11), False)
    End Sub

    ''' <summary>
    ''' Only step 12 gets a KeyPress filter here; keystrokes are screened with nDecimalDepth as the
    ''' allowed decimal places, the same limit the depth values use.
    ''' </summary>
    Private Sub _txtCircleDepth_12_KeyPress(ByVal sender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtCircleDepth_12.KeyPress
        Dim oTextbox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        CommonFunctions.ProcessTextBoxForNumericValueNew(oTextbox, eventArgs, nDecimalDepth, False)
        sender = oTextbox
    End Sub

    ''' <summary>
    ''' The last depth box follows the same pattern as the others: mark the cavity changed, then
    ''' re-check the typed text.
    ''' </summary>
    Private Sub txtCircleDepth_12_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_12.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(12), False)
    End Sub

    ''' <summary>
    ''' Every depth box forwards its CancelEventArgs and its own step index to one shared routine,
    ''' so the rules live in one place for all thirteen boxes.
    ''' </summary>
    Private Sub _txtCircleDepth_0_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_0.Validating
        txtCircleDepthValidated(e, 0)
    End Sub
    Private Sub _txtCircleDepth_1_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_1.Validating
        txtCircleDepthValidated(e, 1)
    End Sub
    Private Sub _txtCircleDepth_2_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_2.Validating
        txtCircleDepthValidated(e, 2)
    End Sub
    Private Sub _txtCircleDepth_3_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_3.Validating
        txtCircleDepthValidated(e, 3)
    End Sub
    Private Sub _txtCircleDepth_4_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_4.Validating
        txtCircleDepthValidated(e, 4)
    End Sub
    Private Sub _txtCircleDepth_5_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_5.Validating
        txtCircleDepthValidated(e, 5)
    End Sub
    Private Sub _txtCircleDepth_6_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_6.Validating
        txtCircleDepthValidated(e, 6)
    End Sub
    Private Sub _txtCircleDepth_7_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_7.Validating
        txtCircleDepthValidated(e, 7)
    End Sub
    Private Sub _txtCircleDepth_8_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_8.Validating
        txtCircleDepthValidated(e, 8)
    End Sub
    Private Sub _txtCircleDepth_9_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_9.Validating
        txtCircleDepthValidated(e, 9)
    End Sub
    Private Sub _txtCircleDepth_10_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_10.Validating
        txtCircleDepthValidated(e, 10)
    End Sub
    Private Sub _txtCircleDepth_11_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_11.Validating
        txtCircleDepthValidated(e, 11)
    End Sub
    Private Sub _txtCircleDepth_12_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_12.Validating
        txtCircleDepthValidated(e, 12)
    End Sub

	''' <summary>
	''' Called from each depth Validating handler. ValidateDepthValue checks every enabled step, not
	''' just this one, so an error found in any step rolls back the box the user is leaving.
	''' </summary>
	Private Sub txtCircleDepthValidated(ByRef e As System.ComponentModel.CancelEventArgs, ByVal index As Integer)
		' Leaving a box by clicking Cancel skips validation, so the user can abandon the form
		' without first fixing a bad depth.
		If Me.ActiveControl Is cmdCancel Then Exit Sub
		' On failure, e.Cancel keeps focus in the box, so the user cannot move on until the depths
		' pass.
		If Not ValidateDepthValue() Then
			e.Cancel = True
			' Undo reverts only the last edit operation, so the stored Enter-time text is then
			' written over it to restore exactly what the box held on entry.
			txtCircleDepth(index).Undo()
			txtCircleDepth(index).Text = currentTextBoxText
			txtCircleDepth(index).Focus()
		End If
		
	End Sub
    ''' <summary>
    ''' Two passes over the depth boxes. The first rejects empty or negative entries and zero beyond
    ''' step 1. The second enforces the ordering rules from step 1 upward. Disabled boxes are
    ''' skipped in both passes. The first failure shows a message and returns False; passing
    ''' everything returns True. Any exception is shown in a message box, and the function then
    ''' returns its default value, False.
    ''' </summary>
    Private Function ValidateDepthValue() As Boolean
        Dim Index As Short
        ' Index of the last enabled step seen in the second pass, handed to GetConecompensation
        ' for the step 12 minimum; it stays 0 if no step before 12 is enabled.
        Dim nCircleSideDepthIndex As Short
        ' Running depth of the previous enabled step; starting at 0 means the first enabled step
        ' has nothing to be compared against.
        Dim prevCircleDepth As Double = 0
        Try
            Dim CurrCircleDepth As Double
            ' First pass: each enabled box must hold text whose evaluated value is not negative.
            For Index = 0 To 12
                If txtCircleDepth(Index).Enabled Then
                    If Trim(txtCircleDepth(Index).Text) = "" Or oUtility.EvaluateCircleDia(Trim(txtCircleDepth(Index).Text)) < 0 Then
                        MsgBox(resManager.GetString("InvalidStep") & Index & " " & resManager.GetString("Depth") & ".", MsgBoxStyle.Information, "MDTools")
                        ValidateDepthValue = False
                        Exit Function
                    Else
                        ' A zero depth is accepted only for step 0 or 1. For those two it is
                        ' accepted only if the stored cavity data also has zero for that step.
                        ' Example: stored step 1 depth 0.75 and the box changed to 0 gives the
                        ' "cannot be zero" message.
                        If oUtility.EvaluateCircleDia(Trim(txtCircleDepth(Index).Text)) = 0 Then
                            If Index > 1 Then
                                MsgBox(resManager.GetString("InvalidStep") & Index & " " & resManager.GetString("Depth") & ".", MsgBoxStyle.Information, "MDTools")
                                ValidateDepthValue = False
                                Exit Function
                            Else
                                If CavityDataToEdit.GetCircleDepth(Index) <> 0 Then
                                    MsgBox(resManager.GetString("kStep") & Index & " " & resManager.GetString("DepthCannotBeZero"), MsgBoxStyle.Information, "MDTools")
                                    ValidateDepthValue = False
                                    Exit Function
                                End If

                            End If
                        End If
                    End If
                End If
            Next Index

            ' Second pass starts at step 1; step 0 is never compared against its neighbours and
            ' only feeds the step 12 minimum as an offset.
            For Index = 1 To 12
                If txtCircleDepth(Index).Enabled Then
                    CurrCircleDepth = oUtility.EvaluateCircleDia(Trim(txtCircleDepth(Index).Text))
                    If (Index = 1) Then
                        ' Step 1 may not become non-zero when the stored step 1 depth evaluates to
                        ' zero. The opposite case, a non-zero stored depth set to zero, was
                        ' already rejected in the first pass.
                        If oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDepth(1)) = 0 And oUtility.EvaluateCircleDia(txtCircleDepth(1).Text) <> 0 Then
                            MsgBox(resManager.GetString("TheOnlyValidValueForStep1DepthIsZero"), MsgBoxStyle.Information, "MDTools")
                            ValidateDepthValue = False
                            Exit Function
                        End If
                    ElseIf (Index = 12) Then
                        ' Step 12 must reach at least step 0's value plus the previous enabled
                        ' depth plus the cone compensation, plus 0.001, rounded to 5 places.
                        ' Example: step 0 = 0.5, previous = 2.0, compensation = 0.1 gives a
                        ' minimum of 2.601, so 2.6 is rejected. The message shows the same sum
                        ' rounded to 4 places.
                        If CurrCircleDepth < Math.Round(oUtility.EvaluateCircleDia(Trim(_txtCircleDepth_0.Text)) + prevCircleDepth + GetConecompensation(nCircleSideDepthIndex, 12) + 0.001, 5) Then
                            MsgBox(resManager.GetString("MinimumDepthForStep12ShouldBe") & " " & Math.Round(oUtility.EvaluateCircleDia(Trim(_txtCircleDepth_0.Text)) + prevCircleDepth + GetConecompensation(nCircleSideDepthIndex, 12) + 0.001, 4) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                            ValidateDepthValue = False
                            Exit Function
                        End If
                    Else
                        ' Steps 2 to 11. When the stored depth of this step repeats an earlier
                        ' stored step, the entered value must equal the previous depth exactly.
                        ' Otherwise it must be strictly greater, so 3.0 after 3.0 is rejected.
                        If Index > 1 Then
                            If IsStepDepthNull(Index) = True Then
                                If CurrCircleDepth <> prevCircleDepth Then
                                    MsgBox(resManager.GetString("MaximumValueOfStep") & Index & resManager.GetString("Depthshouldbe") & " " & prevCircleDepth & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                                    ValidateDepthValue = False
                                    Exit Function
                                End If
                            Else
                                If CurrCircleDepth <= prevCircleDepth Then
                                    MsgBox(resManager.GetString("kStep") & Index & resManager.GetString("DepthShouldBeGreaterThan") & " " & prevCircleDepth & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                                    ValidateDepthValue = False
                                    Exit Function
                                End If
                            End If
                        End If
                    End If

                    ' Only enabled steps update the running depth and index, so a disabled step in
                    ' the middle is simply skipped when comparing its neighbours.
                    prevCircleDepth = CurrCircleDepth
                    nCircleSideDepthIndex = Index
                End If
            Next Index


            ValidateDepthValue = True
            Exit Function
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Reports whether the stored depth string of a step is identical to the stored string of any
    ''' earlier step from 1 upward, ignoring blank ones. It reads CavityDataToEdit, not the text
    ''' boxes. Indexes outside 0 to 12 show a message and count as True. Step 0 and any step without
    ''' a match return False.
    ''' </summary>
    Private Function IsStepDepthNull(ByRef Index As Short) As Boolean
        Dim i As Short

        If Index < 0 Or Index > 12 Then
            MsgBox(resManager.GetString("StepIndexShouldBeBetween012"), MsgBoxStyle.Information, "MDTools")
            IsStepDepthNull = True
            Exit Function
        ElseIf Index < 1 Then
            IsStepDepthNull = False
            Exit Function
        Else

            Dim strCurDepth As String
            Dim strPrevDepth As String
            ' Comparison is on trimmed text, so "2.5" and "2.50" do not count as the same depth.
            strCurDepth = Trim(CavityDataToEdit.GetCircleDepth(Index))

            ' Walks backward from the step just before Index down to step 1, stopping at the first
            ' textual match. Example: stored step 2 "2.5", step 3 "2.5" makes step 3 report True.
            For i = Index - 1 To 1 Step -1
                strPrevDepth = Trim(CavityDataToEdit.GetCircleDepth(i))

                If strPrevDepth <> "" Then
                    If StrComp(strCurDepth, strPrevDepth) = 0 Then
                        IsStepDepthNull = True
                        Exit Function
                    End If
                End If
            Next i
        End If

    End Function
    ''' <summary>
    ''' Entering an angle box stores its text for a possible restore after a failed check, then
    ''' redraws the preview with this step dimensioned.
    ''' </summary>
    Private Sub txtCircleAngle_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_0.Enter
        currentTextBoxText = txtCircleAngle(0).Text
        StepDimUpdate(0)
    End Sub

    Private Sub txtCircleAngle_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_1.Enter
        currentTextBoxText = txtCircleAngle(1).Text
        StepDimUpdate(1)
    End Sub

    Private Sub txtCircleAngle_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_2.Enter
        currentTextBoxText = txtCircleAngle(2).Text
        StepDimUpdate(2)
    End Sub

    Private Sub txtCircleAngle_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_3.Enter
        currentTextBoxText = txtCircleAngle(3).Text
        StepDimUpdate(3)
    End Sub

    Private Sub txtCircleAngle_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_4.Enter
        currentTextBoxText = txtCircleAngle(4).Text
        StepDimUpdate(4)
    End Sub

    Private Sub txtCircleAngle_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_5.Enter
        currentTextBoxText = txtCircleAngle(5).Text
        StepDimUpdate(5)
    End Sub

    Private Sub txtCircleAngle_6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_6.Enter
        currentTextBoxText = txtCircleAngle(6).Text
        StepDimUpdate(6)
    End Sub

    Private Sub txtCircleAngle_7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_7.Enter
        currentTextBoxText = txtCircleAngle(7).Text
        StepDimUpdate(7)
    End Sub

    Private Sub txtCircleAngle_8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_8.Enter
        currentTextBoxText = txtCircleAngle(8).Text
        StepDimUpdate(8)
    End Sub

    Private Sub txtCircleAngle_9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_9.Enter
        currentTextBoxText = txtCircleAngle(9).Text
        StepDimUpdate(9)
    End Sub

    Private Sub txtCircleAngle_10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_10.Enter
        currentTextBoxText = txtCircleAngle(10).Text
        StepDimUpdate(10)
    End Sub

    Private Sub txtCircleAngle_11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_11.Enter
        currentTextBoxText = txtCircleAngle(11).Text
        StepDimUpdate(11)
    End Sub

    Private Sub txtCircleAngle_12_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_12.Enter
        currentTextBoxText = txtCircleAngle(12).Text
        StepDimUpdate(12)
    End Sub

    ''' <summary>
    ''' Angle edits only run the numeric check; unlike the depth and port-name boxes they leave
    ''' cavityUpdated as it is.
    ''' </summary>
    Private Sub txtCircleAngle_0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_0.TextChanged
        ValidateNumericData(txtCircleAngle(0), False)
    End Sub

    Private Sub txtCircleAngle_1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_1.TextChanged
        ValidateNumericData(txtCircleAngle(1), False)
    End Sub

    Private Sub txtCircleAngle_2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_2.TextChanged
        ValidateNumericData(txtCircleAngle(2), False)
    End Sub

    Private Sub txtCircleAngle_3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_3.TextChanged
        ValidateNumericData(txtCircleAngle(3), False)
    End Sub

    Private Sub txtCircleAngle_4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_4.TextChanged
        ValidateNumericData(txtCircleAngle(4), False)
    End Sub

    Private Sub txtCircleAngle_5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_5.TextChanged
        ValidateNumericData(txtCircleAngle(5), False)
    End Sub

    Private Sub txtCircleAngle_6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_6.TextChanged
        ValidateNumericData(txtCircleAngle(6), False)
    End Sub

    Private Sub txtCircleAngle_7_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_7.TextChanged
        ValidateNumericData(txtCircleAngle(7), False)
    End Sub

    Private Sub txtCircleAngle_8_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_8.TextChanged
        ValidateNumericData(txtCircleAngle(8), False)
    End Sub

    Private Sub txtCircleAngle_9_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_9.TextChanged
        ValidateNumericData(txtCircleAngle(9), False)
    End Sub

    Private Sub txtCircleAngle_10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_10.TextChanged
        ValidateNumericData(txtCircleAngle(10), False)
    End Sub

    Private Sub txtCircleAngle_11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_11.TextChanged
        ValidateNumericData(txtCircleAngle(11), False)
    End Sub

    Private Sub txtCircleAngle_12_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_12.TextChanged
        ValidateNumericData(txtCircleAngle(12), False)
    End Sub

    ''' <summary>
    ''' Each angle box hands its own index to the shared routine; unlike depths, only that one box
    ''' is checked.
    ''' </summary>
    Private Sub txtCircleAngle_0_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_0.Validating
        txtCircleAngleValidated(e, 0)
    End Sub

    Private Sub txtCircleAngle_1_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_1.Validating
        txtCircleAngleValidated(e, 1)
    End Sub

    Private Sub txtCircleAngle_2_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_2.Validating
        txtCircleAngleValidated(e, 2)
    End Sub

    Private Sub txtCircleAngle_3_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_3.Validating
        txtCircleAngleValidated(e, 3)
    End Sub

    Private Sub txtCircleAngle_4_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_4.Validating
        txtCircleAngleValidated(e, 4)
    End Sub

    Private Sub txtCircleAngle_5_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_5.Validating
        txtCircleAngleValidated(e, 5)
    End Sub

    Private Sub txtCircleAngle_6_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_6.Validating
        txtCircleAngleValidated(e, 6)
    End Sub

    Private Sub txtCircleAngle_7_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_7.Validating
        txtCircleAngleValidated(e, 7)
    End Sub

    Private Sub txtCircleAngle_8_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_8.Validating
        txtCircleAngleValidated(e, 8)
    End Sub

    Private Sub txtCircleAngle_9_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_9.Validating
        txtCircleAngleValidated(e, 9)
    End Sub

    Private Sub txtCircleAngle_10_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_10.Validating
        txtCircleAngleValidated(e, 10)
    End Sub

    Private Sub txtCircleAngle_11_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_11.Validating
        txtCircleAngleValidated(e, 11)
    End Sub

    Private Sub txtCircleAngle_12_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_12.Validating
        txtCircleAngleValidated(e, 12)
    End Sub

	''' <summary>
	''' Same restore sequence as the depth routine. Cancel is skipped, focus is kept on failure, and
	''' the box is reset to the text stored when it was entered.
	''' </summary>
	Private Sub txtCircleAngleValidated(ByRef e As System.ComponentModel.CancelEventArgs, ByVal index As Integer)
		If Me.ActiveControl Is cmdCancel Then Exit Sub
        If Not validateAngleValue(txtCircleAngle(index)) Then
            e.Cancel = True
            txtCircleAngle(index).Undo()
            txtCircleAngle(index).Text = currentTextBoxText
            txtCircleAngle(index).Focus()
		End If
		
	End Sub


    ''' <summary>
    ''' Accepts an angle from 1 to 90 inclusive. Blank text, a value that evaluates to zero or less,
    ''' non-numeric text and out-of-range numbers all show the same range message. Example: "0.5"
    ''' and "91" fail, "1", "45" and "90" pass.
    ''' </summary>
    Private Function validateAngleValue(ByRef textBoxField As System.Windows.Forms.TextBox) As Boolean

        If Trim(textBoxField.Text) = "" Or oUtility.EvaluateCircleDia(Trim(textBoxField.Text)) <= 0 Then
            MsgBox(resManager.GetString("EnterANumericValueInTheRangeOf") & " " & resManager.GetString("AS6") & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & ".", MsgBoxStyle.Information, "MDTools")
            validateAngleValue = False
            Exit Function
        Else
            ' IsNumeric is checked because text that EvaluateCircleDia rates as positive may still
            ' not be a plain number.
            If IsNumeric(Trim(textBoxField.Text)) Then
                ' The trimmed string is compared with numbers, so Visual Basic converts it to a
                ' numeric value before the range test; this is only reached after IsNumeric
                ' succeeded.
                If Trim(textBoxField.Text) < 1 Or Trim(textBoxField.Text) > 90 Then
                    MsgBox(resManager.GetString("EnterANumericValueInTheRangeOf") & " " & resManager.GetString("AS6") & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & ".", MsgBoxStyle.Information, "MDTools")
                    validateAngleValue = False
                    Exit Function
                End If
            Else
                MsgBox(resManager.GetString("EnterANumericValueInTheRangeOf") & " " & resManager.GetString("AS6") & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & ".", MsgBoxStyle.Information, "MDTools")
                validateAngleValue = False
                Exit Function
            End If

            validateAngleValue = True
            Exit Function
        End If

    End Function
	
	''' <summary>
	''' Port boxes are numbered from 0 but PortDimUpdate takes port numbers from 1, so box n
	''' dimensions port n + 1.
	''' </summary>
	Private Sub txtPortConnectingCavity_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(1)
	End Sub
	
	Private Sub txtPortConnectingCavity_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(2)
	End Sub
	
	Private Sub txtPortConnectingCavity_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(3)
	End Sub
	
	Private Sub txtPortConnectingCavity_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(4)
	End Sub
	
	Private Sub txtPortConnectingCavity_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(5)
	End Sub
	
	Private Sub txtPortConnectingCavity_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(6)
	End Sub
	
	''' <summary>
	''' Net-name boxes use the same offset: box 0 dimensions port 1.
	''' </summary>
	Private Sub txtPortNetName_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(1)
	End Sub
	
	Private Sub txtPortNetName_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(2)
	End Sub
	
	Private Sub txtPortNetName_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(3)
	End Sub
	
	Private Sub txtPortNetName_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(4)
	End Sub
	
	Private Sub txtPortNetName_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(5)
	End Sub
	
	Private Sub txtPortNetName_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		PortDimUpdate(6)
	End Sub
	
	
	''' <summary>
	''' Port net names are free text, so an edit only marks the cavity as changed, with no numeric
	''' check.
	''' </summary>
	Private Sub txtPortNetName_0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		cavityUpdated = False
	End Sub
	
	Private Sub txtPortNetName_1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		cavityUpdated = False
	End Sub
	
	Private Sub txtPortNetName_2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		cavityUpdated = False
	End Sub
	
	Private Sub txtPortNetName_3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		cavityUpdated = False
	End Sub
	
	Private Sub txtPortNetName_4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		cavityUpdated = False
	End Sub
	
	Private Sub txtPortNetName_5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		cavityUpdated = False
	End Sub

    ''' <summary>
    ''' Maps step index 0 to 12 onto the matching diameter box. Any other index leaves the result at
    ''' its default, Nothing.
    ''' </summary>
    Friend Function txtCircleDia(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtCircleDia = Me._txtCircleDia_0
            Case 1
                txtCircleDia = Me._txtCircleDia_1
            Case 2
                txtCircleDia = Me._txtCircleDia_2
            Case 3
                txtCircleDia = Me._txtCircleDia_3
            Case 4
                txtCircleDia = Me._txtCircleDia_4
            Case 5
                txtCircleDia = Me._txtCircleDia_5
            Case 6
                txtCircleDia = Me._txtCircleDia_6
            Case 7
                txtCircleDia = Me._txtCircleDia_7
            Case 8
                txtCircleDia = Me._txtCircleDia_8
            Case 9
                txtCircleDia = Me._txtCircleDia_9
            Case 10
                txtCircleDia = Me._txtCircleDia_10
            Case 11
                txtCircleDia = Me._txtCircleDia_11
            Case 12
                txtCircleDia = Me._txtCircleDia_12
        End Select
        Exit Function
    End Function

    ''' <summary>
    ''' Index-to-control lookup used throughout this code for steps 0 to 12. An index outside that
    ''' range returns Nothing, and the callers here never pass one.
    ''' </summary>
    Friend Function txtCircleDepth(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtCircleDepth = Me._txtCircleDepth_0
            Case 1
                txtCircleDepth = Me._txtCircleDepth_1
            Case 2
                txtCircleDepth = Me._txtCircleDepth_2
            Case 3
                txtCircleDepth = Me._txtCircleDepth_3
            Case 4
                txtCircleDepth = Me._txtCircleDepth_4
            Case 5
                txtCircleDepth = Me._txtCircleDepth_5
            Case 6
                txtCircleDepth = Me._txtCircleDepth_6
            Case 7
                txtCircleDepth = Me._txtCircleDepth_7
            Case 8
                txtCircleDepth = Me._txtCircleDepth_8
            Case 9
                txtCircleDepth = Me._txtCircleDepth_9
            Case 10
                txtCircleDepth = Me._txtCircleDepth_10
            Case 11
                txtCircleDepth = Me._txtCircleDepth_11
            Case 12
                txtCircleDepth = Me._txtCircleDepth_12
        End Select
        Exit Function
    End Function

    ''' <summary>
    ''' Same lookup for the angle boxes, 0 to 12; other indexes return Nothing.
    ''' </summary>
    Friend Function txtCircleAngle(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtCircleAngle = Me._txtCircleAngle_0
            Case 1
                txtCircleAngle = Me._txtCircleAngle_1
            Case 2
                txtCircleAngle = Me._txtCircleAngle_2
            Case 3
                txtCircleAngle = Me._txtCircleAngle_3
            Case 4
                txtCircleAngle = Me._txtCircleAngle_4
            Case 5
                txtCircleAngle = Me._txtCircleAngle_5
            Case 6
                txtCircleAngle = Me._txtCircleAngle_6
            Case 7
                txtCircleAngle = Me._txtCircleAngle_7
            Case 8
                txtCircleAngle = Me._txtCircleAngle_8
            Case 9
                txtCircleAngle = Me._txtCircleAngle_9
            Case 10
                txtCircleAngle = Me._txtCircleAngle_10
            Case 11
                txtCircleAngle = Me._txtCircleAngle_11
            Case 12
                txtCircleAngle = Me._txtCircleAngle_12
        End Select
        Exit Function
    End Function

    ''' <summary>
    ''' Only steps 1 to 11 have labels, so 0, 12 and anything else return Nothing.
    ''' </summary>
    Friend Function lblStep(ByVal index As Integer) As System.Windows.Forms.Label
		Select Case index
			Case 1
				lblStep = Me.lblStep1
			Case 2
				lblStep = Me.lblStep2
			Case 3
				lblStep = Me.lblStep3
			Case 4
				lblStep = Me.lblStep4
			Case 5
				lblStep = Me.lblStep5
			Case 6
				lblStep = Me.lblStep6
			Case 7
				lblStep = Me.lblStep7
			Case 8
				lblStep = Me.lblStep8
			Case 9
				lblStep = Me.lblStep9
			Case 10
				lblStep = Me.lblStep10
			Case 11
				lblStep = Me.lblStep11
		End Select
	End Function
	
    ''' <summary>
    ''' Machining lookups cover indexes 0 to 6 only; any other index returns Nothing.
    ''' </summary>
    Private Function txtMachineDepth(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtMachineDepth = Me._txtMachineDepth_0
            Case 1
                txtMachineDepth = Me._txtMachineDepth_1
            Case 2
                txtMachineDepth = Me._txtMachineDepth_2
            Case 3
                txtMachineDepth = Me._txtMachineDepth_3
            Case 4
                txtMachineDepth = Me._txtMachineDepth_4
            Case 5
                txtMachineDepth = Me._txtMachineDepth_5
            Case 6
                txtMachineDepth = Me._txtMachineDepth_6
        End Select
        Exit Function
    End Function
	
    ''' <summary>
    ''' Diameter box for machining row 0 to 6; other indexes return Nothing.
    ''' </summary>
    Private Function txtMachineDia(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtMachineDia = Me._txtMachineDia_0
            Case 1
                txtMachineDia = Me._txtMachineDia_1
            Case 2
                txtMachineDia = Me._txtMachineDia_2
            Case 3
                txtMachineDia = Me._txtMachineDia_3
            Case 4
                txtMachineDia = Me._txtMachineDia_4
            Case 5
                txtMachineDia = Me._txtMachineDia_5
            Case 6
                txtMachineDia = Me._txtMachineDia_6
        End Select
        Exit Function
    End Function

    ''' <summary>
    ''' Operation box for machining row 0 to 6; other indexes return Nothing.
    ''' </summary>
    Private Function txtMachineOperation(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtMachineOperation = Me._txtMachineOperation_0
            Case 1
                txtMachineOperation = Me._txtMachineOperation_1
            Case 2
                txtMachineOperation = Me._txtMachineOperation_2
            Case 3
                txtMachineOperation = Me._txtMachineOperation_3
            Case 4
                txtMachineOperation = Me._txtMachineOperation_4
            Case 5
                txtMachineOperation = Me._txtMachineOperation_5
            Case 6
                txtMachineOperation = Me._txtMachineOperation_6
        End Select
        Exit Function
    End Function


    ''' <summary>
    ''' Tool box for machining row 0 to 6; other indexes return Nothing.
    ''' </summary>
    Private Function txtMachineTool(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtMachineTool = Me._txtMachineTool_0
            Case 1
                txtMachineTool = Me._txtMachineTool_1
            Case 2
                txtMachineTool = Me._txtMachineTool_2
            Case 3
                txtMachineTool = Me._txtMachineTool_3
            Case 4
                txtMachineTool = Me._txtMachineTool_4
            Case 5
                txtMachineTool = Me._txtMachineTool_5
            Case 6
                txtMachineTool = Me._txtMachineTool_6
        End Select
        Exit Function
    End Function
	

	''' <summary>
	''' Runs only while the preview is showing, detected by the button caption matching the
	''' "HidePreview" text. The order matters: erase the old drawing, push the current form values
	''' into the control, mark the step to dimension, then redraw. Any exception is swallowed, so a
	''' preview failure never blocks entering the box.
	''' </summary>
	Private Sub StepDimUpdate(ByVal Index As Short)
		
		If cmdPreview.Text = resManager.GetString("HidePreview") Then
			
			Try
				cavityXSectionControl.EraseDrawing()
				SetVisualCavityData()
				cavityXSectionControl.DimensionStep(Index, True)
				DrawCavityPreviewWithUndercut()
			Catch ex As Exception
				
			End Try
			
		End If
		
	End Sub
	
	''' <summary>
	''' Same redraw sequence for a 1-based port number. Here EraseDrawing and SetVisualCavityData
	''' sit outside the Try, so only errors from DimensionPort and the redraw are swallowed, and
	''' anything thrown earlier reaches the Enter handler.
	''' </summary>
	Private Sub PortDimUpdate(ByVal Index As Short)
		
		If cmdPreview.Text = resManager.GetString("HidePreview") Then
			
			cavityXSectionControl.EraseDrawing()
			SetVisualCavityData()
			
			Try
				cavityXSectionControl.DimensionPort(Index, True)
				DrawCavityPreviewWithUndercut()
			Catch ex As Exception
				
			End Try
			
		End If
		
	End Sub

End Class
