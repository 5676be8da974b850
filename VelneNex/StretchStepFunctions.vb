''' <summary>
''' Shifts the depths of a cavity's steps and ports on the add/modify cavity form when one step is
''' stretched, and writes the results back into the form's text boxes and net-info grid. StretchStep
''' first rebuilds CavityObject from the form through PopulateCavityData, so port positions are
''' worked out from the values as they stood before the change. It then adds the change to each
''' existing step from the stretched one through index 11 and keeps step 12 at least as deep as the
''' net depth. Next it moves or widens each port that GetCavityPorts finds, according to where the
''' port sits relative to the stretched step. StepAtDepth, LastStepofCavity, isStepExists and
''' StepDepthwithCone map a depth to a step index, and EvaluateToDouble parses the decimal and
''' fraction strings that all of them read.
''' </summary>
Public Class StretchStepFunctions

    ''' <summary>
    ''' Form whose step text boxes (indices 0 to 12), insertion depth box and net-info grid are read
    ''' by PopulateCavityData and rewritten by StretchStep; it must be assigned before StretchStep
    ''' runs.
    ''' </summary>
    Friend addModifyFormObj As frmAddModifyCavity

    ''' <summary>
    ''' Snapshot of the form's values, rebuilt at the start of each StretchStep and set to Nothing
    ''' before it returns, so it holds data only during one call.
    ''' </summary>
    Private CavityObject As VESTManifold980.Cavity

    ''' <summary>
    ''' Copies the form into a fresh Cavity: all 13 circle rows, then either the insertion depth for
    ''' a port cavity or the grid's first six rows as ports 1 to 6, with column 1 as diameter and
    ''' column 2 as depth.
    ''' </summary>
    Private Sub PopulateCavityData()

        Dim i As Int32

        CavityObject = New VESTManifold980.Cavity()

        CavityObject.CavityType = CavityDataToStretch.CavityType

        For i = 0 To 12
            CavityObject.SetCircleDia(i, addModifyFormObj.txtCircleDia(i).Text)
            CavityObject.SetCircleDepth(i, addModifyFormObj.txtCircleDepth(i).Text)
            CavityObject.SetCircleAngle(i, addModifyFormObj.txtCircleAngle(i).Text)
        Next

        If CavityObject.CavityType.Trim().ToLowerInvariant() = "port" Then
            CavityObject.InsertionDepth = addModifyFormObj.txtInsertionDepth.Text
        Else
            For i = 0 To 5
                ' A missing or unreadable grid row throws, and the exception is swallowed so the
                ' remaining rows are still copied.
                Try
                    CavityObject.SetPortDia(i + 1, GetVal(addModifyFormObj.dataGridNetInfo.Rows(i).Cells(1).Value))
                    CavityObject.SetPortDepth(i + 1, GetVal(addModifyFormObj.dataGridNetInfo.Rows(i).Cells(2).Value))
                Catch ex As Exception

                End Try

            Next


        End If
    End Sub

    ''' <summary>
    ''' Returns the cell value unchanged; the Object cell value becomes a String when it is passed
    ''' in.
    ''' </summary>
    Private Function GetVal(ByVal input As String) As String

        Dim InvalidInput As Boolean = False

        Return input

    End Function

    ''' <summary>
    ''' Applies ChangeInDepth to step StepIndex and everything below it. Example with ChangeInDepth
    ''' 0.2: a side port with depth 1.5 and diameter 0.5 whose step range includes StepIndex becomes
    ''' depth 1.6 and diameter 0.7, while a port starting below the stretched step moves to 1.7.
    ''' </summary>
    Public Sub StretchStep(ByVal StepIndex As Int32, ByVal ChangeInDepth As Double)
        Dim TotalDepth As Double, Depth As Double, Dia1 As Double, Dia2 As Double, CurStepIndex As Short
        Dim remainingStep As Collection, indx As Int32, ChildStepIndex As Int32, PrevDepth As Double, i As Int32
        Dim TotalNetDepth As Double
        Dim ConeDepth As Double, ChildConeDepth As Double
        Dim oPort As CavityPort
        Dim PortColl As Collection

        PopulateCavityData()

        ' Cavities of type bh, lp and dh are left untouched, though the snapshot is still cleared
        ' before leaving.
        If CavityObject.CavityType.Trim().ToLowerInvariant() = "bh" Or CavityObject.CavityType.Trim().ToLowerInvariant() = "lp" Or CavityObject.CavityType.Trim().ToLowerInvariant() = "dh" Then
            CavityObject = Nothing
            Exit Sub
        End If
        ' Existence is tested on the snapshot, so a step counts only if its diameter, depth and
        ' angle were filled before this call; step 12 is not shifted here but corrected in the
        ' next loop.
        For ChildStepIndex = StepIndex To 11
            If isStepExists(CavityObject, ChildStepIndex) Then
                ' Adds the change to the parsed text and rounds to four places, so "1-1/2" plus
                ' 0.25 becomes 1.75.
                addModifyFormObj.txtCircleDepth(ChildStepIndex).Text = Math.Round(EvaluateToDouble(addModifyFormObj.txtCircleDepth(ChildStepIndex).Text) + ChangeInDepth, 4)

            End If
        Next

        TotalDepth = 0
        ' Walks the enabled depth boxes in order. TotalDepth and CurStepIndex trail one enabled
        ' box behind, so when indx reaches 12 they describe the previous enabled step, using its
        ' already shifted text.
        For indx = 1 To 12
            If addModifyFormObj.txtCircleDepth(indx).Enabled Then


                Depth = EvaluateToDouble(Trim(addModifyFormObj.txtCircleDepth(indx).Text))
                If indx = 12 Then
                    Dim NetDepth As Double = EvaluateToDouble(Trim(addModifyFormObj._txtCircleDepth_0.Text))
                    ' Step 12 must reach at least the step 0 depth plus the previous step's depth
                    ' plus the form's cone compensation plus 0.001; with 2, 1.5 and 0 that is
                    ' 3.501, so a step 12 value of 3.4 is raised to 3.501.
                    TotalNetDepth = NetDepth + TotalDepth + addModifyFormObj.GetConecompensation(CurStepIndex, 12) + 0.001
                    If Depth < TotalNetDepth Then
                        addModifyFormObj.txtCircleDepth(indx).Text = Math.Round(TotalNetDepth, 4)
                    End If


                End If

                TotalDepth = Depth
                CurStepIndex = indx
            End If


        Next

        ' Ports come from the snapshot, so their step ranges reflect the cavity before the shift
        ' applied above.
        GetCavityPorts(CavityObject, PortColl)


        For Each oPort In PortColl
            ' A bottom port moves only when it starts below the stretched step; for a port cavity
            ' its position is held in the insertion depth box, otherwise in grid column 2 of row
            ' Index - 1.
            If oPort.isBottomPort Then
                If StepIndex < oPort.StartStepIndex Then

                    If CavityObject.CavityType.Trim().ToLowerInvariant() = "port" Then

                        addModifyFormObj.txtInsertionDepth.Text = Math.Round(EvaluateToDouble(addModifyFormObj.txtInsertionDepth.Text) + ChangeInDepth, 4)
                    Else
                        addModifyFormObj.dataGridNetInfo.Rows(oPort.Index - 1).Cells(2).Value = Math.Round(EvaluateToDouble(addModifyFormObj.dataGridNetInfo.Rows(oPort.Index - 1).Cells(2).Value) + ChangeInDepth, 4)

                    End If
                End If
            Else
                ' A side port wholly below the stretched step shifts by the full change. One whose
                ' step range contains the stretched step keeps its upper edge: its depth moves by
                ' half the change and its diameter grows by the full change (+0.1 - 0.2/2 = 0).
                ' Ports above the stretched step are not touched.
                If StepIndex < oPort.StartStepIndex Then
                    addModifyFormObj.dataGridNetInfo.Rows(oPort.Index - 1).Cells(2).Value = Math.Round(EvaluateToDouble(addModifyFormObj.dataGridNetInfo.Rows(oPort.Index - 1).Cells(2).Value) + ChangeInDepth, 4)

                ElseIf StepIndex >= oPort.StartStepIndex And StepIndex <= oPort.EndStepIndex Then

                    addModifyFormObj.dataGridNetInfo.Rows(oPort.Index - 1).Cells(2).Value = Math.Round(EvaluateToDouble(addModifyFormObj.dataGridNetInfo.Rows(oPort.Index - 1).Cells(2).Value) + ChangeInDepth / 2, 4)
                    addModifyFormObj.dataGridNetInfo.Rows(oPort.Index - 1).Cells(1).Value = Math.Round(EvaluateToDouble(addModifyFormObj.dataGridNetInfo.Rows(oPort.Index - 1).Cells(1).Value) + ChangeInDepth, 4)
                End If

            End If

        Next

        ' Releases the snapshot so no cavity data outlives the call.
        CavityObject = Nothing
    End Sub

    ''' <summary>
    ''' Port record built by GetCavityPorts: Index is the 1-based port number (grid row Index - 1),
    ''' the depths include the step 0 depth, and the step indices bound the steps the port spans.
    ''' </summary>
    Friend Structure CavityPort
        Public Index As Int32
        Public StartDepth As Double
        Public EndDepth As Double
        Public StartStepIndex As Int32
        Public EndStepIndex As Int32
        Public isBottomPort As Boolean
    End Structure

    ''' <summary>
    ''' Always assigns PortColl a new Collection, which stays empty for bh and lp and for any type
    ''' other than dh, port and cv. CavityPort is a structure, so each Add stores a copy, which lets
    ''' one oPort variable be reused across iterations.
    ''' </summary>
    Friend Sub GetCavityPorts(ByVal oCavity As VESTManifold980.Cavity, ByRef PortColl As Collection)
        Dim i As Int32, StepIndex As Int32, StartStepIndex As Int32, EndStepIndex As Int32
        'the returned coll will have the port as CavityPort
        Dim oPort As CavityPort
        Dim LastStepIndex As Int32
        Dim CavityDepth As Double


        PortColl = New Collection

        If oCavity.CavityType.Trim().ToLowerInvariant() = "bh" Or oCavity.CavityType.Trim().ToLowerInvariant() = "lp" Then
            Exit Sub
        End If


        ' Step 0's depth is the base added to every port depth below.
        CavityDepth = EvaluateToDouble(oCavity.GetCircleDepth(0))

        ' A dh cavity yields one bottom port covering step 0 through the last step.
        If oCavity.CavityType.Trim().ToLowerInvariant() = "dh" Then
            oPort.Index = 1
            oPort.isBottomPort = True
            oPort.StartDepth = 0
            oPort.StartStepIndex = 0
            oPort.EndStepIndex = LastStepofCavity(oCavity)
            PortColl.Add(oPort)
            Exit Sub
        End If

        ' The single bottom port of a port cavity starts at the base plus the insertion depth, for
        ' example 2 + 0.75 = 2.75, mapped to a step with cone depths ignored.
        If oCavity.CavityType.Trim().ToLowerInvariant() = "port" Then
            oPort.Index = 1
            oPort.isBottomPort = True
            oPort.StartDepth = CavityDepth + EvaluateToDouble(oCavity.InsertionDepth)
            oPort.StartStepIndex = StepAtDepth(oCavity, CavityDepth + EvaluateToDouble(oCavity.InsertionDepth), True)
            oPort.EndStepIndex = LastStepofCavity(oCavity)
            PortColl.Add(oPort)
            Exit Sub
        End If


        If oCavity.CavityType.Trim().ToLowerInvariant() = "cv" Then
            ' When port 1 has no diameter, ports are walked from the highest number down and port
            ' 1 is the bottom port; otherwise they run upward and the last port is the bottom
            ' port.
            If EvaluateToDouble(oCavity.GetPortDia(1)) = 0 Then
                For i = CavityDataToStretch.NumberOfPorts To 1 Step -1
                    oPort.Index = i
                    ' Start depth is the base plus the port depth minus half the diameter, and end
                    ' depth is the base plus the depth plus half; base 2, depth 1 and diameter 0.5
                    ' give 2.75 and 3.25.
                    oPort.StartDepth = CavityDepth + EvaluateToDouble(oCavity.GetPortDepth(i)) - (EvaluateToDouble(oCavity.GetPortDia(i)) / 2)
                    oPort.StartStepIndex = StepAtDepth(oCavity, oPort.StartDepth, True)
                    If i = 1 Then
                        oPort.isBottomPort = True
                        oPort.EndStepIndex = LastStepofCavity(oCavity)
                    Else
                        oPort.isBottomPort = False
                        oPort.EndDepth = CavityDepth + EvaluateToDouble(oCavity.GetPortDepth(i)) + (EvaluateToDouble(oCavity.GetPortDia(i)) / 2)
                        oPort.EndStepIndex = StepAtDepth(oCavity, oPort.EndDepth, True, True)
                    End If
                    PortColl.Add(oPort)
                Next
            Else
                For i = 1 To CavityDataToStretch.NumberOfPorts

                    oPort.Index = i
                    oPort.StartDepth = CavityDepth + EvaluateToDouble(oCavity.GetPortDepth(i)) - (EvaluateToDouble(oCavity.GetPortDia(i)) / 2)
                    oPort.StartStepIndex = StepAtDepth(oCavity, oPort.StartDepth, True)
                    If i = oCavity.NumberOfPorts Then
                        oPort.isBottomPort = True
                        oPort.EndStepIndex = LastStepofCavity(oCavity)
                    Else
                        oPort.isBottomPort = False
                        oPort.EndDepth = CavityDepth + EvaluateToDouble(oCavity.GetPortDepth(i)) + (EvaluateToDouble(oCavity.GetPortDia(i)) / 2)
                        oPort.EndStepIndex = StepAtDepth(oCavity, oPort.EndDepth, True, True)
                    End If

                    PortColl.Add(oPort)
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns the highest index from 12 down whose diameter is positive; when no step qualifies,
    ''' the loop ends and the function returns Int32's default 0.
    ''' </summary>
    Private Function LastStepofCavity(ByVal oCavity As VESTManifold980.Cavity) As Int32

        Dim i As Int32
        For i = 12 To 0 Step -1
            If EvaluateToDouble(oCavity.GetCircleDia(i)) > 0 Then
                Return i
            End If

        Next

    End Function


    ''' <summary>
    ''' Maps a depth to a step by walking existing steps from the last one toward step 0 and
    ''' comparing against each step's boundary, which is step 0's depth plus its own and optionally
    ''' a cone term toward the next deeper diameter. With flat boundaries, step 0 depth 2 and step 1
    ''' depth 1 (boundary 3) above step 2, depth 3.5 returns 2 and 2.5 returns 1.
    ''' </summary>
    Private Function StepAtDepth(ByVal oCavity As VESTManifold980.Cavity, ByVal depth As Double, Optional ByVal IgnoreConeDepth As Boolean = False, Optional ByVal IsEndStep As Boolean = False) As Int32
        Dim TotalDepth As Double
        Dim Dia1 As Double, Dia2 As Double
        Dim Depth1 As Double
        Dim Angle As Double
        Dim stepIndex As Int32
        Dim LastStepIndex As Int32
        Dim indx As Int32

        LastStepIndex = LastStepofCavity(oCavity)
        ' A cavity with only step 0, or none, always maps to 0.
        If LastStepIndex > 0 Then
            stepIndex = LastStepIndex
            Dia2 = EvaluateToDouble(oCavity.GetCircleDia(LastStepIndex))
        Else
            StepAtDepth = 0
            Exit Function
        End If

        For indx = LastStepIndex - 1 To 0 Step -1
            If isStepExists(oCavity, indx) Then

                If indx = 0 Then
                    Depth1 = EvaluateToDouble(oCavity.GetCircleDepth(indx))
                Else
                    'check if depth1 is cone/virtual cone
                    Depth1 = EvaluateToDouble(oCavity.GetCircleDepth(0)) + EvaluateToDouble(oCavity.GetCircleDepth(indx))
                End If

                Dim StepdDepth As Double
                ' Cone depth is skipped only for start lookups that ask to ignore it; end lookups
                ' always include it.
                If IgnoreConeDepth And Not IsEndStep Then
                    StepdDepth = Depth1
                Else
                    StepdDepth = StepDepthwithCone(EvaluateToDouble(oCavity.GetCircleDia(indx)), Dia2, Depth1, EvaluateToDouble(oCavity.GetCircleAngle(indx)))
                End If

                ' For an end lookup, an exact match at four decimals returns this step (or step
                ' 0). The exception is when its nearest existing parent, measured with a cone
                ' toward this step's diameter, ends at the same depth; then the loop continues
                ' without moving stepIndex.
                If Math.Round(depth, 4) = Math.Round(StepdDepth, 4) And IsEndStep Then
                    If indx = 0 Then
                        Return indx
                    Else

                        Dim ParentStepIndex As Int32, ParentStepDepth As Double
                        For ParentStepIndex = indx - 1 To 0 Step -1
                            If isStepExists(oCavity, ParentStepIndex) Then
                                Exit For
                            End If
                        Next

                        If ParentStepIndex = 0 Then
                            ParentStepDepth = StepDepthwithCone(EvaluateToDouble(oCavity.GetCircleDia(ParentStepIndex)), EvaluateToDouble(oCavity.GetCircleDia(indx)), EvaluateToDouble(oCavity.GetCircleDepth(ParentStepIndex)), EvaluateToDouble(oCavity.GetCircleAngle(ParentStepIndex)))
                        Else
                            ParentStepDepth = StepDepthwithCone(EvaluateToDouble(oCavity.GetCircleDia(ParentStepIndex)), EvaluateToDouble(oCavity.GetCircleDia(indx)), EvaluateToDouble(oCavity.GetCircleDepth(ParentStepIndex)) + EvaluateToDouble(oCavity.GetCircleDepth(0)), EvaluateToDouble(oCavity.GetCircleAngle(ParentStepIndex)))
                        End If


                        If Math.Abs(StepdDepth - ParentStepDepth) > 0.0000001 Then
                            StepAtDepth = indx
                            Exit Function
                        End If

                    End If
                ElseIf Math.Round(depth, 4) >= Math.Round(StepdDepth, 4) Then
                    ' A depth at or below this boundary belongs to the deeper step recorded in
                    ' stepIndex.
                    StepAtDepth = stepIndex
                    Exit Function
                Else
                    ' A depth above the boundary makes this step the candidate and its diameter
                    ' the cone target for the next boundary up; if no boundary is ever reached,
                    ' the function returns the default 0.
                    stepIndex = indx
                    Dia2 = EvaluateToDouble(oCavity.GetCircleDia(indx))
                End If

            End If


        Next


    End Function

    ''' <summary>
    ''' Parses plain numbers, fractions such as "3/8" (0.375) and whole-dash-fraction values such as
    ''' "1-3/4" ((1*4+3)/4 = 1.75); blank input and every other shape give 0.
    ''' </summary>
    Function EvaluateToDouble(ByVal input As String) As Double
        Dim retVal As Double
        Dim spath() As String
        Dim Inp As String
        Dim wholenum As String
        Dim partNum As String
        Dim Denom As String
        Dim InvalidInput As Boolean = False
        Dim interferDepth As String

        Inp = Trim(input)
        If Inp = "" Then
            EvaluateToDouble = 0
            Exit Function
        End If

        ' IsNumeric accepts signed values, so "-1.5" is handled here before the dash split.
        If IsNumeric(Inp) Then
            EvaluateToDouble = CDbl(Inp)
            Exit Function

        Else

            ' Exactly one dash is read as a whole number and a fraction; the first branch below
            ' has no body, so two non-numeric parts fall through to the default 0.
            spath = Split(Inp, "-")
            If UBound(spath) = 1 Then
                'wholenum, partnum
                If IsNumeric(spath(0)) = False And IsNumeric(spath(1)) = False Then 'All fractions
                ElseIf (IsNumeric(spath(0)) = True) And (IsNumeric(spath(1)) = False) Then 'wholenum-fraction

                    wholenum = Trim(spath(0))

                    spath = Split(spath(1), "/")
                    If UBound(spath) = 1 Then
                        If IsNumeric(spath(0)) = False And IsNumeric(spath(1)) = False Then 'it is not //
                            EvaluateToDouble = 0
                            Exit Function
                        ElseIf (IsNumeric(spath(0)) = True) And (IsNumeric(spath(1)) = False) Then  '//
                            EvaluateToDouble = 0
                            Exit Function
                        ElseIf (IsNumeric(spath(0)) = False) And (IsNumeric(spath(1)) = True) Then    '//
                            EvaluateToDouble = 0
                            Exit Function
                        ElseIf (IsNumeric(spath(0)) = True) And (IsNumeric(spath(1)) = True) Then    '// Numeral/numeral
                            partNum = (Trim(spath(0)))
                            Denom = (Trim(spath(1)))
                            ' Double division, so a zero denominator yields infinity or NaN rather
                            ' than raising an error.
                            EvaluateToDouble = ((CDbl(wholenum) * CDbl(Denom)) + CDbl(partNum)) / CDbl(Denom)
                            Exit Function
                        End If
                    Else
                        EvaluateToDouble = 0
                        Exit Function
                    End If

                ElseIf (IsNumeric(spath(0)) = False) And (IsNumeric(spath(1)) = True) Then  'All fractions
                    EvaluateToDouble = 0
                    Exit Function
                ElseIf (IsNumeric(spath(0)) = True) And (IsNumeric(spath(1)) = True) Then  'All fractions
                    EvaluateToDouble = 0
                    Exit Function
                End If
            Else

                spath = Split(Inp, "/")
                If UBound(spath) = 1 Then
                    'Numerator, denominator
                    If IsNumeric(spath(0)) = False And IsNumeric(spath(1)) = False Then 'All fractions
                        EvaluateToDouble = 0
                        Exit Function
                    ElseIf (IsNumeric(spath(0)) = True) And (IsNumeric(spath(1)) = False) Then 'All fractions
                        EvaluateToDouble = 0
                        Exit Function
                    ElseIf (IsNumeric(spath(0)) = False) And (IsNumeric(spath(1)) = True) Then  'All fractions
                        EvaluateToDouble = 0
                        Exit Function
                    ElseIf (IsNumeric(spath(0)) = True) And (IsNumeric(spath(1)) = True) Then  'All fractions
                        partNum = Trim(spath(0))
                        Denom = Trim(spath(1))

                        ' Same double division as the dashed form, with a zero denominator giving
                        ' infinity or NaN.
                        EvaluateToDouble = CDbl(partNum) / CDbl(Denom)
                        Exit Function

                    End If
                Else
                    EvaluateToDouble = 0
                    Exit Function
                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' Diameter must evaluate above zero, while depth and angle only need non-blank text, so a
    ''' depth of "0" still counts.
    ''' </summary>
    Private Function isStepExists(ByVal oCavity As VESTManifold980.Cavity, ByVal index As Int32) As Boolean

        'step is treated as an existing step only if the dia, depth and angle are provided
        If EvaluateToDouble(oCavity.GetCircleDia(index)) > 0 And oCavity.GetCircleDepth(index).Trim() <> String.Empty And oCavity.GetCircleAngle(index).Trim() <> String.Empty Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Adds the axial length of a cone between two diameters, half their difference divided by the
    ''' tangent of the angle in degrees, rounded to five places; 0 and 90 degrees mean a flat step.
    ''' Diameters 1.0 and 0.5, depth 2 and angle 45 give 2 + 0.25/1 = 2.25.
    ''' </summary>
    Private Function StepDepthwithCone(ByVal Dia1 As Double, ByVal Dia2 As Double, ByVal Depth1 As Double, ByVal Angle1 As Double) As Double
        Dim ConeDia As Double

        If Math.Round(Angle1, 3) = 90 Or Math.Round(Angle1, 3) = 0 Then
            StepDepthwithCone = Depth1
            Exit Function
        End If
        ConeDia = (Dia1 - Dia2) / 2
        Angle1 = (Angle1 * 3.141592653589793) / 180
        StepDepthwithCone = Math.Round(Depth1 + ConeDia / Math.Tan(Angle1), 5)


    End Function

End Class
