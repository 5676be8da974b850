' Wraps SolidWorks MathUtility so that three coordinates become a MathPoint or MathVector.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Module mdlUCS
    ''' <summary>
    ''' Creates a Point with given Coordinates
    ''' </summary>
    Public Function CreatePoint(ByRef swMathUtil As MathUtility, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathPoint
        ' An upper bound of 2 gives the three-element array that MathUtility expects.
        Dim tmpData(2) As Double

        tmpData(0) = X
        tmpData(1) = Y
        tmpData(2) = Z

        CreatePoint = swMathUtil.CreatePoint(tmpData)
    End Function

    ''' <summary>
    ''' Builds a MathVector from X, Y and Z the same way.
    ''' </summary>
    Public Function CreateVector(ByRef swMathUtil As MathUtility, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathVector
        Dim tmpData(2) As Double

        tmpData(0) = X
        tmpData(1) = Y
        tmpData(2) = Z

        CreateVector = swMathUtil.CreateVector(tmpData)
    End Function
End Module
