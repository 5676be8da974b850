' Handles the OK button of a form that connects cavities with a drilled hole. It validates, in
' order, the net names, drill diameter, selected cavity and port, and the diameter limits, each
' failure stopping with a message. When energy-efficiency options ask for it, it also checks the
' connecting port's rated pressure against the nets' operating pressure. It then calls
' ChangeCavityLocation, hides both bottom-part displays and runs UpdateCavities. All of this works
' on form-level state: the connecting cavities, ports, LastStepDia, oCavDataConnCavity and the net
' names.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTNetColor980

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' The checkbox is cleared first, so it stays unchecked even when a later validation
        ' returns early.
        chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked

        ' The nets are compared only when both names are non-empty. Trim removes leading and
        ' trailing spaces before UCaseN, so "N1 " and "N1" match.
        If sNetNameCavity1 <> "" And sOriginalNetName <> "" Then
            If UCaseN(Trim(sNetNameCavity1)) <> UCaseN(Trim(sOriginalNetName)) Then
                ' Answering Yes falls through the empty branch and continues. Answering No leaves
                ' the method without changing anything.
                If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbCrLf & resManager.GetString("DoYouWantToContinue"), CType(MsgBoxStyle.Information + MsgBoxStyle.YesNo, MsgBoxStyle), "MDTools") = MsgBoxResult.Yes Then
                Else
                    If Err.Number Then Err.Clear()
                    Return
                End If
            End If
        End If

        ' VB's Or evaluates every operand, so EvaluateCircleDia runs even when the text is empty.
        ' Any one of the three tests rejects the diameter.
        If txtDrillDiameter.Text = "" Or txtDrillDiameter.Text = "0" Or EvaluateCircleDia(txtDrillDiameter.Text) = 0 Then
            MsgBox(resManager.GetString("InvalidDrillDiameterPleaseEnterAValidDiameter"), CType(MsgBoxStyle.Information, MsgBoxStyle), "MDTools")
            txtDrillDiameter.Focus()
            Return
        End If

        ' The check fails only when both cavities are missing, so one selected cavity is enough.
        If ConnectingCavity1 Is Nothing And ConnectingCavity2 Is Nothing Then
            MsgBox(resManager.GetString("NoConnectingCavitySelectedSelectTheConnectingCavity"), CType(MsgBoxStyle.Information, MsgBoxStyle), "MDTools")
            Return
        End If

        ' As with the cavities, one port selected on either cavity is enough to pass.
        If ComboConnectingCavity1Port.Text = "" And ComboConnectingCavity2Port.Text = "" Then
            MsgBox(resManager.GetString("NoPortSelectedSelectTheConnectingPortOnTheCavity"), CType(MsgBoxStyle.Information, MsgBoxStyle), "MDTools")
            ComboConnectingCavity1Port.Focus()
            Return
        End If

        ' A LastStepDia of zero or less turns this limit off. Equality is rejected, so the drill
        ' must be strictly smaller: with LastStepDia 10, a drill of 10 fails and 9.9 passes.
        If LastStepDia > 0 And LastStepDia <= EvaluateCircleDia(txtDrillDiameter.Text) Then
            MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & LastStepDia & resManager.GetString("AS4"), CType(MsgBoxStyle.Information, MsgBoxStyle), "MDTools")
            txtDrillDiameter.Focus()
            Return
        End If

        ' A maximum that evaluates to 0 turns the upper limit off. Equality is allowed: with a
        ' maximum of 8, a drill of 8 passes and 8.5 fails.
        If EvaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) > 0 Then
            If EvaluateCircleDia(txtDrillDiameter.Text) > EvaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                MsgBox(resManager.GetString("DrillDiameterCannotBeGreaterThan") & oCavDataConnCavity.MaxCircle12Dia & resManager.GetString("AS4"), CType(MsgBoxStyle.Information, MsgBoxStyle), "MDTools")
                txtDrillDiameter.Focus()
                Exit Sub
            End If
        End If

        ' Check rated pressure value.
        On Error GoTo ErrorHandler
        ' From here to the end of the method, an error stops execution and is reported to the
        ' user. This covers the pressure check, the move and the update.
        Dim eeOptions As VESTReadCavityData980.EEOptions = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, swApp.ActiveDoc)
        ' The pressure check runs only when the part's option is on, Free6 is exactly "1" and
        ' CavityType matches "Port" regardless of case.
        If (eeOptions.CheckXPortRatingAtInsertion = True) And (oCavDataConnCavity.Free6 = "1") And (oCavDataConnCavity.CavityType.ToUpperInvariant = "Port".ToUpperInvariant()) Then
            Dim manifoldDataNew As String = GetStoredManifoldDataHI(swApp.ActiveDoc)
            ' Default values when the length unit is Undefined.
            Dim blIsCustomLengthUnitEnabledManifold As Boolean
            Dim sCustomLengthUnitManifold As String
            ' When there is no stored manifold data, or it fails to parse, the flag stays False
            ' and the unit string stays Nothing. Both are still passed to every pressure
            ' conversion below.
            If manifoldDataNew.Trim() <> String.Empty Then
                Dim oManifold = New VESTManifold980.Manifold()
                If (oManifold.ReadFromXMLString(manifoldDataNew.Trim()) = True) Then
                    blIsCustomLengthUnitEnabledManifold = True
                    sCustomLengthUnitManifold = oManifold.LengthUnit.Trim()
                End If
                oManifold = Nothing
            End If

            Dim partPressureUnit As String = ""
            partPressureUnit = GetpartPressureUnit(swApp, swApp.ActiveDoc)
            ' Convert the rating of oCavDataConnCavity to the current pressure unit.
            Dim iCAvUnitValue As Double = ConvertPressureToCurrentUnit(swApp, oCavDataConnCavity.MaxPressure, partPressureUnit, blIsCustomLengthUnitEnabledManifold, sCustomLengthUnitManifold)

            Dim vestCNetColor = New CNetColor()
            Dim sNetMaxPressureInternalUnitCav1 As String
            Dim sNetMaxPressureInternalUnitCav2 As String
            ' With both nets named and a rating present, cavity 1's net pressure takes priority.
            ' Cavity 2's net is used only when cavity 1's converts to 0. Example: net 1 = 0, net 2
            ' = 300, rating 250 gives a warning for 300.
            If (Not Cav1NetName.Trim() = "") And (Not Cav2NetName.Trim() = "") And (Not oCavDataConnCavity.MaxPressure.Trim() = "") Then
                vestCNetColor.GetNetMaxPressure(swApp, Cav1NetName, sNetMaxPressureInternalUnitCav1, swApp.ActiveDoc)
                vestCNetColor.GetNetMaxPressure(swApp, Cav2NetName, sNetMaxPressureInternalUnitCav2, swApp.ActiveDoc)

                ' Convert the internal NET PRESSURE UNIT to current pressure unit
                Dim dNetMaxPressureUnitValueCav1 As Double = ConvertPressureToCurrentUnit(swApp, sNetMaxPressureInternalUnitCav1, partPressureUnit, blIsCustomLengthUnitEnabledManifold, sCustomLengthUnitManifold)
                Dim dNetMaxPressureUnitValueCav2 As Double = ConvertPressureToCurrentUnit(swApp, sNetMaxPressureInternalUnitCav2, partPressureUnit, blIsCustomLengthUnitEnabledManifold, sCustomLengthUnitManifold)
                If dNetMaxPressureUnitValueCav1 = 0 Then
                    If dNetMaxPressureUnitValueCav2 > iCAvUnitValue Then
                        ' Answering No re-enables the buttons and returns before any geometry
                        ' changes. Yes continues.
                        If (System.Windows.Forms.MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") + " (" + CStr(iCAvUnitValue) + " " + partPressureUnit + ") " + resManager.GetString("IsLessThanTheNetOperatingPressure") + " (" + CStr(dNetMaxPressureUnitValueCav2) + " " + partPressureUnit + ")." + vbCrLf + resManager.GetString("DoYouWantToContinue"), "MDTools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.No) Then
                            cmdOK.Enabled = True
                            cmdCancel.Enabled = True
                            Return
                        End If
                    End If
                Else
                    ' Cavity 1's net pressure is compared alone here, whatever cavity 2's net
                    ' holds.
                    If dNetMaxPressureUnitValueCav1 > iCAvUnitValue Then
                        If (System.Windows.Forms.MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") + " (" + CStr(iCAvUnitValue) + " " + partPressureUnit + ") " + resManager.GetString("IsLessThanTheNetOperatingPressure") + " (" + CStr(dNetMaxPressureUnitValueCav1) + " " + partPressureUnit + ")." + vbCrLf + resManager.GetString("DoYouWantToContinue"), "MDTools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.No) Then
                            cmdOK.Enabled = True
                            cmdCancel.Enabled = True
                            Return
                        End If
                    End If
                End If
            Else
                ' This branch runs when a net name or the rating is empty. Only the first
                ' non-empty net name is used, and a converted pressure of 0 skips the comparison.
                If (Not (Cav1NetName.Trim() = "")) Then
                    vestCNetColor.GetNetMaxPressure(swApp, Cav1NetName, sNetMaxPressureInternalUnitCav1, swApp.ActiveDoc)
                    ' Convert the internal NET PRESSURE UNIT to current pressure unit
                    Dim dNetMaxPressureUnitValueCav1 As Double = ConvertPressureToCurrentUnit(swApp, sNetMaxPressureInternalUnitCav1, partPressureUnit, blIsCustomLengthUnitEnabledManifold, sCustomLengthUnitManifold)
                    If (dNetMaxPressureUnitValueCav1 <> 0) Then
                        If (dNetMaxPressureUnitValueCav1 > iCAvUnitValue) Then
                            If (System.Windows.Forms.MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") + " (" + CStr(iCAvUnitValue) + " " + partPressureUnit + ") " + resManager.GetString("IsLessThanTheNetOperatingPressure") + " (" + CStr(dNetMaxPressureUnitValueCav1) + " " + partPressureUnit + ")." + vbCrLf + resManager.GetString("DoYouWantToContinue"), "MDTools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.No) Then
                                cmdOK.Enabled = True
                                cmdCancel.Enabled = True
                                Return
                            End If
                        End If
                    End If
                ElseIf (Not (Cav2NetName.Trim() = "")) Then
                    vestCNetColor.GetNetMaxPressure(swApp, Cav2NetName, sNetMaxPressureInternalUnitCav2, swApp.ActiveDoc)
                    ' Convert the internal NET PRESSURE UNIT to current pressure unit
                    Dim dNetMaxPressureUnitValueCav2 As Double = ConvertPressureToCurrentUnit(swApp, sNetMaxPressureInternalUnitCav2, partPressureUnit, blIsCustomLengthUnitEnabledManifold, sCustomLengthUnitManifold)
                    If (dNetMaxPressureUnitValueCav2 <> 0) Then
                        If (dNetMaxPressureUnitValueCav2 > iCAvUnitValue) Then
                            If (System.Windows.Forms.MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") + " (" + CStr(iCAvUnitValue) + " " + partPressureUnit + ") " + resManager.GetString("IsLessThanTheNetOperatingPressure") + " (" + CStr(dNetMaxPressureUnitValueCav2) + " " + partPressureUnit + ")." + vbCrLf + resManager.GetString("DoYouWantToContinue"), "MDTools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.No) Then
                                cmdOK.Enabled = True
                                cmdCancel.Enabled = True
                                Return
                            End If
                        End If
                    End If
                End If
            End If
            ' The helper is released only inside the pressure-check branch. A Return taken on No
            ' skips this line.
            vestCNetColor = Nothing
        End If
        eeOptions = Nothing

        ' Both coordinates must be numeric. Otherwise the method leaves with no message, and
        ' nothing is moved or updated. The parenthesised arguments are passed by value, so
        ' ChangeCavityLocation cannot write back to them.
        If IsNumeric(txtXVal.Text) And IsNumeric(txtYVal.Text) Then
            ChangeCavityLocation((False), (False), (True))
        Else
            Exit Sub
        End If
        ' The buttons are disabled while the bottom parts are hidden and the cavities are updated,
        ' so a second click cannot start another update.
        cmdOK.Enabled = False
        cmdCancel.Enabled = False

        ' Each bottom-part display is hidden on partDoc and its reference cleared. A later click
        ' therefore skips a display that is already hidden.
        If Not oBottomPrtCav1 Is Nothing Then
            oBottomPrtCav1.Hide(partDoc)
            oBottomPrtCav1 = Nothing
        End If
        If Not oBottomPrtCav2 Is Nothing Then
            oBottomPrtCav2.Hide(partDoc)
            oBottomPrtCav2 = Nothing
        End If

        ' bCloseForm starts False, and the form closes only if it is True after UpdateCavities
        ' returns.
        Dim bCloseForm As Boolean = (False)
        UpdateCavities(bCloseForm)

        If bCloseForm Then
            Me.Close()
        End If
        ' The buttons are re-enabled whether or not the form closed.
        cmdOK.Enabled = True
        cmdCancel.Enabled = True
        Exit Sub

' Any runtime error after On Error GoTo lands here, including errors in ChangeCavityLocation and
' UpdateCavities. The handler re-enables the buttons and shows Err.Description, but bottom parts
' already hidden are not shown again.
ErrorHandler:
        cmdOK.Enabled = True
        cmdCancel.Enabled = True
        MsgBox(Err.Description, CType(MsgBoxStyle.Critical, MsgBoxStyle), "MDTools")

    End Sub

End Class
