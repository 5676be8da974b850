' Receives manipulator callbacks from SolidWorks through the ISwManipulatorHandler2 interface, and
' the ProgId attribute gives COM a name to create it by. Every handler body is empty, so no
' callback changes any state.
Imports Microsoft.VisualBasic
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished

<System.Runtime.InteropServices.ProgId("ManipHdlr_NET.ManipHdlr")>
Public Class ManipHdlr
    Implements SwManipulatorHandler2
  
''' <summary>
''' No return value is assigned, so Visual Basic returns the default False, as do the other Boolean
''' handlers here.
''' </summary>
Function OnDelete(pManipulator As Object) As Boolean Implements ISwManipulatorHandler2.OnDelete

End Function

Sub OnDirectionFlipped(pManipulator As Object) Implements ISwManipulatorHandler2.OnDirectionFlipped


End Sub

''' <summary>
''' Value is passed ByRef, so a handler could change the number it receives; this one leaves Value
''' unchanged.
''' </summary>
Function OnDoubleValueChanged(pManipulator As Object, Id As Integer, ByRef Value As Double) As Boolean Implements ISwManipulatorHandler2.OnDoubleValueChanged

End Function

Sub OnEndDrag(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler2.OnEndDrag
    ' Handle index 1 and every other index take separate branches, but neither branch runs any
    ' code.
    If handleIndex = 1 Then

    Else

    End If

End Sub

Sub OnEndNoDrag(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler2.OnEndNoDrag

End Sub

Function OnHandleLmbSelected(pManipulator As Object) As Boolean Implements ISwManipulatorHandler2.OnHandleLmbSelected


End Function


Sub OnHandleRmbSelected(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler2.OnHandleRmbSelected

End Sub


Sub OnHandleSelected(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler2.OnHandleSelected

End Sub


Sub OnItemSetFocus(pManipulator As Object, Id As Integer) Implements ISwManipulatorHandler2.OnItemSetFocus

End Sub


Private Function SwManipulatorHandler2_OnLmbSelected(pManipulator As Object) As Boolean

End Function

Function OnStringValueChanged(pManipulator As Object, Id As Integer, ByRef Value As String) As Boolean Implements ISwManipulatorHandler2.OnStringValueChanged

End Function

''' <summary>
''' The new position arrives as an untyped Object, and this handler does not read it.
''' </summary>
Sub OnUpdateDrag(pManipulator As Object, handleIndex As Integer, newPosMathPt As Object) Implements ISwManipulatorHandler2.OnUpdateDrag


End Sub

End Class
