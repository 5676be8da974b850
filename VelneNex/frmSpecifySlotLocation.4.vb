' Drives the non-modal dialog that places a slot on a cavity face in SolidWorks and sets its size
' and rotation. Typing in the X/Y location boxes sets bFlag. Leaving a box with numeric text then
' calls ChangeCavityLocation, which moves the cavity and clears the flag. The diameter, depth and
' width boxes check their values on Validating and, when the checks pass, redraw the preview at
' oNewCavityCenterPt. A triad manipulator in the part's model view tracks the insertion point
' through swManipulatorHandler, and UpdateManipulatorPosition either rebuilds it or moves it.
' Closing removes the manipulator, cleans up the preview graphics and coordinate system, resets
' selection filters and releases the form's references.
Imports SolidWorks.Interop.sldworks
Imports System.Math
Imports VestLocalization

Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form
    '    ======================================================================================================================
    '    Form Name         :   FrmSpecifySlotLocation
    '    File Name         :   FrmSpecifySlotLocation.frm
    '    Description       :   Module Contains specifying the slot location on  cavity
    '    ======================================================================================================================
    '    Details of Revision: 1. Made the form as non modal one by introducing a drag manipulator to change the location
    '                         2. Added option to rotate the slot profile as 90 degree
    '    *=============================================================================================================================================

#Region "Windows Form Designer generated code "
#End Region

#Region "Variable Declaration "

    'Hold Parent Cavity 1 Port Center Co-ordinate 
    'This point could be either 'Starting cavity Center point or the cutpoint of connecting cavity
    'Hold Parent Cavity 2 Port Center Co-ordinate in basesketch co-ordinate system
    'This point could be either 'Starting cavity Center point or the cutpoint of connecting cavity


    '    {Handle properties}

#End Region

    ''' <summary>
    ''' Closes the companion copy and cut forms and removes the manipulator. The insert form is
    ''' closed only when isCancel is True. The handler then cleans up graphics, returns focus to
    ''' SolidWorks and releases every held reference. If any step throws, for example because
    ''' SolidWorks is no longer running, the outer Catch still tries the graphics cleanup and then
    ''' disposes the form.
    ''' </summary>
    Private Sub frmSpecifySlotLocation_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            If oCopyCavityFormObj IsNot Nothing Then
                oCopyCavityFormObj.Close()
            End If
            If oCutCavityFormObj IsNot Nothing Then oCutCavityFormObj.Close()

            ' The manipulator teardown has its own Try, so a failure here does not skip the later
            ' cleanup steps.
            Try
                If swDragHdlr IsNot Nothing Then swDragHdlr = Nothing
                If swManip IsNot Nothing Then
                    ' Remove takes the manipulator off the model view. Setting the field to
                    ' Nothing alone would only drop this form's reference to it.
                    swManip.Remove()
                    swManip = Nothing
                End If
                If swTriad IsNot Nothing Then swTriad = Nothing
            Catch ex As Exception
            End Try

            ' The non-short-circuit And evaluates both operands. On OK the insert form is left
            ' open, and it is closed only when the dialog was cancelled.
            If oInsertCavityFormObj IsNot Nothing And isCancel = True Then
                oInsertCavityFormObj.Close()
            End If

            Try
                If oCoordinateSystem IsNot Nothing Then
                    oCoordinateSystem.CleanUP()
                    oCoordinateSystem = Nothing
                End If
                If oGraphics IsNot Nothing Then
                    ' The inner Try lets both graphics fields still be set to Nothing even if
                    ' CleanUP throws, for instance when oSlotGraphics was never created.
                    Try
                        oGraphics.CleanUP()
                        oSlotGraphics.CleanUP()
                    Catch ex As Exception

                    End Try
                    oGraphics = Nothing
                    oSlotGraphics = Nothing
                End If
            Catch ex As Exception
            End Try

            If swApp IsNot Nothing Then
                ' Hands the foreground back to the SolidWorks main frame, since this non-modal
                ' form is going away.
                Call SetForegroundWindow(swApp.Frame.GetHwnd)
                ' Filters are reset when face picking or the link to a cavity was switched on,
                ' since those modes change them here.
                If chkSlectface.Checked OrElse chkConnectSlotTo.Checked Then
                    ResetSelectionFilters(swApp)
                End If
            End If

            If Not partDoc Is Nothing Then
                ' Clears any face or cavity selections picked while the dialog was open, so they
                ' do not stay selected in the part.
                partDoc.ClearSelection2(True)
            End If
            ' Releases the placement points, axes and cavity structures, so nothing from this
            ' placement carries into the next opening of the form.
            oSelectedFaceOrigin = Nothing
            oNewCavityCenterPt = Nothing
            opointtoinsert2d = Nothing
            oSelectedFaceOrigin2d = Nothing
            oXEndPoint = Nothing
            oYEndPoint = Nothing
            oCavityStruct = Nothing
            oCavityStructColl = Nothing
            oCav1Axis = Nothing
            oCav2Axis = Nothing
            oCavityAxis = Nothing
            oCav1PortCPoint2D = Nothing
            oCav2PortCPoint2D = Nothing
            oCav1CPoint2D = Nothing
            oCav2CPoint2D = Nothing
            WallThickCavity = Nothing

            ' Repeats the cleanup. If the earlier block completed, these fields are already
            ' Nothing, so the If checks are skipped and the Try swallows the calls made on
            ' Nothing.
            If oCoordinateSystem IsNot Nothing Then oCoordinateSystem.CleanUP()
            oCoordinateSystem = Nothing
            If oGraphics IsNot Nothing Then oGraphics.CleanUP()
            Try
                oGraphics.CleanUP()
                oSlotGraphics.CleanUP()
            Catch ex As Exception

            End Try
            oGraphics = Nothing
            oSlotGraphics = Nothing

            oCavPtWRTCav1 = Nothing
            oCavPtWRTCav2 = Nothing
            oPortPtWRTCav1 = Nothing
            oPortPtWRTCav2 = Nothing
            oCav1CPt = Nothing
            oCav2CPt = Nothing
            oBottomPrtCav1 = Nothing
            oBottomPrtCav2 = Nothing
            ' Drops the SolidWorks application, document, math utility and selection manager
            ' references. After this point no handler of this form can reach the model.
            oUtil = Nothing
            swApp = Nothing
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing
            oLayoutVariables = Nothing
            oPartDoc = Nothing
            ' resManager is Shared, so clearing it here affects every instance. SetResourceManager
            ' must be called again before another instance shows a validation message.
            myInstance = Nothing
            resManager = Nothing
            ' Disposes the form from inside its own FormClosed handler. GC.Collect then forces a
            ' collection, so the released SolidWorks COM wrappers can be finalized promptly.
            MyBase.Dispose()
            GC.Collect()

        Catch ex As Exception
            ' dispose the object if the solidworks quit from the memory
            Try
                oGraphics.CleanUP()
                oSlotGraphics.CleanUP()
            Catch ex1 As Exception

            End Try
            ' Fallback path: only the graphics cleanup and disposal are attempted. The other
            ' fields keep their values.
            myInstance = Nothing
            MyBase.Dispose()
            GC.Collect()
        End Try

    End Sub

    Private Sub frmSpecifySlotLocation_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    ''' <summary>
    ''' KeyPressEventArgs carries only a character, so the key code and Shift state are read from
    ''' the values that From_KeyDown stored just before. Enter clicks OK, Escape clicks Cancel, and
    ''' Tab moves focus. Each of these is marked handled so the control does not process it as well.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        If KeyPressKeyCode = System.Windows.Forms.Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = System.Windows.Forms.Keys.Tab Then

            ' notShift is True for plain Tab, which moves forward. Shift+Tab passes False, which
            ' moves focus backward through the tab order.
            Call ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = System.Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Runs before KeyPress for the same keystroke and stores the key and Shift state that
    ''' From_KeyPress needs.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift

    End Sub
    ''' <summary>
    ''' Takes focus back when the pointer returns from the model view, so the keyboard routing above
    ''' applies again without a click.
    ''' </summary>
    Private Sub frmSpecifySlotLocation_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter

        Me.Focus()

    End Sub

    ''' <summary>
    ''' Builds a fresh triad manipulator at oNewCavityCenterPt. Any previous handler, manipulator
    ''' and triad are released first, so only one manipulator exists at a time. The handler receives
    ''' the insertion point, the target face, its bounding box, the layer transformation and the
    ''' cavity center, with UpdateLocation turned off.
    ''' </summary>
    Private Sub CreateManipulator()

        ' Every failing step is skipped silently. For example, if GetSpecificManipulator returns
        ' Nothing, the Cursor assignment fails and Show still runs.
        On Error Resume Next
        Dim yModelView As ModelViewManager
        If swDragHdlr IsNot Nothing Then
            swDragHdlr = Nothing
        End If


        If swManip IsNot Nothing Then
            swManip.Remove()
            swManip = Nothing
        End If


        If swTriad IsNot Nothing Then
            swTriad = Nothing
        End If

        yModelView = oPartDoc.ModelViewManager

        ' The handler is built with the current insertion point and no extra object. It is handed
        ' the face, the transformation and the center point before the manipulator is created
        ' around it.
        swDragHdlr = New swManipulatorHandler(swApp, oPartDoc, oPointToInsert, Nothing)

        swDragHdlr.ManifoldFace = oFaceToInsert

        swDragHdlr.InitializeBB()
        swDragHdlr.oTransformation = GetTransformation()
        swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
        swDragHdlr.UpdateLocation = False


        swManip = yModelView.CreateManipulator(0, swDragHdlr) 'swTriadManipulator

        If swManip IsNot Nothing Then
            ' The triad is placed at the cavity center. Its X and Y axes come from the layer
            ' coordinate system and its Z axis from the normal of the target face, so the drag
            ' frame lies on that face.
            swTriad = swManip.GetSpecificManipulator()
            If swTriad IsNot Nothing Then
                swTriad.Origin = oNewCavityCenterPt
                swTriad.XAxis = oCoordinateSystem.XAxis
                swTriad.YAxis = oCoordinateSystem.YAxis
                swTriad.ZAxis = swMathUtil.CreateVector(oFaceToInsert.Normal)
            End If

            swManip.DoNotShow(1016)
            swTriad.Cursor = 1

            ' Displays the manipulator in the view of the part document that the handler was built
            ' for.
            swManip.Show(oPartDoc)
        Else
        End If

        yModelView = Nothing
        ' Clears any error left by On Error Resume Next, so it does not leak into the caller's Err
        ' state.
        If Err.Number <> 0 Then Err.Clear()


    End Sub

    ''' <summary>
    ''' Builds the frame that the handler works in. X and Y come from oCoordinateSystem, Z is the
    ''' face normal, the translation is the coordinate system origin taken as a vector, and the
    ''' scale is 1. Because the face normal replaces the system's own Z, the frame follows the
    ''' selected face.
    ''' </summary>
    Private Function GetTransformation() As MathTransform

        Dim oAxis As MathVector
        oAxis = swMathUtil.CreateVector(oFaceToInsert.Normal)

        ' Get an arbitrary coordinate system so that current layers's coordinate can be modified
        GetTransformation = swMathUtil.ComposeTransform(oCoordinateSystem.XAxis, oCoordinateSystem.YAxis, oAxis, oCoordinateSystem.Origin.ConvertToVector, 1)

    End Function

    ''' <summary>
    ''' Moves the manipulator to the current oNewCavityCenterPt. With CreateNew it rebuilds
    ''' everything through CreateManipulator. Otherwise it sets a new origin, calls UpdatePosition
    ''' and gives the handler the new center. The move path needs swManip to exist already and fails
    ''' if it is Nothing.
    ''' </summary>
    Friend Sub UpdateManipulatorPosition(Optional ByVal CreateNew As Boolean = False)

        Dim updatePos As Boolean
        Dim aNewPoint(2) As Double

        ' The three coordinates are read into a new array and a new MathPoint is built from them.
        ' A center of (0.01, 0.02, 0) therefore gives an origin point with those same values, held
        ' separately from oNewCavityCenterPt.
        aNewPoint(0) = oNewCavityCenterPt.ArrayData(0)
        aNewPoint(1) = oNewCavityCenterPt.ArrayData(1)
        aNewPoint(2) = oNewCavityCenterPt.ArrayData(2)
        Dim oNewPointToInsert As MathPoint
        oNewPointToInsert = swMathUtil.CreatePoint(aNewPoint)

        If CreateNew Then
            CreateManipulator()
        Else
            swManip.Origin = oNewPointToInsert
            updatePos = swManip.UpdatePosition()

            ' Swallows the failure if the handler is gone, so the origin update above still
            ' stands.
            Try
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As Exception

            End Try
        End If

        oNewPointToInsert = Nothing

    End Sub
    ''' <summary>
    ''' Fills the dialog from the first circle (index 0) of an existing slot structure. Diameter,
    ''' depth and width come from that circle, and the width is read from GetCircleAngle. The
    ''' linking option is enabled or disabled based on the parent cavity's beta angle.
    ''' </summary>
    Private Sub LoadSlotValues(ByVal oSlot As VESTCavityStructure980.CCavityStructure)
        '    ================================================================================
        '    Sub               :   LoadSlotValues
        '    Date              :   January 09, 2001
        '    Comments          :   Loads existing slot values from previous cavity
        '    US Reference No   :   980US001
        '    Comments          :   980_Release
        '    ================================================================================

        TxtSlDia.Text = CDbl(oSlot.GetCircleDia(0))
        TxtSlDepth.Text = CDbl(oSlot.GetCircleDepth(0))
        ' Only an AngleAlpha of exactly 90 changes the rotation option. Setting Checked raises
        ' Option90_CheckedChanged, which sets SlotRotation and redraws the preview. For any other
        ' angle the current option is left as it is.
        If oSlot.AngleAlpha = 90 Then Option90.Checked = True
        TxtSlwidth.Text = CDbl(oSlot.GetCircleAngle(0))
        ' A beta angle above zero disables the whole linking group. Zero or less ticks the linking
        ' checkbox instead, whose handler clears the port list and switches the selection filters
        ' to cavities.
        If GetBetaAngle(oCavity) > 0 Then
            grpConnectSlotTo.Enabled = False
        Else
            chkConnectSlotTo.CheckState = CheckState.Checked
        End If

    End Sub

    ''' <summary>
    ''' For a footprint cavity, the data is read again by its GUID through a new LayoutVariables.
    ''' Beta is returned only when that read succeeds and the cavity is its own footprint (CavityID
    ''' equals FootPrintID). Every other footprint case returns the default 0, which LoadSlotValues
    ''' treats as no beta. A non-footprint cavity returns its own AngleBeta.
    ''' </summary>
    Private Function GetBetaAngle(ByVal oParentCavity As VESTReadCavityData980.Extensions.classes.CavityData) As Double

        If oParentCavity.IsFootPrint = True Then
            Dim oLay980Variables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(Nothing, Nothing)
            Dim oCavityData As VESTReadCavityData980.Extensions.classes.CavityData
            oCavityData = oLay980Variables.GetCavityDataWithGUID(swApp, partDoc, oParentCavity.CavityID)
            If oCavityData.PrepareCavityForRead = True Then
                If oCavityData.CavityID = oCavityData.FootPrintID Then
                    GetBetaAngle = oCavityData.AngleBeta
                End If
            End If
        Else
            GetBetaAngle = oParentCavity.AngleBeta
        End If
    End Function

    ''' <summary>
    ''' Stores the shared resource manager. Each validation message calls resManager.GetString, so
    ''' this must be set before any of those handlers run.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' bFlag is set by any text change in X or Y. The move is applied only when the text changed
    ''' and is numeric, and the flag is then cleared, so leaving again without edits does not move
    ''' the cavity a second time. Non-numeric text leaves the flag set.
    ''' </summary>
    Private Sub txtYVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Leave


        If bFlag = True Then
            If IsNumeric(txtYVal.Text) Then
                'Change the location of cavity so as to be able to see the changes instantaneously
                Call ChangeCavityLocation(False, False)
                'Reset the flag
                bFlag = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selects the whole X value and scrolls it into view when the X scroll bar takes focus, so
    ''' typed input replaces the value.
    ''' </summary>
    Private Sub scrX_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrX.Enter
        txtXVal.SelectionStart = 0
        txtXVal.SelectionLength = Len(txtXVal.Text)
        txtXVal.ScrollToCaret()

    End Sub

    ''' <summary>
    ''' Type is a local set to ThumbTrack and is not read from eventArgs. Every Scroll event
    ''' therefore passes eventArgs.NewValue on to scrX_Change.
    ''' </summary>
    Private Sub scrX_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrX.Scroll
        Dim newScrollValue As Integer
        Dim Type As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        If Type = System.Windows.Forms.ScrollEventType.ThumbTrack Then

            newScrollValue = eventArgs.NewValue
            Call scrX_Change(newScrollValue)
        End If
    End Sub

    Private Sub scrY_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrY.Enter

        txtYVal.SelectionStart = 0
        txtYVal.SelectionLength = Len(txtYVal.Text)
        txtYVal.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' The same rule as the X scroll bar applies: every Scroll event on Y forwards
    ''' eventArgs.NewValue to scrY_Change.
    ''' </summary>
    Private Sub scrY_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrY.Scroll
        Dim newScrollValue As Integer

        Dim Type As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        If Type = System.Windows.Forms.ScrollEventType.ThumbTrack Then
            newScrollValue = eventArgs.NewValue
            Call scrY_Change(newScrollValue)
        End If
    End Sub

    ''' <summary>
    ''' Keeps focus in the X box while its text is not numeric and shows a message. When the form's
    ''' CancelButton is the active control, the check is skipped so cancelling is never blocked.
    ''' Cancel starts from e.Cancel, but both branches overwrite it, so only the numeric test
    ''' decides the result.
    ''' </summary>
    Private Sub txtXVal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtXVal.Validating

        Dim Cancel As Boolean
        Dim result As MsgBoxResult

        If Me.ActiveControl Is CancelButton Then
            Exit Sub
        End If
        Cancel = e.Cancel
        If Not IsNumeric(txtXVal.Text) Then
            Cancel = True
        Else
            Cancel = False
        End If
        If Cancel Then
            result = MsgBox(resManager.GetString("CavityLocationShouldBeNumeric"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
        End If
        e.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Same rule for Y: non-numeric text holds focus and shows the message, unless the form's
    ''' CancelButton is active.
    ''' </summary>
    Private Sub txtYVal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtYVal.Validating

        Dim Cancel As Boolean
        Dim result As MsgBoxResult

        If Me.ActiveControl Is CancelButton Then
            Exit Sub
        End If
        Cancel = e.Cancel
        If Not IsNumeric(txtYVal.Text) Then
            Cancel = True
        Else
            Cancel = False
        End If
        If Cancel Then
            result = MsgBox(resManager.GetString("CavityLocationShouldBeNumeric"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
        End If
        e.Cancel = Cancel
    End Sub


    ''' <summary>
    ''' Keystrokes are filtered by ProcessTextBoxForNumericValueNew, which is given
    ''' nDecimalLocation. The depth box passes nDecimalDepth instead.
    ''' </summary>
    Private Sub txtXVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtXVal.KeyPress


        Call ProcessTextBoxForNumericValueNew(txtXVal, e, nDecimalLocation, False)

    End Sub

    ''' <summary>
    ''' Red text marks a non-numeric value while typing. bFlag is set on every change, including
    ''' changes made in code, which is what lets txtXVal_Leave apply the value again.
    ''' </summary>
    Private Sub txtXVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.TextChanged


        If IsNumeric(txtXVal.Text) Then
            txtXVal.ForeColor = System.Drawing.Color.Black
        Else
            txtXVal.ForeColor = System.Drawing.Color.Red
        End If
        bFlag = True
    End Sub
    ''' <summary>
    ''' Selects the whole value on entry, so typing replaces it.
    ''' </summary>
    Private Sub txtXVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Enter

        txtXVal.SelectionStart = 0
        txtXVal.SelectionLength = Len(txtXVal.Text)
    End Sub
    Private Sub txtXVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Leave

        If bFlag = True Then

            'It has been handled here to change the location again In case the value is changing using scroll bars
            If IsNumeric(txtXVal.Text) Then
                'Change the location of cavity so as to be able to see the changes instantaneously
                Call ChangeCavityLocation(False, False)
                'Reset the flag
                bFlag = False
            End If

        End If
    End Sub

    Private Sub txtYVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYVal.KeyPress


        Call ProcessTextBoxForNumericValueNew(txtYVal, e, nDecimalLocation, False)

    End Sub
    Private Sub txtYVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.TextChanged


        If IsNumeric(txtYVal.Text) Then
            txtYVal.ForeColor = System.Drawing.Color.Black
        Else
            txtYVal.ForeColor = System.Drawing.Color.Red
        End If
        bFlag = True
    End Sub
    Private Sub txtYVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Enter

        txtYVal.SelectionStart = 0
        txtYVal.SelectionLength = Len(txtYVal.Text)
    End Sub


    ''' <summary>
    ''' CheckedChanged also fires when the button is unchecked, so rotation and redraw happen only
    ''' when Option0 becomes the checked one.
    ''' </summary>
    Private Sub Option0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option0.CheckedChanged

        If sender.Checked Then
            SlotRotation = "0"
            PictureR0.Visible = True
            PictureR90.Visible = False
            DrawSlotPreviewGraphics(oNewCavityCenterPt)
        End If

    End Sub

    ''' <summary>
    ''' Sets SlotRotation to "90", swaps the preview picture and redraws the slot at
    ''' oNewCavityCenterPt.
    ''' </summary>
    Private Sub Option90_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option90.CheckedChanged

        SlotRotation = "90"
        PictureR0.Visible = False
        PictureR90.Visible = True
        DrawSlotPreviewGraphics(oNewCavityCenterPt)

    End Sub

    Private Sub TxtSlwidth_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlwidth.Enter

        TxtSlwidth.SelectionLength = Len(TxtSlwidth.Text)
    End Sub
    ''' <summary>
    ''' Empty text is replaced with the value held in the control's Tag.
    ''' </summary>
    Private Sub TxtSlwidth_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlwidth.Leave

        If TxtSlwidth.Text = "" Then
            TxtSlwidth.Text = TxtSlwidth.Tag
        End If
    End Sub


    Private Sub TxtSlwidth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlwidth.TextChanged

        ValidateNumericData(TxtSlwidth, False)

    End Sub

    ''' <summary>
    ''' If focus moved into a SplitContainer whose active child is a ListBox, validation is skipped.
    ''' It is also skipped when cmdCancel is active. A width of zero or less is rejected with a
    ''' message. Otherwise ValidateSlotWidth decides, and a passing value redraws the preview.
    ''' </summary>
    Private Sub TxtSlwidth_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TxtSlwidth.Validating
        '    ================================================================================
        '    Sub               :   TxtSlwidth_Validating
        '    Date              :   January 09, 2001
        '    Comments          :   Do validations
        '    US Reference No   :   980US001
        '    ================================================================================
        Dim ctrl As System.Windows.Forms.Control
        ctrl = Me.ActiveControl
        If ctrl.GetType Is GetType(System.Windows.Forms.SplitContainer) Then
            Dim sCtrl As System.Windows.Forms.SplitContainer = CType(ctrl, System.Windows.Forms.SplitContainer)
            If sCtrl.ActiveControl.GetType Is GetType(System.Windows.Forms.ListBox) Then
                Exit Sub
            Else
                ctrl = sCtrl.ActiveControl
            End If
        End If

        If Me.ActiveControl Is cmdCancel Then
            Exit Sub
        End If


        ' EvaluateToDouble turns the text into a number before the check. "0" gives 0 and is
        ' rejected, while "2.5" goes on to ValidateSlotWidth.
        If EvaluateToDouble(TxtSlwidth.Text) <= 0 Then
            MsgBox(resManager.GetString("WidthShouldBeGreaterThanZero"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")

            eventArgs.Cancel = True
        Else

            If Not ValidateSlotWidth(TxtSlwidth.Text, True) Then
                eventArgs.Cancel = True
            Else
                DrawSlotPreviewGraphics(oNewCavityCenterPt)
            End If
        End If
    End Sub

    Private Sub TxtSlDia_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDia.TextChanged


        ValidateNumericData(TxtSlDia, False)
    End Sub
    Private Sub TxtSlDia_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDia.Enter


        TxtSlDia.SelectionLength = Len(TxtSlDia.Text)
    End Sub
    Private Sub TxtSlDia_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDia.Leave

        If TxtSlDia.Text = "" Then
            TxtSlDia.Text = TxtSlDia.Tag
        End If
    End Sub

    ''' <summary>
    ''' Uses the same skip rules as the width box. A value of zero or less shows a message, cancels
    ''' the focus change and returns focus to the diameter box. Otherwise ValidateSlotDia decides,
    ''' and a passing value redraws the preview.
    ''' </summary>
    Private Sub TxtSlDia_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TxtSlDia.Validating
        '    ================================================================================
        '    Sub               :   TxtSlDia_Validating
        '    Date              :   January 09, 2001
        '    Comments          :   Do validations
        '    US Reference No   :   980US001
        '    ================================================================================
        Dim ctrl As System.Windows.Forms.Control
        ctrl = Me.ActiveControl
        If ctrl.GetType Is GetType(System.Windows.Forms.SplitContainer) Then
            Dim sCtrl As System.Windows.Forms.SplitContainer = CType(ctrl, System.Windows.Forms.SplitContainer)
            If sCtrl.ActiveControl.GetType Is GetType(System.Windows.Forms.ListBox) Then
                Exit Sub
            End If
        End If


        If Me.ActiveControl Is cmdCancel Then Exit Sub


        If EvaluateToDouble(TxtSlDia.Text) <= 0 Then
            MsgBox(resManager.GetString("DiameterShouldBeNumericValueGreaterThanZero"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            eventArgs.Cancel = True
            TxtSlDia.Focus()
        Else
            If Not ValidateSlotDia(TxtSlDia.Text) Then
                eventArgs.Cancel = True
            Else
                DrawSlotPreviewGraphics(oNewCavityCenterPt)
            End If

        End If

    End Sub
    ''' <summary>
    ''' The sender is passed on, so the filter acts on TxtSlDepth using the depth decimal setting.
    ''' </summary>
    Private Sub TxtSlDepth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSlDepth.KeyPress


        Call ProcessTextBoxForNumericValueNew(sender, e, nDecimalDepth, False)

    End Sub
    Private Sub TxtSlDepth_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDepth.Leave

        If TxtSlDepth.Text = "" Then
            TxtSlDepth.Text = TxtSlDepth.Tag
        End If
    End Sub
    Private Sub TxtSlDepth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDepth.TextChanged


        ValidateNumericData(TxtSlDepth, False)
    End Sub
    Private Sub TxtSlDepth_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDepth.Enter


        TxtSlDepth.SelectionLength = Len(TxtSlDepth.Text)
    End Sub

    ''' <summary>
    ''' Same checks as the diameter box, using ValidateSlotDepth. After a successful redraw, focus
    ''' is sent to the control that was active when validation started.
    ''' </summary>
    Private Sub TxtSlDepth_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TxtSlDepth.Validating
        '    ================================================================================
        '    Sub               :   TxtSlDepth_Validating
        '    Date              :   January 09, 2001
        '    Comments          :   Do validations
        '    US Reference No   :   980US001
        '    ================================================================================
        Dim ctrl As System.Windows.Forms.Control
        ctrl = Me.ActiveControl
        If ctrl.GetType Is GetType(System.Windows.Forms.SplitContainer) Then
            Dim sCtrl As System.Windows.Forms.SplitContainer = CType(ctrl, System.Windows.Forms.SplitContainer)
            If sCtrl.ActiveControl.GetType Is GetType(System.Windows.Forms.ListBox) Then
                Exit Sub
            End If
        End If
        If Me.ActiveControl Is cmdCancel Then Exit Sub


        If EvaluateToDouble(TxtSlDepth.Text) <= 0 Then
            MsgBox(resManager.GetString("DepthShouldBeGreaterThanZero"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            eventArgs.Cancel = True
            TxtSlDepth.Focus()
        Else
            If Not ValidateSlotDepth(TxtSlDepth.Text) Then
                eventArgs.Cancel = True
            Else
                DrawSlotPreviewGraphics(oNewCavityCenterPt)
                ' ctrl is still Me.ActiveControl here, because in this handler it is not replaced
                ' by the split container's child.
                ctrl.Focus()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Ticking the box turns face picking off, clears the port list and limits SolidWorks selection
    ''' to cavities. Unticking it restores the filters. Every error is swallowed, so a failure here
    ''' leaves the checkbox state as the user set it.
    ''' </summary>
    Private Sub chkConnectSlotTo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConnectSlotTo.CheckedChanged
        Try
            ChangeAppearanceOfCheckBoxForWin11(chkConnectSlotTo)
            If chkConnectSlotTo.Checked Then
                If chkSlectface.Checked Then chkSlectface.Checked = False
                Try
                    ComboConnectingCavity1Port.Items.Clear()
                Catch ex As Exception

                End Try

                SetCavitySelectionFilters(swApp)

            Else
                ResetSelectionFilters(swApp)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' An index of -1, as when the port list has been cleared, is ignored. Only a real port choice
    ''' recalculates the slot for the connecting cavity.
    ''' </summary>
    Private Sub ComboConnectingCavity1Port_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboConnectingCavity1Port.SelectedIndexChanged
        If ComboConnectingCavity1Port.SelectedIndex >= 0 Then
            UpdateSlotForConnectingCavity()
        End If
    End Sub

End Class
