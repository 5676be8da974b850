' Works out where a connecting drill hole between two cavity ports should sit and how wide it may
' be. It also recomputes the connecting cavity's depth, and optionally its preview, when the typed
' diameter changes. GetHoleDiaAndCenterpoint treats each port as an axis-aligned box around its 2D
' centre. It finds the overlap of the two boxes or the gap between them, and writes the chosen
' centre and possibly a narrowed diameter back through ByRef arguments. UpdateDepthAsPerDiaEE asks
' EEFunctions for a depth change against each selected connecting cavity, adds it to dFinalDepth,
' and can redraw the cavity shifted to oNewCavityCenterPt. Both lean on form-level state such as
' swMathUtil, oCavDataConnCavity, oCenterpoint and oNewCavityCenterPt.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks

Partial Class frmConnectCavities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Centerpoint and drillDia are both input and output. The incoming X and Y are the default
    ''' centre, Z is always forced to 0, and drillDia may be replaced by an overlap size. Each port
    ''' box has half-width XDisplacement and half-height YDisplacement around its 2D centre.
    ''' </summary>
    Private Sub GetHoleDiaAndCenterpoint(ByRef Centerpoint As MathPoint, ByRef drillDia As Double, ByRef oCav1PortCPoint2D As MathPoint, ByRef oCav2PortCPoint2D As MathPoint, ByRef Cav1XDisplacement As Double, ByRef Cav2XDisplacement As Double, ByRef Cav1YDisplacement As Double, ByRef Cav2YDisplacement As Double, ByRef Cav1isBottomPort As Boolean, ByRef Cav2isBottomPort As Boolean, ByRef Cav1Axis2D As MathVector, ByRef Cav2Axis2D As MathVector)
        Dim dRadius As Double = drillDia / 2
        Dim Cav1MinX, Cav1MaxX, Cav2MinX, Cav2MaxX, Cav1MinY, Cav1MaxY, Cav2MinY, Cav2MaxY, OverlapMinX, OverlapMaxX, OverlapMinY, OverlapMaxY As Double
        Dim bNoOverlap As Boolean
        Dim OverlapWidth, OverlapHeight, CavSize As Double
        Dim oTempPoint As MathPoint
        Dim dCenter(2) As Double
        dCenter(0) = Centerpoint.ArrayData(0)
        dCenter(1) = Centerpoint.ArrayData(1)
        dCenter(2) = 0
        ' The box logic runs only when both port points and both axes exist. With only one port
        ' point, that centre is used as it is. With neither, the incoming Centerpoint's X and Y
        ' are kept.
        If oCav1PortCPoint2D IsNot Nothing And oCav2PortCPoint2D IsNot Nothing And Cav1Axis2D IsNot Nothing And Cav2Axis2D IsNot Nothing Then
            Cav1MinX = oCav1PortCPoint2D.ArrayData(0) - Cav1XDisplacement
            Cav1MaxX = oCav1PortCPoint2D.ArrayData(0) + Cav1XDisplacement
            Cav2MinX = oCav2PortCPoint2D.ArrayData(0) - Cav2XDisplacement
            Cav2MaxX = oCav2PortCPoint2D.ArrayData(0) + Cav2XDisplacement
            Cav1MinY = oCav1PortCPoint2D.ArrayData(1) - Cav1YDisplacement
            Cav1MaxY = oCav1PortCPoint2D.ArrayData(1) + Cav1YDisplacement
            Cav2MinY = oCav2PortCPoint2D.ArrayData(1) - Cav2YDisplacement
            Cav2MaxY = oCav2PortCPoint2D.ArrayData(1) + Cav2YDisplacement
            ' A bottom port's box is stretched along its axis direction to the other box's far
            ' edge, so it can reach the other cavity. Only the first matching axis sign applies.
            ' Example: axis X > 0, Cav1 X 8..12 and Cav2 X 8..14 make Cav1MaxX 14.
            If Cav1isBottomPort Then
                If Cav1Axis2D.ArrayData(0) > 0 And Cav1MaxX < Cav2MaxX Then
                    Cav1MaxX = Cav2MaxX
                ElseIf Cav1Axis2D.ArrayData(0) < 0 And Cav1MinX > Cav2MinX Then
                    Cav1MinX = Cav2MinX
                ElseIf Cav1Axis2D.ArrayData(1) > 0 And Cav1MaxY < Cav2MaxY Then
                    Cav1MaxY = Cav2MaxY
                ElseIf Cav1Axis2D.ArrayData(1) < 0 And Cav1MinY > Cav2MinY Then
                    Cav1MinY = Cav2MinY
                End If
            End If
            ' Same stretch for cavity 2, measured against cavity 1's bounds as already stretched
            ' above.
            If Cav2isBottomPort Then
                If Cav2Axis2D.ArrayData(0) > 0 And Cav2MaxX < Cav1MaxX Then
                    Cav2MaxX = Cav1MaxX
                ElseIf Cav2Axis2D.ArrayData(0) < 0 And Cav2MinX > Cav1MinX Then
                    Cav2MinX = Cav1MinX
                ElseIf Cav2Axis2D.ArrayData(1) > 0 And Cav2MaxY < Cav1MaxY Then
                    Cav2MaxY = Cav1MaxY
                ElseIf Cav2Axis2D.ArrayData(1) < 0 And Cav2MinY > Cav1MinY Then
                    Cav2MinY = Cav1MinY
                End If
            End If
            ' The overlap starts at whichever minimum lies inside the other range. Example: Cav1 X
            ' 8..12 and Cav2 X 8..14 give OverlapMinX 8, and the maximum test below gives
            ' OverlapMaxX 12, a width of 4. If neither minimum is inside, the X ranges are
            ' disjoint.
            If Cav1MinX >= Cav2MinX And Cav1MinX <= Cav2MaxX Then
                OverlapMinX = Cav1MinX
            ElseIf Cav2MinX >= Cav1MinX And Cav2MinX <= Cav1MaxX Then
                OverlapMinX = Cav2MinX
            Else
                bNoOverlap = True
            End If
            If Not bNoOverlap Then
                ' For intersecting ranges the smaller maximum always lies inside the other range,
                ' so one branch is taken.
                If Cav1MaxX >= Cav2MinX And Cav1MaxX <= Cav2MaxX Then
                    OverlapMaxX = Cav1MaxX
                ElseIf Cav2MaxX >= Cav1MinX And Cav2MaxX <= Cav1MaxX Then
                    OverlapMaxX = Cav2MaxX
                End If
                ' Y is tested the same way, and a miss here also marks the boxes as not
                ' overlapping even though X overlapped.
                If Cav1MinY >= Cav2MinY And Cav1MinY <= Cav2MaxY Then
                    OverlapMinY = Cav1MinY
                ElseIf Cav2MinY >= Cav1MinY And Cav2MinY <= Cav1MaxY Then
                    OverlapMinY = Cav2MinY
                Else
                    bNoOverlap = True
                End If
                If Cav1MaxY >= Cav2MinY And Cav1MaxY <= Cav2MaxY Then
                    OverlapMaxY = Cav1MaxY
                ElseIf Cav2MaxY >= Cav1MinY And Cav2MaxY <= Cav1MaxY Then
                    OverlapMaxY = Cav2MaxY
                End If
            End If
            ' Without an overlap, the centre goes into the gap only when both axes share a zero
            ' component and the boxes overlap across the gap. Every other case falls back to
            ' cavity 1's port centre.
            If bNoOverlap Then
                OverlapMinX = Cav1MaxX
                OverlapMaxX = Cav2MinX
                OverlapMinY = Cav1MaxY
                OverlapMaxY = Cav2MinY
                ' Both axes have zero X, so the gap is measured in X between boxes whose Y ranges
                ' must overlap.
                If Cav1Axis2D.ArrayData(0) = 0 And Cav2Axis2D.ArrayData(0) = 0 Then
                    If Cav1MinY >= Cav2MinY And Cav1MinY <= Cav2MaxY Or Cav2MinY >= Cav1MinY And Cav2MinY <= Cav1MaxY Then
                        If Cav1MinY >= Cav2MinY And Cav1MinY <= Cav2MaxY Then
                            OverlapMinY = Cav1MinY
                        ElseIf Cav2MinY >= Cav1MinY And Cav2MinY <= Cav1MaxY Then
                            OverlapMinY = Cav2MinY
                        End If
                        If Cav1MaxY >= Cav2MinY And Cav1MaxY <= Cav2MaxY Then
                            OverlapMaxY = Cav1MaxY
                        ElseIf Cav2MaxY >= Cav1MinY And Cav2MaxY <= Cav1MaxY Then
                            OverlapMaxY = Cav2MaxY
                        End If
                        ' If cavity 1 ends before cavity 2 starts, the span is the gap. Otherwise
                        ' it runs from cavity 2's maximum to cavity 1's minimum.
                        If Cav1MaxX <= Cav2MinX Then
                            OverlapMinX = Cav1MaxX
                            OverlapMaxX = Cav2MinX
                        Else
                            OverlapMinX = Cav2MaxX
                            OverlapMaxX = Cav1MinX
                        End If
                        ' CavSize is cavity 1's X extent after any stretch.
                        OverlapWidth = OverlapMaxX - OverlapMinX
                        OverlapHeight = OverlapMaxY - OverlapMinY
                        CavSize = Math.Abs(Cav1MaxX - Cav1MinX)
                        ' Example: Cav1 X 0..2 and Cav2 X 5..7 give a gap 2..5, width 3, and
                        ' CavSize 2. The centre moves to X 3.5 only if 1 + 1.5 = 2.5 does not
                        ' exceed GetMaxOffset(2, drillDia).
                        If CavSize / 2 + OverlapWidth / 2 <= GetMaxOffset(CavSize, drillDia) Then
                            dCenter(0) = OverlapMinX + OverlapWidth / 2
                            dCenter(1) = OverlapMinY + OverlapHeight / 2
                        Else
                            dCenter(0) = oCav1PortCPoint2D.ArrayData(0)
                            dCenter(1) = oCav1PortCPoint2D.ArrayData(1)
                        End If
                    Else
                        dCenter(0) = oCav1PortCPoint2D.ArrayData(0)
                        dCenter(1) = oCav1PortCPoint2D.ArrayData(1)
                    End If
                ElseIf Cav1Axis2D.ArrayData(1) = 0 And Cav2Axis2D.ArrayData(1) = 0 Then
                    CavSize = Math.Abs(Cav1MaxY - Cav1MinY)
                    If Cav1MinX >= Cav2MinX And Cav1MinX <= Cav2MaxX Or Cav2MinX >= Cav1MinX And Cav2MinX <= Cav1MaxX Then
                        CavSize = Math.Abs(Cav1MaxY - Cav1MinY)
                        If Cav1MinX >= Cav2MinX And Cav1MinX <= Cav2MaxX Then
                            OverlapMinX = Cav1MinX
                        ElseIf Cav2MinX >= Cav1MinX And Cav2MinX <= Cav1MaxX Then
                            OverlapMinX = Cav2MinX
                        End If
                        If Cav1MaxX >= Cav2MinX And Cav1MaxX <= Cav2MaxX Then
                            OverlapMaxX = Cav1MaxX
                        ElseIf Cav2MaxX >= Cav1MinX And Cav2MaxX <= Cav1MaxX Then
                            OverlapMaxX = Cav2MaxX
                        End If
                        ' If cavity 1's box lies below cavity 2's, the gap runs from Cav1MaxY up
                        ' to Cav2MinY. Otherwise it runs from Cav2MaxY up to Cav1MinY.
                        If Cav1MaxY <= Cav2MinY Then
                            OverlapMinY = Cav1MaxY
                            OverlapMaxY = Cav2MinY
                        Else
                            OverlapMinY = Cav2MaxY
                            OverlapMaxY = Cav1MinY
                        End If
                        OverlapWidth = OverlapMaxX - OverlapMinX
                        OverlapHeight = OverlapMaxY - OverlapMinY
                        ' When the offset test on cavity 1's Y extent and the gap height passes,
                        ' the centre ends at the middle of the shared X range and the middle of
                        ' the gap.
                        If CavSize / 2 + OverlapHeight / 2 <= GetMaxOffset(CavSize, drillDia) Then
                            dCenter(0) = OverlapMinX + OverlapWidth / 2
                            If Math.Abs(Cav1MaxY - Cav1MinY) < Math.Abs(Cav2MinY - Cav2MaxY) Then
                                dCenter(1) = OverlapMaxY + (OverlapMinY - OverlapMaxY) / 2
                            Else
                                dCenter(1) = OverlapMinY + OverlapHeight / 2
                            End If
                            dCenter(1) = OverlapMinY + OverlapHeight / 2
                        Else
                            dCenter(0) = oCav1PortCPoint2D.ArrayData(0)
                            dCenter(1) = oCav1PortCPoint2D.ArrayData(1)
                        End If
                    Else
                        dCenter(0) = oCav1PortCPoint2D.ArrayData(0)
                        dCenter(1) = oCav1PortCPoint2D.ArrayData(1)
                    End If
                Else
                    ' Axes sharing no zero component, such as one along X and one along Y, are not
                    ' bridged, and cavity 1's port centre is used.
                    dCenter(0) = oCav1PortCPoint2D.ArrayData(0)
                    dCenter(1) = oCav1PortCPoint2D.ArrayData(1)
                End If
            Else
                ' With overlapping boxes the hole starts at the overlap's midpoint, and drillDia
                ' may shrink to fit it.
                OverlapWidth = OverlapMaxX - OverlapMinX
                OverlapHeight = OverlapMaxY - OverlapMinY
                ' When both ports are bottom ports, drillDia keeps the value passed in.
                If Cav1isBottomPort And Cav2isBottomPort Then
                Else
                    ' Y-directed ports take the overlap height as diameter and X-directed ports
                    ' take the width. For other axes the smaller side is taken, skipping a side of
                    ' 0.001 or less, and drillDia is kept if both are that small. Example: width 4
                    ' and height 1 give drillDia 1.
                    If Cav1Axis2D.ArrayData(0) = 0 And Cav2Axis2D.ArrayData(0) = 0 Then
                        drillDia = OverlapHeight
                    ElseIf Cav1Axis2D.ArrayData(1) = 0 And Cav2Axis2D.ArrayData(1) = 0 Then
                        drillDia = OverlapWidth
                    Else
                        If OverlapWidth > OverlapHeight And OverlapHeight > 0.001 Then
                            drillDia = OverlapHeight
                        ElseIf OverlapWidth > 0.001 Then
                            drillDia = OverlapWidth
                        End If
                    End If
                End If
                oTempPoint = mdlUCS.CreatePoint(swMathUtil, 0, 0, 0)
                dCenter(0) = OverlapMinX + OverlapWidth / 2
                dCenter(1) = OverlapMinY + OverlapHeight / 2
                ' A port's own coordinate is preferred over the midpoint when a hole of the new
                ' drillDia centred there stays inside the overlap. This is checked per axis, with
                ' cavity 1 first. Example: overlap X 8..12, drillDia 2, port X 10 spans 9..11, so
                ' X stays 10.
                If oCav1PortCPoint2D.ArrayData(0) + drillDia / 2 <= OverlapMaxX And oCav1PortCPoint2D.ArrayData(0) - drillDia / 2 >= OverlapMinX Then
                    dCenter(0) = oCav1PortCPoint2D.ArrayData(0)
                ElseIf oCav2PortCPoint2D.ArrayData(0) + drillDia / 2 <= OverlapMaxX And oCav2PortCPoint2D.ArrayData(0) - drillDia / 2 >= OverlapMinX Then
                    dCenter(0) = oCav2PortCPoint2D.ArrayData(0)
                End If
                If oCav1PortCPoint2D.ArrayData(1) + drillDia / 2 <= OverlapMaxY And oCav1PortCPoint2D.ArrayData(1) - drillDia / 2 >= OverlapMinY Then
                    dCenter(1) = oCav1PortCPoint2D.ArrayData(1)
                ElseIf oCav2PortCPoint2D.ArrayData(1) + drillDia / 2 <= OverlapMaxY And oCav2PortCPoint2D.ArrayData(1) - drillDia / 2 >= OverlapMinY Then
                    dCenter(1) = oCav2PortCPoint2D.ArrayData(1)
                End If
            End If
        ElseIf oCav1PortCPoint2D IsNot Nothing Then
            dCenter(0) = oCav1PortCPoint2D.ArrayData(0)
            dCenter(1) = oCav1PortCPoint2D.ArrayData(1)
        ElseIf oCav2PortCPoint2D IsNot Nothing Then
            dCenter(0) = oCav2PortCPoint2D.ArrayData(0)
            dCenter(1) = oCav2PortCPoint2D.ArrayData(1)
        End If
        ' The result is always handed back as a newly built point that replaces the caller's
        ' reference.
        Centerpoint = mdlUCS.CreatePoint(swMathUtil, dCenter(0), dCenter(1), dCenter(2))
    End Sub

    ''' <summary>
    ''' Runs only while the depth option is ticked and the diameter text evaluates above zero. A
    ''' fresh structure is filled from the connecting cavity, then given the typed diameter and the
    ''' new centre, so the depth change is measured for the proposed hole.
    ''' </summary>
    Private Sub UpdateDepthAsPerDiaEE(ByVal UpdateGraphics As Boolean)
        Dim oCavStruct As VESTCavityStructure980.CCavityStructure
        Dim dOrigDia, dOrigDepth As Double
        Dim oFPStructure As VESTCavityStructure980.CCavityStructure
        Dim oFPStructs As VESTCavityStructure980.CCavityStructs
        Dim oParentCavData As VESTReadCavityData980.Extensions.classes.CavityData
        Dim oParentCenterPt As MathPoint = Nothing
        If chkEEDepthOpt.Checked And MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) > 0 Then
            ' All three deltas are reset so values from an earlier call are not carried into this
            ' one.
            deltaDepthEE = 0
            deltaDepthEE1 = 0
            deltaDepthEE2 = 0
            oCavStruct = New VESTCavityStructure980.CCavityStructure()
            oCavDataConnCavity.CopyDataInStructure(oCavStruct, False)
            oCavStruct.SetDrillDia(CStr(MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text)))
            oCavStruct.SetCavityCenterModelCord(oNewCavityCenterPt)
            ' CalculateDepthWRT1 only swaps the order of the two queries. Each call overwrites
            ' deltaDepthEE, so the cavity queried last decides it: cavity 1 in this branch and
            ' cavity 2 in the other. The per-cavity deltas are passed separately.
            If CalculateDepthWRT1 Then
                If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then
                    Dim oCav2Data As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    ' The port number comes from the combo's text through CInt, so text that is
                    ' not numeric raises a conversion exception.
                    deltaDepthEE = EEFunctions.GetDeltaDepthForEE(oCavStruct, oCav2Data, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                    oCav2Data = Nothing
                End If
                If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then
                    Dim oCav1Data As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    deltaDepthEE = EEFunctions.GetDeltaDepthForEE(oCavStruct, oCav1Data, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                    oCav1Data = Nothing
                End If
            Else
                If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then
                    Dim oCav1Data As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    deltaDepthEE = EEFunctions.GetDeltaDepthForEE(oCavStruct, oCav1Data, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                    oCav1Data = Nothing
                End If
                If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then
                    Dim oCav2Data As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    deltaDepthEE = EEFunctions.GetDeltaDepthForEE(oCavStruct, oCav2Data, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                    oCav2Data = Nothing
                End If
            End If
            ' The delta is scaled by UnitConverter and added to dFinalDepth rather than assigned,
            ' so each call moves the depth again by the newest delta.
            dFinalDepth += deltaDepthEE * UnitConverter
            If UpdateGraphics Then
                ' The stored diameter and depth are saved before the trial diameter and depth are
                ' written in for drawing. The depth is converted from internal units to
                ' LengthUnit.
                dOrigDia = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDia())
                dOrigDepth = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDepth())
                oCavDataConnCavity.SetDrillDia(CStr(MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text)))
                oCavDataConnCavity.SetDrillDepth(CStr(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit)))
                ' The preview is rebuilt only when one already exists: the old one is cleaned up
                ' and a new CreateGraphics is built.
                If oGraphics IsNot Nothing Then
                    oGraphics.CleanUP()
                    oGraphics = Nothing
                    oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
                    oFPStructure = New VESTCavityStructure980.CCavityStructure()
                    ' A footprint whose CavityID differs from its FootPrintID is drawn from its
                    ' parent cavity's footprint data at the parent's centre. Otherwise the
                    ' cavity's own footprint data is used at oCenterpoint. Cavities that are not
                    ' footprints are drawn straight from oCavDataConnCavity.
                    If oCavDataConnCavity.IsFootPrint Then
                        oFPStructs = New VESTCavityStructure980.CCavityStructs()
                        If oCavDataConnCavity.CavityID <> oCavDataConnCavity.FootPrintID Then
                            oParentCavData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingParentCavity, partDoc, LengthUnit)
                            mdlInsertCavity.PopulateFPDataNew(swApp, partDoc, oParentCavData, oFPStructs, LengthUnit, False, False)
                            mdlCutOrCopyAndPasteCavity.CopyDataInStructureFromCavity(oParentCavData, oFPStructure, False, True)
                            oFPStructure.FPEnvelopeAngle = CStr(oParentCavData.GetFootprintRotationAngle())
                            oParentCavData.CavityCenterModelCord(oParentCenterPt)
                            oGraphics.CreateGraphicsFromData(Nothing, oFPStructure, oFPStructs, oParentCenterPt, oFaceForCavity, False, False)
                            oParentCavData = Nothing
                            oParentCenterPt = Nothing
                        Else
                            mdlInsertCavity.PopulateFPDataNew(swApp, partDoc, oCavDataConnCavity, oFPStructs, LengthUnit, False, False)
                            mdlCutOrCopyAndPasteCavity.CopyDataInStructureFromCavity(oCavDataConnCavity, oFPStructure, False, True)
                            oFPStructure.FPEnvelopeAngle = CStr(oCavDataConnCavity.GetFootprintRotationAngle())
                            oGraphics.CreateGraphicsFromData(Nothing, oFPStructure, oFPStructs, oCenterpoint, oFaceForCavity, False, False)
                        End If
                        oFPStructs = Nothing
                        oFPStructure = Nothing
                    Else
                        oGraphics.CreateGraphicsFromData(oCavDataConnCavity, Nothing, Nothing, Nothing, Nothing, False, False)
                    End If
                    ' Identity axes with scale 1 make this a pure translation by
                    ' oNewCavityCenterPt minus oCenterpoint. Example: oCenterpoint (0, 0, 0) and
                    ' new centre (0.01, 0.02, 0) shift the preview by 0.01 in X and 0.02 in Y.
                    oGraphics.TransformGraphics(swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1, 0, 0), mdlUCS.CreateVector(swMathUtil, 0, 1, 0), mdlUCS.CreateVector(swMathUtil, 0, 0, 1), mdlUCS.CreateVector(swMathUtil, -oCenterpoint.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), -oCenterpoint.ArrayData(1) + oNewCavityCenterPt.ArrayData(1), -oCenterpoint.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1))
                    oGraphics.showGraphics()
                End If
                ' Restoring after drawing leaves the form's cavity data with its earlier depth and
                ' diameter, written back as numeric strings of the values read through
                ' EvaluateCircleDia.
                oCavDataConnCavity.SetDrillDepth(CStr(dOrigDepth))
                oCavDataConnCavity.SetDrillDia(CStr(dOrigDia))
            End If
        End If
    End Sub

End Class
