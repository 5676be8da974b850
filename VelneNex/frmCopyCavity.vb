' Copies an existing cavity feature in a SolidWorks part from a modeless dialog. While the
' select-cavity box is checked, each new selection in the part goes through
' oPartDoc_NewSelectionNotify to the parameterless chkSelectCavity_CheckedChanged and then to
' ProcessSelectedCavity. That routine reads the picked feature as CavityData, rejects o-rings,
' undercuts and old cavities, steers slots and footprint children to the feature to copy, and sets
' oCav. OK checks the new IDs, fills oCavityStruct, oCavityStructColl and the slot structures,
' hides the form and opens a location form that receives Me. An ExecuteCopyCavity overload then
' copies the cavity at the point and face stored in mdlInsertCavity and closes the form, whose
' FormClosed cleanup restores the selection filters and clears the shared singleton.
Option Strict Off
Option Explicit On

Imports VESTMDToolsSettings980
Imports SWCommands
Imports VESTCavityStructure980
Imports VESTCheckDesignLevel980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports CavityXSectionControl980
Imports VestLocalization
Imports System.Reflection
Imports VESTColorCavity980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

' This form will be called by  the command
'PURPOSE:      This form is used to copy the existing cavity.The user is required to select a cavity to be used as visual cues
'              for selecting a location and as "template" for determining attributes (Net name and use code) of a copied cavity.
''' <summary>
''' Single-instance modeless dialog. The user picks a template cavity, enters the new IDs, and is
''' then handed to a location form that calls back ExecuteCopyCavity.
''' </summary>
Public Class frmCopyCavity

    ''' <summary>
    ''' Declared WithEvents so that the part's NewSelectionNotify event drives cavity picking. It is
    ''' set from swApp.ActiveDoc, not from the document passed to the constructor.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc

    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    Dim bCavitySelected As Boolean = False
    Dim bFaceSelected As Boolean = False
    ''' <summary>
    ''' Set on Cancel and on close, so that selection events arriving late make
    ''' chkSelectCavity_CheckedChanged return without doing anything.
    ''' </summary>
    Dim isCancel As Boolean = False
    Dim bEnableSelectionThruTransparency As Boolean
    ''' <summary>
    ''' The feature that will be copied. It stays Nothing until a pick is accepted, and OK refuses
    ''' to continue while it is Nothing.
    ''' </summary>
    Dim oCav As Feature
    Dim oface As Face2
    Dim oFacePoint As MathPoint
    ''' <summary>
    ''' Filled by OK with the template cavity's attributes. The ExecuteCopyCavity overloads read
    ''' drill depth, drill diameter and the net name of port 1 from it.
    ''' </summary>
    Dim oCavityStruct As CCavityStructure = New CCavityStructure
    ''' <summary>
    ''' Forming components of a footprint, filled by PopulateFPDataNew or PopulateFPDataNewV3 when
    ''' OK is pressed.
    ''' </summary>
    Dim oCavityStructColl As CCavityStructs = New CCavityStructs
    ''' <summary>
    ''' Slot structure returned by PopulateDataForSlotOfCavity. Its ComponentID is set from
    ''' txtSlotID only when include-slot is checked.
    ''' </summary>
    Dim oSlot As CCavityStructure

    Dim oSlotColl As CCavityStructs = New CCavityStructs

    'SolidWorks application object
    Private swApp As SldWorks
    'SolidWorks model doc
    Private partDoc As ModelDoc2
    'Math Utility Object
    Private swMathUtil As MathUtility
    'Selection Manager object
    Private swSelMgr As SelectionMgr
    'For temporarily store current selection filters
    Private vCurrentSelectionFilters As Object
    'Will be used to store the current selection filter active status
    Private bCurrentSelectionFilterStatus As Boolean
    'Length units, which can be in inches or mm
    Private LengthUnit As swLengthUnit_e
    ''' <summary>
    ''' Public flag: False from Load onward and True once FormClosed has run.
    ''' </summary>
    Public isFormClosed As Boolean

    ''' <summary>
    ''' Stores the app and document, localizes the controls and tooltips, resolves the length unit,
    ''' and saves the current selection filters and their on/off status in fields.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' resManager is shared. A new one is created only if SetResourceManager has not supplied
        ' one or FormClosed has cleared it.
        If resManager Is Nothing Then resManager = New ResManager()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        swApp = Value
        partDoc = oDocument
        oPartDoc = swApp.ActiveDoc
        swMathUtil = swApp.GetMathUtility()
        swSelMgr = partDoc.SelectionManager
        LengthUnit = nLengthUnit
        ' This runs before GetApplySelectionFilter at the end of the constructor, so the stored
        ' status is read after filter application has been switched off here.
        swApp.SetApplySelectionFilter(False)
        oLayoutVariables = New LayoutVariables(swApp, partDoc)
        ' Any unit other than inches or mm is replaced by the database unit. For example, swFEET
        ' with a database unit of "inch" (checked case-insensitively) becomes swINCHES, and any
        ' other database unit gives swMM.
        If Not (LengthUnit = swLengthUnit_e.swINCHES Or LengthUnit = swLengthUnit_e.swMM) Then
            If oLayoutVariables.GetDatabaseUnit(swApp, partDoc, True).ToUpperInvariant = "INCH" Then
                LengthUnit = swLengthUnit_e.swINCHES
            Else
                LengthUnit = swLengthUnit_e.swMM
            End If
        End If
        vCurrentSelectionFilters = swApp.GetSelectionFilters()
        bCurrentSelectionFilterStatus = swApp.GetApplySelectionFilter()
    End Sub

    ''' <summary>
    ''' Creates the form only when no instance exists. Otherwise it returns Nothing, so callers must
    ''' test for Nothing before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmCopyCavity
        If myInstance Is Nothing Then
            myInstance = New frmCopyCavity(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    ' In this module all forms will be displayed in non-modal form
    Public Sub ShowForm()
        ' Shows the form modeless, owned by the SolidWorks main frame window through its handle.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHwnd))
    End Sub
    ' Statndard comman to be used by every domand to diplay a form

    ' A reference to our singleton instance
    ' Note, you could use My.Forms.frmFindComponents
    ' rather than creating your own reference here, but
    ' that requires adding My to your project in
    ' SolidWorks 2005 and SolidWorks 2006.
    Public Sub DisplayForm()
        Dim frm As frmCopyCavity
        If myInstance Is Nothing Then myInstance = Me
        frm = myInstance
        If frm Is Nothing Then
            Exit Sub
        End If

        frm.Show(New SolidWorksWindow(swApp.Frame.GetHwnd))
    End Sub
    Private Shared myInstance As frmCopyCavity
    Public XLoc As Integer
    Public YLoc As Integer
    Public ShowAtMouseLocation As Boolean = False
    Private FAccessCode As String
    Private oTempObj As Object
    Private Shared resManager As ResManager
    Private VirtualDesign As Boolean

    ''' <summary>
    ''' Callback used once a location has been chosen. It pushes the template's depth, diameter and
    ''' net name into mdlInsertCavity, copies oCav to the stored point and face with the attached
    ''' slot always included, updates connecting cavities, and closes the form.
    ''' </summary>
    Public Sub ExecuteCopyCavity()

        mdlInsertCavity.NewCavityDepth = oCavityStruct.GetDrillDepth()
        mdlInsertCavity.NewCavityDia = oCavityStruct.GetDrillDia()
        mdlInsertCavity.NewCavityNetname = oCavityStruct.GetPortNetName(1)


        oFacePoint = mdlInsertCavity.oPointToInsert
        oface = mdlInsertCavity.oFaceToInsert

        ' Fetches the feature again by its name, so the copy uses the feature object currently in
        ' the part. Any exception, including one raised because oCav is already Nothing, is
        ' swallowed, and oCav keeps its previous value.
        Try ' due to some fishy reason, oCav becomes nothing.
            oCav = oPartDoc.FeatureByName(oCav.Name)
        Catch ex As Exception

        End Try

        ' The component ID is trimmed before use. The positional Boolean flags are interpreted by
        ' CopyCavity.
        mdlCutOrCopyAndPasteCavity.CopyCavity(swApp, partDoc, oCav, mdlInsertCavity.oPointToInsert, mdlInsertCavity.oFaceToInsert, LengthUnit, Trim(txtComponentID.Text), False, oCavityStruct, oCavityStructColl, True)
        mdlInsertCavity.UpdateConnectingCavities(swApp, partDoc, LengthUnit)
        ' Closing runs FormClosed, which clears every reference and the singleton, so this form
        ' cannot perform a second copy.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same sequence as the parameterless overload, except that the caller decides whether the
    ''' attached slot is copied.
    ''' </summary>
    Public Sub ExecuteCopyCavity(Optional ByVal IsCopyAttachedSlot As Boolean = True)

        mdlInsertCavity.NewCavityDepth = oCavityStruct.GetDrillDepth()
        mdlInsertCavity.NewCavityDia = oCavityStruct.GetDrillDia()
        mdlInsertCavity.NewCavityNetname = oCavityStruct.GetPortNetName(1)


        oFacePoint = mdlInsertCavity.oPointToInsert
        oface = mdlInsertCavity.oFaceToInsert

        Try ' due to some fishy reason, oCav becomes nothing.
            oCav = oPartDoc.FeatureByName(oCav.Name)
        Catch ex As Exception

        End Try
        mdlCutOrCopyAndPasteCavity.CopyCavity(swApp, partDoc, oCav, mdlInsertCavity.oPointToInsert, mdlInsertCavity.oFaceToInsert, LengthUnit, Trim(txtComponentID.Text), False, oCavityStruct, oCavityStructColl, IsCopyAttachedSlot)
        mdlInsertCavity.UpdateConnectingCavities(swApp, partDoc, LengthUnit)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies a feature supplied by the caller instead of oCav. The refresh by name goes through
    ''' late binding and rewrites only the ByVal parameter, leaving oCav, oface and oFacePoint
    ''' unchanged.
    ''' </summary>
    Public Sub ExecuteCopyCavity(ByVal cavityobj As Object, Optional ByVal IsCopyAttachedSlot As Boolean = True)

        mdlInsertCavity.NewCavityDepth = oCavityStruct.GetDrillDepth()
        mdlInsertCavity.NewCavityDia = oCavityStruct.GetDrillDia()
        mdlInsertCavity.NewCavityNetname = oCavityStruct.GetPortNetName(1)

        Try ' due to some fishy reason, oCav becomes nothing.
            cavityobj = oPartDoc.FeatureByName(cavityobj.Name)
        Catch ex As Exception

        End Try
        mdlCutOrCopyAndPasteCavity.CopyCavity(swApp, partDoc, cavityobj, mdlInsertCavity.oPointToInsert, mdlInsertCavity.oFaceToInsert, LengthUnit, Trim(txtComponentID.Text), False, oCavityStruct, oCavityStructColl, IsCopyAttachedSlot)
        mdlInsertCavity.UpdateConnectingCavities(swApp, partDoc, LengthUnit)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the cavity selection filters, disables slot ID entry until include-slot is checked,
    ''' positions the dialog, arms cavity picking and puts the document into pick mode.
    ''' </summary>
    Private Sub frmCopyCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' This is a shared property, so it turns off cross-thread checks for every Windows Forms
        ' control in the process, not only for this form.
        Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False


        isCancel = False
        isFormClosed = False

        Call SetCavitySelectionFilters(swApp)
        LblSlotID.Enabled = False
        txtSlotID.Enabled = False
        Try
            If ShowAtMouseLocation Then
                ' Places the form so that the mouse falls on the horizontal center of OK and half
                ' a button height below it, with the outer window offset not counted. Example: OK
                ' at Left 100 and Width 80 with XLoc 600 gives Left 460; OK at Top 150 and Height
                ' 24 with YLoc 500 gives Top 314.
                Me.Left = XLoc - (cmdOK.Left + (cmdOK.Width / 2))
                Me.Top = YLoc - (cmdOK.Top + (cmdOK.Height * 1.5))
            Else
                SetDialogPosition(Me, swApp, False, False)
            End If
        Catch ex As Exception

        End Try


        ' Arms picking. oPartDoc_NewSelectionNotify processes picks only while this box is
        ' checked.
        chkSelectCavity.CheckState = CheckState.Checked

        swApp.ActiveDoc.SetPickMode()

    End Sub


    ''' <summary>
    ''' Marks the form as closed and cancelled so late selection events are ignored, returns focus
    ''' to SolidWorks, restores its filters, clears the selection, saves the include-slot choice and
    ''' drops every reference.
    ''' </summary>
    Private Sub frmCopyCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            isFormClosed = True
            isCancel = True
            If Not swApp Is Nothing Then
                SetForegroundWindow(swApp.Frame.GetHwnd)
                ResetSelectionFilters(swApp)
            End If
            If Not partDoc Is Nothing Then
                partDoc.ClearSelection2(True)
            End If

            ' Saves the include-slot checkbox state to the user settings.
            My.Settings.ChkIncludeCavityWithSlot = chkIncludeSlot.Checked
            My.Settings.Save()
            ' Set all Objects to Nothing
            If oface IsNot Nothing Then
                oface = Nothing
            End If
            If oFacePoint IsNot Nothing Then
                oFacePoint = Nothing
            End If
            If oCav IsNot Nothing Then
                oCav = Nothing
            End If
            If swApp IsNot Nothing Then
                swApp = Nothing
            End If
            If partDoc IsNot Nothing Then
                partDoc = Nothing
            End If
            If swMathUtil IsNot Nothing Then
                swMathUtil = Nothing
            End If
            If swSelMgr IsNot Nothing Then
                swSelMgr = Nothing
            End If
            If oLayoutVariables IsNot Nothing Then
                oLayoutVariables = Nothing
            End If
            If oPartDoc IsNot Nothing Then
                oPartDoc = Nothing
            End If
            If Not resManager Is Nothing Then
                resManager = Nothing
            End If

            ' If instance is null then the form has already been
            ' destroyed and we are getting this call from Dispose.
            myInstance.Dispose()
            myInstance = Nothing

            ' Allow the form to be destroyed
            MyBase.Dispose()

            ' Aggressive garbage collection to release SolidWorks
            ' resources. SolidWorks seems a bit flakey when this
            ' doesn't happen.
            GC.Collect()

        Catch ex As Exception
            ' Whatever fails during cleanup, the singleton is still cleared, so GetInstance can
            ' create a new form.
            myInstance = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' When the shared key filter returns True, the character is marked handled and never reaches
    ''' the text box.
    ''' </summary>
    Private Sub txtComponentID_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtComponentID.KeyPress
        If IntFeild_onkeyPress(eventArgs.KeyChar, txtComponentID) Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Not an event handler: it is called from oPartDoc_NewSelectionNotify. On Error Resume Next
    ''' lets COM failures fall through to the next statement instead of raising.
    ''' </summary>
    Private Sub chkSelectCavity_CheckedChanged()
        If chkSelectCavity.CheckState = CheckState.Checked Then
            On Error Resume Next

            If isCancel Then
                Exit Sub
            End If


            Dim oTmpFeat As Feature
            Dim oTempFace As Face2
            Dim nTempVar As Integer
            Dim nPassVar(1) As Integer


            ' Modified to accept cavity thru selecting face.
            If isCancel = False Then
                ' The index equals the selection count, so the most recently selected item is
                ' inspected. With three items selected, item 3 is read. A face is mapped to its
                ' owning feature, a body feature is taken directly, and anything else gives
                ' Nothing.
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                    oTempFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    oTmpFeat = oTempFace.GetFeature
                    oTempFace = Nothing
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                    oTmpFeat = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                Else
                    oTmpFeat = Nothing
                End If


                ' Process the selection only if there is a feature
                If Not oTmpFeat Is Nothing Then

                    ' Check if selected obj. is BaseBody, Revcut
                    If oTmpFeat.GetTypeName = "RevCut" Or oTmpFeat.GetTypeName = "BaseBody" Or _
                    oTmpFeat.GetTypeName = "Cut" Or oTmpFeat.GetTypeName().ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                        oTempObj = oTmpFeat
                        oTempFace = Nothing
                        oTmpFeat = Nothing
                    End If

                    ' With no candidate, the sub returns unless an error is pending. In that case
                    ' the error is cleared and ProcessSelectedCavity is called with Nothing.
                    If oTempObj Is Nothing Then
                        If Err.Number <> 0 Then
                            Err.Clear()
                        Else
                            Exit Sub
                        End If


                    End If
                    ProcessSelectedCavity(oTempObj)
                End If

                ' Once oCav holds a feature, from this pick or an earlier one, OK is focused and
                ' the box is unchecked, so further picks are ignored.
                If Not oCav Is Nothing Then
                    cmdOK.Show()
                    cmdOK.Focus()


                    cmdOK.Enabled = True
                    chkSelectCavity.Checked = False

                End If
                ' Cleared so the next selection event starts with no candidate left over.
                oTempObj = Nothing
                oTmpFeat = Nothing
                oTempFace = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates a picked feature and decides which feature will actually be copied. If
    ''' PrepareCavityForRead returns False, every check is skipped and the closing block still
    ''' enables OK, leaving oCav as it was.
    ''' </summary>
    Public Sub ProcessSelectedCavity(ByVal oTempObj As Object)

        oCavData = New CavityData(swApp, oTempObj, partDoc, LengthUnit)

        If oCavData.PrepareCavityForRead Then
            ShowCavityControls(False)
            ShowSlotControls(False)
            ' For a built-in undercut or o-ring, Free1 holds the GUID of its parent cavity. An
            ' empty Free1 means there is no parent to copy, so the pick is rejected.
            If oCavData.IsBulitInUC Then
                If oCavData.Free1 = String.Empty Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    chkSelectCavity.Checked = False
                    Exit Sub
                Else
                    ' If bulit-in uc/oring is selected, Find its parent cavity and set that feature for reading.
                    Dim strundercutguid As String
                    Dim oLayoutVariables1 As LayoutVariables
                    strundercutguid = oCavData.Free1
                    oLayoutVariables1 = New LayoutVariables(swApp, partDoc)
                    oCavData = Nothing
                    ' The parent's data and feature replace the picked one. oTempObj is ByVal, so
                    ' this changes only the local copy.
                    oCavData = oLayoutVariables1.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, strundercutguid)
                    oTempObj = oCavData.swFeature
                    oLayoutVariables1 = Nothing
                End If


            End If
            ' Do not allow cavity older than version 2
            If oCavData.CavityVersion < 2 And oCavData.IsVirtual = False Then
                MsgBox(resManager.GetString("OldVersionCavity") + vbCrLf + resManager.GetString("PleaseUpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                chkSelectCavity.Checked = False
                Exit Sub
            End If

            ' Unchecking and rechecking the box leaves picking armed for a new selection after the
            ' message.
            If UCaseN(Trim(oCavData.CavityType)) = "ORING" Or UCaseN(Trim(oCavData.CavityType)) = "UNDERCUT" Then
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                chkSelectCavity.Checked = False
                chkSelectCavity.Checked = True
                Exit Sub

            End If
            ' For a slot, Free1 holds the GUID of the cavity the slot belongs to. That cavity
            ' becomes oCav, and include-slot is forced on and locked.
            If UCaseN(Trim(oCavData.CavityType)) = "SLOT" Then
                Me.Text = "Copy Slot"
                chkIncludeSlot.CheckState = CheckState.Unchecked
                chkIncludeSlot.Visible = False

                Dim strSlotforCavityID As String
                Dim oLayoutVariables1 As LayoutVariables
                Dim oCavSlotData As CavityData

                strSlotforCavityID = oCavData.Free1
                If strSlotforCavityID <> String.Empty Then


                    ' The LayoutVariables object is built without an app or document. Both are
                    ' passed directly to GetCavityDataWithGUID instead.
                    oLayoutVariables1 = New LayoutVariables(Nothing, Nothing)
                    oCavSlotData = oLayoutVariables1.GetCavityDataWithGUID(swApp, partDoc, oCavData.Free1)

                    If oCavSlotData.PrepareCavityForRead Then

                        ' A slot whose owning cavity is a footprint is accepted only when that
                        ' cavity is the footprint parent (CavityID equals FootPrintID). Otherwise
                        ' the pick is refused and picking is re-armed.
                        If oCavSlotData.IsFootPrint Then
                            If oCavSlotData.CavityID = oCavSlotData.FootPrintID Then
                                oCavData = Nothing
                                oCavData = oCavSlotData
                                oTempObj = oCavData.swFeature
                                oCav = oTempObj
                                ChangeFormToCopyIncludeSlot()
                                chkIncludeSlot.CheckState = CheckState.Checked
                                chkIncludeSlot.Enabled = False
                            Else
                                MsgBox(resManager.GetString("CannotCopySlotInFootprintChildCavity"), MsgBoxStyle.OkOnly, "MDTools")
                                chkSelectCavity.CheckState = CheckState.Unchecked
                                chkSelectCavity.CheckState = CheckState.Checked
                                Return
                            End If

                        Else


                            oCavData = Nothing
                            oCavData = oCavSlotData
                            oTempObj = oCavData.swFeature
                            oCav = oTempObj
                            ChangeFormToCopyIncludeSlot()
                            chkIncludeSlot.CheckState = CheckState.Checked
                            chkIncludeSlot.Enabled = False
                        End If
                    End If
                End If
            Else


                ' Non-slot cavities. A footprint parent, or a plain cavity, is copied as picked.
                ' For a footprint child, the footprint's parent that carries a slot is searched
                ' for.
                ChangeFormToCopyCavity()
                If oCavData.IsFootPrint Then
                    If oCavData.CavityID = oCavData.FootPrintID Then
                        ' The return value is ignored. The call is made so that the form switches
                        ' to the include-slot layout when some slot references this cavity.
                        CheckCavityContainsSlot(swApp, partDoc, oCavData.CavityID)
                        oCav = oTempObj
                    Else
                        'If the Selected Cavity is footprint child
                        Dim collCavity As New Collection
                        Dim swFeature As Feature
                        Dim bFound As Boolean = False
                        ' find child cavity of footprint
                        oCavData.GetAllCavitiesOfFootprint(collCavity)

                        ' Find the component which forms the base for footprint compo
                        For Each swFeature In collCavity


                            Dim oCavData1 As New CavityData(swApp, swFeature, partDoc, LengthUnit)

                            If oCavData1.PrepareCavityForRead Then


                                ' If a cavity is not an attachment but a footprint base/parent, then read the Footprint component.
                                If oCavData1.FootPrintID = oCavData1.CavityID Then
                                    If CheckCavityContainsSlot(swApp, partDoc, oCavData1.CavityID) Then
                                        oCav = swFeature
                                        bFound = True
                                    End If
                                End If


                            End If

                            oCavData1 = Nothing


                        Next
                        ' check if any cavity has been found
                        If (bFound = False) Then oCav = oTempObj
                    End If
                Else
                    CheckCavityContainsSlot(swApp, partDoc, oCavData.CavityID)
                    oCav = oTempObj
                End If

                ' Free6 = "1" marks a construction cavity. Checking the box also runs
                ' chkISConstruction_CheckedChanged, which fills in a generated component ID.
                If oCavData.Free6 = "1" Then
                    chkISConstruction.CheckState = CheckState.Checked
                End If
            End If
        End If

        ' From here on a cavity counts as selected and OK is shown and enabled, whichever branch
        ' above ran.
        oCavData = Nothing
        bCavitySelected = True
        cmdOK.Show()
        cmdOK.Enabled = True
        oCavData = Nothing
        chkSelectCavity.Checked = False
        ' When the dialog was placed at the mouse, only the first accepted pick is allowed.
        If ShowAtMouseLocation Then
            chkSelectCavity.Enabled = False
        End If
        ' Moves the caret to the component ID if it has not been entered yet.
        If txtComponentID.Text = String.Empty Then txtComponentID.Focus()

    End Sub


    ''' <summary>
    ''' Walks every feature from FirstFeature. The first RevCut, BaseBody or Cut feature whose
    ''' cavity type is SLOT and whose Free1 equals strGUID switches the form to the include-slot
    ''' layout and makes the function return True.
    ''' </summary>
    Private Function CheckCavityContainsSlot(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal strGUID As String) As Boolean
        If oModel Is Nothing Then oModel = oApp.ActiveDoc
        Dim swFeature As Feature
        Dim bExit As Boolean
        swFeature = oModel.FirstFeature
        ' oModel is cleared before the loop, so each CavityData built below receives Nothing as
        ' its model argument.
        oModel = Nothing
        bExit = True
        ' bExit never changes, so the loop ends only on Return or at the end of the feature list.
        Do While bExit And (swFeature IsNot Nothing)

            If swFeature.GetTypeName.ToLowerInvariant = "RevCut".ToLowerInvariant Or swFeature.GetTypeName.ToLowerInvariant = "BaseBody".ToLowerInvariant Or swFeature.GetTypeName.ToLowerInvariant = "Cut".ToLowerInvariant Then
                Dim oCavData As New CavityData(oApp, swFeature, oModel, LengthUnit)

                If UCaseN(Trim(oCavData.CavityType)) = "SLOT" Then ' the feature name is consistent throughout different versions built on different languages 
                    If oCavData.PrepareCavityForRead Then
                        If oCavData.Free1 = strGUID Then
                            ChangeFormToCopyIncludeSlot()
                            Return True
                        End If
                    End If
                    oCavData = Nothing
                End If
            End If
            If bExit = True Then
                swFeature = swFeature.GetNextFeature
            End If
        Loop
        ' Reached when no slot matched. The function's implicit result is never assigned on this
        ' path, so False is returned.
        Return CheckCavityContainsSlot
    End Function

    ''' <summary>
    ''' Runs for every new selection in the part but forwards only while picking is armed. The
    ''' Integer result is left at its default of 0.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If chkSelectCavity.CheckState = CheckState.Checked Then
            chkSelectCavity_CheckedChanged()
        End If
    End Function


    ''' <summary>
    ''' isCancel is set before Close, so selection events still pending are ignored.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        isCancel = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Validates in this order: a cavity is selected; the component ID is not blank; when
    ''' include-slot is checked, the slot ID is not blank and differs from the component ID; neither
    ''' ID is already used in the model. It then builds the copy structures and opens a location
    ''' form.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        If oCav Is Nothing Then
            MsgBox(resManager.GetString("CavityToBeCopiedHasNotBeenSelected"), MsgBoxStyle.Critical, "MDTools")
            bCavitySelected = False
            cmdOK.Enabled = False
            Exit Sub
        End If
        If Trim(txtComponentID.Text) = "" Then
            MsgBox(resManager.GetString("EnterAValidComponentId"), MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If
        If chkIncludeSlot.CheckState = CheckState.Checked Then
            If Trim(txtSlotID.Text) = "" Then
                MsgBox(resManager.GetString("EnterSlotId"), MsgBoxStyle.Information, "MDTools")
                txtSlotID.Focus()
                Exit Sub
            End If
            '*******************************************
            ' Check for Same ID
            If Trim(txtComponentID.Text).ToLowerInvariant = Trim(txtSlotID.Text).ToLowerInvariant Then
                MsgBox(resManager.GetString("TheComponentIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
                txtSlotID.Focus()
                Exit Sub
            End If


        End If
        '*******************************************
        If CheckDuplicateCompID(swApp, Trim(txtComponentID.Text)) Then
            MsgBox(resManager.GetString("TheComponentIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        '*******************************************
        If chkIncludeSlot.CheckState = CheckState.Checked Then
            If CheckDuplicateCompID(swApp, Trim(txtSlotID.Text)) Then
                MsgBox(resManager.GetString("TheSlotIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
                txtSlotID.Focus()
                Exit Sub
            End If
        End If

        If oCav Is Nothing Then
            MsgBox(resManager.GetString("CavityToBeCopiedHasNotBeenSelected"), MsgBoxStyle.Information, "MDTools")
            bCavitySelected = False
            cmdOK.Enabled = False
        Else
            ' Hidden rather than closed, so this instance stays alive to receive the
            ' ExecuteCopyCavity callback from the location form.
            Me.Hide()


            Dim swFeature As Feature
            Dim tempCavdata As CavityData

            ' read the selected cavity

            oCavData = New CavityData(swApp, oCav, partDoc, LengthUnit)

            Dim strCavityid, strFPcompoID As String
            If oCavData.PrepareCavityForRead = True Then

                ' if the selected cavity is part of footprint copy foot print as forming components

                If oCavData.IsFootPrint Then

                    strCavityid = oCavData.FootPrintID

                    ' Non-virtual footprints with a version above 5.0 use PopulateFPDataNewV3,
                    ' which also fills oSupprresedFeatColl. All others use PopulateFPDataNew.
                    If oCavData.CavityVersion > "5.0" And Not (oCavData.IsVirtual) Then

                        PopulateFPDataNewV3(swApp, partDoc, oCavData, oCavityStructColl, LengthUnit, False, False, oSupprresedFeatColl)
                    Else
                        '  populate footprint structure of original footprint, I am created a new one earlier
                        PopulateFPDataNew(swApp, partDoc, oCavData, oCavityStructColl, LengthUnit, False, False)

                    End If
                    ' the selected cavity can also be the parent cavity of footprint.
                    If oCavData.FootPrintID = oCavData.CavityID Then
                        tempCavdata = oCavData
                    Else
                        ' if the selected cavity is footprint child component 
                        ' find the parent component of the footprint: tempCavdata

                        If oCavData.GetFootPrintParentCavity(swFeature) Then
                            tempCavdata = New CavityData(swApp, swFeature, partDoc, LengthUnit)

                            If tempCavdata.PrepareCavityForRead = True Then


                                ' do nothing, just check if a new compoent is being created for the parent
                                ' cavity

                            End If
                        End If

                    End If
                    ' The new cavity takes the footprint parent's attributes. Setting FootPrintID
                    ' to its own CavityID makes the copy the parent of the copied footprint.
                    CopyDataInStructureFromCavity(tempCavdata, oCavityStruct, False, True)

                    oCavityStruct.FootPrintID = oCavityStruct.CavityID
                    ' for forming compoent change cavityid to new and footprintid to new
                    ' this will be used to find out parent component for footprint
                    For i As Integer = 1 To oCavityStructColl.Count
                        oCavityStructColl.Item(i).CavityIDMachining = "?"
                        oCavityStructColl.Item(i).CavityID = GetGUID()
                        oCavityStructColl.Item(i).FootPrintID = oCavityStruct.CavityID

                    Next
                    ' slot data
                    oSlot = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotColl, tempCavdata, LengthUnit, False)
                    ' The footprint rotation angle is stored as a string in the new structure.
                    oCavityStruct.FPEnvelopeAngle = CStr(tempCavdata.GetFootprintRotationAngle())
                    oCavityStruct.CavityIDMachining = "?"
                    tempCavdata = Nothing
                    swFeature = Nothing
                Else
                    strCavityid = oCavData.CavityID
                    CopyDataInStructureFromCavity(oCavData, oCavityStruct, False, True)

                    oSlot = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotColl, oCavData, LengthUnit, False)
                    oCavityStruct.CavityIDMachining = "?"
                End If
                ' The construction checkbox decides Free6 on the copy: "1" when checked, "0"
                ' otherwise.
                If chkISConstruction.Checked = True Then
                    oCavityStruct.Free6 = "1"
                Else
                    oCavityStruct.Free6 = "0"
                End If
                oCavityStruct.PreferredFaces = 63
                'end of populating footprint structure
                'end of slot populating
                Dim SpecifySlotLocationForm As frmSpecifySlotLocation
                ' With include-slot checked, the slot location form gets the slot structure, IDs,
                ' feature and suppressed features. Otherwise the plain location form is used. Both
                ' receive Me to call back.
                If chkIncludeSlot.CheckState = CheckState.Checked Then
                    oSlot.ComponentID = Trim(txtSlotID.Text)
                    SpecifySlotLocationForm = New frmSpecifySlotLocation(swApp, partDoc, LengthUnit, oCavityStruct, oCavityStructColl, Me, Nothing, Nothing)
                    SpecifySlotLocationForm.strID = txtComponentID.Text
                    SpecifySlotLocationForm.cavityobj = oCav
                    SpecifySlotLocationForm.oSlotStruct = oSlot
                    SpecifySlotLocationForm.oSlotStructColl = oSlotColl
                    SpecifySlotLocationForm.oSuppresedColl = oSupprresedFeatColl
                    SpecifySlotLocationForm.SelectFace("Copy Cavity")
                    SpecifySlotLocationForm.showForm(Nothing)
                Else
                    ' Hands the shared resource manager to the location form class before it is
                    ' constructed.
                    frmSpecifyLocation.SetResourceManager(resManager)

                    Dim oFrm As New frmSpecifyLocation(swApp, partDoc, LengthUnit, oCavityStruct, oCavityStructColl, Me, Nothing, Nothing)
                    oFrm.oSuppressedColl = oSupprresedFeatColl
                    oFrm.showForm(Nothing)
                    oFrm.SelectFace("Copy Cavity")
                End If


                oCavData = Nothing
                swFeature = Nothing
                tempCavdata = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Suppressed features collected by PopulateFPDataNewV3 and passed to either location form. It
    ''' is created once per form instance.
    ''' </summary>
    Dim oSupprresedFeatColl As New Collection
    ''' <summary>
    ''' With no cavity yet, OK is hidden and picking is armed. If oCav is already set, which only
    ''' ProcessSelectedCavity (a Public routine) or an ExecuteCopyCavity overload can do, picking is
    ''' left off and the construction flag is read from the cavity.
    ''' </summary>
    Private Sub frmCopyCavity_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        If oCav Is Nothing Then
            cmdOK.Hide()
            chkSelectCavity.Checked = True

        Else
            chkSelectCavity.CheckState = CheckState.Unchecked
            If Not (oCav Is Nothing) Then
                Dim swCav As CavityData
                swCav = New CavityData(swApp, oCav, partDoc, LengthUnit)

                If swCav.PrepareCavityForRead Then

                    If swCav.Free6 = "1" Then

                        chkISConstruction.CheckState = CheckState.Checked
                    End If

                    bCavitySelected = True

                End If
                swCav = Nothing
            End If

        End If
    End Sub

    ''' <summary>
    ''' Moves the cavity identified by strGUID by the offset between two points. Example: old center
    ''' (0.01, 0.02, 0) and new center (0.03, 0.02, 0) give the vector (0.02, 0, 0), so the cavity
    ''' is shifted 0.02 along X from its current center.
    ''' </summary>
    Public Sub UpdateXYValForFootprint(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal strGUID As String, ByVal oNewCenterpoint As MathPoint, ByVal oCenterPoint As MathPoint)
        Dim oLayoutVar As LayoutVariables
        oLayoutVar = New LayoutVariables(Nothing, Nothing)
        Dim orgCenterPoint As MathPoint

        Dim oMathVector As MathVector
        ' find the offset between the new and the original center point
        oMathVector = CreateVector(swMathUtil, oNewCenterpoint.ArrayData(0) - oCenterPoint.ArrayData(0), oNewCenterpoint.ArrayData(1) - oCenterPoint.ArrayData(1), oNewCenterpoint.ArrayData(2) - oCenterPoint.ArrayData(2))

        'Create a CavityData class
        Dim oCavityData As CavityData
        ' Get the cavity id value
        oCavityData = oLayoutVar.GetCavityDataWithGUID(oApp, oModel, strGUID)

        ' orgCenterPoint is passed to CavityCenterModelCord and then used as the base point that
        ' the offset vector is added to.
        oCavityData.CavityCenterModelCord(orgCenterPoint)

        oCavityData.MoveCavity(orgCenterPoint.AddVector(oMathVector), True)


        oLayoutVar = Nothing
        oCavityData = Nothing

    End Sub

    ''' <summary>
    ''' Uses the key recorded by From_KeyDown. Enter presses OK, Escape presses Cancel, and Tab
    ''' moves focus forward, or backward when Shift was held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then

            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Records the key and Shift state so that the KeyPress handler can tell Enter, Tab and Escape
    ''' apart.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Giving the form focus when the pointer enters lets the keyboard shortcuts work without a
    ''' click first.
    ''' </summary>
    Private Sub frmCopyCavity_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub

    ''' <summary>
    ''' The construction ID is XDrillDefaultID followed by an index that starts at LastXDrillIndex +
    ''' 1 and is skipped past IDs already in use. For example, with "XD" and a last index of 4 where
    ''' XD5 exists, the result is XD6. Unchecking clears both IDs.
    ''' </summary>
    Private Sub chkISConstruction_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkISConstruction.CheckedChanged


        If chkISConstruction.CheckState = CheckState.Checked Then
            oLayoutVariables = New LayoutVariables(swApp, partDoc)
            XDrillIndex = oLayoutVariables.LastXDrillIndex + 1
            Dim strBaseComponentID As String
            strBaseComponentID = oLayoutVariables.XDrillDefaultID
            Do While (CheckDuplicateCompID(swApp, strBaseComponentID & XDrillIndex))
                XDrillIndex = XDrillIndex + 1
            Loop
            txtComponentID.Text = strBaseComponentID & XDrillIndex

            txtComponentID.Text = strBaseComponentID & XDrillIndex
            If chkIncludeSlot.CheckState = CheckState.Checked Then
                ' The slot ID follows the generated component ID with the suffix "_SL".
                txtSlotID.Text = txtComponentID.Text + "_SL"
            End If
            oLayoutVariables = Nothing
        Else
            txtComponentID.Text = ""
            txtSlotID.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Hiding the slot controls also unchecks include-slot, which through its handler disables and
    ''' clears the slot ID.
    ''' </summary>
    Private Sub ShowSlotControls(Optional ByVal IsShow As Boolean = True)
        If Not IsShow Then
            chkIncludeSlot.CheckState = CheckState.Unchecked
        End If


        LblSlotID.Visible = IsShow
        chkIncludeSlot.Visible = IsShow
        txtSlotID.Visible = IsShow

    End Sub
    Private Sub ShowCavityControls(Optional ByVal IsShow As Boolean = True)
        chkISConstruction.Visible = IsShow
        Label1.Visible = IsShow
        txtComponentID.Visible = IsShow

    End Sub
    ''' <summary>
    ''' Single-cavity layout. The height in pixels is scaled for the current DPI.
    ''' </summary>
    Private Sub ChangeFormToCopyCavity()

        ShowCavityControls(True)
        Me.Text = "Copy Cavity"
        Me.Height = ChangeValueAccordingToDPI(205)

    End Sub

    ''' <summary>
    ''' Taller layout with room for the slot row, again scaled for DPI.
    ''' </summary>
    Private Sub ChangeFormToCopyIncludeSlot()

        ShowCavityControls(True)
        ShowSlotControls(True)
        Me.Height = ChangeValueAccordingToDPI(232)

    End Sub
    Private Function ChangeValueAccordingToDPI(ByVal Value As Double) As Double
        Return CavityData.ChangeDimValueAccordingToDPI(Value, Me)

    End Function

    ''' <summary>
    ''' Lets the command supply the shared resource manager, so the constructor does not create its
    ''' own.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Example: component ID "12" gives a default slot ID of "12_SL". The value is set only when
    ''' the box changes, so later edits to the component ID are not carried over.
    ''' </summary>
    Private Sub chkIncludeSlot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeSlot.CheckedChanged
        LblSlotID.Enabled = chkIncludeSlot.Checked
        txtSlotID.Enabled = chkIncludeSlot.Checked
        If txtComponentID.Text.Trim <> "" And chkIncludeSlot.Checked = True Then
            txtSlotID.Text = txtComponentID.Text + "_SL"
        Else
            txtSlotID.Text = ""
        End If

    End Sub

    Private Sub txtSlotID_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSlotID.KeyPress
        If IntFeild_onkeyPress(e.KeyChar, txtSlotID) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' This is the actual event handler for the checkbox and only restyles it. Selection processing
    ''' happens in the parameterless overload called from NewSelectionNotify.
    ''' </summary>
    Private Sub chkSelectCavity_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectCavity.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSelectCavity)
    End Sub
End Class
