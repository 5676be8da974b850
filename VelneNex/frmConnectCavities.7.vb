' Handles part of a SolidWorks dialog that connects cavities: loading defaults, and reacting to
' edits of the drill diameter, wall thickness and X/Y location boxes. The load handler must run
' first, because it sets the length unit, conversion factor, step increment, selection filters and
' undo recording that the other handlers rely on. Drill-diameter edits only preview a change: the
' shared cavity data is modified, drawn, and restored. Location boxes share bFlag, which marks an
' edit not yet committed, and IsUserModified, which gates live moves while typing.
Imports SolidWorks.Interop.swconst

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form


    Private Sub txtDrillDiameter_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.Leave

        Dim dDrillDia As Double
        Dim dMaxDrillDia As Double
        Dim dOldDrillDia As Double
        Dim dOldDrillDepth As Double

        ' A result of 0 means the text gave no usable diameter, so the preview is left alone.
        dDrillDia = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text)

        If dDrillDia = 0 Then Exit Sub


        dMaxDrillDia = MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)

        ' The limit applies only when a maximum is known (greater than 0); a rejected value keeps
        ' the focus in the box so it can be corrected.
        If dMaxDrillDia > 0 And dDrillDia > dMaxDrillDia Then
            MsgBox(resManager.GetString("DrillDiameterCannotBeGreaterThan") & CStr(MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            txtDrillDiameter.Focus()
            Exit Sub
        End If


        ' The current depth and diameter are saved so the Finally block can put them back, leaving
        ' the cavity data unchanged after the preview.
        dOldDrillDepth = oCavDataConnCavity.GetDrillDepth()
        dOldDrillDia = oCavDataConnCavity.GetDrillDia()

        ' The preview depth comes from dFinalDepth converted out of the internal unit into the
        ' dialog's length unit.
        oCavDataConnCavity.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))
        oCavDataConnCavity.SetDrillDia(dDrillDia)

        Try
            ' Errors while disposing the old preview are ignored so a new one can still be built.
            Try
                oGraphics.CleanUP()
                oGraphics = Nothing
            Catch ex As Exception

            End Try

            oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
            oGraphics.CreateGraphicsFromData(oCavDataConnCavity, Nothing, Nothing, Nothing, Nothing, False, False)

            ' The transform has identity axes and a translation equal to oNewCavityCenterPt minus
            ' oCenterpoint, which moves the preview from the original centre to the new cavity
            ' position.
            oGraphics.TransformGraphics(swMathUtil.ComposeTransform( _
                mdlUCS.CreateVector(swMathUtil, 1, 0, 0), _
                mdlUCS.CreateVector(swMathUtil, 0, 1, 0), _
                mdlUCS.CreateVector(swMathUtil, 0, 0, 1), _
                mdlUCS.CreateVector(swMathUtil, (-oCenterpoint.ArrayData(0) + oNewCavityCenterPt.ArrayData(0)), (-oCenterpoint.ArrayData(1) + oNewCavityCenterPt.ArrayData(1)), (-oCenterpoint.ArrayData(2) + oNewCavityCenterPt.ArrayData(2))), 1))

            oGraphics.showGraphics()
        Catch ex As Exception


        Finally
            ' Runs whether or not the preview succeeded, so a failed redraw cannot leave the
            ' temporary drill values in the data.
            oCavDataConnCavity.SetDrillDepth(dOldDrillDepth)
            oCavDataConnCavity.SetDrillDia(dOldDrillDia)
        End Try

    End Sub


    Private Sub txtWallThickness_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.TextChanged
        If IsNumeric(txtWallThickness.Text) Then
            txtWallThickness.ForeColor = Color.Black
        Else
            txtWallThickness.ForeColor = Color.Red
        End If
    End Sub
    Private Sub txtWallThickness_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.Enter
        With txtWallThickness
            .Select(0, .Text.Length)
        End With
    End Sub
    Private Sub txtWallThickness_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.Leave


        ' Clearing and setting the selected option raises its CheckedChanged event again, so work
        ' tied to that option reruns with the new wall thickness.
        If optWithTip.Checked Then
            optWithTip.Checked = False
            optWithTip.Checked = True
        ElseIf optWithSide.Checked Then
            optWithSide.Checked = False
            optWithSide.Checked = True
        End If

    End Sub
    Private Sub txtXVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtXVal.KeyPress

        ' Keystrokes are filtered as numeric input, with nDecimalLocation passed for the allowed
        ' decimal places.
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtXVal, e, nDecimalLocation, False)

    End Sub
    Private Sub txtXVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.TextChanged
        If IsNumeric(txtXVal.Text) Then
            txtXVal.ForeColor = Color.Black
            ' The cavity moves live only when IsUserModified is set; bFlag is set even for
            ' non-numeric text so that leaving the box still triggers an update.
            If IsUserModified Then
                ChangeCavityLocation(False, False, False)
            End If
        Else
            txtXVal.ForeColor = Color.Red
        End If
        bFlag = True
    End Sub
    Private Sub txtXVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Enter
        With txtXVal
            .Select(0, .Text.Length)
        End With
    End Sub
    Private Sub txtXVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Leave

        ' Only edits made since the last commit are applied, with the third argument True, and
        ' then the flag is cleared.
        If bFlag Then
            ChangeCavityLocation(False, False, True)
            bFlag = False
        End If

    End Sub
    Private Sub txtYVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYVal.KeyPress

        ' Uses the same numeric keystroke filter as the X box.
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtYVal, e, nDecimalLocation, False)
    End Sub
    Private Sub txtYVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.TextChanged
        ' Mirrors the X box: red for non-numeric text, a live move only for user edits, and bFlag
        ' marks a pending update.
        If IsNumeric(txtYVal.Text) Then
            txtYVal.ForeColor = Color.Black
            If IsUserModified Then
                ChangeCavityLocation(False, False, False)
            End If
        Else
            txtYVal.ForeColor = Color.Red
        End If
        bFlag = True
    End Sub
    Private Sub txtYVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Enter
        With txtYVal
            .Select(0, .Text.Length)
        End With
    End Sub
    Private Sub ChangeDrillDia(ByRef drillDia As String)

        ' With neither circle diameter set, the value goes to circle 0; if circle 12 is set, it is
        ' updated. When only Circle1Dia is set, nothing changes.
        If Trim(oCavDataConnCavity.Circle1Dia) = "" And Trim(oCavDataConnCavity.Circle12Dia) = "" Then
            oCavDataConnCavity.SetCircleDia(0, txtDrillDiameter.Text)
        ElseIf Trim(oCavDataConnCavity.Circle12Dia) <> "" Then
            oCavDataConnCavity.SetCircleDia(12, txtDrillDiameter.Text)
        End If

    End Sub
    Private Sub frmConnectCavities_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        Control.CheckForIllegalCrossThreadCalls = False

        ' OK stays disabled and the state flags are reset each time the dialog loads.
        cmdOK.Enabled = False
        isCancel = False
        bFlag = False
        IsFirstTime = True
        Try
            CommonFunctions.SetDialogPosition(Me, swApp, True, False)
        Catch ex As Exception

        End Try
        ' In the Lite build both EE options are cleared and their group disabled; otherwise they
        ' are loaded from objEEOpt, and a failure to read one leaves its box as it was.
        If mdlInsertCavity.IsMDToolsLite Then
            Try
                chkEEDiaOpt.Checked = False
            Catch ex As Exception

            End Try
            Try
                chkEEDepthOpt.Checked = False
            Catch ex As Exception

            End Try
            GroupBox1.Enabled = False
        Else
            ' Load the EE Options
            Try
                chkEEDiaOpt.Checked = objEEOpt.EEDiaOptimized
            Catch ex As Exception

            End Try
            Try
                chkEEDepthOpt.Checked = objEEOpt.EEDepthOptimized
            Catch ex As Exception

            End Try
        End If
        ' Set Defaults and Limits
        If (LengthUnit = swLengthUnit_e.swMM) Then
            txtWallThickness.Text = oLayoutVariables.GetDefaultWallThickness("MM")
            LengthUnit = swLengthUnit_e.swMM
            ' UnitConverter holds metres per unit: 0.001 for millimetres, 0.0254 for inches.
            UnitConverter = 0.001
            Increment = 1
        Else
            ' Any unit other than millimetres is treated as inches.
            LengthUnit = swLengthUnit_e.swINCHES
            UnitConverter = 0.0254
            ' The inch step follows the decimal places: 0 gives 1, 1 gives 0.1, and 2 or more give
            ' 0.05.
            If nDecimalLocation = 0 Then
                Increment = 1
            ElseIf nDecimalLocation = 1 Then
                Increment = 0.1
            Else
                Increment = 0.05
            End If
            txtWallThickness.Text = oLayoutVariables.GetDefaultWallThickness("INCH")
        End If

        CommonFunctions.SetCavitySelectionFilters(swApp)
        CommonFunctions.SetTempCavitySelectionFilters(swApp)
        ' Starts an undo record on the part so later changes can be grouped.
        partDoc.Extension.StartRecordingUndoObject()

        InitilizeScrolBars()
        chkSlectCavity.CheckState = System.Windows.Forms.CheckState.Checked
        With swApp.ActiveDoc
            .SetPickMode()
        End With


    End Sub

    Private Sub InitilizeScrolBars()
        scrX.Tag = 0
        scrY.Tag = 0
        scrX.Value = 0
        scrY.Value = 0
    End Sub

    ''' <summary>
    ''' The larger diameter's radius r1 is added to 0.6 times the smaller radius r2, which is the
    ''' half-chord of the smaller circle at 0.8·r2 from its centre. The result is the same in either
    ''' argument order. For example, 10 and 6 give r1 = 5, r2 = 3, sqrt(9 − 5.76) = 1.8, so the
    ''' result is 6.8.
    ''' </summary>
    Private Function GetMaxOffset(ByRef d1 As Double, ByRef d2 As Double) As Double

        Dim r1, r2 As Double

        If d1 >= d2 Then
            r1 = d1 / 2
            r2 = d2 / 2

        Else
            r1 = d2 / 2
            r2 = d1 / 2
        End If

        GetMaxOffset = (Math.Sqrt(r2 ^ 2 - (0.8 * r2) ^ 2)) + r1

    End Function


End Class
