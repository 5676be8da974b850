Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.swpublished
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTMDToolsSettings980
Imports TeltaTo980
Imports VESTDatabaseUtility980
Imports VESTCreateSlot980
Imports System.Windows.Forms
Imports VESTCavityGraphics980
Imports VESTCreateORingGroove980
Imports VESTCavityStructure980
Imports VESTEmbossText980
Imports VESTDRC980
Imports VESTNetColor980
Imports VESTSLockCheck980


Partial Public Module CommonFunctions

#Region "GET Slot Dimension"

    ''' <summary>
    ''' Description:    This function is used to get slot value from slot data for given Diameter in columns of slot completed operation values.
    '''                 This has been created to support multi parameter key word value into slot values for slot width
    '''                 This has splitted code from existing GetSlotDimValues Function
    ''' Return Value:   The textual value of a slot column is returned for a particular circle.
    ''' Parameter:      Diameter as String - is the name of the dimension to get textual value in the format of "CSK90$(DIA-20ABC)"
    '''                 oCavityData as CavityData - Instance of Cavity Data from the read cavity table data for that part.           
    '''                 IsDiaColumn : Checks an input value is Diameter Column
    '''                 IsDepthColumn : Checks an input value is Depth of Slot column
    '''                 DecimalValue : Specifies number of digits after decimal value
    '''                 TrailingZero: 0 means Off Trailing zero , 1 means Trailing zero true
    ''' </summary>
    Private Function GetSlotDimValuesFromMultipleParameter(ByVal PartDocumentObj As ModelDoc2, ByRef Diameter As String, ByRef oCavityData As CavityData, ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, ByVal DecimalValue As Short, Optional ByVal TrailingZero As Short = 0, Optional ByVal FormattedString As String = "####0.000") As String
        'Variables Declaration
        Dim sCavityGUID As String = String.Empty
        Dim sParentCavityGUID As String = String.Empty
        'Clean up the parameter
        Diameter = Trim(UCase(Diameter))
        ' Only slot cavities are handled, and the type comparison ignores case.
        If oCavityData.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant Then
            If Diameter = "" Then
                GetSlotDimValuesFromMultipleParameter = ""
            Else
                'Condition will check A Special parameter. Special parameters start with a $ 
                If (Diameter = "$DIA" Or Diameter = "$STEP0") And IsDiaColumn Then
                    GetSlotDimValuesFromMultipleParameter = GetSlotDimValues(PartDocumentObj, Diameter, oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString)
                ElseIf (Diameter = "$DEPTH" Or Diameter = "$STEP0") And IsDiaColumn Then
                    GetSlotDimValuesFromMultipleParameter = GetSlotDimValues(PartDocumentObj, Diameter, oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString)
                ElseIf Diameter = "$STEP0" And (Not IsDiaColumn) And (Not IsDepthColumn) Then
                    ' Outside diameter and depth columns, $STEP0 has no value to resolve and is
                    ' returned as typed.
                    GetSlotDimValuesFromMultipleParameter = Diameter
                ElseIf Diameter = "$WIDTH" Then
                    ' An exact $WIDTH returns the raw width text. WIDTH inside a longer cell goes
                    ' through GetSlotDimValues with the rounding arguments.
                    GetSlotDimValuesFromMultipleParameter = GetSlotWidth(PartDocumentObj, oCavityData)
                ElseIf InStr(Diameter, "$DIA") > 0 Or InStr(Diameter, "$WIDTH") > 0 _
                        Or InStr(Diameter, "$DEPTH") > 0 Or InStr(Diameter, "$STEP0") > 0 Then
                    Dim CompleteString As String = ""
                    ' Text before the first $ becomes piece 0. With a diameter of 12.500,
                    ' "CSK90$(DIA-20ABC)" splits into "CSK90" and "(DIA-20ABC)" and gives
                    ' "CSK90(12.500-20ABC)".
                    Dim ArrSplit() As String = Diameter.Split("$")
                    For n As Short = LBound(ArrSplit) To UBound(ArrSplit)
                        ' Replace changes every DIA in the piece, including letters inside words
                        ' that follow the keyword.
                        If InStr(ArrSplit(n), "DIA") > 0 Then
                            If CompleteString.Trim = "" Then
                                CompleteString = ArrSplit(n).Replace("DIA", GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString))
                            Else
                                CompleteString &= ArrSplit(n).Replace("DIA", GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString))
                            End If
                        ElseIf InStr(ArrSplit(n), "WIDTH") > 0 Then
                            If CompleteString.Trim = "" Then
                                CompleteString = ArrSplit(n).Replace("WIDTH", GetSlotDimValues(PartDocumentObj, "$WIDTH", oCavityData, False, False, False, TrailingZero, DecimalValue, FormattedString))
                            Else
                                CompleteString &= ArrSplit(n).Replace("WIDTH", GetSlotDimValues(PartDocumentObj, "$WIDTH", oCavityData, False, False, False, TrailingZero, DecimalValue, FormattedString))
                            End If
                        ElseIf InStr(ArrSplit(n), "DEPTH") > 0 Then
                            If CompleteString.Trim = "" Then
                                CompleteString = ArrSplit(n).Replace("DEPTH", GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString))
                            Else
                                CompleteString &= ArrSplit(n).Replace("DEPTH", GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString))
                            End If
                        ElseIf InStr(ArrSplit(n), "STEP0") > 0 Then
                            Dim sValue As String
                            If IsDiaColumn Then
                                sValue = GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString)
                            ElseIf IsDepthColumn Then
                                sValue = GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString)
                            Else
                                sValue = "STEP0"
                            End If

                            If CompleteString.Trim = "" Then
                                CompleteString = ArrSplit(n).Replace("STEP0", sValue)
                            Else
                                CompleteString &= ArrSplit(n).Replace("STEP0", sValue)
                            End If
                        Else
                            ' A piece with no keyword replaces the text collected so far instead
                            ' of being appended to it.
                            CompleteString = ArrSplit(n)
                        End If
                    Next
                    ' When nothing but whitespace was built, the cleaned input is returned
                    ' unchanged.
                    If CompleteString.Trim = "" Then
                        GetSlotDimValuesFromMultipleParameter = Diameter
                    Else
                        GetSlotDimValuesFromMultipleParameter = CompleteString
                    End If
                Else
                    GetSlotDimValuesFromMultipleParameter = Diameter

                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' The slot width is kept in the Circle0Angle field. It is only trimmed, not rounded or
    ''' formatted.
    ''' </summary>
    Private Function GetSlotWidth(ByVal PartDocumentObj As ModelDoc2, ByVal oCavityData As CavityData) As String
        GetSlotWidth = Trim(oCavityData.Circle0Angle)
    End Function

#End Region


#Region "Get Under Cut Dimension"

    ''' <summary>
    ''' Function:           GetUnderCutDimValues
    ''' Description:        The textual value of a dimension is returned from Undersection data 
    '''                     with dimension evaluated from the cavity data.
    ''' Returns:            String - text value of dimension.
    ''' Parameter:          InValue As String - is the name of the dimension to get textual value.
    '''                     oCavityData As CavityData - Instance of Cavity Data from the read cavity table data for that part
    '''                     ShowTrailingZero As Short - 1 means the value is formatted with FormattedString
    '''                     Decimalvalue As Short - number of digits after the decimal point
    ''' </summary>
    Public Function GetUnderCutDimValues(ByVal AppObj As SldWorks, ByVal PartDocumentObj As ModelDoc2, ByRef InValue As String, ByRef oCavityData As CavityData, ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, ByVal IsMultiParameterSupported As Boolean, ByRef ShowTrailingZero As Short, ByVal Decimalvalue As Short, ByVal LengthUnit As swLengthUnit_e, Optional ByVal FormattedString As String = "####0.000") As String

        'Split the input column value by "&" delimiter
        'Variable Declarations
        InValue = Trim(UCase(InValue))
        Dim strAdditionalStringAfterDim As String = String.Empty
        Dim strAdditionalStringBeforeDim As String = String.Empty
        'Check for non-null and is the column value indicate the
        '               it is holding dimension value from the table.
        If InValue <> "" And (InStr(InValue, "$DEPTH") > 0 _
                Or InStr(InValue, "$DIA") > 0 _
                Or InStr(InValue, "$HEIGHT") > 0 _
                Or InStr(InValue, "$STEP0") > 0 Or InStr(InValue, "$OFFSET") > 0) Then
            ' Split with a limit of three, so only the first two & separators make pieces.
            ' "A&$DIA&B&C" gives "A", "$DIA" and "B&C".
            Dim UserFieldString() As String
            Dim iCount As Short = 0
            'Count the number of times the dimension variables are holding
            If InStr(InValue, "$DEPTH") > 0 Then iCount += 1
            If InStr(InValue, "$DIA") > 0 Then iCount += 1
            If InStr(InValue, "$HEIGHT") > 0 Then iCount += 1
            If InStr(InValue, "$OFFSET") > 0 Then iCount += 1
            If InStr(InValue, "$STEP0") > 0 Then iCount += 1
            'IF multiple dimensions are present then IsMultiParameterSupported will be FALSE
            If iCount >= 2 And (Not IsMultiParameterSupported) Then
                'Returns InValue which means no need to split the User defined fields in the Table cell
                GetUnderCutDimValues = InValue
            Else

                'Split the user defined fields and lets modify and take which have
                'dimension variables
                UserFieldString = Split(InValue, "&", 3)

                'Check one of them is a dimension variable and lets make it as InSring
                'Have to check for $STEP0 also
                If UBound(UserFieldString, 1) = 1 Then
                    'Have any one of the string has dimension values like $DEPTH, $DIASTEP0 etc
                    If (InStr(UserFieldString(0), "$DEPTH") > 0 _
                        Or InStr(UserFieldString(0), "$DIA") > 0 _
                        Or InStr(UserFieldString(0), "$HEIGHT") > 0 _
                        Or InStr(UserFieldString(0), "$STEP0") > 0 Or InStr(UserFieldString(0), "$OFFSET") > 0) Then

                        'Set the dimension value and add the StringAfterDim varialbe
                        InValue = UserFieldString(0)
                        ' InValue is ByRef, so the caller's variable is narrowed to the dimension
                        ' piece as well. When the first of two pieces holds no keyword, the second
                        ' is taken as the dimension even if it holds none either.
                        strAdditionalStringAfterDim = UserFieldString(1)
                    Else

                        'Set the dimension value and add the StringBeforeDim varialbe
                        InValue = UserFieldString(1)
                        strAdditionalStringBeforeDim = UserFieldString(0)
                    End If
                ElseIf UBound(UserFieldString, 1) = 2 Then

                    'Collect all the string and frame the output layout string
                    InValue = UserFieldString(1)
                    ' With three pieces, the middle one is always taken as the dimension, whatever
                    ' the other two contain.
                    strAdditionalStringBeforeDim = UserFieldString(0)
                    strAdditionalStringAfterDim = UserFieldString(2)
                End If

                Dim sValue As String
                If InStr(InValue, "$STEP") > 0 Then
                    If (IsDiaColumn Or IsDepthColumn) And Not IsMultiParameterSupported Then
                        If IsDiaColumn Then
                            ' The format pattern, not Decimalvalue, fixes the digits shown. With
                            ' "####0.000", 12.4567 rounded to 2 decimals prints as "12.460".
                            If ShowTrailingZero = 1 Then
                                sValue = Format(Math.Round(oCavityData.GetCircleDia(0), Decimalvalue), FormattedString)
                            Else
                                ' Without formatting, the rounded Double is converted with the
                                ' current culture and loses trailing zeros, so 12.5 prints as
                                ' "12.5".
                                sValue = Math.Round(oCavityData.GetCircleDia(0), Decimalvalue)
                            End If

                            GetUnderCutDimValues = InValue.Replace("$STEP0", sValue)
                        Else
                            If ShowTrailingZero = 1 Then
                                ' In a depth column, $STEP0 uses the undercut depth alone. $DEPTH
                                ' below uses the full depth from the surface, which also adds the
                                ' height and the lead height.
                                sValue = Format(Math.Round(GetUndercutDepth(oCavityData), Decimalvalue), FormattedString)
                            Else
                                sValue = Math.Round(GetUndercutDepth(oCavityData), Decimalvalue)
                            End If

                            GetUnderCutDimValues = InValue.Replace("$STEP0", sValue)
                        End If
                    Else
                        GetUnderCutDimValues = InValue
                    End If
                End If

                ' Recursion stops after one level. The multi-parameter helper calls back with
                ' IsMultiParameterSupported False and a single keyword, which takes the Else
                ' branch. Its result overwrites any $STEP0 result set above.
                If IsMultiParameterSupported Then
                    GetUnderCutDimValues = GetUndercutDimValuesFromMultipleParameter(AppObj, PartDocumentObj, InValue, oCavityData, IsDiaColumn, IsDepthColumn, Decimalvalue, LengthUnit, ShowTrailingZero, FormattedString)
                Else
                    ' With multi-parameter off, two or more distinct keywords have already
                    ' returned early, so at most one branch below can match. When InValue holds
                    ' only $STEP0, none matches and the $STEP0 result stands.
                    If InStr(InValue, "$DEPTH") > 0 Then
                        If ShowTrailingZero = 1 Then
                            sValue = Format(Math.Round(GetUnderFullDepthFromSurface(AppObj, PartDocumentObj, oCavityData), Decimalvalue), FormattedString)
                        Else
                            sValue = Math.Round(GetUnderFullDepthFromSurface(AppObj, PartDocumentObj, oCavityData), Decimalvalue)
                        End If

                        GetUnderCutDimValues = InValue.Replace("$DEPTH", sValue)
                    ElseIf InStr(InValue, "$DIA") > 0 Then
                        If ShowTrailingZero = 1 Then
                            sValue = Format(Math.Round(oCavityData.GetCircleDia(0), Decimalvalue), FormattedString)
                        Else
                            sValue = Math.Round(oCavityData.GetCircleDia(0), Decimalvalue)
                        End If

                        GetUnderCutDimValues = InValue.Replace("$DIA", sValue)
                    ElseIf InStr(InValue, "$HEIGHT") > 0 Then
                        If ShowTrailingZero = 1 Then

                            sValue = Format(Math.Round(GetUndercutHeight(oCavityData), Decimalvalue), FormattedString)
                        Else
                            sValue = Math.Round(GetUndercutHeight(oCavityData), Decimalvalue)
                        End If

                        GetUnderCutDimValues = InValue.Replace("$HEIGHT", sValue)
                    ElseIf InStr(InValue, "$OFFSET") > 0 Then
                        If ShowTrailingZero = 1 Then
                            sValue = Format(Math.Round(GetUnderOffset(oCavityData, LengthUnit), Decimalvalue), FormattedString)

                        Else
                            sValue = Math.Round(GetUnderOffset(oCavityData, LengthUnit), Decimalvalue)

                        End If

                        GetUnderCutDimValues = InValue.Replace("$OFFSET", sValue)
                    End If

                End If

                'If string collected then lets form the user data string layout

                If GetUnderCutDimValues <> "" Then
                    ' The & separators themselves are not kept. With a diameter of 12.500,
                    ' "M10&$DIA&DEEP" becomes "M1012.500DEEP". The prefix and suffix are added
                    ' only when a value was produced.
                    GetUnderCutDimValues = strAdditionalStringBeforeDim & GetUnderCutDimValues & strAdditionalStringAfterDim
                End If
            End If
        Else
            ' With no keyword, the text is returned trimmed and uppercased, and the caller's ByRef
            ' InValue is changed the same way.
            GetUnderCutDimValues = InValue

        End If

    End Function

    ''' <summary>
    ''' Full depth is the undercut depth plus the undercut height plus the lead height of the cavity
    ''' named in Free1. Depth 2, height 3 and lead 10 give 15. Lead height stays 0 when Free1 is
    ''' blank, the cavity cannot be read, or it is a DH cavity.
    ''' </summary>
    Private Function GetUnderFullDepthFromSurface(ByVal oApp As SldWorks, ByVal oPartDoc As ModelDoc2, ByVal UCData As CavityData) As Double
        'Purpose :  Calculate the full depth of the undercut

        Dim dUndersize As Double = GetUndercutDepth(UCData)
        Dim dLeadHeight As Double = 0.0
        Dim dUnderHeight As Double = GetUndercutHeight(UCData)

        If UCData.Free1.Trim <> "" Then
            Dim FreeCavData As CavityData = GetCavity(oApp, oPartDoc, UCData.Free1)
            ' GetCavity returns Nothing when the cavity cannot be prepared for reading, so this
            ' check is required.
            If FreeCavData Is Nothing = False Then
                If FreeCavData.CavityType.ToUpperInvariant <> "DH".ToUpperInvariant Then
                    If FreeCavData.IsSunCavity Then
                        ' For a sun cavity the lead height is the LS depth minus the depth of the
                        ' LS circle: an LS depth of 25 and a circle depth of 15 give 10.
                        dLeadHeight = FreeCavData.LSDepth - FreeCavData.GetCircleDepth(FreeCavData.LSCircleNumber)
                    Else
                        dLeadHeight = FreeCavData.Circle0Depth
                    End If
                End If
                FreeCavData = Nothing
            End If
        End If

        GetUnderFullDepthFromSurface = dUndersize + dUnderHeight + dLeadHeight
    End Function

    ''' <summary>
    ''' Returns Nothing when PrepareCavityForRead fails. A new LayoutVariables is built on every
    ''' call.
    ''' </summary>
    Private Function GetCavity(ByVal oApp As SldWorks, ByVal oPartDoc As ModelDoc2, ByVal oParentCavityID As String) As CavityData
        Dim oLayoutVariables As New LayoutVariables(oApp, oPartDoc)
        Dim oCavData As CavityData = oLayoutVariables.GetCavityDataWithGUID(oApp, oPartDoc, oParentCavityID)
        If oCavData.PrepareCavityForRead Then GetCavity = oCavData
        oCavData = Nothing
        oLayoutVariables = Nothing
    End Function

    ''' <summary>
    ''' Description:    This function is used to get undercut value from undercut data for given Diameter in 
    '''                 columns of undercut completed operation values.
    '''                 This has been created to support multi parameter key word value into under cut values
    '''                 This has splitted code from existing GetUnderCutDimValues Function
    ''' Return Value:   The textual value of a undercut column is returned for a particular circle.
    ''' Parameter:      Diameter as String - is the name of the dimension to get textual value in the format of "CSK90$(DIA-20ABC)"
    '''                 oCavityData as CavityData - Instance of Cavity Data from the read cavity table data for that part           
    '''                 IsDiaColumn : Checks an input value is Diameter Column
    '''                 IsDepthColumn : Checks an input value is Depth column
    '''                 DecimalValue : Specifies number of digits after decimal value
    '''                 TrailingZero: 0 means Off Trailing zero , 1 means Trailing zero true
    ''' </summary>
    Private Function GetUndercutDimValuesFromMultipleParameter(ByVal InvAppObj As SldWorks, ByVal PartDocumentObj As ModelDoc2, ByRef Diameter As String, ByRef oCavityData As CavityData, ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, ByVal DecimalValue As Short, ByVal LengthUnit As swLengthUnit_e, Optional ByVal TrailingZero As Short = 0, Optional ByVal FormattedString As String = "####0.000") As String
        'Variables Declaration
        Dim sCavityGUID As String = String.Empty
        Dim sParentCavityGUID As String = String.Empty
        'Clean up the parameter
        Diameter = Trim(UCase(Diameter))
        If Diameter = "" Then
            GetUndercutDimValuesFromMultipleParameter = ""
        Else
            'Condition will check A Special parameter. Special parameters start with a $ 
            If (Diameter = "$DIA" Or Diameter = "$STEP0") And IsDiaColumn Then
            ElseIf (Diameter = "$DEPTH" Or Diameter = "$STEP0") And IsDepthColumn Then
            ElseIf Diameter = "$STEP0" And (Not IsDiaColumn) And (Not IsDepthColumn) Then
                GetUndercutDimValuesFromMultipleParameter = Diameter
            ElseIf Diameter = "$Height" Then
                GetUndercutDimValuesFromMultipleParameter = GetUndercutHeight(oCavityData)
            ElseIf Diameter = "$OFFSET" Then
                ' Returns the raw offset converted to text, without the rounding used in the
                ' keyword loop.
                GetUndercutDimValuesFromMultipleParameter = GetUnderOffset(oCavityData, LengthUnit)
            ElseIf InStr(Diameter, "$DIA") > 0 Or InStr(Diameter, "$HEIGHT") > 0 _
                    Or InStr(Diameter, "$DEPTH") > 0 Or InStr(Diameter, "$STEP0") > 0 Or InStr(Diameter, "$OFFSET") > 0 Then
                Dim CompleteString As String = ""
                Dim ArrSplit() As String = Diameter.Split("$")
                For n As Short = LBound(ArrSplit) To UBound(ArrSplit)
                    If InStr(ArrSplit(n), "DIA") > 0 Then
                        If CompleteString.Trim = "" Then
                            ' Called with IsMultiParameterSupported False and one keyword, so the
                            ' call takes the single-keyword path and does not come back here.
                            CompleteString = ArrSplit(n).Replace("DIA", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                        Else
                            CompleteString &= ArrSplit(n).Replace("DIA", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                        End If
                    ElseIf InStr(ArrSplit(n), "HEIGHT") > 0 Then
                        If CompleteString.Trim = "" Then
                            CompleteString = ArrSplit(n).Replace("HEIGHT", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$HEIGHT", oCavityData, False, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                        Else
                            CompleteString &= ArrSplit(n).Replace("HEIGHT", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$HEIGHT", oCavityData, False, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                        End If
                    ElseIf InStr(ArrSplit(n), "DEPTH") > 0 Then
                        If CompleteString.Trim = "" Then
                            CompleteString = ArrSplit(n).Replace("DEPTH", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                        Else
                            CompleteString &= ArrSplit(n).Replace("DEPTH", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                        End If
                    ElseIf InStr(ArrSplit(n), "OFFSET") > 0 Then
                        If CompleteString.Trim = "" Then
                            CompleteString = ArrSplit(n).Replace("OFFSET", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$OFFSET", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                        Else
                            CompleteString &= ArrSplit(n).Replace("OFFSET", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$OFFSET", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                        End If
                    ElseIf InStr(ArrSplit(n), "STEP0") > 0 Then
                        Dim sValue As String
                        If IsDiaColumn Then
                            sValue = GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString)
                        ElseIf IsDepthColumn Then
                            sValue = GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString)
                        Else
                            sValue = "STEP0"
                        End If

                        If CompleteString.Trim = "" Then
                            CompleteString = ArrSplit(n).Replace("STEP0", sValue)
                        Else
                            CompleteString &= ArrSplit(n).Replace("STEP0", sValue)
                        End If
                    Else
                        CompleteString = ArrSplit(n)
                    End If
                Next
                If CompleteString.Trim = "" Then
                    GetUndercutDimValuesFromMultipleParameter = Diameter
                Else
                    GetUndercutDimValuesFromMultipleParameter = CompleteString
                End If
            Else
                GetUndercutDimValuesFromMultipleParameter = Diameter

            End If
        End If

    End Function

    ''' <summary>
    ''' The undercut height is read from the Circle0Angle field.
    ''' </summary>
    Private Function GetUndercutHeight(ByVal UCData As CavityData) As Double
        GetUndercutHeight = EvaluateToDoubleT(UCData.Circle0Angle)
    End Function

    ''' <summary>
    ''' The undercut depth is read from the Circle0Depth field.
    ''' </summary>
    Private Function GetUndercutDepth(ByVal UCData As CavityData) As Double
        GetUndercutDepth = EvaluateToDoubleT(UCData.Circle0Depth)
    End Function

#End Region

End Module
