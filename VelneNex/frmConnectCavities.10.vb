' Works out where a connecting hole between two cavities should sit, from each cavity's point,
' axis and port depth. It finds each port's center in model space, moves it and the cavity center
' into the frame of oCoordSystem, and flattens the cavity center onto that frame's Z = 0 plane.
' From those it decides, per cavity, which way the port runs in the plane and which diameters act
' as circle and intersection radii. It then hands everything to GetHoleDiaAndCenterpoint, which
' fills oNewCenterPt and the bottom-port flags through ByRef.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports VelneNex.EnumAndConst
Imports CALVAVIA

Partial Friend Class frmConnectCavities
    Inherits Form

    ''' <summary>
    ''' The ByRef distances are set here; oNewCenterPt and the bottom-port flags are set only by
    ''' GetHoleDiaAndCenterpoint.
    ''' </summary>
    Private Sub GetUpdatedCenterPointForConnect(ByRef oNewCenterPt As MathPoint, ByVal ConnectingHoleDia As Double, _
                                                ByVal oCav1Pt As MathPoint, ByVal oCav2Pt As MathPoint, _
                                                ByVal oCav1PortDepth As Double, ByVal oCav2PortDepth As Double, _
                                                ByVal oCav1Axis As MathVector, ByVal oCav2Axis As MathVector, _
                                                ByRef Cav1isBottomPort As Boolean, ByRef Cav2isBottomPort As Boolean, _
                                                ByRef Cav1DistanceToCenter As Double, ByRef Cav2DistanceToCenter As Double)

        ' Port center is the cavity point pushed along its axis by Cav1PortDepth; for example,
        ' point (0,0,0), axis (0,0,1) and depth 0.01 give (0,0,0.01).
        Dim Cav1PortCenterPt As MathPoint = CreatePoint(swMathUtil, (oCav1Pt.ArrayData(0) + (Cav1PortDepth * oCav1Axis.ArrayData(0))), (oCav1Pt.ArrayData(1) + (Cav1PortDepth * oCav1Axis.ArrayData(1))), (oCav1Pt.ArrayData(2) + (Cav1PortDepth * oCav1Axis.ArrayData(2))))
        Dim Cav2PortCenterPt As MathPoint

        ' The inverse transformation maps a model-space point into oCoordSystem's frame, so the
        ' in-plane comparisons below use that frame's X and Y.
        Dim oNewCav1CenterPt As MathPoint = oCav1CPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
        ' Setting Z to 0 projects the cavity center onto the frame's XY plane.
        oNewCav1CenterPt = CreatePoint(swMathUtil, oNewCav1CenterPt.ArrayData(0), oNewCav1CenterPt.ArrayData(1), 0)
        Dim oNewIntPt As MathPoint = Cav1PortCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

        ' The projected center is mapped back to model space before measuring, so the distance is
        ' to oCav1Pt in model units.
        Cav1DistanceToCenter = GetDistanceBetweenPoints(CType(oNewCav1CenterPt.MultiplyTransform(oCoordSystem.GetTransformation), MathPoint), oCav1Pt)

        Cav2PortCenterPt = CreatePoint(swMathUtil, (oCav2Pt.ArrayData(0) + (Cav2PortDepth * oCav2Axis.ArrayData(0))), (oCav2Pt.ArrayData(1) + (Cav2PortDepth * oCav2Axis.ArrayData(1))), (oCav2Pt.ArrayData(2) + (Cav2PortDepth * oCav2Axis.ArrayData(2))))

        Dim oNewCav2CenterPt As MathPoint = oCav2CPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
        oNewCav2CenterPt = CreatePoint(swMathUtil, oNewCav2CenterPt.ArrayData(0), oNewCav2CenterPt.ArrayData(1), 0)
        Dim oNewInt2Pt As MathPoint = Cav2PortCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

        Cav2DistanceToCenter = GetDistanceBetweenPoints(CType(oNewCav2CenterPt.MultiplyTransform(oCoordSystem.GetTransformation), MathPoint), oCav2Pt)

        Dim Cav1CircleRadius As Double
        Dim Cav2CircleRadius As Double
        Dim Cav1IntRadius As Double
        Dim Cav2IntRadius As Double
        Dim Cav1CircleCenterPtPoint As MathVector
        Dim Cav2CircleCenterPtPoint As MathVector

        ' A 0.001 tolerance on X means the port lies on the Y line through the center. The cavity
        ' diameter at the port becomes the circle radius and the port diameter becomes the
        ' intersection radius.
        If Math.Abs(oNewCav1CenterPt.ArrayData(0) - oNewIntPt.ArrayData(0)) < 0.001 Then
            Cav1CircleRadius = Cav1CavityDiaAtPort / 2
            Cav1IntRadius = Cav1PortDia / 2

            ' The unit vector points from the flattened center toward the port center along Y.
            If oNewCav1CenterPt.ArrayData(1) > oNewIntPt.ArrayData(1) Then
                Cav1CircleCenterPtPoint = CreateVector(swMathUtil, 0, -1, 0)
            Else
                Cav1CircleCenterPtPoint = CreateVector(swMathUtil, 0, 1, 0)
            End If
        ElseIf Math.Abs(oNewCav1CenterPt.ArrayData(1) - oNewIntPt.ArrayData(1)) < 0.001 Then
            Cav1IntRadius = Cav1CavityDiaAtPort / 2
            Cav1CircleRadius = Cav1PortDia / 2

            If oNewCav1CenterPt.ArrayData(0) > oNewIntPt.ArrayData(0) Then
                Cav1CircleCenterPtPoint = CreateVector(swMathUtil, -1, 0, 0)
            Else
                Cav1CircleCenterPtPoint = CreateVector(swMathUtil, 1, 0, 0)
            End If
        End If

        ' Cavity 2 tests Y before X. When both coordinates match, it takes the X-direction branch,
        ' while cavity 1 takes the Y-direction one.
        If Math.Abs(oNewCav2CenterPt.ArrayData(1) - oNewInt2Pt.ArrayData(1)) < 0.001 Then
            Cav2IntRadius = Cav2CavityDiaAtPort / 2
            Cav2CircleRadius = Cav2PortDia / 2

            If oNewCav2CenterPt.ArrayData(0) > oNewInt2Pt.ArrayData(0) Then
                Cav2CircleCenterPtPoint = CreateVector(swMathUtil, -1, 0, 0)
            Else
                Cav2CircleCenterPtPoint = CreateVector(swMathUtil, 1, 0, 0)
            End If
        ElseIf Math.Abs(oNewCav2CenterPt.ArrayData(0) - oNewInt2Pt.ArrayData(0)) < 0.001 Then
            Cav2CircleRadius = Cav2CavityDiaAtPort / 2
            Cav2IntRadius = Cav2PortDia / 2

            If oNewCav2CenterPt.ArrayData(1) > oNewInt2Pt.ArrayData(1) Then
                Cav2CircleCenterPtPoint = CreateVector(swMathUtil, 0, -1, 0)
            Else
                Cav2CircleCenterPtPoint = CreateVector(swMathUtil, 0, 1, 0)
            End If
        End If

        ' Only frame-local port points are passed on; the model-space points are used just for the
        ' two distances.
        Call GetHoleDiaAndCenterpoint(oNewCenterPt, ConnectingHoleDia, oNewIntPt, oNewInt2Pt, Cav1CircleRadius, Cav2CircleRadius, _
                                      Cav1IntRadius, Cav2IntRadius, Cav1isBottomPort, Cav2isBottomPort, Cav1CircleCenterPtPoint, Cav2CircleCenterPtPoint)

    End Sub

End Class
