' Lets the user move a cavity in the open SolidWorks part by entering absolute and incremental X/Y
' offsets in a local coordinate system, and previews the move with temporary graphics. The Leave
' handlers, the scroll bars and RedrawPreview all pass through changeCavityLocation, while
' RedrawPreview and change_Update turn the typed offsets into a world-space centre through
' oCoordSystem and shift oGraphics by its distance from a reference point. Form-level state
' (oNewCavityCenter, bFlag, fX/fY, bRequiredUpdate) is shared between the handlers. FormClosed
' removes the manipulator, cleans up the preview graphics and drops every SolidWorks reference.
' ChangeFormToMoveSlot turns the form into a variant that shows only the incremental fields.
Imports VESTCavityGraphics980.Extensions
Imports VESTCavityStructure980.Extensions
Imports VESTManifold980.Extensions
Imports VESTReadCavityData980.Extensions
Imports VESTVirtualFeature980.Extensions
Imports VestLocalization
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places the preview at absolute plus incremental offset. For example, X=10 and incremental
    ''' X=5 gives a local point (15, Y, 0) in internal units, which is mapped to world space by the
    ''' coordinate system's transform. The preview is then moved by the new centre minus
    ''' oCavityCenter.
    ''' </summary>
    Public Sub RedrawPreview(UpdateManipulator As Boolean)
        Dim oNewTranslationPoint As MathPoint
        Dim LocalX As Double
        Dim LocalY As Double

        LocalX = oUtil.ChangeValueInInternalUnit((oUtil.EvaluateCircleDia(txtDistX.Text) + oUtil.EvaluateCircleDia(txtIncDistX.Text)), LengthUnit)
        LocalY = oUtil.ChangeValueInInternalUnit((oUtil.EvaluateCircleDia(txtDistY.Text) + oUtil.EvaluateCircleDia(txtIncDistY.Text)), LengthUnit)

        oNewTranslationPoint = mdlUCS.CreatePoint(swMathUtil, LocalX, LocalY, 0)

        ' If either object is missing, oNewCavityCenter keeps its previous value, and the
        ' translation below is computed from that value.
        If oNewTranslationPoint IsNot Nothing And oCoordSystem IsNot Nothing Then
            oNewCavityCenter = oNewTranslationPoint.MultiplyTransform(oCoordSystem.GetTransformation())
        End If

        oNewTranslationPoint = Nothing

        ' Runs before the vector is built, so the location update sees the new centre before the
        ' preview is moved.
        changeCavityLocation(True, True, True, False)

        oTranslationVect = mdlUCS.CreateVector(swMathUtil, oNewCavityCenter.ArrayData(0) - oCavityCenter.ArrayData(0), oNewCavityCenter.ArrayData(1) - oCavityCenter.ArrayData(1), oNewCavityCenter.ArrayData(2) - oCavityCenter.ArrayData(2))
        ' Builds an identity rotation with the negated translation and scale 1, then applies its
        ' inverse below. The net effect moves the graphics by +oTranslationVect.
        otrans = swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1.0#, 0.0#, 0.0#), mdlUCS.CreateVector(swMathUtil, 0.0#, 1.0#, 0.0#), mdlUCS.CreateVector(swMathUtil, 0.0#, 0.0#, 1.0#), mdlUCS.CreateVector(swMathUtil, -oTranslationVect.ArrayData(0), -oTranslationVect.ArrayData(1), -oTranslationVect.ArrayData(2)), 1)
        oGraphics.TransformGraphics(otrans.Inverse())
        oGraphics.showGraphicsNew(True)

        ' Callers that are driven by the manipulator can pass False, so the manipulator is not
        ' moved again by its own drag.
        If UpdateManipulator Then
            UpdateManipulatorPosition(False)
        End If

    End Sub

    ''' <summary>
    ''' Uses only the absolute fields, and measures the preview shift from
    ''' mdlInsertCavity.oPointToInsert instead of from oCavityCenter.
    ''' </summary>
    Private Function change_Update() As Object
        Dim oPoint As MathPoint
        Dim vTessTris As Object = Nothing

        Dim X As Double
        Dim Y As Double
        X = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtDistX.Text), LengthUnit)
        Y = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtDistY.Text), LengthUnit)

        oPoint = mdlUCS.CreatePoint(swMathUtil, X, Y, 0)
        If oPoint IsNot Nothing And oCoordSystem IsNot Nothing Then
            oNewCavityCenter = oPoint.MultiplyTransform(oCoordSystem.GetTransformation())
        End If

        oPoint = Nothing

        If oGraphics IsNot Nothing Then
            ' Same negate-then-invert construction as in RedrawPreview, so the graphics move by
            ' oNewCavityCenter minus oPointToInsert.
            oGraphics.TransformGraphics(swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1.0#, 0.0#, 0.0#), mdlUCS.CreateVector(swMathUtil, 0.0#, 1.0#, 0.0#), mdlUCS.CreateVector(swMathUtil, 0.0#, 0.0#, 1.0#), mdlUCS.CreateVector(swMathUtil, -oNewCavityCenter.ArrayData(0) + mdlInsertCavity.oPointToInsert.ArrayData(0), -oNewCavityCenter.ArrayData(1) + mdlInsertCavity.oPointToInsert.ArrayData(1), -oNewCavityCenter.ArrayData(2) + mdlInsertCavity.oPointToInsert.ArrayData(2)), 1.0#).Inverse)
            oGraphics.showGraphics()
        End If


        Return vTessTris

    End Function

    Private Sub txtDistY_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtDistY.Leave

        ' Skips validation when focus went to Cancel, so the user can close the form without being
        ' forced back into an invalid field.
        If Me.ActiveControl Is cmdCancel = True Then
            Exit Sub
        End If

        If bFlag Then
            ' Blank text is accepted and handled the same as a number.
            If IsNumeric(txtDistY.Text) Or Trim(txtDistY.Text) = "" Then
                ' The X handlers pass True, False, True, True to changeCavityLocation, and the Y
                ' handlers pass True, True, False, True. When the call returns False, focus goes
                ' back to the field so the user must correct it.
                If changeCavityLocation(True, True, False, True) = True Then
                Else
                    txtDistY.Focus()
                End If
            End If
        End If
        ' Set whether or not the update succeeded.
        bRequiredUpdate = True

    End Sub

    ''' <summary>
    ''' Runs on Leave, as txtIncDistX_Leave does. The first time it runs it only sets fX, so the
    ''' relocation happens from the second time onward.
    ''' </summary>
    Private Sub txtIncDistX_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtIncDistX.Leave

        mdlFunctions.ValidateNumericData(txtIncDistX, True)

        If fX Then
            If IsNumeric(txtIncDistX.Text) Or Trim(txtIncDistX.Text) = "" Then
                If changeCavityLocation(True, False, True, True) = True Then
                Else
                End If
            End If
        Else
            fX = True
        End If
    End Sub


    Private Sub txtIncDistX_Enter(eventSender As Object, eventArgs As EventArgs) Handles txtIncDistX.Enter
        mdlFunctions.SelectText(txtIncDistX)
    End Sub


    Private Sub txtIncDistX_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles txtIncDistX.KeyPress
        ' Filters keystrokes so only numeric input reaches the box, limited by nDecimalLocation.
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtIncDistX, eventArgs, nDecimalLocation, True)
    End Sub

    Private Sub txtIncDistX_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtIncDistX.Leave

        If Me.ActiveControl Is cmdCancel = True Then
            Exit Sub
        End If

        If bFlag Then
            If IsNumeric(txtIncDistX.Text) Or Trim(txtIncDistX.Text) = "" Then
                If changeCavityLocation(True, False, True, True) = True Then
                Else
                    txtIncDistX.Focus()
                End If
            End If
        End If
        bRequiredUpdate = True

    End Sub

    ''' <summary>
    ''' Same pattern as the X version: the first call only sets fY, and later calls relocate using
    ''' the Y flag pattern.
    ''' </summary>
    Private Sub txtIncDistY_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtIncDistY.Leave

        mdlFunctions.ValidateNumericData(txtIncDistY, True)

        If fY Then
            If IsNumeric(txtIncDistY.Text) Or Trim(txtIncDistY.Text) = "" Then
                If changeCavityLocation(True, True, False, True) = True Then
                Else
                End If
            End If
        Else
            fY = True
        End If

    End Sub


    Private Sub txtIncDistY_Enter(eventSender As Object, eventArgs As EventArgs) Handles txtIncDistY.Enter
        mdlFunctions.SelectText(txtIncDistY)
    End Sub


    Private Sub txtIncDistY_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles txtIncDistY.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtIncDistY, eventArgs, mdlFunctions.nDecimalLocation, True)
    End Sub


    ''' <summary>
    ''' vtess is a flat array with 9 values per triangle: three vertices, each as x, y, z. Each
    ''' vertex goes through a MathPoint, is multiplied by Transform and written back. Because
    ''' vResult refers to the same array, the input is changed in place.
    ''' </summary>
    Private Function TransformTesselations(ByRef vtess As Object, ByRef Transform As MathTransform) As Object
        Dim j As Integer
        Dim PointMathUtil(2) As Double
        Dim oMathPt As MathPoint
        Dim vResult As Object

        vResult = vtess
        ' With 2 triangles, UBound is 17 and 17/9 - 1 is about 0.89. This rounds to 1 for the
        ' Integer counter, so j runs over 0 and 1.
        For j = 0 To UBound(vtess) / 9 - 1
            PointMathUtil(0) = vtess((9 * j) + 0)
            PointMathUtil(1) = vtess((9 * j) + 1)
            PointMathUtil(2) = vtess((9 * j) + 2)
            oMathPt = swMathUtil.CreatePoint(PointMathUtil)
            oMathPt = oMathPt.MultiplyTransform(Transform)
            vResult(9 * j + 0) = oMathPt.ArrayData(0)
            vResult(9 * j + 1) = oMathPt.ArrayData(1)
            vResult(9 * j + 2) = oMathPt.ArrayData(2)

            PointMathUtil(0) = vtess((9 * j) + 3)
            PointMathUtil(1) = vtess((9 * j) + 4)
            PointMathUtil(2) = vtess((9 * j) + 5)
            oMathPt = swMathUtil.CreatePoint(PointMathUtil)
            oMathPt = oMathPt.MultiplyTransform(Transform)
            vResult(9 * j + 3) = oMathPt.ArrayData(0)
            vResult(9 * j + 4) = oMathPt.ArrayData(1)
            vResult(9 * j + 5) = oMathPt.ArrayData(2)

            PointMathUtil(0) = vtess((9 * j) + 6)
            PointMathUtil(1) = vtess((9 * j) + 7)
            PointMathUtil(2) = vtess((9 * j) + 8)
            oMathPt = swMathUtil.CreatePoint(PointMathUtil)
            oMathPt = oMathPt.MultiplyTransform(Transform)
            vResult(9 * j + 6) = oMathPt.ArrayData(0)
            vResult(9 * j + 7) = oMathPt.ArrayData(1)
            vResult(9 * j + 8) = oMathPt.ArrayData(2)
        Next
        TransformTesselations = vResult
        oMathPt = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Expands the ByRef min/max values into the bounding box of every vertex. flag is 0 only for
    ''' the first triangle, which makes GetMax and GetMin ignore the incoming values so that
    ''' triangle seeds the box.
    ''' </summary>
    Private Sub ProcessTessTriangles(ByRef vtess As Object, ByRef Xmax As Double, ByRef Xmin As Double, ByRef Ymax As Double, ByRef Ymin As Double, ByRef Zmax As Double, ByRef Zmin As Double)
        Dim j As Integer
        Dim flag As Short
        flag = 0
        For j = 0 To UBound(vtess) / 9 - 1
            ' Example: passed-in Xmax of 0 and first-triangle x values -5, -3, -4 give Xmax -3,
            ' not 0. On later triangles the running value is included.
            Xmax = GetMax(vtess((9 * j) + 0), vtess((9 * j) + 3), vtess((9 * j) + 6), Xmax, flag)
            Xmin = GetMin(vtess((9 * j) + 0), vtess((9 * j) + 3), vtess((9 * j) + 6), Xmin, flag)

            Ymax = GetMax(vtess((9 * j) + 1), vtess((9 * j) + 4), vtess((9 * j) + 7), Ymax, flag)
            Ymin = GetMin(vtess((9 * j) + 1), vtess((9 * j) + 4), vtess((9 * j) + 7), Ymin, flag)

            Zmax = GetMax(vtess((9 * j) + 2), vtess((9 * j) + 5), vtess((9 * j) + 8), Zmax, flag)
            Zmin = GetMin(vtess((9 * j) + 2), vtess((9 * j) + 5), vtess((9 * j) + 8), Zmin, flag)
            flag = flag + 1
        Next
    End Sub
    ''' <summary>
    ''' Returns the largest of the three vertex values, and also of Val4 (the running value) when i
    ''' is not 0.
    ''' </summary>
    Private Function GetMax(ByRef Val1 As Double, ByRef Val2 As Double, ByRef Val3 As Double, ByRef Val4 As Double, ByRef i As Short) As Double
        GetMax = Val1
        If Val2 > GetMax Then
            GetMax = Val2
        End If
        If Val3 > GetMax Then
            GetMax = Val3
        End If
        If Val4 > GetMax And i <> 0 Then
            GetMax = Val4
        End If
    End Function
    ''' <summary>
    ''' Mirror of GetMax: the smallest of the three values, and also of Val4 when i is not 0.
    ''' </summary>
    Private Function GetMin(ByRef Val1 As Double, ByRef Val2 As Double, ByRef Val3 As Double, ByRef Val4 As Double, ByRef i As Short) As Double
        GetMin = Val1
        If Val2 < GetMin Then
            GetMin = Val2
        End If
        If Val3 < GetMin Then
            GetMin = Val3
        End If
        If Val4 < GetMin And i <> 0 Then
            GetMin = Val4
        End If
    End Function

    Private Sub txtIncDistY_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtIncDistY.Leave

        If Me.ActiveControl Is cmdCancel = True Then
            Exit Sub
        End If

        If bFlag Then
            ' Unlike the other Leave handlers, blank text here is not accepted, so an empty field
            ' skips the update but still sets bRequiredUpdate.
            If IsNumeric(txtIncDistY.Text) Then
                If changeCavityLocation(True, True, False, True) = True Then
                Else
                    txtIncDistY.Focus()
                End If
            End If
        End If
        bRequiredUpdate = True
    End Sub



    Private Sub scrX_Scroll(eventSender As Object, eventArgs As ScrollEventArgs) Handles ScrX.Scroll
        ' eventType is fixed to ThumbTrack instead of being read from eventArgs, so every scroll
        ' event moves the cavity along X.
        Dim eventType As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        Select Case eventType
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                changeCavityLocation(False, False, True, True)
        End Select
    End Sub


    Private Sub scrY_Scroll(eventSender As Object, eventArgs As ScrollEventArgs) Handles ScrY.Scroll
        ' As in scrX_Scroll, every scroll event takes the ThumbTrack branch, here with the Y flag
        ' pattern.
        Dim eventType As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        Select Case eventType
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                changeCavityLocation(False, True, False, True)
        End Select
    End Sub


    ''' <summary>
    ''' Order matters: the manipulator is removed and the highlight and graphics are cleaned up
    ''' while their objects still exist. partDoc is redrawn before it is cleared. An exception in
    ''' the last Try skips the rest of the release steps and also Dispose.
    ''' </summary>
    Private Sub frmMove_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed

        If swDragHdlr IsNot Nothing Then
            swDragHdlr = Nothing
        End If

        Try
            If swManip IsNot Nothing Then
                ' Remove is wrapped in Try so a manipulator that is already gone does not stop the
                ' rest of the teardown.
                swManip.Remove()
                swManip = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If swTriad IsNot Nothing Then
                swTriad = Nothing
            End If
        Catch ex As Exception

        End Try

        CommonFunctions.ResetSelectionFilters(swApp)
        Try
            CommonFunctions.RemoveHighLightFromCavity(oCavData.swFeature)
        Catch ex As Exception
            'nothing to worry
        End Try

        Try


            If oCoordSystem IsNot Nothing Then
                oCoordSystem.CleanUP()
            End If
            If oGraphics IsNot Nothing Then
                oGraphics.CleanUP()
            End If
            ' Gives focus back to the SolidWorks main window after the dialog closes.
            CommonFunctions.SetForegroundWindow(swApp.Frame().GetHwnd)

            oCav = Nothing
            oCavityCenter = Nothing
            oNewCavityCenter = Nothing
            oCoordSystem = Nothing
            oGraphics = Nothing
            oTranslationVect = Nothing
            otrans = Nothing
            oface = Nothing
            oMinPointOnFace = Nothing
            oMaxPointOnFace = Nothing
            oCavData = Nothing
            oUtil = Nothing
            swApp = Nothing
            If partDoc IsNot Nothing Then
                CommonFunctions.UpdatedSolidworksGraphicRedraw(partDoc)
            End If
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing
            resManager = Nothing
            Me.Dispose()

        Catch ex As Exception
            'do nothing
        End Try


    End Sub
    ''' <summary>
    ''' KeyPress args carry a character, not a key code, so the code from the last KeyDown (stored
    ''' in CommonFunctions) decides the action: Enter clicks OK, Escape clicks Cancel, and Tab moves
    ''' focus forward, or backward when Shift is held.
    ''' </summary>
    Private Sub From_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If CommonFunctions.KeyPressKeyCode = Windows.Forms.Keys.Enter Then
            e.Handled = True
            Me.cmdOk.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = Windows.Forms.Keys.Tab Then
            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = Windows.Forms.Keys.Escape Then
            e.Handled = True
            Me.cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Must run before KeyPress, which reads these shared values.
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub

    Private Sub frmMove_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Shared, so it can be set before any instance exists. All frmMove instances then use the same
    ''' resManager.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Turns the dialog into the slot variant. The absolute fields, their labels and the origin
    ''' button are hidden. The incremental labels and boxes take their positions, and the height and
    ''' frame offset are scaled for the screen DPI.
    ''' </summary>
    Private Sub ChangeFormToMoveSlot()
        Me.Height = ChangeValAccToDPI(155)
        Me.Frame1.Visible = False

        Me.Label3.Location = Label1.Location
        Me.Label4.Location = Label2.Location
        Me.txtIncDistX.Location = txtDistX.Location
        Me.txtIncDistY.Location = txtDistY.Location

        Me.Label1.Visible = False
        Me.Label2.Visible = False
        Me.txtDistX.Visible = False
        Me.txtDistY.Visible = False
        Me.cmdChangeOrigin.Visible = False

        Me.txtIncDistX.BringToFront()
        Me.txtIncDistY.BringToFront()

        Me.Text = "Move Slot"

        Me.Frame1.Top = Me.Frame1.Top - ChangeValAccToDPI(22)


    End Sub

    ''' <summary>
    ''' Delegates to CavityData so that pixel sizes designed at the base DPI scale with this form's
    ''' actual DPI.
    ''' </summary>
    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        Dim oFrm As Form = Me
        Return VESTReadCavityData980.Extensions.classes.CavityData.ChangeDimValueAccordingToDPI(InpVal, oFrm)
    End Function
End Class
