' Part of the form that places a new cavity connecting to existing cavities in a SolidWorks part,
' reacting to port selections, connection-mode options, scroll bars and the drill-diameter box.
' The X and Y text boxes hold the new cavity's position in the local coordinate system of
' oCoordSystem. The option handlers and scroll handlers write those boxes and then call
' ChangeCavityLocation, which turns them into the model-space point oNewCavityCenterPt and moves
' the preview graphics and manipulator to it. IsFirstTime and FlipDirect are shared flags that
' decide whether the QD option recomputes the connection and which side of cavity 1 the tip is
' pushed to. Closing the form releases every shared SolidWorks object and the single form
' instance.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 0 when no diameter is stored at index 12. Otherwise it scans down from index 11 for
    ''' the last non-empty diameter and adds the straight depth there to the depth at index 0,
    ''' unless that index is 0 itself. When the step angle is not 90 degrees, it also adds the
    ''' length of the cone that narrows from that diameter to the index-12 diameter.
    ''' </summary>
    Private Function GetMinimumCavityDepth(ByVal oCavData As CavityData) As Double
        If oCavData.GetCircleDia(12) = "" Then
            Return 0
        Else
            Dim nIndex As Short = 11
            Do While oCavData.GetCircleDia(nIndex) = ""
                nIndex -= 1
            Loop
            If nIndex <> 0 Then
                ' A 90 degree step is a flat shoulder, so it adds no cone length. This case is
                ' handled apart because tan(90) would make the cone term blow up.
                If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(nIndex)) - 90) Then
                    Return evaluateCircleDia(oCavData.GetCircleDepth(nIndex)) + evaluateCircleDia(oCavData.GetCircleDepth(0))
                Else
                    ' Cone length is half the diameter difference over tan(angle), with the angle
                    ' converted from degrees to radians. Example: diameters 10 and 6 at 45 degrees
                    ' give (10 - 6) / (2 * 1) = 2 added to the depths.
                    Return evaluateCircleDia(oCavData.GetCircleDepth(nIndex)) + evaluateCircleDia(oCavData.GetCircleDepth(0)) + _
                        (evaluateCircleDia(oCavData.GetCircleDia(nIndex)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / _
                        (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(nIndex)) * 3.14159265358979 / 180))
                End If
            Else
                ' Index 0 is the only stored step, so its depth is not added to itself a second
                ' time.
                If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(nIndex)) - 90) Then
                    Return evaluateCircleDia(oCavData.GetCircleDepth(nIndex))
                Else
                    Return evaluateCircleDia(oCavData.GetCircleDepth(nIndex)) + _
                        (evaluateCircleDia(oCavData.GetCircleDia(nIndex)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / _
                        (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(nIndex)) * 3.14159265358979 / 180))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Scans diameters from index 11 down to 0 and returns the first one that evaluates to
    ''' non-zero. Example: an empty slot 11 and "8" in slot 10 give 8. If every slot is zero, the
    ''' function's unassigned result, 0, is returned.
    ''' </summary>
    Private Function GetMaximumDrillDiameter(ByVal oCavData As CavityData) As Double
        Dim dDia As Double = 0
        Dim nIndex As Short = 11
        Do While dDia = 0 And nIndex >= 0
            dDia = evaluateCircleDia(oCavData.GetCircleDia(nIndex))
            nIndex -= 1
        Loop
        If Not dDia = 0 Then GetMaximumDrillDiameter = dDia
    End Function

    Private Sub ComboConnectingCavity1Port_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboConnectingCavity1Port.SelectedIndexChanged
        ' The port combo reports -1 when its selection is cleared, and no update is wanted then.
        If ComboConnectingCavity1Port.SelectedIndex < 0 Then Exit Sub

        ' Forces the next QD selection to rerun UpdateForConnectingCavity(True, False). All three
        ' mode options are cleared so the user has to pick a mode again for the new port.
        IsFirstTime = True
        UpdateForConnectingCavity(False, True)
        UpdateManipulatorPosition(False)
        optQD.Checked = False
        optWithSide.Checked = False
        optWithTip.Checked = False

    End Sub

    ''' <summary>
    ''' Unlike the cavity 1 handler, this one has no empty-selection guard, leaves IsFirstTime as it
    ''' is and clears only the QD option.
    ''' </summary>
    Private Sub ComboConnectingCavity2Port_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboConnectingCavity2Port.SelectedIndexChanged
        UpdateForConnectingCavity(False, True)
        UpdateManipulatorPosition(False)
        optQD.Checked = False
    End Sub

    Private Sub frmConnectCavities_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The outer Try sets myInstance to Nothing on any failure, so a fresh form can still be
        ' created next time.
        Try
            isCancel = True
            ' Failures while releasing the drag handler, manipulator or triad are swallowed so the
            ' rest of the cleanup still runs. The manipulator is removed from the model before its
            ' reference is dropped.
            Try
                If Not swDragHdlr Is Nothing Then swDragHdlr = Nothing
                If Not swManip Is Nothing Then swManip.Remove() : swManip = Nothing
                If Not swTriad Is Nothing Then swTriad = Nothing
            Catch ex As Exception
            End Try
            ' Returns focus to the SolidWorks window and restores its selection filters before the
            ' application reference is cleared.
            If Not swApp Is Nothing Then
                SetForegroundWindow(swApp.Frame.GetHwnd())
                ResetSelectionFilters(swApp)
            End If
            If Not partDoc Is Nothing Then partDoc.ClearSelection2(True)
            swApp = Nothing
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing
            ConnectingCavity = Nothing
            ConnectingParentCavity = Nothing
            ConnectingCavity1 = Nothing
            ConnectingCavity2 = Nothing
            WallThickCavity = Nothing
            oFaceForCavity = Nothing
            ' CleanUP is called on the coordinate-system and graphics helpers before they are set
            ' to Nothing, while the objects are still reachable.
            If Not oCoordSystem Is Nothing Then oCoordSystem.CleanUP()
            oCoordSystem = Nothing
            If Not oGraphics Is Nothing Then oGraphics.CleanUP()
            oGraphics = Nothing
            oCenterpoint = Nothing

            oUtil = Nothing
            oNewCavityCenterPt = Nothing
            oCavDataConnCavity = Nothing
            oCavPtWRTCav1 = Nothing
            oCavPtWRTCav2 = Nothing
            oPortPtWRTCav1 = Nothing
            oPortPtWRTCav2 = Nothing
            oBottomPrtCav1 = Nothing
            oBottomPrtCav2 = Nothing
            oCav1Axis = Nothing
            oCav2Axis = Nothing
            oCav1CPt = Nothing
            oCav2CPt = Nothing
            oCavityAxis = Nothing
            oLayoutVariables = Nothing
            oPartDoc = Nothing
            resManager = Nothing
            ' Disposes the single shared instance and then the base form, and finally forces a
            ' garbage collection to release the COM references dropped above.
            myInstance.Dispose()
            myInstance = Nothing
            MyBase.Dispose()
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
        End Try
    End Sub


    Private Sub optCC_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCC.CheckedChanged
        ' CheckedChanged also fires on uncheck, so work happens only for the option being turned
        ' on. Checked is read late-bound from the sender.
        If eventSender.Checked Then
            ChangeAppearanceOfCheckBoxForWin11(optCC)
            ' Nothing is done until at least one port has been chosen.
            If Me.ComboConnectingCavity1Port.Text <> "" Or Me.ComboConnectingCavity2Port.Text <> "" Then
                ' IsFirstTime is cleared because this path already runs UpdateForConnectingCavity
                ' in full. The QD-only flip checkbox is unchecked and disabled.
                IsFirstTime = False
                isCCClicked = True
                Me.chkQdFlip.CheckState = CheckState.Unchecked
                Me.chkQdFlip.Enabled = False
                If cmdOK.Enabled Then cmdOK.Focus()
                UpdateForConnectingCavity(True, True)
                UpdateManipulatorPosition(False)

            End If
        End If
    End Sub


    ''' <summary>
    ''' For the QD mode, finds where the new cavity's axis comes closest to cavity 1's axis, snaps
    ''' that point to the cavity face and pushes it sideways to just inside cavity 1's port radius.
    ''' The result goes into the X/Y boxes in local units, and the location is then refreshed.
    ''' </summary>
    Private Sub optQD_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optQD.CheckedChanged
        Dim oPt1, oPt2, oNewTipPt As MathPoint
        Dim d1, d2 As Double

        If eventSender.Checked Then

            ChangeAppearanceOfCheckBoxForWin11(optQD)

            If Me.ComboConnectingCavity1Port.Text <> "" Or Me.ComboConnectingCavity2Port.Text <> "" Then
                isCCClicked = False
                If cmdOK.Enabled Then cmdOK.Focus()
                Me.chkQdFlip.Enabled = True
                If optQD.Checked Then
                    ' The connection is recomputed only when a port change or scroll has set
                    ' IsFirstTime. The flag is then cleared so that checking QD again keeps the
                    ' current geometry.
                    If IsFirstTime Then UpdateForConnectingCavity(True, False) : IsFirstTime = False
                    If ConnectingCavity1 Is Nothing = False Then
                        Dim TempVect As MathVector
                        ' The cross product is perpendicular to both axes, so offsetting along it
                        ' moves sideways off cavity 1's axis.
                        TempVect = oCavityAxis.Cross(oCav1Axis)
                        ' Each axis is passed as a segment from its center point out to its depth,
                        ' the new cavity using dFinalDepth and cavity 1 using dCavity1Depth. oPt2
                        ' is taken as the closest point on cavity 1's segment.
                        Call GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, _
                                                                                            oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0)), _
                                                                                            oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1)), _
                                                                                            oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2))), _
                                                                                        oCav1CPt, CreatePoint(swMathUtil, _
                                                                                            oCav1CPt.ArrayData(0) + (dCavity1Depth * oCav1Axis.ArrayData(0)), _
                                                                                            oCav1CPt.ArrayData(1) + (dCavity1Depth * oCav1Axis.ArrayData(1)), _
                                                                                            oCav1CPt.ArrayData(2) + (dCavity1Depth * oCav1Axis.ArrayData(2))), oPt1, oPt2, d1, d2)

                        oNewTipPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPt2.ArrayData(0), oPt2.ArrayData(1), oPt2.ArrayData(2))
                        ' FlipDirect is toggled each time, so re-checking QD alternates the tip
                        ' between the two sides. The offset is the port radius less 0.0001, for
                        ' example 0.005 - 0.0001 = 0.0049 for a port diameter of 0.01.
                        If Not FlipDirect Then
                            oNewTipPt = CreatePoint(swMathUtil, oNewTipPt.ArrayData(0) + (TempVect.ArrayData(0) * ((Cav1CavityDiaAtPort / 2.0) - 0.0001)), _
                                                    oNewTipPt.ArrayData(1) + (TempVect.ArrayData(1) * ((Cav1CavityDiaAtPort / 2.0) - 0.0001)), _
                                                    oNewTipPt.ArrayData(2) + (TempVect.ArrayData(2) * ((Cav1CavityDiaAtPort / 2.0) - 0.0001)))
                            FlipDirect = True
                        Else
                            oNewTipPt = CreatePoint(swMathUtil, oNewTipPt.ArrayData(0) - (TempVect.ArrayData(0) * ((Cav1CavityDiaAtPort / 2.0) - 0.0001)), _
                                                    oNewTipPt.ArrayData(1) - (TempVect.ArrayData(1) * ((Cav1CavityDiaAtPort / 2.0) - 0.0001)), _
                                                    oNewTipPt.ArrayData(2) - (TempVect.ArrayData(2) * ((Cav1CavityDiaAtPort / 2.0) - 0.0001)))
                            FlipDirect = False
                        End If
                        ' Converts from model space into the local coordinate system. The X and Y
                        ' values are then divided by UnitConverter and rounded to nDecimalLocation
                        ' for display.
                        oNewTipPt = oNewTipPt.MultiplyTransform(oCoordSystem.GetTransformation().Inverse)
                        ' IsUserModified is cleared only while the program writes the X/Y boxes
                        ' and is set back right after.
                        IsUserModified = False
                        txtXVal.Text = Math.Round(oNewTipPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                        txtYVal.Text = Math.Round(oNewTipPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                        IsUserModified = True
                        TempVect = Nothing
                    End If

                End If
                ' Runs even when cavity 1 is Nothing, so the preview still follows the current X/Y
                ' text.
                ChangeCavityLocation(False, False, True)
                oNewTipPt = Nothing
                oPt1 = Nothing
                oPt2 = Nothing
            End If
        End If

    End Sub

    Private Sub optWithSide_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithSide.CheckedChanged
        If eventSender.Checked Then
            ChangeAppearanceOfCheckBoxForWin11(optWithSide)
            ' In side mode the flip-side checkbox starts unchecked but can be used. Tip mode below
            ' disables it.
            If optWithSide.Checked Then
                ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Unchecked
                ChkFlipSide.Enabled = True
                If cmdOK.Enabled Then cmdOK.Focus()
                UpdateForWallThickness()
            End If
        End If
    End Sub


    Private Sub optWithTip_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithTip.CheckedChanged

        If eventSender.Checked Then
            ChangeAppearanceOfCheckBoxForWin11(optWithTip)
            If optWithTip.Checked Then
                ChkFlipSide.Enabled = False
                ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Unchecked
                If cmdOK.Enabled Then cmdOK.Focus()
                UpdateForWallThicknessForTip()
            End If
        End If
    End Sub

    ''' <summary>
    ''' scrX.Tag holds the previous scroll value. Only the direction of the change matters: a jump
    ''' from 5 to 9 still moves X by one Increment, for example "2.5" to 2.6 with an Increment of
    ''' 0.1.
    ''' </summary>
    Private Sub scrX_Change(ByVal newScrollValue As Integer)
        If newScrollValue <> CDbl(scrX.Tag) And IsNumeric(txtXVal.Text) Then
            If newScrollValue > CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round(txtXVal.Text + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round(txtXVal.Text - Increment, nDecimalLocation)
            End If
            scrX.Tag = newScrollValue
            ChangeCavityLocation(False, False, True)
        End If
        ' Set even when nothing moved, so the next QD selection recomputes from the new position.
        IsFirstTime = True
    End Sub

    Private Sub scrY_Change(ByVal newScrollValue As Integer)
        If newScrollValue <> CDbl(scrY.Tag) And IsNumeric(txtYVal.Text) Then
            If newScrollValue > CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round(txtYVal.Text + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round(txtYVal.Text - Increment, nDecimalLocation)
            End If
            scrY.Tag = newScrollValue
            ChangeCavityLocation(False, False, True)
        End If
        IsFirstTime = True
    End Sub

    Private Sub ChangeCavityLocation(Optional ByVal SkipManipulatorUpdate As Boolean = False, Optional ByVal CreateNewManipulator As Boolean = False, Optional ByVal ToUpdateGraphics As Boolean = True)
        Dim usX, usY As Double
        Dim oDragCenterPt As MathPoint

        ' An empty or zero box maps to 0. Other text is evaluated and converted from LengthUnit
        ' into internal units.
        If txtXVal.Text Is Nothing OrElse txtXVal.Text = "" OrElse CDbl(txtXVal.Text) = 0 Then
            usX = 0
        Else
            usX = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtXVal.Text), LengthUnit)
        End If
        If txtYVal.Text Is Nothing OrElse txtYVal.Text = "" OrElse CDbl(txtYVal.Text) = 0 Then
            usY = 0
        Else
            usY = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtYVal.Text), LengthUnit)
        End If

        ' The point lies in the local XY plane (Z = 0), and the coordinate-system transformation
        ' places it in model space.
        oDragCenterPt = CreatePoint(swMathUtil, usX, usY, 0)

        oNewCavityCenterPt = oDragCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)
        oDragCenterPt = Nothing
        If ToUpdateGraphics Then
            If Not oGraphics Is Nothing Then
                ' Builds an identity-rotation, scale-1 transform that translates by oCenterpoint
                ' minus the new center, then inverts it. The net effect moves the graphics by new
                ' center minus oCenterpoint. Example: a center at the origin and a new point at
                ' (0.01, 0, 0) shift the preview +0.01 along X.
                oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oNewCavityCenterPt.ArrayData(0) + oCenterpoint.ArrayData(0), -oNewCavityCenterPt.ArrayData(1) + oCenterpoint.ArrayData(1), -oNewCavityCenterPt.ArrayData(2) + oCenterpoint.ArrayData(2)), 1.0#).Inverse())
                oGraphics.showGraphics()
            End If
            ' The manipulator is moved only when graphics are updated, and any error from moving
            ' it is swallowed.
            Try
                If Not SkipManipulatorUpdate Then
                    UpdateManipulatorPosition(CreateNewManipulator)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub txtDrillDiameter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.TextChanged

        ' Invalid text is shown in red, and the depth update runs only for a valid diameter.
        If validateCircleDia(txtDrillDiameter) Then
            txtDrillDiameter.ForeColor = System.Drawing.Color.Black
            UpdateDepthAsPerDiaEE(False)
        Else
            txtDrillDiameter.ForeColor = System.Drawing.Color.Red
        End If
    End Sub


    Private Sub txtDrillDiameter_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.Enter
        'To select the whole text in the text box
        txtDrillDiameter.Select(0, txtDrillDiameter.Text.Length)
    End Sub
End Class
