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
    ''' Makes the CAD frame window the dialog's parent: the host's windows are this program's own
    ''' forms (Mono has no user32), so the dialog gets the frame's form as its owner. Returns the new
    ''' parent, or 0 when there is none.
    ''' </summary>
    Public Function SetParent(ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
        Dim oChild As Form = TryCast(Control.FromHandle(New IntPtr(hWndChild)), Form)
        Dim oParent As Form = TryCast(Control.FromHandle(New IntPtr(hWndNewParent)), Form)
        If oChild Is Nothing Or oParent Is Nothing Then
            Return 0
        End If
        oChild.Owner = oParent
        Return hWndNewParent
    End Function

    Public Function SetForegroundWindow(ByVal hWnd As Integer) As Integer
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
        Dim frameLeft, frameTop As Integer

        If Not FormObj Is Nothing And Not SWAppObj Is Nothing Then
            vVisibileBox = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox
            Dim oFrame As Control = Control.FromHandle(New IntPtr(SWAppObj.Frame.GetHWnd))
            If Not oFrame Is Nothing Then
                frameLeft = oFrame.Left
                frameTop = oFrame.Top
            End If
            If positionTopOnly Then
                FormObj.Left = frameLeft
                FormObj.Top = vVisibileBox(1)
            ElseIf positionFromTop Then
                FormObj.Top = frameTop + 30
                FormObj.Left = frameLeft
            Else
                ' 10 left of the visible area when there is room, else at the frame's left edge.
                If vVisibileBox(0) > 9 Then
                    FormObj.Left = vVisibileBox(0) - 10
                Else
                    FormObj.Left = frameLeft
                End If
                FormObj.Top = vVisibileBox(1)
            End If
        ElseIf Not FormObj Is Nothing Then
            FormObj.Left = 0
            FormObj.Top = 30
        End If
    End Sub
End Module
