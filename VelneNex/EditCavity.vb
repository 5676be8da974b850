' Wraps cavity-editing commands for a SolidWorks part document in one COM-visible class. Each
' public command checks that construction succeeded and, for most, that the document is not
' blocked, then passes the work to a form obtained from GetInstance or to a CavityByRevolution
' helper. The constructors capture the application, the part, the unit of measure and a
' localisation resource manager. They set IsInitialised only for part documents that pass the
' access check, so later calls do nothing when it is False. Delete, suppress, rotate and move
' share oCollection, which keeps the last collection passed in and is reused when a call omits
' one. The schematic region rebuilds a footprint cavity as an inclined revolve cut: it reads the
' cavity and its attachments, deletes the feature, recreates it through the parent or child
' creation function, then reattaches O-rings, undercuts, slots and orifice plugs.
Imports System.Reflection
Imports System.Resources
Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions
Imports System.Text
Imports VESTCavityStructure980
Imports VESTManifold980
Imports SolidWorks.Interop.swconst
Imports VESTDatabaseutility980

''' <summary>
''' The ProgId lets COM clients create this class by that name. Every public command depends on the
''' state the constructors leave in swApp, model, LengthUnit, resManager and IsInitialised.
''' </summary>
<System.Runtime.InteropServices.ProgId("EditCavity_NET.EditCavity")> _
Public Class EditCavity
    ''' <summary>
    ''' Holds the swInputDimValOnCreate preference as InsertNewCavity found it, so that method can
    ''' switch it back on after its form closes.
    ''' </summary>
    Private ToggleInputDimnValueOnCreate As Boolean
    ''' <summary>
    ''' Holds the value of user preference toggle 196 as InsertNewCavity read it, so the same toggle
    ''' can be restored after the insert form closes.
    ''' </summary>
    Private ToggleShowSketch As Boolean
    ''' <summary>
    ''' Working set for the delete, suppress, rotate and move commands. It is replaced only when a
    ''' caller passes a collection; otherwise the collection from the previous call is reused. It
    ''' starts as an empty Collection, so a first call without an argument sees Count 0.
    ''' </summary>
    Private oCollection As New Collection
    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private model As SolidWorks.Interop.sldworks.ModelDoc2
    ''' <summary>
    ''' Keeps the access code given to the constructor; the permission check itself uses the
    ''' strAccessCode argument directly.
    ''' </summary>
    Private FaccessCode As String
    ''' <summary>
    ''' Set by the constructor from getMDToolsUnitOfMeasurement.
    ''' CreateParentInclinedCavityFromStructureDataHole and
    ''' CreateChildInclinedCavityFromStructureDataHole overwrite it with their oLengthUnit argument,
    ''' so every form opened later from the same instance receives that unit.
    ''' </summary>
    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Private Const CavityLimitMsgTitle As String = "MDTools (Eval) Version"
    Private Const PI As Double = 3.14159265358979
    ''' <summary>
    ''' Gate checked at the top of nearly every command. It stays False when the application or
    ''' document is Nothing, the document is not a part, or IsOperationAllowed refuses.
    ''' </summary>
    Private IsInitialised As Boolean = False
    ''' <summary>
    ''' Created only on the part-document path of a constructor; message boxes and forms read their
    ''' localised text through it.
    ''' </summary>
    Private resManager As VestLocalization.ResManager
    ''' <summary>
    ''' Only a part document proceeds. The delete-from-browser path skips the permission check, and
    ''' the normal path initialises only when IsOperationAllowed agrees.
    ''' </summary>
    Public Sub New(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal strAccessCode As String, Optional ByVal isDeleteFromBrowser As Boolean = False)
        ' Plain And evaluates both Is Nothing tests, which cannot throw. If either object is
        ' Nothing, no field is assigned, so resManager, swApp and model stay Nothing and
        ' IsInitialised keeps its False default.
        If Not Value Is Nothing And Not oDocument Is Nothing Then
            If oDocument.GetType = swDocumentTypes_e.swDocPART Then
                resManager = New VestLocalization.ResManager
                swApp = Value
                model = oDocument
                FaccessCode = strAccessCode
                ' The shared virtual-cavity flag is updated as soon as a part is supplied, before
                ' the permission check. Even an instance that ends up uninitialised changes what
                ' the cut/copy module sees.
                mdlCutOrCopyAndPasteCavity.IsVirtualCavity = VESTReadCavityData980.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, model, False)

                ' A deletion started from the browser is accepted without IsOperationAllowed, so
                ' deletions still work when the access check would refuse the command.
                If isDeleteFromBrowser = True Then
                    oLayoutVariables = New classes.LayoutVariables(swApp, model)
                    LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(swApp, model, True)
                    IsInitialised = True
                    Exit Sub
                End If

                ' The layout helper and unit are set up only after the access check passes. When
                ' it fails, oLayoutVariables and LengthUnit are left untouched and IsInitialised
                ' is False.
                If IsOperationAllowed(swApp, strAccessCode) Then
                    oLayoutVariables = New classes.LayoutVariables(swApp, model)
                    LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(swApp, model, True)
                    IsInitialised = True
                Else
                    IsInitialised = False
                End If
            Else
                IsInitialised = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the first constructor, except CheckLessThanAllowedCavitiesCount is forwarded to
    ''' IsOperationAllowed, so the caller can ask for the cavity-count limit to be tested as well.
    ''' </summary>
    Public Sub New(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal strAccessCode As String, ByVal isDeleteFromBrowser As Boolean, _
                   Optional ByVal CheckLessThanAllowedCavitiesCount As Boolean = False)
        If Not Value Is Nothing And Not oDocument Is Nothing Then
            If oDocument.GetType = swDocumentTypes_e.swDocPART Then
                resManager = New VestLocalization.ResManager
                swApp = Value
                model = oDocument
                FaccessCode = strAccessCode
                mdlCutOrCopyAndPasteCavity.IsVirtualCavity = VESTReadCavityData980.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, model, False)

                If isDeleteFromBrowser = True Then
                    oLayoutVariables = New classes.LayoutVariables(swApp, model)
                    LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(swApp, model, True)
                    IsInitialised = True
                    Exit Sub
                End If

                ' The extra flag reaches only the access check; the delete-from-browser path above
                ' still skips it entirely.
                If IsOperationAllowed(swApp, strAccessCode, CheckLessThanAllowedCavitiesCount) Then
                    oLayoutVariables = New classes.LayoutVariables(swApp, model)
                    LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(swApp, model, True)
                    IsInitialised = True
                Else
                    IsInitialised = False
                End If
            Else
                IsInitialised = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Write-only. The face is stored in MOrificePlug's shared field rather than in this instance,
    ''' so every user of that module sees the last face set here.
    ''' </summary>
    Public WriteOnly Property SelectedFaceForSchmatic() As SolidWorks.Interop.sldworks.Face2
        Set(ByVal value As SolidWorks.Interop.sldworks.Face2)
            MOrificePlug.SelectedFaceSch = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only. The point goes into MOrificePlug's shared field alongside the face set through
    ''' SelectedFaceForSchmatic.
    ''' </summary>
    Public WriteOnly Property SelectedPointForSchmatic() As SolidWorks.Interop.sldworks.MathPoint
        Set(ByVal value As SolidWorks.Interop.sldworks.MathPoint)
            MOrificePlug.SelectedPointSch = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only. It stores the browser in mdlInsertCavity's shared field; deleteCavityFromFlyout
    ''' later uses a browser reference to defer and then refresh its display.
    ''' </summary>
    Public WriteOnly Property MDToolsBrowser() As VESTCavityBrowser980.CavityBrowser
        Set(ByVal value As VESTCavityBrowser980.CavityBrowser)
            mdlInsertCavity.objMDToolsBrowser = value
        End Set
    End Property
    '''<Summary>
    ''' ConnnecToCavity() shows a form to select cavities to connect,
    ''' this is similar to clicking the toolbar icon.
    '''</Summary>
    Public Sub ConnectToCavity(Optional ByVal SelectedCav As SolidWorks.Interop.sldworks.Feature = Nothing)
        Dim frmConnectCav As frmConnectCavities
        If Not IsInitialised Then
            Exit Sub
        End If

        ' In the SolidWorks API a blocking state of zero means no other command holds the
        ' document. Any other value gets a message and the command is abandoned.
        If model.GetBlockingState = 0 Then
            frmConnectCav = frmConnectCavities.GetInstance(swApp, model, LengthUnit)
            frmConnectCav.showForm()
            If Not SelectedCav Is Nothing Then
                frmConnectCav.ConnectingCavity = SelectedCav
                frmConnectCav.ProcessSelectedCavity()
            End If
            frmConnectCav = Nothing
        Else
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Opens the copy form, optionally placed at screen coordinates xLoc and yLoc. The placement
    ''' values are set before ShowForm because the form reads them when it is displayed; a supplied
    ''' cavity is processed afterwards.
    ''' </summary>
    Public Sub Copy(Optional ByVal SelectedCav As SolidWorks.Interop.sldworks.Feature = Nothing, Optional ByVal ShowAtMousePosition As Boolean = False, _
                    Optional ByVal xLoc As Integer = 0, Optional ByVal yLoc As Integer = 0)

        Dim frmCopyCav As frmCopyCavity
        If Not IsInitialised Then
            Exit Sub
        End If
        If model.GetBlockingState = 0 Then
            frmCopyCav = frmCopyCavity.GetInstance(swApp, model, LengthUnit)
            frmCopyCav.ShowAtMouseLocation = ShowAtMousePosition
            frmCopyCav.XLoc = xLoc
            frmCopyCav.YLoc = yLoc
            frmCopyCav.ShowForm()

            If Not SelectedCav Is Nothing Then
                frmCopyCav.ProcessSelectedCavity(SelectedCav)
            End If
            frmCopyCav = Nothing
        Else
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The resource manager is passed to the form type before GetInstance. GetInstance may return
    ''' Nothing, in which case nothing is shown.
    ''' </summary>
    Public Sub LocateCavity()
        If Not IsInitialised Then
            Exit Sub
        End If
        If model.GetBlockingState = 0 Then
            Dim frmLocateCav As frmLocateCavity
            frmLocateCavity.SetResourceManager(resManager)
            frmLocateCav = frmLocateCavity.GetInstance(swApp, model)
            If Not frmLocateCav Is Nothing Then
                frmLocateCav.showForm()
            End If
            frmLocateCav = Nothing
        Else
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Shows the construction-hole form modelessly. The SolidWorks main window handle is wrapped as
    ''' its owner so the form stays with the application window.
    ''' </summary>
    Public Sub InsertXDrillPlug()
        If Not IsInitialised Then
            Exit Sub
        End If
        If model.GetBlockingState = 0 Then

            Dim frmInsertPlug As Insert_Construction_Holes
            Insert_Construction_Holes.SetResourceManager(resManager)
            frmInsertPlug = Insert_Construction_Holes.GetInstance(swApp, model)
            If Not frmInsertPlug Is Nothing Then
                frmInsertPlug.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
            End If
            frmInsertPlug = Nothing
        Else
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Swaps two cavities, each given as feature, face and point. It does not test the blocking
    ''' state and ignores the Boolean result of SwapTwoCavities.
    ''' </summary>
    Public Sub CutAndPasteForSwapCavities(ByRef CavityObj1 As SolidWorks.Interop.sldworks.Feature, ByRef FacePoint1 As SolidWorks.Interop.sldworks.MathPoint, ByRef FaceObj1 As SolidWorks.Interop.sldworks.Face2, _
                                          ByRef CavityObj2 As SolidWorks.Interop.sldworks.Feature, ByRef FacePoint2 As SolidWorks.Interop.sldworks.MathPoint, ByRef FaceObj2 As SolidWorks.Interop.sldworks.Face2)
        If Not IsInitialised Then
            Exit Sub
        End If
        ' The shared swap counter in the cut/copy module is reset first, so each swap starts
        ' counting from zero.
        mdlCutOrCopyAndPasteCavity.SwapCavityArrCount = 0
        Dim oCav As New CavityByRevolution(swApp, model, LengthUnit)
        If oCav.SwapTwoCavities(CavityObj1, FacePoint1, FaceObj1, CavityObj2, FacePoint2, FaceObj2) Then

        End If
    End Sub
    ''' <summary>
    ''' The selected cavity is placed on the form before ShowForm, and it is processed only when one
    ''' was supplied. With Nothing, the form opens with no cavity preselected.
    ''' </summary>
    Public Sub CutAndPaste(Optional ByVal SelectedCav As SolidWorks.Interop.sldworks.Feature = Nothing)
        If Not IsInitialised Then
            Exit Sub
        End If
        If model.GetBlockingState = 0 Then
            Dim frmCutPaste As frmCutPaste

            frmCutPaste = frmCutPaste.GetInstance(swApp, model, LengthUnit)
            frmCutPaste.oCav = SelectedCav
            frmCutPaste.ShowForm()
            If Not SelectedCav Is Nothing Then
                frmCutPaste.ProcessSelectedCavity()
            End If
            frmCutPaste = Nothing
        Else
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Creates a fresh insert form each time rather than reusing an instance. The user preferences
    ''' and auto-solve state are switched for the duration of the form and put back afterwards.
    ''' </summary>
    Public Sub InsertNewCavity()
        Dim frmInsertCav As frmInsertCavity
        If Not IsInitialised Then
            Exit Sub
        End If
        If model.GetBlockingState = 0 Then
            ' Both toggles are read before being forced off. Only toggles that were on are
            ' switched back, so a preference that was already off stays off.
            ToggleInputDimnValueOnCreate = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
            ToggleShowSketch = swApp.GetUserPreferenceToggle(196)
            ' AutoSolveToggle flips the current state. It is called once before the form and once
            ' after, so the document returns to its original setting.
            model.AutoSolveToggle()
            swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)
            swApp.SetUserPreferenceToggle(196, False)

            frmInsertCav = New frmInsertCavity(swApp, model, LengthUnit)
            frmInsertCav.ShowForm()

            ' Restoration happens after ShowForm returns, so it depends on ShowForm not returning
            ' until the insert is finished.
            If ToggleInputDimnValueOnCreate = True Then
                swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, True)
            End If
            If ToggleShowSketch = True Then
                swApp.SetUserPreferenceToggle(196, True)
            End If
            model.AutoSolveToggle()

            frmInsertCav = Nothing

        Else
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Opens the alignment form. A supplied cavity is handed over as the first selection of the
    ''' pair after the form is shown.
    ''' </summary>
    Public Sub AlignCavities(Optional ByVal oCavity As SolidWorks.Interop.sldworks.Feature = Nothing)
        Dim frmAlignCavities As frmAllignCavity
        If Not IsInitialised Then
            Exit Sub
        End If

        If model.GetBlockingState = 0 Then
            frmAlignCavities = frmAllignCavity.GetInstance(swApp, model, LengthUnit)
            frmAlignCavities.ShowForm()
            If Not oCavity Is Nothing Then
                frmAlignCavities.ProcessFirstCavitySelection(oCavity)
            End If
            frmAlignCavities = Nothing
        Else
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Refused in virtual cavity mode. On Error Resume Next means later failures in the form calls
    ''' are silently skipped.
    ''' </summary>
    Public Sub ShowHideCavityID()
        If Not IsInitialised Then
            Exit Sub
        End If

        Dim frmShowID As frmShowID
        On Error Resume Next
        If classes.LayoutVariables.IsVirtualMode(swApp, model, False) Then
            MsgBox(resManager.GetString("ThisCommandDoesNotSupportVirtualCavityDesign"), MsgBoxStyle.OkOnly, "MDTools")
            Exit Sub
        End If

        ' SetResourceManager is reached through the variable before it holds an instance, so the
        ' call resolves against the form type.
        frmShowID.SetResourceManager(resManager)
        frmShowID = frmShowID.GetInstance(swApp, model, LengthUnit)
        frmShowID.ShowForm()
        frmShowID = Nothing
    End Sub
    ''' <summary>
    ''' Builds cavity data for the feature MOrificePlug last recorded as the angle hole, reading it
    ''' in meters with no model document. It does not check IsInitialised and returns the data
    ''' through the ByRef argument.
    ''' </summary>
    Public Sub GetCavityAngularHoleCavityData(ByRef oCavityData As classes.CavityData)
        ' Special case where output needs to be extracted from function direct.
        oCavityData = New classes.CavityData(swApp, MOrificePlug.AngleHoleFeature, Nothing, swLengthUnit_e.swMETER)
    End Sub
    ''' <summary>
    ''' Shows the footprint envelope form modally with the SolidWorks window as owner. Unlike most
    ''' commands, it does not test the document's blocking state.
    ''' </summary>
    Public Sub ShowHideFPEnvelope()
        If Not IsInitialised Then
            Exit Sub
        End If
        Dim frmFPEnvelope As frmDisplayFPEnvelope
        frmFPEnvelope.SetResourceManager(resManager)
        frmFPEnvelope = frmFPEnvelope.GetInstance(swApp, model, LengthUnit)
        frmFPEnvelope.ShowDialog(New SolidWorksWindow(swApp.Frame.GetHWnd))
        frmFPEnvelope = Nothing
    End Sub
    ''' <summary>
    ''' Shows the hide/unhide centre form modally. It checks IsInitialised but not the blocking
    ''' state.
    ''' </summary>
    Public Sub HideUnHideCavitiesCenter()
        If Not IsInitialised Then
            Exit Sub
        End If
        Dim frmHideOrUnHideCavitiesCenter As frmHideUnHideCavitiesCenter
        frmHideUnHideCavitiesCenter.SetResourceManager(resManager)
        frmHideOrUnHideCavitiesCenter = frmHideUnHideCavitiesCenter.GetInstance(swApp, model, LengthUnit)
        frmHideOrUnHideCavitiesCenter.ShowDialog(New SolidWorksWindow(swApp.Frame.GetHWnd))
        frmHideOrUnHideCavitiesCenter = Nothing
    End Sub
    ''' <summary>
    ''' Deletes the cavities in the working collection as one undo step named DeleteCavity,
    ''' optionally after a Yes/No confirmation. When no collection is passed, the previous
    ''' oCollection is reused and isWholeFootprint stays False regardless of
    ''' isCommandForWholeFootprint.
    ''' </summary>
    Public Sub deleteCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal isCommandForWholeFootprint As Boolean = False, Optional ByVal ShowWarning As Boolean = False)
        Dim isWholeFootprint As Boolean
        If Not IsInitialised Then
            Exit Sub
        End If
        ' From here on any runtime error is skipped, so a failure inside DeleteCollection cannot
        ' stop the feature tree and graphics from being switched back on below.
        On Error Resume Next
        If Not model.GetBlockingState = 0 Then
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        ' The footprint flag is taken from the argument only together with a new collection. A
        ' call with no collection always deletes cavity by cavity.
        If oCavityObjectCollection Is Nothing Then
        Else
            oCollection = oCavityObjectCollection
            isWholeFootprint = isCommandForWholeFootprint
        End If

        If oCollection Is Nothing Then
            Exit Sub
        End If

        Dim oWarning As String = String.Empty
        ' With one item and ShowWarning set, the prompt names the item. The component ID is used
        ' for a whole-footprint command, the display name otherwise, and the raw feature name when
        ' the cavity data cannot be read.
        If oCollection.Count = 1 Then
            If ShowWarning Then
                Dim oCavityData As New classes.CavityData(swApp, oCollection.Item(1), model, swLengthUnit_e.swMETER)
                If oCavityData.PrepareCavityForRead Then
                    If isCommandForWholeFootprint Then
                        oWarning = resManager.GetString("Delete") & " " & oCavityData.ComponentID & "?"
                    Else
                        oWarning = resManager.GetString("Delete") & " " & oCavityData.DisplayName & "?"
                    End If
                Else
                    oWarning = resManager.GetString("Delete") & " " & oCollection.Item(1).Name & "?"
                End If
                oCavityData = Nothing
            End If
        ElseIf oCollection.Count > 1 Then
            ' Two or more items get a generic prompt. An empty collection leaves oWarning empty,
            ' so no prompt appears and deletion proceeds.
            oWarning = resManager.GetString("DeleteSelectedCavities") & "?"
        End If

        ' The prompt is shown only when text was built and ShowWarning is True. Any answer other
        ' than Yes leaves the model untouched.
        If Not oWarning = String.Empty And ShowWarning Then
            If Not MsgBox(oWarning, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MDTools") = MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        ' Selection is cleared and the undo record opened before the tree and graphics are frozen.
        ' Everything DeleteCollection removes is then undone as one step.
        model.ClearSelection2(True)
        model.Extension.StartRecordingUndoObject()
        model.FeatureManager.EnableFeatureTree = False
        model.FeatureManager.EnableFeatureTreeWindow = False
        model.ActiveView.EnableGraphicsUpdate = False

        ' A False result only clears Err. Nothing is reported to the user, and the restore steps
        ' below run in every case.
        If oLayoutVariables.DeleteCollection(swApp, model, oCollection, isWholeFootprint, True) Then
        Else
            Err.Clear()
        End If

        ' Re-enabling the tree, tree window and graphics before EditRebuild3 lets the rebuild
        ' show, and the undo record is closed last.
        model.FeatureManager.EnableFeatureTree = True
        model.FeatureManager.EnableFeatureTreeWindow = True
        model.ActiveView.EnableGraphicsUpdate = True
        model.EditRebuild3()
        model.Extension.FinishRecordingUndoObject("DeleteCavity")
    End Sub

    ''' <summary>
    ''' Same delete flow as deleteCavity, with two additions. A single footprint parent chosen
    ''' without the whole-footprint flag triggers a whole-footprint prompt and deletion. The general
    ''' path holds browser updates during deletion and then refreshes the browser.
    ''' </summary>
    Public Sub deleteCavityFromFlyout(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal isCommandForWholeFootprint As Boolean = False, Optional ByVal ShowWarning As Boolean = False)
        Dim isWholeFootprint As Boolean
        If Not IsInitialised Then
            Exit Sub
        End If
        On Error Resume Next
        If Not model.GetBlockingState = 0 Then
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        If oCavityObjectCollection Is Nothing Then
        Else
            oCollection = oCavityObjectCollection
            isWholeFootprint = isCommandForWholeFootprint
        End If

        If oCollection Is Nothing Then
            Exit Sub
        End If

        Dim oWarning As String = String.Empty
        If oCollection.Count = 1 Then
            If ShowWarning Then
                Dim oCavityData As New classes.CavityData(swApp, oCollection.Item(1), model, swLengthUnit_e.swMETER)
                If oCavityData.PrepareCavityForRead Then
                    If isCommandForWholeFootprint Then
                        oWarning = resManager.GetString("Delete") & " " & oCavityData.ComponentID & "?"
                    Else
                        ' A cavity whose FootPrintID equals its own CavityID is the footprint's
                        ' parent. Deleting it alone is not offered; the whole footprint is deleted
                        ' instead.
                        If oCavityData.IsFootPrint And oCavityData.FootPrintID = oCavityData.CavityID Then
                            oWarning = resManager.GetString("DoYouWantToDeleteTheWholeFootprint") & " " & oCavityData.ComponentID & "?"

                            ' ShowWarning is already True on this path, so the test reduces to
                            ' whether the user answers Yes.
                            If Not oWarning = String.Empty And ShowWarning Then
                                If Not MsgBox(oWarning, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MDTools") = MsgBoxResult.Yes Then
                                    Exit Sub
                                End If
                            End If
                            ' This path deletes with the whole-footprint flag forced to True and
                            ' exits without touching the browser, so the browser is not refreshed
                            ' here.
                            model.ClearSelection2(True)
                            model.Extension.StartRecordingUndoObject()
                            model.FeatureManager.EnableFeatureTree = False
                            model.FeatureManager.EnableFeatureTreeWindow = False
                            model.ActiveView.EnableGraphicsUpdate = False

                            If oLayoutVariables.DeleteCollection(swApp, model, oCollection, True, True) Then
                            Else
                                Err.Clear()
                            End If

                            model.FeatureManager.EnableFeatureTree = True
                            model.FeatureManager.EnableFeatureTreeWindow = True
                            model.ActiveView.EnableGraphicsUpdate = True
                            model.EditRebuild3()
                            model.Extension.FinishRecordingUndoObject("DeleteCavity")
                            Exit Sub
                        Else
                            oWarning = resManager.GetString("Delete") & " " & oCavityData.DisplayName & "?"
                        End If
                    End If

                Else
                    oWarning = resManager.GetString("Delete") & " " & oCollection.Item(1).Name & "?"
                End If
                oCavityData = Nothing
            End If
        ElseIf oCollection.Count > 1 Then
            oWarning = resManager.GetString("DeleteSelectedCavities") & "?"
        End If

        If Not oWarning = String.Empty And ShowWarning Then
            If Not MsgBox(oWarning, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MDTools") = MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        ' With differUpdate set, the browser is asked to hold its updates while the feature tree
        ' changes during deletion.
        If Not objMDToolsBrowser Is Nothing Then
            objMDToolsBrowser.differUpdate = True
        End If

        model.ClearSelection2(True)
        model.Extension.StartRecordingUndoObject()
        model.FeatureManager.EnableFeatureTree = False
        model.FeatureManager.EnableFeatureTreeWindow = False
        model.ActiveView.EnableGraphicsUpdate = False

        If oLayoutVariables.DeleteCollection(swApp, model, oCollection, isWholeFootprint, True) Then
        Else
            Err.Clear()
        End If

        model.FeatureManager.EnableFeatureTree = True
        model.FeatureManager.EnableFeatureTreeWindow = True
        model.ActiveView.EnableGraphicsUpdate = True
        model.EditRebuild3()
        model.Extension.FinishRecordingUndoObject("DeleteCavity")

        ' The hold is released before UpdateBrowser, so the refresh runs once against the final
        ' state of the tree.
        If Not objMDToolsBrowser Is Nothing Then
            objMDToolsBrowser.differUpdate = False
        End If

        If Not objMDToolsBrowser Is Nothing Then
            objMDToolsBrowser.UpdateBrowser()
        End If
    End Sub

    ''' <summary>
    ''' Toggles suppression for each item in the working collection as one undo record. Each item
    ''' gets its own freeze, toggle, rebuild and selection clear, so a failure on one item does not
    ''' leave the tree or graphics disabled.
    ''' </summary>
    Public Sub SuppressUnsuppressCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal isCommandForWholeFootprint As Boolean = False)
        Dim isWholeFootprint As Boolean
        If Not IsInitialised Then
            Exit Sub
        End If
        On Error Resume Next
        If Not model.GetBlockingState = 0 Then
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        ' As in deleteCavity, the whole-footprint flag follows the argument only when a new
        ' collection is supplied. A reused collection is toggled cavity by cavity.
        If oCavityObjectCollection Is Nothing Then
        Else
            oCollection = oCavityObjectCollection
            isWholeFootprint = isCommandForWholeFootprint
        End If

        If oCollection Is Nothing Then
            Exit Sub
        End If

        model.Extension.StartRecordingUndoObject()
        Dim i As Int16
        ' Collection indexes start at 1. The tree and graphics are disabled again at the start of
        ' each pass because the previous pass re-enabled them before its rebuild.
        For i = 1 To oCollection.Count Step 1
            model.FeatureManager.EnableFeatureTree = False
            model.FeatureManager.EnableFeatureTreeWindow = False
            model.ActiveView.EnableGraphicsUpdate = False

            If oLayoutVariables.SuppressUnSuppressCavityOrFP(swApp, oCollection.Item(i), isWholeFootprint) Then
            Else
                Err.Clear()
            End If

            model.FeatureManager.EnableFeatureTree = True
            model.FeatureManager.EnableFeatureTreeWindow = True
            model.ActiveView.EnableGraphicsUpdate = True
            model.EditRebuild3()
            model.ClearSelection2(True)
        Next i
        ' The undo record opened before the loop is closed only after every item has been
        ' processed, so one undo reverses the whole batch.
        model.Extension.FinishRecordingUndoObject("SuppressUnsuppressCavity")
    End Sub
    ''' <summary>
    ''' PDB Class calls it
    ''' </summary>
    ''' <param name="oCavityObjectCollection">CavityObject PDB Class</param>
    ''' <param name="strFPAngle"> Null, it needs to always pop-up the form </param>
    ''' <remarks></remarks>
    Public Sub RotateFootprint(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal strFPAngle As String = "")
        ' Rotates each footprint in the working collection as one undo record. With no angle
        ' given, the rotation is 90; a non-blank strFPAngle replaces it.
        If Not IsInitialised Then
            Exit Sub
        End If

        ' Default rotation handed to RotateFootprintByAngle when the caller supplies no angle
        ' text.
        Dim strAngleEntry As String = "90"
        Dim oSelectedPoint As SolidWorks.Interop.sldworks.MathPoint
        If model.GetBlockingState <> 0 Then
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        Dim oSelection As New TeltaTo980.Utility(swApp, model, LengthUnit)
        ' With no collection passed, the previous working collection is reused at 90. With a
        ' collection and blank angle, that collection is rotated by 90. With both, the given angle
        ' is used.
        If oCavityObjectCollection Is Nothing Then
        Else
            If strFPAngle.Trim = "" Then
                oCollection = oSelection.SelectObject(TeltaTo980.Utility.SelectionObject.Cavities, oSelectedPoint, False, False, False, strAngleEntry, 4, Nothing, Nothing)
                oCollection = Nothing : oCollection = New Collection
                oCollection = oCavityObjectCollection
            Else
                oCollection = oCavityObjectCollection
                strAngleEntry = strFPAngle
            End If
        End If
        oSelection = Nothing
        oSelectedPoint = Nothing

        ' oCollection can be Nothing here only if an earlier assignment left it so, because it
        ' starts as an empty Collection.
        If oCollection Is Nothing Then
            Exit Sub
        End If

        ' All rotations run with the tree and graphics frozen. There is one rebuild after the loop
        ' rather than one per footprint.
        model.Extension.StartRecordingUndoObject()
        model.FeatureManager.EnableFeatureTree = False
        model.FeatureManager.EnableFeatureTreeWindow = False
        model.ActiveView.EnableGraphicsUpdate = False
        Dim i As Int16
        Dim oObj As Object
        ' Items are passed as plain Objects, so RotateFootprintByAngle decides what each item must
        ' be.
        For i = 1 To oCollection.Count Step 1
            oObj = oCollection(i)
            Call RotateFootprintByAngle(swApp, model, oObj, strAngleEntry)
            oObj = Nothing
        Next i
        model.EditRebuild3()
        model.ClearSelection2(True)
        model.FeatureManager.EnableFeatureTree = True
        model.FeatureManager.EnableFeatureTreeWindow = True
        model.ActiveView.EnableGraphicsUpdate = True
        model.Extension.FinishRecordingUndoObject("RotateFootprint")

    End Sub
    ''' <summary>
    ''' XML Class calls it
    ''' </summary>
    ''' <param name="oCavityObjectCollection"> CavityObject XML Class </param>
    ''' <param name="strFPAngle"> Footprint Angle </param>
    ''' <remarks></remarks>
    Public Sub RotateFootprintForXML(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal strFPAngle As String = "")
        ' Rotates for the XML caller without freezing the tree or graphics and without a rebuild.
        ' On Error Resume Next is set before the IsInitialised test, so errors in the loop are
        ' skipped.
        On Error Resume Next
        If Not IsInitialised Then
            Exit Sub
        End If
        ' Unlike RotateFootprint, the default here is empty text. A collection passed with no
        ' angle therefore reaches RotateFootprintByAngle with an empty angle string.
        Dim strAngleEntry As String = ""

        If Not model.GetBlockingState = 0 Then
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        If oCavityObjectCollection Is Nothing Then
        Else
            If strFPAngle = "" Then
                oCollection = Nothing : oCollection = New Collection
                oCollection = oCavityObjectCollection
            Else
                oCollection = oCavityObjectCollection
                strAngleEntry = strFPAngle
            End If
        End If

        If oCollection Is Nothing Then
            Exit Sub
        End If
        ' The undo record spans only the loop; no EditRebuild3 follows, so the display depends on
        ' what RotateFootprintByAngle does itself.
        model.Extension.StartRecordingUndoObject()

        Dim i As Int16
        Dim oObj As Object
        For i = 1 To oCollection.Count Step 1
            oObj = oCollection(i)
            Call RotateFootprintByAngle(swApp, model, oObj, strAngleEntry)
            oObj = Nothing
        Next i
        model.Extension.FinishRecordingUndoObject("RotateFootprint")

    End Sub
    ''' <summary>
    ''' Opens the mounting-hole form with no blocking-state test; nothing is shown when GetInstance
    ''' returns Nothing.
    ''' </summary>
    Public Sub InsertMountingHoles()
        If Not IsInitialised Then
            Exit Sub
        End If
        Dim frmInsertMH As frmInsetMHnew
        frmInsertMH.SetResourceManager(resManager)
        frmInsertMH = frmInsertMH.GetInstance(swApp, model, LengthUnit)
        If frmInsertMH Is Nothing Then
            Exit Sub
        End If
        frmInsertMH.DisplayForm()
        frmInsertMH = Nothing
    End Sub
    ''' <summary>
    ''' Inserts mounting holes for the given cavity.
    ''' </summary>
    ''' <param name="oCavity"></param>
    ''' <param name="nHoles"></param>
    ''' <param name="IsThrough"></param>
    ''' <param name="PopulateDataFromLibrary"></param>
    ''' <param name="Dist"></param>
    Public Sub InsertMountingHolesHyDrawInterface(ByVal oCavity As VESTManifold980.Cavity, ByVal nHoles As Integer, ByVal IsThrough As Boolean, _
                                                  ByVal PopulateDataFromLibrary As Boolean, ByVal Dist As Double)
        ' Opens the mounting-hole form already filled for a given cavity. The fields are set after
        ' GetInstance and before DisplayForm so the form shows these values.
        If Not IsInitialised Then
            Exit Sub
        End If
        Dim frmInsertMH As frmInsetMHnew

        frmInsertMH.SetResourceManager(resManager)
        frmInsertMH = frmInsertMH.GetInstance(swApp, model, LengthUnit)
        If frmInsertMH Is Nothing Then
            frmInsertMH = Nothing
            Exit Sub
        End If
        ' Dist is written into the distance text box through VB's implicit Double-to-String
        ' conversion, so its text follows the current culture's number format.
        frmInsertMH.oMHoleCavity = oCavity
        frmInsertMH.NumberofMH = nHoles
        frmInsertMH.chkThrough.Checked = IsThrough
        frmInsertMH.PopulateDataFromLibrary = PopulateDataFromLibrary
        frmInsertMH.txtDist.Text = Dist
        frmInsertMH.DisplayForm()
        frmInsertMH = Nothing
    End Sub
    ''' <summary>
    ''' Moves the last item of the working collection. A Face2 opens the move form for that face; a
    ''' feature opens it for the feature unless that feature is suppressed in the active
    ''' configuration.
    ''' </summary>
    Public Sub MoveCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If Not IsInitialised Then
            Exit Sub
        End If
        If model.GetBlockingState = 0 Then
            ' With errors skipped, an empty collection makes oCollection(0) fail. oCurrentObj then
            ' stays Nothing and the method ends without showing anything.
            On Error Resume Next
            If oCavityObjectCollection Is Nothing Then
            Else
                oCollection = oCavityObjectCollection
            End If
            ' Only the item at index Count, the last one added, is moved; earlier items are
            ' ignored.
            Dim oCurrentObj As Object
            If Not oCollection Is Nothing Then
                oCurrentObj = oCollection(oCollection.Count)
            Else
                oCurrentObj = Nothing
            End If
            If Not oCurrentObj Is Nothing Then
                Dim oMoveCavity As frmMove
                ' The form is created hidden and shown through ShowForm, which controls how it is
                ' displayed.
                If TypeOf oCollection(oCollection.Count) Is Face2 Then
                    oMoveCavity = New frmMove(swApp, model, CType(oCollection(oCollection.Count), Face2), LengthUnit)
                    oMoveCavity.Visible = False
                    oMoveCavity.ShowForm()
                    oMoveCavity = Nothing
                Else
                    ' IsSuppressed2 is queried with all configuration names. Only the last entry
                    ' of the returned array is compared with the text True, and on a match the
                    ' move is refused.
                    Dim oStatus As Object = oCurrentObj.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, model.GetConfigurationNames())
                    If oStatus(UBound(oStatus)) = "True" Then
                        MsgBox(resManager.GetString("CannotMoveASuppressedCavity"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If
                    oMoveCavity = New frmMove(swApp, model, CType(oCollection(oCollection.Count), Feature), LengthUnit)
                    oCurrentObj = Nothing
                    oMoveCavity.Visible = False
                    oMoveCavity.ShowForm()
                    oMoveCavity = Nothing
                End If

            End If
        Else
            MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Drops this instance's references to the working collection, the application, the document
    ''' and the layout helper.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        oCollection = Nothing
        swApp = Nothing
        model = Nothing
        oLayoutVariables = Nothing
    End Sub

    ''' <summary>
    ''' Inserts an angled connection hole by handing face, point, drill sizes, angles and port names
    ''' straight to CavityByRevolution, with no blocking-state test.
    ''' </summary>
    Public Sub InsertCavityAngularHoleConnection(ByRef FaceObj As SolidWorks.Interop.sldworks.Face2, ByRef oPoint As SolidWorks.Interop.sldworks.MathPoint, ByVal drillDia As Double, ByVal drillDepth As Double, _
                                                 ByVal drillAngle As Double, ByVal AlphaAngle As Double, ByVal BetaAngle As Double, ByVal strFootPrintName As String, ByVal Port1Name As String, ByVal Port1NetName As String)
        If Not IsInitialised Then
            Exit Sub
        End If
        Dim oCav As New CavityByRevolution(swApp, model, LengthUnit)
        oCav.InsertAngularConnectionHole(FaceObj, oPoint, drillDia, drillDepth, drillAngle, AlphaAngle, BetaAngle, strFootPrintName, Port1Name, Port1NetName)
    End Sub
    ''' <summary>
    ''' Returns the ManifoldData string parameter of the attribute feature VESTSchematicData. It
    ''' returns empty text when the feature is missing or when any step throws, for example when the
    ''' parameter is absent.
    ''' </summary>
    Private Function GetStoredManifoldData() As String
        Try
            If model.FeatureByName("VESTSchematicData") Is Nothing Then
                Return String.Empty
            End If
            Dim swSchematicData As SolidWorks.Interop.sldworks.Attribute
            swSchematicData = model.FeatureByName("VESTSchematicData").GetSpecificFeature2
            Dim NManifoldData As SolidWorks.Interop.sldworks.Parameter
            NManifoldData = swSchematicData.GetParameter("ManifoldData")
            Return NManifoldData.GetStringValue
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Creates Cavity from Schematic.
    ''' Need to Activate the Document before calling this method.
    ''' </summary>
    ''' <param name="oCavity"></param>
    ''' <param name="success"></param>
    ''' <param name="UseLibraryData"></param>
    ''' <param name="AttachedStampingText"></param>
    ''' <remarks></remarks>
    Public Sub InsertCavityfromSchematic(ByVal oCavity() As VESTManifold980.Cavity, ByRef success As Boolean, ByVal UseLibraryData As Boolean, _
                                         Optional ByVal AttachedStampingText As VESTManifold980.EmbossText = Nothing, _
                                         Optional ByVal CreateOutline As Boolean = False, _
                                         Optional ByVal FlushXDrill As Boolean = False)
        ' success is cleared first, so every early exit or caught exception reports False. Only
        ' the insert form or orifice form can set it to True through the ByRef argument.
        Try
            success = False
            If Not IsInitialised Then
                Exit Sub
            End If

            ' Only the first cavity's component ID is checked; an existing ID stops the insert
            ' with a message.
            If CheckDuplicateCompID(swApp, oCavity(0).ComponentID) Then
                MsgBox(resManager.GetString("ComponentIdAlreadyExists") + resManager.GetString("PleaseEnterADifferentComponentId"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                Exit Sub
            End If

            Dim UnitOfMeasurementString As String
            ' Any unit other than millimetres is passed to the library lookup as Inch.
            If LengthUnit = swLengthUnit_e.swMM Then
                UnitOfMeasurementString = "MM"
            Else
                UnitOfMeasurementString = "Inch"
            End If
            Dim CavityName As String
            CavityName = oCavity(0).CavityName
            frmMultipleLib.SetResourceManager(resManager)
            Dim LibraryName As String
            Dim frmMLib As New frmMultipleLib
            frmMLib.sA = swApp
            LibraryName = oCavity(0).LibraryName
            ' An empty library name is resolved through the multiple-library form only when
            ' library data is requested. When UseLibraryData is False, an empty name is accepted
            ' as is.
            If LibraryName.Trim = String.Empty And UseLibraryData = True Then
                LibraryName = frmMLib.GetLibName(oCavity(0).ComponentID, CavityName, UnitOfMeasurementString, oCavity(0).IsFootPrint)
            End If
            ' If library data was requested and no library could be found, nothing is inserted and
            ' success stays False.
            If LibraryName = String.Empty And UseLibraryData = True Then

            Else
                Try
                    If Not AttachedStampingText Is Nothing Then
                        ' A stamping text height that is not positive gets a default of 5 in
                        ' millimetres or 0.2 otherwise. Any conversion error is swallowed and the
                        ' height is left unchanged.
                        If CommonFunctions.CDouble(AttachedStampingText.TextHeight) <= 0 Then
                            If LengthUnit = swLengthUnit_e.swMM Then
                                AttachedStampingText.TextHeight = 5
                            Else
                                AttachedStampingText.TextHeight = 0.2
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try


                ' A single-port orifice cavity goes to the orifice form. Every other case goes to
                ' frmInsertCavity. In both, the whole cavity array and the success flag are passed
                ' on.
                If oCavity(0).IsOrifice And oCavity(0).NumberOfPorts = 1 Then
                    Dim frmSelectOrificeCavity As frmSelectOrificeCavity
                    frmSelectOrificeCavity = frmSelectOrificeCavity.GetInstance(swApp, model, LengthUnit)
                    If Not frmSelectOrificeCavity Is Nothing Then
                        frmSelectOrificeCavity.PopulateOrificeValue(CavityName, LibraryName, oCavity, success, UseLibraryData, AttachedStampingText)
                        frmSelectOrificeCavity.ShowForm()
                    End If
                    frmSelectOrificeCavity = Nothing
                Else
                    Dim frmCav As New frmInsertCavity(swApp, model, LengthUnit)
                    frmCav.InsertCavityforSchmInt(CavityName, LibraryName, oCavity, success, UseLibraryData, AttachedStampingText, FlushXDrill)
                    frmCav = Nothing
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new envelope form for the given document and lets it set assembly envelope
    ''' visibility. It does not test IsInitialised and relies on swApp and LengthUnit set by the
    ''' constructor.
    ''' </summary>
    Public Sub ManageAssyEnvelopeVisibility(ByVal ObjModelDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal ShowEnevelope As Boolean)
        frmDisplayFPEnvelope.SetResourceManager(resManager)
        Dim ObjFrmEnevelope As New frmDisplayFPEnvelope(swApp, ObjModelDoc, LengthUnit)
        ObjFrmEnevelope.ManageAssyEnvelop(ObjModelDoc, ShowEnevelope)
        ObjFrmEnevelope = Nothing
    End Sub

    ''' <summary>
    ''' Same as ManageAssyEnvelopeVisibility but for footprint envelopes; the form is created only
    ''' to call ManageFootprintEnvelop.
    ''' </summary>
    Public Sub ManageFPEnvelopeVisibility(ByVal ObjModelDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal ShowEnevelope As Boolean)
        frmDisplayFPEnvelope.SetResourceManager(resManager)
        Dim ObjFrmEnevelope As New frmDisplayFPEnvelope(swApp, ObjModelDoc, LengthUnit)
        ObjFrmEnevelope.ManageFootprintEnvelop(ObjModelDoc, ShowEnevelope)
        ObjFrmEnevelope = Nothing
    End Sub


#Region "Schematic Module Code"
    ' The Methods has been taken from Schematic
    ' Any Change required here must require Change from Schematic.

    Public Sub ReCreateChildFpCavityToRev(ByVal swApp As SldWorks, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oCavityData As Object, _
                                                     ByVal oLengthUnit As swLengthUnit_e, Optional ByVal oParentFeat As Feature = Nothing, Optional ByVal IsFailedFeature As Boolean = False)

        ' Rebuilds one footprint cavity. It collects the cavity's undercuts, O-rings, slots and
        ' emboss text, records its face and centre, and deletes the feature. It then recreates it
        ' as a parent or child inclined cavity and copies the saved attachments onto the new
        ' feature found by name.
        Dim oSelectionFace As SolidWorks.Interop.sldworks.Face = Nothing
        Dim oSelectionPoint As SolidWorks.Interop.sldworks.MathPoint = Nothing
        Dim objBlankColl As New Collection
        Dim oORingGroovecoll As New Collection
        Dim oSlotSketchColl As New Collection
        Dim ParentCavColl As New Collection
        Dim EmbossTextColl As New Collection
        Dim oUnderCutObjColl As New Collection
        Dim Collactual As New Collection
        Dim NewFeatureColl As New Collection
        Dim orificeCoil As New Collection
        Dim oParentcavityData As classes.CavityData = Nothing
        Dim oCavity As New CavityByRevolution(swApp, oPartDoc, oLengthUnit)
        Dim oStructure As VESTCavityStructure980.CCavityStructure = Nothing
        Dim Attname As String = Nothing
        Dim strComponentID As String = oCavityData.ComponentID

        Dim oLayoutVariables As New classes.LayoutVariables(swApp, oPartDoc)
        Dim oSketchFeature As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim obj As classes.CavityData
        Dim envelopStr As String = Nothing
        Dim oSelectionSketch, sketchFP As SolidWorks.Interop.sldworks.Sketch
        Dim oVarient As Object
        Dim oCavityIDColl As New Collection
        Dim oCavityData2 As classes.CavityData
        Dim oInsertPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim oData As classes.CavityData
        Dim oSlotData As classes.CavityData

        ' A cavity whose CavityID equals its FootPrintID is the footprint parent itself.
        ' Otherwise, when no parent feature is supplied, the parent is looked up and accepted only
        ' if its own IDs match the same way.
        If oCavityData.CavityID = oCavityData.FootPrintID Then
            oParentcavityData = oCavityData
        Else
            If oParentFeat Is Nothing Then
                If oCavityData.GetFootPrintParentCavity(oParentFeat) Then
                    Dim oFPParentData As New classes.CavityData(swApp, oParentFeat, Nothing, swLengthUnit_e.swMETER)
                    If oFPParentData.PrepareCavityForRead Then
                        If oFPParentData.FootPrintID = oFPParentData.CavityID Then
                            oParentcavityData = oFPParentData
                        End If
                    End If
                End If

            End If
        End If
        ' Attachments are read before anything is deleted, because they are taken from the
        ' existing feature and reapplied to the recreated one.
        objBlankColl = oCavityData.GetAllUnderCutsAttachedToCavity
        oORingGroovecoll = oCavityData.GetAllORingGroovesAttachedToCavity
        oSlotSketchColl = oCavityData.GetAllSlotSketchesAttachedToCavity
        oCavity.ReadEmbossText(swApp, EmbossTextColl, oCavityData, oPartDoc)
        oCavityData.GetCavityFace2(oSelectionFace)
        oCavityData.CavityCenterModelCord(oSelectionPoint)

        ' Without the cavity's face or centre point there is nothing to place the new cavity on,
        ' so the method stops before changing the document.
        If oSelectionFace Is Nothing Or oSelectionPoint Is Nothing Then
            Exit Sub
        End If
        Dim oUnderCutFeature As VESTManifold980.CUnderCut
        ' Only active undercuts are kept. Each records the old cavity ID in Free9 and its alpha
        ' angle as Rotation, so they can be matched and oriented when copied back.
        For Each oUCFeature As SolidWorks.Interop.sldworks.Feature In objBlankColl
            oData = New classes.CavityData(swApp, oUCFeature, oPartDoc, LengthUnit)
            oUnderCutFeature = New VESTManifold980.CUnderCut
            oData.PopulateCavityObject(oUnderCutFeature)
            If oData.IsActiveCavity Then
                oUnderCutFeature.Free9 = oData.CavityID
                oUnderCutFeature.Rotation = oData.AngleAlpha
                oUnderCutObjColl.Add(oUnderCutFeature)
            End If
        Next

        ' O-rings are copied without an active check, keeping whether each is built in.
        For Each oObj As classes.CavityData In oORingGroovecoll
            Dim oORing As New VESTManifold980.CORing
            oObj.PopulateCavityObject(oORing)
            oORing.IsBuiltInOR = oObj.IsBulitInOR
            Collactual.Add(oORing)
        Next

        Dim oSlotFeature As VESTManifold980.CSlot

        ' Active slots are kept with the old ID in Free9 and alpha as rotation. Their centre point
        ' is shifted against the footprint parent and the selection point before the feature is
        ' deleted.
        For Each oSlotSketch As SolidWorks.Interop.sldworks.Feature In oSlotSketchColl
            oSlotData = New classes.CavityData(swApp, oSlotSketch, oPartDoc, LengthUnit)
            oSlotFeature = New VESTManifold980.CSlot
            oSlotData.PopulateCavityObject(oSlotFeature)
            If oSlotData.IsActiveCavity Then
                oSlotFeature.Free9 = oSlotData.CavityID
                oSlotFeature.Rotation = CDbl(oSlotData.AngleAlpha)
                oCavity.ChangeSlotCPAccordingToOffset(oParentcavityData, oSlotFeature, oSelectionPoint)
                NewFeatureColl.Add(oSlotFeature)
            End If
        Next

        ' oStructure is still Nothing here, so a structure is always built from the cavity data.
        ' It carries footprint ID, envelope angle, face location and machining ID into the
        ' recreation.
        If oStructure Is Nothing Then
            oStructure = New VESTCavityStructure980.CCavityStructure
            CopyDataInStructureFromCavity(oCavityData, oStructure, True, False)
            oStructure.FootPrintID = oCavityData.FootPrintID
            oStructure.FPEnvelopeAngle = CStr(oCavityData.GetFootprintRotationAngle)
            oStructure.FaceLocation = oCavityData.FaceLocation
            oStructure.CavityIDMachining = oCavityData.CavityIDMachining
        End If

        ' SetAddToDB(True) and SetDisplayWhenAdded(False) make new sketch entities go straight
        ' into the database without display. Together with the frozen tree and graphics, this
        ' keeps the many sketch edits below fast; all of it is undone at the end.
        oCavity.oModelView.SuppressWaitCursorDuringRedraw = False
        oPartDoc.SetAddToDB(True)
        oPartDoc.SetDisplayWhenAdded(False)
        oPartDoc.FeatureManager.EnableFeatureTree = False
        oPartDoc.FeatureManager.EnableFeatureTreeWindow = False
        oCavity.oModelView.EnableGraphicsUpdate = False
        oCavityIDColl.Add(oCavityData.CavityID, "k-" & oCavityData.PortApplicationName)
        ' Parent branch: the footprint's own cavity is recreated together with its selection
        ' sketch and envelope. The else branch recreates a child cavity of a footprint.
        If oCavityData.IsFootPrint And oCavityData.CavityID = oCavityData.FootPrintID Then

            Dim oCav As Collection = Nothing

            oCavityData.GetAllCavitiesOfFootprint(oCav)
            If Not oCav Is Nothing AndAlso oCav.Count <> 0 Then
                ' The envelope dimensions are taken from the first BHGroup feature whose port
                ' application name is BH1, compared without case; without one, envelopStr stays
                ' Nothing and no envelope sketch is made.
                For Each cav As SolidWorks.Interop.sldworks.Feature In oCav
                    If cav.Name.Contains("BHGroup") Then
                        obj = New classes.CavityData(swApp, cav, Nothing, swLengthUnit_e.swMETER)
                        If obj.PrepareCavityForRead Then
                            If obj.PortApplicationName.ToUpperInvariant = "BH1".ToUpperInvariant Then
                                envelopStr = obj.EnvelopDimensions
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            If oCavityData.GetFootPrintSelectionSketch(sketchFP) Then
                oSelectionSketch = sketchFP
            End If
            ' Before deletion, the face is wrapped with GetSafeEntity so a usable reference
            ' survives the rebuild. The variable is switched to that reference only when the
            ' delete reports success.
            swApp.ActiveDoc.EditRebuild()
            Dim oEntity As SolidWorks.Interop.sldworks.Entity = oSelectionFace
            oEntity = oEntity.GetSafeEntity
            If oLayoutVariables.DeleteCavity(swApp, swApp.ActiveDoc, oCavityData.swFeature, True, True, oCavityData, True) Then
                oSelectionFace = oEntity
            End If

            '#------------------------------------------ FootPrint Cavity Creation -----------------------------------------------#
            Attname = "Att" & strComponentID & "-" & oStructure.PortApplicationName

            ' The Boolean result is not acted on. The feature lookup below decides whether
            ' attachments can be copied.
            If CreateParentInclinedCavityFromStructureDataHole(swApp, oPartDoc, oLengthUnit, oSelectionFace, oSelectionPoint, oStructure, strComponentID, Attname, oSelectionSketch, envelopStr, oSketchFeature, oInsertPoint, IsFailedFeature) Then

            Else

            End If

            ' The cavity library and add-on databases are opened only for the O-ring and undercut
            ' checks. Finally closes both connections even when an insert throws.
            Dim objLayoutvariables As New classes.LayoutVariables(Nothing, Nothing)
            Dim oDefaultCavLibraryDB As CavityLibrary = Nothing
            Dim oCavityAddOn As CavityAddOns = Nothing
            Try
                oDefaultCavLibraryDB = New CavityLibrary(objLayoutvariables.LibraryPath, objLayoutvariables.GetDatabaseUnit(swApp, Nothing, True))
                oCavityAddOn = New CavityAddOns(objLayoutvariables.LibraryPath, objLayoutvariables.GetDatabaseUnit(swApp, Nothing, True))

                oCavity.CheckAndInsertORingForCavityStructure(oStructure, oSketchFeature, oDefaultCavLibraryDB, oCavityAddOn)
                oCavity.CheckAndInsertUnderCutForCavity(oStructure, oSketchFeature, oDefaultCavLibraryDB, oCavityAddOn)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            Finally
                If Not oDefaultCavLibraryDB Is Nothing Then
                    oDefaultCavLibraryDB.CloseConn()
                End If
                oDefaultCavLibraryDB = Nothing
                If Not oCavityAddOn Is Nothing Then
                    oCavityAddOn.CloseConn()
                End If
                oCavityAddOn = Nothing
            End Try

            ' The new feature is found by name, trying component ID plus port application name
            ' (footprints only), then component ID plus cavity type, then the bare component ID.
            If oStructure.IsFootPrint Then
                oVarient = oPartDoc.FeatureByName(strComponentID & "-" & oStructure.PortApplicationName)
            End If
            If oVarient Is Nothing Then
                oVarient = oPartDoc.FeatureByName(strComponentID & "-" & oStructure.CavityType)
            End If
            If oVarient Is Nothing Then
                oVarient = oPartDoc.FeatureByName(strComponentID)
            End If
            If Not oVarient Is Nothing Then
                oCavityData2 = New classes.CavityData(swApp, oVarient, Nothing, swLengthUnit_e.swMETER)
            End If
            ' Attachments are copied only when the recreated feature was found and its data reads.
            ' Undercuts, O-rings and slots share one error handler and orifice plugs have another,
            ' so a failure in one group still lets the other run.
            If Not oCavityData2 Is Nothing AndAlso oCavityData2.PrepareCavityForRead Then
                Try
                    oCavity.CopyUCOringIfExistsForCavity(oCavityData2.CavityID, oCavityData2, oUnderCutObjColl, Collactual, False, True)
                    oCavity.CopySlotIfExistsForCavity(oCavityData2.CavityID, oCavityData2, NewFeatureColl, True, oSelectionPoint)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                Try
                    oCavity.CopyOrificePlugWithCavity(oCavityData2.CavityID, oCavityData2, orificeCoil, EmbossTextColl)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try
            End If

        Else

            ' Child branch: the face is preserved the same way before DeleteCavityOrFootPrint
            ' removes the child on its own.
            Dim oEntity As SolidWorks.Interop.sldworks.Entity = oSelectionFace
            oEntity = oEntity.GetSafeEntity
            If oLayoutVariables.DeleteCavityOrFootPrint(swApp, oPartDoc, oCavityData.swFeature, False, True, True) Then
                oSelectionFace = oEntity
            End If
            ' The shared failed-feature flag is raised only around the child creation call, which
            ' reads it to decide whether to rebuild even when AngleBeta is not positive. It is
            ' lowered straight afterwards.
            mdlCutOrCopyAndPasteCavity.IsFeatureFailedCutOrCopy = IsFailedFeature
            Attname = "Att" & strComponentID & "-" & oStructure.PortApplicationName
            If CreateChildInclinedCavityFromStructureDataHole(swApp, oPartDoc, oLengthUnit, oSelectionFace, oSelectionPoint, oStructure, strComponentID, Attname, oParentcavityData, oSketchFeature, oInsertPoint) Then

            End If

            mdlCutOrCopyAndPasteCavity.IsFeatureFailedCutOrCopy = False

            Dim objLayoutvariables As New classes.LayoutVariables(Nothing, Nothing)
            Dim oDefaultCavLibraryDB As VESTDatabaseutility980.CavityLibrary = Nothing
            Dim oCavityAddOn As CavityAddOns = Nothing
            Try
                oDefaultCavLibraryDB = New VESTDatabaseutility980.CavityLibrary(objLayoutvariables.LibraryPath, objLayoutvariables.GetDatabaseUnit(swApp, Nothing, True))
                oCavityAddOn = New CavityAddOns(objLayoutvariables.LibraryPath, objLayoutvariables.GetDatabaseUnit(swApp, Nothing, True))

                oCavity.CheckAndInsertORingForCavityStructure(oStructure, oSketchFeature, oDefaultCavLibraryDB, oCavityAddOn)
                oCavity.CheckAndInsertUnderCutForCavity(oStructure, oSketchFeature, oDefaultCavLibraryDB, oCavityAddOn)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            Finally
                If Not oDefaultCavLibraryDB Is Nothing Then
                    oDefaultCavLibraryDB.CloseConn()
                End If
                oDefaultCavLibraryDB = Nothing
                If Not oCavityAddOn Is Nothing Then
                    oCavityAddOn.CloseConn()
                End If
                oCavityAddOn = Nothing
            End Try

            If oStructure.IsFootPrint Then
                oVarient = oPartDoc.FeatureByName(strComponentID & "-" & oStructure.PortApplicationName)
            End If
            If oVarient Is Nothing Then
                oVarient = oPartDoc.FeatureByName(strComponentID & "-" & oStructure.CavityType)
            End If
            If oVarient Is Nothing Then
                oVarient = oPartDoc.FeatureByName(strComponentID)
            End If
            If Not oVarient Is Nothing Then
                oCavityData2 = New classes.CavityData(swApp, oVarient, Nothing, swLengthUnit_e.swMETER)
            End If
            If Not oCavityData2 Is Nothing AndAlso oCavityData2.PrepareCavityForRead Then
                Try
                    oCavity.CopyUCOringIfExistsForCavity(oCavityData2.CavityID, oCavityData2, oUnderCutObjColl, Collactual, False, True)
                    oCavity.CopySlotIfExistsForCavity(oCavityData2.CavityID, oCavityData2, NewFeatureColl, True, oSelectionPoint)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try


                Try
                    oCavity.CopyOrificePlugWithCavity(oCavityData2.CavityID, oCavityData2, orificeCoil, EmbossTextColl)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")

                End Try
            End If
        End If
        ' Restores the tree, graphics, display-when-added and add-to-DB settings changed before
        ' the branch, unlocks the document and rebuilds so the new features are evaluated.
        oPartDoc.FeatureManager.EnableFeatureTree = True
        oPartDoc.FeatureManager.EnableFeatureTreeWindow = True
        oCavity.oModelView.EnableGraphicsUpdate = True
        oPartDoc.SetDisplayWhenAdded(True)
        oPartDoc.SetAddToDB(False)
        oCavity.oModelView.SuppressWaitCursorDuringRedraw = True
        oPartDoc.UnLock()
        oPartDoc.EditRebuild3()
    End Sub
    ''' <summary>
    ''' Recreates a footprint parent as an inclined revolve cut. It adds a punch point on the face,
    ''' an offset plane at the cavity depth, a placement sketch on that plane, a work plane at 90
    ''' degrees and a profile sketch revolved as a cut. It then names and attributes the feature and
    ''' ties it to the footprint sketch, optionally adding an envelope sketch. Returns True only at
    ''' the very end; every failure exits with False and leaves already created features in place.
    ''' </summary>
    Public Function CreateParentInclinedCavityFromStructureDataHole(ByVal swApp As SldWorks, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oLengthUnit As swLengthUnit_e, _
                                                               ByRef oSelectionFace As SolidWorks.Interop.sldworks.Face2, ByRef oSelectionPoint As SolidWorks.Interop.sldworks.MathPoint, _
                                                               ByRef cavityStructure As VESTCavityStructure980.CCavityStructure, ByRef strComponentFootprintID As String, ByRef Attname As String, ByVal oSelectionSketch As SolidWorks.Interop.sldworks.Sketch, _
                                                               ByVal EnvelopDim As String, ByRef oCavFeat As SolidWorks.Interop.sldworks.Feature, ByRef oInsertPoint As SolidWorks.Interop.sldworks.MathPoint, Optional ByVal IsFailedFeature As Boolean = False) As Boolean

        'Create Cavity with Angle Beta
        '#------------------------------------------ Inclined Cavity Creation Start ------------------------------------------------#
        Dim swSketchPt As SolidWorks.Interop.sldworks.SketchPoint
        Dim bReturn, bReturn0 As Integer
        Dim oArrCuts() As SolidWorks.Interop.sldworks.Feature
        Dim strCompFootprintName, strAttName As String
        Dim strArrayCoodinates As String
        Dim Cavityheight, dd, a, dblDist As Double
        Dim oFaceeSketchPts As Object
        Dim StrBackupCavID As String
        Dim ParentNewFeature As SolidWorks.Interop.sldworks.Feature
        Dim i0 As Int16
        Dim oValue As Object
        Dim oSketch0 As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim boolstatus As Boolean = False
        Dim oSelectionFpFeature As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim swSketchPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim oMathTransform As SolidWorks.Interop.sldworks.MathTransform
        Dim swEntity As SolidWorks.Interop.sldworks.Entity
        Dim swSelData As SolidWorks.Interop.sldworks.SelectData
        Dim objDisplayDimension As SolidWorks.Interop.sldworks.DisplayDimension
        Dim objFeature, objWorkPlane As SolidWorks.Interop.sldworks.Feature
        Dim oFeatMgr As SolidWorks.Interop.sldworks.FeatureManager
        Dim oFeat1 As SolidWorks.Interop.sldworks.Feature
        Dim oPt As SolidWorks.Interop.sldworks.MathPoint
        Dim oOffsetRefPlane As SolidWorks.Interop.sldworks.RefPlane
        Dim objoffsetplane As SolidWorks.Interop.sldworks.Feature
        Dim objsegment As SolidWorks.Interop.sldworks.SketchSegment
        Dim swSketchPt0 As SolidWorks.Interop.sldworks.SketchPoint
        Dim oSketchSeg0 As SolidWorks.Interop.sldworks.SketchSegment = Nothing
        Dim dblAngle As Double
        Dim iCounter As Integer = 0
        Dim IsLineConstraintSet As Boolean = False
        Dim dimName As String
        Dim pDoublemathPoints(2) As Double
        Dim pPoints As Object
        Dim bUpdated As Boolean = False
        Dim IsSunCavity As Boolean
        Dim CavityID As String
        Dim oDimension As SolidWorks.Interop.sldworks.Dimension
        Dim oPath As SolidWorks.Interop.sldworks.MathPoint
        Dim swSketchPoint1 As SolidWorks.Interop.sldworks.SketchPoint
        Dim oAxis As SolidWorks.Interop.sldworks.MathVector
        Dim strSelFaceSide As String = ""
        Dim IsActiveComponent As Boolean = True
        Dim ParentSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim ColVarient As Collection = New Collection
        Dim colobject As New Collection
        Dim ctr As Short = 0
        Dim oPt1, pPoint, oOriginPt As SolidWorks.Interop.sldworks.MathPoint
        Dim objsegment0, objsegment2 As SolidWorks.Interop.sldworks.SketchSegment
        Dim oSketch01 As SolidWorks.Interop.sldworks.Sketch
        Dim circleDiaOrign, angleOrign As Double
        Dim oSegStartPt, oSegEndPt, peakPt, peakPt1 As SolidWorks.Interop.sldworks.MathPoint
        Dim mpVector As SolidWorks.Interop.sldworks.MathVector
        Dim oFeat2 As SolidWorks.Interop.sldworks.Feature
        Dim oDim, oDimension1 As SolidWorks.Interop.sldworks.Dimension
        Dim sktPt As SolidWorks.Interop.sldworks.MathPoint
        Dim swSketchOrigin As SolidWorks.Interop.sldworks.SketchPoint
        Dim objplane As SolidWorks.Interop.sldworks.RefPlane
        Dim MultipleOringColl As Collection = Nothing
        Dim MultipleUnderCutColl As Collection = Nothing
        Dim strPortAppName As String = cavityStructure.PortApplicationName
        Dim swAttribute As SolidWorks.Interop.sldworks.Attribute
        Dim swAttributeDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim InsertRingsIntoArray(6) As String
        Dim mAttCntr As Short
        Dim strUniqueAttName As String
        Dim paramCavId As SolidWorks.Interop.sldworks.Parameter
        Dim bDeleteSuccessful As Boolean = True
        Dim minmaxvisibility(1) As Integer
        Dim minmaxVisibility1(1) As Integer
        Dim material1(8) As Double
        Dim lsPt As SolidWorks.Interop.sldworks.SketchPoint
        Dim oTargetSketchPoint As SolidWorks.Interop.sldworks.MathPoint = Nothing
        Dim oSelObjects() As Object = Nothing
        Dim cpSketchFeature As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim bFailed As Boolean = False
        Dim cpSketch As SolidWorks.Interop.sldworks.SketchPoint = Nothing
        Dim oInvMathTransform As SolidWorks.Interop.sldworks.MathTransform
        Dim oMathUtility As SolidWorks.Interop.sldworks.MathUtility
        Dim swSketchRelMan As SolidWorks.Interop.sldworks.SketchRelationManager
        Dim objSketchRelation As SolidWorks.Interop.sldworks.SketchRelation
        Dim objsegment3 As SolidWorks.Interop.sldworks.SketchSegment
        Dim oDimension2, oDimensionTop, swDimension As SolidWorks.Interop.sldworks.Dimension
        Dim oDimname1, oDimensionName, oDimensionName1 As String
        Dim bErrorWarning As Boolean = False
        Dim sketchName As String
        Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
        Dim oCavity As New CavityByRevolution(swApp, oPartDoc, oLengthUnit)
        Dim peakPtModel, peakPt1Model As SolidWorks.Interop.sldworks.MathPoint
        Dim oUtility As New classes.Utility
        ' Axis planes are created on the helper first, because the parallel relations below use
        ' its XAxis, YAxis and ZAxis.
        oCavity.CreateAxisPlanes()
        ' The envelope angle is normalised through evaluateCircleDia and written back into the
        ' caller's structure.
        cavityStructure.FPEnvelopeAngle = evaluateCircleDia(cavityStructure.FPEnvelopeAngle)
        strCompFootprintName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
        strAttName = "Att" & strCompFootprintName
        ' Writes the argument unit into the class field. Later forms opened from this instance use
        ' it, and the second distance calculation below reads it.
        LengthUnit = oLengthUnit
        oMathUtility = swApp.GetMathUtility
        IsSunCavity = cavityStructure.IsFootPrint
        CavityID = cavityStructure.CavityID
        StrBackupCavID = CavityID
        oAxis = oMathUtility.CreateVector(oSelectionFace.Normal)
        strSelFaceSide = CommonFunctions.DecideActualFaceSide(oSelectionFace)
        swSelMgr = oPartDoc.SelectionManager
        swSelData = swSelMgr.CreateSelectData

        ' The footprint selection sketch is required. Without it the function returns its default
        ' False before creating anything.
        If Not oSelectionSketch Is Nothing Then
            oSelectionFpFeature = oSelectionSketch
            oSketch0 = oSelectionSketch
            ParentSketch = oSketch0
        Else
            Exit Function
        End If
        If Not oSketch0 Is Nothing Then
            pPoints = oSketch0.GetSketchPoints()
            ' The selection point must coincide with a point of the footprint sketch. That sketch
            ' point becomes cpSketch and is later made coincident with the punch point; without a
            ' match the function returns False.
            If GetTargetSketchPoint(oSelectionPoint, oSketch0, swSketchPt, oMathUtility, oInsertPoint) Then
                cpSketch = swSketchPt
            End If

            If swSketchPt Is Nothing Then
                Exit Function
            End If
        End If

        ' For a sun cavity the offset-plane distance is the combined depth of circle 0 and circle
        ' LSCircleNumber minus Free3, or minus the LSDepth height when Free3 is empty. For example
        ' depths 10 and 15 with LSDepth 5 give converted 25 minus converted 5; any other cavity
        ' uses zero.
        If cavityStructure.IsSunCavity Then
            Cavityheight = 0 : dd = 0
            If evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                Cavityheight = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.LSDepth), oLengthUnit)
            Else
                Cavityheight = 0
            End If
            a = cavityStructure.LSCircleNumber
            dd = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Depth) + evaluateCircleDia(cavityStructure.GetCircleDepth(a)), oLengthUnit)
            If cavityStructure.Free3 <> "" Then
                dblDist = dd - oUtility.ChangeValueInInternalUnit(CDbl(cavityStructure.Free3), oLengthUnit)
            Else
                dblDist = dd - Cavityheight
            End If
        Else
            dblDist = 0
        End If

        'Create Cavity with Angle Beta, greater than 0
        If cavityStructure.AngleBeta > 0 Or IsFailedFeature = True Then
            ' Everything below runs only for a positive AngleBeta or a failed feature being
            ' rebuilt. Otherwise the function returns False without creating anything.
            bFailed = True

            If cavityStructure.IsSunCavity Then
                Cavityheight = 0 : dd = 0
                If evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                    Cavityheight = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
                Else
                    Cavityheight = 0
                End If
                a = cavityStructure.LSCircleNumber
                dd = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Depth) + evaluateCircleDia(cavityStructure.GetCircleDepth(a)), LengthUnit)
                If cavityStructure.Free3 <> "" Then
                    dblDist = dd - oUtility.ChangeValueInInternalUnit(CDbl(cavityStructure.Free3), LengthUnit)
                Else
                    dblDist = dd - Cavityheight
                End If
            Else
                dblDist = 0
            End If

            'Creating punch point
            oPartDoc.ClearSelection2(True)
            ' The punch point is created in a sketch on the selected face, at the selection point
            ' expressed in that sketch's coordinates; the sketch is saved in cpSketchFeature for
            ' the coincident relation added near the end.
            swEntity = oSelectionFace
            boolstatus = swEntity.Select4(False, swSelData)
            swEntity = Nothing

            oPartDoc.InsertSketch2(True)
            oPt = oSelectionPoint.MultiplyTransform(oPartDoc.GetActiveSketch2.ModelToSketchTransform)
            swSketchPoint = oPartDoc.CreatePoint2(oPt.ArrayData(0), oPt.ArrayData(1), oPt.ArrayData(2))
            oPartDoc.InsertSketch2(True)
            objFeature = oPartDoc.Extension.GetLastFeatureAdded
            cpSketchFeature = objFeature 'Saves the sketch that was last added
            boolstatus = objFeature.Select2(False, 0)

            sketchName = objFeature.Name
            Dim oPt0, oPt2 As SolidWorks.Interop.sldworks.MathPoint
            Dim ModelToSketchTransform2 As SolidWorks.Interop.sldworks.MathTransform
            Dim minmaxVisibility2() As Double
            Dim strCavityName As String
            Dim objAxis As SolidWorks.Interop.sldworks.MathVector
            Dim CavityStatus As Boolean
            Dim oColor As VESTColorCavity980.Coloring
            Dim cavData As classes.CavityData
            ' Each created feature is tagged with a reference ID built from a prefix, component ID
            ' and port application name, plus the cavity ID. A tagging failure aborts with False.
            If oCavity.AddRefIDToFeature(objFeature, "Cavity-ID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

            Else
                CreateParentInclinedCavityFromStructureDataHole = False
                Exit Function
            End If

            'Create Offset Plane with Angle Beta
            oPartDoc.ClearSelection2(True)
            swEntity = oSelectionFace
            boolstatus = swEntity.Select4(False, swSelData)
            swEntity = Nothing
            ' The plane is created at zero offset and its D1 dimension is then set to dblDist in
            ' system units. A sun cavity's plane therefore sits at the computed depth, and any
            ' other cavity's plane sits on the face.
            oOffsetRefPlane = oPartDoc.CreatePlaneAtOffset3(oUtility.ChangeValueInInternalUnit(0, LengthUnit), False, False)
            objoffsetplane = oPartDoc.Extension.GetLastFeatureAdded

            oDimension = objoffsetplane.Parameter("D1")
            dimName = oDimension.Name
            oDimension.SetSystemValue3(dblDist, 1, "")
            oDimension = Nothing
            If oCavity.AddRefIDToFeature(objoffsetplane, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

            Else
                CreateParentInclinedCavityFromStructureDataHole = False
                Exit Function
            End If

            objoffsetplane.SetUIState(1, True)
            oPartDoc.ClearSelection2(True)
            If objoffsetplane.Select2(False, 0) Then
                ' The placement point is created at the sketch origin and the whole sketch is then
                ' translated to the selection point. The point therefore moves with the sketch
                ' instead of being placed by coordinates.
                oPartDoc.InsertSketch2(True)
                oSketch0 = oPartDoc.GetActiveSketch2
                swSketchRelMan = oSketch0.RelationManager
                oCavity.swSketchRelMan = swSketchRelMan

                oMathTransform = oSketch0.ModelToSketchTransform
                oPt = oSelectionPoint.MultiplyTransform(oMathTransform)
                swSketchPoint1 = oPartDoc.CreatePoint2(0, 0, 0)
                oPartDoc.InsertSketch2(True)
                objFeature = oPartDoc.Extension.GetLastFeatureAdded

                'Note: SelectByID2 method select the top most sketch even if it is not active.
                objFeature.Select2(False, 0)
                oPartDoc.SketchModifyTranslate(0, 0, oPt.ArrayData(0), oPt.ArrayData(1))
                oMathTransform = oSketch0.ModelToSketchTransform
                ' AxisToProject reports which model axis the sketch lies along. A probe point on
                ' that axis, transformed into the sketch, shows whether the sketch x axis runs
                ' against the face side ("F" for X, "E" for Z); if it does, the sketch is turned
                ' by PI. For Y no correction is made.
                strArrayCoodinates = oCavity.AxisToProject(oSketch0)

                If strArrayCoodinates = "X" Then
                    pDoublemathPoints(0) = oSelectionPoint.ArrayData(0) + 1
                    pDoublemathPoints(1) = 0
                    pDoublemathPoints(2) = 0

                    oPt0 = oMathUtility.CreatePoint(pDoublemathPoints)

                    oPt0 = oPt0.MultiplyTransform(oMathTransform)
                    If CommonFunctions.DecideFaceSide(oSelectionFace) = "F" Then
                        If oPt0.ArrayData(0) > 0 Then
                            objFeature.Select2(False, 0)
                            oPartDoc.SketchModifyRotate(0, 0, PI)
                        End If
                    Else
                        If oPt0.ArrayData(0) < 0 Then
                            objFeature.Select2(False, 0)
                            oPartDoc.SketchModifyRotate(0, 0, PI)
                        End If
                    End If
                ElseIf strArrayCoodinates = "Y" Then

                ElseIf strArrayCoodinates = "Z" Then
                    pDoublemathPoints(0) = 0
                    pDoublemathPoints(1) = 0
                    pDoublemathPoints(2) = 1

                    oPt0 = oMathUtility.CreatePoint(pDoublemathPoints)

                    oPt0 = oPt0.MultiplyTransform(oMathTransform)
                    If CommonFunctions.DecideFaceSide(oSelectionFace) = "E" Then
                        If oPt0.ArrayData(0) > 0 Then
                            objFeature.Select2(False, 0)
                            oPartDoc.SketchModifyRotate(0, 0, PI)
                        End If
                    Else
                        If oPt0.ArrayData(0) < 0 Then
                            objFeature.Select2(False, 0)
                            oPartDoc.SketchModifyRotate(0, 0, PI)
                        End If
                    End If
                End If
                oPt0 = Nothing

                ' The sketch is reopened and its transform reread because the translate and rotate
                ' above changed where the sketch sits.
                oPartDoc.EditSketch()
                'Assinging the sketch at feature level
                oSketch0 = oPartDoc.GetActiveSketch2

                oMathTransform = oSketch0.ModelToSketchTransform
                oInvMathTransform = oMathTransform.Inverse

                lsPt = swSketchPoint1
                ' Making the placement point coincident with the punch point ties this sketch to
                ' the face sketch, so moving the punch point moves the cavity.
                objSketchRelation = oCavity.AddRelationOfType(swSketchPoint1, swSketchPoint, swConstraintType_e.swConstraintType_COINCIDENT)
                pDoublemathPoints(0) = swSketchPoint1.X
                pDoublemathPoints(1) = swSketchPoint1.Y
                pDoublemathPoints(2) = swSketchPoint1.Z
                oPt1 = oMathUtility.CreatePoint(pDoublemathPoints)
                oPt1 = oPt1.MultiplyTransform(oInvMathTransform)
                oOriginPt = oPt1
                pPoint = oCavity.GetPointPerToFace(oOriginPt, oAxis, 1)

                ' Circle 0's diameter sets the sizes of the helper lines. Starting them 10 degrees
                ' off the axis keeps them from lying exactly on it before constraints are applied.
                circleDiaOrign = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit)
                angleOrign = 10 * PI / 180
                ' segment0 starts at the placement point with length half the diameter at 10
                ' degrees. For circleDiaOrign 0.01 its end is offset by 0.005·(cos10°, sin10°),
                ' about (0.00492, 0.00087).
                objsegment0 = oPartDoc.CreateLine2(swSketchPoint1.X, swSketchPoint1.Y, 0, swSketchPoint1.X + circleDiaOrign * Math.Cos(angleOrign) / 2, swSketchPoint1.Y + circleDiaOrign * Math.Sin(angleOrign) / 2, 0)

                swSketchPt = objsegment0.GetStartPoint2

                swSketchPt0 = objsegment0.GetEndPoint2

                ' Each helper line gets a length dimension. Creation is tried a second time when
                ' the first attempt returns Nothing, and a second Nothing aborts with False.
                objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                If objDisplayDimension Is Nothing Then
                    objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                End If
                If objDisplayDimension Is Nothing Then
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                objSketchRelation = oCavity.AddRelationOfType(swSketchPt, swSketchPoint1, swConstraintType_e.swConstraintType_COINCIDENT)
                ' objsegment runs at 100 degrees, objsegment2 horizontally to the end point's x
                ' plus half the diameter, and objsegment3 at 70 degrees. All three start at
                ' segment0's start point.
                objsegment = oPartDoc.CreateLine2(swSketchPt.X, swSketchPt.Y, 0, swSketchPoint1.X + circleDiaOrign * Math.Cos(PI / 2 + angleOrign) / 2, swSketchPoint1.Y + circleDiaOrign * Math.Sin(PI / 2 + angleOrign) / 2, 0)
                objsegment2 = oPartDoc.CreateLine2(swSketchPt.X, swSketchPt.Y, 0, swSketchPt0.X + circleDiaOrign / 2, swSketchPt0.Y, 0)
                objsegment3 = oPartDoc.CreateLine2(swSketchPt.X, swSketchPt.Y, 0, swSketchPt.X + circleDiaOrign * Math.Cos(angleOrign + PI / 3) / 2, swSketchPt.Y + circleDiaOrign * Math.Sin(angleOrign + PI / 3) / 2, 0)

                swSketchPt = objsegment.GetStartPoint2

                swSketchPt0 = objsegment.GetEndPoint2

                objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                If objDisplayDimension Is Nothing Then
                    objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                End If
                If objDisplayDimension Is Nothing Then
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                swSketchPt = objsegment2.GetStartPoint2

                swSketchPt0 = objsegment2.GetEndPoint2

                objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                If objDisplayDimension Is Nothing Then
                    objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                End If
                If objDisplayDimension Is Nothing Then
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                swSketchPt = objsegment3.GetStartPoint2

                swSketchPt0 = objsegment3.GetEndPoint2

                objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                If objDisplayDimension Is Nothing Then
                    objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                End If
                If objDisplayDimension Is Nothing Then
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                ' objsegment2 becomes construction geometry and is made parallel to the axis
                ' AxisToProject reported. An unrecognised axis shows a message and aborts with
                ' False.
                objsegment2.ConstructionGeometry = True

                If strArrayCoodinates = "X" Then
                    oCavity.AddRelationOfType(oCavity.XAxis, objsegment2, swConstraintType_e.swConstraintType_PARALLEL)
                ElseIf strArrayCoodinates = "Y" Then
                    oCavity.AddRelationOfType(oCavity.YAxis, objsegment2, swConstraintType_e.swConstraintType_PARALLEL)
                ElseIf strArrayCoodinates = "Z" Then
                    oCavity.AddRelationOfType(oCavity.ZAxis, objsegment2, swConstraintType_e.swConstraintType_PARALLEL)
                Else
                    If Not bErrorWarning Then
                        MsgBox(resManager.GetString("ProblemWithModelData"), MsgBoxStyle.Critical, "MDTools")
                    End If
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If
                ' segment0 perpendicular to objsegment makes objsegment the line normal to the
                ' reference direction once the angle below is set.
                oCavity.AddRelationOfType(objsegment0, objsegment, swConstraintType_e.swConstraintType_PERPENDICULAR)

                swSketchPt = objsegment0.GetEndPoint2

                swSketchPt0 = objsegment2.GetEndPoint2

                objDisplayDimension = oCavity.CreateDimensionNew(objsegment2, objsegment0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                If objDisplayDimension Is Nothing Then
                    objDisplayDimension = oCavity.CreateDimensionNew(objsegment2, objsegment0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                End If
                If objDisplayDimension Is Nothing Then
                    objDisplayDimension = oCavity.CreateDimensionNew(objsegment2, objsegment0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                End If
                If objDisplayDimension Is Nothing Then
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                swDimension = objDisplayDimension.GetDimension
                oDimensionName = swDimension.Name
                oDimension1 = objDisplayDimension.GetDimension

                oDim = oDimension1
                ' The angle between objsegment2 and segment0 is set to 0, which lines segment0 up
                ' with the axis-parallel construction line.
                oDim.Value = 0

                swSketchPt = objsegment2.GetEndPoint2
                swSketchPt0 = objsegment3.GetEndPoint2
                objDisplayDimension = oCavity.CreateDimensionNew(objsegment2, objsegment3, swSketchPt.X, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                If objDisplayDimension Is Nothing Then
                    objDisplayDimension = oCavity.CreateDimensionNew(objsegment2, objsegment3, swSketchPt.X, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                End If
                If objDisplayDimension Is Nothing Then
                    objDisplayDimension = oCavity.CreateDimensionNew(objsegment2, objsegment3, swSketchPt.X, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                End If
                If objDisplayDimension Is Nothing Then
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                oDimension2 = objDisplayDimension.GetDimension
                oDimensionName1 = oDimension2.Name
                ' The angle between objsegment2 and objsegment3 starts at 0 and is then set from
                ' the footprint rotation, so objsegment3 records the footprint's turn.
                oDimension2.Value = 0

                ' The normalised envelope angle is stored in mdlInsertCavity's shared
                ' FootPrintRotation. The conversion below and the envelope rotation near the end
                ' read it from there.
                mdlInsertCavity.FootPrintRotation = evaluateCircleDia(cavityStructure.FPEnvelopeAngle)

                If CStr(FootPrintRotation) = "" Then
                    dblAngle = 0
                Else
                    ' Numeric text is converted to radians after negative values are raised by
                    ' whole turns. For example -90 becomes 270 and then about 4.712; empty or
                    ' non-numeric text gives 0.
                    If IsNumeric(Trim(CStr(FootPrintRotation))) Then
                        dblAngle = CDbl(Trim(CStr(FootPrintRotation)))
                        If dblAngle <= 0 Then
                            Do While dblAngle < 0
                                dblAngle = dblAngle + 360
                            Loop

                        End If

                        dblAngle = (dblAngle * PI) / 180
                    Else
                        dblAngle = 0
                    End If
                End If

                ' SetSystemValue3 takes radians in system units, which is why the angle was
                ' converted above. The result is not checked.
                If oDimension2.SetSystemValue3(dblAngle, swSetValue_e.swSetValue_InThisConfiguration, "") = 0 Then

                End If

                ' The end points of objsegment and objsegment3 are mapped back to model
                ' coordinates. They remain valid after this sketch closes and can be mapped into
                ' the next sketch.
                pDoublemathPoints(0) = objsegment.GetStartPoint2.X
                pDoublemathPoints(1) = objsegment.GetStartPoint2.Y
                pDoublemathPoints(2) = objsegment.GetStartPoint2.Z
                oSegStartPt = oMathUtility.CreatePoint(pDoublemathPoints)
                oSegStartPt = oSegStartPt.MultiplyTransform(oInvMathTransform)

                pDoublemathPoints(0) = objsegment.GetEndPoint2.X
                pDoublemathPoints(1) = objsegment.GetEndPoint2.Y
                pDoublemathPoints(2) = objsegment.GetEndPoint2.Z
                oSegEndPt = oMathUtility.CreatePoint(pDoublemathPoints)
                oSegEndPt = oSegEndPt.MultiplyTransform(oInvMathTransform)

                'mid vector
                pDoublemathPoints(0) = objsegment3.GetStartPoint2.X
                pDoublemathPoints(1) = objsegment3.GetStartPoint2.Y
                pDoublemathPoints(2) = objsegment3.GetStartPoint2.Z
                peakPt = oMathUtility.CreatePoint(pDoublemathPoints)
                peakPt = peakPt.MultiplyTransform(oInvMathTransform)

                pDoublemathPoints(0) = objsegment3.GetEndPoint2.X
                pDoublemathPoints(1) = objsegment3.GetEndPoint2.Y
                pDoublemathPoints(2) = objsegment3.GetEndPoint2.Z
                peakPt1 = oMathUtility.CreatePoint(pDoublemathPoints)
                peakPt1 = peakPt1.MultiplyTransform(oInvMathTransform)
                peakPt1Model = peakPt1
                peakPtModel = peakPt

                oPartDoc.InsertSketch2(True)

            Else
                CreateParentInclinedCavityFromStructureDataHole = False
                Exit Function
            End If

            ' objFeature is still the placement sketch added before this branch; it is tagged and
            ' kept in oFeat2 so it can be hidden later.
            oFeat2 = objFeature
            If oCavity.AddRefIDToFeature(objFeature, "PLANEPLACEMENTSKETCH-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

            Else
                CreateParentInclinedCavityFromStructureDataHole = False
                Exit Function
            End If
            minmaxVisibility2 = New Double(2) {}
            minmaxVisibility2(0) = 0
            minmaxVisibility2(1) = 1
            minmaxVisibility2(2) = 0

            oPt2 = oMathUtility.CreatePoint(minmaxVisibility2)

            ModelToSketchTransform2 = oFeat2.GetSpecificFeature2.ModelToSketchTransform
            oPt2 = oPt2.MultiplyTransform(ModelToSketchTransform2.Inverse)

            boolstatus = objsegment.Select4(False, swSelData)

            ' With objsegment and the offset plane selected, CreatePlaneAtAngle3 at PI/2 makes a
            ' work plane through that line, square to the offset plane. Its D1 is later set to 90
            ' - AngleBeta to tilt the cavity.
            boolstatus = oPartDoc.Extension.SelectByID2(objoffsetplane.Name, "PLANE", 0, 0, 0, True, 0, Nothing, 0)
            objplane = oPartDoc.CreatePlaneAtAngle3(PI / 2, False, False)
            objWorkPlane = oPartDoc.Extension.GetLastFeatureAdded

            oDimensionTop = objWorkPlane.Parameter("D1")
            oDimname1 = oDimensionTop.Name
            If oCavity.AddRefIDToFeature(objWorkPlane, "WORKPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

            Else
                CreateParentInclinedCavityFromStructureDataHole = False
                Exit Function
            End If
            objWorkPlane.SetUIState(1, True)

            If objWorkPlane.Select2(False, 0) Then
                'Create LockPlane Sketch at Angle Beta
                oPartDoc.InsertSketch2(True)
                oSketch0 = oPartDoc.GetActiveSketch2
                ' Matrices Math
                oMathTransform = oSketch0.ModelToSketchTransform

                ' The placement point and the objsegment end points are mapped from model space
                ' into the work-plane sketch to find where the profile goes and which way it
                ' faces.
                oPt = oPt1.MultiplyTransform(oMathTransform)

                oSegStartPt = oSegStartPt.MultiplyTransform(oMathTransform)
                oSegEndPt = oSegEndPt.MultiplyTransform(oMathTransform)

                pDoublemathPoints(0) = oSegEndPt.ArrayData(0) - oSegStartPt.ArrayData(0)
                pDoublemathPoints(1) = oSegEndPt.ArrayData(1) - oSegStartPt.ArrayData(1)
                pDoublemathPoints(2) = oSegEndPt.ArrayData(2) - oSegStartPt.ArrayData(2)

                ' The normalised direction of objsegment gives its angle in the sketch: arccos of
                ' x is corrected to a full turn when the cosine or sine check disagrees. For
                ' example (0, -1) gives π/2, whose sine 1 fails against -1, so the angle becomes
                ' 3π/2.
                mpVector = oMathUtility.CreateVector(pDoublemathPoints)
                mpVector = mpVector.Normalise
                dblAngle = oUtility.ArcCos(Math.Round(mpVector.ArrayData(0), 7))

                If IsTendsToZero(CDbl(Math.Round(oUtility.CosAngle(dblAngle), 5) - Math.Round(mpVector.ArrayData(0), 5))) Then

                Else
                    dblAngle = PI - dblAngle
                End If
                If IsTendsToZero(CDbl(Math.Round(oUtility.SinAngle(dblAngle), 5) - Math.Round(mpVector.ArrayData(1), 5))) Then

                Else
                    dblAngle = 2 * PI - dblAngle
                End If

                ' A point is created at the origin and the sketch is translated to the placement
                ' point, then rotated by the computed angle. When the angle is 0 but x is not 1,
                ' the sketch is flipped instead.
                swSketchOrigin = oPartDoc.CreatePoint2(0, 0, 0)

                pDoublemathPoints(0) = 0
                pDoublemathPoints(1) = 1
                pDoublemathPoints(2) = 0

                sktPt = oMathUtility.CreatePoint(pDoublemathPoints)
                oPartDoc.InsertSketch2(True)

                objFeature = oPartDoc.Extension.GetLastFeatureAdded()
                boolstatus = objFeature.Select2(False, 0)

                oPartDoc.SketchModifyTranslate(0, 0, oPt.ArrayData(0), oPt.ArrayData(1))

                If dblAngle = 0 Then
                    If IsTendsToZero(CDbl(Math.Round(mpVector.ArrayData(0), 5) - 1)) Then

                    Else
                        oPartDoc.SketchModifyFlip(1)
                    End If
                Else
                    oPartDoc.SketchModifyRotate(0, 0, dblAngle)
                End If

                'Assinging the sketch at feature level
                oSketch0 = objFeature.GetSpecificFeature2
                oMathTransform = oSketch0.ModelToSketchTransform
                pPoint = pPoint.MultiplyTransform(oMathTransform)
                ' pPoint, from GetPointPerToFace for the placement origin and face normal, is
                ' compared with (0, 1, 0) in the sketch; a mismatch flips the sketch so the
                ' profile opens on the correct side.
                If oCavity.IsPointsEqual(pPoint, sktPt) Then

                Else
                    oPartDoc.SketchModifyFlip(2)

                End If
                boolstatus = objFeature.Select2(False, 0)
                oPartDoc.EditSketch()
                'Create Cavity with Angle Beta
                If Not oCavity.CreateCavityWithParam(cavityStructure, swSketchPoint1, oSketchSeg0, objsegment) Then
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If
            Else
                If Not bErrorWarning Then
                    MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), MsgBoxStyle.Critical, "MDTools")
                End If
                CreateParentInclinedCavityFromStructureDataHole = False
                Exit Function
            End If

            ' The last feature added must be the profile sketch. A zero result from
            ' CheckFeatureUse allows the revolve cut; any other result aborts with a message.
            objFeature = oPartDoc.Extension.GetLastFeatureAdded()

            strCavityName = objFeature.Name
            oSketch0 = objFeature.GetSpecificFeature2
            If oSketch0.CheckFeatureUse(13, bReturn, bReturn0) = 0 Then
                oFeatMgr = oPartDoc.FeatureManager
                oPartDoc.ClearSelection2(True)
                ' Failed feature creation is allowed only for the revolve and switched off again
                ' on both the failure and success paths.
                swApp.AllowFailedFeatureCreation(True)

                swSelMgr.EnableContourSelection = True

                ' Contour selection is enabled only while the sketch is selected. The segment
                ' named Line1 is then added with mark 4, and FeatureRevolveCut turns the profile a
                ' full 2π around it.
                boolstatus = oPartDoc.Extension.SelectByID2(strCavityName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                swSelMgr.EnableContourSelection = False
                boolstatus = oPartDoc.Extension.SelectByID2("Line1@" & strCavityName, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)
                oFeat1 = oFeatMgr.FeatureRevolveCut(2 * PI, False, 0, 0, 0, True, True)

                If oFeat1 Is Nothing Then
                    If Not bErrorWarning Then
                        MsgBox(resManager.GetString("UnableToCreateCavity") & vbCrLf & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), MsgBoxStyle.Critical, "MDTools")
                    End If
                    swApp.AllowFailedFeatureCreation(False)
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                swApp.AllowFailedFeatureCreation(False)
            Else
                If Not bErrorWarning Then
                    MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.Critical, "MDTools")
                End If
                CreateParentInclinedCavityFromStructureDataHole = False
                Exit Function
            End If

            ' An empty port application name falls back to the upper-cased cavity type when the
            ' feature is named.
            strPortAppName = cavityStructure.PortApplicationName
            If strPortAppName.Trim = String.Empty Then
                strPortAppName = CommonFunctions.UCaseN(cavityStructure.CavityType)
            End If

            ' A naming failure shows a message and returns False. The cut stays in the model
            ' without attribute data.
            If Not oCavity.NameCavity(strComponentFootprintID, strPortAppName, oFeat1, bUpdated) Then
                If Not bErrorWarning Then
                    MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                End If
                CreateParentInclinedCavityFromStructureDataHole = False
            Else
                ' A nonzero AngleBeta tilts the work plane to 90 - AngleBeta; for AngleBeta 30, D1
                ' becomes 60.
                If Not cavityStructure.AngleBeta = 0 Then
                    oDimensionTop.Value = (90 - cavityStructure.AngleBeta)
                End If
                swAttributeDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")
                mAttCntr = 1
                strUniqueAttName = Attname
                ' The attribute name is made unique with a counter: if AttX-P and AttX-P-1 are
                ' both used, it becomes AttX-P-2. Attname is ByRef, so the caller sees the final
                ' name.
                While oPartDoc.FeatureManager.IsNameUsed(1, strUniqueAttName)
                    strUniqueAttName = Attname & "-" & mAttCntr
                    mAttCntr += 1
                End While
                Attname = strUniqueAttName
                ' If no instance could be made, the definition is filled from the structure and
                ' instancing is retried. The cavity data, dimension names and sun flag are then
                ' written into the attribute.
                swAttribute = swAttributeDef.CreateInstance5(oPartDoc, oFeat1, Attname, swInConfigurationOpts_e.swThisConfiguration, 1)

                If swAttribute Is Nothing Then
                    CreateAttributeFromCavityStructNew(cavityStructure, swAttributeDef)

                    swAttribute = swAttributeDef.CreateInstance5(oPartDoc, oFeat1, Attname, swInConfigurationOpts_e.swThisConfiguration, 1)
                    If AddAttributeFromCavityStruct(cavityStructure, oCavity.oParametersName, swAttribute, CavityID, oDimensionName, oDimname1, dimName, oDimensionName1, oCavity.oPortDimParametersName, IsSunCavity) Then

                    Else
                        If Not bErrorWarning Then
                            MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        End If
                    End If
                Else

                    ' An instance created without a CavityID parameter is deleted and rebuilt from
                    ' the structure. An instance that already has one keeps its parameters and is
                    ' not refilled.
                    paramCavId = swAttribute.GetParameter("CavityID")

                    If paramCavId Is Nothing Then
                        boolstatus = swAttribute.Delete(True)
                        CreateAttributeFromCavityStructNew(cavityStructure, swAttributeDef)

                        swAttribute = swAttributeDef.CreateInstance5(oPartDoc, oFeat1, Attname, swInConfigurationOpts_e.swThisConfiguration, 1)
                        If AddAttributeFromCavityStruct(cavityStructure, oCavity.oParametersName, swAttribute, CavityID, oDimensionName, oDimname1, dimName, oDimensionName1, oCavity.oPortDimParametersName, IsSunCavity) Then

                        Else
                            If Not bErrorWarning Then
                                MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        End If
                    End If
                End If
                swAttribute = Nothing
                swAttributeDef = Nothing
                ' The placement point, mapped back to model space, and the axis from segment0 are
                ' stored in the structure for whoever reads it next.
                oMathTransform = oSketch0.ModelToSketchTransform
                oMathTransform = oMathTransform.Inverse
                pDoublemathPoints(0) = swSketchPoint1.X
                pDoublemathPoints(1) = swSketchPoint1.Y
                pDoublemathPoints(2) = swSketchPoint1.Z
                oPath = oMathUtility.CreatePoint(pDoublemathPoints)
                oPath = oPath.MultiplyTransform(oMathTransform)
                objAxis = Nothing
                oCavity.GetCavityAxis(oSketchSeg0, objAxis, oMathTransform)
                cavityStructure.SetCavityAxis(objAxis)
                cavityStructure.SetCavityCenterModelCord(oPath)
                CavityStatus = False
                ' A nonzero error code on the cut is remembered, so the cavity is coloured again
                ' after the relations below change the model.
                If (oFeat1.GetErrorCode <> 0) Then
                    CavityStatus = True
                End If
                oColor = New VESTColorCavity980.Coloring(swApp, oPartDoc, LengthUnit)
                If oColor.ColorCavityWithCavityObject(oFeat1, "", Nothing, Nothing, True) Then

                End If
                oCavity.parentFeature = oFeat1
                oCavFeat = oFeat1
                ' The offset plane, work plane and placement sketch are hidden, so only the cut
                ' remains visible.
                boolstatus = objoffsetplane.Select2(False, 0)
                boolstatus = objWorkPlane.Select2(True, 0)
                oPartDoc.BlankRefGeom()
                boolstatus = oFeat2.Select2(False, 0)
                oPartDoc.BlankSketch()
                cavData = New classes.CavityData(swApp, oCavity.parentFeature, oPartDoc, LengthUnit)
                ' The alpha angle is written into the new cavity's data only when it rounds to a
                ' nonzero value at one decimal place.
                If Not Math.Round(cavityStructure.AngleAlpha, 1) = 0.0 Then
                    cavData.AngleAlpha = cavityStructure.AngleAlpha
                End If
                cavData = Nothing
                ReDim Preserve oArrCuts(iCounter)
                oArrCuts(iCounter) = oFeat1
                iCounter = iCounter + 1
                oDim = Nothing
                If CommonFunctions.UCaseN(cavityStructure.Free8.Trim) = "FALSE" Then
                    IsLineConstraintSet = True
                Else
                    IsLineConstraintSet = False
                End If

                oPartDoc.ClearSelection2(False)

                '#----------------------------------------- Adding Sketches Relation to the Cavity Start -------------------------------#
                objFeature = cpSketchFeature
                ' The punch-point sketch's first point is made coincident with the footprint
                ' sketch point found at the start, anchoring the new cavity to its footprint.
                oSketch01 = objFeature.GetSpecificFeature2

                dblAngle = 0
                oSketch0 = ParentSketch
                If CommonFunctions.DecideFlatFaceSide(oSelectionFace) Then

                Else
                    IsActiveComponent = False
                End If

                ' The footprint angle is recomputed into radians for the envelope rotation. A face
                ' side of "C" adds PI, which is taken off again when the envelope is rotated.
                mdlInsertCavity.FootPrintRotation = evaluateCircleDia(cavityStructure.FPEnvelopeAngle)

                If CStr(FootPrintRotation) = "" Then
                    dblAngle = 0
                Else
                    If IsNumeric(Trim(CStr(FootPrintRotation))) Then
                        dblAngle = CDbl(Trim(CStr(FootPrintRotation)))
                        If dblAngle <= 0 Then
                            Do While dblAngle < 0
                                dblAngle = dblAngle + 360
                            Loop

                        End If

                        dblAngle = (dblAngle * PI) / 180
                    Else
                        dblAngle = 0
                    End If
                End If

                boolstatus = oSelectionFpFeature.Select2(False, 0)
                If strSelFaceSide = "C" Then
                    dblAngle = dblAngle + PI
                End If

                oFaceeSketchPts = Nothing
                oFaceeSketchPts = oSketch01.GetSketchPoints2
                ' Tagging the footprint selection sketch with the cavity ID links that sketch to
                ' this cavity. A tagging failure aborts with False.
                swSketchPoint = oFaceeSketchPts(0)
                If oCavity.AddRefIDToFeature(oSelectionFpFeature, "FOOTPRINTREFFEATUREID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

                Else
                    CreateParentInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If
                oPartDoc.ClearSelection2(True)
                boolstatus = objFeature.Select2(False, 0)
                oPartDoc.EditSketch()
                swSketchPt = cpSketch
                boolstatus = swSketchPt.Select4(False, swSelData)
                boolstatus = swSketchPoint.Select4(True, swSelData)
                oPartDoc.SketchAddConstraints("sgCOINCIDENT")
                oPartDoc.InsertSketch2(True)
                ' Recolouring is repeated only for a cut that reported an error, after the
                ' coincident relation has changed it.
                If CavityStatus Then
                    If oColor.ColorCavityWithCavityObject(oFeat1, "", Nothing, Nothing, True) Then

                    End If
                End If
                ' An envelope sketch is built only when envelope dimensions were found. If
                ' selecting the face throws, the block face is looked up again by its side letter
                ' and used instead.
                If Not EnvelopDim Is Nothing Then
                    oSketch01 = cpSketchFeature.GetSpecificFeature2
                    oFaceeSketchPts = oSketch01.GetSketchPoints2
                    lsPt = oFaceeSketchPts(0)
                    Try
                        swEntity = oSelectionFace
                        boolstatus = swEntity.Select4(False, swSelData)
                        swEntity = Nothing
                        oPartDoc.InsertSketch2(True)
                    Catch ex As Exception
                        oValue = oCavity.GetFacesFromExistingBody(oPartDoc)
                        oSelectionFace = oCavity.getBlockFaceByName(oValue, strSelFaceSide)
                        swEntity = oSelectionFace
                        boolstatus = swEntity.Select4(False, swSelData)
                        swEntity = Nothing
                        oPartDoc.InsertSketch2(True)
                    End Try
                    oSketch0 = oPartDoc.GetActiveSketch2
                    oMathTransform = oSketch0.ModelToSketchTransform
                    swSketchPt0 = oPartDoc.CreatePoint2(0, 0, 0)
                    oPartDoc.InsertSketch2(True)
                    ParentNewFeature = oPartDoc.Extension.GetLastFeatureAdded
                    ' All nine appearance values of the envelope sketch feature are set to zero
                    ' for every configuration.
                    For i0 = 0 To 8
                        material1(i0) = 0
                    Next
                    ParentNewFeature.SetMaterialPropertyValues2(material1, swInConfigurationOpts_e.swAllConfiguration, "")
                    ' The envelope is tagged with the cavity ID saved before any structure
                    ' changes. Its point is made coincident with the punch point, so the envelope
                    ' follows the cavity.
                    If oCavity.AddRefIDToFeature(ParentNewFeature, "EID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, StrBackupCavID) Then

                    Else
                        CreateParentInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If
                    oPartDoc.EditSketch()
                    oSketch0 = oPartDoc.GetActiveSketch2
                    pPoints = oSketch0.GetSketchPoints()
                    swSketchPt0 = pPoints(UBound(pPoints))
                    boolstatus = swSketchPt0.Select4(False, swSelData)
                    boolstatus = lsPt.Select4(True, swSelData)
                    oPartDoc.SketchAddConstraints("sgCOINCIDENT")
                    oCavity.CreateEnvelope(EnvelopDim, lsPt, strSelFaceSide)
                    oPartDoc.InsertSketch2(True)
                    oPartDoc.ClearSelection2(True)
                    ' A zero footprint rotation leaves the envelope unrotated. Otherwise it turns
                    ' by the radian angle, with PI taken off again for side "C".
                    If Not FootPrintRotation = 0 Then
                        boolstatus = ParentNewFeature.Select2(False, 0)
                        If strSelFaceSide = "C" Then
                            oPartDoc.SketchModifyRotate(0, 0, dblAngle - PI)
                        Else
                            oPartDoc.SketchModifyRotate(0, 0, dblAngle)
                        End If
                    End If
                End If
                CreateParentInclinedCavityFromStructureDataHole = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Recreates a child cavity of a footprint as an inclined revolve cut, following the parent's
    ''' steps with these differences. It anchors to a point of the parent's selection sketch, uses
    ''' the parent's envelope angle, and shrinks the helper lines to 4/9. It makes no punch or
    ''' envelope sketch, sets the feature name directly and writes the parent's cavity ID into the
    ''' attribute. Exceptions inside are caught and shown.
    ''' </summary>
    Public Function CreateChildInclinedCavityFromStructureDataHole(ByVal swApp As SldWorks, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oLengthUnit As swLengthUnit_e, _
                                                               ByRef oSelectionFace As SolidWorks.Interop.sldworks.Face2, ByRef oSelectionPoint As SolidWorks.Interop.sldworks.MathPoint, _
                                                               ByRef cavityStructure As VESTCavityStructure980.CCavityStructure, ByRef strComponentFootprintID As String, ByRef Attname As String, _
                                                               ByVal oParentCavData As classes.CavityData, ByRef oCavFeat As SolidWorks.Interop.sldworks.Feature, ByRef oInsertPoint As SolidWorks.Interop.sldworks.MathPoint) As Boolean

        'Create Cavity with Angle Beta
        '#------------------------------------------ Inclined Cavity Creation Start ------------------------------------------------#
        Dim swSketchPt As SolidWorks.Interop.sldworks.SketchPoint
        Dim oFeat0 As SolidWorks.Interop.sldworks.Feature
        Dim bReturn, bReturn0 As Integer
        Dim oArrCuts() As SolidWorks.Interop.sldworks.Feature
        Dim oFPData As classes.CavityData = oParentCavData
        Dim strCavityFeatureName, strAttName, strArrayCoodinates As String
        Dim Cavityheight, dd, a, dblDist As Double
        Dim oSelectionSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim boolstatus As Boolean = False
        Dim oSelectionFpFeature As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim FPSketchPT As SolidWorks.Interop.sldworks.SketchPoint
        Dim oMathTransform As SolidWorks.Interop.sldworks.MathTransform
        Dim swEntity As SolidWorks.Interop.sldworks.Entity
        Dim swSelData As SolidWorks.Interop.sldworks.SelectData
        Dim objDisplayDimension As SolidWorks.Interop.sldworks.DisplayDimension
        Dim objFeature, objWorkPlane As SolidWorks.Interop.sldworks.Feature
        Dim oFeatMgr As SolidWorks.Interop.sldworks.FeatureManager
        Dim oFeat1 As SolidWorks.Interop.sldworks.Feature
        Dim oPt As SolidWorks.Interop.sldworks.MathPoint
        Dim oOffsetRefPlane As SolidWorks.Interop.sldworks.RefPlane
        Dim objoffsetplane As SolidWorks.Interop.sldworks.Feature
        Dim objsegment As SolidWorks.Interop.sldworks.SketchSegment
        Dim swSketchPt0 As SolidWorks.Interop.sldworks.SketchPoint
        Dim oSketchSeg0 As SolidWorks.Interop.sldworks.SketchSegment = Nothing
        Dim dblAngle As Double
        Dim iCounter As Integer = 0
        Dim IsLineConstraintSet As Boolean = False
        Dim dimName As String
        Dim pDoublemathPoints(2) As Double
        Dim pPoints As Object
        Dim bCreateSketchOnParentFaceA As Boolean
        Dim ParentCavityID As String
        Dim oDimension As SolidWorks.Interop.sldworks.Dimension
        Dim oPath As SolidWorks.Interop.sldworks.MathPoint
        Dim swSketchPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim oAxis As SolidWorks.Interop.sldworks.MathVector
        Dim strSelFaceSide As String = ""
        Dim IsBBLayout As Boolean = True
        Dim ParentSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim oStructure As VESTCavityStructure980.CCavityStructure = Nothing
        Dim ColVarient As Collection = New Collection
        Dim colobject As New Collection
        Dim ctr As Short = 0
        Dim oPt1, oPt0, pPoint, oOriginPt As SolidWorks.Interop.sldworks.MathPoint
        Dim objsegment0, objsegment2 As SolidWorks.Interop.sldworks.SketchSegment
        Dim circleDiaOrign, angleOrign As Double
        Dim oSegStartPt, oSegEndPt, peakPt, peakPt1 As SolidWorks.Interop.sldworks.MathPoint
        Dim mpVector As SolidWorks.Interop.sldworks.MathVector
        Dim oDim, oDimension1 As SolidWorks.Interop.sldworks.Dimension
        Dim sktPt As SolidWorks.Interop.sldworks.MathPoint
        Dim swSketchOrigin As SolidWorks.Interop.sldworks.SketchPoint
        Dim objplane As SolidWorks.Interop.sldworks.RefPlane
        Dim MultipleOringColl As Collection = Nothing
        Dim MultipleUnderCutColl As Collection = Nothing
        Dim strPortAppName As String = cavityStructure.PortApplicationName
        Dim swAttribute As SolidWorks.Interop.sldworks.Attribute
        Dim swAttributeDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim InsertRingsIntoArray(6) As String
        Dim mAttCntr As Short
        Dim strUniqueAttName As String
        Dim paramCavId As SolidWorks.Interop.sldworks.Parameter
        Dim bDeleteSuccessful As Boolean = True
        Dim minmaxvisibility(1) As Integer
        Dim minmaxVisibility1(1) As Integer
        Dim material1(8) As Double
        Dim oTargetSketchPoint As SolidWorks.Interop.sldworks.MathPoint = Nothing
        Dim oSelObjects() As Object = Nothing
        Dim cpSketchFeature As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim bFailed As Boolean = False
        Dim cpSketch As SolidWorks.Interop.sldworks.SketchPoint = Nothing
        Dim oInvMathTransform As SolidWorks.Interop.sldworks.MathTransform
        Dim oMathUtility As SolidWorks.Interop.sldworks.MathUtility
        Dim swSketchRelMan As SolidWorks.Interop.sldworks.SketchRelationManager
        Dim objSketchRelation As SolidWorks.Interop.sldworks.SketchRelation
        Dim objsegment3 As SolidWorks.Interop.sldworks.SketchSegment
        Dim oDimension2, oDimensionTop, swDimension As SolidWorks.Interop.sldworks.Dimension
        Dim oDimname1, oDimensionName, oDimensionName1 As String
        Dim bErrorWarning As Boolean = False
        Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
        Dim oCavity As New CavityByRevolution(swApp, oPartDoc, oLengthUnit)
        Dim oUtility As New classes.Utility
        oCavity.CreateAxisPlanes()
        ' The envelope angle comes from the parent footprint's data, not the child's, and
        ' overwrites the child structure's value.
        cavityStructure.FPEnvelopeAngle = evaluateCircleDia(oFPData.FPEnvelopeAngle)
        strCavityFeatureName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
        strAttName = "Att" & strCavityFeatureName
        LengthUnit = oLengthUnit
        oMathUtility = swApp.GetMathUtility
        ' The parent's footprint flag and cavity ID go into the attribute later in place of the
        ' child's sun flag and ID.
        bCreateSketchOnParentFaceA = oParentCavData.IsFootPrint
        ParentCavityID = oParentCavData.CavityID
        oAxis = oMathUtility.CreateVector(oSelectionFace.Normal)
        strSelFaceSide = CommonFunctions.DecideActualFaceSide(oSelectionFace)
        swSelMgr = oPartDoc.SelectionManager
        swSelData = swSelMgr.CreateSelectData

        ' The parent's selection sketch holds the footprint points; the selection point must
        ' coincide with one of them.
        If oParentCavData.GetFootPrintSelectionSketch(oSelectionSketch) Then
            oSelectionFpFeature = oSelectionSketch
        End If
        If Not oSelectionSketch Is Nothing Then
            pPoints = oSelectionSketch.GetSketchPoints()
            '#--- Get the FootPrint Sketch In Which Selection point exist ---#
            If GetTargetSketchPoint(oSelectionPoint, oSelectionSketch, swSketchPt, oMathUtility, oInsertPoint) Then

            End If
            '#----------------------------------------------------------------#
            If swSketchPt Is Nothing Then
                Exit Function
            End If
        End If
        ' Same depth rule as the parent: combined circle depths minus Free3 or the LSDepth height
        ' for a sun cavity, zero otherwise.
        If cavityStructure.IsSunCavity Then
            Cavityheight = 0 : dd = 0
            If evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                Cavityheight = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.LSDepth), oLengthUnit)
            Else
                Cavityheight = 0
            End If
            a = cavityStructure.LSCircleNumber
            dd = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Depth) + evaluateCircleDia(cavityStructure.GetCircleDepth(a)), oLengthUnit)

            If cavityStructure.Free3 <> "" Then
                dblDist = dd - oUtility.ChangeValueInInternalUnit(CDbl(cavityStructure.Free3), oLengthUnit)
            Else
                dblDist = dd - Cavityheight
            End If
        Else
            dblDist = 0
        End If

        'Create Cavity with Angle Beta, greater than 0
        If cavityStructure.AngleBeta > 0 Or IsFeatureFailedCutOrCopy = True Then
            ' The cut/copy module's failed-feature flag, set by the caller, lets a rebuild proceed
            ' even when AngleBeta is not positive.
            Try

                ' The selection point is replaced by the exact footprint sketch point mapped to
                ' model space, so the child sits on that point and not on the picked location.
                boolstatus = oSelectionFpFeature.Select2(False, 0)
                oPartDoc.EditSketch()
                oMathTransform = oSelectionSketch.ModelToSketchTransform
                FPSketchPT = swSketchPt
                oCavity.ConvertSketchPointtoMathPoint(swSketchPt, oSelectionPoint)
                oSelectionPoint = oSelectionPoint.MultiplyTransform(oMathTransform.Inverse)
                oPartDoc.InsertSketch2(True)
                swEntity = oSelectionFace
                boolstatus = swEntity.Select4(False, swSelData)
                swEntity = Nothing

                ' Zero-offset plane whose D1 is then set to dblDist, as in the parent.
                oOffsetRefPlane = oPartDoc.CreatePlaneAtOffset3(oUtility.ChangeValueInInternalUnit(0, LengthUnit), False, False)

                objoffsetplane = oPartDoc.Extension.GetLastFeatureAdded

                oDimension = objoffsetplane.Parameter("D1")

                dimName = oDimension.Name
                oDimension.SetSystemValue3(dblDist, 1, "")
                oDimension = Nothing

                Dim strCavityName As String
                Dim ovector As SolidWorks.Interop.sldworks.MathVector
                Dim obj As classes.CavityData
                Dim objColorCavity As VESTColorCavity980.Coloring
                If oCavity.AddRefIDToFeature(objoffsetplane, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

                Else
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                objoffsetplane.SetUIState(1, True)
                oPartDoc.ClearSelection2(True)
                If objoffsetplane.Select2(False, 0) Then
                    oPartDoc.InsertSketch2(True)
                    oSelectionSketch = oPartDoc.GetActiveSketch2
                    swSketchRelMan = oSelectionSketch.RelationManager
                    oCavity.swSketchRelMan = swSketchRelMan

                    oMathTransform = oSelectionSketch.ModelToSketchTransform
                    oInvMathTransform = oMathTransform.Inverse
                    oPt = oSelectionPoint.MultiplyTransform(oMathTransform)
                    swSketchPoint = oPartDoc.CreatePoint2(0, 0, 0)
                    oPartDoc.InsertSketch2(True)
                    objFeature = oPartDoc.Extension.GetLastFeatureAdded

                    'Note: SelectByID2 method select the top most sketch even if it is not active.
                    objFeature.Select2(False, 0)
                    ' The placement sketch's origin point is translated to the snapped selection
                    ' point, then turned by PI when the probe shows it facing the wrong way.
                    oPartDoc.SketchModifyTranslate(0, 0, oPt.ArrayData(0), oPt.ArrayData(1))

                    oSelectionSketch = objFeature.GetSpecificFeature2
                    strArrayCoodinates = oCavity.AxisToProject(oSelectionSketch)
                    oMathTransform = oSelectionSketch.ModelToSketchTransform

                    If strArrayCoodinates = "X" Then
                        ' The X probe uses 100, not selection x plus 1; only the sign of the
                        ' transformed x matters.
                        pDoublemathPoints(0) = 100
                        pDoublemathPoints(1) = 0
                        pDoublemathPoints(2) = 0

                        oPt0 = oMathUtility.CreatePoint(pDoublemathPoints)

                        oPt0 = oPt0.MultiplyTransform(oMathTransform)
                        If CommonFunctions.DecideFaceSide(oSelectionFace) = "F" Then
                            If oPt0.ArrayData(0) > 0 Then
                                objFeature.Select2(False, 0)
                                oPartDoc.SketchModifyRotate(0, 0, PI)
                            End If
                        Else
                            If oPt0.ArrayData(0) < 0 Then
                                objFeature.Select2(False, 0)
                                oPartDoc.SketchModifyRotate(0, 0, PI)
                            End If
                        End If
                    ElseIf strArrayCoodinates = "Y" Then

                    ElseIf strArrayCoodinates = "Z" Then
                        pDoublemathPoints(0) = 0
                        pDoublemathPoints(1) = 0
                        pDoublemathPoints(2) = 1

                        oPt0 = oMathUtility.CreatePoint(pDoublemathPoints)

                        oPt0 = oPt0.MultiplyTransform(oMathTransform)
                        If CommonFunctions.DecideFaceSide(oSelectionFace) = "E" Then
                            If oPt0.ArrayData(0) > 0 Then
                                objFeature.Select2(False, 0)
                                oPartDoc.SketchModifyRotate(0, 0, PI)
                            End If
                        Else
                            If oPt0.ArrayData(0) < 0 Then
                                objFeature.Select2(False, 0)
                                oPartDoc.SketchModifyRotate(0, 0, PI)
                            End If
                        End If
                    End If
                    oPt0 = Nothing
                    oPartDoc.EditSketch()
                    'Assinging the sketch at feature level
                    oSelectionSketch = oPartDoc.GetActiveSketch2
                    ' The last point of the reopened sketch is taken as the placement point and
                    ' made coincident with the footprint's sketch point, linking child to parent.
                    pPoints = oSelectionSketch.GetSketchPoints()
                    swSketchPoint = pPoints(UBound(pPoints))
                    oMathTransform = oSelectionSketch.ModelToSketchTransform
                    oInvMathTransform = oMathTransform.Inverse
                    objSketchRelation = oCavity.AddRelationOfType(swSketchPoint, FPSketchPT, swConstraintType_e.swConstraintType_COINCIDENT)
                    pDoublemathPoints(0) = swSketchPoint.X : pDoublemathPoints(1) = swSketchPoint.Y : pDoublemathPoints(2) = swSketchPoint.Z

                    oPt1 = oMathUtility.CreatePoint(pDoublemathPoints)
                    oPt1 = oPt1.MultiplyTransform(oInvMathTransform)
                    oOriginPt = oPt1
                    pPoint = oCavity.GetPointPerToFace(oOriginPt, oAxis, 1)

                    ' Helper lines are 4/9 of circle 0's diameter here; for 0.009 that gives 0.004
                    ' before halving.
                    circleDiaOrign = (oUtility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit) * 4 / 9)
                    angleOrign = 10 * PI / 180
                    objsegment0 = oPartDoc.CreateLine2(swSketchPoint.X, swSketchPoint.Y, 0, swSketchPoint.X + circleDiaOrign * Math.Cos(angleOrign) / 2, swSketchPoint.Y + circleDiaOrign * Math.Sin(angleOrign) / 2, 0)
                    swSketchPt = objsegment0.GetStartPoint2

                    swSketchPt0 = objsegment0.GetEndPoint2

                    objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    If objDisplayDimension Is Nothing Then
                        objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    End If
                    If objDisplayDimension Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    objSketchRelation = oCavity.AddRelationOfType(swSketchPt, swSketchPoint, swConstraintType_e.swConstraintType_COINCIDENT)
                    objsegment = oPartDoc.CreateLine2(swSketchPt.X, swSketchPt.Y, 0, swSketchPoint.X + circleDiaOrign * Math.Cos(PI / 2 + angleOrign) / 2, swSketchPoint.Y + circleDiaOrign * Math.Sin(PI / 2 + angleOrign) / 2, 0)
                    objsegment2 = oPartDoc.CreateLine2(swSketchPt.X, swSketchPt.Y, 0, swSketchPt0.X + circleDiaOrign / 2, swSketchPt0.Y, 0)
                    objsegment3 = oPartDoc.CreateLine2(swSketchPt.X, swSketchPt.Y, 0, swSketchPt.X + circleDiaOrign * Math.Cos(angleOrign + PI / 3) / 2, swSketchPt.Y + circleDiaOrign * Math.Sin(angleOrign + PI / 3) / 2, 0)
                    swSketchPt = objsegment.GetStartPoint2

                    swSketchPt0 = objsegment.GetEndPoint2

                    objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    If objDisplayDimension Is Nothing Then
                        objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    End If
                    If objDisplayDimension Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    swSketchPt = objsegment2.GetStartPoint2

                    swSketchPt0 = objsegment2.GetEndPoint2

                    objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    If objDisplayDimension Is Nothing Then
                        objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    End If
                    If objDisplayDimension Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    swSketchPt = objsegment3.GetStartPoint2

                    swSketchPt0 = objsegment3.GetEndPoint2

                    objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    If objDisplayDimension Is Nothing Then
                        objDisplayDimension = oCavity.CreateDimensionNew(swSketchPt, swSketchPt0, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    End If
                    If objDisplayDimension Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    objsegment2.ConstructionGeometry = True

                    If strArrayCoodinates = "X" Then
                        oCavity.AddRelationOfType(oCavity.XAxis, objsegment2, swConstraintType_e.swConstraintType_PARALLEL)
                    ElseIf strArrayCoodinates = "Y" Then
                        oCavity.AddRelationOfType(oCavity.YAxis, objsegment2, swConstraintType_e.swConstraintType_PARALLEL)
                    ElseIf strArrayCoodinates = "Z" Then
                        oCavity.AddRelationOfType(oCavity.ZAxis, objsegment2, swConstraintType_e.swConstraintType_PARALLEL)
                    Else
                        MsgBox(resManager.GetString("ProblemWithModelData"), MsgBoxStyle.Critical, "MDTools")
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    oCavity.AddRelationOfType(objsegment0, objsegment, swConstraintType_e.swConstraintType_PERPENDICULAR)

                    swSketchPt = objsegment0.GetEndPoint2

                    swSketchPt0 = objsegment2.GetEndPoint2

                    objDisplayDimension = oCavity.CreateDimensionNew(objsegment0, objsegment2, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    If objDisplayDimension Is Nothing Then
                        objDisplayDimension = oCavity.CreateDimensionNew(objsegment0, objsegment2, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    End If
                    If objDisplayDimension Is Nothing Then
                        objDisplayDimension = oCavity.CreateDimensionNew(objsegment0, objsegment2, (swSketchPt.X + swSketchPt0.X) / 2.0, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    End If
                    If objDisplayDimension Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    swDimension = objDisplayDimension.GetDimension
                    oDimensionName = swDimension.Name
                    oDimension1 = objDisplayDimension.GetDimension
                    oDim = oDimension1
                    ' For cavity types BH and LP the segment0 angle dimension keeps its drawn
                    ' value; all other types set it to 0.
                    If Not (cavityStructure.CavityType.ToUpperInvariant.Trim = "BH" Or cavityStructure.CavityType.ToUpperInvariant.Trim = "LP") Then
                        oDim.Value = 0
                    End If
                    swSketchPt = objsegment2.GetEndPoint2

                    swSketchPt0 = objsegment3.GetEndPoint2

                    objDisplayDimension = oCavity.CreateDimensionNew(objsegment2, objsegment3, swSketchPt.X, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    If objDisplayDimension Is Nothing Then
                        objDisplayDimension = oCavity.CreateDimensionNew(objsegment2, objsegment3, swSketchPt.X, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    End If
                    If objDisplayDimension Is Nothing Then
                        ' A third attempt swaps the two segments' order before giving up with
                        ' False.
                        objDisplayDimension = oCavity.CreateDimensionNew(objsegment3, objsegment2, swSketchPt.X, (swSketchPt.Y + swSketchPt0.Y) / 2.0, 0, oInvMathTransform, False)
                    End If
                    If objDisplayDimension Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    oDimension2 = objDisplayDimension.GetDimension
                    oDimensionName1 = oDimension2.Name
                    ' The objsegment3 angle is set to 0 and, unlike the parent, no footprint
                    ' rotation is applied.
                    oDimension2.Value = 0

                    pDoublemathPoints(0) = objsegment.GetStartPoint2.X
                    pDoublemathPoints(1) = objsegment.GetStartPoint2.Y
                    pDoublemathPoints(2) = objsegment.GetStartPoint2.Z
                    oSegStartPt = oMathUtility.CreatePoint(pDoublemathPoints)
                    oSegStartPt = oSegStartPt.MultiplyTransform(oInvMathTransform)

                    pDoublemathPoints(0) = objsegment.GetEndPoint2.X
                    pDoublemathPoints(1) = objsegment.GetEndPoint2.Y
                    pDoublemathPoints(2) = objsegment.GetEndPoint2.Z
                    oSegEndPt = oMathUtility.CreatePoint(pDoublemathPoints)
                    oSegEndPt = oSegEndPt.MultiplyTransform(oInvMathTransform)

                    pDoublemathPoints(0) = objsegment3.GetStartPoint2.X
                    pDoublemathPoints(1) = objsegment3.GetStartPoint2.Y
                    pDoublemathPoints(2) = objsegment3.GetStartPoint2.Z
                    peakPt = oMathUtility.CreatePoint(pDoublemathPoints)
                    peakPt = peakPt.MultiplyTransform(oInvMathTransform)

                    pDoublemathPoints(0) = objsegment3.GetEndPoint2.X
                    pDoublemathPoints(1) = objsegment3.GetEndPoint2.Y
                    pDoublemathPoints(2) = objsegment3.GetEndPoint2.Z
                    peakPt1 = oMathUtility.CreatePoint(pDoublemathPoints)
                    peakPt1 = peakPt1.MultiplyTransform(oInvMathTransform)

                    oPartDoc.InsertSketch2(True)
                Else
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                ' The placement sketch is found as the feature after the offset plane, tagged, and
                ' kept in oFeat0 so it can be hidden at the end.
                objFeature = objoffsetplane.GetNextFeature
                oFeat0 = objFeature

                If oCavity.AddRefIDToFeature(objFeature, "PLANEPLACEMENTSKETCH-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

                Else
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function

                End If

                boolstatus = objsegment.Select4(False, swSelData)

                boolstatus = oPartDoc.Extension.SelectByID2(objoffsetplane.Name, "PLANE", 0, 0, 0, True, 0, Nothing, 0)

                ' Work plane square to the offset plane through objsegment; its D1 is later set to
                ' 90 - AngleBeta.
                objplane = oPartDoc.CreatePlaneAtAngle3(PI / 2, False, False)
                objWorkPlane = oPartDoc.Extension.GetLastFeatureAdded
                oDimensionTop = objWorkPlane.Parameter("D1")
                oDimname1 = oDimensionTop.Name


                If oCavity.AddRefIDToFeature(objWorkPlane, "WORKPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

                Else
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function

                End If
                objWorkPlane.SetUIState(1, True)

                If objWorkPlane.Select2(False, 0) Then

                    'Create LockPlane Sketch at Angle Beta
                    oPartDoc.InsertSketch2(True)
                    oSelectionSketch = oPartDoc.GetActiveSketch2
                    ' Matrices Math
                    oMathTransform = oSelectionSketch.ModelToSketchTransform

                    oPt = oPt1.MultiplyTransform(oMathTransform)

                    oSegStartPt = oSegStartPt.MultiplyTransform(oMathTransform)
                    oSegEndPt = oSegEndPt.MultiplyTransform(oMathTransform)

                    pDoublemathPoints(0) = oSegEndPt.ArrayData(0) - oSegStartPt.ArrayData(0)
                    pDoublemathPoints(1) = oSegEndPt.ArrayData(1) - oSegStartPt.ArrayData(1)
                    pDoublemathPoints(2) = oSegEndPt.ArrayData(2) - oSegStartPt.ArrayData(2)

                    mpVector = oMathUtility.CreateVector(pDoublemathPoints)
                    mpVector = mpVector.Normalise
                    ' The arccos result is rounded to seven decimals before the cosine and sine
                    ' corrections, which work as in the parent.
                    dblAngle = Math.Round(oUtility.ArcCos(Math.Round(mpVector.ArrayData(0), 7)), 7)

                    ' The end points are mapped back to model space after the direction is taken;
                    ' the angle is already fixed.
                    oSegStartPt = oSegStartPt.MultiplyTransform(oMathTransform.Inverse)

                    oSegEndPt = oSegEndPt.MultiplyTransform(oMathTransform.Inverse)

                    If IsTendsToZero(CDbl(Math.Round(oUtility.CosAngle(dblAngle), 5) - Math.Round(mpVector.ArrayData(0), 5))) Then

                    Else
                        dblAngle = PI - dblAngle
                    End If
                    If IsTendsToZero(CDbl(Math.Round(oUtility.SinAngle(dblAngle), 5) - Math.Round(mpVector.ArrayData(1), 5))) Then

                    Else
                        dblAngle = 2 * PI - dblAngle
                    End If

                    swSketchOrigin = oPartDoc.CreatePoint2(0, 0, 0)

                    pDoublemathPoints(0) = 0
                    pDoublemathPoints(1) = 1
                    pDoublemathPoints(2) = 0

                    sktPt = oMathUtility.CreatePoint(pDoublemathPoints)
                    oPartDoc.InsertSketch2(True)

                    objFeature = oPartDoc.Extension.GetLastFeatureAdded()
                    boolstatus = objFeature.Select2(False, 0)

                    oPartDoc.SketchModifyTranslate(0, 0, oPt.ArrayData(0), oPt.ArrayData(1))

                    ' As in the parent: with angle 0 the sketch is flipped unless x is 1,
                    ' otherwise it is rotated; then it is flipped again if pPoint does not land on
                    ' (0, 1, 0).
                    If dblAngle = 0 Then
                        If IsTendsToZero(CDbl(Math.Round(mpVector.ArrayData(0), 5) - 1)) Then

                        Else
                            oPartDoc.SketchModifyFlip(1)
                        End If
                    Else
                        oPartDoc.SketchModifyRotate(0, 0, dblAngle)
                    End If

                    'Assinging the sketch at feature level
                    oSelectionSketch = objFeature.GetSpecificFeature2
                    oMathTransform = oSelectionSketch.ModelToSketchTransform
                    pPoint = pPoint.MultiplyTransform(oMathTransform)
                    If oCavity.IsPointsEqual(pPoint, sktPt) Then

                    Else
                        oPartDoc.SketchModifyFlip(2)

                    End If
                    boolstatus = objFeature.Select2(False, 0)
                    oPartDoc.EditSketch()

                    'Create Cavity with Angle Beta
                    cavityStructure.IsFootPrint = True
                    ' The caller's structure is marked as a footprint before the profile is drawn.
                    ' Being ByRef, the caller keeps this change.
                    If Not oCavity.CreateCavityWithParam(cavityStructure, swSketchPoint, oSketchSeg0, objsegment) Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If
                Else
                    If Not bErrorWarning Then
                        MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), MsgBoxStyle.Critical, "MDTools")
                    End If
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                ' The profile sketch is checked with CheckFeatureUse and revolved about its Line1
                ' as in the parent, with failed-feature creation switched on only around the cut.
                objFeature = oPartDoc.Extension.GetLastFeatureAdded

                strCavityName = objFeature.Name
                oSelectionSketch = objFeature.GetSpecificFeature2
                If oSelectionSketch.CheckFeatureUse(13, bReturn, bReturn0) = 0 Then
                    oFeatMgr = oPartDoc.FeatureManager
                    oPartDoc.ClearSelection2(True)
                    swApp.AllowFailedFeatureCreation(True)

                    swSelMgr.EnableContourSelection = True

                    boolstatus = oPartDoc.Extension.SelectByID2(strCavityName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    swSelMgr.EnableContourSelection = False
                    boolstatus = oPartDoc.Extension.SelectByID2("Line1@" & strCavityName, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)
                    oFeat1 = oFeatMgr.FeatureRevolveCut(2 * PI, False, 0, 0, 0, True, True)

                    If oFeat1 Is Nothing Then
                        swApp.AllowFailedFeatureCreation(False)

                        If Not bErrorWarning Then
                            MsgBox(resManager.GetString("UnableToCreateCavity") & vbCrLf & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), MsgBoxStyle.Critical, "MDTools")
                        End If
                        CreateChildInclinedCavityFromStructureDataHole = False

                        Exit Function

                    End If

                    swApp.AllowFailedFeatureCreation(False)
                Else
                    If Not bErrorWarning Then
                        MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.Critical, "MDTools")
                    End If
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                'Naming the cavity feature
                oFeat1.Name = strCavityFeatureName

                ' Naming uses the component-port name directly; then the work plane is tilted to
                ' 90 - AngleBeta when AngleBeta is nonzero.
                If Not cavityStructure.AngleBeta = 0 Then
                    oDimensionTop.Value = (90 - cavityStructure.AngleBeta)
                End If
                ReDim Preserve oArrCuts(iCounter)
                oArrCuts(iCounter) = oFeat1
                iCounter = iCounter + 1
                swAttributeDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")
                mAttCntr = 1
                strUniqueAttName = strAttName
                ' The attribute name comes from the local strAttName, made unique with -1, -2 and
                ' so on. The caller's Attname is not used.
                While oPartDoc.FeatureManager.IsNameUsed(1, strUniqueAttName)
                    strUniqueAttName = strAttName & "-" & mAttCntr
                    mAttCntr += 1
                End While
                strAttName = strUniqueAttName
                ' Attribute creation mirrors the parent, but passes the parent's cavity ID and
                ' footprint flag instead of the child's.
                swAttribute = swAttributeDef.CreateInstance5(oPartDoc, oFeat1, strAttName, swInConfigurationOpts_e.swThisConfiguration, 1)

                If swAttribute Is Nothing Then
                    CreateAttributeFromCavityStructNew(cavityStructure, swAttributeDef)

                    swAttribute = swAttributeDef.CreateInstance5(oPartDoc, oFeat1, strAttName, swInConfigurationOpts_e.swThisConfiguration, 1)
                    If AddAttributeFromCavityStruct(cavityStructure, oCavity.oParametersName, swAttribute, ParentCavityID, oDimensionName, oDimname1, dimName, oDimensionName1, oCavity.oPortDimParametersName, bCreateSketchOnParentFaceA) Then

                    Else
                        If Not bErrorWarning Then
                            MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        End If
                    End If
                Else

                    paramCavId = swAttribute.GetParameter("CavityID")

                    If paramCavId Is Nothing Then
                        boolstatus = swAttribute.Delete(True)
                        CreateAttributeFromCavityStructNew(cavityStructure, swAttributeDef)

                        swAttribute = swAttributeDef.CreateInstance5(oPartDoc, oFeat1, strAttName, swInConfigurationOpts_e.swThisConfiguration, 1)
                        If AddAttributeFromCavityStruct(cavityStructure, oCavity.oParametersName, swAttribute, ParentCavityID, oDimensionName, oDimname1, dimName, oDimensionName1, oCavity.oPortDimParametersName, bCreateSketchOnParentFaceA) Then

                        Else
                            If Not bErrorWarning Then
                                MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        End If
                    End If
                End If
                swAttribute = Nothing
                swAttributeDef = Nothing
                ' The new cut is returned through oCavFeat; its axis and model-space centre are
                ' written into the structure.
                oCavFeat = oFeat1

                oMathTransform = oSelectionSketch.ModelToSketchTransform
                oMathTransform = oMathTransform.Inverse

                pDoublemathPoints(0) = swSketchPoint.X
                pDoublemathPoints(1) = swSketchPoint.Y
                pDoublemathPoints(2) = swSketchPoint.Z
                oPath = oMathUtility.CreatePoint(pDoublemathPoints)
                oPath = oPath.MultiplyTransform(oMathTransform)

                '#----------------------------------------- Inclined Cavity Code End ---------------------------------------------------#

                ovector = Nothing
                oCavity.GetCavityAxis(oSketchSeg0, ovector, oMathTransform)
                cavityStructure.SetCavityAxis(ovector)
                cavityStructure.SetCavityCenterModelCord(oPath)

                obj = New classes.CavityData(swApp, oCavFeat, oPartDoc, LengthUnit)
                ' Alpha is written to the cavity data as text only when it rounds to nonzero at
                ' one decimal place.
                If Not Math.Round(cavityStructure.AngleAlpha, 1) = 0.0 Then
                    obj.AngleAlpha = CStr(cavityStructure.AngleAlpha)
                End If
                obj = Nothing
                objColorCavity = New VESTColorCavity980.Coloring(swApp, oPartDoc, LengthUnit)
                If objColorCavity.ColorCavityWithCavityObject(oFeat1, "", Nothing, Nothing, True) Then

                End If
            Catch ex As Exception
                ' Any exception turns failed-feature creation back off and is shown; the cleanup
                ' below runs afterwards.
                swApp.AllowFailedFeatureCreation(False)
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                objWorkPlane = Nothing
                objsegment = Nothing
                oSketchSeg0 = Nothing
            End Try
            ' The placement sketch is hidden and selection cleared whether the creation finished
            ' or failed.
            If Not oFeat0 Is Nothing Then
                oFeat0.Select2(False, 0)
                oPartDoc.BlankSketch()
            End If

            oPartDoc.ClearSelection2(True)
            oSketchSeg0 = Nothing
            objsegment = Nothing
            objWorkPlane = Nothing

        End If

    End Function
    ''' <summary>
    ''' Finds the sketch point that coincides with a model-space point. The point is mapped into
    ''' sketch coordinates, returned in oInsertPoint, and compared with each sketch point; the first
    ''' match is returned in oSketchPoint. Callers pass oSketchPoint as Nothing, since it is
    ''' assigned only on a match.
    ''' </summary>
    Public Function GetTargetSketchPoint(ByVal oTargetPoint As SolidWorks.Interop.sldworks.MathPoint, ByVal swSelectionFpSketch As SolidWorks.Interop.sldworks.Sketch, _
                                         ByRef oSketchPoint As SolidWorks.Interop.sldworks.SketchPoint, ByVal swMathUtil As SolidWorks.Interop.sldworks.MathUtility, ByRef oInsertPoint As SolidWorks.Interop.sldworks.MathPoint) As Boolean
        Dim oFaceeSketchPts As Object()
        oFaceeSketchPts = swSelectionFpSketch.GetSketchPoints2
        Dim dblMethPoint(2) As Double
        Dim oMathPoint0 As SolidWorks.Interop.sldworks.MathPoint

        Dim oMathTransform As SolidWorks.Interop.sldworks.MathTransform = swSelectionFpSketch.ModelToSketchTransform
        ' oInsertPoint receives the point in sketch coordinates, not model coordinates, even when
        ' no match is found.
        oTargetPoint = oTargetPoint.MultiplyTransform(oMathTransform)
        oInsertPoint = oTargetPoint
        For Each SketchPT As SolidWorks.Interop.sldworks.SketchPoint In oFaceeSketchPts
            dblMethPoint(0) = SketchPT.X
            dblMethPoint(1) = SketchPT.Y
            dblMethPoint(2) = SketchPT.Z

            oMathPoint0 = swMathUtil.CreatePoint(dblMethPoint)
            ' Each coordinate difference is rounded to five decimals before IsTendsToZero. A
            ' difference of 3.1e-9 rounds to 0, so such points count as the same.
            If IsTendsToZero(CDbl(Math.Round(oTargetPoint.ArrayData(0) - oMathPoint0.ArrayData(0), 5))) And IsTendsToZero(CDbl(Math.Round(oTargetPoint.ArrayData(1) - oMathPoint0.ArrayData(1), 5))) And _
               IsTendsToZero(CDbl(Math.Round(oTargetPoint.ArrayData(2) - oMathPoint0.ArrayData(2), 5))) Then
                oSketchPoint = SketchPT
                Exit For
            End If
        Next

        ' True means a sketch point was found at the target; False leaves oSketchPoint as the
        ' caller passed it.
        If Not oSketchPoint Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
End Class
