Imports SolidWorks.Interop.sldworks

''' <summary>
''' What the job tests share: the host with a new block part, and driving dialogs that wait for the
''' user (modal dialogs, pick loops, message boxes) from timers, as a user would.
''' </summary>
Friend Module TestHost
    ''' <summary>Access code that the code itself lets past the licence check.</summary>
    Public Const NoLicenceCheck As String = "1000"

    ''' <summary>The host with its main window created (its handle is the frame's) and a new block part.</summary>
    Public Function NewHost(ByRef part As PartDoc) As SldWorks
        Dim swApp As New SldWorks
        part = swApp.NewPart()
        Dim hostWindow As New SolidWorks.Host.MainForm(swApp, part)
        hostWindow.CreateControl()
        Dim h As IntPtr = hostWindow.Handle
        Return swApp
    End Function

    ''' <summary>
    ''' Runs start (which opens a dialog and may wait for the user) and meanwhile does the steps one
    ''' after another, each from its own timer so that a step that waits (a pick loop, a message box)
    ''' does not hold up the next. Forms still open at the end (but the host's) are closed.
    ''' </summary>
    Public Sub WhileOpen(ByVal start As Action, ByVal ParamArray steps() As Action)
        Dim all As New List(Of Action)(steps)
        all.Add(Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If Not TypeOf f Is SolidWorks.Host.MainForm Then f.Close()
                    Next
                End Sub)
        Dim timers As New List(Of Timer)
        Dim executed As Integer = 0
        Dim schedule As Action(Of Integer) = Nothing
        schedule = Sub(i As Integer)
                       If i >= all.Count Then Return
                       Dim tmr As New Timer With {.Interval = If(i = all.Count - 1, 1000, 50)}
                       timers.Add(tmr)
                       AddHandler tmr.Tick, Sub()
                                                tmr.Stop()
                                                schedule(i + 1)
                                                Try
                                                    all(i)()
                                                Finally
                                                    executed += 1
                                                End Try
                                            End Sub
                       tmr.Start()
                   End Sub
        schedule(0)
        Try
            start()
            ' A modeless dialog returns at once: let the steps run against it.
            Dim until As DateTime = DateTime.Now.AddSeconds(30)
            While executed < all.Count AndAlso DateTime.Now < until
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
        Finally
            For Each tmr As Timer In timers.ToList()
                tmr.Dispose()
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Runs a job whose dialogs are all modeless, driven from within it, then closes the forms left
    ''' open (but the host's). No time limit cuts a slow job short; should it wait on a dialog after
    ''' all, the forms are closed after 30 s, so that the test fails instead of hanging.
    ''' </summary>
    Public Sub RunModeless(ByVal job As Action)
        Dim closeAll As Action = Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If Not TypeOf f Is SolidWorks.Host.MainForm Then f.Close()
                                     Next
                                 End Sub
        Using guard As New Timer With {.Interval = 30000}
            AddHandler guard.Tick, Sub()
                                       guard.Stop()
                                       closeAll()
                                   End Sub
            guard.Start()
            Try
                job()
            Finally
                guard.Stop()
                closeAll()
            End Try
        End Using
    End Sub

    ''' <summary>The cavity a feature holds, read back through the project's reader.</summary>
    Public Function Read(ByVal app As SldWorks, ByVal part As PartDoc, ByVal feature As Feature) As VESTReadCavityData980.Extensions.classes.CavityData
        Dim cd As New VESTReadCavityData980.Extensions.classes.CavityData(app, feature, part, SolidWorks.Interop.swconst.swLengthUnit_e.swMM)
        Assert.True(cd.PrepareCavityForRead)
        Return cd
    End Function

    Public Function Read(ByVal app As SldWorks, ByVal part As PartDoc, ByVal feature As String) As VESTReadCavityData980.Extensions.classes.CavityData
        Return Read(app, part, CType(part.FeatureByName(feature), Feature))
    End Function

    ''' <summary>A control of an open form, by the form's and the control's names.</summary>
    Public Function Find(Of T As Control)(ByVal formName As String, ByVal controlName As String) As T
        Return CType(Application.OpenForms(formName).Controls.Find(controlName, True)(0), T)
    End Function

    ''' <summary>The message box that is open, if any (Mono's message box form).</summary>
    Public Function OpenMessageBox() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
    End Function

    ''' <summary>Answers the open message box (OK unless told otherwise) and returns its text.</summary>
    Public Function AnswerMessageBox(Optional ByVal answer As DialogResult = DialogResult.OK) As String
        Dim box As Form = OpenMessageBox()
        If box Is Nothing Then Return Nothing
        ' Mono's message box draws its text itself and keeps it in msgbox_text.
        Dim text As String = CStr(box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
        box.DialogResult = answer
        box.Close()
        Return text
    End Function
End Module
