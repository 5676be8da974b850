' Combines a stepped cavity with a second cavity placed inside it. It parses diameter text such as
' 1-1/2, works out tip and step heights, and merges one cavity's steps, threads, ports and
' machining rows into another. Steps are addressed by index 0 to 12, and step 12 is handled apart
' from the rest in several places. Numeric fields stay as strings that evaluateCircleDia turns
' into numbers. The merge routines read selectedCavityData by name rather than as a parameter and
' write into the Cavity passed by reference, so that object must be set before they run. Option
' Strict Off lets Object arrays and string fields flow into numeric expressions through implicit,
' late-bound conversion.
Option Strict Off
Option Explicit On
Imports VestLocalization
Imports VESTCavityStructure980
Imports VESTManifold980
Imports WelnoLixUtility980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions


''' <summary>
''' Members of a Module are implicitly Shared, and all but the two Private helpers are Public, so
''' the fields below act as process-wide state that any form can read or overwrite between calls.
''' </summary>
Module MOrificePlug
    Public Const NONETNAME As String = ""
    ''' <summary>
    ''' Declared without a type, so under Option Strict Off it is an Object and any feature
    ''' reference stored in it is used through late binding.
    ''' </summary>
    Public selectedFeature 'current solidworks selected feature pointer
    Public NetNameColl As Microsoft.VisualBasic.Collection   'net name collection for create relative nets tool
    ''' <summary>
    ''' These typed SolidWorks interop references live at module level, so a value set by one caller
    ''' stays visible to every later caller until something overwrites it.
    ''' </summary>
    Public AngleHoleFeature As SolidWorks.Interop.sldworks.Feature
    Public SelectedFaceSch As SolidWorks.Interop.sldworks.Face2
    Public SelectedPointSch As SolidWorks.Interop.sldworks.MathPoint

    ''' <summary>
    ''' The type codes are compared against UCaseN of a cavity's CavityType, so they must stay upper
    ''' case; the merge routines branch on CV, PORT and DH.
    ''' </summary>
    Public Const CAVITYTYPE_CV As String = "CV"
    Public Const CAVITYTYPE_PORT As String = "PORT"
    Public Const CAVITYTYPE_BH As String = "BH"
    Public Const CAVITYTYPE_DH As String = "DH"
    Public Const CAVITYTYPE_LP As String = "LP"
    ''' <summary>
    ''' IsTendsToZero uses this as its bound: a value whose magnitude is below it is treated as
    ''' zero.
    ''' </summary>
    Public Const IsTendsToZeroConst As Double = 5.07695699642333E-07
    Public Const ExtendedConnTol As Double = 0.00001


    ''' <summary>
    ''' Returns the depth of a step's tip as radius divided by the tangent of that step's angle. For
    ''' diameter 10 and angle 60 that is 5 / 1.732 = 2.887. A Nothing cavity, a drill diameter of
    ''' zero or less, or an angle outside the open range 0 to 90 gives 0.
    ''' </summary>
    Public Function TipDepth(ByVal oCavity As classes.CavityData) As Double
        Dim AngleInDegree As Double, CircleDia As Double

        If oCavity Is Nothing Then
            TipDepth = 0.0#
            Exit Function
        End If

        ' Returns 0 before any step data is read, so a cavity without a positive drill diameter
        ' never reaches the tangent.
        If CDouble(oCavity.GetDrillDia()) <= 0.0# Then
            TipDepth = 0.0#
            Exit Function
        End If

        ' The angle and the diameter both come from the step at the cavity's drill index, so they
        ' describe the same step.
        AngleInDegree = CDouble(oCavity.GetCircleAngle(oCavity.GetDrillIndex()))
        CircleDia = CDouble(oCavity.GetCircleDia(oCavity.GetDrillIndex()))

        ' The angle is rounded to one decimal before the range test, so 0.04 counts as 0 and 89.96
        ' as 90, and both give 0. This also keeps Math.Tan away from 90 degrees, where it has no
        ' finite value.
        If Math.Round(AngleInDegree, 1) > 0.0# And Math.Round(AngleInDegree, 1) < 90.0# Then
            TipDepth = CircleDia / 2.0# / Math.Tan(AngleInDegree * Math.PI / 180.0#)
        Else
            TipDepth = 0.0#
        End If

    End Function

    ''' <summary>
    ''' Applies the same tip formula to a CCavityStructure, which is given no drill index here. The
    ''' step is chosen from whether step 12 has a diameter.
    ''' </summary>
    Public Function TipDepth(ByVal oCavity As CCavityStructure) As Double
        Dim AngleInDegree As Double, CircleDia As Double
        Dim lCircleIndex As Integer

        If oCavity Is Nothing Then
            TipDepth = 0.0#
            Exit Function
        End If
        If CDouble(oCavity.GetDrillDia()) <= 0.0# Then
            TipDepth = 0.0#
            Exit Function
        End If


        ' When the step-12 diameter converts to 0, the tip is measured on step 0. Otherwise step
        ' 12 is used: a step-12 diameter of 6 with angle 45 gives 3 / 1 = 3.
        If CDouble(oCavity.Circle12Dia) = 0 Then
            lCircleIndex = 0
        Else : lCircleIndex = 12
        End If


        AngleInDegree = CDouble(oCavity.GetCircleAngle(lCircleIndex))
        CircleDia = CDouble(oCavity.GetCircleDia(lCircleIndex))

        If Math.Round(AngleInDegree, 1) > 0.0# And Math.Round(AngleInDegree, 1) < 90.0# Then
            TipDepth = CircleDia / 2.0# / Math.Tan(AngleInDegree * Math.PI / 180.0#)
        Else
            TipDepth = 0.0#
        End If

    End Function

    ''' <summary>
    ''' Doubles every single quote inside the value and then wraps it in single quotes, so it's
    ''' becomes 'it''s'. The Object argument is turned into a string by Replace.
    ''' </summary>
    Private Function addquotes(ByRef str_Renamed As Object) As String
        Dim t As String
        t = Replace(str_Renamed, "'", "''")
        addquotes = "'" & t & "'"
    End Function


    ''' <summary>
    ''' Turns diameter or depth text into a Double. It accepts a plain number, a fraction such as
    ''' 3/4 (0.75), or a whole number and a fraction joined by a hyphen, such as 1-1/2 (1.5). Any
    ''' other shape, including blank text, gives 0, so callers see 0 both for a real zero and for
    ''' text that could not be read.
    ''' </summary>
    Public Function evaluateCircleDia(ByVal Val_Renamed As String) As Double

        Dim vValue As String
        Dim xVal() As String
        Dim xIntPart As String
        Dim xFracPart As String
        Dim nDenominator As String

        ' Only leading spaces are removed here. Trailing spaces are left to IsNumeric and to the
        ' Trim calls applied to each part further down.
        vValue = LTrim(Val_Renamed)
        If vValue = "" Then
            evaluateCircleDia = 0.0#
        ElseIf IsNumeric(vValue) Then
            evaluateCircleDia = CDbl(vValue)
        Else
            ' The mixed form needs exactly one hyphen. Text with two or more hyphens goes to the
            ' fraction branch, where the part before the slash still holds a hyphen, is not
            ' numeric, and gives 0.
            xVal = Split(vValue, "-")
            If UBound(xVal) = 1 Then
                ' When neither side of the hyphen is numeric, this branch is empty and the
                ' function returns its default value of 0.
                If Not (IsNumeric(xVal(0)) Or IsNumeric(xVal(1))) Then

                ElseIf IsNumeric(xVal(0)) And Not IsNumeric(xVal(1)) Then
                    xIntPart = Trim(xVal(0))
                    xVal = Split(xVal(1), "/")
                    If UBound(xVal) = 1 Then
                        If Not (IsNumeric(xVal(0)) Or IsNumeric(xVal(1))) Then
                            evaluateCircleDia = 0.0#
                        ElseIf IsNumeric(xVal(0)) And Not IsNumeric(xVal(1)) Then
                            evaluateCircleDia = 0.0#
                        ElseIf Not IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                            evaluateCircleDia = 0.0#
                        ElseIf IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                            xFracPart = Trim(xVal(0))
                            nDenominator = Trim(xVal(1))
                            ' Works as an improper fraction, (whole * denominator + numerator) /
                            ' denominator, so 2-3/8 gives (2 * 8 + 3) / 8 = 19 / 8 = 2.375.
                            evaluateCircleDia = (CDbl(xIntPart) * CDbl(nDenominator) + CDbl(xFracPart)) / CDbl(nDenominator)
                        End If
                    Else
                        evaluateCircleDia = 0.0#
                    End If  ' If UBound(xVal) = 1 Then
                ElseIf Not IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                    evaluateCircleDia = 0.0#
                ElseIf IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                    ' Two plain numbers around a hyphen, such as 3-4, are not read as a mixed
                    ' number and give 0.
                    evaluateCircleDia = 0.0#
                End If
            Else
                ' With no single hyphen, the text is tried as a bare fraction with exactly one
                ' slash.
                xVal = Split(vValue, "/")
                If UBound(xVal) = 1 Then
                    If Not (IsNumeric(xVal(0)) Or IsNumeric(xVal(1))) Then
                        evaluateCircleDia = 0.0#
                    ElseIf IsNumeric(xVal(0)) And Not IsNumeric(xVal(1)) Then
                        evaluateCircleDia = 0.0#
                    ElseIf Not IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                        evaluateCircleDia = 0.0#
                    ElseIf IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                        xIntPart = Trim(xVal(0))
                        xFracPart = Trim(xVal(1))
                        ' Divides the numerator by the denominator, so 3/4 gives 0.75 and 10/4
                        ' gives 2.5.
                        evaluateCircleDia = (CDbl(xIntPart) / CDbl(xFracPart))
                    End If
                Else
                    ' No slash, or more than one, leaves nothing that can be read, so the result
                    ' is 0.
                    evaluateCircleDia = 0.0#
                End If  ' if ubound(xval()) =1
            End If ' if instr(vvalue,"-")
        End If ' if vvalue = 

    End Function
    ''' <summary>
    ''' Checks a text box for the same three shapes that evaluateCircleDia reads. On success it
    ''' rewrites the box in a normal form with the spaces around the hyphen and slash removed, so 1
    ''' - 3 / 8 becomes 1-3/8. Blank text clears the box and returns False. Any other failure
    ''' returns False and leaves the box text as it was typed.
    ''' </summary>
    Public Function validateCircleDia(ByRef vField As System.Windows.Forms.TextBox) As Boolean
        Dim vValue As String
        Dim xVal() As String
        Dim xIntPart As String
        Dim xFracPart As String
        Dim nDenominator As String
        Dim bIsPassed As Boolean

        ' Unlike evaluateCircleDia, both ends are trimmed here, so text made only of spaces counts
        ' as blank.
        vValue = Trim(vField.Text)
        bIsPassed = False

        ' The result is set to False twice on this path; the box is emptied so no stray spaces
        ' remain.
        If vValue = "" Then
            bIsPassed = False
            validateCircleDia = bIsPassed
            vField.Text = ""
            validateCircleDia = False
        ElseIf IsNumeric(vValue) Then
            ' A plain number is written back trimmed but otherwise unchanged, so 2.50 stays 2.50
            ' and is not reformatted to 2.5.
            vField.Text = CStr(vValue)
            validateCircleDia = True
        Else
            ' Uses the same hyphen test as evaluateCircleDia, so text that parses there to a
            ' non-zero value passes here and text that gives 0 there fails here, apart from the
            ' plain-number path above.
            xVal = Split(vValue, "-")
            If UBound(xVal) = 1 Then
                If Not (IsNumeric(xVal(0)) Or IsNumeric(xVal(1))) Then
                    bIsPassed = False
                ElseIf IsNumeric(xVal(0)) And Not IsNumeric(xVal(1)) Then
                    xIntPart = Trim(xVal(0))
                    xVal = Split(xVal(1), "/")
                    If UBound(xVal) = 1 Then
                        If Not (IsNumeric(xVal(0)) Or IsNumeric(xVal(1))) Then
                            bIsPassed = False
                        ElseIf IsNumeric(xVal(0)) And Not IsNumeric(xVal(1)) Then
                            bIsPassed = False
                        ElseIf Not IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                            bIsPassed = False
                        ElseIf IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                            xFracPart = Trim(xVal(0))
                            nDenominator = Trim(xVal(1))
                            ' The parts are trimmed before they are joined again, which is what
                            ' removes spaces typed around the separators.
                            vField.Text = xIntPart & "-" & xFracPart & "/" & nDenominator
                            bIsPassed = True
                        End If
                    Else
                        bIsPassed = False
                    End If  ' If UBound(xVal) = 1 Then
                ElseIf Not IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                    bIsPassed = False
                ElseIf IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                    bIsPassed = False
                End If
            Else
                xVal = Split(vValue, "/")
                If UBound(xVal) = 1 Then
                    If Not (IsNumeric(xVal(0)) Or IsNumeric(xVal(1))) Then
                        bIsPassed = False
                    ElseIf IsNumeric(xVal(0)) And Not IsNumeric(xVal(1)) Then
                        bIsPassed = False
                    ElseIf Not IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                        bIsPassed = False
                    ElseIf IsNumeric(xVal(0)) And IsNumeric(xVal(1)) Then
                        xIntPart = Trim(xVal(0))
                        xFracPart = Trim(xVal(1))
                        ' Stores a bare fraction as numerator/denominator with no spaces. The
                        ' denominator is not tested for zero on this path.
                        vField.Text = xIntPart & "/" & xFracPart
                        bIsPassed = True
                    End If
                Else
                    bIsPassed = False
                End If  ' if ubound(xval()) =1
            End If ' if instr(vvalue,"-")

            ' Only the hyphen and slash paths report through bIsPassed. The blank and plain-number
            ' paths set the result directly above.
            validateCircleDia = bIsPassed
        End If ' if vvalue = 

    End Function


    ''' <summary>
    ''' Reports whether a machining-sequence row is entirely empty: all four boxes must be blank. As
    ''' a side effect, each box's text is trimmed in place, so callers see the trimmed values
    ''' afterwards.
    ''' </summary>
    Public Function isMachiningSeqRowBlank(ByRef textBoxMSOperation As System.Windows.Forms.TextBox, _
                                            ByRef textBoxMSToolName As System.Windows.Forms.TextBox, _
                                                ByRef textBoxMSDia As System.Windows.Forms.TextBox, _
                                                    ByRef textBoxMSDepth As System.Windows.Forms.TextBox) As Boolean
        textBoxMSOperation.Text = Trim(textBoxMSOperation.Text)
        textBoxMSToolName.Text = Trim(textBoxMSToolName.Text)
        textBoxMSDia.Text = Trim(textBoxMSDia.Text)
        textBoxMSDepth.Text = Trim(textBoxMSDepth.Text)

        ' The extra Trim calls repeat work already done just above. The test needs all four fields
        ' empty, so a row with only a tool name is not blank.
        If Trim(textBoxMSOperation.Text) = "" And Trim(textBoxMSToolName.Text) = "" _
            And Trim(textBoxMSDia.Text) = "" And Trim(textBoxMSDepth.Text) = "" Then
            isMachiningSeqRowBlank = True
            Exit Function
        End If
        isMachiningSeqRowBlank = False
    End Function

    ''' <summary>
    ''' Unlike the machining check, a port row counts as blank when any one of port, diameter or
    ''' depth is empty, so a partly filled row is treated as blank.
    ''' </summary>
    Public Function isPortInfoRowBlank(ByRef textBoxPort As System.Windows.Forms.TextBox, _
                                       ByRef textBoxPortDiameter As System.Windows.Forms.TextBox, _
                                       ByRef textBoxPortDepth As System.Windows.Forms.TextBox, _
                                       ByRef textBoxPortConnectingCavity As System.Windows.Forms.TextBox) As Boolean
        textBoxPort.Text = Trim(textBoxPort.Text)
        textBoxPortDiameter.Text = Trim(textBoxPortDiameter.Text)
        textBoxPortDepth.Text = Trim(textBoxPortDepth.Text)
        textBoxPortConnectingCavity.Text = Trim(textBoxPortConnectingCavity.Text)

        ' The connecting-cavity box is trimmed above but takes no part in this test, so a row with
        ' only that field filled still counts as blank.
        If Trim(textBoxPort.Text) = "" Or Trim(textBoxPortDiameter.Text) = "" _
            Or Trim(textBoxPortDepth.Text) = "" Then
            isPortInfoRowBlank = True
            Exit Function
        End If

        isPortInfoRowBlank = False

    End Function


    ''' <summary>
    ''' Switches the four boxes of one port row together. Disabling also clears them through
    ''' setTextFieldToEnableDisable, so the row's data is lost when it is switched off.
    ''' </summary>
    Public Sub valvePortRow(ByRef textBoxPort As System.Windows.Forms.TextBox, _
                                                ByRef textBoxPortDia As System.Windows.Forms.TextBox, _
                                                    ByRef textBoxPortDepth As System.Windows.Forms.TextBox, _
                                                        ByRef textBoxPortConnectingCavity As System.Windows.Forms.TextBox, _
                                                            ByVal enabledFlag As Boolean)

        setTextFieldToEnableDisable(textBoxPort, enabledFlag)
        setTextFieldToEnableDisable(textBoxPortDia, enabledFlag)
        setTextFieldToEnableDisable(textBoxPortDepth, enabledFlag)
        setTextFieldToEnableDisable(textBoxPortConnectingCavity, enabledFlag)

    End Sub


    ''' <summary>
    ''' Disabling empties the text and applies the disabled color. Enabling only restores the
    ''' enabled color and keeps whatever text the box holds. Enabled is set last, after the text and
    ''' color. The flag is ByRef but is not assigned here, so the caller's variable keeps its value.
    ''' </summary>
    Public Sub setTextFieldToEnableDisable(ByRef textField As System.Windows.Forms.TextBox, ByRef enabledFlag As Boolean)
        If enabledFlag = False Then
            textField.Text = ""
            textField.BackColor = EnumAndConst.DISABLEDCOLOR
        Else
            textField.BackColor = EnumAndConst.ENABLEDCOLOR
        End If
        textField.Enabled = enabledFlag
    End Sub

    ''' <summary>
    ''' Selects the box's whole text so the next keystroke replaces it. Len of the text gives the
    ''' selection length, which is 0 for an empty box.
    ''' </summary>
    Public Sub selectTextInFormField(ByRef argTextBox As System.Windows.Forms.TextBox)
        argTextBox.SelectionStart = 0
        argTextBox.SelectionLength = Len(argTextBox.Text)

    End Sub

    ''' <summary>
    ''' Returns a single space for blank or whitespace-only text and the original, untrimmed text
    ''' otherwise, so the result is not an empty string. The return type is Object, so callers
    ''' receive a boxed String.
    ''' </summary>
    Public Function ifZeroLengthThenBlankElseSame(ByVal tVal As String) As Object
        If Trim(tVal) = "" Then
            ifZeroLengthThenBlankElseSame = " "
        Else
            ifZeroLengthThenBlankElseSame = tVal
        End If
    End Function
    ''' <summary>
    ''' Counts how many of steps 0 to 12 have a blank diameter. The result runs from 0, when all 13
    ''' steps are filled, to 13, when none are.
    ''' </summary>
    Public Function NumberOfFreeStepsInParent(ByVal Cavity As classes.CavityData) As Short
        Dim cnt1 As Short
        NumberOfFreeStepsInParent = 0
        For cnt1 = 0 To 12
            If Trim(Cavity.GetCircleDia(cnt1)) = "" Then
                NumberOfFreeStepsInParent = NumberOfFreeStepsInParent + 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Scans from step 12 toward step 0 and returns the parsed diameter of the deepest step that
    ''' has one.
    ''' </summary>
    Public Function GetMinDiaExistingCavity(ByRef oCavity As classes.CavityData) As Double
        Dim nStepIndex As Short
        nStepIndex = 12
        GetMinDiaExistingCavity = 0
        ' The loop runs while the result is still 0, so a filled step whose text evaluates to 0
        ' does not stop the scan. It ends only on a non-zero diameter, so the cavity passed in
        ' must have one.
        Do While GetMinDiaExistingCavity = 0
            If Trim(oCavity.GetCircleDia(nStepIndex)) <> "" Then
                GetMinDiaExistingCavity = evaluateCircleDia(oCavity.GetCircleDia(nStepIndex))
            End If
            nStepIndex = nStepIndex - 1
        Loop
    End Function

    ''' <summary>
    ''' Counts the non-blank diameters of steps 0 to 12 on a Cavity, one property at a time, giving
    ''' a value from 0 to 13. It is the complement of NumberOfFreeStepsInParent, which works on a
    ''' CavityData.
    ''' </summary>
    Public Function NumberOfFilledStepsInCavity(ByVal orificePlugCavity As Cavity) As Short
        NumberOfFilledStepsInCavity = 0
        If Trim(orificePlugCavity.Circle0Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
        If Trim(orificePlugCavity.Circle1Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If

        If Trim(orificePlugCavity.Circle2Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If

        If Trim(orificePlugCavity.Circle3Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
        If Trim(orificePlugCavity.Circle4Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
        If Trim(orificePlugCavity.Circle5Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
        If Trim(orificePlugCavity.Circle6Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
        If Trim(orificePlugCavity.Circle7Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If

        If Trim(orificePlugCavity.Circle8Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
        If Trim(orificePlugCavity.Circle9Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
        If Trim(orificePlugCavity.Circle10Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
        If Trim(orificePlugCavity.Circle11Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
        If Trim(orificePlugCavity.Circle12Dia) <> "" Then
            NumberOfFilledStepsInCavity = NumberOfFilledStepsInCavity + 1
        End If
    End Function

    ''' <summary>
    ''' Treats step 0 as the widest step and returns its parsed diameter. A blank step 0 leaves the
    ''' function's default value of 0.
    ''' </summary>
    Public Function GetMaxDiaExistingCavity(ByRef oCavity As classes.CavityData) As Double

        If (Trim(oCavity.Circle0Dia)) <> "" Then
            GetMaxDiaExistingCavity = evaluateCircleDia(oCavity.Circle0Dia)
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Applies the same step-0 rule to a Cavity. The text is not trimmed first, but
    ''' evaluateCircleDia strips leading spaces and turns text made only of spaces into 0.
    ''' </summary>
    Public Function GetMaxDiaOrificePlug(ByRef orificePlugCavity As Cavity) As Double
        If orificePlugCavity.Circle0Dia <> "" Then
            GetMaxDiaOrificePlug = evaluateCircleDia(orificePlugCavity.Circle0Dia)
            Exit Function
        Else
            GetMaxDiaOrificePlug = 0.0#
        End If
    End Function

    ''' <summary>
    ''' Returns the parsed diameter of the deepest step with a non-zero value, starting at step 12
    ''' and moving toward step 0.
    ''' </summary>
    Public Function GetMinDiaOffsetHole(ByRef offsetHoleCavity As Cavity) As Double
        Dim nStepIndex As Short

        GetMinDiaOffsetHole = 0

        nStepIndex = 12
        GetMinDiaOffsetHole = evaluateCircleDia(offsetHoleCavity.GetCircleDia(nStepIndex))

        ' When step 12 already evaluates non-zero the loop body never runs. Otherwise each pass
        ' steps back one index and parses again, until a non-zero diameter is found or the index
        ' falls below 0.
        Do Until (nStepIndex < 0 Or CDbl(GetMinDiaOffsetHole) <> 0.0#)
            nStepIndex = nStepIndex - 1
            GetMinDiaOffsetHole = evaluateCircleDia(offsetHoleCavity.GetCircleDia(nStepIndex))
        Loop

    End Function
    ''' <summary>
    ''' Treats step 0 as the widest step of an offset hole. A blank step 0 gives 0.
    ''' </summary>
    Public Function GetMaxDiaOffsetHole(ByRef offsetHoleCavity As Cavity) As Double
        If Trim(offsetHoleCavity.Circle0Dia) <> "" Then
            GetMaxDiaOffsetHole = evaluateCircleDia(offsetHoleCavity.Circle0Dia)
            Exit Function
        Else
            GetMaxDiaOffsetHole = 0.0#
        End If
    End Function


    ''' <summary>
    ''' Computes a height for an orifice of diameter DiaSmallHole placed in the cavity. Steps 0 to
    ''' 12 are visited in order, and each step with a non-zero diameter replaces the running result,
    ''' so the last such step decides it. Steps 1 to 11 add the step-0 depth to their own depth
    ''' before the cone correction, while steps 0 and 12 use their own depth only. For a sun cavity
    ''' the LSOffset is subtracted at the end.
    ''' </summary>
    Public Function GetCavityHeightForOrifice(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByRef partDoc As SolidWorks.Interop.sldworks.ModelDoc2, LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e, DiaSmallHole As Double, ByRef oCavityData As classes.CavityData) As Double
        Dim BigHoleangleInDegree As Double
        Dim BigHoleCircleDia As Double
        Dim BigHoleCircleDepth As Double
        Dim StrCircleDia As String
        Dim StrCircleDepth As String
        Dim StrCircleAngle As String
        Dim BigHoleangleInDegreeCurrent As Double
        Dim BigHoleCircleDiaCurrent As Double
        Dim BigHoleCircleDepthCurrent As Double
        Dim CavityHeightBeforeZvalue As Double


        GetCavityHeightForOrifice = 0.0#
        CavityHeightBeforeZvalue = 0.0#
        'For Circle 0
        StrCircleDia = oCavityData.Circle0Dia
        StrCircleDepth = oCavityData.Circle0Depth
        StrCircleAngle = oCavityData.Circle0Angle
        ' This conversion is kept for its depth output: BigHoleCircleDepthCurrent holds the step-0
        ' depth that steps 1 to 11 add below.
        ConvertDiaDepthAngleToDouble(BigHoleangleInDegreeCurrent, BigHoleCircleDepthCurrent, BigHoleCircleDiaCurrent, StrCircleDia, StrCircleDepth, StrCircleAngle)
        StrCircleDia = oCavityData.Circle0Dia
        StrCircleDepth = oCavityData.Circle0Depth
        StrCircleAngle = oCavityData.Circle0Angle
        ' For Current Cavity for StepNo

        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            ' Example: a step 0 with diameter 10, depth 12 and angle 45, and a small hole of
            ' diameter 4, gives 12 + |5 - 2| / tan 45 = 15.
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 1
        StrCircleDia = oCavityData.Circle1Dia
        StrCircleDepth = oCavityData.Circle1Depth
        StrCircleAngle = oCavityData.Circle1Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            ' From step 1 onward, the step-0 depth is added. With a step-0 depth of 12 and a step
            ' 1 of depth 5, diameter 8 and angle 45, a small diameter of 4 gives 17 + |4 - 2| / 1
            ' = 19. A blank step keeps the earlier result.
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 2
        StrCircleDia = oCavityData.Circle2Dia
        StrCircleDepth = oCavityData.Circle2Depth
        StrCircleAngle = oCavityData.Circle2Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 3
        StrCircleDia = oCavityData.Circle3Dia
        StrCircleDepth = oCavityData.Circle3Depth
        StrCircleAngle = oCavityData.Circle3Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 4
        StrCircleDia = oCavityData.Circle4Dia
        StrCircleDepth = oCavityData.Circle4Depth
        StrCircleAngle = oCavityData.Circle4Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 5
        StrCircleDia = oCavityData.Circle5Dia
        StrCircleDepth = oCavityData.Circle5Depth
        StrCircleAngle = oCavityData.Circle5Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 6
        StrCircleDia = oCavityData.Circle6Dia
        StrCircleDepth = oCavityData.Circle6Depth
        StrCircleAngle = oCavityData.Circle6Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If


        'For Circle 7
        StrCircleDia = oCavityData.Circle7Dia
        StrCircleDepth = oCavityData.Circle7Depth
        StrCircleAngle = oCavityData.Circle7Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 8
        StrCircleDia = oCavityData.Circle8Dia
        StrCircleDepth = oCavityData.Circle8Depth
        StrCircleAngle = oCavityData.Circle8Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 9
        StrCircleDia = oCavityData.Circle9Dia
        StrCircleDepth = oCavityData.Circle9Depth
        StrCircleAngle = oCavityData.Circle9Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 10
        StrCircleDia = oCavityData.Circle10Dia
        StrCircleDepth = oCavityData.Circle10Depth
        StrCircleAngle = oCavityData.Circle10Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 11
        StrCircleDia = oCavityData.Circle11Dia
        StrCircleDepth = oCavityData.Circle11Depth
        StrCircleAngle = oCavityData.Circle11Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        'For Circle 12
        StrCircleDia = oCavityData.Circle12Dia
        StrCircleDepth = oCavityData.Circle12Depth
        StrCircleAngle = oCavityData.Circle12Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            ' Step 12 uses its own depth without the step-0 depth, unlike steps 1 to 11, so a
            ' filled step 12 always sets the final height from its own depth.
            CavityHeightBeforeZvalue = CalculateOrificeBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth, BigHoleangleInDegree, DiaSmallHole / 2)
        End If

        Dim Offset As Double

        ' LSOffset needs the SolidWorks application, the document and the length unit. It is
        ' called only for a sun cavity; any other cavity uses an offset of 0.
        If oCavityData.IsSunCavity = True Then
            Offset = LSOffset(oCavityData, swApp, partDoc, LengthUnit)
        Else
            Offset = 0.0#
        End If

        '---------Otherwise subtract LS offset to bring cavity from manifold
        '---------Step depth, from
        GetCavityHeightForOrifice = CavityHeightBeforeZvalue - Offset

    End Function

    ''' <summary>
    ''' Walks the steps in the same way as GetCavityHeightForOrifice, but
    ''' CalculateOffsetBigHoleHeight adds no cone correction. The result is therefore the depth of
    ''' the last step with a non-zero diameter, plus the step-0 depth for steps 1 to 11, minus any
    ''' sun-cavity offset. Example: a step-0 depth of 12 and a last used step 3 of depth 4 give 16.
    ''' </summary>
    Public Function GetCavityHeightForOffsetHole(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByRef partDoc As SolidWorks.Interop.sldworks.ModelDoc2, LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e, ByRef oCavityData As classes.CavityData) As Double
        Dim BigHoleangleInDegree As Double
        Dim BigHoleCircleDia As Double
        Dim BigHoleCircleDepth As Double
        Dim StrCircleDia As String
        Dim StrCircleDepth As String
        Dim StrCircleAngle As String
        Dim BigHoleangleInDegreeCurrent As Double
        Dim BigHoleCircleDiaCurrent As Double
        Dim BigHoleCircleDepthCurrent As Double
        Dim CavityHeightBeforeZvalue As Double


        GetCavityHeightForOffsetHole = 0.0#
        CavityHeightBeforeZvalue = 0.0#

        'For Circle 0
        StrCircleDia = oCavityData.Circle0Dia
        StrCircleDepth = oCavityData.Circle0Depth
        StrCircleAngle = oCavityData.Circle0Angle
        ' Kept for its depth output, which carries the step-0 depth into the sums for steps 1 to
        ' 11.
        ConvertDiaDepthAngleToDouble(BigHoleangleInDegreeCurrent, BigHoleCircleDepthCurrent, BigHoleCircleDiaCurrent, StrCircleDia, StrCircleDepth, StrCircleAngle)
        StrCircleDia = oCavityData.Circle0Dia
        StrCircleDepth = oCavityData.Circle0Depth
        StrCircleAngle = oCavityData.Circle0Angle
        ' For Current Cavity for StepNo

        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            ' Step 0 contributes only its own depth, since the helper returns the depth unchanged.
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth, BigHoleangleInDegree)
        End If

        'For Circle 1
        StrCircleDia = oCavityData.Circle1Dia
        StrCircleDepth = oCavityData.Circle1Depth
        StrCircleAngle = oCavityData.Circle1Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            ' For steps 1 to 11 the height is the step's depth plus the step-0 depth. A step with
            ' a blank or zero diameter leaves the earlier result in place.
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 2
        StrCircleDia = oCavityData.Circle2Dia
        StrCircleDepth = oCavityData.Circle2Depth
        StrCircleAngle = oCavityData.Circle2Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 3
        StrCircleDia = oCavityData.Circle3Dia
        StrCircleDepth = oCavityData.Circle3Depth
        StrCircleAngle = oCavityData.Circle3Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 4
        StrCircleDia = oCavityData.Circle4Dia
        StrCircleDepth = oCavityData.Circle4Depth
        StrCircleAngle = oCavityData.Circle4Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 5
        StrCircleDia = oCavityData.Circle5Dia
        StrCircleDepth = oCavityData.Circle5Depth
        StrCircleAngle = oCavityData.Circle5Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 6
        StrCircleDia = oCavityData.Circle6Dia
        StrCircleDepth = oCavityData.Circle6Depth
        StrCircleAngle = oCavityData.Circle6Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If


        'For Circle 7
        StrCircleDia = oCavityData.Circle7Dia
        StrCircleDepth = oCavityData.Circle7Depth
        StrCircleAngle = oCavityData.Circle7Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 8
        StrCircleDia = oCavityData.Circle8Dia
        StrCircleDepth = oCavityData.Circle8Depth
        StrCircleAngle = oCavityData.Circle8Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 9
        StrCircleDia = oCavityData.Circle9Dia
        StrCircleDepth = oCavityData.Circle9Depth
        StrCircleAngle = oCavityData.Circle9Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 10
        StrCircleDia = oCavityData.Circle10Dia
        StrCircleDepth = oCavityData.Circle10Depth
        StrCircleAngle = oCavityData.Circle10Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 11
        StrCircleDia = oCavityData.Circle11Dia
        StrCircleDepth = oCavityData.Circle11Depth
        StrCircleAngle = oCavityData.Circle11Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth + BigHoleCircleDepthCurrent, BigHoleangleInDegree)
        End If

        'For Circle 12
        StrCircleDia = oCavityData.Circle12Dia
        StrCircleDepth = oCavityData.Circle12Depth
        StrCircleAngle = oCavityData.Circle12Angle
        ConvertDiaDepthAngleToDouble(BigHoleCircleDia, BigHoleCircleDepth, BigHoleangleInDegree, StrCircleDia, StrCircleDepth, StrCircleAngle)

        'Step depth is calculated
        If BigHoleCircleDia <> 0.0# Then
            ' Step 12 is measured on its own depth only, as in the orifice calculation.
            CavityHeightBeforeZvalue = CalculateOffsetBigHoleHeight(BigHoleCircleDia / 2, BigHoleCircleDepth, BigHoleangleInDegree)
        End If

        Dim Offset As Double

        ' The sun-cavity offset is subtracted here in the same way as for the orifice, so both
        ' heights are measured against the same reference.
        If oCavityData.IsSunCavity = True Then
            Offset = LSOffset(oCavityData, swApp, partDoc, LengthUnit)
        Else
            Offset = 0.0#
        End If

        '---------Otherwise subtract LS offset to bring cavity from manifold
        '---------Step depth, from
        GetCavityHeightForOffsetHole = CavityHeightBeforeZvalue - Offset
    End Function

    ''' <summary>
    ''' Returns BigHoleDepth as the height, wrapped in an Object that holds the Double. The radius
    ''' and angle play no part in the result.
    ''' </summary>
    Public Function CalculateOffsetBigHoleHeight(ByVal BigHoleRadius As Double, ByVal BigHoleDepth As Double, ByVal BigHoleAngle As Double) As Object

        CalculateOffsetBigHoleHeight = BigHoleDepth
    End Function

    ''' <summary>
    ''' Adds to the step depth the length, along the axis, of a cone narrowing from the big-hole
    ''' radius to the small-hole radius: |R - r| * cos(angle) / sin(angle), which equals |R - r| /
    ''' tan(angle). For R 5, r 2 and angle 30, that is depth + 3 / 0.577 = depth + 5.196.
    ''' </summary>
    Public Function CalculateOrificeBigHoleHeight(ByVal BigHoleRadius As Double, ByVal BigHoleDepth As Double, ByVal BigHoleAngle As Double, ByVal SmallHoleRadius As Double) As Object

        ' An angle of 0 returns the depth alone, which also avoids dividing by sin 0 = 0.
        If (BigHoleAngle = 0.0#) Then
            Return BigHoleDepth
        End If

        ' The absolute value keeps the correction positive even when the small hole is wider than
        ' the big one. The angle is converted to radians with a literal value of pi.
        CalculateOrificeBigHoleHeight = BigHoleDepth + Math.Abs(BigHoleRadius - SmallHoleRadius) _
                * Math.Cos((BigHoleAngle * 3.14159265358979) / 180) / Math.Sin((BigHoleAngle * 3.14159265358979) / 180)

    End Function

    ''' <summary>
    ''' Merges selectedCavityData into orificePlugCavity in place, in this order: step geometry from
    ''' the cavityData table, thread slots, the port table, fixed fields, the machining sequence,
    ''' and finally names and type. cavityData is indexed by (step, field) for steps 0 to 12, where
    ''' field 0 is the diameter, 1 the depth and 2 the angle. Depth, stepZeroDepth and stepindex
    ''' shift the plug's existing port depths and step references. Plugs whose type is neither CV
    ''' nor PORT return after the thread stage, and the plug always ends up typed CV otherwise.
    ''' </summary>
    Public Sub UpdateMergeOrificeCavityData(ByRef orificePlugCavity As Cavity, ByVal cavityData As Object, _
                                                ByVal Depth As Double, ByVal stepZeroDepth As Double, ByVal stepindex As Short)
        Dim cnt1 As Short


        Dim bIgnore As Boolean
        For cnt1 = 0 To 12

            ' A step is merged only when its diameter evaluates to non-zero. Its depth and angle
            ' are then copied when not empty, but the step-12 diameter is not copied, so the plug
            ' keeps its own.
            If evaluateCircleDia(cavityData(cnt1, 0)) <> 0.0# Then
                If cnt1 <> 12 Then
                    If cavityData(cnt1, 0) <> "" Then
                        orificePlugCavity.SetCircleDia(cnt1, CStr((cavityData(cnt1, 0))))
                    End If
                End If

                If cavityData(cnt1, 1) <> "" Then
                    orificePlugCavity.SetCircleDepth(cnt1, CStr(cavityData(cnt1, 1)))
                End If
                If cavityData(cnt1, 2) <> "" Then
                    orificePlugCavity.SetCircleAngle(cnt1, CStr(cavityData(cnt1, 2)))
                End If
            End If

        Next
        ' Copies the sun-cavity flag, LS depth and LS circle number from the selected cavity. A
        ' Nothing or empty source is stored as an empty string, so no earlier plug value survives.
        orificePlugCavity.IsSunCavity = selectedCavityData.IsSunCavity

        If selectedCavityData.LSDepth <> "" Then
            orificePlugCavity.MinLSDepth = selectedCavityData.LSDepth
        Else
            orificePlugCavity.MinLSDepth = ""
        End If

        If selectedCavityData.LSCircleNumber <> "" Then
            orificePlugCavity.LSCircleNumber = selectedCavityData.LSCircleNumber
        Else
            orificePlugCavity.LSCircleNumber = ""
        End If

        'Manifold1
        If selectedCavityData.ThreadSize = "" Then
            ' When the selected cavity has no thread, the plug's own thread step numbers are
            ' increased by stepindex unless they are 12. With ThreadCircle1 of 2 and stepindex 3,
            ' it becomes 5.
            If Trim(orificePlugCavity.ThreadCircle1) <> "" And Not orificePlugCavity.ThreadCircle1 Is Nothing Then
                If Not (CDbl(orificePlugCavity.ThreadCircle1) = 12) Then
                    orificePlugCavity.ThreadCircle1 = CStr(evaluateCircleDia((orificePlugCavity.ThreadCircle1)) + stepindex)
                End If
            End If
            If Trim(orificePlugCavity.ThreadCircle2) <> "" And Not orificePlugCavity.ThreadCircle2 Is Nothing Then
                If Not (CDbl(orificePlugCavity.ThreadCircle2) = 12) Then
                    orificePlugCavity.ThreadCircle2 = CStr(evaluateCircleDia((orificePlugCavity.ThreadCircle2)) + stepindex)
                End If
            End If
        Else
            ' A single selected thread goes into slot 1. If slot 1 is empty it is simply filled;
            ' otherwise the plug's slot-1 values move to slot 2 first. A selected thread circle of
            ' 12 is stored as stepindex - 1, so with stepindex 4 it becomes 3.
            If selectedCavityData.ThreadSize1 = "" Then
                'New Second manifold Entry

                If orificePlugCavity.ThreadSize1 Is Nothing Or orificePlugCavity.ThreadSize1 = "" Then
                    orificePlugCavity.ThreadSize1 = (selectedCavityData.ThreadSize)
                    orificePlugCavity.ThreadPitch1 = (selectedCavityData.ThreadPitch)
                    If CDbl(Trim(selectedCavityData.ThreadCircle)) = 12 Then
                        orificePlugCavity.ThreadCircle1 = stepindex - 1
                    Else
                        orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                    End If
                    orificePlugCavity.ThreadClass1 = (selectedCavityData.ThreadClass)
                Else
                    ' Size and pitch move to slot 2 before the ThreadCircle1 test. The circle and
                    ' class move only when ThreadCircle1 is filled, so an empty circle leaves the
                    ' old class in slot 1.
                    orificePlugCavity.ThreadSize2 = (orificePlugCavity.ThreadSize1)
                    orificePlugCavity.ThreadSize1 = (selectedCavityData.ThreadSize)
                    orificePlugCavity.ThreadPitch2 = (orificePlugCavity.ThreadPitch1)
                    orificePlugCavity.ThreadPitch1 = (selectedCavityData.ThreadPitch)

                    If Not orificePlugCavity.ThreadCircle1 Is Nothing And orificePlugCavity.ThreadCircle1 <> "" Then
                        If CDbl(orificePlugCavity.ThreadCircle1) <> 12 Then
                            ' The displaced slot-1 circle is shifted by stepindex, as in the
                            ' no-thread case; a circle of 12 moves across unchanged.
                            orificePlugCavity.ThreadCircle2 = stepindex + evaluateCircleDia(orificePlugCavity.ThreadCircle1)
                        Else
                            orificePlugCavity.ThreadCircle2 = orificePlugCavity.ThreadCircle1
                        End If

                        If CDbl(Trim(selectedCavityData.ThreadCircle)) = 12 Then
                            orificePlugCavity.ThreadCircle1 = stepindex - 1
                        Else
                            orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                        End If
                        orificePlugCavity.ThreadClass2 = (orificePlugCavity.ThreadClass1)
                        orificePlugCavity.ThreadClass1 = (selectedCavityData.ThreadClass)
                    End If
                End If
            Else
                ' When the selected cavity has two threads, both plug slots are overwritten from
                ' it, with circle 12 again mapped to stepindex - 1.
                orificePlugCavity.ThreadSize1 = (selectedCavityData.ThreadSize)
                orificePlugCavity.ThreadSize2 = (selectedCavityData.ThreadSize1)
                orificePlugCavity.ThreadPitch1 = (selectedCavityData.ThreadPitch)
                orificePlugCavity.ThreadPitch2 = (selectedCavityData.ThreadPitch1)


                If CDbl(Trim(selectedCavityData.ThreadCircle)) = 12 Then
                    orificePlugCavity.ThreadCircle1 = stepindex - 1
                Else
                    orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                End If
                If CDbl(Trim(selectedCavityData.ThreadCircle1)) = 12 Then
                    orificePlugCavity.ThreadCircle2 = stepindex - 1
                Else
                    orificePlugCavity.ThreadCircle2 = selectedCavityData.ThreadCircle1
                End If
                orificePlugCavity.ThreadClass1 = (selectedCavityData.ThreadClass)
                orificePlugCavity.ThreadClass2 = (selectedCavityData.ThreadClass1)
            End If
        End If


        Dim nPortCnt1 As Short
        Dim tCurrentDepth As Double
        Dim tCurrentDia As Double

        ' Update port infor
        'Get Max dia and assign following ports to other original port and dia as well as max dia
        nPortCnt1 = 1
        ' act on only if existing cavity is onvented cavity
        If UCaseN(orificePlugCavity.CavityType) = CAVITYTYPE_CV Then
            'if new cavity is port the do nothing if it is some other type of cavity process port matrix also
            Dim nCVCavPortNumber As Integer
            Dim bPrevCavNoPortsOfSameSize As Boolean
            ' no diff if any type otherws semantics differ
            '-----------------------------------------------------------
            ' change this logic for the cv case where if there are ports with two different dia as case 6 then
            ' if the stepped cavity has all pods of same size do the following else 
            ' then assff teh dia and port number to existing and add blank rows for the stepped cavity or density will 
            ' be second benefit       
            nCVCavPortNumber = orificePlugCavity.NumberOfPorts

            ' The flag is True when the selected cavity is CV and its first port has a diameter.
            ' In that case its ports are copied from port NumberOfPorts down toward port 1;
            ' otherwise the read position starts at 1 and moves up.
            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                If selectedCavityData.GetPortDiameter(1).Trim = "" Then
                    bPrevCavNoPortsOfSameSize = False
                Else
                    bPrevCavNoPortsOfSameSize = True
                End If

                If bPrevCavNoPortsOfSameSize Then
                    nPortCnt1 = selectedCavityData.NumberOfPorts
                End If
            Else
                bPrevCavNoPortsOfSameSize = False
            End If

            ' Plug rows 1 to 6 are visited in order. Empty rows receive ports from the selected
            ' cavity, and filled rows have their depth shifted by the merge depth.
            For cnt1 = 1 To 6
                If orificePlugCavity.GetPortDepth(cnt1) Is Nothing Or orificePlugCavity.GetPortDepth(cnt1) = "" Then

                    If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                        If nPortCnt1 >= 1 And nPortCnt1 <= 6 Then
                            If selectedCavityData.GetPortDepth(nPortCnt1) <> "" Then
                                If selectedCavityData.GetPortDiameter(nPortCnt1).Trim = "" Then
                                    ' A selected port with a depth but no diameter is stored with
                                    ' diameter Depth minus its depth and depth at the midpoint of
                                    ' the two. With Depth 20 and a port depth of 8, that gives
                                    ' diameter 12 at depth 14.
                                    tCurrentDepth = CDbl(selectedCavityData.GetPortDepth(nPortCnt1))
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(Depth - tCurrentDepth, 5)))
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round((tCurrentDepth + Depth) / 2, 5)))
                                    If selectedCavityData.GetPortConnectingCavity(nPortCnt1) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(cnt1, selectedCavityData.GetPortConnectingCavity(nPortCnt1))
                                    End If
                                Else
                                    ' A port with a diameter is copied, rounded to five decimals.
                                    ' Flow and connection type are copied only on this path, and
                                    ' any exception raised while copying them is caught and
                                    ' ignored so the merge continues.
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(CDbl(selectedCavityData.GetPortDepth(nPortCnt1)), 5)))
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(CDbl(selectedCavityData.GetPortDiameter(nPortCnt1)), 5)))
                                    If selectedCavityData.GetPortConnectingCavity(nPortCnt1) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(cnt1, selectedCavityData.GetPortConnectingCavity(nPortCnt1))
                                    End If
                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(nPortCnt1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(nPortCnt1))
                                    Catch ex As Exception
                                    End Try
                                End If
                                ' The read position moves down or up in the order chosen above.
                                ' Once it leaves the range 1 to 6, no further selected ports are
                                ' copied.
                                If bPrevCavNoPortsOfSameSize Then
                                    nPortCnt1 = nPortCnt1 - 1
                                Else
                                    nPortCnt1 = nPortCnt1 + 1
                                End If
                            End If
                        End If
                    Else
                        If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_PORT Then
                            ' A PORT cavity contributes one port, in the row just after the plug's
                            ' existing ports. Its diameter is Depth minus the insertion depth and
                            ' its depth is insertion + diameter / 2. With Depth 20 and insertion
                            ' 5, that is diameter 15 at depth 12.5.
                            If cnt1 = nCVCavPortNumber + 1 Then
                                Dim PortDia As Double
                                Dim PortDepth As Double
                                PortDia = (Math.Round(Depth - evaluateCircleDia(selectedCavityData.InsertionDepth), 5))
                                PortDepth = (Math.Round((evaluateCircleDia(selectedCavityData.InsertionDepth) + PortDia / 2), 5))
                                orificePlugCavity.SetPortDia(cnt1, CStr(PortDia))
                                orificePlugCavity.SetPortDepth(cnt1, CStr(PortDepth))
                                Try
                                    orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(1))
                                    orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(1))
                                Catch ex As Exception
                                End Try

                                'First dia is this
                            End If
                        Else
                            'IF the stepped cavity is dual hole type then it has two holes adjoin them there
                            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_DH Then
                                'Case of dual hole then second isto beentered for conventional cavity
                                If cnt1 = (orificePlugCavity.NumberOfPorts + 1) Then

                                    ' A DH cavity also adds one row after the plug's ports, with
                                    ' diameter Depth and depth Depth / 2. The loop then ends, so
                                    ' later rows are not visited.
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(Depth, 5)))
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(Depth / 2, 5)))


                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(1))
                                    Catch ex As Exception
                                    End Try
                                    Exit For
                                End If

                            End If
                        End If
                    End If
                Else
                    ' A filled plug row keeps its values, but its depth grows by Depth +
                    ' stepZeroDepth. Val reads the leading number of the text, so a depth of 10
                    ' with Depth 20 and stepZeroDepth 3 becomes 33. This sum is not rounded,
                    ' unlike the other port values.
                    orificePlugCavity.SetPortDepth(cnt1, CStr(evaluateCircleDia(CStr(Val(orificePlugCavity.GetPortDepth(cnt1)))) + Depth + stepZeroDepth))
                    ' necessary to add step depth also so did not change
                End If
            Next
            '----------------------------------------------------------------------


        ElseIf UCaseN(orificePlugCavity.CavityType) = CAVITYTYPE_PORT Then
            ' For a PORT plug, port 1 is placed at Depth + stepZeroDepth, plus the plug's
            ' insertion depth when it has one, and its diameter is then cleared. With Depth 20,
            ' stepZeroDepth 3 and insertion 5, that is 28.
            If (orificePlugCavity.InsertionDepth Is Nothing Or orificePlugCavity.InsertionDepth = "") Then
                orificePlugCavity.Port1Depth = CStr(Math.Round(Depth + stepZeroDepth, 5))
            Else
                orificePlugCavity.Port1Depth = CStr(Math.Round(Depth + stepZeroDepth + evaluateCircleDia(orificePlugCavity.InsertionDepth), 5))
            End If
            ' Dont update for the first entry
            orificePlugCavity.Port1Diameter = ""

            'Port Matrix Filling from second row
            Dim bPrevCavNoPortsOfSameSize As Boolean
            ' Uses the same copy-order rule as the CV branch, but plug rows are filled from row 2
            ' because row 1 was set just above.
            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                If selectedCavityData.GetPortDiameter(1).Trim = "".Trim Then
                    bPrevCavNoPortsOfSameSize = False
                Else
                    bPrevCavNoPortsOfSameSize = True
                End If

                If bPrevCavNoPortsOfSameSize Then
                    nPortCnt1 = selectedCavityData.NumberOfPorts
                End If
            Else
                bPrevCavNoPortsOfSameSize = False
            End If

            ' Rows 2 to 6 are checked with Trim, so a depth made only of spaces counts as empty
            ' and is overwritten.
            For cnt1 = 2 To 6
                If orificePlugCavity.GetPortDepth(cnt1) Is Nothing Or Trim(orificePlugCavity.GetPortDepth(cnt1)) = "" Then

                    If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                        If nPortCnt1 >= 1 And nPortCnt1 <= 6 Then
                            If selectedCavityData.GetPortDepth(nPortCnt1) <> "" Then
                                ' The diameter test here goes through EvaluateToDoubleT, so a
                                ' diameter that evaluates to 0 also takes the derived path. Flow
                                ' and connection type are copied on both paths.
                                If EvaluateToDoubleT(selectedCavityData.GetPortDiameter(nPortCnt1).Trim) = 0.0# Then
                                    ' Despite its name, tCurrentDia holds the selected port's
                                    ' depth, which gives diameter Depth minus that depth and the
                                    ' midpoint depth, as in the CV branch.
                                    tCurrentDia = CDbl(selectedCavityData.GetPortDepth(nPortCnt1))
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(Depth - tCurrentDia, 5)))
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round((tCurrentDia + Depth) / 2, 5)))
                                    If selectedCavityData.GetPortConnectingCavity(nPortCnt1) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(cnt1, selectedCavityData.GetPortConnectingCavity(nPortCnt1))
                                    End If
                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(nPortCnt1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(nPortCnt1))
                                    Catch ex As Exception
                                    End Try
                                Else

                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(evaluateCircleDia(selectedCavityData.GetPortDepth(nPortCnt1)), 5)))
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(evaluateCircleDia(selectedCavityData.GetPortDiameter(nPortCnt1)), 5)))
                                    If selectedCavityData.GetPortConnectingCavity(nPortCnt1) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(cnt1, selectedCavityData.GetPortConnectingCavity(nPortCnt1))
                                    End If

                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(nPortCnt1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(nPortCnt1))
                                    Catch ex As Exception
                                    End Try
                                End If
                                If bPrevCavNoPortsOfSameSize Then
                                    nPortCnt1 = nPortCnt1 - 1
                                Else
                                    nPortCnt1 = nPortCnt1 + 1
                                End If
                            End If
                        End If
                    Else
                        If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_PORT Then
                            ' A PORT cavity always lands in row 2, with depth (insertion + Depth)
                            ' / 2 and diameter Depth - insertion. For insertion 5 and Depth 20,
                            ' that is depth 12.5 and diameter 15, the same numbers as in the CV
                            ' branch.
                            If cnt1 = 2 Then
                                Dim PortDia As Double
                                Dim PortDepth As Double
                                PortDepth = (Math.Round((evaluateCircleDia(selectedCavityData.InsertionDepth) + Depth) / 2, 5))
                                PortDia = (Math.Round(Depth - evaluateCircleDia(selectedCavityData.InsertionDepth), 5))
                                orificePlugCavity.SetPortDepth(cnt1, CStr(PortDepth))
                                orificePlugCavity.SetPortDia(cnt1, CStr(PortDia))
                                Try
                                    orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(1))
                                    orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(1))
                                Catch ex As Exception
                                End Try

                            End If
                        Else
                            'IF the stepped cavity is dual hole type then it has two holes adjoin them there

                            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_DH Then
                                'Case of dual hole then second isto beentered for conventional cavity
                                If cnt1 = (orificePlugCavity.NumberOfPorts + 1) Then

                                    ' A DH cavity adds one row after the plug's ports, with
                                    ' diameter Depth and depth Depth / 2, and then stops the loop.
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(Depth, 5)))
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(Depth / 2, 5)))

                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(1))
                                    Catch ex As Exception
                                    End Try
                                    Exit For
                                End If

                            End If
                        End If
                    End If
                Else
                    ' Filled rows from row 2 onward are shifted by Depth only and rounded to five
                    ' decimals. stepZeroDepth was already added to port 1 above.
                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(evaluateCircleDia(orificePlugCavity.GetPortDepth(cnt1)) + Depth, 5)))
                End If
            Next
        Else
            ' Plugs of any other type leave here, so the reset fields, machining rows, names and
            ' type below are not changed for them.
            Exit Sub
        End If


        ' After a port merge these three plug fields are reset to the text 0.
        orificePlugCavity.PlugHeadHeight = "0"
        orificePlugCavity.InsertionDepth = "0"
        orificePlugCavity.MaxPressure = "0"


        ' nPortCnt1 is reused as the read position in the selected cavity's machining rows 1 to 7.
        ' It moves forward independently of the write row cnt1.
        nPortCnt1 = 1
        For cnt1 = 1 To 7

            ' A plug row counts as empty when its four fields, joined together, trim to nothing.
            If Trim((CStr(orificePlugCavity.GetMachineDepth(cnt1))) + (CStr(orificePlugCavity.GetMachineDia(cnt1))) + (CStr(orificePlugCavity.GetMachineOperation(cnt1))) + (CStr(orificePlugCavity.GetMachineTool(cnt1)))) = "" Then
                ' add entries till available
                bIgnore = True
                ' Skips empty rows of the selected cavity until one with any field set is found.
                ' If none remain, nPortCnt1 reaches 8 and nothing is copied into this plug row.
                Do While nPortCnt1 < 8 And bIgnore
                    If Trim(CStr(selectedCavityData.GetMachineDia(nPortCnt1))) <> "" Or _
                         (Trim(CStr(selectedCavityData.GetMachineDepth(nPortCnt1))) <> "") Or _
                            (Trim(CStr(selectedCavityData.GetMachineTool(nPortCnt1))) <> "") Or _
                                (Trim(CStr(selectedCavityData.GetMachineOperation(nPortCnt1))) <> "") Then
                        bIgnore = False
                    Else
                        nPortCnt1 = nPortCnt1 + 1
                    End If
                Loop

                ' Only a real source row is copied, so trailing empty plug rows stay empty once
                ' the selected cavity runs out of rows.
                If nPortCnt1 < 8 Then
                    'assign to number
                    'if it is a step then change stepindex adding stepindex to number
                    'see first char should be not only $ but also "-" sign
                    'we have to evaluate the expression ,but support not more than 4 number and three arithmatic operator
                    If Left(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), 1) = "$" Then

                        ' A value starting with $ is split into its first five characters and a
                        ' tail that evaluateCircleDia reads as a step number. A tail of 12 is
                        ' replaced by stepindex - 1, so with stepindex 4 the prefix is kept and
                        ' the tail becomes 3.
                        If (evaluateCircleDia(Right(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), Len(CStr(selectedCavityData.GetMachineDia(nPortCnt1))) - 5)) = 12.0#) Then
                            orificePlugCavity.SetMachineDia(cnt1, Left(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), 5) _
                                                                   & CStr(stepindex - 1))
                        Else
                            ' When the selected cavity is DH with no step-12 diameter and the tail
                            ' reads as 0, the tail becomes 1. Every other $ value is copied as is.
                            If selectedCavityData.GetCircleDia(12) = "" And _
                               evaluateCircleDia(Right(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), Len(CStr(selectedCavityData.GetMachineDia(nPortCnt1))) - 5)) = 0.0# And _
                               selectedCavityData.CavityType.ToUpperInvariant() = CAVITYTYPE_DH Then
                                orificePlugCavity.SetMachineDia(cnt1, Left(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), 5) & "1")
                            Else
                                orificePlugCavity.SetMachineDia(cnt1, selectedCavityData.GetMachineDia(nPortCnt1))
                            End If
                        End If

                    Else
                        orificePlugCavity.SetMachineDia(cnt1, selectedCavityData.GetMachineDia(nPortCnt1))
                    End If

                    ' Depth formulas follow the same tail rules as the diameter formulas above.
                    If Left(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), 1) = "$" Then

                        If (evaluateCircleDia(Right(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), Len(CStr(selectedCavityData.GetMachineDepth(nPortCnt1))) - 5)) = 12.0#) Then
                            orificePlugCavity.SetMachineDepth(cnt1, Left(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), 5) _
                                                                   & CStr(stepindex - 1))
                        Else
                            If selectedCavityData.GetCircleDia(12) = "" And _
                               evaluateCircleDia(Right(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), Len(CStr(selectedCavityData.GetMachineDepth(nPortCnt1))) - 5)) = 0.0# And _
                               selectedCavityData.CavityType.ToUpperInvariant() = CAVITYTYPE_DH Then
                                orificePlugCavity.SetMachineDepth(cnt1, Left(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), 5) & "1")
                            Else
                                orificePlugCavity.SetMachineDepth(cnt1, selectedCavityData.GetMachineDepth(nPortCnt1))
                            End If
                        End If
                    Else
                        orificePlugCavity.SetMachineDepth(cnt1, selectedCavityData.GetMachineDepth(nPortCnt1))
                    End If

                    ' Operation and tool text are copied without any rewriting.
                    orificePlugCavity.SetMachineOperation(cnt1, selectedCavityData.GetMachineOperation(nPortCnt1))
                    orificePlugCavity.SetMachineTool(cnt1, selectedCavityData.GetMachineTool(nPortCnt1))
                End If
                ' Moves past the row just used, so each selected row is copied at most once.
                nPortCnt1 = nPortCnt1 + 1
            Else

                'Modify if it is a step and if it stepped in cavity is not small nor dual , i.e. like conventionals , present case modifies GETFORMULA implement it.
                If Left(CStr(orificePlugCavity.GetMachineDia(cnt1)), 1) = "$" Then
                    ' Evaluate the expression and if it is zero then stepindex otherwise evaluate it add with step index an set it.
                    ' Also if it is a small nor dual
                    If (evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDia(cnt1)), Len(CStr(orificePlugCavity.GetMachineDia(cnt1))) - 5)) = 0.0#) Then
                        ' In a filled plug row, a $ formula whose tail reads 0 takes stepindex as
                        ' its tail. A tail other than 12 has stepindex added to it: tail 2 with
                        ' stepindex 3 becomes 5. A tail of 12 is left unchanged.
                        orificePlugCavity.SetMachineDia(cnt1, Left(CStr(orificePlugCavity.GetMachineDia(cnt1)), 5) & CStr(stepindex))
                    Else
                        'If it is a small nor dual
                        If (evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDia(cnt1)), Len(CStr(orificePlugCavity.GetMachineDia(cnt1))) - 5)) <> 12.0#) Then
                            orificePlugCavity.SetMachineDia(cnt1, Left(CStr(orificePlugCavity.GetMachineDia(cnt1)), 5) & _
                                                               CStr(stepindex + evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDia(cnt1)), _
                                                                                                    Len(CStr(orificePlugCavity.GetMachineDia(cnt1))) - 5))))
                        End If
                    End If
                End If

                If Left(CStr(orificePlugCavity.GetMachineDepth(cnt1)), 1) = "$" Then
                    ' Evaluate the expression and if it is zero then stepindex otherwise evaluate it add with step index an set it.
                    ' Also if it is a small nor dual
                    If (evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDepth(cnt1)), Len(CStr(orificePlugCavity.GetMachineDepth(cnt1))) - 5)) = 0.0#) Then
                        ' Machining depth formulas in filled plug rows are rewritten with the same
                        ' tail rules as the diameters.
                        orificePlugCavity.SetMachineDepth(cnt1, Left(CStr(orificePlugCavity.GetMachineDepth(cnt1)), 5) & CStr(stepindex))
                    Else
                        'If it is a small nor dual
                        If (evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDepth(cnt1)), Len(CStr(orificePlugCavity.GetMachineDepth(cnt1))) - 5)) <> 12.0#) Then
                            orificePlugCavity.SetMachineDepth(cnt1, Left(CStr(orificePlugCavity.GetMachineDepth(cnt1)), 5) & _
                                                               CStr(stepindex + evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDepth(cnt1)), _
                                                                                                    Len(CStr(orificePlugCavity.GetMachineDepth(cnt1))) - 5))))
                        End If
                    End If
                End If
            End If


        Next
        ' The footprint flag, plug port, application name and dimensioning flag come from the
        ' selected cavity.
        orificePlugCavity.IsFootPrint = selectedCavityData.IsFootPrint
        orificePlugCavity.PlugPort = selectedCavityData.PlugPort
        orificePlugCavity.PortApplicationName = selectedCavityData.PortApplicationName
        orificePlugCavity.IsDimensionedFromThisCav = selectedCavityData.IsDimensionedFromThisCav
        If Not selectedCavityData.IsFootPrint Then
            ' For a non-footprint cavity, the name becomes the selected name, a hyphen and the
            ' plug's name. When the plug has no name, Orifice is appended with no hyphen. So A and
            ' B give A-B, and A with a blank plug name gives AOrifice. A footprint cavity takes
            ' the selected names unchanged.
            orificePlugCavity.CavityName = selectedCavityData.CavityName & IIf(Trim(orificePlugCavity.CavityName) <> "", _
                                                                        "-" & orificePlugCavity.CavityName, "Orifice")
            orificePlugCavity.FootPrintOEMName = selectedCavityData.FootPrintOEMName & IIf(Trim(orificePlugCavity.FootPrintOEMName) <> "", _
                                                                        "-" & orificePlugCavity.FootPrintOEMName, "Orifice")
        Else
            orificePlugCavity.CavityName = selectedCavityData.CavityName
            orificePlugCavity.FootPrintOEMName = selectedCavityData.FootPrintOEMName
        End If
        'Modification
        orificePlugCavity.CavityType = CAVITYTYPE_CV
        ' This overwrites the application name copied a few lines above, so it ends as CV.
        orificePlugCavity.PortApplicationName = CAVITYTYPE_CV
        orificePlugCavity.ComponentID = selectedCavityData.ComponentID
    End Sub


    ''' <summary>
    ''' Performs the same step, thread and port merge as UpdateMergeOrificeCavityData, with these
    ''' differences. A selected port counts only when its depth evaluates above 0, not merely when
    ''' it is non-empty. The PORT-plug diameter test uses evaluateCircleDia. A $ machining tail of 0
    ''' becomes 1 whenever the selected cavity has no step-12 diameter, whatever its type. It stops
    ''' after copying the four flags, so the plug's names, CavityType and ComponentID are left as
    ''' they were.
    ''' </summary>
    Public Sub UpdateMergeOrificeCavityDataV1(ByRef orificePlugCavity As Cavity, ByVal cavityData As Object, _
                                                ByVal Depth As Double, ByVal stepZeroDepth As Double, ByVal stepindex As Short)
        Dim cnt1 As Short

        Dim bIgnore As Boolean
        For cnt1 = 0 To 12

            ' Only steps whose diameter evaluates non-zero are merged, and the step-12 diameter
            ' stays the plug's own.
            If evaluateCircleDia(cavityData(cnt1, 0)) <> 0.0# Then
                If cnt1 <> 12 Then
                    If cavityData(cnt1, 0) <> "" Then
                        orificePlugCavity.SetCircleDia(cnt1, CStr((cavityData(cnt1, 0))))
                    End If
                End If

                If cavityData(cnt1, 1) <> "" Then
                    orificePlugCavity.SetCircleDepth(cnt1, CStr(cavityData(cnt1, 1)))
                End If
                If cavityData(cnt1, 2) <> "" Then
                    orificePlugCavity.SetCircleAngle(cnt1, CStr(cavityData(cnt1, 2)))
                End If
            End If

        Next
        ' The sun-cavity and LS fields are copied exactly as in the merge above, with empty or
        ' Nothing stored as an empty string.
        orificePlugCavity.IsSunCavity = selectedCavityData.IsSunCavity

        If selectedCavityData.LSDepth <> "" Then
            orificePlugCavity.MinLSDepth = selectedCavityData.LSDepth
        Else
            orificePlugCavity.MinLSDepth = ""
        End If

        If selectedCavityData.LSCircleNumber <> "" Then
            orificePlugCavity.LSCircleNumber = selectedCavityData.LSCircleNumber
        Else
            orificePlugCavity.LSCircleNumber = ""
        End If

        'Manifold1
        If selectedCavityData.ThreadSize = "" Then
            ' When no thread comes from the selected cavity, the plug's thread circles other than
            ' 12 are increased by stepindex.
            If Trim(orificePlugCavity.ThreadCircle1) <> "" And Not orificePlugCavity.ThreadCircle1 Is Nothing Then
                If Not (CDbl(orificePlugCavity.ThreadCircle1) = 12) Then
                    orificePlugCavity.ThreadCircle1 = CStr(evaluateCircleDia((orificePlugCavity.ThreadCircle1)) + stepindex)
                End If
            End If
            If Trim(orificePlugCavity.ThreadCircle2) <> "" And Not orificePlugCavity.ThreadCircle2 Is Nothing Then
                If Not (CDbl(orificePlugCavity.ThreadCircle2) = 12) Then
                    orificePlugCavity.ThreadCircle2 = CStr(evaluateCircleDia((orificePlugCavity.ThreadCircle2)) + stepindex)
                End If
            End If
        Else
            ' A single selected thread fills slot 1, pushing the plug's slot 1 into slot 2 when it
            ' is taken. A source circle of 12 becomes stepindex - 1.
            If selectedCavityData.ThreadSize1 = "" Then
                'New Second manifold Entry

                If orificePlugCavity.ThreadSize1 Is Nothing Or orificePlugCavity.ThreadSize1 = "" Then
                    orificePlugCavity.ThreadSize1 = (selectedCavityData.ThreadSize)
                    orificePlugCavity.ThreadPitch1 = (selectedCavityData.ThreadPitch)
                    If CDbl(Trim(selectedCavityData.ThreadCircle)) = 12 Then
                        orificePlugCavity.ThreadCircle1 = stepindex - 1
                    Else
                        orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                    End If
                    orificePlugCavity.ThreadClass1 = (selectedCavityData.ThreadClass)
                Else
                    orificePlugCavity.ThreadSize2 = (orificePlugCavity.ThreadSize1)
                    orificePlugCavity.ThreadSize1 = (selectedCavityData.ThreadSize)
                    orificePlugCavity.ThreadPitch2 = (orificePlugCavity.ThreadPitch1)
                    orificePlugCavity.ThreadPitch1 = (selectedCavityData.ThreadPitch)

                    If Not orificePlugCavity.ThreadCircle1 Is Nothing And orificePlugCavity.ThreadCircle1 <> "" Then
                        If CDbl(orificePlugCavity.ThreadCircle1) <> 12 Then
                            orificePlugCavity.ThreadCircle2 = stepindex + evaluateCircleDia(orificePlugCavity.ThreadCircle1)
                        Else
                            orificePlugCavity.ThreadCircle2 = orificePlugCavity.ThreadCircle1
                        End If

                        If CDbl(Trim(selectedCavityData.ThreadCircle)) = 12 Then
                            orificePlugCavity.ThreadCircle1 = stepindex - 1
                        Else
                            orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                        End If
                        orificePlugCavity.ThreadClass2 = (orificePlugCavity.ThreadClass1)
                        orificePlugCavity.ThreadClass1 = (selectedCavityData.ThreadClass)
                    End If
                End If
            Else
                orificePlugCavity.ThreadSize1 = (selectedCavityData.ThreadSize)
                orificePlugCavity.ThreadSize2 = (selectedCavityData.ThreadSize1)
                orificePlugCavity.ThreadPitch1 = (selectedCavityData.ThreadPitch)
                orificePlugCavity.ThreadPitch2 = (selectedCavityData.ThreadPitch1)


                If CDbl(Trim(selectedCavityData.ThreadCircle)) = 12 Then
                    orificePlugCavity.ThreadCircle1 = stepindex - 1
                Else
                    orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                End If
                If CDbl(Trim(selectedCavityData.ThreadCircle1)) = 12 Then
                    orificePlugCavity.ThreadCircle2 = stepindex - 1
                Else
                    orificePlugCavity.ThreadCircle2 = selectedCavityData.ThreadCircle1
                End If
                orificePlugCavity.ThreadClass1 = (selectedCavityData.ThreadClass)
                orificePlugCavity.ThreadClass2 = (selectedCavityData.ThreadClass1)
            End If
        End If


        Dim nPortCnt1 As Short
        Dim tCurrentDepth As Double
        Dim tCurrentDia As Double

        ' Update port infor
        'Get Max dia and assign following ports to other original port and dia as well as max dia
        nPortCnt1 = 1
        ' act on only if existing cavity is onvented cavity
        If UCaseN(orificePlugCavity.CavityType) = CAVITYTYPE_CV Then
            'if new cavity is port the do nothing if it is some other type of cavity process port matrix also
            Dim nCVCavPortNumber As Integer
            Dim bPrevCavNoPortsOfSameSize As Boolean
            ' no diff if any type otherws semantics differ
            '-----------------------------------------------------------
            ' change this logic for the cv case where if there are ports with two different dia as case 6 then
            ' if the stepped cavity has all pods of same size do the following else 
            ' then assff teh dia and port number to existing and add blank rows for the stepped cavity or density will 
            ' be second benefit       
            nCVCavPortNumber = orificePlugCavity.NumberOfPorts

            ' The copy order depends on whether the selected CV cavity's first port has a
            ' diameter: from the last port down when it does, from port 1 up when it does not.
            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                If selectedCavityData.GetPortDiameter(1).Trim = "" Then
                    bPrevCavNoPortsOfSameSize = False
                Else
                    bPrevCavNoPortsOfSameSize = True
                End If

                If bPrevCavNoPortsOfSameSize Then
                    nPortCnt1 = selectedCavityData.NumberOfPorts
                End If
            Else
                bPrevCavNoPortsOfSameSize = False
            End If

            ' Empty plug rows 1 to 6 take selected ports, and filled rows have Depth +
            ' stepZeroDepth added to their depth.
            For cnt1 = 1 To 6
                If orificePlugCavity.GetPortDepth(cnt1) Is Nothing Or orificePlugCavity.GetPortDepth(cnt1) = "" Then

                    If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                        If nPortCnt1 >= 1 And nPortCnt1 <= 6 Then
                            ' The depth must evaluate above 0, so a depth of 0 or unreadable text
                            ' is skipped. The read position does not move on for such a port.
                            If evaluateCircleDia(selectedCavityData.GetPortDepth(nPortCnt1)) > 0.0# Then
                                If selectedCavityData.GetPortDiameter(nPortCnt1).Trim = "" Then
                                    ' With Depth 20 and a port depth of 8, the stored diameter is
                                    ' 12 and the stored depth 14.
                                    tCurrentDepth = evaluateCircleDia(selectedCavityData.GetPortDepth(nPortCnt1))
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(Depth - tCurrentDepth, 5)))
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round((tCurrentDepth + Depth) / 2, 5)))
                                    If selectedCavityData.GetPortConnectingCavity(nPortCnt1) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(cnt1, selectedCavityData.GetPortConnectingCavity(nPortCnt1))
                                    End If
                                Else
                                    ' Depth and diameter are converted with CDbl here, so they
                                    ' must be plain numbers rather than fractions.
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(CDbl(selectedCavityData.GetPortDepth(nPortCnt1)), 5)))
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(CDbl(selectedCavityData.GetPortDiameter(nPortCnt1)), 5)))
                                    If selectedCavityData.GetPortConnectingCavity(nPortCnt1) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(cnt1, selectedCavityData.GetPortConnectingCavity(nPortCnt1))
                                    End If
                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(nPortCnt1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(nPortCnt1))
                                    Catch ex As Exception
                                    End Try
                                End If
                                If bPrevCavNoPortsOfSameSize Then
                                    nPortCnt1 = nPortCnt1 - 1
                                Else
                                    nPortCnt1 = nPortCnt1 + 1
                                End If
                            End If
                        End If
                    Else
                        If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_PORT Then
                            If cnt1 = nCVCavPortNumber + 1 Then
                                Dim PortDia As Double
                                Dim PortDepth As Double
                                PortDia = (Math.Round(Depth - evaluateCircleDia(selectedCavityData.InsertionDepth), 5))
                                PortDepth = (Math.Round((evaluateCircleDia(selectedCavityData.InsertionDepth) + PortDia / 2), 5))
                                orificePlugCavity.SetPortDia(cnt1, CStr(PortDia))
                                orificePlugCavity.SetPortDepth(cnt1, CStr(PortDepth))
                                Try
                                    orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(1))
                                    orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(1))
                                Catch ex As Exception
                                End Try

                                'First dia is this
                            End If
                        Else
                            'IF the stepped cavity is dual hole type then it has two holes adjoin them there
                            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_DH Then
                                'Case of dual hole then second isto beentered for conventional cavity
                                If cnt1 = (orificePlugCavity.NumberOfPorts + 1) Then

                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(Depth, 5)))
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(Depth / 2, 5)))


                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(1))
                                    Catch ex As Exception
                                    End Try
                                    Exit For
                                End If

                            End If
                        End If
                    End If
                Else
                    ' The filled-row shift is the same as in the other merge: a depth of 10 with
                    ' Depth 20 and stepZeroDepth 3 becomes 33.
                    orificePlugCavity.SetPortDepth(cnt1, CStr(evaluateCircleDia(CStr(Val(orificePlugCavity.GetPortDepth(cnt1)))) + Depth + stepZeroDepth))
                    ' necessary to add step depth also so did not change
                End If
            Next
            '----------------------------------------------------------------------


        ElseIf UCaseN(orificePlugCavity.CavityType) = CAVITYTYPE_PORT Then
            ' Port 1 of a PORT plug goes to Depth + stepZeroDepth, plus any insertion depth, and
            ' its diameter is then cleared.
            If (orificePlugCavity.InsertionDepth Is Nothing Or orificePlugCavity.InsertionDepth = "") Then
                orificePlugCavity.Port1Depth = CStr(Math.Round(Depth + stepZeroDepth, 5))
            Else
                orificePlugCavity.Port1Depth = CStr(Math.Round(Depth + stepZeroDepth + evaluateCircleDia(orificePlugCavity.InsertionDepth), 5))
            End If
            ' Dont update for the first entry
            orificePlugCavity.Port1Diameter = ""

            'Port Matrix Filling from second row
            Dim bPrevCavNoPortsOfSameSize As Boolean
            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                ' Evaluates the first diameter, so text that reads as 0 counts as no diameter and
                ' the ports are copied from port 1 upward.
                If evaluateCircleDia(selectedCavityData.GetPortDiameter(1).Trim) = 0.0# Then
                    bPrevCavNoPortsOfSameSize = False
                Else
                    bPrevCavNoPortsOfSameSize = True
                End If

                If bPrevCavNoPortsOfSameSize Then
                    nPortCnt1 = selectedCavityData.NumberOfPorts
                End If
            Else
                bPrevCavNoPortsOfSameSize = False
            End If

            ' Rows 2 to 6 are filled or shifted, since row 1 was set just above.
            For cnt1 = 2 To 6
                If orificePlugCavity.GetPortDepth(cnt1) Is Nothing Or Trim(orificePlugCavity.GetPortDepth(cnt1)) = "" Then

                    If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                        If nPortCnt1 >= 1 And nPortCnt1 <= 6 Then
                            ' Both the depth and the diameter go through evaluateCircleDia, so
                            ' fraction text is read before the tests.
                            If evaluateCircleDia(selectedCavityData.GetPortDepth(nPortCnt1)) > 0.0# Then
                                If evaluateCircleDia(selectedCavityData.GetPortDiameter(nPortCnt1).Trim) = 0.0# Then
                                    ' The derived diameter is Depth minus the selected port's
                                    ' depth, and the depth is their midpoint. CDbl needs
                                    ' plain-number text here.
                                    tCurrentDia = CDbl(selectedCavityData.GetPortDepth(nPortCnt1))
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(Depth - tCurrentDia, 5)))
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round((tCurrentDia + Depth) / 2, 5)))
                                    If selectedCavityData.GetPortConnectingCavity(nPortCnt1) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(cnt1, selectedCavityData.GetPortConnectingCavity(nPortCnt1))
                                    End If
                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(nPortCnt1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(nPortCnt1))
                                    Catch ex As Exception
                                    End Try
                                Else

                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(evaluateCircleDia(selectedCavityData.GetPortDepth(nPortCnt1)), 5)))
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(evaluateCircleDia(selectedCavityData.GetPortDiameter(nPortCnt1)), 5)))
                                    If selectedCavityData.GetPortConnectingCavity(nPortCnt1) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(cnt1, selectedCavityData.GetPortConnectingCavity(nPortCnt1))
                                    End If

                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(nPortCnt1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(nPortCnt1))
                                    Catch ex As Exception
                                    End Try
                                End If
                                If bPrevCavNoPortsOfSameSize Then
                                    nPortCnt1 = nPortCnt1 - 1
                                Else
                                    nPortCnt1 = nPortCnt1 + 1
                                End If
                            End If
                        End If
                    Else
                        If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_PORT Then
                            ' Row 2 always receives a PORT cavity's port: depth (insertion +
                            ' Depth) / 2 and diameter Depth - insertion.
                            If cnt1 = 2 Then
                                Dim PortDia As Double
                                Dim PortDepth As Double
                                PortDepth = (Math.Round((evaluateCircleDia(selectedCavityData.InsertionDepth) + Depth) / 2, 5))
                                PortDia = (Math.Round(Depth - evaluateCircleDia(selectedCavityData.InsertionDepth), 5))
                                orificePlugCavity.SetPortDepth(cnt1, CStr(PortDepth))
                                orificePlugCavity.SetPortDia(cnt1, CStr(PortDia))
                                Try
                                    orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(1))
                                    orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(1))
                                Catch ex As Exception
                                End Try

                            End If
                        Else
                            'IF the stepped cavity is dual hole type then it has two holes adjoin them there

                            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_DH Then
                                'Case of dual hole then second isto beentered for conventional cavity
                                If cnt1 = (orificePlugCavity.NumberOfPorts + 1) Then

                                    ' A DH cavity adds one row after the existing ports, with
                                    ' diameter Depth and depth Depth / 2, then leaves the loop.
                                    orificePlugCavity.SetPortDia(cnt1, CStr(Math.Round(Depth, 5)))
                                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(Depth / 2, 5)))

                                    Try
                                        orificePlugCavity.SetPortFlow(cnt1, selectedCavityData.GetPortFlow(1))
                                        orificePlugCavity.SetPortConnectionType(cnt1, selectedCavityData.GetPortType(1))
                                    Catch ex As Exception
                                    End Try
                                    Exit For
                                End If

                            End If
                        End If
                    End If
                Else
                    ' Filled rows from row 2 onward are shifted by Depth alone and rounded to five
                    ' decimals.
                    orificePlugCavity.SetPortDepth(cnt1, CStr(Math.Round(evaluateCircleDia(orificePlugCavity.GetPortDepth(cnt1)) + Depth, 5)))
                End If
            Next
        Else
            ' Plugs that are neither CV nor PORT return here without resets, machining changes or
            ' flag copies.
            Exit Sub
        End If


        ' These plug fields are reset to the text 0 once the ports are merged.
        orificePlugCavity.PlugHeadHeight = "0"
        orificePlugCavity.InsertionDepth = "0"
        orificePlugCavity.MaxPressure = "0"


        ' The read position in the selected cavity's machining rows restarts at 1 and advances on
        ' its own.
        nPortCnt1 = 1
        For cnt1 = 1 To 7

            If Trim((CStr(orificePlugCavity.GetMachineDepth(cnt1))) + (CStr(orificePlugCavity.GetMachineDia(cnt1))) + (CStr(orificePlugCavity.GetMachineOperation(cnt1))) + (CStr(orificePlugCavity.GetMachineTool(cnt1)))) = "" Then
                ' add entries till available
                bIgnore = True
                ' Skips empty selected rows. Reaching 8 means no source row is left for this plug
                ' row.
                Do While nPortCnt1 < 8 And bIgnore
                    If Trim(CStr(selectedCavityData.GetMachineDia(nPortCnt1))) <> "" Or _
                         (Trim(CStr(selectedCavityData.GetMachineDepth(nPortCnt1))) <> "") Or _
                            (Trim(CStr(selectedCavityData.GetMachineTool(nPortCnt1))) <> "") Or _
                                (Trim(CStr(selectedCavityData.GetMachineOperation(nPortCnt1))) <> "") Then
                        bIgnore = False
                    Else
                        nPortCnt1 = nPortCnt1 + 1
                    End If
                Loop

                ' A plug row is written only when a source row was found; otherwise it stays
                ' empty.
                If nPortCnt1 < 8 Then
                    'assign to number
                    'if it is a step then change stepindex adding stepindex to number
                    'see first char should be not only $ but also "-" sign
                    'we have to evaluate the expression ,but support not more than 4 number and three arithmatic operator
                    If Left(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), 1) = "$" Then

                        ' A $ tail of 12 is rewritten as stepindex - 1, keeping the first five
                        ' characters.
                        If (evaluateCircleDia(Right(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), Len(CStr(selectedCavityData.GetMachineDia(nPortCnt1))) - 5)) = 12.0#) Then
                            orificePlugCavity.SetMachineDia(cnt1, Left(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), 5) _
                                                                   & CStr(stepindex - 1))
                        Else
                            ' A tail reading 0 becomes 1 when the selected cavity has no step-12
                            ' diameter, for any cavity type.
                            If selectedCavityData.GetCircleDia(12) = "" And _
                               evaluateCircleDia(Right(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), Len(CStr(selectedCavityData.GetMachineDia(nPortCnt1))) - 5)) = 0.0# Then
                                orificePlugCavity.SetMachineDia(cnt1, Left(CStr(selectedCavityData.GetMachineDia(nPortCnt1)), 5) & "1")
                            Else
                                orificePlugCavity.SetMachineDia(cnt1, selectedCavityData.GetMachineDia(nPortCnt1))
                            End If
                        End If

                    Else
                        orificePlugCavity.SetMachineDia(cnt1, selectedCavityData.GetMachineDia(nPortCnt1))
                    End If

                    If Left(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), 1) = "$" Then

                        ' The $ depth formulas use the same tail rules as the diameter formulas
                        ' just above.
                        If (evaluateCircleDia(Right(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), Len(CStr(selectedCavityData.GetMachineDepth(nPortCnt1))) - 5)) = 12.0#) Then
                            orificePlugCavity.SetMachineDepth(cnt1, Left(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), 5) _
                                                                   & CStr(stepindex - 1))
                        Else
                            If selectedCavityData.GetCircleDia(12) = "" And _
                               evaluateCircleDia(Right(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), Len(CStr(selectedCavityData.GetMachineDepth(nPortCnt1))) - 5)) = 0.0# Then
                                orificePlugCavity.SetMachineDepth(cnt1, Left(CStr(selectedCavityData.GetMachineDepth(nPortCnt1)), 5) & "1")
                            Else
                                orificePlugCavity.SetMachineDepth(cnt1, selectedCavityData.GetMachineDepth(nPortCnt1))
                            End If
                        End If
                    Else
                        orificePlugCavity.SetMachineDepth(cnt1, selectedCavityData.GetMachineDepth(nPortCnt1))
                    End If

                    ' Operation and tool are copied as plain text.
                    orificePlugCavity.SetMachineOperation(cnt1, selectedCavityData.GetMachineOperation(nPortCnt1))
                    orificePlugCavity.SetMachineTool(cnt1, selectedCavityData.GetMachineTool(nPortCnt1))
                End If
                ' Moves past the source row just used, so no selected row is copied twice.
                nPortCnt1 = nPortCnt1 + 1
            Else

                'Modify if it is a step and if it stepped in cavity is not small nor dual , i.e. like conventionals , present case modifies GETFORMULA implement it.
                If Left(CStr(orificePlugCavity.GetMachineDia(cnt1)), 1) = "$" Then
                    ' Evaluate the expression and if it is zero then stepindex otherwise evaluate it add with step index an set it.
                    ' Also if it is a small nor dual
                    If (evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDia(cnt1)), Len(CStr(orificePlugCavity.GetMachineDia(cnt1))) - 5)) = 0.0#) Then
                        ' In filled rows, a $ tail of 0 becomes stepindex, and other tails except
                        ' 12 have stepindex added.
                        orificePlugCavity.SetMachineDia(cnt1, Left(CStr(orificePlugCavity.GetMachineDia(cnt1)), 5) & CStr(stepindex))
                    Else
                        'If it is a small nor dual
                        If (evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDia(cnt1)), Len(CStr(orificePlugCavity.GetMachineDia(cnt1))) - 5)) <> 12.0#) Then
                            orificePlugCavity.SetMachineDia(cnt1, Left(CStr(orificePlugCavity.GetMachineDia(cnt1)), 5) & _
                                                               CStr(stepindex + evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDia(cnt1)), _
                                                                                                    Len(CStr(orificePlugCavity.GetMachineDia(cnt1))) - 5))))
                        End If
                    End If
                End If

                If Left(CStr(orificePlugCavity.GetMachineDepth(cnt1)), 1) = "$" Then
                    ' Evaluate the expression and if it is zero then stepindex otherwise evaluate it add with step index an set it.
                    ' Also if it is a small nor dual
                    If (evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDepth(cnt1)), Len(CStr(orificePlugCavity.GetMachineDepth(cnt1))) - 5)) = 0.0#) Then
                        ' Depth formulas in filled rows are rewritten the same way as the diameter
                        ' formulas.
                        orificePlugCavity.SetMachineDepth(cnt1, Left(CStr(orificePlugCavity.GetMachineDepth(cnt1)), 5) & CStr(stepindex))
                    Else
                        'If it is a small nor dual
                        If (evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDepth(cnt1)), Len(CStr(orificePlugCavity.GetMachineDepth(cnt1))) - 5)) <> 12.0#) Then
                            orificePlugCavity.SetMachineDepth(cnt1, Left(CStr(orificePlugCavity.GetMachineDepth(cnt1)), 5) & _
                                                               CStr(stepindex + evaluateCircleDia(Right(CStr(orificePlugCavity.GetMachineDepth(cnt1)), _
                                                                                                    Len(CStr(orificePlugCavity.GetMachineDepth(cnt1))) - 5))))
                        End If
                    End If
                End If
            End If


        Next
        ' Only these four flags are copied at the end. The names, type and component ID stay as
        ' the plug had them.
        orificePlugCavity.IsFootPrint = selectedCavityData.IsFootPrint
        orificePlugCavity.PlugPort = selectedCavityData.PlugPort
        orificePlugCavity.PortApplicationName = selectedCavityData.PortApplicationName
        orificePlugCavity.IsDimensionedFromThisCav = selectedCavityData.IsDimensionedFromThisCav

    End Sub

    ''' <summary>
    ''' Adds depthValue to the step-12 depth and rounds to mdlFunctions.nDecimalDepth decimals. A
    ''' blank step-12 depth is left blank. For example, 10.25 plus 1.5 is stored as 11.75.
    ''' </summary>
    Public Sub UpdateLastStepDepth(ByRef orificePlugCavity As Cavity, ByVal depthValue As Double)
        If Trim(orificePlugCavity.Circle12Depth) <> "" Then
            orificePlugCavity.Circle12Depth = CStr(Math.Round(CDbl(orificePlugCavity.Circle12Depth) + depthValue, mdlFunctions.nDecimalDepth))
        End If
    End Sub

    ''' <summary>
    ''' Works like UpdateLastStepDepth, but falls back to step 0 when step 12 has no depth, so a
    ''' single-step hole still receives the adjustment.
    ''' </summary>
    Public Sub UpdateLastStepDepthOffsetHole(ByRef offsetHoleCavity As Cavity, ByVal depthValue As Double)
        If (offsetHoleCavity.Circle12Depth.Trim <> "") Then
            offsetHoleCavity.Circle12Depth = CStr(Math.Round(CDbl(offsetHoleCavity.Circle12Depth) + depthValue, mdlFunctions.nDecimalDepth))
        ElseIf (offsetHoleCavity.Circle0Depth.Trim <> "") Then
            ' Step 0 is changed only when step 12 is blank. When both are blank, nothing changes.
            offsetHoleCavity.Circle0Depth = CStr(Math.Round(CDbl(offsetHoleCavity.Circle0Depth) + depthValue, mdlFunctions.nDecimalDepth))
        End If
    End Sub


    ''' <summary>
    ''' Converts one step's three text fields to numbers: the diameter through evaluateCircleDia,
    ''' and the depth and angle by implicit conversion. Blank text gives 0. The first three
    ''' arguments are ByRef outputs, filled in the order diameter, depth, angle.
    ''' </summary>
    Private Sub ConvertDiaDepthAngleToDouble(ByRef dia As Double, ByRef Depth As Double, ByRef angle As Double, ByRef CircleDia As String, ByRef CircleDepth As String, ByRef CircleAngle As String)
        If Trim(CircleDia) <> "" Then
            dia = evaluateCircleDia(CircleDia)
        Else
            dia = 0.0#
        End If

        If Trim(CircleDepth) <> "" Then
            ' This implicit String-to-Double conversion accepts only plain-number text; text such
            ' as 3/4 raises a cast exception instead of being parsed.
            Depth = CircleDepth
        Else
            Depth = 0.0#
        End If

        If Trim(CircleAngle) <> "" Then
            ' The angle text is converted implicitly in the same way, so it must also be a plain
            ' number.
            angle = CircleAngle
        Else
            angle = 0.0#
        End If

    End Sub
    ''' <summary>
    ''' Returns True when the magnitude is below IsTendsToZeroConst, so tiny floating-point residues
    ''' count as zero. The bound is strict, so a value exactly equal to it returns False.
    ''' </summary>
    Public Function IsTendsToZero(ByVal Val_Renamed As Double) As Boolean
        If Math.Abs(Val_Renamed) < IsTendsToZeroConst Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads the layout settings through a new LayoutVariables built with two Nothing arguments. It
    ''' returns True only when UpdateNetFlag trims to exactly 1; any other value, including blank,
    ''' gives False.
    ''' </summary>
    Public Function ColoringReqSetting() As Boolean
        Dim pLayoutVariables As classes.LayoutVariables = New classes.LayoutVariables(Nothing, Nothing)
        If Trim(pLayoutVariables.UpdateNetFlag) = "1" Then
            ColoringReqSetting = True
        Else
            ColoringReqSetting = False
        End If
        pLayoutVariables = Nothing
    End Function


    ''' <summary>
    ''' Calls Application.DoEvents eighteen times in a row, so pending window messages such as
    ''' repaints and clicks are processed while a long operation runs on the UI thread. Each call
    ''' can run event handlers, so a caller must tolerate those handlers running in the middle of
    ''' its own work.
    ''' </summary>
    Public Sub DoCPURelax()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Module
