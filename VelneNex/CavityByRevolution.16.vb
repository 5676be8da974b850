' Adds dimensions between two selected sketch entities and builds advanced-hole element data for
' the straight and countersink hole types. Each dimension method first selects its two entities,
' then maps the given text location from sketch space to model space, then calls the active
' document to add the dimension, then resizes the dimension text and clears the selection. All of
' them use the class-level swSelData, swMathUtil and swApp. The hole methods only fill element
' data objects and return them. ObjectArrayToDispatchWrapperArray wraps an object array so it can
' be passed to COM.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports Microsoft.VisualBasic

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Dimensions a sketch point against a sketch segment and returns the new DisplayDimension. It
    ''' returns Nothing when the dimension is not created or any call throws, because the Catch
    ''' swallows the exception and the result is never assigned. IsHorizontal chooses
    ''' AddHorizontalDimension2 over AddDimension2.
    ''' </summary>
    Function CreateDimensionNew(ByVal oObj1 As SketchPoint, ByVal oObj2 As SketchSegment, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) As DisplayDimension
        Try


            Dim status As Boolean
            Dim swMathPt As MathPoint
            Dim swDisplayDim As DisplayDimension
            Dim Pos(2) As Double
            Dim swDimSegmentLen As DisplayDimension
            Dim swAnnotation As Annotation
            Dim swTextFormat As TextFormat

            ' The first Select4 passes False, which replaces any existing selection. The second
            ' passes True, which appends to it. The add-dimension call then acts on exactly these
            ' two entities.
            status = oObj1.Select4(False, swSelData)
            status = oObj2.Select4(True, swSelData)

            Pos(0) = X
            Pos(1) = Y
            Pos(2) = Z

            swMathPt = swMathUtil.CreatePoint(Pos)
            ' X, Y and Z are sketch coordinates. The add-dimension calls take a location in model
            ' space, so the point is multiplied by the sketch-to-model transform first.
            swMathPt = swMathPt.MultiplyTransform(sketchToModeltransform)

            If IsHorizontal = False Then
                swDisplayDim = swApp.ActiveDoc.AddDimension2(swMathPt.ArrayData(0), swMathPt.ArrayData(1), swMathPt.ArrayData(2))
            Else
                swDisplayDim = swApp.ActiveDoc.AddHorizontalDimension2(swMathPt.ArrayData(0), swMathPt.ArrayData(1), swMathPt.ArrayData(2))
            End If
            ' Processes pending Windows messages twice before the new dimension is read.
            System.Windows.Forms.Application.DoEvents()

            System.Windows.Forms.Application.DoEvents()


            ' The text is formatted only when a dimension came back. If it did not, the function
            ' still deselects both entities and returns Nothing.
            If (swDisplayDim Is Nothing) = False Then
                swAnnotation = swDisplayDim.GetAnnotation
                ' Formats the last text format entry. For example, a count of 1 selects index 0.
                swTextFormat = swAnnotation.GetTextFormat(swAnnotation.GetTextFormatCount - 1)
                swTextFormat.CharHeightInPts = 10
                ' False tells SetTextFormat to use the supplied format rather than the document
                ' default. That makes the 10 pt height stick.
                status = swAnnotation.SetTextFormat(swAnnotation.GetTextFormatCount - 1, False, swTextFormat)
                CreateDimensionNew = swDisplayDim
            End If
            oObj1.DeSelect()
            oObj2.DeSelect()

            swDisplayDim = Nothing
            swAnnotation = Nothing
            swTextFormat = Nothing
            swMathPt = Nothing
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Same sequence as the point-to-segment overload, but it dimensions two sketch segments.
    ''' Overload resolution picks this version when both arguments are SketchSegment.
    ''' </summary>
    Function CreateDimensionNew(ByVal oObj1 As SketchSegment, ByVal oObj2 As SketchSegment, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) As DisplayDimension
        Try


            Dim status As Boolean
            Dim swMathPt As MathPoint
            Dim swDisplayDim As DisplayDimension
            Dim Pos(2) As Double
            Dim swDimSegmentLen As DisplayDimension
            Dim swAnnotation As Annotation
            Dim swTextFormat As TextFormat

            status = oObj1.Select4(False, swSelData)
            status = oObj2.Select4(True, swSelData)

            Pos(0) = X
            Pos(1) = Y
            Pos(2) = Z

            swMathPt = swMathUtil.CreatePoint(Pos)
            swMathPt = swMathPt.MultiplyTransform(sketchToModeltransform)

            If IsHorizontal = False Then
                swDisplayDim = swApp.ActiveDoc.AddDimension2(swMathPt.ArrayData(0), swMathPt.ArrayData(1), swMathPt.ArrayData(2))
            Else
                swDisplayDim = swApp.ActiveDoc.AddHorizontalDimension2(swMathPt.ArrayData(0), swMathPt.ArrayData(1), swMathPt.ArrayData(2))
            End If
            System.Windows.Forms.Application.DoEvents()

            System.Windows.Forms.Application.DoEvents()


            If (swDisplayDim Is Nothing) = False Then
                swAnnotation = swDisplayDim.GetAnnotation
                swTextFormat = swAnnotation.GetTextFormat(swAnnotation.GetTextFormatCount - 1)
                swTextFormat.CharHeightInPts = 10
                status = swAnnotation.SetTextFormat(swAnnotation.GetTextFormatCount - 1, False, swTextFormat)
                CreateDimensionNew = swDisplayDim
            End If
            oObj1.DeSelect()
            oObj2.DeSelect()

            swDisplayDim = Nothing
            swAnnotation = Nothing
            swTextFormat = Nothing
            swMathPt = Nothing
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Unlike CreateDimensionNew, this has no Nothing check. If AddDimension2 returns Nothing,
    ''' GetAnnotation throws, and the Catch deselects both entities and swallows it.
    ''' </summary>
    Function CreateDimensionBold(ByVal oObj1 As SketchPoint, ByVal oObj2 As SketchPoint, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform) As DisplayDimension
        Try


            Dim status As Boolean
            Dim swMathPt As MathPoint
            Dim swDisplayDim As DisplayDimension
            Dim Pos(2) As Double
            Dim swDimSegmentLen As DisplayDimension
            Dim swAnnotation As Annotation
            Dim swTextFormat As TextFormat

            status = oObj1.Select4(False, swSelData)
            status = oObj2.Select4(True, swSelData)


            Pos(0) = X
            Pos(1) = Y
            Pos(2) = Z

            swMathPt = swMathUtil.CreatePoint(Pos)
            swMathPt = swMathPt.MultiplyTransform(sketchToModeltransform)
            ' Always adds a general dimension, because this method has no horizontal option.
            swDisplayDim = swApp.ActiveDoc.AddDimension2(swMathPt.ArrayData(0), swMathPt.ArrayData(1), swMathPt.ArrayData(2))

            System.Windows.Forms.Application.DoEvents()

            System.Windows.Forms.Application.DoEvents()


            swAnnotation = swDisplayDim.GetAnnotation
            swTextFormat = swAnnotation.GetTextFormat(swAnnotation.GetTextFormatCount - 1)

            ' Uses 14 pt bold text, where the CreateDimensionNew overloads use plain 10 pt text.
            swTextFormat.CharHeightInPts = 14
            swTextFormat.Bold = True
            status = swAnnotation.SetTextFormat(swAnnotation.GetTextFormatCount - 1, False, swTextFormat)
            CreateDimensionBold = swDisplayDim
            oObj1.DeSelect()
            oObj2.DeSelect()
            swDisplayDim = Nothing
            swAnnotation = Nothing
            swTextFormat = Nothing
            swMathPt = Nothing
        Catch ex As Exception
            If oObj1 IsNot Nothing Then oObj1.DeSelect()
            If oObj2 IsNot Nothing Then oObj2.DeSelect()
        End Try
    End Function
    ''' <summary>
    ''' Returns straight advanced-hole element data using the given diameter, blind depth and point
    ''' angle, or Nothing on any exception. The method only reads diameter and depth even though
    ''' they are passed ByRef.
    ''' </summary>
    Function CreateCylinderUsingAdvancedHole(ByVal swModel As ModelDoc2, ByRef diameter As Double, ByRef depth As Double, ByVal angle As Double, ByVal IsFlatBottom As Boolean, LengthUnit As swLengthUnit_e) As StraightElementData
        'This is add revolve cut second method 
        Try
            Dim swDrillData As StraightElementData
            Dim swAHData = DirectCast(swModel.Extension.CreateAdvancedHoleElementData(swAdvancedHoleElementTypes_e.swAdvancedHoleElement_Straight), AdvancedHoleElementData)
            swAHData.Orientation = swAdvancedHoleOrientation_e.swAdvancedHoleOrientation_Normal
            ' Inch documents get one standard, fastener type and size, and all other units get
            ' another. The diameter override below replaces the size's own diameter.
            If LengthUnit = swLengthUnit_e.swINCHES Then
                swAHData.Standard = 0
                swAHData.FastenerType = 18
                swAHData.Size = "1/4"
            Else
                swAHData.Standard = 1
                swAHData.FastenerType = 39
                swAHData.Size = "Ø5.0"
            End If
            swAHData.Diameter = diameter
            swAHData.BlindDepth = depth
            swAHData.EndCondition = swEndConditions_e.swEndCondBlind
            ' With DiameterOverride set, the Diameter assigned above is used instead of the value
            ' that comes with Size.
            swAHData.DiameterOverride = True


            ' Assigns the same element data object to a StraightElementData variable so the
            ' point-angle properties can be set.
            swDrillData = swAHData
            ' Both branches set EndShape to 0 and turn on the angle override. They differ only in
            ' the angle. A pointed bottom uses twice the input, so an angle of 0.5 becomes 1.0,
            ' while a flat bottom uses a fixed value of 3.141593.
            If IsFlatBottom = False Then
                swDrillData.EndShape = 0
                swDrillData.DrillPointAngle = 2 * angle
                swDrillData.DrillPointAngleOverride = True
            Else
                swDrillData.EndShape = 0
                swDrillData.DrillPointAngle = 3.141593
                swDrillData.DrillPointAngleOverride = True
            End If
            CreateCylinderUsingAdvancedHole = swDrillData
            Exit Function
        Catch ex As Exception

        End Try
        ' Reached only when the Try block threw before the Exit Function.
        CreateCylinderUsingAdvancedHole = Nothing
    End Function

    ''' <summary>
    ''' Builds countersink element data with normal orientation and the given diameter, blind depth
    ''' and doubled angle. It returns Nothing if any step throws.
    ''' </summary>
    Function CreateConeFrustumUsingAdvancedHole(ByVal swModel As ModelDoc2, ByRef diameter As Double, ByRef depth As Double, ByRef angle As Double, LengthUnit As swLengthUnit_e) As CountersinkElementData
        'This is add revolve for inner cylinder
        Dim swAHData As AdvancedHoleElementData
        Try
            swAHData = DirectCast(swModel.Extension.CreateAdvancedHoleElementData(swAdvancedHoleElementTypes_e.swAdvancedHoleElement_Countersink), AdvancedHoleElementData)
            swAHData.Orientation = swAdvancedHoleOrientation_e.swAdvancedHoleOrientation_Normal
            If LengthUnit = swLengthUnit_e.swINCHES Then
                swAHData.Standard = 0
                swAHData.FastenerType = 16
                swAHData.Size = "1/4"
            Else
                swAHData.Standard = 1
                swAHData.FastenerType = 37
                swAHData.Size = "M5"
            End If
            swAHData.Diameter = diameter
            swAHData.BlindDepth = depth
            swAHData.EndCondition = swEndConditions_e.swEndCondBlind
            swAHData.DiameterOverride = True


            ' Uses the same object as CountersinkElementData to turn on the end-condition and
            ' angle overrides.
            Dim cskData As CountersinkElementData = swAHData
            cskData.EndConditionOverride = True
            cskData.AngleOverride = True

            ' The input angle is doubled, so an angle of 0.4 is stored as 0.8.
            cskData.Angle = 2 * angle
            CreateConeFrustumUsingAdvancedHole = cskData

            Exit Function
        Catch ex As Exception

        End Try
        ' Only runs after an exception. The return value stays unassigned, so the caller receives
        ' Nothing.
        swAHData = Nothing
    End Function

    ''' <summary>
    ''' Matches CreateConeFrustumUsingAdvancedHole except for one difference: the orientation is
    ''' Reverse instead of Normal. The far-side element is built the same way, and it is also
    ''' Nothing on any exception.
    ''' </summary>
    Function CreateConeFrustumFarSideUsingAdvancedHole(ByVal swModel As ModelDoc2, ByRef diameter As Double, ByRef depth As Double, ByRef angle As Double, LengthUnit As swLengthUnit_e) As CountersinkElementData
        'This is add revolve cut second method cone frustum
        Dim swAHData As AdvancedHoleElementData
        Try
            swAHData = DirectCast(swModel.Extension.CreateAdvancedHoleElementData(swAdvancedHoleElementTypes_e.swAdvancedHoleElement_Countersink), AdvancedHoleElementData)
            swAHData.Orientation = swAdvancedHoleOrientation_e.swAdvancedHoleOrientation_Reverse
            If LengthUnit = swLengthUnit_e.swINCHES Then
                swAHData.Standard = 0
                swAHData.FastenerType = 16
                swAHData.Size = "1/4"
            Else
                swAHData.Standard = 1
                swAHData.FastenerType = 37
                swAHData.Size = "M5"
            End If
            swAHData.Diameter = diameter
            swAHData.BlindDepth = depth
            swAHData.EndCondition = swEndConditions_e.swEndCondBlind
            swAHData.DiameterOverride = True


            Dim cskData As CountersinkElementData = swAHData
            cskData.EndConditionOverride = True
            cskData.AngleOverride = True
            ' As in the near-side method, an input angle of 0.4 becomes 0.8.
            cskData.Angle = 2 * angle
            CreateConeFrustumFarSideUsingAdvancedHole = cskData

            Exit Function
        Catch ex As Exception
        End Try
        swAHData = Nothing
    End Function

    ''' <summary>
    ''' Wraps each object in a DispatchWrapper so COM receives it as an IDispatch reference. The
    ''' result has the same length and order as the input: for example, three objects give upper
    ''' bound 2 and a three-element array. An empty array gives upper bound -1, a zero-length result
    ''' and no loop passes. There is no Try, so a Nothing array throws to the caller.
    ''' </summary>
    Function ObjectArrayToDispatchWrapperArray(ByVal Objects() As Object) As DispatchWrapper()
        Dim UpperBound As Integer = 0
        UpperBound = Objects.GetUpperBound(0)
        Dim DispatchArray(0 To UpperBound) As DispatchWrapper
        For i As Integer = 0 To UpperBound
            DispatchArray(i) = New DispatchWrapper(Objects(i))
        Next
        Return DispatchArray
    End Function

End Class
