' Handles the cavity add/modify form's angle, plug and LS-depth fields and its cross-section
' preview. SetVisualCavityData copies the text boxes and the net grid into the shared cavity
' object, then hands that object to cavityXSectionControl for drawing. Each field's Enter handler
' saves its text in the shared currentTextBoxText, so the matching Validating handler can put that
' text back when the input is rejected; this relies on Enter firing for a box before its
' Validating. When the preview is shown, entering a plug or LS field rebuilds the cavity and
' redraws it with the dimension for that field. Whether the preview is shown is read only from
' cmdPreview's caption.
Imports VestLocalization.LocalizationHelper
Imports CavityXSectionControl980


Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the shared cavity from the current screen values, with each text trimmed first.
    ''' Validators further down read cavity, for example Circle12Depth and the LS circle depth, so
    ''' they see the values from the last call of this method, not the live text boxes.
    ''' </summary>
    Private Sub SetVisualCavityData()
        cavity.AngleAlpha = Trim(txtAngleAlpha.Text)
        cavity.AngleBeta = Trim(txtAngleBeta.Text)
        cavity.ComponentID = Trim(txtCavityID.Text)
        ' The type is taken from the cavity being edited, not from a control, so it decides the
        ' branches below and cannot be changed on this form.
        cavity.CavityType = CavityDataToEdit.CavityType
        cavity.FootPrintOEMName = Trim(TextOEMName.Text)

        ' Circles 0 through 12 are copied in order, each as angle, depth and diameter.
        cavity.Circle0Angle = Trim(txtCircleAngle(0).Text)
        cavity.Circle0Depth = Trim(txtCircleDepth(0).Text)
        cavity.Circle0Dia = Trim(txtCircleDia(0).Text)

        cavity.Circle1Angle = Trim(txtCircleAngle(1).Text)
        cavity.Circle1Depth = Trim(txtCircleDepth(1).Text)
        cavity.Circle1Dia = Trim(txtCircleDia(1).Text)

        cavity.Circle2Angle = Trim(txtCircleAngle(2).Text)
        cavity.Circle2Depth = Trim(txtCircleDepth(2).Text)
        cavity.Circle2Dia = Trim(txtCircleDia(2).Text)

        cavity.Circle3Angle = Trim(txtCircleAngle(3).Text)
        cavity.Circle3Depth = Trim(txtCircleDepth(3).Text)
        cavity.Circle3Dia = Trim(txtCircleDia(3).Text)

        cavity.Circle4Angle = Trim(txtCircleAngle(4).Text)
        cavity.Circle4Depth = Trim(txtCircleDepth(4).Text)
        cavity.Circle4Dia = Trim(txtCircleDia(4).Text)

        cavity.Circle5Angle = Trim(txtCircleAngle(5).Text)
        cavity.Circle5Depth = Trim(txtCircleDepth(5).Text)
        cavity.Circle5Dia = Trim(txtCircleDia(5).Text)

        cavity.Circle6Angle = Trim(txtCircleAngle(6).Text)
        cavity.Circle6Depth = Trim(txtCircleDepth(6).Text)
        cavity.Circle6Dia = Trim(txtCircleDia(6).Text)

        cavity.Circle7Angle = Trim(txtCircleAngle(7).Text)
        cavity.Circle7Depth = Trim(txtCircleDepth(7).Text)
        cavity.Circle7Dia = Trim(txtCircleDia(7).Text)

        cavity.Circle8Angle = Trim(txtCircleAngle(8).Text)
        cavity.Circle8Depth = Trim(txtCircleDepth(8).Text)
        cavity.Circle8Dia = Trim(txtCircleDia(8).Text)

        cavity.Circle9Angle = Trim(txtCircleAngle(9).Text)
        cavity.Circle9Depth = Trim(txtCircleDepth(9).Text)
        cavity.Circle9Dia = Trim(txtCircleDia(9).Text)

        cavity.Circle10Angle = Trim(txtCircleAngle(10).Text)
        cavity.Circle10Depth = Trim(txtCircleDepth(10).Text)
        cavity.Circle10Dia = Trim(txtCircleDia(10).Text)

        cavity.Circle11Angle = Trim(txtCircleAngle(11).Text)
        cavity.Circle11Depth = Trim(txtCircleDepth(11).Text)
        cavity.Circle11Dia = Trim(txtCircleDia(11).Text)

        cavity.Circle12Angle = Trim(txtCircleAngle(12).Text)
        cavity.Circle12Depth = Trim(_txtCircleDepth_12.Text)
        cavity.Circle12Dia = Trim(txtCircleDia(12).Text)

        ' Grid columns are read by position: 0 port number, 1 diameter, 2 depth, 3 flow, 4
        ' connection type, 5 net name, 6 connecting cavity. Reordering the grid columns would send
        ' values to the wrong setters.
        If Not dataGridNetInfo.Rows Is Nothing Then
            If dataGridNetInfo.Rows.Count > 0 Then

                For Each row As DataGridViewRow In dataGridNetInfo.Rows
                    ' Port diameter and depth come from the grid only for cavities whose type is
                    ' neither PORT nor DH, compared in upper case. For those two types the grid
                    ' still supplies flow, connection type, net and connecting cavity.
                    If UCaseN(cavity.CavityType) <> "PORT" And UCaseN(cavity.CavityType) <> "DH" Then
                        cavity.SetPortDia(CShort(row.Cells(0).Value), CStr(evaluateCircleDia(row.Cells(1).Value.ToString)))
                        cavity.SetPortDepth(CShort(row.Cells(0).Value), CStr(evaluateCircleDia(row.Cells(2).Value.ToString)))
                    End If


                    Dim flow As Double
                    ' An empty flow cell is stored as 0 rather than evaluated. For example, a row
                    ' with port 2 and a blank flow cell calls SetPortFlow(2, 0).
                    If row.Cells(3).Value Is Nothing Then
                        flow = 0
                    Else
                        flow = evaluateCircleDia(row.Cells(3).Value.ToString)
                    End If

                    cavity.SetPortFlow(CInt(row.Cells(0).Value), flow)
                    cavity.SetPortConnectionType(CInt(row.Cells(0).Value), CStr(row.Cells(4).Value))
                    cavity.SetPortNetName(CShort(row.Cells(0).Value), CStr(row.Cells(5).Value))
                    cavity.SetPortConnectingCavity(CShort(row.Cells(0).Value), CStr(row.Cells(6).Value))
                Next
            End If
        End If

        ' Only one extra group is copied. A cavity with IsSunCavity set takes LSDepth, otherwise a
        ' PORT cavity takes insertion depth and plug head height, and any other cavity takes
        ' neither.
        If cavity.IsSunCavity Then
            cavity.LSDepth = Trim(txtLSDepth.Text)

        ElseIf UCaseN(cavity.CavityType) = "PORT" Then
            cavity.InsertionDepth = Trim(txtInsertionDepth.Text)
            cavity.PlugHeadHeight = Trim(txtPlugHeadHeight.Text)
        End If
        ' Gives the control the refreshed cavity and the current nets; callers redraw afterwards.
        cavityXSectionControl.CavityToDraw = cavity
        cavityXSectionControl.Nets = getNets()
    End Sub

    ''' <summary>
    ''' Saves the value on entry so the Validating handler can restore it.
    ''' </summary>
    Private Sub txtAngleAlpha_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAngleAlpha.Enter
        currentTextBoxText = txtAngleAlpha.Text
    End Sub

    Private Sub txtAngleAlpha_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAngleAlpha.TextChanged
        ValidateNumericData(txtAngleAlpha, False)


    End Sub
    ''' <summary>
    ''' Filters keystrokes before they reach the text, using nDecimalAngle for the allowed decimal
    ''' places.
    ''' </summary>
    Private Sub txtAngleAlpha_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtAngleAlpha.KeyPress
        ProcessTextBoxForNumericValueNew(sender, e, nDecimalAngle, False)
    End Sub
    ''' <summary>
    ''' Accepts alpha from 0 to 360 inclusive, so 360 passes and 360.5 or -1 is refused. A refused
    ''' value is replaced by the text saved on Enter and focus is put back. Nothing is checked when
    ''' the user is moving to Cancel, so the form can be closed with bad input.
    ''' </summary>
    Private Sub txtAngleAlpha_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtAngleAlpha.Validating
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If IsNumeric(txtAngleAlpha.Text) Then
            If CDbl(txtAngleAlpha.Text) > 360 Then
                MsgBox(resManager.GetString("AngleCannotBeGreaterThan360Degree"), MsgBoxStyle.Information, "MDTools")
                txtAngleAlpha.Text = currentTextBoxText
                txtAngleAlpha.Focus()
                eventArgs.Cancel = True
            ElseIf CDbl(txtAngleAlpha.Text) < 0 Then
                MsgBox(resManager.GetString("AngleCannotBeLessThan"), MsgBoxStyle.Information, "MDTools")
                txtAngleAlpha.Text = currentTextBoxText
                txtAngleAlpha.Focus()
                eventArgs.Cancel = True
            End If
        Else
            ' Non-numeric text, including empty text, gets the generic numeric-value message.
            MsgBox(ENTERNUMERICVALUE, MsgBoxStyle.Information, "MDTools")
            txtAngleAlpha.Text = currentTextBoxText
            txtAngleAlpha.Focus()
            eventArgs.Cancel = True
        End If
        eventArgs.Cancel = False
    End Sub

    Private Sub txtAngleBeta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAngleBeta.Enter
        currentTextBoxText = txtAngleBeta.Text
    End Sub

    Private Sub txtAngleBeta_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAngleBeta.TextChanged
        ValidateNumericData(txtAngleBeta, False)
    End Sub
    Private Sub txtAngleBeta_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtAngleBeta.KeyPress
        ProcessTextBoxForNumericValueNew(sender, e, nDecimalAngle, False)
    End Sub
    ''' <summary>
    ''' Same pattern as alpha, but the range is 0 to 70 inclusive. For example, 70 passes and 71 is
    ''' refused.
    ''' </summary>
    Private Sub txtAngleBeta_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtAngleBeta.Validating
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        Dim s As String
        If IsNumeric(txtAngleBeta.Text) Then
            If CDbl(txtAngleBeta.Text) > 70 Then
                MsgBox(resManager.GetString("BetaAlngleCannotBeGreaterThan70"), MsgBoxStyle.Information, "MDTools")
                txtAngleBeta.Text = currentTextBoxText
                txtAngleBeta.Focus()
                eventArgs.Cancel = True
            ElseIf CDbl(txtAngleBeta.Text) < 0 Then
                ' The lower-bound message is built from three resource strings joined together.
                s = resManager.GetString("BetaAngleCannotBeLessThan") & resManager.GetString("A0") & resManager.GetString("Degrees")
                MsgBox(s, MsgBoxStyle.Information, "MDTools")
                txtAngleBeta.Text = currentTextBoxText
                txtAngleBeta.Focus()
                eventArgs.Cancel = True
            End If
        Else
            MsgBox(ENTERNUMERICVALUE, MsgBoxStyle.Information, "MDTools")
            txtAngleBeta.Text = currentTextBoxText
            txtAngleBeta.Focus()
            eventArgs.Cancel = True
        End If
        eventArgs.Cancel = False
    End Sub

    ''' <summary>
    ''' Saves the value, then shows the plug dimension in the preview if it is open.
    ''' </summary>
    Private Sub txtPlugHeadHeight_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPlugHeadHeight.Enter
        currentTextBoxText = txtPlugHeadHeight.Text
        dimensionPlugHead()
    End Sub

    ''' <summary>
    ''' Any edit clears cavityUpdated.
    ''' </summary>
    Private Sub txtPlugHeadHeight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPlugHeadHeight.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtPlugHeadHeight, False)
    End Sub
    ''' <summary>
    ''' Rejects non-numeric or negative heights by restoring the saved text. Whatever the result,
    ''' the plug profile is turned off on leaving the field, which undoes the flag set by
    ''' dimensionPlugHead.
    ''' </summary>
    Private Sub txtPlugHeadHeight_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPlugHeadHeight.Validating
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If Not IsNumeric(txtPlugHeadHeight.Text) Then


            MsgBox(resManager.GetString("InvalidPlugHeadHeight") & " " & resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            txtPlugHeadHeight.Text = currentTextBoxText
            txtPlugHeadHeight.Focus()
        ElseIf oUtility.EvaluateCircleDia(txtPlugHeadHeight.Text) < 0 Then
            MsgBox(resManager.GetString("PlugHeadHeightCannotBeLessthan") & " " & resManager.GetString("A0"), MsgBoxStyle.Information, "MDTools")
            txtPlugHeadHeight.Text = currentTextBoxText
            txtPlugHeadHeight.Focus()
        End If
        cavityXSectionControl.ShowPlugProfile = False
    End Sub

    Private Sub txtInsertionDepth_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInsertionDepth.Enter
        currentTextBoxText = txtInsertionDepth.Text
        dimensionPlugHead()
    End Sub

    Private Sub txtInsertionDepth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInsertionDepth.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtInsertionDepth, False)
    End Sub
    ''' <summary>
    ''' Insertion depth must be numeric, not negative, and no deeper than the cavity's
    ''' Circle12Depth. Circle12Depth is the value last copied by SetVisualCavityData, not what the
    ''' depth box shows now. For example, with Circle12Depth 20, an entry of 25 is refused and 15 is
    ''' kept.
    ''' </summary>
    Private Sub txtInsertionDepth_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtInsertionDepth.Validating
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If Not IsNumeric(txtInsertionDepth.Text) Then

            MsgBox(resManager.GetString("InvalidPlugInsertionDepth") & " " & resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            txtInsertionDepth.Text = currentTextBoxText
            txtInsertionDepth.Focus()
        ElseIf oUtility.EvaluateCircleDia(txtInsertionDepth.Text) < 0 Then
            MsgBox(resManager.GetString("PlugInsertionDepthCannotBeLessThen") & resManager.GetString("A0"), MsgBoxStyle.Information, "MDTools")
            txtInsertionDepth.Text = currentTextBoxText
            txtInsertionDepth.Focus()
        ElseIf oUtility.EvaluateCircleDia(txtInsertionDepth.Text) > oUtility.EvaluateCircleDia(cavity.Circle12Depth) Then
            MsgBox(resManager.GetString("PortStartDepthLiesOutsideTheCavity"), MsgBoxStyle.Information, "MDTools")
            txtInsertionDepth.Text = currentTextBoxText
            txtInsertionDepth.Focus()
        End If
        cavityXSectionControl.ShowPlugProfile = False
    End Sub

    ''' <summary>
    ''' Focusing max pressure also shows the plug dimension, and leaving it hides the plug profile
    ''' again.
    ''' </summary>
    Private Sub txtMaxPressure_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMaxPressure.Enter
        dimensionPlugHead()
    End Sub
    Private Sub txtMaxPressure_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxPressure.Leave
        cavityXSectionControl.ShowPlugProfile = False
    End Sub

    ''' <summary>
    ''' Works only while the preview is open, detected by the caption matching the localized
    ''' HidePreview string. It erases first, refreshes the cavity, enables the plug profile and its
    ''' height dimension, and then redraws.
    ''' </summary>
    Private Sub dimensionPlugHead()
        If cmdPreview.Text = resManager.GetString("HidePreview") Then
            cavityXSectionControl.EraseDrawing()
            SetVisualCavityData()
            cavityXSectionControl.ShowPlugProfile = True
            cavityXSectionControl.DimensionPlugHeight(True)
            DrawCavityPreviewWithUndercut()
        End If
    End Sub

    ''' <summary>
    ''' KeyPress fires before the typed character is added, so this checks the text as it was before
    ''' the key.
    ''' </summary>
    Private Sub txtMaxPressure_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxPressure.KeyPress
        ValidateNumericData(txtMaxPressure, False)
    End Sub

    ''' <summary>
    ''' Mirrors dimensionPlugHead for the LS depth, but it does not set ShowPlugProfile.
    ''' </summary>
    Private Sub txtLSDepth_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLSDepth.Enter
        currentTextBoxText = txtLSDepth.Text
        If cmdPreview.Text = resManager.GetString("HidePreview") Then
            cavityXSectionControl.EraseDrawing()
            SetVisualCavityData()
            cavityXSectionControl.DimensionLSDepth(True)
            DrawCavityPreviewWithUndercut()
        End If
    End Sub

    ''' <summary>
    ''' Any edit clears cavityUpdated; exceptions from the numeric check are caught and dropped.
    ''' </summary>
    Private Sub txtLSDepth_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtLSDepth.TextChanged
        Try
            cavityUpdated = False
            ValidateNumericData(txtLSDepth, False)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The allowed range runs from the LS depth of the cavity being edited up to the upper limit
    ''' computed next. Empty text is refused with the same range message.
    ''' </summary>
    Private Sub txtLSDepth_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLSDepth.Validating
        Try
            If Me.ActiveControl Is cmdCancel Then Exit Sub

            Dim cavLSDepth As Double
            ' The upper limit is circle 0's depth plus the depth of the circle numbered
            ' LSCircleNumber. For example, with depths 2 and 10 the limit is 12. If the original
            ' LS depth is 5, then 4 and 13 are refused and 8 is accepted.
            cavLSDepth = evaluateCircleDia(cavity.Circle0Depth) + evaluateCircleDia(cavity.GetCircleDepth(cavity.LSCircleNumber))

            If txtLSDepth.Text.Trim <> "" Then

                ' Below the original depth: the saved text is restored and the method returns
                ' before the upper check runs.
                If evaluateCircleDia(CavityDataToEdit.LSDepth) > evaluateCircleDia(txtLSDepth.Text) Then

                    MsgBox(resManager.GetString("LsDepthShouldBeInTheRangeOf") & resManager.GetString("K13") & CavityDataToEdit.LSDepth & " " & resManager.GetString("AAs") & " " & cavLSDepth & resManager.GetString("K14") & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                    e.Cancel = True
                    txtLSDepth.Text = currentTextBoxText
                    txtLSDepth.Focus()
                    Return
                End If

                If evaluateCircleDia(txtLSDepth.Text) > cavLSDepth Then
                    MsgBox(resManager.GetString("LsDepthShouldBeInTheRangeOf") & resManager.GetString("K13") & CavityDataToEdit.LSDepth & " " & resManager.GetString("AAs") & " " & cavLSDepth & resManager.GetString("K14") & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                    e.Cancel = True
                    txtLSDepth.Text = currentTextBoxText
                    txtLSDepth.Focus()
                End If
            Else
                MsgBox(resManager.GetString("LsDepthShouldBeInTheRangeOf") & resManager.GetString("K13") & CavityDataToEdit.LSDepth & " " & resManager.GetString("AAs") & " " & cavLSDepth & resManager.GetString("K14") & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                e.Cancel = True
                txtLSDepth.Text = currentTextBoxText
                txtLSDepth.Focus()

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Toggles the preview by caption. Showing it widens the form to 957 and hiding it narrows the
    ''' form to 675, both scaled for DPI. The caption is the only state, so it must keep matching
    ''' the ShowPreview and HidePreview resource strings.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPreview.Click
        If cmdPreview.Text = resManager.GetString("ShowPreview") Then
            grpPreview.Visible = True
            Me.Width = CInt(ChangeValAccToDPI(957))
            cmdPreview.Text = resManager.GetString("HidePreview")
        Else
            Me.Width = CInt(ChangeValAccToDPI(675))
            grpPreview.Visible = False
            cmdPreview.Text = resManager.GetString("ShowPreview")
        End If
    End Sub

    ''' <summary>
    ''' Copies the screen values into the cavity before erasing and redrawing, so the preview
    ''' matches what is currently typed.
    ''' </summary>
    Private Sub cmdUpdatePreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdatePreview.Click
        SetVisualCavityData()
        cavityXSectionControl.EraseDrawing()
        DrawCavityPreviewWithUndercut()
    End Sub

    ''' <summary>
    ''' Closes the form without copying any values.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
