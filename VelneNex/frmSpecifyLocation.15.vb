' Works out where a hole connecting two cavities should sit, in the local frame of the form's
' coordinate system. For each cavity it offsets the cavity point along its axis by a port depth
' and maps points into that frame. It then checks which local coordinate the two points share to
' pick a port axis along local X or Y, and halves the diameters into radii. These values go to
' GetHoleDiaAndCenterpoint. The distance outputs are filled along the way.
Imports SolidWorks.Interop.sldworks


Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads form-level state as well as its arguments: Cav1PortDepth, Cav2PortDepth, oCav1CPt,
    ''' oCav2CPt, the four diameter values, oCoordinateSystem and swMathUtil must all be set before
    ''' the call.
    ''' </summary>
    Private Sub GetUpdatedCenterPointForConnect(ByRef oNewCenterPt As SolidWorks.Interop.sldworks.MathPoint, _
                                                ByVal ConnectingHoleDia As Double, _
                                                ByVal oCav1Pt As SolidWorks.Interop.sldworks.MathPoint, _
                                                ByVal oCav2Pt As SolidWorks.Interop.sldworks.MathPoint, _
                                                ByVal oCav1PortDepth As Double, _
                                                ByVal oCav2PortDepth As Double, _
                                                ByVal oCav1Axis As SolidWorks.Interop.sldworks.MathVector, _
                                                ByVal oCav2Axis As SolidWorks.Interop.sldworks.MathVector, _
                                                ByRef Cav1isBottomPort As Boolean, _
                                                ByRef Cav2isBottomPort As Boolean, _
                                                ByRef Cav1DistanceToCenter As Double, _
                                                ByRef Cav2DistanceToCenter As Double)

        Dim oCav1CenterPt As SolidWorks.Interop.sldworks.MathPoint
        Dim oCav2CenterPt As SolidWorks.Interop.sldworks.MathPoint

        Dim oCavity1PortDia As Double
        Dim oCavity1CavityDiaAtPort As Double
        Dim oCav1PortAxis As SolidWorks.Interop.sldworks.MathVector

        Dim oCavity2PortDia As Double
        Dim oCavity2CavityDiaAtPort As Double
        Dim oCav2PortAxis As SolidWorks.Interop.sldworks.MathVector

        ' Moves one port depth along the axis. For example, point (1,2,0), axis (0,0,1) and depth
        ' 0.5 give (1,2,0.5); depth is a true distance only if the axis has unit length.
        oCav1CenterPt = mdlUCS.CreatePoint(swMathUtil, (oCav1Pt.ArrayData(0) + (Cav1PortDepth * oCav1Axis.ArrayData(0))), _
                    (oCav1Pt.ArrayData(1) + (Cav1PortDepth * oCav1Axis.ArrayData(1))), _
                    (oCav1Pt.ArrayData(2) + (Cav1PortDepth * oCav1Axis.ArrayData(2))))

        Dim oCav1CenterPtPreSol As SolidWorks.Interop.sldworks.MathPoint
        ' The inverse transform takes the model-space point into the coordinate system's local
        ' frame. Zeroing Z on the next line drops it onto the local XY plane, so only X and Y are
        ' compared below.
        oCav1CenterPtPreSol = oCav1CPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
        oCav1CenterPtPreSol = mdlUCS.CreatePoint(swMathUtil, oCav1CenterPtPreSol.ArrayData(0), oCav1CenterPtPreSol.ArrayData(1), 0)

        Dim oCav1CPtPreSol As SolidWorks.Interop.sldworks.MathPoint
        oCav1CPtPreSol = oCav1CenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

        ' Maps the flattened point back to model space, so the distance to oCav1Pt is measured in
        ' model units.
        Cav1DistanceToCenter = EnumAndConst.GetDistanceBetweenPoints(oCav1CenterPtPreSol.MultiplyTransform(oCoordinateSystem.GetTransformation), oCav1Pt)


        oCav2CenterPt = mdlUCS.CreatePoint(swMathUtil, (oCav2Pt.ArrayData(0) + (Cav2PortDepth * oCav2Axis.ArrayData(0))), _
                                           (oCav2Pt.ArrayData(1) + (Cav2PortDepth * oCav2Axis.ArrayData(1))), _
                                           (oCav2Pt.ArrayData(2) + (Cav2PortDepth * oCav2Axis.ArrayData(2))))

        Dim oCav2CenterPtPreSol As SolidWorks.Interop.sldworks.MathPoint
        oCav2CenterPtPreSol = oCav2CPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
        oCav2CenterPtPreSol = mdlUCS.CreatePoint(swMathUtil, oCav2CenterPtPreSol.ArrayData(0), oCav2CenterPtPreSol.ArrayData(1), 0)

        Dim oCav2CPtPreSol As SolidWorks.Interop.sldworks.MathPoint
        oCav2CPtPreSol = oCav2CenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

        Cav2DistanceToCenter = EnumAndConst.GetDistanceBetweenPoints(oCav2CenterPtPreSol.MultiplyTransform(oCoordinateSystem.GetTransformation), oCav2Pt)

        ' A 0.001 tolerance on local X: equal X puts both points on a line parallel to local Y, so
        ' the port axis is ±Y. For example, a flattened point at (10,4) and an offset center at
        ' (10,2) differ by 0 in X, and since 4 > 2 the axis is (0,-1,0), pointing from the
        ' flattened point toward the offset center.
        If Math.Abs(oCav1CenterPtPreSol.ArrayData(0) - oCav1CPtPreSol.ArrayData(0)) < 0.001 Then

            oCavity1PortDia = Cav1CavityDiaAtPort / 2
            oCavity1CavityDiaAtPort = Cav1PortDia / 2

            If oCav1CenterPtPreSol.ArrayData(1) > oCav1CPtPreSol.ArrayData(1) Then
                oCav1PortAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
            Else
                oCav1PortAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
            End If

        ElseIf Math.Abs(oCav1CenterPtPreSol.ArrayData(1) - oCav1CPtPreSol.ArrayData(1)) < 0.001 Then
            ' Equal local Y gives a port along ±X, again signed toward the offset center. If
            ' neither coordinate matches, the axis stays Nothing and both radii stay 0.
            oCavity1CavityDiaAtPort = Cav1CavityDiaAtPort / 2
            oCavity1PortDia = Cav1PortDia / 2

            If oCav1CenterPtPreSol.ArrayData(0) > oCav1CPtPreSol.ArrayData(0) Then
                oCav1PortAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
            Else
                oCav1PortAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
            End If

        End If


        ' Cavity two tests local Y before local X, the reverse of cavity one, so when both
        ' coordinates match it takes the ±X branch.
        If Math.Abs(oCav2CenterPtPreSol.ArrayData(1) - oCav2CPtPreSol.ArrayData(1)) < 0.001 Then
            oCavity2CavityDiaAtPort = Cav2CavityDiaAtPort / 2
            oCavity2PortDia = Cav2PortDia / 2

            If oCav2CenterPtPreSol.ArrayData(0) > oCav2CPtPreSol.ArrayData(0) Then
                oCav2PortAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
            Else
                oCav2PortAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
            End If

        ElseIf Math.Abs(oCav2CenterPtPreSol.ArrayData(0) - oCav2CPtPreSol.ArrayData(0)) < 0.001 Then
            oCavity2PortDia = Cav2CavityDiaAtPort / 2
            oCavity2CavityDiaAtPort = Cav2PortDia / 2

            If oCav2CenterPtPreSol.ArrayData(1) > oCav2CPtPreSol.ArrayData(1) Then
                oCav2PortAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
            Else
                oCav2PortAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
            End If

        End If

        ' The points, radii and axes passed here are all in the local frame. oNewCenterPt and both
        ' bottom-port flags are passed by reference.
        GetHoleDiaAndCenterpoint(oNewCenterPt, ConnectingHoleDia, oCav1CPtPreSol, oCav2CPtPreSol, oCavity1PortDia, oCavity2PortDia, oCavity1CavityDiaAtPort, oCavity2CavityDiaAtPort, Cav1isBottomPort, Cav2isBottomPort, oCav1PortAxis, oCav2PortAxis)

    End Sub

End Class
