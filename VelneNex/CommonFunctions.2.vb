Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Module CommonFunctions

    ''' <summary>
    ''' Returns a screen position for a dialog. Without a SolidWorks application it returns (0, 30).
    ''' </summary>
    Public Sub GetDialogPosition(ByRef xPos As Integer, ByRef yPos As Integer, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)


        Dim ActiveView As Object


        If Not SWAppObj Is Nothing Then

            ' Elements 0 and 1 of the visible box are used as the view's left and top.
            ActiveView = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox

            If positionTopOnly Then
                ' Only when FrameState is 0 are positions tied to the frame's left and top. Any
                ' other state uses 0 as the base.
                If SWAppObj.FrameState = 0 Then
                    xPos = SWAppObj.FrameLeft
                Else
                    xPos = 0
                End If

                yPos = ActiveView(1)

            ElseIf positionFromTop Then
                If SWAppObj.FrameState = 0 Then
                    xPos = SWAppObj.FrameLeft
                    yPos = SWAppObj.FrameTop + 30
                Else
                    xPos = 0
                    yPos = 30
                End If
            Else
                ' The dialog sits 10 px left of the view, but never left of the frame. With
                ' FrameLeft 100, a view left of 250 gives 240 and a view left of 105 gives 100.
                If ActiveView(0) > 0 Then
                    If SWAppObj.FrameState = 0 Then
                        If ActiveView(0) - 10 < SWAppObj.FrameLeft Then
                            xPos = SWAppObj.FrameLeft
                        Else
                            xPos = ActiveView(0) - 10
                        End If
                    Else

                        ' Values below 10 would go negative after subtracting 10, so they clamp to
                        ' 0.
                        If ActiveView(0) > 9 Then
                            xPos = ActiveView(0) - 10
                        Else
                            xPos = 0
                        End If

                    End If
                Else
                    xPos = 0
                End If


                yPos = ActiveView(1)

            End If

        Else
            xPos = 0
            yPos = 30
        End If

    End Sub

    Public Sub ProcessTextBoxForNumericValue(ByRef oTxtBox As TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal AllowNegative As Boolean = False)
        Dim KeyAscii As Short

        KeyAscii = Asc(e.KeyChar)


        Select Case KeyAscii


            ' Backspace is the only control key let through. Ctrl combinations such as Ctrl+C
            ' (char 3) fail the numeric test and are suppressed.
            Case 8 'backspace

            Case Else

                If KeyAscii = 45 And AllowNegative Then '-

                    ' A minus is accepted only with the caret at position 0.
                    If oTxtBox.SelectionStart <> 0 Then
                        KeyAscii = 0
                    End If

                ElseIf Not IsNumeric(oTxtBox.Text & Chr(KeyAscii) & "1") Or KeyAscii = 101 Or KeyAscii = 45 Then
                    ' The "1" appended before the test lets a lone "." pass, since ".1" is
                    ' numeric. 'e' and '-' are rejected explicitly because "1e1" and "-1" would
                    ' pass the test.
                    KeyAscii = 0
                End If

        End Select

        ' Writing Chr(0) and setting Handled stops the rejected key from reaching the box.
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
        oTxtBox.GetFirstCharIndexOfCurrentLine()

    End Sub

    Public Sub ProcessTextBoxForNumericValueNew(ByRef oTxtBox As TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, ByVal nDecimal As Integer, Optional ByVal AllowNegative As Boolean = False)
        Dim KeyAscii As Short

        KeyAscii = Asc(e.KeyChar)


        Select Case KeyAscii


            Case 8 'backspace

            Case Else

                If KeyAscii = 45 And AllowNegative Then '-

                    If oTxtBox.SelectionStart <> 0 Then
                        KeyAscii = 0
                    End If

                ElseIf ((Not IsNumeric(oTxtBox.Text & Chr(KeyAscii) & "1") Or KeyAscii = 101 Or KeyAscii = 45) And KeyAscii <> 46) Then
                    ' Unlike the other numeric handlers, '.' (46) bypasses the IsNumeric test. The
                    ' point count and the nDecimal limit are checked below.
                    KeyAscii = 0
                Else
                    Dim sNewText As String = oTxtBox.Text.Remove(oTxtBox.SelectionStart, oTxtBox.SelectionLength).Insert(oTxtBox.SelectionStart, Chr(KeyAscii))
                    Dim nPoint As Integer = sNewText.IndexOf(".")
                    If nPoint >= 0 AndAlso (sNewText.IndexOf(".", nPoint + 1) >= 0 OrElse sNewText.Length - nPoint - 1 > nDecimal) Then
                        KeyAscii = 0
                    End If
                End If

        End Select

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Applies the same rules as ProcessTextBoxForNumericValue, but tests against the combo box's
    ''' text.
    ''' </summary>
    Public Sub ProcessComboBoxForNumericValue(ByRef ComboBox As Windows.Forms.ComboBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal AllowNegative As Boolean = False)
        Dim KeyAscii As Short

        KeyAscii = Asc(e.KeyChar)


        Select Case KeyAscii


            Case 8 'backspace

            Case Else

                If KeyAscii = 45 And AllowNegative Then '-

                    If ComboBox.SelectionStart <> 0 Then
                        KeyAscii = 0
                    End If

                ElseIf Not IsNumeric(ComboBox.Text & Chr(KeyAscii) & "1") Or KeyAscii = 101 Or KeyAscii = 45 Then
                    KeyAscii = 0
                End If

        End Select

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    Public Sub ProcessTextBoxForIntegerValue(ByRef oTxtBox As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short

        KeyAscii = Asc(e.KeyChar)

        Select Case KeyAscii

            Case 8 'backspace

            Case Else

                ' Char.IsNumber accepts Unicode number characters as well as 0-9. Minus and
                ' decimal point are never allowed.
                If Not Char.IsNumber(e.KeyChar) Then
                    KeyAscii = 0
                End If

        End Select

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' A strict "greater than": equal labels return False both ways, so callers must detect ties
    ''' themselves.
    ''' </summary>
    Public Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean

        ' 1. Split both strings into two parts a) Text Part
        '                                      b) Number Part
        ' 2. Compare the text parts of both the strings,
        '     -- If String one is greater return true
        ' 3. If both the text parts are equal compare the number parts

        '----------------------------------------------------

        ' 1. Split the each strings int text and number part

        Dim bIsGreater As Boolean = False
        Dim sTextPart As String = String.Empty
        Dim sNumberPart As String = String.Empty

        Dim sTextPartForComparedString As String = String.Empty
        Dim sNumberPartForComparedString As String = String.Empty


        ' Despite the names, the first part is the leading piece, and it is numeric for labels
        ' such as 12AB.
        SplitToTextAndNumberPart(StringToComapre, sTextPart, sNumberPart)

        SplitToTextAndNumberPart(StringComapreWith, sTextPartForComparedString, sNumberPartForComparedString)

        ' ----------------------------------------------------------------------------------------------------
        ' 2. Compare the text parts of both the srings, 

        If IsNumeric(sTextPart) And IsNumeric(sTextPartForComparedString) Then
            '  Both text part numeric
            ' Lets campare number part 

            If CDbl(sTextPart) > CDbl(sTextPartForComparedString) Then
                bIsGreater = True
            ElseIf CDbl(sTextPart) < CDbl(sTextPartForComparedString) Then
                bIsGreater = False
            ElseIf CDbl(sTextPart) = CDbl(sTextPartForComparedString) Then
                ' If To compare number part length

                ' Is both the number string of equal length 
                If Not Len(sTextPart) = Len(sTextPartForComparedString) Then
                    ' They are not equal 
                    If Len(sTextPart) > Len(sTextPartForComparedString) Then
                        ' A first part with the same value but written longer counts as greater,
                        ' so 01 ranks above 1.
                        bIsGreater = True
                    Else
                        bIsGreater = False
                    End If
                Else ' They are equally long strings
                    If Len(sNumberPart) = Len(sNumberPartForComparedString) Then
                        ' Both number part length equal - let check the text part 

                        ' stirng compare after UCase 

                        If UCase(sNumberPart) > UCase(sNumberPartForComparedString) Then

                            bIsGreater = True
                        ElseIf UCase(sNumberPart) < UCase(sNumberPartForComparedString) Then
                            ' OK. sNumberPart < sNumberPartForComparedString

                            bIsGreater = False

                        ElseIf UCase(sNumberPart) = UCase(sNumberPartForComparedString) Then
                            ' OK. sNumberPart = sNumberPartForComparedString

                            ' In case exact match , outsie this function 
                            ' this case need to be handled 
                            bIsGreater = False

                        Else
                            ' Not possible - condition will never come
                        End If
                    Else : 'Number part lengths differ
                        'HAVE TO COMPARE THE LENGTH ONLY

                        ' B 21 & A 321

                        If Len(sNumberPart) > Len(sNumberPartForComparedString) Then
                            ' Length decides here, not the letters: 12AB ranks above 12C.
                            bIsGreater = True
                        ElseIf Len(sNumberPart) < Len(sNumberPartForComparedString) Then
                            bIsGreater = False
                        Else
                            'condition will never come 
                        End If

                    End If


                End If


            End If

        ElseIf Not IsNumeric(sTextPart) And Not IsNumeric(sTextPartForComparedString) Then

            'Both text part non-numeric
            'Compare both the text part 

            ' If both the strings are equal in length 
            ' have to copare both the string with chat by chat 

            If Len(sTextPart) = Len(sTextPartForComparedString) Then
                'HAVE NOT TO COMPARE THE LENGTH but compare first letter if both are same letter the length

                If UCase(sTextPart) > UCase(sTextPartForComparedString) Then
                    ' First text part is heavier

                    bIsGreater = True
                ElseIf UCase(sTextPart) < UCase(sTextPartForComparedString) Then
                    ' First text part is lighter 

                    bIsGreater = False
                ElseIf UCase(sTextPart) = UCase(sTextPartForComparedString) Then
                    ' First text part is same till this chartecter 
                    'CHECK THE NUMBER PART HERE 

                    If IsNumeric(sNumberPart) And IsNumeric(sNumberPartForComparedString) Then
                        'Compare both the Numbers

                        If Math.Abs(CDbl(sNumberPart)) > Math.Abs(CDbl(sNumberPartForComparedString)) Then
                            ' Absolute values are compared, so A-5 and A5 rank equal and neither
                            ' is greater.
                            bIsGreater = True
                        Else
                            bIsGreater = False
                        End If
                    Else
                        If UCase(sNumberPart) > UCase(sNumberPartForComparedString) Then
                            bIsGreater = True
                        Else
                            bIsGreater = False
                        End If

                    End If

                End If

            Else
                ' Checking of the text lenght 
                If Len(sTextPart) > Len(sTextPartForComparedString) Then
                    ' Longer text ranks higher whatever the letters, so AA1 is greater than B9.
                    bIsGreater = True
                ElseIf Len(sTextPart) < Len(sTextPartForComparedString) Then
                    bIsGreater = False
                Else
                    'Result will never come - not possible condition
                End If


            End If

        Else

            ' This branch is used when exactly one first part is numeric. It compares the
            ' untrimmed originals by character code, so 1A is below A1.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                bIsGreater = True
            Else
                bIsGreater = False
            End If
        End If


        Return bIsGreater
    End Function


    ''' <summary>
    ''' Behaves the same as IsGreaterInPosition, except when the numeric first parts are equal in
    ''' value and length and the second parts differ in length.
    ''' </summary>
    Public Function IsGreaterInPositionNamingScheme2(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean

        ' 1. Split both strings into two parts a) Text Part
        '                                      b) Number Part
        ' 2. Compare the text parts of both the strings,
        '     -- If String one is greater return true
        ' 3. If both the text parts are equal compare the number parts

        '----------------------------------------------------

        ' 1. Split the each strings int text and number part

        Dim bIsGreater As Boolean = False
        Dim sTextPart As String = String.Empty
        Dim sNumberPart As String = String.Empty

        Dim sTextPartForComparedString As String = String.Empty
        Dim sNumberPartForComparedString As String = String.Empty


        SplitToTextAndNumberPart(StringToComapre, sTextPart, sNumberPart)

        SplitToTextAndNumberPart(StringComapreWith, sTextPartForComparedString, sNumberPartForComparedString)

        ' ----------------------------------------------------------------------------------------------------
        ' 2. Compare the text parts of both the srings, 

        If IsNumeric(sTextPart) And IsNumeric(sTextPartForComparedString) Then
            '  1- Both text part numeric
            ' Lets campare number part 

            If CDbl(sTextPart) > CDbl(sTextPartForComparedString) Then
                bIsGreater = True
            ElseIf CDbl(sTextPart) < CDbl(sTextPartForComparedString) Then
                bIsGreater = False
            ElseIf CDbl(sTextPart) = CDbl(sTextPartForComparedString) Then
                ' If To compare number part length

                ' Is both the number string of equal length 
                If Not Len(sTextPart) = Len(sTextPartForComparedString) Then
                    ' They are not equal 
                    If Len(sTextPart) > Len(sTextPartForComparedString) Then
                        bIsGreater = True
                    Else
                        bIsGreater = False
                    End If
                Else ' They are equally long strings
                    If Len(sNumberPart) = Len(sNumberPartForComparedString) Then
                        ' Both number part length equal - let check the text part 

                        ' stirng compare after UCase 

                        If UCase(sNumberPart) > UCase(sNumberPartForComparedString) Then

                            bIsGreater = True
                        ElseIf UCase(sNumberPart) < UCase(sNumberPartForComparedString) Then
                            ' OK. sNumberPart < sNumberPartForComparedString

                            bIsGreater = False

                        ElseIf UCase(sNumberPart) = UCase(sNumberPartForComparedString) Then
                            ' OK. sNumberPart = sNumberPartForComparedString

                            ' In case exact match , outsie this function 
                            ' this case need to be handled 
                            bIsGreater = False

                        Else
                            ' Not possible - condition will never come
                        End If
                    Else : 'Number part lengths differ

                        ' B 21 & A 321

                        If Len(sNumberPart) > Len(sNumberPartForComparedString) Then
                            ' Split the longer number part to find its first part

                            Dim sTextPartOneST As Object = String.Empty
                            Dim sTextPartTwoND As Object = String.Empty


                            ' The longer second part is split again and only its leading text is
                            ' compared. For 1A2 against 1B, A is compared with B and the result is
                            ' False. The other scheme returns True because A2 is longer than B.
                            Call SplitToTextAndNumberPart(sNumberPart, sTextPartOneST, sTextPartTwoND)

                            If (IsNumeric(sTextPartOneST) Or IsNumeric(sTextPartTwoND)) Then

                                If UCase(sTextPartOneST) > UCase(sNumberPartForComparedString) Then
                                    bIsGreater = True
                                Else
                                    bIsGreater = False
                                End If
                            Else
                                ' The longer second part contains no digits, so it ranks higher
                                ' outright.
                                bIsGreater = True           'comparison with A 
                            End If


                        ElseIf Len(sNumberPart) < Len(sNumberPartForComparedString) Then
                            bIsGreater = False

                        Else
                            'condition will never come 
                        End If

                    End If


                End If


            End If

        ElseIf Not IsNumeric(sTextPart) And Not IsNumeric(sTextPartForComparedString) Then
            '2  Both text part non-numeric
            'Compare both the text part 

            ' If both the strings are equal in length 
            ' have to copare both the string with chat by chat 

            If Len(sTextPart) = Len(sTextPartForComparedString) Then
                'HAVE NOT TO COMPARE THE LENGTH but compare first letter if both are same letter the length

                If UCase(sTextPart) > UCase(sTextPartForComparedString) Then
                    ' First text part is heavier

                    bIsGreater = True
                ElseIf UCase(sTextPart) < UCase(sTextPartForComparedString) Then
                    ' First text part is lighter 

                    bIsGreater = False
                ElseIf UCase(sTextPart) = UCase(sTextPartForComparedString) Then
                    ' First text part is same till this chartecter 
                    'CHECK THE NUMBER PART HERE 

                    If IsNumeric(sNumberPart) And IsNumeric(sNumberPartForComparedString) Then
                        'Compare both the Numbers

                        If Math.Abs(CDbl(sNumberPart)) > Math.Abs(CDbl(sNumberPartForComparedString)) Then
                            bIsGreater = True
                        Else
                            bIsGreater = False
                        End If
                    Else
                        If UCase(sNumberPart) > UCase(sNumberPartForComparedString) Then
                            bIsGreater = True
                        Else
                            bIsGreater = False
                        End If

                    End If

                End If

            Else
                ' Checking of the text lenght 
                If Len(sTextPart) > Len(sTextPartForComparedString) Then
                    bIsGreater = True
                ElseIf Len(sTextPart) < Len(sTextPartForComparedString) Then
                    bIsGreater = False
                Else
                    'Result will never come - not possible condition
                End If


            End If

        Else

            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                bIsGreater = True
            Else
                bIsGreater = False
            End If
        End If


        Return bIsGreater
    End Function


    ''' <summary>
    ''' Splits off the longest numeric prefix or suffix. Input is trimmed first, and empty input
    ''' gives two empty parts, so an empty label ranks below any non-empty one.
    ''' </summary>
    Private Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        '   *************   for each string  ***********


        Dim i As Integer
        Dim strlen As Integer


        FirstPart = ""
        SecondPart = ""

        TextToSplit = Trim(TextToSplit)
        strlen = Len(TextToSplit)

        If IsNumeric(TextToSplit) Then
            'All Number


            FirstPart = TextToSplit

        ElseIf IsNumeric(Left(TextToSplit, 1)) Then
            ' First part is numeric 
            'Second part string 

            For i = 1 To strlen
                ' A later, longer numeric prefix overwrites a shorter one, even when the prefixes
                ' in between fail. Because IsNumeric accepts exponents, 2E1A splits into 2E1 and
                ' A.
                If IsNumeric(Left(TextToSplit, i)) Then
                    FirstPart = Left(TextToSplit, i)
                    SecondPart = Right(TextToSplit, (strlen - i))
                End If
            Next

        ElseIf IsNumeric(Right(TextToSplit, 1)) Then

            ' Last part is numeric 
            'First part string 

            For i = 1 To strlen
                ' The suffix can keep a sign, so A-5 splits into A and -5.
                If IsNumeric(Right(TextToSplit, i)) Then
                    SecondPart = Right(TextToSplit, i)
                    FirstPart = Left(TextToSplit, (strlen - i))
                End If
            Next
        Else

            FirstPart = TextToSplit
        End If

    End Sub

    ''' <summary>
    ''' Uses the same side letters as DecideFaceSide, but first requires the normal to lie on an
    ''' axis within 1e-6. Tilted faces fall through to the 45° rule.
    ''' </summary>
    Public Function DecideActualFaceSide(ByVal InputFace As Face2) As String

        Dim ReturnFaceSide As String
        Dim pt1() As Double
        Dim pt2() As Double
        Dim i As Short

        Dim retRefPlParams As Object

        On Error Resume Next
        If (Not InputFace Is Nothing) Then

            retRefPlParams = InputFace.Normal

            If Math.Abs(retRefPlParams(0) - 1) < 0.000001 Then
                ReturnFaceSide = "E"

            ElseIf Math.Abs(retRefPlParams(0) - (-1)) < 0.000001 Then

                ReturnFaceSide = "D"

            ElseIf Math.Abs(retRefPlParams(1) - 1) < 0.000001 Then

                ReturnFaceSide = "A"

            ElseIf Math.Abs(retRefPlParams(1) - (-1)) < 0.000001 Then

                ReturnFaceSide = "C"

            ElseIf Math.Abs(retRefPlParams(2) - 1) < 0.000001 Then

                ReturnFaceSide = "B"

            ElseIf Math.Abs(retRefPlParams(2) - (-1)) < 0.000001 Then

                ReturnFaceSide = "F"

            Else

                ReturnFaceSide = DecideFaceSide(InputFace)

            End If

        Else
            ' A missing face gives an empty string. This is different from the Nothing returned
            ' when a normal matches no side.
            ReturnFaceSide = ""
        End If

        Return ReturnFaceSide

    End Function

    ''' <summary>
    ''' Returns True only when the normal lies on one model axis within 1e-6. A planar face tilted
    ''' off the axes returns False.
    ''' </summary>
    Public Function DecideFlatFaceSide(ByVal InputFace As Face2) As Boolean

        Dim pt1() As Double
        Dim pt2() As Double
        Dim i As Short

        Dim retRefPlParams As Object

        On Error Resume Next
        If (Not InputFace Is Nothing) Then

            retRefPlParams = InputFace.Normal

            If Math.Abs(retRefPlParams(0) - 1) < 0.000001 Then
                Return True
            ElseIf Math.Abs(retRefPlParams(0) - (-1)) < 0.000001 Then
                Return True
            ElseIf Math.Abs(retRefPlParams(1) - 1) < 0.000001 Then
                Return True
            ElseIf Math.Abs(retRefPlParams(1) - (-1)) < 0.000001 Then
                Return True
            ElseIf Math.Abs(retRefPlParams(2) - 1) < 0.000001 Then
                Return True
            ElseIf Math.Abs(retRefPlParams(2) - (-1)) < 0.000001 Then
                Return True
            Else
                Return False
            End If

        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Assigns a side by the dominant normal component. 0.707 is about cos 45°, so a unit normal
    ''' within 45° of an axis takes that axis's side: +Y A, +Z B, +X E, -X D, -Z F, -Y C.
    ''' </summary>
    Public Function DecideFaceSide(ByVal InputFace As Face2) As String
        ' retFface : returns the face side; the value could be "A", "B", "C", "D", "E" or "F"

        Dim retFface As String
        Dim pt1() As Double
        Dim pt2() As Double
        Dim i As Short

        Dim retRefPlParams As Object

        On Error Resume Next
        If (Not InputFace Is Nothing) Then

            retRefPlParams = InputFace.Normal


            ' Order matters only near 45 degrees: a normal of (0.7071, 0.7071, 0) has both X and Y
            ' above 0.707 and gets A, because +Y is tested before +X.
            If retRefPlParams(1) > 0.707 Then  ' Face One
                retFface = "A"
            ElseIf retRefPlParams(2) > 0.707 Then
                retFface = "B"
            ElseIf retRefPlParams(0) > 0.707 Then
                retFface = "E"
            ElseIf retRefPlParams(0) < -0.707 Then
                retFface = "D"
            ElseIf retRefPlParams(2) < -0.707 Then
                retFface = "F"
            ElseIf retRefPlParams(1) < -0.707 Then
                ' A normal with no component beyond ±0.707, such as (0.577, 0.577, 0.577), matches
                ' no branch, and the function returns Nothing rather than an empty string.
                retFface = "C"
            End If

        Else
            retFface = ""
        End If

        Return retFface

    End Function

    ''' <summary>
    ''' Reads elements 6, 7 and 8 of the plane parameters as the normal's X, Y and Z. The
    ''' thresholds, side letters and test order match DecideFaceSide, including the Nothing result
    ''' when no component passes ±0.707.
    ''' </summary>
    Public Function DecideFaceSideFromRefPlane(ByVal InputFace As RefPlane) As String

        Dim retFface As String
        Dim pt1() As Double
        Dim pt2() As Double
        Dim i As Short

        Dim retRefPlParams As Object

        On Error Resume Next
        If (Not InputFace Is Nothing) Then

            retRefPlParams = InputFace.GetRefPlaneParams


            If retRefPlParams(7) > 0.707 Then  ' Face One
                retFface = "A"
            ElseIf retRefPlParams(8) > 0.707 Then
                retFface = "B"
            ElseIf retRefPlParams(6) > 0.707 Then
                retFface = "E"
            ElseIf retRefPlParams(6) < -0.707 Then
                retFface = "D"
            ElseIf retRefPlParams(8) < -0.707 Then
                retFface = "F"
            ElseIf retRefPlParams(7) < -0.707 Then
                retFface = "C"
            End If


        Else
            retFface = ""
        End If

        Return retFface

    End Function

End Module
