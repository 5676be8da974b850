' Runs a dialog that replaces a selected cavity in the open model with one chosen from a cavity
' library, either for that one cavity or for every cavity of the same name. The Load handler fills
' the library list from the library path, and selecting a library fills the cavity list. Selecting
' a cavity loads the replacement and sets which option checkboxes can be used. OK validates the
' component ID, then hands each target cavity to CavityByRevolution.InsertCavityReplace. A shared
' instance field allows only one dialog at a time, and the FormClosed handler clears it.
Option Strict Off
Option Explicit On
Imports VESTManifold980
Imports VESTCreateSlot980.EnumAndConst
Imports VESTORingGroove980.EnumAndConst
Imports VESTEmbossText980.EnumAndConst
Imports VestLocalization
Imports VESTReadCavityData980.Extensions.classes

Public Class FReplaceCavity
    Inherits System.Windows.Forms.Form
    Dim isKeyPressed As Boolean = False
    ''' <summary>
    ''' Decides in cmdOK_Click whether only the selected cavity or all matching cavities are
    ''' replaced; it is kept in step with chkReplaceAll by its CheckedChanged handler.
    ''' </summary>
    Dim forAllCavities As Boolean = False
    Dim lengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Dim swApp As SolidWorks.Interop.sldworks.SldWorks
    Dim model As SolidWorks.Interop.sldworks.ModelDoc2
    Dim replacingCavity As VESTManifold980.Cavity
    ''' <summary>
    ''' Passed to GetSelectedCavity with each cavity selection; cmdOK_Click only checks whether it
    ''' is Nothing to choose which InsertCavityReplace call to make.
    ''' </summary>
    Dim footPrintCavities() As VESTManifold980.Cavity
    Dim cavityLibrary As VESTDatabaseutility980.CavityLibrary
    ''' <summary>
    ''' Replaced in the constructor by an instance built from the real application and document.
    ''' </summary>
    Dim layoutVariables As New LayoutVariables(Nothing, Nothing)
    ''' <summary>
    ''' Holds the one open dialog; GetInstance refuses to build a second while it is set, and
    ''' FormClosed clears it.
    ''' </summary>
    Private Shared myInstance As FReplaceCavity
    ''' <summary>
    ''' Shared by all instances; it is created here only when SetResourceManager has not supplied
    ''' one, and it is cleared on close.
    ''' </summary>
    Private Shared resManager As ResManager
    Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        MyBase.New()

        InitializeComponent()
        ' Applies localized captions and tooltips to the designer controls before any handler
        ' runs.
        If resManager Is Nothing Then
            resManager = New ResManager
        End If
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
        swApp = Value
        model = oDocument
        lengthUnit = nLengthUnit
        layoutVariables = New LayoutVariables(swApp, model)
    End Sub
    ''' <summary>
    ''' Returns Nothing while a dialog is already open, so callers must check the result before
    ''' calling ShowForm.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As FReplaceCavity
        If myInstance Is Nothing Then
            myInstance = New FReplaceCavity(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    Private Sub FReplaceCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim componentName As String
        Dim cavityNames() As String
        ' This shared setting turns off the cross-thread check for every control in the process,
        ' not just this form.
        Control.CheckForIllegalCrossThreadCalls = False
        Try
            CommonFunctions.SetDialogPosition(Me, swApp, True, False)
        Catch ex As Exception
            ' Do nothing, since positioning is a cosmetic item.
        End Try

        ' If the cavity cannot be prepared, componentName stays Nothing, so the ID box starts
        ' empty and OK will ask for an ID.
        If selectedCavityData.PrepareCavityForRead Then
            componentName = selectedCavityData.ComponentID
        End If
        If selectedCavityData.IsFootPrint Then
            ChkWholeFootprint.Enabled = True
        Else
            ChkWholeFootprint.Enabled = False
        End If
        txtComponentID.Text = componentName
        ' The original ID kept in Tag lets cmdOK_Click run the duplicate check only when the user
        ' has changed the ID.
        txtComponentID.Tag = componentName
        If selectedCavityData.CavityType = "BH" Then
            Me.spotFaceDepthCheckBox.Text = resManager.GetString("kStep") & resManager.GetString("A0") & resManager.GetString("Depth")
        End If
        Try
            Dim libUnit As String
            ' Millimetre documents open the library in "MM"; every other length unit opens it in
            ' "Inch".
            If lengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM Then
                libUnit = "MM"
            Else
                libUnit = "Inch"
            End If
            Dim activeLibrary As String
            Dim libPath As String
            Try
                libPath = layoutVariables.LibraryPath
                ' An empty path or a library that cannot be opened ends loading early, which
                ' leaves both lists empty.
                If libPath <> "" Then
                    txtLibraryPath.Text = libPath
                Else
                    MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                cavityLibrary = New VESTDatabaseutility980.CavityLibrary(libPath, libUnit)
            Catch ex As Exception
                MsgBox(resManager.GetString("InvalidLibraryPath") & vbNewLine & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try

            ' The library names come back in cavityNames, and the loop copies them from lower to
            ' upper bound.
            cavityLibrary.PopulateLibraryName(cavityNames)
            Dim i As Integer
            For i = LBound(cavityNames) To UBound(cavityNames)
                Me.lstLibraryName.Items.Add((cavityNames(i)))
            Next i
            activeLibrary = layoutVariables.GetActiveLibraryName(swApp, model)
            If activeLibrary <> "" Then
                SetActiveLibrary(lstLibraryName, activeLibrary)
            Else
                ' Selecting the first entry raises SelectedIndexChanged, which fills the cavity
                ' list; an empty list throws here and the outer handler reports it.
                lstLibraryName.SetSelected(0, True)
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Setting Checked raises chkReplaceAll's CheckedChanged only when the value changes, which is
    ''' how forAllCavities gets set; the form is shown modeless, owned by the main application
    ''' window.
    ''' </summary>
    Public Sub ShowForm(Optional ByVal forAllCavities_ As Boolean = False)
        chkReplaceAll.Checked = forAllCavities_
        Show(New SolidWorksWindow(swApp.Frame.GetHWnd()))
    End Sub
    Public Property IsCommandForAllCavities() As Boolean
        Get
            Return forAllCavities
        End Get
        Set(ByVal Value As Boolean)
            forAllCavities = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the cavity list for the chosen library; a failure is swallowed and leaves the list
    ''' empty.
    ''' </summary>
    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged
        Dim cavityNames() As String
        Dim i As Integer
        Try
            lstCavityName.Items.Clear()
            cavityLibrary.PopulateCavityList((lstLibraryName.SelectedItem.ToString()), cavityNames)
            For i = LBound(cavityNames) To UBound(cavityNames)
                lstCavityName.Items.Add((cavityNames(i)))
            Next i
        Catch ex As Exception

        End Try


    End Sub
    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged
        Try
            replacingCavity = Nothing
            ' The previous replacement is cleared first, so a failed lookup leaves replacingCavity
            ' as Nothing and OK will refuse to proceed.
            replacingCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString(), lstCavityName.SelectedItem, footPrintCavities)
            If replacingCavity IsNot Nothing Then
                Dim currentCavity As New CavityData(swApp, selectedFeature, model, lengthUnit)
                ' The depth option stays usable only when both cavities are of the same kind, and
                ' its label follows that kind; a mixed pair unchecks and disables it.
                If currentCavity.IsSunCavity And replacingCavity.IsSunCavity Then
                    Me.spotFaceDepthCheckBox.Text = resManager.GetString("LSDepth")
                    Me.spotFaceDepthCheckBox.Enabled = True
                ElseIf Not currentCavity.IsSunCavity And Not replacingCavity.IsSunCavity Then
                    Me.spotFaceDepthCheckBox.Text = resManager.GetString("SpotFaceDepth")
                    Me.spotFaceDepthCheckBox.Enabled = True
                Else
                    Me.spotFaceDepthCheckBox.Text = resManager.GetString("SpotFaceDepth")
                    Me.spotFaceDepthCheckBox.Checked = False
                    Me.spotFaceDepthCheckBox.Enabled = False
                End If

                ' Footprint rules run after the kind check and override it. For example, if the
                ' current cavity is a footprint and the new one is not, whole-footprint stays
                ' selectable and spot-face depth is disabled.
                If currentCavity.IsFootPrint Then
                    If replacingCavity.IsFootPrint Then
                        ChkWholeFootprint.Checked = True
                        ChkWholeFootprint.Enabled = False
                    Else
                        ChkWholeFootprint.Enabled = True
                    End If
                    spotFaceDepthCheckBox.Checked = False
                    spotFaceDepthCheckBox.Enabled = False
                Else
                    If replacingCavity.IsFootPrint Then
                        spotFaceDepthCheckBox.Checked = False
                        spotFaceDepthCheckBox.Enabled = False
                    End If

                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Checks run in a fixed order: a non-blank ID, then a chosen library and cavity, then a
        ' duplicate check that runs only if the ID differs from the original.
        If Trim(txtComponentID.Text) = "" Then
            MsgBox(resManager.GetString("EnterComponentId"), MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        If lstCavityName.SelectedItems.Count < 1 Or lstLibraryName.SelectedItems.Count < 1 Or replacingCavity Is Nothing Then
            MsgBox(resManager.GetString("NoCavitySelected") & " " & resManager.GetString("SelectACavityToInsert"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
        If Trim(txtComponentID.Text) <> Trim(txtComponentID.Tag) Then
            If CheckDuplicateCompID(swApp, Trim(txtComponentID.Text)) Then
                MsgBox(resManager.GetString("CavityIdAlreadyExists") & " " & resManager.GetString("EnterADifferentCavityId"), MsgBoxStyle.Information, "MDTools")
                txtComponentID.Focus()
                Exit Sub
            End If
        End If
        Try
            ' The replace-all choice and the active library are saved before any replacement runs,
            ' so they persist even if a replacement fails.
            My.Settings.ReplaceAll = chkReplaceAll.Checked
            My.Settings.Save()
            layoutVariables.SetActiveLibraryName(Trim(lstLibraryName.Text), swApp, Nothing)

            Dim isReplacingFootPrint As Boolean
            If ChkWholeFootprint.Checked = True Then
                isReplacingFootPrint = True
            Else
                isReplacingFootPrint = False
            End If
            Dim cbr As New CavityByRevolution(swApp, model, lengthUnit)
            Dim spotFaceDepth As Boolean
            Dim drillDia As Boolean
            Dim drillDepth As Boolean
            If spotFaceDepthCheckBox.Checked Then
                spotFaceDepth = True
            End If
            If drillDiaCheckBox.Checked Then
                drillDia = True
            End If
            If drillDepthCheckBox.Checked Then
                drillDepth = True
            End If
            ' A single replacement uses the typed ID, while replace-all keeps each cavity's own
            ' ID, which is why the ID box is disabled in that mode.
            If forAllCavities = False Then
                If footPrintCavities IsNot Nothing Then
                    cbr.InsertCavityReplace(selectedCavityData, replacingCavity, txtComponentID.Text, Trim(lstCavityName.Text), isReplacingFootPrint, spotFaceDepth, drillDia, drillDepth, footPrintCavities, 0, 0)
                Else
                    cbr.InsertCavityReplace(selectedCavityData, replacingCavity, txtComponentID.Text, Trim(lstCavityName.Text), isReplacingFootPrint, spotFaceDepth, drillDia, drillDepth, Nothing, 0, 0)
                End If
            Else
                Dim layoutV As New LayoutVariables(Nothing, Nothing)
                ' Every cavity in the model is read, and only those with the same CavityName as
                ' the selected one are replaced. Each must be either a non-footprint cavity or the
                ' footprint cavity whose CavityID equals its FootPrintID, so a footprint is
                ' handled once, not once per member.
                Dim cavityCol As Collection = layoutV.GetCavitiesOnlyCollection(swApp, model, lengthUnit, False)
                layoutV = Nothing
                For Each cavDataIn As CavityData In cavityCol
                    If cavDataIn.PrepareCavityForRead Then
                        If (cavDataIn.IsFootPrint = False Or cavDataIn.CavityID = cavDataIn.FootPrintID) And selectedCavityData.CavityName = cavDataIn.CavityName Then
                            ' The shared selectedFeature is pointed at each match before its
                            ' replacement, so any code reading it sees the cavity currently being
                            ' replaced.
                            selectedFeature = cavDataIn.swFeature
                            If footPrintCavities IsNot Nothing Then
                                cbr.InsertCavityReplace(cavDataIn, replacingCavity, cavDataIn.ComponentID, Trim(lstCavityName.Text), isReplacingFootPrint, spotFaceDepth, drillDia, drillDepth, footPrintCavities, 0, 0)
                            Else
                                cbr.InsertCavityReplace(cavDataIn, replacingCavity, cavDataIn.DisplayName, Trim(lstCavityName.Text), isReplacingFootPrint, spotFaceDepth, drillDia, drillDepth, Nothing, 0, 0)
                            End If
                        End If
                    End If
                    ' Lets the window process messages between replacements during a long
                    ' replace-all run.
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If
            Try
                ' The add-in object is late bound, which Option Strict Off allows; failing to
                ' refresh its browser does not stop the dialog from closing.
                Dim swM As Object = swApp.GetAddInObject("VESTMDTools980.SwAddin")
                swM.ActivateBrowser()
            Catch ex As Exception

            End Try

            ' Closing raises FormClosed, which releases the library connection and the shared
            ' state.
            Me.Close()
        Catch ex As Exception
            ' Err.Description carries the message of the exception caught here.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try

    End Sub
    ''' <summary>
    ''' Releases the library connection, returns focus to the main window, and clears the shared
    ''' fields so GetInstance can create a new dialog. If cleanup fails, myInstance is still
    ''' cleared.
    ''' </summary>
    Private Sub FReplaceCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            cavityLibrary.CloseConn()
            cavityLibrary = Nothing
        Catch ex As Exception

        End Try
        Try
            CommonFunctions.SetForegroundWindow(swApp.Frame().GetHwnd())
            layoutVariables = Nothing
            swApp = Nothing
            model = Nothing
            resManager = Nothing
            myInstance.Dispose()
            myInstance = Nothing
            MyBase.Dispose()
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            GC.Collect()

        End Try
    End Sub
    ''' <summary>
    ''' KeyDown runs before KeyPress and records the key and Shift state. Enter then presses OK,
    ''' Escape presses Cancel, and Tab moves focus backwards when Shift is held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If (CommonFunctions.KeyPressKeyCode = System.Windows.Forms.Keys.Enter) Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf (CommonFunctions.KeyPressKeyCode = System.Windows.Forms.Keys.Tab) Then
            Me.ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf (CommonFunctions.KeyPressKeyCode = System.Windows.Forms.Keys.Escape) Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub
    Private Sub From_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub
    Private Sub FReplaceCavity_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        ' Gives the form keyboard focus on hover so the key handlers above receive keystrokes.
        Me.Focus()
    End Sub
    Private Sub drillDepthCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles drillDepthCheckBox.CheckedChanged

    End Sub

    Private Sub drillDiaCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles drillDiaCheckBox.CheckedChanged

    End Sub

    Private Sub spotFaceDepthCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles spotFaceDepthCheckBox.CheckedChanged

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkReplaceAll.CheckedChanged
        ' Replace-all forces whole-footprint replacement and disables the ID box. Unchecking
        ' restores the rules from the cavity selection, and if no replacement is loaded the
        ' resulting exception just re-enables whole-footprint.
        If chkReplaceAll.Checked Then
            ChkWholeFootprint.Checked = True
            ChkWholeFootprint.Enabled = False
            txtComponentID.Enabled = False
        Else
            Try
                If selectedCavityData.IsFootPrint And replacingCavity.IsFootPrint Then
                    ChkWholeFootprint.Checked = True
                    ChkWholeFootprint.Enabled = False
                Else
                    ChkWholeFootprint.Enabled = True
                End If
            Catch ex As Exception
                ChkWholeFootprint.Enabled = True
            End Try
            txtComponentID.Enabled = True
        End If
        forAllCavities = chkReplaceAll.Checked
    End Sub

    ''' <summary>
    ''' Lets the caller supply the localizer before construction; the constructor creates its own
    ''' only if none is set.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager

    End Sub

    Private Sub txtComponentID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtComponentID.KeyPress
        ' When CommonFunctions.IntFeild_onkeyPress returns True, the keystroke is discarded and
        ' never reaches the ID box.
        If CommonFunctions.IntFeild_onkeyPress((e.KeyChar), txtComponentID) Then
            e.Handled = True
        End If
    End Sub
End Class
