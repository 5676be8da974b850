' Draws a cavity envelope profile into the active sketch from a semicolon-separated string of arc
' and line records, and derives a unit axis direction from a sketch line. Both CreateEnvelope
' overloads split the string into separate arc and line buffers. Each value is converted with
' ChangeValueInInternalUnit under LengthUnit and placed as an offset from a reference sketch
' point. The segments are created through partDoc and tied back to that point with relations or
' horizontal and vertical dimensions, selecting with swSelData. The overloads share the
' class-level partDoc, swSelData, LengthUnit and resManager, and CreateArc2 and CreateLine2 draw
' into whatever sketch is being edited on partDoc. GetCavityAxis stands apart: it maps a segment's
' end points through a MathTransform built with swMathUtil and returns their normalised direction.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System
Imports System.Math
Imports VestLocalization
Partial Public Class CavityByRevolution

#Region " Global Variable declaration "

#End Region
#Region "CreateEnvelope"
    ''' <summary>
    ''' Reads the envelope string from the cavity structure's EnvelopDimensions and draws it around
    ''' oRefpt. Face "C" mirrors every offset through the reference point, and any other value adds
    ''' the offsets as given. Returns True once both drawing loops finish, and the default False
    ''' when the string is empty or Nothing.
    ''' </summary>
    Private Function CreateEnvelope(ByRef oCavstruct As VESTCavityStructure980.CCavityStructure, ByRef oRefpt As SketchPoint, Optional ByVal Face As String = "A") As Boolean

        ' Flat buffer of arc values filled in token order, so arc n occupies indexes 6*n to 6*n+5.
        Dim sAData(300) As String '+++ 09/08/06 To store all arcs ie 6 values
        ' Line n likewise occupies indexes 4*n to 4*n+3.
        Dim sLData(300) As String '+++ 09/08/06 To store all lines ie 4 values

        Dim vECDim As Object, bIsSelected As Boolean, MaxRows As Short, mRow As Short, mCol As Short
        Dim TempArr() As Double, TempArr1() As Double, TempArr2() As Double

        Dim sketchArc As SketchArc
        Dim sketchLn As SketchSegment
        Dim swSketchPoint As SketchPoint
        Dim swDispDim As DisplayDimension
        Dim RowArc As Short, RowLine As Short

        Dim EnvelopeDimensions As String = oCavstruct.EnvelopDimensions

        ' In Visual Basic a string compared with vbNullString is also equal when it is empty, so
        ' both Nothing and "" leave here with the default return of False.
        If EnvelopeDimensions = vbNullString Then
            Exit Function
        End If
        If EnvelopeDimensions <> "" Then
            '+++ Provision Added as on 09/21/2007
            'Arc and Line data is seperated by ";" symbol

            vECDim = Split(EnvelopeDimensions, ";")
            ' Tokens form one flat sequence: a marker "A" or "L" followed by its values. For
            ' example, "A;10;0;20;0;0;10;L;0;0;5;0" splits into twelve tokens, giving MaxRows 11.
            MaxRows = UBound(vECDim)

            '--- Extraction of ARC and LINE data
            RowArc = 0 : RowLine = 0
            ' Every token is tested as a marker, value tokens included, and a marker copies the
            ' next six (arc) or four (line) tokens. In the example, index 0 fills sAData(0..5)
            ' with 10,0,20,0,0,10 and index 7 fills sLData(0..3) with 0,0,5,0.
            For mRow = 0 To MaxRows
                '+++ For Arcs
                If vECDim(mRow) = "A" Then
                    For mCol = 1 To 6 'arc data is of 6 columns from the grid
                        sAData(RowArc) = vECDim(mRow + mCol)
                        RowArc = RowArc + 1
                    Next mCol
                End If
                '+++ For Lines
                If vECDim(mRow) = "L" Then
                    For mCol = 1 To 4 'line data is of 4 columns from the grid
                        sLData(RowLine) = vECDim(mRow + mCol)
                        RowLine = RowLine + 1
                    Next mCol
                End If
            Next mRow
        Else
            MsgBox(resManager.GetString("NoDataAvailableToCreateEnvelope"), MsgBoxStyle.Information, resManager.GetString("InsertCavity")) : Exit Function
        End If
        '+++ Checks sAData and sLData and warns if correct data is not present.

        For mRow = 0 To UBound(sAData)
            ' A marker can only land in a value buffer when it was among the tokens copied after
            ' another marker, that is, when a record had fewer values than its marker expects. The
            ' message is shown once per such slot, and the function does not leave here.
            If sAData(mRow) = "A" Or sAData(mRow) = "L" Then
                MsgBox(resManager.GetString("InvalidEnvelopeData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            End If
        Next mRow

        For mRow = 0 To UBound(sLData)
            ' Same check for the line buffer.
            If sLData(mRow) = "A" Or sLData(mRow) = "L" Then
                MsgBox(resManager.GetString("InvalidEnvelopeData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            End If
        Next mRow

        ' Three reusable coordinate triples, fully overwritten by each record before use.
        ReDim TempArr(2), TempArr1(2), TempArr2(2)

        ' Visits the first slot of each six-slot arc record. Slots never filled hold Nothing,
        ' which compares equal to "" and is skipped.
        For mRow = 0 To UBound(sAData) Step 6
            '+++ Only If arc data is present. 
            If sAData(mRow) <> "" Then
                '+++ Added as per the new requirement on Feb 01,2011
                If Face = "C" Then

                    ' Face "C" subtracts every converted offset from the reference point,
                    ' mirroring the profile through it in X and Y. With reference X 0.1 and a
                    ' converted offset 0.01, this gives 0.09 where other faces give 0.11. Z always
                    ' stays at the reference Z, so the whole profile lies in the plane through
                    ' that point.
                    TempArr(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sAData(mRow)), LengthUnit)
                    TempArr(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sAData(mRow + 1)), LengthUnit)
                    TempArr(2) = oRefpt.Z + 0

                    TempArr1(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sAData(mRow + 2)), LengthUnit) 'start point
                    TempArr1(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sAData(mRow + 3)), LengthUnit) 'start point
                    TempArr1(2) = oRefpt.Z + 0
                
                    TempArr2(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sAData(mRow + 4)), LengthUnit) 'end point 
                    TempArr2(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sAData(mRow + 5)), LengthUnit) 'end point        
                    TempArr2(2) = oRefpt.Z + 0

                Else
                    ' Values 1-2 go to TempArr, 3-4 to TempArr1 and 5-6 to TempArr2, each added to
                    ' oRefpt after ChangeValueInInternalUnit converts it from LengthUnit.
                    TempArr(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sAData(mRow)), LengthUnit)
                    TempArr(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sAData(mRow + 1)), LengthUnit)
                    TempArr(2) = oRefpt.Z + 0

                    TempArr1(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sAData(mRow + 2)), LengthUnit) 'start point
                    TempArr1(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sAData(mRow + 3)), LengthUnit) 'start point
                    TempArr1(2) = oRefpt.Z + 0

                    TempArr2(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sAData(mRow + 4)), LengthUnit) 'end point 
                    TempArr2(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sAData(mRow + 5)), LengthUnit) 'end point        
                    TempArr2(2) = oRefpt.Z + 0
                End If

                'Creating Arc for Envelope and insertion with dimensioning of arc.
                sketchArc = partDoc.CreateArc2(TempArr2(0), TempArr2(1), TempArr2(2), TempArr1(0), TempArr1(1), TempArr1(2), TempArr(0), TempArr(1), TempArr(2), -1)
                ' CreateArc2 above took TempArr2 (the fifth and sixth values) as the centre,
                ' TempArr1 as the first point and TempArr as the second point, with direction -1
                ' meaning clockwise. The centre read here therefore comes from the fifth and sixth
                ' values.
                swSketchPoint = sketchArc.GetCenterPoint2
                ' Select4 with False replaces the current selection with this point, and the call
                ' with True appends oRefpt. This gives the two-point selection that the relation
                ' and dimension calls act on.
                bIsSelected = swSketchPoint.Select4(False, swSelData)
                bIsSelected = oRefpt.Select4(True, swSelData)
                ' A centre lying on the reference point, as judged by IsTendsToZero on each
                ' coordinate difference, is tied with a coincident relation instead of zero-length
                ' dimensions.
                If IsTendsToZero(swSketchPoint.X - oRefpt.X) And IsTendsToZero(swSketchPoint.Y - oRefpt.Y) And IsTendsToZero(swSketchPoint.Z - oRefpt.Z) Then
                    partDoc.SketchAddConstraints("sgCOINCIDENT")
                Else
                    swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)
                    ' The same pair is selected again before the vertical dimension, so it also
                    ' measures centre to reference point.
                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddVerticalDimension2(0, 0, 0)
                End If

                ' The arc's start point is dimensioned to oRefpt both horizontally and vertically,
                ' reselecting the pair between the two dimensions.
                swSketchPoint = sketchArc.GetStartPoint2
                bIsSelected = swSketchPoint.Select4(False, swSelData)
                bIsSelected = oRefpt.Select4(True, swSelData)
                swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)
                bIsSelected = swSketchPoint.Select4(False, swSelData)
                bIsSelected = oRefpt.Select4(True, swSelData)
                swDispDim = partDoc.AddVerticalDimension2(0, 0, 0)


                ' The end point gets only a horizontal dimension. With the centre and start point
                ' fixed the radius is already set, so the end point stays on that circle.
                swSketchPoint = sketchArc.GetEndPoint2
                bIsSelected = swSketchPoint.Select4(False, swSelData)
                bIsSelected = oRefpt.Select4(True, swSelData)
                swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)
                '--- End Arc Creation and dimensioning 

            End If
        Next mRow

        ' Line records take four slots, so the loop steps by 4; values 1-2 give one end and values
        ' 3-4 the other.
        For mRow = 0 To UBound(sLData) Step 4
            '+++ Only If line data is present. 
            If sLData(mRow) <> "" Then

                '+++ Added as per the new requirement on Feb 01,2011

                If Face = "C" Then
                    ' The same mirroring rule as for arcs applies to line ends under Face "C".
                    TempArr(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sLData(mRow)), LengthUnit)
                    TempArr(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sLData(mRow + 1)), LengthUnit)
                    TempArr(2) = oRefpt.Z + 0

                    TempArr1(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sLData(mRow + 2)), LengthUnit)
                    TempArr1(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sLData(mRow + 3)), LengthUnit)
                    TempArr1(2) = oRefpt.Z + 0
                Else
                    TempArr(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sLData(mRow)), LengthUnit)
                    TempArr(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sLData(mRow + 1)), LengthUnit)
                    TempArr(2) = oRefpt.Z + 0

                    TempArr1(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sLData(mRow + 2)), LengthUnit)
                    TempArr1(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sLData(mRow + 3)), LengthUnit)
                    TempArr1(2) = oRefpt.Z + 0

                End If

                ' Both ends share the reference Z, so comparing X and Y is enough. Ends that agree
                ' within 0.00001 in both draw nothing; for example, a record 5,0,5,0 is skipped.
                If Abs(TempArr(0) - TempArr1(0)) < 0.00001 And Abs(TempArr(1) - TempArr1(1)) < 0.00001 Then
                Else
                    'Creating Line for Envelope and insertion with dimensioning of line.

                    sketchLn = partDoc.CreateLine2(TempArr(0), TempArr(1), TempArr(2), TempArr1(0), TempArr1(1), TempArr1(2))
                    ' Each end of the line is dimensioned horizontally and vertically to oRefpt,
                    ' with the pair reselected before every dimension.
                    swSketchPoint = sketchLn.GetStartPoint2
                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)
                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddVerticalDimension2(0, 0, 0)

                    swSketchPoint = sketchLn.GetEndPoint2
                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)

                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddVerticalDimension2(0, 0, 0)
                End If
                '--- End Line Creation and dimensioning 
            End If
        Next mRow

        ' Clearing these variables leaves the created sketch entities and dimensions in the
        ' sketch; only the local references are reset.
        sketchLn = Nothing
        sketchArc = Nothing

        swDispDim = Nothing
        swSketchPoint = Nothing
        ' True is reached only after both the arc and line loops have run.
        CreateEnvelope = True
    End Function
    ''' <summary>
    ''' Public overload that takes the envelope string directly instead of reading it from a cavity
    ''' structure. Parsing, Face handling, drawing and dimensioning match the private overload step
    ''' for step.
    ''' </summary>
    Public Function CreateEnvelope(ByRef EnvelopDim As String, ByRef oRefpt As SketchPoint, Optional ByVal Face As String = "A") As Boolean

        Dim sAData(300) As String '+++ 09/08/06 To store all arcs ie 6 values
        Dim sLData(300) As String '+++ 09/08/06 To store all lines ie 4 values

        Dim vECDim As Object, bIsSelected As Boolean, MaxRows As Short, mRow As Short, mCol As Short
        Dim TempArr() As Double, TempArr1() As Double, TempArr2() As Double

        Dim sketchArc As SketchArc
        Dim sketchLn As SketchSegment
        Dim swSketchPoint As SketchPoint
        Dim swDispDim As DisplayDimension
        Dim RowArc As Short, RowLine As Short


        Dim EnvelopeDimensions As String = EnvelopDim

        ' Nothing or an empty string returns the default False before any parsing.
        If EnvelopeDimensions = vbNullString Then
            Exit Function
        End If
        If EnvelopeDimensions <> "" Then
            '+++ Provision Added as on 09/21/2007
            'Arc and Line data is seperated by ";" symbol

            vECDim = Split(EnvelopeDimensions, ";")
            MaxRows = UBound(vECDim)

            '--- Extraction of ARC and LINE data
            RowArc = 0 : RowLine = 0
            ' Each marker copies the following six or four tokens into the arc or line buffer, in
            ' token order.
            For mRow = 0 To MaxRows
                '+++ For Arcs
                If vECDim(mRow) = "A" Then
                    For mCol = 1 To 6 'arc data is of 6 columns from the grid
                        sAData(RowArc) = vECDim(mRow + mCol)
                        RowArc = RowArc + 1
                    Next mCol
                End If
                '+++ For Lines
                If vECDim(mRow) = "L" Then
                    For mCol = 1 To 4 'line data is of 4 columns from the grid
                        sLData(RowLine) = vECDim(mRow + mCol)
                        RowLine = RowLine + 1
                    Next mCol
                End If
            Next mRow
        Else
            MsgBox(resManager.GetString("NoDataAvailableToCreateEnvelope"), MsgBoxStyle.Information, resManager.GetString("InsertCavity")) : Exit Function
        End If
        '+++ Checks sAData and sLData and warns if correct data is not present.

        For mRow = 0 To UBound(sAData)
            ' Warns for any marker that was copied as a value, without leaving the function.
            If sAData(mRow) = "A" Or sAData(mRow) = "L" Then
                MsgBox(resManager.GetString("InvalidEnvelopeData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            End If
        Next mRow

        For mRow = 0 To UBound(sLData)
            If sLData(mRow) = "A" Or sLData(mRow) = "L" Then
                MsgBox(resManager.GetString("InvalidEnvelopeData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            End If
        Next mRow

        ReDim TempArr(2), TempArr1(2), TempArr2(2)

        ' Each arc record starts at a multiple of six, and unfilled slots are skipped.
        For mRow = 0 To UBound(sAData) Step 6
            '+++ Only If arc data is present. 
            If sAData(mRow) <> "" Then
                '+++ Added as per the new requirement on Feb 01,2011
                If Face = "C" Then

                    ' Under Face "C" offsets are subtracted from oRefpt, otherwise they are added;
                    ' Z stays at the reference Z.
                    TempArr(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sAData(mRow)), LengthUnit)
                    TempArr(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sAData(mRow + 1)), LengthUnit)
                    TempArr(2) = oRefpt.Z + 0

                    TempArr1(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sAData(mRow + 2)), LengthUnit) 'start point
                    TempArr1(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sAData(mRow + 3)), LengthUnit) 'start point
                    TempArr1(2) = oRefpt.Z + 0

                    TempArr2(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sAData(mRow + 4)), LengthUnit) 'end point 
                    TempArr2(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sAData(mRow + 5)), LengthUnit) 'end point        
                    TempArr2(2) = oRefpt.Z + 0

                Else
                    TempArr(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sAData(mRow)), LengthUnit)
                    TempArr(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sAData(mRow + 1)), LengthUnit)
                    TempArr(2) = oRefpt.Z + 0

                    TempArr1(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sAData(mRow + 2)), LengthUnit) 'start point
                    TempArr1(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sAData(mRow + 3)), LengthUnit) 'start point
                    TempArr1(2) = oRefpt.Z + 0

                    TempArr2(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sAData(mRow + 4)), LengthUnit) 'end point 
                    TempArr2(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sAData(mRow + 5)), LengthUnit) 'end point        
                    TempArr2(2) = oRefpt.Z + 0
                End If

                'Creating Arc for Envelope and insertion with dimensioning of arc.
                sketchArc = partDoc.CreateArc2(TempArr2(0), TempArr2(1), TempArr2(2), TempArr1(0), TempArr1(1), TempArr1(2), TempArr(0), TempArr(1), TempArr(2), -1)
                ' The centre built from the fifth and sixth values is either made coincident with
                ' oRefpt or dimensioned to it in both directions.
                swSketchPoint = sketchArc.GetCenterPoint2
                bIsSelected = swSketchPoint.Select4(False, swSelData)
                bIsSelected = oRefpt.Select4(True, swSelData)
                If IsTendsToZero(swSketchPoint.X - oRefpt.X) And IsTendsToZero(swSketchPoint.Y - oRefpt.Y) And IsTendsToZero(swSketchPoint.Z - oRefpt.Z) Then
                    partDoc.SketchAddConstraints("sgCOINCIDENT")
                Else
                    swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)
                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddVerticalDimension2(0, 0, 0)
                End If

                ' The start point receives both a horizontal and a vertical dimension to oRefpt.
                swSketchPoint = sketchArc.GetStartPoint2
                bIsSelected = swSketchPoint.Select4(False, swSelData)
                bIsSelected = oRefpt.Select4(True, swSelData)
                swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)
                bIsSelected = swSketchPoint.Select4(False, swSelData)
                bIsSelected = oRefpt.Select4(True, swSelData)
                swDispDim = partDoc.AddVerticalDimension2(0, 0, 0)


                ' With centre and start already fixed, the end point gets only a horizontal
                ' dimension.
                swSketchPoint = sketchArc.GetEndPoint2
                bIsSelected = swSketchPoint.Select4(False, swSelData)
                bIsSelected = oRefpt.Select4(True, swSelData)
                swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)
                '--- End Arc Creation and dimensioning 

            End If
        Next mRow

        ' Line records are four slots wide; values 1-2 are one end and values 3-4 the other.
        For mRow = 0 To UBound(sLData) Step 4
            '+++ Only If line data is present. 
            If sLData(mRow) <> "" Then

                '+++ Added as per the new requirement on Feb 01,2011

                If Face = "C" Then
                    TempArr(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sLData(mRow)), LengthUnit)
                    TempArr(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sLData(mRow + 1)), LengthUnit)
                    TempArr(2) = oRefpt.Z + 0

                    TempArr1(0) = oRefpt.X - ChangeValueInInternalUnit(CDbl(sLData(mRow + 2)), LengthUnit)
                    TempArr1(1) = oRefpt.Y - ChangeValueInInternalUnit(CDbl(sLData(mRow + 3)), LengthUnit)
                    TempArr1(2) = oRefpt.Z + 0
                Else
                    TempArr(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sLData(mRow)), LengthUnit)
                    TempArr(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sLData(mRow + 1)), LengthUnit)
                    TempArr(2) = oRefpt.Z + 0

                    TempArr1(0) = oRefpt.X + ChangeValueInInternalUnit(CDbl(sLData(mRow + 2)), LengthUnit)
                    TempArr1(1) = oRefpt.Y + ChangeValueInInternalUnit(CDbl(sLData(mRow + 3)), LengthUnit)
                    TempArr1(2) = oRefpt.Z + 0

                End If

                ' Lines whose ends agree within 0.00001 in X and Y are not drawn.
                If Abs(TempArr(0) - TempArr1(0)) < 0.00001 And Abs(TempArr(1) - TempArr1(1)) < 0.00001 Then
                Else
                    'Creating Line for Envelope and insertion with dimensioning of line.

                    sketchLn = partDoc.CreateLine2(TempArr(0), TempArr(1), TempArr(2), TempArr1(0), TempArr1(1), TempArr1(2))
                    ' Both line ends receive horizontal and vertical dimensions against oRefpt.
                    swSketchPoint = sketchLn.GetStartPoint2
                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)
                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddVerticalDimension2(0, 0, 0)

                    swSketchPoint = sketchLn.GetEndPoint2
                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddHorizontalDimension2(0, 0, 0)

                    bIsSelected = swSketchPoint.Select4(False, swSelData)
                    bIsSelected = oRefpt.Select4(True, swSelData)
                    swDispDim = partDoc.AddVerticalDimension2(0, 0, 0)
                End If
                '--- End Line Creation and dimensioning 
            End If
        Next mRow

        sketchLn = Nothing
        sketchArc = Nothing

        swDispDim = Nothing
        swSketchPoint = Nothing
        ' Returns True after all records have been processed.
        CreateEnvelope = True
    End Function
#End Region

#Region "GetCavityAxis"
    ''' <summary>
    ''' Computes the unit direction of a sketch line after mapping both of its ends through
    ''' Transform, and returns it in oAxis. The vector points from the segment's start point to its
    ''' end point, so reversing the segment reverses the axis.
    ''' </summary>
    Public Sub GetCavityAxis(ByRef oAxisLine As SketchSegment, _
                                                        ByRef oAxis As MathVector, _
                                                        ByRef Transform As MathTransform)
        Dim arrayData(2) As Double
        ' The start point's coordinates are gathered into a three-element array, the form that
        ' CreatePoint takes.
        arrayData(0) = oAxisLine.GetStartPoint2.X
        arrayData(1) = oAxisLine.GetStartPoint2.Y
        arrayData(2) = oAxisLine.GetStartPoint2.Z

        Dim StartPoint As MathPoint
        StartPoint = swMathUtil.CreatePoint(arrayData)

        ' arrayData is overwritten with the end point's coordinates for the second MathPoint.
        arrayData(0) = oAxisLine.GetEndPoint2.X
        arrayData(1) = oAxisLine.GetEndPoint2.Y
        arrayData(2) = oAxisLine.GetEndPoint2.Z
        Dim EndPoint As MathPoint
        EndPoint = swMathUtil.CreatePoint(arrayData)

        ' Both points go through the same Transform, so the direction is expressed in that
        ' transform's target frame. With an identity transform, start (0,0,0) and end (0,0,0.05)
        ' give an axis of (0,0,1).
        StartPoint = StartPoint.MultiplyTransform(Transform)
        EndPoint = EndPoint.MultiplyTransform(Transform)

        Dim StartVector As MathVector
        Dim EndVector As MathVector
        StartVector = StartPoint.ConvertToVector

        EndVector = EndPoint.ConvertToVector
        ' End minus start gives the segment's direction scaled by its length, and Normalise then
        ' reduces it to length 1.
        oAxis = EndVector.Subtract(StartVector)

        oAxis = oAxis.Normalise

        StartVector = Nothing
        EndVector = Nothing
        StartPoint = Nothing
        EndPoint = Nothing
    End Sub
#End Region
End Class
