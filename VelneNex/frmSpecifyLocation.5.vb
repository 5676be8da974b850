' Places a new cavity on a face relative to connecting cavities and shows the result in the form.
' Port and option changes call UpdateForConnectingCavity, UpdateManipulatorPosition,
' ChangeCavityLocation or the wall-thickness updates to recompute the placement. The handlers
' share form state: IsFirstTime, isCCClicked, FlipDirect and IsUserModified. Choosing a cavity 1
' port sets IsFirstTime, so the next optQD check first runs UpdateForConnectingCavity(True, False)
' once before it computes the offset point. optCC clears IsFirstTime, so a later optQD check skips
' that first update.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports VESTReadCavityData980
Imports VESTCavityStructure980
Imports VESTCavityGraphics980
Imports VESTNetColor980
Imports VESTMDToolsSettings980

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads a 13-entry circle table (indices 0 to 12) and returns 0 when entry 12 has no diameter.
    ''' Otherwise it scans down from 11 to the highest index i that has a diameter. The result adds
    ''' that step's depth to the axial length of the taper from diameter i down to diameter 12.
    ''' </summary>
    Private Function GetMinimumCavityDepth(ByVal oCavData As Extensions.classes.CavityData) As Double
        Dim i As Short

        If oCavData.GetCircleDia(12) = "" Then
            GetMinimumCavityDepth = 0
            Exit Function
        End If
        
        i = 11
        Do While oCavData.GetCircleDia(i) = ""
            i = i - 1
        Loop

        ' For a step above 0, the depth of entry 0 is added as well. When i is 0, only that
        ' entry's own depth is used.
        If i <> 0 Then
            ' An angle of 90 degrees is treated as a square step, so no taper length is added.
            ' This also avoids using tan(90°).
            If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(i)) - 90) Then
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i)) + evaluateCircleDia(oCavData.GetCircleDepth(0))
            Else
                ' The taper length is (dia_i − dia_12) / (2·tan(angle)), with the angle converted
                ' from degrees to radians. For example, dia_i 10, dia_12 4 and angle 45 give 6 / 2
                ' = 3, which is added to depth_i + depth_0.
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i)) + evaluateCircleDia(oCavData.GetCircleDepth(0)) + (evaluateCircleDia(oCavData.GetCircleDia(i)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(i)) * Math.PI / 180))
            End If
        Else
            If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(i)) - 90) Then
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i))
            Else
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i)) + (evaluateCircleDia(oCavData.GetCircleDia(i)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(i)) * Math.PI / 180))
            End If
        End If
    End Function

    ''' <summary>
    ''' Starts from the net name of port 0 of oCavityStruct. Cav1NetName overrides it when set;
    ''' otherwise Cav2NetName does.
    ''' </summary>
    Private Sub SetPublicData()
        NewCavityNetname = GetNetNameBPort(oCavityStruct, 0)
        If Cav1NetName <> "" Then NewCavityNetname = Cav1NetName Else If Cav2NetName <> "" Then NewCavityNetname = Cav2NetName
        ' Nothing is copied when the chosen name is empty. Each connected cavity gets the name and
        ' the port number parsed from its combo text, so that text must be numeric.
        If NewCavityNetname <> "" Then
            If bCav1Con = True Then
                Cavity1NetName = NewCavityNetname
                Cavity1PortNum = Int(ComboConnectingCavity1Port.Text)
            End If
            If bCav2Con = True Then
                Cavity2NetName = NewCavityNetname
                Cavity2PortNum = Int(ComboConnectingCavity2Port.Text)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Setting IsFirstTime makes the next optQD check rerun the connecting-cavity update. The QD
    ''' and wall option buttons are cleared so the user must pick again for the new port.
    ''' </summary>
    Private Sub ComboConnectingCavity1Port_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboConnectingCavity1Port.SelectedIndexChanged
        IsFirstTime = True
        UpdateForConnectingCavity(False, True)
        optQD.Checked = False
        UpdateManipulatorPosition(False)
        optWithSide.Checked = False
        optWithTip.Checked = False
    End Sub

    ''' <summary>
    ''' Clears UpdateForCavity1 before the update, but leaves IsFirstTime unchanged.
    ''' </summary>
    Private Sub ComboConnectingCavity2Port_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboConnectingCavity2Port.SelectedIndexChanged
        UpdateForCavity1 = False
        UpdateForConnectingCavity(False, True)
        UpdateManipulatorPosition(False)
        optQD.Checked = False
    End Sub
 
    Private Function UncheckControl()
        chkSlectface.CheckState = System.Windows.Forms.CheckState.Unchecked
        chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
    End Function

    ''' <summary>
    ''' This routine has no Handles clause, so it resets the OK/Cancel flags only when called
    ''' explicitly.
    ''' </summary>
    Private Sub frmSpecifyLocation_Activated()
        IsOK = False
        isCancel = False

    End Sub
    'UPGRADE_WARNING: Event optCC.CheckedChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'

    Private Sub optCC_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCC.CheckedChanged
        ' CheckedChanged fires on both check and uncheck, so only the checked case does work. At
        ' least one port must be chosen first.
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optCC)
        If CBool(eventSender.Checked) Then
            If ComboConnectingCavity1Port.Text <> "" Or ComboConnectingCavity2Port.Text <> "" Then
                ' Clearing IsFirstTime stops a later optQD check from rerunning the initial
                ' update. The QD flip box is cleared and disabled because it applies only to QD
                ' placement.
                IsFirstTime = False
                isCCClicked = True
                chkQdFlip.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkQdFlip.Enabled = False
                If cmdOK.Enabled = True Then cmdOK.Focus()
                UpdateForConnectingCavity(True, True)
                UpdateManipulatorPosition(False)
            End If
        End If
    End Sub
    Private Sub optQD_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optQD.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optQD)
        If CBool(eventSender.Checked) Then

            If ComboConnectingCavity1Port.Text <> "" Or ComboConnectingCavity2Port.Text <> "" Then
                isCCClicked = False
                If cmdOK.Enabled = True Then cmdOK.Focus()
                chkQdFlip.Enabled = True
                Dim oNewCavityPt As MathPoint
                Dim oSide As MathVector
                Dim PosPnt As MathPoint
                Dim SpecPt As MathPoint
                Dim SpecPos As Double
                Dim SpecEdge As Double

                If optQD.Checked Then
                    If IsFirstTime = True Then
                        UpdateForConnectingCavity(True, False)
                        IsFirstTime = False
                    End If

                    If Not ConnectingCavity1 Is Nothing Then
                        ' The cross product of the new cavity axis and the cavity 1 axis is
                        ' perpendicular to both. It gives the sideways direction for the offset.
                        oSide = oCavityAxis.Cross(oCav1Axis)
                        Dim cPtOnAxis As MathPoint
                        ' Ends of two segments: one runs dFinalDepth along the new cavity axis
                        ' from its centre, the other dCavity1Depth along the cavity 1 axis from
                        ' its centre. The intersection point SpecPt is then projected onto the
                        ' insertion face.
                        cPtOnAxis = CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))
                        Dim CommonPt As MathPoint
                        CommonPt = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2))
                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, cPtOnAxis, oCav1CPt, CommonPt, PosPnt, SpecPt, SpecPos, SpecEdge)
                        oNewCavityPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, SpecPt.ArrayData(0), SpecPt.ArrayData(1), SpecPt.ArrayData(2))

                        ' FlipDirect alternates on each QD check. One pass offsets the centre
                        ' point along +side; the next offsets the face point along −side. The
                        ' offset is the cavity 1 port radius less 0.0001, so diameter 0.01 gives
                        ' 0.0049, keeping the point just inside the port.
                        If FlipDirect = False Then
                            oNewCavityPt = CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + oSide.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001), oNewCavityCenterPt.ArrayData(1) + oSide.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001), oNewCavityCenterPt.ArrayData(2) + oSide.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001))
                            FlipDirect = True
                        Else
                            oNewCavityPt = CreatePoint(swMathUtil, oNewCavityPt.ArrayData(0) - oSide.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001), oNewCavityPt.ArrayData(1) - oSide.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001), oNewCavityPt.ArrayData(2) - oSide.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001))
                            FlipDirect = False
                        End If

                        ' Converts the point from model space into the chosen coordinate system by
                        ' applying the inverse of that system's transform.
                        oNewCavityPt = oNewCavityPt.MultiplyTransform(oCoordinateSystem.GetTransformation().Inverse)

                        ' IsUserModified is held False while the text boxes are filled in code.
                        ' Values are divided by UnitConverter and rounded to nDecimalLocation
                        ' places.
                        IsUserModified = False
                        txtXVal.Text = Math.Round(oNewCavityPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                        txtYVal.Text = Math.Round(oNewCavityPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                        IsUserModified = True

                        oSide = Nothing
                        oNewCavityPt = Nothing
                        PosPnt = Nothing
                        SpecPt = Nothing
                    End If
                End If
            End If
            ' Runs whenever optQD becomes checked, even if no port has been chosen.
            ChangeCavityLocation(False, False, False, False, True)
        End If
    End Sub

    Private Sub optWithSide_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithSide.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optWithSide)
        If CBool(eventSender.Checked) Then

            ' Side placement allows flipping, so the flip box is reset and enabled. Wall thickness
            ' is only recomputed when a wall-thickness cavity has been set.
            If optWithSide.Checked Then
                ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Unchecked
                ChkFlipSide.Enabled = True
                If cmdOK.Enabled = True Then cmdOK.Focus()
                If WallThickCavity Is Nothing = False Then 'Calculate and display the Wall Thickness
                    UpdateForWallThickness()
                End If
            End If

        End If
    End Sub

    'UPGRADE_WARNING: Event optWithTip.CheckedChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub optWithTip_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithTip.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optWithTip)
        If CBool(eventSender.Checked) Then

            ' Tip placement has no side to flip, so the flip box is disabled and cleared before
            ' the tip wall thickness is recomputed.
            If optWithTip.Checked Then
                ChkFlipSide.Enabled = False
                ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Unchecked
                If cmdOK.Enabled = True Then cmdOK.Focus()
                If WallThickCavity Is Nothing = False Then 'Calculate and display the Wall Thickness
                    UpdateForWallThicknessForTip()
                End If
            End If
        End If
    End Sub

End Class
