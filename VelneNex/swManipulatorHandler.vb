' Keeps a SolidWorks manipulator on a face while it is dragged. On each drag update,
' GetProjectedUpdatedPt takes the raw position and intersects the view-direction line through it
' with the plane through oCavityCenterPoint normal to ManifoldFace. It then clamps the result to
' the face's bounding box and, in the part frame given by oTransformation, locks some coordinates
' to the cavity center. OnUpdateDrag moves the manipulator to that point when UpdateLocation is
' set, then raises LocationUpdated. Before any drag, ManifoldFace, oCavityCenterPoint and
' oTransformation must be assigned, and InitializeBB called after ManifoldFace is set.
Imports SolidWorks.Interop.sldworks

Public Class swManipulatorHandler
    Implements SolidWorks.Interop.swpublished.SwManipulatorHandler2

    'Property used to trigger the updatePosition of the manipulator
    Public UpdateLocation As Boolean = True
    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private swModel As SolidWorks.Interop.sldworks.ModelDoc2

    'Property containing the manifold face  on which manipulator lies
    Friend ManifoldFace As Face2

    Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    'Property containing the center of the cavity
    Friend oCavityCenterPoint As MathPoint

    'Property containing  the part transformation
    Public oTransformation As MathTransform

    ''' <summary>
    ''' Per-axis clamp limits in model coordinates. The constructor sets them to ±99999 and
    ''' InitializeBB replaces them with the face's box.
    ''' </summary>
    Private minX As Double
    Private minY As Double
    Private minZ As Double
    Private maxX As Double
    Private maxY As Double
    Private maxZ As Double

    ''' <summary>
    ''' Carries the constrained point, not the raw mouse position, so listeners see where the
    ''' manipulator was placed.
    ''' </summary>
    Public Event LocationUpdated(NewLocation As MathPoint)

    Private Function ISwManipulatorHandler2_OnDelete(ByVal pManipulator As Object) As Boolean Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnDelete

    End Function

    Private Sub ISwManipulatorHandler2_OnDirectionFlipped(ByVal pManipulator As Object) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnDirectionFlipped

    End Sub

    Private Function ISwManipulatorHandler2_OnDoubleValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As Double) As Boolean Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnDoubleValueChanged

    End Function

    Private Sub ISwManipulatorHandler2_OnEndDrag(pManipulator As Object, handleIndex As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnEndDrag
        If handleIndex = 1 Then

        Else

        End If
    End Sub

    Private Sub ISwManipulatorHandler2_OnEndNoDrag(pManipulator As Object, handleIndex As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnEndNoDrag

    End Sub

    Private Function ISwManipulatorHandler2_OnHandleLmbSelected(ByVal pManipulator As Object) As Boolean Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnHandleLmbSelected

    End Function

    Private Sub ISwManipulatorHandler2_OnHandleRmbSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnHandleRmbSelected

    End Sub

    Private Sub ISwManipulatorHandler2_OnHandleSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnHandleSelected

    End Sub

    Private Sub ISwManipulatorHandler2_OnItemSetFocus(ByVal pManipulator As Object, ByVal Id As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnItemSetFocus

    End Sub

    Private Function SwManipulatorHandler2_OnLmbSelected(ByVal pManipulator As Object) As Boolean
    End Function

    Private Function ISwManipulatorHandler2_OnStringValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As String) As Boolean Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnStringValueChanged

    End Function
    ''' <summary>
    ''' The point is constrained before anything is moved, so the manipulator and LocationUpdated
    ''' get the same position.
    ''' </summary>
    Private Sub ISwManipulatorHandler2_OnUpdateDrag(pManipulator As Object, handleIndex As Integer, newPosMathPt As Object) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnUpdateDrag
        Dim pointInput As MathPoint
        Dim pointMath As MathPoint

        pointInput = DirectCast(newPosMathPt, MathPoint)

        pointMath = GetProjectedUpdatedPt(pointInput, handleIndex)

        ' pManipulator is an Object, so Origin and UpdatePosition are late-bound. Any exception
        ' they throw is swallowed, and the event below is still raised.
        Try
            If UpdateLocation Then
                pManipulator.Origin = pointMath
                Dim result As Boolean = pManipulator.UpdatePosition
            End If
        Catch ex As Exception

        End Try

        RaiseEvent LocationUpdated(pointMath)
    End Sub

    Public Function GetProjectedUpdatedPt(ByVal InputPt As MathPoint, handleIndex As Integer) As MathPoint
        Dim arrayData() As Double
        Dim shiftPoint As MathPoint
        Dim planeNormal, lineDirection As MathVector

        'Plane normal where cavity sits
        ReDim arrayData(2)
        arrayData(0) = ManifoldFace.Normal(0)
        arrayData(1) = ManifoldFace.Normal(1)
        arrayData(2) = ManifoldFace.Normal(2)
        planeNormal = swMathUtil.CreateVector(arrayData)

        'View Direction of active orientation used to move slider (plane 2/3/4 etc...)
        Dim activeView As ModelView = swModel.ActiveView()
        ' Elements 2, 5 and 8 of the transform's 3x3 rotation part form its third column. That
        ' column is used as the direction of the line the drag point is projected along.
        Dim viewTransform As MathTransform = activeView.Orientation3

        ReDim arrayData(2)
        arrayData(0) = viewTransform.ArrayData(2)
        arrayData(1) = viewTransform.ArrayData(5)
        arrayData(2) = viewTransform.ArrayData(8)

        lineDirection = swMathUtil.CreateVector(arrayData)

        ' If IntersectionofPlaneandLine throws, the raw drag point is used without projection and
        ' still goes through the clamping below.
        Try
            shiftPoint = IntersectionofPlaneandLine(Me.oCavityCenterPoint, planeNormal.Normalise, InputPt, lineDirection)
        Catch ex As Exception
            shiftPoint = InputPt
        End Try
        ' Each model axis is clamped on its own. For example, with minX -0.02 and maxX 0.05, an x
        ' of 0.07 becomes 0.05 and -0.03 becomes -0.02. The point ends up inside the face's box
        ' but not necessarily on the face.
        arrayData = shiftPoint.ArrayData
        'Check if point within boundary each coordinate, if over set to bounds
        If arrayData(0) > Me.maxX Then arrayData(0) = Me.maxX
        If arrayData(0) < Me.minX Then arrayData(0) = Me.minX
        If arrayData(1) > Me.maxY Then arrayData(1) = Me.maxY
        If arrayData(1) < Me.minY Then arrayData(1) = Me.minY
        If arrayData(2) > Me.maxZ Then arrayData(2) = Me.maxZ
        If arrayData(2) < Me.minZ Then arrayData(2) = Me.minZ

        shiftPoint.ArrayData = arrayData
        'Check if rotating, create new point reflecting 2/3/4 and the other points equal to center
        '(moving in one direction cavity center slider moves in 1 direction other locked to center transformed position
        arrayData = Nothing
        Dim oCenterPt, oPt As MathPoint
        ' Both points are taken into the part's local frame through the inverse transform, so the
        ' locking below works on local axes.
        oCenterPt = Me.oCavityCenterPoint.IMultiplyTransform(oTransformation.Inverse)
        oPt = shiftPoint.IMultiplyTransform(Me.oTransformation.Inverse)

        Dim shiftArrayData() As Double

        shiftArrayData = oPt.ArrayData

        ' Local Z always takes the center's value. Handle 1 also locks Y, and handle 2 locks X.
        ' For example, with center (0.01, 0.02, 0.03) and point (0.04, 0.05, 0.06), handle 1 gives
        ' (0.04, 0.02, 0.03) and handle 2 gives (0.01, 0.05, 0.03). Any other index keeps local X
        ' and Y.
        shiftArrayData(2) = oCenterPt.ArrayData(2)
        If handleIndex = 1 Then  'Translate
            shiftArrayData(1) = oCenterPt.ArrayData(1)
        ElseIf handleIndex = 2 Then  'Rotate
            shiftArrayData(0) = oCenterPt.ArrayData(0)
        End If

        oPt.ArrayData = shiftArrayData
        'To leave the points in terms of the transformation
        shiftPoint = oPt.IMultiplyTransform(Me.oTransformation)

        ' The point has been mapped back through oTransformation, so it is in model coordinates
        ' like the input.
        Return shiftPoint
    End Function

    Public Sub New(value As SolidWorks.Interop.sldworks.SldWorks, oDocument As ModelDoc2, oCenterPt As MathPoint,
                   Optional swMUtil As MathUtility = Nothing)
        swApp = value
        swModel = oDocument
        ' With no MathUtility passed, the one from the application is used.
        If swMUtil Is Nothing Then
            swMathUtil = swApp.GetMathUtility 'This needs to be from document. When cavity created may be out of context would create problems
        Else
            swMathUtil = swMUtil
        End If


        ' These wide defaults make clamping have almost no effect until InitializeBB runs.
        Me.minX = -99999
        Me.maxX = 99999
        Me.minY = -99999
        Me.maxY = 99999
        Me.minZ = -99999
        Me.maxZ = 99999
    End Sub

    ''' <summary>
    ''' GetBox gives two corners, at indices 0–2 and 3–5. Each axis is sorted so that min is no
    ''' greater than max whatever the corner order. For example, x values 0.05 and -0.02 give minX
    ''' -0.02 and maxX 0.05. With no ManifoldFace the bounds are left unchanged.
    ''' </summary>
    Friend Sub InitializeBB()
        Dim baseBoxArray As Object

        If Not ManifoldFace Is Nothing Then
            baseBoxArray = ManifoldFace.GetBox()
            If baseBoxArray(3) < baseBoxArray(0) Then
                minX = baseBoxArray(3)
                maxX = baseBoxArray(0)
            Else
                minX = baseBoxArray(0)
                maxX = baseBoxArray(3)
            End If

            If baseBoxArray(4) < baseBoxArray(1) Then
                minY = baseBoxArray(4)
                maxY = baseBoxArray(1)
            Else
                minY = baseBoxArray(1)
                maxY = baseBoxArray(4)
            End If

            If baseBoxArray(5) < baseBoxArray(2) Then
                minZ = baseBoxArray(5)
                maxZ = baseBoxArray(2)
            Else
                minZ = baseBoxArray(2)
                maxZ = baseBoxArray(5)
            End If
        End If
    End Sub
End Class
