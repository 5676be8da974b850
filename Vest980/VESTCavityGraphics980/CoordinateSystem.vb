' Written for this project from its callers in VelneNex (the maker's library is missing).
' A coordinate system on a face of the manifold block: Z is the face's outward normal (a cavity is cut
' along -Z), X and Y lie in the face as the code's face sides A to F lay them out, and the origin is the
' face's corner from which X and Y are measured (or the point given). GetTransformation takes face
' coordinates to model coordinates (its Inverse the other way). The triad is only drawn: showTriad,
' DoNotShow and CleanUP draw nothing here.
Imports SolidWorks.Interop.sldworks

Namespace VESTCavityGraphics980
    Public Class CoordinateSystem
        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private swMathUtil As MathUtility

        Public Property Origin As MathPoint
        Public Property XAxis As MathVector
        Public Property YAxis As MathVector
        Public Property ZAxis As MathVector

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2)
            swApp = oApp
            swModel = oModel
            swMathUtil = oApp.GetMathUtility
            Origin = NewPoint(0, 0, 0)
            XAxis = NewVector(1, 0, 0)
            YAxis = NewVector(0, 1, 0)
            ZAxis = NewVector(0, 0, 1)
        End Sub

        ''' <summary>Face coordinates to model coordinates: a point (x, y, z) of the face goes to Origin + x XAxis + y YAxis + z ZAxis.</summary>
        Public ReadOnly Property GetTransformation As MathTransform
            Get
                Dim dOrigin() As Double = Origin.ArrayData
                Return swMathUtil.ComposeTransform(XAxis, YAxis, ZAxis, NewVector(dOrigin(0), dOrigin(1), dOrigin(2)), 1.0)
            End Get
        End Property

        ''' <summary>
        ''' The coordinate system of a plane face: axes from its normal; origin at oPoint, or, when oPoint is
        ''' Nothing, at the corner of the face from which X and Y are measured (all of the face has x, y >= 0).
        ''' </summary>
        Public Sub GetCoordinateSystemFromFace(ByVal oFace As Face2, ByVal oPoint As MathPoint, ByVal bShowTriad As Boolean)
            Dim dNormal() As Double = ToDoubles(oFace.Normal)
            Dim sSide As String = SideOfNormal(dNormal)
            If sSide <> "" Then
                SetAxesOfSide(sSide)
            Else
                ' A face off the block's axes: X is level (perpendicular to the model Y axis) where it can be.
                Dim dZ() As Double = Normalised(dNormal)
                Dim dX() As Double = Cross({0, 1, 0}, dZ)
                If Length(dX) < 0.000001 Then dX = Cross(dZ, {0, 0, 1})
                dX = Normalised(dX)
                Dim dY() As Double = Cross(dZ, dX)
                XAxis = NewVector(dX(0), dX(1), dX(2))
                YAxis = NewVector(dY(0), dY(1), dY(2))
                ZAxis = NewVector(dZ(0), dZ(1), dZ(2))
            End If
            If oPoint IsNot Nothing Then
                Origin = oPoint
            Else
                Dim dBox() As Double = ToDoubles(oFace.GetBox)
                Dim dX() As Double = ToDoubles(XAxis.ArrayData), dY() As Double = ToDoubles(YAxis.ArrayData), dZ() As Double = ToDoubles(ZAxis.ArrayData)
                Dim dMinX As Double = Double.MaxValue, dMinY As Double = Double.MaxValue, dZValue As Double = 0
                For i As Integer = 0 To 7
                    Dim dCorner() As Double = {dBox(If((i And 1) = 0, 0, 3)), dBox(If((i And 2) = 0, 1, 4)), dBox(If((i And 4) = 0, 2, 5))}
                    dMinX = Math.Min(dMinX, Dot(dCorner, dX))
                    dMinY = Math.Min(dMinY, Dot(dCorner, dY))
                    If i = 0 Then dZValue = Dot(dCorner, dZ)
                Next
                Origin = NewPoint(dMinX * dX(0) + dMinY * dY(0) + dZValue * dZ(0),
                                  dMinX * dX(1) + dMinY * dY(1) + dZValue * dZ(1),
                                  dMinX * dX(2) + dMinY * dY(2) + dZValue * dZ(2))
            End If
        End Sub

        ''' <summary>The coordinate system of a face side "A" to "F" of the block, with its origin at oPoint.</summary>
        Public Sub GetCoordinateSystemFromFaceName(ByVal sFaceName As String, ByVal oPoint As MathPoint)
            SetAxesOfSide(UCase(Trim(sFaceName)))
            If oPoint IsNot Nothing Then Origin = oPoint
        End Sub

        ''' <summary>Draws the triad: nothing is drawn here.</summary>
        Public Sub showTriad()
        End Sub

        ''' <summary>Hides parts of the triad when drawn: nothing is drawn here.</summary>
        Public Sub DoNotShow(ByVal nPart As Integer)
        End Sub

        ''' <summary>Removes the drawn triad: nothing is drawn here.</summary>
        Public Sub CleanUP()
        End Sub

        ' The sides of the block by outward normal, and their in-face X and Y (as CommonFunctions.DecideActualFaceSide
        ' names them and CavityByRevolution lays out X and Y dimensions on them): A +Y, B +Z, C -Y, D -X, E +X, F -Z.
        Private Shared Function SideOfNormal(ByVal dNormal() As Double) As String
            Dim sSides() As String = {"E", "D", "A", "C", "B", "F"}
            For i As Integer = 0 To 2
                If Math.Abs(dNormal(i) - 1) < 0.000001 Then Return sSides(2 * i)
                If Math.Abs(dNormal(i) + 1) < 0.000001 Then Return sSides(2 * i + 1)
            Next
            Return ""
        End Function

        Private Sub SetAxesOfSide(ByVal sSide As String)
            Select Case sSide
                Case "A" : SetAxes({1, 0, 0}, {0, 0, -1})
                Case "B" : SetAxes({1, 0, 0}, {0, 1, 0})
                Case "C" : SetAxes({1, 0, 0}, {0, 0, 1})
                Case "D" : SetAxes({0, 0, 1}, {0, 1, 0})
                Case "E" : SetAxes({0, 0, -1}, {0, 1, 0})
                Case "F" : SetAxes({-1, 0, 0}, {0, 1, 0})
            End Select
        End Sub

        Private Sub SetAxes(ByVal dX() As Double, ByVal dY() As Double)
            Dim dZ() As Double = Cross(dX, dY)
            XAxis = NewVector(dX(0), dX(1), dX(2))
            YAxis = NewVector(dY(0), dY(1), dY(2))
            ZAxis = NewVector(dZ(0), dZ(1), dZ(2))
        End Sub

        Private Function NewPoint(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathPoint
            Dim dData() As Double = {X, Y, Z}
            Return swMathUtil.CreatePoint(dData)
        End Function

        Private Function NewVector(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathVector
            Dim dData() As Double = {X, Y, Z}
            Return swMathUtil.CreateVector(dData)
        End Function

        Private Shared Function ToDoubles(ByVal oValues As Object) As Double()
            Dim dValues(UBound(oValues)) As Double
            For i As Integer = 0 To UBound(oValues)
                dValues(i) = CDbl(oValues(i))
            Next
            Return dValues
        End Function

        Private Shared Function Cross(ByVal a() As Double, ByVal b() As Double) As Double()
            Return {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
        End Function

        Private Shared Function Dot(ByVal a() As Double, ByVal b() As Double) As Double
            Return a(0) * b(0) + a(1) * b(1) + a(2) * b(2)
        End Function

        Private Shared Function Length(ByVal a() As Double) As Double
            Return Math.Sqrt(Dot(a, a))
        End Function

        Private Shared Function Normalised(ByVal a() As Double) As Double()
            Dim d As Double = Length(a)
            Return {a(0) / d, a(1) / d, a(2) / d}
        End Function
    End Class
End Namespace
