' Shows a modeless SolidWorks dialog that places two or four library bolt-hole cavities near the
' corners of a planar face of the open part. The user picks a library and cavity, a hole count and
' an edge distance, then picks a face through the part's selection event. That face is stored in
' SelectedFace, CalculateHolePositions turns it into corner points in HolePositions, and
' UpdatePreView draws temporary graphics at each point, asking UpdateDepth for through-hole
' depths. OK validates everything, creates one hole per point with CavityByRevolution, restores
' the library depths, saves the choices to My.Settings and closes the form. GetInstance hands out
' a new form only while the shared instance is empty, and FormClosed clears it again.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VESTManifold980
Imports VESTDatabaseutility980
Imports System.Math
Imports System.Windows.Forms.Integration
Imports VestLocalization
Imports VESTCavityStructure980
Imports VESTCavityGraphics980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes

Public Class frmInsetMHnew
    ''' <summary>
    ''' Length unit passed by the caller; it picks the metric or inch library, the unit label, and
    ''' the direction of every unit conversion.
    ''' </summary>
    Dim oLengthUnit As swLengthUnit_e
    Dim oSWApp As SolidWorks.Interop.sldworks.SldWorks
    ''' <summary>
    ''' Declared WithEvents so oPartDoc_NewSelectionNotify receives the face the user picks in the
    ''' graphics area.
    ''' </summary>
    Private WithEvents oPartDoc As SolidWorks.Interop.sldworks.PartDoc
    Dim oCavityLibrary As CavityLibrary
    ''' <summary>
    ''' Cavity being inserted. When the caller sets it before the form loads, Load runs in edit
    ''' mode: it shows this cavity and locks both combo boxes.
    ''' </summary>
    Public oMHoleCavity As Cavity
    ''' <summary>
    ''' Hole count, 2 or 4. Edit mode reads it from the caller; otherwise Load sets it from the
    ''' saved settings.
    ''' </summary>
    Public NumberofMH As Integer
    ''' <summary>
    ''' Single open instance handed out by GetInstance and cleared in FormClosed.
    ''' </summary>
    Private Shared myInstance As frmInsetMHnew
    ''' <summary>
    ''' Planar face chosen for the holes. While it is Nothing, CalculateHolePositions and
    ''' UpdatePreView do nothing.
    ''' </summary>
    Dim SelectedFace As SolidWorks.Interop.sldworks.Face2
    ''' <summary>
    ''' Hole centres in model space, in internal units: four corners, or a diagonal pair when two
    ''' holes are chosen.
    ''' </summary>
    Dim HolePositions() As MathPoint
    Dim swSelMgr As SelectionMgr
    Dim swMathUtil As MathUtility
    ''' <summary>
    ''' True only while Load fills the combos for an existing cavity, so
    ''' cmbCavity_SelectedIndexChanged does not replace that cavity with a fresh library copy.
    ''' </summary>
    Dim IsCavityPopulated As Boolean = False
    ''' <summary>
    ''' Bit flags for the block's mounting face: 1 top, 2 front, 4 bottom, 8 left, 16 right, 32
    ''' back. 63 is the sum of all six and is used when no single face is known.
    ''' </summary>
    Public BlockMountingFaceIndex As Integer = 63
    ''' <summary>
    ''' When True in edit mode, Load rereads the cavity definition from the library by name and
    ''' keeps only the face preference.
    ''' </summary>
    Friend PopulateDataFromLibrary As Boolean
    ''' <summary>
    ''' While True, choosing a cavity writes a default edge distance into txtDist. The first
    ''' keystroke in txtDist, or edit mode, switches this off so a typed or existing value is kept.
    ''' </summary>
    Private UpdateDist As Boolean = True
    ''' <summary>
    ''' Shared resource manager. The constructor uses it straight away, so SetResourceManager must
    ''' be called first. FormClosed sets it to Nothing, so it has to be set again before the next
    ''' instance.
    ''' </summary>
    Private Shared resMgr As ResManager

    ''' <summary>
    ''' InitializeComponent must run before the resource manager can relabel the controls. The
    ''' selection manager, math utility and graphics helper created here are then reused by the
    ''' selection, position and preview code.
    ''' </summary>
    Public Sub New(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        InitializeComponent()
        resMgr.UpdateFromResourceFile(Me.Controls, Me.Text)
        resMgr.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        oSWApp = Value
        oPartDoc = oDocument
        oLengthUnit = nLengthUnit
        oLVariable = New LayoutVariables(oSWApp, oPartDoc)
        swSelMgr = oPartDoc.SelectionManager
        oUtility = New VESTReadCavityData980.Extensions.classes.Utility()
        swMathUtil = oSWApp.GetMathUtility()
        oGraphics = New VESTCavityGraphics980.CreateGraphics(oSWApp, oPartDoc, oLengthUnit)
    End Sub

    ''' <summary>
    ''' Returns Nothing when a form is already open, so callers must check the result before showing
    ''' it.
    ''' </summary>
    Public Shared Function GetInstance(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmInsetMHnew
        If myInstance Is Nothing Then
            myInstance = New frmInsetMHnew(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Shows the form modeless, with the SolidWorks main frame (wrapped from its window handle) as
    ''' owner, so the user can still pick faces in the model.
    ''' </summary>
    Public Sub DisplayForm()
        Show(New SolidWorksWindow(CInt(oSWApp.Frame().GetHWnd())))
    End Sub

    ''' <summary>
    ''' The flip button only matters for the two-hole diagonal layout. Checking two holes
    ''' recalculates the positions (showing messages on failure) and refreshes the preview.
    ''' </summary>
    Private Sub rdMHcount2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdMHcount2.CheckedChanged
        btnFlipMH.Enabled = rdMHcount2.Checked
        If rdMHcount2.Checked Then
            If CalculateHolePositions(btnFlipMH.Tag, True) = False Then Exit Sub
            UpdatePreView()
        End If
    End Sub

    ''' <summary>
    ''' Closes the library connection, removes the preview graphics and drops the SolidWorks
    ''' references. Every exception is swallowed, so the Finally block still runs.
    ''' </summary>
    Private Sub frmInsetMHnew_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Not (oCavityLibrary Is Nothing) Then
                oCavityLibrary.CloseConn()
                oCavityLibrary = Nothing
            End If
            oSWApp = Nothing
            oPartDoc = Nothing
            oLVariable = Nothing
            swSelMgr = Nothing
            oUtility = Nothing
            swMathUtil = Nothing
            If Not (oGraphics Is Nothing) Then
                oGraphics.CleanUP()
            End If
            oGraphics = Nothing
            oCavityStruct = Nothing
            oMHoleCavity = Nothing
            SelectedFace = Nothing
            resMgr = Nothing
        Catch ex As Exception

        Finally
            ' Disposing and clearing the shared instance here is what lets GetInstance create a
            ' new form later.
            myInstance.Dispose()
            myInstance = Nothing
            Dispose()
            GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' Sets up units, opens the cavity library and fills the library list. It then either restores
    ''' an existing cavity (edit mode) or restores the last choices from My.Settings (new insert).
    ''' </summary>
    Private Sub frmInsetMHnew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            CommonFunctions.SetDialogPosition(Me, Me.oSWApp, True, False)
            Me.txtComponentID.Text = My.Settings.MHcompID
            Dim UnitsString As String = String.Empty
            Dim MLibrary As String = String.Empty
            If oLengthUnit = swLengthUnit_e.swMM Then
                UnitsString = "MM"
                lblUnit.Text = resMgr.GetString("MM")
                MLibrary = "Bolt Holes (Metric)"
            Else
                UnitsString = "Inch"
                lblUnit.Text = resMgr.GetString("in1")
                MLibrary = "Bolt Holes (UNC)"
            End If

            Try
                ' If the library cannot be opened, a message is shown and the rest of Load is
                ' skipped, leaving oCavityLibrary as Nothing.
                Dim sQualifiedPath As String = mdlInsertCavity.UnqualifyPath(oLVariable.LibraryPath)
                oCavityLibrary = New CavityLibrary(sQualifiedPath, UnitsString)
            Catch ex As Exception
                MsgBox(resMgr.GetString("InvalidLibraryPath") & vbCrLf & resMgr.GetString("PleaseSpecifyTheCorrectLibraryPath") & vbCrLf & ex.Message, MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try

            ' Fill combobox with Libraries
            Dim sLibArray() As String
            ' Only libraries of type "BH" are listed.
            sLibArray = oCavityLibrary.GetLibraries(False, 0, False, "BH")
            If Not sLibArray Is Nothing Then
                cmbLibrary.Items.AddRange(sLibArray)
            End If
            sLibArray = Nothing

            ' Edit mode. Setting cmbLibrary.SelectedItem raises cmbLibrary_SelectedIndexChanged,
            ' which fills the cavity list. IsCavityPopulated keeps the cavity handler from
            ' reloading data, and UpdateDist keeps the default distance from overwriting txtDist.
            If Not oMHoleCavity Is Nothing Then
                UpdateDist = False
                IsCavityPopulated = True
                cmbLibrary.SelectedItem = oMHoleCavity.LibraryName
                cmbCavity.SelectedItem = oMHoleCavity.CavityName
                If NumberofMH = 2 Then
                    rdMHcount2.Checked = True
                Else
                    rdMHcount4.Checked = True
                End If
                ' Turning on face selection installs the selection filters, so the user must pick
                ' the face again before positions can be calculated.
                chkSlectface.Checked = True
                BlockMountingFaceIndex = oMHoleCavity.FacePreference
                If PopulateDataFromLibrary Then
                    oMHoleCavity = oCavityLibrary.GetSelectedCavity(oMHoleCavity.LibraryName, oMHoleCavity.CavityName, Nothing)
                    oMHoleCavity.FacePreference = BlockMountingFaceIndex
                End If
                ' Copies the cavity into the shared structure that UpdateDepth edits and the
                ' preview draws.
                CopyVESTCavityInStructure(oMHoleCavity, oCavityStruct, False)
                IsCavityPopulated = False
                ' The combos are locked, so resetting IsCavityPopulated just above has no later
                ' effect on them.
                cmbLibrary.Enabled = False
                cmbCavity.Enabled = False
            Else
                ' Set previously selected library fromsettings file
                If My.Settings.MHLastLibrary = "" Then
                    cmbLibrary.SelectedItem = MLibrary
                Else
                    Try
                        cmbLibrary.SelectedItem = My.Settings.MHLastLibrary
                        If cmbLibrary.SelectedIndex = -1 Then cmbLibrary.SelectedItem = MLibrary
                        cmbCavity.SelectedItem = My.Settings.MHLastCavity
                    Catch ex As Exception
                        cmbLibrary.SelectedItem = MLibrary
                    End Try
                End If

                ' Any saved count other than 2 is treated as four holes.
                If My.Settings.NumberofMH = 2 Then
                    rdMHcount2.Checked = True
                    NumberofMH = 2
                Else
                    rdMHcount4.Checked = True
                    NumberofMH = 4
                End If

                ' chkThrough is enabled only for unthreaded cavities, which the cavity handler
                ' decided when the library selection above filled the list. A saved through state
                ' is applied only then.
                If chkThrough.Enabled Then chkThrough.Checked = My.Settings.IsMHThrough

                Dim oFeature As SolidWorks.Interop.sldworks.Feature
                ' Reads the block's MountingFace attribute and maps its name, case-insensitively
                ' and trimmed, to the face bit. A missing feature or an unknown name gives 63.
                oFeature = oPartDoc.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET")
                If oFeature Is Nothing Then
                    BlockMountingFaceIndex = 63
                Else
                    Dim CopyMoveInsert As SolidWorks.Interop.sldworks.Attribute = oFeature.GetSpecificFeature2
                    oFeature = Nothing
                    Dim Attributeparameter As SolidWorks.Interop.sldworks.Parameter
                    Attributeparameter = CopyMoveInsert.GetParameter("MountingFace")
                    Select Case Trim(UCaseN(Attributeparameter.GetStringValue()))
                        Case UCaseN("TOP")
                            BlockMountingFaceIndex = 1
                        Case UCaseN("Front")
                            BlockMountingFaceIndex = 2
                        Case UCaseN("Bottom")
                            BlockMountingFaceIndex = 4
                        Case UCaseN("Left")
                            BlockMountingFaceIndex = 8
                        Case UCaseN("Right")
                            BlockMountingFaceIndex = 16
                        Case UCaseN("Back")
                            BlockMountingFaceIndex = 32
                        Case Else
                            BlockMountingFaceIndex = 63
                    End Select
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the bolt-hole cavities of the chosen library and selects the last used cavity, or
    ''' the first one. Selecting a cavity raises cmbCavity_SelectedIndexChanged.
    ''' </summary>
    Private Sub cmbLibrary_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLibrary.SelectedIndexChanged
        Try
            cmbCavity.Items.Clear()
            Dim sCavityArray() As String
            sCavityArray = oCavityLibrary.GetCavitiesInALibrary(cmbLibrary.SelectedItem.ToString(), False, 0, False, "BH")
            If Not sCavityArray Is Nothing Then
                cmbCavity.Items.AddRange(sCavityArray)
            End If

            Try
                If cmbCavity.Items.Count > 0 Then
                    If My.Settings.MHLastCavity = "" Then
                        cmbCavity.SelectedItem = cmbCavity.Items(0)
                    Else
                        cmbCavity.SelectedItem = My.Settings.MHLastCavity
                        ' After Clear, a saved name that is not in this library leaves nothing
                        ' selected and Text empty, so the first cavity is used instead.
                        If cmbCavity.Text = "" Then
                            cmbCavity.SelectedItem = cmbCavity.Items(0)
                        End If
                    End If
                    ' Widens the drop-down to fit the longest name at roughly 5.38 pixels per
                    ' character, never below 126. A 30-character name gives 161.4, stored as 161.
                    Dim iMaxLen As Short = 126
                    For Each ob As Object In cmbCavity.Items
                        If ob.ToString() <> "" Then
                            If ob.ToString().Length * 5.38 > iMaxLen Then
                                iMaxLen = ob.ToString().Length * 5.38
                            End If
                        End If
                    Next
                    cmbCavity.DropDownWidth = Abs(iMaxLen)
                End If
            Catch ex As Exception

            End Try
            sCavityArray = Nothing
        Catch ex As Exception

        End Try

        Try
            ' The tooltip shows the full library name. The Try covers an empty selection.
            ToolTip1.SetToolTip(cmbLibrary, cmbLibrary.SelectedItem.ToString())
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Checked means the form is waiting for a face pick. SelectedFace is cleared and cavity
    ''' selection filters are set; unchecking resets the filters.
    ''' </summary>
    Private Sub chkSlectface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSlectface.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSlectface)

        If chkSlectface.Checked Then
            SelectedFace = Nothing
            SetCavitySelectionFilters(oSWApp)

        Else
            ' Removes the filter not required after face is selected
            ' In this selection filter for face to be selected for Moving mounting hole is always on
            ResetSelectionFilters(oSWApp)
        End If
    End Sub
    ''' <summary>
    ''' Handles a new selection only while face selection is on. It reads the last selected object
    ''' (indices start at 1, so the count is the last index). Non-planar faces and non-face
    ''' selections are rejected by clearing SelectedFace.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        Try

            If chkSlectface.Checked = True Then
                If swSelMgr Is Nothing Then Exit Function
                If swSelMgr.GetSelectedObjectCount() > 0 Then
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        SelectedFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        Dim oSurface As Surface = SelectedFace.GetSurface
                        If oSurface.IsPlane = False Then
                            SelectedFace = Nothing
                        Else
                            Dim iMFaceIndex As Integer
                            ' A through hole comes out on the opposite face, so the expected face
                            ' bit is swapped to its opposite: top 1 and bottom 4, front 2 and back
                            ' 32, left 8 and right 16. For example, a top-mounted block with
                            ' Through checked expects the bottom face. 63 is passed through
                            ' unchanged.
                            If BlockMountingFaceIndex = 63 Then
                                iMFaceIndex = BlockMountingFaceIndex
                            Else
                                If Not chkThrough.Checked Then
                                    iMFaceIndex = BlockMountingFaceIndex
                                Else
                                    If BlockMountingFaceIndex = 1 Then
                                        iMFaceIndex = 4
                                    ElseIf BlockMountingFaceIndex = 2 Then
                                        iMFaceIndex = 32
                                    ElseIf BlockMountingFaceIndex = 4 Then
                                        iMFaceIndex = 1
                                    ElseIf BlockMountingFaceIndex = 8 Then
                                        iMFaceIndex = 16
                                    ElseIf BlockMountingFaceIndex = 16 Then
                                        iMFaceIndex = 8
                                    ElseIf BlockMountingFaceIndex = 32 Then
                                        iMFaceIndex = 2
                                    End If
                                End If

                            End If

                            ' A face that is not the expected mounting face is only a warning.
                            ' Answering No drops the face and clears the selection so the user can
                            ' pick again.
                            If CommonFunctions.IsOnPreferredFace(SelectedFace, iMFaceIndex) = False Then
                                Dim strMsg As String = resMgr.GetString("Selectedfaceisnotthemountingface")
                                strMsg = strMsg & vbCrLf & vbCrLf & resMgr.GetString("DoYouWantToContinue")
                                If MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "MDTools") <> MsgBoxResult.Yes Then
                                    SelectedFace = Nothing
                                    oPartDoc.ClearSelection2(True)
                                    Exit Function
                                End If
                            End If
                            ' Unchecking face selection restores the normal filters before the
                            ' positions are calculated and previewed. The selection is then
                            ' cleared so the picked face does not stay highlighted. The event's
                            ' return value is left at 0.
                            chkSlectface.Checked = False
                            If CalculateHolePositions(btnFlipMH.Tag, True) = False Then Exit Function

                            UpdatePreView()
                        End If
                        oSurface = Nothing
                        oPartDoc.ClearSelection2(True)
                    Else
                        SelectedFace = Nothing
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Goes into face-selection mode when no face is held. Unless Load is restoring an existing
    ''' cavity, it loads the chosen cavity, applies the block face preference, refreshes the
    ''' structure used for the preview, and sets up the distance and Through option.
    ''' </summary>
    Private Sub cmbCavity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCavity.SelectedIndexChanged

        If SelectedFace Is Nothing Then chkSlectface.Checked = True

        Try
            If IsCavityPopulated = False Then
                oMHoleCavity = Nothing
                Dim ocavitypattern() As VESTManifold980.Cavity
                oMHoleCavity = oCavityLibrary.GetSelectedCavity(cmbLibrary.SelectedItem.ToString(), cmbCavity.SelectedItem.ToString(), ocavitypattern)
                oMHoleCavity.FacePreference = BlockMountingFaceIndex
                CopyVESTCavityInStructure(oMHoleCavity, oCavityStruct, False)

                ' The default distance is the wall thickness plus half the main diameter, rounded
                ' to the document's linear precision. A wall of 5 and a diameter of 10 give 5 + 5
                ' = 10.
                If UpdateDist = True Then
                    If oLengthUnit = swLengthUnit_e.swINCHES Then
                        txtDist.Text = Math.Round(evaluateCircleDia(oLVariable.GetDefaultWallThickness("INCH")) + evaluateCircleDia(oMHoleCavity.Circle0Dia) / 2, oLVariable.GetCurrentPrecision(oSWApp, oPartDoc, PrecisionType.Linear))
                    Else
                        txtDist.Text = Math.Round(evaluateCircleDia(oLVariable.GetDefaultWallThickness("MM")) + evaluateCircleDia(oMHoleCavity.Circle0Dia) / 2, oLVariable.GetCurrentPrecision(oSWApp, oPartDoc, PrecisionType.Linear))
                    End If
                End If
                ' Threaded cavities (ThreadSize1 set) cannot be through holes, so Through is
                ' forced off and locked. Unthreaded ones default to Through and stay editable.
                ' Changing the check raises chkThrough_CheckedChanged, which redraws the preview.
                If oMHoleCavity.ThreadSize1.Trim = "" Then
                    chkThrough.Checked = True
                    chkThrough.Enabled = True
                Else
                    chkThrough.Checked = False
                    chkThrough.Enabled = False
                End If
                UpdatePreView()
            End If
        Catch ex As Exception

        End Try

        Try
            ToolTip1.SetToolTip(cmbCavity, cmbCavity.SelectedItem.ToString())
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Any typed key stops the automatic default distance from overwriting the user's value, then
    ''' the keystroke is filtered to numeric input.
    ''' </summary>
    Private Sub txtDist_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDist.KeyPress
        UpdateDist = False
        ProcessTextBoxForNumericValue(txtDist, e, False)
    End Sub
    ''' <summary>
    ''' Validates live without message boxes: non-numeric text, or a layout that fails the bounds or
    ''' overlap checks, turns the text red. A zero or negative value is left black and nothing is
    ''' recalculated.
    ''' </summary>
    Private Sub txtDist_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist.TextChanged
        If IsNumeric(txtDist.Text) = True Then
            If evaluateCircleDia(txtDist.Text) > 0 Then
                If CalculateHolePositions(btnFlipMH.Tag, False) = False Then
                    txtDist.ForeColor = Color.Red
                Else
                    txtDist.ForeColor = Color.Black
                    UpdatePreView()
                End If
            Else
                txtDist.ForeColor = Color.Black
            End If
        Else
            txtDist.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Builds corner hole centres for the selected face from the block size, the edge distance
    ''' txtDist and the main cavity diameter, all converted to internal units. Returns False (with a
    ''' message when ShowMsg is set) if the holes fall outside the face, overlap, or the face side
    ''' is unknown. With no face selected it returns True and leaves HolePositions unchanged.
    ''' </summary>
    Private Function CalculateHolePositions(ByVal IsFlipped As Boolean, Optional ByVal ShowMsg As Boolean = True) As Boolean
        If Not SelectedFace Is Nothing Then
            Dim sFaceSide As String = CommonFunctions.DecideFaceSide(SelectedFace)
            Dim Length As Double
            Dim Width As Double
            Dim Height As Double
            oLVariable.GetManifoldSize(oSWApp, oPartDoc, Length, Width, Height, 0, 0, 0)
            Width = oUtility.ChangeValueInInternalUnit(Width, oLengthUnit)
            Height = oUtility.ChangeValueInInternalUnit(Height, oLengthUnit)
            Length = oUtility.ChangeValueInInternalUnit(Length, oLengthUnit)
            Dim Dist As Double = evaluateCircleDia(txtDist.Text)
            Dist = oUtility.ChangeValueInInternalUnit(Dist, oLengthUnit)
            Dim CavityWidth As Double = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(oMHoleCavity.Circle0Dia), oLengthUnit)

            Dim Pos1(2) As Double
            Dim Pos2(2) As Double
            Dim Pos3(2) As Double
            Dim Pos4(2) As Double

            ' Faces A and C lie at Y = 0 and Y = -Height. X runs from 0 to Length and Z from 0 to
            ' -Width, so holes are inset by Dist along X and Z.
            If UCaseN(sFaceSide) = UCaseN("A") Or UCaseN(sFaceSide) = UCaseN("C") Then
                ' Each hole's edge, Dist ± CavityWidth/2, must lie strictly inside both face
                ' dimensions. With Length 100, Width 60, Dist 10 and a diameter of 8, the range 6
                ' to 14 fits.
                If Dist - CavityWidth / 2 > 0 And Dist + CavityWidth / 2 < Length And Dist - CavityWidth / 2 > 0 And Dist + CavityWidth / 2 < Width Then
                    If UCaseN(sFaceSide) = UCaseN("A") Then
                        'X, Y, Z, next series
                        Pos1(0) = Dist
                        Pos1(1) = 0
                        Pos1(2) = -Dist

                        Pos2(0) = Dist
                        Pos2(1) = 0
                        Pos2(2) = -(Width - Dist)


                        Pos3(0) = Length - Dist
                        Pos3(1) = 0
                        Pos3(2) = -Dist

                        Pos4(0) = Length - Dist
                        Pos4(1) = 0
                        Pos4(2) = -(Width - Dist)
                    Else
                        Pos1(0) = Dist
                        Pos1(1) = -Height
                        Pos1(2) = -Dist

                        Pos2(0) = Dist
                        Pos2(1) = -Height
                        Pos2(2) = -(Width - Dist)


                        Pos3(0) = Length - Dist
                        Pos3(1) = -Height
                        Pos3(2) = -Dist

                        Pos4(0) = Length - Dist
                        Pos4(1) = -Height
                        Pos4(2) = -(Width - Dist)
                    End If
                    ' Holes across each span must be further apart than one diameter. Continuing
                    ' the example, the spacings are 80 and 40, so it passes. With Length 20, Dist
                    ' 8 and a diameter of 6, the spacing 20 - 16 = 4 is at most 6 and is rejected
                    ' as overlap.
                    If Abs(Pos1(0) - Pos3(0)) <= CavityWidth Or Abs(Pos1(2) - Pos2(2)) <= CavityWidth Then
                        If ShowMsg Then MsgBox(resMgr.GetString("HolesOverlapEachOtherEnterCorrectDistance"), MsgBoxStyle.Information, "MDTools")
                        Return False
                    End If
                Else
                    If ShowMsg Then MsgBox(resMgr.GetString("HolesAreOutsideOfTheManifoldFace"), MsgBoxStyle.Information, "MDTools")
                    Return False
                End If
            ElseIf UCaseN(sFaceSide) = UCaseN("B") Or UCaseN(sFaceSide) = UCaseN("F") Then
                If Dist - CavityWidth / 2 > 0 And Dist + CavityWidth / 2 < Length And Dist - CavityWidth / 2 > 0 And Dist + CavityWidth / 2 < Height Then
                    If UCaseN(sFaceSide) = UCaseN("B") Then
                        'X, Y, Z, next series
                        Pos1(0) = Dist
                        Pos1(1) = -Dist
                        Pos1(2) = 0

                        Pos2(0) = Dist
                        Pos2(1) = -(Height - Dist)
                        Pos2(2) = 0


                        Pos3(0) = Length - Dist
                        Pos3(1) = -Dist
                        Pos3(2) = 0

                        Pos4(0) = Length - Dist
                        Pos4(1) = -(Height - Dist)
                        Pos4(2) = 0
                    Else
                        Pos1(0) = Dist
                        Pos1(1) = -Dist
                        Pos1(2) = -Width

                        Pos2(0) = Dist
                        Pos2(1) = -(Height - Dist)
                        Pos2(2) = -Width


                        Pos3(0) = Length - Dist
                        Pos3(1) = -Dist
                        Pos3(2) = -Width

                        Pos4(0) = Length - Dist
                        Pos4(1) = -(Height - Dist)
                        Pos4(2) = -Width
                    End If
                    If Abs(Pos1(0) - Pos3(0)) <= CavityWidth Or Abs(Pos1(1) - Pos2(1)) <= CavityWidth Then
                        If ShowMsg Then MsgBox(resMgr.GetString("HolesOverlapEachOtherEnterCorrectDistance"), MsgBoxStyle.Information, "MDTools")
                        Return False
                    End If
                Else
                    If ShowMsg Then MsgBox(resMgr.GetString("HolesAreOutsideOfTheManifoldFace"), MsgBoxStyle.Information, "MDTools")
                    Return False
                End If
            ElseIf UCaseN(sFaceSide) = UCaseN("D") Or UCaseN(sFaceSide) = UCaseN("E") Then
                If Dist - CavityWidth / 2 > 0 And Dist + CavityWidth / 2 < Width And Dist - CavityWidth / 2 > 0 And Dist + CavityWidth / 2 < Height Then
                    If UCaseN(sFaceSide) = UCaseN("D") Then
                        'X, Y, Z, next series
                        Pos1(0) = 0
                        Pos1(1) = -Dist
                        Pos1(2) = -Dist

                        Pos2(0) = 0
                        Pos2(1) = -(Height - Dist)
                        Pos2(2) = -Dist


                        Pos3(0) = 0
                        Pos3(1) = -Dist
                        Pos3(2) = -(Width - Dist)

                        Pos4(0) = 0
                        Pos4(1) = -(Height - Dist)
                        Pos4(2) = -(Width - Dist)
                    Else
                        Pos1(0) = Length
                        Pos1(1) = -Dist
                        Pos1(2) = -Dist

                        Pos2(0) = Length
                        Pos2(1) = -(Height - Dist)
                        Pos2(2) = -Dist


                        Pos3(0) = Length
                        Pos3(1) = -Dist
                        Pos3(2) = -(Width - Dist)

                        Pos4(0) = Length
                        Pos4(1) = -(Height - Dist)
                        Pos4(2) = -(Width - Dist)
                    End If
                    ' Here Pos1 and Pos3 differ in Z and Pos1 and Pos2 differ in Y, so those are
                    ' the spans checked for overlap.
                    If Abs(Pos1(2) - Pos3(2)) <= CavityWidth Or Abs(Pos1(1) - Pos2(1)) <= CavityWidth Then
                        If ShowMsg Then MsgBox(resMgr.GetString("HolesOverlapEachOtherEnterCorrectDistance"), MsgBoxStyle.Information, "MDTools")
                        Return False
                    End If
                Else
                    If ShowMsg Then MsgBox(resMgr.GetString("HolesAreOutsideOfTheManifoldFace"), MsgBoxStyle.Information, "MDTools")
                    Return False
                End If
            Else
                If ShowMsg Then MsgBox(resMgr.GetString("FaceCouldNotBeRetrieved"), MsgBoxStyle.Critical, "MDTools")
                Return False
            End If
            ' Four holes use every corner. Two holes use one diagonal: corners 1 and 4 normally,
            ' corners 2 and 3 when flipped.
            If rdMHcount4.Checked = True Then
                ReDim HolePositions(3)
                HolePositions(0) = swMathUtil.CreatePoint(Pos1)
                HolePositions(1) = swMathUtil.CreatePoint(Pos2)
                HolePositions(2) = swMathUtil.CreatePoint(Pos3)
                HolePositions(3) = swMathUtil.CreatePoint(Pos4)
            Else
                ReDim HolePositions(1)
                If IsFlipped = True Then
                    HolePositions(0) = swMathUtil.CreatePoint(Pos2)
                    HolePositions(1) = swMathUtil.CreatePoint(Pos3)
                Else
                    HolePositions(0) = swMathUtil.CreatePoint(Pos1)
                    HolePositions(1) = swMathUtil.CreatePoint(Pos4)
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' The Tag toggles between 0 and 1 and is passed as the flip flag: 1 gives the 2–3 diagonal.
    ''' The button image is rotated on every click before the positions are recalculated.
    ''' </summary>
    Private Sub btnFlipMH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlipMH.Click
        If btnFlipMH.Tag = 1 Then
            btnFlipMH.Tag = 0
            btnFlipMH.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
            If CalculateHolePositions(False) = False Then Exit Sub
        Else
            btnFlipMH.Tag = 1
            btnFlipMH.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
            If CalculateHolePositions(True) = False Then Exit Sub
        End If
        UpdatePreView()
    End Sub

    ''' <summary>
    ''' Rebuilds the temporary preview. It needs a face, a cavity and a numeric distance, and
    ''' computes positions if none exist yet. Screen updates are suspended while the graphics are
    ''' rebuilt and turned back on at every exit after the guards.
    ''' </summary>
    Private Sub UpdatePreView()
        If SelectedFace Is Nothing Then Exit Sub
        If oMHoleCavity Is Nothing Then Exit Sub
        If IsNumeric(txtDist.Text) = False Then Exit Sub
        oPartDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            If HolePositions Is Nothing Then
                If CalculateHolePositions(btnFlipMH.Tag, True) = False Then
                    oPartDoc.ActiveView.EnableGraphicsUpdate = True
                    Exit Sub
                End If
            End If

            ' A new graphics helper is made each time, after cleaning the old one, so the previous
            ' preview is removed rather than added to.
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
            End If
            oGraphics = Nothing
            oGraphics = New VESTCavityGraphics980.CreateGraphics(oSWApp, oPartDoc, oLengthUnit)
            Dim i As Integer
            ' Depth is recomputed for each point before drawing, because a through-hole depth
            ' depends on where the ray crosses the block.
            For i = LBound(HolePositions) To UBound(HolePositions)
                UpdateDepth(HolePositions(i), oCavityStruct)
                oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, New CCavityStructs, HolePositions(i), SelectedFace, False, True)
            Next
            oGraphics.showGraphics()


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try

        oPartDoc.ActiveView.EnableGraphicsUpdate = True
        oPartDoc.GraphicsRedraw2()
    End Sub
    ''' <summary>
    ''' Writes the hole depth into the shared structure: into Circle12Depth when that circle has a
    ''' diameter, otherwise into Circle0Depth. For blind holes, or when no face is set, the library
    ''' depth is restored, since the structure may still hold a through depth from an earlier point.
    ''' </summary>
    Private Sub UpdateDepth(ByVal InsertPoint As MathPoint, ByRef oCavity As CCavityStructure)

        If chkThrough.Checked = False Or SelectedFace Is Nothing Then
            If (evaluateCircleDia(oCavity.Circle12Dia) > 0) Then
                oCavity.Circle12Depth = oMHoleCavity.Circle12Depth
            Else
                oCavity.Circle0Depth = oMHoleCavity.Circle0Depth
            End If
        Else
            ' Through holes: a ray is cast into the block, opposite the face normal, from just
            ' inside the face. It is re-cast from just past each face it hits until it hits
            ' nothing. The last face hit gives the far side, and the depth is the distance from
            ' the insert point to that face.
            Dim ProjectionError As Boolean = False
            Try
                oPartDoc.ClearSelection2(True)

                Dim cursorPosition(6) As Double
                Dim normalline(2) As Double
                'Finding Point on the next face 
                cursorPosition(0) = InsertPoint.ArrayData(0) - (SelectedFace.Normal(0) * 0.0001)
                cursorPosition(1) = InsertPoint.ArrayData(1) - (SelectedFace.Normal(1) * 0.0001)
                cursorPosition(2) = InsertPoint.ArrayData(2) - (SelectedFace.Normal(2) * 0.0001)
                cursorPosition(3) = SelectedFace.Normal(0) * (-1)
                cursorPosition(4) = SelectedFace.Normal(1) * (-1)
                cursorPosition(5) = SelectedFace.Normal(2) * (-1)
                normalline(0) = cursorPosition(3)
                normalline(1) = cursorPosition(4)
                normalline(2) = cursorPosition(5)

                cursorPosition(6) = 0.0001

                Dim ModlDoc As ModelDoc2 = oPartDoc
                Dim swFace As SolidWorks.Interop.sldworks.Face2
                Dim LastProjected As SolidWorks.Interop.sldworks.Face2 = Nothing
                Dim Point As MathPoint
                Dim InerPoint As MathPoint = Nothing
                Dim bRetVal As Boolean
                ' The ray search radius is 0.0001, and selection type 2 is the face type in
                ' swSelectType_e.
                bRetVal = ModlDoc.SelectByRay(cursorPosition, 2)
                If bRetVal Then
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelFACES Then
                        swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                        If Not swFace Is Nothing Then
                            Point = swFace.GetProjectedPointOn(InsertPoint, swMathUtil.CreateVector(normalline))
                            LastProjected = swFace
                            cursorPosition(0) = Point.ArrayData(0) + (normalline(0) * 0.00001)
                            cursorPosition(1) = Point.ArrayData(1) + (normalline(1) * 0.00001)
                            cursorPosition(2) = Point.ArrayData(2) + (normalline(2) * 0.00001)
                            InerPoint = swMathUtil.CreatePoint(cursorPosition)
                        End If
                        swFace = Nothing
                        Point = Nothing
                    End If
                End If
                ' From here on, a failure uses the block-size fallback in the Catch. A failure
                ' during the first ray above leaves the depth unchanged.
                ProjectionError = True

                ' Each pass moves the start point 0.00001 beyond the last projected point, so the
                ' next cast cannot hit the same face again.
                While (bRetVal)
                    ModlDoc.ClearSelection2(True)
                    bRetVal = ModlDoc.SelectByRay(cursorPosition, 2)
                    If bRetVal Then
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelFACES Then
                            swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                            If Not swFace Is Nothing Then
                                Point = swFace.GetProjectedPointOn(InerPoint, swMathUtil.CreateVector(normalline))
                                LastProjected = swFace
                                cursorPosition(0) = Point.ArrayData(0) + (normalline(0) * 0.00001)
                                cursorPosition(1) = Point.ArrayData(1) + (normalline(1) * 0.00001)
                                cursorPosition(2) = Point.ArrayData(2) + (normalline(2) * 0.00001)
                                InerPoint = swMathUtil.CreatePoint(cursorPosition)
                            End If
                            swFace = Nothing
                            Point = Nothing
                        End If
                    Else
                        Exit While
                    End If
                End While
                ' If no face was ever hit, a message is shown and the depth stays as it was.
                If LastProjected Is Nothing Then
                    MsgBox(resMgr.GetString("CannotCalculateDepthForThroughHole"), MsgBoxStyle.Critical, "MDTools")
                Else
                    Point = LastProjected.GetProjectedPointOn(InsertPoint, swMathUtil.CreateVector(normalline))
                    ' Plain 3-D distance, converted back to document units. For a 50-unit-tall
                    ' block drilled from the top, the last face is the bottom, 50 away.
                    Dim Dist As Double = ((Point.ArrayData(0) - InsertPoint.ArrayData(0)) ^ 2 + (Point.ArrayData(1) - InsertPoint.ArrayData(1)) ^ 2 + (Point.ArrayData(2) - InsertPoint.ArrayData(2)) ^ 2)
                    Dist = Sqrt(Dist)
                    Dist = oUtility.GetValueFromInternalUnit(Dist, oLengthUnit)
                    If (evaluateCircleDia(oCavity.Circle12Dia) > 0) Then
                        oCavity.Circle12Depth = Dist
                    Else
                        oCavity.Circle0Depth = Dist
                    End If
                End If
                LastProjected = Nothing
                swFace = Nothing
                Point = Nothing
                oPartDoc.ClearSelection2(True)
                ModlDoc = Nothing

            Catch ex As Exception
                ' Fallback depth is the block dimension across the face: Height for A/C, Length
                ' for D/E, Width for B/F, rounded to 3 decimals and taken unconverted from
                ' GetManifoldSize.
                Try
                    If ProjectionError Then

                        Dim sFaceSide As String = CommonFunctions.DecideFaceSide(SelectedFace)
                        Dim Length As Double
                        Dim Width As Double
                        Dim Height As Double
                        oLVariable.GetManifoldSize(oSWApp, oPartDoc, Length, Width, Height, 0, 0, 0)

                        Width = Math.Round(Width, 3)
                        Height = Math.Round(Height, 3)
                        Length = Math.Round(Length, 3)

                        If sFaceSide = "A" Or sFaceSide = "C" Then
                            If (evaluateCircleDia(oCavity.Circle12Dia) > 0) Then
                                oCavity.Circle12Depth = Height
                            Else
                                oCavity.Circle0Depth = Height
                            End If
                        ElseIf sFaceSide = "D" Or sFaceSide = "E" Then
                            If (evaluateCircleDia(oCavity.Circle12Dia) > 0) Then
                                oCavity.Circle12Depth = Length
                            Else
                                oCavity.Circle0Depth = Length
                            End If
                        ElseIf sFaceSide = "B" Or sFaceSide = "F" Then
                            If (evaluateCircleDia(oCavity.Circle12Dia) > 0) Then
                                oCavity.Circle12Depth = Width
                            Else
                                oCavity.Circle0Depth = Width
                            End If
                        End If
                    End If
                Catch ex1 As Exception

                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, which does all the cleanup.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Four holes ignore the flip flag, but the positions are still recalculated to the new count
    ''' and previewed.
    ''' </summary>
    Private Sub rdMHcount4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdMHcount4.CheckedChanged
        If rdMHcount4.Checked Then
            If CalculateHolePositions(btnFlipMH.Tag, True) = False Then Exit Sub
            UpdatePreView()
        End If
    End Sub

    ''' <summary>
    ''' Runs the checks in order: a cavity is chosen, a face is picked, the distance is present and
    ''' numeric, the layout is valid, every hole lands on the face, and the component IDs are free.
    ''' Each failure focuses the related control and stops. It then creates the holes, saves the
    ''' settings and closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If oMHoleCavity Is Nothing Then
            MsgBox(resMgr.GetString("SelectAMountingHoleCavityToInsert"), MsgBoxStyle.Information, "MDTools")
            cmbCavity.Focus()
            Exit Sub
        End If
        If SelectedFace Is Nothing Then
            MsgBox(resMgr.GetString("SelectAFaceToInsertMountingHoles"), MsgBoxStyle.Information, "MDTools")
            chkSlectface.Checked = True
            Exit Sub
        End If
        If Trim(txtDist.Text) = String.Empty Then
            MsgBox(resMgr.GetString("EnterDistanceFromEdges"), MsgBoxStyle.Information, "MDTools")
            txtDist.Focus()
            Exit Sub
        End If
        If Not IsNumeric(txtDist.Text) Then
            MsgBox(resMgr.GetString("EnterANumericValueForDistanceFromEdges"), MsgBoxStyle.Information, "MDTools")
            txtDist.Focus()
            Exit Sub
        End If
        If CalculateHolePositions(btnFlipMH.Tag, True) = False Then
            txtDist.Focus()
            Exit Sub
        End If

        ' Each hole centre is projected onto the selected face along the inward direction. A
        ' Nothing result is treated as a hole lying outside the face. A projection exception is
        ' only reported, and the loop moves on.
        Dim RayVector(2) As Double
        RayVector(0) = SelectedFace.Normal(0) * (-1)
        RayVector(1) = SelectedFace.Normal(1) * (-1)
        RayVector(2) = SelectedFace.Normal(2) * (-1)
        Dim pt As MathPoint
        Dim i As Integer
        For i = LBound(HolePositions) To UBound(HolePositions)
            Try
                pt = SelectedFace.GetProjectedPointOn(HolePositions(i), swMathUtil.CreateVector(RayVector))
                If pt Is Nothing Then
                    MsgBox(resMgr.GetString("OneOfHolesLiesOutsideTheSelectedFace"), MsgBoxStyle.Critical, "MDTools")
                    Exit Sub
                End If
                pt = Nothing
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Next
        If txtComponentID.Text.Trim = String.Empty Then
            MsgBox(resMgr.GetString("EnterCavityId"), MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If
        Dim oFeatureManager As SolidWorks.Interop.sldworks.FeatureManager = oPartDoc.FeatureManager
        Dim FeatureNames() As String = CType(oFeatureManager.FeatureStatistics.FeatureNames, String())
        ' Hole IDs are the typed ID plus a 1-based index ("MH" gives MH1 to MH4). Any clash with
        ' an existing feature name stops the insert.
        For i = LBound(HolePositions) To UBound(HolePositions)
            If CheckDuplicateCompID(FeatureNames, String.Concat(txtComponentID.Text, i + 1)) = True Then
                MsgBox(resMgr.GetString("CavityIdAlreadyExists") + resMgr.GetString("EnterADifferentCavityId"), vbOKOnly, "MDTools")
                txtComponentID.Focus()
                Exit Sub
            End If
        Next
        ' Removes the preview and creates the real holes. Browser updates are deferred during the
        ' loop and refreshed once afterwards.
        oPartDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
            End If

            Try
            Catch ex As Exception
            End Try
            oGraphics = Nothing
            Dim oCavityByRevolution As CavityByRevolution = New CavityByRevolution(oSWApp, oPartDoc, oLengthUnit)

            If (Not objMDToolsBrowser Is Nothing) Then
                objMDToolsBrowser.differUpdate = True
            End If
            ' The library depths are saved because each pass copies that hole's depth into the
            ' cavity. They are put back after the loop.
            Dim strc0depth As String = oMHoleCavity.Circle0Depth
            Dim strc12depth As String = oMHoleCavity.Circle12Depth

            For i = LBound(HolePositions) To UBound(HolePositions)
                UpdateDepth(HolePositions(i), oCavityStruct)
                oMHoleCavity.Circle0Depth = oCavityStruct.Circle0Depth
                oMHoleCavity.Circle12Depth = oCavityStruct.Circle12Depth

                oMHoleCavity.FacePreference = BlockMountingFaceIndex

                ' A missing or blank cavity type is set to "BH" before each hole is created.
                If oMHoleCavity.CavityType Is Nothing Then
                    oMHoleCavity.CavityType = "BH"
                ElseIf oMHoleCavity.CavityType.Trim = String.Empty Then
                    oMHoleCavity.CavityType = "BH"
                End If

                Call oCavityByRevolution.CreateMountingHole(oMHoleCavity, SelectedFace, HolePositions(i), String.Concat(txtComponentID.Text, i + 1), 0, 0)

                ' Lets pending Windows messages run after each hole is created.
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
            Next

            oMHoleCavity.Circle0Depth = strc0depth
            oMHoleCavity.Circle12Depth = strc12depth

            If (Not objMDToolsBrowser Is Nothing) Then
                objMDToolsBrowser.differUpdate = False
            End If

            If (Not objMDToolsBrowser Is Nothing) Then
                objMDToolsBrowser.UpdateBrowser()
            End If


            ' Records a cavity change in the part.
            VESTReadCavityData980.DrawingAnnotations.StoreChangeIdentifier(oSWApp, oPartDoc, VESTReadCavityData980.DrawingAnnotations.eChangeInPart.Cavity, False, False, False, False, False, False, False, False)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        oPartDoc.ActiveView.EnableGraphicsUpdate = True
        oPartDoc.GraphicsRedraw2()
        ' Settings are saved after the insert attempt, even if hole creation raised an error. The
        ' Through state is kept only when the option was editable.
        Try
            If chkThrough.Enabled Then
                My.Settings.IsMHThrough = chkThrough.Checked
            End If
            My.Settings.NumberofMH = IIf(rdMHcount2.Checked = True, 2, 4)
            My.Settings.MHcompID = txtComponentID.Text
            My.Settings.MHLastLibrary = cmbLibrary.Text
            My.Settings.MHLastCavity = cmbCavity.Text
            My.Settings.Save()
        Catch ex As Exception

        End Try

        Try
            ' Brings up the add-in's browser through late binding. Failures are ignored.
            Dim VESTaddInObject As Object = oSWApp.GetAddInObject("VESTMDTools980.SwAddin")
            VESTaddInObject.ActivateBrowser()
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub
    ''' <summary>
    ''' Through changes the depth, so the preview is redrawn.
    ''' </summary>
    Private Sub chkThrough_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkThrough.CheckedChanged
        UpdatePreView()
    End Sub

    ''' <summary>
    ''' Uses the key code stored by From_KeyDown, since KeyPress only carries a character. Enter
    ''' clicks OK and Escape clicks Cancel. Tab moves focus forward, or backward when Shift was
    ''' held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            Me.btnOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            Me.btnCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not (e.Shift)
    End Sub

    ''' <summary>
    ''' Must be called before GetInstance or New, because the constructor relabels the controls
    ''' through it.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resMgr = oResourceManager
    End Sub

    ''' <summary>
    ''' Scales a dimension to the form's DPI through CavityData.
    ''' </summary>
    Private Function ChangeValueAccordingToDPI(ByVal Value As Double) As Double
        Return CavityData.ChangeDimValueAccordingToDPI(Value, Me)
    End Function

    ''' <summary>
    ''' Suppresses the keystroke whenever IntFeild_onkeyPress returns True.
    ''' </summary>
    Private Sub txtComponentID_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtComponentID.KeyPress
        If IntFeild_onkeyPress(e.KeyChar, Me.txtComponentID) = True Then e.Handled = True
    End Sub
End Class
