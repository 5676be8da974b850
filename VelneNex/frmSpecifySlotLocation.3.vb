' Lets the user place a slot on a chosen face of a part and then inserts it. The X/Y text boxes,
' which the scroll bars step, are converted to internal units and mapped through the face
' coordinate system into a model-space centre point. That point moves the cavity preview and
' redraws the slot preview. Turning on face selection tears down the coordinate system,
' manipulator and previews so they can be rebuilt for a new face. OK checks the slot size against
' the cavity drill, settles the net name, removes the manipulator, runs the pending copy or cut
' command and draws the slot at the final point. The IsOK, isCancel and StopSelection flags are
' set here to record how the dialog ended.
Imports System.Math
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports VESTReadCavityData980.Extensions.classes
Imports VestLocalization
Imports VESTCavityGraphics980

Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

    'user clicked cancel button.

    Private Sub GetPortDataExcludingBottom(ByVal oCavity As CavityData)

        Dim iCount As Short

        ' Clears the combo first so that ports from a previously chosen cavity do not remain in
        ' the list.
        ComboConnectingCavity1Port.Items.Clear()

        ' Ports are numbered from 1, and each combo item is the port number itself. The diameter
        ' test compares text, so only the exact strings empty and "0" are left out.
        For iCount = 1 To oCavity.NumberOfPorts
            If oCavity.GetPortDiameter(iCount) <> "" And oCavity.GetPortDiameter(iCount) <> "0" And oCavity.GetPortDiameter(iCount) <> String.Empty Then
                ComboConnectingCavity1Port.Items.Add(iCount)
            End If
        Next

    End Sub
    Private Sub frmSpecifySlotLocation_Activated()
        ' Resets both result flags, so an activation starts with neither OK nor Cancel recorded.
        IsOK = False
        isCancel = False
    End Sub


    Private Sub scrX_Change(ByVal newScrollValue As Integer)
        ' The scroll bar's Tag holds its last seen position. Only the direction of movement
        ' matters, and each change moves the value by one Increment. For example, with Tag 5, new
        ' value 7, text "10", Increment 0.5 and nDecimalLocation 2, the text becomes "10.5" and
        ' Tag becomes 7.
        If newScrollValue <> CDbl(scrX.Tag) And IsNumeric(txtXVal.Text) Then
            If newScrollValue > CDbl(scrX.Tag) Then
                txtXVal.Text = System.Math.Round(CDbl(txtXVal.Text) + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrX.Tag) Then
                txtXVal.Text = System.Math.Round(CDbl(txtXVal.Text) - Increment, nDecimalLocation)
            End If
            scrX.Tag = newScrollValue
            ' Moves the previews to the new X without creating a new manipulator.
            ChangeCavityLocation()
        End If
        ' Set on every call, including when the position did not change or the text was not
        ' numeric.
        IsFirstTime = True
    End Sub
    Private Sub scrY_Change(ByVal newScrollValue As Integer)
        ' Same stepping rule as scrX_Change, applied to the Y value.
        If newScrollValue <> CDbl(scrY.Tag) And IsNumeric(txtYVal.Text) Then
            If newScrollValue > CDbl(scrY.Tag) Then
                txtYVal.Text = System.Math.Round(CDbl(txtYVal.Text) + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrY.Tag) Then
                txtYVal.Text = System.Math.Round(CDbl(txtYVal.Text) - Increment, nDecimalLocation)
            End If
            scrY.Tag = newScrollValue
            ChangeCavityLocation()
        End If
        IsFirstTime = True
    End Sub

    Private Sub ChangeCavityLocation(Optional ByVal SkipManipulatorUpdate As Boolean = False, Optional ByVal CreateNewManipulator As Boolean = False)
        Dim oPoint As MathPoint
        Dim dXval As Double
        Dim dYval As Double

        ' Both text boxes go through EvaluateCircleDia before the LengthUnit conversion, so the
        ' values are in internal units before the point is built.
        dXval = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtXVal.Text), LengthUnit)
        dYval = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtYVal.Text), LengthUnit)

        ' The point is in the face's local frame, lifted off the face by offsetZfromFace.
        oPoint = CreatePoint(swMathUtil, dXval, dYval, offsetZfromFace)

        ' Without a coordinate system, oNewCavityCenterPt keeps its previous value.
        If oPoint IsNot Nothing And oCoordinateSystem IsNot Nothing Then
            oNewCavityCenterPt = oPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)
        End If

        oPoint = Nothing

        ' The previews are moved only when both graphics objects exist. After face selection has
        ' cleared them, only the centre point is updated.
        If oGraphics IsNot Nothing And oSlotGraphics IsNot Nothing Then
            ' The transform has an identity rotation, scale 1 and translation oPointToInsert minus
            ' the new centre, and is then inverted. For a pure translation, inverting just flips
            ' the sign. For example, an insert point at the origin and a centre at (0.01,0,0) give
            ' (-0.01,0,0), and the inverse moves the graphics by +0.01.
            oGraphics.TransformGraphics(swMathUtil.ComposeTransform _
                                        (CreateVector(swMathUtil, 1, 0, 0), _
                                         CreateVector(swMathUtil, 0, 1, 0), _
                                         CreateVector(swMathUtil, 0, 0, 1), _
                                         CreateVector(swMathUtil, -oNewCavityCenterPt.ArrayData(0) + oPointToInsert.ArrayData(0), _
                                                      -oNewCavityCenterPt.ArrayData(1) + oPointToInsert.ArrayData(1), _
                                                      -oNewCavityCenterPt.ArrayData(2) + oPointToInsert.ArrayData(2)), 1).Inverse)

            oGraphics.showGraphics()
            DrawSlotPreviewGraphics(oNewCavityCenterPt)

        End If

        ' Manipulator errors are swallowed. OK passes SkipManipulatorUpdate after it has already
        ' removed the manipulator.
        Try
            If (Not SkipManipulatorUpdate) Then
                UpdateManipulatorPosition(CreateNewManipulator)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify

        ' Sends each new selection to the face-selection handler while that box is checked.
        ' Otherwise it goes to the connect-slot handler, and only when that box is checked.
        If chkSlectface.CheckState = CheckState.Checked Then
            chkSlectface_CheckStateChanged()
        Else

            If chkConnectSlotTo.CheckState = CheckState.Checked Then
                chkConnectSlotTo_CheckedChanged()
            End If
        End If

    End Function

    Private Sub chkSlectface_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSlectface.CheckedChanged
        Dim swSelMgr As SelectionMgr
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(chkSlectface)
        ' Picking a new face drops the connecting cavity and its ports. It locks the rotation and
        ' connection groups and leaves only X/Y editing.
        If chkSlectface.CheckState = CheckState.Checked Then
            oConnectingCavity = Nothing
            ComboConnectingCavity1Port.Items.Clear()
            GroupBox1.Enabled = False
            FrRotation.Enabled = False
            grpConnectSlotTo.Enabled = False
            scrX.Enabled = True
            txtXVal.Enabled = True
            scrY.Enabled = True
            txtYVal.Enabled = True

            ' Each cleanup has its own Try, so one failure does not skip the rest, and its Finally
            ' always clears the reference.
            Try
                If oCoordinateSystem IsNot Nothing Then
                    oCoordinateSystem.CleanUP()
                End If
            Catch ex As Exception

            Finally
                oCoordinateSystem = Nothing
                ' A fresh coordinate system is created for the part right away and replaces the
                ' one that was cleaned up.
                oCoordinateSystem = New CoordinateSystem(swApp, oPartDoc)
            End Try

            Try
                If swManip IsNot Nothing Then
                    swManip.Remove()
                End If
            Catch ex As Exception

            Finally
                swManip = Nothing
            End Try

            Try
                If oSlotGraphics IsNot Nothing Then
                    oSlotGraphics.CleanUP()
                End If
            Catch ex As Exception

            Finally
                oSlotGraphics = Nothing
            End Try


            Try
                If oGraphics IsNot Nothing Then
                    oGraphics.CleanUP()
                End If
            Catch ex As Exception

            Finally
                oGraphics = Nothing
                ' Redraws so the removed previews disappear from the view.
                oPartDoc.GraphicsRedraw2()

            End Try

            swSelMgr = swApp.ActiveDoc.SelectionManager
            ' Any existing selection is cleared while StopSelection is raised. The box is already
            ' checked, so setting Checked to True again raises no second CheckedChanged.
            If swSelMgr.GetSelectedObjectCount2(0) > 0 Then
                StopSelection = True
                swApp.ActiveDoc.clearselection2(True)
                chkSlectface.Checked = True
                StopSelection = False
            End If

            ' Limits picking to faces and puts the document into pick mode for the user's next
            ' click.
            CommonFunctions.SetFaceSelectionFilters(swApp, False)
            swApp.ActiveDoc.SetPickMode()

        Else
            'Code to enable all selection filters
            CommonFunctions.ResetSelectionFilters(swApp)

        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Releases both previews before flagging cancel. Both flags are set before Close.
        If oGraphics IsNot Nothing Then
            oGraphics.CleanUP()
        End If
        If oSlotGraphics IsNot Nothing Then
            oSlotGraphics.CleanUP()
        End If
        oGraphics = Nothing
        oSlotGraphics = Nothing
        isCancel = True
        StopSelection = True
        Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Port As Integer
        Dim sSlotNetName As String
        Dim DrillIndex As Integer, SlotDepth As Double

        ' Format checks run in the order diameter, depth, width, X, Y. The first failing field
        ' gets focus and OK is abandoned.
        If Not IsNumeric(TxtSlDia.Text) Then
            MsgBox(resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            TxtSlDia.Focus()
            Exit Sub
        ElseIf Not IsNumeric(TxtSlDepth.Text) Then
            MsgBox(resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            TxtSlDepth.Focus()
            Exit Sub
        ElseIf Not IsNumeric(TxtSlwidth.Text) Then
            MsgBox(resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            TxtSlwidth.Focus()
            Exit Sub
        ElseIf Not IsNumeric(txtXVal.Text) Then
            MsgBox(resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            txtXVal.Focus()
            Exit Sub
        ElseIf Not IsNumeric(txtYVal.Text) Then
            MsgBox(resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            txtYVal.Focus()
            Exit Sub
        End If

        ' Positivity is checked next, in the order diameter, width, depth.
        If Not EvaluateToDouble(TxtSlDia.Text) > 0 Then
            MsgBox(resManager.GetString("DiameterShouldBeGreaterThanZero"), MsgBoxStyle.Information, "MDTools")
            TxtSlDia.Focus()
            Exit Sub
        ElseIf Not EvaluateToDouble(TxtSlwidth.Text) > 0 Then
            MsgBox(resManager.GetString("WidthShouldBeGreaterThanZero"), MsgBoxStyle.Information, "MDTools")
            TxtSlwidth.Focus()
            Exit Sub
        ElseIf Not EvaluateToDouble(TxtSlDepth.Text) > 0 Then
            MsgBox(resManager.GetString("DepthShouldBeGreaterThanZero"), MsgBoxStyle.Information, "MDTools")
            TxtSlDepth.Focus()
            Exit Sub
        End If

        ' Range checks follow. The width check is called with False as its second argument.
        If Not ValidateSlotDia(TxtSlDia.Text) Then
            TxtSlDia.Focus()
            Exit Sub
        End If
        If Not ValidateSlotDepth(TxtSlDepth.Text) Then
            TxtSlDepth.Focus()
            Exit Sub
        End If

        If Not ValidateSlotWidth(TxtSlwidth.Text, False) Then
            TxtSlwidth.Focus()
            Exit Sub
        End If

        'To check if Slot lies inside cavity or not.
        '---------------------------------------------Start of New Code BD-5791-----------------------------------------
        Dim oReadCavityData As New CavityData(swApp, oCavity.swFeature, partDoc, LengthUnit)
        Dim VDrillDia As Double
        Dim ComputedAngle As Double
        ' A DrillIndex of 0 means no circles are defined.
        If oReadCavityData.PrepareCavityForRead Then

            DrillIndex = oReadCavityData.GetDrillIndex()
            If DrillIndex = 0 Then 'means 0 circles defined
                SlotDepth = 0
            Else
                Dim i As Integer
                ' Walks back from the circle before DrillIndex to the nearest circle with a
                ' positive diameter. Its depth is taken, plus circle 0's depth for indices other
                ' than 0 and 12, minus the offset for a sun cavity.
                For i = DrillIndex - 1 To 0 Step -1
                    If EvaluateToDouble(oReadCavityData.GetCircleDia(i)) > 0 Then
                        SlotDepth = EvaluateToDouble(oReadCavityData.GetCircleDepth(i))
                        If i <> 0 And i <> 12 Then
                            SlotDepth = SlotDepth + EvaluateToDouble(oReadCavityData.GetCircleDepth(0))
                        End If
                        If oReadCavityData.IsSunCavity Then SlotDepth -= EvaluateToDouble(oReadCavityData.OffsetDistance)
                        VDrillDia = (EvaluateToDouble(oReadCavityData.GetCircleDia(i)) - EvaluateToDouble(oReadCavityData.GetCircleDia(i + 1))) / 2

                        ' The cone term is half the diameter step divided by tan(angle). An angle
                        ' that rounds to 90.0 adds nothing, which avoids tan(90°). For example,
                        ' diameters 10 and 6 at 45° add 2.
                        ComputedAngle = IIf(System.Math.Round(EvaluateToDouble(oReadCavityData.GetCircleAngle(i)), 1) = 90.0, 0, VDrillDia / Math.Tan(EvaluateToDouble(oReadCavityData.GetCircleAngle(i)) * Math.PI / 180))
                        SlotDepth = SlotDepth + ComputedAngle
                        Exit For
                    End If
                Next
            End If
        End If


        SlotDepth = System.Math.Round(SlotDepth, 3)
        ' The depth limit is the drill depth plus the drill-tip cone depth, which is radius over
        ' tan(angle). For example, drill diameter 8 at 45° with depth 20 gives 24. A sun cavity
        ' then subtracts its offset.
        VDrillDia = EvaluateToDouble(oReadCavityData.GetCircleDia(DrillIndex)) / 2
        ComputedAngle = IIf(System.Math.Round(EvaluateToDouble(oReadCavityData.GetCircleAngle(DrillIndex)), 1) = 90.0, 0, VDrillDia / Math.Tan(EvaluateToDouble(oReadCavityData.GetCircleAngle(DrillIndex)) * Math.PI / 180))
        SlotDepth = EvaluateToDouble(oReadCavityData.GetDrillDepth) + ComputedAngle
        If oReadCavityData.IsSunCavity Then
            SlotDepth -= EvaluateToDouble(oReadCavityData.OffsetDistance)
        End If
        ' The slot is accepted only if it goes deeper than that limit, or if width plus diameter
        ' exceeds the drill diameter. For example, with a drill of 10, width 3 plus diameter 6
        ' gives 9. A depth of 5 against a limit of 24 therefore lies inside and is rejected.
        If EvaluateToDouble(TxtSlDepth.Text) > SlotDepth Or EvaluateToDouble(TxtSlwidth.Text) + EvaluateToDouble(TxtSlDia.Text) > EvaluateToDouble(oReadCavityData.GetDrillDia) Then
        Else
            MsgBox(resManager.GetString("SlotLiesInsideTheCavityIncreaseSlotWidthOrHeight"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
        '---------------------------------------------End of New Code BD-5791-----------------------------------------
        If CommonFunctions.UCaseN(oCavityStruct.CavityType) <> "PORT" And CommonFunctions.UCaseN(oCavityStruct.CavityType) <> "DH" And CommonFunctions.UCaseN(oCavityStruct.CavityType) <> "BH" Then
            '------To get the first occurance of a port which is NOT assigned a diameter.
            Dim intCount As Integer
            ' For types other than PORT, DH and BH, the first port whose diameter evaluates to 0
            ' is used. If there is none, Port stays 0.
            For intCount = 1 To oCavityStruct.NumberofPorts
                If evaluateCircleDia(oCavityStruct.GetPortDiameter(intCount)) = 0 Then
                    Port = intCount
                    Exit For
                End If
            Next intCount
            '------End of determining the unused port.
        Else
            ' PORT, DH and BH cavities always use port 1.
            Port = 1
        End If
        Try
            If oInsertCavityFormObj IsNot Nothing Then
                If CommonFunctions.UCaseN(oCavityStruct.CavityType) <> "BH" Then
                    ' Ports 1 to 6 map to net-name boxes _0 to _5. Port 0 matches no case and
                    ' leaves the name empty. BH cavities are skipped.
                    Select Case Port
                        Case 1
                            sSlotNetName = oInsertCavityFormObj._txtNetName_0.Text
                        Case 2
                            sSlotNetName = oInsertCavityFormObj._txtNetName_1.Text
                        Case 3
                            sSlotNetName = oInsertCavityFormObj._txtNetName_2.Text
                        Case 4
                            sSlotNetName = oInsertCavityFormObj._txtNetName_3.Text
                        Case 5
                            sSlotNetName = oInsertCavityFormObj._txtNetName_4.Text
                        Case 6
                            sSlotNetName = oInsertCavityFormObj._txtNetName_5.Text
                    End Select
                End If
            End If
        Catch ex As Exception

        End Try

        ' Different net names, compared without regard to case or surrounding spaces, need
        ' confirmation. Declining closes the form with IsOK still False.
        If Trim(sOriginalNetName) <> "" And sNetNameCavity1 <> "" Then
            If CommonFunctions.UCaseN(Trim(sNetNameCavity1)) <> CommonFunctions.UCaseN(Trim(sOriginalNetName)) Then
                If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "MDTools") <> MsgBoxResult.Ok Then
                    Close()
                    Exit Sub
                End If
            End If
        End If
        ' Otherwise the slot takes the net name already stored in the slot structure.
        If NetMismatchExist And SlotNetName.Trim <> "" Then 'To be checked
            UpdateCavityNet(SlotNetName)
        Else
            SlotNetName = oSlotStruct.Port1NetName
        End If

        ' Set before teardown, so any path that ends after this point counts as accepted.
        IsOK = True

        'Exiting from Manipulator.
        Try
            ' The drag handler and triad are only released, while the manipulator is also removed
            ' from the model.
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
        Catch ex As Exception

        End Try

        Try
            If IsNumeric(txtXVal.Text) And IsNumeric(txtYVal.Text) Then
                ' Passes True so the final centre point is recomputed without touching the
                ' manipulator that was just removed.
                ChangeCavityLocation(True)
            Else
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        If chkSlectface.Checked = True Then
            ' Unchecking runs the face box's Else branch, which restores the selection filters.
            chkSlectface.Checked = False
        End If
        ' Releasing the WithEvents document stops NewSelectionNotify from reaching this form.
        oPartDoc = Nothing
        isCancel = False
        StopSelection = True

        Try
            ' Locks both buttons while the slot is inserted. They are unlocked again only if
            ' insertion fails.
            cmdOK.Enabled = False
            cmdCancel.Enabled = False
        Catch ex As Exception

        End Try
        ' Hides the bottom-port previews of both cavities in the part.
        If oBottomPrtCav1 IsNot Nothing Then
            oBottomPrtCav1.Hide(partDoc)
            oBottomPrtCav1 = Nothing
        End If
        If oBottomPrtCav2 IsNot Nothing Then
            oBottomPrtCav2.Hide(partDoc)
            oBottomPrtCav2 = Nothing

        End If


        Try

            'To add slot structure
            oSlotStruct.Circle0Depth = CDbl(TxtSlDepth.Text)
            ' The slot width is stored in Circle0Angle. AngleAlpha is 0 when Option0 is checked,
            ' otherwise 90.
            oSlotStruct.Circle0Dia = CDbl(TxtSlDia.Text)
            oSlotStruct.Circle0Angle = CDbl(TxtSlwidth.Text)
            oSlotStruct.AngleAlpha = IIf(Option0.Checked = True, 0, 90)
            oSlotStruct.Port1NetName = SlotNetName


            ' The final centre point becomes the insertion point for DrawSlot.
            If oNewCavityCenterPt IsNot Nothing Then
                oPointToInsert = oNewCavityCenterPt
            End If
            ' The command name must match exactly. For a copy, the copy runs first, then the slot
            ' gets a new GUID and "?" as its machining ID.
            If strCommandName = "Copy Cavity" Then
                oCopyCavityFormObj.ExecuteCopyCavity(cavityobj, False)
                Dim oCavity As New CavityByRevolution(swApp, partDoc, LengthUnit)
                If Not oSlotStruct Is Nothing Then
                    oSlotStruct.CavityID = EnumAndConst.GetGUID()
                    oCavity.DrawSlot(oPointToInsert, oCavityStruct.CavityID, oSlotStruct.Circle0Dia, oSlotStruct.Circle0Depth, oSlotStruct.Circle0Angle, oSlotStruct.AngleAlpha, oSlotStruct.Port1NetName, oSlotStruct.ComponentID, oCavity.GetMachiInfoInArray(oSlotStruct), "?", oSlotStruct.CavityID)
                End If
            ElseIf strCommandName = "Cut Cavity" Then
                ' For a cut, the slot is drawn with its existing machining ID and cavity ID.
                oCutCavityFormObj.ExecuteCutCavity(False)
                Dim oCavity As New CavityByRevolution(swApp, partDoc, LengthUnit)
                If Not oSlotStruct Is Nothing Then
                    oCavity.DrawSlot(oPointToInsert, oCavityStruct.CavityID, oSlotStruct.Circle0Dia, oSlotStruct.Circle0Depth, oSlotStruct.Circle0Angle, oSlotStruct.AngleAlpha, oSlotStruct.Port1NetName, oSlotStruct.ComponentID, oCavity.GetMachiInfoInArray(oSlotStruct), oSlotStruct.CavityIDMachining, oSlotStruct.CavityID)
                End If
            End If

            ' Fetches the active document again, because oPartDoc was released above.
            oPartDoc = swApp.ActiveDoc
            If IsVirtualCavity Then
                oPartDoc.EditRebuild()
            End If

            If Not IsVirtualCavity Then
                Try
                    ' Failures in activating the browser are ignored and do not stop the form from
                    ' closing.
                    Dim addinObj As Object = swApp.GetAddInObject("VESTMDTools980.SwAddin")
                    addinObj.ActivateBrowser()
                Catch
                End Try
            End If

            Close()
        Catch ex As Exception
            ' Any failure leaves the form open with both buttons enabled again, while IsOK stays
            ' True.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            Try
                cmdOK.Enabled = True
                cmdCancel.Enabled = True
            Catch ex2 As Exception

            End Try
        End Try
    End Sub

End Class
