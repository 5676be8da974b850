' Lets the user pick several cut features in an open SolidWorks part and hands them back as
' Feature objects. The constructor stores the application and model and records the current
' selection-filter settings. Load records preference toggle 204 and parents the window to the
' SolidWorks frame. Checking chkCavity starts a DoEvents polling loop in which each pick toggles a
' feature in or out of ListCavity. That loop runs until OK or Cancel sets IsOK or IsCancel. OK
' turns the listed names into features in oCavityCollection, and FormClosed restores the saved
' settings and removes the highlights.
Imports VestLocalization
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes

Partial Friend Class frmSelectMultipleCavities
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Only a non-null part document sets this, and showForm and the Load handler do nothing while
    ''' it is False.
    ''' </summary>
    Private isInitialised As Boolean = False
    ''' <summary>
    ''' IsOK and IsCancel are the only exit conditions of the selection loop, and callers can poll
    ''' them to learn how the form ended.
    ''' </summary>
    Public IsOK As Boolean = False
    Public IsCancel As Boolean = False
    ''' <summary>
    ''' Filled only by cmdOK_Click, in list order. A name that no longer resolves to a feature is
    ''' skipped, so this can hold fewer entries than ListCavity shows.
    ''' </summary>
    Public oCavityCollection As Collection
    Private oApp As SldWorks
    Private Model As ModelDoc2
    Private swSelMgr As SelectionMgr
    Private oFrame As Frame
    Private oCavdata As CavityData
    Private LengthUnit As swLengthUnit_e
    Private strSelectedCommand As String
    Private bEnableSelectionThruTransparency As Boolean

    ''' <summary>
    ''' Shared by every instance, so SetResourceManager must run before any form is constructed,
    ''' because the constructor localizes its controls through it.
    ''' </summary>
    Shared resManager As VestLocalization.ResManager
    '--------------------Public Methods---------------
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        'This call is required by the Windows Form Designer.
        MyBase.New()

        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        'Check init status
        If (Not value Is Nothing And Not oDocument Is Nothing) Then
            ' For any other document type the form stays uninitialised, no fields are set, and the
            ' form will never be shown.
            If CType(oDocument, IModelDoc2).GetType = swDocumentTypes_e.swDocPART Then

                oApp = value
                Model = oDocument

                swSelMgr = Model.SelectionManager
                oFrame = oApp.Frame

                ' These saved filter values are put back in FormClosed. cmdOK and cmdCancel only
                ' switch filtering off.
                vCurrentSelectionFilter = oApp.GetSelectionFilters()
                bCurrentSelectionFilterStatus = oApp.GetApplySelectionFilter()

                oCavityCollection = New Collection
                LengthUnit = nLengthUnit
                isInitialised = True
            End If
        Else

            Exit Sub 'For some reason either oApp or oModel is nothing. Show nothing

        End If
    End Sub
    Public Sub showForm()
        If isInitialised Then
            Me.Show()

        End If
    End Sub
    '------------------------------------
    'Cavity checkbox is to choose between selecting Cavity or Slot
    '------------------------------------
    Private Sub chkCavity_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCavity.CheckStateChanged
        ' Any runtime error jumps into the loop at ClearSelection, so a failed pick clears the
        ' selection and the loop goes on waiting instead of leaving the handler.
        On Error GoTo ClearSelection

        If chkCavity.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim nCount As Short
            Dim bSelected As Boolean
            Dim SelFilter(1) As Integer
            Dim aFeature As Feature
            Dim aFace As Face2
            Dim oLayoutVariables As LayoutVariables
            oLayoutVariables = New LayoutVariables(oApp, Model)

            SelFilter(0) = swSelectType_e.swSelFACES
            SelFilter(1) = swSelectType_e.swSelBODYFEATURES

            oApp.SetUserPreferenceToggle(204, True)
            ' Restricting picks to faces and body features means the loop below normally sees only
            ' those two types.
            oApp.SetSelectionFilters(SelFilter, True)

            Model.ClearSelection2(True)
            Model.SetPickMode()

            '-----------------------------
            ' IsOK is set by pressing the OK button on the pmp
            '
            ' IsCancel is set by pressing Cancel button or titleblock cancel button or pressing Esc
            '-----------------------------

            While Not IsOK And Not IsCancel
                ' Spins, keeping the UI responsive, until something is selected or OK or Cancel is
                ' pressed. Unchecking chkCavity does not end either loop.
                While Not IsOK And Not IsCancel And swSelMgr.GetSelectedObjectCount() = 0
                    System.Windows.Forms.Application.DoEvents()

                    If swSelMgr Is Nothing Then
                        Exit Sub
                    End If
                End While

                ' When Cancel was pressed, nothing is processed and the outer loop ends on its
                ' next test.
                If Not IsCancel Then

                    If swSelMgr.GetSelectedObjectCount() > 0 Then
                        'To handle the case where only a face is selected and not the feature,convert the face to its corresp.
                        'feature in the tree and de-select the face

                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelFACES Then

                            ' A picked face stands for the feature that made it. The face is
                            ' deselected so it is not handled again on the next pass.
                            aFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())

                            aFeature = aFace.GetFeature

                            swSelMgr.DeSelect(swSelMgr.GetSelectedObjectCount())

                            aFace = Nothing

                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelBODYFEATURES Then

                            aFeature = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())

                            aFeature.DeSelect()
                        Else
                            ' Any other object type is discarded by clearing the selection.
                            GoTo ClearSelection
                        End If

                        bSelected = False

                        ' Picking a listed feature again removes it. For example, clicking a face
                        ' of a listed "Cut-Extrude1" unhighlights it and deletes its entry, and a
                        ' later click can add it back. Exit For stops the loop right after
                        ' RemoveAt, so no shifted index is read.
                        For nCount = 0 To ListCavity.Items.Count - 1

                            If ListCavity.GetItemText(ListCavity.Items(nCount)) = aFeature.Name Then

                                oLayoutVariables.HighLightCavity(oApp, aFeature, False)
                                ListCavity.Items.RemoveAt(nCount)
                                bSelected = True
                                Exit For
                            End If

                        Next nCount

                        'If the feature by the name the user selected is not already selected , do the following


                        If Not bSelected Then


                            '---------------------------
                            'A revolved cut is added to the listbox, a cut only if it is a slot
                            '---------------------------
                            If aFeature.GetTypeName = "RevCut" Then
                                ' A revolved cut is listed whenever its cavity data prepares
                                ' successfully, whatever its cavity type.
                                oCavdata = New VESTReadCavityData980.Extensions.classes.CavityData(oApp, aFeature, Model, LengthUnit)
                                If oCavdata.PrepareCavityForRead = True Then
                                    oLayoutVariables.HighLightCavity(oApp, aFeature, True)

                                    aFeature.Select2(True, 0)
                                    ListCavity.Items.Add(aFeature.Name)
                                    aFeature = Nothing
                                End If

                                oCavdata = Nothing

                            ElseIf (aFeature.GetTypeName = "Cut") Then

                                oCavdata = New VESTReadCavityData980.Extensions.classes.CavityData(oApp, aFeature, Model, LengthUnit)

                                If oCavdata.PrepareCavityForRead Then

                                    ' A plain cut is listed only when its trimmed, upper-cased
                                    ' CavityType is "SLOT". Otherwise nothing is highlighted or
                                    ' added.
                                    If UCaseN(Trim(oCavdata.CavityType)) = "SLOT" Then
                                        oLayoutVariables.HighLightCavity(oApp, aFeature, True)
                                        aFeature.Select2(True, 0)
                                        ListCavity.Items.Add(aFeature.Name)
                                        aFeature = Nothing
                                    End If
                                End If

                                oCavdata = Nothing
                            Else
                                aFeature.DeSelect()
                                aFeature = Nothing
                            End If

                        Else
                            aFeature.DeSelect()
                        End If
                    End If

ClearSelection:
                    ' Runs after every pick, and after every error, so the selection count drops
                    ' to 0 and the inner loop waits for the next pick.
                    Model.ClearSelection2(True)
                    ' Resets the active error state, which is needed before the handler can be
                    ' armed again and catch a second error.
                    On Error GoTo -1
                    On Error GoTo ClearSelection

                End If
            End While

            oLayoutVariables = Nothing
            aFeature = Nothing
            aFace = Nothing
        End If

    End Sub

    ' Add an item to the list of selected cavities
    Public Sub SelectCavity(ByRef strCommandName As String, ByRef swApp As SldWorks)

        strSelectedCommand = strCommandName

        ' Builds the title from the localized "SelectCavities" text plus the command, for example
        ' "<localized text> : Drill". The command name is stored for later use in the form.
        Me.Text = resManager.GetString("SelectCavities") & " : " & strSelectedCommand

    End Sub

    '------------------------------------
    'checks if CheckBox 'SelectFP' is checked
    '------------------------------------
    Private Sub ChkSelectFP_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkSelectFP.CheckStateChanged
        If ChkSelectFP.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            ' CheckBoxChecked simply mirrors whether ChkSelectFP is ticked.
            CheckBoxChecked = False
        Else
            CheckBoxChecked = True
        End If
    End Sub
    '------------------------------------
    'cancel button is pressed
    '------------------------------------
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Only switches filtering off. The saved filter set and status are restored when the form
        ' closes.
        oApp.SetApplySelectionFilter(False)
        Dim aFeature As Feature
        Dim oLayoutVariables As LayoutVariables
        oLayoutVariables = New LayoutVariables(oApp, Model)
        Dim counter As Short

        For counter = 0 To ListCavity.Items.Count - 1

            ' Features are looked up again by the names in the list, because the list holds only
            ' names. A name that no longer resolves is skipped.
            aFeature = CObj(Model).FeatureByName(ListCavity.GetItemText(ListCavity.Items(counter)))
            If aFeature Is Nothing = False Then
                oLayoutVariables.HighLightCavity(oApp, aFeature, False)
            End If
            aFeature = Nothing
        Next counter

        oLayoutVariables = Nothing
        aFeature = Nothing

        ' Setting this ends the selection loop on its next test. The form itself stays open.
        IsCancel = True
        oCavdata = Nothing
    End Sub
    '------------------------------------
    'OK button is pressed
    '------------------------------------
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        oApp.SetApplySelectionFilter(False)
        Dim counter As Short
        Dim tempFeature As Feature
        For counter = 0 To ListCavity.Items.Count - 1
            tempFeature = CObj(Model).FeatureByName(ListCavity.GetItemText(ListCavity.Items(counter)))
            If tempFeature Is Nothing = False Then
                ' Features are collected in list order before IsOK is set, so a caller that sees
                ' IsOK finds the collection already filled.
                oCavityCollection.Add(tempFeature)
            End If
            tempFeature = Nothing
        Next counter

        IsOK = True
        oCavdata = Nothing
    End Sub
    '------------------------------------
    'default close event
    '------------------------------------
    Private Sub frmSelectMultipleCavities_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' When the user closes the window while a selection is still pending, the close is
            ' stopped and the Cancel cleanup runs instead. That sets IsCancel, so a second close
            ' goes through.
            If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing AndAlso Not IsOK And Not IsCancel Then
                e.Cancel = True
                ' Nothing is passed as the event args because cmdCancel_Click does not read them.
                cmdCancel_Click(sender, Nothing)
            End If
            If Not e.Cancel Then
                ' The form is disposed only when this close was not cancelled.
                MyBase.Dispose()
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    '------------------------------------
    'The FORM_LOAD handler
    '------------------------------------
    Private Sub frmSelectMultipleCavities_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If isInitialised Then
            ' Records the user's value of toggle 204, because the selection handler forces it on
            ' and FormClosed restores this recorded value.
            bEnableSelectionThruTransparency = oApp.GetUserPreferenceToggle(204)

            cmdOK.Enabled = True
            ' Passes the form's window handle and the SolidWorks frame's handle to SetParent,
            ' together with the frame.
            SetParent(Me.Handle.ToInt32, oApp.Frame.gethwnd)

        End If

    End Sub
    '------------------------------------
    'Default event to clear up memory
    '------------------------------------
    Private Sub frmSelectMultipleCavities_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            If Not oApp Is Nothing Then
                SetForegroundWindow(oApp.Frame.GetHwnd)

                ' Restores the toggle and selection filters that were recorded at load and
                ' construction, undoing the settings the selection handler changed.
                oApp.SetUserPreferenceToggle(204, bEnableSelectionThruTransparency)

                oApp.SetSelectionFilters(vCurrentSelectionFilter, True)
                oApp.SetApplySelectionFilter(bCurrentSelectionFilterStatus)

                'Reset the Cavity colors
                Dim aFeature As Feature
                Dim oLayoutVariables As LayoutVariables
                oLayoutVariables = New LayoutVariables(oApp, Model)
                Dim counter As Short

                ' Unhighlights every listed feature. Features the user kept on OK are also reset,
                ' because the collection holds the Feature objects and not their colors.
                For counter = 0 To ListCavity.Items.Count - 1

                    aFeature = CObj(Model).FeatureByName(ListCavity.GetItemText(ListCavity.Items(counter)))
                    If aFeature Is Nothing = False Then
                        oLayoutVariables.HighLightCavity(oApp, aFeature, False)
                    End If
                    aFeature = Nothing
                Next counter
                oLayoutVariables = Nothing
                aFeature = Nothing

            End If

            If Not Model Is Nothing Then
                Model.ClearSelection2(True)
            End If

            ' Both flags are set so that any selection loop still running exits on its next test,
            ' whichever way the form was closed.
            IsCancel = True
            IsOK = True
            oFrame = Nothing
            ' This clears the shared manager for every instance, so SetResourceManager must be
            ' called again before another form is built.
            resManager = Nothing

            GC.Collect()

        Catch ex As Exception
            GC.Collect()
        End Try

    End Sub

    Private Sub lblCavity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCavity.Click
        ' Toggling the box raises CheckStateChanged, so clicking the label starts selection just
        ' as clicking the box does.
        chkCavity.Checked = Not chkCavity.Checked
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
End Class
