' Runs the modeless dialog that puts an orifice plug into an existing cavity of the active
' SolidWorks part. A caller gets the single instance through GetInstance, loads the plug's cavity
' data with PopulateOrificeValue (optionally refreshed from the cavity library), and shows the
' dialog with ShowForm. While the cavity checkbox is ticked, each new selection in the part is
' tested as a host cavity, and a valid host reveals the component ID box, the merge option and the
' OK button. cmdOK_Click then validates plug and host, reconciles their net names and inserts the
' plug through CavityByRevolution. On success it may recolour the host, and closing the form
' resets the selection filters and releases the singleton.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTReadCavityData980.Extensions.classes
Imports VESTManifold980

Public Class frmSelectOrificeCavity

    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    Dim isKeyDown As Boolean = True

    Private isInitialised As Boolean = False
    ''' <summary>
    ''' Public status flags for the caller. Load clears IsOK and IsCancel, a valid host selection
    ''' sets IsOK, and both Cancel and FormClosed set IsCancel.
    ''' </summary>
    Public IsCancel As Boolean = False
    Public IsLoaded As Boolean = False
    Public IsOK As Boolean = False
    Private IsSelected As Boolean = False

    ''' <summary>
    ''' Set only when the constructor receives a part document; most members use it without a null
    ''' check, so they assume isInitialised is True.
    ''' </summary>
    Public swApp As SldWorks
    ''' <summary>
    ''' Holds the application's active document, not the document passed to the constructor, which
    ''' is only used for the part-type check.
    ''' </summary>
    Private partDoc As ModelDoc2


    ''' <summary>
    ''' Refers to the same active document as partDoc, but typed as PartDoc with WithEvents so that
    ''' NewSelectionNotify can drive the host-cavity check.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc

    Private swSelMgr As SelectionMgr

    Private oSelectedCavity As Feature

    ''' <summary>
    ''' Passed to every CavityData, CavityByRevolution and Coloring object built here, and picks
    ''' INCH or MM when the cavity library is opened.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e


    Private bEnableSelectionThruTransparency As Boolean
    Private ToggleInputDimnValueOnCreate As Boolean

    Private strSelectedCommand As String

    'Defining collection objects
    Private oCollection As New Collection
    Private SletObj As Feature

    ''' <summary>
    ''' Single live instance handed out by GetInstance. It is cleared in FormClosed, and in ShowForm
    ''' when the form could not be initialised.
    ''' </summary>
    Private Shared myInstance As frmSelectOrificeCavity

    Private ParentCavityFace As Face2
    Private ParentCavityCenter As MathPoint
    Private FPCavityStructures As VESTCavityStructure980.CCavityStructs
    Public XLoc As Integer
    Public YLoc As Integer
    ''' <summary>
    ''' When True, Load places the form relative to XLoc and YLoc instead of using
    ''' SetDialogPosition.
    ''' </summary>
    Public ShowAtMouseLocation As Boolean = False
    Private prvFPRotationAngle As Double = 0

    ''' <summary>
    ''' Final component ID chosen in cmdOK_Click: the trimmed text box value, or the merged form
    ''' "hostID-text". It is set before the form itself is passed to the insertion call.
    ''' </summary>
    Friend ComponentID As String

    Public WriteOnly Property MDToolsBrowser() As VESTCavityBrowser980.CavityBrowser
        Set(ByVal value As VESTCavityBrowser980.CavityBrowser)
            ' Write-only: the browser is stored in the mdlInsertCavity module rather than in this
            ' form.
            mdlInsertCavity.objMDToolsBrowser = value
        End Set
    End Property

    Public Sub New(ByVal value As SldWorks, ByVal oDocument As ModelDoc2, ByVal oLengthUnit As swLengthUnit_e)

        MyBase.New()
        ' A manager installed earlier through SetResourceManager is kept; a new one is created
        ' only when none exists yet.
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If

        ' A failure in InitializeComponent is only reported, and construction goes on with
        ' whatever controls were created.
        Try
            InitializeComponent()
        Catch ex As Exception
            MsgBox(ex.Message, , "InitializeComponent")
        End Try

        resManager.UpdateFromResourceFile(Controls, Me.Text)

        resManager.UpdateToolTipFromResourseFile(Controls, ToolTip1)

        ' If either argument is Nothing, isInitialised keeps its default of False, so Load and
        ' ShowForm will close the form.
        If Not value Is Nothing And Not oDocument Is Nothing Then
            ' ModelDoc2.GetType is the SolidWorks document-type query here, so only part documents
            ' are accepted.
            If oDocument.GetType = Global.SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART Then
                swApp = value
                partDoc = swApp.ActiveDoc
                swSelMgr = partDoc.SelectionManager
                oLayoutVariables = New LayoutVariables(swApp, partDoc)
                LengthUnit = oLengthUnit
                isInitialised = True

                oPartDoc = swApp.ActiveDoc
                ' Selection is restricted to one object at a time for this command.
                IsMultipleSelectionAllowed = False

                ' OK stays hidden until chkCavity_CheckStateChanged accepts a host cavity.
                cmdOK.Visible = False
            Else
                isInitialised = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hands out a new form only when none is alive. A second call while a form exists returns
    ''' Nothing, so callers must test the result before using it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmSelectOrificeCavity
        If myInstance Is Nothing Then
            myInstance = New frmSelectOrificeCavity(value, oDocument, nLengthUnit)
            GetInstance = myInstance
        Else
            GetInstance = Nothing
        End If
    End Function

    ''' <summary>
    ''' Working state for the plug: its library and cavity names, the plug's own Cavity copy, and
    ''' whether library data should overlay it.
    ''' </summary>
    Dim CavityName As String
    Dim LibraryName As String
    Dim orificePlugCavity As Cavity
    Dim UseLibraryData As Boolean

    ''' <summary>
    ''' Must run before OK is pressed, because cmdOK_Click reads orificePlugCavity without a null
    ''' check. Only the first array element is used. It is copied with all properties, including
    ''' ComponentID and port net names, and the optional library overlay then replaces geometry but
    ''' not those identity fields. success is always True on return.
    ''' </summary>
    Public Sub PopulateOrificeValue(ByVal _CavityName As String, ByVal _LibraryName As String, ByVal objCavity As Cavity(), ByRef success As Boolean, ByVal _UseLibraryData As Boolean, Optional ByVal _EmbossText As EmbossText = Nothing)
        CavityName = _CavityName
        LibraryName = _LibraryName
        orificePlugCavity = New Cavity
        CopyDataFromVESTCavity(objCavity(0), orificePlugCavity, True)
        UseLibraryData = _UseLibraryData
        EmbossText = _EmbossText
        If UseLibraryData = True Then
            CollectCavDiameterData(CavityName, LibraryName)
        End If
        success = True
    End Sub


    ''' <summary>
    ''' For a form that failed initialisation, the form closes at once. Otherwise it is positioned,
    ''' the flags are reset, the title is set, SolidWorks is put into cavity pick mode and the
    ''' cavity checkbox is ticked.
    ''' </summary>
    Private Sub frmSelectCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' This is a shared setting, so it turns off cross-thread call checks for every control in
        ' the process, not only this form.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        If isInitialised = True Then
            Try

                If ShowAtMouseLocation Then
                    ' Puts the centre of the OK button under the mouse horizontally. For example,
                    ' with cmdOK.Left 100 and Width 80 the form's Left becomes XLoc - 140.
                    Me.Left = XLoc - (cmdOK.Left + cmdOK.Width / 2)
                    Me.Top = YLoc - (cmdOK.Top + (cmdOK.Height * 1.5) + 35)
                Else
                    SetDialogPosition(Me, swApp, False, False)
                End If
            Catch ex As Exception
                ' A positioning failure is ignored, and the form then opens wherever Windows
                ' places it.
                Exit Try
            End Try
            IsLoaded = True
            IsOK = False
            IsCancel = False
            Me.Text = resManager.GetString("InsertOrificePlug")
            SetCavitySelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()

            ' Ticking the box arms oPartDoc_NewSelectionNotify. chkCavity_CheckStateChanged has no
            ' Handles clause, so it does not run here; it runs on the next selection.
            chkCavity.CheckState = System.Windows.Forms.CheckState.Checked

        Else
            Try
                Me.Close()
            Catch ex As Exception
                Exit Try
            End Try
        End If
    End Sub

    Public Sub ShowForm()
        If isInitialised = True Then
            ' Shows the form modeless, owned by the SolidWorks main window through its handle.
            Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
        Else
            Try
                Me.Close()
                myInstance = Nothing
            Catch ex As Exception
                Exit Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Stores the command name and uses it as the resource key for the window title.
    ''' </summary>
    Public Sub SelectCavity(ByRef strCommandName As String)
        strSelectedCommand = strCommandName
        Me.Text = resManager.GetString(strSelectedCommand)
    End Sub

    Private Sub lblCavity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCavity.Click
        chkCavity.Checked = Not chkCavity.Checked
    End Sub

    ''' <summary>
    ''' Raised by SolidWorks for every new selection in the part. The check runs only while
    ''' chkCavity is ticked, and Return Nothing gives 0 to SolidWorks.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If chkCavity.Checked Then
            chkCavity_CheckStateChanged()
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Evaluates the most recent selection as the host cavity. A face is mapped to its owning
    ''' feature, a feature is used directly, and any other type is ignored. Only RevCut, Cut,
    ''' BaseBody and hole-wizard features go on to CavityData; built-in undercuts are redirected to
    ''' their parent cavity, and undercut, O-ring, slot, BH and LP types are refused. An accepted
    ''' host is stored in selectedCavityData and selectedFeature and then unlocks the OK controls.
    ''' </summary>
    Private Sub chkCavity_CheckStateChanged()
        Try
            If chkCavity.CheckState = System.Windows.Forms.CheckState.Checked Then
                If swSelMgr Is Nothing Then Exit Sub
                Dim face As Face2
                ' This local shadows the field of the same name, so the field is left untouched by
                ' this method.
                Dim oSelectedCavity As Feature
                If swSelMgr.GetSelectedObjectCount > 0 Then
                    ' Selection indices in SolidWorks start at 1, so using the count as the index
                    ' reads the last item selected.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        face = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        oSelectedCavity = face.GetFeature
                        face = Nothing
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFEATURES Then
                        oSelectedCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    Else
                        oSelectedCavity = Nothing
                    End If

                    If Not (oSelectedCavity) Is Nothing Then

                        ' Only the hole-wizard type name is compared case-insensitively; the other
                        ' three must match exactly.
                        If oSelectedCavity.GetTypeName = "RevCut" Or oSelectedCavity.GetTypeName = "Cut" Or oSelectedCavity.GetTypeName = "BaseBody" Or oSelectedCavity.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                            selectedCavityData = New CavityData(swApp, oSelectedCavity, partDoc, LengthUnit)
                            If selectedCavityData.PrepareCavityForRead Then

                                Try
                                    ' For a built-in undercut, Free1 carries the GUID of the
                                    ' parent cavity, which is then looked up so the parent becomes
                                    ' the host. An empty Free1 ends the check without accepting
                                    ' anything.
                                    If selectedCavityData.IsBulitInUC = True Then
                                        If selectedCavityData.Free1 = String.Empty Then
                                            oSelectedCavity = Nothing
                                            Exit Sub
                                        End If
                                        Dim oLayoutVariables As LayoutVariables = New LayoutVariables(swApp, partDoc)

                                        selectedCavityData = oLayoutVariables.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, selectedCavityData.Free1)

                                        oSelectedCavity = selectedCavityData.swFeature
                                        oLayoutVariables = Nothing
                                    End If
                                Catch ex As Exception
                                End Try

                                'VERIFY IF CAVITY IS NOT AN ORING, SLOT, BH, LP, OR UNDERCUT
                                If UCaseN(Trim(selectedCavityData.CavityType)) <> UCaseN("UNDERCUT") And UCaseN(Trim(selectedCavityData.CavityType)) <> UCaseN("ORING") And UCaseN(Trim(selectedCavityData.CavityType)) <> UCaseN("SLOT") Then
                                    If UCaseN(Trim(selectedCavityData.CavityType)) <> UCaseN("BH") And UCaseN(Trim(selectedCavityData.CavityType)) <> UCaseN("LP") Then
                                        ' BH and LP were already excluded just above, so every
                                        ' type that reaches this call returns True.
                                        If CheckCavityValidForCommand(UCaseN(Trim(selectedCavityData.CavityType))) = True Then
                                            selectedFeature = oSelectedCavity


                                            IsSelected = True


                                            cmdOK.Visible = True
                                            cmdOK.Enabled = True

                                            LblComponentID.Visible = True
                                            If My.Settings.MergeOrifcieCheckedHI Then
                                                txtComponentID.Text = orificePlugCavity.ComponentID
                                            Else
                                                txtComponentID.Text = orificePlugCavity.ComponentID
                                            End If
                                            txtComponentID.Visible = True

                                            optMergeCavities.Checked = My.Settings.MergeOrifcieCheckedHI
                                            optMergeCavities.Visible = True
                                            optMergeCavities.Enabled = True
                                            ' Grows the form to show the revealed controls, with
                                            ' 206 scaled to the current screen DPI.
                                            Me.Height = ChangeValAccToDPI(206)
                                            cmdOK.Focus()
                                            IsOK = True
                                            ' Unticking disarms NewSelectionNotify, so later
                                            ' clicks in the part no longer replace the accepted
                                            ' host.
                                            chkCavity.Checked = False
                                        End If
                                    Else
                                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportBHLPSlotsORingsAndUndercuts1"), MsgBoxStyle.OkOnly, "MDTools")
                                    End If
                                Else
                                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportBHLPSlotsORingsAndUndercuts1"), MsgBoxStyle.OkOnly, "MDTools")
                                End If

                            End If
                        End If
                    End If

                End If
                oSelectedCavity = Nothing
                face = Nothing
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns False and shows a message for the BH and LP type codes, and True for any other code.
    ''' Callers pass an upper-cased, trimmed type.
    ''' </summary>
    Public Function CheckCavityValidForCommand(ByVal SelectedCavityType As String) As Boolean

        If SelectedCavityType = "BH" Or SelectedCavityType = "LP" Then
            MsgBox(resManager.GetString("ThisCommandDoesntSupportBoltHolesAndLocatingPinHoles"), MsgBoxStyle.OkOnly, "MDTools")
            Return False
        Else
            Return True
        End If
    End Function
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        IsCancel = True
        ' Turns the selection filter off before closing. FormClosed then also resets the filters.
        swApp.SetApplySelectionFilter(False)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks run in this order, and each refusal returns while leaving the form open: part
    ''' document, plug not a footprint, plug not a sun cavity, plug type CV or PORT, diameter
    ''' clearance, component ID, and host not BH or LP. A drill-hole host that is not a footprint
    ''' needs a Yes. After that, every exit, including declining a net-name prompt, passes through
    ''' the Finally block and closes the form, unless insertion returns False.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If partDoc.GetType <> Global.SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART Then
            partDoc = Nothing
            MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        If (orificePlugCavity.IsFootPrint = True) Then
            MsgBox(resManager.GetString("CannotInsertAFootprintAsOrificePlug"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If


        If (orificePlugCavity.IsSunCavity = True) Then
            MsgBox(resManager.GetString("SunCavityCannotBeUsedAsOrificePlug"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        If UCaseN(orificePlugCavity.CavityType) <> "CV" And UCaseN(orificePlugCavity.CavityType) <> "PORT" Then
            MsgBox(resManager.GetString("OrificePlugCanBeOnlyPortTypesOrCartridgeValveTypes"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        ' The host's smallest diameter must be strictly larger than the plug's largest. For
        ' example, a host minimum of 10 against a plug maximum of 10 is refused.
        If (GetMinDiaExistingCavity(selectedCavityData) <= GetMaxDiaOrificePlug(orificePlugCavity)) Then
            MsgBox(resManager.GetString("OrificePlugSpotFaceDiameterCannotBeGreaterThanMinDiameterOfTheFirstCavity"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        If Trim(txtComponentID.Text) = "" Then
            MsgBox(resManager.GetString("EnterComponentId"), MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        Else

            ComponentID = txtComponentID.Text.Trim

            If optMergeCavities.Checked = True Then
                ' With merge on, the ID is prefixed with the host's ID. For example, host "V1" and
                ' text "OP" give "V1-OP".
                ComponentID = DefaultComponentIDAccTxtbox(txtComponentID.Text.Trim)
            End If

            If optMergeCavities.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If CheckDuplicateCompID(swApp, Trim(ComponentID)) Then
                    MsgBox(resManager.GetString("TheComponentIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
                    txtComponentID.Focus()
                    Exit Sub
                End If
            Else
                ' When merging, an ID equal to the host's own ID (ignoring case and surrounding
                ' spaces) skips the duplicate check, because it is expected to exist already.
                If ComponentID.Trim.ToLowerInvariant <> selectedCavityData.ComponentID.Trim.ToLowerInvariant Then
                    If CheckDuplicateCompID(swApp, Trim(ComponentID)) Then
                        MsgBox(resManager.GetString("TheComponentIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
                        txtComponentID.Focus()
                        Exit Sub
                    End If
                End If
            End If

        End If

        If UCaseN(selectedCavityData.CavityType) = "BH" Or UCaseN(selectedCavityData.CavityType) = "LP" Then
            MsgBox(resManager.GetString("CannotInsertAOrificePlugInThisTypeOfCavity"), MsgBoxStyle.Information, "MDTools")

            Exit Sub
        End If

        If UCaseN(selectedCavityData.CavityType) = "DH" And selectedCavityData.IsFootPrint = False Then
            If MsgBox(resManager.GetString("InsertingOrificePlugInADrillHoleContinue") & vbNewLine & vbNewLine & _
                      resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.Information + MsgBoxStyle.YesNo, "MDTools") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Dim keepOpen As Boolean = False
        Try

            Dim BottomPortNetname As String = GetBottomPortNetName(selectedCavityData)
            Dim Port1NetName = orificePlugCavity.GetPortNetName(1)
            Dim Port2NetName = orificePlugCavity.GetPortNetName(2)

            If Port1NetName.Trim = "" And Port2NetName.Trim <> "" Then
                Port1NetName = Port2NetName
            End If

            If Port1NetName.Trim <> "" And Port2NetName.Trim = "" Then
                Port2NetName = Port1NetName
            End If

            Dim msg As String = ""

            Dim bLibraryData As Boolean = False

            ' In every branch that continues, the host's bottom net ends up equal to the plug's
            ' port 2 net. The host is either rewritten to Port2NetName, or the plug ports are
            ' swapped when the host already matches port 1.
            If BottomPortNetname.Trim = "" And Port1NetName <> "" Then
                ' A PORT host with Free6 set to "1" is relabelled silently; any other host needs
                ' the user's OK first.
                If selectedCavityData.Free6 = "1" And selectedCavityData.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Then
                    ChangeBottomPortNetName(selectedCavityData, Port2NetName)
                    ' bLibraryData marks a non-virtual cavity whose net changed, to be recoloured.
                    If selectedCavityData.IsVirtual = False Then bLibraryData = True
                Else
                    If MsgBox(resManager.GetString("NetNameNotSpecifiedForTheCavity") & " " & resManager.GetString("MdtoolsWillAssignTheOrificePlugNetNameForCavity") & vbNewLine & vbNewLine & resManager.GetString("ClickOkToContinue"), MsgBoxStyle.OkCancel, "MDTools") = MsgBoxResult.Ok Then
                        ChangeBottomPortNetName(selectedCavityData, Port2NetName)
                        If selectedCavityData.IsVirtual = False Then bLibraryData = True
                    Else
                        ' This Exit Sub is inside the Try, so the Finally block still closes the
                        ' form.
                        Exit Sub
                    End If
                End If
            Else
                ' When the host's bottom net and both plug nets are all blank, execution arrives
                ' here, the names compare equal, and the port swap below just writes blanks.
                If BottomPortNetname.Trim.ToUpperInvariant <> Port1NetName.Trim.ToUpperInvariant And BottomPortNetname.Trim.ToUpperInvariant <> Port2NetName.Trim.ToUpperInvariant Then

                    ' Builds the expected-net text with one name, or with both names when the
                    ' plug's two ports differ.
                    If Port1NetName.Trim <> Port2NetName Then
                        msg = resManager.GetString("TheOrificePlugShouldBeConnectedToNet") & Port1NetName & resManager.GetString("OR2") & Port2NetName & "."
                    Else
                        msg = resManager.GetString("TheOrificePlugShouldBeConnectedToNet") & Port1NetName & "."
                    End If

                    If selectedCavityData.Free6 = "1" And selectedCavityData.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Then
                        ChangeBottomPortNetName(selectedCavityData, Port2NetName)
                        If selectedCavityData.IsVirtual = False Then bLibraryData = True
                    Else
                        If MsgBox(resManager.GetString("NetNameOfTheCavity") & " (" & BottomPortNetname & ") " & resManager.GetString("DoesnTMatchToTheOrificePlugNetName") & vbNewLine & msg & vbNewLine & vbNewLine & resManager.GetString("ClickOkToContinue"), MsgBoxStyle.OkCancel, "MDTools") = MsgBoxResult.Ok Then
                            ChangeBottomPortNetName(selectedCavityData, Port2NetName)
                            If selectedCavityData.IsVirtual = False Then bLibraryData = True
                        Else
                            Exit Sub
                        End If
                    End If
                Else
                    ' A match on port 1 swaps the plug's stored port nets, so port 2 now carries
                    ' the host's net. A match on port 2 needs no change.
                    If BottomPortNetname.Trim.ToUpperInvariant = Port1NetName.Trim.ToUpperInvariant Then
                        orificePlugCavity.SetPortNetName(1, Port2NetName)
                        orificePlugCavity.SetPortNetName(2, Port1NetName)
                    End If
                End If

            End If

            Try

                Try
                    ' The merge choice is saved even if insertion later fails, and a settings
                    ' failure is ignored.
                    My.Settings.MergeOrifcieCheckedHI = optMergeCavities.Checked
                    My.Settings.Save()

                Catch ex As Exception

                End Try
                ' The host feature is captured before insertion, so the recolouring below targets
                ' the original host.
                Dim oBaseCavity As Feature = selectedCavityData.swFeature
                Dim CBR As New CavityByRevolution(swApp, partDoc, LengthUnit)
                ' The form is passed in, so the insertion can read the form's state such as
                ' ComponentID.
                If CBR.InsertOrificePlugOnCavityHI(Me, orificePlugCavity, 0, 0, EmbossText) = True Then
                    ' Recolouring runs only when a non-virtual host's net was rewritten and the
                    ' cavities are not being merged.
                    If optMergeCavities.Checked = False And bLibraryData = True Then
                        Dim oColoring = New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                        oColoring.ColorCavityWithCavityObject(oBaseCavity, "", Nothing, Nothing, True)
                        oColoring = Nothing
                    End If

                    Try

                        ' Late-bound call, allowed by Option Strict Off. If the add-in is absent
                        ' or the call fails, the browser is simply not refreshed.
                        Dim swAddIn = swApp.GetAddInObject("VESTMDTools980.SwAddin")
                        swAddIn.ActivateBrowser()
                    Catch ex As Exception
                        Exit Try
                    End Try
                Else
                    ' A failed insertion keeps the form open so the user can adjust the ID or the
                    ' merge option and try again.
                    Me.Visible = True
                    keepOpen = True
                End If

            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
            End Try


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "MDTools")
            Exit Sub
        Finally
            If Not keepOpen Then
                Me.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Finds the net of the host's bottom port. If circle diameter evaluation of Port1Diameter
    ''' gives 0, port 1 is taken as the bottom; otherwise the highest-numbered port, NumberOfPorts,
    ''' is used.
    ''' </summary>
    Private Function GetBottomPortNetName(ByVal oCavity As VESTReadCavityData980.Extensions.classes.CavityData) As String
        Dim s As String = ""
        If evaluateCircleDia(oCavity.Port1Diameter) = 0 Then
            s = oCavity.Port1NetName
        Else
            s = oCavity.GetPortNetName(oCavity.NumberOfPorts)
        End If
        Return s
    End Function

    ''' <summary>
    ''' Writes the net to the same port GetBottomPortNetName reads, then calls Update(True) to push
    ''' the change back to the cavity.
    ''' </summary>
    Private Sub ChangeBottomPortNetName(ByVal oCavity As VESTReadCavityData980.Extensions.classes.CavityData, ByVal NetName As String)
        If evaluateCircleDia(oCavity.Port1Diameter) = 0 Then
            oCavity.Port1NetName = NetName
        Else
            oCavity.SetPortNetName(oCavity.NumberOfPorts, NetName)
        End If
        oCavity.Update(True)
    End Sub

    ''' <summary>
    ''' Runs on every close path. It sets IsCancel even after a successful OK, restores the
    ''' selection filters, returns focus to SolidWorks, clears the part selection and drops
    ''' references. The Finally block always frees the singleton slot and disposes the form, even if
    ''' cleanup throws.
    ''' </summary>
    Private Sub frmSelectCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            IsCancel = True
            IsLoaded = False
            If Not swApp Is Nothing Then
                ResetSelectionFilters(swApp)
                SetForegroundWindow(swApp.Frame.GetHwnd)
            End If
            If Not partDoc Is Nothing Then
                partDoc.ClearSelection2(True)
            End If
            swSelMgr = Nothing
            oSelectedCavity = Nothing
            SletObj = Nothing
            oCollection = Nothing
        Catch ex As Exception
            Exit Try
        Finally
            myInstance = Nothing
            MyBase.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Acts on the key code recorded by From_KeyDown, which fires before KeyPress. Return is
    ''' swallowed, Tab moves focus forward or, with Shift, backward, and Escape triggers Cancel.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        If KeyPressKeyCode = System.Windows.Forms.Keys.Return Then
            e.Handled = True

        ElseIf KeyPressKeyCode = System.Windows.Forms.Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True

        ElseIf KeyPressKeyCode = System.Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Taking focus on mouse entry lets the key handlers receive keys without a prior click.
    ''' </summary>
    Private Sub frmSelectCavity_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.Focus()
    End Sub


    Private Shared resManager As ResManager
    ''' <summary>
    ''' Installs the shared localisation manager used by every instance. It must be called before
    ''' construction to replace the constructor's default.
    ''' </summary>
    Public Shared Shadows Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        Return VESTReadCavityData980.Extensions.classes.CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function

    Dim cavityLibrary As VESTDatabaseutility980.CavityLibrary
    Dim EmbossText As EmbossText


    ''' <summary>
    ''' Opens the cavity library once per form instance and caches it. An empty library path returns
    ''' silently, and a failing open shows an error. The named cavity is then copied over the plug
    ''' without CopyAllProperties, so the plug keeps the IDs, net names and Free fields from
    ''' PopulateOrificeValue.
    ''' </summary>
    Public Sub CollectCavDiameterData(ByVal cavName As String, ByVal LibName As String)
        If cavityLibrary Is Nothing Then

            Try
                Dim LibraryPath As String = UnqualifyPath(oLayoutVariables.LibraryPath)
                If LibraryPath <> "" Then

                Else
                    Exit Sub
                End If
                ' The library is opened in inch units only for swINCHES; every other length unit
                ' uses millimetres.
                cavityLibrary = New VESTDatabaseutility980.CavityLibrary(LibraryPath, IIf(LengthUnit = swLengthUnit_e.swINCHES, "INCH", "MM").ToString)
            Catch
                MsgBox("Invalid library path." & vbCrLf & "Please specify the correct library path.", MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try

        End If

        If Not cavityLibrary Is Nothing Then
            Dim ret As Cavity, allCavities() As Cavity
            ret = cavityLibrary.GetSelectedCavity(LibName, cavName, allCavities)
            CopyDataFromVESTCavity(ret, orificePlugCavity)
        End If
    End Sub

    ''' <summary>
    ''' Copies cavity data field by field onto an existing target object, skipping source values
    ''' that are Nothing so the target keeps its earlier value. It covers circles 0 to 12, ports 1
    ''' to 6 and machining steps 1 to 7. CopyAllProperties adds CavityID, ComponentID, port nets,
    ''' connection types, flows, the ten Free fields and the face preference.
    ''' </summary>
    Public Shared Sub CopyDataFromVESTCavity(ByVal vestCavity As Cavity, ByRef OrificePlugCavity As Cavity, Optional ByVal CopyAllProperties As Boolean = False)
        OrificePlugCavity.CavityName = vestCavity.CavityName
        OrificePlugCavity.CavityType = vestCavity.CavityType
        OrificePlugCavity.PortApplicationName = vestCavity.PortApplicationName
        OrificePlugCavity.NumberOfPorts = vestCavity.NumberOfPorts
        OrificePlugCavity.NumberOfSteps = vestCavity.NumberOfSteps
        ' Always set to "?" whatever the source holds.
        OrificePlugCavity.CavityIDMachining = "?"

        Dim i As Short

        'circle start
        For i = 0 To 12
            If Not (vestCavity.GetCircleAngle(i) Is Nothing) Then
                OrificePlugCavity.SetCircleAngle(i, vestCavity.GetCircleAngle(i))
            End If

            If Not (vestCavity.GetCircleDia(i) Is Nothing) Then
                OrificePlugCavity.SetCircleDia(i, vestCavity.GetCircleDia(i))
            End If

            If Not (vestCavity.GetCircleDepth(i) Is Nothing) Then
                OrificePlugCavity.SetCircleDepth(i, vestCavity.GetCircleDepth(i))
            End If
        Next

        'o-rings
        Try
            OrificePlugCavity.ORing1CavityDia = vestCavity.ORing1CavityDia
            OrificePlugCavity.ORing1Depth = vestCavity.ORing1Depth
            OrificePlugCavity.ORing1Width = vestCavity.ORing1Width
            OrificePlugCavity.ORing2CavityDia = vestCavity.ORing2CavityDia
            OrificePlugCavity.ORing2Depth = vestCavity.ORing2Depth
            OrificePlugCavity.ORing2Width = vestCavity.ORing2Width
            OrificePlugCavity.ORing3CavityDia = vestCavity.ORing3CavityDia
            OrificePlugCavity.ORing3Depth = vestCavity.ORing3Depth
            OrificePlugCavity.ORing3Width = vestCavity.ORing3Width
            OrificePlugCavity.ORing4CavityDia = vestCavity.ORing4CavityDia
            OrificePlugCavity.ORing4Depth = vestCavity.ORing4Depth
            OrificePlugCavity.ORing4Width = vestCavity.ORing4Width
            OrificePlugCavity.ORing5CavityDia = vestCavity.ORing5CavityDia
            OrificePlugCavity.ORing5Depth = vestCavity.ORing5Depth
            OrificePlugCavity.ORing5Width = vestCavity.ORing5Width
            OrificePlugCavity.ORing6CavityDia = vestCavity.ORing6CavityDia
            OrificePlugCavity.ORing6Depth = vestCavity.ORing6Depth
            OrificePlugCavity.ORing6Width = vestCavity.ORing6Width
            OrificePlugCavity.ORing7CavityDia = vestCavity.ORing7CavityDia
            OrificePlugCavity.ORing7Depth = vestCavity.ORing7Depth
            OrificePlugCavity.ORing7Width = vestCavity.ORing7Width
            OrificePlugCavity.ORing8CavityDia = vestCavity.ORing8CavityDia
            OrificePlugCavity.ORing8Depth = vestCavity.ORing8Depth
            OrificePlugCavity.ORing8Width = vestCavity.ORing8Width
            OrificePlugCavity.ORing9CavityDia = vestCavity.ORing9CavityDia
            OrificePlugCavity.ORing9Depth = vestCavity.ORing9Depth
            OrificePlugCavity.ORing9Width = vestCavity.ORing9Width
            OrificePlugCavity.ORing10CavityDia = vestCavity.ORing10CavityDia
            OrificePlugCavity.ORing10Depth = vestCavity.ORing10Depth
            OrificePlugCavity.ORing10Width = vestCavity.ORing10Width
        Catch ex As Exception
            Exit Try
        End Try

        OrificePlugCavity.IsSunCavity = vestCavity.IsSunCavity

        'step0
        If Not (vestCavity.Step0Angle Is Nothing) Then
            OrificePlugCavity.Step0Angle = vestCavity.Step0Angle
        End If

        If Not (vestCavity.Step0Depth Is Nothing) Then
            OrificePlugCavity.Step0Depth = vestCavity.Step0Depth
        End If

        If Not (vestCavity.Step0Dia Is Nothing) Then
            OrificePlugCavity.Step0Dia = vestCavity.Step0Dia
        End If

        If Not (vestCavity.LSDepth Is Nothing) Then
            OrificePlugCavity.LSDepth = vestCavity.LSDepth
        End If

        If Not (vestCavity.LSCircleNumber Is Nothing) Then
            ' Val converts the text, so "3" becomes 3 and non-numeric text becomes 0.
            OrificePlugCavity.LSCircleNumber = CShort(Val(vestCavity.LSCircleNumber))
        End If

        OrificePlugCavity.MaxLSDepth = vestCavity.MaxLSDepth

        'threads
        If Not (vestCavity.ThreadCircle1 Is Nothing) Then
            OrificePlugCavity.ThreadCircle1 = vestCavity.ThreadCircle1
        End If

        If Not (vestCavity.ThreadSize1 Is Nothing) Then
            OrificePlugCavity.ThreadSize1 = vestCavity.ThreadSize1
        End If

        If Not (vestCavity.ThreadPitch1 Is Nothing) Then
            OrificePlugCavity.ThreadPitch1 = vestCavity.ThreadPitch1
        End If

        If Not (vestCavity.ThreadClass1 Is Nothing) Then
            OrificePlugCavity.ThreadClass1 = vestCavity.ThreadClass1
        End If

        If Not (vestCavity.ThreadCircle2 Is Nothing) Then
            OrificePlugCavity.ThreadCircle2 = vestCavity.ThreadCircle2
        End If

        If Not (vestCavity.ThreadSize2 Is Nothing) Then
            OrificePlugCavity.ThreadSize2 = vestCavity.ThreadSize2
        End If

        If Not (vestCavity.ThreadPitch2 Is Nothing) Then
            OrificePlugCavity.ThreadPitch2 = vestCavity.ThreadPitch2
        End If

        If Not (vestCavity.ThreadClass2 Is Nothing) Then
            OrificePlugCavity.ThreadClass2 = vestCavity.ThreadClass2
        End If

        'connecting ports

        For i = 1 To 6
            If Not (vestCavity.GetPortConnectingCavity(i) Is Nothing) Then
                OrificePlugCavity.SetPortConnectingCavity(i, vestCavity.GetPortConnectingCavity(i))
            End If

            If Not (vestCavity.GetPortDepth(i) Is Nothing) Then
                OrificePlugCavity.SetPortDepth(i, vestCavity.GetPortDepth(i))
            End If

            If Not (vestCavity.GetPortDia(i) Is Nothing) Then
                OrificePlugCavity.SetPortDia(i, vestCavity.GetPortDia(i))
            End If
        Next

        If Not (vestCavity.PlugHeadHeight Is Nothing) Then
            OrificePlugCavity.PlugHeadHeight = vestCavity.PlugHeadHeight
        End If

        If Not (vestCavity.InsertionDepth Is Nothing) Then
            OrificePlugCavity.InsertionDepth = vestCavity.InsertionDepth
        End If

        If Not (vestCavity.MaxPressure Is Nothing) Then
            OrificePlugCavity.MaxPressure = vestCavity.MaxPressure
        End If

        For i = 1 To 7
            If Not (vestCavity.GetMachineDepth(i) Is Nothing) Then
                OrificePlugCavity.SetMachineDepth(i, vestCavity.GetMachineDepth(i))
            End If
            If Not (vestCavity.GetMachineDia(i) Is Nothing) Then
                OrificePlugCavity.SetMachineDia(i, vestCavity.GetMachineDia(i))
            End If
            If Not (vestCavity.GetMachineOperation(i) Is Nothing) Then
                OrificePlugCavity.SetMachineOperation(i, vestCavity.GetMachineOperation(i))
            End If
            If Not (vestCavity.GetMachineTool(i) Is Nothing) Then
                OrificePlugCavity.SetMachineTool(i, vestCavity.GetMachineTool(i))
            End If
        Next

        OrificePlugCavity.IsFootPrint = vestCavity.IsFootPrint

        If Not (vestCavity.PlugPort Is Nothing) Then
            OrificePlugCavity.PlugPort = vestCavity.PlugPort
        End If

        If Not (vestCavity.EnvelopDimensions Is Nothing) Then
            OrificePlugCavity.EnvelopDimensions = vestCavity.EnvelopDimensions
        End If

        If Not (vestCavity.FootPrintOEMName Is Nothing) Then
            OrificePlugCavity.FootPrintOEMName = vestCavity.FootPrintOEMName
        End If

        If Not (vestCavity.CavityXDim Is Nothing) Then
            OrificePlugCavity.CavityXDim = vestCavity.CavityXDim
        End If

        If Not (vestCavity.CavityYDim Is Nothing) Then
            OrificePlugCavity.CavityYDim = vestCavity.CavityYDim
        End If

        If Not (vestCavity.MaxCircle12Dia Is Nothing) Then
            OrificePlugCavity.MaxCircle12Dia = vestCavity.MaxCircle12Dia
        End If

        OrificePlugCavity.IsDimensionedFromThisCav = vestCavity.IsDimensionedFromThisCav
        ' Free7 takes the comments here. With CopyAllProperties, a non-empty source Free7
        ' overwrites it below.
        OrificePlugCavity.Free7 = vestCavity.Comments

        ' In Visual Basic, Nothing compares equal to "", so a missing value is skipped the same
        ' way as an empty one.
        If vestCavity.AssemblyEnvelopDimensions <> "" Then
            OrificePlugCavity.Free9 = vestCavity.AssemblyEnvelopDimensions
        End If

        If CopyAllProperties = True Then
            OrificePlugCavity.CavityID = vestCavity.CavityID
            OrificePlugCavity.ComponentID = vestCavity.ComponentID
            'Adding CopyData Functionality to select the properties:All port properties ,Plug head height,Insertion depth,maxpressure and 10 Free fields 
            For i = 1 To 6
                ' These checks skip both empty and Nothing values. Connection type and flow, by
                ' contrast, are copied unconditionally.
                If vestCavity.GetPortConnectingCavity(i) <> "" Then
                    OrificePlugCavity.SetPortConnectingCavity(i, vestCavity.GetPortConnectingCavity(i))
                End If
                If vestCavity.GetPortDepth(i) <> "" Then
                    OrificePlugCavity.SetPortDepth(i, vestCavity.GetPortDepth(i))
                End If
                If vestCavity.GetPortDia(i) <> "" Then
                    OrificePlugCavity.SetPortDia(i, vestCavity.GetPortDia(i))
                End If
                If vestCavity.GetPortNetName(i) <> "" Then
                    OrificePlugCavity.SetPortNetName(i, vestCavity.GetPortNetName(i))
                End If
                OrificePlugCavity.SetPortConnectionType(i, vestCavity.GetPortConnectionType(i))
                OrificePlugCavity.SetPortFlow(i, vestCavity.GetPortFlow(i))
            Next
            If vestCavity.PlugHeadHeight <> "" Then
                OrificePlugCavity.PlugHeadHeight = vestCavity.PlugHeadHeight
            End If
            If vestCavity.InsertionDepth <> "" Then
                OrificePlugCavity.InsertionDepth = vestCavity.InsertionDepth
            End If
            If vestCavity.MaxPressure <> "" Then
                OrificePlugCavity.MaxPressure = vestCavity.MaxPressure
            End If
            If vestCavity.Free1 <> "" Then
                OrificePlugCavity.Free1 = vestCavity.Free1
            End If
            If vestCavity.Free2 <> "" Then
                OrificePlugCavity.Free2 = vestCavity.Free2
            End If
            If vestCavity.Free3 <> "" Then
                OrificePlugCavity.Free3 = vestCavity.Free3
            End If
            If vestCavity.Free4 <> "" Then
                OrificePlugCavity.Free4 = vestCavity.Free4
            End If
            If vestCavity.Free5 <> "" Then
                OrificePlugCavity.Free5 = vestCavity.Free5
            End If
            If vestCavity.Free6 <> "" Then
                OrificePlugCavity.Free6 = vestCavity.Free6
            End If
            If vestCavity.Free7 <> "" Then
                OrificePlugCavity.Free7 = vestCavity.Free7
            End If
            If vestCavity.Free8 <> "" Then
                OrificePlugCavity.Free8 = vestCavity.Free8
            End If
            If vestCavity.Free9 <> "" Then
                OrificePlugCavity.Free9 = vestCavity.Free9
            End If
            If vestCavity.Free10 <> "" Then
                OrificePlugCavity.Free10 = vestCavity.Free10
            End If
            'Face Preference Assignment
            OrificePlugCavity.FacePreference = vestCavity.FacePreference
        End If

    End Sub

    ''' <summary>
    ''' Both states reload the box with the plug's own ComponentID, or clear it if no plug data is
    ''' loaded. The host prefix for merging is added only in cmdOK_Click, so the box never shows it.
    ''' </summary>
    Private Sub optMergeCavities_CheckedChanged(sender As Object, e As EventArgs) Handles optMergeCavities.CheckedChanged
        If isInitialised = False Then Exit Sub

        If optMergeCavities.Checked = True Then
            If Not orificePlugCavity Is Nothing Then
                txtComponentID.Text = orificePlugCavity.ComponentID
            Else
                txtComponentID.Text = ""
            End If
        Else
            If Not orificePlugCavity Is Nothing Then
                txtComponentID.Text = orificePlugCavity.ComponentID
            Else
                txtComponentID.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds "hostID-plugID", or "hostID-portApplication-plugID" for a footprint host; the result
    ''' is empty when no host is selected. For example, "V1", "A" and "OP" give "V1-A-OP" for a
    ''' footprint.
    ''' </summary>
    Private Function DefaultComponentID() As String

        Dim str As String

        If Not selectedCavityData Is Nothing Then
            If selectedCavityData.IsFootPrint Then
                str = selectedCavityData.ComponentID & "-" & selectedCavityData.PortApplicationName & "-" & orificePlugCavity.ComponentID
            Else
                str = selectedCavityData.ComponentID & "-" & orificePlugCavity.ComponentID
            End If
        Else
            str = ""
        End If
        Return str
    End Function

    ''' <summary>
    ''' Prefixes the typed ID with the host's component ID, giving the same result for footprint and
    ''' non-footprint hosts; the result is empty when no host is selected. For example, host "V1"
    ''' and text "OP" give "V1-OP".
    ''' </summary>
    Private Function DefaultComponentIDAccTxtbox(ByVal txtOrificeComponentID As String) As String

        Dim str As String

        If Not selectedCavityData Is Nothing Then
            If selectedCavityData.IsFootPrint Then
                str = selectedCavityData.ComponentID & "-" & txtOrificeComponentID
            Else
                str = selectedCavityData.ComponentID & "-" & txtOrificeComponentID
            End If
        Else
            str = ""
        End If
        Return str
    End Function

    Private Sub txtComponentID_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtComponentID.KeyPress
        ' When the helper returns True, the typed character is discarded.
        If IntFeild_onkeyPress((e.KeyChar), txtComponentID) Then
            e.Handled = True
        End If
    End Sub

    Private Sub chkCavity_CheckedChanged(sender As Object, e As EventArgs) Handles chkCavity.CheckedChanged
        ' Only restyles the checkbox; the selection check itself is driven by NewSelectionNotify.
        ChangeAppearanceOfCheckBoxForWin11(chkCavity)
    End Sub

End Class
