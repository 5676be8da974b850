Imports SolidWorks.Interop.sldworks
Imports VESTCavityStructure980

''' <summary>
''' Values the selection dialogs share with Utility, and the window functions they call.
''' </summary>
Module MGeneralFunctions
    ' The planar face picked in frmSelectFace and the point where it was picked.
    Public oSelFace As Face2
    Public oSelPt As MathPoint
    ' The cavity and the footprint cavities that frmSelectFace previews on the picked face. They
    ' are set by the caller before the dialog opens.
    Public oCavityS As CCavityStructure
    Public oFPS As CCavityStructs
    ' The user's selection filters and whether they were applied, saved when a dialog opens and
    ' restored when it closes.
    Public vCurrentSelectionFilter As Object
    Public bCurrentSelectionFilterStatus As Boolean
    ' Rotate Footprint: set when the footprint is picked in frmSelectCavity as well, so OK waits
    ' for a pick. Otherwise the caller already has the footprints and only the angle is asked.
    Public showTextBox As Boolean
    ' The angle typed in frmSelectCavity, in degrees, as the user typed it.
    Public strRotationAngle As String
    ' Follows ChkSelectFP in frmSelectMultipleCavities: act on the whole footprint.
    Public CheckBoxChecked As Boolean

    ' The CAD host runs on Windows. Where user32 is missing (Mono on Linux) the window functions
    ' below work on the forms of this process instead.
    Private ReadOnly IsWindows As Boolean = (Environment.OSVersion.Platform = PlatformID.Win32NT)

    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Private Declare Function User32SetParent Lib "user32" Alias "SetParent" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Private Declare Function User32SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hWnd As Integer) As Integer
    Private Declare Function GetWindowRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As RECT) As Integer

    ''' <summary>
    ''' Nothing or whitespace-only input gives "".
    ''' </summary>
    Public Function UCaseN(ByVal Input As String) As String
        If Not Input Is Nothing Then
            If Input.Trim() <> "" Then
                Return Input.ToUpperInvariant
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Makes the CAD frame window the dialog's parent window. Without user32 the dialog gets the
    ''' frame's form as its owner. Returns the new parent, or 0 when there is none.
    ''' </summary>
    Public Function SetParent(ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
        If IsWindows Then
            Return User32SetParent(hWndChild, hWndNewParent)
        End If
        Dim oChild As Form = TryCast(Control.FromHandle(New IntPtr(hWndChild)), Form)
        Dim oParent As Form = TryCast(Control.FromHandle(New IntPtr(hWndNewParent)), Form)
        If oChild Is Nothing Or oParent Is Nothing Then
            Return 0
        End If
        oChild.Owner = oParent
        Return hWndNewParent
    End Function

    Public Function SetForegroundWindow(ByVal hWnd As Integer) As Integer
        If IsWindows Then
            Return User32SetForegroundWindow(hWnd)
        End If
        Dim oForm As Form = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        If oForm Is Nothing Then
            Return 0
        End If
        oForm.Activate()
        Return 1
    End Function

    ''' <summary>
    ''' Places the form at the top-left of the CAD graphics area, from the visible box of the
    ''' active view (left, top ...) and the frame window's rectangle.
    ''' </summary>
    Public Sub SetDialogPosition(ByRef FormObj As Form, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)
        Dim vVisibileBox As Object
        Dim myRect As New RECT

        If Not FormObj Is Nothing And Not SWAppObj Is Nothing Then
            vVisibileBox = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox
            If IsWindows Then
                GetWindowRect(SWAppObj.Frame.GetHWnd, myRect)
            Else
                Dim oFrame As Control = Control.FromHandle(New IntPtr(SWAppObj.Frame.GetHWnd))
                If Not oFrame Is Nothing Then
                    myRect.Left = oFrame.Left
                    myRect.Top = oFrame.Top
                End If
            End If
            If positionTopOnly Then
                FormObj.Left = myRect.Left
                FormObj.Top = vVisibileBox(1)
            ElseIf positionFromTop Then
                FormObj.Top = myRect.Top + 30
                FormObj.Left = myRect.Left
            Else
                ' 10 left of the visible area when there is room, else at the frame's left edge.
                If vVisibileBox(0) > 9 Then
                    FormObj.Left = vVisibileBox(0) - 10
                Else
                    FormObj.Left = myRect.Left
                End If
                FormObj.Top = vVisibileBox(1)
            End If
        ElseIf Not FormObj Is Nothing Then
            FormObj.Left = 0
            FormObj.Top = 30
        End If
    End Sub
End Module
