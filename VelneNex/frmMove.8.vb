' Previews a slot at an insertion point, tests whether a slot fits inside a parent cavity's
' largest drill diameter, and ties a child cavity's sketch point to its parent's sketch center.
' DrawSlotPreviewGraphics throws away any existing preview object and builds a new one from the
' form's cavity data. GetSlotParentMaxDrillDia hands off to GetMaxDrillDia, which uses the stored
' maximum diameter when it is positive and otherwise works out a depth and looks up the diameter
' there. ConstrainCavity opens the child sketch for editing, then adds either a coincident
' relation (through AddRelationByType) or two dimensions, and records any dimension names in
' Free8.
Imports System
Imports VestLocalization
Imports VESTCavityStructure980.Extensions.My.ModelDoc2Ext
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SWLib = VESTCavityStructure980.Extensions
Imports VESTCavityGraphics980
Imports VESTReadCavityData980.Extensions.My
Imports VESTCavityStructure980

Partial Public Class frmMove
    Inherits System.Windows.Forms.Form


    Public Sub DrawSlotPreviewGraphics(ByVal oPointToInsert As MathPoint)
        If (oCavData Is Nothing) Then Return

        If (oPointToInsert Is Nothing) Then Exit Sub
        ' Fetches the target face from the cavity data only when none is cached yet, so the
        ' preview always has a face to draw on.
        If mdlInsertCavity.oFaceToInsert Is Nothing Then oCavData.GetCavityFace2(mdlInsertCavity.oFaceToInsert)

        ' A zero width falls back to 0.01 in inch units or 0.254 in any other unit, so the slot
        ' graphics never get a zero width.
        Dim slotWidth As Double = evaluateCircleDia(oCavData.Circle0Depth)
        If slotWidth = 0 Then
            If LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES Then
                slotWidth = 0.01
            Else
                slotWidth = 0.254
            End If
        End If

        ' Any exception from cleaning up the old preview is swallowed, and Finally clears the
        ' reference, so a failed cleanup never stops the new preview from being built.
        Try
            If oGraphics IsNot Nothing Then oGraphics.CleanUP()
        Catch ex As Exception
        Finally
            oGraphics = Nothing
        End Try

        oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)

        ' Slot diameter, width and angle come from circle 0 of the child; the alpha angle comes
        ' from both child and parent, and the beta angle from the parent only.
        oGraphics.CreateSlotGraphics(evaluateCircleDia(oCavData.Circle0Dia),
                                    slotWidth,
                                    evaluateCircleDia(oCavData.Circle0Angle),
                                    oCavData.AngleAlpha,
                                    pCavityData.AngleAlpha,
                                    pCavityData.AngleBeta,
                                    oPointToInsert, mdlInsertCavity.oFaceToInsert, False)
    End Sub



    'to check if the entire slot is within the drill range of the parent cavity or not
    Private Function IsSlotWithInParentCavDrill(ByVal ParentCavMaxDrillDia As Double, ByVal SlotWidth As Double, ByVal SlotDia As Double, ByVal SlotRotation As Double, ByVal Xoffset As Double, ByVal Yoffset As Double) As Boolean
        Dim XVal As Double
        Dim YVal As Double
        ' Rounding to one decimal treats a rotation such as 89.96 as 90, so the half width is
        ' added along Y; for any other rotation it is added along X.
        If Math.Round(SlotRotation, 1) = 90 Then
            If Yoffset < 0 Then
                YVal = Yoffset - SlotWidth / 2
            Else
                YVal = Yoffset + SlotWidth / 2
            End If
            XVal = Xoffset
        Else
            ' The offset is pushed half a width away from the center on its own side, and a zero
            ' offset counts as positive. Example: Xoffset 2, Yoffset 0, width 1 and rotation 0
            ' give XVal 2.5.
            If Xoffset < 0 Then
                XVal = Xoffset - SlotWidth / 2
            Else
                XVal = Xoffset + SlotWidth / 2
            End If
            YVal = Yoffset
        End If
        Dim DistanceFromCenter As Double = XVal * XVal + YVal * YVal
        ' Distance to the farthest slot edge is the radial distance plus half the slot diameter.
        ' Continuing the example with SlotDia 4 gives 2.5 + 2 = 4.5, which fits a parent diameter
        ' of 10 (radius 5), so the result is True.
        DistanceFromCenter = Math.Sqrt(DistanceFromCenter) + SlotDia / 2

        If DistanceFromCenter > ParentCavMaxDrillDia / 2 Then Return False
        Return True
    End Function

    Private Function GetSlotParentMaxDrillDia(ByVal pCavityData As VESTReadCavityData980.Extensions.classes.CavityData) As Double

        ' Exit Function with no Return gives the Double default, so a missing parent yields 0.
        If pCavityData Is Nothing Then Exit Function

        Dim dblParentCavityMaxDrillDia As Double = GetMaxDrillDia(pCavityData)

        Return dblParentCavityMaxDrillDia
    End Function


    Function GetMaxDrillDia(ByVal oCavData As VESTReadCavityData980.Extensions.classes.CavityData) As Double
        Dim nPortNum As Short
        Dim dMaxDepth As Double

        ' Only when the stored max diameter evaluates to zero or less is a depth derived and
        ' passed to GetCavityDiaAtDepth.
        If evaluateCircleDia(oCavData.MaxCircle12Dia) <= 0 Then
            If oCavData.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Then
                dMaxDepth = oCavData.InsertionDepth
            Else
                ' The first port with a blank diameter sets the depth as its port depth plus
                ' circle 0 depth. If no port has a blank diameter, dMaxDepth stays 0.
                For nPortNum = 1 To oCavData.NumberOfPorts
                    If oCavData.GetPortDiameter(nPortNum).Trim = "" Then
                        dMaxDepth = evaluateCircleDia(oCavData.GetPortDepth(nPortNum)) + evaluateCircleDia(oCavData.GetCircleDepth(0))
                        Exit For
                    End If
                Next nPortNum
            End If
            If oCavData.IsSunCavity Then
                ' Sun cavities subtract the gap between offset distance and circle 0 depth.
                ' Example: depth 10, offset 4 and circle depth 1 give 10 - (4 - 1) = 7, rounded to
                ' nDecimalDepth places.
                dMaxDepth = Math.Round(dMaxDepth - (CDbl(oCavData.OffsetDistance) - CDbl(oCavData.GetCircleDepth(0))), nDecimalDepth)
            End If
            Return GetCavityDiaAtDepth(oCavData, dMaxDepth)
        Else
            Return evaluateCircleDia(oCavData.MaxCircle12Dia)
        End If
    End Function

    Private Sub ConstrainCavity(ByRef oChildCavData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal oParentCavityData As VESTReadCavityData980.Extensions.classes.CavityData)
        Dim oChildDim, oParentDim As DisplayDimension
        Dim oSlotSketchPoint, oParentSketchCenter As SketchPoint
        Dim oParentSketch, oSlotSketch As Sketch
        Dim PointsArray As Object
        Dim MathTrans As MathTransform
        Dim ParentCavMathPoint As MathPoint
        Dim swFeat As Feature
        Dim swSelData As SelectData
        Dim swRelationMngr As SketchRelationManager
        Dim swRelation As SketchRelation
        Dim FulllDimensionText As String
        Dim ConstrainXY As Boolean
        Dim ParentMathPoint, ParentMathPointInSketchCord As MathPoint

        oSlotSketch = Nothing
        oSlotSketchPoint = Nothing
        oParentSketchCenter = Nothing
        oParentSketch = Nothing
        PointsArray = Nothing
        MathTrans = Nothing
        ParentCavMathPoint = Nothing
        oChildDim = Nothing
        oParentSketchCenter = Nothing
        oParentDim = Nothing
        ParentMathPoint = Nothing
        FulllDimensionText = ""


        If oChildCavData Is Nothing Then Exit Sub


        'get parent cavity sketch center
        oParentCavityData.GetCavitySelectionSketch(oParentSketch)
        PointsArray = oParentSketch.GetSketchPoints
        ' The first point of the parent selection sketch is used as the parent's center.
        oParentSketchCenter = PointsArray(0)

        'get child cavity slot sketch center
        If (oChildCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant()) Then
            oChildCavData.GetSlotSketch(oSlotSketch)
        Else
            oChildCavData.GetCavitySelectionSketch(oSlotSketch)
        End If
        PointsArray = oSlotSketch.GetSketchPoints
        oSlotSketchPoint = PointsArray(0)

        'edit slot sketch, deselect all entities and then make sketch point relative to parent cavity sketch point
        swFeat = oSlotSketch
        ' The child sketch is selected and opened for editing so that the relation or dimensions
        ' below are added inside it.
        swFeat.Select2(False, 0)
        partDoc.EditSketch()

        swSelData = swSelMgr.CreateSelectData

        ConstrainXY = False
        ' The parent center is moved into the child sketch's coordinates. If that lookup fails,
        ' ConstrainXY stays False and the dimension branch runs.
        If oParentCavityData.CavityCenterModelCord(ParentMathPoint) = True Then

            Dim mathTrans1 As MathTransform
            mathTrans1 = oSlotSketch.ModelToSketchTransform
            ParentMathPointInSketchCord = ParentMathPoint.MultiplyTransform(mathTrans1)

            ' Positions are compared to six decimals on X, Y and Z; they must match on all three
            ' for the coincident relation to be used.
            ConstrainXY = ((Math.Round(ParentMathPointInSketchCord.ArrayData(0), 6) = Math.Round(oSlotSketchPoint.X, 6)) And (Math.Round(ParentMathPointInSketchCord.ArrayData(1), 6) = Math.Round(oSlotSketchPoint.Y, 6)) And (Math.Round(ParentMathPointInSketchCord.ArrayData(2), 6) = Math.Round(oSlotSketchPoint.Z, 6)))
        End If

        If ConstrainXY Then
            swRelationMngr = oSlotSketch.RelationManager
            swRelation = AddRelationByType(swConstraintType_e.swConstraintType_COINCIDENT, oSlotSketchPoint, oParentSketchCenter, swRelationMngr)
            ' A coincident relation needs no dimensions, so Free8 is cleared.
            oChildCavData.Free8 = ""
        Else

            'Constraint with dimension
            oSlotSketchPoint.Select4(False, swSelData)
            oParentSketchCenter.Select4(True, swSelData)

            ' Both dimensions are placed at the midpoint of the two points. The horizontal
            ' dimension's name starts the text stored in Free8.
            oChildDim = partDoc.AddHorizontalDimension2((oSlotSketchPoint.X + oParentSketchCenter.X) / 2, (oSlotSketchPoint.Y + oParentSketchCenter.Y) / 2, (oSlotSketchPoint.Z + oParentSketchCenter.Z) / 2)
            If oChildDim Is Nothing Then
            Else
                FulllDimensionText = oChildDim.GetDimension.Name
            End If

            ' Fresh selection data is created and both points are selected again, with the first
            ' Select4 replacing the selection, so the vertical dimension works on the same pair of
            ' points.
            swSelData = swSelMgr.CreateSelectData
            oSlotSketchPoint.Select4(False, swSelData)
            oParentSketchCenter.Select4(True, swSelData)
            oParentDim = partDoc.AddVerticalDimension2((oSlotSketchPoint.X + oParentSketchCenter.X) / 2, (oSlotSketchPoint.Y + oParentSketchCenter.Y) / 2, (oSlotSketchPoint.Z + oParentSketchCenter.Z) / 2)
            If oParentDim Is Nothing Then
            Else
                ' The names are joined with a semicolon, so Free8 ends up as "horizontal;vertical"
                ' when both dimensions are created.
                FulllDimensionText = FulllDimensionText & ";" & oParentDim.GetDimension.Name
            End If

            If FulllDimensionText.Trim() <> "" Then
                oChildCavData.Free8 = FulllDimensionText
            End If
        End If
        ' Writes the changed Free8 back through the cavity data's Update.
        oChildCavData.Update()
        oChildDim = Nothing
        oSlotSketchPoint = Nothing
        oParentSketchCenter = Nothing
        oSlotSketch = Nothing
        oParentSketch = Nothing
        MathTrans = Nothing
        ParentCavMathPoint = Nothing
    End Sub

    Private Function AddRelationByType(ByRef swrelationtype As SolidWorks.Interop.swconst.swConstraintType_e, ByRef oObject1 As SolidWorks.Interop.sldworks.SketchPoint, ByRef oObject2 As SolidWorks.Interop.sldworks.SketchPoint, ByVal oswSketchRelMan As SolidWorks.Interop.sldworks.SketchRelationManager) As SolidWorks.Interop.sldworks.SketchRelation

        ' A two-element array holds both points in the order they were passed, as AddRelation
        ' expects.
        Dim objarray(1) As SketchPoint

        objarray(0) = oObject1
        objarray(1) = oObject2

        Return oswSketchRelMan.AddRelation(objarray, swrelationtype)
    End Function
End Class
