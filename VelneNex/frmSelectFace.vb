' Shows a modeless dialog that waits for the user to pick a planar face in a SolidWorks part, then
' passes control to the mounting-hole form. GetInstance creates the single dialog, ShowForm shows
' it over the SolidWorks window, and SelectFace records the command and checks chkCavity. While
' that box is checked, each new selection in the part runs chkCavity_CheckStateChanged, which
' stores a planar face in the shared oFaceToInsert and triggers OK. On close, FormClosed restores
' or resets the selection filters, clears the selection and releases the references and the shared
' instance.
#Region "Imported Namespaces"
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
#End Region

Friend Class frmSelectFace
    Inherits System.Windows.Forms.Form

#Region "Declaration"
    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    ''' <summary>
    ''' Compared with both the literal and the localized mounting-hole command name to decide
    ''' whether OK inserts a hole and whether closing without OK closes the mounting-hole form.
    ''' </summary>
    Private commandName As String
    Private IsOnOKClicked As Boolean 'Flag to indicate if OK button is pressed
    Private mountingHoleForm As frmInsertMountingHole

    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private WithEvents partDoc As PartDoc
    Private selectionMgr As SelectionMgr

    ''' <summary>
    ''' Captured in the constructor and written back by CancelFaceSelection when the dialog closes
    ''' without OK.
    ''' </summary>
    Private currentSelectionFilters As Object = Nothing
    Private currentSelectionFilterStatus As Boolean

    ''' <summary>
    ''' Holds the one live dialog; cleared in FormClosed so GetInstance can build another.
    ''' </summary>
    Private Shared myInstance As frmSelectFace

    Private selectionThruTransparencyStatus As Boolean

    ''' <summary>
    ''' Shared and set to Nothing in FormClosed, so SetResourceManager must be called again before
    ''' each new instance, because the constructor uses it at once.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
#End Region


    Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oPartDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByRef mountingHoleForm_ As frmInsertMountingHole)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        resManager.UpdateFromResourceFile(Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Controls, ToolTip1)

        swApp = Value
        partDoc = oPartDocument
        selectionMgr = partDoc.SelectionManager

        swApp.SetApplySelectionFilter(False)
        mountingHoleForm = mountingHoleForm_

        'It's better to store this information before the selecting face. 
        'It fix the issue SW-2282
        currentSelectionFilters = swApp.GetSelectionFilters
        currentSelectionFilterStatus = swApp.GetApplySelectionFilter()

    End Sub

    ''' <summary>
    ''' Returns Nothing while a dialog already exists, so the caller must check the result before
    ''' using it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oPartDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByRef mountingHoleForm As frmInsertMountingHole) As frmSelectFace
        If (myInstance Is Nothing) Then
            myInstance = New frmSelectFace(Value, oPartDocument, mountingHoleForm)
            Return myInstance
        End If

        Return Nothing
    End Function

    Private Sub frmSelectFace_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
			'Do nothing.
		Catch ex As Exception
			
		End Try
    End Sub

    Private Sub frmSelectFace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' A positioning failure is ignored so the dialog still loads.
            Call SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception
            'Do nothing.
        End Try

        SetFaceSelectionFilters(swApp, False)
        'Active selection of face
        swApp.ActiveDoc.SetPickMode()
        ' The shared cancel flag is left True by the last dialog that closed; as those dialogs do
        ' when they start, it is cleared so that the face pick is taken.
        isCancel = False
    End Sub

    Public Sub ShowForm()
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    ''' <summary>
    ''' Has no Return statement, so it hands back 0 to SolidWorks. Selections made while chkCavity
    ''' is unchecked are ignored.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles partDoc.NewSelectionNotify
        'If the Port Publishing is not yet checked, check it & make the loops till the form unload/hide
        If (chkCavity.CheckState = System.Windows.Forms.CheckState.Checked) Then
            chkCavity_CheckStateChanged()
        End If
    End Function

    Private Sub chkCavity_CheckStateChanged()
        If (chkCavity.CheckState = System.Windows.Forms.CheckState.Checked) Then
            'Lopping till the atleast one port is selected or user clicks OK button or Cancel/close button
            While (selectionMgr.GetSelectedObjectCount = 0 And isCancel = False And Not IsOnOKClicked)
                System.Windows.Forms.Application.DoEvents()
            End While

            'When form is used partDoc.ClearSelection2(True) clears all selection and enter final else block
            If selectionMgr Is Nothing Then
                Exit Sub
            End If

            If isCancel = True Then
                Exit Sub
            End If

            Dim oface As Surface
            'When port is selected
            If selectionMgr.GetSelectedObjectCount > 0 Then
                'Check if selected object is face then assign selection to oFaceToInsert (global sldWorks.Face2)
                If (selectionMgr.GetSelectedObjectType2(selectionMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES) Then
                    ' Selection indices start at 1, so the count picks the most recent item: with
                    ' 3 objects selected, item 3 is tested.
                    oFaceToInsert = selectionMgr.GetSelectedObject5(selectionMgr.GetSelectedObjectCount)
                    oface = oFaceToInsert.GetSurface
                    ' A non-planar face is discarded. Exiting with oFaceToInsert empty waits for
                    ' the next selection notification.
                    If oface.IsPlane = False Then
                        oFaceToInsert = Nothing
                    End If
                    oface = Nothing
                Else 'otherwise make it nothing 
                    oFaceToInsert = Nothing
                End If
            End If

            'When port not selected check the flags & end bloop send to final else block
            If oFaceToInsert Is Nothing Then
                Exit Sub
            Else
                ' Unchecking first makes any later selection notification skip this method before
                ' OK closes the form.
                chkCavity.Checked = False
                Call cmdOK_Click(cmdOK, New System.EventArgs())
                oface = Nothing
            End If

        End If
    End Sub

    Private Sub CancelFaceSelection()
        Try
            If Not swApp Is Nothing Then
                ' After this, swApp is Nothing, so on the cancel path FormClosed skips its
                ' SetForegroundWindow and ResetSelectionFilters block.
                swApp.SetSelectionFilters(currentSelectionFilters, True)
                swApp.SetApplySelectionFilter(currentSelectionFilterStatus)
            End If
            swApp = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SelectFace(ByRef commandName_ As String)
        commandName = commandName_
        ' Arms the handler for selection notifications. chkCavity_CheckedChanged is empty, so this
        ' does not start the loop by itself.
        chkCavity.CheckState = CheckState.Checked
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Set before Close so that FormClosed takes the OK path and the wait loop stops.
        IsOnOKClicked = True
        If commandName = "Insert Mounting Hole" OrElse commandName = resManager.GetString("InsertMountingHole") Then
            mountingHoleForm.InsertMountingHole()
        End If
        Me.Close()
    End Sub

    Private Sub frmSelectFace_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Unchecked first so that the ClearSelection2 call below cannot re-enter the face
            ' handling.
            chkCavity.CheckState = CheckState.Unchecked
            If Not IsOnOKClicked Then
                Call CancelFaceSelection()
                If commandName = "Insert Mounting Hole" OrElse commandName = resManager.GetString("InsertMountingHole") Then
                    mountingHoleForm.Close()
                End If
            End If

            If partDoc IsNot Nothing Then
                partDoc.ClearSelection2(True)
            End If

            If Not swApp Is Nothing Then
                SetForegroundWindow(swApp.Frame.GetHwnd)
                ResetSelectionFilters(swApp)
            End If

            mountingHoleForm = Nothing
            swApp = Nothing
            partDoc = Nothing
            selectionMgr = Nothing
            partDoc = Nothing

            ' Both the stored instance and the shared resource manager are released. A new dialog
            ' therefore needs a new SetResourceManager call.
            myInstance.Dispose()
            myInstance = Nothing
            resManager = Nothing
            MyBase.Dispose()
            GC.Collect()

        Catch ex As Exception
            ' Even when cleanup fails, the instance is cleared so that GetInstance does not keep
            ' returning Nothing.
            myInstance = Nothing
            GC.Collect()
        End Try
        
    End Sub

    ''' <summary>
    ''' Reads the key code and Shift state that From_KeyDown stored. Enter is swallowed, Tab moves
    ''' focus forward or back, and Escape runs Cancel.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' KeyPress events carry no key code, so it is recorded here for From_KeyPress.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    '---------------------------------------------------------------------
    'COMMENT(S):    MOUSE ENTER EVENT
    '---------------------------------------------------------------------
    Private Sub frmSelectFace_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Takes focus when the pointer enters, so the form's key handlers receive keystrokes.
        Me.Focus()
    End Sub

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkCavity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCavity.CheckedChanged
        
    End Sub

    ''' <summary>
    ''' Must run before the constructor, which calls resManager straight after InitializeComponent.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

End Class
