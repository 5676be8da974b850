Imports SolidWorks.Interop.sldworks

' Written for this build: a member of frmMove that its code calls and whose declaration is
' missing from the code; it is built like the same function of frmConnectCavities.
Partial Class frmMove
    ''' <summary>
    ''' The triad's frame: X and Y axes from the coordinate system, Z the cavity face's normal,
    ''' translation its origin, scale 1.
    ''' </summary>
    Private Function GetTransformation() As MathTransform
        Dim oVector As MathVector
        oVector = swMathUtil.CreateVector(oface.Normal)
        Return (swMathUtil.ComposeTransform(oCoordSystem.XAxis, oCoordSystem.YAxis, oVector, oCoordSystem.Origin.ConvertToVector, 1))
    End Function
End Class
