' Implements a SolidWorks dialog for inserting a construction cavity that links one or two
' existing cavities in the open part. The constructor reads units, options and the cavity library.
' Load fills cmbCavity with the configured construction cavities that the library actually holds.
' Each selection in the part goes through swDoc_NewSelectionNotify into ProcessCavitySelection,
' which fills ConnCavity1 or ConnCavity2 and the port lists. Port changes run UpdatePlugCavity,
' which uses the shared sizing functions to propose a cavity and a drill diameter.
' btnContinue_Click builds the new cavity and hands it to frmSpecifyLocation, and that form's
' closing either resets the dialog for another insertion or closes it.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.Text
Imports System.Windows.Forms.Application
Imports VESTCavityStructure980.FileUtils
Imports VESTCavityStructure980
Imports VestLocalization
Imports VESTEnumAndConst980.EnumAndConst
Imports VESTReadCavityData980
Imports VESTReadCavityData980.CommonFunctions
Imports System.Windows.Interop
Imports System.Drawing.Color

''' <summary>
''' Only one dialog can be open at a time: GetInstance creates it, and FormClosed clears myInstance
''' so another can be made.
''' </summary>
Public Class Insert_Construction_Holes
    Inherits System.Windows.Forms.Form

    Dim swApp As SldWorks
    ''' <summary>
    ''' Declared WithEvents so that swDoc_NewSelectionNotify receives the part's selection events
    ''' while the dialog is open.
    ''' </summary>
    Private WithEvents swDoc As PartDoc


    ''' <summary>
    ''' The MDTools length unit for this part decides whether the millimetre or the inch cavity
    ''' lists are used, the unit string passed to the library, and the unit label.
    ''' </summary>
    Private lUnit As swLengthUnit_e	'Global Variable
    ''' <summary>
    ''' Mirrors objEEOpt.ImperialUnit and picks the flow unit shown in lblFlow.
    ''' </summary>
    Dim EEUnitImp As Boolean
    ''' <summary>
    ''' Options merged from the part and the global settings; the sizing functions read the Pressure
    ''' and Tank net settings from it.
    ''' </summary>
    Private objEEOpt As EEOptions

    ''' <summary>
    ''' Options read from the part alone; in millimetre mode Load lets these lists take precedence
    ''' over the merged ones.
    ''' </summary>
    Dim objEEOptOnlyPart As EEOptions
    Dim swSelectionlMgr As SelectionMgr

    ''' <summary>
    ''' Open connection to the cavity library; it is closed and released in FormClosed and whenever
    ''' the settings form closes.
    ''' </summary>
    Dim oCavityLibrary As VESTDatabaseutility980.CavityLibrary

    ''' <summary>
    ''' WithEvents so that oSpecifyCavityLocation_FormClosed can resume or close this dialog after
    ''' placement.
    ''' </summary>
    Private WithEvents oSpecifyCavityLocation As frmSpecifyLocation


    ''' <summary>
    ''' The single live dialog; it is reset in the Finally block of FormClosed.
    ''' </summary>
    Private Shared myInstance As Insert_Construction_Holes
    ''' <summary>
    ''' Shared, so SetResourceManager must be called before each new instance, because the
    ''' constructor uses it at once and FormClosed sets it to Nothing.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' Copied from the options in Load; when True, btnContinue_Click compares the cavity's rated
    ''' pressure with the connected nets' pressures.
    ''' </summary>
    Dim CheckXportRatingAtInsertion As Boolean

    ''' <summary>
    ''' Net names of the chosen ports, written by GetPreferredXDrillDia and read by the pressure
    ''' check in btnContinue_Click, so they reflect the last sizing run.
    ''' </summary>
    Public Shared ConnCav1Net1 As String
    Public Shared ConnCav2Net1 As String

    ''' <summary>
    ''' Combo box item that pairs a library cavity with its child cavities; ToString makes cmbCavity
    ''' show the cavity name.
    ''' </summary>
    Private Class ListCavity
        Public vmCavity As VESTManifold980.Cavity
        ''' <summary>
        ''' Passed into GetSelectedCavity together with the cavity, and read by btnContinue_Click,
        ''' which copies each entry as a child sharing the new cavity's FootPrintID.
        ''' </summary>
        Public ChildCavities() As VESTManifold980.Cavity

        Public Overrides Function ToString() As String
            Return vmCavity.CavityName
        End Function
    End Class

    ''' <summary>
    ''' Returns the new dialog only on the first call; while one exists it returns Nothing, so
    ''' callers must check the result before using it.
    ''' </summary>
    Public Shared Function GetInstance(ByVal _swApp As SldWorks, ByVal _swDoc As PartDoc) As Insert_Construction_Holes
        If myInstance Is Nothing Then
            myInstance = New Insert_Construction_Holes(_swApp, _swDoc)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Adds port 1 to each port list whose cavity is already set, then shows the dialog modeless
    ''' with the SolidWorks main frame as its owner.
    ''' </summary>
    Public Sub Test()
        If Not ConnCavity1 Is Nothing Then
            cmbPort1.Items.Add(1)
        End If
        If Not ConnCavity2 Is Nothing Then
            cmbPort2.Items.Add(1)
        End If
        Show(New SolidWorksWindow(swApp.IFrameObject().GetHWnd()))
    End Sub

    Public Sub New(ByVal _swApp As SldWorks, ByVal _swDoc As PartDoc)

        ' This call is required by the  Windows Form Designer.
        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' Add any initialization after the InitializeComponent() call.
        swApp = _swApp
        swDoc = _swDoc
        ' Reads unit, options and library path for this part; oSettingsForm_FormClosed repeats the
        ' same steps after the options are edited.
        oLVar = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, swDoc)
        lUnit = oLVar.getMDToolsUnitOfMeasurement(swApp, swDoc, True)
        objEEOpt = oLVar.GetEnergyEfficiencyOptionsFromPart(swApp, swDoc)
        objEEOptOnlyPart = oLVar.GetEnergyEfficiencyOptionsOnlyFromPart(swApp, swDoc)
        EEUnitImp = objEEOpt.ImperialUnit

        swSelectionlMgr = swDoc.SelectionManager

        Try
            ' A failure here shows the error and leaves oCavityLibrary as Nothing; the check below
            ' then reports an invalid library path, and Load skips filling the list.
            oCavityLibrary = New VESTDatabaseutility980.CavityLibrary(oLVar.LibraryPath, IIf(lUnit = swLengthUnit_e.swMM, "MM", "INCH"))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try

        If oCavityLibrary Is Nothing Then
            MsgBox(resManager.GetString("InvalidLibraryPath"), MsgBoxStyle.Critical, "MDTools")
        End If

    End Sub

    ''' <summary>
    ''' Builds a free ID from the default prefix and the next index, counting up until the ID
    ''' matches no feature name. For example, a last index of 4 and a prefix P try P5, and if P5
    ''' exists then P6. XDrillIndex keeps the number that was used.
    ''' </summary>
    Private Function NewPlugID() As String
        XDrillIndex = CInt(oLVar.LastXDrillIndex) + 1
        Dim NewCompID As String = oLVar.XDrillDefaultID
        Dim FeatureNames As String() = swDoc.FeatureManager.FeatureStatistics.FeatureNames

        Do Until Not CheckDuplicateCompID(FeatureNames, NewCompID & XDrillIndex)
            XDrillIndex += 1
        Loop
        NewPlugID = NewCompID & XDrillIndex
    End Function

    ''' <summary>
    ''' Releases the library connection and all references; the Finally block clears myInstance even
    ''' when the cleanup throws, so GetInstance can open a new dialog.
    ''' </summary>
    Private Sub Insert_Construction_Holes_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Not oCavityLibrary Is Nothing Then
                oCavityLibrary.CloseConn()
                oCavityLibrary = Nothing
            End If

            swApp = Nothing
            swDoc = Nothing
            oLVar = Nothing
            objEEOpt = Nothing
            swSelectionlMgr = Nothing
            ConnCavity1 = Nothing
            ConnCavity2 = Nothing
            ' The shared resource manager is cleared here, so the next instance will fail in its
            ' constructor unless SetResourceManager is called again.
            resManager = Nothing
        Catch ex As Exception
        Finally
            myInstance = Nothing
            If Not oSpecifyCavityLocation Is Nothing Then
                oSpecifyCavityLocation = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks that construction cavities are configured, fills cmbCavity with those found in the
    ''' library, and proposes a plug ID. Whenever no usable list exists it opens the settings form
    ''' and stops; oSettingsForm_FormClosed then finishes the setup.
    ''' </summary>
    Private Sub Insert_Construction_Holes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Turns off the WinForms cross-thread check for all controls, so that handlers such as
        ' swDoc_NewSelectionNotify can update controls without that check throwing.
        Control.CheckForIllegalCrossThreadCalls = False
        Try
            ' Placement is cosmetic, so a failure here is ignored and loading goes on.
            SetDialogPosition(Me, swApp)
        Catch ex As Exception

        End Try


        ' Arms the first cavity selection at once; its CheckedChanged handler also sets the
        ' SolidWorks selection filters.
        chkConnectingCavity1.Checked = True
        chkEEDiaOpt.Checked = objEEOpt.EEDiaOptimized
        lblFlow.Text = resManager.GetString("Flow") & "(" & EEUnitFlow(EEUnitImp) & ")"

        If lUnit = swLengthUnit_e.swMM Then
            lblUnit.Text = resManager.GetString("MM")
        Else
            lblUnit.Text = resManager.GetString("in1")
        End If

        ' Millimetre precedence: if the part defines neither list, the merged millimetre list must
        ' be non-empty; if the part has only the inch list, that list must be non-empty; otherwise
        ' the part's millimetre list is checked. Inch mode checks only the merged inch list.
        cmbCavity.Items.Clear()
        If lUnit = swLengthUnit_e.swMM Then
            If objEEOptOnlyPart.XDrillCavity Is Nothing And objEEOptOnlyPart.XDrillCavityMM Is Nothing Then
                If objEEOpt.XDrillCavityMM Is Nothing Then
                    MsgBox(resManager.GetString("ConstructionPortCavitiesAreNotDefined") & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                    VESTMDToolsSettings980.MDTools900Settings.SetResourceManager(resManager)
                    oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                    oSettingsForm.ShowXDrillPlugOptions()
                    Exit Sub
                Else
                    If objEEOpt.XDrillCavityMM.Count < 1 Then
                        MsgBox(resManager.GetString("ConstructionPortCavitiesAreNotDefined") & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                        VESTMDToolsSettings980.MDTools900Settings.SetResourceManager(resManager)
                        oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                        oSettingsForm.ShowXDrillPlugOptions()
                        Exit Sub
                    End If
                End If
            ElseIf Not objEEOptOnlyPart.XDrillCavity Is Nothing And objEEOptOnlyPart.XDrillCavityMM Is Nothing Then
                If objEEOptOnlyPart.XDrillCavity Is Nothing Then
                    MsgBox(resManager.GetString("ConstructionPortCavitiesAreNotDefined") & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                    VESTMDToolsSettings980.MDTools900Settings.SetResourceManager(resManager)
                    oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                    oSettingsForm.ShowXDrillPlugOptions()
                    Exit Sub
                Else
                    If objEEOptOnlyPart.XDrillCavity.Count < 1 Then
                        MsgBox(resManager.GetString("ConstructionPortCavitiesAreNotDefined") & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                        VESTMDToolsSettings980.MDTools900Settings.SetResourceManager(resManager)
                        oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                        oSettingsForm.ShowXDrillPlugOptions()
                        Exit Sub
                    End If
                End If
            ElseIf Not objEEOptOnlyPart.XDrillCavityMM Is Nothing Then
                If objEEOptOnlyPart.XDrillCavityMM Is Nothing Then
                    MsgBox(resManager.GetString("ConstructionPortCavitiesAreNotDefined") & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                    VESTMDToolsSettings980.MDTools900Settings.SetResourceManager(resManager)
                    oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                    oSettingsForm.ShowXDrillPlugOptions()
                    Exit Sub
                Else
                    If objEEOptOnlyPart.XDrillCavityMM.Count < 1 Then
                        MsgBox(resManager.GetString("ConstructionPortCavitiesAreNotDefined") & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                        VESTMDToolsSettings980.MDTools900Settings.SetResourceManager(resManager)
                        oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                        oSettingsForm.ShowXDrillPlugOptions()
                        Exit Sub
                    End If
                End If
            End If
        Else
            ' In inch mode only the merged inch list is consulted; the part-only lists are
            ' ignored.
            If objEEOpt.XDrillCavity Is Nothing Then
                MsgBox(resManager.GetString("ConstructionPortCavitiesAreNotDefined") & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                VESTMDToolsSettings980.MDTools900Settings.SetResourceManager(resManager)
                oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                oSettingsForm.ShowXDrillPlugOptions()
                Exit Sub
            Else
                If objEEOpt.XDrillCavity.Count < 1 Then
                    MsgBox(resManager.GetString("ConstructionPortCavitiesAreNotDefined") & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                    VESTMDToolsSettings980.MDTools900Settings.SetResourceManager(resManager)
                    oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                    oSettingsForm.ShowXDrillPlugOptions()
                    Exit Sub
                End If
            End If
        End If

        ' Starts the report of configured cavities that the library lacks; each missing one is
        ' appended on its own line as name and, in brackets, library.
        Dim msg As String = resManager.GetString("FollowingcavitiesareunavailableintheLibrary")
        Dim flgMissingCavity As Boolean = False

        ' The branches mirror the precedence checked above: part millimetre list alone, part inch
        ' list alone, merged millimetre list when the part has neither, then the remaining cases.
        ' Each found cavity is loaded with its children and tagged with its library name, because
        ' GetSelectedCavity is keyed by library and cavity name.
        If oCavityLibrary IsNot Nothing Then
            If lUnit = swLengthUnit_e.swMM Then
                If objEEOptOnlyPart.XDrillCavity Is Nothing And Not objEEOptOnlyPart.XDrillCavityMM Is Nothing Then
                    For pInt As Integer = LBound(objEEOptOnlyPart.XDrillCavityMM) To UBound(objEEOptOnlyPart.XDrillCavityMM)
                        If oCavityLibrary.IsCavityExists(objEEOptOnlyPart.XDrillCavityMM(pInt).LibraryName, objEEOptOnlyPart.XDrillCavityMM(pInt).CavityName) Then
                            Dim lstCav As ListCavity = New ListCavity
                            lstCav.vmCavity = oCavityLibrary.GetSelectedCavity(objEEOptOnlyPart.XDrillCavityMM(pInt).LibraryName, objEEOptOnlyPart.XDrillCavityMM(pInt).CavityName, lstCav.ChildCavities)
                            lstCav.vmCavity.LibraryName = objEEOptOnlyPart.XDrillCavityMM(pInt).LibraryName
                            cmbCavity.Items.Add(lstCav)
                            lstCav = Nothing
                        Else
                            flgMissingCavity = True
                            msg = msg & vbCrLf & vbTab & objEEOptOnlyPart.XDrillCavityMM(pInt).CavityName & vbTab & "(" & objEEOptOnlyPart.XDrillCavityMM(pInt).LibraryName & ")"
                        End If
                    Next
                ElseIf objEEOptOnlyPart.XDrillCavityMM Is Nothing And Not objEEOptOnlyPart.XDrillCavity Is Nothing Then
                    For pInt As Integer = LBound(objEEOptOnlyPart.XDrillCavity) To UBound(objEEOptOnlyPart.XDrillCavity)
                        If oCavityLibrary.IsCavityExists(objEEOptOnlyPart.XDrillCavity(pInt).LibraryName, objEEOptOnlyPart.XDrillCavity(pInt).CavityName) Then
                            Dim lstCav As ListCavity = New ListCavity
                            lstCav.vmCavity = oCavityLibrary.GetSelectedCavity(objEEOptOnlyPart.XDrillCavity(pInt).LibraryName, objEEOptOnlyPart.XDrillCavity(pInt).CavityName, lstCav.ChildCavities)
                            lstCav.vmCavity.LibraryName = objEEOptOnlyPart.XDrillCavity(pInt).LibraryName
                            cmbCavity.Items.Add(lstCav)
                            lstCav = Nothing
                        Else
                            flgMissingCavity = True
                            msg = msg & vbCrLf & vbTab & objEEOptOnlyPart.XDrillCavity(pInt).CavityName & vbTab & "(" & objEEOptOnlyPart.XDrillCavity(pInt).LibraryName & ")"
                        End If
                    Next
                ElseIf objEEOptOnlyPart.XDrillCavity Is Nothing And objEEOptOnlyPart.XDrillCavityMM Is Nothing Then
                    For pInt As Integer = LBound(objEEOpt.XDrillCavityMM) To UBound(objEEOpt.XDrillCavityMM)
                        If oCavityLibrary.IsCavityExists(objEEOpt.XDrillCavityMM(pInt).LibraryName, objEEOpt.XDrillCavityMM(pInt).CavityName) Then
                            Dim lstCav As ListCavity = New ListCavity
                            lstCav.vmCavity = oCavityLibrary.GetSelectedCavity(objEEOpt.XDrillCavityMM(pInt).LibraryName, objEEOpt.XDrillCavityMM(pInt).CavityName, lstCav.ChildCavities)
                            lstCav.vmCavity.LibraryName = objEEOpt.XDrillCavityMM(pInt).LibraryName
                            cmbCavity.Items.Add(lstCav)
                            lstCav = Nothing
                        Else
                            flgMissingCavity = True
                            msg = msg & vbCrLf & vbTab & objEEOpt.XDrillCavityMM(pInt).CavityName & vbTab & "(" & objEEOpt.XDrillCavityMM(pInt).LibraryName & ")"
                        End If
                    Next
                ElseIf Not objEEOptOnlyPart.XDrillCavityMM Is Nothing Then
                    For pInt As Integer = LBound(objEEOptOnlyPart.XDrillCavityMM) To UBound(objEEOptOnlyPart.XDrillCavityMM)
                        If oCavityLibrary.IsCavityExists(objEEOptOnlyPart.XDrillCavityMM(pInt).LibraryName, objEEOptOnlyPart.XDrillCavityMM(pInt).CavityName) Then
                            Dim lstCav As ListCavity = New ListCavity
                            lstCav.vmCavity = oCavityLibrary.GetSelectedCavity(objEEOptOnlyPart.XDrillCavityMM(pInt).LibraryName, objEEOptOnlyPart.XDrillCavityMM(pInt).CavityName, lstCav.ChildCavities)
                            lstCav.vmCavity.LibraryName = objEEOptOnlyPart.XDrillCavityMM(pInt).LibraryName
                            cmbCavity.Items.Add(lstCav)
                            lstCav = Nothing
                        Else
                            flgMissingCavity = True
                            msg = msg & vbCrLf & vbTab & objEEOptOnlyPart.XDrillCavityMM(pInt).CavityName & vbTab & "(" & objEEOptOnlyPart.XDrillCavityMM(pInt).LibraryName & ")"
                        End If
                    Next
                ElseIf Not objEEOpt.XDrillCavityMM Is Nothing Then
                    For pInt As Integer = LBound(objEEOpt.XDrillCavityMM) To UBound(objEEOpt.XDrillCavityMM)
                        If oCavityLibrary.IsCavityExists(objEEOpt.XDrillCavityMM(pInt).LibraryName, objEEOpt.XDrillCavityMM(pInt).CavityName) Then
                            Dim lstCav As ListCavity = New ListCavity
                            lstCav.vmCavity = oCavityLibrary.GetSelectedCavity(objEEOpt.XDrillCavityMM(pInt).LibraryName, objEEOpt.XDrillCavityMM(pInt).CavityName, lstCav.ChildCavities)
                            lstCav.vmCavity.LibraryName = objEEOpt.XDrillCavityMM(pInt).LibraryName
                            cmbCavity.Items.Add(lstCav)
                            lstCav = Nothing
                        Else
                            flgMissingCavity = True
                            msg = msg & vbCrLf & vbTab & objEEOpt.XDrillCavityMM(pInt).CavityName & vbTab & "(" & objEEOpt.XDrillCavityMM(pInt).LibraryName & ")"
                        End If
                    Next
                End If
            Else
                ' Inch mode: every entry of the merged inch list is checked against the library
                ' the same way.
                For pInt As Integer = LBound(objEEOpt.XDrillCavity) To UBound(objEEOpt.XDrillCavity)
                    If oCavityLibrary.IsCavityExists(objEEOpt.XDrillCavity(pInt).LibraryName, objEEOpt.XDrillCavity(pInt).CavityName) Then
                        Dim lstCav As ListCavity = New ListCavity
                        lstCav.vmCavity = oCavityLibrary.GetSelectedCavity(objEEOpt.XDrillCavity(pInt).LibraryName, objEEOpt.XDrillCavity(pInt).CavityName, lstCav.ChildCavities)
                        lstCav.vmCavity.LibraryName = objEEOpt.XDrillCavity(pInt).LibraryName
                        cmbCavity.Items.Add(lstCav)
                        lstCav = Nothing
                    Else
                        flgMissingCavity = True
                        msg = msg & vbCrLf & vbTab & objEEOpt.XDrillCavity(pInt).CavityName & vbTab & "(" & objEEOpt.XDrillCavity(pInt).LibraryName & ")"
                    End If
                Next
            End If
        End If

        ' If some cavities are missing but others were found, the user is only told; if none were
        ' found, the settings form opens and Load stops before a plug ID is set.
        If flgMissingCavity Then
            If cmbCavity.Items.Count > 0 Then
                MsgBox(msg, MsgBoxStyle.Information, "MDTools")
            Else
                MsgBox(msg & vbCrLf & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                oSettingsForm.ShowXDrillPlugOptions()
                Exit Sub
            End If
        End If

        ' An empty list with nothing reported missing happens when the library failed to open; the
        ' settings form is opened, but Load still goes on to set the plug ID.
        If cmbCavity.Items.Count <= 0 Then
            If Not flgMissingCavity Then
                MsgBox(resManager.GetString("ConstructionPortCavitiesAreNotDefined") & vbCrLf & resManager.GetString("DefineConstructionPortsInMdtoolsOptions"), MsgBoxStyle.Information, "MDTools")
                VESTMDToolsSettings980.MDTools900Settings.SetResourceManager(resManager)
                oSettingsForm = New VESTMDToolsSettings980.MDTools900Settings(swApp, swApp.ActiveDoc)
                oSettingsForm.ShowXDrillPlugOptions()
            End If
        End If

        CheckXportRatingAtInsertion = objEEOpt.CheckXPortRatingAtInsertion
        ' Proposes the next free ID, such as P5 when P1 to P4 already exist.
        txtPlugID.Text = NewPlugID()
        chkConnectingCavity1.Checked = True
    End Sub

    ''' <summary>
    ''' SolidWorks calls this on every new selection; it does nothing unless one of the two pick
    ''' boxes is armed. The Catch keeps exceptions from reaching SolidWorks, and the function
    ''' returns 0.
    ''' </summary>
    Private Function swDoc_NewSelectionNotify() As Integer Handles swDoc.NewSelectionNotify
        Try
            If chkConnectingCavity1.Checked = False And chkConnectingCavity2.Checked = False Then
                Exit Function
            End If
            If chkConnectingCavity1.Checked Then
                ProcessCavitySelection(True)
            ElseIf chkConnectingCavity2.Checked Then
                ProcessCavitySelection(False)
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Turns the newest selection into a connecting cavity for slot 1 or slot 2. A face is traced
    ''' to its owning feature, so the clicked port can be found; a body feature is taken as it is.
    ''' Only CV, Port and DH cavities are accepted, and one feature cannot fill both slots.
    ''' </summary>
    Private Sub ProcessCavitySelection(FirstCavity As Boolean)
        Dim ConnSwFeature As Feature
        Dim ConnSwFace As Face2
        If swSelectionlMgr.GetSelectedObjectCount > 0 Then
            ' The selection manager counts from 1, so GetSelectedObjectCount indexes the most
            ' recent item when several are selected.
            If swSelectionlMgr.GetSelectedObjectType2(swSelectionlMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                ConnSwFace = CType(swSelectionlMgr.GetSelectedObject5(swSelectionlMgr.GetSelectedObjectCount), Face2)
                ConnSwFeature = CType(ConnSwFace.GetFeature, Feature)
            ElseIf swSelectionlMgr.GetSelectedObjectType2(swSelectionlMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                ConnSwFeature = CType(swSelectionlMgr.GetSelectedObject5(swSelectionlMgr.GetSelectedObjectCount), Feature)
                ConnSwFace = Nothing
            End If
            ' Any other selection type leaves ConnSwFeature as Nothing and the event is ignored.
            If Not ConnSwFeature Is Nothing Then
                Dim ConnCavity As VESTReadCavityData980.Extensions.classes.CavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnSwFeature, swDoc, lUnit)
                ' Features that cannot be read as cavity data, such as plain modelling features,
                ' are skipped without a message.
                If ConnCavity.PrepareCavityForRead Then
                    If UCaseN(ConnCavity.CavityType) <> UCaseN("CV") And _
                        UCaseN(ConnCavity.CavityType) <> UCaseN("Port") And _
                        UCaseN(ConnCavity.CavityType) <> UCaseN("DH") Then
                        MsgBox(resManager.GetString("ThisCommandDoesntSupportBoltHolesLocatingPinsSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    Else
                        If FirstCavity Then
                            If Not ConnCavity2 Is Nothing Then
                                ' Features are compared by name, so choosing the feature already
                                ' in slot 2 is refused and slot 1 keeps its earlier value.
                                If ConnCavity2.swFeature.Name = ConnSwFeature.Name Then
                                    MsgBox(resManager.GetString("SelectedCavityIsAlreadySelectedAsCavity") & resManager.GetString("A2") & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                                    Exit Sub
                                End If
                            End If
                            ConnCavity1 = ConnCavity
                            cmbPort1.Items.Clear()
                            ' A CV cavity lists ports 1 to NumberOfPorts; a cavity reporting 3
                            ' ports fills 1, 2 and 3. A face-based pick preselects its port, which
                            ' fires cmbPort1_SelectedIndexChanged and sizing. Otherwise the list
                            ' drops down for the user to choose.
                            If UCaseN(ConnCavity.CavityType) = UCaseN("CV") Then
                                For pInt As Integer = 1 To CInt(ConnCavity.NumberOfPorts)
                                    cmbPort1.Items.Add(pInt)
                                Next
                                If Not ConnSwFace Is Nothing Then
                                    Try
                                        Dim PortIndex As Integer = ConnCavity.GetPortIndexFromFace(ConnSwFace)
                                        If PortIndex > 0 Then
                                            cmbPort1.SelectedItem = PortIndex
                                        Else
                                            cmbPort1.DroppedDown = True
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Else
                                    cmbPort1.DroppedDown = True
                                End If
                            Else
                                ' Port and DH cavities have a single port, so port 1 is listed and
                                ' selected, which starts sizing at once.
                                cmbPort1.Items.Add(1)
                                cmbPort1.SelectedItem = 1
                            End If
                            ' Hands over to slot 2 only when it is still empty, so that re-picking
                            ' cavity 1 does not arm another pick.
                            chkConnectingCavity1.Checked = False
                            If ConnCavity2 Is Nothing Then
                                chkConnectingCavity2.Checked = True
                            End If

                            ' Clearing the selection and pumping messages lets the next pick raise
                            ' a fresh notification.
                            swDoc.ClearSelection2(True)
                            System.Windows.Forms.Application.DoEvents()
                        ElseIf FirstCavity = False Then
                            If Not ConnCavity1 Is Nothing Then
                                If ConnCavity1.swFeature.Name = ConnSwFeature.Name Then
                                    MsgBox(resManager.GetString("SelectedCavityIsAlreadySelectedAsCavity") & "1" & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                                    Exit Sub
                                End If
                            End If
                            ConnCavity2 = ConnCavity

                            cmbPort2.Items.Clear()
                            If UCaseN(ConnCavity.CavityType) = UCaseN("CV") Then
                                For pInt As Integer = 1 To CInt(ConnCavity.NumberOfPorts)
                                    cmbPort2.Items.Add(pInt)
                                Next
                                If Not ConnSwFace Is Nothing Then
                                    Try
                                        Dim oPtIndex As Integer = ConnCavity.GetPortIndexFromFace(ConnSwFace)
                                        If oPtIndex > 0 Then
                                            cmbPort2.SelectedItem = oPtIndex
                                        Else
                                            cmbPort2.DroppedDown = True
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Else
                                    cmbPort2.DroppedDown = True
                                End If
                            Else
                                cmbPort2.Items.Add(1)
                                cmbPort2.SelectedItem = 1
                            End If

                            chkConnectingCavity2.Checked = False
                            swDoc.ClearSelection2(True)
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The two pick boxes exclude each other. The other box is unchecked first because its handler
    ''' resets the selection filters; setting them afterwards keeps them in force.
    ''' </summary>
    Private Sub chkConnectingCavity1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConnectingCavity1.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity1)
        If chkConnectingCavity1.Checked Then
            chkConnectingCavity2.Checked = False
            CommonFunctions.SetCavitySelectionFilters(swApp)
        Else
            CommonFunctions.ResetSelectionFilters(swApp)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the slot 1 handler: unchecking slot 1 runs its reset before the cavity filters are
    ''' applied here.
    ''' </summary>
    Private Sub chkConnectingCavity2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConnectingCavity2.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity2)
        If chkConnectingCavity2.Checked Then
            chkConnectingCavity1.Checked = False
            CommonFunctions.SetCavitySelectionFilters(swApp)
        Else
            CommonFunctions.ResetSelectionFilters(swApp)
        End If
    End Sub
    ''' <summary>
    ''' Proposes a construction cavity and drill diameter for the chosen ports. The preferred
    ''' diameter is optionally snapped to a tool and capped at the port limit MaxDia, then matched
    ''' to the nearest cavity in cmbCavity. A second, maximum estimate becomes the drill diameter,
    ''' checked against the nominal velocity and the cavity's own maximum. Any exception leaves the
    ''' form unchanged.
    ''' </summary>
    Private Sub UpdatePlugCavity()
        Try
            Dim MaxDia As Double = 0
            Dim FlowToConsider As Double

            ' An unselected port counts as port 1. MaxDia returns the smaller port diameter of the
            ' non-bottom ports, or Double.MaxValue when both ports are bottom ports.
            Dim PreferredXDrillDia As Double = GetPreferredXDrillDia(ConnCavity1, ConnCavity2, CInt(IIf(cmbPort1.SelectedItem Is Nothing, 1, cmbPort1.SelectedItem)),
                                                                     CInt(IIf(cmbPort2.SelectedItem Is Nothing, 1, cmbPort2.SelectedItem)), chkEEDiaOpt.Checked,
                                                                     lUnit, objEEOpt, MaxDia)
            Dim lXportdia As String
            ' Zero means the user declined a net or type mismatch prompt, or no size could be
            ' derived, so nothing is proposed.
            If PreferredXDrillDia > 0 Then
                ' The value goes to PickTool as a string and is read back from that string, so the
                ' proposal follows the tool that PickTool leaves there.
                If oLVar.UseStandardDiameter Then
                    lXportdia = PreferredXDrillDia
                    PickTool(swApp, lUnit, lXportdia)
                    PreferredXDrillDia = evaluateCircleDia(lXportdia)
                End If
                ' Capping at MaxDia keeps the plug no wider than the narrower side port; the
                ' capped value is passed through PickTool again.
                If PreferredXDrillDia > MaxDia Then
                    PreferredXDrillDia = MaxDia
                    lXportdia = PreferredXDrillDia
                    PickTool(swApp, lUnit, lXportdia, , False)
                    PreferredXDrillDia = evaluateCircleDia(lXportdia)
                End If
                Dim objPreferredXPort As ListCavity = GetPreferredXDrill(PreferredXDrillDia)
                If Not objPreferredXPort Is Nothing Then
                    ' Setting SelectedItem fires cmbCavity_SelectedIndexChanged, which writes the
                    ' cavity's default diameter; the assignments to txtDrillDia below run later
                    ' and replace it.
                    cmbCavity.SelectedItem = objPreferredXPort

                    ' SkipPortTypeValidation is True because GetPreferredXDrillDia has just asked
                    ' about differing port types, so the question is not asked twice.
                    Dim MaxProposedDia As Double = GetMaxOptimumXPortDrillDia(ConnCavity1, ConnCavity2, CInt(IIf(cmbPort1.SelectedItem Is Nothing, 1, cmbPort1.SelectedItem)),
                                                                              CInt(IIf(cmbPort2.SelectedItem Is Nothing, 1, cmbPort2.SelectedItem)), chkEEDiaOpt.Checked,
                                                                              lUnit, objEEOpt, MaxDia, True)
                    ' The uncapped estimate is kept so the velocity check below can go back to it.
                    Dim MaxporoposedDia As Double = MaxProposedDia
                    If MaxProposedDia > MaxDia Then
                        MaxProposedDia = MaxDia
                    End If
                    Dim strProposedDia As String = CStr(MaxProposedDia)
                    PickTool(swApp, lUnit, strProposedDia, , False)
                    MaxProposedDia = CDbl(strProposedDia)
                    ' If flow through the capped diameter, rounded to one decimal, is faster than
                    ' the net's maximum nominal velocity, the uncapped estimate is used instead.
                    ' For example, 6.3 against a limit of 6.0 restores it; 6.04 rounds to 6.0 and
                    ' keeps the capped size.
                    If chkEEDiaOpt.Checked = True Then
                        Dim NV As Double = GetMaxNominalVelocity(ConnCavity1, ConnCavity2, CInt(IIf(cmbPort1.SelectedItem Is Nothing, 1, cmbPort1.SelectedItem)),
                                                                   CInt(IIf(cmbPort2.SelectedItem Is Nothing, 1, cmbPort2.SelectedItem)), objEEOpt, FlowToConsider)
                        Dim VelocityAtMaxDia As Double = VelocityFromDiaFlow(MaxProposedDia, FlowToConsider, lUnit, objEEOpt.ImperialUnit)
                        If Math.Round(VelocityAtMaxDia, 1) > Math.Round(NV, 1) Then
                            MaxProposedDia = MaxporoposedDia
                            strProposedDia = CStr(MaxProposedDia)
                            PickTool(swApp, lUnit, strProposedDia, , False)
                            MaxProposedDia = CDbl(strProposedDia)
                        End If
                    End If

                    ' The cavity's own maximum wins when the estimate is above it and the port
                    ' limit allows it. For example, an estimate of 14 with a cavity maximum of 12
                    ' and MaxDia 16 gives 12; with MaxDia 10 the estimate is kept.
                    If MaxProposedDia > CDouble(objPreferredXPort.vmCavity.MaxCircle12Dia) And MaxDia >= CDouble(objPreferredXPort.vmCavity.MaxCircle12Dia) Then
                        Dim oVarSize As String = objPreferredXPort.vmCavity.MaxCircle12Dia
                        PickTool(swApp, lUnit, oVarSize, , False)
                        txtDrillDia.Text = oVarSize
                    Else
                        txtDrillDia.Text = MaxProposedDia
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the maximum nominal velocity of the net that governs the connection and, through
    ''' FlowToConsider, the smaller of the two port flows. For example, flows of 40 and 25 give 25.
    ''' The first port's type decides when it is Pressure or Tank; otherwise the second port's type
    ''' does. With neither, or on any exception, 0 is returned.
    ''' </summary>
    Private Function GetMaxNominalVelocity(ConnCavity1 As Extensions.classes.CavityData, ConnCavity2 As Extensions.classes.CavityData, Port1Index As Integer, Port2Index As Integer, _
                                           ByVal objEEOptions As EEOptions, ByRef FlowToConsider As Double) As Double
        Try
            Dim PortType1, PortType2 As String
            PortType1 = ConnCavity1.GetPortType(CShort(Port1Index))
            If ConnCavity2 Is Nothing Then
                PortType2 = PortType1
                Port2Index = Port1Index
            Else
                PortType2 = ConnCavity2.GetPortType(CShort(Port2Index))
            End If

            FlowToConsider = ConnCavity1.GetPortFlow(CShort(Port1Index))
            If Not ConnCavity2 Is Nothing Then
                If ConnCavity2.GetPortFlow(CShort(Port2Index)) < FlowToConsider Then
                    FlowToConsider = ConnCavity2.GetPortFlow(CShort(Port2Index))
                End If
            End If

            Dim objNetOption As NetSpecificOptions
            If UCaseN(PortType1) = UCaseN("Pressure") Then
                objNetOption = objEEOptions.PressureNetOptions
            ElseIf UCaseN(PortType1) = UCaseN("Tank") Then
                objNetOption = objEEOptions.TankNetOptions
            ElseIf UCaseN(PortType2) = UCaseN("Pressure") Then
                objNetOption = objEEOptions.PressureNetOptions
            ElseIf UCaseN(PortType2) = UCaseN("Tank") Then
                objNetOption = objEEOptions.TankNetOptions
            Else
                Return 0
            End If
            Return objNetOption.MaxNominalVeclocity
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Works only when diameter optimisation is on. It looks for connected Port or DH cavities
    ''' flagged with Free6 "1" (the flag btnContinue_Click sets on construction cavities) whose port
    ''' 1 has no rank. It then offers to rank them and rebuild the part.
    ''' </summary>
    Private Sub ProcessBlockForRanks()
        Try
            If chkEEDiaOpt.Checked = False Then
                Exit Sub
            End If
            Dim PortRankMissing As Boolean = False
            If Not ConnCavity1 Is Nothing Then
                If (UCaseN(ConnCavity1.CavityType) = UCaseN("Port") Or UCaseN(ConnCavity1.CavityType) = UCaseN("DH")) And ConnCavity1.Free6 = "1" Then
                    If ConnCavity1.GetPortRank(1) < 1 Then
                        PortRankMissing = True
                    End If
                End If
            End If

            If Not ConnCavity2 Is Nothing Then
                If (UCaseN(ConnCavity2.CavityType) = UCaseN("Port") Or UCaseN(ConnCavity2.CavityType) = UCaseN("DH")) And ConnCavity2.Free6 = "1" Then
                    If ConnCavity2.GetPortRank(1) < 1 Then
                        PortRankMissing = True
                    End If
                End If
            End If
            If PortRankMissing Then
                Dim msg As String = resManager.GetString("Blockneedstobeupdatedtouse") & chkEEDiaOpt.Text & resManager.GetString("AS4") & _
                    vbCrLf & vbCrLf & resManager.GetString("DoYouWantToUpdateTheBlock")
                Dim dialogResult = MsgBox(msg, vbQuestion + vbYesNo, "MDTools")
                ' Both pick boxes are cleared and the form disabled, so that no selection can be
                ' processed while the rank update and rebuild run.
                If dialogResult = vbYes Then
                    chkConnectingCavity1.Checked = False
                    chkConnectingCavity2.Checked = False
                    Me.Refresh()
                    Me.Enabled = False

                    ' Browser refreshes are deferred during the update and done once at the end.
                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.differUpdate = True
                    End If
                    SetForegroundWindow(swApp.Frame.GetHwnd)
                    Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    Try
                        ' The rank update is started through frmBendsOffsets; its failure is
                        ' ignored, so the cursor, the browser and the form are still restored
                        ' below.
                        Dim oBendsWindow As VESTDRC980.frmBendsOffsets = New VESTDRC980.frmBendsOffsets(swApp, swDoc, True)
                        oBendsWindow.UpdateXPortRank()
                        swDoc.EditRebuild()
                        oBendsWindow = Nothing

                    Catch ex As Exception

                    End Try
                    Windows.Forms.Cursor.Current = Cursors.Default
                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.differUpdate = False
                    End If
                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.UpdateBrowser()
                    End If
                    Me.Enabled = True
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the chosen port's flow, or the localized NotDefined text when the flow is 0 or less.
    ''' The port type is used as a resource key to get its localized name. Sizing is then run again.
    ''' </summary>
    Private Sub cmbPort1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPort1.SelectedIndexChanged
        If Not ConnCavity1 Is Nothing And cmbPort1.Text <> "" Then
            Dim connFlow As Double = ConnCavity1.GetPortFlow(cmbPort1.SelectedItem)
            txtFlow1.Text = IIf(connFlow > 0, connFlow, resManager.GetString("NotDefined"))
            txtType1.Text = IIf(ConnCavity1.GetPortType(cmbPort1.SelectedItem) <> String.Empty, resManager.GetString(ConnCavity1.GetPortType(cmbPort1.SelectedItem)), resManager.GetString("NotDefined"))
            UpdatePlugCavity()
        End If
    End Sub

    ''' <summary>
    ''' Same as the port 1 handler; it needs only a second cavity, not a non-empty port text.
    ''' </summary>
    Private Sub cmbPort2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPort2.SelectedIndexChanged
        If Not ConnCavity2 Is Nothing Then
            Dim connFlow As Double = ConnCavity2.GetPortFlow(cmbPort2.SelectedItem)
            txtFlow2.Text = IIf(connFlow > 0, connFlow, resManager.GetString("NotDefined"))
            txtType2.Text = IIf(ConnCavity2.GetPortType(cmbPort2.SelectedItem) <> String.Empty, resManager.GetString(ConnCavity2.GetPortType(cmbPort2.SelectedItem)), resManager.GetString("NotDefined"))
            UpdatePlugCavity()
        End If
    End Sub

    ''' <summary>
    ''' Returns False without a message when no first cavity exists. A second cavity is optional,
    ''' but once set it needs a chosen port.
    ''' </summary>
    Private Function ValidateSelection() As Boolean
        If ConnCavity1 Is Nothing Then
            Return False
        ElseIf cmbPort1.SelectedItem Is Nothing Then
            MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information, "MDTools")
            cmbPort1.Focus()
            Return False
        End If
        If Not ConnCavity2 Is Nothing Then
            If cmbPort2.SelectedItem Is Nothing Then
                MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information, "MDTools")
                cmbPort2.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Computes a diameter for the two ports, with the same shape as GetMaxOptimumXPortDrillDia. A
    ''' port's diameter counts toward the cap only when it is greater than 0; otherwise the cavity
    ''' drill diameter is used. In optimisation mode the result is the larger of the two
    ''' minimum-velocity diameters, capped. Otherwise it is the larger cavity diameter. The result
    ''' is rounded to 3 decimals.
    ''' </summary>
    Public Shared Function GetMaxOptimumDiaByNominalVelocity(ConnCavity1 As Extensions.classes.CavityData, ConnCavity2 As Extensions.classes.CavityData, Port1Index As Integer, Port2Index As Integer, _
                                                             EEDesignMode As Boolean, _
                                                            ByVal lUnit As SolidWorks.Interop.swconst.swLengthUnit_e, ByVal objEEOptions As EEOptions, ByRef maxAllowedDia As Double) As Double
        Dim ConnCavity1PortType As String = ConnCavity1.GetPortType(CShort(Port1Index))
        maxAllowedDia = Double.MaxValue

        Dim ConnCavity1Dia As Double
        Dim ConnCavity2Dia As Double

        Dim PortType1, PortType2 As String
        If CDouble(ConnCavity1.GetPortDiameter(CShort(Port1Index))) > 0 Then
            maxAllowedDia = CDbl(ConnCavity1.GetPortDiameter(CShort(Port1Index)))
            ConnCavity1Dia = maxAllowedDia
        Else
            ConnCavity1Dia = evaluateCircleDia(ConnCavity1.GetDrillDia)
        End If

        ' With no second cavity, the first one stands in for both ends, so the comparisons below
        ' run on a single port.
        If ConnCavity2 Is Nothing Then
            PortType2 = ConnCavity1PortType
            ConnCavity2Dia = ConnCavity1Dia
            ConnCavity2 = ConnCavity1
            Port2Index = Port1Index
        Else
            PortType2 = ConnCavity2.GetPortType(CShort(Port2Index))
            If CDouble(ConnCavity2.GetPortDiameter(CShort(Port2Index))) > 0 Then
                ConnCavity2Dia = CDbl(ConnCavity2.GetPortDiameter(CShort(Port2Index)))
                If ConnCavity2Dia < maxAllowedDia Then
                    maxAllowedDia = ConnCavity2Dia
                End If
            Else
                ConnCavity2Dia = evaluateCircleDia(ConnCavity2.GetDrillDia)
            End If
        End If


        ' Optimisation can be turned off within this call: a port with no flow or an empty type
        ' falls back to the plain diameter rule. A type mismatch asks the user, and declining
        ' returns 0.
        If EEDesignMode Then
            If ConnCavity1PortType <> PortType2 Then
                If MsgBox(resManager.GetString("ConnectingPortsAreOfDifferentTypes") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, "MDTools") = MsgBoxResult.Yes Then
                Else
                    Return 0
                End If
            End If

            If Not ConnCavity1 Is Nothing Then
                If ConnCavity1.GetPortFlow(CShort(Port1Index)) <= 0 Then
                    EEDesignMode = False
                ElseIf ConnCavity1PortType = String.Empty Or ConnCavity1PortType.Trim = "" Then
                    EEDesignMode = False
                End If
            End If

            If Not ConnCavity2 Is Nothing Then
                If ConnCavity2.GetPortFlow(CShort(Port2Index)) <= 0 Then
                    EEDesignMode = False
                ElseIf PortType2 = String.Empty Or PortType2.Trim = "" Then
                    EEDesignMode = False
                End If
            End If
        End If

        If EEDesignMode = True And _
            (UCaseN(ConnCavity1PortType) = UCaseN("Pressure") Or UCaseN(PortType2) = UCaseN("Pressure") Or _
             UCaseN(ConnCavity1PortType) = UCaseN("Tank") Or UCaseN(PortType2) = UCaseN("Tank")) Then

            Dim FlowToConsider As Double = ConnCavity1.GetPortFlow(CShort(Port1Index))
            Dim ConsideredVelocity As Double = Velocity(ConnCavity1, Port1Index, lUnit, objEEOptions.ImperialUnit)

            If ConnCavity2.GetPortFlow(CShort(Port2Index)) < FlowToConsider Then
                FlowToConsider = ConnCavity2.GetPortFlow(CShort(Port2Index))
                ConsideredVelocity = Velocity(ConnCavity2, Port2Index, lUnit, objEEOptions.ImperialUnit)
            End If
            ' Each port type may call for a different diameter at the same flow, so the larger one
            ' is kept before capping at maxAllowedDia.
            GetMaxOptimumDiaByNominalVelocity = GetOptimumDiaByMinVelocity(ConnCavity1PortType, FlowToConsider, objEEOptions, lUnit)
            Dim IntermediateDia As Double = GetOptimumDiaByMinVelocity(PortType2, FlowToConsider, objEEOptions, lUnit)

            If GetMaxOptimumDiaByNominalVelocity < IntermediateDia Then
                GetMaxOptimumDiaByNominalVelocity = IntermediateDia
            End If
            If GetMaxOptimumDiaByNominalVelocity > maxAllowedDia Then
                GetMaxOptimumDiaByNominalVelocity = maxAllowedDia

            End If
        Else
            If ConnCavity2Dia > ConnCavity1Dia Then
                GetMaxOptimumDiaByNominalVelocity = ConnCavity2Dia
            Else
                GetMaxOptimumDiaByNominalVelocity = ConnCavity1Dia
            End If
        End If
        Return Math.Round(GetMaxOptimumDiaByNominalVelocity, 3)
    End Function

    ''' <summary>
    ''' Diameter at which the given flow moves at the net's minimum nominal velocity. It returns 0
    ''' for types other than Pressure or Tank, for missing net options or ratio table, and when that
    ''' velocity is 0.
    ''' </summary>
    Public Shared Function GetOptimumDiaByMinVelocity(ByVal ConnType As String, ByVal Flow As Double, ByVal objEEOptions As EEOptions, ByVal lUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As Double
        Dim objNetOption As NetSpecificOptions

        If UCaseN(ConnType) = UCaseN("Pressure") Then
            objNetOption = objEEOptions.PressureNetOptions
        ElseIf UCaseN(ConnType) = UCaseN("Tank") Then
            objNetOption = objEEOptions.TankNetOptions
        Else
            Return 0
        End If

        If objNetOption Is Nothing Then
            Return 0
        Else
            If objNetOption.VelocityDiaRatio Is Nothing Then
                Return 0
            Else
                Dim MinimumAllowedVelocity As Double = objNetOption.MinNominalVelocity
                If MinimumAllowedVelocity = 0 Then
                    Return 0
                Else
                    Return GetXDrillDiaFromVelocity(Flow, lUnit, objEEOptions.ImperialUnit, MinimumAllowedVelocity)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Largest diameter the connection can justify. Only non-bottom ports limit maxAllowedDia, and
    ''' bottom ports use the cavity drill diameter. In optimisation mode the larger of the two
    ''' per-type optimum diameters is taken and capped. Otherwise the larger cavity diameter is
    ''' returned uncapped, so UpdatePlugCavity caps it itself. The result is rounded to 3 decimals.
    ''' </summary>
    Public Shared Function GetMaxOptimumXPortDrillDia(ConnCavity1 As Extensions.classes.CavityData, ConnCavity2 As Extensions.classes.CavityData, Port1Index As Integer, Port2Index As Integer, EEDesignMode As Boolean, ByVal lUnit As SolidWorks.Interop.swconst.swLengthUnit_e, ByVal objEEOptions As EEOptions, ByRef maxAllowedDia As Double, Optional SkipPortTypeValidation As Boolean = False) As Double
        Dim ConnCavity1PortType As String = ConnCavity1.GetPortType(CShort(Port1Index))
        maxAllowedDia = Double.MaxValue
        Dim ConnCavity1Dia As Double
        Dim ConnCavity2Dia As Double

        Dim PortType1, PortType2 As String

        ' A side port's diameter bounds the plug. For example, side ports of 10 and 12 give
        ' maxAllowedDia 10. A bottom port adds no limit.
        If Not ConnCavity1.IsBottomPort(CShort(Port1Index)) Then
            maxAllowedDia = CDbl(ConnCavity1.GetPortDiameter(CShort(Port1Index)))
            ConnCavity1Dia = maxAllowedDia
        Else
            ConnCavity1Dia = evaluateCircleDia(ConnCavity1.GetDrillDia)
        End If

        If ConnCavity2 Is Nothing Then
            PortType2 = ConnCavity1PortType
            ConnCavity2Dia = ConnCavity1Dia
            ConnCavity2 = ConnCavity1
            Port2Index = Port1Index
        Else
            PortType2 = ConnCavity2.GetPortType(CShort(Port2Index))
            If Not ConnCavity2.IsBottomPort(CShort(Port2Index)) Then
                ConnCavity2Dia = CDbl(ConnCavity2.GetPortDiameter(CShort(Port2Index)))
                If ConnCavity2Dia < maxAllowedDia Then
                    maxAllowedDia = ConnCavity2Dia
                End If
            Else
                ConnCavity2Dia = evaluateCircleDia(ConnCavity2.GetDrillDia)
            End If
        End If
        If EEDesignMode Then
            ' UpdatePlugCavity passes True here because GetPreferredXDrillDia has already asked
            ' about mismatched types.
            If Not SkipPortTypeValidation Then
                If ConnCavity1PortType <> PortType2 Then
                    If MsgBox(resManager.GetString("ConnectingPortsAreOfDifferentTypes") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, "MDTools") = MsgBoxResult.Yes Then
                    Else
                        Return 0
                    End If
                End If
            End If

            If Not ConnCavity1 Is Nothing Then
                If ConnCavity1.GetPortFlow(CShort(Port1Index)) <= 0 Then
                    EEDesignMode = False
                ElseIf ConnCavity1PortType = String.Empty Or ConnCavity1PortType.Trim = "" _
                    Then
                    EEDesignMode = False
                End If
            End If
            If Not ConnCavity2 Is Nothing Then
                If ConnCavity2.GetPortFlow(CShort(Port2Index)) <= 0 Then
                    EEDesignMode = False
                ElseIf PortType2 = String.Empty Or PortType2.Trim = "" _
                    Then
                    EEDesignMode = False
                End If
            End If
        End If

        If EEDesignMode = True And _
            (UCaseN(ConnCavity1PortType) = UCaseN("Pressure") Or UCaseN(PortType2) = UCaseN("Pressure") Or _
             UCaseN(ConnCavity1PortType) = UCaseN("Tank") Or UCaseN(PortType2) = UCaseN("Tank")) Then

            ' The smaller port flow governs, because it is the flow the passage must carry at the
            ' slower end.
            Dim FlowToConsider As Double = ConnCavity1.GetPortFlow(CShort(Port1Index))
            If Not ConnCavity2 Is Nothing Then
                If ConnCavity2.GetPortFlow(CShort(Port2Index)) < FlowToConsider Then
                    FlowToConsider = ConnCavity2.GetPortFlow(CShort(Port2Index))
                End If
            End If

            Dim xPortMinDiaByConn1Type As Double = GetOptimumXPortDia(ConnCavity1PortType, FlowToConsider, objEEOptions, lUnit)
            Dim xPortMinDiaByConn2Type As Double = GetOptimumXPortDia(PortType2, FlowToConsider, objEEOptions, lUnit)

            If xPortMinDiaByConn1Type < xPortMinDiaByConn2Type Then
                GetMaxOptimumXPortDrillDia = xPortMinDiaByConn2Type
            Else
                GetMaxOptimumXPortDrillDia = xPortMinDiaByConn1Type
            End If
            If GetMaxOptimumXPortDrillDia > maxAllowedDia Then
                GetMaxOptimumXPortDrillDia = maxAllowedDia

            End If
        Else
            If ConnCavity2Dia > ConnCavity1Dia Then
                GetMaxOptimumXPortDrillDia = ConnCavity2Dia
            Else
                GetMaxOptimumXPortDrillDia = ConnCavity1Dia
            End If
        End If

        Return Math.Round(GetMaxOptimumXPortDrillDia, 3)
    End Function

    ''' <summary>
    ''' Preferred plug diameter for the chosen ports. It also records both ports' net names in the
    ''' shared fields that the pressure check reads later. Differing nets and differing types each
    ''' need the user's consent, and declining returns 0. The result is capped at the narrowest side
    ''' port and rounded to 3 decimals.
    ''' </summary>
    Public Shared Function GetPreferredXDrillDia(ConnCavity1 As Extensions.classes.CavityData, ConnCavity2 As Extensions.classes.CavityData, Port1Index As Integer, Port2Index As Integer, _
                                                    EEDesignMode As Boolean, _
                                                    ByVal lUnit As SolidWorks.Interop.swconst.swLengthUnit_e, ByVal objEEOptions As EEOptions, ByRef maxAllowedDia As Double) As Double
        Dim ConnCavity1PortType, ConnCavity2PortType As String
        Dim Cav1Net1 As String = String.Empty
        Dim Cav2Net1 As String = String.Empty
        ConnCav1Net1 = ""
        ConnCav2Net1 = ""
        ConnCavity1PortType = ConnCavity1.GetPortType(CShort(Port1Index))
        maxAllowedDia = Double.MaxValue
        Cav1Net1 = ConnCavity1.GetPortNetName(CShort(Port1Index))
        ConnCav1Net1 = Cav1Net1
        Dim ConnCavity1Dia As Double
        Dim ConnCavity2Dia As Double


        If Not ConnCavity1.IsBottomPort(CShort(Port1Index)) Then
            maxAllowedDia = CDbl(ConnCavity1.GetPortDiameter(CShort(Port1Index)))
            ConnCavity1Dia = maxAllowedDia
        Else
            ConnCavity1Dia = evaluateCircleDia(ConnCavity1.GetDrillDia)
        End If

        If ConnCavity2 Is Nothing Then
            ConnCavity2PortType = ConnCavity1PortType
            ConnCavity2Dia = ConnCavity1Dia
            ConnCavity2 = ConnCavity1
            Port2Index = Port1Index
            Cav2Net1 = Cav1Net1
        Else
            ConnCavity2PortType = ConnCavity2.GetPortType(CShort(Port2Index))
            If Not ConnCavity2.IsBottomPort(CShort(Port2Index)) Then
                ConnCavity2Dia = CDbl(ConnCavity2.GetPortDiameter(CShort(Port2Index)))
                If ConnCavity2Dia < maxAllowedDia Then
                    maxAllowedDia = ConnCavity2Dia
                End If
            Else
                ConnCavity2Dia = evaluateCircleDia(ConnCavity2.GetDrillDia)
            End If
            Cav2Net1 = ConnCavity2.GetPortNetName(CShort(Port2Index))
            ConnCav2Net1 = Cav2Net1
        End If

        ' The prompt appears only when the names differ and at least one is set; two unnamed ports
        ' count as the same net.
        If Cav1Net1 <> Cav2Net1 And (Cav1Net1 <> String.Empty Or Cav2Net1 <> String.Empty) Then
            If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "MDTools") = MsgBoxResult.Yes Then
            Else
                Return 0.0
            End If
        End If

        ' A port with no positive flow or no type drops to the plain rule, so one undefined port
        ' turns optimisation off for both.
        If EEDesignMode Then
            If ConnCavity1PortType <> ConnCavity2PortType Then
                If MsgBox(resManager.GetString("ConnectingPortsAreOfDifferentTypes") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, "MDTools") = MsgBoxResult.Yes Then
                Else
                    Return 0
                End If
            End If

            If Not ConnCavity1 Is Nothing Then
                If ConnCavity1.GetPortFlow(CShort(Port1Index)) <= 0 Then
                    EEDesignMode = False
                ElseIf ConnCavity1PortType = String.Empty Or ConnCavity1PortType.Trim = "" _
                    Then
                    EEDesignMode = False
                End If
            End If
            If Not ConnCavity2 Is Nothing Then
                If ConnCavity2.GetPortFlow(CShort(Port2Index)) <= 0 Then
                    EEDesignMode = False
                ElseIf ConnCavity2PortType = String.Empty Or ConnCavity2PortType.Trim = "" _
                    Then
                    EEDesignMode = False
                End If
            End If
        End If


        If EEDesignMode = True And _
            (UCaseN(ConnCavity1PortType) = UCaseN("Pressure") Or UCaseN(ConnCavity2PortType) = UCaseN("Pressure") Or _
             UCaseN(ConnCavity1PortType) = UCaseN("Tank") Or UCaseN(ConnCavity2PortType) = UCaseN("Tank")) Then
            Dim FlowToConsider As Double = ConnCavity1.GetPortFlow(CShort(Port1Index))
            If ConnCavity2.GetPortFlow(CShort(Port2Index)) < FlowToConsider Then
                FlowToConsider = ConnCavity2.GetPortFlow(CShort(Port2Index))
            End If

            ' Each side's diameter is scaled by the ratio for its port's current velocity, and the
            ' larger scaled value is the first proposal. For example, 10 times 1.2 and 12 times
            ' 1.0 give 12.
            Dim mVelocity As Double = Velocity(ConnCavity1, Port1Index, lUnit, objEEOptions.ImperialUnit)
            ConnCavity1Dia = ConnCavity1Dia * GetDiaRatio(ConnCavity1PortType, mVelocity, objEEOptions)

            mVelocity = Velocity(ConnCavity2, Port2Index, lUnit, objEEOptions.ImperialUnit)
            ConnCavity2Dia = ConnCavity2Dia * GetDiaRatio(ConnCavity2PortType, mVelocity, objEEOptions)

            If ConnCavity1Dia <= ConnCavity2Dia Then
                GetPreferredXDrillDia = ConnCavity2Dia
            Else
                GetPreferredXDrillDia = ConnCavity1Dia
            End If

            ' A velocity-based diameter replaces the proposal only when at least one is positive
            ' and both are smaller than it; the larger of the two is used. For example, with a
            ' proposal of 12, values 9 and 11 give 11, while 9 and 13 keep 12.
            Dim xPortDiaByConn1Type As Double = GetOptimumXPortDia(ConnCavity1PortType, FlowToConsider, objEEOptions, lUnit)
            Dim xPortDiaByConn2Type As Double = GetOptimumXPortDia(ConnCavity2PortType, FlowToConsider, objEEOptions, lUnit)

            If (xPortDiaByConn1Type > 0 Or xPortDiaByConn2Type > 0) And xPortDiaByConn1Type < GetPreferredXDrillDia And xPortDiaByConn2Type < GetPreferredXDrillDia Then
                If xPortDiaByConn1Type <= xPortDiaByConn2Type Then
                    GetPreferredXDrillDia = xPortDiaByConn2Type
                Else
                    GetPreferredXDrillDia = xPortDiaByConn1Type
                End If
            End If
        Else
            ' Without optimisation the larger of the two cavity diameters is used, for example 12
            ' from 10 and 12, before the cap below.
            If ConnCavity2Dia > ConnCavity1Dia Then
                GetPreferredXDrillDia = ConnCavity2Dia
            Else
                GetPreferredXDrillDia = ConnCavity1Dia
            End If
        End If
        ' The cap applies in both modes. In the 10 and 12 example with two side ports the proposal
        ' becomes 10.
        If GetPreferredXDrillDia > maxAllowedDia Then
            GetPreferredXDrillDia = maxAllowedDia

        End If
        Return Math.Round(GetPreferredXDrillDia, 3)
    End Function

    ''' <summary>
    ''' Diameter that carries the flow at a velocity from the net's ratio table. Every row with a
    ''' diameter ratio of 1 or less is visited, and the last such row wins: its minimum velocity if
    ''' above 0, else its maximum. It returns 0 for other types, missing tables, or when no row
    ''' qualifies.
    ''' </summary>
    Public Shared Function GetOptimumXPortDia(ByVal ConnType As String, ByVal Flow As Double, ByVal objEEOptions As EEOptions, ByVal lUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As Double
        Dim objNetOption As NetSpecificOptions

        If UCaseN(ConnType) = UCaseN("Pressure") Then
            objNetOption = objEEOptions.PressureNetOptions
        ElseIf UCaseN(ConnType) = UCaseN("Tank") Then
            objNetOption = objEEOptions.TankNetOptions
        Else
            Return 0
        End If

        If objNetOption Is Nothing Then
            Return 0
        Else
            If objNetOption.VelocityDiaRatio Is Nothing Then
                Return 0
            Else
                Dim MaxAllowedVelocity As Double = 0
                For pInt As Integer = LBound(objNetOption.VelocityDiaRatio) To UBound(objNetOption.VelocityDiaRatio)
                    If objNetOption.VelocityDiaRatio(pInt).DiaRatio <= 1 Then
                        Dim minV As Double = objNetOption.VelocityDiaRatio(pInt).MinVelocity
                        Dim maxV As Double = objNetOption.VelocityDiaRatio(pInt).MaxVeclocity
                        If minV > 0 Then
                            MaxAllowedVelocity = minV
                        Else
                            MaxAllowedVelocity = maxV
                        End If
                    End If
                Next
                If MaxAllowedVelocity = 0 Then
                    Return 0
                Else
                    Return GetXDrillDiaFromVelocity(Flow, lUnit, objEEOptions.ImperialUnit, MaxAllowedVelocity)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Picks the cmbCavity entry whose size equals the rounded target, or else the smallest one
    ''' above it. Each entry's size is its maximum circle-12 diameter, or its circle-12 diameter, or
    ''' for entries without circle 12 its circle-0 diameter. Entries smaller than the target are
    ''' never chosen, and Nothing is returned if all are smaller.
    ''' </summary>
    Private Function GetPreferredXDrill(ByVal PrefDia As Double) As ListCavity
        PrefDia = Math.Round(PrefDia, 3)
        ' The starting gap equals the target, so only entries less than twice its size can win.
        ' For a target of 10, sizes 8, 12 and 11 give 11, while a lone 20 gives Nothing.
        Dim ClosestDiaDiff As Double = PrefDia
        Dim preferredCavity As ListCavity
        Dim EachCavDia As Double
        For Each item As ListCavity In cmbCavity.Items
            If evaluateCircleDia(item.vmCavity.Circle12Dia) > 0 Then
                If evaluateCircleDia(item.vmCavity.MaxCircle12Dia) > 0 Then
                    EachCavDia = Math.Round(evaluateCircleDia(item.vmCavity.MaxCircle12Dia), 3)
                Else
                    EachCavDia = Math.Round(evaluateCircleDia(item.vmCavity.Circle12Dia), 3)
                End If
            Else
                If evaluateCircleDia(item.vmCavity.Circle0Dia) = 0 Then
                    EachCavDia = Math.Round(evaluateCircleDia(item.vmCavity.MaxCircle12Dia), 3)
                Else
                    EachCavDia = Math.Round(evaluateCircleDia(item.vmCavity.Circle0Dia), 3)
                End If
            End If
            If EachCavDia = PrefDia Then
                preferredCavity = item
                Exit For
            ElseIf EachCavDia > PrefDia Then
                If ClosestDiaDiff > Math.Abs(EachCavDia - PrefDia) Then
                    ClosestDiaDiff = Math.Abs(EachCavDia - PrefDia)
                    preferredCavity = item
                End If
            End If
        Next

        Return preferredCavity
    End Function
    ''' <summary>
    ''' Ratio for the first table row whose range holds the velocity; a maximum of 0 leaves the row
    ''' open upward. For example, rows 0 to 3 with ratio 1.2 and 3 with no maximum with ratio 1.0
    ''' give 1.0 at velocity 4. Other port types and unmatched velocities give 1, as do missing net
    ''' options or tables, which also show an error.
    ''' </summary>
    Public Shared Function GetDiaRatio(ByVal ConnType As String, ByVal Velocity As Double, ByVal objEEOptions As EEOptions) As Double
        Dim objNetOption As NetSpecificOptions
        If UCaseN(ConnType) = UCaseN("Pressure") Then
            objNetOption = objEEOptions.PressureNetOptions
        ElseIf UCaseN(ConnType) = UCaseN("Tank") Then
            objNetOption = objEEOptions.TankNetOptions
        Else
            Return 1
        End If

        If objNetOption Is Nothing Then
            MsgBox(resManager.GetString("ConstructionPortSizingInformationIsUnavailable"), MsgBoxStyle.Critical, "MDTools")
            Return 1
        Else
            If objNetOption.VelocityDiaRatio Is Nothing Then
                MsgBox(resManager.GetString("ConstructionPortSizingInformationIsUnavailable"), MsgBoxStyle.Critical, "MDTools")
                Return 1
            Else
                For pInt As Integer = LBound(objNetOption.VelocityDiaRatio) To UBound(objNetOption.VelocityDiaRatio)
                    If Velocity >= objNetOption.VelocityDiaRatio(pInt).MinVelocity And (Velocity <= objNetOption.VelocityDiaRatio(pInt).MaxVeclocity Or _
                    objNetOption.VelocityDiaRatio(pInt).MaxVeclocity = 0) Then
                        Return objNetOption.VelocityDiaRatio(pInt).DiaRatio
                    End If
                Next
                Return 1
            End If
        End If
    End Function




    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the cavity, ID and drill diameter, builds the new cavity with its rank, flow, type
    ''' and children, and optionally warns about pressure. It then hides this dialog and lets
    ''' frmSpecifyLocation place the cavity. Any exception ends the click without a message.
    ''' </summary>
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        Try
            If cmbCavity.SelectedItem Is Nothing Then
                MsgBox(resManager.GetString("SelectACavityToInsert"), MsgBoxStyle.Information, "MDTools")
                Exit Sub
            ElseIf Trim(txtPlugID.Text) = "" Then
                MsgBox(resManager.GetString("EnterCavityId"), MsgBoxStyle.Information, "MDTools")
                txtPlugID.Focus()
                Exit Sub
            Else
                ' The ID is checked again here because the user may have typed it, and NewPlugID
                ' only covers the proposed value.
                If CheckDuplicateCompID(swApp, txtPlugID.Text) Then
                    MsgBox(resManager.GetString("CavityIdAlreadyExists") & " " & resManager.GetString("EnterADifferentCavityId"), MsgBoxStyle.Information, "MDTools")
                    txtPlugID.Focus()
                    Exit Sub
                End If
            End If
            If evaluateCircleDia(txtDrillDia.Text) = 0 Then
                MsgBox(resManager.GetString("EnterAValidDrillDiameter"), MsgBoxStyle.Information, "MDTools")
                txtDrillDia.Focus()
                Exit Sub
            End If
            ' Disarming the pick boxes resets the selection filters and stops picks from changing
            ' the connection while the cavity is placed.
            If chkConnectingCavity1.Checked = True Then
                chkConnectingCavity1.Checked = False
            End If
            If chkConnectingCavity2.Checked = True Then
                chkConnectingCavity2.Checked = False
            End If
            Dim oListCavity As ListCavity = CType(cmbCavity.SelectedItem, ListCavity)
            Dim ConstructionCavity As CCavityStructure = New CCavityStructure
            Dim DummyCavities As CCavityStructs = New CCavityStructs
            frmInsertCavity.CopyDataFromWELRITOCavity(oListCavity.vmCavity, ConstructionCavity)
            ConstructionCavity.LibraryName = oListCavity.vmCavity.LibraryName
            ConstructionCavity.ComponentID = txtPlugID.Text
            ' This flag marks the result as a construction cavity; ProcessBlockForRanks reads the
            ' same flag on connected Port and DH cavities.
            ConstructionCavity.Free6 = 1

            ConstructionCavity.SetDrillDia(txtDrillDia.Text)

            Dim ConnPort1FlowVal As Double
            Dim ConnPort2FlowVal As Double
            Dim ConnPort1TypeVal As String
            Dim ConnPort2TypeVal As String

            ' GetNewCavityRank returns the rank and, through its ByRef arguments, the flow and
            ' type written onto port 1. An unselected port counts as port 1.
            ConstructionCavity.SetPortRank(1, GetNewCavityRank(ConnCavity1, CInt(IIf(cmbPort1.SelectedItem Is Nothing, 1, cmbPort1.SelectedItem)), ConnCavity2, CInt(IIf(cmbPort2.SelectedItem Is Nothing, 1, cmbPort2.SelectedItem)), _
                                                                ConnPort1FlowVal, ConnPort1TypeVal))
            ConstructionCavity.SetPortFlow(1, ConnPort1FlowVal)
            ConstructionCavity.SetPortType(1, ConnPort1TypeVal)

            ' Each child is copied with the parent's library name and gets the parent's CavityID
            ' as FootPrintID, which ties the set together.
            If Not oListCavity.ChildCavities Is Nothing Then
                ConstructionCavity.FootPrintID = ConstructionCavity.CavityID
                For pInt As Integer = LBound(oListCavity.ChildCavities) To UBound(oListCavity.ChildCavities)
                    Dim DummyCavity As CCavityStructure = New CCavityStructure
                    frmInsertCavity.CopyDataFromWELRITOCavity(oListCavity.ChildCavities(pInt), DummyCavity)
                    DummyCavity.LibraryName = oListCavity.vmCavity.LibraryName
                    DummyCavity.FootPrintID = ConstructionCavity.CavityID
                    DummyCavities.Add(DummyCavity, "")
                    DummyCavity = Nothing
                Next
            End If


            ' displaying Max Pressure Message Box 
            Dim IsMDtoolUsesImperialUnits As Boolean
            Dim PassLengthUnit As String
            ' The net names come from the last GetPreferredXDrillDia call, so this check covers
            ' only the ports used in the last sizing run.
            If (CheckXportRatingAtInsertion = True) Then
                Try
                    Dim ManifoldData As String = GetStoredManifoldDataHI(swDoc)
                    Dim mnfld As VESTManifold980.Manifold
                    If ManifoldData.Trim <> String.Empty Then
                        mnfld = New VESTManifold980.Manifold
                        ' Any readable stored manifold data sets the imperial flag and supplies
                        ' the length unit for the pressure conversion below.
                        If mnfld.ReadFromXMLString(ManifoldData.Trim) Then
                            IsMDtoolUsesImperialUnits = True
                            PassLengthUnit = mnfld.LengthUnit.Trim
                        End If
                    End If
                    mnfld = Nothing
                    Dim PartPressUnit As String = GetpartPressureUnit(swApp, swDoc).Trim
                    Dim RatedPressure As Double = ConvertPressureToCurrentUnit(swApp, ConstructionCavity.MaxPressure, PartPressUnit, IsMDtoolUsesImperialUnits, PassLengthUnit)
                    Dim oEndColor As VESTNetColor980.CNetColor = New VESTNetColor980.CNetColor
                    ' With a rated pressure and at least one net, the first net's pressure is
                    ' compared when it is non-zero, otherwise the second's. Answering No stops the
                    ' insertion while the dialog stays open.
                    If (ConnCav1Net1.Trim <> "" Or ConnCav2Net1.Trim <> "") And ConstructionCavity.MaxPressure.Trim <> "" Then
                        Dim Connector_1_NetPressure As Double
                        Dim Connector_2_NetPressure As Double
                        Dim ConnCav1Net1PressureString As String
                        Dim ConnCav2Net1PressureString As String
                        If ConnCav1Net1.Trim <> "" Then
                            oEndColor.GetNetMaxPressure(swApp, ConnCav1Net1, ConnCav1Net1PressureString, swDoc)
                            Connector_1_NetPressure = ConvertPressureToCurrentUnit(swApp, ConnCav1Net1PressureString, PartPressUnit, IsMDtoolUsesImperialUnits, PassLengthUnit)
                        End If
                        If ConnCav2Net1.Trim <> "" Then
                            oEndColor.GetNetMaxPressure(swApp, ConnCav2Net1, ConnCav2Net1PressureString, swDoc)
                            Connector_2_NetPressure = ConvertPressureToCurrentUnit(swApp, ConnCav2Net1PressureString, PartPressUnit, IsMDtoolUsesImperialUnits, PassLengthUnit)
                        End If
                        If Connector_1_NetPressure = 0 Then
                            If Connector_2_NetPressure > RatedPressure Then
                                If System.Windows.Forms.MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & RatedPressure & " " & PartPressUnit & ")" & _
                                                               " " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & Connector_2_NetPressure & " " & PartPressUnit & ")." & vbNewLine _
                                                               & resManager.GetString("DoYouWantToContinue"), "MDTools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.No Then
                                    Exit Sub
                                End If
                            End If
                        Else
                            If Connector_1_NetPressure > RatedPressure Then
                                If System.Windows.Forms.MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & RatedPressure & " " & PartPressUnit & ")" & _
                                                               " " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & Connector_1_NetPressure & " " & PartPressUnit & ")." & vbNewLine _
                                                               & resManager.GetString("DoYouWantToContinue"), "MDTools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.No Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    ElseIf ConnCav1Net1.Trim <> "" Then
                        Dim Connector_1_NetPressure As Double
                        Dim Connector_1_NetPressureString As String
                        oEndColor.GetNetMaxPressure(swApp, ConnCav1Net1, Connector_1_NetPressureString, swDoc)
                        Connector_1_NetPressure = EvaluateToDouble(Connector_1_NetPressureString)
                        If Connector_1_NetPressure <> 0 Then
                            If Connector_1_NetPressure > RatedPressure Then
                                If System.Windows.Forms.MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & RatedPressure & " " & PartPressUnit & ")" & _
                                                                  " " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & Connector_1_NetPressure & " " & PartPressUnit & ")." & vbNewLine _
                                                                  & resManager.GetString("DoYouWantToContinue"), "MDTools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.No Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    ElseIf ConnCav2Net1.Trim <> "" Then
                        Dim Connector_2_NetPressure As Double
                        Dim Connector_2_NetPressureString As String
                        oEndColor.GetNetMaxPressure(swApp, ConnCav2Net1, Connector_2_NetPressureString, swDoc)
                        Connector_2_NetPressure = EvaluateToDouble(Connector_2_NetPressureString)
                        If Connector_2_NetPressure <> 0 Then
                            If Connector_2_NetPressure > RatedPressure Then
                                If System.Windows.Forms.MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & RatedPressure & " " & PartPressUnit & ")" & _
                                                                    " " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & Connector_2_NetPressure & " " & PartPressUnit & ")." & vbNewLine _
                                                                    & resManager.GetString("DoYouWantToContinue"), "MDTools", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.No Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    oEndColor = Nothing
                Catch ex As Exception
                End Try
            End If

            ' The dialog is hidden, not closed, so that oSpecifyCavityLocation_FormClosed can
            ' bring it back for multiple insertions.
            Me.Visible = False
            If Not oSpecifyCavityLocation Is Nothing Then
                oSpecifyCavityLocation = Nothing
            End If
            frmSpecifyLocation.SetResourceManager(resManager)
            oSpecifyCavityLocation = New frmSpecifyLocation(swApp, swDoc, lUnit, ConstructionCavity, DummyCavities, Nothing, Nothing, Nothing)
            Try

                swDoc.ClearSelection2(True)
            Catch ex As Exception

            End Try
            ' Starts face selection for placement, shows the location form and passes it the
            ' connecting ports, drill diameter and optimisation flag. Unselected ports count as
            ' port 1.
            oSpecifyCavityLocation.SelectFaceForXDrill("Insert Cavity")
            oSpecifyCavityLocation.showForm(Nothing)
            oSpecifyCavityLocation.UpdateFormForXDrill(ConnCavity1, ConnCavity2, CInt(IIf(cmbPort1.SelectedItem Is Nothing, 1, cmbPort1.SelectedItem)),
                                                       CInt(IIf(cmbPort2.SelectedItem Is Nothing, 1, cmbPort2.SelectedItem)), evaluateCircleDia(txtDrillDia.Text),
                                                       chkEEDiaOpt.Checked)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' In multiple-insert mode the dialog comes back. If the ID now exists, so a cavity was placed,
    ''' a new ID is proposed and the connections are cleared, with slot 1 re-armed only if a first
    ''' cavity had been set. Otherwise the dialog closes.
    ''' </summary>
    Private Sub oSpecifyCavityLocation_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles oSpecifyCavityLocation.FormClosed
        Try
            If chkInsertMultiple.Checked = True Then
                If CheckDuplicateCompID(swApp, txtPlugID.Text) Then
                    txtPlugID.Text = NewPlugID()
                    If Not ConnCavity1 Is Nothing Then
                        chkConnectingCavity1.Checked = True
                    End If
                    ConnCavity1 = Nothing
                    ConnCavity2 = Nothing
                    cmbPort1.Items.Clear()
                    cmbPort2.Items.Clear()
                    txtFlow1.Text = ""
                    txtFlow2.Text = ""
                End If
                Me.Visible = True
            Else
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sizing depends on the mode, so it is run again, but only once a first cavity and port exist.
    ''' </summary>
    Private Sub chkEE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEEDiaOpt.CheckedChanged
        If ConnCavity1 Is Nothing Or cmbPort1.SelectedItem Is Nothing Then
            Exit Sub
        End If
        UpdatePlugCavity()
    End Sub

    ''' <summary>
    ''' Shows the chosen cavity's circle-12 diameter, or its circle-0 diameter when circle 12
    ''' evaluates to 0. UpdatePlugCavity overwrites this value right after it selects a cavity.
    ''' </summary>
    Private Sub cmbCavity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCavity.SelectedIndexChanged
        Try
            If Not cmbCavity.SelectedItem Is Nothing Then
                Dim oListCavity As ListCavity = cmbCavity.SelectedItem
                If evaluateCircleDia(oListCavity.vmCavity.Circle12Dia) = 0 Then
                    txtDrillDia.Text = oListCavity.vmCavity.Circle0Dia
                Else
                    txtDrillDia.Text = oListCavity.vmCavity.Circle12Dia
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the key code stored by From_KeyDown, because KeyPressEventArgs carries only the
    ''' character. Enter continues, Escape cancels, and Tab moves focus backwards when Shift is
    ''' held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            btnContinue.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            btnCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    Private WithEvents oSettingsForm As VESTMDToolsSettings980.MDTools900Settings
    ''' <summary>
    ''' Runs after the options are edited. It reloads units, options and the library, then refills
    ''' cmbCavity from the merged lists only. The Finally block shows the dialog with a fresh ID if
    ''' any cavity is listed and closes it otherwise, which also covers an early Exit Sub.
    ''' </summary>
    Private Sub oSettingsForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles oSettingsForm.FormClosed
        Try
            cmbCavity.Items.Clear()

            oLVar = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, swDoc)
            lUnit = oLVar.getMDToolsUnitOfMeasurement(swApp, swDoc, True)
            objEEOpt = oLVar.GetEnergyEfficiencyOptionsFromPart(swApp, swDoc)
            EEUnitImp = objEEOpt.ImperialUnit

            If Not oCavityLibrary Is Nothing Then
                oCavityLibrary.CloseConn()
                oCavityLibrary = Nothing
            End If

            Try
                oCavityLibrary = New VESTDatabaseutility980.CavityLibrary(oLVar.LibraryPath, IIf(lUnit = swLengthUnit_e.swMM, "MM", "INCH"))
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            End Try

            If oCavityLibrary Is Nothing Then
                MsgBox(resManager.GetString("InvalidLibraryPath"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End If

            Dim flgMissingCavity As Boolean = False
            If Not oCavityLibrary Is Nothing Then
                If lUnit = swLengthUnit_e.swMM Then
                    For pInt As Integer = LBound(objEEOpt.XDrillCavityMM) To UBound(objEEOpt.XDrillCavityMM)
                        If oCavityLibrary.IsCavityExists(objEEOpt.XDrillCavityMM(pInt).LibraryName, objEEOpt.XDrillCavityMM(pInt).CavityName) Then
                            Dim lstCav As ListCavity = New ListCavity
                            lstCav.vmCavity = oCavityLibrary.GetSelectedCavity(objEEOpt.XDrillCavityMM(pInt).LibraryName, objEEOpt.XDrillCavityMM(pInt).CavityName, lstCav.ChildCavities)
                            lstCav.vmCavity.LibraryName = objEEOpt.XDrillCavityMM(pInt).LibraryName
                            cmbCavity.Items.Add(lstCav)
                            lstCav = Nothing
                        Else
                            flgMissingCavity = True
                        End If
                    Next
                Else
                    For pInt As Integer = LBound(objEEOpt.XDrillCavity) To UBound(objEEOpt.XDrillCavity)
                        If oCavityLibrary.IsCavityExists(objEEOpt.XDrillCavity(pInt).LibraryName, objEEOpt.XDrillCavity(pInt).CavityName) Then
                            Dim lstCav As ListCavity = New ListCavity
                            lstCav.vmCavity = oCavityLibrary.GetSelectedCavity(objEEOpt.XDrillCavity(pInt).LibraryName, objEEOpt.XDrillCavity(pInt).CavityName, lstCav.ChildCavities)
                            lstCav.vmCavity.LibraryName = objEEOpt.XDrillCavity(pInt).LibraryName
                            cmbCavity.Items.Add(lstCav)
                            lstCav = Nothing
                        Else
                            flgMissingCavity = True
                        End If
                    Next
                End If
            End If

            If flgMissingCavity Then
            End If
        Catch ex As Exception

        Finally
            oSettingsForm = Nothing
            If cmbCavity.Items.Count > 0 Then
                txtPlugID.Text = NewPlugID()
                Me.Show()
            Else
                Me.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A non-numeric flow, such as the localized NotDefined text, is shown in red.
    ''' </summary>
    Private Sub txtFlow1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFlow1.TextChanged
        If IsNumeric(txtFlow1.Text) Then
            txtFlow1.ForeColor = SystemColors.WindowText
        Else
            txtFlow1.ForeColor = Color.Red
        End If

    End Sub

    Private Sub txtFlow2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFlow2.TextChanged
        If IsNumeric(txtFlow2.Text) Then
            txtFlow2.ForeColor = SystemColors.WindowText
        Else
            txtFlow2.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' The NotDefined text, compared without regard to case, is shown in red.
    ''' </summary>
    Private Sub txtType1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtType1.TextChanged
        If txtType1.Text.ToLowerInvariant = resManager.GetString("NotDefined").ToLowerInvariant Then
            txtType1.ForeColor = Color.Red
        Else
            txtType1.ForeColor = SystemColors.WindowText
        End If
    End Sub

    Private Sub txtType2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtType2.TextChanged
        If txtType2.Text.ToLowerInvariant = resManager.GetString("NotDefined").ToLowerInvariant Then
            txtType2.ForeColor = Color.Red
        Else
            txtType2.ForeColor = SystemColors.WindowText
        End If
    End Sub


    ''' <summary>
    ''' Must be called before GetInstance, because the constructor and the shared sizing functions
    ''' use resManager, and closing the dialog clears it.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Turns a decimal, fraction or mixed-number string into a number. Examples: "2.5" gives 2.5,
    ''' "3/8" gives 0.375, and "1-1/2" splits on the dash to 1 plus 1/2, giving 1.5. An empty or
    ''' unparseable string gives 0, because the failed split or conversion is caught.
    ''' </summary>
    Public Function EvaluateToDouble(ByVal CDia As String) As Double
        Dim Num, Denom As String
        Dim Intgr As String

        Select Case CDia
            Case ""
                EvaluateToDouble = 0
            Case Else
                If IsNumeric(CDia) Then
                    EvaluateToDouble = CDbl(CDia)
                Else
                    If Not IsNumeric(CDia) Then
                        Try
                            ' Exactly one dash means a whole part and a fraction; any other count
                            ' is read as a plain fraction, so text with no slash fails on
                            ' SplitDia(1) and falls into the Catch.
                            Dim SplitDia() As String = Split(CDia, "-")
                            If UBound(SplitDia) = 1 Then
                                Intgr = SplitDia(0)
                                SplitDia = Split(SplitDia(1), "/")
                                Num = SplitDia(0)
                                Denom = SplitDia(1)
                                EvaluateToDouble = CDbl(Intgr) + (CDbl(Num) / CDbl(Denom))
                            Else
                                SplitDia = Split(CDia, "/")
                                Num = SplitDia(0)
                                Denom = SplitDia(1)
                                EvaluateToDouble = CDbl(Num) / CDbl(Denom)
                            End If
                        Catch ex As Exception
                            EvaluateToDouble = 0
                            Exit Function
                        End Try
                    End If
                End If
        End Select

    End Function

    ''' <summary>
    ''' CommonFunctions.IntFeild_onkeyPress decides which characters the ID box refuses; a True
    ''' result discards the key.
    ''' </summary>
    Private Sub txtPlugID_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlugID.KeyPress
        Dim whichKey As Char = e.KeyChar
        If CommonFunctions.IntFeild_onkeyPress(whichKey, txtPlugID) Then
            e.Handled = True
        End If
    End Sub


End Class
