Option Strict Off
Option Explicit On

Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

    'This flag is set to True, when the Footprint is invalid.

    'Adding collection of suppressed cavities

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        Dim TempVar As Boolean
        ' All four boxes must be numeric before anything runs. The first failing box gets focus,
        ' and later numeric comparisons and unit conversions rely on this.
        If IsNumeric(txtDistX.Text) = False Then
            MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            txtDistX.Focus()
            Exit Sub
        End If
        If IsNumeric(txtDistY.Text) = False Then
            MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            txtDistY.Focus()
            Exit Sub
        End If
        If IsNumeric(txtIncDistX.Text) = False Then
            MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            txtIncDistX.Focus()
            Exit Sub
        End If
        If IsNumeric(txtIncDistY.Text) = False Then
            MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            txtIncDistY.Focus()
            Exit Sub
        End If

        'Adding new condition of checking slot is lying within the parent circle, start
        If IsSlotSelected Then
            ' Runs before any model change, so a rejected slot leaves the part untouched and the
            ' dialog open.
            If Not IsSlotWithInParentCavDrill(GetSlotParentMaxDrillDia(pCavityData), MOrificePlug.evaluateCircleDia(oCavData.Circle0Angle), MOrificePlug.evaluateCircleDia(oCavData.Circle0Dia), MOrificePlug.evaluateCircleDia(oCavData.AngleAlpha), MOrificePlug.evaluateCircleDia(txtIncDistX.Text), MOrificePlug.evaluateCircleDia(txtIncDistY.Text)) Then
                MsgBox(resManager.GetString("SlotIsOutsideTheParentCavityMaximumDrillDiameter"), MsgBoxStyle.OkOnly, "MDTools")
                Exit Sub
            End If
        End If
        'Adding new condition of checking slot is lying within the parent circle, end

        System.Windows.Forms.Application.DoEvents()
        ' Graphics updates are off only while the highlight is removed, to avoid a visible repaint
        ' of the colour change.
        partDoc.ActiveView.EnableGraphicsUpdate = False
        'Calling this function to remove the highlight from the Cavity, FootPrint or VJ Line selected in browser.
        'Even after moving Seleted Entity, it remains colored and does not revert to original
        'color and don't return to the original arry. if find color of entity before moving it
        'and return colored entity to original color after moving is colsed at runtime.
        CommonFunctions.RemoveHighLightFromCavity(oCavData.swFeature)
        partDoc.ActiveView.EnableGraphicsUpdate = True

        'if Slot Is Selected then check whether incr in X and Y is equal to 0. If yes put it to the zero tolerance value Start
        If IsSlotSelected Then
            ' With Option Strict Off the text is converted to a number for this test, so "0.0"
            ' also matches. The IsNumeric checks above keep the conversion from throwing. The slot
            ' check at 69 has already run with the unreplaced zero.
            If txtIncDistX.Text = 0 Then
                txtIncDistX.Text = ZeroTolrenceValue
            End If

            If txtIncDistY.Text = 0 Then
                txtIncDistY.Text = ZeroTolrenceValue
            End If
        End If
        'if Slot Is Selected then check whether incr in X and Y is equal to 0. If yes put it to the zero tolerance value End

        TempVar = True
        ' Everything below runs only when the location change reports success; otherwise the
        ' dialog stays open.
        If changeCavityLocation(TempVar, False, False, True) Then 'If cavity move is successful

            'Unsuppressing the suppressed cavities and footprints
            If oSuppressedCavColl.Count > 0 And oCavData.IsVirtual = False Then
                Dim intCounter As Short
                For intCounter = 1 To oSuppressedCavColl.Count
                    Call oLayoutVariables.SuppressUnSuppressCavityOrFP(swApp, oSuppressedCavColl.Item(intCounter), False)
                Next
            End If
            System.Windows.Forms.Application.DoEvents()

            'Moving the point at center of updated passed cavity to original coordinate system so that we get its exact coordinates
            oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

            Dim oFootPrintCavCenterPoint As SolidWorks.Interop.sldworks.MathPoint
            Dim oDistToBeMovedByFootPrint As SolidWorks.Interop.sldworks.MathVector
            If oCavData.IsFootPrint = True And (oCavData.CavityID <> oCavData.FootPrintID) Then
                If oCavData.CavityCenterModelCord(oFootPrintCavCenterPoint) Then
                    'Moving the point at center of Footprint cavity to original coordinate system so that we get its exact coordinates
                End If
                oFootPrintCavCenterPoint = oFootPrintCavCenterPoint.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
                ' Offset between the requested centre and the footprint cavity's own centre, both
                ' in the oCoordSystem frame. At 144 it is added to the parent's centre, so the
                ' parent moves by the same amount. Example: child (10,5) to (14,5) gives (4,0),
                ' and a parent at (20,20) goes to (24,20).
                oDistToBeMovedByFootPrint = oNewCavityCenter.Subtract(oFootPrintCavCenterPoint)

                ' Fills oCav with the footprint's parent. On failure the dialog closes and
                ' MoveCavityV2 is never reached.
                If oCavData.GetFootPrintParentCavity(oCav) = True Then
                Else
                    oCavData = Nothing
                    MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    bInvalidFootprint = True
                    Me.Close()
                    Exit Sub
                End If

                ' oCavData is replaced by the footprint's parent cavity, so from here the move,
                ' IsVirtual, the second unsuppress pass and the drawing change flags all refer to
                ' that parent.
                oCavData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)
                If oCavData.PrepareCavityForRead = False Then
                    MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    bInvalidFootprint = True
                    Exit Sub
                End If
                'Recalculating Cavity center after change parent is activatied
                If oCavData.IsSunCavity = False Then
                    If oCavData.CavityCenterModelCord(oNewCavityCenter) Then
                    End If
                Else
                    oNewCavityCenter = oCavData.getCavityCenterPointOnFace(swApp.GetMathUtility())
                End If

                oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
                oNewCavityCenter = oNewCavityCenter.AddVector(oDistToBeMovedByFootPrint)


                ' Bounds are inclusive and in the oCoordSystem frame, which is why the centre was
                ' inverse-transformed first. Outside them the form closes without calling
                ' MoveCavityV2, although changeCavityLocation and the unsuppress pass have already
                ' run.
                If oNewCavityCenter.ArrayData(0) >= minX And oNewCavityCenter.ArrayData(0) <= maxX And oNewCavityCenter.ArrayData(1) >= minY And oNewCavityCenter.ArrayData(1) <= maxY Then
                    ' Back to the model frame before the point is passed to MoveCavityV2.
                    oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation)
                Else
                    Me.Close()
                    Exit Sub
                End If
            Else
                'Checking if cavity center after the move is within the outline.
                If oNewCavityCenter.ArrayData(0) >= minX And oNewCavityCenter.ArrayData(0) <= maxX And oNewCavityCenter.ArrayData(1) >= minY And oNewCavityCenter.ArrayData(1) <= maxY Then
                    oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation)
                Else
                    Me.Close()
                    Exit Sub
                End If
            End If

            ' The flag is a form field, so a value set before this click also closes the form
            ' here.
            If bInvalidFootprint = True Then
                Me.Close()
                Exit Sub
            End If

            ' From here to the end of the Sub a failing call is skipped and the next statement
            ' runs, so the restore steps at 258-265 and 278-288 still run after a failed move.
            On Error Resume Next

            ' Virtual cavities open the undo record and suspend the tree and graphics here, and
            ' close them at 278-288. Non-virtual slots do the same inside 187-265. Non-virtual
            ' non-slot moves get no undo record.
            If oCavData.IsVirtual = True Then
                partDoc.Extension.StartRecordingUndoObject()
                partDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                partDoc.ActiveView.EnableGraphicsUpdate = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
            End If
            'Code for moving cavities
            If Not (IsSlotSelected) Then
                oCavData.MoveCavityV2(oNewCavityCenter, oCavData.IsSunCavity)
            Else
                'fix for DRSV78.
                If (oCavData.IsVirtual) Then
                    oCavData.MoveCavityV2(oNewCavityCenter, oCavData.IsSunCavity)
                Else
                    partDoc.Extension.StartRecordingUndoObject()
                    partDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    partDoc.ActiveView.EnableGraphicsUpdate = False
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)
                    Dim oslotSketch As SolidWorks.Interop.sldworks.Sketch
                    oCavData.GetSlotSketch(oslotSketch)
                    Dim oparentpoint As SolidWorks.Interop.sldworks.MathPoint
                    pCavityData.CavityCenterModelCord(oparentpoint)
                    ' A sketch point coincident with the parent's centre means the slot is tied to
                    ' the parent. Its relation and dimensions are removed before the move and
                    ' recreated by ConstrainCavity after it.
                    Dim oSketchPoint As SolidWorks.Interop.sldworks.SketchPoint = GetCoIncidentPoint(oslotSketch, oparentpoint)
                    'if co-incedent point is found then delete 
                    If oSketchPoint IsNot Nothing Then
                        DeleteCoIncedentConstraint(oslotSketch, oSketchPoint)
                        DeleteDimensioning(oslotSketch, oCavData)
                        'Move cavity 
                        oCavData.MoveCavityV2(oNewCavityCenter, oCavData.IsSunCavity)
                        'Add dimesnion and constraints again
                        ConstrainCavity(oCavData, pCavityData)
                    Else
                        If Not oCavData.Free8.Trim = "" Then
                            Dim oDist As SolidWorks.Interop.sldworks.MathVector = oparentpoint.ConvertToVector().Subtract(oCavityCenter.ConvertToVector())
                            Dim oDist1 As SolidWorks.Interop.sldworks.MathVector = oparentpoint.ConvertToVector().Subtract(oNewCavityCenter.ConvertToVector())
                            ' Compares the signs of parent-to-old and parent-to-new centre on each
                            ' axis. If the slot stays on the same side of the parent on every
                            ' axis, only the existing dimension values are rewritten; otherwise
                            ' dimensions are rebuilt. Example: parent (0,0,0), old (5,3,0), new
                            ' (8,-2,0) gives (-5,-3,0) and (-8,2,0), so Y differs and the rebuild
                            ' branch runs. Math.Sign of 0 is 0, so a zero only matches another
                            ' zero.
                            If System.Math.Sign(oDist.ArrayData(0)) = System.Math.Sign(oDist1.ArrayData(0)) And System.Math.Sign(oDist.ArrayData(1)) = System.Math.Sign(oDist1.ArrayData(1)) And System.Math.Sign(oDist.ArrayData(2)) = System.Math.Sign(oDist1.ArrayData(2)) Then
                                If oslotSketch.Select2(False, 0) Then
                                    'if coincedent point not found then constrain sketch with parent point and move cavity as per sketch constraints.
                                    Dim arrDiemnsions() As String = oCavData.Free8.Split(";")
                                    If UBound(arrDiemnsions) > 0 Then
                                        Dim orignalDimX As String = arrDiemnsions(0)
                                        Dim orignalDimY As String = arrDiemnsions(1)
                                        partDoc.EditSketch()
                                        partDoc.ClearSelection2(True)
                                        Dim swDspDim As SolidWorks.Interop.sldworks.DisplayDimension
                                        swDspDim = oslotSketch.GetFirstDisplayDimension
                                        While (Not swDspDim Is Nothing)
                                            Dim swDim As SolidWorks.Interop.sldworks.Dimension
                                            swDim = swDspDim.GetDimension
                                            ' Dimension names are matched case-insensitively
                                            ' against the stored names.
                                            If swDim.Name.ToString.ToUpperInvariant = orignalDimX.ToUpperInvariant Then
                                                ' The dimension is set to the entered increment
                                                ' converted to internal units, not to the new
                                                ' absolute position. In this branch MoveCavityV2 is
                                                ' not called; the slot moves through its sketch
                                                ' dimensions on the rebuild at 256.
                                                swDim.SetSystemValue3(oUtil.ChangeValueInInternalUnit(txtIncDistX.Text, LengthUnit), 1, "")
                                            End If
                                            If swDim.Name.ToString.ToUpperInvariant = orignalDimY.ToUpperInvariant Then
                                                swDim.SetSystemValue3(oUtil.ChangeValueInInternalUnit(txtIncDistY.Text, LengthUnit), 1, "")
                                            End If
                                            swDspDim = oslotSketch.GetNextDisplayDimension(swDspDim)
                                        End While
                                    Else
                                        'Delete dimension and move cavity according to slot dimensional perameters , as slot originally does not have any sketch constraint.
                                        DeleteDimensioning(oslotSketch, oCavData)
                                        oCavData.MoveCavityV2(oNewCavityCenter, oCavData.IsSunCavity)
                                        ConstrainCavity(oCavData, pCavityData)
                                    End If
                                End If
                            Else
                                If Not oCavData.Free8.Trim = "" Then
                                    'Delete dimension and move cavity according to slot dimensional perameters , as slot originally does not have any sketch constraint.
                                    DeleteDimensioning(oslotSketch, oCavData)
                                    oCavData.MoveCavityV2(oNewCavityCenter, oCavData.IsSunCavity)
                                    ConstrainCavity(oCavData, pCavityData)
                                Else
                                    'if pre move slot is not constrained with parent point then move slot with new constraints. 
                                    oCavData.MoveCavityV2(oNewCavityCenter, oCavData.IsSunCavity)
                                    ConstrainCavity(oCavData, pCavityData)
                                End If
                            End If
                        Else
                            ' With no coincident point and an empty Free8, only constraints are
                            ' added and MoveCavityV2 is not called.
                            ConstrainCavity(oCavData, pCavityData)
                        End If
                    End If
                    partDoc.EditRebuild3()
                    'exit sketch edit 
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    partDoc.ActiveView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                    ' ClearUndoList then empties the undo list, including the entry just recorded.
                    partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("MoveCavity"), True)
                    partDoc.ClearUndoList()
                End If
            End If
            'End of Cavity move code


            If oSuppressedCavColl.Count > 0 And oCavData.IsVirtual = False Then
                Dim intCounter As Short
                For intCounter = 1 To oSuppressedCavColl.Count
                    Call oLayoutVariables.SuppressUnSuppressCavityOrFP(swApp, oSuppressedCavColl.Item(intCounter), False)
                Next
            End If

            If oCavData.IsVirtual = True Then
                partDoc.EditRebuild3()
                'exit sketch edit 
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                partDoc.ActiveView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("MoveCavity"), True)
                partDoc.ClearUndoList()
            End If

            ' Drawing change identifiers are stored only for non-virtual features.
            If oCavData.IsVirtual = False Then
                'Code added for Drawing Related part change identification. START
                Dim bIsFootPrintChange As Boolean
                bIsFootPrintChange = oCavData.IsFootPrint
                Dim bIsFunCavChange As Boolean
                bIsFunCavChange = (IIf(oCavData.Free6 = "1", True, False))
                Dim bIsPunchesChanged As Boolean
                Dim dAngleBeta As Double
                Dim colFrontUndercutCollection As New Collection
                Dim colUndercutCollection As New Collection
                Dim bIsUndercutChanged As Boolean
                Dim bIsUndercutAttached As Boolean

                'If Cavity Angle Beta is greater than zero then regenerate Front and Left Views.
                'Also check if Undercuts are attached with this cavity.

                dAngleBeta = CommonFunctions.EvaluateToDoubleT(oCavData.AngleBeta)
                ' Only a positive AngleBeta sets the undercut flag; zero or negative leaves it
                ' False.
                If dAngleBeta > 0 Then
                    bIsUndercutChanged = True
                End If
                colUndercutCollection = oCavData.GetUndercutsAttachedWithThisCavity
                If Not colUndercutCollection Is Nothing Then
                    If colUndercutCollection.Count > 0 Then
                        bIsUndercutAttached = True
                    End If
                End If

                Dim sChangeIdentifier As String
                sChangeIdentifier = VESTReadCavityData980.DrawingAnnotations.GetChangeIdentifierValue(partDoc)
                If sChangeIdentifier <> "" Then
                    ' An existing identifier containing "N" or "T" sets the punches flag without
                    ' looking up attached stampings.
                    If sChangeIdentifier.Contains("N") Or sChangeIdentifier.Contains("T") Then
                        bIsPunchesChanged = True
                        sChangeIdentifier = Nothing
                    Else
                        ' This and the instance at 333 are block-local and shadow the member of
                        ' the same name, so they never fill the oLayoutVariables tested at 343 and
                        ' 349.
                        Dim oLayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                        Dim oWorkingStampings As New Collection
                        If oLayoutVariables.IsStampingAttachedToCavityOrFP(oCavData, oWorkingStampings) = True Then
                            bIsPunchesChanged = True
                        End If
                        oWorkingStampings = Nothing
                    End If
                Else
                    Dim oLayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                    Dim oWorkingStampings As New Collection
                    If oLayoutVariables.IsStampingAttachedToCavityOrFP(oCavData, oWorkingStampings) = True Then
                        bIsPunchesChanged = True
                    End If
                    oWorkingStampings = Nothing
                End If
                VESTReadCavityData980.DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, VESTReadCavityData980.DrawingAnnotations.eChangeInPart.eIsCavityMoved, bIsFootPrintChange, bIsFunCavChange, bIsUndercutChanged, False, bIsPunchesChanged, bIsUndercutAttached, bIsPunchesChanged, False)
                'Code added for Drawing Related part change identification. END
                If oCavData.swFeature.GetErrorCode <> 0 Then
                    If oLayoutVariables Is Nothing Then
                        oLayoutVariables = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                    End If
                    oLayoutVariables.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavData.swFeature, oCavData.swFeature.Name, False)
                Else
                    Dim bIsFeatureSuppressed As Boolean = False
                    If oLayoutVariables Is Nothing Then
                        oLayoutVariables = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                    End If
                    Dim sFailedFeatureName As String = oLayoutVariables.GetFeatureFailedInBlock(swApp, partDoc, bIsFeatureSuppressed)
                    If Not sFailedFeatureName Is Nothing And sFailedFeatureName <> "" Then
                        oLayoutVariables.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavData.swFeature, sFailedFeatureName, bIsFeatureSuppressed)
                    End If
                End If
            End If
            System.Windows.Forms.Application.DoEvents()
            ' The collection is released so a closed form keeps no references to suppressed
            ' features.
            oSuppressedCavColl = Nothing
            Me.Close()

        End If

    End Sub

End Class
