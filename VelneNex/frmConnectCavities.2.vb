' Lets the user pick two connecting cavities from the current SolidWorks selection and mirror a
' new cavity's centre across a wall-thickness cavity. Each pick handler reads the last selected
' entity, resolves it to a feature, and accepts it only if its feature type suits the current
' virtual or real mode. An accepted pick refreshes the port list. The first pick also enables the
' X/Y placement controls and creates the drag manipulator. The flip handler moves
' oNewCavityCenterPt, writes its local X/Y into the text boxes, and hands the new position to
' ChangeCavityLocation.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swcommands
Imports TeltaTo980
Imports VESTManifold980.clsManifold
Imports VESTLocalization
Imports System.Math
Imports VESTCreateSlot980
Imports VESTAssyEnvelope980.mdlDeclares
Imports VESTCavityStructure980.mdlCavityDeclarations
Imports VESTCavityStructure980.enumCavityFeatureTypes
Imports VESTCavityStructure980.mdlMainFunctions
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980.mdlTipFeatures
Imports VESTCavityStructure980.mdlCavityProperties
Imports VESTVirtualFeature980
Imports VESTAssyEnvelope980
Imports VESTCavityGraphics980
Imports CavityXSectionControl980
Imports VESTDatabaseutility980
Imports VESTDrc980
Partial Class frmConnectCavities
    Inherits System.Windows.Forms.Form

    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox

#Region "Class Variables"

    Private WithEvents swDragHdlr As swManipulatorHandler

    ''' <summary>
    ''' Shows the form modelessly, with the SolidWorks main frame as its owner window.
    ''' </summary>
    Public Sub showForm()
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))

    End Sub

    ''' <summary>
    ''' Returns a new form only while myInstance is Nothing; once one exists, every later call
    ''' returns Nothing, so callers must check the result.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmConnectCavities
        If myInstance Is Nothing Then
            myInstance = New frmConnectCavities(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "chkConnectingCavity1_CheckStateChanged"
    ''' <summary>
    ''' Handles the first cavity pick only when no pick is in progress, something is selected, and
    ''' the user has not cancelled.
    ''' </summary>
    Private Sub chkConnectingCavity1_CheckStateChanged()
        If chkConnectingCavity1.CheckState = CheckState.Checked Then
            Dim oConnectingFace1 As Face2
            Dim nSelectedObject(1) As Integer
            IsCavity1 = True

            If Not IsCavitySelected Then
                If swSelMgr.GetSelectedObjectCount > 0 Then
                    If isCancel = False Then
                        ' Selection indices are 1-based, so passing GetSelectedObjectCount reads
                        ' the most recently selected entity. If the type matches none of the three
                        ' codes, ConnectingCavity1 keeps its previous value.
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 2 Then
                            'Select Face
                            oConnectingFace1 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                            ' A picked face is resolved to the feature that owns it;
                            ' oConnectingFace1 stays Nothing when a feature is picked directly.
                            ConnectingCavity1 = oConnectingFace1.GetFeature
                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 22 Then
                            ConnectingCavity1 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 79 Then
                            ' Leaves early without unchecking the box or creating the manipulator.
                            Return
                        End If
                        If ConnectingCavity1 IsNot Nothing Then
                            If mdlCutOrCopyAndPasteCavity.IsVirtualCavity Then
                                ' In virtual-cavity mode, only a feature of type "BaseBody" is
                                ' accepted.
                                If ConnectingCavity1.GetTypeName = "BaseBody" Then
                                    frmWallThicknesswith.Enabled = True
                                    ' Any exception from populating the port list is swallowed, so
                                    ' the placement controls are still enabled.
                                    Try
                                        PopulatePortNumberList(oConnectingFace1)
                                    Catch ex As Exception

                                    End Try

                                    scrX.Enabled = True
                                    scrY.Enabled = True
                                    txtXVal.Enabled = True
                                    txtYVal.Enabled = True
                                    frmConnectingCavities.Enabled = True
                                End If
                            Else
                                ' In real mode, a revolved cut or a hole-wizard feature is
                                ' accepted; only the hole-wizard name is compared without regard
                                ' to case.
                                If ConnectingCavity1.GetTypeName = "RevCut" Or ConnectingCavity1.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                    frmWallThicknesswith.Enabled = True
                                    ' The flag is raised around the call, so any re-entry into
                                    ' this handler during population fails the guard above and
                                    ' does nothing.
                                    IsCavitySelected = True
                                    Try
                                        PopulatePortNumberList(oConnectingFace1)
                                    Catch ex As Exception

                                    End Try
                                    IsCavitySelected = False
                                    scrX.Enabled = True
                                    scrY.Enabled = True
                                    txtXVal.Enabled = True
                                    txtYVal.Enabled = True
                                    frmConnectingCavities.Enabled = True
                                End If
                            End If
                        End If
                        ' Unchecking runs whether or not the pick was accepted, so the box behaves
                        ' like a push button; a re-raised state change finds it unchecked and does
                        ' nothing.
                        chkConnectingCavity1.CheckState = CheckState.Unchecked
                        CreateManipulator()
                    End If
                End If
            End If
            oConnectingFace1 = Nothing
        End If
    End Sub
#End Region

#Region "chkConnectingCavity2_CheckStateChanged"
    ''' <summary>
    ''' Same resolution as the first pick, but it clears IsCavity1 and has no in-progress guard.
    ''' Exceptions from PopulatePortNumberList are not caught here, and no controls are enabled.
    ''' </summary>
    Private Sub chkConnectingCavity2_CheckStateChanged()
        If chkConnectingCavity2.CheckState = CheckState.Checked Then
            Dim oConnectingFace2 As Face2
            Dim nSelectedObject(1) As Integer
            IsCavity1 = False
            If swSelMgr.GetSelectedObjectCount > 0 Then
                If isCancel = False Then
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 2 Then 'Select Face
                        oConnectingFace2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        ConnectingCavity2 = oConnectingFace2.GetFeature
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 22 Then
                        ConnectingCavity2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 79 Then
                        Return
                    End If
                    If ConnectingCavity2 IsNot Nothing Then
                        If mdlCutOrCopyAndPasteCavity.IsVirtualCavity Then
                            If ConnectingCavity2.GetTypeName = "BaseBody" Then
                                PopulatePortNumberList(oConnectingFace2)
                                chkConnectingCavity2.CheckState = CheckState.Unchecked
                                oConnectingFace2 = Nothing
                            End If
                        Else
                            If ConnectingCavity2.GetTypeName = "RevCut" Or ConnectingCavity2.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                PopulatePortNumberList(oConnectingFace2)
                                chkConnectingCavity2.CheckState = CheckState.Unchecked
                                oConnectingFace2 = Nothing
                            End If
                        End If
                    End If
                    ' Unchecks the box on every path except the early return for type 79,
                    ' repeating the uncheck done inside the accepted branches.
                    chkConnectingCavity2.CheckState = CheckState.Unchecked
                End If
                oConnectingFace2 = Nothing
            End If
        End If
    End Sub
#End Region

#Region "Flip Side CheckStateChanged Event"
    ''' <summary>
    ''' Mirrors the new cavity's centre across the wall-thickness cavity, but only when the "with
    ''' side" option is on and a wall cavity is set.
    ''' </summary>
    Private Sub ChkFlipSide_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkFlipSide.CheckStateChanged
        If cmdOK.Enabled Then cmdOK.Focus()
        If ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Checked Then
            If optWithSide.Checked Then
                If WallThickCavity IsNot Nothing Then
                    Dim oCavData As CavityData = New CavityData(swApp, WallThickCavity, partDoc, LengthUnit)
                    ' The axis and centre are read only after the cavity data has been prepared
                    ' successfully; otherwise nothing moves.
                    If oCavData.PrepareCavityForRead = True Then
                        Dim oTVect As MathVector
                        Dim oTPoint As MathPoint
                        oCavData.CavityAxis(oTVect)
                        oCavData.CavityCenterModelCord(oTPoint)

                        Dim DepthOfFirstTipSegment As Double 'Used to Specify the depth of the cavity(Both Cones and crv's)
                        ' The bottom cone depth is used when its diameter text is non-empty;
                        ' otherwise the top cone depth is used. The value is scaled by
                        ' UnitConverter and the tip depth is added.
                        If CStr(oCavData.GetCircleDia(enumCavTipConeBot)) <> "" Then
                            DepthOfFirstTipSegment = oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(enumCavTipConeBot)) * UnitConverter
                        Else
                            DepthOfFirstTipSegment = oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(enumCavTipConeTop)) * UnitConverter
                        End If
                        Dim TipDepth As Double = GetCavTipDepth(oCavData)
                        DepthOfFirstTipSegment += TipDepth
                        ' oTPoint to oTTempPt is the wall cavity's axis segment, running from its
                        ' centre down to the full first-segment depth.
                        Dim oTTempPt As MathPoint = mdlUCS.CreatePoint(swMathUtil, oTPoint.ArrayData(0) + (DepthOfFirstTipSegment * oTVect.ArrayData(0)), _
                        oTPoint.ArrayData(1) + (DepthOfFirstTipSegment * oTVect.ArrayData(1)), oTPoint.ArrayData(2) + (DepthOfFirstTipSegment * oTVect.ArrayData(2)))

                        Dim oNewPt As MathPoint
                        Dim oTPoint1 As MathPoint
                        Dim oTPoint2 As MathPoint
                        Dim oTDISTANCE As Double
                        Dim oTParam1 As Double
                        Dim oTParam2 As Double
                        Dim oNewTVect As MathVector

                        ' Intersects that segment with the new cavity's axis segment, which runs
                        ' from oNewCavityCenterPt to dFinalDepth along oCavityAxis.
                        EnumAndConst.GetIntersectionPoints(swMathUtil, oTPoint, oTTempPt, oNewCavityCenterPt, mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0)), oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1)), oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2))), _
                        oTPoint1, oTPoint2, oTParam1, oTParam2)
                        If oTPoint1 IsNot Nothing And oTPoint2 IsNot Nothing Then
                            oTDISTANCE = EnumAndConst.GetDistanceBetweenPoints(oTPoint1, oTPoint2)
                            ' The direction runs from point 2 towards point 1.
                            oNewTVect = mdlUCS.CreateVector(swMathUtil, oTPoint1.ArrayData(0) - oTPoint2.ArrayData(0), oTPoint1.ArrayData(1) - oTPoint2.ArrayData(1), oTPoint1.ArrayData(2) - oTPoint2.ArrayData(2))
                            oNewTVect = oNewTVect.Normalise
                        Else
                            ' With no intersection, the new centre is reflected through the wall
                            ' cavity's centre instead.
                            oTPoint1 = oTPoint
                            oTPoint2 = oNewCavityCenterPt
                            oTDISTANCE = EnumAndConst.GetDistanceBetweenPoints(oTPoint1, oTPoint2)
                            oNewTVect = mdlUCS.CreateVector(swMathUtil, oTPoint1.ArrayData(0) - oTPoint2.ArrayData(0), oTPoint1.ArrayData(1) - oTPoint2.ArrayData(1), oTPoint1.ArrayData(2) - oTPoint2.ArrayData(2))
                            oNewTVect = oNewTVect.Normalise
                        End If
                        ' Computes point2 + 2 × distance × direction = 2·point1 − point2, the
                        ' reflection of point 2 through point 1. Example: point1 (0,0,5) and
                        ' point2 (0,0,3) give distance 2, direction (0,0,1) and a new centre at
                        ' (0,0,7).
                        oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, oTPoint2.ArrayData(0) + (2 * oTDISTANCE * oNewTVect.ArrayData(0)), _
                        oTPoint2.ArrayData(1) + (2 * oTDISTANCE * oNewTVect.ArrayData(1)), oTPoint2.ArrayData(2) + (2 * oTDISTANCE * oNewTVect.ArrayData(2)))

                        ' Snaps the mirrored point onto oFaceForCavity, then converts it to the
                        ' coordinate system's local frame for display.
                        oNewCavityCenterPt = EnumAndConst.GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

                        ' IsUserModified is False only while the two text boxes are written, and
                        ' is set back to True straight afterwards.
                        IsUserModified = False
                        ' Model values are divided by UnitConverter and rounded to
                        ' nDecimalLocation places.
                        txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                        txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                        IsUserModified = True
                        ' Converts back to model coordinates, because ChangeCavityLocation reads
                        ' oNewCavityCenterPt in that frame.
                        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)
                        ChangeCavityLocation(False, False, True)
                        oTVect = Nothing
                        oTPoint = Nothing
                        oTTempPt = Nothing
                        oNewPt = Nothing
                        oNewTVect = Nothing
                        oTPoint1 = Nothing
                        oTPoint2 = Nothing
                    End If
                    oCavData = Nothing
                End If
            End If
            ' Unchecks the box so each click flips once; the re-raised event finds it unchecked
            ' and does nothing.
            ChkFlipSide.CheckState = CheckState.Unchecked
        End If
    End Sub
#End Region

End Class
