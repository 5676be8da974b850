Option Strict Off
Option Explicit On
Imports VestLocalization
Imports SolidWorks.Interop
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTManifold980

''' <summary>
''' Insert Orifice Plug on a picked cavity (frmSelectCavity, InsertOrificePlugonCavity). The cavity
''' is MOrificePlug.selectedCavityData; the plug is chosen from the cavity library and handed to
''' CavityByRevolution.InsertOrificePlugOnCavity, which reads optMergeCavities and txtComponentID.
''' Written for this build from its callers, like FInsertOffsetHole.
''' </summary>
Public Class FInsertOrificePlugOnCavity
    Inherits System.Windows.Forms.Form

    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e

    Private swApp As SldWorks
    Private model As ModelDoc2
    Private cavityLibrary As VESTDatabaseutility980.CavityLibrary
    Private orificePlugCavity As VESTManifold980.Cavity
    Private layoutVariable As VESTReadCavityData980.Extensions.classes.LayoutVariables

    Private Shared myInstance As FInsertOrificePlugOnCavity
    Private libName As String

    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' The layoutVariable built here is read by Load for both the library path and the document's
    ''' active library name, so the swApp and model arguments must belong to the part the dialog
    ''' edits.
    ''' </summary>
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        MyBase.New()

        InitializeComponent()

        ' resManager is Shared and is assigned through SetResourceManager before construction.
        FInsertOrificePlugOnCavity.resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        FInsertOrificePlugOnCavity.resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        swApp = value
        model = oDocument
        LengthUnit = nLengthUnit
        layoutVariable = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, model)
    End Sub

    ''' <summary>
    ''' Only one dialog at a time. While one exists this returns Nothing. myInstance is cleared in
    ''' FormClosed.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As FInsertOrificePlugOnCavity
        ' The shared resManager is passed back to itself here, so it must already hold a manager
        ' set through SetResourceManager; FormClosed clears it, so that call is needed before each
        ' new dialog.
        If myInstance Is Nothing = True Then
            SetResourceManager(resManager)

            myInstance = New FInsertOrificePlugOnCavity(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Public Sub ShowForm()
        ' Shown modeless, with the SolidWorks main window as owner.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    Private Sub FInsertOrificePlugOnCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        Try
            Try
                ' A failed placement is ignored and the dialog keeps its default position.
                CommonFunctions.SetDialogPosition(Me, swApp, True, False)
            Catch ex As Exception
            End Try

            Dim sLengthUnit As String = ""
            Dim libPath As String
            Dim outLibraryList() As String

            ' Any unit other than swMM opens the library in Inch, and the same LengthUnit is later
            ' handed to CavityByRevolution.
            If LengthUnit = swconst.swLengthUnit_e.swMM Then
                sLengthUnit = "MM"
            Else
                sLengthUnit = "Inch"
            End If

            Try
                ' On either early exit below, cavityLibrary stays Nothing and both lists stay
                ' empty, so OK can only report that no cavity is selected.
                libPath = mdlInsertCavity.UnqualifyPath(layoutVariable.LibraryPath)
                If libPath = "" Then
                    MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If

                cavityLibrary = New VESTDatabaseutility980.CavityLibrary(libPath, sLengthUnit)
            Catch ex As Exception
                MsgBox(resManager.GetString("InvalidLibraryPath") & vbNewLine & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try

            ' The library names come back through the ByRef array; Nothing leaves the library list
            ' empty and nothing gets selected below.
            cavityLibrary.PopulateLibraryName(outLibraryList)
            If outLibraryList Is Nothing = False Then
                For i As Integer = 0 To UBound(outLibraryList)
                    lstLibraryName.Items.Add(outLibraryList(i))
                Next
            End If

            ' The document's active library is selected, else the first entry. Setting the
            ' selection fills the cavity list.
            libName = layoutVariable.GetActiveLibraryName(swApp, model)
            ' A saved library name not found in the list is left to SetActiveLibrary; an empty
            ' name falls back to the first entry.
            If libName <> "" Then
                EnumAndConst.SetActiveLibrary(lstLibraryName, libName)
            ElseIf lstLibraryName.Items.Count > 0 Then
                lstLibraryName.SetSelected(0, True)
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged
        Try
            Dim outCavityList() As String

            ' The cavity list is cleared first so switching libraries never mixes entries. A
            ' missing library, no selection or a Nothing array throws inside the Try and leaves
            ' the list empty.
            lstCavityName.Items.Clear()

            cavityLibrary.PopulateCavityList(lstLibraryName.SelectedItem.ToString, outCavityList)

            Dim m As Integer

            For m = LBound(outCavityList) To UBound(outCavityList)
                lstCavityName.Items.Add(outCavityList(m))
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged
        Dim selectedCavities() As Cavity

        ' The cavity is looked up again on every selection change, so orificePlugCavity always
        ' reflects the latest pick or Nothing.
        orificePlugCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString, CStr(lstCavityName.SelectedItem), selectedCavities)

        If Not orificePlugCavity Is Nothing Then
            ' A footprint is rejected and the field cleared, so OK refuses to insert until a
            ' non-footprint cavity is picked.
            If orificePlugCavity.IsFootPrint = True Then
                MsgBox(resManager.GetString("CannotInsertAFootprintAsOrificePlug"), MsgBoxStyle.Information, "MDTools")
                orificePlugCavity = Nothing
            End If
        Else
            MsgBox(resManager.GetString("CavityDataDoestExist"), MsgBoxStyle.Critical, "MDTools")
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The ID and the library choice are checked here; the document, ID, cavity type, diameter
    ''' and merge checks are InsertOrificePlugOnCavity's. When it returns False the dialog stays
    ''' open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            If Trim(txtComponentID.Text) = "" Then
                MsgBox(resManager.GetString("PleaseEnterTheCavityId"), MsgBoxStyle.Information, "MDTools")
                txtComponentID.Focus()
                Exit Sub
            End If

            ' The Nothing test also covers a picked footprint, since
            ' lstCavityName_SelectedIndexChanged clears the field but leaves the list selection in
            ' place.
            If lstCavityName.SelectedItems.Count < 1 Or lstLibraryName.SelectedItems.Count < 1 Or orificePlugCavity Is Nothing Then
                MsgBox(resManager.GetString("NoCavitySelected") & " " & resManager.GetString("PleaseSelectACavityToInsert"), MsgBoxStyle.Information, "MDTools")
                Exit Sub
            End If

            ' The form itself is passed so the insertion can read its controls; on False it has
            ' already reported the problem and the dialog stays open for another attempt.
            Dim cavityRevolution As New CavityByRevolution(swApp, model, LengthUnit)
            If cavityRevolution.InsertOrificePlugOnCavity(Me, orificePlugCavity, 0, 0) = True Then
                ' The part is marked as changed only after a successful insert, before the browser
                ' refresh and close.
                VESTReadCavityData980.DrawingAnnotations.StoreChangeIdentifier(swApp, model, VESTReadCavityData980.DrawingAnnotations.eChangeInPart.eCIP_ComponentDelta, False, False, False, False, False, False, False, False)

                Try
                    ' The add-in is reached late-bound, which Option Strict Off allows; a missing
                    ' add-in or method is ignored so the dialog still closes.
                    Dim addInObj As Object = swApp.GetAddInObject("VESTMDTools980.SwAddin")
                    addInObj.ActivateBrowser()
                Catch ex As Exception
                End Try
                Me.Close()
            End If
        Catch
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Cleanup order: the library connection closes, SolidWorks is brought forward, and the shared
    ''' MOrificePlug selection is cleared so a later command cannot reuse the cavity picked for this
    ''' one. The Catch still clears myInstance, so a failing cleanup does not block GetInstance from
    ''' opening a new dialog.
    ''' </summary>
    Private Sub FInsertOrificePlugOnCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Try
                cavityLibrary.CloseConn()
                cavityLibrary = Nothing
            Catch ex As Exception
            End Try
            CommonFunctions.SetForegroundWindow(swApp.Frame.GetHwnd)
            layoutVariable = Nothing

            MOrificePlug.selectedCavityData = Nothing
            MOrificePlug.selectedFeature = Nothing

            swApp = Nothing
            model = Nothing

            myInstance = Nothing
            ' After this, SetResourceManager must run again before the next GetInstance.
            resManager = Nothing
        Catch ex As Exception
            myInstance = Nothing
        End Try
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        FInsertOrificePlugOnCavity.resManager = oResourceManager
    End Sub
End Class
