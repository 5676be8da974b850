Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes
Imports VESTDatabase980
Imports VESTCavityStructure980
Imports VestLocalization

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    Private Shared resManager As ResManager

#Region "ValidateFlownType"
    'To validate if the flow in/out/null type matches with the connecting cavities for the location command
    Private Function ValidateFlownType(ByVal ConnCavity1 As CavityData, ByVal ConnCavity2 As CavityData, ByVal Port1Index As Integer, ByVal Port2Index As Integer) As Boolean
        ' A missing cavity is not checked; a present one needs a port with flow above 0 and a
        ' non-blank type.
        If ConnCavity1 IsNot Nothing Then
            Dim strCav1PortType As String = ConnCavity1.GetPortType(Port1Index)
            Dim IsValidPort As Boolean = ConnCavity1.GetPortFlow(Port1Index) > 0
            If IsValidPort = False Then Return False
            If strCav1PortType = String.Empty Or strCav1PortType.Trim = "" Then
                Return False
            End If
        End If

        If ConnCavity2 IsNot Nothing Then
            Dim strCav2PortType As String = ConnCavity2.GetPortType(Port2Index)
            Dim IsValidPort As Boolean = ConnCavity2.GetPortFlow(Port2Index) > 0
            If IsValidPort = False Then Return False

            If strCav2PortType = String.Empty Or strCav2PortType.Trim = "" Then
                Return False
            End If
        End If
        Return True
    End Function
#End Region

#Region "Validate User Selection"
    ''' <summary>
    ''' ShowMsg only controls the message and focus; the result is the same either way. A missing
    ''' first cavity fails with no message.
    ''' </summary>
    Private Function ValidateSelection(ByVal ShowMsg As Boolean) As Boolean
        'True = validation from Command Executed
        'False = Validation from Location and Preview

        'Check whether connecting port are selected

        'First ensure whether the Location dialog has Connecting Cavity 1 as
        If ConnectingCavity1 Is Nothing Then Return False
        If ComboConnectingCavity1Port.SelectedItem Is Nothing Then
            If ShowMsg Then
                MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information, "MDTools")
                ComboConnectingCavity1Port.Focus()
            End If
            Return False
        End If

        ' The second cavity is optional; its port is required only when it is set.
        If ConnectingCavity2 IsNot Nothing Then
            'If the user is specifying the second connecting cavity then ensure whether connecting cavity 2 port is selected from the list box
            If ComboConnectingCavity2Port.SelectedItem Is Nothing Then
                If ShowMsg Then
                    MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Focus()
                End If
                Return False
            End If
        End If
        Return True

    End Function
#End Region 'Validate User Selection

#Region "Get Port Diameter"
    'Function to get Diameter of the port
    Private Sub GetPortDiaAndDepth(ByVal PortNumber As Short, ByRef PortDia As Double, ByRef PortDepthFormSurface As Double, ByRef CavityDiaAtPortDepth As Double, ByRef isBottomPort As Boolean, ByRef oCavity As CavityData, ByRef LengthUnit As Integer)
        'LengthUnit to know for which length unit the port diamter should be returned
        'Sort out the lengthUnit 
        Dim CV_UnivCavOttoVal As Double
        ' 0 scales millimetres and 3 scales inches to metres; any other value leaves the factor at
        ' 0, so every returned length is 0.
        If LengthUnit = 0 Then
            CV_UnivCavOttoVal = 0.001
        ElseIf LengthUnit = 3 Then
            'Inches
            CV_UnivCavOttoVal = 0.0254
        End If

        If UCaseN(oCavity.CavityType) = "CV" Then
            Dim dBottomPortDepth As Double
            Dim Diameter As Double
            Dim dToolDepthForDia As Double

            ' Kept in raw cavity units, unscaled; it is compared with raw circle depths and only
            ' scaled when added to Circle0Depth.
            dBottomPortDepth = CDbl(oCavity.GetPortDepth(PortNumber))
            'This is the depth from the surface
            PortDepthFormSurface = (CDbl(oCavity.GetPortDepth(PortNumber)) + CDbl(oCavity.Circle0Depth)) * CV_UnivCavOttoVal

            PortDia = evaluateCircleDia(oCavity.GetPortDiameter(PortNumber))
            PortDia = PortDia * CV_UnivCavOttoVal

            'If diameter =0 then it is bottom port
            'Get the depth of the port form surface

            If PortDia = 0 Then
                isBottomPort = True
                'check whether angular depth value is present if present then get the depth form this
                'if not get it form extreme bottom circle
                If Not oCavity.Circle12Depth = "" Then
                    PortDepthFormSurface = evaluateCircleDia(oCavity.Circle12Depth) * CV_UnivCavOttoVal
                    CavityDiaAtPortDepth = evaluateCircleDia(oCavity.Circle12Dia) * CV_UnivCavOttoVal
                Else
                    If Not oCavity.Circle1Dia = "" Then
                        Dim CircleNo As Short = 0
                        ' Keeps the highest-numbered circle from 1 to 11 that has a depth;
                        ' Diameter holds that circle number, not a length.
                        For CircleNo = 1 To 11
                            If Not oCavity.GetCircleDepth(CircleNo) = "" Then
                                Diameter = CircleNo
                            End If
                        Next CircleNo
                        PortDepthFormSurface = (evaluateCircleDia(oCavity.Circle0Depth) + evaluateCircleDia(oCavity.GetCircleDepth(Diameter))) * CV_UnivCavOttoVal
                        CavityDiaAtPortDepth = evaluateCircleDia(oCavity.GetCircleDia(Diameter)) * CV_UnivCavOttoVal
                    End If
                End If
                ' For a bottom port PortDia becomes twice the distance from the port depth down to
                ' the bottom depth, e.g. bottom 0.030 m, Circle0Depth 2 and port depth 20 in mm
                ' give (0.030 - 0.022) * 2 = 0.016.
                PortDia = PortDepthFormSurface - ((evaluateCircleDia(oCavity.Circle0Depth) + dBottomPortDepth) * CV_UnivCavOttoVal)
                PortDia = PortDia * 2
            Else
                ' The first circle whose raw depth reaches the port depth gives the cavity
                ' diameter there; if none does, CavityDiaAtPortDepth is left unchanged.
                For n As Short = 1 To 12
                    If Not oCavity.GetCircleDepth(n) = "" Then
                        If CDbl(oCavity.GetCircleDepth(n)) >= dBottomPortDepth Then
                            CavityDiaAtPortDepth = evaluateCircleDia(oCavity.GetCircleDia(n)) * CV_UnivCavOttoVal
                            Exit For
                        End If
                    End If
                Next
            End If

            'Reduce the depth for sun cavities
            If oCavity.IsSunCavity Then
                'For S.Cavities the port depth includes the offset distance, so reduce it by that
                dToolDepthForDia = CDbl(oCavity.OffsetDistance) * CV_UnivCavOttoVal
                PortDepthFormSurface = PortDepthFormSurface - dToolDepthForDia
            End If

        Else
            Dim dPortDepth As Double 'This is the depth from surface
            ' Cavities other than CV are always treated as bottom ports.
            isBottomPort = True
            ' Circle12Depth is taken as measured from the surface, while other circle depths are
            ' added to Circle0Depth.
            If Not oCavity.Circle12Depth = "" Then
                PortDepthFormSurface = evaluateCircleDia(oCavity.Circle12Depth) * CV_UnivCavOttoVal
                CavityDiaAtPortDepth = evaluateCircleDia(oCavity.Circle12Dia) * CV_UnivCavOttoVal
            Else
                If Not oCavity.Circle1Dia = "" Then
                    'Bottom port should be located on the bottom most circle
                    Dim CircleNo As Short = 0
                    Dim IncrementForBottomPort As Single = 0
                    For CircleNo = 1 To 11
                        If Not oCavity.GetCircleDepth(CircleNo) = "" Then
                            IncrementForBottomPort = CircleNo
                        End If
                    Next CircleNo
                    PortDepthFormSurface = (evaluateCircleDia(oCavity.Circle0Depth) + evaluateCircleDia(oCavity.GetCircleDepth(IncrementForBottomPort))) * CV_UnivCavOttoVal
                    CavityDiaAtPortDepth = evaluateCircleDia(oCavity.GetCircleDia(IncrementForBottomPort)) * CV_UnivCavOttoVal
                Else
                    'If there is only one circle for hemi
                    PortDepthFormSurface = evaluateCircleDia(oCavity.Circle0Depth) * CV_UnivCavOttoVal
                    CavityDiaAtPortDepth = evaluateCircleDia(oCavity.Circle0Dia) * CV_UnivCavOttoVal
                End If
            End If
            'Get the depth of the port form surface

            If UCaseN(oCavity.CavityType) = "PORT" Then 'Reduce insertion depth incase of the port
                ' For a PORT, PortDia is twice the gap between the bottom depth and the insertion
                ' depth below the surface.
                dPortDepth = (evaluateCircleDia(oCavity.Circle0Depth) + evaluateCircleDia(oCavity.InsertionDepth)) * CV_UnivCavOttoVal
                PortDia = PortDepthFormSurface - dPortDepth
                PortDia = PortDia * 2
            Else
                ' For other types PortDia carries the depth value itself.
                PortDia = PortDepthFormSurface
            End If
        End If

    End Sub
#End Region 'Get Port Diameter

#Region "Update For WallThickness Specification"
    Private Sub UpdateForWallThickness()
        '*******************************************************************
        'Functionality: This method moves cavity part apart for the value
        'user specifies in the textbox for wall thickness/ Stand off distance.
        'Stand off distance is the amount cavity moves along cavity axis till
        'it touches the special axis plane.
        'Does functionality of AdjustWallThickness of earlier MDtools
        '********************************************************************
        Dim oClosestCenterPt As MathPoint
        Dim oMovingCavityPt As MathPoint
        Dim oStndOffVect As MathVector
        Dim dStndOff As Double
        Dim oMovingCav As CavityData
        Dim dStndOffDistanceMod As Double
        Dim dCavityDiameters As Double
        Dim dMovingPointOnCav1 As Double
        Dim dNewDistanceFromC1 As Double
        Dim dMovingPointOnCav2 As Double
        Dim oClosestCavityPt As MathPoint
        Dim oMovingPt As MathPoint
        Dim oMovingCavAxis As MathVector

        Dim dMovingSideCavDia As Double
        Dim dFlatCavDia As Double
        Dim iMoveSide As Short

        Dim blnIsWallThicknessSpecified As Boolean
        Dim dDistanceBetweenCenterPt As Double
        Dim oClosetPtOnMovingAxis As MathPoint

        ' Nothing happens unless a neighbouring cavity was chosen for the wall thickness.
        blnIsWallThicknessSpecified = (WallThickCavity IsNot Nothing)

        If blnIsWallThicknessSpecified Then
            'Move Cavity by wall thickness of the next cavity
            blnIsWallThicknessSpecified = txtWallThickness.Text <> ""
            ' An empty box gives zero wall thickness, so the cavities are placed touching.
            If Not blnIsWallThicknessSpecified Then
                dStndOff = 0
            Else
                ' Text is converted implicitly, so non-numeric input raises a cast error.
                dStndOff = txtWallThickness.Text * UnitConverter
            End If

            ' Set before the diameter of the new cavity is read from oCavityStruct below.
            oCavityStruct.SetDrillDia(txtDrillDiameter.Text)
            oMovingCav = New CavityData(swApp, WallThickCavity, partDoc, LengthUnit)
            If oMovingCav.PrepareCavityForRead = True Then
                'Check if version < 2
                If evaluateCircleDia(oMovingCav.CavityVersion) < 2 And oMovingCav.IsVirtual = False Then
                    MsgBox(resManager.GetString("ThisCavityHasBeenCreatedUsingAnOlderVersionOfMdtools") + ControlChars.NewLine +
                           resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If


                'Dont allow slot cavity
                If UCaseN(Trim(oMovingCav.CavityType)) = "SLOT" Or UCaseN(Trim(oMovingCav.CavityType)) = "ORING" Or UCaseN(Trim(oMovingCav.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If

                ' Fills oStndOffVect with the neighbour's axis.
                oMovingCav.CavityAxis(oStndOffVect)

                '-------------------- Get Distance Bet New Cavity and First Cav
                'add the depth of the cavity to the center point to get the point on the wall of the
                'cavity, also get the cavity diameter here
                oMovingCav.CavityCenterModelCord(oClosestCenterPt)
                dMovingPointOnCav1 = oUtil.EvaluateCircleDia(oMovingCav.GetDrillDepth()) * UnitConverter
                Dim dCavTipDepth As Double
                dCavTipDepth = GetCavTipDepth(oMovingCav)
                dMovingPointOnCav1 = dMovingPointOnCav1 + dCavTipDepth
                ' Point at drill depth plus tip depth along the neighbour's axis, e.g. centre
                ' (0,0,0), axis (0,0,-1), 0.02 + 0.003 gives (0,0,-0.023).
                oMovingCavityPt = CreatePoint(swMathUtil, oClosestCenterPt.ArrayData(0) + (dMovingPointOnCav1 * oStndOffVect.ArrayData(0)), oClosestCenterPt.ArrayData(1) + (dMovingPointOnCav1 * oStndOffVect.ArrayData(1)), oClosestCenterPt.ArrayData(2) + (dMovingPointOnCav1 * oStndOffVect.ArrayData(2)))

                'Compute the closest point on the moved cavity
                GetIntersectionPoints(swMathUtil, oClosestCenterPt, oMovingCavityPt, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0)), oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1)), oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2))), oClosetPtOnMovingAxis, oClosestCavityPt, dMovingPointOnCav2, dStndOffDistanceMod)

                '--------------------Get the Diameter of the cavitys at the specified point and compute depth as per Cav Dia
                ' Depth=(Dist Bet prev Cav center Pt and New Cav Center Pt)-( ((New Cav Dia at New Pt )+( Old Cav Dia at the Last Point) )*tangent 45/2)
                'get the moved cavity diameter at the point given by the distance,
                dNewDistanceFromC1 = GetDistanceBetweenPoints(oClosetPtOnMovingAxis, oClosestCenterPt)
                ' The diameter lookup takes the distance in dialog units, rounded to 4 decimals.
                dNewDistanceFromC1 = Math.Round(dNewDistanceFromC1 / UnitConverter, 4)
                dMovingSideCavDia = GetCavDiaAtDistance(oMovingCav, dNewDistanceFromC1, True)

                dNewDistanceFromC1 = GetDistanceBetweenPoints(oClosestCavityPt, oNewCavityCenterPt)
                dNewDistanceFromC1 = Math.Round(dNewDistanceFromC1 / UnitConverter, 4)
                dFlatCavDia = GetCavDiaAtDistance(oCavityStruct, dNewDistanceFromC1, True)

                'calculate depth w.r.to cavity diameters
                dDistanceBetweenCenterPt = GetDistanceBetweenPoints(oClosetPtOnMovingAxis, oClosestCavityPt) - (((dMovingSideCavDia + dFlatCavDia) * UnitConverter) / 2)

                'Evaluate the new move cav axis
                If oClosetPtOnMovingAxis IsNot Nothing And oClosestCavityPt IsNot Nothing Then
                    oMovingCavAxis = CreateVector(swMathUtil, oClosestCavityPt.ArrayData(0) - oClosetPtOnMovingAxis.ArrayData(0), oClosestCavityPt.ArrayData(1) - oClosetPtOnMovingAxis.ArrayData(1), oClosestCavityPt.ArrayData(2) - oClosetPtOnMovingAxis.ArrayData(2))
                    oMovingCavAxis = oMovingCavAxis.Normalise
                Else
                    oClosetPtOnMovingAxis = oClosestCenterPt
                    oClosestCavityPt = oNewCavityCenterPt
                    oMovingCavAxis = CreateVector(swMathUtil, oClosestCavityPt.ArrayData(0) - oClosetPtOnMovingAxis.ArrayData(0), oClosestCavityPt.ArrayData(1) - oClosetPtOnMovingAxis.ArrayData(1), oClosestCavityPt.ArrayData(2) - oClosetPtOnMovingAxis.ArrayData(2))
                    oMovingCavAxis = oMovingCavAxis.Normalise
                End If

                'In special Case where cavities meet exactly in their tip create a perpendicular axis
                If oMovingCavAxis.ArrayData(0) = 0 And oMovingCavAxis.ArrayData(1) = 0 And oMovingCavAxis.ArrayData(2) = 0 Then
                    oMovingCavAxis = oStndOffVect.Cross(oCavityAxis)
                End If

                ' The centre is offset by the wall thickness plus half of both diameters, e.g.
                ' 0.003 + (10 + 6) * 0.001 / 2 = 0.011.
                dDistanceBetweenCenterPt = dStndOff + (((dMovingSideCavDia + dFlatCavDia) * UnitConverter) / 2)
                oNewCavityCenterPt = CreatePoint(swMathUtil, oClosetPtOnMovingAxis.ArrayData(0) + (dDistanceBetweenCenterPt * oMovingCavAxis.ArrayData(0)), oClosetPtOnMovingAxis.ArrayData(1) + (dDistanceBetweenCenterPt * oMovingCavAxis.ArrayData(1)), oClosetPtOnMovingAxis.ArrayData(2) + (dDistanceBetweenCenterPt * oMovingCavAxis.ArrayData(2)))

                'get the point on the face of the cavity
                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                ' X and Y are shown in the chosen coordinate system, so the point is taken into
                ' its local frame for display.
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                'Post the text box on the location dialog
                IsUserModified = False
                txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                IsUserModified = True

                ' Back to model space before ChangeCavityLocation reads the point; skipping this
                ' would place the cavity at local coordinates.
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)

                'Change the location to wall thickness
                'True param to avoid sketch insertion
                ChangeCavityLocation(False, False, False, False, True)

                'Disable subsequent flips after location specification
                If AreCavitiesParallel(oCav1Axis, oStndOffVect) Then ChkFlipSide.Enabled = False

                oStndOffVect = Nothing
                oClosestCenterPt = Nothing
                oMovingCavityPt = Nothing
                oMovingPt = Nothing
                oMovingCavAxis = Nothing
                oClosetPtOnMovingAxis = Nothing
                oClosestCavityPt = Nothing
            End If
            oMovingCav = Nothing
        End If
    End Sub
#End Region 'Update For WallThickness Specification
End Class
