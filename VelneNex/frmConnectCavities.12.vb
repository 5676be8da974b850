' Validates a selection of one or two existing cavities and their ports for a connection, then
' works out the geometry of a new connecting cavity in a SolidWorks part. ValidateSelection and
' ValidateFlownType gate the connection on a chosen port for each cavity present and on a positive
' flow and non-blank type at that port. GetPortDiaAndDepth turns a cavity's circle table into
' meter values for a port, and GetFinalDiameter picks the smaller non-zero distance from port
' points to the new cavity's axis. UpdateForWallThicknessForTip moves the new cavity center so it
' keeps a wall thickness from another cavity's drilled tip. The methods share form fields such as
' oNewCavityCenterPt, oCavityAxis, swMathUtil and the two bottom-port flags, which must be set
' before the geometry methods run.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region "Create-Connecting-Cavity"

    ''' <summary>
    ''' Returns True only when the first cavity exists and has a port chosen, and the second cavity,
    ''' if any, has one too; ShowMsg decides whether a missing port is reported and its combo
    ''' focused.
    ''' </summary>
    Private Function ValidateSelection(ByVal ShowMsg As Boolean) As Boolean
        'Check Validity of First Connection Cavity
        If ConnectingCavity1 Is Nothing Then Return False

        'Check if a Port is Selected
        If ComboConnectingCavity1Port.SelectedItem Is Nothing Then
            If ShowMsg Then MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information, "MDTools") : ComboConnectingCavity1Port.Focus()
            Return False
        End If

        ' The second cavity is optional, so its port is checked only when it exists.
        If ConnectingCavity2 Is Nothing = False Then
            'Check if a Port is Selected
            If ComboConnectingCavity2Port.SelectedItem Is Nothing Then
                If ShowMsg Then MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information, "MDTools") : ComboConnectingCavity2Port.Focus()
                Return False
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Rejects a connection when a present cavity's chosen port has no positive flow or a blank
    ''' type; a Nothing cavity is skipped, so two Nothing cavities pass.
    ''' </summary>
    Private Function ValidateFlownType(ByVal ConnCavity1 As VESTReadCavityData980.Extensions.classes.CavityData, ByVal ConnCavity2 As VESTReadCavityData980.Extensions.classes.CavityData, _
                                        ByVal Port1Index As Integer, ByVal Port2Index As Integer) As Boolean

        'Prevent connection of Cavity with no flow, Inlet and Outlet flowtype

        If ConnCavity1 Is Nothing = False Then
            Dim Cav1Port1Type As String = ConnCavity1.GetPortType(Port1Index)
            Dim cav1Port1Flow As Double = ConnCavity1.GetPortFlow(Port1Index)
            If cav1Port1Flow <= 0 Then Return False
            If Cav1Port1Type = String.Empty Or Cav1Port1Type.Trim = "" Then Return False
        End If

        If ConnCavity2 Is Nothing = False Then
            Dim Cav2Port2Type As String = ConnCavity2.GetPortType(Port2Index)
            Dim cav2Port2Flow As Double = ConnCavity2.GetPortFlow(Port2Index)
            If cav2Port2Flow <= 0 Then Return False
            If Cav2Port2Type = String.Empty Or Cav2Port2Type.Trim = "" Then Return False
        End If


        Return True
    End Function
    ''' <summary>
    ''' Returns a point-to-line distance, not doubled, from the port points to the new cavity's axis
    ''' line, taking the smaller of the two ports' values and ignoring a port whose value is 0.
    ''' </summary>
    Private Function GetFinalDiameter(ByVal oNewCenterPt As MathPoint, _
                                        ByVal oprt1StrPt As MathPoint, ByVal oprt1EndPt As MathPoint, _
                                        ByVal oprt2StrPt As MathPoint, ByVal oprt2EndPt As MathPoint, _
                                        ByVal isBP1 As Boolean, ByVal isBP2 As Boolean) As Double

        Dim oNewCenterPtRoot As MathPoint

        ' A second point one oCavityAxis step from the center, so that the two points define the
        ' axis line for the distance calls.
        oNewCenterPtRoot = CreatePoint(swMathUtil, CDbl(oNewCenterPt.ArrayData(0) + oCavityAxis.ArrayData(0)), _
                                       CDbl(oNewCenterPt.ArrayData(1) + oCavityAxis.ArrayData(1)), _
                                       CDbl(oNewCenterPt.ArrayData(2) + oCavityAxis.ArrayData(2)))

        Dim oExtendPt As MathPoint
        Dim onMinDist1 As Double, onMinDist2 As Double, onMinDist11 As Double, onMinDist21 As Double
        If oprt1StrPt Is Nothing = False Then

            onMinDist1 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oNewCenterPtRoot, oprt1StrPt, oExtendPt, 0)
            If oprt1EndPt Is Nothing = False And Cav1isBottomPort = False Then
                onMinDist11 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oNewCenterPtRoot, oprt1EndPt, oExtendPt, 0)
                ' Leaves onMinDist11 holding the smaller of the start and end distances for port
                ' 1.
                If onMinDist1 > onMinDist11 Then
                Else
                    onMinDist11 = onMinDist1
                End If
            Else
                ' Without an end point, or when Cav1isBottomPort is set, port 1 counts as 0 even
                ' though its start distance was computed.
                onMinDist11 = 0
            End If
        Else
            onMinDist11 = 0
        End If

        If oprt2StrPt Is Nothing = False Then
            onMinDist2 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oNewCenterPtRoot, oprt2StrPt, oExtendPt, 0)
            If oprt2EndPt Is Nothing = False And Cav2isBottomPort = False Then
                onMinDist21 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oNewCenterPtRoot, oprt2EndPt, oExtendPt, 0)
                If onMinDist2 > onMinDist21 Then
                Else
                    onMinDist21 = onMinDist2
                End If
            Else
                onMinDist21 = 0
            End If
        Else
            onMinDist21 = 0
        End If

        Dim FinalDiameter As Double
        ' If both values are non-zero, the smaller wins, so 3 and 2 give 2; if one is 0, the other
        ' is returned, so 3 and 0 give 3; both 0 give 0.
        If onMinDist11 = 0 = False And onMinDist21 = 0 = False Then
            If onMinDist11 > onMinDist21 Then
                FinalDiameter = onMinDist21
            Else
                FinalDiameter = onMinDist11
            End If
        Else
            If onMinDist11 = 0 Then
                FinalDiameter = onMinDist21
            Else
                FinalDiameter = onMinDist11
            End If
        End If
        oNewCenterPtRoot = Nothing
        oExtendPt = Nothing
        Return FinalDiameter

    End Function
    ''' <summary>
    ''' Fills the ByRef outputs with the port diameter, its depth from the surface and the cavity
    ''' diameter at that depth, all in meters, and sets isBottomPort when the port lies on the
    ''' cavity bottom.
    ''' </summary>
    Private Sub GetPortDiaAndDepth(ByVal PortNumber As Short, ByRef PortDia As Double, ByRef PortDepthFormSurface As Double, _
                                    ByRef CavityDiaAtPortDepth As Double, ByRef isBottomPort As Boolean, ByRef oCavity As VESTReadCavityData980.Extensions.classes.CavityData, _
                                    ByRef LengthUnit As Integer)

        ' Converts millimeters or inches to meters; any other unit leaves the factor at 0, so
        ' every length scaled by it comes out 0.
        Dim tempUnit As Double
        If LengthUnit = swLengthUnit_e.swMM Then 'MMs
            tempUnit = 0.001
        ElseIf LengthUnit = swLengthUnit_e.swINCHES Then 'INCH
            tempUnit = 0.0254
        End If
        Dim DistanceFromOriginToPortCenter As Double
        Dim OffSetDistance As Double
        Dim iCavityCounter, BottomPortNum As Short
        ' Here DistanceFromOriginToPortCenter stays in the cavity's own units and is scaled only
        ' where it is used.
        If UCaseN(oCavity.CavityType) = "CV" Then
            DistanceFromOriginToPortCenter = oCavity.GetPortDepth(PortNumber)
            PortDepthFormSurface = (CDbl(oCavity.GetPortDepth(PortNumber)) + CDbl(oCavity.Circle0Depth)) * tempUnit
            PortDia = MOrificePlug.evaluateCircleDia(oCavity.GetPortDiameter(PortNumber)) * tempUnit

            ' A zero port diameter marks a bottom port, whose depth comes from the deepest circle
            ' rather than from the port entry.
            If PortDia = 0 Then
                isBottomPort = True
                ' Circle12Depth is used as is, while a depth found among circles 1 to 11 is offset
                ' by Circle0Depth.
                If oCavity.Circle12Depth <> "" Then
                    PortDepthFormSurface = MOrificePlug.evaluateCircleDia(oCavity.Circle12Depth) * tempUnit
                    CavityDiaAtPortDepth = MOrificePlug.evaluateCircleDia(oCavity.Circle12Dia) * tempUnit
                ElseIf oCavity.Circle1Dia <> "" Then
                    iCavityCounter = 0
                    ' Keeps the last circle with a non-blank depth, so gaps in the table are
                    ' skipped and the deepest listed circle wins.
                    For iCavityCounter = 1 To 11
                        If oCavity.GetCircleDepth(iCavityCounter) <> "" Then BottomPortNum = iCavityCounter
                    Next iCavityCounter

                    PortDepthFormSurface = (MOrificePlug.evaluateCircleDia(oCavity.Circle0Depth) + MOrificePlug.evaluateCircleDia(oCavity.GetCircleDepth(BottomPortNum))) * tempUnit
                    CavityDiaAtPortDepth = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(BottomPortNum)) * tempUnit
                End If
                ' Twice the gap between the bottom and the port center, e.g. in mm Circle0Depth 2,
                ' port depth 10 and bottom circle 15 give 0.017 - 0.012 = 0.005 m, doubled to
                ' 0.010.
                PortDia = (PortDepthFormSurface - ((MOrificePlug.evaluateCircleDia(oCavity.Circle0Depth) + DistanceFromOriginToPortCenter) * tempUnit))
                PortDia = PortDia * 2
            Else
                iCavityCounter = 0
                ' Takes the first circle whose depth reaches the port center; if none does,
                ' CavityDiaAtPortDepth keeps whatever value the caller passed in.
                For iCavityCounter = 1 To 12
                    If oCavity.GetCircleDepth(iCavityCounter) <> "" Then
                        If CDbl(oCavity.GetCircleDepth(iCavityCounter)) >= DistanceFromOriginToPortCenter Then
                            CavityDiaAtPortDepth = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(iCavityCounter)) * tempUnit
                            Exit For
                        End If
                    End If
                Next
            End If

            ' For this kind of cavity the depth is shortened by its offset distance.
            If oCavity.IsSunCavity Then
                OffSetDistance = CDbl(oCavity.OffsetDistance) * tempUnit
                PortDepthFormSurface = PortDepthFormSurface - OffSetDistance
            End If

        Else
            ' Every non-CV cavity is treated as a bottom port, with depth taken from circle 12,
            ' else the last circle of 1 to 11, else circle 0.
            isBottomPort = True
            If oCavity.Circle12Depth <> "" Then
                PortDepthFormSurface = MOrificePlug.evaluateCircleDia(oCavity.Circle12Depth) * tempUnit
                CavityDiaAtPortDepth = MOrificePlug.evaluateCircleDia(oCavity.Circle12Dia) * tempUnit
            ElseIf oCavity.Circle1Dia <> "" Then
                iCavityCounter = 0
                BottomPortNum = 0
                For iCavityCounter = 1 To 11
                    If oCavity.GetCircleDepth(iCavityCounter) <> "" Then BottomPortNum = iCavityCounter
                Next iCavityCounter
                PortDepthFormSurface = (MOrificePlug.evaluateCircleDia(oCavity.Circle0Depth) + MOrificePlug.evaluateCircleDia(oCavity.GetCircleDepth(BottomPortNum))) * tempUnit
                CavityDiaAtPortDepth = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(BottomPortNum)) * tempUnit
            Else
                PortDepthFormSurface = MOrificePlug.evaluateCircleDia(oCavity.Circle0Depth) * tempUnit
                CavityDiaAtPortDepth = MOrificePlug.evaluateCircleDia(oCavity.Circle0Dia) * tempUnit
            End If

            ' For PORT cavities the diameter is twice the distance from the insertion point, past
            ' Circle0Depth, down to the bottom depth.
            If UCaseN(oCavity.CavityType) = "PORT" Then
                DistanceFromOriginToPortCenter = (MOrificePlug.evaluateCircleDia(oCavity.Circle0Depth) + MOrificePlug.evaluateCircleDia(oCavity.InsertionDepth)) * tempUnit
                PortDia = PortDepthFormSurface - DistanceFromOriginToPortCenter
                PortDia = PortDia * 2
            Else
                ' Other types report the depth itself as the diameter, not doubled.
                PortDia = PortDepthFormSurface
            End If
        End If

    End Sub
    ''' <summary>
    ''' Places the new cavity center at the entered wall thickness, plus the connecting cavity's
    ''' radius, beyond the drilled tip of WallThickCavity, then writes X and Y and relocates the
    ''' cavity.
    ''' </summary>
    Private Sub UpdateForWallThicknessForTip()
        Dim oCavTipAxis As MathVector
        Dim oCavTipCenter As MathPoint
        Dim oCavTipPt As MathPoint
        Dim oWallInterSecPt As MathPoint
        Dim oWallPtProj As MathPoint
        Dim oTempWallPt As MathPoint
        Dim OnDist As Double, OnDist2 As Double
        If WallThickCavity Is Nothing = False Then
            Dim IsWTActive As Boolean
            Dim dWallThick As Double
            ' Blank text means no wall thickness. Non-numeric text is refused with a message and
            ' nothing moves.
            IsWTActive = (txtWallThickness.Text = "")
            If IsWTActive Then
                dWallThick = 0
            ElseIf Not IsNumeric(txtWallThickness.Text) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
                GoTo ExitFunction
            Else
                dWallThick = CDbl(txtWallThickness.Text) * UnitConverter
            End If
            Dim oCavityData As VESTReadCavityData980.Extensions.classes.CavityData
            oCavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, WallThickCavity, partDoc, LengthUnit)
            ' When the cavity data cannot be read, nothing is moved and no message is shown.
            If oCavityData.PrepareCavityForRead = True Then
                If UCaseN(Trim(oCavityData.CavityType)) = "SLOT" Or UCaseN(Trim(oCavityData.CavityType)) = "ORING" Or UCaseN(Trim(oCavityData.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingGroovesAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    GoTo ExitFunction
                End If

                oCavityData.CavityAxis(oCavTipAxis)
                oCavityData.CavityCenterModelCord(oCavTipCenter)
                ' The tip lies at the drill depth plus the tip's own depth along the cavity axis,
                ' both in model units.
                Dim TempDist As Double = CDbl(oUtil.EvaluateCircleDia(oCavityData.GetDrillDepth)) * UnitConverter
                Dim CavityTipDepth As Double = GetCavTipDepth(oCavityData)

                TempDist = TempDist + CavityTipDepth

                oCavTipPt = CreatePoint(swMathUtil, oCavTipCenter.ArrayData(0) + (TempDist * oCavTipAxis.ArrayData(0)), _
                                                oCavTipCenter.ArrayData(1) + (TempDist * oCavTipAxis.ArrayData(1)), _
                                                oCavTipCenter.ArrayData(2) + (TempDist * oCavTipAxis.ArrayData(2)))

                ' Intersects the tip cavity's axis segment with the new cavity's axis segment,
                ' which runs dFinalDepth from the current center, to find where the tip meets the
                ' new cavity.
                Call GetIntersectionPoints(swMathUtil, oCavTipCenter, oCavTipPt, oNewCavityCenterPt, _
                                           CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0)), _
                                                oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1)), _
                                                oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2))), _
                                           oWallInterSecPt, oWallPtProj, OnDist, OnDist2)
                ' New Dia of the Connecting cavity considering the wall thickness
                Dim tempVal As Double = GetDistanceBetweenPoints(oWallPtProj, oNewCavityCenterPt)
                ' The distance is returned to the cavity's own units and rounded to 4 places,
                ' because GetCavDiaAtDistance is fed that way.
                tempVal = Math.Round(tempVal / UnitConverter, 4)
                Dim NewdDiaConnCavity As Double = GetCavDiaAtDistance(oCavDataConnCavity, tempVal, True)

                ' Adds the connecting cavity's radius, so that, if UnitConverter is 0.001, a wall
                ' of 2 and a diameter of 6 give 0.002 + 0.003 = 0.005.
                dWallThick = dWallThick + ((NewdDiaConnCavity * UnitConverter) / 2)


                ' The new center is pushed along the tip cavity's axis from its tip point by that
                ' combined distance.
                oNewCavityCenterPt = CreatePoint(swMathUtil, oCavTipPt.ArrayData(0) + (dWallThick * oCavTipAxis.ArrayData(0)), _
                                                oCavTipPt.ArrayData(1) + (dWallThick * oCavTipAxis.ArrayData(1)), _
                                                oCavTipPt.ArrayData(2) + (dWallThick * oCavTipAxis.ArrayData(2)))

                ' Snaps the moved center back onto the placement face.
                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                ' Converts to the chosen coordinate system only so X and Y can be shown in its
                ' frame and in display units.
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

                IsUserModified = False
                txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                IsUserModified = True

                ' Restores model coordinates, because oNewCavityCenterPt must stay in model space
                ' for ChangeCavityLocation and later geometry.
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)

                Call ChangeCavityLocation(False, False, True)

                oCavTipAxis = Nothing
                oCavTipCenter = Nothing
                oCavTipPt = Nothing
                oWallInterSecPt = Nothing
            End If
            oCavityData = Nothing

        End If
ExitFunction:
    End Sub

#End Region

End Class
