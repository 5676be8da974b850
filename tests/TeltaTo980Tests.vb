Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' TeltaTo980's selection dialogs, opened through Utility.SelectObject and used as a user would:
''' picks in the host, typing in the fields, clicking the buttons.
''' </summary>
Public Class TeltaTo980Tests

    ' ---- job 31: select a face ----

    <Fact>
    Public Sub SelectFaceHandsBackThePickedFaceAndPoint()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim pt As MathPoint = Nothing
        Dim angle As String = ""
        swApp.SetUserPreferenceToggle(204, False)

        Dim picked As Collection = WhileOpen(
            Function() New TeltaTo980.Utility(swApp, part, swLengthUnit_e.swMM).SelectObject(TeltaTo980.Utility.SelectionObject.Face, pt, False, False, False, angle, 0, Nothing, Nothing),
            Sub() Find(Of CheckBox)("frmSelectFace", "chkFace").CheckState = CheckState.Checked,
            Sub() part.Pick("Face A"),
            Sub() Find(Of Button)("frmSelectFace", "cmdOK").PerformClick())

        Assert.Equal(1, picked.Count)
        Assert.Equal("Face A", CType(picked(1), Face2).Name)
        ' The point is where the face was picked: the stand-in picks a face at its centre.
        Dim box() As Double = CType(picked(1), Face2).GetBox
        Dim xyz() As Double = pt.ArrayData
        For i As Integer = 0 To 2
            Assert.Equal((box(i) + box(i + 3)) / 2, xyz(i), 9)
        Next
        ' Picking turned on selection through transparency (204); closing gives the user's setting back.
        Assert.False(swApp.GetUserPreferenceToggle(204))
    End Sub

    ' ---- job 15 (TeltaTo980's part): the angle dialog of Rotate Footprint ----

    <Fact>
    Public Sub RotateFootprintDialogHandsBackTheTypedAngle()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim pt As MathPoint = Nothing
        Dim angle As String = "90"

        WhileOpen(
            Function() New TeltaTo980.Utility(swApp, part, swLengthUnit_e.swMM).SelectObject(TeltaTo980.Utility.SelectionObject.Cavities, pt, False, False, False, angle, 4, Nothing, Nothing),
            Sub() Find(Of TextBox)("frmSelectCavity", "TxtRotationAngle").Text = "45",
            Sub() Find(Of Button)("frmSelectCavity", "cmdOK").PerformClick())

        Assert.Equal("45", angle)
        Assert.Null(Application.OpenForms("frmSelectCavity"))
    End Sub

    ' Each check of the angle stops OK with a message; 360 itself is allowed.
    <Fact>
    Public Sub RotationAngleMustBeANumberFromMinus360To360()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim pt As MathPoint = Nothing
        Dim angle As String = "90"
        Dim refused As New List(Of String)
        Dim steps As New List(Of Action)
        For Each typed As String In New String() {"", "ten", "361", "-361"}
            Dim t As String = typed
            steps.Add(Sub() Find(Of TextBox)("frmSelectCavity", "TxtRotationAngle").Text = t)
            steps.Add(Sub() Find(Of Button)("frmSelectCavity", "cmdOK").PerformClick())
            steps.Add(Sub()
                          Dim box As Form = OpenMessageBox()
                          If box IsNot Nothing Then
                              refused.Add(t)
                              box.Close()
                          End If
                      End Sub)
        Next
        steps.Add(Sub() Find(Of TextBox)("frmSelectCavity", "TxtRotationAngle").Text = "360")
        steps.Add(Sub() Find(Of Button)("frmSelectCavity", "cmdOK").PerformClick())

        WhileOpen(Function() New TeltaTo980.Utility(swApp, part, swLengthUnit_e.swMM).SelectObject(TeltaTo980.Utility.SelectionObject.Cavities, pt, False, False, False, angle, 4, Nothing, Nothing), steps.ToArray())

        Assert.Equal(New String() {"", "ten", "361", "-361"}, refused.ToArray())
        Assert.Equal("360", angle)
    End Sub

    <Fact>
    Public Sub CancelledRotateFootprintDialogGivesNothingAndKeepsTheAngle()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim pt As MathPoint = Nothing
        Dim angle As String = "90"

        Dim picked As Collection = WhileOpen(
            Function() New TeltaTo980.Utility(swApp, part, swLengthUnit_e.swMM).SelectObject(TeltaTo980.Utility.SelectionObject.Cavities, pt, False, False, False, angle, 4, Nothing, Nothing),
            Sub() Find(Of TextBox)("frmSelectCavity", "TxtRotationAngle").Text = "45",
            Sub() Find(Of Button)("frmSelectCavity", "cmdCancel").PerformClick())

        Assert.Null(picked)
        Assert.Equal("90", angle)
    End Sub

    ' ---- helpers ----

    ' The host with its main window created (its handle is the frame's), as the user has it.
    Private Shared Function NewHost(ByRef part As PartDoc) As SldWorks
        Dim swApp As New SldWorks
        part = swApp.NewPart()
        Dim hostWindow As New SolidWorks.Host.MainForm(swApp, part)
        hostWindow.CreateControl()
        Dim h As IntPtr = hostWindow.Handle
        Return swApp
    End Function

    ' Calls selectObject, which opens a dialog and waits for the user, and meanwhile does the
    ' steps one after another, each from its own timer so that a step that waits (a pick loop, a
    ' message box) does not hold up the next. A dialog still open at the end is closed.
    Private Shared Function WhileOpen(Of T)(ByVal selectObject As Func(Of T), ByVal ParamArray steps() As Action) As T
        Dim all As New List(Of Action)(steps)
        all.Add(Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If f.Name.StartsWith("frmSelect") Then f.Close()
                    Next
                End Sub)
        Dim timers As New List(Of Timer)
        Dim schedule As Action(Of Integer) = Nothing
        schedule = Sub(i As Integer)
                       If i >= all.Count Then Return
                       Dim tmr As New Timer With {.Interval = If(i = all.Count - 1, 3000, 50)}
                       timers.Add(tmr)
                       AddHandler tmr.Tick, Sub()
                                                tmr.Stop()
                                                schedule(i + 1)
                                                all(i)()
                                            End Sub
                       tmr.Start()
                   End Sub
        schedule(0)
        Try
            Return selectObject()
        Finally
            For Each tmr As Timer In timers.ToList()
                tmr.Dispose()
            Next
        End Try
    End Function

    Private Shared Function Find(Of T As Control)(ByVal formName As String, ByVal controlName As String) As T
        Return CType(Application.OpenForms(formName).Controls.Find(controlName, True)(0), T)
    End Function

    Private Shared Function OpenMessageBox() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
    End Function
End Class
