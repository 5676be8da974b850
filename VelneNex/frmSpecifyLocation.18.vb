Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTLockCheck980.VESTLockCheck980.clsVESTLockCheck980
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.Functions
Imports VESTDatabaseUtility980.clsDataUtility980

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
#End Region

#Region "Functions"
    ''' <summary>
    ''' Get Point According to Rotation angle
    ''' </summary>
    ''' <param name="oSelectionPoint">Selection point</param>
    ''' <param name="oFaceNorm">Face normal vector </param>
    ''' <param name="childPoint">Point of which location is to be changed according to angle given by user</param>
    ''' <returns>Point according to rotation angle</returns>
    Private Function GetPointAccordingToRotation(ByVal oSelectionPoint As MathPoint, ByVal oFaceNorm As MathVector, ByVal childPoint As MathPoint) As MathPoint
        ' Rotates childPoint about the axis that passes through oSelectionPoint along oFaceNorm.
        ' The angle comes from oCavityStruct.FPEnvelopeAngle, read in degrees, and the rotated
        ' point is returned.
        Dim oMathTrans As MathTransform
        ' The degree value is converted with PI / 180, so 90 becomes about 1.5708 radians and 0
        ' leaves the point where it was. The rotation sense follows the direction of oFaceNorm, so
        ' flipping the normal turns the point the other way.
        Dim dRotationAngleRadian As Double
        'Convert Rotation angle in radian
        dRotationAngleRadian = CDbl(oCavityStruct.FPEnvelopeAngle) * Math.PI / 180
        'Calculate the new location 
        oMathTrans = swMathUtil.CreateTransformRotateAxis(oSelectionPoint, oFaceNorm, dRotationAngleRadian)
        ' The rotated point is assigned to the ByVal parameter, so the caller's own variable is
        ' not replaced. Callers must use the returned point.
        childPoint = childPoint.MultiplyTransform(oMathTrans)
        ' Returns the point after the rotation.
        Return childPoint
    End Function

    ''' <summary>
    ''' Only the first selected entity that is a face with an owning feature decides the result. It
    ''' gives False when that feature has the same name as InsertionFace's feature, and True when
    ''' the name differs.
    ''' </summary>
    Private Function ProcessSelectionMgr(ByVal InsertionFace As Face2) As Boolean
        ' SolidWorks selection indices start at 1, so the loop runs from 1 to the count. With
        ' nothing selected the loop is skipped and the function ends with Boolean's default,
        ' False.
        Dim indx As Integer = swSelMgr.GetSelectedObjectCount()
        For i = 1 To indx
            Try
                ' A selected entity that cannot be taken as a Face2 raises inside the Try. That
                ' exception is swallowed and the loop moves to the next selection.
                Dim selFace As Face2 = swSelMgr.GetSelectedObject5(i)
                If Not selFace Is Nothing Then
                    Dim selFeature As Feature = selFace.GetFeature
                    If Not selFeature Is Nothing Then
                        ' Names are compared upper-cased, so "Boss1" and "BOSS1" count as the same
                        ' feature and the result is False.
                        If selFeature.Name.ToUpperInvariant = InsertionFace.GetFeature.Name.ToUpperInvariant Then
                            Return False
                        ElseIf selFeature.Name.ToUpperInvariant <> InsertionFace.GetFeature.Name.ToUpperInvariant Then
                            ' Both branches return, so no selection after the first qualifying
                            ' face is ever examined.
                            Return True
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

        Next
    End Function

    ''' <summary>
    ''' Returns True as soon as a selected face belongs to a hole-wizard, revolved-cut or base-body
    ''' feature whose cavity data reports a face location equal to FaceSide. It returns False when
    ''' no selected face qualifies or nothing is selected.
    ''' </summary>
    Private Function ProcessSelectionMangerForIntersection(ByVal FaceSide As String) As Boolean
        Dim indx As Integer = swSelMgr.GetSelectedObjectCount()

        ' Walks the selection from index 1 to the count, one selected entity per pass.
        For indxInner = 1 To indx
            Try
                Dim SelectedFace As Face2 = swSelMgr.GetSelectedObject5(indxInner)
                If Not SelectedFace Is Nothing Then
                    Dim SelectedFeature As Feature = SelectedFace.GetFeature
                    If Not SelectedFeature Is Nothing Then
                        ' The three type names are compared upper-cased; any other feature type is
                        ' skipped by Continue For.
                        If (SelectedFeature.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Or SelectedFeature.GetTypeName.ToUpperInvariant = "RevCut".ToUpperInvariant Or SelectedFeature.GetTypeName.ToUpperInvariant = "BaseBody".ToUpperInvariant) Then
                            ' Cavity data is built from the selected feature with lengths in
                            ' meters. Nothing is passed as the third argument.
                            Dim oCavityData As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, SelectedFeature, Nothing, swLengthUnit_e.swMETER)
                            ' FaceLocation is only consulted after PrepareCavityForRead succeeds.
                            ' A failed prepare, or any exception, moves on to the next selected
                            ' face.
                            If oCavityData.PrepareCavityForRead Then
                                ' The comparison ignores case, so a FaceSide of "b" matches a
                                ' FaceLocation of "B".
                                If oCavityData.FaceLocation.ToUpperInvariant = FaceSide.ToUpperInvariant Then Return True
                            End If
                        Else : Continue For
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
    End Function
    '''<summary>
    '''Check If the child BHPoints and projected BHPoints are outside otherblock or intersection
    '''</summary>
    '''<param name="DoubleArr"></param>
    '''<param name="childPoint"></param>
    '''<param name="CheckAllRaysOutside">for Dynamic Center all rays must be outside for Constant Center atleast single ray outside</param>
    Private Function AreBHsOutsideBlockOrIntersectingWithOtherCavity(ByVal FaceSide As String, ByVal DoubleArr() As Double, ByVal childPoint As MathPoint, ByVal oModelDoc As ModelDoc2, ByVal cavityStructure As CCavityStructure, Optional ByVal CheckAllRaysOutside As Boolean = False) As Boolean
        ' Probes four points one radius away from childPoint, in the two axes of the plane that
        ' FaceSide stands for, by firing face-selecting rays from them. The counter records how
        ' many rays missed when CheckAllRaysOutside is set.
        Dim counter As Short = 0
        Dim Ray As Boolean
        ' The radius is half the evaluated Circle0Dia, converted by oUtil into internal units
        ' using LengthUnit. An evaluated diameter of 10 gives 5 before conversion.
        Dim radius As Double = oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Dia) / 2, LengthUnit)
        ' A FaceSide other than A to F matches no Case, so no ray is fired, counter stays 0 and
        ' the function returns False.
        Select Case FaceSide

            ' Side B offsets the start point along X and Y and sets Z to 0. Only elements 0 to 2
            ' are written here; the ray direction and radius in the later elements must already be
            ' filled by the caller. The caller's array is changed, because arrays are reference
            ' types.
            Case "B"
                DoubleArr(0) = childPoint.ArrayData(0) - radius
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = 0

                ' Selection type 2 asks for faces and True appends to the current selection. A
                ' False result means the ray hit no face, which is treated as that probe being
                ' outside.
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    ' In constant-center mode one miss is enough and True is returned at once. In
                    ' dynamic-center mode the miss is only counted and the remaining rays still
                    ' run.
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                ' This empties the selection that ProcessSelectionMgr and
                ' ProcessSelectionMangerForIntersection read. Any check of the faces a ray hit has
                ' to happen before this call.
                oModelDoc.ClearSelection2(True)
                DoubleArr(0) = childPoint.ArrayData(0) + radius
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = 0

                ' Second probe for side B, one radius toward +X.
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1) + radius
                DoubleArr(2) = 0
                ' Third probe for side B, one radius toward +Y.
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1) - radius
                DoubleArr(2) = 0
                ' Fourth probe for side B, one radius toward -Y.
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

            ' Side F uses the same X and Y offsets as B but keeps childPoint's Z instead of 0.
            Case "F"
                DoubleArr(0) = childPoint.ArrayData(0) - radius
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)


                DoubleArr(0) = childPoint.ArrayData(0) + radius
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1) + radius
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1) - radius
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

            ' Side A offsets along X and Z and sets Y to 0. For a child point (0.02, 0.03, 0.01)
            ' and radius 0.005, the first ray starts at (0.015, 0, 0.01).
            Case "A"
                DoubleArr(0) = childPoint.ArrayData(0) - radius
                DoubleArr(1) = 0
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0) + radius
                DoubleArr(1) = 0
                DoubleArr(2) = childPoint.ArrayData(2)
                ' Second probe for side A, one radius toward +X.
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = 0
                DoubleArr(2) = childPoint.ArrayData(2) + radius
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = 0
                DoubleArr(2) = childPoint.ArrayData(2) - radius
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

            ' Side C uses the X and Z offsets of A but keeps childPoint's Y. Its Z probes run
            ' minus before plus, which does not change the outcome.
            Case "C"
                DoubleArr(0) = childPoint.ArrayData(0) - radius
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)


                DoubleArr(0) = childPoint.ArrayData(0) + radius
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2) - radius
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2) + radius
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

            ' Side D offsets along Y and Z and sets X to 0.
            Case "D"
                DoubleArr(0) = 0
                DoubleArr(1) = childPoint.ArrayData(1) + radius
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = 0
                DoubleArr(1) = childPoint.ArrayData(1) - radius
                DoubleArr(2) = childPoint.ArrayData(2)
                ' Second probe for side D, one radius toward -Y.
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = 0
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2) + radius
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = 0
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2) - radius
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

            ' Side E uses the Y and Z offsets of D but keeps childPoint's X.
            Case "E"
                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1) + radius
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1) - radius
                DoubleArr(2) = childPoint.ArrayData(2)
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)


                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2) + radius
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

                DoubleArr(0) = childPoint.ArrayData(0)
                DoubleArr(1) = childPoint.ArrayData(1)
                DoubleArr(2) = childPoint.ArrayData(2) - radius
                ' Last probe for side E, one radius toward -Z, after which the shared result check
                ' runs.
                Ray = oModelDoc.MultiSelectByRay(DoubleArr, 2, True)
                If Not Ray Then
                    If CheckAllRaysOutside Then counter += 1 Else Return True
                End If
                oModelDoc.ClearSelection2(True)

        End Select

        ' In dynamic-center mode True needs all four rays to miss; three misses and one hit leave
        ' counter at 3 and give False. In constant-center mode, reaching this line means every ray
        ' hit a face, so the result is False.
        If CheckAllRaysOutside And counter = 4 Then 'For Dynamic Center
            Return True
        Else
            Return False
        End If

    End Function
#End Region ' End of Function

End Class
