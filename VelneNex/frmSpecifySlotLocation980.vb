' Places a slot on a cavity in a SolidWorks part and ties it to a port of a connecting cavity. The
' slot's diameter, width and depth entries are checked against limits taken from the cavity's
' drill data and from the connecting cavity's selected port. A rejected entry is put back to the
' value stored in its text box's Tag. Cavity and slot previews are rebuilt on each call after the
' previous graphics object is cleaned up. Axis tests on the two cavities choose a 0 or 90 degree
' slot orientation and which location controls stay enabled. Positions dragged in the model flow
' back into the X/Y fields and the cavity location.
Imports VestLocalization
Imports VESTCavityGraphics980
Imports VESTCavityStructure980
Imports VESTReadCavityData980
Imports System.Runtime.InteropServices
Imports System.Text
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

    'for the edit mode

    Private Sub UpdateCavityNet(ByVal SlotNetName As String)

        ' Copies SlotNetName to the selected port of the connecting cavity and to the matching
        ' port of the cavity structure. When that port has no positive flow, it records the
        ' connecting port's flow and type.
        Dim oConCavReadData As VESTReadCavityData980.Extensions.classes.CavityData
        oConCavReadData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oConnectingCavity, oPartDoc, LengthUnit)

        Dim nConCavSelectedPort As Short
        ' CShort throws if the port combo text is empty or not numeric, so a port must already be
        ' chosen before this runs.
        nConCavSelectedPort = CShort(ComboConnectingCavity1Port.Text)
        If oConCavReadData.PrepareCavityForRead = True Then
            ' The comparison ignores case, but only the stored name is trimmed, so a SlotNetName
            ' with surrounding spaces is always written again.
            If oConCavReadData.GetPortNetName(nConCavSelectedPort).Trim.ToUpperInvariant <> SlotNetName.ToUpperInvariant Then
                oConCavReadData.SetPortNetName(nConCavSelectedPort, SlotNetName)
            End If
        End If

        ' DH and PORT cavities carry their net on port 1; every other type gets the net on its
        ' first zero-diameter port.
        If oCavityStruct.CavityType.ToUpperInvariant = "DH" Or oCavityStruct.CavityType.ToUpperInvariant = "PORT" Then
            If oCavityStruct.Port1NetName.Trim.ToUpperInvariant <> SlotNetName.ToUpperInvariant Then
                oCavityStruct.Port1NetName = SlotNetName
                NewCavityNetname = SlotNetName

                ' An existing positive flow on the port is left alone; only a port without flow
                ' inherits the connecting port's flow and type.
                If oConCavReadData IsNot Nothing And oCavityStruct.GetPortFlow(1) <= 0 Then
                    BottomPortFlowForChangeFace = oConCavReadData.GetPortFlow(nConCavSelectedPort)
                    BottomPortTypeForChangeface = oConCavReadData.GetPortType(nConCavSelectedPort)
                End If
            End If

        Else
            ' Only zero-diameter ports are candidates, and only the first one is considered. It is
            ' renamed if its name differs; if it already carries the name, nothing changes.
            For i As Short = 1 To 6
                If EvaluateToDouble(oCavityStruct.GetPortDiameter(i)) = 0 Then
                    If oCavityStruct.GetPortNetName(i).Trim.ToUpperInvariant <> SlotNetName.ToUpperInvariant Then
                        oCavityStruct.SetPortNetName(i, SlotNetName)
                        NewCavityNetname = SlotNetName

                        If oConCavReadData IsNot Nothing And oCavityStruct.GetPortFlow(i) <= 0 Then
                            BottomPortFlowForChangeFace = oConCavReadData.GetPortFlow(nConCavSelectedPort)
                            BottomPortTypeForChangeface = oConCavReadData.GetPortType(nConCavSelectedPort)
                        End If
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 or 90 degrees. It finds the first parent axis component (Z, then X, then Y) that
    ''' is non-zero after rounding to 4 decimals, then tests one paired component of the connecting
    ''' axis. Example: parent (0,0,1) with connecting (1,0,0) gives 90, and with connecting (0,1,0)
    ''' gives 0. If all parent components round to zero, no branch returns and the result is the
    ''' Double default 0.
    ''' </summary>
    Private Function GetRotationAngle(ByVal oParentCavAxis As SolidWorks.Interop.sldworks.MathVector, ByVal oConCavAxis As SolidWorks.Interop.sldworks.MathVector) As Double


        If Math.Round(oParentCavAxis.ArrayData(2), 4) <> 0 Then
            If Math.Round(oConCavAxis.ArrayData(0), 4) <> 0 Then
                Return 90
            Else
                Return 0
            End If
        ElseIf Math.Round(oParentCavAxis.ArrayData(0), 4) <> 0 Then
            If Math.Round(oConCavAxis.ArrayData(1), 4) <> 0 Then
                Return 0
            Else
                Return 90
            End If
        ElseIf Math.Round(oParentCavAxis.ArrayData(1), 4) <> 0 Then
            If Math.Round(oConCavAxis.ArrayData(2), 4) <> 0 Then
                Return 0
            Else
                Return 90
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Builds the cavity preview at oPointToInsert, then shifts it by (new center minus insert
    ''' point) so it shows at oNewCavityCenterPt. Example: insert (0.01,0,0) and center
    ''' (0.03,0.02,0) give a shift of (0.02,0.02,0).
    ''' </summary>
    Public Sub DrawCavityPreviewGraphics(ByVal oPointToInsert As MathPoint, ByVal oNewCavityCenterPt As MathPoint)


        If oGraphics IsNot Nothing Then oGraphics.CleanUP()
        oGraphics = Nothing
        oGraphics = New CreateGraphics(swApp, oPartDoc, LengthUnit)
        ' The structure is built from oCavity only once; later calls reuse it, so it is not
        ' rebuilt from the cavity until oCavityStruct is cleared.
        If oCavityStruct Is Nothing Then
            oCavityStruct = New VESTCavityStructure980.CCavityStructure()
            CopyCircleDataInStructure(oCavity, oCavityStruct, True)
            oCavityStruct.FPEnvelopeAngle = oCavity.GetFootprintRotationAngle
            If oCavity.IsFootPrint = True Then PopulateFPDataNew(swApp, oPartDoc, oCavity, oCavityStructColl, LengthUnit, True, False)
        End If
        ' The insertion face is read once and then reused by both preview methods.
        If oFaceToInsert Is Nothing Then
            oCavity.GetCavityFace2(oFaceToInsert)
        End If
        oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert, False, False)
        ' The three unit axes and scale 1 make this a pure translation, with no rotation or
        ' scaling.
        oGraphics.TransformGraphics(swMathUtil.ComposeTransform _
                                    (CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector _
                                      (swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oPointToInsert.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), _
-oPointToInsert.ArrayData(1) + _
oNewCavityCenterPt.ArrayData(1), -oPointToInsert.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1))
        oGraphics.showGraphics()
    End Sub

    Public Sub DrawSlotPreviewGraphics(ByVal oPointToInsert As MathPoint)

        Dim SlDepth As Double
        ' No slot preview is drawn unless diameter and width are positive and both the point and
        ' the cavity exist.
        If EvaluateToDouble(TxtSlDia.Text) <= 0 Then Exit Sub
        If EvaluateToDouble(TxtSlwidth.Text) <= 0 Then Exit Sub
        If oPointToInsert Is Nothing Then Exit Sub
        If oCavity Is Nothing Then Exit Sub

        If oFaceToInsert Is Nothing Then
            oCavity.GetCavityFace2(oFaceToInsert)
        End If

        SlDepth = EvaluateToDouble(TxtSlDepth.Text)
        ' A zero depth still needs visible geometry, so it is replaced by 0.01 in inches or 0.254
        ' otherwise, which is 0.01 inch expressed in millimetres.
        If SlDepth = 0 Then
            If LengthUnit = swLengthUnit_e.swINCHES Then
                SlDepth = 0.01
            Else
                SlDepth = 0.254
            End If
        End If

        ' Errors during cleanup are swallowed. The reference is cleared and the view redrawn in
        ' any case, so a failed cleanup does not stop the new preview.
        Try
            If oSlotGraphics IsNot Nothing Then oSlotGraphics.CleanUP()
        Catch ex As Exception
        Finally
            oSlotGraphics = Nothing
            partDoc.GraphicsRedraw2()
        End Try


        oSlotGraphics = New CreateGraphics(swApp, oPartDoc, LengthUnit)
        ' Option0 selects a 0 degree slot and any other choice 90. Diameter and width are passed
        ' as the raw text box strings.
        oSlotGraphics.CreateSlotGraphics(TxtSlDia.Text, SlDepth, TxtSlwidth.Text, IIf(Option0.Checked, 0, 90), _
                                         oCavity.AngleAlpha, oCavity.AngleBeta, oPointToInsert, oFaceToInsert, False)

    End Sub

    ''' <summary>
    ''' Exit Function on blank input leaves the result at its default, False. IsWidthTextBox is
    ''' False when called from ValidateSlotDia, where the caller resets the diameter box instead of
    ''' the width box.
    ''' </summary>
    Private Function ValidateSlotWidth(ByVal strSlotWidth As String, Optional ByVal IsWidthTextBox As Boolean = True) As Boolean

        If strSlotWidth.Trim = "" Then Exit Function

        Dim SlotWidthValue As Double
        SlotWidthValue = EvaluateToDouble(strSlotWidth)

        ' The sum is rounded to 6 decimals before comparing. Example: diameter 4 plus width 3
        ' gives 7, which exceeds a maximum drill diameter of 6, so the message shows and False is
        ' returned. Without cavityobj any width is accepted.
        If Not cavityobj Is Nothing Then
            'Slot Dia+Slot Width can't be more than the maximum drill diameter of the cavity.
            If Math.Round(EvaluateToDouble(TxtSlDia.Text) + SlotWidthValue, 6) > GetMaxDrillDia(oCavity) Then
                MsgBox(resManager.GetString("SumOfSlotDiameterAndSlotWidthCantBeGreaterThan") & _
                                " " & _
                                CStr(Math.Round(EvaluateToDouble((CStr(GetMaxDrillDia(oCavity)))), nDecimalDia)) & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                If IsWidthTextBox = True Then
                    TxtSlwidth.Text = TxtSlwidth.Tag
                End If
                ValidateSlotWidth = False
                Exit Function
            End If

        End If

        ValidateSlotWidth = True

    End Function

    ''' <summary>
    ''' Blank input returns False. With a connecting cavity and a chosen port, the diameter may not
    ''' exceed that port's diameter, and then the diameter plus the current width must pass the
    ''' width check.
    ''' </summary>
    Private Function ValidateSlotDia(ByVal SlotDia As String) As Boolean

        If SlotDia.Trim = "" Then Exit Function

        Dim SDiaValue As Double
        SDiaValue = EvaluateToDouble(SlotDia)

        If oConnectingCavity IsNot Nothing Then

            ' With no port chosen there is nothing to compare against, so the entry is accepted at
            ' once and the width check is skipped too.
            If ComboConnectingCavity1Port.Text.Trim = "" Then
                ValidateSlotDia = True
                Exit Function
            End If

            Dim nConCavSelectedPort As Short
            nConCavSelectedPort = CShort(ComboConnectingCavity1Port.Text)

            Dim oConCavReadData As VESTReadCavityData980.Extensions.classes.CavityData
            oConCavReadData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oConnectingCavity, partDoc, LengthUnit)


            If oConCavReadData.PrepareCavityForRead = True Then
                Dim ConCavPortDia As Double
                ConCavPortDia = EvaluateToDouble(oConCavReadData.GetPortDiameter(nConCavSelectedPort))
                If SDiaValue > ConCavPortDia Then ' if Slot Diameter is greater than the connecting cavity port diameter, give error message and reset textfield.
                    MsgBox(resManager.GetString("SlotDiameterCantBeGreaterThan") & _
                                    " " & ConCavPortDia & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                    TxtSlDia.Text = TxtSlDia.Tag
                    ' Returning here leaves the result False after the diameter box has been
                    ' reset.
                    Exit Function
                End If
            End If
        End If


        ' The numeric width is converted back to a string for the call. A failing sum resets the
        ' diameter box, not the width box, because the diameter is the value being changed.
        If ValidateSlotWidth(EvaluateToDouble(TxtSlwidth.Text), False) = False Then
            TxtSlDia.Text = TxtSlDia.Tag
            Exit Function
        End If


        ValidateSlotDia = True

    End Function

    ''' <summary>
    ''' Blank input returns False. Without cavityobj any depth is accepted; otherwise the minimum
    ''' depends on whether a connecting cavity exists.
    ''' </summary>
    Private Function ValidateSlotDepth(ByVal strSlotDepth As String) As Boolean

        If strSlotDepth.Trim = "" Then Exit Function

        Dim SlotDepthValue As Double
        SlotDepthValue = EvaluateToDouble(strSlotDepth)

        'check if slot depth is less than depth of connecting cavity
        If Not cavityobj Is Nothing Then
            'Edit Mode
            If oConnectingCavity IsNot Nothing Then
                ' In edit mode with a connecting cavity, the lower bound is the MinSlotDepth
                ' field, not one computed from the drill data.
                If SlotDepthValue < MinSlotDepth Then
                    MsgBox(resManager.GetString("SlotDepthCantBeLessThan") & _
                                " " & MinSlotDepth & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                    TxtSlDepth.Text = TxtSlDepth.Tag
                    Exit Function
                End If
            Else
                'Check for New Mode
                Dim nMinDepth As Double
                ' In new mode the minimum is the cavity's minimum drill depth, rounded to
                ' nDecimalDepth places.
                nMinDepth = Math.Round(GetCavityMinDrillDepth(oCavity, nDecimalDepth), nDecimalDepth)
                If SlotDepthValue < nMinDepth Then
                    MsgBox(resManager.GetString("SlotDepthCantBeLessThan") & _
                               " " & nMinDepth & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                    TxtSlDepth.Text = TxtSlDepth.Tag
                    Exit Function
                End If
            End If
        End If
        ValidateSlotDepth = True

    End Function


    ''' <summary>
    ''' Public entry point that returns GetMinDrillDepth unchanged.
    ''' </summary>
    Public Function GetCavityMinDrillDepth(ByVal CavityData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal precisionDepth As Short) As Double

        Dim nMinDepth As Double

        nMinDepth = GetMinDrillDepth(CavityData, precisionDepth)

        Return nMinDepth

    End Function

    Private Function GetMinDrillDepth(ByVal CavityData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal precisionDepth As Short) As Double

        'Determines minimum depth to which the cavity can be drilled.

        Dim nMinDepth As Double

        ' A cavity with a step 12 diameter uses the step 1/2 depth. For a sun cavity the offset
        ' distance, rounded to 6 decimals, is subtracted.
        If CavityData.Circle12Dia <> "" Then
            nMinDepth = GetMinStep12Depth(CavityData, precisionDepth)
            If CavityData.IsSunCavity = True Then
                Dim dblOffsetDistance As Double
                dblOffsetDistance = Math.Round(CDbl(CavityData.OffsetDistance), 6)
                nMinDepth = nMinDepth - dblOffsetDistance
            End If
        ElseIf CavityData.Circle0Dia <> "" And CavityData.Circle1Dia = "" Then
            nMinDepth = 0
        Else
            ' Any other combination leaves the function with the default result 0.
            Exit Function
        End If

        nMinDepth = Math.Round(nMinDepth, 5)

        Return nMinDepth

    End Function

    Private Function GetMinStep12Depth(ByVal cavity As VESTReadCavityData980.Extensions.classes.CavityData, ByVal precisionDepth As Short) As Double

        'Determines minimum depth to which the cavity should be drilled to creat a 
        'step cavity with just center step.
        'Only take step 1 and step 2 information

        Dim rngStepCount As Integer
        Dim dblDrilldepth As Double

        ' NumberOfSteps minus 2 selects the circle above the drill step. When it is 0, circle 0 is
        ' used alone. When it is positive, that circle's depth is added to circle 0's depth. A
        ' negative count leaves the depth at 0.
        rngStepCount = CInt(cavity.NumberOfSteps - 2)


        If rngStepCount = 0 Then
            dblDrilldepth = EvaluateToDouble(cavity.Circle0Depth) + _
                GetConeDepth(cavity.Circle12Dia, cavity.Circle0Dia, CDbl(cavity.Circle0Angle), precisionDepth)
        ElseIf rngStepCount > 0 Then

            dblDrilldepth = CDbl(cavity.GetCircleDepth(CShort(rngStepCount))) + _
                EvaluateToDouble(cavity.Circle0Depth) + _
                GetConeDepth(cavity.Circle12Dia, cavity.GetCircleDia(CShort(rngStepCount)), CDbl(cavity.GetCircleAngle(CShort(rngStepCount))), precisionDepth)
        End If

        Return Math.Round(dblDrilldepth, 4)

    End Function

    Private Function GetConeDepth(ByVal CDrillDia As String, ByVal CDiaAboveDrill As String, _
        ByVal AngleAboveDrill As Double, ByVal precisionDepth As Short) As Double
        Dim db_HoleWallDepth As Double
        Dim DrillDiaRadius, DiaAboveDrillRadius, AngleAbvDrilRAD As Double

        DrillDiaRadius = EvaluateToDouble(CDrillDia) / 2
        DiaAboveDrillRadius = EvaluateToDouble(CDiaAboveDrill) / 2
        ' Converts degrees to radians for Math.Sin and Math.Cos.
        AngleAbvDrilRAD = (2 * 3.14159265358979 / 360) * AngleAboveDrill

        ' By operator precedence this is (radius difference / sin) * cos, that is, the radius
        ' difference times the cotangent of the angle. Example: drill diameter 4, upper diameter 6
        ' and 45 degrees give 1 / 0.7071 * 0.7071 = 1.
        db_HoleWallDepth = (DiaAboveDrillRadius - DrillDiaRadius) / _
        Math.Sin(AngleAbvDrilRAD) * Math.Cos(AngleAbvDrilRAD)
        ' Adds one unit in the last decimal place of the precision: 0 adds 1, 1 adds 0.1, 2 adds
        ' 0.01, and any other value adds 0.001. The example above with precision 2 gives 1.01.
        If precisionDepth = 1 Then
            db_HoleWallDepth = db_HoleWallDepth + 0.1
        ElseIf precisionDepth = 0 Then
            db_HoleWallDepth = db_HoleWallDepth + 1
        ElseIf precisionDepth = 2 Then
            db_HoleWallDepth = db_HoleWallDepth + 0.01
        Else
            db_HoleWallDepth = db_HoleWallDepth + 0.001
        End If


        GetConeDepth = db_HoleWallDepth

    End Function

    Private Sub FreezeSlotMovement(ByVal oParentCavAxis As SolidWorks.Interop.sldworks.MathVector, ByVal oConCavAxis As SolidWorks.Interop.sldworks.MathVector)

        ' Follows the same branches as GetRotationAngle: where that returns 90 the X controls are
        ' locked, and where it returns 0 the Y controls are locked.
        Dim blnRestrictXDir As Boolean
        Dim blnRestrictYDir As Boolean

        ' As in GetRotationAngle, these components are rounded to 4 decimals before testing.
        ' If no branch matches, both directions stay enabled.
        If Math.Round(oParentCavAxis.ArrayData(2), 4) <> 0 Then
            If Math.Round(oConCavAxis.ArrayData(0), 4) <> 0 Then
                blnRestrictXDir = True
            Else
                blnRestrictYDir = True
            End If
        ElseIf Math.Round(oParentCavAxis.ArrayData(0), 4) <> 0 Then
            If Math.Round(oConCavAxis.ArrayData(1), 4) <> 0 Then
                blnRestrictYDir = True
            Else
                blnRestrictXDir = True
            End If
        ElseIf Math.Round(oParentCavAxis.ArrayData(1), 4) <> 0 Then
            If Math.Round(oConCavAxis.ArrayData(2), 4) <> 0 Then
                blnRestrictYDir = True
            Else
                blnRestrictXDir = True
            End If
        End If

        ' The scrollbar and its text box are always enabled or disabled together, so a locked
        ' direction cannot be changed from either control.
        If blnRestrictXDir = True Then
            scrX.Enabled = False
            txtXVal.Enabled = False
        Else
            scrX.Enabled = True
            txtXVal.Enabled = True
        End If

        If blnRestrictYDir = True Then
            scrY.Enabled = False
            txtYVal.Enabled = False
        Else
            scrY.Enabled = True
            txtYVal.Enabled = True
        End If

    End Sub

    Private Sub swDragHdlr_LocationUpdated(ByVal NewLocation As SolidWorks.Interop.sldworks.MathPoint) Handles swDragHdlr.LocationUpdated
        ' NewLocation is in model space
        partDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            ' The inverse of the coordinate system's transform turns the model-space point into
            ' that system's coordinates. X and Y are then shown in the display length unit,
            ' rounded to nDecimalLocation places.
            Dim LocationInWCS As MathPoint = NewLocation.IMultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

            ' Update the X & Y displayed location entries
            txtXVal.Text = Math.Round(oUtil.GetValueFromInternalUnit(LocationInWCS.ArrayData(0), LengthUnit), nDecimalLocation)
            txtYVal.Text = Math.Round(oUtil.GetValueFromInternalUnit(LocationInWCS.ArrayData(1), LengthUnit), nDecimalLocation)
            ' Lets pending UI messages, including those from the text changes, run before the
            ' cavity location is recomputed.
            Application.DoEvents()

            ' Change cavity location
            ChangeCavityLocation(False, False)

            ' Sync swDragHdlr's cavity center to Me
            Try
                ' Passes the updated center back to the drag handler so the next drag starts from
                ' it; a failure here is ignored.
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As Exception


            End Try


        Catch ex As Exception
            ' Do Nothing
        End Try

        ' Sits after the outer Try, so graphics updating is turned back on and the view redrawn
        ' even when an exception was swallowed.
        partDoc.ActiveView.EnableGraphicsUpdate = True
        partDoc.GraphicsRedraw2()
    End Sub

End Class
