' Stand-in for the CAD host: its main window (the add-in's commands, the part's faces and features, the tree).
Imports System.Drawing
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks

Namespace SolidWorks.Host
    ''' <summary>Left: the commands the add-in registered (double-click or Run). Right: the faces and features of the part (choosing one selects it, as a click in the graphics area would).</summary>
    Public Class MainForm
        Inherits Form

        Private ReadOnly swApp As SldWorks
        Private ReadOnly part As PartDoc
        Private ReadOnly lstCommands As New ListBox
        Private ReadOnly lstEntities As New ListBox
        Private ReadOnly btnRun As New Button
        Private ReadOnly btnPrint As New Button

        Public Sub New(ByVal swApp As SldWorks, ByVal part As PartDoc)
            Me.swApp = swApp
            Me.part = part
            Text = "CAD host stand-in - " & part.GetTitle()
            ClientSize = New Size(560, 400)
            lstCommands.SetBounds(8, 8, 268, 340)
            lstEntities.SetBounds(284, 8, 268, 340)
            btnRun.SetBounds(8, 356, 100, 30)
            btnRun.Text = "Run"
            btnPrint.SetBounds(284, 356, 100, 30)
            btnPrint.Text = "Print tree"
            Controls.AddRange(New Control() {lstCommands, lstEntities, btnRun, btnPrint})
            For Each c As CommandItem In swApp.GetCommands()
                lstCommands.Items.Add(c.Name)
            Next
            AddHandler btnRun.Click, AddressOf RunSelected
            AddHandler lstCommands.DoubleClick, AddressOf RunSelected
            AddHandler lstEntities.Click, AddressOf PickSelected
            AddHandler btnPrint.Click, Sub() Console.Write(TreePrinter.Print(part))
            AddHandler Activated, Sub() FillEntities()
            AddHandler HandleCreated, Sub() swApp.IFrameObject().Handle = Handle.ToInt32()
            FillEntities()
        End Sub

        Private Sub FillEntities()
            Dim chosen As Object = lstEntities.SelectedItem
            lstEntities.Items.Clear()
            For Each f As Face2 In part.BodyFaces()
                lstEntities.Items.Add(f.Name)
            Next
            For Each f As Feature In part.AllFeatures()
                lstEntities.Items.Add(f.Name)
            Next
            If chosen IsNot Nothing Then lstEntities.SelectedItem = chosen
        End Sub

        Private Sub RunSelected(ByVal sender As Object, ByVal e As EventArgs)
            If lstCommands.SelectedItem IsNot Nothing Then swApp.RunAddInCommand(CStr(lstCommands.SelectedItem))
            FillEntities()
        End Sub

        Private Sub PickSelected(ByVal sender As Object, ByVal e As EventArgs)
            If lstEntities.SelectedItem IsNot Nothing Then part.Pick(CStr(lstEntities.SelectedItem), (ModifierKeys And Keys.Control) = Keys.Control)
        End Sub
    End Class
End Namespace
