' Acts as the triad manipulator handler that lets a user drag a cavity's center across a face in
' the SolidWorks graphics area, keeping the frmMove dialog's distance boxes in step with the
' triad. The selection and drag callbacks record the handle index in LastHandle. Each drag update
' projects the new position along the view direction onto the plane of ManifoldFace through the
' cavity center, clamps it to the BoxMin and BoxMax limits, and moves the triad. Positions are
' worked out in the frame given by the inverse of oTransformation, and oUnitMultiplier converts
' them between metres and dialog units. objFrm, oTransformation and ManifoldFace must be set
' before any drag starts.
Option Explicit On


Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices

Public Class swTriadManipHdlrMoveCavity
    Implements ISwManipulatorHandler

    Dim swApp As SldWorks
    Dim swModel As ModelDoc2
    Dim swMathUtil As MathUtility
    ''' <summary>
    ''' Cavity center in model coordinates, passed to the constructor; this class never reassigns
    ''' it, so every drag is measured from the same start point.
    ''' </summary>
    Dim oCavityCenterPoint As MathPoint
    Dim oCavityAxisDir As MathVector
    Dim LengthUnit As swLengthUnit_e

    Friend objFrm As frmMove
    ''' <summary>
    ''' Metres per dialog unit, set in the constructor; lengths read from the form are multiplied by
    ''' it, and lengths written back to the form are divided by it.
    ''' </summary>
    Dim oUnitMultiplier As Double

    ''' <summary>
    ''' Maps the cavity's local frame to model space; its inverse brings model points into the frame
    ''' whose X and Y the form's distance boxes hold.
    ''' </summary>
    Friend oTransformation As MathTransform
    ''' <summary>
    ''' Face whose normal gives the plane that the dragged position is projected onto; it is read on
    ''' every drag update.
    ''' </summary>
    Friend ManifoldFace As Face2

    ''' <summary>
    ''' Empty Boolean handlers such as this one return the default False.
    ''' </summary>
    Private Function ISwManipulatorHandler_OnDelete(ByVal pManipulator As Object) As Boolean Implements ISwManipulatorHandler.OnDelete

    End Function

    Private Sub ISwManipulatorHandler_OnDirectionFlipped(ByVal pManipulator As Object) Implements ISwManipulatorHandler.OnDirectionFlipped

    End Sub

    Private Function ISwManipulatorHandler_OnDoubleValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As Double) As Boolean Implements ISwManipulatorHandler.OnDoubleValueChanged

    End Function

    ''' <summary>
    ''' Index of the handle most recently selected, clicked or dragged, starting at 0; OnEndDrag
    ''' turns it into the flags it passes to changeCavityLocation.
    ''' </summary>
    Dim LastHandle As Integer = 0
    Private Sub ISwManipulatorHandler_OnEndDrag(ByVal pManipulator As Object) Implements ISwManipulatorHandler.OnEndDrag
        Dim oPT As MathPoint
        Dim arrData() As Double
        Dim oRetVal As Boolean

        ' Brings the cavity center into the local frame so that its Z is kept while X and Y are
        ' replaced by the form's distance plus incremental distance, converted to metres.
        oPT = oCavityCenterPoint.MultiplyTransform(oTransformation.Inverse)
        arrData = oPT.ArrayData

        arrData(0) = evaluateCircleDia(objFrm.txtDistX.Text) + evaluateCircleDia(objFrm.txtIncDistX.Text)
        arrData(0) = arrData(0) * oUnitMultiplier
        arrData(1) = evaluateCircleDia(objFrm.txtDistY.Text) + evaluateCircleDia(objFrm.txtIncDistY.Text)
        arrData(1) = arrData(1) * oUnitMultiplier
        oPT.ArrayData = arrData
        pManipulator.Origin = oPT
        oRetVal = pManipulator.UpdatePosition
        ' LastHandle = 2 and LastHandle = 1 are passed as Booleans, so after handle 1 only the
        ' third argument is True, and after handle 0 both are False.
        objFrm.changeCavityLocation(False, LastHandle = 2, LastHandle = 1, True)
    End Sub

    Private Sub ISwManipulatorHandler_OnEndNoDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements ISwManipulatorHandler.OnEndNoDrag
        LastHandle = handleIndex
    End Sub

    Private Sub ISwManipulatorHandler_OnHandleRmbSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements ISwManipulatorHandler.OnHandleRmbSelected
        LastHandle = handleIndex
    End Sub

    Private Sub ISwManipulatorHandler_OnHandleSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements ISwManipulatorHandler.OnHandleSelected
        LastHandle = handleIndex
    End Sub

    Private Sub ISwManipulatorHandler_OnItemSetFocus(ByVal pManipulator As Object, ByVal Id As Integer) Implements ISwManipulatorHandler.OnItemSetFocus

    End Sub

    Private Function ISwManipulatorHandler_OnLmbSelected(ByVal pManipulator As Object) As Boolean Implements ISwManipulatorHandler.OnLmbSelected

    End Function

    Private Function ISwManipulatorHandler_OnStringValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As String) As Boolean Implements ISwManipulatorHandler.OnStringValueChanged

    End Function

    ''' <summary>
    ''' Lambda is the normal distance from LinePoint to the plane divided by the direction's
    ''' component along the normal, and it is then applied along the normalised direction; for
    ''' example, plane point (0,0,1), normal (0,0,1), line point (0,0,0) and direction (0,0,1) give
    ''' Lambda 1 and the point (0,0,1).
    ''' </summary>
    Private Function IntersectionofPlaneandLine(ByVal PlanePoint As MathPoint, ByVal _
    PlaneNormal As MathVector, ByVal LinePoint As MathPoint, ByVal LineVector As MathVector) As MathPoint

        Dim Lambda As Double
        Lambda = PlanePoint.Subtract(LinePoint).Dot(PlaneNormal)
        ' When the line is parallel to the plane the division is skipped, so Lambda stays the
        ' plain normal offset instead of being divided by zero.
        If Not LineVector.Dot(PlaneNormal) = 0 Then Lambda = Lambda / LineVector.Dot(PlaneNormal)
        Return LinePoint.AddVector(LineVector.Normalise.Scale(Lambda))

    End Function
    Private Sub ISwManipulatorHandler_OnUpdateDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer, ByVal newPosMathPt As Object) Implements ISwManipulatorHandler.OnUpdateDrag
        LastHandle = handleIndex
        UpdateCavityLocation(pManipulator, handleIndex, newPosMathPt)
    End Sub

    'Fix for 577-002011
    'change to handle include/excluded graphic body selected
    Private Sub UpdateCavityLocation(ByVal pManipulator As Object, ByVal handleIndex As Integer, ByVal newPosMathPt As Object)

        ' Held True while this method rewrites the form's text boxes, and cleared once the preview
        ' has been redrawn.
        objFrm.SkipUpdate = True

        Dim oPT As MathPoint
        Dim arrData() As Double

        oPT = newPosMathPt

        Dim oView As MathVector
        Dim oFaceNormal As MathVector

        arrData = New Double(2) {}
        ' The face normal becomes the normal of the projection plane through the cavity center.
        arrData(0) = ManifoldFace.Normal(0)
        arrData(1) = ManifoldFace.Normal(1)
        arrData(2) = ManifoldFace.Normal(2)
        oFaceNormal = swMathUtil.CreateVector(arrData)

        'chng flip dir fr manifold
        Dim CavityOrientation As MathTransform
        Dim oModelView As ModelView

        oModelView = swModel.ActiveView
        CavityOrientation = oModelView.Orientation3
        arrData = New Double(2) {}
        ' Elements 2, 5 and 8 of the view orientation's rotation part form the view direction,
        ' which is the line along which the new position is projected.
        arrData(0) = CavityOrientation.ArrayData(2)
        arrData(1) = CavityOrientation.ArrayData(5)
        arrData(2) = CavityOrientation.ArrayData(8)
        'fix for 577-002011, use view dir
        oView = swMathUtil.CreateVector(arrData)

        ' If the projection throws, the new position is used as given.
        Try
            Dim oNewPt As MathPoint = IntersectionofPlaneandLine(oCavityCenterPoint, oFaceNormal.Normalise, oPT, oView)
            oPT = oNewPt
        Catch ex As Exception

        End Try

        arrData = New Double(2) {}
        ' Each coordinate is clamped into its axis's BoxMin to BoxMax range on its own; for
        ' example, an X above BoxMaxX becomes BoxMaxX whatever Y and Z are.
        If oPT.ArrayData(0) > BoxMaxX Then
            arrData(0) = BoxMaxX
        ElseIf oPT.ArrayData(0) < BoxMinX Then
            arrData(0) = BoxMinX
        Else
            arrData(0) = oPT.ArrayData(0)
        End If

        If oPT.ArrayData(1) > BoxMaxY Then
            arrData(1) = BoxMaxY
        ElseIf oPT.ArrayData(1) < BoxMinY Then
            arrData(1) = BoxMinY
        Else
            arrData(1) = oPT.ArrayData(1)
        End If

        'check Z direction
        If oPT.ArrayData(2) > BoxMaxZ Then
            arrData(2) = BoxMaxZ
        ElseIf oPT.ArrayData(2) < BoxMinZ Then
            arrData(2) = BoxMinZ
        Else
            arrData(2) = oPT.ArrayData(2)
        End If

        oPT = swMathUtil.CreatePoint(arrData)

        Dim orgCenterPt As MathPoint
        ' Rebuilds the reference point: Z comes from the cavity center and X and Y from the
        ' distance boxes. Handle 0 resets both increments. Handle 1 resets the X increment and
        ' adds the Y increment to the fixed Y. Any other handle resets the Y increment and adds
        ' the X increment to the fixed X.
        orgCenterPt = oCavityCenterPoint.IMultiplyTransform(oTransformation.Inverse)
        arrData = orgCenterPt.ArrayData
        arrData(0) = evaluateCircleDia(objFrm.txtDistX.Text)
        arrData(0) = arrData(0) * oUnitMultiplier
        arrData(1) = evaluateCircleDia(objFrm.txtDistY.Text)
        arrData(1) = arrData(1) * oUnitMultiplier
        If handleIndex = 0 Then
            objFrm.txtIncDistX.Text = 0
            objFrm.txtIncDistY.Text = 0
        ElseIf handleIndex = 1 Then
            objFrm.txtIncDistX.Text = 0
            arrData(1) = evaluateCircleDia(objFrm.txtDistY.Text) + evaluateCircleDia(objFrm.txtIncDistY.Text)
            arrData(1) = arrData(1) * oUnitMultiplier
        Else
            objFrm.txtIncDistY.Text = 0
            arrData(0) = evaluateCircleDia(objFrm.txtDistX.Text) + evaluateCircleDia(objFrm.txtIncDistX.Text)
            arrData(0) = arrData(0) * oUnitMultiplier
        End If
        orgCenterPt.ArrayData = arrData

        Dim newCenterPt As MathPoint
        newCenterPt = oPT.IMultiplyTransform(oTransformation.Inverse)

        Dim oTriadMngr As TriadManipulator
        oTriadMngr = pManipulator
        Dim oStartPtVector As MathVector
        oStartPtVector = newCenterPt.Subtract(orgCenterPt)
        Dim dDelta As Double
        Dim dTranslate(2) As Double
        Dim dStart(2) As Double
        dDelta = oStartPtVector.GetLength


        dStart = newCenterPt.ArrayData
        dTranslate = oStartPtVector.ArrayData
        'set dy to 0 if handleindex is 1
        If handleIndex = 1 Then
            dTranslate(1) = 0
            dStart(1) = orgCenterPt.ArrayData(1)
        End If
        'set dx to  0 if handleindex is 2
        If handleIndex = 2 Then
            dTranslate(0) = 0
            dStart(0) = orgCenterPt.ArrayData(0)
        End If
        dTranslate(2) = 0
        oStartPtVector.ArrayData = dTranslate
        ' Z always stays at the cavity center's local Z, so the move stays in the local XY plane
        ' before the point is carried back to model space.
        dStart(2) = orgCenterPt.ArrayData(2)
        newCenterPt.ArrayData = dStart
        newCenterPt = newCenterPt.MultiplyTransform(oTransformation)

        Dim oRetVal As Boolean

        Try
            pManipulator.Origin = newCenterPt
            oRetVal = pManipulator.UpdatePosition
        Catch ex As Exception

        End Try
        ' Only the boxes for axes that moved are rewritten, converted back to dialog units and
        ' rounded to nDecimalLocation places; in millimetres a local X of 0.0125 m shows as 12.5.
        If handleIndex = 0 Or handleIndex = 1 Then
            objFrm.txtDistX.Text = Math.Round(dStart(0) / oUnitMultiplier, nDecimalLocation)
        End If
        If handleIndex = 0 Or handleIndex = 2 Then
            objFrm.txtDistY.Text = Math.Round(dStart(1) / oUnitMultiplier, nDecimalLocation)
        End If
        objFrm.Refresh()
        objFrm.RedrawPreview(False)

        objFrm.SkipUpdate = False
        oPT = Nothing

    End Sub

    ''' <summary>
    ''' Returns the dot product of the direction (LineAxisL, LineAxisM, LineAxisN) with ForPoint
    ''' minus RefPoint, which is the line parameter of ForPoint's perpendicular foot and a distance
    ''' when the direction is unit length; for example, RefPoint (0,0,0), ForPoint (3,4,0) and
    ''' direction (1,0,0) give 3.
    ''' </summary>
    Public Function CalculateProjectionPointParameterT(ByVal ForPoint As MathPoint, ByVal RefPoint As _
    MathPoint, ByVal LineAxisL As Double, ByVal LineAxisM As Double, ByVal LineAxisN As Double) As Double

        CalculateProjectionPointParameterT = LineAxisL * (ForPoint.ArrayData(0) - RefPoint.ArrayData(0)) + _
        LineAxisM * (ForPoint.ArrayData(1) - RefPoint.ArrayData(1)) + LineAxisN * (ForPoint.ArrayData(2) - _
        RefPoint.ArrayData(2))

    End Function
    ''' <summary>
    ''' Builds vectors and points later through the application's math utility; the face, transform
    ''' and form are assigned afterwards through their Friend fields.
    ''' </summary>
    Public Sub New(ByVal value As SldWorks, ByVal oDocument As ModelDoc2, ByRef oCenterPt As MathPoint, ByVal nLengthUnit As swLengthUnit_e)
        swApp = value
        swModel = oDocument
        swMathUtil = swApp.GetMathUtility
        oCavityCenterPoint = oCenterPt
        LengthUnit = nLengthUnit
        ' Factor from dialog units to metres. Inches, millimetres, centimetres and metres set it,
        ' and any other unit leaves it 0.
        If LengthUnit = swLengthUnit_e.swINCHES Then
            oUnitMultiplier = 0.0254
        ElseIf LengthUnit = swLengthUnit_e.swMM Then
            oUnitMultiplier = 0.001
        ElseIf LengthUnit = swLengthUnit_e.swCM Then
            oUnitMultiplier = 0.01
        ElseIf LengthUnit = swLengthUnit_e.swMETER Then
            oUnitMultiplier = 1.0
        End If
    End Sub
End Class
