' Stand-in for the CAD host: points, vectors and transforms with real arithmetic.
Namespace SolidWorks.Interop.sldworks

    Public Class MathUtility
        Public Function CreatePoint(ByVal ArrayDataIn As Object) As Object
            Return New MathPoint(Vec3(ArrayDataIn))
        End Function

        Public Function CreateVector(ByVal ArrayDataIn As Object) As Object
            Return New MathVector(Vec3(ArrayDataIn))
        End Function

        ''' <summary>The transform whose axes are X, Y, Z and whose origin is Trans (local to model).</summary>
        Public Function ComposeTransform(ByVal XAxis As Object, ByVal YAxis As Object, ByVal ZAxis As Object, ByVal Trans As Object, ByVal Scale As Double) As Object
            Dim d(15) As Double
            Dim x() As Double = VecOf(XAxis), y() As Double = VecOf(YAxis), z() As Double = VecOf(ZAxis), t() As Double = VecOf(Trans)
            For i As Integer = 0 To 2
                d(i) = x(i) : d(3 + i) = y(i) : d(6 + i) = z(i) : d(9 + i) = t(i)
            Next
            d(12) = Scale
            Return New MathTransform(d)
        End Function

        ''' <summary>A rotation by Angle (radians) about the axis through Point along Vector.</summary>
        Public Function CreateTransformRotateAxis(ByVal PointObjIn As Object, ByVal VectorObjIn As Object, ByVal Angle As Double) As Object
            Dim p() As Double = VecOf(PointObjIn)
            Dim a() As Double = MathVector.Norm(VecOf(VectorObjIn))
            Dim c As Double = Math.Cos(Angle), s As Double = Math.Sin(Angle), k As Double = 1 - c
            ' Rows are the images of the unit axes (row-vector convention, p' = p * R + t).
            Dim r(2, 2) As Double
            r(0, 0) = c + a(0) * a(0) * k : r(1, 0) = a(0) * a(1) * k - a(2) * s : r(2, 0) = a(0) * a(2) * k + a(1) * s
            r(0, 1) = a(1) * a(0) * k + a(2) * s : r(1, 1) = c + a(1) * a(1) * k : r(2, 1) = a(1) * a(2) * k - a(0) * s
            r(0, 2) = a(2) * a(0) * k - a(1) * s : r(1, 2) = a(2) * a(1) * k + a(0) * s : r(2, 2) = c + a(2) * a(2) * k
            Dim d(15) As Double
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    d(i * 3 + j) = r(i, j)
                Next
            Next
            ' translation so that p stays where it is: t = p - p * R
            For j As Integer = 0 To 2
                d(9 + j) = p(j) - (p(0) * r(0, j) + p(1) * r(1, j) + p(2) * r(2, j))
            Next
            d(12) = 1
            Return New MathTransform(d)
        End Function

        Friend Shared Function Vec3(ByVal data As Object) As Double()
            Dim r(2) As Double
            If data Is Nothing Then Return r
            Dim a As Array = CType(data, Array)
            For i As Integer = 0 To Math.Min(2, a.Length - 1)
                r(i) = CDbl(a.GetValue(a.GetLowerBound(0) + i))
            Next
            Return r
        End Function

        Friend Shared Function VecOf(ByVal o As Object) As Double()
            If TypeOf o Is MathVector Then Return CType(o, MathVector).Data.Clone()
            If TypeOf o Is MathPoint Then Return CType(o, MathPoint).Data.Clone()
            Return Vec3(o)
        End Function
    End Class

    Public Class MathPoint
        Friend Data(2) As Double

        Friend Sub New(ByVal d() As Double)
            Data = CType(d.Clone(), Double())
        End Sub

        Public Property ArrayData As Object
            Get
                Return Data.Clone()
            End Get
            Set(ByVal value As Object)
                Data = MathUtility.Vec3(value)
            End Set
        End Property

        Public Function MultiplyTransform(ByVal TransformObjIn As Object) As Object
            If TransformObjIn Is Nothing Then Return New MathPoint(Data)
            Return New MathPoint(CType(TransformObjIn, MathTransform).ApplyPoint(Data))
        End Function

        Public Function IMultiplyTransform(ByVal TransformObjIn As MathTransform) As MathPoint
            Return CType(MultiplyTransform(TransformObjIn), MathPoint)
        End Function

        Public Function ConvertToVector() As Object
            Return New MathVector(Data)
        End Function

        Public Function AddVector(ByVal VectorObjIn As Object) As Object
            Dim v() As Double = MathUtility.VecOf(VectorObjIn)
            Return New MathPoint(New Double() {Data(0) + v(0), Data(1) + v(1), Data(2) + v(2)})
        End Function

        Public Function Subtract(ByVal PointObjIn As Object) As Object
            Dim v() As Double = MathUtility.VecOf(PointObjIn)
            Return New MathVector(New Double() {Data(0) - v(0), Data(1) - v(1), Data(2) - v(2)})
        End Function
    End Class

    Public Class MathVector
        Friend Data(2) As Double

        Friend Sub New(ByVal d() As Double)
            Data = CType(d.Clone(), Double())
        End Sub

        Public Property ArrayData As Object
            Get
                Return Data.Clone()
            End Get
            Set(ByVal value As Object)
                Data = MathUtility.Vec3(value)
            End Set
        End Property

        Friend Shared Function Norm(ByVal d() As Double) As Double()
            Dim l As Double = Math.Sqrt(d(0) * d(0) + d(1) * d(1) + d(2) * d(2))
            If l = 0 Then Return CType(d.Clone(), Double())
            Return New Double() {d(0) / l, d(1) / l, d(2) / l}
        End Function

        Public Function Normalise() As Object
            Return New MathVector(Norm(Data))
        End Function

        Public Function GetLength() As Double
            Return Math.Sqrt(Data(0) * Data(0) + Data(1) * Data(1) + Data(2) * Data(2))
        End Function

        Public Function Cross(ByVal VecIn As Object) As Object
            Dim b() As Double = MathUtility.VecOf(VecIn), a() As Double = Data
            Return New MathVector(New Double() {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)})
        End Function

        Public Function Dot(ByVal VecIn As Object) As Double
            Dim b() As Double = MathUtility.VecOf(VecIn)
            Return Data(0) * b(0) + Data(1) * b(1) + Data(2) * b(2)
        End Function

        Public Function Add(ByVal VecIn As Object) As Object
            Dim b() As Double = MathUtility.VecOf(VecIn)
            Return New MathVector(New Double() {Data(0) + b(0), Data(1) + b(1), Data(2) + b(2)})
        End Function

        Public Function Subtract(ByVal VecIn As Object) As Object
            Dim b() As Double = MathUtility.VecOf(VecIn)
            Return New MathVector(New Double() {Data(0) - b(0), Data(1) - b(1), Data(2) - b(2)})
        End Function

        Public Function Scale(ByVal Factor As Double) As Object
            Return New MathVector(New Double() {Data(0) * Factor, Data(1) * Factor, Data(2) * Factor})
        End Function

        Public Function MultiplyTransform(ByVal TransformObjIn As Object) As Object
            If TransformObjIn Is Nothing Then Return New MathVector(Data)
            Return New MathVector(CType(TransformObjIn, MathTransform).ApplyVector(Data))
        End Function

        Public Function ConvertToPoint() As Object
            Return New MathPoint(Data)
        End Function
    End Class

    ''' <summary>A rigid transform: rows 0-2 are the images of the unit axes, 9-11 the translation, 12 the scale (p' = p * R * s + t).</summary>
    Public Class MathTransform
        Friend Data(15) As Double

        Friend Sub New()
            Data(0) = 1 : Data(4) = 1 : Data(8) = 1 : Data(12) = 1
        End Sub

        Friend Sub New(ByVal d() As Double)
            Data = CType(d.Clone(), Double())
        End Sub

        Public Property ArrayData As Object
            Get
                Return Data.Clone()
            End Get
            Set(ByVal value As Object)
                Dim a As Array = CType(value, Array)
                ReDim Data(15)
                For i As Integer = 0 To Math.Min(15, a.Length - 1)
                    Data(i) = CDbl(a.GetValue(a.GetLowerBound(0) + i))
                Next
                If a.Length < 13 Then Data(12) = 1
            End Set
        End Property

        Friend Function ApplyVector(ByVal p() As Double) As Double()
            Dim r(2) As Double
            For j As Integer = 0 To 2
                r(j) = (p(0) * Data(j) + p(1) * Data(3 + j) + p(2) * Data(6 + j)) * Data(12)
            Next
            Return r
        End Function

        Friend Function ApplyPoint(ByVal p() As Double) As Double()
            Dim r() As Double = ApplyVector(p)
            For j As Integer = 0 To 2
                r(j) += Data(9 + j)
            Next
            Return r
        End Function

        Public Function Inverse() As Object
            Dim d(15) As Double
            Dim s As Double = If(Data(12) = 0, 1, Data(12))
            ' R is orthonormal: the inverse is its transpose, scaled by 1/s.
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    d(i * 3 + j) = Data(j * 3 + i)
                Next
            Next
            d(12) = 1 / s
            For j As Integer = 0 To 2
                d(9 + j) = -(Data(9) * d(j) + Data(10) * d(3 + j) + Data(11) * d(6 + j)) / s
            Next
            Return New MathTransform(d)
        End Function

        Public Function IInverse() As MathTransform
            Return CType(Inverse(), MathTransform)
        End Function

        ''' <summary>This transform followed by TransformObjIn.</summary>
        Friend Function Multiply(ByVal TransformObjIn As Object) As Object
            ' Multiply is Friend in this stub, so code outside this assembly cannot call it,
            ' unlike the SOLIDWORKS MathTransform, which exposes Multiply publicly.
            Dim b As MathTransform = CType(TransformObjIn, MathTransform)
            Dim d(15) As Double
            For i As Integer = 0 To 2
                Dim row() As Double = b.ApplyVector(New Double() {Data(i * 3), Data(i * 3 + 1), Data(i * 3 + 2)})
                For j As Integer = 0 To 2
                    d(i * 3 + j) = row(j) / If(b.Data(12) = 0, 1, b.Data(12))
                Next
            Next
            Dim t() As Double = b.ApplyPoint(New Double() {Data(9), Data(10), Data(11)})
            For j As Integer = 0 To 2
                d(9 + j) = t(j)
            Next
            d(12) = Data(12) * b.Data(12)
            Return New MathTransform(d)
        End Function
    End Class

End Namespace
