' Repositions a cavity being connected so that a chosen wall thickness remains between it and
' another cavity, fills the port lists for the two cavities to be connected, and supplies depth
' helpers for that geometry. UpdateForWallThickness reads the wall-thickness cavity and finds two
' points between its axis and the path of the cavity being placed. It then moves that cavity's
' center the wall thickness plus both half-diameters away, projects it onto oFaceForCavity, writes
' local X and Y to the text boxes and calls ChangeCavityLocation. It relies on form state set
' elsewhere: oNewCavityCenterPt, oCavityAxis, dFinalDepth, oCoordSystem, oCavDataConnCavity and
' UnitConverter. PopulatePortNumberList works on ConnectingCavity1 or ConnectingCavity2 according
' to IsCavity1, and the depth helpers read the last filled circle row of a cavity's data.
Imports SolidWorks.Interop.sldworks
Imports VestLocalization
Imports VESTAssyEnvelope980.Extensions
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.classes
Imports VESTColorCavity980
Imports System.Math
Imports SolidWorks.Interop.swconst
Partial Class frmConnectCavities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recomputes the placed cavity's center from the thickness box; it does nothing while
    ''' WallThickCavity has not been chosen.
    ''' </summary>
    Private Sub UpdateForWallThickness()

        If Not WallThickCavity Is Nothing Then
            Dim dWallThickness As Double
            Dim oCurrentCav As CavityData
            ' An empty box counts as a wall thickness of zero. Text that is no number is refused
            ' with a message; any other text is converted and multiplied by UnitConverter into
            ' model units.
            If txtWallThickness.Text = "" Then
                dWallThickness = 0
            ElseIf Not IsNumeric(txtWallThickness.Text) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
                Exit Sub
            Else
                dWallThickness = CDbl(txtWallThickness.Text) * UnitConverter
            End If

            oCurrentCav = New CavityData(swApp, WallThickCavity, partDoc, LengthUnit)

            ' Cavity properties are read only after PrepareCavityForRead succeeds; if it fails,
            ' the sub ends without a message and the position is left unchanged.
            If oCurrentCav.PrepareCavityForRead Then
                ' The type is trimmed and upper-cased before comparison, so stored values with
                ' stray spaces or lower case are still rejected.
                If UCaseN(Trim(oCurrentCav.CavityType)) = "SLOT" Or UCaseN(Trim(oCurrentCav.CavityType)) = "ORING" Or UCaseN(Trim(oCurrentCav.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingGroovesAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                Else
                    Dim oWallThickCavAxis As MathVector
                    If oCurrentCav.CavityAxis(oWallThickCavAxis) Then
                    End If
                    Dim WallThickCavCenter As MathPoint
                    If oCurrentCav.CavityCenterModelCord(WallThickCavCenter) Then
                    End If
                    Dim dOffsetDistance As Double
                    ' The second point on the wall-thickness cavity's axis lies the drill depth
                    ' plus the tip depth from its center, so the segment spans the whole hole
                    ' including the drill point.
                    dOffsetDistance = oUtil.EvaluateCircleDia(oCurrentCav.GetDrillDepth) * UnitConverter ' To meter
                    Dim dTipDepth As Double
                    dTipDepth = GetCavTipDepth(oCurrentCav)
                    dOffsetDistance = dOffsetDistance + dTipDepth

                    Dim oNewCavCenter As MathPoint
                    oNewCavCenter = CreatePoint(swMathUtil, WallThickCavCenter.ArrayData(0) + dOffsetDistance * oWallThickCavAxis.ArrayData(0), _
                                            WallThickCavCenter.ArrayData(1) + dOffsetDistance * oWallThickCavAxis.ArrayData(1), _
                                            WallThickCavCenter.ArrayData(2) + dOffsetDistance * oWallThickCavAxis.ArrayData(2))
                    Dim IntersectPt1 As MathPoint
                    Dim IntersectPt2 As MathPoint
                    Dim dCavDiaV360 As Double
                    Dim dCavDiaC1 As Double
                    Dim dOffsetVal As Double
                    Dim dOffsetMovVector As MathVector
                    Dim dMoveDist As Double
                    ' GetIntersectionPoints gets two segments: the wall-thickness cavity from its
                    ' center to oNewCavCenter, and the placed cavity from its current center to a
                    ' point dFinalDepth along oCavityAxis. It fills IntersectPt1 and IntersectPt2
                    ' and the two diameter outputs.
                    GetIntersectionPoints(swMathUtil, WallThickCavCenter, oNewCavCenter, oNewCavityCenterPt, _
                                          CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                                            oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                                            oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), _
                                          IntersectPt1, IntersectPt2, dCavDiaV360, dCavDiaC1)
                    ' Each distance is measured from a cavity's own center to its point and
                    ' divided by UnitConverter before GetCavDiaAtDistance is called. The diameters
                    ' from that call replace the ones GetIntersectionPoints returned.
                    dOffsetVal = GetDistanceBetweenPoints(IntersectPt1, WallThickCavCenter)
                    dOffsetVal = Round(dOffsetVal / UnitConverter, 4)
                    dCavDiaV360 = GetCavDiaAtDistance(oCurrentCav, dOffsetVal, True)

                    dOffsetVal = GetDistanceBetweenPoints(IntersectPt2, oNewCavityCenterPt)
                    dOffsetVal = Round(dOffsetVal / UnitConverter, 4)
                    dCavDiaC1 = GetCavDiaAtDistance(oCavDataConnCavity, dOffsetVal, True)

                    ' Both points must exist to take the direction between them; otherwise the two
                    ' cavity centers serve as the end points.
                    If Not IntersectPt1 Is Nothing And Not IntersectPt2 Is Nothing Then
                        dMoveDist = (GetDistanceBetweenPoints(IntersectPt1, IntersectPt2) - (((dCavDiaV360 + dCavDiaC1) * UnitConverter) / 2))
                        dOffsetMovVector = CreateVector(swMathUtil, IntersectPt2.ArrayData(0) - IntersectPt1.ArrayData(0), IntersectPt2.ArrayData(1) - IntersectPt1.ArrayData(1), IntersectPt2.ArrayData(2) - IntersectPt1.ArrayData(2))
                        dOffsetMovVector = dOffsetMovVector.Normalise
                    Else
                        IntersectPt1 = WallThickCavCenter
                        IntersectPt2 = oNewCavityCenterPt
                        dMoveDist = (GetDistanceBetweenPoints(IntersectPt1, IntersectPt2) - (((dCavDiaV360 + dCavDiaC1) * UnitConverter) / 2))
                        dOffsetMovVector = CreateVector(swMathUtil, IntersectPt2.ArrayData(0) - IntersectPt1.ArrayData(0), IntersectPt2.ArrayData(1) - IntersectPt1.ArrayData(1), IntersectPt2.ArrayData(2) - IntersectPt1.ArrayData(2))
                        dOffsetMovVector = dOffsetMovVector.Normalise
                    End If

                    ' When the two points coincide (the axes cross), the direction between them
                    ' is only rounding noise. The cross product of the two axes then gives a
                    ' direction perpendicular to both.
                    If IsTendsToZero(GetDistanceBetweenPoints(IntersectPt1, IntersectPt2)) Then
                        dOffsetMovVector = oWallThickCavAxis.Cross(oCavityAxis)
                    End If
                    ' This replaces the earlier dMoveDist, so only the direction from the branch
                    ' above is used. With a wall of 2 and diameters of 10 and 6, the center moves
                    ' 2 + (10 + 6) / 2 = 10 from IntersectPt1 (scaled by UnitConverter), leaving 2
                    ' of material between the hole walls.
                    dMoveDist = dWallThickness + ((dCavDiaV360 + dCavDiaC1) * UnitConverter) / 2
                    oNewCavityCenterPt = CreatePoint(swMathUtil, IntersectPt1.ArrayData(0) + dMoveDist * dOffsetMovVector.ArrayData(0), IntersectPt1.ArrayData(1) + dMoveDist * dOffsetMovVector.ArrayData(1), IntersectPt1.ArrayData(2) + dMoveDist * dOffsetMovVector.ArrayData(2))
                    ' The moved point is snapped back to oFaceForCavity, so the new center stays
                    ' on the face the cavity is placed on.
                    oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))

                    ' The point is taken into oCoordSystem's local frame only to show X and Y,
                    ' which are divided by UnitConverter and rounded to nDecimalLocation places.
                    ' IsUserModified is False while the boxes are written, so any code that reads
                    ' the flag sees these writes as not typed by the user.
                    oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse())
                    IsUserModified = False
                    txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                    txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                    IsUserModified = True

                    ' The forward transform puts the point back into model coordinates before
                    ' ChangeCavityLocation uses it.
                    oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)
                    ChangeCavityLocation(False, False, True)
                    ' When oCav1Axis and the wall-thickness axis are parallel, the flip-side check
                    ' box is disabled; nothing here enables it again.
                    If AreCavitiesParallel(oCav1Axis, oWallThickCavAxis) Then
                        ChkFlipSide.Enabled = False
                    End If
                    oWallThickCavAxis = Nothing
                    WallThickCavCenter = Nothing
                    oNewCavCenter = Nothing
                    dOffsetMovVector = Nothing
                    IntersectPt1 = Nothing
                    IntersectPt2 = Nothing
                End If
            End If
            oCurrentCav = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the cavity's depth to the end of its last defined circle row, scaled by
    ''' UnitConverter and rounded to 5 decimals.
    ''' </summary>
    Private Function GetCavTotalDepth(ByRef oCavData As CavityData) As Double
        Dim lCount As Integer
        Dim nMaxDeptholeNumber As Integer
        ' Rows 0 to 12 are scanned and the last one with a depth wins; if none has a depth, row 0
        ' is used.
        For lCount = 0 To 12
            If oCavData.GetCircleDepth(CType(lCount, Short)) <> "" Then
                nMaxDeptholeNumber = lCount
            End If
        Next lCount
        Dim dCavTotalDepth As Double
        Dim dCavAngle As Double
        Dim dCavRadius As Double
        dCavTotalDepth = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(CType(nMaxDeptholeNumber, Short)))
        dCavAngle = MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(CType(nMaxDeptholeNumber, Short)))
        dCavRadius = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(CType(nMaxDeptholeNumber, Short))) / 2
        ' The tip adds radius times the cosine of the row angle, with degrees turned into radians.
        ' For example, depth 20, diameter 10 and angle 60 give 20 + 5 × 0.5 = 22.5.
        dCavTotalDepth = dCavTotalDepth + (dCavRadius * Cos(dCavAngle * 0.017453292519943278))

        ' Circle0Depth is added only when the deepest row is 1 to 11, not row 0 or row 12.
        If nMaxDeptholeNumber <> 0 And nMaxDeptholeNumber <> 12 Then
            dCavTotalDepth = dCavTotalDepth + oCavData.Circle0Depth
        End If
        GetCavTotalDepth = Math.Round(dCavTotalDepth * UnitConverter, 5)
    End Function
    'This function is used to list the port numbers of the selected Cavity in the combobox
    Private Sub PopulatePortNumberList(ByVal selectedFace As Face2)

        Dim nNoofPorts As Short
        Dim i As Short
        Dim conncav As CavityData
        Dim oColorCavity As Coloring
        Dim PortNo As Integer

        ' IsCavity1 chooses which cavity and which port combo this call fills; the two branches
        ' differ only in the message text and the unchecking of chkConnectingCavity2.
        If IsCavity1 Then
            conncav = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
            If conncav.PrepareCavityForRead Then
                ' Slots, O-ring grooves and undercuts end the sub with a message before the combo
                ' is cleared.
                If UCaseN(Trim(conncav.CavityType)) = "SLOT" Or UCaseN(Trim(conncav.CavityType)) = "ORING" Or UCaseN(Trim(conncav.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotWorkForSlotsOringsAndUndercut"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                ElseIf UCaseN(conncav.CavityType) = "BH" Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingBoltHolesLocatingPinsSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                ElseIf UCaseN(conncav.CavityType) = "LP" Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingLocatingPinHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                ElseIf MOrificePlug.evaluateCircleDia(conncav.AngleBeta) > 0 Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingAngleHoles"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                ElseIf Not ConnectingCavity2 Is Nothing Then
                    If ConnectingCavity1.Name = ConnectingCavity2.Name Then
                        MsgBox(resManager.GetString("SelectedCavityIsSameAsCavity") & "2. " & resManager.GetString("SelectADifferentCavity"), MsgBoxStyle.Information, "MDTools")
                        ComboConnectingCavity1Port.Items.Clear()
                        Exit Sub
                    End If
                End If
                ComboConnectingCavity1Port.Items.Clear()
                nNoofPorts = CType(conncav.NumberOfPorts, Short)
                ' A cavity with zero or one port gets a single entry "1", selected and disabled,
                ' so a port value always exists.
                If nNoofPorts = 0 Then
                    ComboConnectingCavity1Port.Items.Add(CStr(1))
                    ComboConnectingCavity1Port.SelectedIndex = 0
                    ComboConnectingCavity1Port.Enabled = False
                ElseIf nNoofPorts = 1 Then
                    ComboConnectingCavity1Port.Items.Add(CStr(1))
                    ComboConnectingCavity1Port.SelectedIndex = 0
                    ComboConnectingCavity1Port.Enabled = False
                Else
                    ComboConnectingCavity1Port.Enabled = True
                    For i = 1 To nNoofPorts
                        ComboConnectingCavity1Port.Items.Add(CStr(i))
                    Next i
                    ' With several ports, the port is read from the picked face when there is one.
                    ' If no port is found or no face was given, the list drops down for the user
                    ' to choose. Any exception from the lookup is caught and ignored, leaving the
                    ' list filled with no port chosen.
                    Try
                        If Not selectedFace Is Nothing Then
                            oColorCavity = New Coloring(swApp, partDoc, LengthUnit)
                            PortNo = oColorCavity.GetPortIndexFromFace(selectedFace, conncav)

                            If PortNo > 0 Then
                                ComboConnectingCavity1Port.Text = PortNo
                            Else
                                ComboConnectingCavity1Port.DroppedDown = True
                            End If
                        Else
                            ComboConnectingCavity1Port.DroppedDown = True
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If

        Else
            conncav = New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
            If conncav.PrepareCavityForRead Then
                If UCaseN(Trim(conncav.CavityType)) = "SLOT" Or UCaseN(Trim(conncav.CavityType)) = "ORING" Or UCaseN(Trim(conncav.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                ElseIf UCaseN(conncav.CavityType) = "BH" Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingBoltHolesLocatingPinsSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                ElseIf UCaseN(conncav.CavityType) = "LP" Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingLocatingPinHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                ElseIf MOrificePlug.evaluateCircleDia(conncav.AngleBeta) > 0 Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingAngleHoles"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                ElseIf Not ConnectingCavity1 Is Nothing Then
                    If ConnectingCavity1.Name = ConnectingCavity2.Name Then
                        MsgBox(resManager.GetString("SelectedCavityIsSameAsCavity") & resManager.GetString("A1") & ". " & resManager.GetString("SelectADifferentCavity"), MsgBoxStyle.Information, "MDTools")
                        ComboConnectingCavity2Port.Items.Clear()
                        Exit Sub
                    End If
                End If
                ComboConnectingCavity2Port.Items.Clear()
                nNoofPorts = CType(conncav.NumberOfPorts, Short)
                If nNoofPorts = 0 Then
                    ComboConnectingCavity2Port.Items.Add(CStr(1))
                    ComboConnectingCavity2Port.SelectedIndex = 0
                    ComboConnectingCavity2Port.Enabled = False
                ElseIf nNoofPorts = 1 Then
                    ComboConnectingCavity2Port.Items.Add(CStr(1))
                    ComboConnectingCavity2Port.SelectedIndex = 0
                    ComboConnectingCavity2Port.Enabled = False
                Else
                    For i = 1 To nNoofPorts
                        ComboConnectingCavity2Port.Items.Add(CStr(i))
                    Next i
                    ComboConnectingCavity2Port.Enabled = True
                    Try
                        If Not selectedFace Is Nothing Then
                            oColorCavity = New Coloring(swApp, partDoc, LengthUnit)
                            PortNo = oColorCavity.GetPortIndexFromFace(selectedFace, conncav)

                            If PortNo > 0 Then
                                ComboConnectingCavity2Port.Text = PortNo
                            Else
                                ComboConnectingCavity2Port.DroppedDown = True
                            End If
                        Else
                            ComboConnectingCavity2Port.DroppedDown = True
                        End If
                    Catch ex As Exception

                    End Try
                End If
                chkConnectingCavity2.CheckState = CheckState.Unchecked
            End If
        End If
        ' Clearing the model selection and pumping messages runs only when the sub has not ended
        ' early above.
        partDoc.ClearSelection2(True)
        Application.DoEvents()
        conncav = Nothing
    End Sub

    'This function is used to Calculate the offset depth of the cavity while connecting two cavities
    Public Shared Sub CalCulateOffsetDepth(ByRef OffsetComp As Double, ByRef offset As Double, ByRef d1 As Double, ByRef d2 As Double)
        Dim Large_Radius As Double
        Dim small_radius As Double
        If d1 >= d2 Then
            Large_Radius = d1 / 2
            small_radius = d2 / 2
        Else
            Large_Radius = d2 / 2
            small_radius = d1 / 2
        End If
        If (offset + small_radius) < Large_Radius Then
            OffsetComp = 0
        Else
            Dim h_temp As Double
            h_temp = ((d2 / 2) ^ 2) - ((offset - (d1 / 2)) ^ 2)
            OffsetComp = Sqrt(Abs(h_temp))
        End If
    End Sub
    ''' <summary>
    ''' A three-band form of CalCulateOffsetDepth: bounds diff = r2 - r1/4 and actdiff = r2 + r1/8
    ''' split the offsets. For r1 = 4 and r2 = 6 (diff 5, actdiff 6.5): offset 3 gives √(36 - 9) -
    ''' TipDepth ≈ 5.196 - TipDepth, offset 6 gives 1, and offset 7 gives √|36 - 9| ≈ 5.196.
    ''' </summary>
    Public Shared Sub CalCulateOffsetDepthEE(ByRef OffsetComp As Double, ByVal offset As Double, ByVal d1 As Double, ByVal d2 As Double, ByVal TipDepth As Double)
        Dim Large_Radius As Double
        Dim small_radius As Double
        If d1 >= d2 Then
            Large_Radius = d1 / 2
            small_radius = d2 / 2
        Else
            Large_Radius = d2 / 2
            small_radius = d1 / 2
        End If
        Dim r1 As Double
        r1 = d1 / 2
        Dim r2 As Double
        r2 = d2 / 2
        If (offset + small_radius) < Large_Radius Then
            OffsetComp = 0
        Else
            Dim diff As Double
            Dim actdiff As Double
            Dim actsum As Double
            diff = r2 - (r1 / 4)
            actdiff = r2 + (r1 / 8)
            ' Offset and bounds are rounded to 6 decimals before comparing, so floating noise at a
            ' band edge does not flip the chosen formula.
            If Round(offset, 6) <= Round(diff, 6) Then
                OffsetComp = Sqrt(Abs((r2 ^ 2) - (offset) ^ 2)) - TipDepth
                Exit Sub
            End If
            If Round(offset, 6) > Round(diff, 6) And Round(offset, 6) < Round(actdiff, 6) Then
                OffsetComp = r1 / 4
                Exit Sub
            End If
            If Round(offset, 6) >= Round(actdiff, 6) Then
                OffsetComp = Sqrt(Abs((r2 ^ 2) - (offset - r1) ^ 2))
                Exit Sub
            End If
            OffsetComp = 0
        End If
    End Sub

    ''' <summary>
    ''' Reads the same deepest circle row as GetCavTotalDepth and returns the height of its cone tip
    ''' in model units.
    ''' </summary>
    Private Function GetCavTipDepth(ByRef oCavData As CavityData) As Double
        Dim lCount As Integer
        Dim nMaxDeptholeNumber As Integer
        For lCount = 0 To 12
            If oCavData.GetCircleDepth(CType(lCount, Short)) <> "" Then
                nMaxDeptholeNumber = lCount
            End If
        Next lCount
        Dim dCavAngle As Double
        Dim dCavRadius As Double
        dCavAngle = MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(CType(nMaxDeptholeNumber, Short)))
        dCavRadius = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(CType(nMaxDeptholeNumber, Short))) / 2
        ' For a cone angle other than 0 or 90 the tip is radius / tan(angle). For example, radius
        ' 5 at 45 degrees gives 5. An angle of 0 counts as a tip of one radius and 90 as a flat
        ' bottom with no tip.
        If dCavAngle <> 0.0 And dCavAngle <> 90.0 Then
            GetCavTipDepth = dCavRadius / Tan(dCavAngle * 0.017453292519943278) * UnitConverter
        ElseIf dCavAngle = 0.0 Then
            GetCavTipDepth = dCavRadius * UnitConverter
        Else
            GetCavTipDepth = 0.0
        End If
    End Function
End Class
