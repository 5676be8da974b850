' Written for this project from its callers in VelneNex (the maker's library is missing).
' The add-in's options window, of which its callers open only the cross-drill (construction port) plug
' options (ShowXDrillPlugOptions) and read the options again from the part when it closes (FormClosed).
' That page lists the cavities of a library of the cavity library; the ones checked when OK is pressed
' become the application's construction port cavities (VESTReadCavityData980.EEOptions.ApplicationOptions,
' XDrillCavityMM for a millimetre library, XDrillCavity for an inch one), which a part without options of
' its own uses. The window is laid out in code.
Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes

Namespace VESTMDToolsSettings980
    Public Class MDTools900Settings
        Inherits System.Windows.Forms.Form

        Private Shared resManager As VestLocalization.ResManager
        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private cavityLibrary As VESTDatabaseutility980.CavityLibrary
        Private sUnit As String

        Friend WithEvents cmbLibrary As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 12, .Top = 30, .Width = 260}
        Friend WithEvents lstCavities As New CheckedListBox With {.Left = 12, .Top = 62, .Width = 260, .Height = 160, .CheckOnClick = True}
        Friend WithEvents cmdOK As New Button With {.Text = "OK", .Left = 116, .Top = 232, .Width = 75}
        Friend WithEvents cmdCancel As New Button With {.Text = "Cancel", .Left = 197, .Top = 232, .Width = 75}

        Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
            resManager = oResourceManager
        End Sub

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2)
            swApp = oApp
            swModel = oModel
            Me.Name = "MDTools900Settings"
            Me.Text = "MDTools"
            Me.ClientSize = New Drawing.Size(284, 266)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.Controls.Add(New Label With {.Text = "Construction port cavities", .Left = 12, .Top = 9, .Width = 260})
            Me.Controls.AddRange(New Control() {cmbLibrary, lstCavities, cmdOK, cmdCancel})
        End Sub

        ''' <summary>Opens the window at the cross-drill plug options: the libraries of the cavity library to choose the cavities from.</summary>
        Public Sub ShowXDrillPlugOptions()
            Dim oLayout As New LayoutVariables(swApp, swModel)
            sUnit = oLayout.GetDatabaseUnit(swApp, swModel, True)
            Try
                cavityLibrary = New VESTDatabaseutility980.CavityLibrary(LayoutVariables.LibraryPath, sUnit)
            Catch ex As Exception
                If resManager Is Nothing Then resManager = New VestLocalization.ResManager
                MsgBox(resManager.GetString("InvalidLibraryPath") & vbCrLf & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try
            Dim sLibraries() As String = Nothing
            cavityLibrary.PopulateLibraryName(sLibraries)
            If sLibraries IsNot Nothing Then cmbLibrary.Items.AddRange(sLibraries)
            Dim oChosen() As XDrillCavityInfo = ChosenCavities()
            If oChosen IsNot Nothing AndAlso oChosen.Length > 0 Then
                cmbLibrary.SelectedItem = oChosen(0).LibraryName
            ElseIf cmbLibrary.Items.Count > 0 Then
                cmbLibrary.SelectedIndex = 0
            End If
            Me.Show()
        End Sub

        ' The construction port cavities of the application for the library's unit.
        Private Function ChosenCavities() As XDrillCavityInfo()
            If EEOptions.ApplicationOptions Is Nothing Then Return Nothing
            If sUnit = "MM" Then Return EEOptions.ApplicationOptions.XDrillCavityMM
            Return EEOptions.ApplicationOptions.XDrillCavity
        End Function

        Private Sub cmbLibrary_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLibrary.SelectedIndexChanged
            lstCavities.Items.Clear()
            Dim sCavities() As String = Nothing
            cavityLibrary.PopulateCavityList(CStr(cmbLibrary.SelectedItem), sCavities)
            If sCavities Is Nothing Then Exit Sub
            Dim oChosen() As XDrillCavityInfo = ChosenCavities()
            For Each sCavity As String In sCavities
                Dim bChosen As Boolean = oChosen IsNot Nothing AndAlso oChosen.Any(Function(c) c.LibraryName = CStr(cmbLibrary.SelectedItem) AndAlso c.CavityName = sCavity)
                lstCavities.Items.Add(sCavity, bChosen)
            Next
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Dim oChosen As New List(Of XDrillCavityInfo)
            For Each sCavity As String In lstCavities.CheckedItems
                oChosen.Add(New XDrillCavityInfo With {.LibraryName = CStr(cmbLibrary.SelectedItem), .CavityName = sCavity})
            Next
            If EEOptions.ApplicationOptions Is Nothing Then EEOptions.ApplicationOptions = New EEOptions
            If sUnit = "MM" Then
                EEOptions.ApplicationOptions.XDrillCavityMM = If(oChosen.Count = 0, Nothing, oChosen.ToArray())
            Else
                EEOptions.ApplicationOptions.XDrillCavity = If(oChosen.Count = 0, Nothing, oChosen.ToArray())
            End If
            Me.Close()
        End Sub

        Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
            Me.Close()
        End Sub

        Private Sub MDTools900Settings_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
            If cavityLibrary IsNot Nothing Then cavityLibrary.CloseConn()
            cavityLibrary = Nothing
        End Sub
    End Class
End Namespace
