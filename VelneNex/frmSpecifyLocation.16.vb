' Works out where a connecting drill hole should sit between two cavity ports, and checks a new
' cavity's footprint against the cavities already on the chosen face. GetHoleDiaAndCenterpoint
' treats each port as a rectangle around its 2D center point and intersects the two rectangles.
' From that overlap, or from the gap between them, it picks a center point and sometimes a new
' diameter, both returned ByRef. IsFPOutsideBlock reads module-level state
' (mdlInsertCavity.oFaceToInsert, oCavityStructColl, oNewCavityCenterPt) and hands each stored
' cavity to GetFPPoints, so that state must be set before it is called.
#Region " Imports "
Imports VESTCavityStructure980
Imports VESTDatabaseutility980
Imports VESTCreateSlot980
Imports VESTReadCavityData980.CommonFunctions
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports System.Runtime.InteropServices
Imports VESTNetColor980
#End Region

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

#Region " Class Level Variables "
    ' Class Variables 

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Each port becomes a box from its center minus the displacements (P1) to its center plus them
    ''' (P2); for example, X 10 with displacement 2 gives 8..12. The result replaces Centerpoint,
    ''' and drillDia may be overwritten in the overlapping, not-both-bottom case.
    ''' </summary>
    Private Sub GetHoleDiaAndCenterpoint(ByRef Centerpoint As MathPoint, _
                                         ByRef drillDia As Double, _
                                         ByRef oCav1PortCPoint2D As MathPoint, _
                                         ByRef oCav2PortCPoint2D As MathPoint, _
                                         ByRef Cav1XDisplacement As Double, _
                                         ByRef Cav2XDisplacement As Double, _
                                         ByRef Cav1YDisplacement As Double, _
                                         ByRef Cav2YDisplacement As Double, _
                                         ByRef Cav1isBottomPort As Boolean, _
                                         ByRef Cav2isBottomPort As Boolean, _
                                         ByRef Cav1Axis2D As MathVector, _
                                         ByRef Cav2Axis2D As MathVector)

        Dim d As Double = drillDia / 2
        Dim Cav1P1X As Double
        Dim Cav1P1Y As Double
        Dim Cav1P2X As Double
        Dim Cav1P2Y As Double
        Dim Cav2P1X As Double
        Dim Cav2P1Y As Double
        Dim Cav2P2X As Double
        Dim Cav2P2Y As Double
        Dim P1X As Double
        Dim P1Y As Double
        Dim P2X As Double
        Dim P2Y As Double
        Dim IsLshape As Boolean
        Dim CavLength As Double
        Dim CavHeight As Double
        Dim OffsetLength As Double
        Dim PortCPoint2D As MathPoint
        Dim centerpointData(2) As Double

        ' The caller's X and Y are kept and Z is forced to 0, so if neither port point is supplied
        ' the returned point equals the input flattened to Z 0.
        centerpointData(0) = Centerpoint.ArrayData(0)
        centerpointData(1) = Centerpoint.ArrayData(1)
        centerpointData(2) = 0.0

        ' The overlap logic needs both port points and both axes; with fewer, only a single port
        ' center can be used, in the branches at the end.
        If oCav1PortCPoint2D IsNot Nothing And oCav2PortCPoint2D IsNot Nothing And Cav1Axis2D IsNot Nothing And Cav2Axis2D IsNot Nothing Then
            Cav1P1X = oCav1PortCPoint2D.ArrayData(0) - Cav1XDisplacement
            Cav1P2X = oCav1PortCPoint2D.ArrayData(0) + Cav1XDisplacement
            Cav2P1X = oCav2PortCPoint2D.ArrayData(0) - Cav2XDisplacement
            Cav2P2X = oCav2PortCPoint2D.ArrayData(0) + Cav2XDisplacement
            Cav1P1Y = oCav1PortCPoint2D.ArrayData(1) - Cav1YDisplacement
            Cav1P2Y = oCav1PortCPoint2D.ArrayData(1) + Cav1YDisplacement
            Cav2P1Y = oCav2PortCPoint2D.ArrayData(1) - Cav2YDisplacement
            Cav2P2Y = oCav2PortCPoint2D.ArrayData(1) + Cav2YDisplacement


            ' A bottom port's box is stretched along the first axis component that matches, out to
            ' the other cavity's far edge. For example, axis +X with Cav1 8..12 and Cav2 9..15
            ' makes Cav1P2X 15.
            If Cav1isBottomPort Then
                If (Cav1Axis2D.ArrayData(0) > 0 And Cav1P2X < Cav2P2X) Then
                    Cav1P2X = Cav2P2X
                ElseIf (Cav1Axis2D.ArrayData(0) < 0 And Cav1P1X > Cav2P1X) Then
                    Cav1P1X = Cav2P1X
                ElseIf (Cav1Axis2D.ArrayData(1) > 0 And Cav1P2Y < Cav2P2Y) Then
                    Cav1P2Y = Cav2P2Y
                ElseIf (Cav1Axis2D.ArrayData(1) < 0 And Cav1P1Y > Cav2P1Y) Then
                    Cav1P1Y = Cav2P1Y
                End If
            End If
            ' Cav2 is stretched against Cav1's values, which the step above may already have
            ' extended.
            If Cav2isBottomPort Then
                If (Cav2Axis2D.ArrayData(0) > 0 And Cav2P2X < Cav1P2X) Then
                    Cav2P2X = Cav1P2X
                ElseIf (Cav2Axis2D.ArrayData(0) < 0 And Cav2P1X > Cav1P1X) Then
                    Cav2P1X = Cav1P1X
                ElseIf (Cav2Axis2D.ArrayData(1) > 0 And Cav2P2Y < Cav1P2Y) Then
                    Cav2P2Y = Cav1P2Y
                ElseIf (Cav2Axis2D.ArrayData(1) < 0 And Cav2P1Y > Cav1P1Y) Then
                    Cav2P1Y = Cav1P1Y
                End If

            End If

            ' If the X intervals overlap, the overlap starts at whichever start lies inside the
            ' other interval: Cav1 8..12 and Cav2 10..14 give P1X 10. No X overlap means the boxes
            ' don't intersect, which is treated as the L-shape case.
            If Cav1P1X >= Cav2P1X And Cav1P1X <= Cav2P2X Then
                P1X = Cav1P1X
            ElseIf Cav2P1X >= Cav1P1X And Cav2P1X <= Cav1P2X Then
                P1X = Cav2P1X
            Else
                IsLshape = True
            End If

            If Not IsLshape Then

                ' When the starts overlap, one end must also fall inside the other interval, so
                ' P2X gets set; with the example above it is 12.
                If Cav1P2X >= Cav2P1X And Cav1P2X <= Cav2P2X Then
                    P2X = Cav1P2X
                ElseIf Cav2P2X >= Cav1P1X And Cav2P2X <= Cav1P2X Then
                    P2X = Cav2P2X
                End If

                ' The Y overlap is found the same way, and a missing Y overlap also switches to
                ' the L-shape case.
                If Cav1P1Y >= Cav2P1Y And Cav1P1Y <= Cav2P2Y Then
                    P1Y = Cav1P1Y
                ElseIf Cav2P1Y >= Cav1P1Y And Cav2P1Y <= Cav1P2Y Then
                    P1Y = Cav2P1Y
                Else
                    IsLshape = True
                End If

                If Cav1P2Y >= Cav2P1Y And Cav1P2Y <= Cav2P2Y Then
                    P2Y = Cav1P2Y
                ElseIf Cav2P2Y >= Cav1P1Y And Cav2P2Y <= Cav1P2Y Then
                    P2Y = Cav2P2Y
                End If
            End If

            ' In the L-shape case the span is taken first as the gap from Cav1's far corner to
            ' Cav2's near corner, then refined below when both axes run along the same line.
            If IsLshape Then
                P1X = Cav1P2X
                P2X = Cav2P1X
                P1Y = Cav1P2Y
                P2Y = Cav2P1Y

                ' Both axes have no X component, so the cavities sit side by side in X. With the Y
                ' ranges overlapping, the hole spans the X gap at the shared Y band.
                If Cav1Axis2D.ArrayData(0) = 0 And Cav2Axis2D.ArrayData(0) = 0 Then
                    If ((Cav1P1Y >= Cav2P1Y And Cav1P1Y <= Cav2P2Y) Or (Cav2P1Y >= Cav1P1Y And Cav2P1Y <= Cav1P2Y)) Then
                        If Cav1P1Y >= Cav2P1Y And Cav1P1Y <= Cav2P2Y Then
                            P1Y = Cav1P1Y
                        ElseIf Cav2P1Y >= Cav1P1Y And Cav2P1Y <= Cav1P2Y Then
                            P1Y = Cav2P1Y
                        End If
                        If Cav1P2Y >= Cav2P1Y And Cav1P2Y <= Cav2P2Y Then
                            P2Y = Cav1P2Y
                        ElseIf Cav2P2Y >= Cav1P1Y And Cav2P2Y <= Cav1P2Y Then
                            P2Y = Cav2P2Y
                        End If
                        ' When Cav1 lies wholly below Cav2 in X, the gap between them is spanned.
                        ' Otherwise the span runs from Cav2's end to Cav1's start.
                        If Cav1P2X <= Cav2P1X Then
                            P1X = Cav1P2X
                            P2X = Cav2P1X
                        Else
                            P1X = Cav2P2X
                            P2X = Cav1P1X
                        End If
                        CavLength = P2X - P1X
                        CavHeight = P2Y - P1Y
'The nearness decides whether we should consider position of left base feature and cav to insert as X or
' the center of both the base feature and cav to insert as X.
                        OffsetLength = System.Math.Abs(Cav1P2X - Cav1P1X)
                        ' The hole centers on the gap only if half of Cav1's X width plus half the
                        ' gap fits within GetMaxOffset. For Cav1 8..12 and a gap of 12..14 that
                        ' sum is 2 + 1 = 3; otherwise the hole stays on Cav1's port center.
                        If (OffsetLength / 2) + (CavLength / 2) <= GetMaxOffset(OffsetLength, drillDia) Then
                            centerpointData(0) = P1X + (CavLength / 2)
                            centerpointData(1) = P1Y + (CavHeight / 2)
                        Else
                            centerpointData(0) = oCav1PortCPoint2D.ArrayData(0)
                            centerpointData(1) = oCav1PortCPoint2D.ArrayData(1)
                        End If
                    Else
                        centerpointData(0) = oCav1PortCPoint2D.ArrayData(0)
                        centerpointData(1) = oCav1PortCPoint2D.ArrayData(1)
                    End If
                ElseIf Cav1Axis2D.ArrayData(1) = 0 And Cav2Axis2D.ArrayData(1) = 0 Then
                    OffsetLength = System.Math.Abs(Cav1P2Y - Cav1P1Y)
                    If ((Cav1P1X >= Cav2P1X And Cav1P1X <= Cav2P2X) Or (Cav2P1X >= Cav1P1X And Cav2P1X <= Cav1P2X)) Then
                        OffsetLength = System.Math.Abs(Cav1P2Y - Cav1P1Y)
                        If Cav1P1X >= Cav2P1X And Cav1P1X <= Cav2P2X Then
                            P1X = Cav1P1X
                        ElseIf Cav2P1X >= Cav1P1X And Cav2P1X <= Cav1P2X Then
                            P1X = Cav2P1X
                        End If
                        If Cav1P2X >= Cav2P1X And Cav1P2X <= Cav2P2X Then
                            P2X = Cav1P2X
                        ElseIf Cav2P2X >= Cav1P1X And Cav2P2X <= Cav1P2X Then
                            P2X = Cav2P2X
                        End If
                        If Cav1P2Y <= Cav2P1Y Then
                            P1Y = Cav1P2Y
                            P2Y = Cav2P1Y
                        Else
                            P1Y = Cav2P2Y
                            P2Y = Cav1P1Y
                        End If
                        CavLength = P2X - P1X
                        CavHeight = P2Y - P1Y

                        ' The same nearness test, using Cav1's Y height and the Y gap, decides
                        ' between the gap center and Cav1's port center.
                        If (OffsetLength / 2) + (CavHeight / 2) <= GetMaxOffset(OffsetLength, drillDia) Then
                            centerpointData(0) = P1X + (CavLength / 2)
                            If (System.Math.Abs(Cav1P2Y - Cav1P1Y) < System.Math.Abs(Cav2P1Y - Cav2P2Y)) Then
                                centerpointData(1) = P2Y + ((P1Y - P2Y) / 2)
                            Else
                                centerpointData(1) = P1Y + (CavHeight / 2)
                            End If
                            centerpointData(1) = P1Y + (CavHeight / 2)
                        Else
                            centerpointData(0) = oCav1PortCPoint2D.ArrayData(0)
                            centerpointData(1) = oCav1PortCPoint2D.ArrayData(1)
                        End If
                    Else
                        centerpointData(0) = oCav1PortCPoint2D.ArrayData(0)
                        centerpointData(1) = oCav1PortCPoint2D.ArrayData(1)
                    End If
                Else
                    ' When the axes are neither both free of X nor both free of Y, no span is
                    ' computed and Cav1's port center is used.
                    centerpointData(0) = oCav1PortCPoint2D.ArrayData(0)
                    centerpointData(1) = oCav1PortCPoint2D.ArrayData(1)
                End If
            Else
                ' The boxes truly overlap, so P1/P2 bound their intersection rectangle.
                CavLength = P2X - P1X
                CavHeight = P2Y - P1Y

                'NON-L Shape  - newSM452-26496
                If Cav1isBottomPort And Cav2isBottomPort Then
                    'Do nothing. Leave the CPoint value
                Else

                    ' When neither port is a bottom port, drillDia becomes the overlap's extent
                    ' across the shared axis direction. If the axes are mixed, it takes CavHeight
                    ' when that is smaller and above 0.001, else CavLength if above 0.001, else
                    ' drillDia is left as passed in.
                    If (Cav1Axis2D.ArrayData(0) = 0 And Cav2Axis2D.ArrayData(0) = 0) Then
                        drillDia = CavHeight
                    ElseIf (Cav1Axis2D.ArrayData(1) = 0 And Cav2Axis2D.ArrayData(1) = 0) Then
                        drillDia = CavLength
                    Else
                        If CavLength > CavHeight And CavHeight > 0.001 Then
                            drillDia = CavHeight
                        ElseIf CavLength > 0.001 Then
                            drillDia = CavLength
                        End If
                    End If
                End If

                PortCPoint2D = mdlUCS.CreatePoint(swMathUtil, 0.0, 0.0, 0.0)
                ' The default is the center of the overlap. On each axis it snaps to a port
                ' center, Cav1 first, when a hole of drillDia around that center stays inside the
                ' overlap. For overlap X 10..12, drillDia 1 and Cav1 X 10.8, the checks 11.3 <= 12
                ' and 10.3 >= 10 both pass, so X becomes 10.8.
                centerpointData(0) = P1X + (CavLength / 2)
                centerpointData(1) = P1Y + (CavHeight / 2)

                If (oCav1PortCPoint2D.ArrayData(0) + ((drillDia) / 2) <= P2X And oCav1PortCPoint2D.ArrayData(0) - ((drillDia) / 2) >= P1X) Then
                    centerpointData(0) = oCav1PortCPoint2D.ArrayData(0)
                ElseIf (oCav2PortCPoint2D.ArrayData(0) + ((drillDia) / 2) <= P2X And oCav2PortCPoint2D.ArrayData(0) - ((drillDia) / 2) >= P1X) Then
                    centerpointData(0) = oCav2PortCPoint2D.ArrayData(0)
                End If
                If (oCav1PortCPoint2D.ArrayData(1) + ((drillDia) / 2) <= P2Y And oCav1PortCPoint2D.ArrayData(1) - ((drillDia) / 2) >= P1Y) Then
                    centerpointData(1) = oCav1PortCPoint2D.ArrayData(1)
                ElseIf (oCav2PortCPoint2D.ArrayData(1) + ((drillDia) / 2) <= P2Y And oCav2PortCPoint2D.ArrayData(1) - ((drillDia) / 2) >= P1Y) Then
                    centerpointData(1) = oCav2PortCPoint2D.ArrayData(1)
                End If
            End If
        ElseIf oCav1PortCPoint2D IsNot Nothing Then
            centerpointData(0) = oCav1PortCPoint2D.ArrayData(0)
            centerpointData(1) = oCav1PortCPoint2D.ArrayData(1)
        ElseIf oCav2PortCPoint2D IsNot Nothing Then
            centerpointData(0) = oCav2PortCPoint2D.ArrayData(0)
            centerpointData(1) = oCav2PortCPoint2D.ArrayData(1)
        End If

        ' A new MathPoint replaces the caller's reference rather than changing the old point.
        Centerpoint = mdlUCS.CreatePoint(swMathUtil, centerpointData(0), centerpointData(1), centerpointData(2))

    End Sub

    ''' <summary>
    ''' Returns True as soon as any stored cavity is reported outside the block or overlapping.
    ''' isOutside is only ever set to True here, so the caller's starting value carries through
    ''' otherwise. A non-flat face, an empty collection or no hit returns False.
    ''' </summary>
    Private Function IsFPOutsideBlock(ByRef isOutside As Boolean, ByRef isOverlap As Boolean, ByRef cavitytype As String) As Boolean

        Dim sideInside As String
        Dim IsFaceFlat As Boolean
        Dim curCavity As CCavityStructure
        Dim tempFeature As Feature
        Dim blnIsCutFeature As Boolean = False
        Dim blnIsOutside As Boolean = False

        ' The side string is worked out once and passed unchanged to every GetFPPoints call.
        sideInside = CommonFunctions.DecideActualFaceSide(mdlInsertCavity.oFaceToInsert)

        IsFaceFlat = CommonFunctions.DecideFlatFaceSide(mdlInsertCavity.oFaceToInsert)

        ' The face's owning feature counts as a cut when its type name equals "Cut", ignoring
        ' case; the flag goes to GetFPPoints.
        tempFeature = CType(mdlInsertCavity.oFaceToInsert.GetFeature, Feature)

        If tempFeature.GetTypeName.ToUpperInvariant = "Cut".ToUpperInvariant Then
            blnIsCutFeature = True
        End If

        ' The collection is 1-based. If it is empty, the flatness check below never runs and the
        ' function returns False.
        For i As Integer = 1 To oCavityStructColl.Count
            curCavity = oCavityStructColl.Item(i)
            ' A non-flat face ends the search with False on the first pass, before any cavity is
            ' checked.
            If IsFaceFlat = False Then
                IsFPOutsideBlock = False
                Exit Function
            End If

            ' blnIsOutside changes only through this call, so the tests below read what
            ' GetFPPoints leaves in it and in isOverlap. Outside is checked first, so it wins when
            ' both are set.
            GetFPPoints(sideInside, oNewCavityCenterPt, curCavity, blnIsOutside, isOverlap, cavitytype, blnIsCutFeature)

            If blnIsOutside = True Then
                isOutside = True
                IsFPOutsideBlock = True
                Exit Function
            ElseIf isOverlap = True Then
                IsFPOutsideBlock = True
                Exit Function
            End If
        Next

    End Function
#End Region

End Class
