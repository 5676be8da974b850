' Runs a cut-and-paste command for cavity features in a SolidWorks part: the user picks a cavity
' in the model, the code reads and checks its data, and it then hands off to a location form where
' the user picks a face and point. Selections in the part raise NewSelectionNotify, which runs the
' selection routine while the select button is checked; that routine sets oCav and goes through
' the OK path into ProcessSelectedCavity. ProcessSelectedCavity fills oCavityStruct,
' oCavityStructColl and, for slots, a slot structure, and then opens either frmSpecifySlotLocation
' or frmSpecifyLocation with Me. ExecuteCutCavity performs the copy from that shared state, and
' FormClosed releases it and clears the single shared instance.
Option Explicit On
Partial Public Class frmCutPaste
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Declared WithEvents so that NewSelectionNotify from the active part reaches this form;
    ''' setting it to Nothing disconnects that handler.
    ''' </summary>
    Private WithEvents oPartDoc As SolidWorks.Interop.sldworks.PartDoc
    Dim LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Dim swApp As SolidWorks.Interop.sldworks.SldWorks
    Dim partDoc As SolidWorks.Interop.sldworks.ModelDoc2
    Dim swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    ''' <summary>
    ''' The cavity feature being copied. It is set by the selection routine and may be replaced in
    ''' ProcessSelectedCavity by the owning or footprint-main cavity feature before ExecuteCutCavity
    ''' copies it.
    ''' </summary>
    Friend oCav As SolidWorks.Interop.sldworks.Feature
    Dim oface As SolidWorks.Interop.sldworks.Face2
    Dim oFacePoint As SolidWorks.Interop.sldworks.MathPoint
    Dim oCavityStruct As New VESTCavityStructure980.CCavityStructure
    Dim oCavityStructColl As New VESTCavityStructure980.CCavityStructs
    ''' <summary>
    ''' Collects features passed to PopulateFPDataNewV3, and is later handed to the location forms.
    ''' </summary>
    Dim oSupprresedFeatColl As New Collection
    Dim bCavitySelected As Boolean
    Dim nCav As Short
    Dim nFace As Short
    Dim isCancel As Boolean
    Dim bEnableSelectionThruTransparency As Boolean
    Dim vCurrentSelectionFilters As Object
    Dim bCurrentSelectionFilterStatus As Boolean
    Private unhookRequired As Boolean = True

    Private isKeyPressed As Boolean = False
    Public isFormClosed As Boolean
    ''' <summary>
    ''' Holds the one live dialog. GetInstance refuses to create a second one until FormClosed sets
    ''' this back to Nothing.
    ''' </summary>
    Private Shared myInstance As frmCutPaste
    Dim FAccessCode As String
    ''' <summary>
    ''' Shared by all instances. FormClosed sets it to Nothing, so the constructor creates a new one
    ''' when none is present.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, _
     nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)

        ' This call is required by the designer.
        InitializeComponent()
        ' Localisation must run after InitializeComponent, because it rewrites the control texts
        ' and tooltips that call creates.
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        swApp = Value
        partDoc = oDocument
        ' The event source comes from the application's active document, not from oDocument, so
        ' selection events follow whatever part is active when the form is built.
        oPartDoc = CType(swApp.ActiveDoc,  SolidWorks.Interop.sldworks.PartDoc)
        swApp.SetApplySelectionFilter(False)
        swMathUtil = CType(swApp.GetMathUtility(), SolidWorks.Interop.sldworks.MathUtility)
        swSelMgr = CType(partDoc.SelectionManager,  SolidWorks.Interop.sldworks.SelectionMgr)
        LengthUnit = nLengthUnit
        ' The current selection filters are captured here so that ResetSelectionFilters can be
        ' called when the form closes.
        vCurrentSelectionFilters = swApp.GetSelectionFilters
        bCurrentSelectionFilterStatus = swApp.GetApplySelectionFilter
    End Sub

    ''' <summary>
    ''' Returns a new form only when none exists. A second call while the dialog is open returns
    ''' Nothing, so callers must check the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, _
    ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As frmCutPaste
        If myInstance Is Nothing Then
            myInstance = New frmCutPaste(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    Public Sub ShowForm()
        ' Wrapping the SolidWorks frame handle as the owner keeps the modeless dialog attached to
        ' the SolidWorks main window.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' isCancel is set before closing so that a pending selection callback exits at once
		' instead of processing a cavity.
		isCancel = True
		Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Selection is cleared first, so the picked cavity is no longer highlighted when the
        ' location form starts its own face pick.
        partDoc.ClearSelection2(True)
        ' Reached by a button click with nothing picked. The button is disabled again until a new
        ' cavity is selected.
        If oCav Is Nothing Then
            MsgBox(resManager.GetString("CavityToBeCopiedHasNotBeenSelected"), MsgBoxStyle.Critical, "MDTools")
            bCavitySelected = False
            cmdOK.Enabled = False
            Exit Sub
        End If
        Me.Hide()
        Call ProcessSelectedCavity()
    End Sub

    ''' <summary>
    ''' Reads the selected cavity, rejects unsupported kinds, and builds oCavityStruct,
    ''' oCavityStructColl and, for slots, oSlotStruct. Every rejection shows a message and returns
    ''' False. Only the fall-through path opens a location form, and it returns True.
    ''' </summary>
    Function ProcessSelectedCavity() As Boolean
        Dim oSlotStruct As VESTCavityStructure980.CCavityStructure
        Dim oSlotStructColl As New VESTCavityStructure980.CCavityStructs
        Dim Retval As Boolean = True
        Call Me.Hide()

        ' PrepareCavityForRead must succeed before any property of oCavData is read. If it fails,
        ' all the type branches are skipped.
        Dim oCavData As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)
        If oCavData.PrepareCavityForRead Then
            Try
                ' For a built-in item, Free1 holds a GUID of the cavity it belongs to. That cavity
                ' is looked up and replaces oCavData and oCav, so later checks run on the owning
                ' cavity. An empty GUID means the item stands alone and is rejected.
                If oCavData.IsBulitInUC Then
                    If oCavData.Free1 = String.Empty Then
                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                        oCav = Nothing
                        Me.Close()
                        Return False
                    End If
                    Dim oLayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                    oCavData = oLayoutVariables.GetCavityDataWithGUID(swApp, CType(swApp.ActiveDoc, SolidWorks.Interop.sldworks.ModelDoc2), oCavData.Free1)
                    oCav = oCavData.swFeature
                    oLayoutVariables = Nothing

                End If
            Catch ex As Exception
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                oCav = Nothing
                Me.Close()
                Return False

            End Try

            ' Cavities below version 2.0 are refused unless virtual, since the user is asked to
            ' update them first.
            If oCavData.CavityVersion < 2.0 And oCavData.IsVirtual = False Then
                MsgBox(resManager.GetString("OldVersionCavity") & Chr(13) & Chr(10) & resManager.GetString("PleaseUpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                Me.Close()
                Return False
            End If
            If UCaseN(Trim(oCavData.CavityType)) = "ORING" Or UCaseN(Trim(oCavData.CavityType)) = "UNDERCUT" Then
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                oCav = Nothing
                Me.Close()
                Return False
            ElseIf UCaseN(Trim(oCavData.CavityType)) = "SLOT" Then
                Dim sFootPrintID As String = oCavData.Free1
                If sFootPrintID <> String.Empty Then
                    Dim oLayoutVar As New VESTReadCavityData980.Extensions.classes.LayoutVariables()
                    Dim oCavDataFP As VESTReadCavityData980.Extensions.classes.CavityData = oLayoutVar.GetCavityDataWithGUID(swApp, partDoc, oCavData.Free1)
                    If oCavDataFP.PrepareCavityForRead Then
                        ' When the parent is in a footprint, the footprint data is filled first.
                        ' The copy is accepted only when the parent is the footprint's main
                        ' cavity, where CavityID equals FootPrintID.
                        If oCavDataFP.IsFootPrint Then
                            '---- Populate Footprint Data First
                            If oCavDataFP.CavityVersion > "5.0" And oCavDataFP.IsVirtual = False Then
                                Call PopulateFPDataNewV3(swApp, partDoc, oCavDataFP, oCavityStructColl, LengthUnit, False, False, oSupprresedFeatColl)
                            Else
                                Call PopulateFPDataNew(swApp, partDoc, oCavDataFP, oCavityStructColl, LengthUnit, False, False)
                            End If
                            If oCavDataFP.CavityID = oCavDataFP.FootPrintID Then
                                oCavData = Nothing
                                oCavData = oCavDataFP
                                oCav = oCavData.swFeature
                            Else
                                MsgBox(resManager.GetString("CannotCopySlotInFootprintChildCavity"), MsgBoxStyle.OkOnly, "MDTools")
                                ' The form is shown again and the select button is toggled off and
                                ' on, so the user can pick a different cavity without restarting
                                ' the command.
                                Me.Show()
                                cmdSelectCavity.Checked = False
                                cmdSelectCavity.Checked = True
                                Return False
                            End If
                            Call CopyDataInStructureFromCavity(oCavDataFP, oCavityStruct, False, False)
                            oCavityStruct.CavityID = oCavDataFP.CavityID
                            oSlotStruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructColl, oCavDataFP, LengthUnit, False)
                            oCavDataFP = Nothing
                        Else
                            'If the Slot is not in footprint then also collect cavity data with attched slot
                            oCavData = Nothing
                            oCavData = oCavDataFP
                            oCav = oCavData.swFeature
                            Call CopyDataInStructureFromCavity(oCavData, oCavityStruct, False, False)
                            oCavityStruct.CavityID = oCavData.CavityID

                            oSlotStruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructColl, oCavData, LengthUnit, False)
                        End If

                    End If

                End If

            Else
                ' A footprint member is copied as a whole footprint. If the selected cavity is the
                ' main one, it is used directly, and any slot attached to it is gathered as well.
                If oCavData.IsFootPrint Then
                    If oCavData.CavityID = oCavData.FootPrintID Then
                        If oCavData.CavityVersion > "5.0" And oCavData.IsVirtual = False Then
                            Call PopulateFPDataNewV3(swApp, partDoc, oCavData, oCavityStructColl, LengthUnit, False, False, oSupprresedFeatColl)
                        Else
                            Call PopulateFPDataNew(swApp, partDoc, oCavData, oCavityStructColl, LengthUnit, False, False)
                        End If
                        If CheckCavityContainsSlot(swApp, partDoc, oCavData.CavityID) Then
                            oSlotStruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructColl, oCavData, LengthUnit, False)
                        End If
                        Call CopyDataInStructureFromCavity(oCavData, oCavityStruct, False, False)
                        oCavityStruct.CavityID = oCavData.CavityID
                        oCavityStruct.FootPrintID = oCavData.FootPrintID
                    Else
                        Dim oChildCavCol As New Collection
                        Dim oChildFeat As SolidWorks.Interop.sldworks.Feature
                        Dim oChildCavData As VESTReadCavityData980.Extensions.classes.CavityData
                        oCavData.GetAllCavitiesOfFootprint(oChildCavCol)
                        For Each oChildFeat In oChildCavCol

                            oChildCavData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oChildFeat, partDoc, LengthUnit)
                            If oChildCavData.PrepareCavityForRead Then
                                If oChildCavData.FootPrintID = oChildCavData.CavityID Then
                                    If CheckCavityContainsSlot(swApp, partDoc, oChildCavData.CavityID) Then
                                        oSlotStruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructColl, oChildCavData, LengthUnit, False)
                                        oCav = oChildFeat
                                    End If
                                    If oChildCavData.CavityVersion > "5.0" And oChildCavData.IsVirtual = False Then
                                        Call PopulateFPDataNewV3(swApp, partDoc, oChildCavData, oCavityStructColl, LengthUnit, False, False, oSupprresedFeatColl)
                                    Else
                                        Call PopulateFPDataNew(swApp, partDoc, oChildCavData, oCavityStructColl, LengthUnit, False, False)
                                    End If
                                    Call CopyDataInStructureFromCavity(oChildCavData, oCavityStruct, False, False)
                                    oCavityStruct.CavityID = oChildCavData.CavityID
                                    oCavityStruct.FootPrintID = oCavData.FootPrintID
                                    Exit For
                                End If
                            End If
                        Next
                        oChildCavData = Nothing
                        oChildFeat = Nothing
                    End If
                Else
                    ' Plain cavity: slot data is added only when some slot in the part names this
                    ' cavity's GUID.
                    If CheckCavityContainsSlot(swApp, partDoc, oCavData.CavityID) Then
                        oSlotStruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructColl, oCavData, LengthUnit, False)
                    End If
                    Call CopyDataInStructureFromCavity(oCavData, oCavityStruct, False, False)
                    oCavityStruct.CavityID = oCavData.CavityID
                End If
            End If
        End If
        ' Free6 is taken from whichever CavityData object the branches above left in oCavData.
        oCavityStruct.Free6 = oCavData.Free6
        oCavData = Nothing

        ' A found slot sends the user to the slot-aware location form. Otherwise the plain
        ' location form is used. Both get Me and the shared structures, and both start a face pick
        ' for the paste target.
        If Not oSlotStruct Is Nothing Then
            Dim SpecifySlotLocationForm As New frmSpecifySlotLocation(swApp, partDoc, LengthUnit, oCavityStruct, _
            oCavityStructColl, Nothing, Me, Nothing)
            SpecifySlotLocationForm.cavityobj = oCav
            SpecifySlotLocationForm.oSlotStruct = oSlotStruct
            SpecifySlotLocationForm.oSlotStructColl = oSlotStructColl
            SpecifySlotLocationForm.oSuppresedColl = oSupprresedFeatColl
            SpecifySlotLocationForm.oCavityStruct = oCavityStruct
            SpecifySlotLocationForm.oCavityStructColl = oCavityStructColl
            SpecifySlotLocationForm.showForm(Nothing)
            SpecifySlotLocationForm.SelectFace("Cut Cavity")
        Else
            frmSpecifyLocation.SetResourceManager(resManager)
            Dim SpecifyLocationForm As New frmSpecifyLocation(swApp, partDoc, LengthUnit, oCavityStruct, _
                                                            oCavityStructColl, Nothing, Me, Nothing)
            SpecifyLocationForm.oSuppressedColl = oSupprresedFeatColl
            SpecifyLocationForm.showForm(Nothing)
            SpecifyLocationForm.SelectFace("Cut Cavity")

        End If
        Return Retval
    End Function

    ''' <summary>
    ''' Copies oCav to the chosen face and point using the structures filled by
    ''' ProcessSelectedCavity, then updates connecting cavities and closes the form. oPointToInsert
    ''' and oFaceToInsert must already be set, and the structures must still exist, so this has to
    ''' run before FormClosed releases them.
    ''' </summary>
    Sub ExecuteCutCavity(Optional ByVal IsCopyAttachedSlot As Boolean = True)
        NewCavityDepth = oCavityStruct.GetDrillDepth
        NewCavityDia = oCavityStruct.GetDrillDia
        NewCavityNetname = oCavityStruct.GetPortNetName(1)
        oFacePoint = oPointToInsert
        oface = oFaceToInsert

        CopyCavity(swApp, partDoc, oCav, oPointToInsert, oFaceToInsert, LengthUnit, "", True, oCavityStruct, oCavityStructColl, IsCopyAttachedSlot)
        '==============================Code for open model same for all =================================
        Dim oLV As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, CType(Nothing, SolidWorks.Interop.sldworks.ModelDoc2))
        ' The unit passed to UpdateConnectingCavities comes from the database setting, not from
        ' LengthUnit. Any value other than "MM" is treated as inches.
        Dim sDBUnit As String = oLV.GetDatabaseUnit(swApp, CType(Nothing, SolidWorks.Interop.sldworks.ModelDoc2), True)
        If sDBUnit = "MM" Then
            UpdateConnectingCavities(swApp, partDoc, SolidWorks.Interop.swconst.swLengthUnit_e.swMM)
        Else
            UpdateConnectingCavities(swApp, partDoc, SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES)
        End If
        oLV = Nothing
        '===================================================================================================

        Err.Clear()
        Me.Close()
    End Sub

    Sub CancelcutCavity()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs from NewSelectionNotify while the select button is checked. It takes the last selected
    ''' object, and a face is mapped to its owning feature. Only RevCut, BaseBody, Cut or AdvHoleWzd
    ''' features are accepted, and the names are compared without regard to case.
    ''' </summary>
    Private Sub cmdSelectCavity_CheckedChanged()
        Dim oEmboss As Object
        If cmdSelectCavity.Checked = True Then
            ' Errors are suppressed here, so a selection that is not a feature or face leaves Feat
            ' as Nothing instead of throwing inside the event callback.
            On Error Resume Next
            Dim Feat As SolidWorks.Interop.sldworks.Feature
            Dim oFace As SolidWorks.Interop.sldworks.Face2
            Dim z(1) As Integer

            If cmdSelectCavity.Checked Then
                If isCancel Then Exit Sub
                ' GetSelectedObjectCount is used as the index, which picks the most recent item
                ' when several objects are selected.
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = SolidWorks.Interop.swconst.swSelectType_e.swSelFACES Then
                    oFace = CType(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount),  SolidWorks.Interop.sldworks.Face2)
                    Feat = CType(oFace.GetFeature,  SolidWorks.Interop.sldworks.Feature)

                Else
                    Feat = CType(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount),  SolidWorks.Interop.sldworks.Feature)
                End If
                If Feat.GetTypeName = "RevCut" Or UCase(Feat.GetTypeName) = UCase("BaseBody") Or UCase(Feat.GetTypeName) = UCase("cut") Or UCase(Feat.GetTypeName) = UCase("AdvHoleWzd") Then
                    oEmboss = Feat
                    oFace = Nothing
                    Feat = Nothing
                End If
                ' With no error, an unrecognised feature just returns, so the dialog keeps waiting
                ' for another pick.
                If oEmboss Is Nothing Then
                    If Err.Number <> 0 Then
                        Err.Clear()
                    Else
                        Exit Sub
                    End If
                End If

                bCavitySelected = True
                nCav = 1
                oCav = CType(oEmboss, SolidWorks.Interop.sldworks.Feature)
                cmdOK.Enabled = True
                ' The button is unchecked before calling the OK handler, so any further selection
                ' events no longer re-enter this routine.
                cmdSelectCavity.Checked = False
                Call cmdOK_Click(Nothing, Nothing)

            End If
            oEmboss = Nothing
            Feat = Nothing
            oFace = Nothing
        End If
    End Sub

    ''' <summary>
    ''' With no preselected cavity, the dialog is positioned, the selection is cleared, cavity
    ''' filters are applied and select mode starts. When oCav is already set, the event source and
    ''' selection manager are dropped, so picks in the model no longer change the cavity.
    ''' </summary>
    Private Sub frmCutPaste_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        isCancel = False
        isFormClosed = False
        If oCav Is Nothing Then
            Try
                ' Positioning failures are ignored, because the dialog still works at its default
                ' location.
                SetDialogPosition(Me, swApp, False, False)
            Catch ex As Exception

            End Try

            If partDoc IsNot Nothing Then partDoc.ClearSelection2(True)

            SetCavitySelectionFilters(swApp)
            cmdSelectCavity.Checked = True
            Call swApp.ActiveDoc.SetPickMode()

        Else
            oPartDoc = Nothing
            swSelMgr = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Restores the SolidWorks window and selection filters, then releases every document and
    ''' structure reference and clears the shared instance. After this, ExecuteCutCavity and the
    ''' location forms can no longer use this form's state.
    ''' </summary>
    Private Sub frmCutPaste_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            isFormClosed = True
            isCancel = True

            If swApp IsNot Nothing Then
                CommonFunctions.SetForegroundWindow(swApp.Frame.GetHwnd)
                ResetSelectionFilters(swApp)

            End If
            If partDoc IsNot Nothing Then
                partDoc.ClearSelection2(True)
            End If

            oCav = Nothing
            oface = Nothing
            oCavityStruct = Nothing
            oCavityStructColl = Nothing
            oFacePoint = Nothing
            swApp = Nothing
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing
            oPartDoc = Nothing
            resManager = Nothing
            myInstance.Dispose()
            myInstance = Nothing
            Me.Dispose()
            GC.Collect()
        Catch ex As Exception
            ' If cleanup throws partway, the shared instance is still cleared, so GetInstance can
            ' create a new dialog.
            myInstance = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Walks every feature in the part and returns True as soon as a RevCut, BaseBody or Cut
    ''' feature of type SLOT has Free1 equal to strGUID. It ends with the default False when no slot
    ''' refers to that cavity.
    ''' </summary>
    Private Function CheckCavityContainsSlot(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, ByVal oModel As SolidWorks.Interop.sldworks.ModelDoc2, ByVal strGUID As String) As Boolean
        If oModel Is Nothing Then oModel = CType(oApp.ActiveDoc,  SolidWorks.Interop.sldworks.ModelDoc2)
        Dim myfeature As SolidWorks.Interop.sldworks.Feature = CType(oModel.FirstFeature (),  SolidWorks.Interop.sldworks.Feature)
        oModel = Nothing
        Dim oCavData As VESTReadCavityData980.Extensions.classes.CavityData
        Dim bContinue As Boolean = True
        Do While bContinue And Not myfeature Is Nothing
            If myfeature.GetTypeName.ToLowerInvariant = "RevCut".ToLowerInvariant Or _
            myfeature.GetTypeName.ToLowerInvariant = "BaseBody".ToLowerInvariant Or _
            myfeature.GetTypeName.ToLowerInvariant = "Cut".ToLowerInvariant Then
                oCavData = New VESTReadCavityData980.Extensions.classes.CavityData(oApp, myfeature, oModel, LengthUnit)
                If UCaseN(Trim(oCavData.CavityType)) = "SLOT" Then
                    If oCavData.PrepareCavityForRead Then
                        If oCavData.Free1 = strGUID Then
                            Return True
                        End If
                    End If
                    oCavData = Nothing
                End If
            End If
            ' Advances to the next feature. The walk stops when GetNextFeature returns Nothing.
            If bContinue Then myfeature = CType(myfeature.GetNextFeature (),  SolidWorks.Interop.sldworks.Feature)
        Loop
    End Function
    ''' <summary>
    ''' SolidWorks raises this on each new selection in the part. Only the select-mode state decides
    ''' whether it is processed.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify

        ' Calls the parameterless overload, which does the cavity pick. The overload that handles
        ' CheckedChanged only restyles the button.
        If cmdSelectCavity.Checked Then Call cmdSelectCavity_CheckedChanged()
    End Function

    ''' <summary>
    ''' KeyPress carries no key code, so this relies on KeyDown having stored the key and the Shift
    ''' state first. Enter acts as OK and Escape acts as Cancel. Tab moves focus forward, or
    ''' backward when Shift is held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If KeyPressKeyCode = Windows.Forms.Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Tab Then
            Me.ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    Private Sub frmCutPaste_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Focus is taken on mouse entry so that the key handlers receive keys typed right after
        ' moving over the dialog from the model.
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Lets a caller supply the shared resource manager before an instance is created, so the
    ''' constructor does not build its own.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub cmdSelectCavity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectCavity.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(cmdSelectCavity)
    End Sub
End Class
