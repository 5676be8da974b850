' Positions a new cavity on the insertion face and keeps the preview graphics in step with it. The
' X and Y boxes and scroll bars hold the location in the user's coordinate system.
' ChangeCavityLocation turns those values into internal units, transforms them into model space in
' oNewCavityCenterPt, and then moves the preview and the manipulator. UpdateForWallThicknessForTip
' computes a location from an existing cavity and a wall thickness, then writes it back into the
' boxes. Changing the drill diameter rebuilds the preview and can recompute the depth against
' connecting cavities. Shared state includes oNewCavityCenterPt, oCoordinateSystem, UnitConverter,
' dFinalDepth, IsUserModified and bFlag.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports System.Runtime.InteropServices
Imports VESTReadCavityData980
Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

#Region "Wall Thickness Procedures"
    ''' <summary>
    ''' Places the new cavity so that a set wall remains beyond the tip of WallThickCavity. It finds
    ''' the tip point of the existing cavity along its axis and the bottom point of the new cavity
    ''' along oCavityAxis, and intersects the two segments. The distance from the new centre to
    ''' vint_point2 gives the depth at which the new cavity's diameter is read. The new centre is
    ''' then offset from the tip by the wall plus half that diameter, snapped onto the face, and
    ''' shown in local units.
    ''' </summary>
    Private Sub UpdateForWallThicknessForTip()
        If WallThickCavity Is Nothing = False Then

            Dim nWallThick As Double
            ' An empty box counts as zero wall, so the offset below is just the radius of the new
            ' cavity.
            If txtWallThickness.Text = "" Then
                nWallThick = 0
            Else
                nWallThick = txtWallThickness.Text * UnitConverter
            End If

            ' The typed diameter is stored before oCavityStruct is passed to GetCavDiaAtDistance
            ' below.
            oCavityStruct.SetDrillDia(txtDrillDiameter.Text)
            Dim objCavityData As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, WallThickCavity, partDoc, LengthUnit)

            If objCavityData.PrepareCavityForRead() = True Then
                ' Non-virtual cavities whose version evaluates below 2 are rejected, and the
                ' location is left unchanged.
                If evaluateCircleDia(objCavityData.CavityVersion) < 2 And objCavityData.IsVirtual = False Then
                    MsgBox(resManager.GetString("OldVersionCavity") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If

                ' The type is trimmed and upper-cased before comparing, so " slot" is also
                ' rejected.
                If UCaseN(Trim(objCavityData.CavityType)) = "SLOT" Or UCaseN(Trim(objCavityData.CavityType)) = "ORING" Or UCaseN(Trim(objCavityData.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If


                Dim pVectCavAxis As MathVector = Nothing
                ' Fills pVectCavAxis. The result of the test is not used and the vector is used
                ' below either way.
                If objCavityData.CavityAxis(pVectCavAxis) = True Then
                End If

                Dim vCavCenter As MathPoint = Nothing
                Dim dModDepth As Double

                objCavityData.CavityCenterModelCord(vCavCenter)

                ' Drilled length in internal units plus the tip depth. With depth 20 and
                ' UnitConverter 0.001 the length is 0.02, and nTipDepth is added to it unchanged.
                dModDepth = oUtil.EvaluateCircleDia(objCavityData.GetDrillDepth) * UnitConverter
                Dim nTipDepth As Double = GetCavTipDepth(objCavityData)

                dModDepth = dModDepth + nTipDepth

                ' ptd2 is the far end of the existing cavity: its centre moved dModDepth along its
                ' axis.
                Dim ptd2 As MathPoint = mdlUCS.CreatePoint(swMathUtil, (vCavCenter.ArrayData(0) + (dModDepth * pVectCavAxis.ArrayData(0))), (vCavCenter.ArrayData(1) + (dModDepth * pVectCavAxis.ArrayData(1))), (vCavCenter.ArrayData(2) + (dModDepth * pVectCavAxis.ArrayData(2))))

                ' ptd is the bottom of the new cavity: its current centre moved dFinalDepth along
                ' oCavityAxis.
                Dim ptd As MathPoint = mdlUCS.CreatePoint(swMathUtil, (oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0))), (oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1))), (oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2))))

                Dim vint_point1 As MathPoint = Nothing
                Dim vint_point2 As MathPoint = Nothing
                Dim uu As Double
                Dim vv As Double

                GetIntersectionPoints(swMathUtil, vCavCenter, ptd2, oNewCavityCenterPt, ptd, vint_point1, vint_point2, uu, vv)

                ' Dividing by UnitConverter returns the distance to the user's length unit. This
                ' matches how nSecondCavDia is scaled back by UnitConverter below.
                Dim nAdjustedDepth As Double = GetDistanceBetweenPoints(vint_point2, oNewCavityCenterPt)
                nAdjustedDepth = Math.Round(nAdjustedDepth / UnitConverter, 4)

                Dim nSecondCavDia As Double = GetCavDiaAtDistance(oCavityStruct, nAdjustedDepth, True)


                ' The axis is normalised so that the offset below is a true length.
                Dim objVectd As MathVector = pVectCavAxis.Normalise()

                ' Offset is wall plus radius. With wall 0.002 internal and a diameter of 10 at
                ' UnitConverter 0.001, it is 0.002 + 0.005 = 0.007.
                Dim nAdjustedWallThickness As Double = nWallThick + (nSecondCavDia * UnitConverter) / 2

                oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, (ptd2.ArrayData(0) + (nAdjustedWallThickness * objVectd.ArrayData(0))), (ptd2.ArrayData(1) + (nAdjustedWallThickness * objVectd.ArrayData(1))), (ptd2.ArrayData(2) + (nAdjustedWallThickness * objVectd.ArrayData(2))))
                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, mdlInsertCavity.oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                ' Converts to the local coordinate system so the X and Y boxes show values
                ' relative to it.
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse())

                ' Clearing IsUserModified stops the TextChanged handlers from moving the cavity
                ' while the boxes are filled.
                IsUserModified = False
                txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, mdlFunctions.nDecimalLocation)
                txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, mdlFunctions.nDecimalLocation)
                IsUserModified = True

                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)

                ' ChangeCavityLocation rebuilds oNewCavityCenterPt from the rounded box values,
                ' then moves the graphics and the manipulator.
                ChangeCavityLocation(, , , , True)

                pVectCavAxis = Nothing
                vCavCenter = Nothing
                ptd2 = Nothing
                ptd = Nothing
                objVectd = Nothing
            End If

            objCavityData = Nothing
        End If
    End Sub
#End Region

#Region "Object Module Procedures"

    ''' <summary>
    ''' oTag holds the previous scroll value. Only the direction of the change counts, so a jump
    ''' from 5 to 8 still moves X by one Increment. Setting the text also runs txtXVal_TextChanged.
    ''' </summary>
    Private Sub scrX_Change(ByVal newScrollValue As Integer)
        If newScrollValue <> CDbl(scrX.Tag) And IsNumeric(txtXVal.Text) Then
            If newScrollValue > CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round(CDbl(txtXVal.Text) + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round(CDbl(txtXVal.Text) - Increment, nDecimalLocation)
            End If
            scrX.Tag = newScrollValue
            ChangeCavityLocation()
        End If
        IsFirstTime = True
    End Sub

    ''' <summary>
    ''' Same stepping rule as scrX_Change, applied to Y.
    ''' </summary>
    Private Sub scrY_Change(ByVal newScrollValue As Integer)
        If newScrollValue <> CDbl(scrY.Tag) And IsNumeric(txtYVal.Text) Then
            If newScrollValue > CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round(CDbl(txtYVal.Text) + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round(CDbl(txtYVal.Text) - Increment, nDecimalLocation)
            End If
            scrY.Tag = newScrollValue
            ChangeCavityLocation()
        End If
        IsFirstTime = True
    End Sub

    ''' <summary>
    ''' Rebuilds oNewCavityCenterPt from the X and Y boxes at height offsetZfromFace in the local
    ''' system, then transforms it to model space. IsX or IsY projects the point through swDragHdlr
    ''' with axis 1 or 2, and IsX wins if both are set. When ToChangeGraphics is False, neither the
    ''' preview nor the manipulator is updated.
    ''' </summary>
    Private Sub ChangeCavityLocation(Optional ByVal SkipManipulatorUpdate As Boolean = False, Optional ByVal CreateNewManipulator As Boolean = False, Optional ByVal IsX As Boolean = False, Optional ByVal IsY As Boolean = False, Optional ByVal ToChangeGraphics As Boolean = True)
        Dim PntPtr As MathPoint
        Dim nXVal As Double
        Dim nYVal As Double

        ' Blank, non-numeric or zero text gives 0. Other text is evaluated and converted from
        ' LengthUnit to internal units.
        If txtXVal.Text Is Nothing = True OrElse txtXVal.Text = "" OrElse Not IsNumeric(txtXVal.Text) OrElse CDbl(txtXVal.Text) = 0 Then
            nXVal = 0
        Else
            nXVal = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtXVal.Text), LengthUnit)
        End If

        If txtYVal.Text Is Nothing = True OrElse txtYVal.Text = "" OrElse Not IsNumeric(txtYVal.Text) OrElse CDbl(txtYVal.Text) = 0 Then
            nYVal = 0
        Else
            nYVal = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtYVal.Text), LengthUnit)
        End If

        PntPtr = CreatePoint(swMathUtil, nXVal, nYVal, offsetZfromFace)

        ' If there is no coordinate system, oNewCavityCenterPt keeps its previous value.
        If PntPtr Is Nothing = False And oCoordinateSystem Is Nothing = False Then
            oNewCavityCenterPt = PntPtr.MultiplyTransform(oCoordinateSystem.GetTransformation())

            If IsX = True Or IsY = True Then
                If IsX = True Then
                    oNewCavityCenterPt = swDragHdlr.GetProjectedUpdatedPt(oNewCavityCenterPt, 1)
                Else
                    oNewCavityCenterPt = swDragHdlr.GetProjectedUpdatedPt(oNewCavityCenterPt, 2)
                End If
            End If
        End If

        PntPtr = Nothing
        If ToChangeGraphics = True Then
            If oGraphics Is Nothing = False Then


                ' The composed transform is a translation by oPointToInsert minus the new centre.
                ' Its inverse moves the preview, built at oPointToInsert, onto the new centre.
                oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, (-oNewCavityCenterPt.ArrayData(0)) + mdlInsertCavity.oPointToInsert.ArrayData(0), (-oNewCavityCenterPt.ArrayData(1)) + mdlInsertCavity.oPointToInsert.ArrayData(1), (-oNewCavityCenterPt.ArrayData(2)) + mdlInsertCavity.oPointToInsert.ArrayData(2)), 1).Inverse)

                oGraphics.showGraphics()
            End If



            ' Exceptions from UpdateManipulatorPosition are discarded, so the graphics update
            ' still stands.
            Try
                If SkipManipulatorUpdate = False Then
                    UpdateManipulatorPosition(CreateNewManipulator)
                End If
            Catch excep As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Only recolours the box; the diameter is applied in txtDrillDiameter_Leave.
    ''' </summary>
    Private Sub txtDrillDiameter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.TextChanged

        If validateCircleDia(txtDrillDiameter) = True Then
            txtDrillDiameter.ForeColor = System.Drawing.Color.Black

        Else
            txtDrillDiameter.ForeColor = System.Drawing.Color.Red
        End If
    End Sub

    Private Sub txtDrillDiameter_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.Enter

        txtDrillDiameter.SelectionStart = 0
        txtDrillDiameter.SelectionLength = Len(txtDrillDiameter.Text)

    End Sub

    ''' <summary>
    ''' Applies a new drill diameter when focus leaves the box. Leaving toward Cancel, a zero
    ''' diameter, or a diameter above a positive MaxCircle12Dia does nothing; an oversized value
    ''' also returns focus to the box. If the diameter changed and a preview exists, the preview is
    ''' rebuilt at oPointToInsert and translated to oNewCavityCenterPt.
    ''' </summary>
    Private Sub txtDrillDiameter_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.Leave
        Dim nOldDia As String
        Dim nNewDia As Double
        Dim nOldDrillDepth As Double
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If evaluateCircleDia(txtDrillDiameter.Text) = 0 Then Exit Sub
        If evaluateCircleDia(oCavityStruct.MaxCircle12Dia) > 0 And evaluateCircleDia(txtDrillDiameter.Text) > evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
            MsgBox(resManager.GetString("DrillDiameterCannotBeGreaterThan") & CStr(evaluateCircleDia(oCavityStruct.MaxCircle12Dia)) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            txtDrillDiameter.Focus()
            Exit Sub
        End If



        nNewDia = evaluateCircleDia(txtDrillDiameter.Text)
        nOldDia = evaluateCircleDia(oCavityStruct.GetDrillDia)
        nOldDrillDepth = CDbl(oCavityStruct.GetDrillDepth)

        ' The new diameter is stored before the comparison, so an unchanged value still leaves the
        ' box text in oCavityStruct.
        oCavityStruct.SetDrillDia(txtDrillDiameter.Text)

        If CDbl(nOldDia) = nNewDia Then Exit Sub

        If oGraphics Is Nothing = False Then
            oGraphics.CleanUP()
            oGraphics = Nothing
            oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
            oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, mdlInsertCavity.oPointToInsert, mdlInsertCavity.oFaceToInsert, False, False)
            oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, (-mdlInsertCavity.oPointToInsert.ArrayData(0)) + oNewCavityCenterPt.ArrayData(0), (-mdlInsertCavity.oPointToInsert.ArrayData(1)) + oNewCavityCenterPt.ArrayData(1), (-mdlInsertCavity.oPointToInsert.ArrayData(2)) + oNewCavityCenterPt.ArrayData(2)), 1))
            oGraphics.showGraphics()

            ' The previous depth and diameter are restored after the rebuild.
            ' UpdateDepthAsPerDiaEE then sets the diameter from the box again if its option is
            ' checked.
            oCavityStruct.SetDrillDepth(nOldDrillDepth)
            oCavityStruct.SetDrillDia(nOldDia)

            UpdateDepthAsPerDiaEE()

        End If

    End Sub

    ''' <summary>
    ''' Runs only when the EE depth option is checked and the diameter is positive. Each connecting
    ''' cavity that has a selected port is evaluated, and each call overwrites deltaDepthEE, so the
    ''' one evaluated last decides the result. CalculateDepthWRT1 chooses the order: when True,
    ''' cavity 2 is evaluated first, so cavity 1's result is kept.
    ''' </summary>
    Private Sub UpdateDepthAsPerDiaEE()
        If chkEEDepthOpt.Checked = True And evaluateCircleDia(txtDrillDiameter.Text) > 0 Then
            deltaDepthEE = 0
            deltaDepthEE1 = 0
            deltaDepthEE2 = 0

            oCavityStruct.SetDrillDia(evaluateCircleDia(txtDrillDiameter.Text))

            If CalculateDepthWRT1 = True Then
                If ConnectingCavity2 Is Nothing = False And ComboConnectingCavity2Port.SelectedItem Is Nothing = False Then

                    Dim objCavityData2 As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)

                    ' The port number is parsed from the combo text with CInt. The tolerance
                    ' argument is 0.00005 internal units expressed in the user's unit.
                    deltaDepthEE = GetDeltaDepthForEE(oCavityStruct, objCavityData2, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                    objCavityData2 = Nothing
                End If

                If ConnectingCavity1 Is Nothing = False And ComboConnectingCavity1Port.SelectedItem Is Nothing = False Then

                    Dim objCavityData1 As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    deltaDepthEE = GetDeltaDepthForEE(oCavityStruct, objCavityData1, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                    objCavityData1 = Nothing
                End If

            Else
                If ConnectingCavity1 Is Nothing = False And ComboConnectingCavity1Port.SelectedItem Is Nothing = False Then

                    Dim objCavityData1 As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    deltaDepthEE = GetDeltaDepthForEE(oCavityStruct, objCavityData1, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                    objCavityData1 = Nothing
                End If

                If ConnectingCavity2 Is Nothing = False And ComboConnectingCavity2Port.SelectedItem Is Nothing = False Then
                    Dim objCavityData2 As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    deltaDepthEE = GetDeltaDepthForEE(oCavityStruct, objCavityData2, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                    objCavityData2 = Nothing
                End If
            End If

            ' The delta is added to whatever dFinalDepth already holds, after converting it to
            ' internal units.
            dFinalDepth = dFinalDepth + (deltaDepthEE * UnitConverter)
        End If
    End Sub

    Private Sub txtWallThickness_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWallThickness.KeyPress
        ProcessTextBoxForNumericValue(txtWallThickness, e, False)
    End Sub

    ''' <summary>
    ''' Zero, negative and non-numeric thicknesses are shown in red.
    ''' </summary>
    Private Sub txtWallThickness_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.TextChanged
        If IsNumeric(Trim(txtWallThickness.Text)) Then
            If CDbl(Trim(txtWallThickness.Text)) > 0 Then
                txtWallThickness.ForeColor = System.Drawing.Color.Black
            Else
                txtWallThickness.ForeColor = System.Drawing.Color.Red
            End If
        Else
            txtWallThickness.ForeColor = System.Drawing.Color.Red
        End If

    End Sub

    Private Sub txtWallThickness_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.Enter
        txtWallThickness.SelectionStart = 0
        txtWallThickness.SelectionLength = Len(txtWallThickness.Text)
    End Sub
    ''' <summary>
    ''' Unchecking and rechecking the selected option raises its CheckedChanged event twice, so the
    ''' placement runs again with the new thickness.
    ''' </summary>
    Private Sub txtWallThickness_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.Leave
        If optWithTip.Checked = True Then
            optWithTip.Checked = False
            optWithTip.Checked = True
        ElseIf optWithSide.Checked = True Then
            optWithSide.Checked = False
            optWithSide.Checked = True
        End If
    End Sub

    Private Sub txtXVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtXVal.KeyPress
        ProcessTextBoxForNumericValueNew(txtXVal, e, nDecimalLocation, True)
    End Sub

    ''' <summary>
    ''' While the user types, the point is only recomputed and projected on the X axis
    ''' (ToChangeGraphics False). bFlag records that an edit is pending for txtXVal_Leave.
    ''' </summary>
    Private Sub txtXVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.TextChanged

        If IsNumeric(txtXVal.Text) Then
            txtXVal.ForeColor = System.Drawing.Color.Black

            If IsUserModified = True Then
                ChangeCavityLocation(, , True, , False)
            End If
        Else
            txtXVal.ForeColor = System.Drawing.Color.Red
        End If

        bFlag = True

    End Sub

    Private Sub txtXVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Enter

        txtXVal.SelectionStart = 0
        txtXVal.SelectionLength = Len(txtXVal.Text)

    End Sub

    Private Sub txtXVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Leave

        ' An edit is applied with full graphics and manipulator update only if text changed since
        ' the last leave and is numeric.
        If bFlag = True Then
            If IsNumeric(txtXVal.Text) Then
                ChangeCavityLocation(, , True, , True)
                bFlag = False
            End If
        End If

    End Sub

    Private Sub txtYVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYVal.KeyPress
        ProcessTextBoxForNumericValueNew(txtYVal, e, nDecimalLocation, True)
    End Sub

    ''' <summary>
    ''' Same as txtXVal_TextChanged, projecting on the Y axis instead.
    ''' </summary>
    Private Sub txtYVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.TextChanged

        If IsNumeric(txtYVal.Text) Then
            txtYVal.ForeColor = System.Drawing.Color.Black

            If IsUserModified = True Then
                ChangeCavityLocation(, , , True, False)
            End If

        Else
            txtYVal.ForeColor = System.Drawing.Color.Red
        End If
        bFlag = True
    End Sub

#End Region
End Class
