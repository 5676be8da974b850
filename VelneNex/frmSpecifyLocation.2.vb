' Partial form code in which four check boxes act as one-shot buttons for moving a cavity being
' placed: each handler does its work when the box becomes checked and then unchecks it again.
' ChkFlipSide and chkQdFlip compute a new cavity position in model space from SolidWorks MathPoint
' and MathVector geometry, snap it to mdlInsertCavity.oFaceToInsert, express it in the
' oCoordinateSystem frame and write X and Y into txtXVal and txtYVal. chkRef1Direction and
' chkRef2Direction reverse one axis of oCoordinateSystem through FlipX or FlipY. Every path that
' moves the cavity ends by calling ChangeCavityLocation, and IsUserModified is cleared while the
' text boxes are written in code.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VESTCavityStructure980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions
Imports VESTManifold980
Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mirrors the new cavity to the far side of an existing side-feature cavity (WallThickCavity),
    ''' past its wall depth plus tip depth. Nothing moves unless optWithSide is selected,
    ''' WallThickCavity is set and PrepareCavityForRead succeeds.
    ''' </summary>
    Private Sub ChkFlipSide_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles ChkFlipSide.CheckStateChanged

        ' Focus goes to OK before anything else, but only while OK is enabled.
        If cmdOK.Enabled = True Then
            cmdOK.Focus()
        End If

        ' Setting the box back to Unchecked at the end re-raises this event, and that second pass
        ' falls through this test, so the box behaves like a push button.
        If ChkFlipSide.CheckState = CheckState.Checked Then
            '----Raise Wall Thickness if side feature
            If optWithSide.Checked Then
                If WallThickCavity IsNot Nothing Then
                    Dim oReadCavData As New classes.CavityData(swApp, WallThickCavity, partDoc, LengthUnit)

                    If oReadCavData.PrepareCavityForRead Then
                        Dim oCavAxis As MathVector
                        Dim oCavPt As MathPoint
                        Dim dWall As Double

                        oReadCavData.CavityAxis(oCavAxis)
                        oReadCavData.CavityCenterModelCord(oCavPt)
                        ' Circle 12's depth is used when circle 12 has a diameter entry; otherwise
                        ' circle 0's depth is used. The result is scaled by UnitConverter into
                        ' model units.
                        If oReadCavData.GetCircleDia(12) <> "" Then
                            dWall = oUtil.EvaluateCircleDia(oReadCavData.GetCircleDepth(12)) * UnitConverter
                        Else
                            dWall = oUtil.EvaluateCircleDia(oReadCavData.GetCircleDepth(0)) * UnitConverter
                        End If

                        Dim dCavTipDepth As Double
                        dCavTipDepth = GetCavTipDepth(oReadCavData)


                        dWall = dWall + dCavTipDepth

                        Dim oPt As MathPoint, oPtEx As MathPoint
                        Dim oPt1, oPt2 As MathPoint
                        Dim dParam1, dParam2 As Double
                        ' oPt is the far end of the existing cavity's wall segment, dWall along
                        ' its axis from its centre point.
                        oPt = mdlUCS.CreatePoint(swMathUtil, oCavPt.ArrayData(0) + dWall * oCavAxis.ArrayData(0), _
                                     oCavPt.ArrayData(1) + dWall * oCavAxis.ArrayData(1), oCavPt.ArrayData(2) + dWall * oCavAxis.ArrayData(2))
                        ' Finds where the existing cavity's wall segment and the new cavity's axis
                        ' segment, dFinalDepth long from oNewCavityCenterPt, come closest; oPt1
                        ' and oPt2 receive those points.
                        EnumAndConst.GetIntersectionPoints(swMathUtil, oCavPt, oPt, oNewCavityCenterPt, _
                            mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                            oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                            oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oPt1, oPt2, dParam1, dParam2)

                        Dim oVectoFromFace As MathVector
                        ' Uses the intersection result only when both points came back; otherwise
                        ' the existing cavity's centre and the current new centre take their
                        ' place.
                        If Not oPt1 Is Nothing And Not oPt2 Is Nothing Then
                            oVectoFromFace = mdlUCS.CreateVector(swMathUtil, oPt1.ArrayData(0) - oPt2.ArrayData(0), _
                                                    oPt1.ArrayData(1) - oPt2.ArrayData(1), oPt1.ArrayData(2) - oPt2.ArrayData(2))
                            oVectoFromFace = oVectoFromFace.Normalise()
                        Else
                            oPt1 = oCavPt
                            oPt2 = oNewCavityCenterPt
                            oVectoFromFace = mdlUCS.CreateVector(swMathUtil, oPt1.ArrayData(0) - oPt2.ArrayData(0), _
                                                   oPt1.ArrayData(1) - oPt2.ArrayData(1), oPt1.ArrayData(2) - oPt2.ArrayData(2))
                            oVectoFromFace = oVectoFromFace.Normalise()
                        End If

                        Dim dDistance As Double
                        dDistance = EnumAndConst.GetDistanceBetweenPoints(oPt1, oPt2)
                        ' Goes twice the oPt2→oPt1 distance from oPt2, so oPt1 becomes the
                        ' midpoint and the cavity lands on its mirror position. For example, with
                        ' oPt2 at 0 and oPt1 at 5 along the direction, the new centre is at 10.
                        oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, oPt2.ArrayData(0) + 2 * dDistance * oVectoFromFace.ArrayData(0), _
                                    oPt2.ArrayData(1) + 2 * dDistance * oVectoFromFace.ArrayData(1), oPt2.ArrayData(2) + 2 * dDistance * oVectoFromFace.ArrayData(2))
                        ' The mirrored point is unlikely to lie on the insertion face, so it is
                        ' replaced by the nearest point on that face.
                        oNewCavityCenterPt = EnumAndConst.GetNearestPointOnFace(swMathUtil, mdlInsertCavity.oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                        ' The inverse transformation puts the point in oCoordinateSystem's frame,
                        ' so the text boxes show local X and Y rounded to nDecimalLocation places
                        ' in display units.
                        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                        IsUserModified = False
                        txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                        txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                        IsUserModified = True

                        ' Converted back to model coordinates, so oNewCavityCenterPt stays in
                        ' model space for later handlers.
                        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation())

                        ChangeCavityLocation(False, False, False, False, True)

                        oReadCavData = Nothing
                        oCavAxis = Nothing
                        oCavPt = Nothing
                        oPt = Nothing
                        oPtEx = Nothing
                        oVectoFromFace = Nothing
                        oPt1 = Nothing
                        oPt2 = Nothing
                    End If

                End If


            End If
            ChkFlipSide.CheckState = CheckState.Unchecked
        End If
    End Sub
    ''' <summary>
    ''' Moves the new cavity sideways across the axis of connecting cavity 1, alternating sides on
    ''' each use through FlipDirect. It runs only when either connecting-cavity port combo has text;
    ''' otherwise the box is simply unchecked.
    ''' </summary>
    Private Sub chkQdFlip_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkQdFlip.CheckStateChanged

        If cmdOK.Enabled = True Then
            cmdOK.Focus()
        End If

        '----Changed on 08.05.2019 for SW UP SPR-1242
        If ComboConnectingCavity1Port.Text <> "" Or ComboConnectingCavity2Port.Text <> "" Then
            If chkQdFlip.CheckState = CheckState.Checked Then
                If ConnectingCavity1 IsNot Nothing Then
                    Dim oAxis1CrossProduct As MathVector
                    ' The shift is along the cross product, normalised below. Its length is
                    ' (Cav1CavityDiaAtPort/2 − 0.0001) whatever the angle between the axes.
                    ' For example, diameter 0.01 gives 0.0049.
                    oAxis1CrossProduct = oCavityAxis.Cross(oCav1Axis)

                    Dim oPT1, oPT2 As MathPoint
                    Dim dParam1, dParam2 As Double
                    Dim oNewCavPtEx As MathPoint
                    ' Closest points between the new cavity's axis segment (dFinalDepth long) and
                    ' cavity 1's axis segment (dCavity1Depth long); only oPT2 is used below.
                    EnumAndConst.GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, _
                        mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                        oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                        oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCav1CPt, _
                        mdlUCS.CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), _
                        oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), oPT1, oPT2, dParam1, dParam2)

                    ' With no oPT2, the text boxes stay unchanged, but ChangeCavityLocation is
                    ' still called further down.
                    If oPT2 IsNot Nothing Then
                    oAxis1CrossProduct = oAxis1CrossProduct.Normalise()
                    ' Starts from the point on the insertion face nearest to oPT2, on cavity 1's
                    ' axis, before the sideways shift.
                    oNewCavPtEx = EnumAndConst.GetNearestPointOnFace(swMathUtil, mdlInsertCavity.oFaceToInsert, oPT2.ArrayData(0), oPT2.ArrayData(1), oPT2.ArrayData(2))

                    ' FlipDirect holds which side was used last: False shifts along the positive
                    ' cross product and sets it True, and the next use shifts the other way.
                    If Not FlipDirect Then
                        oNewCavPtEx = mdlUCS.CreatePoint(swMathUtil, oNewCavPtEx.ArrayData(0) + oAxis1CrossProduct.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001), _
                                                                oNewCavPtEx.ArrayData(1) + oAxis1CrossProduct.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001), _
                                                                oNewCavPtEx.ArrayData(2) + oAxis1CrossProduct.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001))
                        FlipDirect = True
                    Else
                        oNewCavPtEx = mdlUCS.CreatePoint(swMathUtil, oNewCavPtEx.ArrayData(0) - oAxis1CrossProduct.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001), _
                                                                      oNewCavPtEx.ArrayData(1) - oAxis1CrossProduct.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001), _
                                                                      oNewCavPtEx.ArrayData(2) - oAxis1CrossProduct.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001))
                        FlipDirect = False
                    End If

                    ' Only the text boxes get the new position here; oNewCavityCenterPt itself is
                    ' not reassigned in this handler.
                    oNewCavPtEx = oNewCavPtEx.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    IsUserModified = False
                    txtXVal.Text = Math.Round(oNewCavPtEx.ArrayData(0) / UnitConverter, nDecimalLocation)
                    txtYVal.Text = Math.Round(oNewCavPtEx.ArrayData(1) / UnitConverter, nDecimalLocation)
                    IsUserModified = True
                    End If
                    oAxis1CrossProduct = Nothing
                    oNewCavPtEx = Nothing
                    oPT1 = Nothing
                    oPT2 = Nothing

                End If

                ' Called whenever the box is checked with a port chosen, even when
                ' ConnectingCavity1 is Nothing.
                ChangeCavityLocation(False, False, False, False, True)

                chkQdFlip.CheckState = CheckState.Unchecked
            End If
        Else
            chkQdFlip.CheckState = CheckState.Unchecked     '--Changed on 08.05.2019 for SW UP SPR-1242
        End If
    End Sub

    ''' <summary>
    ''' The Tag picks which UCS axis is reversed; a Tag other than "X" or "Y" reverses nothing, and
    ''' the box is unchecked either way.
    ''' </summary>
    Private Sub chkRef2Direction_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkRef2Direction.CheckStateChanged
        If chkRef2Direction.CheckState = CheckState.Checked Then
            If chkRef2Direction.Tag = "X" Then
                FlipX()
            ElseIf chkRef2Direction.Tag = "Y" Then
                FlipY()
            End If
            chkRef2Direction.CheckState = CheckState.Unchecked
        End If
    End Sub

    Private Sub chkRef1Direction_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkRef1Direction.CheckStateChanged
        If chkRef1Direction.CheckState = CheckState.Checked Then
            If chkRef1Direction.Tag = "X" Then
                FlipX()
            ElseIf chkRef1Direction.Tag = "Y" Then
                FlipY()
            End If
            chkRef1Direction.CheckState = CheckState.Unchecked

        End If
    End Sub


    ''' <summary>
    ''' Reverses the X axis of oCoordinateSystem while keeping the X value typed in txtXVal.
    ''' </summary>
    Private Sub FlipX()
        ' Without this guard, the unary minus on non-numeric text would throw a conversion error;
        ' with it, such text leaves the axis unflipped.
        If IsNumeric(txtXVal.Text) = True Then
            IsUserModified = False

            ' Negating twice, around the axis change, brings the value back to its starting number
            ' (5 → -5 → 5), now measured along the reversed axis.
            txtXVal.Text = -txtXVal.Text

            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -oCoordinateSystem.XAxis.ArrayData(0), _
            -oCoordinateSystem.XAxis.ArrayData(1), -oCoordinateSystem.XAxis.ArrayData(2))
            oCoordinateSystem.showTriad()

            txtXVal.Text = -txtXVal.Text
            ' The second argument here is True, unlike the flip-side and QD-flip handlers, which
            ' pass all False apart from the last.
            ChangeCavityLocation(False, True, False, False, True)

            IsUserModified = True
        End If
    End Sub

    ''' <summary>
    ''' Same steps as FlipX, applied to txtYVal and the Y axis of oCoordinateSystem.
    ''' </summary>
    Private Sub FlipY()
        If IsNumeric(txtYVal.Text) = True Then
            IsUserModified = False

            txtYVal.Text = -txtYVal.Text

            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, -oCoordinateSystem.YAxis.ArrayData(0), _
                                        -oCoordinateSystem.YAxis.ArrayData(1), -oCoordinateSystem.YAxis.ArrayData(2))
            oCoordinateSystem.showTriad()

            txtYVal.Text = -txtYVal.Text
            ChangeCavityLocation(False, True, False, False, True)

            IsUserModified = True
        End If
    End Sub


End Class
