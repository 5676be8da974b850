' Lets the user pick, in a SolidWorks part, a planar face and point at which to insert a cavity,
' two references for its X and Y position, and a cavity to keep a wall thickness against. Each
' check-box routine acts only while its box is Checked. It reads the most recent entry in
' swSelMgr, stores the accepted entity in form-level fields, and unchecks the box once a usable
' pick is recorded. The face pick runs InitalizeData to build the face coordinate system and fill
' the position and diameter fields, then draws the preview graphics and enables the remaining
' controls. X and Y reference picks end in UpdateReference, with isX telling it which axis
' changed.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityGraphics980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980
Imports VESTDRC980
Imports VestLocalization

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accepts one of four picks for the X reference: a straight edge, which is kept in Reference1
    ''' with no cavity; a curved edge next to an accepted cavity feature; a face; or a body feature.
    ''' Only a successful pick unchecks the box, sets isX and calls UpdateReference; otherwise the
    ''' box stays checked for another try.
    ''' </summary>
    Private Sub chkSelectReferenceX_CheckStateChanged()
        If chkSelectReferenceX.CheckState = CheckState.Checked Then
            Dim AlreadyHandled As Boolean = False
            ' Restricts picking to edges, faces and body features while the box is checked, so
            ' these are the only entity types the branches below must handle.
            Dim filt(2) As Integer
            filt(0) = swSelectType_e.swSelEDGES
            filt(1) = swSelectType_e.swSelFACES
            filt(2) = swSelectType_e.swSelBODYFEATURES

            swApp.SetSelectionFilters(filt, True)

            If swSelMgr Is Nothing Then
                Exit Sub
            End If

            If StopSelection Then
                Exit Sub
            End If
            ' SolidWorks selection indices are 1-based, so using the count as the index reads the
            ' newest pick; with three entities selected, index 3 is the last one clicked.
            If swSelMgr.GetSelectedObjectCount() > 0 Then
                Dim swCurve As Curve
                Dim swFace As Face2
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelEDGES Then
                    Reference1 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                    swCurve = Reference1.GetCurve()
                    ' A straight edge is itself the reference: Reference1 keeps the edge, and any
                    ' previously found cavity is dropped.
                    If swCurve.IsLine = True Then
                        Reference1Cavity = Nothing
                        AlreadyHandled = True
                    Else
                        ' A curved edge is treated as the rim of a cavity. The face at the lower
                        ' array bound is tried first, and the face at the upper bound is used only
                        ' if the first is Nothing or belongs to a feature of another type.
                        Dim swFaceArr As Object = Reference1.GetTwoAdjacentFaces2()
                        If Not IsNothing(swFaceArr) Then
                            swFace = swFaceArr(LBound(swFaceArr))
                            If Not swFace Is Nothing Then
                                Reference1Cavity = swFace.GetFeature
                                ' Accepts "RevCut" or "BaseBody" by GetTypeName, or "AdvHoleWzd"
                                ' by GetTypeName2 compared case-insensitively. Because Or is used,
                                ' all three calls run even when the first test already matches.
                                If Reference1Cavity.GetTypeName() = "RevCut" Or Reference1Cavity.GetTypeName() = "BaseBody" Or Reference1Cavity.GetTypeName2().ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                    Reference1CavityFace = swFace
                                    AlreadyHandled = True
                                Else
                                    swFace = swFaceArr(UBound(swFaceArr))
                                    If Not swFace Is Nothing Then
                                        Reference1Cavity = swFace.GetFeature
                                        If Reference1Cavity.GetTypeName() = "RevCut" Or Reference1Cavity.GetTypeName() = "BaseBody" Or Reference1Cavity.GetTypeName2().ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                            Reference1CavityFace = swFace
                                            AlreadyHandled = True
                                        Else
                                            Reference1Cavity = Nothing
                                            AlreadyHandled = False

                                        End If
                                    Else
                                        Reference1Cavity = Nothing
                                        AlreadyHandled = False
                                    End If
                                End If
                            Else
                                ' The lower-bound face was Nothing, so only the other adjacent
                                ' face is examined.
                                swFace = swFaceArr(UBound(swFaceArr))
                                If Not swFace Is Nothing Then
                                    Reference1Cavity = swFace.GetFeature
                                    If Reference1Cavity.GetTypeName() = "RevCut" Or Reference1Cavity.GetTypeName() = "BaseBody" Or Reference1Cavity.GetTypeName2().ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                        Reference1CavityFace = swFace
                                        AlreadyHandled = True
                                    Else
                                        Reference1Cavity = Nothing
                                        AlreadyHandled = False
                                    End If
                                Else
                                    Reference1Cavity = Nothing
                                    AlreadyHandled = False
                                End If
                            End If
                        Else
                            ' The edge returned no adjacent faces, so the pick is rejected and the
                            ' box stays checked.
                            Reference1Cavity = Nothing
                            AlreadyHandled = False
                        End If
                        ' After a curved edge the reference is carried by Reference1Cavity and
                        ' Reference1CavityFace, so the edge itself is released.
                        Reference1 = Nothing
                    End If
                    swCurve = Nothing
                Else
                    ' A face pick stores both the face and its owning feature. A body-feature pick
                    ' stores only the feature, so Reference1CavityFace keeps whatever it held
                    ' before.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelFACES Then
                        swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                        Reference1CavityFace = swFace
                        Reference1Cavity = swFace.GetFeature
                        swFace = Nothing
                        AlreadyHandled = True
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelBODYFEATURES Then
                        Reference1Cavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                        AlreadyHandled = True
                    End If

                    ' The feature type is checked against the mode. In virtual-cavity mode only
                    ' "BaseBody" is accepted; otherwise only "RevCut" or "AdvHoleWzd". Anything
                    ' else clears the cavity and leaves the box checked.
                    If Not Reference1Cavity Is Nothing Then
                        If IsVirtualCavity Then
                            If Reference1Cavity.GetTypeName() <> "BaseBody" Then
                                AlreadyHandled = False
                                Reference1Cavity = Nothing
                            End If
                        Else
                            If Reference1Cavity.GetTypeName() <> "RevCut" And Reference1Cavity.GetTypeName2().ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant Then
                                AlreadyHandled = False
                                Reference1Cavity = Nothing
                            End If
                        End If
                    End If
                    ' Face and feature picks are not edge references, so Reference1 is cleared.
                    Reference1 = Nothing
                End If

                ' The routine acts only on Checked, so if the uncheck below runs it again, that
                ' pass does nothing.
                If AlreadyHandled Then
                    chkSelectReferenceX.CheckState = CheckState.Unchecked
                    ' isX True tells UpdateReference that the X reference changed; the Y routine
                    ' passes False.
                    isX = True
                    UpdateReference()
                End If
                swCurve = Nothing
                swFace = Nothing
            Else
                ' Nothing is selected yet, so the box stays checked and the routine waits for the
                ' next run.
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the X routine for the Y reference, writing Reference2, Reference2Cavity and
    ''' Reference2CavityFace and setting isX False. Here the selection filter is applied after the
    ''' swSelMgr check rather than before it.
    ''' </summary>
    Private Sub chkSelectReferenceY_CheckStateChanged()
        If chkSelectReferenceY.CheckState = CheckState.Checked Then
            Dim filt(2) As Integer
            If swSelMgr Is Nothing Then
                Exit Sub
            End If
            Dim AlreadyHandled As Boolean = False
            filt(0) = swSelectType_e.swSelEDGES
            filt(1) = swSelectType_e.swSelFACES
            filt(2) = swSelectType_e.swSelBODYFEATURES


            swApp.SetSelectionFilters(filt, True)
            If StopSelection Then
                Exit Sub
            End If
            If swSelMgr.GetSelectedObjectCount() > 0 Then
                Dim swCurve As Curve
                Dim swFace As Face2
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelEDGES Then
                    Reference2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                    swCurve = Reference2.GetCurve()
                    If swCurve.IsLine = True Then
                        Reference2Cavity = Nothing
                        AlreadyHandled = True
                    Else
                        Dim swFaceArr As Object = Reference2.GetTwoAdjacentFaces2()
                        If Not IsNothing(swFaceArr) Then
                            swFace = swFaceArr(LBound(swFaceArr))
                            If Not swFace Is Nothing Then
                                Reference2Cavity = swFace.GetFeature
                                If Reference2Cavity.GetTypeName() = "RevCut" Or Reference2Cavity.GetTypeName() = "BaseBody" Or Reference2Cavity.GetTypeName2().ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                    Reference2CavityFace = swFace
                                    AlreadyHandled = True
                                Else
                                    swFace = swFaceArr(UBound(swFaceArr))
                                    If Not swFace Is Nothing Then
                                        Reference2Cavity = swFace.GetFeature
                                        If Reference2Cavity.GetTypeName() = "RevCut" Or Reference2Cavity.GetTypeName() = "BaseBody" Or Reference2Cavity.GetTypeName2().ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                            Reference2CavityFace = swFace
                                            AlreadyHandled = True
                                        Else
                                            Reference2Cavity = Nothing
                                            AlreadyHandled = False
                                        End If
                                    Else
                                        Reference2Cavity = Nothing
                                        AlreadyHandled = False
                                    End If
                                End If
                            Else
                                swFace = swFaceArr(UBound(swFaceArr))
                                If Not swFace Is Nothing Then
                                    Reference2Cavity = swFace.GetFeature
                                    If Reference2Cavity.GetTypeName() = "RevCut" Or Reference2Cavity.GetTypeName() = "BaseBody" Or Reference2Cavity.GetTypeName2().ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                        Reference2CavityFace = swFace
                                        AlreadyHandled = True
                                    Else
                                        Reference2Cavity = Nothing
                                        AlreadyHandled = False
                                    End If
                                Else
                                    Reference2Cavity = Nothing
                                    AlreadyHandled = False
                                End If
                            End If
                        Else
                            Reference2Cavity = Nothing
                            AlreadyHandled = False
                        End If
                        Reference2 = Nothing
                    End If
                Else
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelFACES Then
                        swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                        Reference2CavityFace = swFace
                        Reference2Cavity = swFace.GetFeature
                        swFace = Nothing
                        AlreadyHandled = True
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelBODYFEATURES Then
                        Reference2Cavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                        AlreadyHandled = True
                    End If

                    If Not Reference2Cavity Is Nothing Then
                        If IsVirtualCavity Then
                            If Reference2Cavity.GetTypeName() <> "BaseBody" Then
                                AlreadyHandled = False
                                Reference2Cavity = Nothing
                            End If
                        Else
                            If Reference2Cavity.GetTypeName() <> "RevCut" And Reference2Cavity.GetTypeName2().ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant Then
                                AlreadyHandled = False
                                Reference2Cavity = Nothing
                            End If
                        End If
                    End If
                    Reference2 = Nothing
                End If

                If AlreadyHandled Then
                    chkSelectReferenceY.CheckState = CheckState.Unchecked
                    isX = False

                    UpdateReference()
                End If
                swCurve = Nothing
                swFace = Nothing
            Else
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles picking the insertion face. The face must be planar, and the clicked point becomes
    ''' the cavity centre. On success the data, preview graphics, manipulator and dependent controls
    ''' are set up in order, and the box is unchecked.
    ''' </summary>
    Private Sub chkSlectface_CheckStateChanged()
        Try

            If chkSlectface.CheckState = CheckState.Checked Then
                ' The flag is raised while the pick is processed and lowered at the end of a
                ' successful run or in the outer Catch.
                PrevFaceSelectionActive = True
                If swSelMgr Is Nothing Then
                    Exit Sub
                End If

                If StopSelection Then
                    Exit Sub
                End If

                If swSelMgr.GetSelectedObjectCount() > 0 Then
                    ' Only a face is accepted as the newest pick; any other type clears the stored
                    ' face and point.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelFACES Then
                        oFaceToInsert = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                        ' The 3D point where the face was clicked becomes the insertion point, so
                        ' where the user clicks decides the cavity position.
                        oPointToInsert = swMathUtil.CreatePoint(swSelMgr.GetSelectionPoint(swSelMgr.GetSelectedObjectCount()))
                        Dim oSurface As Surface
                        oSurface = oFaceToInsert.GetSurface

                        ' Non-planar faces are rejected without a message, and the box stays
                        ' checked.
                        If oSurface.IsPlane = False Then
                            oFaceToInsert = Nothing
                            oPointToInsert = Nothing
                            Exit Sub
                        End If

                        ' A face that is not among the cavity's preferred faces is still allowed
                        ' if the user confirms. The message lists the preferred faces.
                        If IsOnPreferredFace(oFaceToInsert, oCavityStruct.PreferredFaces) = False Then
                            Dim MsgString As String
                            MsgString = resManager.GetString("SelectedfaceinnotpreferredtoinsertthisCavity")
                            MsgString = MsgString & vbNewLine & vbNewLine & resManager.GetString("PreferredFaces") & resManager.GetString("AS1")

                            MsgString = MsgString & vbNewLine & PreferredFaces(oCavityStruct.PreferredFaces)
                            MsgString = MsgString & vbNewLine & vbNewLine & resManager.GetString("DoYouWantToContinue")

                            If MsgBox(MsgString, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "MDTools") <> MsgBoxResult.Yes Then
                                oFaceToInsert = Nothing
                                oPointToInsert = Nothing
                                ' Toggling the box off and then on leaves it checked, so face
                                ' picking stays armed after the user declines.
                                chkSlectface.CheckState = CheckState.Unchecked
                                chkSlectface.CheckState = CheckState.Checked

                                Exit Sub

                            End If
                        End If


                        oSurface = Nothing
                    Else
                        oFaceToInsert = Nothing
                        oPointToInsert = Nothing
                        Exit Sub
                    End If

                Else
                    Exit Sub
                End If
                If oFaceToInsert Is Nothing Then
                    Exit Sub
                End If
                If oPointToInsert Is Nothing Then
                    Exit Sub
                End If

                ' IsUserModified is held False while InitalizeData writes the text boxes and set
                ' True once they are filled.
                IsUserModified = False

                InitalizeData()

                IsUserModified = True

                If oCavityStruct.AngleBeta = 0 And UCaseN(oCavityStruct.CavityType) <> "BH" And UCaseN(oCavityStruct.CavityType) <> "LP" Then
                    frmConnectingCavities.Enabled = True
                End If
                If oCavityStruct.AngleBeta > 0 Then
                    frmWallThicknesswith.Enabled = False
                End If
                Try
                    ' If the connecting cavity is fixed and already set, the preview is rebuilt
                    ' through UpdateForConnectingCavity, and DoEvents lets the form repaint.
                    ' Otherwise any old graphics are cleaned up and a new preview is made at the
                    ' picked point on the picked face.
                    If Not AllowChangeInConnCavity And ConnectingCavity1 IsNot Nothing Then
                        UpdateForConnectingCavity(False, True)
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        If oGraphics IsNot Nothing Then
                            oGraphics.CleanUP()
                        End If
                        oGraphics = Nothing
                        oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
                        oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert, False, False)
                        oGraphics.showGraphics()
                    End If
                Catch ex As Exception

                End Try

                chkSlectface.CheckState = CheckState.Unchecked
                ' Clearing the part selection stops the used face from being read again as the
                ' newest pick by the reference routines.
                partDoc.ClearSelection2(True)
                If ConnectingCavity1 Is Nothing Then
                    ' With no connecting cavity yet, the Connecting Cavity 1 pick is armed next.
                    chkConnectingCavity1.Checked = True
                End If

                If oCavityStruct.IsFootPrint Then
                    frmRotate.Enabled = True
                Else
                    frmRotate.Enabled = False
                End If
                ' The manipulator is created only after InitalizeData has set the cavity centre
                ' and axis.
                CreateManipulator()

                FrmScroll.Enabled = True

                chkSelectReferenceX.Enabled = True
                chkSelectReferenceY.Enabled = True

                chkRef1Direction.Enabled = True
                chkRef2Direction.Enabled = True

                Label3.Enabled = True
                Label9.Enabled = True

                frmWallThicknesswith.Enabled = Not (oCavityStruct.AngleBeta > 0)

                cmdOK.Enabled = True

                txtXVal.Focus()
                Try
                    SetForegroundWindow(Me.Handle)
                Catch ex As Exception

                End Try
                PrevFaceSelectionActive = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            PrevFaceSelectionActive = False
        End Try


    End Sub

    ''' <summary>
    ''' Derives the cavity placement from oFaceToInsert and oPointToInsert. On Error Resume Next
    ''' means a failing step is skipped and the later assignments still run with whatever values the
    ''' fields hold.
    ''' </summary>
    Private Sub InitalizeData()
        On Error Resume Next
        Dim aName As String

        aName = DecideActualFaceSide(oFaceToInsert)

        ' The face's coordinate system sets the local axes. Its negated Z axis becomes the cavity
        ' axis.
        oCoordinateSystem.GetCoordinateSystemFromFace(oFaceToInsert, Nothing, True)
        oCoordinateSystem.DoNotShow(1017)
        oCoordinateSystem.showTriad()

        oCavityAxis = CreateVector(swMathUtil, -oCoordinateSystem.ZAxis.ArrayData(0), -oCoordinateSystem.ZAxis.ArrayData(1), -oCoordinateSystem.ZAxis.ArrayData(2))
        ' Multiplying by the inverse transform expresses the clicked point in face-local
        ' coordinates. Its X and Y fill the text boxes, and its Z is kept as offsetZfromFace.
        oNewCavityCenterPt = oPointToInsert.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

        dFinalDepth = oUtil.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.GetDrillDepth()), LengthUnit)

        Dim ctr As Integer
        ' A "PORT" cavity takes the net name of port 1. Other types take the net name of the first
        ' port whose evaluated diameter is 0, and if no such port exists, sNetNameCavity keeps its
        ' previous value.
        If UCaseN(oCavityStruct.CavityType.Trim) = "PORT" Then
            sNetNameCavity = oCavityStruct.GetPortNetName(1)
        Else
            For ctr = 1 To oCavityStruct.NumberofPorts
                If evaluateCircleDia(oCavityStruct.GetPortDiameter(ctr)) = 0 Then
                    sNetNameCavity = oCavityStruct.GetPortNetName(ctr)
                    Exit For
                End If
            Next
        End If

        ' Local coordinates are divided by UnitConverter and rounded to nDecimalLocation. For
        ' example, if UnitConverter were 0.001 and the rounding were one place, a local X of
        ' 0.0125 would show as 12.5.
        txtXVal.Text = System.Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
        txtYVal.Text = System.Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)

        offsetZfromFace = oNewCavityCenterPt.ArrayData(2)

        ' The point is transformed back to model coordinates, so oNewCavityCenterPt stays in model
        ' space for later use.
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)

        DrillRadius = (1 / 8) * UnitConverter

        ' The drill diameter comes from circle 0 when both Circle1Dia and Circle12Dia are blank,
        ' and from circle 12 when Circle12Dia is set. In any other case the text box is left
        ' unchanged. Tag keeps a copy of the value written.
        If Trim(oCavityStruct.Circle1Dia) = "" And Trim(oCavityStruct.Circle12Dia) = "" Then
            txtDrillDiameter.Text = oCavityStruct.GetCircleDia(0)
            txtDrillDiameter.Tag = txtDrillDiameter.Text

        ElseIf Trim(oCavityStruct.Circle12Dia) <> "" Then
            txtDrillDiameter.Text = oCavityStruct.GetCircleDia(12)
            txtDrillDiameter.Tag = txtDrillDiameter.Text
        End If

        LastStepDia = 0
        ' LastStepDia is the first positive diameter found while searching circles 11 down to 1.
        ' With circles 1 to 4 set and 5 to 11 zero, the result is circle 4.
        For TempIndex As Integer = 11 To 1 Step -1
            If evaluateCircleDia(oCavityStruct.GetCircleDia(TempIndex)) > 0 Then
                LastStepDia = evaluateCircleDia(oCavityStruct.GetCircleDia(TempIndex))
                Exit For
            End If
        Next
        ' If no stepped circle is positive but Circle12Dia is, the step diameter falls back to
        ' Circle0Dia.
        If LastStepDia = 0 And evaluateCircleDia(oCavityStruct.Circle12Dia) > 0 Then
            LastStepDia = evaluateCircleDia(oCavityStruct.Circle0Dia)
        End If

        If oCavityStruct.IsFootPrint = True Then
            frmRotate.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Picks the cavity to keep a minimum wall thickness against. A face pick yields its owning
    ''' feature and keeps the face for CheckWallThkForParallelCavities; a body-feature pick yields
    ''' the feature directly.
    ''' </summary>
    Private Sub chkWallThciknessCavity1_CheckStateChanged()
        If chkWallThciknessCavity1.CheckState = CheckState.Checked Then
            Dim swFace As Face2
            Dim filt(1) As Integer
            filt(0) = swSelectType_e.swSelFACES
            filt(1) = swSelectType_e.swSelBODYFEATURES
            swApp.SetSelectionFilters(filt, True)
            If swSelMgr Is Nothing Then
                Exit Sub
            End If

            If StopSelection Then
                Exit Sub
            End If

            If swSelMgr.GetSelectedObjectCount() = 0 Then
                Exit Sub
            End If

            If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelFACES Then
                swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                WallThickCavityFace = swFace
                WallThickCavity = swFace.GetFeature
            ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelBODYFEATURES Then
                WallThickCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
            End If

            If Not WallThickCavity Is Nothing Then
                ' Only "RevCut", "BaseBody" or "AdvHoleWzd" features are checked. If the cavity is
                ' parallel to the insertion face, it is cleared and the box stays checked for
                ' another pick; otherwise the pick is kept and the box is unchecked.
                If WallThickCavity.GetTypeName() = "RevCut" Or WallThickCavity.GetTypeName() = "BaseBody" Or WallThickCavity.GetTypeName2().ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                    If CheckWallThkForParallelCavities() Then
                        WallThickCavity = Nothing
                        chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Checked
                        Exit Sub
                    Else
                        chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        swFace = Nothing
                    End If

                End If
            End If
            ' Both wall-thickness options are cleared whenever this routine gets past the early
            ' exits, so the user must choose side or tip again for the new cavity.
            optWithSide.Checked = False
            optWithTip.Checked = False
            swFace = Nothing
        End If


    End Sub


    ''' <summary>
    ''' Returns True, after warning the user and clearing WallThickCavity, when the picked cavity
    ''' sits on the same face side as the insertion face, meaning the two cavities are parallel. It
    ''' returns False when the sides differ, when PrepareCavityForRead fails, or when either input
    ''' is Nothing.
    ''' </summary>
    Private Function CheckWallThkForParallelCavities() As Boolean
        If WallThickCavity IsNot Nothing And oFaceToInsert IsNot Nothing Then
            Dim ocav As CavityData
            ' A cavity whose name contains "BHGroup" is read from the picked face; any other
            ' cavity is read from its feature. For a body-feature pick, the face is whatever
            ' WallThickCavityFace last held.
            If WallThickCavity.Name.Contains("BHGroup") Then
                ocav = New CavityData(WallThickCavityFace, swApp, LengthUnit, partDoc)
            Else
                ocav = New CavityData(swApp, WallThickCavity, partDoc, LengthUnit)
            End If

            If (ocav.PrepareCavityForRead) Then
                ' The comparison uses the cavity's read FaceLocation against DecideFaceSide for
                ' the insertion face. Equal values count as parallel.
                If ocav.FaceLocation = DecideFaceSide(oFaceToInsert) Then
                    ocav = Nothing
                    WallThickCavity = Nothing
                    CheckWallThkForParallelCavities = True
                    MsgBox(resManager.GetString("CannotMaintainMinimumWallThicknessForParallelCavitiesSelectAnotherCavity"), MsgBoxStyle.OkOnly, "MDTools")
                    Exit Function
                Else
                    ocav = Nothing
                    CheckWallThkForParallelCavities = False
                End If
            End If

        End If
    End Function

End Class
