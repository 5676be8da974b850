' Orders names for a cavity browser, alongside a fixed-layout rectangle structure and an enum of
' virtual entity kinds. The comparer splits each name with SplitToTextAndNumberPart, orders by the
' text part first and uses the number part only when the text parts tie.
Imports CavityXSectionControl980.CavityXSectionControl
Imports System.Runtime.InteropServices
Imports VESTCreateSlot980
Imports VESTCavityStructure980

Partial Public Module CommonFunctions
    ''' <summary>
    ''' Sequential layout keeps the four integers in the declared order Left, Top, Right, Bottom, so
    ''' the structure can be passed to unmanaged code that expects that layout.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure

    Public Enum VirtualEntityType
        'For Handling ComponentOutline surface Classification 
        CV
        oring
        Slot
        UnderCut
        Envelope
        ComponentOutline
        MoveBodyFeature
        VESTSuppressCircle

    End Enum
    ''' <summary>
    ''' Returns True only when the first name strictly sorts after the second, so equal names give
    ''' False in every branch.
    ''' </summary>
    Public Function IsGreaterInPositionForCavityBrowser(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        'Sorting: whether the string is present first
        'IF True then StringToComapre Is after StringComapreWith(its grater) Else its lesser
        Dim ReturnValue As Boolean = False
        Dim TextInStringToComapre As String = String.Empty
        Dim NumberInStringToComapre As String = String.Empty
        Dim TextInStringComapreWith As String = String.Empty
        Dim NumberInStringComapreWith As String = String.Empty
        SplitToTextAndNumberPart(StringToComapre, TextInStringToComapre, NumberInStringToComapre)
        SplitToTextAndNumberPart(StringComapreWith, TextInStringComapreWith, NumberInStringComapreWith)
        ' When both text parts are numeric, they are compared as doubles, and equal values pass
        ' the number parts to IsGreaterInPosition.
        If IsNumeric(TextInStringToComapre) And IsNumeric(TextInStringComapreWith) Then
            If CDbl(TextInStringToComapre) > CDbl(TextInStringComapreWith) Then
                ReturnValue = True
            ElseIf CDbl(TextInStringToComapre) < CDbl(TextInStringComapreWith) Then
                ReturnValue = False
            ElseIf CDbl(TextInStringToComapre) = CDbl(TextInStringComapreWith) Then
                If IsGreaterInPosition(NumberInStringToComapre, NumberInStringComapreWith) = True Then
                    ReturnValue = True
                Else
                    ReturnValue = False
                End If
            End If
        ElseIf IsNumeric(TextInStringToComapre) = False And IsNumeric(TextInStringComapreWith) = False Then
            ' The text parts are compared as uppercased copies, so letter case does not change the
            ' order.
            If UCase(TextInStringToComapre) > UCase(TextInStringComapreWith) Then
                ReturnValue = True
            ElseIf UCase(TextInStringToComapre) < UCase(TextInStringComapreWith) Then
                ReturnValue = False
            ElseIf UCase(TextInStringToComapre) = UCase(TextInStringComapreWith) Then
                If IsNumeric(NumberInStringToComapre) And IsNumeric(NumberInStringComapreWith) Then
                    ' Signs are ignored here, so number parts -5 and 3 give 5 > 3 and return True,
                    ' while -3 against 3 returns False.
                    If Math.Abs(CDbl(NumberInStringToComapre)) > Math.Abs(CDbl(NumberInStringComapreWith)) Then
                        ReturnValue = True
                    Else
                        ReturnValue = False
                    End If
                Else
                    ' If either number part is not numeric, the two number parts are compared as
                    ' uppercased strings instead.
                    If UCase(NumberInStringToComapre) > UCase(NumberInStringComapreWith) Then
                        ReturnValue = True
                    Else
                        ReturnValue = False
                    End If
                End If
            End If
        Else
            ' When one text part is numeric and the other is not, the whole original names are
            ' compared uppercased, without using the split parts.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                ReturnValue = True
            Else
                ReturnValue = False
            End If
        End If
        Return ReturnValue
    End Function

End Module
