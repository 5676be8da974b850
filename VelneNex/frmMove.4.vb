' Works on a slot sketch in the part document held in partDoc. GetCoIncidentPoint maps a
' model-space cavity center into sketch coordinates and finds the sketch point at that spot that
' carries a coincident relation. DeleteCoIncedentConstraint removes coincident relations from a
' given sketch point. DeleteDimensioning removes the sketch dimensions named in CavData.Free8.
' Both delete routines select the sketch feature, enter sketch editing and then act on the
' document's current selection.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.gtcore
Imports System.Runtime.InteropServices
Imports VelneNex.GlobalModule
Imports CavityStructure980.CavityStructure
Imports VESTCavitygraphics980.CavityGraphics
Imports VESTManifold980.Manifold
Imports VESTReadCavityData980

Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

    Public Function GetCoIncidentPoint(ByVal SlotSketch As Sketch, _
        ByVal oParentCavCenterPoint As MathPoint) As SketchPoint

        Dim swMathTransf As MathTransform


        ' ModelToSketchTransform maps model coordinates into the sketch's own coordinate system,
        ' so the transformed center can be compared directly with sketch point X, Y and Z.
        swMathTransf = SlotSketch.ModelToSketchTransform

        'oCavCenterPoint should be mathmatical point at Origion
        '  For y point interesect on sketch feature 
        Dim oCavCenterPointAtSketch As MathPoint
        oCavCenterPointAtSketch = oParentCavCenterPoint.MultiplyTransform(swMathTransf)

        Dim oSketchPoint As SketchPoint
        Dim myRelation As SketchRelation

        For Each oSketchPoint In SlotSketch.GetSketchPoints

            If oSketchPoint IsNot Nothing Then
                ' Coordinates are rounded to 6 decimals before comparing to absorb floating error
                ' from the transform; for example, 0.0100000004 and 0.01 both round to 0.01 and
                ' match.
                If (Math.Round(oCavCenterPointAtSketch.ArrayData(0), 6) = Math.Round(oSketchPoint.X, 6)) And _
                    (Math.Round(oCavCenterPointAtSketch.ArrayData(1), 6) = Math.Round(oSketchPoint.Y, 6)) And _
                    (Math.Round(oCavCenterPointAtSketch.ArrayData(2), 6) = Math.Round(oSketchPoint.Z, 6)) Then


                    ' An exception while reading a point's relations is swallowed, so the loop
                    ' simply goes on to the next point.
                    Try
                        Dim MyRelations
                        MyRelations = oSketchPoint.GetRelations
                        If MyRelations IsNot Nothing Then
                            For Each myRelation In MyRelations
                                ' Only a matching point with at least one coincident relation is
                                ' returned; if no point qualifies, the function ends without a
                                ' Return and yields Nothing.
                                If myRelation.GetRelationType = 9 Then 'swSketchCOINCIDENT
                                    Return oSketchPoint
                                End If
                            Next
                        End If

                    Catch ex As Exception

                    End Try

                End If
            End If
        Next

    End Function


    Private Sub DeleteCoIncedentConstraint(ByVal oSlotSketch As Sketch, ByVal SlotSketchPoint As SketchPoint)
        '------------------------------------------------
        'Delete the coincident relationship on the slot sketch point
        '------------------------------------------------


        Dim swSketchFeat As Feature
        Dim SelMgr As SelectionMgr
        Dim Boolstatus As Boolean
        Dim SelData As SelectData

        SelMgr = partDoc.SelectionManager
        SelData = SelMgr.CreateSelectData

        swSketchFeat = oSlotSketch
        ' The sketch feature is selected before EditSketch so that edit mode opens on this sketch.
        Boolstatus = swSketchFeat.Select2(False, 0)
        partDoc.EditSketch()
        Boolstatus = SlotSketchPoint.Select4(False, SelData)
        ' This deletes the coincident relation on the point selected just above; the selection is
        ' then cleared and a rebuild applies the change.
        partDoc.SketchConstraintsDel(0, "sgCOINCIDENT")
        partDoc.ClearSelection2(True)

        partDoc.EditRebuild3()

    End Sub

    Private Sub DeleteDimensioning(ByRef SlotSketch As Sketch, ByVal CavData As VESTReadCavityData980.Extensions.classes.CavityData)
        ' Free8 holds dimension names separated by semicolons; "D1;D2" targets D1 and D2, "D1"
        ' leaves the second name as a single space, and names after the second are ignored.
        Dim DimName() As String = CavData.Free8.Split(";")

        Dim Dim1Name As String = " "
        Dim Dim2Name As String = " "

        If UBound(DimName) = 0 Then
            Dim1Name = DimName(0)
        ElseIf UBound(DimName) >= 1 Then
            Dim1Name = DimName(0)
            Dim2Name = DimName(1)
        End If

        Dim swSketchFeat As Feature
        Dim bRet As Boolean
        swSketchFeat = SlotSketch
        bRet = swSketchFeat.Select2(False, 0)
        partDoc.EditSketch()
        partDoc.ClearSelection2(True)

        Dim swDispDim As DisplayDimension
        Dim swAnn As Annotation
        swDispDim = SlotSketch.GetFirstDisplayDimension

        While Not swDispDim Is Nothing
            swAnn = swDispDim.GetAnnotation
            ' Names are compared case-insensitively; each matching dimension is selected by its
            ' selection name and deleted.
            If swDispDim.GetDimension.Name.ToString.ToUpperInvariant = Dim1Name.ToUpperInvariant Or swDispDim.GetDimension.Name.ToString.ToUpperInvariant = Dim2Name.ToUpperInvariant Then


                ' The dimension is selected by its selection name.
                bRet = partDoc.Extension.SelectByID2(swDispDim.GetNameForSelection(), "DIMENSION", 0, 0, 0, False, 0, Nothing, 0)
                partDoc.EditDelete()
            End If
            swDispDim = SlotSketch.GetNextDisplayDimension(swDispDim)
        End While

        ' A second, identical pass deletes any matching dimension still present after the first
        ' pass.
        swDispDim = SlotSketch.GetFirstDisplayDimension

        While Not swDispDim Is Nothing
            swAnn = swDispDim.GetAnnotation
            If swDispDim.GetDimension.Name.ToString.ToUpperInvariant = Dim1Name.ToUpperInvariant Or swDispDim.GetDimension.Name.ToString.ToUpperInvariant = Dim2Name.ToUpperInvariant Then


                bRet = partDoc.Extension.SelectByID2(swDispDim.GetNameForSelection(), "DIMENSION", 0, 0, 0, False, 0, Nothing, 0)
                partDoc.EditDelete()
            End If
            swDispDim = SlotSketch.GetNextDisplayDimension(swDispDim)
        End While

    End Sub

End Class
