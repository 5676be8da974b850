' Computes a cone compensation length between two steps of the form's cavity, from the upper
' step's angle and the half-difference of the two steps' diameters. GetConecompensation calls
' PopulateStepValue once per step index; that helper reads the matching CircleNDia, CircleNDepth
' and CircleNAngle fields of the shared cavity object and passes each through
' oUtility.EvaluateCircleDia. The cavity field must be set before compensation is requested.
Imports VESTManifold980.Cavity
Imports VESTNetColor980.COLOR
Imports VESTVirtualFeature980.VirtualFeatureData

Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

#Region " Member Variables"
#End Region

#Region "Compensation changes"

    ''' <summary>
    ''' The result is the radial margin divided by the tangent of the upper angle in degrees. For
    ''' example, diameters 10 and 6 give margin 2; at 45 degrees the result is 2, and at 30 degrees
    ''' it is 2 / 0.57735, about 3.464. If the lower diameter is larger, the result is negative.
    ''' </summary>
    Friend Function GetConecompensation(ByVal UpperStep As Integer, ByVal LowerStep As Integer) As Double
        ' get dia and heights of the current steps
        Dim UpperDepth As Double = 0.0, UpperDia As Double = 0.0, UpperAngle As Double = 0.0
        PopulateStepValue(UpperStep, UpperDia, UpperDepth, UpperAngle)

        Dim LowerDepth As Double = 0.0, LowerDia As Double = 0.0, LowerAngle As Double = 0.0
        ' The locals start at zero, so an index with no matching case leaves them at zero. An
        ' upper step of that kind then has angle 0 and returns 0.
        PopulateStepValue(LowerStep, LowerDia, LowerDepth, LowerAngle)
        ' if the upper angle is 90 then it is a slot, no compensation
        If Math.Round(UpperAngle, 5) = 90 Then Return 0.0
        ' if the upper angle is 0 then no compensation required
        If Math.Round(UpperAngle, 5) = 0 Then Return 0.0
        ' calculate the compensation
        Dim Margin As Double = (UpperDia - LowerDia) / 2.0
        ' The two guards above compare after rounding to five decimals, so angles within rounding
        ' of 0 or 90 also return an exact 0.0. Without the zero guard, the tangent of 0 would make
        ' this division yield infinity.
        Return Margin / Math.Tan(UpperAngle * Math.PI / 180)

    End Function

    ''' <summary>
    ''' Fills the three ByRef outputs for one step. Only indices 0 through 12 are handled.
    ''' </summary>
    Private Sub PopulateStepValue(ByVal stepIndex As Integer, ByRef stepDia As Double, ByRef stepDepth As Double, _
                                  ByRef stepAngle As Double)
        ' Each case reads the same three fields for its numbered circle. Supporting another step
        ' needs a new case here and matching cavity fields.
        Select Case stepIndex
            Case 0
                ' Depth and angle go through the same evaluation call as the diameter.
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle0Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle0Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle0Angle)
            Case 1
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle1Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle1Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle1Angle)
            Case 2
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle2Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle2Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle2Angle)
            Case 3
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle3Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle3Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle3Angle)
            Case 4
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle4Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle4Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle4Angle)
            Case 5
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle5Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle5Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle5Angle)
            Case 6
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle6Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle6Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle6Angle)
            Case 7
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle7Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle7Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle7Angle)
            Case 8
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle8Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle8Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle8Angle)
            Case 9
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle9Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle9Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle9Angle)
            Case 10
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle10Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle10Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle10Angle)
            Case 11
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle11Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle11Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle11Angle)
            Case 12
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle12Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle12Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle12Angle)

        End Select
    End Sub

#End Region

End Class
