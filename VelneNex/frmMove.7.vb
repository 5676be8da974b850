' Places a cavity on a selected face by linking two scroll bars with the X and Y distance text
' boxes, then moves the preview graphics to match. InitilizeScrolBars turns the tessellated face
' into local coordinates to get its bounds, sets the scroll ranges and loads the current text
' distances into the bars; it must run before changeCavityLocation, which depends on those ranges.
' One scroll step is a hundredth of an inch or a tenth of the other display unit. The shared bFlag
' is cleared while either method sets scroll values, so text is not rewritten from the bars during
' that time. Each text box's Tag holds the last accepted text.
Imports System.Math
Imports VelneNex.VESTDRC980
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VelneNex.VESTReadCavityData980.Extensions
Imports VelneNex.VESTReadCavityData980
Imports VelneNex.CommonFunctions.AssyUtils980



Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

    Private Sub InitilizeScrolBars()
        '************************************************************************************
        '** This sets the scroll bar ranges from the face and makes sure that the values ****
        '** for the scroll bars are within range. If values are out of range then the    ****
        '** range is re-adjusted                                                          ****
        '************************************************************************************
        bFlag = False
        ' The face triangles are moved into the local coordinate system by the inverse transform,
        ' so the bounds found next are local X, Y and Z extents rather than model-space ones.
        Dim oTessTriangles = oface.GetTessTriangles(True)
        Dim trans As MathTransform = oCoordSystem.GetTransformation().Inverse
        Dim oTransformedTessTriangles = TransformTesselations(oTessTriangles, trans)
        Dim faceMaxX As Double, faceMinX As Double, faceMaxY As Double, faceMinY As Double, maxZ As Double, minZ As Double
        ProcessTessTriangles(oTransformedTessTriangles, faceMaxX, faceMinX, faceMaxY, faceMinY, maxZ, minZ)
        oMinPointOnFace = mdlUCS.CreatePoint(swMathUtil, faceMinX, faceMinY, minZ)
        oMaxPointOnFace = mdlUCS.CreatePoint(swMathUtil, faceMaxX, faceMaxY, maxZ)
        Dim Facebox As Object = oface.GetBox
        Dim FaceSizeinMeter As Double = Abs(Facebox(0) - Facebox(3))
        ' Min and max are swapped when needed so that minX is never greater than maxX, both in
        ' internal units. The scroll Maximum gets LargeChange - 1 added because a scroll bar can
        ' only reach Maximum - LargeChange + 1. For example, a 2.5 in face edge gives 250, and
        ' with LargeChange 10 the Maximum is 259, so 250 is reachable.
        If oMinPointOnFace.ArrayData(0) > oMaxPointOnFace.ArrayData(0) Then
            minX = oMaxPointOnFace.ArrayData(0)
            maxX = oMinPointOnFace.ArrayData(0)
            If LengthUnit = swLengthUnit_e.swINCHES Then
                ScrX.Minimum = CInt(Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(0), LengthUnit) * 100))
                ScrX.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(0), LengthUnit) * 100) + ScrX.LargeChange - 1
            Else
                ScrX.Minimum = CInt(Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(0), LengthUnit) * 10))
                ScrX.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(0), LengthUnit) * 10) + ScrX.LargeChange - 1
            End If
        Else
            minX = oMinPointOnFace.ArrayData(0)
            maxX = oMaxPointOnFace.ArrayData(0)
            If LengthUnit = swLengthUnit_e.swINCHES Then
                ScrX.Minimum = CInt(Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(0), LengthUnit) * 100))
                ScrX.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(0), LengthUnit) * 100) + ScrX.LargeChange - 1
            Else
                ScrX.Minimum = CInt(Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(0), LengthUnit) * 10))
                ScrX.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(0), LengthUnit) * 10) + ScrX.LargeChange - 1
            End If
        End If
        ' Y follows the same ordering and range rule as X.
        If oMinPointOnFace.ArrayData(1) > oMaxPointOnFace.ArrayData(1) Then
            minY = oMaxPointOnFace.ArrayData(1)
            maxY = oMinPointOnFace.ArrayData(1)
            If LengthUnit = swLengthUnit_e.swINCHES Then
                ScrY.Minimum = CInt(Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(1), LengthUnit) * 100))
                ScrY.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(1), LengthUnit) * 100) + ScrY.LargeChange - 1
            Else
                ScrY.Minimum = CInt(Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(1), LengthUnit) * 10))
                ScrY.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(1), LengthUnit) * 10) + ScrY.LargeChange - 1
            End If
        Else
            minY = oMinPointOnFace.ArrayData(1)
            maxY = oMaxPointOnFace.ArrayData(1)
            If LengthUnit = swLengthUnit_e.swINCHES Then
                ScrY.Minimum = CInt(Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(1), LengthUnit) * 100))
                ScrY.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(1), LengthUnit) * 100) + ScrY.LargeChange - 1
            Else
                ScrY.Minimum = CInt(Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(1), LengthUnit) * 10))
                ScrY.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(1), LengthUnit) * 10) + ScrY.LargeChange - 1
            End If
        End If
        Dim i, j As Integer
        Dim val As Double
        ' The typed distances are converted to scroll steps, and empty text counts as 0. Fix
        ' truncates toward zero, so 1.237 in becomes 123.7 and then 123. j is taken after the If
        ' from the last val, which holds the Y value.
        If LengthUnit = swLengthUnit_e.swINCHES Then
            If Trim(txtDistX.Text) = "" Then
                val = 0
            Else
                val = CDbl(txtDistX.Text) * 100
            End If
            i = CInt(Fix(val))
            If Trim(txtDistY.Text) = "" Then
                val = 0
            Else
                val = CDbl(txtDistY.Text) * 100
            End If
        Else
            If Trim(txtDistX.Text) = "" Then
                val = 0
            Else
                val = CDbl(txtDistX.Text) * 10
            End If
            i = CInt(Fix(val))
            If Trim(txtDistY.Text) = "" Then
                val = 0
            Else
                val = CDbl(txtDistY.Text) * 10
            End If
        End If
        j = CInt(Fix(val))
        Try
            ' For extrusion features only, the range is widened when a typed value lies outside
            ' the face bounds. A value below Minimum moves Minimum and the stored min to 0. A
            ' value above the reachable max extends the range to a manifold dimension chosen by
            ' the face letter. Any exception here is swallowed, so the face-derived range stays as
            ' it was.
            If oface.GetFeature.GetTypeName().ToString().ToUpperInvariant = "Extrusion".ToUpperInvariant Then
                Dim maxExceededY As Boolean = j > (ScrY.Maximum - ScrY.LargeChange)
                Dim maxExceededX As Boolean = i > (ScrX.Maximum - ScrX.LargeChange)
                If j < ScrY.Minimum Then
                    ScrY.Minimum = 0
                    minY = 0
                ElseIf maxExceededY Then
                    Dim length As Double, width As Double, height As Double
                    ' GetManifoldSize's values are treated as display units here: inches are
                    ' multiplied by 0.0254 and other units divided by 1000 to give metres. For
                    ' example, a width of 3 in gives Maximum 300 + LargeChange - 1 and maxY
                    ' 0.0762.
                    oLayoutVariables.GetManifoldSize(swApp, partDoc, length, width, height)
                    If EnumAndConst.strFaceName = "A" Or EnumAndConst.strFaceName = "C" Then
                        If LengthUnit = swLengthUnit_e.swINCHES Then

                            ScrY.Maximum = (width * 100) + ScrY.LargeChange - 1
                            maxY = width * 0.0254
                        Else
                            ScrY.Maximum = (width * 10) + ScrY.LargeChange - 1
                            maxY = width / 1000
                        End If

                    ElseIf EnumAndConst.strFaceName = "B" Or EnumAndConst.strFaceName = "E" Or EnumAndConst.strFaceName = "D" Or EnumAndConst.strFaceName = "F" Then
                        If LengthUnit = swLengthUnit_e.swINCHES Then

                            ScrY.Maximum = (height * 100) + ScrY.LargeChange - 1
                            maxY = height * 0.0254
                        Else
                            ScrY.Maximum = (height * 10) + ScrY.LargeChange - 1
                            maxY = height / 1000
                        End If
                    End If
                End If
                ' X uses the same widening rule, but the faces that take the width and the faces
                ' that take the length differ from the Y case.
                If i < ScrX.Minimum Then
                    ScrX.Minimum = 0
                    minX = 0
                ElseIf maxExceededX Then
                    Dim length1 As Double, width1 As Double, height1 As Double
                    oLayoutVariables.GetManifoldSize(swApp, partDoc, length1, width1, height1)
                    If EnumAndConst.strFaceName = "D" Or EnumAndConst.strFaceName = "E" Then
                        If LengthUnit = swLengthUnit_e.swINCHES Then

                            ScrX.Maximum = (width1 * 100) + ScrX.LargeChange - 1
                            maxX = width1 * 0.0254
                        Else
                            ScrX.Maximum = (width1 * 10) + ScrX.LargeChange - 1
                            maxX = width1 / 1000
                        End If

                    ElseIf EnumAndConst.strFaceName = "A" Or EnumAndConst.strFaceName = "B" Or EnumAndConst.strFaceName = "C" Or EnumAndConst.strFaceName = "F" Then
                        If LengthUnit = swLengthUnit_e.swINCHES Then

                            ScrX.Maximum = (length1 * 100) + ScrX.LargeChange - 1
                            maxX = length1 * 0.0254
                        Else
                            ScrX.Maximum = (length1 * 10) + ScrX.LargeChange - 1
                            maxX = length1 / 1000
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        ' These assignments sit outside the Try. A Value outside Minimum..Maximum raises an
        ' exception here rather than being clamped.
        ScrY.Value = j
        ScrX.Value = i
        ' bFlag is set again only after both values are in place, so later calls may write text
        ' again.
        bFlag = True
        DoCPURelax()
    End Sub


    ''' <summary>
    ''' Turns the scroll positions (istext False) or the typed text (istext True) into a new cavity
    ''' centre and moves the preview there. It returns False for an invalid footprint or an
    ''' out-of-range typed position, and True otherwise. With On Error Resume Next, a statement that
    ''' fails, such as CDbl on non-numeric text, is skipped and the variable keeps its previous
    ''' value.
    ''' </summary>
    Friend Function changeCavityLocation(Optional ByRef istext As Boolean = False, Optional ByVal DoNotChangeXLoc As Boolean = False, Optional ByVal DoNotChangeYLoc As Boolean = False, Optional ByVal ShowErrorMsg As Boolean = True) As Boolean
        If bInvalidFootprint Then
            Me.Close()
            Return False
        Else
            changeCavityLocation = True
            On Error Resume Next
            Dim i As Double, j As Double, k As Double
            ' Scroll mode turns the bar positions back into display units and adds the result of
            ' EvaluateCircleDia for each increment text. The text boxes get only the unincremented
            ' position, rounded to nDecimalLocation places, and only while bFlag is set and that
            ' axis is not locked.
            If Not istext Then
                If LengthUnit = swLengthUnit_e.swINCHES Then
                    i = ScrX.Value / 100
                Else
                    i = ScrX.Value / 10
                End If
                If Not DoNotChangeXLoc And bFlag Then txtDistX.Text = Math.Round(i, nDecimalLocation)
                i = i + EvaluateCircleDia(txtIncDistX.Text)
                If LengthUnit = swLengthUnit_e.swINCHES Then
                    j = ScrY.Value / 100
                Else
                    j = ScrY.Value / 10
                End If
                If Not DoNotChangeYLoc And bFlag Then txtDistY.Text = Math.Round(j, nDecimalLocation)
                j = j + EvaluateCircleDia(txtIncDistY.Text)
                ' The current texts become the accepted values that the silent out-of-range path
                ' restores.
                txtDistX.Tag = txtDistX.Text
                txtDistY.Tag = txtDistY.Text
            Else
                Dim x As Integer, y As Integer
                Dim val As Double
                ' bFlag is cleared so that setting ScrX and ScrY values in text mode does not
                ' write the truncated positions back over the typed text.
                bFlag = False
                ' The scroll steps here include the increment. For example, distance 1.25 in with
                ' increment 0.5 gives (1.25 + 0.5) * 100 = 175. With empty distance text, val is
                ' the increment on its own, without scaling.
                If LengthUnit = swLengthUnit_e.swINCHES Then
                    If Trim(txtIncDistX.Text) = "" Then
                        k = 0
                    Else
                        k = CDbl(txtIncDistX.Text)
                    End If
                    If Trim(txtDistX.Text) = "" Then
                        val = k
                    Else
                        val = (CDbl(txtDistX.Text) + k) * 100
                    End If
                    x = CInt(Fix(val))
                    If Trim(txtIncDistY.Text) = "" Then
                        k = 0
                    Else
                        k = CDbl(txtIncDistY.Text)
                    End If
                    If Trim(txtDistY.Text) = "" Then
                        val = k
                    Else
                        val = (CDbl(txtDistY.Text) + k) * 100
                    End If
                    y = CInt(Fix(val))
                Else
                    If Trim(txtIncDistX.Text) = "" Then
                        k = 0
                    Else
                        k = CDbl(txtIncDistX.Text)
                    End If
                    If Trim(txtDistX.Text) = "" Then
                        val = k
                    Else
                        val = (CDbl(txtDistX.Text) + k) * 10
                    End If
                    x = CInt(Fix(val))
                    If Trim(txtIncDistY.Text) = "" Then
                        k = 0
                    Else
                        k = CDbl(txtIncDistY.Text)
                    End If
                    If Trim(txtDistY.Text) = "" Then
                        val = k
                    Else
                        val = (CDbl(txtDistY.Text) + k) * 10
                    End If
                    y = CInt(Fix(val))
                End If
                ' The check uses the reachable upper bound Maximum - LargeChange + 1. When the
                ' position fits, i and j are rebuilt from the text without truncation, so the
                ' cavity keeps the full typed precision while the bars take the truncated steps.
                If x >= (ScrX.Minimum) And x <= ((ScrX.Maximum - ScrX.LargeChange + 1)) And y >= (ScrY.Minimum) And y <= ((ScrY.Maximum - ScrY.LargeChange + 1)) Then
                    If Trim(txtIncDistX.Text) = "" Then
                        k = 0
                    Else
                        k = CDbl(txtIncDistX.Text)
                    End If
                    If Trim(txtDistX.Text) = "" Then
                        i = k
                    Else
                        i = CDbl(txtDistX.Text) + k
                    End If

                    If Trim(txtIncDistY.Text) = "" Then
                        k = 0
                    Else
                        k = CDbl(txtIncDistY.Text)
                    End If
                    If Trim(txtDistY.Text) = "" Then
                        j = k
                    Else
                        j = CDbl(txtDistY.Text) + k
                    End If
                    txtDistX.Tag = txtDistX.Text
                    txtDistY.Tag = txtDistY.Text
                    ScrX.Value = x
                    ScrY.Value = y
                Else

                    ' Both outcomes of the inner test return False with no move. bFlag is not
                    ' restored on this path.
                    If ShowErrorMsg And Not SuupressErrorMsg Then
                        MsgBox(resManager.GetString("TheCavityCouldNotBeMovedBeyondTheBlockFace"), MsgBoxStyle.Information, "MDTools")
                        If (x < (ScrX.Minimum)) Or (x > (ScrX.Maximum - ScrX.LargeChange + 1)) Then
                            Return False
                        Else
                            Return False
                        End If
                    Else
                        ' SuupressErrorMsg stays set while the text is restored, so any nested
                        ' call that checks it during the restore shows no message either.
                        SuupressErrorMsg = True
                        ' The X text is restored unless X is locked, and otherwise the Y text.
                        ' Only when both are locked are the bars clamped to the nearest reachable
                        ' end. For example, x = -5 with Minimum 0 gives Value 0.
                        If Not DoNotChangeXLoc Then
                            txtDistX.Text = txtDistX.Tag
                        ElseIf Not DoNotChangeYLoc Then
                            txtDistY.Text = txtDistY.Tag
                        Else

                            If x >= (ScrX.Minimum) And x <= ((ScrX.Maximum - ScrX.LargeChange + 1)) Then
                                ScrX.Value = x
                            Else
                                If x < (ScrX.Minimum) Then
                                    ScrX.Value = (ScrX.Minimum)
                                Else
                                    ScrX.Value = (ScrX.Maximum - ScrX.LargeChange + 1)
                                End If
                            End If

                            If y >= (ScrY.Minimum) And y <= ((ScrY.Maximum - ScrY.LargeChange + 1)) Then
                                ScrY.Value = y
                            Else
                                If y < (ScrY.Minimum) Then
                                    ScrY.Value = (ScrY.Minimum)
                                Else
                                    ScrY.Value = (ScrY.Maximum - ScrY.LargeChange + 1)
                                End If
                            End If
                        End If
                        SuupressErrorMsg = False
                        bFlag = True
                        Return False
                    End If
                End If

            End If


            ' i and j are in display units and are converted to internal units. Z is the fixed
            ' offset from the face. The local point is then taken to model space with the forward
            ' transform, which undoes the inverse used in InitilizeScrolBars.
            bFlag = True
            oNewCavityCenter = mdlUCS.CreatePoint(swMathUtil, oUtil.ChangeValueInInternalUnit(i, LengthUnit), oUtil.ChangeValueInInternalUnit(j, LengthUnit), offsetZfromFace)
            oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation)

            ' When SkipUpdate is set, only oNewCavityCenter is updated and the preview stays where
            ' it is.
            If Not SkipUpdate Then

                ' Screen updates are paused while the preview moves and re-enabled before the
                ' forced redraw, so the intermediate states are not shown.
                partDoc.ActiveView.EnableGraphicsUpdate = False

                If Not IsSlotSelected Then
                    ' The translation is the new centre minus the old one. ComposeTransform with
                    ' identity axes builds a shift by the negated vector, and applying its Inverse
                    ' moves the graphics by the positive offset.
                    oTranslationVect = mdlUCS.CreateVector(swMathUtil, oNewCavityCenter.ArrayData(0) - oCavityCenter.ArrayData(0), oNewCavityCenter.ArrayData(1) - oCavityCenter.ArrayData(1), oNewCavityCenter.ArrayData(2) - oCavityCenter.ArrayData(2))
                    otrans = swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1, 0, 0), mdlUCS.CreateVector(swMathUtil, 0, 1, 0), mdlUCS.CreateVector(swMathUtil, 0, 0, 1), mdlUCS.CreateVector(swMathUtil, -oTranslationVect.ArrayData(0), -oTranslationVect.ArrayData(1), -oTranslationVect.ArrayData(2)), 1)
                    oGraphics.TransformGraphics(otrans.Inverse)
                    oGraphics.showGraphicsNew(True)

                    ' Move Manipulator
                    UpdateManipulatorPosition(False)
                Else
                    ' Slots are redrawn at the new centre instead of being translated, and the
                    ' manipulator is not moved for them.
                    DrawSlotPreviewGraphics(oNewCavityCenter)
                End If

                partDoc.ActiveView.EnableGraphicsUpdate = True
                UpdatedSolidworksGraphicRedraw(partDoc)

            End If
        End If

    End Function

End Class
