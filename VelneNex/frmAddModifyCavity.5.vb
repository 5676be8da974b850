' Handles input for the add/modify cavity form: thirteen stepped-bore rows (indexes 0 to 12) of
' diameter and depth boxes, plus spot and drill tool buttons that fill row 0 and row 12 from a
' frmTool dialog. Entering a diameter or depth box saves its text in the shared field
' currentTextBoxText and calls StepDimUpdate for that row. Each diameter or depth edit clears
' cavityUpdated, and leaving a diameter box runs ValidateDiaValue; when that fails, the saved text
' is put back and focus stays in the box. The tool buttons check the picked diameter against the
' neighbouring step before writing it, then replay the row 0 Enter handler to refresh the step
' display.
Option Strict Off
Option Explicit On

Imports VESTReadCavityData980
Imports VESTCavityStructure980
Imports VESTEmbossText980
Imports VESTManifold980
Imports VESTCreateSlot980
Imports VESTColorCavity980
Imports VESTAssyEnvelope980
Imports VESTORingGroove980
Imports VESTNetColor980
Imports VESTCavityGraphics980
Imports VESTMDToolsSettings980
Imports VESTDatabaseUtility980
Imports TeltaTo980
Imports VESTCavityBrowser980
Imports VESTLockCheck980
Imports VESTDRC980
Imports System.ComponentModel


Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Maps a step number from 1 to 11 to its sink-step button; for any other index no Case
    ''' matches, so the function returns Nothing and callers must not use the result unchecked.
    ''' </summary>
    Private Function btnSinkStep(ByVal index As Integer) As Button
        Select Case index
            Case 1
                btnSinkStep = btnSinkStep1
            Case 2
                btnSinkStep = btnSinkStep2
            Case 3
                btnSinkStep = btnSinkStep3
            Case 4
                btnSinkStep = btnSinkStep4
            Case 5
                btnSinkStep = btnSinkStep5
            Case 6
                btnSinkStep = btnSinkStep6
            Case 7
                btnSinkStep = btnSinkStep7
            Case 8
                btnSinkStep = btnSinkStep8
            Case 9
                btnSinkStep = btnSinkStep9
            Case 10
                btnSinkStep = btnSinkStep10
            Case 11
                btnSinkStep = btnSinkStep11
        End Select
    End Function

    Private Sub txtCavityID_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCavityID.Enter
        ' Runs SelectText on the box each time the cavity ID field gains focus.
        SelectText(txtCavityID)
    End Sub

    Private Sub txtCavityID_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCavityID.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        ' When IntFeild_onkeyPress returns True, marking the event Handled stops the typed
        ' character from reaching the text box.
        If IntFeild_onkeyPress(KeyAscii, txtCavityID) Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtCavityMcID_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCavityMcID.Enter
        SelectText(txtCavityMcID)
    End Sub

    Private Sub txtCavityType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    Private Sub txtFootprintOEMName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub


    ''' <summary>
    ''' Compares the UCaseN result of the code against upper-case literals, so "cv" matches the "CV"
    ''' case as well as "CV" does.
    ''' </summary>
    Private Function CavityTypeDes(ByVal strCavType As String) As String
        'This function converts Cavity Type Code to a meanful regular string
        'For instance:  returns "Cartridge Valve Cavity" for "CV"

        CavityTypeDes = UCaseN(strCavType)

        Select Case CavityTypeDes

            Case "CV"

                CavityTypeDes = "Cartridge Valve Cavity"

            Case "PORT"

                CavityTypeDes = "Port"

            Case "DH"

                CavityTypeDes = "Drill Hole"

            'Default cavity description for bolt hole catalog records
            Case "BH"

                ' Bolt hole records get the fixed description "Bolt Hole" here.
                CavityTypeDes = "Bolt Hole"

            Case "LP"

                CavityTypeDes = "Locating Pin Hole"

            ' Unknown codes are returned as passed in, not in their UCaseN form, so the caller's
            ' original casing is kept.
            Case Else

                'Others, such as O-ring groove
                'Stay the same
                CavityTypeDes = strCavType

        End Select

    End Function

    ''' <summary>
    ''' Builds one Net per port of CavityDataToEdit, taking each name from the net grid and its
    ''' colour from CNetColor.GetNetColor.
    ''' </summary>
    Private Function getNets() As VESTManifold980.Net()
        Dim PortCount As Integer
        Dim aNet As VESTManifold980.Net
        Dim NetColor As Integer
        Dim ObjColors As VESTNetColor980.CNetColor

        ' With zero ports this ReDim gives an empty array of length 0 and the loop below never
        ' runs.
        ReDim getNets(CavityDataToEdit.NumberOfPorts - 1)
        For PortCount = 1 To CavityDataToEdit.NumberOfPorts
            aNet = New VESTManifold980.Net
            Try
                ' Row PortCount - 1 of the grid pairs with port PortCount, and column 5 holds the
                ' net name. If the row or cell does not exist, the exception is swallowed and
                ' NetName keeps whatever value the Net constructor gave it.
                aNet.NetName = dataGridNetInfo.Rows(PortCount - 1).Cells(5).Value
            Catch ex As Exception
            End Try
            ObjColors = New VESTNetColor980.CNetColor
            ' The colour is looked up even when the name could not be read, and the NetColor
            ' variable is reused across iterations.
            ObjColors.GetNetColor(aNet.NetName, NetColor, swApp, partDoc)
            aNet.Netcolor = NetColor
            getNets(PortCount - 1) = aNet
        Next PortCount

    End Function

    ''' <summary>
    ''' Opens the tool dialog for the spot tool, which goes in row 0, and accepts the pick only if
    ''' it is wider than the next step's diameter.
    ''' </summary>
    Private Sub cmdSpotTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSpotTool.Click
        'This subroutine is added to handle Spot Tool Button click event

        Dim MaxToolDia As Double
        Dim shToolType As Short
        Dim objToolFrm As frmTool

        ' Cartridge valve cavities and ports use tool type 1. Every other cavity type, such as DH,
        ' BH or LP, uses tool type 2, which also decides below whether row 0's angle is filled in.
        If UCaseN(strCavityType) = UCaseN("CV") Or UCaseN(strCavityType) = UCaseN("PORT") Then
            shToolType = 1
        Else
            shToolType = 2
        End If

        Try
            ' Brings the host application's frame window to the front before the dialog opens. Any
            ' failure to get the handle is ignored.
            SetForegroundWindow(swApp.Frame.getHwnd)
        Catch ex As Exception
        End Try

        ' Sets the resource manager on the frmTool class before an instance is built from it.
        frmTool.SetResourceManager(resManager)
        objToolFrm = New frmTool(swApp, LengthUnit, shToolType)
        ' Cleared before the dialog so that afterwards the flag reflects only the tool picked this
        ' time.
        objToolFrm.IsFlatBottomDrillSelected = False

        ' The largest tool offered is bounded by row 1's diameter, or by row 12's when row 1 is
        ' blank. If both are blank, MaxToolDia stays 0.
        If Trim(txtCircleDia(1).Text) <> "" Then
            MaxToolDia = oUtility.EvaluateCircleDia(txtCircleDia(1).Text)
        ElseIf Trim(txtCircleDia(12).Text) <> "" Then
            MaxToolDia = oUtility.EvaluateCircleDia(txtCircleDia(12).Text)
        End If

        ' For drill-hole cavities the limit is taken from the cavity record instead of the boxes,
        ' trying MaxCircle12Dia, then circle 1, then circle 12, and otherwise 0.
        If UCaseN(cavity.CavityType) = UCaseN("DH") Then
            If Trim(cavity.MaxCircle12Dia) <> "" Then
                MaxToolDia = oUtility.EvaluateCircleDia(cavity.MaxCircle12Dia)
            ElseIf Trim(cavity.GetCircleDia(1)) <> "" Then
                MaxToolDia = oUtility.EvaluateCircleDia(cavity.GetCircleDia(1))
            ElseIf Trim(cavity.GetCircleDia(12)) <> "" Then
                MaxToolDia = oUtility.EvaluateCircleDia(cavity.GetCircleDia(12))
            Else
                MaxToolDia = 0.0#
            End If
        End If

        Dim currentToolDia As String
        ' Row 0's current text is passed to the dialog, and after the dialog this same variable is
        ' read as the chosen tool diameter.
        currentToolDia = txtCircleDia(0).Text

        'Changed to resolve dimension and drawing view issue
        objToolFrm.swAppObj = swApp
        objToolFrm.ParentFormObj = Me
        objToolFrm.showToolDialog(MaxToolDia, 0, currentToolDia)

        Try
            SetForegroundWindow(swApp.Frame.getHwnd)
        Catch ex As Exception

        End Try
        ' Gives focus back to this form after the host window was raised.
        Me.Focus()
        If Trim(currentToolDia) <> "" Then
            ' check the step dimensions (those are 0.500 and smaller diameter than spot)
            ' If 0.500 <= the spot tool's diameter
            ' Message
            If Trim(txtCircleDia(1).Text) <> "" Then
                ' Rejects a spot tool whose diameter does not exceed row 1. For example, with row
                ' 1 = 0.500, a tool of 0.500 fails because 0.500 >= 0.500, while a tool of 0.625
                ' passes. Returning here leaves row 0 unchanged so the user can pick again.
                If oUtility.EvaluateCircleDia(txtCircleDia(1).Text) >= oUtility.EvaluateCircleDia(currentToolDia) Then
                    MsgBox(resManager.GetString("TheSelectedToolDiameterViolatesTheCavityGeometry"), MsgBoxStyle.Information, "MDTools")
                    ' Let user reselect the tool
                    Return
                End If
            ElseIf Trim(txtCircleDia(12).Text) <> "" Then
                ' When row 1 is blank, row 12 is the step the spot tool is checked against, using
                ' the same strict rule.
                If oUtility.EvaluateCircleDia(txtCircleDia(12).Text) >= oUtility.EvaluateCircleDia(currentToolDia) Then
                    MsgBox(resManager.GetString("TheSelectedToolDiameterViolatesTheCavityGeometry"), MsgBoxStyle.Information, "MDTools")
                    ' Let user reselect the tool
                    Return
                End If
            End If

            ' The accepted diameter is written only after the checks pass. That write fires
            ' TextChanged, which clears cavityUpdated.
            txtCircleDia(0).Text = currentToolDia
            ' The angle is set only for tool type 2: 90 for a flat-bottom drill and 59 for a point
            ' drill. Type 1 keeps its existing angle.
            If shToolType = 2 Then
                If objToolFrm.IsFlatBottomDrillSelected = True Then
                    txtCircleAngle(0).Text = 90
                Else
                    txtCircleAngle(0).Text = 59
                End If
            End If
            Try
                ' Replays row 0's Enter handler so currentTextBoxText holds the new value and
                ' StepDimUpdate(0) runs. Exceptions are ignored.
                txtCircleDia_0_Enter(txtCircleDia(0), New System.EventArgs())
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the tool dialog for the drill, which goes in row 12, and accepts the pick only if it
    ''' is narrower than the smallest filled step diameter.
    ''' </summary>
    Private Sub cmdDrillTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDrillTool.Click
        'This subroutine is added to handle Drill Tool Button click event
        Dim DrillDia As String
        Dim i As Short
        Dim strDrillDia As String
        Dim objFrm As frmTool

        ' The resource manager is set once here and again inside the branch, each time on the
        ' frmTool class.
        frmTool.SetResourceManager(resManager)

        ' With no Circle12Dia on the cavity being edited, no dialog is shown and the sub leaves at
        ' once.
        If CavityDataToEdit.Circle12Dia <> "" Then
            Dim shToolType As Short = 2
            frmTool.SetResourceManager(resManager)
            objFrm = New frmTool(swApp, LengthUnit, shToolType)
            Dim MaxToolDia As Double
            ' When the max-drill label shows a value and the cavity is neither a bolt hole nor a
            ' locating pin, the record's MaxCircle12Dia is the limit. Otherwise Circle12Dia itself
            ' is the limit, which pins BH and LP drills to their catalog diameter.
            If lblMaxDrillDia.Text.Trim <> "" And CavityDataToEdit.CavityType.ToUpperInvariant <> "BH" And CavityDataToEdit.CavityType.ToUpperInvariant <> "LP" Then
                MaxToolDia = oUtility.EvaluateCircleDia(CavityDataToEdit.MaxCircle12Dia)
            Else
                MaxToolDia = oUtility.EvaluateCircleDia(CavityDataToEdit.Circle12Dia)
            End If

            Try
                SetForegroundWindow(swApp.Frame.getHwnd)
            Catch ex As Exception
            End Try
            ' Row 12's current text is passed to the dialog, and after the dialog this same
            ' variable is read as the chosen drill diameter.
            strDrillDia = _txtCircleDia_12.Text

            objFrm.ParentFormObj = Me
            objFrm.swAppObj = swApp

            ' The arguments are in the opposite positions from the spot tool call: 0 goes first
            ' and the drill limit second.
            objFrm.showToolDialog(0, MaxToolDia, strDrillDia)

            Try
                SetForegroundWindow(swApp.Frame.getHwnd)
            Catch ex As Exception

            End Try

        Else
            Exit Sub
        End If

        Me.Focus()
        ' A blank result is treated as no selection, so nothing further happens.
        If Trim(strDrillDia) <> "" Then

            'Find the smallest cavity diameter to check that is greater than the drill dia.

            For i = 11 To 0 Step -1
                ' Scans from row 11 up to row 0 and stops at the first non-blank box. Since
                ' validation keeps diameters shrinking as the index grows, this finds the smallest
                ' step above the drill. For example, with rows 11 and 10 blank and row 9 = 0.375,
                ' DrillDia becomes "0.375".
                Select Case i
                    Case 11
                        If Trim(_txtCircleDia_11.Text) <> "" Then
                            DrillDia = _txtCircleDia_11.Text
                            Exit For
                        End If
                    Case 10
                        If Trim(_txtCircleDia_10.Text) <> "" Then
                            DrillDia = _txtCircleDia_10.Text
                            Exit For
                        End If
                    Case 9
                        If Trim(_txtCircleDia_9.Text) <> "" Then
                            DrillDia = _txtCircleDia_9.Text
                            Exit For
                        End If
                    Case 8
                        If Trim(_txtCircleDia_8.Text) <> "" Then
                            DrillDia = _txtCircleDia_8.Text
                            Exit For
                        End If
                    Case 7
                        If Trim(_txtCircleDia_7.Text) <> "" Then
                            DrillDia = _txtCircleDia_7.Text
                            Exit For
                        End If
                    Case 6
                        If Trim(_txtCircleDia_6.Text) <> "" Then
                            DrillDia = _txtCircleDia_6.Text
                            Exit For
                        End If
                    Case 5
                        If Trim(_txtCircleDia_5.Text) <> "" Then
                            DrillDia = _txtCircleDia_5.Text
                            Exit For
                        End If
                    Case 4
                        If Trim(_txtCircleDia_4.Text) <> "" Then
                            DrillDia = _txtCircleDia_4.Text
                            Exit For
                        End If
                    Case 3
                        If Trim(_txtCircleDia_3.Text) <> "" Then
                            DrillDia = _txtCircleDia_3.Text
                            Exit For
                        End If
                    Case 2
                        If Trim(_txtCircleDia_2.Text) <> "" Then
                            DrillDia = _txtCircleDia_2.Text
                            Exit For
                        End If
                    Case 1
                        If Trim(_txtCircleDia_1.Text) <> "" Then
                            DrillDia = _txtCircleDia_1.Text
                            Exit For
                        End If
                    Case 0
                        If Trim(_txtCircleDia_0.Text) <> "" Then
                            DrillDia = _txtCircleDia_0.Text
                            Exit For
                        End If
                End Select
            Next i

            ' The drill must be strictly smaller than that step. With row 9 = 0.375, a 0.375 drill
            ' is rejected and a 0.250 drill is accepted.
            If oUtility.EvaluateCircleDia(DrillDia) <= oUtility.EvaluateCircleDia(strDrillDia) Then
                MsgBox(resManager.GetString("TheSelectedToolDiameterViolatesTheCavityGeometry"), MsgBoxStyle.Information, "MDTools")
                'Let the user reselect the tool
                Exit Sub
            End If

            ' Writing row 12 fires its TextChanged handler, which clears cavityUpdated and runs
            ' ValidateDiaNumericData.
            _txtCircleDia_12.Text = strDrillDia

            'If the tool selected is a flat bottom drill, put 90 in the angle box.
            'Otherwise put in 59 as default for point drill
            If objFrm.IsFlatBottomDrillSelected = True Then
                ' A flat-bottom drill gets a 90 degree angle in row 12, and any other drill gets
                ' the 59 degree point default.
                _txtCircleAngle_12.Text = 90
            Else
                _txtCircleAngle_12.Text = 59
            End If

            Try
                ' Row 0's Enter handler is replayed here, not row 12's, so StepDimUpdate runs with
                ' index 0 after a drill pick.
                txtCircleDia_0_Enter(txtCircleDia(0), New System.EventArgs())
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Every diameter and depth Enter handler writes the same currentTextBoxText field. Only the
    ''' text of the box most recently entered is kept, and txtCircleDiaValidated restores from it.
    ''' </summary>
    Private Sub txtCircleDia_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_0.Enter
        currentTextBoxText = _txtCircleDia_0.Text
        ' StepDimUpdate receives the row index, from 0 to 12, that matches the box.
        StepDimUpdate(0)
    End Sub

    Private Sub txtCircleDia_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_1.Enter
        currentTextBoxText = _txtCircleDia_1.Text
        StepDimUpdate(1)
    End Sub

    Private Sub txtCircleDia_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_2.Enter
        currentTextBoxText = _txtCircleDia_2.Text
        StepDimUpdate(2)
    End Sub

    Private Sub txtCircleDia_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_3.Enter
        currentTextBoxText = _txtCircleDia_3.Text
        StepDimUpdate(3)
    End Sub

    Private Sub txtCircleDia_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_4.Enter
        currentTextBoxText = _txtCircleDia_4.Text
        StepDimUpdate(4)
    End Sub

    Private Sub txtCircleDia_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_5.Enter
        currentTextBoxText = _txtCircleDia_5.Text
        StepDimUpdate(5)
    End Sub

    Private Sub txtCircleDia_6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_6.Enter
        currentTextBoxText = _txtCircleDia_6.Text
        StepDimUpdate(6)
    End Sub

    Private Sub txtCircleDia_7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_7.Enter
        currentTextBoxText = _txtCircleDia_7.Text
        StepDimUpdate(7)
    End Sub

    Private Sub txtCircleDia_8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_8.Enter
        currentTextBoxText = _txtCircleDia_8.Text
        StepDimUpdate(8)
    End Sub

    Private Sub txtCircleDia_9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_9.Enter
        currentTextBoxText = _txtCircleDia_9.Text
        StepDimUpdate(9)
    End Sub

    Private Sub txtCircleDia_10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_10.Enter
        currentTextBoxText = _txtCircleDia_10.Text
        StepDimUpdate(10)
    End Sub

    Private Sub txtCircleDia_11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_11.Enter
        currentTextBoxText = _txtCircleDia_11.Text
        StepDimUpdate(11)
    End Sub

    Private Sub txtCircleDia_12_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_12.Enter
        currentTextBoxText = _txtCircleDia_12.Text
        StepDimUpdate(12)
    End Sub

    ''' <summary>
    ''' Every edit to a diameter box marks the cavity as not updated before ValidateDiaNumericData
    ''' checks the text. This also happens when code writes the text, such as during a restore after
    ''' failed validation.
    ''' </summary>
    Private Sub txtCircleDia_0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_0.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(0))
    End Sub

    Private Sub txtCircleDia_1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_1.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(1))
    End Sub

    Private Sub txtCircleDia_2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_2.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(2))
    End Sub

    Private Sub txtCircleDia_3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_3.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(3))
    End Sub

    Private Sub txtCircleDia_4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_4.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(4))
    End Sub

    Private Sub txtCircleDia_5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_5.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(5))
    End Sub

    Private Sub txtCircleDia_6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_6.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(6))
    End Sub

    Private Sub txtCircleDia_7_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_7.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(7))
    End Sub

    Private Sub txtCircleDia_8_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_8.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(8))
    End Sub

    Private Sub txtCircleDia_9_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_9.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(9))
    End Sub

    Private Sub txtCircleDia_10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_10.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(10))
    End Sub

    Private Sub txtCircleDia_11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_11.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(11))
    End Sub

    Private Sub txtCircleDia_12_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_12.TextChanged
        cavityUpdated = False
        ValidateDiaNumericData(txtCircleDia(12))
    End Sub


    ''' <summary>
    ''' Each diameter box's Validating event forwards to txtCircleDiaValidated with its row index,
    ''' the same index its Enter handler passed to StepDimUpdate.
    ''' </summary>
    Private Sub _txtCircleDia_0_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_0.Validating
        txtCircleDiaValidated(e, 0)
    End Sub
    Private Sub _txtCircleDia_1_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_1.Validating
        txtCircleDiaValidated(e, 1)
    End Sub

    Private Sub _txtCircleDia_2_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_2.Validating
        txtCircleDiaValidated(e, 2)
    End Sub
    Private Sub _txtCircleDia_3_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_3.Validating
        txtCircleDiaValidated(e, 3)
    End Sub

    Private Sub _txtCircleDia_4_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_4.Validating
        txtCircleDiaValidated(e, 4)
    End Sub
    Private Sub _txtCircleDia_5_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_5.Validating
        txtCircleDiaValidated(e, 5)
    End Sub

    Private Sub _txtCircleDia_6_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_6.Validating
        txtCircleDiaValidated(e, 6)
    End Sub
    Private Sub _txtCircleDia_7_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_7.Validating
        txtCircleDiaValidated(e, 7)
    End Sub

    Private Sub _txtCircleDia_8_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_8.Validating
        txtCircleDiaValidated(e, 8)
    End Sub
    Private Sub _txtCircleDia_9_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_9.Validating
        txtCircleDiaValidated(e, 9)
    End Sub

    Private Sub _txtCircleDia_10_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_10.Validating
        txtCircleDiaValidated(e, 10)
    End Sub
    Private Sub _txtCircleDia_11_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_11.Validating
        txtCircleDiaValidated(e, 11)
    End Sub

    Private Sub _txtCircleDia_12_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_12.Validating
        txtCircleDiaValidated(e, 12)
    End Sub
    ''' <summary>
    ''' Shared Validating logic for all thirteen diameter boxes. It runs the ordering check and, on
    ''' failure, keeps focus in the box with the last accepted text.
    ''' </summary>
    Private Sub txtCircleDiaValidated(ByRef e As System.ComponentModel.CancelEventArgs, index As Integer)

        ' Skips validation when the Cancel button is the control taking focus, so the form can be
        ' cancelled while a box holds a bad value.
        If Me.ActiveControl Is cmdCancel Then
            Return
        End If

        If ValidateDiaValue(index) = False Then
            ' Setting Cancel holds focus in the box. Undo and the reassignment from
            ' currentTextBoxText then bring back the text from when the box was entered, which
            ' raises TextChanged again.
            e.Cancel = True

            txtCircleDia(index).Undo()
            txtCircleDia(index).Text = currentTextBoxText
            txtCircleDia(index).Focus()

        End If

    End Sub
    ''' <summary>
    ''' Checks that row i's diameter is positive and fits strictly between its nearest enabled
    ''' neighbours, so diameters shrink from row 0 to row 12. Disabled rows always pass. An
    ''' exception caught below leaves the Boolean result at its default of False.
    ''' </summary>
    Private Function ValidateDiaValue(i As Integer) As Boolean
        Try
            Dim strTrimmedCircleDia, strUpperCircleDia, strLowerCircleDia As String
            Dim dblTrimmedCircleDia, dblLowerCircleDia, dblUpperCircleDia As Double

            Dim counter As Integer

            If (txtCircleDia(i).Enabled = True) Then

                ' A blank box, or one whose value evaluates to zero or less, fails with an
                ' "invalid step" message that names the row.
                If Trim(txtCircleDia(i).Text) = "" Or oUtility.EvaluateCircleDia(Trim(txtCircleDia(i).Text)) <= 0 Then
                    MsgBox(resManager.GetString("InvalidStep") & i & " " & resManager.GetString("Diameter1"), MsgBoxStyle.Information, "MDTools")
                    ValidateDiaValue = False
                    Exit Function
                Else

                    strTrimmedCircleDia = Trim(txtCircleDia(i).Text)

                    dblTrimmedCircleDia = oUtility.EvaluateCircleDia(strTrimmedCircleDia)

                    If i <> 0 Then
                        ' The upper bound is the nearest enabled row with a smaller index.
                        ' Disabled rows are skipped, so row 3 is compared with row 1 when row 2 is
                        ' disabled.
                        For counter = i - 1 To 0 Step -1
                            If txtCircleDia(counter).Enabled = True Then
                                strUpperCircleDia = Trim(txtCircleDia(counter).Text)
                                dblUpperCircleDia = oUtility.EvaluateCircleDia(strUpperCircleDia)
                                Exit For
                            End If
                        Next
                    Else
                        dblUpperCircleDia = 0
                    End If

                    If i <> 12 Then
                        ' The lower bound is the nearest enabled row with a larger index. If every
                        ' later row is disabled, the bound stays 0, and any positive diameter
                        ' meets it.
                        For counter = i + 1 To 12
                            If txtCircleDia(counter).Enabled = True Then
                                strLowerCircleDia = Trim(txtCircleDia(counter).Text)
                                dblLowerCircleDia = oUtility.EvaluateCircleDia(strLowerCircleDia)
                                Exit For
                            End If
                        Next
                    Else
                        dblLowerCircleDia = 0
                    End If

                    If i <> 0 Then
                        ' For example, with row 3 = 0.75, an enabled row 2 = 1.0 and row 4 = 0.5,
                        ' the value passes because 0.5 < 0.75 < 1.0. Entering 1.0 in row 3 instead
                        ' fails here with "should be less than 1".
                        If dblTrimmedCircleDia >= dblUpperCircleDia Then
                            MsgBox(resManager.GetString("kStep") & i & " " & resManager.GetString("DiameterShouldBeLessThan") & " " & dblUpperCircleDia & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                            ValidateDiaValue = False
                            Exit Function

                        ElseIf i <> 12 Then


                            ' Row 12 has no row below it, so only the upper bound applies to it.
                            ' Equal values fail in both directions.
                            If dblTrimmedCircleDia <= dblLowerCircleDia Then
                                MsgBox(resManager.GetString("kStep") & i & " " & resManager.GetString("DiameterShouldBeGreaterThan") & " " & dblLowerCircleDia & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                                ValidateDiaValue = False
                                Exit Function


                            End If

                        End If

                    Else
                        ' Row 0 has no row above it, so it only has to be strictly larger than the
                        ' nearest enabled row below it.
                        If dblTrimmedCircleDia <= dblLowerCircleDia Then
                            MsgBox(resManager.GetString("kStep") & i & " " & resManager.GetString("DiameterShouldBeGreaterThan") & " " & dblLowerCircleDia & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                            ValidateDiaValue = False
                            Exit Function

                        End If
                    End If
                End If
            End If

            ' Reached when the box is disabled or every check has passed.
            ValidateDiaValue = True

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Depth boxes use the same shared save field and the same row-indexed StepDimUpdate call as
    ''' the diameter boxes. Leaving a depth box does not run the diameter ordering check.
    ''' </summary>
    Private Sub txtCircleDepth_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_0.Enter
        currentTextBoxText = _txtCircleDepth_0.Text
        StepDimUpdate(0)
    End Sub

    Private Sub txtCircleDepth_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_1.Enter
        currentTextBoxText = _txtCircleDepth_1.Text
        StepDimUpdate(1)
    End Sub

    Private Sub txtCircleDepth_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_2.Enter
        currentTextBoxText = _txtCircleDepth_2.Text
        StepDimUpdate(2)
    End Sub

    Private Sub txtCircleDepth_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_3.Enter
        currentTextBoxText = _txtCircleDepth_3.Text
        StepDimUpdate(3)
    End Sub

    Private Sub txtCircleDepth_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_4.Enter
        currentTextBoxText = _txtCircleDepth_4.Text
        StepDimUpdate(4)
    End Sub

    Private Sub txtCircleDepth_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_5.Enter
        currentTextBoxText = _txtCircleDepth_5.Text
        StepDimUpdate(5)
    End Sub

    Private Sub txtCircleDepth_6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_6.Enter
        currentTextBoxText = _txtCircleDepth_6.Text
        StepDimUpdate(6)
    End Sub

    Private Sub txtCircleDepth_7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_7.Enter
        currentTextBoxText = _txtCircleDepth_7.Text
        StepDimUpdate(7)
    End Sub

    Private Sub txtCircleDepth_8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_8.Enter
        currentTextBoxText = _txtCircleDepth_8.Text
        StepDimUpdate(8)
    End Sub

    Private Sub txtCircleDepth_9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_9.Enter
        currentTextBoxText = _txtCircleDepth_9.Text
        StepDimUpdate(9)
    End Sub

    Private Sub txtCircleDepth_10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_10.Enter
        currentTextBoxText = _txtCircleDepth_10.Text
        StepDimUpdate(10)
    End Sub

    Private Sub txtCircleDepth_11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_11.Enter
        currentTextBoxText = _txtCircleDepth_11.Text
        StepDimUpdate(11)
    End Sub

    Private Sub txtCircleDepth_12_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_12.Enter
        currentTextBoxText = _txtCircleDepth_12.Text
        StepDimUpdate(12)
    End Sub

    ''' <summary>
    ''' Depth edits also clear cavityUpdated. They go through ValidateNumericData with False as its
    ''' second argument, not through ValidateDiaNumericData.
    ''' </summary>
    Private Sub txtCircleDepth_0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_0.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(0), False)
    End Sub

    Private Sub txtCircleDepth_1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_1.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(1), False)
    End Sub

    Private Sub txtCircleDepth_2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_2.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(2), False)
    End Sub

    Private Sub txtCircleDepth_3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_3.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtCircleDepth(3), False)
    End Sub

End Class
