Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VelneNex

''' <summary>
''' The add-in the CAD host loads. ConnectToSW keeps the application and registers one command per
''' entry point with the host's command manager; each command's callback takes the active part and
''' starts its entry point in VelneNex. The host hands the add-in no access code, so every command that
''' checks the licence goes through that check.
''' </summary>
Public Class SwAddin
    Implements SolidWorks.Interop.swpublished.SwAddin

    ''' <summary>
    ''' The group is created and later removed under this same ID, so ConnectToSW and
    ''' DisconnectFromSW must keep using one value.
    ''' </summary>
    Private Const MainCmdGroupID As Integer = 5
    Private Const AccessCode As String = ""
    Private swApp As SldWorks
    Private iCmdMgr As CommandManager
    Private addinID As Integer

    ''' <summary>The commands: name, then the callback that runs it.</summary>
    Private Shared ReadOnly Commands As String()() = {
        New String() {"Connect Cavities", "ConnectCavities"},
        New String() {"Copy Cavity", "CopyCavity"},
        New String() {"Locate Cavity", "LocateCavity"},
        New String() {"Insert Cross-Drill Plug", "InsertXDrillPlug"},
        New String() {"Cut and Paste Cavity", "CutAndPaste"},
        New String() {"Swap Cavities", "SwapCavities"},
        New String() {"Insert Cavity", "InsertCavity"},
        New String() {"Align Cavities", "AlignCavities"},
        New String() {"Show/Hide Cavity IDs", "ShowHideCavityID"},
        New String() {"Show/Hide Footprint Envelopes", "ShowHideFPEnvelope"},
        New String() {"Show/Hide Cavity Centres", "HideUnHideCavitiesCenter"},
        New String() {"Delete Cavity", "DeleteCavity"},
        New String() {"Suppress/Unsuppress Cavity", "SuppressCavity"},
        New String() {"Rotate Footprint", "RotateFootprint"},
        New String() {"Insert Mounting Holes", "InsertMountingHoles"},
        New String() {"Move Cavity", "MoveCavity"},
        New String() {"Add Drill", "AddDrill"},
        New String() {"Add Counterbore", "AddCounterBore"},
        New String() {"Insert Offset Hole", "InsertOffsetHole"},
        New String() {"Insert Orifice Plug", "InsertOrificePlug"},
        New String() {"Replace Cavity", "ReplaceCavity"},
        New String() {"Replace All Similar Cavities", "ReplaceAllCavity"},
        New String() {"Select Cavities to Delete", "SelectCavitiesToDelete"},
        New String() {"Select Cavities to Suppress", "SelectCavitiesToSuppress"},
        New String() {"Edit Cavity", "EditCavity"},
        New String() {"Insert Mounting Hole (Library)", "InsertMountingHole"}}

    ''' <summary>
    ''' Runs once when the host loads the add-in. It registers the callback object first, then
    ''' builds a single command group whose items come from Commands in array order, and only then
    ''' activates it.
    ''' </summary>
    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.ConnectToSW
        swApp = ThisSW
        addinID = Cookie
        ' Makes this instance the target of the command callbacks, so each callback string in
        ' Commands must exactly match a public Sub name on this class or the command does nothing.
        swApp.SetAddinCallbackInfo(0, Me, addinID)
        iCmdMgr = swApp.GetCommandManager(Cookie)
        Dim cmdGroupErr As Integer
        ' The same Cookie that identified the add-in above is used to get its command manager.
        Dim cmdGroup As CommandGroup = iCmdMgr.CreateCommandGroup2(MainCmdGroupID, "MDTools", "MDTools", "MDTools", -1, True, cmdGroupErr)
        For i As Integer = 0 To Commands.Length - 1
            ' Each row supplies the item's name, hint and tooltip (all the same text) and its
            ' callback name. The user ID is the row index, so inserting or reordering rows shifts
            ' the IDs of the items after it.
            cmdGroup.AddCommandItem2(Commands(i)(0), -1, Commands(i)(0), Commands(i)(0), 0, Commands(i)(1), "", i, 3)
        Next
        ' Menu and toolbar flags are set after every item is added and before Activate, which
        ' builds the UI from what the group holds at that point.
        cmdGroup.HasToolbar = True
        cmdGroup.HasMenu = True
        cmdGroup.Activate()
        Return True
    End Function

    ''' <summary>
    ''' Undoes ConnectToSW by removing the group under the ID it was created with, then drops the
    ''' application reference.
    ''' </summary>
    Public Function DisconnectFromSW() As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.DisconnectFromSW
        iCmdMgr.RemoveCommandGroup(MainCmdGroupID)
        swApp = Nothing
        Return True
    End Function

    Private ReadOnly Property Model As ModelDoc2
        Get
            ' Read from the host on every access, so each command works on whichever document is
            ' active when it runs.
            Return swApp.ActiveDoc
        End Get
    End Property

    Private ReadOnly Property LengthUnit As swLengthUnit_e
        Get
            ' Builds a new LayoutVariables on each read, so the unit is queried afresh for the
            ' current model every time.
            Return New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, Model).getMDToolsUnitOfMeasurement(swApp, Model, True)
        End Get
    End Property

    ''' <summary>The objects selected in the host, in the order they were picked.</summary>
    Private Function SelectedObjects() As Collection
        Dim coll As New Collection
        Dim selMgr As SelectionMgr = Model.SelectionManager
        ' Selection indices start at 1, and mark -1 counts and fetches objects regardless of their
        ' selection mark.
        For i As Integer = 1 To selMgr.GetSelectedObjectCount2(-1)
            coll.Add(selMgr.GetSelectedObject6(i, -1))
        Next
        Return coll
    End Function

    ''' <summary>The picked cavities: a picked face stands for the feature it belongs to.</summary>
    Private Function SelectedCavities() As Collection
        Dim coll As New Collection
        For Each obj As Object In SelectedObjects()
            ' A face is replaced by its owning feature, and anything that is neither a face nor a
            ' feature is dropped. Two faces of one feature put that feature in the collection
            ' twice, because nothing removes duplicates.
            If TypeOf obj Is Face2 Then obj = CType(obj, Face2).GetFeature
            If TypeOf obj Is Feature Then coll.Add(obj)
        Next
        Return coll
    End Function

    ''' <summary>
    ''' Returns the first Feature in pick order, or Nothing if none was picked. Unlike
    ''' SelectedCavities, a picked face is not converted, so a face-only selection yields Nothing.
    ''' </summary>
    Private Function SelectedFeature() As Feature
        For Each obj As Object In SelectedObjects()
            If TypeOf obj Is Feature Then Return obj
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Each command gets a fresh EditCavity bound to the current application and active model, so
    ''' no state carries over between commands.
    ''' </summary>
    Private Function EC() As EditCavity
        Return New EditCavity(swApp, Model, AccessCode)
    End Function

    Public Sub ConnectCavities()
        EC().ConnectToCavity(SelectedFeature())
    End Sub

    Public Sub CopyCavity()
        EC().Copy(SelectedFeature())
    End Sub

    Public Sub LocateCavity()
        EC().LocateCavity()
    End Sub

    Public Sub InsertXDrillPlug()
        EC().InsertXDrillPlug()
    End Sub

    Public Sub CutAndPaste()
        EC().CutAndPaste(SelectedFeature())
    End Sub

    ''' <summary>Swaps two cavities picked as cavity, face, cavity, face (each face at its pick point).</summary>
    Public Sub SwapCavities()
        Dim selMgr As SelectionMgr = Model.SelectionManager
        ' With fewer than four picks the command returns silently. Indices 1 to 4 are read by
        ' position, so the picks must be made in exactly the order the summary gives.
        If selMgr.GetSelectedObjectCount2(-1) < 4 Then Exit Sub
        Dim mathUtil As MathUtility = swApp.GetMathUtility
        Dim cav1 As Feature = selMgr.GetSelectedObject6(1, -1)
        Dim face1 As Face2 = selMgr.GetSelectedObject6(2, -1)
        ' The host's pick point on the face is wrapped in a MathPoint so it can be passed on with
        ' its face.
        Dim pt1 As MathPoint = mathUtil.CreatePoint(selMgr.GetSelectionPoint(2))
        Dim cav2 As Feature = selMgr.GetSelectedObject6(3, -1)
        Dim face2 As Face2 = selMgr.GetSelectedObject6(4, -1)
        Dim pt2 As MathPoint = mathUtil.CreatePoint(selMgr.GetSelectionPoint(4))
        EC().CutAndPasteForSwapCavities(cav1, pt1, face1, cav2, pt2, face2)
    End Sub

    Public Sub InsertCavity()
        EC().InsertNewCavity()
    End Sub

    Public Sub AlignCavities()
        EC().AlignCavities(SelectedFeature())
    End Sub

    Public Sub ShowHideCavityID()
        EC().ShowHideCavityID()
    End Sub

    Public Sub ShowHideFPEnvelope()
        EC().ShowHideFPEnvelope()
    End Sub

    Public Sub HideUnHideCavitiesCenter()
        EC().HideUnHideCavitiesCenter()
    End Sub

    Public Sub DeleteCavity()
        ' SelectedCavities already turns any picked face into its feature, so faces and features
        ' can be mixed in the selection.
        EC().deleteCavity(SelectedCavities(), False, True)
    End Sub

    Public Sub SuppressCavity()
        EC().SuppressUnsuppressCavity(SelectedCavities())
    End Sub

    Public Sub RotateFootprint()
        EC().RotateFootprint(SelectedCavities())
    End Sub

    Public Sub InsertMountingHoles()
        EC().InsertMountingHoles()
    End Sub

    Public Sub MoveCavity()
        ' The raw selection is passed on unchanged, with faces and other objects kept as they were
        ' picked.
        EC().MoveCavity(SelectedObjects())
    End Sub

    Private Sub SelectCavity(ByVal command As SelectCavityCalloutID)
        ' GetInstance may return Nothing, in which case no form is shown.
        Dim frm As frmSelectCavity = frmSelectCavity.GetInstance(swApp, Model, AccessCode, command)
        If Not frm Is Nothing Then frm.ShowForm()
    End Sub

    Public Sub AddDrill()
        SelectCavity(SelectCavityCalloutID.AddDrill)
    End Sub

    Public Sub AddCounterBore()
        SelectCavity(SelectCavityCalloutID.AddCounterBore)
    End Sub

    Public Sub InsertOffsetHole()
        SelectCavity(SelectCavityCalloutID.InsertOffsetHole)
    End Sub

    Public Sub InsertOrificePlug()
        SelectCavity(SelectCavityCalloutID.InsertOrificePlugonCavity)
    End Sub

    Public Sub ReplaceCavity()
        SelectCavity(SelectCavityCalloutID.ReplaceCavity)
    End Sub

    Public Sub ReplaceAllCavity()
        SelectCavity(SelectCavityCalloutID.ReplaceAllCavity)
    End Sub

    ''' <summary>frmSelectMultipleCavities: command 3 deletes, command 5 suppresses or unsuppresses.</summary>
    Private Sub SelectMultipleCavities(ByVal command As Short)
        ' Same pattern as SelectCavity: the form is shown only when GetInstance returns an
        ' instance.
        Dim frm As frmSelectMultipleCavities = frmSelectMultipleCavities.GetInstance(swApp, Model, AccessCode, command)
        If Not frm Is Nothing Then frm.showForm()
    End Sub

    Public Sub SelectCavitiesToDelete()
        SelectMultipleCavities(3)
    End Sub

    Public Sub SelectCavitiesToSuppress()
        SelectMultipleCavities(5)
    End Sub

    ''' <summary>Edits the picked cavity: a picked face stands for the feature it belongs to.</summary>
    Public Sub EditCavity()
        Dim cavities As Collection = SelectedCavities()
        If cavities.Count = 0 Then Exit Sub
        ' Collection indices start at 1, so this is the first picked cavity, and any further picks
        ' are ignored.
        Dim feature As Feature = cavities(1)
        Dim frm As frmAddModifyCavity = frmAddModifyCavity.GetInstance(swApp, Model, feature, LengthUnit)
        If Not frm Is Nothing Then frm.ShowForm()
    End Sub

    Public Sub InsertMountingHole()
        ' A new ResManager is handed to the form's shared field before GetInstance, so it is in
        ' place before the form is built.
        frmInsertMountingHole.SetResourceManager(New VestLocalization.ResManager)
        Dim frm As frmInsertMountingHole = frmInsertMountingHole.GetInstance(swApp, Model, LengthUnit)
        If Not frm Is Nothing Then frm.ShowForm()
    End Sub
End Class
