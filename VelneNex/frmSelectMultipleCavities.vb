' Runs a modeless SolidWorks dialog where the user clicks cavity features, faces, body features or
' sketches in the graphics area to build a list, then deletes or suppresses/unsuppresses every
' listed cavity as a single undo step. The constructor checks access and captures the part, the
' selection manager and the length unit. Load sets the selection filters and the title. Each click
' raises NewSelectionNotify, which adds the clicked cavity to the list with a highlight or removes
' it. OK resolves the list entries back to features in oCavityCollection and hands them through
' CavityFunction to deleteCavity or SuppressUnsuppressCavity, chosen by commandIndex. Closing
' restores the selection filters, removes the highlights and drops all references so GetInstance
' can build a fresh form.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTReadCavityData980.Extensions.classes
Public Class frmSelectMultipleCavities

    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    ''' <summary>
    ''' Set True only when the access check passes or for command index 3; while False, Load closes
    ''' the form and deleteCavity and SuppressUnsuppressCavity do nothing.
    ''' </summary>
    Private isInitialised As Boolean = False


    ''' <summary>
    ''' Features collected by the OK button for the chosen operation, keyed by feature name so that
    ''' each feature is added at most once.
    ''' </summary>
    Public oCavityCollection As Collection
    ''' <summary>
    ''' Holds the collection last handed to deleteCavity or SuppressUnsuppressCavity; a later call
    ''' with no argument reuses it.
    ''' </summary>
    Private oCollection As Collection = New Collection
    ''' <summary>
    ''' Maps a borehole group's display name, as shown in the list, to the name of its group
    ''' feature, because FeatureByName cannot resolve a display name.
    ''' </summary>
    Public ListBoxCavityCollection As Dictionary(Of String, String)
    Private swApp As SldWorks
    ''' <summary>
    ''' Declared WithEvents so that the part's NewSelectionNotify drives the list; assigning a new
    ''' document to this field moves the handler to that document.
    ''' </summary>
    Private WithEvents swPartDoc As PartDoc
    ''' <summary>
    ''' Taken from the document passed in, before swPartDoc is switched to the active document.
    ''' </summary>
    Private selectionlMgr As SelectionMgr
    ''' <summary>
    ''' Read once at construction and passed to every CavityData built from a click.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e
    Private commandName As String
    Private enableSelectionThruTransparency As Boolean
    ''' <summary>
    ''' The single open instance that GetInstance uses; it is cleared when the form closes.
    ''' </summary>
    Private Shared myInstance As frmSelectMultipleCavities
    Private Shared initialized As Boolean
    ''' <summary>
    ''' Shared by all instances. It is set by SetResourceManager or created by the constructor when
    ''' empty, and set to Nothing when the form closes.
    ''' </summary>
    Private Shared resourceManager As ResManager
    ''' <summary>
    ''' Resources are applied to the controls before any check, so a refused form still shows
    ''' localized text. If either argument is Nothing, nothing is captured and isInitialised stays
    ''' False.
    ''' </summary>
    Sub New(ByRef value As SldWorks, ByRef oDocument As PartDoc, ByVal strAccessCode As String, Optional ByRef commandIndex_ As Short = 0)

        InitializeComponent()
        If resourceManager Is Nothing Then
            resourceManager = New ResManager
        End If
        resourceManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        resourceManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        If Not value Is Nothing And Not oDocument Is Nothing Then

            swApp = value
            swPartDoc = oDocument
            ' Virtual mode is read once here. It decides which selection filters Load sets and
            ' whether OK filters out slots and undercuts.
            IsVirtualCavity = LayoutVariables.IsVirtualMode(swApp, swPartDoc, False)

            ' Command index 3 (delete) skips IsOperationAllowed; every other index must pass that
            ' check.
            If commandIndex_ = 3 Then
                selectionlMgr = swPartDoc.SelectionManager
                ' The selection manager stays bound to the document passed in, while the selection
                ' events now follow the active document.
                swPartDoc = CType(swApp.ActiveDoc, PartDoc)
                oCavityCollection = New Collection
                ' The layoutVariable built here is used later by deleteCavity and
                ' SuppressUnsuppressCavity.
                layoutVariable = New LayoutVariables(swApp, swPartDoc)
                LengthUnit = layoutVariable.getMDToolsUnitOfMeasurement(swApp, swPartDoc, True)
                CheckBoxChecked = False
                commandIndex = commandIndex_
                isInitialised = True
            Else
                If (IsOperationAllowed(swApp, strAccessCode)) Then
                    selectionlMgr = swPartDoc.SelectionManager
                    swPartDoc = CType(swApp.ActiveDoc, PartDoc)
                    oCavityCollection = New Collection
                    layoutVariable = New LayoutVariables(swApp, swPartDoc)
                    LengthUnit = layoutVariable.getMDToolsUnitOfMeasurement(swApp, swPartDoc, True)
                    CheckBoxChecked = False
                    commandIndex = commandIndex_
                    isInitialised = True
                Else
                    isInitialised = False
                End If
            End If


        End If

    End Sub
    ''' <summary>
    ''' Works as a toggle. With no stored instance it builds one and returns it. With an instance
    ''' already stored it clears the reference and returns Nothing without building a form, so
    ''' callers must check for Nothing.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, _
                                       ByRef oDocument As ModelDoc2, _
                                       ByVal strAccessCode As String, _
                                       Optional ByRef Command_Renamed As Short = 0) As frmSelectMultipleCavities
        If myInstance Is Nothing Then
            myInstance = New frmSelectMultipleCavities(value, oDocument, strAccessCode, Command_Renamed)
            Return myInstance
        Else
            myInstance = Nothing
            Return Nothing
        End If

    End Function

    Private Sub frmSelectMultipleCavities_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


    End Sub

    Private Sub frmSelectMultipleCavities_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        If isInitialised Then

            Try

                ' Positioning errors are swallowed so they never stop the dialog from loading.
                CommonFunctions.SetDialogPosition(Me, swApp, True, False)

            Catch ex As Exception

            End Try

            ' Create dictionary object ...
            ListBoxCavityCollection = New Dictionary(Of String, String)


            ' Virtual parts also allow sketches to be picked, which matches the swSelSKETCHES
            ' branch of NewSelectionNotify.
            If IsVirtualCavity Then
                Call CommonFunctions.SetCavityAndSketchSelectionFilters(swApp)
            Else
                Call CommonFunctions.SetCavitySelectionFilters(swApp)
            End If

            cmdOK.Enabled = True
            ' Checking chkCavity here fires its CheckedChanged handler, which puts the active
            ' document into pick mode and arms NewSelectionNotify.
            chkCavity.CheckState = System.Windows.Forms.CheckState.Checked

            Call CommandSelection()
        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Sets the window title and the footprint checkbox caption for the command. Indices 1, 2 and 4
    ''' change nothing, and the function returns no value.
    ''' </summary>
    Public Function CommandSelection()
        Select Case commandIndex
            Case 0
                ' Index 0 uses, as the title key, a resource key that ends in a space.
                Dim strCmdName As String = "MDTools" & " "
                Call SelectCavity(strCmdName)

            Case 1

            Case 2

            Case 3
                Dim strCmdName As String = "DeleteCavity"
                Call SelectCavity(strCmdName)
                ' The caption names the whole-footprint form of the command; the checkbox state
                ' later reaches the operation as isCommandForWholeFootprint.
                Me.ChkSelectFP.Text = resourceManager.GetString("DeleteCompleteFootprint")
            Case 4

            Case 5
                Dim strCmdName As String = "UnSuppressCavity"
                Call SelectCavity(strCmdName)

                Me.ChkSelectFP.Text = resourceManager.GetString("UnSuppressCompleteFootprint")


        End Select
    End Function

    ''' <summary>
    ''' Stores the command name and uses it as the resource key for the window title.
    ''' </summary>
    Public Sub SelectCavity(ByRef strCommandName As String)

        commandName = strCommandName
        Me.Text = resourceManager.GetString(commandName)

    End Sub

    ''' <summary>
    ''' Only indices 3 and 5 do any work; every other index returns without action.
    ''' </summary>
    Public Sub CavityFunction(ByVal oCavityObjectCollection As Collection)

        Select Case commandIndex

            Case 0

            Case 1

            Case 2

            Case 3

                deleteCavity(oCavityObjectCollection, Me.ChkSelectFP.Checked)

            Case 4

            Case 5

                SuppressUnsuppressCavity(oCavityObjectCollection, Me.ChkSelectFP.Checked)

        End Select

    End Sub
    ''' <summary>
    ''' Shows the form modelessly with the SolidWorks main frame as owner, so the dialog stays above
    ''' it while the user keeps picking in the graphics area.
    ''' </summary>
    Public Sub showForm()
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    ''' <summary>
    ''' Runs on every new selection in the part, but acts only while chkCavity is checked. It
    ''' examines only the last selected object, since SelectionMgr indices are one-based and the
    ''' count is therefore the last index. Clicking a cavity that is already listed removes it and
    ''' its highlight. Any other pick is validated and then listed with a highlight. The selection
    ''' is cleared afterwards so each click is handled on its own.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles swPartDoc.NewSelectionNotify

        ' Check if features are selected and in case item is feature type
        If Me.chkCavity.CheckState = System.Windows.Forms.CheckState.Checked Then

            Dim i As Short
            Dim foundCavity As Boolean
            Dim tmpCoord() As Integer = New Integer(1) {}
            Dim swFeature As Feature
            Dim swFace As Face2
            Dim layoutVars As LayoutVariables = New LayoutVariables(swApp, swPartDoc)

            If selectionlMgr.GetSelectedObjectCount > 0 Then

                ' A picked face is resolved to its owning feature. Group features are listed by
                ' the cavity's display name because one group feature holds several cavities.
                If selectionlMgr.GetSelectedObjectType2(selectionlMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then

                    swFace = selectionlMgr.GetSelectedObject5(selectionlMgr.GetSelectedObjectCount)
                    swFeature = swFace.GetFeature

                    foundCavity = False

                    For i = 0 To ListCavity.Items.Count - 1

                        ' This test depends on the feature, not on i. For a group feature, a
                        ' CavityData is therefore rebuilt from the clicked face on every pass and
                        ' compared with each list entry.
                        If swFeature.Name.Contains("BHGroup") Then
                            cavitydata = New CavityData(swFace, swApp, LengthUnit, swPartDoc)
                            If ListCavity.GetItemText(ListCavity.Items(i)) = cavitydata.DisplayName Then

                                Dim tmpCavityColl As Collection = Nothing

                                tmpCavityColl = GetAllCavityFacesOfBHFromGroupBHFeature(swApp, swFeature, cavitydata.CavityID)

                                Dim ik As Int16
                                ' Collection indices are one-based; each face of this single
                                ' cavity inside the group is passed to HighLightFace.
                                For ik = 1 To tmpCavityColl.Count
                                    HighLightFace(swApp, tmpCavityColl.Item(ik), True)
                                Next

                                ' Exit For right after RemoveAt stops the loop from reading past
                                ' the shortened list.
                                ListCavity.Items.RemoveAt(i)
                                foundCavity = True
                                Exit For
                            End If
                        Else
                            If ListCavity.GetItemText(ListCavity.Items(i)) = swFeature.Name Then
                                RemoveHighLightFromCavity(swFeature)
                                ListCavity.Items.RemoveAt(i)
                                foundCavity = True
                                Exit For
                            End If
                        End If
                    Next i

                    If Not (foundCavity) Then

                        ' Type gate: RevCut must match exactly, while Basebody and AdvHoleWzd
                        ' match in any letter case. Plain Cut features are accepted only as slots,
                        ' and any other type is ignored.
                        If swFeature.GetTypeName = "RevCut" Or swFeature.GetTypeName.ToLowerInvariant = "Basebody".ToLowerInvariant Or swFeature.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                            If swFeature.Name.Contains("BHGroup") Then
                                ' Group features are read through the clicked face; all others are
                                ' read from the feature itself.
                                cavitydata = New CavityData(swFace, swApp, LengthUnit, swPartDoc)
                            Else
                                cavitydata = New CavityData(swApp, swFeature, swPartDoc, LengthUnit)
                            End If

                            If cavitydata.PrepareCavityForRead Then
                                Try
                                    ' A built-in UC or OR cavity stands for another cavity whose
                                    ' GUID is kept in Free1. The lookup replaces both the data and
                                    ' the feature with that cavity's, and an empty Free1 drops the
                                    ' pick. An exception here is swallowed, and the pick is listed
                                    ' only if cavitydata is still set.
                                    If cavitydata.IsBulitInUC Or cavitydata.IsBulitInOR Then
                                        If cavitydata.Free1 = String.Empty Then
                                            cavitydata = Nothing
                                        Else
                                            Dim Layout As New LayoutVariables(swApp, swPartDoc)
                                            cavitydata = Layout.GetCavityDataWithGUID(swApp, CType(swApp.ActiveDoc, ModelDoc2), cavitydata.Free1)
                                            swFeature = cavitydata.swFeature
                                            Layout = Nothing
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                                If cavitydata IsNot Nothing AndAlso (Not cavitydata.IsBulitInUC Or Not cavitydata.IsBulitInOR) Then
                                    layoutVars.HighLightCavity(swApp, swFeature, True)

                                    ' Group cavities are listed by display name and mapped to the
                                    ' group feature name so that OK and the close handler can
                                    ' resolve them back. Plain features are listed by feature
                                    ' name.
                                    If swFeature.Name.Contains("BHGroup") Then
                                        ListCavity.Items.Add(cavitydata.DisplayName)
                                        ListBoxCavityCollection(cavitydata.DisplayName) = swFeature.Name
                                    Else
                                        ListCavity.Items.Add(swFeature.Name)
                                        ' The mapping is recorded here too, keyed by display name,
                                        ' although the list shows the feature name.
                                        ListBoxCavityCollection(cavitydata.DisplayName) = swFeature.Name

                                    End If

                                    swFeature = Nothing
                                End If
                            End If
                            cavitydata = Nothing

                        ElseIf swFeature.GetTypeName = "Cut" Then

                            ' A Cut feature counts only when its cavity type is SLOT, ignoring
                            ' case and surrounding spaces.
                            cavitydata = New CavityData(swApp, swFeature, swPartDoc, LengthUnit)

                            If cavitydata.PrepareCavityForRead Then

                                If UCaseN(Trim(cavitydata.CavityType)) = "SLOT" Then
                                    layoutVars.HighLightCavity(swApp, swFeature, True)
                                    ListCavity.Items.Add(swFeature.Name)

                                    swFeature = Nothing
                                End If
                            End If
                            cavitydata = Nothing
                        Else
                            swFeature = Nothing
                        End If
                    End If
                ElseIf selectionlMgr.GetSelectedObjectType2(selectionlMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then

                    ' A body feature pick is the feature itself, so list entries match on feature
                    ' name and no group handling applies.
                    swFeature = selectionlMgr.GetSelectedObject5(selectionlMgr.GetSelectedObjectCount)

                    foundCavity = False

                    For i = 0 To ListCavity.Items.Count - 1
                        If ListCavity.GetItemText(ListCavity.Items(i)) = swFeature.Name Then
                            ' Clicking a listed feature again deselects it: its highlight is
                            ' removed and its entry is dropped.
                            RemoveHighLightFromCavity(swFeature)
                            ListCavity.Items.RemoveAt(i)
                            foundCavity = True
                            Exit For
                        End If
                    Next i

                    If Not (foundCavity) Then

                        ' Same type gate and built-in redirect as in the face branch, but without
                        ' the group handling.
                        If swFeature.GetTypeName = "RevCut" Or swFeature.GetTypeName.ToLowerInvariant = "Basebody".ToLowerInvariant Or swFeature.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then

                            cavitydata = New CavityData(swApp, swFeature, swPartDoc, LengthUnit)

                            If cavitydata.PrepareCavityForRead Then
                                Try
                                    If cavitydata.IsBulitInUC Or cavitydata.IsBulitInOR Then
                                        If cavitydata.Free1 = String.Empty Then
                                            cavitydata = Nothing
                                        Else
                                            Dim Layout As New LayoutVariables(swApp, swPartDoc)
                                            cavitydata = Layout.GetCavityDataWithGUID(swApp, CType(swApp.ActiveDoc, ModelDoc2), cavitydata.Free1)
                                            swFeature = cavitydata.swFeature
                                            Layout = Nothing
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                                If cavitydata IsNot Nothing AndAlso (Not cavitydata.IsBulitInUC Or Not cavitydata.IsBulitInOR) Then
                                    ' The highlight result is ignored; the feature is listed
                                    ' either way.
                                    If (layoutVars.HighLightCavity(swApp, swFeature, True)) Then

                                    End If
                                    ListCavity.Items.Add(swFeature.Name)
                                    swFeature = Nothing
                                End If

                            End If
                            cavitydata = Nothing
                        ElseIf swFeature.GetTypeName = "Cut" Then
                            cavitydata = New CavityData(swApp, swFeature, swPartDoc, LengthUnit)
                            If cavitydata.PrepareCavityForRead Then

                                If UCaseN(Trim(cavitydata.CavityType)) = "SLOT" Then
                                    If (layoutVars.HighLightCavity(swApp, swFeature, True)) Then
                                    End If
                                    ListCavity.Items.Add(swFeature.Name)

                                    swFeature = Nothing
                                End If
                            End If
                            cavitydata = Nothing
                        Else
                            swFeature = Nothing
                        End If
                    End If
                ElseIf selectionlMgr.GetSelectedObjectType2(selectionlMgr.GetSelectedObjectCount) = swSelectType_e.swSelSKETCHES Then
                    ' Passing -1 as the mark takes the selected object regardless of its selection
                    ' mark.
                    swFeature = selectionlMgr.GetSelectedObject6(selectionlMgr.GetSelectedObjectCount(), -1)
                    foundCavity = False

                    For i = 0 To ListCavity.Items.Count - 1
                        If ListCavity.GetItemText(ListCavity.Items(i)) = swFeature.Name Then
                            RemoveHighLightFromCavity(swFeature)
                            ListCavity.Items.RemoveAt(i)
                            foundCavity = True
                            Exit For
                        End If
                    Next i

                    If Not (foundCavity) Then

                        ' Sketches qualify only as ProfileFeature, compared case-insensitively
                        ' through UCaseN; in this branch only built-in OR cavities are redirected.
                        If UCaseN(swFeature.GetTypeName) = UCaseN("ProfileFeature") Then

                            cavitydata = New CavityData(swApp, swFeature, swPartDoc, LengthUnit)

                            If cavitydata.PrepareCavityForRead Then
                                Try
                                    If cavitydata.IsBulitInOR Then

                                        If cavitydata.Free1 = String.Empty Then
                                            cavitydata = Nothing
                                        Else
                                            Dim Layout As New LayoutVariables(swApp, swPartDoc)
                                            cavitydata = Layout.GetCavityDataWithGUID(swApp, CType(swApp.ActiveDoc, ModelDoc2), cavitydata.Free1)
                                            swFeature = cavitydata.swFeature
                                            Layout = Nothing
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                                If cavitydata IsNot Nothing AndAlso Not cavitydata.IsBulitInOR Then
                                    layoutVars.HighLightCavity(swApp, swFeature, True)
                                    ListCavity.Items.Add(swFeature.Name)
                                    swFeature = Nothing
                                End If

                            End If
                            cavitydata = Nothing

                        End If
                        swFeature = Nothing
                    End If

                End If

            End If
            ' Clearing the selection means the next click starts from an empty selection and is
            ' read as the last selected object.
            swPartDoc.ClearSelection2(True)
            layoutVars = Nothing
            swFeature = Nothing
            swFace = Nothing
        End If


        Try
            ' The Clear Selection button is enabled exactly when the list has entries; this runs
            ' even while chkCavity is unchecked.
            If ListCavity.Items.Count > 0 Then
                btnClearSelection.Enabled = True
            Else
                btnClearSelection.Enabled = False
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Copies the footprint checkbox into CheckBoxChecked; the Indeterminate state also counts as
    ''' checked.
    ''' </summary>
    Private Sub ChkSelectFP_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkSelectFP.CheckStateChanged

        If ChkSelectFP.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            CheckBoxChecked = False
        Else
            CheckBoxChecked = True
        End If

    End Sub

    ''' <summary>
    ''' Clicking the label toggles the checkbox, as though the label were part of it.
    ''' </summary>
    Private Sub lblCavity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCavity.Click
        chkCavity.Checked = Not (chkCavity.Checked)
    End Sub

    ''' <summary>
    ''' Deletes the collection as one undo step, provided the document is not blocked. With a
    ''' collection argument, it replaces oCollection and takes the footprint flag. With no argument,
    ''' it reuses the stored oCollection and the flag stays False. A refused form does nothing.
    ''' </summary>
    Public Sub deleteCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, _
                                Optional ByVal isCommandForWholeFootprint As Boolean = False)

        Dim bCheckboxChecked As Boolean

        If isInitialised Then

            ' A blocked document means another command is still running, so the user is told to
            ' wait instead.
            If (swPartDoc.GetBlockingState() = swBlockingStates_e.swNoBlock) Then
                If oCavityObjectCollection IsNot Nothing Then
                    ' Set the global collection oCollection equal to the supplied parameter oCavityObjectCollection
                    ' and remember the calling of the Complete FP option
                    oCollection = oCavityObjectCollection
                    bCheckboxChecked = isCommandForWholeFootprint
                End If

                If oCollection IsNot Nothing Then

                    swPartDoc.ClearSelection2(True)
                    ' Starting and finishing the recording around all deletions gives the user a
                    ' single undo entry, named by the DeleteCavity resource.
                    swPartDoc.Extension.StartRecordingUndoObject()
                    ' The feature tree, its window and graphics updates are turned off for the
                    ' batch. They are turned back on after the Try, so a failing DeleteCollection
                    ' still restores the UI before the rebuild.
                    swPartDoc.FeatureManager.EnableFeatureTree = False ' ### Begin of slow delete reference update code
                    swPartDoc.FeatureManager.EnableFeatureTreeWindow = False
                    swPartDoc.ActiveView.EnableGraphicsUpdate = False
                    Try
                        layoutVariable.DeleteCollection(swApp, swPartDoc, oCollection, bCheckboxChecked, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                    swPartDoc.FeatureManager.EnableFeatureTree = True
                    swPartDoc.FeatureManager.EnableFeatureTreeWindow = True
                    swPartDoc.ActiveView.EnableGraphicsUpdate = True
                    swPartDoc.EditRebuild3()
                    'Cavity Delete is recorded as single undo event
                    swPartDoc.Extension.FinishRecordingUndoObject(resourceManager.GetString("DeleteCavity"))


                    Dim isVirtual As Boolean = LayoutVariables.IsVirtualMode(swApp, swPartDoc, False)

                    'Remove the undo cache if file is virtual - otherwise external changes will undo cache index will be invalid
                    If isVirtual Then
                        CType(swPartDoc, ModelDoc2).ClearUndoList()
                    End If

                End If
            Else
                MsgBox(resourceManager.GetString("PreviousCommandnameIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If


        End If
    End Sub
    ''' <summary>
    ''' Follows the same argument, blocking and undo rules as deleteCavity, but toggles each feature
    ''' separately through SuppressUnSuppressCavityOrFP. Errors are swallowed per item, so one
    ''' failure does not stop the rest. Here the selection is cleared after the rebuild rather than
    ''' before.
    ''' </summary>
    Public Sub SuppressUnsuppressCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, _
                                            Optional ByVal isCommandForWholeFootprint As Boolean = False)
        Dim bCheckboxChecked As Boolean
        If isInitialised Then
            If swPartDoc.GetBlockingState = swBlockingStates_e.swNoBlock Then
                If oCavityObjectCollection IsNot Nothing Then
                    ' Set the global collection oCollection equal to the supplied parameter oCavityObjectCollection
                    ' and remember the calling of the Complete FP option
                    oCollection = oCavityObjectCollection
                    bCheckboxChecked = isCommandForWholeFootprint
                End If
                If oCollection IsNot Nothing Then
                    swPartDoc.Extension.StartRecordingUndoObject()
                    swPartDoc.FeatureManager.EnableFeatureTree = False ' ### Begin of slow delete reference update code
                    swPartDoc.FeatureManager.EnableFeatureTreeWindow = False
                    swPartDoc.ActiveView.EnableGraphicsUpdate = False
                    Dim lngIndex As Short

                    For lngIndex = 1 To oCollection.Count


                        ' In whole-footprint mode, a cavity is skipped when an earlier item shares
                        ' its footprint, so each footprint is toggled once. Example: for A
                        ' (footprint 7), B (footprint 7) and C (no footprint), A is processed at
                        ' index 1, B is skipped because A matches, and C is processed because it
                        ' is not a footprint cavity.
                        If Not (bCheckboxChecked) Or Not (isFootprintAlreadyProcessed(oCollection.Item(lngIndex), lngIndex, oCollection)) Then
                            Try

                                layoutVariable.SuppressUnSuppressCavityOrFP(swApp, CType(oCollection(lngIndex), Feature), bCheckboxChecked)

                            Catch ex As Exception

                            End Try

                        End If
                    Next

                    swPartDoc.FeatureManager.EnableFeatureTree = True
                    swPartDoc.FeatureManager.EnableFeatureTreeWindow = True
                    swPartDoc.ActiveView.EnableGraphicsUpdate = True
                    swPartDoc.EditRebuild3()
                    swPartDoc.ClearSelection2(True)
                    swPartDoc.Extension.FinishRecordingUndoObject(resourceManager.GetString("SuppressUnsuppressCavity"))


                End If
            Else

                MsgBox(resourceManager.GetString("PreviousCommandnameIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")


            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns True only when Item reads as a footprint cavity and some earlier item (indices 1 to
    ''' CurrentIndex-1) reads as a cavity with the same FootPrintID. The first item, non-footprint
    ''' cavities and unreadable items all give False. Each call rebuilds CavityData for every
    ''' earlier item, so the total work grows with the square of the collection size.
    ''' </summary>
    Private Function isFootprintAlreadyProcessed(ByVal Item As Object, _
                                                       ByVal CurrentIndex As Long, _
                                                       ByVal CavityCollection As Collection) As Boolean
        ' Initialize local variables
        Dim cavityDataObject As CavityData = Nothing
        Dim cavityDataObject2 As CavityData = Nothing
        Dim i As Integer

        If CurrentIndex = 1 Then

            isFootprintAlreadyProcessed = False
            Exit Function
        End If


        ' No document is passed and metres are used, since only footprint identity is compared
        ' here.
        cavityDataObject = New CavityData(swApp, Item, Nothing, swLengthUnit_e.swMETER)

        If cavityDataObject.PrepareCavityForRead Then
            ' Continue only if the current cavity is a footprint cavity
            If cavityDataObject.IsFootPrint Then

                For i = 1 To CurrentIndex - 1

                    cavityDataObject2 = New CavityData(swApp, CavityCollection(i), Nothing, swLengthUnit_e.swMETER)

                    ' Prepare the second cavity object for read
                    If cavityDataObject2.PrepareCavityForRead Then
                        If cavityDataObject.FootPrintID = cavityDataObject2.FootPrintID Then


                            isFootprintAlreadyProcessed = True

                            Exit Function
                        End If
                    End If

                    cavityDataObject2 = Nothing

                Next i

            Else
                isFootprintAlreadyProcessed = False

                Exit Function

            End If

            cavityDataObject = Nothing


        End If
        isFootprintAlreadyProcessed = False


    End Function
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim swFeature As Feature
        Dim _cavitydata As CavityData

        Try

            ' Before processing, every edge of every face of each list entry that resolves
            ' directly by name is redisplayed with Display's last argument False, which clears the
            ' temporary edge display. Group display names resolve to no feature and are skipped.
            ' Any exception silently ends this pass.
            For i = 0 To ListCavity.Items.Count - 1
                Dim swFace As Face2
                Dim swFeatureTemp As Feature
                Dim swEdge As Edge

                swFeatureTemp = swPartDoc.FeatureByName(ListCavity.GetItemText(ListCavity.Items(i)))
                If (swFeatureTemp Is Nothing) Then
                    Continue For
                End If
                Dim faceArray As Object = swFeatureTemp.GetFaces()

                For j = LBound(faceArray) To UBound(faceArray)
                    swFace = faceArray(j)
                    Dim edgesArray As Object = swFace.GetEdges()
                    For k = LBound(edgesArray) To UBound(edgesArray)
                        swEdge = edgesArray(k)
                        swEdge.Display(1, 1.0, 1.0, 1.0, False)
                        swEdge = Nothing
                    Next
                    swFace = Nothing
                Next
                swFeatureTemp = Nothing

            Next
        Catch ex As Exception

        End Try

        ' Selection filters are switched off while the features are resolved and processed.
        swApp.SetApplySelectionFilter(False)
        For i = 0 To ListCavity.Items.Count - 1

            swFeature = swPartDoc.FeatureByName(ListCavity.GetItemText(ListCavity.Items(i)))
            If swFeature Is Nothing Then
                ' A group entry holds a display name, so the group feature name is looked up in
                ' ListBoxCavityCollection. A missing key throws, the exception is swallowed, and
                ' swFeature stays Nothing.
                If ListCavity.GetItemText(ListCavity.Items(i)).Contains("BH") Then
                    Try
                        swFeature = swPartDoc.FeatureByName(ListBoxCavityCollection.Item(ListCavity.GetItemText(ListCavity.Items(i))))
                    Catch ex As Exception

                    End Try
                End If

            End If

            ' In virtual mode, a slot or undercut is dropped when its Free1 equals the CavityID of
            ' a feature already collected from an earlier list entry.
            If IsVirtualCavity Then

                _cavitydata = New CavityData(swApp, swFeature, swPartDoc, LengthUnit)

                If _cavitydata.PrepareCavityForRead Then

                    If _cavitydata.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant Or _
                        _cavitydata.CavityType.ToUpperInvariant = "UNDERCUT".ToUpperInvariant Then

                        ' The comparison runs against the features already added to
                        ' oCavityCollection in this same pass.
                        For Each cFeature As Feature In oCavityCollection

                            Dim SelectedSlotCavityData As CavityData = New CavityData(swApp, cFeature, swPartDoc, LengthUnit)

                            If SelectedSlotCavityData.PrepareCavityForRead Then
                                ' Compare the cavity IDs; a match is not a new cavity
                                If SelectedSlotCavityData.CavityID = _cavitydata.Free1 Then
                                    swFeature = Nothing
                                    Exit For

                                End If

                                SelectedSlotCavityData = Nothing
                            End If
                        Next
                    End If
                End If
            End If


            If Not swFeature Is Nothing Then
                ' The add is keyed by name; the Contains check avoids the ArgumentException that
                ' Collection.Add raises on a duplicate key.
                If Not oCavityCollection.Contains(swFeature.Name) Then
                    oCavityCollection.Add(swFeature, swFeature.Name)
                End If
            End If

            swFeature = Nothing


        Next i
        cavitydata = Nothing
        _cavitydata = Nothing
        ' Unchecking chkCavity stops NewSelectionNotify from acting on selection changes made
        ' during the operation.
        chkCavity.CheckState = System.Windows.Forms.CheckState.Unchecked

        ' Browser updates are deferred during the batch and done once afterwards. CavityFunction
        ' errors are swallowed, so the flag is reset before the refresh.
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = True
        Try

            CavityFunction(oCavityCollection)
        Catch ex As Exception

        End Try
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Restores the selection filters and focus to SolidWorks and removes the highlight from every
    ''' list entry. It then releases every reference and the shared instance so GetInstance can
    ''' build a new form; the outer Catch still clears myInstance.
    ''' </summary>
    Private Sub frmSelectMultipleCavities_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            If Not swApp Is Nothing Then
                CommonFunctions.ResetSelectionFilters(swApp)
                SetForegroundWindow(swApp.Frame.GetHwnd())

                Try

                    Dim swFeature As Feature

                    For i As Integer = 0 To ListCavity.Items.Count - 1
                        Dim swFace As Face2
                        Dim swFeatureTemp As Feature
                        Dim swEdge As Edge

                        swFeatureTemp = swPartDoc.FeatureByName(ListCavity.GetItemText(ListCavity.Items(i)))
                        If swFeatureTemp Is Nothing Then

                            If ListCavity.GetItemText(ListCavity.Items(i)).Contains("BH") Then
                                ' A group display name is turned into group feature names by
                                ' keeping every dash-separated part except the last, then
                                ' appending "-BHGROUP" and a number from 1 to 10. Example: "A-B-3"
                                ' splits into A, B and 3 and becomes "A-B-BHGROUP", so
                                ' "A-B-BHGROUP1" through "A-B-BHGROUP10" are tried and each one
                                ' found has its highlight removed.
                                Dim stx As String = CStr(ListCavity.Items(i))
                                Dim sbhgrp As String = ""
                                Dim tmpcavName() As String = stx.Split("-")

                                If (tmpcavName IsNot Nothing) And tmpcavName.Count > 0 Then
                                    Dim ij As Int16
                                    For ij = 0 To tmpcavName.Count - 1
                                        If ij = tmpcavName.Count - 1 Then
                                            sbhgrp = sbhgrp & "-BHGROUP"
                                        Else
                                            If ij = 0 Then
                                                sbhgrp = tmpcavName(ij)
                                            Else
                                                sbhgrp = sbhgrp & "-" & tmpcavName(ij)
                                            End If

                                        End If
                                    Next
                                End If

                                For ii As Int16 = 1 To 10
                                    swFeature = Nothing
                                    ' GetItemText on a plain string returns the string itself, so
                                    ' this is a direct name lookup.
                                    swFeature = swPartDoc.FeatureByName(ListCavity.GetItemText(sbhgrp & CInt(ii)))
                                    If swFeature Is Nothing Then

                                    Else
                                        Call RemoveHighLightFromCavity(swFeature)
                                        swFeature = Nothing

                                    End If

                                Next

                            End If
                        End If
                        ' The edge display reset below applies only to entries that resolve
                        ' directly by name.
                        If (swFeatureTemp Is Nothing) Then
                            Continue For
                        End If
                        Dim faceArray As Object = swFeatureTemp.GetFaces()

                        For j As Integer = LBound(faceArray) To UBound(faceArray)
                            swFace = faceArray(j)
                            Dim edgesArray As Object = swFace.GetEdges()
                            For k As Integer = LBound(edgesArray) To UBound(edgesArray)
                                swEdge = edgesArray(k)
                                swEdge.Display(1, 1.0, 1.0, 1.0, False)
                                swEdge = Nothing
                            Next
                            swFace = Nothing
                        Next
                        swFeatureTemp = Nothing
                    Next
                Catch ex As Exception

                End Try


            End If

            If Not swPartDoc Is Nothing Then
                swPartDoc.ClearSelection2(True)
            End If

            oCavityCollection = Nothing
            ListBoxCavityCollection = Nothing
            oCollection = Nothing
            swApp = Nothing
            swPartDoc = Nothing
            selectionlMgr = Nothing


            cavitydata = Nothing
            ' With the shared resource manager cleared, the next constructor creates a new one.
            resourceManager = Nothing
            If myInstance Is Me Then myInstance.Dispose()
            MyBase.Dispose()
            ' Clearing the shared slot lets the next GetInstance build a form instead of returning
            ' Nothing.
            myInstance = Nothing
            layoutVariable = Nothing
            ' Forcing a collection lets the runtime reclaim the released COM wrappers sooner.
            System.GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            System.GC.Collect()
        End Try


    End Sub

    Private Sub frmSelectMultipleCavities_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    ''' <summary>
    ''' KeyPressEventArgs carries only a character, so the key code stored by From_KeyDown decides
    ''' the action. Enter clicks OK, Tab moves focus forward unless Shift was held, and Escape
    ''' clicks Cancel.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        If CommonFunctions.KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Runs before KeyPress for the same key and records the key code and the Shift state for it.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not (e.Shift)
    End Sub

    Private Sub chkCavity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCavity.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(chkCavity)
        If chkCavity.Checked Then
            ' Pick mode lets clicks in the graphics area select entities, which NewSelectionNotify
            ' then handles.
            swApp.ActiveDoc.SetPickMode()
        End If

    End Sub

    Private Sub frmSelectMultipleCavities_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub

    ''' <summary>
    ''' The button shows in standard style while hovered and in popup style otherwise.
    ''' </summary>
    Private Sub btnClearSelection_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelection.MouseEnter
        btnClearSelection.FlatStyle = FlatStyle.Standard
    End Sub

    Private Sub btnClearSelection_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelection.MouseLeave
        btnClearSelection.FlatStyle = FlatStyle.Popup
    End Sub

    ''' <summary>
    ''' Removes the highlights from all list entries and empties the list. A group display name is
    ''' mapped to "-BHGROUP" names built from its first five characters plus the numbers 1 to 10.
    ''' Text shorter than five characters makes Substring throw; the Catch then ends the loop, and
    ''' the Finally still clears the list.
    ''' </summary>
    Private Sub btnClearSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelection.Click
        Try
            Dim swFeature As Feature

            For i As Integer = 0 To ListCavity.Items.Count - 1
                Dim swFeatureTemp As Feature

                swFeatureTemp = swPartDoc.FeatureByName(ListCavity.GetItemText(ListCavity.Items(i)))
                If swFeatureTemp Is Nothing Then
                    If ListCavity.GetItemText(ListCavity.Items(i)).Contains("BH") Then
                        Dim sbhgrp As String = ListCavity.GetItemText(ListCavity.Items(i)).Substring(0, 5) & "-BHGROUP"
                        For ii As Int16 = 1 To 10
                            swFeature = Nothing
                            swFeature = swPartDoc.FeatureByName(ListCavity.GetItemText(sbhgrp & CInt(ii)))
                            If swFeature Is Nothing Then

                            Else
                                Call RemoveHighLightFromCavity(swFeature)
                                swFeature = Nothing

                            End If

                        Next

                    End If
                End If
                If (swFeatureTemp Is Nothing) Then
                    Continue For
                End If
                Call RemoveHighLightFromCavity(swFeatureTemp)
                swFeatureTemp = Nothing

            Next
        Catch ex As Exception

        Finally
            ListCavity.Items.Clear()

        End Try


        btnClearSelection.Enabled = False
    End Sub

    ''' <summary>
    ''' Lets a caller supply the shared resource manager before construction; the constructor then
    ''' reuses it instead of creating one.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resourceManager = oResourceManager
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless the object is a CavityBrowser. The stored
    ''' browser is refreshed after the OK button's operation.
    ''' </summary>
    Public Sub SetCavityBrowser(ByVal objBrowser As Object)
        objMDToolsBrowser = DirectCast(objBrowser, VESTCavityBrowser980.CavityBrowser)
    End Sub

End Class
