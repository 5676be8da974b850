' Shared helpers and module-wide state for a SolidWorks cavity tool. The module covers text-box
' colouring, copying a manifold cavity into a CCavityStructure, scaling points out of SolidWorks'
' internal metres, extracting colour bytes, access checks through CLockCheck, and depth and
' diameter calculations over a cavity's numbered circles 0 to 12. The geometry routines share one
' convention: depths of circles 1 to 11 are measured below circle 0, so circle 0's depth is added
' to them, while circles 0 and 12 use their own depth. GetMinDrillDepth hands each tapered step to
' GetConeDepth, which reads the public MDToolslengthUnit, so that field must be set before either
' runs. GetCavDiaAtDistance passes its plain-circle answer to GetDiaIncludingMandatoryUCDia, which
' can widen it for undercuts, and the suppression helpers discard any exception.
Imports VESTMDToolsSettings980.MDToolsSettings
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980
Imports VESTVirtualFeature980.CFPVirtualFeature
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTColorCavity980

Module mdlFunctions
    Public showOptionForFP As Boolean
    Public showTextBox As Boolean
    Public commandIndex As Short
    Public CheckBoxChecked As Boolean
    Public strRotationAngle As String
    Public Const MDToolsMsgCaption As String = "MDTools "
    Private resManager As New ResManager
    ''' <summary>
    ''' Built once when the module is first initialised, from the caption and the localised
    ''' "EvalVersion" text, and passed as the message title to every CLockCheck.CheckAccess call
    ''' below.
    ''' </summary>
    Private CavityLimitMsgTitle As String = MDToolsMsgCaption & resManager.GetString("EvalVersion")

    Public oFPS As CCavityStructs
    Public oSelFace As Face2
    Public oSelPt As MathPoint
    Public NumberOfPorts As Short
    Public LastPortNumber As Short
    Public IsMultipleSelectionAllowed As Boolean
    ''' <summary>
    ''' GetConeDepth treats swINCHES as inches and every other value as millimetres when adding its
    ''' clearance.
    ''' </summary>
    Public MDToolslengthUnit As swLengthUnit_e

    Public BoxMinX As Double
    Public BoxMaxX As Double
    Public BoxMinY As Double
    Public BoxMaxY As Double
    Public BoxMinZ As Double
    Public BoxMaxZ As Double

    Public nDecimalLocation As Integer = 3
    Public nDecimalDepth As Integer = 3
    Public nDecimalAngle As Integer = 1

    ''' <summary>
    ''' Win32 SetWindowPos import, which moves, resizes or changes the z-order of a window by
    ''' handle.
    ''' </summary>
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hwndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Public Sub SelectText(ByRef oCtrl As System.Windows.Forms.TextBox)
        ' Selects the whole text so the next keystroke replaces the value instead of appending to
        ' it.
        oCtrl.Select(0, oCtrl.Text.Length)
    End Sub


    ''' <summary>
    ''' Only recolours the box and never changes its text. Non-numeric text is red, and so is a
    ''' negative number unless AcceptNegative is set. With the default, "-2" turns red and "2.5"
    ''' black.
    ''' </summary>
    Public Sub ValidateNumericData(ByVal textBoxFeild As System.Windows.Forms.TextBox, Optional ByVal AcceptNegative As Boolean = False)
        If IsNumeric(textBoxFeild.Text) Then
            If CDbl(textBoxFeild.Text) >= 0 Or AcceptNegative Then
                textBoxFeild.ForeColor = System.Drawing.Color.Black
            ElseIf Not AcceptNegative Then
                textBoxFeild.ForeColor = System.Drawing.Color.Red
            End If
        Else
            textBoxFeild.ForeColor = System.Drawing.Color.Red

        End If

    End Sub

    ''' <summary>
    ''' A diameter whose evaluated value is zero or negative is flagged red, so "0" is rejected like
    ''' invalid text.
    ''' </summary>
    Public Sub ValidateDiaNumericData(ByVal textBoxFeild As System.Windows.Forms.TextBox)
        If MOrificePlug.evaluateCircleDia(textBoxFeild.Text) <= 0 Then
            textBoxFeild.ForeColor = System.Drawing.Color.Red
        Else
            textBoxFeild.ForeColor = System.Drawing.Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Fills cavityStruct from a manifold cavity and always returns True. A Nothing struct is
    ''' created, and because the parameter is ByRef the caller receives the new object. bFpData
    ''' chooses between the full cavity copy and the footprint-only copy.
    ''' </summary>
    Public Function CopyVESTCavityInStructure(ByVal cavity As VESTManifold980.Cavity, ByRef cavityStruct As CCavityStructure, Optional ByRef bFpData As Boolean = False) As Boolean

        If cavityStruct Is Nothing Then
            cavityStruct = New CCavityStructure
        End If

        ' A fresh GUID is issued on every call, so a copy never shares its ID with the source or
        ' with earlier copies.
        cavityStruct.CavityID = System.Guid.NewGuid.ToString()
        cavityStruct.CavityName = cavity.CavityName

        cavityStruct.CavityType = cavity.CavityType
        cavityStruct.CavityIDMachining = cavity.CavityIDMachining

        Dim num As Short = 0

        ' Thirteen circle slots, 0 to 12. A slot whose source value is Nothing is skipped, so any
        ' value already in an existing struct survives.
        For num = 0 To 12
            If Not (cavity.GetCircleAngle(num) Is Nothing) Then
                cavityStruct.SetCircleAngle(num, cavity.GetCircleAngle(num))
            End If

            If Not (cavity.GetCircleDepth(num) Is Nothing) Then
                cavityStruct.SetCircleDepth(num, cavity.GetCircleDepth(num))
            End If

            If Not (cavity.GetCircleDia(num) Is Nothing) Then
                cavityStruct.SetCircleDia(num, cavity.GetCircleDia(num))
            End If
        Next

        ' The struct's unsuffixed thread fields take the cavity's "1" fields, and further down its
        ' "1" fields take the cavity's "2" fields.
        cavityStruct.ThreadSize = cavity.ThreadSize1
        cavityStruct.ThreadPitch = cavity.ThreadPitch1
        cavityStruct.ThreadCircle = cavity.ThreadCircle1
        cavityStruct.ThreadClass = cavity.ThreadClass1

        ' Machining steps 1 to 7 are copied unconditionally, including empty values.
        For num = 1 To 7
            cavityStruct.SetMachineDepth(num, cavity.GetMachineDepth(num))
            cavityStruct.SetMachineDia(num, cavity.GetMachineDia(num))
            cavityStruct.SetMachineOperation(num, cavity.GetMachineOperation(num))
            cavityStruct.SetMachineTool(num, cavity.GetMachineTool(num))
        Next


        If Not bFpData Then

            cavityStruct.IsSunCavity = cavity.IsSunCavity

            cavityStruct.Step0Dia = cavity.Step0Dia
            cavityStruct.Step0Depth = cavity.Step0Depth
            cavityStruct.Step0Angle = cavity.Step0Angle

            cavityStruct.LSDepth = cavity.MinLSDepth
            cavityStruct.MaxLSDepth = CStr(cavity.MaxLSDepth)
            ' Val reads leading digits and yields 0 for text with none, so "3x" gives 3 and ""
            ' gives 0. CShort then requires the result to fit in a Short.
            cavityStruct.LSCircleNumber = CShort(Val(cavity.LSCircleNumber))

            cavityStruct.ThreadSize1 = cavity.ThreadSize2
            cavityStruct.ThreadPitch1 = cavity.ThreadPitch2
            cavityStruct.ThreadCircle1 = cavity.ThreadCircle2
            cavityStruct.ThreadClass1 = cavity.ThreadClass2

            cavityStruct.NumberofPorts = cavity.NumberOfPorts

            ' Ports 1 to 6. The port diameter comes from the cavity's GetPortDia.
            For num = 1 To 6
                cavityStruct.SetPortConnectingCavity(num, cavity.GetPortConnectingCavity(num))
                cavityStruct.SetPortDepth(num, cavity.GetPortDepth(num))
                cavityStruct.SetPortDiameter(num, cavity.GetPortDia(num))
            Next

            cavityStruct.PlugHeadHeight = cavity.PlugHeadHeight
            cavityStruct.InsertionDepth = cavity.InsertionDepth
            cavityStruct.MaxPressure = cavity.MaxPressure

            cavityStruct.FootPrintOEMName = cavity.FootPrintOEMName
            cavityStruct.IsFootPrint = cavity.IsFootPrint
            cavityStruct.PlugPort = cavity.PlugPort

        Else
            ' Copying the footprint data in the new cavities
            cavityStruct.IsFootPrint = True

            cavityStruct.FootPrintOEMName = cavity.FootPrintOEMName

            cavityStruct.CavityXDim = cavity.CavityXDim
            cavityStruct.CavityYDim = cavity.CavityYDim
            cavityStruct.EnvelopDimensions = cavity.EnvelopDimensions

        End If

        ' The fields from here on are copied in both the full and the footprint case.
        cavityStruct.PortApplicationName = cavity.PortApplicationName

        cavityStruct.MaxCircle12Dia = cavity.MaxCircle12Dia
        cavityStruct.IsDimensionedFromThisCav = cavity.IsDimensionedFromThisCav

        ' The cavity's comments are carried in the struct's Free7 slot.
        cavityStruct.Free7 = cavity.Comments

        cavityStruct.PreferredFaces = cavity.FacePreference

        Return True
    End Function

    ''' <summary>
    ''' Converts a point from metres into the display unit and replaces the caller's oPoint with a
    ''' new MathPoint. A unit of 3 (swINCHES) scales by 1/0.0254, and every other unit scales by
    ''' 1000, as millimetres. For example, 0.0254 becomes 1 inch or 25.4 mm.
    ''' </summary>
    Public Sub TransformPoint(ByRef swMathUtil As MathUtility, ByRef oPoint As MathPoint, ByRef nUnit As Integer)
        Dim ArrayData(2) As Double
        Dim dFactor As Double

        If nUnit = 3 Then
            dFactor = 39.37007874015748#
        Else
            dFactor = 1000
        End If

        ArrayData(0) = dFactor * oPoint.ArrayData(0)
        ArrayData(1) = dFactor * oPoint.ArrayData(1)
        ArrayData(2) = dFactor * oPoint.ArrayData(2)
        oPoint = swMathUtil.CreatePoint(ArrayData)

    End Sub

    ''' <summary>
    ''' VB's ^ is left-associative, so the divisor is 256^(Num-1) and Num 1, 2 and 3 pick the low,
    ''' middle and high byte. In a VB/Win32 RGB value these are red, green and blue. For
    ''' &amp;H123456 with Num 2, 1193046 \ 256 = 4660, and 4660 And 255 = &amp;H34 = 52. An
    ''' out-of-range Num or value gives -1.
    ''' </summary>
    Public Function GetRGB(ByRef RGBval As Integer, ByRef Num As Short) As Short
        If (Num > 0 And Num < 4 And RGBval > -1 And RGBval < 16777216) Then
            GetRGB = ((RGBval \ 2 ^ 8 ^ (Num - 1)) And 255)
            Exit Function
        End If
        GetRGB = -1
    End Function

    ''' <summary>
    ''' Keeps the back colour in step with the enabled state. Omitting bEnabled disables the
    ''' control.
    ''' </summary>
    Public Sub EnableDisableControl(ByRef textField As Control, Optional ByRef bEnabled As Boolean = False)
        If Not bEnabled Then
            textField.BackColor = DISABLEDCOLOR
        Else
            textField.BackColor = ENABLEDCOLOR
        End If
        textField.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' Circle 0's depth plus the depth of the circle named by LSCircleNumber; for example, "1.5"
    ''' plus "0.75" gives 2.25. Both depths must be numeric text for CDbl.
    ''' </summary>
    Public Function LSSunMaxVal(ByRef oCavData As CavityData) As Double

        Dim Value As Double
        Dim cNum As Short

        cNum = oCavData.LSCircleNumber
        Value = CDbl(oCavData.Circle0Depth) + CDbl(oCavData.GetCircleDepth(cNum))

        Return Value

    End Function

    ''' <summary>
    ''' Reads the dimension named by Free5 on the cavity's offset reference plane and converts it
    ''' from system units into LengthUnit. If there is no plane or no such dimension, the function
    ''' returns its default of 0.
    ''' </summary>
    Public Function LSOffset(ByRef oCavData As CavityData, ByRef swApp As SldWorks, ByRef partDoc As ModelDoc2, ByVal LengthUnit As swLengthUnit_e) As Double

        Dim swFeat As Feature
        Dim swPar As Parameter
        Dim dimLocDist As Dimension
        Dim oUtility As Utility

        Dim oRefPlane As RefPlane = Nothing

        If oCavData.GetCavityOffsetPlane(oRefPlane) Then
            swFeat = oRefPlane
            dimLocDist = swFeat.Parameter(oCavData.Free5)

            If (Not dimLocDist Is Nothing) Then
                Dim vals As Object, offsetDist As Double
                oUtility = New Utility
                ' The first argument 1 asks for the value in the active configuration. Element 0
                ' of the returned array is the value in SolidWorks system units.
                vals = dimLocDist.GetSystemValue3(1, "")
                offsetDist = oUtility.GetValueFromInternalUnit(vals(0), LengthUnit)
                LSOffset = offsetDist
                oUtility = Nothing
            End If
            swFeat = Nothing
            swPar = Nothing
            dimLocDist = Nothing
        End If
        oRefPlane = Nothing
    End Function

    ''' <summary>
    ''' The access code "1000" skips the lock check. Any other code asks CLockCheck for
    ''' CanModifyCavities. A call with only two arguments binds to this overload, because VB prefers
    ''' the candidate that needs no optional parameters.
    ''' </summary>
    Public Function IsOperationAllowed(ByRef swApp As SldWorks, ByVal AccessCode As String) As Boolean
        Dim bIsOperAllow As Boolean = False

        If (UCaseN(AccessCode) = UCaseN("1000")) Then
            bIsOperAllow = True
        Else
            Dim objCheckLock As VESTLockCheck980.CLockCheck
            objCheckLock = New VESTLockCheck980.CLockCheck

            If (objCheckLock.CheckAccess(VESTLockCheck980.CLockCheck.AccessType.CanModifyCavities, CavityLimitMsgTitle, swApp)) Then
                bIsOperAllow = True
            Else
                bIsOperAllow = False
            End If

            objCheckLock = Nothing
        End If
        IsOperationAllowed = bIsOperAllow
    End Function


    ''' <summary>
    ''' Reached only when the flag is passed explicitly. True checks CanModifyAllowedModels instead
    ''' of CanModifyCavities, and False behaves like the two-argument overload. IIf evaluates both
    ''' enum constants and returns Object, which is converted back for CheckAccess.
    ''' </summary>
    Public Function IsOperationAllowed(ByRef swApp As SldWorks, ByVal AccessCode As String, Optional ByVal CheckLessThanAllowedCavitiesCount As Boolean = False) As Boolean
        Dim bIsOperAllow As Boolean = False

        If (UCaseN(AccessCode) = UCaseN("1000")) Then
            bIsOperAllow = True
        Else
            Dim objCheckLock As VESTLockCheck980.CLockCheck
            objCheckLock = New VESTLockCheck980.CLockCheck

            If (objCheckLock.CheckAccess(IIf(CheckLessThanAllowedCavitiesCount, VESTLockCheck980.CLockCheck.AccessType.CanModifyAllowedModels, VESTLockCheck980.CLockCheck.AccessType.CanModifyCavities), CavityLimitMsgTitle, swApp)) Then
                bIsOperAllow = True
            Else
                bIsOperAllow = False
            End If

            objCheckLock = Nothing
        End If
        IsOperationAllowed = bIsOperAllow
    End Function

    ''' <summary>
    ''' The cavity is late-bound, so the Circle0–12 Dia, Depth and Angle properties are resolved at
    ''' run time. When circle 12 has a diameter, the deepest filled circle from 11 down to 0 sets
    ''' the result: its depth, plus circle 0's depth for circles 1 to 11, plus the cone from that
    ''' diameter down to circle 12's. For example, circle 3 at depth 5 and diameter 10, circle 0
    ''' depth 2, circle 12 diameter 6, angle 45° and inches give 5 + 2 + 2.001 = 9.001.
    ''' </summary>
    Public Function GetMinDrillDepth(ByVal cavity As Object) As Double
        If cavity.Circle12Dia <> "" Then
            If cavity.Circle11Dia <> "" Then
                GetMinDrillDepth = cavity.Circle11Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle11Dia, cavity.Circle11Angle)
            ElseIf cavity.Circle10Dia <> "" Then
                GetMinDrillDepth = cavity.Circle10Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle10Dia, cavity.Circle10Angle)
            ElseIf cavity.Circle9Dia <> "" Then
                GetMinDrillDepth = cavity.Circle9Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle9Dia, cavity.Circle9Angle)
            ElseIf cavity.Circle8Dia <> "" Then
                GetMinDrillDepth = cavity.Circle8Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle8Dia, cavity.Circle8Angle)
            ElseIf cavity.Circle7Dia <> "" Then
                GetMinDrillDepth = cavity.Circle7Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle7Dia, cavity.Circle7Angle)
            ElseIf cavity.Circle6Dia <> "" Then
                GetMinDrillDepth = cavity.Circle6Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle6Dia, cavity.Circle6Angle)
            ElseIf cavity.Circle5Dia <> "" Then
                GetMinDrillDepth = cavity.Circle5Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle5Dia, cavity.Circle5Angle)
            ElseIf cavity.Circle4Dia <> "" Then
                GetMinDrillDepth = cavity.Circle4Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle4Dia, cavity.Circle4Angle)
            ElseIf cavity.Circle3Dia <> "" Then
                GetMinDrillDepth = cavity.Circle3Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle3Dia, cavity.Circle3Angle)
            ElseIf cavity.Circle2Dia <> "" Then
                GetMinDrillDepth = cavity.Circle2Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle2Dia, cavity.Circle2Angle)
            ElseIf cavity.Circle1Dia <> "" Then
                GetMinDrillDepth = cavity.Circle1Depth + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle1Dia, cavity.Circle1Angle)
            ElseIf (cavity.Circle0Dia <> "") Then
                GetMinDrillDepth = cavity.Circle0Depth + GetConeDepth(cavity.Circle12Dia, cavity.Circle0Dia, cavity.Circle0Angle)
            End If
        ElseIf (cavity.Circle0Dia <> "") And (cavity.Circle1Dia = "") Then
            ' A single plain circle 0 with no circle 12 needs no extra drill depth.
            GetMinDrillDepth = 0
        Else
            ' Leaves before rounding, returning the Double default of 0.
            Exit Function
        End If

        ' The result is rounded to 4 decimal places.
        GetMinDrillDepth = Math.Round(GetMinDrillDepth, 4)
    End Function

    ''' <summary>
    ''' Axial length of a conical transition from the larger to the smaller radius: (R − r)·cos/sin,
    ''' which is (R − r)/tan(angle). The angle is therefore measured between the cone wall and the
    ''' cavity axis. A fixed clearance is added: 0.001 in inches, or the same length, 0.0254, in
    ''' millimetres. An angle of 0 divides by zero and yields Infinity, or NaN when the radii are
    ''' equal.
    ''' </summary>
    Private Function GetConeDepth(ByVal CDrillDia As String, ByVal CDiaAboveDrill As String, ByVal AngleAboveDrill As Double) As Double
        Dim BigDia As Double  '' Big circle DIA
        Dim SmallDia As Double   '' Small circle dia
        Dim AngleRad As Double

        SmallDia = MOrificePlug.evaluateCircleDia(CDrillDia) / 2
        BigDia = MOrificePlug.evaluateCircleDia(CDiaAboveDrill) / 2
        AngleRad = (3.14159265358979 / 180) * AngleAboveDrill    'Angle is in degree converting to radians

        GetConeDepth = (BigDia - SmallDia) / Math.Sin(AngleRad) * Math.Cos(AngleRad)

        If MDToolslengthUnit = swLengthUnit_e.swINCHES Then
            GetConeDepth = GetConeDepth + 0.001
        Else
            GetConeDepth = GetConeDepth + 0.0254
        End If
    End Function

    ''' <summary>
    ''' Takes the first circle, in order 0 to 12, with a positive diameter whose bottom reaches
    ''' Distance. For example, with circle 0 at depth 2 and diameter 20 and circle 1 at depth 3 and
    ''' diameter 12, a distance of 4 gives 12, because circle 1's bottom is 2 + 3 = 5.
    ''' </summary>
    Public Function GetCavDiaAtDistance(ByRef oCavData As Object, ByRef Distance As Double, ByRef Extened As Boolean) As Double

        Dim Value As Double = 0
        Dim cDia As Double = 0
        GetCavDiaAtDistance = 0

        For cNum As Integer = 0 To 12
            If MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(cNum)) > 0 Then
                Dim cDepth As Double = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(cNum))
                If cNum <> 0 And Not cNum = 12 Then
                    cDepth = cDepth + MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(0))
                End If
                If cDepth >= Distance Then
                    cDia = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(cNum))
                    Exit For
                End If
            End If
        Next

        ' With Extened set and no circle reaching the distance, the answer falls back to circle
        ' 12's diameter when circle 12 has a depth, and otherwise to circle 0's.
        If Extened And cDia = 0 Then
            If oCavData.GetCircleDepth(12) <> "" Then
                cDia = MOrificePlug.evaluateCircleDia(oCavData.Circle12Dia)
            Else
                cDia = MOrificePlug.evaluateCircleDia(oCavData.Circle0Dia)
            End If
        End If

        Try
            Dim RefDistance As Double = Distance
            ' For a sun cavity the distance is shifted by its offset before undercuts are checked.
            ' Any failure in this step returns the plain circle diameter.
            If oCavData.IsSunCavity Then
                RefDistance = RefDistance - oCavData.OffsetDistance
            End If
            Value = GetDiaIncludingMandatoryUCDia(oCavData, RefDistance, cDia)
        Catch ex As Exception
            Value = cDia
        End Try


        Return Value
    End Function


    ''' <summary>
    ''' Because PlaneNormal appears in both the numerator and the divisor, its length cancels, so it
    ''' need not be a unit vector unless the line is parallel to the plane.
    ''' </summary>
    Public Function IntersectionofPlaneandLine(ByVal PlanePoint As MathPoint, ByVal PlaneNormal As MathVector, ByVal LinePoint As MathPoint, ByVal LineVector As MathVector) As MathPoint

        Dim d As Double
        ' d is the distance along the line to the plane: ((PlanePoint - LinePoint) · n) /
        ' (LineVector · n). It is computed with LineVector as given but applied to its normalised
        ' form, so LineVector must have unit length. A line parallel to the plane (the view
        ' direction in the face plane) skips the division, as the move handler does.
        d = PlanePoint.Subtract(LinePoint).Dot(PlaneNormal)
        If Not LineVector.Dot(PlaneNormal) = 0 Then d = d / LineVector.Dot(PlaneNormal)
        Return LinePoint.AddVector(LineVector.Normalise().Scale(d))

    End Function

    ''' <summary>
    ''' Clamps below at zero, so -0.5 becomes 0 and 0.5 is returned unchanged.
    ''' </summary>
    Public Function ChangeNegativeValueToZero(ByVal Value As Double) As Double
        If Value < 0 Then
            Return 0
        Else
            Return Value
        End If

    End Function

    ''' <summary>
    ''' Only built-in undercuts count. One whose span (Depth, Depth + Height] contains the query
    ''' depth and is wider than Diameter replaces it. The first match returns at once rather than
    ''' the widest. For example, an undercut at depth 3 with height 2 and diameter 15 turns 12 into
    ''' 15 for query depths above 3 up to 5.
    ''' </summary>
    Public Function GetDiaIncludingMandatoryUCDia(ByVal oCavity As CavityData, ByVal Depth As Double, ByVal Diameter As Double) As Double
        Dim colUCDetails As Collection  'Collection of Alt UC IDs under an Alt Group
        Dim oErr As Exception
        Dim oUcData As VESTReadCavityData980.mUndercutData

        Try
            ' A failed lookup is swallowed and leaves the collection as Nothing, which returns
            ' Diameter unchanged.
            colUCDetails = oCavity.GetUndercutsAttachedWithThisCavity
        Catch ex As Exception
            oErr = ex
        End Try

        If colUCDetails Is Nothing Then
            Return Diameter
        Else
            If (colUCDetails.Count > 0) Then
                For Each oUcData In colUCDetails
                    If oUcData.IsBuiltInCavity Then
                        If (MOrificePlug.evaluateCircleDia(oUcData.Depth) < Depth And MOrificePlug.evaluateCircleDia(oUcData.Depth) + MOrificePlug.evaluateCircleDia(oUcData.Height) >= Depth) Then
                            If Diameter < MOrificePlug.evaluateCircleDia(oUcData.Diameter) Then
                                Return MOrificePlug.evaluateCircleDia(oUcData.Diameter)
                            End If
                        End If
                    End If
                Next
            End If
            Return Diameter
        End If
    End Function

    ''' <summary>
    ''' Finds the cavity by GUID and, if it can be prepared for reading, passes its feature to
    ''' SuppressUnSuppressCavityOrFP with False. Errors are swallowed and nothing is reported to the
    ''' caller.
    ''' </summary>
    Public Sub SupressCavityAndDrawSuppressedCircle(ByRef swApp As SldWorks, ByRef partDoc As ModelDoc2, CavityID As String)

        Try
            Dim oLayoutVariables As New LayoutVariables(swApp, partDoc)
            Dim oCavData As CavityData = oLayoutVariables.GetCavityDataWithGUID(swApp, partDoc, CavityID)

            If (oCavData IsNot Nothing) Then
                If (oCavData.PrepareCavityForRead) Then
                    oLayoutVariables.SuppressUnSuppressCavityOrFP(swApp, oCavData.swFeature, False)
                End If
            End If

            oLayoutVariables = Nothing
            oCavData = Nothing

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Builds a Coloring for the part in the given length unit and calls
    ''' DisplaySupressesFPCavAsCircleV2 for the cavity ID with the flags False and True. Any
    ''' exception is discarded.
    ''' </summary>
    Public Sub DrawSuppressedCircle(ByRef swApp As SldWorks, ByRef partDoc As ModelDoc2, CavityID As String, LengthUnit As swLengthUnit_e)
        Try
            Dim objColoring As VESTColorCavity980.Coloring

            objColoring = New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
            objColoring.DisplaySupressesFPCavAsCircleV2(CavityID, False, True)

            objColoring = Nothing

        Catch ex As Exception

        End Try
    End Sub

End Module
