Imports SolidWorks.Interop.sldworks

''' <summary>The start: the add-in as the host loads it.</summary>
Public Class StartTests

    Private Shared Function Connect(ByRef part As PartDoc) As SldWorks
        Dim swApp As SldWorks = NewHost(part)
        Dim addIn As New VESTMDTools980.SwAddin
        swApp.RegisterAddIn("VESTMDTools980.SwAddin", addIn)
        Assert.True(addIn.ConnectToSW(swApp, 1))
        Return swApp
    End Function

    ''' <summary>
    ''' The add-in hands on no access code, so a command that checks the licence is refused by the
    ''' licence check: no dialog opens and the part stays as it was.
    ''' </summary>
    <Fact>
    Public Sub CommandsFromTheAddInAreRefusedByTheLicenceCheck()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = Connect(part)
        Dim before As String = SolidWorks.Host.TreePrinter.Print(part)
        For Each command As String In {"Insert Cavity", "Connect Cavities", "Locate Cavity", "Show/Hide Cavity IDs", "Add Drill", "Rotate Footprint"}
            Dim opened As Boolean = True
            part.Pick("Face B", False)
            WhileOpen(Sub() Assert.True(swApp.RunAddInCommand(command)),
                      Sub() opened = Application.OpenForms.Cast(Of Form).Any(Function(f) Not TypeOf f Is SolidWorks.Host.MainForm))
            Assert.False(opened, command)
        Next
        Assert.Equal(before, SolidWorks.Host.TreePrinter.Print(part))
    End Sub
End Class
