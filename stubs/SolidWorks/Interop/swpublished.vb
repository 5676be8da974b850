' Stand-in for the CAD host: the interfaces an add-in and its manipulator handlers implement.
Namespace SolidWorks.Interop.swpublished

    ''' <summary>The add-in the host loads: connected after start, disconnected on exit.</summary>
    Public Interface SwAddin
        Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface

    ''' <summary>Callbacks of a manipulator (a triad or drag arrow in the graphics area).</summary>
    Public Interface ISwManipulatorHandler2
        Function OnDelete(ByVal pManipulator As Object) As Boolean
        Sub OnDirectionFlipped(ByVal pManipulator As Object)
        Function OnDoubleValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As Double) As Boolean
        Sub OnEndDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer)
        Sub OnEndNoDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer)
        Function OnHandleLmbSelected(ByVal pManipulator As Object) As Boolean
        Sub OnHandleRmbSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer)
        Sub OnHandleSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer)
        Sub OnItemSetFocus(ByVal pManipulator As Object, ByVal Id As Integer)
        Function OnStringValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As String) As Boolean
        Sub OnUpdateDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer, ByVal newPosMathPt As Object)
    End Interface

    Public Interface SwManipulatorHandler2
        Inherits ISwManipulatorHandler2
    End Interface

    ''' <summary>The older callbacks of a manipulator.</summary>
    Public Interface ISwManipulatorHandler
        Function OnDelete(ByVal pManipulator As Object) As Boolean
        Sub OnDirectionFlipped(ByVal pManipulator As Object)
        Function OnDoubleValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As Double) As Boolean
        Sub OnEndDrag(ByVal pManipulator As Object)
        Sub OnEndNoDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer)
        Function OnLmbSelected(ByVal pManipulator As Object) As Boolean
        Sub OnHandleRmbSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer)
        Sub OnHandleSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer)
        Sub OnItemSetFocus(ByVal pManipulator As Object, ByVal Id As Integer)
        Function OnStringValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As String) As Boolean
        Sub OnUpdateDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer, ByVal newPosMathPt As Object)
    End Interface

End Namespace
