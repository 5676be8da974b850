' Provides a SolidWorks dialog for choosing a bolt-hole cavity from a cavity library and starting
' its insertion as a mounting hole. GetInstance allows one open dialog at a time. Load and reload
' fill the library list for the document's length unit. Picking a library fills the cavity list,
' and picking a cavity stores it in boltHoleCavity. OK checks the inputs, hides the dialog and
' hands it to frmSelectFace, and InsertMountingHole then passes the stored cavity to
' CavityByRevolution.MountingHoles and closes the dialog on success. FormClosed closes the library
' connection and clears the shared instance so the dialog can be opened again.
Option Strict Off
Option Explicit On
Imports VestLocalization
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.classes
Imports VESTDatabaseutility980
Imports VESTManifold980
Imports System.Windows
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Public Class frmInsertMountingHole

    Private unhookRequired As Boolean = True
 
    Dim isKeyPressed As Boolean = False
    ''' <summary>
    ''' Set once in the constructor; swMM selects the metric library and "MM" unit, and every other
    ''' unit falls to the inch/UNC library.
    ''' </summary>
    Dim LengthUnit As swLengthUnit_e

    Private swApp As SldWorks
    Private partDoc As ModelDoc2
    Private cavityLibrary As CavityLibrary
    ''' <summary>
    ''' Filled only by a valid, non-footprint selection in lstCavityName and read by
    ''' InsertMountingHole; it is Nothing again after a footprint choice or a lookup failure.
    ''' </summary>
    Private boltHoleCavity As Cavity
    ''' <summary>
    ''' The single open dialog; GetInstance hands out a new form only while this is Nothing, and
    ''' FormClosed resets it.
    ''' </summary>
    Shared myInstance As frmInsertMountingHole
    ''' <summary>
    ''' Library name that SetActiveLibrary preselects after each fill of lstLibraryName; it is
    ''' chosen from the length unit.
    ''' </summary>
    Private libName As String
    Private Shared resManager As ResManager

    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' resManager is shared, so the caller must supply one through SetResourceManager before
        ' the first GetInstance; GetInstance assigns its own ResManager only after this
        ' constructor returns.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        swApp = Value
        partDoc = oDocument
        LengthUnit = nLengthUnit
        Me.layoutVariable = New LayoutVariables(swApp, partDoc)
    End Sub

    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmInsertMountingHole
        ' A second request while the dialog is open gets Nothing, so callers must check the result
        ' before showing it.
        If myInstance Is Nothing Then
            myInstance = New frmInsertMountingHole(Value, oDocument, nLengthUnit)
            resManager = New ResManager
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Private Sub frmInsertMountingHole_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub frmInsertMountingHole_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim libNameList() As String
        Dim library_Index As Integer
        Dim LibraryPath As String
        Dim LibUnit As String
        Try
            Try
                ' Positioning errors are ignored so that the library list still loads.
                SetDialogPosition(Me, swApp, True, False)
            Catch excep As Exception

            End Try

            Me.txtComponentID.Text = "MBolt"
            LibUnit = ""
            If LengthUnit = swLengthUnit_e.swMM Then
                LibUnit = "MM"
                optMM.Checked = True
                LabelUnit.Text = resManager.GetString("MM")
                libName = "Bolt Holes (Metric)"
            Else
                LibUnit = "Inch"
                LabelUnit.Text = resManager.GetString("Inches")
                libName = "Bolt Holes (UNC)"
            End If

            Try
                ' The path comes from the layout variables of this document; an empty result stops
                ' loading, and the lists stay empty.
                LibraryPath = UnqualifyPath(Me.layoutVariable.LibraryPath)
                If LibraryPath <> "" Then
                    txtLibraryPath.Text = LibraryPath
                Else
                    MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                ' If opening the library throws, cavityLibrary stays Nothing and the dialog
                ' remains open with empty lists until Browse supplies a path.
                cavityLibrary = New CavityLibrary(LibraryPath, LibUnit)
            Catch ex As Exception
                MsgBox(resManager.GetString("InvalidLibraryPath") & vbCrLf & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try


            cavityLibrary.PopulateLibraryName(libNameList)

            If Not libNameList Is Nothing Then
                ' PopulateLibraryName may leave the array Nothing, which is why the list is filled
                ' only after the null check.
                For library_Index = 0 To UBound(libNameList)
                    Me.lstLibraryName.Items.Add(libNameList(library_Index))
                Next
            End If
            SetActiveLibrary(lstLibraryName, libName)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try

    End Sub

    Public Sub ShowForm()
        ' The dialog is owned by the SolidWorks main frame, so it stays in front of the
        ' application window.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    Public Sub InsertMountingHole()
        Try
            Dim mounthole As CavityByRevolution = New CavityByRevolution(swApp, partDoc, LengthUnit)
            ' MountingHoles receives this form and the stored cavity. A False result brings back
            ' the dialog that cmdOK hid, so the user can retry.
            If mounthole.MountingHoles(Me, Me.boltHoleCavity, 0, 0) Then
                Me.Close()
            Else
                Me.Visible = True
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        folderBrowserDialog.ShowDialog()
        ' Cancelling the folder dialog gives an empty SelectedPath, which leaves the old text
        ' unchanged; reload still runs and reopens the library at that path.
        If Trim(folderBrowserDialog.SelectedPath) <> "" Then
            txtLibraryPath.Text = folderBrowserDialog.SelectedPath
        End If
        reload()
    End Sub

    ''' <summary>
    ''' Repeats the unit setup from Load, but it takes the path from txtLibraryPath rather than from
    ''' the layout variables.
    ''' </summary>
    Private Sub reload()
        Dim libNameList() As String
        Dim library_Index As Integer
        Dim LibUnit As String
        Try
            Me.txtComponentID.Text = "MBolt"

            LibUnit = ""
            If LengthUnit = swLengthUnit_e.swMM Then
                LibUnit = "MM"
                optMM.Checked = True
                LabelUnit.Text = resManager.GetString("MM")
                libName = "Bolt Holes (Metric)"
            Else
                LibUnit = "Inch"
                LabelUnit.Text = resManager.GetString("Inches")
                libName = "Bolt Holes (UNC)"
            End If

            If txtLibraryPath.Text = "" Then
                MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.OkOnly, "MDTools")
                lstLibraryName.Items.Clear()
                Exit Sub
            Else
                ' Closes the previous library connection before a new CavityLibrary replaces it,
                ' so the old connection is not left open.
                If Not cavityLibrary Is Nothing Then cavityLibrary.CloseConn()
                cavityLibrary = New CavityLibrary(txtLibraryPath.Text, LibUnit)
                lstLibraryName.Items.Clear()
                cavityLibrary.PopulateLibraryName(libNameList)
                If Not libNameList Is Nothing Then
                    For library_Index = 0 To UBound(libNameList)
                        Me.lstLibraryName.Items.Add(libNameList(library_Index))
                    Next
                End If
            End If

            SetActiveLibrary(lstLibraryName, libName)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged
        Dim libCavityList() As String
        Dim library_Index As Integer
        Dim libUBound As Integer
        Dim libLBound As Integer
        Try
            lstCavityName.Items.Clear()
            lstCavityName.Items.Clear()
            ' Throws if no library is selected or the returned array is Nothing; the empty Catch
            ' then leaves the cavity list cleared.
            cavityLibrary.PopulateCavityList(lstLibraryName.SelectedItem.ToString(), libCavityList)
            libLBound = LBound(libCavityList)
            libUBound = UBound(libCavityList)
            For library_Index = libLBound To libUBound
                Me.lstCavityName.Items.Add(libCavityList(library_Index))
            Next
        Catch ex As Exception
        End Try

    End Sub

    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged
        Dim allCavities() As Cavity
        Try
            ' Looks up the cavity by library name and cavity name; allCavities is filled by the
            ' call but not used here.
            Me.boltHoleCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString(), CStr(lstCavityName.SelectedItem), allCavities)
            If Not Me.boltHoleCavity Is Nothing Then
                ' Footprint entries share the cavity lists but cannot be used as holes, so the
                ' selection is cleared.
                If Me.boltHoleCavity.IsFootPrint Then
                    MsgBox("Cannot insert a footPrint as mounting hole.")
                    boltHoleCavity = Nothing
                    Exit Sub
                End If
            Else
                MsgBox("Cavity data does't exists.")
                Exit Sub
            End If
        Catch ex As Exception
            Me.boltHoleCavity = Nothing
        End Try

    End Sub

    Private Sub TextDistEdge_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextDistEdge.TextChanged
        ' Runs on every keystroke; the False argument is passed through to ValidateNumericData
        ' unchanged.
        ValidateNumericData(TextDistEdge, False)
    End Sub

    Private Sub TextDistEdge_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TextDistEdge.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        ' Skipping validation while Cancel has focus lets the user close the dialog even when the
        ' field holds bad text.
        If Me.ActiveControl Is Me.CancelButton Then
            Exit Sub
        End If
        ' A blank field passes here; cmdOK rejects it when OK is clicked.
        If TextDistEdge.Text.Trim = String.Empty Then Exit Sub

        If Not IsNumeric(Me.TextDistEdge.Text) Then
            MsgBox(ENTERNUMERICVALUE, MsgBoxStyle.OkOnly, "MDTools")
            Cancel = True
            eventArgs.Cancel = Cancel
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim res As Boolean
        Dim fSelectFace As frmSelectFace
        If Trim(TextDistEdge.Text) = "" Then
            MsgBox("Enter the distance from edge.", MsgBoxStyle.OkOnly, "MDTools")
            TextDistEdge.Focus()
            Exit Sub
        End If
        If Not IsNumeric(TextDistEdge.Text) Then
            MsgBox("Enter a numeric value greater then zero.", MsgBoxStyle.OkOnly, "MDTools")
            TextDistEdge.Focus()
            Exit Sub
        End If

        If Trim(txtComponentID.Text) = "" Then
            MsgBox("Enter Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        ' Insertion uses the ID with the suffixes 1 to 4, so all four must be free. For example,
        ' "MBolt" checks MBolt1, MBolt2, MBolt3 and MBolt4, and any single match blocks the
        ' insert.
        res = CheckDuplicateCompID(swApp, (txtComponentID.Text + "1"))
        If res = True Then
            MsgBox("Cavity ID already exists. Enter a different Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        res = CheckDuplicateCompID(swApp, (txtComponentID.Text + "2"))
        If res = True Then
            MsgBox("Cavity ID already exists. Enter a different Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        res = CheckDuplicateCompID(swApp, (txtComponentID.Text + "3"))
        If res = True Then
            MsgBox("Cavity ID already exists. Enter a different Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        res = CheckDuplicateCompID(swApp, (txtComponentID.Text + "4"))
        If res = True Then
            MsgBox("Cavity ID already exists. Enter a different Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        ' The dialog is hidden before the selection check, so each early exit below must make it
        ' visible again.
        Me.Hide()


        If Me.lstCavityName.SelectedItems.Count < 1 Or Me.lstLibraryName.SelectedItems.Count < 1 Then
            MsgBox("No Cavity selected. Select a cavity to insert.", MsgBoxStyle.OkOnly, "MDTools")
            Me.Visible = True
            Exit Sub
        Else
            ' Stores the chosen library as the active one in the layout variables before face
            ' selection starts.
            Me.layoutVariable.SetActiveLibraryName(Trim(Me.lstLibraryName.Text), Me.swApp, Nothing)
        End If
        ' frmSelectFace takes its resources through the same shared setter this form uses, so the
        ' setter must run before construction.
        frmSelectFace.SetResourceManager(resManager)
        ' This form is passed along so the face-selection step can reach it, for example to call
        ' InsertMountingHole or to show the dialog again.
        fSelectFace = New frmSelectFace(swApp, partDoc, Me)
        fSelectFace.ShowForm()
        fSelectFace.SelectFace("Insert Mounting Hole")
        Exit Sub


    End Sub

    Private Sub frmInsertMountingHole_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Throws when loading never created a library; the error is ignored so that the
            ' cleanup below still runs.
            cavityLibrary.CloseConn()
            cavityLibrary = Nothing
        Catch excep As Exception

        End Try

        Try
            ' Returns focus to the SolidWorks window once the dialog is gone.
            SetForegroundWindow(swApp.Frame.GetHwnd)
            Me.layoutVariable = Nothing
            swApp = Nothing
            partDoc = Nothing
            ' Clears the shared resource manager, so the next dialog needs a new one from
            ' SetResourceManager.
            resManager = Nothing
            myInstance.Dispose()
            myInstance = Nothing
            MyBase.Dispose()
            GC.Collect()
        Catch excep As Exception
            ' myInstance is cleared even if cleanup fails, so GetInstance can still create a new
            ' dialog.
            myInstance = Nothing
            GC.Collect()
        End Try
    End Sub

    Private Sub frmInsertMountingHole_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

    End Sub

#Region "Key Press Handling"
    ''***********************************************************************************
    'Key press handling
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Acts on the key recorded by From_KeyDown: Return triggers OK, Tab moves focus, and
        ' Escape triggers Cancel, each marked as handled.
        If KeyPressKeyCode = Windows.Forms.Keys.Return Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Tab Then
            ' notShift makes Tab move forward and Shift+Tab move backward.
            Me.ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Records the key code and the Shift state so the KeyPress handler can act on keys such as
        ' Tab that KeyPressEventArgs does not report as key codes.
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub
#End Region

    Private Sub frmInsertMountingHole_MouseEnter(sender As System.Object, e As System.EventArgs) Handles Me.MouseEnter
        ' Moving the mouse over the dialog gives it focus, so key handling applies without a
        ' click.
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Must be called before GetInstance, because the constructor uses resManager at once.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
End Class
