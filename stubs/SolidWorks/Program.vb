' Stand-in for the CAD host: its start (Sub Main). Not the real host.
Imports System.Reflection
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished

Namespace SolidWorks.Host
    ''' <summary>
    ''' SolidWorks.exe &lt;addin.dll&gt; [--select &lt;face-or-feature-name&gt;]... [--run &lt;CommandName&gt;]... [--exit]
    ''' Makes the app and a new block part, loads the add-in and connects it, does the selections and runs in order,
    ''' then shows the main window (or, with --exit, prints the feature tree and quits).
    ''' </summary>
    Module Program
        Sub Main(ByVal args() As String)
            Dim swApp As New SldWorks()
            Dim part As PartDoc = swApp.NewPart()
            Dim addIn As SwAddin = Nothing
            Dim steps As New List(Of KeyValuePair(Of String, String))
            Dim quit As Boolean = False
            Dim i As Integer = 0
            While i < args.Length
                Select Case args(i)
                    Case "--select", "--run"
                        If i + 1 < args.Length Then steps.Add(New KeyValuePair(Of String, String)(args(i), args(i + 1)))
                        i += 1
                    Case "--exit"
                        quit = True
                    Case Else
                        addIn = LoadAddIn(swApp, args(i))
                End Select
                i += 1
            End While
            ' The main window (its handle is the frame's, which the add-in's dialogs take as owner) is there before any command runs.
            Application.EnableVisualStyles()
            Dim mainWindow As New MainForm(swApp, part)
            mainWindow.CreateControl()
            Dim frameHandle As IntPtr = mainWindow.Handle
            For Each s As KeyValuePair(Of String, String) In steps
                If s.Key = "--select" Then
                    If Not part.Pick(s.Value) Then Console.WriteLine("not selected: " & s.Value)
                Else
                    If Not swApp.RunAddInCommand(s.Value) Then Console.WriteLine("no such command: " & s.Value)
                End If
            Next
            If Not quit Then
                Application.Run(mainWindow)
            End If
            Console.Write(TreePrinter.Print(part))
            If addIn IsNot Nothing Then addIn.DisconnectFromSW()
        End Sub

        ''' <summary>Loads the add-in assembly, makes its SwAddin, registers it under its type name and connects it.</summary>
        Function LoadAddIn(ByVal swApp As SldWorks, ByVal path As String) As SwAddin
            Dim asm As Assembly = Assembly.LoadFrom(path)
            For Each t As Type In asm.GetTypes()
                If GetType(SwAddin).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then
                    Dim addIn As SwAddin = CType(Activator.CreateInstance(t), SwAddin)
                    swApp.RegisterAddIn(t.FullName, addIn)
                    addIn.ConnectToSW(swApp, 1)
                    Return addIn
                End If
            Next
            Console.WriteLine("no add-in in " & path)
            Return Nothing
        End Function
    End Module
End Namespace
