' Handles the drill-entry part of this form. It keeps seven machining-operation rows in order as
' the standard drill row moves, checks angle, depth and diameter text as it is typed, and works
' out a new drill's allowed depth range and "$STEP" token from the diameters, depths and angles of
' the last two circles. TextAngle_TextChanged sets MinDrillDepth, MaxDrillDepth and drillCircle,
' shows the range in two labels and writes the token into TextMSDia and TextMSDepth. MoveData
' copies those TextMS boxes into the chosen row and renumbers step tokens in the other rows. Depth
' and diameter changes update drillDepth and redraw the SolidWorks preview through
' CreateGraphics_VEST. Form-level fields (lastCircle, secondlastCircle and their diameters, depths
' and angles, drillDia, drillAngle, iPrevSelectedRow) carry state between these handlers.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks

Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the standard drill data (TextMS boxes) into row iRow, which is numbered 1 to 7, and
    ''' shifts the rows between its previous position and iRow to close the gap. It first redirects
    ''' "$STEP" tokens in other rows that point at lastCircle.
    ''' </summary>
    Private Sub MoveData(iRow As Short)

        ' Stays 0 unless one of the two cases below applies, and 0 means no token renumbering is
        ' done.
        Dim previousCircle As Integer
        Dim i As Integer
        ' A drill smaller than the last circle, when that circle is step 12, sends old step-12
        ' references to secondlastCircle + 1. A drill larger than the last circle, when that
        ' circle is step 0, sends old step-0 references to step 12.
        If lastCircle = 12 And drillDia < lastCircleDia Then
            previousCircle = secondlastCircle + 1
        ElseIf lastCircle = 0 And drillDia > lastCircleDia Then
            previousCircle = 12
        End If
        If previousCircle > 0 Then
            ' Here i is 0-based, so Case i handles row i + 1 and the test below skips the row that
            ' is receiving the new drill.
            For i = 0 To 6
                If i + 1 <> iRow Then
                    Select Case i
                        Case 0
                            ' Only an exact match such as "$STEP12" is rewritten, so any other
                            ' text or token in the cell stays as it is.
                            If txtMachineDepth1.Text = "$STEP" & lastCircle Then
                                txtMachineDepth1.Text = "$STEP" & (previousCircle)
                            End If
                            If txtMachineDia1.Text = "$STEP" & lastCircle Then
                                txtMachineDia1.Text = "$STEP" & (previousCircle)
                            End If
                        Case 1
                            If txtMachineDepth2.Text = "$STEP" & lastCircle Then
                                txtMachineDepth2.Text = "$STEP" & (previousCircle)
                            End If
                            If txtMachineDia2.Text = "$STEP" & lastCircle Then
                                txtMachineDia2.Text = "$STEP" & (previousCircle)
                            End If
                        Case 2
                            If txtMachineDepth3.Text = "$STEP" & lastCircle Then
                                txtMachineDepth3.Text = "$STEP" & (previousCircle)
                            End If
                            If txtMachineDia3.Text = "$STEP" & lastCircle Then
                                txtMachineDia3.Text = "$STEP" & (previousCircle)
                            End If
                        Case 3
                            If txtMachineDepth4.Text = "$STEP" & lastCircle Then
                                txtMachineDepth4.Text = "$STEP" & (previousCircle)
                            End If
                            If txtMachineDia4.Text = "$STEP" & lastCircle Then
                                txtMachineDia4.Text = "$STEP" & (previousCircle)
                            End If
                        Case 4
                            If txtMachineDepth5.Text = "$STEP" & lastCircle Then
                                txtMachineDepth5.Text = "$STEP" & (previousCircle)
                            End If
                            If txtMachineDia5.Text = "$STEP" & lastCircle Then
                                txtMachineDia5.Text = "$STEP" & (previousCircle)
                            End If
                        Case 5
                            If txtMachineDepth6.Text = "$STEP" & lastCircle Then
                                txtMachineDepth6.Text = "$STEP" & (previousCircle)
                            End If
                            If txtMachineDia6.Text = "$STEP" & lastCircle Then
                                txtMachineDia6.Text = "$STEP" & (previousCircle)
                            End If
                        Case 6
                            If txtMachineDepth7.Text = "$STEP" & lastCircle Then
                                txtMachineDepth7.Text = "$STEP" & (previousCircle)
                            End If
                            If txtMachineDia7.Text = "$STEP" & lastCircle Then
                                txtMachineDia7.Text = "$STEP" & (previousCircle)
                            End If
                    End Select
                End If
            Next i
        End If

        ' When no row was selected before (iPrevSelectedRow is 0), or the same row is chosen
        ' again, nothing is moved or written, and only iPrevSelectedRow is updated at the end.
        If iPrevSelectedRow <> iRow And iPrevSelectedRow <> 0 Then
            'Move Current data up or down one row
            If iPrevSelectedRow < iRow Then
                ' Runs in ascending order so each row is read before it is overwritten: row i
                ' takes row i + 1. For example, moving from row 2 to row 5 copies 3 to 2, 4 to 3,
                ' 5 to 4 and 6 to 5, and row 5 is then overwritten with the new data. There is no
                ' Case 7, so iRow = 7 copies nothing into row 7 before the write below.
                For i = iPrevSelectedRow To iRow
                    Select Case i
                        Case 1
                            txtMachineOperation1.Text = txtMachineOperation2.Text
                            txtMachineTool1.Text = txtMachineTool2.Text
                            txtMachineDia1.Text = txtMachineDia2.Text
                            txtMachineDepth1.Text = txtMachineDepth2.Text
                        Case 2
                            txtMachineOperation2.Text = txtMachineOperation3.Text
                            txtMachineTool2.Text = txtMachineTool3.Text
                            txtMachineDia2.Text = txtMachineDia3.Text
                            txtMachineDepth2.Text = txtMachineDepth3.Text
                        Case 3
                            txtMachineOperation3.Text = txtMachineOperation4.Text
                            txtMachineTool3.Text = txtMachineTool4.Text
                            txtMachineDia3.Text = txtMachineDia4.Text
                            txtMachineDepth3.Text = txtMachineDepth4.Text
                        Case 4
                            txtMachineOperation4.Text = txtMachineOperation5.Text
                            txtMachineTool4.Text = txtMachineTool5.Text
                            txtMachineDia4.Text = txtMachineDia5.Text
                            txtMachineDepth4.Text = txtMachineDepth5.Text
                        Case 5
                            txtMachineOperation5.Text = txtMachineOperation6.Text
                            txtMachineTool5.Text = txtMachineTool6.Text
                            txtMachineDia5.Text = txtMachineDia6.Text
                            txtMachineDepth5.Text = txtMachineDepth6.Text
                        Case 6
                            txtMachineOperation6.Text = txtMachineOperation7.Text
                            txtMachineTool6.Text = txtMachineTool7.Text
                            txtMachineDia6.Text = txtMachineDia7.Text
                            txtMachineDepth6.Text = txtMachineDepth7.Text
                    End Select
                Next i

                'Now Write Industry Std Data in iRow row
                Select Case iRow
                    ' Replaces whatever the shift loop left in row iRow.
                    Case 1
                        txtMachineOperation1.Text = TextMSOperation.Text
                        txtMachineTool1.Text = TextMSToolName.Text
                        txtMachineDia1.Text = TextMSDia.Text
                        txtMachineDepth1.Text = TextMSDepth.Text
                    Case 2
                        txtMachineOperation2.Text = TextMSOperation.Text
                        txtMachineTool2.Text = TextMSToolName.Text
                        txtMachineDia2.Text = TextMSDia.Text
                        txtMachineDepth2.Text = TextMSDepth.Text
                    Case 3
                        txtMachineOperation3.Text = TextMSOperation.Text
                        txtMachineTool3.Text = TextMSToolName.Text
                        txtMachineDia3.Text = TextMSDia.Text
                        txtMachineDepth3.Text = TextMSDepth.Text
                    Case 4
                        txtMachineOperation4.Text = TextMSOperation.Text
                        txtMachineTool4.Text = TextMSToolName.Text
                        txtMachineDia4.Text = TextMSDia.Text
                        txtMachineDepth4.Text = TextMSDepth.Text
                    Case 5
                        txtMachineOperation5.Text = TextMSOperation.Text
                        txtMachineTool5.Text = TextMSToolName.Text
                        txtMachineDia5.Text = TextMSDia.Text
                        txtMachineDepth5.Text = TextMSDepth.Text
                    Case 6
                        txtMachineOperation6.Text = TextMSOperation.Text
                        txtMachineTool6.Text = TextMSToolName.Text
                        txtMachineDia6.Text = TextMSDia.Text
                        txtMachineDepth6.Text = TextMSDepth.Text
                    Case 7
                        txtMachineOperation7.Text = TextMSOperation.Text
                        txtMachineTool7.Text = TextMSToolName.Text
                        txtMachineDia7.Text = TextMSDia.Text
                        txtMachineDepth7.Text = TextMSDepth.Text
                End Select
            ElseIf (iPrevSelectedRow > iRow) Then
                ' Runs in descending order so row i takes row i - 1 before row i - 1 is itself
                ' overwritten. For example, moving from row 5 to row 2 copies 4 to 5, 3 to 4 and 2
                ' to 3, which frees row 2.
                For i = iPrevSelectedRow To iRow + 1 Step -1
                    Select Case i
                        Case 2
                            txtMachineOperation2.Text = txtMachineOperation1.Text
                            txtMachineTool2.Text = txtMachineTool1.Text
                            txtMachineDia2.Text = txtMachineDia1.Text
                            txtMachineDepth2.Text = txtMachineDepth1.Text
                        Case 3
                            txtMachineOperation3.Text = txtMachineOperation2.Text
                            txtMachineTool3.Text = txtMachineTool2.Text
                            txtMachineDia3.Text = txtMachineDia2.Text
                            txtMachineDepth3.Text = txtMachineDepth2.Text
                        Case 4
                            txtMachineOperation4.Text = txtMachineOperation3.Text
                            txtMachineTool4.Text = txtMachineTool3.Text
                            txtMachineDia4.Text = txtMachineDia3.Text
                            txtMachineDepth4.Text = txtMachineDepth3.Text
                        Case 5
                            txtMachineOperation5.Text = txtMachineOperation4.Text
                            txtMachineTool5.Text = txtMachineTool4.Text
                            txtMachineDia5.Text = txtMachineDia4.Text
                            txtMachineDepth5.Text = txtMachineDepth4.Text
                        Case 6
                            txtMachineOperation6.Text = txtMachineOperation5.Text
                            txtMachineTool6.Text = txtMachineTool5.Text
                            txtMachineDia6.Text = txtMachineDia5.Text
                            txtMachineDepth6.Text = txtMachineDepth5.Text
                        Case 7
                            txtMachineOperation7.Text = txtMachineOperation6.Text
                            txtMachineTool7.Text = txtMachineTool6.Text
                            txtMachineDia7.Text = txtMachineDia6.Text
                            txtMachineDepth7.Text = txtMachineDepth6.Text
                    End Select
                Next i

                'Now Write Industry Std Data in iRow row
                Select Case iRow
                    Case 1
                        txtMachineOperation1.Text = TextMSOperation.Text
                        txtMachineTool1.Text = TextMSToolName.Text
                        txtMachineDia1.Text = TextMSDia.Text
                        txtMachineDepth1.Text = TextMSDepth.Text
                    Case 2
                        txtMachineOperation2.Text = TextMSOperation.Text
                        txtMachineTool2.Text = TextMSToolName.Text
                        txtMachineDia2.Text = TextMSDia.Text
                        txtMachineDepth2.Text = TextMSDepth.Text
                    Case 3
                        txtMachineOperation3.Text = TextMSOperation.Text
                        txtMachineTool3.Text = TextMSToolName.Text
                        txtMachineDia3.Text = TextMSDia.Text
                        txtMachineDepth3.Text = TextMSDepth.Text
                    Case 4
                        txtMachineOperation4.Text = TextMSOperation.Text
                        txtMachineTool4.Text = TextMSToolName.Text
                        txtMachineDia4.Text = TextMSDia.Text
                        txtMachineDepth4.Text = TextMSDepth.Text
                    Case 5
                        txtMachineOperation5.Text = TextMSOperation.Text
                        txtMachineTool5.Text = TextMSToolName.Text
                        txtMachineDia5.Text = TextMSDia.Text
                        txtMachineDepth5.Text = TextMSDepth.Text
                    Case 6
                        txtMachineOperation6.Text = TextMSOperation.Text
                        txtMachineTool6.Text = TextMSToolName.Text
                        txtMachineDia6.Text = TextMSDia.Text
                        txtMachineDepth6.Text = TextMSDepth.Text
                    Case 7
                        txtMachineOperation7.Text = TextMSOperation.Text
                        txtMachineTool7.Text = TextMSToolName.Text
                        txtMachineDia7.Text = TextMSDia.Text
                        txtMachineDepth7.Text = TextMSDepth.Text
                End Select
            End If
        End If
        ' Saved so the next call knows where the standard row currently sits and which way to
        ' shift.
        iPrevSelectedRow = iRow
    End Sub

    Private Sub TextAngle_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextAngle.Enter
        ' Selects the box's text on entry, so typing replaces the angle.
        mdlFunctions.SelectText(TextAngle)
    End Sub

    Private Sub TextAngle_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextAngle.KeyPress
        ' Filters keystrokes to numeric input, with the number of decimals given by nDecimalAngle.
        CommonFunctions.ProcessTextBoxForNumericValueNew(TextAngle, e, mdlFunctions.nDecimalAngle, False)
    End Sub

    ''' <summary>
    ''' Checks the angle, then recomputes the allowed depth range, the step token and the preview
    ''' for the current drillDia. An empty box skips the checks and reuses the previous drillAngle.
    ''' </summary>
    Private Sub TextAngle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextAngle.TextChanged
        Dim sAngle As String
        Call mdlFunctions.ValidateDiaNumericData(TextAngle)
        If TextAngle.Text <> "" Then
            If IsNumeric(TextAngle.Text) Then
                'VSTA-1015
                If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                    ' Tag keeps the last angle typed while the flat-bottom box is unchecked.
                    TextAngle.Tag = TextAngle.Text
                End If
                'VSTA-1015
                drillAngle = EvaluateToDouble(TextAngle.Text)
                ' The valid range is above 0 up to 90. An out-of-range value returns before any
                ' depth or preview update, so the labels keep their old values.
                If drillAngle > 90 Or drillAngle <= 0 Then
                    sAngle = resManager.GetString("DrillAngleShouldBeInTheRangeOf") & " (" & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & "."
                    MsgBox(sAngle, MsgBoxStyle.Information, "MDTools")
                    TextAngle.Focus()
                    Exit Sub
                End If
            Else
                sAngle = resManager.GetString("DrillAngleShouldBeNumericValueInTheRangeOf") & " (" & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & "."
                MsgBox(sAngle, MsgBoxStyle.Information, "MDTools")
                TextAngle.Focus()
                Exit Sub
            End If
        End If

        ' The cases below follow from which circles exist. With two circles and a drill wider than
        ' the last one, the drill lies between them. A drill narrower than the last circle is
        ' limited only from below. An offset of (diameter difference) / (2 · tan(angle ·
        ' AngleConverter / 180)) turns half the diameter difference into a depth along a cone
        ' wall.
        If drillDia <> 0 Then
            If secondlastCircleDia <> 0 Then
                If drillDia > lastCircleDia Then
                    If secondlastCircleAngle <> 90 Then
                        ' The minimum depth comes from the second-last circle's cone. For example,
                        ' secondlastCircleDepth 10, secondlastCircleDia 8, drillDia 6, and an
                        ' angle whose converted tangent is 1 give 10 + 2/2 = 11.
                        MinDrillDepth = secondlastCircleDepth + ((secondlastCircleDia - drillDia) / (2 * System.Math.Tan(secondlastCircleAngle * AngleConverter / 180)))
                        'VSTA-1015
                        If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked Then
                            ' A flat-bottom drill may reach the last circle's depth itself, with
                            ' no cone allowance.
                            MaxDrillDepth = lastCircleDepth
                        Else
                            ' Otherwise the drill's own cone, set by drillAngle, must stop short
                            ' of the last circle. The wider the drill, the shallower it can go.
                            MaxDrillDepth = lastCircleDepth - ((drillDia - lastCircleDia) / (2 * System.Math.Tan(drillAngle * AngleConverter / 180)))
                        End If
                    Else
                        ' At 90 degrees the cone wall is flat, so the offset is zero and the
                        ' circle's depth is used directly. This also avoids dividing by the
                        ' tangent of 90 degrees.
                        MinDrillDepth = secondlastCircleDepth
                        'VSTA-1015
                        If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked Then
                            MaxDrillDepth = lastCircleDepth
                        Else
                            MaxDrillDepth = lastCircleDepth - ((drillDia - lastCircleDia) / (2 * System.Math.Tan(drillAngle * AngleConverter / 180)))
                        End If
                    End If
                    ' The drill takes the step slot just after the second-last circle.
                    drillCircle = secondlastCircle + 1
                Else
                    If lastCircleAngle <> 90 Then
                        ' A drill narrower than the last circle must reach at least as deep as
                        ' that circle's cone wall at the drill's diameter. MaxDrillDepth is set to
                        ' 0 here.
                        MinDrillDepth = lastCircleDepth + ((lastCircleDia - drillDia) / (2 * System.Math.Tan(lastCircleAngle * AngleConverter / 180)))
                        MaxDrillDepth = 0
                    Else
                        MinDrillDepth = lastCircleDepth
                        MaxDrillDepth = 0
                    End If
                    drillCircle = lastCircle
                End If
            Else
                ' Only one circle is known when secondlastCircleDia is 0.
                If lastCircle <> 0 Then
                    ' With one circle that is not step 0, a wider drill gets 0 for both limits.
                    If drillDia > lastCircleDia Then
                        MinDrillDepth = 0
                        MaxDrillDepth = 0
                    Else
                        'VSTA-1015
                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + ((lastCircleDia - drillDia) / (2 * System.Math.Tan(lastCircleAngle * AngleConverter / 180)))
                            'VSTA-1015
                            MaxDrillDepth = 0
                        Else
                            MinDrillDepth = lastCircleDepth
                            'VSTA-1015
                            MaxDrillDepth = 0
                        End If
                    End If
                    ' In both branches of this case the drill is given step token 12.
                    drillCircle = 12
                Else
                    If drillDia > lastCircleDia Then
                        ' With lastCircle 0 and a wider drill, only a maximum is computed, and it
                        ' always uses the drill-angle cone whatever the flat-bottom setting. The
                        ' drill takes step 0.
                        MinDrillDepth = 0
                        'VSTA-1015
                        MaxDrillDepth = lastCircleDepth - ((drillDia - lastCircleDia) / (2 * System.Math.Tan(drillAngle * AngleConverter / 180)))
                        drillCircle = 0
                    Else
                        'VSTA-1015
                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + ((lastCircleDia - drillDia) / (2 * System.Math.Tan(lastCircleAngle * AngleConverter / 180)))
                            'VSTA-1015
                            MaxDrillDepth = 0
                        Else
                            MinDrillDepth = lastCircleDepth
                            'VSTA-1015
                            MaxDrillDepth = 0
                        End If
                        drillCircle = 12
                    End If
                End If
            End If
            ' Both the diameter and the depth of the standard row point to the same step token.
            ' MoveData later copies these boxes into a table row.
            TextMSDia.Text = "$STEP" & drillCircle
            TextMSDepth.Text = "$STEP" & drillCircle
            ' A negative limit is reported and its label keeps the previous value. The code goes
            ' on, so the other label and the preview are still updated.
            If MinDrillDepth >= 0 Then
                Me.lblGr8Val.Text = Math.Round(MinDrillDepth, 3)
            Else
                MsgBox(resManager.GetString("DrillDepthCannotBeNegative"), MsgBoxStyle.Information, "MDTools")
                TextAngle.Focus()
            End If
            If MaxDrillDepth >= 0 Then
                lblLessValue.Text = Math.Round(MaxDrillDepth, 3)
            Else
                MsgBox(resManager.GetString("DrillDepthCannotBeNegative"), MsgBoxStyle.Information, "MDTools")
                TextAngle.Focus()
            End If
            ' The preview is redrawn only while drillAngle is in its valid range. This matters
            ' when an empty angle box left an old value in drillAngle.
            If drillAngle > 0 And drillAngle <= 90 Then 'VSTA-1015
                CreateGraphics_VEST(swApp, partDoc, oPreviewCenterPoint, oCavityAxis, NetColor())
            End If
        Else
            ' With no drill diameter, the labels reset and drillCircle is set to 13, which matches
            ' no row token, and the standard-row token boxes are cleared.
            lblGr8Val.Text = "0.000"
            lblLessValue.Text = "0.000"
            drillCircle = 13
            TextMSDia.Text = ""
            TextMSDepth.Text = ""
        End If
    End Sub

    Private Sub TextDepth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextDepth.KeyPress
        ' Filters keystrokes to numeric input, with the number of decimals given by nDecimalDepth.
        CommonFunctions.ProcessTextBoxForNumericValueNew(TextDepth, e, mdlFunctions.nDecimalDepth, False)
    End Sub

    Private Sub TextDepth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextDepth.Leave

    End Sub

    ''' <summary>
    ''' Stores a numeric depth in drillDepth and redraws the preview. An empty box leaves drillDepth
    ''' unchanged, and non-numeric text shows a message.
    ''' </summary>
    Private Sub TextDepth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextDepth.TextChanged
        Call mdlFunctions.ValidateDiaNumericData(TextDepth)
        If TextDepth.Text <> "" Then
            If IsNumeric(TextDepth.Text) Then
                drillDepth = EvaluateToDouble(TextDepth.Text)

                ' The preview is drawn only for a positive evaluated depth and only once the
                ' preview point and cavity axis exist. Any exception from drawing is ignored, so
                ' typing carries on.
                If oUtil.EvaluateCircleDia(TextDepth.Text) > 0 Then
                    Try
                        If oPoint IsNot Nothing And oCavityAxis IsNot Nothing Then 'VSTA-1015
                            CreateGraphics_VEST(swApp, partDoc, oPreviewCenterPoint, oCavityAxis, NetColor())
                        End If
                    Catch e As Exception
                    End Try
                End If
            Else
                MsgBox(resManager.GetString("DrillDepthShouldBeNumeric"), MsgBoxStyle.Information, "MDTools")
                TextDepth.Focus()
            End If
        End If
    End Sub

    Private Sub TextDia_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextDia.Leave
        ' The operation rows are refreshed when the diameter box loses focus, rather than on every
        ' keystroke.
        updateOperations()
    End Sub

    ''' <summary>
    ''' HandleDiaChange runs first, then the preview is redrawn for a positive diameter. Exceptions
    ''' are ignored so that partial input never breaks typing.
    ''' </summary>
    Private Sub TextDia_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextDia.TextChanged
        HandleDiaChange()

        Try
            If oUtil.EvaluateCircleDia(TextDia.Text) > 0 Then
                If oPoint IsNot Nothing And oCavityAxis IsNot Nothing Then 'VSTA-1015
                    ' The depth defaults to MinDrillDepth, so the preview still has a depth when
                    ' the depth box is empty or not numeric. A numeric entry in the depth box
                    ' overrides it.
                    drillDepth = MinDrillDepth
                    If TextDepth.Text <> "" Then
                        If IsNumeric(TextDepth.Text) Then
                            drillDepth = EvaluateToDouble(TextDepth.Text)
                        End If
                    End If
                    ' Draws with NetColor() at the preview centre point along the cavity axis,
                    ' using the updated drillDepth.
                    CreateGraphics_VEST(swApp, partDoc, oPreviewCenterPoint, oCavityAxis, NetColor())
                End If
            End If
        Catch e As Exception
        End Try
    End Sub

End Class
