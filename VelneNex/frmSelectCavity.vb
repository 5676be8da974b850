' Shows a small dialog inside SolidWorks where the user picks a cavity in a part, then sends that
' pick to the command chosen by commandIndex (move, replace, drill, counterbore, offset hole,
' orifice plug or footprint rotation). GetInstance keeps one dialog at a time, and the constructor
' sets isInitialised, which gates Load, ShowForm and every command method. Each new pick in the
' part raises NewSelectionNotify. That runs chkCavity_CheckStateChanged, which reads the pick as
' CavityData, checks it against type rules and stores it in oCavityCollection. For most commands
' the pick goes straight to CavityFunction, which opens the follow-up form. For footprint
' rotation, PopulateCavityFPData and UpdatePreView draw a live preview, and cmdOK_Click checks the
' angle before dispatching. FormClosed removes the preview, restores selection filters, drops
' references and clears myInstance.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityBrowser980

Public Class frmSelectCavity
    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    Dim isKeyDown As Boolean = True
    ''' <summary>
    ''' Set True only by the constructor, and only for a part document whose access check passes.
    ''' While it is False, Load and ShowForm close the form and every command method does nothing.
    ''' </summary>
    Dim isInitialised As Boolean = False
    ''' <summary>
    ''' Load resets this to False before CommandSelection, which sets it True for RotateFootprint.
    ''' It decides whether a valid pick shows a preview and waits for OK, or dispatches at once.
    ''' </summary>
    Public IsRotateFPCommand As Boolean = False
    ''' <summary>
    ''' Public result flags the caller can read. FormClosed always leaves IsCancel True. A direct
    ''' dispatch sets IsOK True, which makes the selection handler close the form. cmdOK_Click sets
    ''' both IsCancel and IsOK True for a rotation.
    ''' </summary>
    Public IsCancel As Boolean = False
    Public IsLoaded As Boolean = False
    Public IsOK As Boolean = False
    Dim IsSelected As Boolean = False

    Public swApp As SldWorks
    Dim partDoc As ModelDoc2
    ''' <summary>
    ''' Declared WithEvents so NewSelectionNotify reaches oPartDoc_NewSelectionNotify. It is taken
    ''' from the active document at construction, and setting it to Nothing in FormClosed detaches
    ''' the handler.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc
    Dim swSelMgr As SelectionMgr
    Dim oSelectedCavity As Feature
    Dim LengthUnit As swLengthUnit_e
    Dim bEnableSelectionThruTransparency As Boolean
    Dim ToggleInputDimnValueOnCreate As Boolean
    Dim strSelectedCommand As String
    ''' <summary>
    ''' Working collection for the command methods. When they are called without a collection they
    ''' fall back to the last contents left here.
    ''' </summary>
    Dim oCollection As Collection = New Collection
    ''' <summary>
    ''' Holds the current pick: it is cleared before each add, so it has at most one item from
    ''' picking. It can also hold a preselection passed to the constructor, which Load uses for
    ''' footprint rotation.
    ''' </summary>
    Dim oCavityCollection As Collection = New Collection
    Dim SletObj As Feature
    ''' <summary>
    ''' Single-instance guard. GetInstance fills it; FormClosed and the failure path of ShowForm
    ''' clear it.
    ''' </summary>
    Private Shared myInstance As frmSelectCavity

    ''' <summary>
    ''' PopulateCavityFPData fills these with the parent cavity's face, centre, structure and
    ''' footprint members. UpdatePreView reads them to draw the preview.
    ''' </summary>
    Dim ParentCavityFace As Face2
    Dim ParentCavityCenter As MathPoint
    Dim FPCavityStructures As CCavityStructs
    ''' <summary>
    ''' Set by the caller before showing the form. When ShowAtMouseLocation is True, Load places the
    ''' form so the OK button lands near this point.
    ''' </summary>
    Public XLoc As Integer
    Public YLoc As Integer
    Public ShowAtMouseLocation As Boolean = False
    ''' <summary>
    ''' Footprint angle already on the parent cavity, in degrees. The preview adds the typed angle
    ''' to it: 30 plus a typed value that evaluates to 90 previews at 120.
    ''' </summary>
    Dim prvFPRotationAngle As Double = 0.0

    Public WriteOnly Property MDToolsBrowser() As CavityBrowser
        Set(ByVal value As CavityBrowser)
            objMDToolsBrowser = value
        End Set
    End Property
    ''' <summary>
    ''' Shared by every instance. The constructor always creates a new one, and FormClosed sets it
    ''' to Nothing.
    ''' </summary>
    Private Shared resManager As ResManager
	''' <summary>
	''' Loads localized captions and tooltips first. Only when both arguments are given, the
	''' document is a part and IsOperationAllowed accepts strAccessCode does it keep the selection
	''' manager, the length unit and the active document, and set isInitialised. If either argument
	''' is Nothing, the outer If has no Else, so isInitialised keeps its False default.
	''' </summary>
	Public Sub New(ByVal value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal strAccessCode As String, Optional ByVal Command_Renamed As Short = 0, Optional ByVal oCavityColl As Collection = Nothing)
        MyBase.New()

        InitializeComponent()
        resManager = New VestLocalization.ResManager
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
        If Not value Is Nothing And Not oDocument Is Nothing Then
            If oDocument.GetType = swDocumentTypes_e.swDocPART Then
                swApp = value
                partDoc = oDocument
                If IsOperationAllowed(swApp, strAccessCode) Then
                    swSelMgr = partDoc.SelectionManager
                    Dim LayoutVariables As New LayoutVariables(swApp, partDoc)
                    LengthUnit = LayoutVariables.getMDToolsUnitOfMeasurement(swApp, partDoc, True)
                    isInitialised = True
                    ' Events come from the active document, while commands act on partDoc, the
                    ' document passed in.
                    oPartDoc = swApp.ActiveDoc
                    ' These shared options are reset on each construction. showTextBox later
                    ' decides in Load and CommandSelection whether OK is shown and whether picking
                    ' starts enabled.
                    showOptionForFP = False
                    showTextBox = False
                    CheckBoxChecked = False
                    strRotationAngle = ""
                    IsMultipleSelectionAllowed = False
                    commandIndex = Command_Renamed
                    ' Without a preselection, the empty collection from the field initializer
                    ' stays, and Load treats it as "nothing picked yet".
                    If Not oCavityColl Is Nothing Then
                        oCavityCollection = oCavityColl
                    End If
                    ' Only footprint rotation needs OK, because the user must enter an angle; the
                    ' other commands run as soon as a valid pick is made.
                    If commandIndex = SelectCavityCalloutID.RotateFootprint Then
                        cmdOK.Visible = True
                    Else
                        cmdOK.Visible = False
                    End If
                Else
                    isInitialised = False
                End If
            Else
                isInitialised = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the preview inputs in one of three ways. A cavity that is not a footprint is its own
    ''' parent and has angle 0, with no footprint members. A footprint whose FootPrintID equals its
    ''' CavityID supplies both parent and footprint data. Any other footprint is first resolved to
    ''' its parent cavity feature. The angle comes from FPEnvelopeAngle through evaluateCircleDia
    ''' for advanced-hole cavities, and from FPAngle otherwise.
    ''' </summary>
    Private Sub PopulateCavityFPData(ByVal oCavity As CavityData) 'Handling for footprint rotations
        ' Cleared and recreated first, so an early Exit Sub below leaves empty structures rather
        ' than data from the previous pick.
        ParentCavityCenter = Nothing
        ParentCavityFace = Nothing
        ParentCavitystructure = Nothing
        ParentCavitystructure = New CCavityStructure

        FPCavityStructures = Nothing
        FPCavityStructures = New CCavityStructs

        ' In this branch the cavity has no footprint rotation, so prvFPRotationAngle is set to 0.
        If oCavity.IsFootPrint = False Then
            prvFPRotationAngle = 0.0
            CopyDataInStructureFromCavity(oCavity, ParentCavitystructure, False, True)
            oCavity.CavityCenterModelCord(ParentCavityCenter)
            oCavity.GetCavityFace(ParentCavityFace)
        Else
            If oCavity.FootPrintID = oCavity.CavityID Then
                PopulateFPDataNew(swApp, partDoc, oCavity, FPCavityStructures, LengthUnit, False, False)
                CopyDataInStructureFromCavity(oCavity, ParentCavitystructure, False, True)
                oCavity.CavityCenterModelCord(ParentCavityCenter)
                oCavity.GetCavityFace(ParentCavityFace)
                If (oCavity.IsAdvanceHoleCavity = True) Then
                    prvFPRotationAngle = evaluateCircleDia(oCavity.FPEnvelopeAngle)
                Else
                    prvFPRotationAngle = FPAngle(oCavity)
                End If
            Else
                Dim oCavityFeature As Feature
                ' GetFootPrintParentCavity returns success and hands back the feature by
                ' reference; only the failure branch does anything.
                If oCavity.GetFootPrintParentCavity(oCavityFeature) Then

                Else
                    MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    Exit Sub
                End If
                ' The parent is read with the same unit as the child. PrepareCavityForRead must
                ' succeed before any of its data is copied.
                Dim oFPCavity As CavityData = New CavityData(swApp, oCavityFeature, partDoc, LengthUnit)
                If Not oFPCavity.PrepareCavityForRead Then
                    MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    Exit Sub
                End If
                PopulateFPDataNew(swApp, partDoc, oFPCavity, FPCavityStructures, LengthUnit, False, False)
                CopyDataInStructureFromCavity(oFPCavity, ParentCavitystructure, False, True)
                oFPCavity.CavityCenterModelCord(ParentCavityCenter)
                oFPCavity.GetCavityFace(ParentCavityFace)

                If (oFPCavity.IsAdvanceHoleCavity = True) Then
                    prvFPRotationAngle = evaluateCircleDia(oFPCavity.FPEnvelopeAngle)
                Else
                    prvFPRotationAngle = FPAngle(oFPCavity)
                End If
                oFPCavity = Nothing
            End If
        End If

    End Sub
    ''' <summary>
    ''' FPEnvelopeAngle holds the name of a dimension on the parent's offset sketch, not a number.
    ''' The dimension's value in this configuration comes back as an array in system units (radians)
    ''' and is turned into degrees: 1.5708 gives about 90. An empty name, or a missing sketch,
    ''' dimension or value, gives 0. Every path passes its result through GetCorrectFPEnvelopeAngle.
    ''' An exception falls out of the empty Catch, and the function then returns 0.0, the Double
    ''' default.
    ''' </summary>
    Private Function FPAngle(ByVal oCavity As CavityData) As Double
        Try
            Dim FPRotationAngle As Double = 0.0
            Dim FPEnvelopeAngle As String
            FPEnvelopeAngle = oCavity.FPEnvelopeAngle
            Dim oSketch As Sketch
            Dim oFeat As Feature
            Dim oDim As Dimension
            If FPEnvelopeAngle = "" Then
                FPRotationAngle = 0
            Else
                If oCavity.GetParentCavityOffsetSketchForFootPrint(oSketch) Then
                    ' The sketch object is used through its Feature interface so Parameter can
                    ' look up the named dimension.
                    oFeat = oSketch
                    oDim = oFeat.Parameter(FPEnvelopeAngle)
                    If Not oDim Is Nothing Then
                        Dim CorrectedDimtext As Object
                        CorrectedDimtext = oDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                        If Not IsNothing(CorrectedDimtext) Then
                            FPRotationAngle = (CorrectedDimtext(0) * 180) / Math.PI
                        Else
                            FPRotationAngle = 0
                        End If
                    Else
                        FPRotationAngle = 0
                    End If
                Else
                    FPRotationAngle = 0
                End If
                oSketch = Nothing
                oFeat = Nothing
                oDim = Nothing
            End If
            Return oCavity.GetCorrectFPEnvelopeAngle(FPRotationAngle, True)
        Catch ex As Exception

        End Try
    End Function
	''' <summary>
	''' Returns a new dialog only when none exists; otherwise it returns Nothing, so callers must
	''' check the result. The slot frees up again when the form closes, or when ShowForm fails
	''' because the form was not initialised.
	''' </summary>
	Public Shared Function GetInstance(ByVal value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal strAccessCode As String, Optional ByVal Command_Renamed As Short = 0, Optional ByVal oCavityColl As Collection = Nothing) As frmSelectCavity
		If myInstance Is Nothing Then
			myInstance = New frmSelectCavity(value, oDocument, strAccessCode, Command_Renamed, oCavityColl)
			Return myInstance
		Else
			Return Nothing
		End If

	End Function

    Private Sub frmSelectCavity_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub

    Private Sub frmSelectCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' This is a shared setting, so it turns off cross-thread checks for every control in the
        ' process, not just this form.
        Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        If isInitialised = True Then
            Try
                ' Centres the form horizontally on the OK button under the point. With cmdOK.Left
                ' 100 and Width 80, Left becomes XLoc minus 140. The top is pulled up by the
                ' button's top, one and a half button heights and 35 more pixels. Positioning
                ' errors are ignored.
                If ShowAtMouseLocation = True Then
                    Me.Left = (XLoc - (cmdOK.Left + (cmdOK.Width / 2)))
                    Me.Top = (YLoc - ((cmdOK.Top + (cmdOK.Height * 1.5)) + 35))

                Else
                    SetDialogPosition(Me, swApp, False, False)
                End If
            Catch ex As Exception
            End Try


            ' Reset before CommandSelection, because that call sets the rotate flags again for
            ' RotateFootprint.
            IsLoaded = True
            IsOK = False
            IsCancel = False
            IsRotateFPCommand = False
            CommandSelection()

            ' Any command other than rotation starts with picking enabled, so the next selection
            ' dispatches at once.
            If strSelectedCommand <> "Rotate Footprint" Then
                cmdOK.Visible = False
                chkCavity.CheckState = CheckState.Checked
            Else
                lblCavity.Text = resManager.GetString("Footprint")
                If showTextBox Then
                    cmdOK.Visible = False
                Else
                    cmdOK.Visible = True
                    cmdOK.Enabled = True
                End If
                ' With no preselection the user must pick, so picking is enabled. With one, the
                ' checkbox is disabled, so new picks are ignored while the preview shows.
                If oCavityCollection Is Nothing Then
                    chkCavity.CheckState = CheckState.Checked
                Else
                    If oCavityCollection.Count = 0 Then
                        chkCavity.CheckState = CheckState.Checked
                    Else
                        chkCavity.CheckState = CheckState.Unchecked
                        chkCavity.Enabled = False
                        ' Collection indexes start at 1. A preselected face is turned into its
                        ' owning feature before it is read.
                        selectedFeature = oCavityCollection(1)
                        If TypeOf selectedFeature Is Face2 Then
                            selectedFeature = selectedFeature.GetFeature
                        End If
                        selectedCavityData = New CavityData(swApp, selectedFeature, partDoc, LengthUnit)
                        If selectedCavityData.PrepareCavityForRead Then
                            ' Slots, undercuts and O-rings get no preview. The dialog falls back
                            ' to interactive picking and drops the preselection.
                            If UCaseN(Trim(selectedCavityData.CavityType)) <> "SLOT" And UCaseN(Trim(selectedCavityData.CavityType)) <> "UNDERCUT" And UCaseN(Trim(selectedCavityData.CavityType)) <> "ORING" Then
                                PopulateCavityFPData(selectedCavityData)
                                UpdatePreView()
                            Else
                                chkCavity.CheckState = CheckState.Checked
                                chkCavity.Enabled = True
                                selectedFeature = Nothing
                                selectedCavityData = Nothing
                            End If
                        Else
                            chkCavity.CheckState = CheckState.Checked
                            chkCavity.Enabled = True
                            selectedFeature = Nothing
                            selectedCavityData = Nothing
                        End If
                    End If
                End If
            End If
            ' Selection filters are applied, then the active document enters pick mode so the user
            ' can select in the graphics area.
            SetCavitySelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode
        Else
            Try
                Close()
            Catch ex As Exception
            End Try
        End If
    End Sub
	''' <summary>
	''' Shows the form without blocking, owned by the SolidWorks main window, through the frame
	''' handle wrapped in SolidWorksWindow. If the constructor did not initialise the form, it
	''' closes and clears myInstance so GetInstance can build a new one.
	''' </summary>
	Sub ShowForm()
		If isInitialised = True Then
			Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
		Else
			Try
				Close()
				myInstance = Nothing
			Catch ex As Exception

			End Try
		End If
	End Sub
    ''' <summary>
    ''' Maps commandIndex to a window title and strSelectedCommand through SelectCavity. The empty
    ''' cases change nothing, so the title and strSelectedCommand keep their previous values for
    ''' those commands.
    ''' </summary>
    Function CommandSelection()
        Select Case commandIndex
            Case SelectCavityCalloutID.MDTools
                SelectCavity("MDTools ")
            Case SelectCavityCalloutID.EditCavity
                SelectCavity("EditCavity")
            Case SelectCavityCalloutID.MoveCavity
                SelectCavity("MoveCavity")
            Case SelectCavityCalloutID.DeleteCavity
            ' Footprint rotation shows the angle controls and sets strRotationAngle to 90 by
            ' default. It also makes the form taller, scaled from 185 for the screen DPI.
            Case SelectCavityCalloutID.RotateFootprint
                Text = resManager.GetString("RotateFootprint")
                strSelectedCommand = "Rotate Footprint"
                IsCancel = False
                IsLoaded = True
                IsOK = False
                strRotationAngle = "90"
                LblRotationAngle.Visible = True
                lblDegree.Visible = True
                cmbRotationAngle.Visible = True
                Me.Height = ChangeValAccToDPI(185)
                IsRotateFPCommand = True
                If showTextBox Then
                    chkCavity.CheckState = CheckState.Checked
                End If
            Case SelectCavityCalloutID.EditFootprint
            Case SelectCavityCalloutID.CopyCavity
            Case SelectCavityCalloutID.InsertOffsetHole
                SelectCavity("InsertOffsetHole")
            Case SelectCavityCalloutID.InsertOrificePlugonCavity
                SelectCavity("InsertOrificePlug")
            Case SelectCavityCalloutID.AddDrill
                SelectCavity("AddDrill")
            Case SelectCavityCalloutID.ReplaceCavity
                SelectCavity("ReplaceCavity")
            Case SelectCavityCalloutID.AddCounterBore
                SelectCavity("AddCounterBore")
                Text = resManager.GetString("AddCounterbore")
            Case SelectCavityCalloutID.ReplaceAllCavity
                SelectCavity("ReplaceAllCavity")
        End Select
    End Function

    ''' <summary>
    ''' Builds the title from three localized strings: the SelectCavity prefix, the AS1 joiner and
    ''' the command name, which is also the resource key. Load compares strSelectedCommand with the
    ''' rotation literal.
    ''' </summary>
    Sub SelectCavity(ByRef strCommandName As String)
        strSelectedCommand = strCommandName
        Text = resManager.GetString("SelectCavity") & resManager.GetString("AS1") & " " & resManager.GetString(strSelectedCommand)
    End Sub
    Private Sub lblCavity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCavity.Click
        ' CBool of the check state is False for Unchecked (0) and True for Checked (1), so a click
        ' on the label toggles the box.
        chkCavity.Checked = Not CBool(chkCavity.CheckState)
    End Sub
    ''' <summary>
    ''' Fires on every new selection in the part, but a pick is processed only while the checkbox is
    ''' checked. The handler returns 0.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If chkCavity.Checked Then chkCavity_CheckStateChanged()

    End Function

    ''' <summary>
    ''' Has no Handles clause; oPartDoc_NewSelectionNotify calls it. It reads the most recent pick
    ''' as a face's owning feature or as a body feature, then keeps only RevCut, Cut, BaseBody and
    ''' AdvHoleWzd features. It builds CavityData for the pick and applies the type rules. It then
    ''' either previews (rotation) or hides the form and dispatches. Exceptions are swallowed, so a
    ''' failed read simply leaves the dialog waiting.
    ''' </summary>
    Private Sub chkCavity_CheckStateChanged()
        Try
            If chkCavity.CheckState = CheckState.Checked Then
                Dim oSelectedCavity As Feature
                Dim oSelectedFace As Face2
                If swSelMgr Is Nothing Then Exit Sub
                ' SelectionMgr indexes start at 1, so the index equal to the count is the latest
                ' pick.
                If swSelMgr.GetSelectedObjectCount > 0 Then
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        oSelectedFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        oSelectedCavity = oSelectedFace.GetFeature
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                        oSelectedCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    Else
                        oSelectedCavity = Nothing
                    End If
                    If Not oSelectedCavity Is Nothing Then
                        If oSelectedCavity.GetTypeName = "RevCut" Or oSelectedCavity.GetTypeName = "Cut" Or oSelectedCavity.GetTypeName = "BaseBody" Or oSelectedCavity.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                            ' BHGroup cavities are read from the picked face. If such a feature is
                            ' picked directly rather than through a face, oSelectedFace is Nothing
                            ' here.
                            If oSelectedCavity.Name.Contains("BHGroup") = True Then
                                selectedCavityData = New CavityData(oSelectedFace, swApp, LengthUnit, partDoc)
                            Else
                                selectedCavityData = New CavityData(swApp, oSelectedCavity, partDoc, LengthUnit)
                            End If
                            If selectedCavityData.PrepareCavityForRead = True Then
                                Try
                                    ' When IsBulitInUC is set, the data is replaced by the cavity
                                    ' found through GetCavityDataWithGUID with the Free1 value. An
                                    ' empty Free1 ends handling with no action. Errors in the
                                    ' lookup are ignored, and the code carries on with whatever
                                    ' selectedCavityData then holds.
                                    If selectedCavityData.IsBulitInUC Then
                                        If selectedCavityData.Free1 = String.Empty Then
                                            oSelectedCavity = Nothing
                                            Exit Sub
                                        End If
                                        Dim LV As LayoutVariables = New LayoutVariables(swApp, partDoc)
                                        selectedCavityData = LV.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, selectedCavityData.Free1)
                                        oSelectedCavity = selectedCavityData.swFeature
                                        LV = Nothing
                                    End If
                                Catch ex As Exception
                                End Try

                                ' Undercuts and O-rings are always refused, and MoveCavity gets
                                ' its own message. Slots are refused except for MoveCavity. Every
                                ' other type still has to pass CheckCavityValidForCommand.
                                If UCaseN(Trim(selectedCavityData.CavityType)) <> "UNDERCUT" And UCaseN(Trim(selectedCavityData.CavityType)) <> "ORING" Then
                                    If UCaseN(Trim(selectedCavityData.CavityType)) = "SLOT" And Not (commandIndex = SelectCavityCalloutID.MoveCavity) Then
                                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.OkOnly, "MDTools")
                                    Else
                                        If CheckCavityValidForCommand(UCaseN(Trim(selectedCavityData.CavityType))) Then
                                            selectedFeature = oSelectedCavity
                                            ' The collection keeps only the latest pick. A BHGroup
                                            ' pick is stored as its face, which MoveCavity and
                                            ' ReplaceCavity handle as a face.
                                            oCavityCollection.Clear()
                                            If oSelectedCavity.Name.Contains("BHGroup") = True Then
                                                oCavityCollection.Add(oSelectedFace)
                                            Else
                                                oCavityCollection.Add(selectedFeature)
                                            End If

                                            IsSelected = True
                                            cmdOK.Enabled = True
                                            IsOK = True
                                            If IsRotateFPCommand Then
                                                IsOK = False
                                                cmbRotationAngle.SelectAll()
                                                Focus()
                                                cmdOK.Visible = True
                                                PopulateCavityFPData(selectedCavityData) 'Handling for footprint rotations
                                                UpdatePreView()
                                            Else
                                                Hide()
                                                CavityFunction(oCavityCollection, oSelectedFace)
                                            End If
                                            ' Unchecking stops later selection events from being
                                            ' processed. For rotation, another pick replaces this
                                            ' one only after the user checks the box again.
                                            chkCavity.Checked = False
                                            If IsOK = True Then Close()
                                        End If
                                    End If
                                Else
                                    If Not (commandIndex = SelectCavityCalloutID.MoveCavity) Then
                                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.OkOnly, "MDTools")
                                    Else
                                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.OkOnly, "MDTools")
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                oSelectedCavity = Nothing
                oSelectedFace = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the footprint preview at the existing angle plus the typed one. It runs after each
    ''' pick and on every change to the angle text. Nothing is drawn when no cavity is selected or
    ''' when the typed text evaluates below 0. The old preview graphics are removed before new ones
    ''' are created, so only one preview shows. Any exception is swallowed, which can leave no
    ''' preview.
    ''' </summary>
    Private Sub UpdatePreView()
        Try
            If selectedCavityData Is Nothing Then
                Exit Sub
            End If
            If evaluateCircleDia(cmbRotationAngle.Text) < 0.0 Then
                Exit Sub
            End If
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
            End If
            Try
                oGraphics.CleanUP()
            Catch ex As Exception
            End Try
            oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, oPartDoc, LengthUnit)
            ParentCavitystructure.FPEnvelopeAngle = prvFPRotationAngle + evaluateCircleDia(cmbRotationAngle.Text)
            oGraphics.CreateGraphicsFromData(Nothing, ParentCavitystructure, FPCavityStructures, ParentCavityCenter, ParentCavityFace, False, False)
            oGraphics.showGraphics()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Visual Basic's Select Case does not fall through, so the empty cases accept every type. Only
    ''' InsertOrificePlugonCavity, InsertOffsetHole and AddDrill refuse BH and LP cavities, each
    ''' after a message. The type arrives already trimmed and upper-cased.
    ''' </summary>
    Function CheckCavityValidForCommand(ByVal SelectedCavityType As String) As Boolean
        Select Case commandIndex
            Case SelectCavityCalloutID.ReplaceCavity
            Case SelectCavityCalloutID.DeleteCavity
            Case SelectCavityCalloutID.CopyCavity
            Case SelectCavityCalloutID.EditFootprint
            Case SelectCavityCalloutID.InsertOrificePlugonCavity
                If SelectedCavityType = "BH" Or SelectedCavityType = "LP" Then
                    MsgBox(resManager.GetString("ThisCommandDoesntSupportBoltHolesAndLocatingPinHoles"), MsgBoxStyle.OkOnly, "MDTools")
                    Return False
                End If
            Case SelectCavityCalloutID.InsertOffsetHole
                If SelectedCavityType = "BH" Or SelectedCavityType = "LP" Then
                    MsgBox(resManager.GetString("ThisCommandDoesntSupportBoltHolesAndLocatingPinHoles"), MsgBoxStyle.OkOnly, "MDTools")
                    Return False
                End If
            Case SelectCavityCalloutID.AddDrill
                If SelectedCavityType = "BH" Or SelectedCavityType = "LP" Then
                    MsgBox(resManager.GetString("ThisCommandDoesntSupportBoltHolesAndLocatingPinHoles"), MsgBoxStyle.OkOnly, "MDTools")
                    Return False
                End If
            Case SelectCavityCalloutID.AddCounterBore
            Case SelectCavityCalloutID.ReplaceAllCavity
            Case SelectCavityCalloutID.DeActivateCavity
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Sends the collection to the command for commandIndex; the empty cases do nothing. oface is
    ''' used only by ReplaceCavity, and RotateFootprint reads the angle that cmdOK_Click saved in
    ''' strRotationAngle.
    ''' </summary>
    Sub CavityFunction(ByVal oCavityObjectCollection As Collection, Optional ByVal oface As Face2 = Nothing)
        Select Case commandIndex
            Case SelectCavityCalloutID.MDTools
            Case SelectCavityCalloutID.EditCavity
            Case SelectCavityCalloutID.MoveCavity
                MoveCavity(oCavityObjectCollection)
            Case SelectCavityCalloutID.DeleteCavity
            Case SelectCavityCalloutID.RotateFootprint
                RotateFootprint(oCavityObjectCollection, strRotationAngle)
            Case SelectCavityCalloutID.EditFootprint
            Case SelectCavityCalloutID.CopyCavity
            Case SelectCavityCalloutID.InsertOrificePlugonCavity
                InsertOrificePlugOnCavity(oCavityObjectCollection)
            Case SelectCavityCalloutID.InsertOffsetHole
                InsertOffsetHole(oCavityObjectCollection)
            Case SelectCavityCalloutID.AddDrill
                AddDrill(oCavityObjectCollection)
            Case SelectCavityCalloutID.ReplaceCavity
                ReplaceCavity(oCavityObjectCollection, oface)
            Case SelectCavityCalloutID.AddCounterBore
                AddCounterBore(oCavityObjectCollection)
            Case SelectCavityCalloutID.ReplaceAllCavity
                ReplaceAllCavity(oCavityObjectCollection)
            Case SelectCavityCalloutID.DeActivateCavity
        End Select
    End Sub
    ''' <summary>
    ''' Rotates every footprint in the collection by the angle inside one undo step named by the
    ''' localized RotateFootprint string. The feature tree and graphics updates are off during the
    ''' loop, followed by one rebuild. On Error Resume Next lets the restore steps run even when one
    ''' rotation fails. Work starts only when GetBlockingState reports 0. If no collection is
    ''' passed, the last oCollection is used with an empty angle.
    ''' </summary>
    Sub RotateFootprint(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal strFPAngle As String = "")
        If isInitialised = True Then
            On Error Resume Next
            If partDoc.GetBlockingState = 0 Then
                Dim FPAngle As String = ""
                If oCavityObjectCollection Is Nothing Then
                Else
                    oCollection = oCavityObjectCollection
                    FPAngle = strFPAngle
                End If
                If Not oCollection Is Nothing Then
                    partDoc.Extension.StartRecordingUndoObject()
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    partDoc.ActiveView.EnableGraphicsUpdate = False
                    For i As Short = 1 To oCollection.Count
                        Dim oFeature As Object
                        oFeature = oCollection(i)
                        ' Faces are rotated through their owning feature.
                        If TypeOf oFeature Is Face2 Then
                            oFeature = oFeature.GetFeature
                        End If
                        RotateFootprintByAngle(swApp, partDoc, oFeature, FPAngle)
                        oFeature = Nothing
                    Next
                    partDoc.EditRebuild3()
                    partDoc.ClearSelection2(True)
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    partDoc.ActiveView.EnableGraphicsUpdate = True
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("RotateFootprint"))
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like RotateFootprint, but items are passed as they are, with no face-to-feature step, no
    ''' rebuild and no suspension of the tree or graphics. When a collection arrives with an empty
    ''' angle, oCollection is not replaced and the angle stays empty.
    ''' </summary>
    Sub RotateFootprintForXML(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal strFPAngle As String = "")
        On Error Resume Next
        If isInitialised = True Then
            If partDoc.GetBlockingState = 0 Then
                Dim FPAngle As String = ""
                If oCavityObjectCollection Is Nothing Then
                ElseIf strFPAngle = "" Then

                Else
                    oCollection = oCavityObjectCollection
                    FPAngle = strFPAngle
                End If
                If Not oCollection Is Nothing Then
                    partDoc.Extension.StartRecordingUndoObject()
                    For i As Short = 1 To oCollection.Count
                        Dim oFeature As Object
                        oFeature = oCollection(i)
                        RotateFootprintByAngle(swApp, partDoc, oFeature, FPAngle)
                        oFeature = Nothing
                    Next
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("RotateFootprint"))
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Takes the last item of the given collection, or of oCollection if none is given, and opens
    ''' the offset-hole form. The user's option for entering dimension values on create is saved and
    ''' switched off, and failed features are allowed. Both are restored afterwards, even when no
    ''' feature was found.
    ''' </summary>
    Sub InsertOffsetHole(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If isInitialised = True Then
            If partDoc.GetBlockingState = 0 Then
                If oCavityObjectCollection Is Nothing Then
                    If Not oCollection Is Nothing Then
                        selectedFeature = oCollection(oCollection.Count)
                    Else
                        selectedFeature = Nothing
                    End If
                Else
                    selectedFeature = oCavityObjectCollection(oCavityObjectCollection.Count)
                End If
                ToggleInputDimnValueOnCreate = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
                swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)
                swApp.AllowFailedFeatureCreation(True)
                If Not selectedFeature Is Nothing Then
                    FInsertOffsetHole.SetResourceManager(resManager)
                    Dim frmOffsetInstance As FInsertOffsetHole = FInsertOffsetHole.GetInstance(swApp, partDoc, LengthUnit)
                    frmOffsetInstance.showForm()
                    partDoc.ClearSelection2(True)
                End If
                swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, ToggleInputDimnValueOnCreate)
                swApp.AllowFailedFeatureCreation(False)
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as InsertOffsetHole, except the option and the failed-feature setting change
    ''' only when a feature is present.
    ''' </summary>
    Sub InsertOrificePlugOnCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If isInitialised = True Then
            If partDoc.GetBlockingState = 0 Then
                If oCavityObjectCollection Is Nothing Then
                    If Not oCollection Is Nothing Then
                        selectedFeature = oCollection(oCollection.Count)
                    Else
                        selectedFeature = Nothing
                    End If
                Else
                    selectedFeature = oCavityObjectCollection(oCavityObjectCollection.Count)
                End If

                If Not selectedFeature Is Nothing Then
                    ToggleInputDimnValueOnCreate = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
                    swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)
                    swApp.AllowFailedFeatureCreation(True)
                    FInsertOrificePlugOnCavity.SetResourceManager(resManager)
                    Dim oOrificePlugInstance As FInsertOrificePlugOnCavity = FInsertOrificePlugOnCavity.GetInstance(swApp, partDoc, LengthUnit)
                    oOrificePlugInstance.ShowForm()
                    oOrificePlugInstance = Nothing
                    partDoc.ClearSelection2(True)
                    swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, ToggleInputDimnValueOnCreate)
                    swApp.AllowFailedFeatureCreation(False)
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces oCollection with the argument, so Nothing clears it. The checks use the
    ''' selectedCavityData kept from the pick, not data rebuilt from selectedFeature. It refuses
    ''' footprint cavities, cavities with no free step, and cavities whose seven machining rows are
    ''' all in use. DoEvents first lets pending window messages run.
    ''' </summary>
    Sub AddCounterBore(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If isInitialised = True Then
            If partDoc.GetBlockingState = 0 Then
                oCollection = oCavityObjectCollection
                If Not oCollection Is Nothing Then
                    selectedFeature = oCollection(oCollection.Count)
                Else
                    selectedFeature = Nothing
                End If
                Application.DoEvents()
                If Not selectedFeature Is Nothing Then
                    If selectedCavityData.PrepareCavityForRead Then
                        If selectedCavityData.IsFootPrint = True Then
                            MsgBox(resManager.GetString("CannotAddCboreToAFootprintCavity"), MsgBoxStyle.Information, "MDTools")
                            selectedCavityData = Nothing
                            Exit Sub
                        End If
                        If NumberOfFreeStepsInParent(selectedCavityData) = 0 Then
                            MsgBox(resManager.GetString("NoStepIsFreeToAddACounterBore"), MsgBoxStyle.Information, "MDTools")
                            selectedCavityData = Nothing
                            Exit Sub
                        End If
                        Dim lngFieldCount As Short = 0
                        ' The ElseIf chain counts each row at most once, when any of its four
                        ' fields is filled. If rows 1 to 7 all have a depth, the count is 7 and
                        ' the counterbore is refused; one fully empty row gives 6 and the form
                        ' opens.
                        For k As Short = 1 To 7
                            If Trim(selectedCavityData.GetMachineDepth(k)) <> "" Then
                                lngFieldCount = lngFieldCount + 1
                            ElseIf Trim(selectedCavityData.GetMachineDia(k)) <> "" Then
                                lngFieldCount = lngFieldCount + 1
                            ElseIf Trim(selectedCavityData.GetMachineOperation(k)) <> "" Then
                                lngFieldCount = lngFieldCount + 1
                            ElseIf Trim(selectedCavityData.GetMachineTool(k)) <> "" Then
                                lngFieldCount = lngFieldCount + 1
                            End If
                        Next
                        If lngFieldCount = 7 Then
                            MsgBox(resManager.GetString("NoFreeMachiningSequenceFieldCounterBoreCannotBeAdded"), MsgBoxStyle.Information, "MDTools")
                            selectedCavityData = Nothing
                            Exit Sub
                        End If
                        frmAddCounterBore.SetResourceManager(resManager)
                        Dim oCounterBoreInstance As New frmAddCounterBore(swApp, partDoc, LengthUnit, Nothing)
                        oCounterBoreInstance.ShowForm()
                    Else
                        MsgBox(resManager.GetString("InvalidCavity"), MsgBoxStyle.Critical, "MDTools")
                    End If
                Else
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Passes the last item, face or feature, straight to the drill form. On Error Resume Next
    ''' turns any failure into a skipped statement. If this dialog's IsCancel is already True, the
    ''' drill form is closed right after it is shown. The dimension-entry option is saved and
    ''' restored as in InsertOffsetHole.
    ''' </summary>
    Sub AddDrill(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If isInitialised = True Then
            If partDoc.GetBlockingState = 0 Then
                On Error Resume Next
                If oCavityObjectCollection Is Nothing Then
                Else
                    oCollection = oCavityObjectCollection
                End If
                Dim oTempCav As Object
                If Not oCollection Is Nothing Then
                    oTempCav = oCollection(oCollection.Count)
                Else
                    oTempCav = Nothing
                End If

                If Not oTempCav Is Nothing Then
                    ToggleInputDimnValueOnCreate = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
                    swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)
                    swApp.AllowFailedFeatureCreation(True)
                    frmAddDrill.SetResourceManager(resManager)
                    Dim AddDrillForm As New frmAddDrill(swApp, partDoc, oTempCav, LengthUnit)
                    oTempCav = Nothing
                    AddDrillForm.ShowForm()
                    If IsCancel = True Then
                        AddDrillForm.Close()
                    End If
                    partDoc.ClearSelection2(True)
                    swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, ToggleInputDimnValueOnCreate)
                    swApp.AllowFailedFeatureCreation(False)
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Turns a face into its feature, then reads the cavity in meters without a document. For a
    ''' BHGroup it reads from oface, which is Nothing when the call comes from cmdOK_Click. The
    ''' replace form opens with False only when the read succeeds; ReplaceAllCavity passes True.
    ''' </summary>
    Sub ReplaceCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal oface As Face2 = Nothing)
        If isInitialised = True Then
            If partDoc.GetBlockingState = 0 Then
                oCollection = oCavityObjectCollection
                If Not oCollection Is Nothing Then
                    selectedFeature = oCollection(oCollection.Count)
                Else
                    selectedFeature = Nothing
                End If
                On Error Resume Next
                Application.DoEvents()
                If TypeOf selectedFeature Is Face2 Then selectedFeature = selectedFeature.GetFeature
                If Not selectedFeature Is Nothing Then
                    If selectedFeature.Name.Contains("BHGroup") Then
                        selectedCavityData = New CavityData(oface, swApp, swLengthUnit_e.swMETER, Nothing)
                    Else
                        selectedCavityData = New CavityData(swApp, selectedFeature, Nothing, swLengthUnit_e.swMETER)
                    End If
                    If selectedCavityData.PrepareCavityForRead Then
                        FReplaceCavity.SetResourceManager(resManager)
                        Dim frmReplaceInstance As New FReplaceCavity(swApp, partDoc, LengthUnit)
                        frmReplaceInstance.ShowForm(False)
                    End If
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as ReplaceCavity without the face handling, opening the replace form with True.
    ''' </summary>
    Sub ReplaceAllCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If isInitialised = True Then
            If partDoc.GetBlockingState = 0 Then
                oCollection = oCavityObjectCollection
                If Not oCollection Is Nothing Then
                    selectedFeature = oCollection(oCollection.Count)
                Else
                    selectedFeature = Nothing
                End If
                On Error Resume Next
                Application.DoEvents()
                If Not selectedFeature Is Nothing Then
                    selectedCavityData = New CavityData(swApp, selectedFeature, Nothing, swLengthUnit_e.swMETER)
                    If selectedCavityData.PrepareCavityForRead Then
                        FReplaceCavity.SetResourceManager(resManager)
                        Dim frmReplaceInstance As New FReplaceCavity(swApp, partDoc, LengthUnit)
                        frmReplaceInstance.ShowForm(True)
                    End If
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub
    ''' <summary>
    ''' A face opens the move form for that face. A feature is refused when the last entry of
    ''' IsSuppressed2, across all configuration names, is True. Otherwise the move form opens for
    ''' the feature. Exceptions are shown to the user under the localized SelectCavity title.
    ''' </summary>
    Sub MoveCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        Try
            If isInitialised = True Then
                If partDoc.GetBlockingState = 0 Then

                    If Not oCavityObjectCollection Is Nothing Then
                        oCollection = oCavityObjectCollection
                    End If
                    Dim oTempcav As Object
                    If Not oCollection Is Nothing Then oTempcav = oCollection(oCollection.Count) Else oTempcav = Nothing
                    If Not oTempcav Is Nothing Then
                        frmMove.SetResourceManager(resManager)
                        If TypeOf oCollection(oCollection.Count) Is Face2 Then
                            Dim oFace As Face2 = oCollection(oCollection.Count)
                            Dim oMoveCavityForm = New frmMove(swApp, partDoc, oFace, LengthUnit)
                            oMoveCavityForm.ShowForm()
                        Else
                            Dim oSupp = oTempcav.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, partDoc.GetConfigurationNames)
                            If oSupp(UBound(oSupp)) = "True" Then
                                MsgBox(resManager.GetString("CannotMoveASuppressedCavity"), MsgBoxStyle.Information, "MDTools")
                                Exit Sub
                            End If
                            Dim oFeat As Feature = oCollection(oCollection.Count)
                            Dim oMoveCavityForm = New frmMove(swApp, partDoc, oFeat, LengthUnit)
                            oMoveCavityForm.ShowForm()
                        End If
                    End If
                Else
                    MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
                End If
            End If
        Catch objException As Exception
            MsgBox(objException.Message, , resManager.GetString("SelectCavity"))
        End Try
    End Sub
    ''' <summary>
    ''' Turns off the selection filter before closing; FormClosed then does the rest of the cleanup.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        IsCancel = True
        swApp.SetApplySelectionFilter(False)
        Me.Close()
    End Sub
    ''' <summary>
    ''' For rotation it rejects an empty, non-numeric or out-of-range angle, or a missing pick. 400
    ''' is refused, while 360 and -360 are accepted. The angle is saved in strRotationAngle before
    ''' CavityFunction, because RotateFootprint reads it there. Finally closes the form even when
    ''' the command throws.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If IsRotateFPCommand Then
            If cmbRotationAngle.Text = "" Then
                MsgBox(resManager.GetString("EnterRotationAngle"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                cmbRotationAngle.Focus()
                Exit Sub
            End If
            If Not IsNumeric(cmbRotationAngle.Text) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                cmbRotationAngle.Focus()
                Exit Sub
            End If
            If CDbl(cmbRotationAngle.Text) > 360 Then
                MsgBox(resManager.GetString("RotationAngleCannotBeGreaterThan360Degrees"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                cmbRotationAngle.Focus()
                Exit Sub
            End If
            If CDbl(cmbRotationAngle.Text) < -360 Then
                MsgBox(resManager.GetString("RotationAngleCannotBeLessThan360Degrees"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                cmbRotationAngle.Focus()
                Exit Sub
            End If
            If oCavityCollection.Count = 0 Then
                MsgBox(resManager.GetString("SelectAFootprintToRotate"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                Exit Sub
            End If

            strRotationAngle = cmbRotationAngle.Text
            IsCancel = True
            IsOK = True
        End If
        Try
            CavityFunction(oCavityCollection)
        Catch ex As Exception
        Finally
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Removes the preview, resets the selection filters, brings the SolidWorks window forward and
    ''' clears the selection. It then drops all references, including the shared resManager.
    ''' myInstance is cleared in Finally so GetInstance works again even if cleanup fails, and a
    ''' full garbage collection runs after the references are dropped.
    ''' </summary>
    Private Sub frmSelectCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
            End If
            Try
                oGraphics.CleanUP()
            Catch ex As Exception
            End Try
            oGraphics = Nothing
        Catch ex As Exception

        End Try
        Try
            IsCancel = True
            IsLoaded = False
            If Not swApp Is Nothing Then
                resetSelectionFilters(swApp)
                SetForegroundWindow(swApp.Frame.GetHWnd)
            End If
            If Not partDoc Is Nothing Then
                partDoc.ClearSelection2(True)
            End If
            swApp = Nothing
            partDoc = Nothing
            swSelMgr = Nothing
            oSelectedCavity = Nothing
            oPartDoc = Nothing
            oCavityCollection = Nothing
            SletObj = Nothing
            oCollection = Nothing
            resManager = Nothing
        Catch Ex As Exception
        Finally
            myInstance = Nothing
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' KeyPress carries a character, not a key code, so it relies on the code that From_KeyDown
    ''' stored just before. Enter clicks OK only for rotation. Tab moves focus forward, or backward
    ''' when Shift was held. Escape acts as Cancel.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            If commandIndex = SelectCavityCalloutID.RotateFootprint Then
                cmdOK.PerformClick()
            End If
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Giving the form focus whenever the pointer enters lets the key handling above work without a
    ''' click first.
    ''' </summary>
    Private Sub frmSelectCavity_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub

    Private Sub cmbRotationAngle_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbRotationAngle.KeyPress
        ProcessComboBoxForNumericValue(cmbRotationAngle, e, False)
    End Sub
    ''' <summary>
    ''' Each edit of the angle redraws the preview, so the part shows the result before OK.
    ''' </summary>
    Private Sub cmbRotationAngle_TextChanged(sender As Object, e As EventArgs) Handles cmbRotationAngle.TextChanged
        UpdatePreView()
    End Sub
	''' <summary>
	''' The constructor always makes its own ResManager, so a manager set here before construction
	''' is replaced.
	''' </summary>
	Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
		resManager = oResourceManager
	End Sub
	Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
		Return CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
	End Function

	''' <summary>
	''' Only restyles the checkbox; picks are handled by chkCavity_CheckStateChanged through the
	''' selection event.
	''' </summary>
	Private Sub chkCavity_CheckedChanged(sender As Object, e As EventArgs) Handles chkCavity.CheckedChanged
		ChangeAppearanceOfCheckBoxForWin11(chkCavity)
	End Sub
End Class
