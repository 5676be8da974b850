' Handles the drill-size part of the add-drill form. When the diameter changes, HandleDiaChange
' checks it against MaxDrillDia, enables or locks the depth and angle inputs, and works out the
' allowed depth range from the cavity's last and second-last steps. It shows that range in the
' greater/less labels and writes a "$STEP" reference into the MS text boxes. updateOperations
' copies those boxes into the operation row picked by the position option buttons.
' CreateGraphics_VEST draws a SolidWorks preview, a cylinder joined to a cone tip in the net's
' color, and first hides the previous preview kept in oGraphics. The shared fields drillDia,
' MinDrillDepth, MaxDrillDepth and drillCircle are set here and read by the preview and the row
' updates.
Imports VESTCavityStructure980.CavityDataStructDef
Imports VESTDatabaseutility980
Imports VESTReadCavityData980
Imports VESTCavityStructure980
Imports VESTNetColor980
Imports VESTCreateSlot980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions
Imports VestLocalization

Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recomputes everything that follows from the diameter text: control enablement, drillDia, the
    ''' depth bounds, the step reference and the operation row. Blnl3Below is set only when a
    ''' second-last step exists and the drill is wider than the last step; that case goes to
    ''' updateforMidStep instead of MoveData.
    ''' </summary>
    Private Sub HandleDiaChange()
        Dim Blnl3Below As Boolean = False
        ValidateDiaNumericData(TextDia)
        ' DepthToTip is read by the bound calculations below, which add the tip length when depth
        ' is measured to the drill tip.
        If depthToTipCheckBox.Checked = True Then
            DepthToTip = True
        Else
            DepthToTip = False
        End If
        drillDia = evaluateCircleDia(TextDia.Text)
        ' Tip length is the radius times the cotangent of drillAngle. For example, diameter 10 at
        ' 45° gives 5 * cot 45° = 5.
        Dim DrillTipLen As Double = getDrillTipLenth(drillDia, drillAngle)
        If TextDia.Text <> "" Then
            ' With a positive limit, the diameter must be below MaxDrillDia, or equal to it only
            ' while Label6 shows "<=". An over-limit value zeroes drillDia and locks the depth,
            ' angle and flat-bottom controls. A value that evaluates to zero only zeroes drillDia
            ' and leaves the controls as they were.
            If MaxDrillDia > 0 Then
                If fT = True Then
                    fT = False
                End If
                If (evaluateCircleDia(TextDia.Text)) <> 0 Then
                    If (evaluateCircleDia(TextDia.Text)) < MaxDrillDia Or ((evaluateCircleDia(TextDia.Text)) = MaxDrillDia And Label6.Text = "<=") Then
                        drillDia = evaluateCircleDia(TextDia.Text)
                        If drillDia <> 0 Then

                            TextDepth.Enabled = True

                            TextAngle.Enabled = True

                            TextDepth.BackColor = SystemColors.Window

                            TextAngle.BackColor = SystemColors.Window

                            CheckFlatBottomDrill.Enabled = True
                        End If
                    Else
                        drillDia = 0
                        TextDepth.Enabled = False
                        TextAngle.Enabled = False
                        TextDepth.BackColor = SystemColors.Control
                        TextAngle.BackColor = SystemColors.Control
                        CheckFlatBottomDrill.Enabled = False
                    End If
                Else
                    drillDia = 0
                End If
            Else
                ' With no positive limit, any nonzero diameter is accepted.
                If (evaluateCircleDia(TextDia.Text)) <> 0 Then

                    drillDia = evaluateCircleDia(TextDia.Text)
                    If drillDia <> 0 Then

                        TextDepth.Enabled = True

                        TextAngle.Enabled = True

                        TextDepth.BackColor = SystemColors.Window

                        TextAngle.BackColor = SystemColors.Window

                        CheckFlatBottomDrill.Enabled = True
                    End If
                Else
                    drillDia = 0
                End If
            End If
        Else
            drillDia = 0
            TextDepth.Enabled = False

            TextAngle.Enabled = False

            TextDepth.BackColor = SystemColors.Control

            TextAngle.BackColor = SystemColors.Control

            CheckFlatBottomDrill.Enabled = False
        End If

        'disabling angle for flat bottom drill
        If CheckFlatBottomDrill.Checked = True Then
            ' Runs after the enabling above, so a flat-bottom drill keeps the angle box locked
            ' even when a valid diameter has just re-enabled it.
            TextAngle.Enabled = False

            TextAngle.BackColor = SystemColors.Control
        End If

        ' Both bounds start at zero. A zero MaxDrillDepth means no upper bound, and only the
        ' "greater than" label is shown.
        MinDrillDepth = 0
        MaxDrillDepth = 0
        If drillDia <> 0 Then

            'Get the minimum depth of Drill
            If secondlastCircleDia <> 0 Then
                ' The drill is wider than the last step, so its minimum comes from the second-last
                ' step's wall. The angle term adds the axial distance over which a wall at that
                ' angle closes the radial gap. For example, second-last diameter 10 and drill 8
                ' give a gap of 1, so the minimum is secondlastCircleDepth + 1 / tan(angle term).
                ' A 90° wall has no taper, and the check also keeps Math.Tan away from 90°.
                If drillDia > lastCircleDia Then

                    If secondlastCircleAngle <> 90 Then
                        MinDrillDepth = secondlastCircleDepth + ((secondlastCircleDia - drillDia) / (2 * Math.Tan(secondlastCircleAngle * AngleConverter / 180)))
                        If DepthToTip Then
                            MinDrillDepth = Math.Round(MinDrillDepth + DrillTipLen, 4)
                        End If
                    Else
                        MinDrillDepth = secondlastCircleDepth
                    End If
                    If CheckFlatBottomDrill.CheckState = CheckState.Checked Then
                        MaxDrillDepth = lastCircleDepth
                    Else
                        ' The maximum backs off from lastCircleDepth by the axial length the
                        ' drill's point needs to widen from lastCircleDia to drillDia. A
                        ' flat-bottom drill has no point, so its maximum is the step depth itself.
                        MaxDrillDepth = lastCircleDepth - ((drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180)))
                        If DepthToTip Then
                            MaxDrillDepth = Math.Round(MaxDrillDepth + DrillTipLen, 4)
                        End If
                    End If
                    ' The drill is placed on the step after the second-last one.
                    drillCircle = secondlastCircle + 1

                    Blnl3Below = True
                Else

                    ' The drill is no wider than the last step, so it gets only a minimum from the
                    ' last step's wall, no maximum, and it sits on the last step.
                    If lastCircleAngle <> 90 Then
                        MinDrillDepth = lastCircleDepth + ((lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180)))
                        If DepthToTip Then
                            MinDrillDepth = Math.Round(MinDrillDepth + DrillTipLen, 4)
                        End If
                    Else
                        MinDrillDepth = lastCircleDepth
                    End If
                    MaxDrillDepth = 0
                    drillCircle = lastCircle
                End If
            Else
                ' With no second-last diameter and a nonzero last step number, a wider drill
                ' leaves both bounds at zero. In both cases the drill is placed on step 12.
                If lastCircle <> 0 Then


                    'Following code may be applicable for odd size 10-3 cavity where there is a tapered step wall and second last step is decreasing step so our tool should not go below the last step. But now this situation is handled in the code so this code is not applicable.

                    If drillDia > lastCircleDia Then
                    Else
                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + ((lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180)))
                            If DepthToTip Then
                                MinDrillDepth = Math.Round(MinDrillDepth + DrillTipLen, 4)
                            End If
                        Else
                            MinDrillDepth = lastCircleDepth
                        End If
                        MaxDrillDepth = 0
                    End If
                    drillCircle = 12
                Else ' last circle is 0
                    ' When the last step number is 0, a wider drill gets only an upper bound and
                    ' is placed on step 0.
                    If drillDia > lastCircleDia Then
                        MinDrillDepth = 0
                        MaxDrillDepth = lastCircleDepth - ((drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180)))
                        If DepthToTip Then
                            MaxDrillDepth = Math.Round(MaxDrillDepth + DrillTipLen, 4)
                        End If

                        drillCircle = 0 'last circle is 0 and drill will be on 0
                    Else
                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + ((lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180)))
                            If DepthToTip Then
                                MinDrillDepth = Math.Round(MinDrillDepth + DrillTipLen, 4)
                            End If
                        Else
                            MinDrillDepth = lastCircleDepth
                        End If
                        MaxDrillDepth = 0
                        drillCircle = 12
                    End If
                End If
            End If
            ' Produces references such as "$STEP12". Their TextChanged handlers copy them into the
            ' selected operation row.
            TextMSDia.Text = "$STEP" & drillCircle
            TextMSDepth.Text = "$STEP" & drillCircle

            If Blnl3Below = True Then
                updateforMidStep("$STEP" & drillCircle, "$STEP" & lastCircle)
            Else
                ' Select Case True runs the first checked position option. If none is checked,
                ' nothing is moved.
                Select Case True
                    Case optPosition1.Checked
                        MoveData(1)
                    Case optPosition2.Checked
                        MoveData(2)
                    Case optPosition3.Checked
                        MoveData(3)
                    Case optPosition4.Checked
                        MoveData(4)
                    Case optPosition5.Checked
                        MoveData(5)
                    Case optPosition6.Checked
                        MoveData(6)
                    Case optPosition7.Checked
                        MoveData(7)
                End Select
            End If
            ' Both bounds are shown only when both are positive. A maximum of zero or below, with
            ' a non-negative minimum, falls to the single-label branch. For a sun cavity,
            ' offsetDepth is subtracted after this test and is written back into the fields
            ' themselves, so later readers see the shifted values.
            If MinDrillDepth > 0 And MaxDrillDepth > 0 Then
                If IsSunCav Then
                    MaxDrillDepth = MaxDrillDepth - offsetDepth
                    fT = False
                End If
                lblLessValue.Text = Math.Round(MaxDrillDepth, nDecimalDepth)

                If IsSunCav Then
                    MinDrillDepth = MinDrillDepth - offsetDepth
                    fT = False
                End If
                lblGr8Val.Text = Math.Round(MinDrillDepth, nDecimalDepth)

                ' Label positions are given at base DPI and scaled for this form: the less label
                ' at 56 and the greater label at 73 when both show, and the greater label alone at
                ' 64.
                lblGr8Val.Top = ChangeValAccToDPI(73)
                lblGr8.Top = ChangeValAccToDPI(73)
                lblLessValue.Top = ChangeValAccToDPI(56)
                lblLess.Top = ChangeValAccToDPI(56)
                lblLessValue.Visible = True
                lblLess.Visible = True
                lblGr8Val.Visible = True
                lblGr8.Visible = True
            ElseIf MinDrillDepth >= 0 Then
                If IsSunCav Then
                    MinDrillDepth = MinDrillDepth - offsetDepth
                    fT = False
                End If
                lblGr8Val.Text = Math.Round(MinDrillDepth, nDecimalDepth)
                lblGr8Val.Top = ChangeValAccToDPI(64)
                lblGr8.Top = ChangeValAccToDPI(64)
                lblLessValue.Visible = False
                lblLess.Visible = False
                lblGr8Val.Visible = True
                lblGr8.Visible = True
            Else
                'depth is negative
                MsgBox(resManager.GetString("DrillDepthCannotBeNegative"), MsgBoxStyle.Information, "MDTools")
                ' After the negative-depth message the labels keep their previous text, and focus
                ' returns to the diameter box.
                TextDia.Focus()
            End If
        Else
            ' Without a usable diameter, the labels show the placeholder resource text and
            ' drillCircle 13 marks that no step was chosen. Clearing the MS boxes also fires their
            ' TextChanged handlers.
            lblGr8Val.Text = resManager.GetString("A0000")
            lblLessValue.Text = resManager.GetString("A0000")
            drillCircle = 13
            TextMSDia.Text = ""
            TextMSDepth.Text = ""
        End If
        ' Copies the final MS values into the selected operation row.
        updateOperations()
    End Sub

    ''' <summary>
    ''' Returns the radius times the cotangent of the angle; the constant converts degrees to
    ''' radians. HandleDiaChange passes drillAngle here. An angle of 0 makes the sine 0 and the
    ''' Double division infinite.
    ''' </summary>
    Private Function getDrillTipLenth(ByVal DrillDia As Double, ByVal LastCircleAngle As Double) As Double
        getDrillTipLenth = (DrillDia / 2.0) * (Math.Cos(LastCircleAngle * 0.0174532925199433) / Math.Sin(LastCircleAngle * 0.0174532925199433))
    End Function

    ''' <summary>
    ''' Each MS box change is mirrored into the operation row at once.
    ''' </summary>
    Private Sub TextMSOperation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextMSOperation.TextChanged
        updateOperations()
    End Sub
    ''' <summary>
    ''' Copies operation, tool, diameter and depth into the txtMachine boxes of the first checked
    ''' position, testing 1 to 7 in order. Rows that are not selected keep their old values. With no
    ''' position checked, nothing changes.
    ''' </summary>
    Private Sub updateOperations()
        If optPosition1.Checked Then
            Me.txtMachineOperation1.Text = Me.TextMSOperation.Text

            Me.txtMachineTool1.Text = Me.TextMSToolName.Text

            Me.txtMachineDia1.Text = Me.TextMSDia.Text


            Me.txtMachineDepth1.Text = Me.TextMSDepth.Text
        ElseIf optPosition2.Checked Then
            Me.txtMachineOperation2.Text = Me.TextMSOperation.Text

            Me.txtMachineTool2.Text = Me.TextMSToolName.Text

            Me.txtMachineDia2.Text = Me.TextMSDia.Text


            Me.txtMachineDepth2.Text = Me.TextMSDepth.Text
        ElseIf optPosition3.Checked Then
            Me.txtMachineOperation3.Text = Me.TextMSOperation.Text

            Me.txtMachineTool3.Text = Me.TextMSToolName.Text

            Me.txtMachineDia3.Text = Me.TextMSDia.Text


            Me.txtMachineDepth3.Text = Me.TextMSDepth.Text
        ElseIf optPosition4.Checked Then
            Me.txtMachineOperation4.Text = Me.TextMSOperation.Text

            Me.txtMachineTool4.Text = Me.TextMSToolName.Text

            Me.txtMachineDia4.Text = Me.TextMSDia.Text


            Me.txtMachineDepth4.Text = Me.TextMSDepth.Text
        ElseIf optPosition5.Checked Then
            Me.txtMachineOperation5.Text = Me.TextMSOperation.Text

            Me.txtMachineTool5.Text = Me.TextMSToolName.Text

            Me.txtMachineDia5.Text = Me.TextMSDia.Text


            Me.txtMachineDepth5.Text = Me.TextMSDepth.Text
        ElseIf optPosition6.Checked Then
            Me.txtMachineOperation6.Text = Me.TextMSOperation.Text

            Me.txtMachineTool6.Text = Me.TextMSToolName.Text

            Me.txtMachineDia6.Text = Me.TextMSDia.Text


            Me.txtMachineDepth6.Text = Me.TextMSDepth.Text
        ElseIf optPosition7.Checked Then
            Me.txtMachineOperation7.Text = Me.TextMSOperation.Text

            Me.txtMachineTool7.Text = Me.TextMSToolName.Text

            Me.txtMachineDia7.Text = Me.TextMSDia.Text


            Me.txtMachineDepth7.Text = Me.TextMSDepth.Text
        End If
    End Sub

    Private Sub TextMSToolName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextMSToolName.TextChanged
        updateOperations()
    End Sub

    Private Sub TextMSDia_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextMSDia.TextChanged
        updateOperations()
    End Sub

    Private Sub TextMSDepth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextMSDepth.TextChanged
        updateOperations()
    End Sub

    Private Sub frmAddDrill_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    End Sub

    ''' <summary>
    ''' Reads the key stored by From_KeyDown rather than e.KeyChar, relying on Windows Forms raising
    ''' KeyDown before KeyPress. Enter clicks OK and Escape clicks Cancel. Tab moves focus forward
    ''' unless Shift was held. Setting Handled stops the default handling of these keys.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If CommonFunctions.KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Saved in CommonFunctions for From_KeyPress, which cannot see the key code or Shift state
        ' itself.
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub

    Private Sub frmAddDrill_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Gives the form focus when the pointer enters it, so its key handlers receive keys.
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Shared, so one resource manager serves every instance. HandleDiaChange reads its message and
    ''' placeholder text from it, so this must be called before diameters are handled.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub fDrillSize_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles fDrillSize.Enter

    End Sub
    ''' <summary>
    ''' Measuring to the tip changes the depth bounds, so they are recomputed first. The preview is
    ''' redrawn only when the geometry objects exist and diameter and depth are positive. Exceptions
    ''' are caught and discarded, leaving the state HandleDiaChange set.
    ''' </summary>
    Private Sub depthToTipCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles depthToTipCheckBox.CheckedChanged
        Dim oGraphics As SolidWorks.Interop.sldworks.Body2
        HandleDiaChange()
        Try
            If Not oPoint Is Nothing And Not oCavityAxis Is Nothing Then
                If drillDia > 0 And drillDepth > 0 Then
                    CreateGraphics_VEST(swApp, partDoc, oPreviewCenterPoint, oCavityAxis, NetColor)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Replaces the drill preview with a cylinder plus conical tip along the cavity axis. Form
    ''' values are multiplied by oUnitMultiplier to get model units.
    ''' </summary>
    Private Sub CreateGraphics_VEST(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal ocavityCenterPoint As MathPoint, ByVal oCavityAxisDir As MathVector, ByVal netColor As Integer)
        ' Add drill body temporarily
        If Not oGraphics Is Nothing Then
            If oGraphics.IsTemporaryBody Then


                Call oGraphics.Hide(swModel)
            Else

                Call oGraphics.HideBody(True)
            End If
            oGraphics = Nothing
        End If

        Dim values(7) As Double
        Dim swModeler As SolidWorks.Interop.sldworks.Modeler = swApp.GetModeler
        Dim swBodyCone As SolidWorks.Interop.sldworks.Body2
        Dim points(8) As Double
        Dim drillTipDepth As Double = 0
        ' The tip depth uses the cavity's angle through GetCavityDrillTipDepth, not drillAngle. A
        ' flat-bottom drill has no tip.
        If CheckFlatBottomDrill.Checked = True Then
            drillTipDepth = 0
        Else
            drillTipDepth = GetCavityDrillTipDepth(oCavData, drillDia)
        End If
        Dim TempdrillDepth As Double = drillDepth
        ' When depth is measured to the tip, the cylinder is shortened so the tip ends at
        ' drillDepth. For example, depth 20 with a tip of 3 gives a cylinder of 17 plus a cone of
        ' 3. Unchecked, the cylinder is 20 and the cone reaches 23.
        If depthToTipCheckBox.Checked = True Then
            TempdrillDepth = TempdrillDepth - drillTipDepth
        End If

        ' The CreateBodyFromCyl array holds the base centre xyz, then the axis xyz, then the
        ' radius and the length.
        values(0) = ocavityCenterPoint.ArrayData(0)

        values(1) = ocavityCenterPoint.ArrayData(1)

        values(2) = ocavityCenterPoint.ArrayData(2)

        values(3) = oCavityAxisDir.ArrayData(0)

        values(4) = oCavityAxisDir.ArrayData(1)

        values(5) = oCavityAxisDir.ArrayData(2)
        values(6) = (drillDia * oUnitMultiplier) / 2
        values(7) = TempdrillDepth * oUnitMultiplier

        oGraphics = swModeler.CreateBodyFromCyl(values)
        ' The cone base is placed at the cylinder's far end by adding length times axis to the
        ' centre. This lands on the end only when the axis vector has unit length.
        points(0) = ocavityCenterPoint.ArrayData(0) + (TempdrillDepth * oUnitMultiplier) * oCavityAxisDir.ArrayData(0)
        points(1) = ocavityCenterPoint.ArrayData(1) + (TempdrillDepth * oUnitMultiplier) * oCavityAxisDir.ArrayData(1)
        points(2) = ocavityCenterPoint.ArrayData(2) + (TempdrillDepth * oUnitMultiplier) * oCavityAxisDir.ArrayData(2)

        points(3) = oCavityAxisDir.ArrayData(0)
        points(4) = oCavityAxisDir.ArrayData(1)
        points(5) = oCavityAxisDir.ArrayData(2)

        ' Base radius equals the drill radius and top radius 0 gives a point. Height is the tip
        ' depth.
        points(6) = (drillDia * oUnitMultiplier) / 2
        points(7) = 0
        points(8) = drillTipDepth * oUnitMultiplier
        swBodyCone = swModeler.CreateBodyFromCone(points)

        Dim vBodiesIn As Object
        Dim bBretval As Object
        Dim nRetval As Integer
        If Not swBodyCone Is Nothing Then
            If Not oGraphics Is Nothing Then
                ' Unites the cone with the cylinder. A return code of 0 means success, and the
                ' first result body becomes the kept preview.
                vBodiesIn = oGraphics.Operations2(swBodyOperationType_e.SWBODYADD, swBodyCone, nRetval)

                If nRetval = 0 Then

                    oGraphics = vBodiesIn(0)

                    oGraphics.Display2(swModel, netColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)

                    bBretval = oGraphics.MaterialPropertyValues2

                    ' Index 7 of MaterialPropertyValues2 is transparency, so 0.5 shows the drill
                    ' half see-through.
                    bBretval(7) = 0.5
                    oGraphics.MaterialPropertyValues2 = bBretval
                    swModel.GraphicsRedraw2()
                End If

            End If

        Else
            ' Without a cone the cylinder is shown alone. nRetval was never set on this path, so
            ' it is still zero and the check passes.
            If Not oGraphics Is Nothing Then
                If nRetval = 0 Then
                    oGraphics.Display2(swModel, netColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    bBretval = oGraphics.MaterialPropertyValues2
                    bBretval(7) = 0.5
                    oGraphics.MaterialPropertyValues2 = bBretval
                    swModel.GraphicsRedraw2()
                End If
            End If
        End If

        swBodyCone = Nothing

        swModeler = Nothing
    End Sub

    ''' <summary>
    ''' Colors the preview by the cavity's net name, looked up through CNetColor with the open part.
    ''' </summary>
    Friend Function NetColor() As Integer
        Try
            Dim oNetColor As CNetColor
            oNetColor = New CNetColor
            Dim NetName As String
            ' With several ports, a first port whose diameter evaluates to 0 still supplies the
            ' name; otherwise the last port's name is used.
            If oCavData.NumberOfPorts > 1 Then
                If EvaluateToDouble(oCavData.GetPortDiameter(1)) = 0 Then
                    NetName = oCavData.GetPortNetName(1)
                Else
                    NetName = oCavData.GetPortNetName(oCavData.NumberOfPorts)
                End If
            Else
                NetName = oCavData.GetPortNetName(1)
            End If
            ' Passes the function's own return variable, so the lookup supplies the result.
            oNetColor.GetNetColor(NetName, NetColor, swApp, partDoc)
            oNetColor = Nothing
        Catch ex As Exception

        End Try
        ' If the lookup gave nothing positive, or threw and was swallowed, the result falls back
        ' to yellow.
        If NetColor <= 0 Then
            NetColor = RGB(255, 255, 0)
        End If
    End Function
    ''' <summary>
    ''' Accepts plain numbers, "W-N/D" mixed fractions and "N/D" fractions, and treats empty text as
    ''' 0. For example, "1-1/2" gives 1 + 1/2 = 1.5 and "3/4" gives 0.75.
    ''' </summary>
    Private Function EvaluateToDouble(ByVal CDia As String) As Double
        Select Case CDia
            Case ""
                EvaluateToDouble = 0
            Case Else
                If IsNumeric(CDia) Then
                    EvaluateToDouble = CDbl(CDia)
                Else
                    If Not IsNumeric(CDia) Then
                        Dim WholePart, NumPart, DenPart As String
                        Dim strArr() As String
                        ' Exactly one "-" selects the mixed-fraction branch. Non-numeric text
                        ' without "/" throws, because strArr(1) does not exist.
                        strArr = Split(CDia, "-")
                        If UBound(strArr) = 1 Then
                            WholePart = strArr(0)
                            strArr = Split(strArr(1), "/")
                            NumPart = strArr(0)
                            DenPart = strArr(1)
                            EvaluateToDouble = CDbl(WholePart) + CDbl(NumPart) / CDbl(DenPart)
                        Else
                            strArr = Split(CDia, "/")
                            NumPart = strArr(0)
                            DenPart = strArr(1)
                            EvaluateToDouble = CDbl(NumPart) / CDbl(DenPart)
                        End If
                    End If
                End If
        End Select
    End Function
    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        ' Scales a layout value designed at base DPI to this form's DPI.
        ChangeValAccToDPI = VESTReadCavityData980.Extensions.classes.CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function
    ''' <summary>
    ''' Tip depth for a cavity's drill point: radius * tan(90 - angle), which equals radius *
    ''' cot(angle). Diameter 10 at 45° gives 5.
    ''' </summary>
    Private Function GetCavityDrillTipDepth(ByVal SelectedCavity As VESTReadCavityData980.Extensions.classes.CavityData, ByVal ForDrillDia As Double) As Double
        Dim cSelectedCavAngle As Double
        ' Uses the step-12 angle when that step has a diameter, otherwise the step-0 angle when
        ' step 1 is empty. If neither applies, the angle stays 0.
        If SelectedCavity.Circle12Dia <> "" Then
            cSelectedCavAngle = SelectedCavity.Circle12Angle
        ElseIf SelectedCavity.Circle0Dia <> "" And SelectedCavity.Circle1Dia = "" Then
            cSelectedCavAngle = SelectedCavity.Circle0Angle
        End If
        ' Rounded to 4 places, turned into a string by CStr, then converted back to Double on
        ' return.
        GetCavityDrillTipDepth = CStr(Math.Round((ForDrillDia / 2) * Math.Tan((90 - cSelectedCavAngle) * (3.14159265358979 / 180)), 4))
    End Function

    ''' <summary>
    ''' Fills dia, depth and angle by reference from step 12 when it has a diameter, otherwise from
    ''' step 0 when step 1 has none. If neither holds, the caller's values are left untouched.
    ''' </summary>
    Private Sub getDrillData(ByRef dia As Double, ByRef depth As Double, ByRef angle As Double, ByVal oCavityStruct As CCavityStructure)

        If evaluateCircleDia(oCavityStruct.Circle12Dia) > 0 Then
            dia = evaluateCircleDia(oCavityStruct.Circle12Dia)
            If oCavityStruct.IsSunCavity Then
                Dim c0requiredDepth As Double
                ' Removes the sun cavity's step-0 offset. For example, Circle0Depth 2, LS step
                ' depth 10 and AngleBeta 60° give 2 + 10 - 2 * 0.5 = 11, so a Circle12 depth of 30
                ' becomes 19. CDbl needs plain numeric text here.
                c0requiredDepth = CDbl(oCavityStruct.Circle0Depth) + CDbl(oCavityStruct.GetCircleDepth(oCavityStruct.LSCircleNumber)) - EvaluateToDouble(oCavityStruct.Circle0Depth) * Math.Cos(toRadian(oCavityStruct.AngleBeta))

                depth = evaluateCircleDia(oCavityStruct.Circle12Depth) - c0requiredDepth
            Else
                depth = evaluateCircleDia(oCavityStruct.Circle12Depth)
            End If
            angle = evaluateCircleDia(oCavityStruct.Circle12Angle)

        Else
            If evaluateCircleDia(oCavityStruct.Circle1Dia) = 0 Then
                dia = evaluateCircleDia(oCavityStruct.Circle0Dia)
                depth = evaluateCircleDia(oCavityStruct.Circle0Depth)
                angle = evaluateCircleDia(oCavityStruct.Circle0Angle)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Degrees to radians, using the same constant as getDrillTipLenth.
    ''' </summary>
    Private Function toRadian(ByVal DegreeAngle As Double) As Double
        toRadian = DegreeAngle * 0.0174532925199433
    End Function

#Region " Control Definitions "

#End Region

End Class
