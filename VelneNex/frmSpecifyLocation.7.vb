' Supports the location form: entering the Y box selects its text, the drill diameter box is
' written into oCavityStruct, and the scroll bars are zeroed. GetFinalDiameter treats the cavity
' axis as the line from a new center point to that point shifted by oCavityAxis. It measures each
' port's start and end points against that line and reduces those distances to one value.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    Private Sub txtYVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Enter

        ' Selecting all the text on entry lets the next keystroke replace the old Y value.
        txtYVal.SelectionStart = 0
        txtYVal.SelectionLength = Len(txtYVal.Text)

    End Sub
    Private Sub ChangeDrillDia(ByRef drillDia As String)
        ' Index 0 is written only when both diameters are blank, and index 12 when Circle12Dia is
        ' set; when only Circle1Dia is set, nothing is written.
        If Trim(oCavityStruct.Circle1Dia) = "" And Trim(oCavityStruct.Circle12Dia) = "" Then
            oCavityStruct.SetCircleDia(0, txtDrillDiameter.Text)
        ElseIf Trim(oCavityStruct.Circle12Dia) <> "" Then
            oCavityStruct.SetCircleDia(12, txtDrillDiameter.Text)
        End If
    End Sub
    Private Function GetFinalDiameter(ByVal oNewCenterPt As SolidWorks.Interop.sldworks.MathPoint, ByVal oprt1StrPt As SolidWorks.Interop.sldworks.MathPoint, ByVal oprt1EndPt As SolidWorks.Interop.sldworks.MathPoint, ByVal oprt2StrPt As SolidWorks.Interop.sldworks.MathPoint, ByVal oprt2EndPt As SolidWorks.Interop.sldworks.MathPoint, ByVal isBP1 As Boolean, ByVal isBP2 As Boolean) As Double

        Dim dpn1 As Double
        Dim dpn2 As Double
        Dim dp1 As Double
        Dim dpn As Double

        Dim oNewCavCenterPt As SolidWorks.Interop.sldworks.MathPoint
        ' This point lies one oCavityAxis vector from the center, so the two points span the line
        ' that every distance below is measured to.
        oNewCavCenterPt = CreatePoint(swMathUtil, (oNewCenterPt.ArrayData(0) + oCavityAxis.ArrayData(0)), (oNewCenterPt.ArrayData(1) + oCavityAxis.ArrayData(1)), (oNewCenterPt.ArrayData(2) + oCavityAxis.ArrayData(2)))

        Dim oPtouttHere As SolidWorks.Interop.sldworks.MathPoint

        If Not oprt1StrPt Is Nothing Then
            dp1 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oNewCavCenterPt, oprt1StrPt, oPtouttHere, 0)
            ' A missing end point or a bottom port sets dpn1 to 0 even when a start distance was
            ' found, so this port then drops out of the choice below.
            If Not oprt1EndPt Is Nothing And Cav1isBottomPort = False Then
                dpn1 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oNewCavCenterPt, oprt1EndPt, oPtouttHere, 0)
                ' Keeps the smaller of the start and end distances, so 6 and 4 give 4.
                If Not dp1 > dpn1 Then
                    dpn1 = dp1
                End If
            Else
                dpn1 = 0
            End If
        Else
            dpn1 = 0
        End If


        If Not oprt2StrPt Is Nothing Then
            dp1 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oNewCavCenterPt, oprt2StrPt, oPtouttHere, 0)
            If Not oprt2EndPt Is Nothing And Cav2isBottomPort = False Then
                dpn2 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oNewCavCenterPt, oprt2EndPt, oPtouttHere, 0)
                If Not dp1 > dpn2 Then
                    dpn2 = dp1
                End If
            Else
                dpn2 = 0
            End If
        Else
            dpn2 = 0
        End If

        ' Zero marks a port with no distance: 5 and 3 give 3, 0 and 4 give 4, and both 0 gives 0.
        If dpn1 <> 0 And dpn2 <> 0 Then
            If dpn1 > dpn2 Then
                dpn = dpn2
            Else
                dpn = dpn1
            End If
        Else
            If dpn1 = 0 Then
                dpn = dpn2
            Else
                dpn = dpn1
            End If

        End If

        oNewCavCenterPt = Nothing
        oPtouttHere = Nothing
        GetFinalDiameter = dpn
    End Function

    Private Sub InitilizeScrolBars()
        ' Tag is reset along with Value on both bars.
        scrX.Tag = 0
        scrY.Tag = 0
        scrX.Value = 0
        scrY.Value = 0
    End Sub
End Class
