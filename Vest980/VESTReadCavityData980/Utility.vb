' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTReadCavityData980.Extensions.classes

    ''' <summary>
    ''' Unit and angle conversions between the values the cavity data holds (mm, inch or metre; degrees)
    ''' and the host's internal units (metres and radians), plus the small numeric helpers the
    ''' cavity code shares.
    ''' </summary>
    Public Class Utility

        ''' <summary>Values whose magnitude is below this are taken as zero.</summary>
        Private Const ZeroTolerance As Double = 0.000001

        ''' <summary>Metres in one unit of the given length unit.</summary>
        Private Shared Function UnitFactor(ByVal LengthUnit As swLengthUnit_e) As Double
            Select Case LengthUnit
                Case swLengthUnit_e.swMM
                    Return 0.001
                Case swLengthUnit_e.swINCHES
                    Return 0.0254
                Case Else
                    Return 1.0
            End Select
        End Function

        ''' <summary>
        ''' Turns a value given in LengthUnit into metres. Text is read as evaluateCircleDia reads it
        ''' (plain numbers, "3/8", "1-3/8"). Example: 12.5 mm gives 0.0125, "1/2" inch gives 0.0127.
        ''' </summary>
        Public Function ChangeValueInInternalUnit(ByVal Value As Object, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM) As Double
            Return ToDouble(Value) * UnitFactor(LengthUnit)
        End Function

        ''' <summary>Turns a value in metres into LengthUnit. Example: 0.0125 m gives 12.5 mm.</summary>
        Public Function GetValueFromInternalUnit(ByVal Value As Object, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM) As Double
            Return ToDouble(Value) / UnitFactor(LengthUnit)
        End Function

        ''' <summary>Turns an angle given in AngleUnit into radians (degrees are converted, radians kept).</summary>
        Public Function ChangeValueInInternalUnitAngle(ByVal Value As Object, Optional ByVal AngleUnit As swAngleUnit_e = swAngleUnit_e.swDEGREES) As Double
            If AngleUnit = swAngleUnit_e.swRADIANS Then Return ToDouble(Value)
            Return ToDouble(Value) * Math.PI / 180.0
        End Function

        ''' <summary>Turns an angle in radians into AngleUnit (degrees unless radians are asked for).</summary>
        Public Function GetValueFromInternalUnitAngle(ByVal Value As Object, Optional ByVal AngleUnit As swAngleUnit_e = swAngleUnit_e.swRADIANS) As Double
            ' The argument names the unit the value is in: radians are turned into degrees.
            If AngleUnit = swAngleUnit_e.swDEGREES Then Return ToDouble(Value)
            Return ToDouble(Value) * 180.0 / Math.PI
        End Function

        ''' <summary>
        ''' Reads a diameter or depth written as a number, a fraction "3/8" or a mixed fraction
        ''' "1-3/8". Empty or unreadable text gives 0.
        ''' </summary>
        Public Function EvaluateCircleDia(ByVal Value As Object) As Double
            If Value Is Nothing OrElse IsDBNull(Value) Then Return 0
            If TypeOf Value Is Double OrElse TypeOf Value Is Single OrElse TypeOf Value Is Integer OrElse TypeOf Value Is Short OrElse TypeOf Value Is Decimal OrElse TypeOf Value Is Long Then Return CDbl(Value)
            Dim s As String = Trim(CStr(Value))
            If s = "" Then Return 0
            If IsNumeric(s) Then Return CDbl(s)
            Dim parts() As String = Split(s, "-")
            Dim whole As Double = 0
            Dim frac As String = s
            If UBound(parts) = 1 Then
                If Not IsNumeric(Trim(parts(0))) Then Return 0
                whole = CDbl(Trim(parts(0)))
                frac = parts(1)
            ElseIf UBound(parts) > 1 Then
                Return 0
            End If
            Dim nd() As String = Split(frac, "/")
            If UBound(nd) <> 1 OrElse Not IsNumeric(Trim(nd(0))) OrElse Not IsNumeric(Trim(nd(1))) Then Return 0
            If CDbl(Trim(nd(1))) = 0 Then Return 0
            Return whole + CDbl(Trim(nd(0))) / CDbl(Trim(nd(1)))
        End Function

        Public Function IsTendsToZero(ByVal Value As Double) As Boolean
            Return Math.Abs(Value) < ZeroTolerance
        End Function

        ''' <summary>Arc cosine in radians; arguments a rounding error beyond ±1 are clamped.</summary>
        Public Function ArcCos(ByVal Value As Double) As Double
            If Value > 1 Then Value = 1
            If Value < -1 Then Value = -1
            Return Math.Acos(Value)
        End Function

        Public Function CosAngle(ByVal Angle As Double) As Double
            Return Math.Cos(Angle)
        End Function

        Public Function SinAngle(ByVal Angle As Double) As Double
            Return Math.Sin(Angle)
        End Function

        ''' <summary>
        ''' Converts a pressure between "bar" and "psi" (1 bar = 14.5038 psi). Equal or unknown units
        ''' give the value back unchanged.
        ''' </summary>
        Public Function ConvertPressureValue(ByVal Value As Object, ByVal FromUnit As String, ByVal ToUnit As String) As Double
            Const PsiPerBar As Double = 14.503773773
            Dim v As Double = ToDouble(Value)
            Dim f As String = UCase(Trim(FromUnit)), t As String = UCase(Trim(ToUnit))
            If f = t Then Return v
            If f = "BAR" AndAlso t = "PSI" Then Return v * PsiPerBar
            If f = "PSI" AndAlso t = "BAR" Then Return v / PsiPerBar
            Return v
        End Function

        ''' <summary>The X, Y, Z of a math point as a plain point.</summary>
        Public Function MathPointToUnitPoint(ByVal Point As MathPoint) As VESTManifold980.UnitPoint
            Dim p As New VESTManifold980.UnitPoint
            If Point Is Nothing Then Return p
            Dim a() As Double = Point.ArrayData
            p.X = a(0) : p.Y = a(1) : p.Z = a(2)
            Return p
        End Function

        ''' <summary>Whether the add-in listens to the part's events (1) or not (0) while it changes the part itself.</summary>
        Private Shared EventsAttached As Boolean = True

        Public Sub AttachSWEvents(ByVal Model As Object, ByVal Attach As Integer)
            EventsAttached = (Attach <> 0)
        End Sub

        ''' <summary>True on Windows 11 (build 22000 or later); False elsewhere, Mono on Linux included.</summary>
        Public ReadOnly Property CheckIfWindows11 As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Build >= 22000
            End Get
        End Property

        Private Function ToDouble(ByVal Value As Object) As Double
            If Value Is Nothing OrElse IsDBNull(Value) Then Return 0
            If TypeOf Value Is String Then Return EvaluateCircleDia(Value)
            Return CDbl(Value)
        End Function

    End Class

End Namespace
