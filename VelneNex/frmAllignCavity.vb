' Implements a modeless dialog that moves one or more chosen cavities (the To set) so they line up
' with one reference cavity (the With cavity) along an axis of the reference cavity's coordinate
' system. Part selection events drive the flow. Each new pick goes to the To or With handler,
' depending on which toggle is checked, and the handler checks the feature, reads its cavity data
' and fills shared collections. Once both sides are set, GetNewPosition works out a translation
' for each To cavity, stores it in TransVectColl under the feature name and shows a translated
' preview. cmdOK_Click replays those stored vectors on sketches or virtual cavities inside one
' undo record. FormClosed then releases every held object and the single instance.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VestLocalization
Imports VESTCavityGraphics980
Imports VelneNex.CommonFunctions
Imports VESTCavityStructure980
Imports VESTDRC980.PathRadius980
Imports VESTMDToolsSettings980.MDToolsUserSettings.Generic
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports VelneNex.EnumAndConst

Partial Public Class frmAllignCavity

    Inherits System.Windows.Forms.Form

#Region "Global declaration"
    Dim unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    Dim LengthUnit As swLengthUnit_e
    Dim swApp As SldWorks
    Dim partDoc As ModelDoc2
    Dim swSelMgr As SelectionMgr
    Dim swMathUtil As MathUtility
    Dim oSketch As Sketch
    Dim oCavWith As Feature
    Dim oNewCavityCenter As MathPoint
    Private Shared resManager As ResManager
    ''' <summary>
    ''' Selection state flags. Each is 1 once at least one To cavity (nTo) or the With cavity
    ''' (nWith) is held, and -1 while none is. A preview is only computed from the To side when
    ''' nWith is 1.
    ''' </summary>
    Dim nTo As Short
    Dim nWith As Short
    ''' <summary>
    ''' Set when the dialog is cancelled or closing, so that late selection notifications are
    ''' ignored by both selection handlers.
    ''' </summary>
    Dim isCancel As Boolean
    Private bEnableSelectionThruTransparency As Boolean
    ''' <summary>
    ''' Selection filter list and its on/off state as they were when the dialog opened.
    ''' </summary>
    Private vCurrentSelectionFilter As Object
    Private bCurrentSelectionFilterStatus As Boolean
    ''' <summary>
    ''' The single open dialog. GetInstance creates it only while this is Nothing, and FormClosed
    ''' resets it.
    ''' </summary>
    Private Shared myInstance As frmAllignCavity
    Private FAccessCode As String
    ''' <summary>
    ''' Declared WithEvents so that its NewSelectionNotify event passes every pick made in the part
    ''' to the selection handlers.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc
    ''' <summary>
    ''' Parallel collections keyed by feature name, holding the To features and their CavityData.
    ''' Every add, remove and clear touches both, so the same key always finds both entries.
    ''' </summary>
    Dim oCavToColl, oCavDataToColl As Collection
    Dim oGraphicsColl As Collection
    ''' <summary>
    ''' One translation vector per To cavity, keyed by feature name. GetNewPosition writes it and
    ''' cmdOK_Click reads it back.
    ''' </summary>
    Dim TransVectColl As Collection
    ''' <summary>
    ''' Last picked face. BHGroup features are read through this face rather than through the
    ''' feature.
    ''' </summary>
    Dim oface As Face2
    ''' <summary>
    ''' Passed to preview creation, and walked in cmdOK_Click to call SuppressUnSuppressCavityOrFP
    ''' on each entry.
    ''' </summary>
    Dim oSuprressedFPColl As New Collection
    ''' <summary>
    ''' Cleared while the With coordinate system is being built, so any nested run of the With
    ''' handler returns at once.
    ''' </summary>
    Dim ToInclude As Boolean = True
#End Region

#Region "Form New\Display\Load\Close"
	''' <summary>
	''' Localizes control texts and tooltips, and caches the application, the document and its
	''' selection and math helpers. It also records the current selection filter state and creates
	''' the empty collections that the selection handlers fill. The handlers assume these
	''' collections exist, so this must run before any of them.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
		MyBase.New()
		'This call is required by the Windows Form Designer.
        InitializeComponent()
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        swApp = Value
        partDoc = oDocument
        oPartDoc = swApp.ActiveDoc
        swSelMgr = partDoc.SelectionManager
        swMathUtil = swApp.GetMathUtility
        ' Filtering is switched off here. The Load handler then applies the cavity-specific
        ' filters.
        swApp.SetApplySelectionFilter(False)
        LengthUnit = nLengthUnit
        oCoordinateSystem = New VESTCavityGraphics980.CoordinateSystem(swApp, partDoc)
        oUtil = New VESTReadCavityData980.Extensions.classes.Utility
        vCurrentSelectionFilter = swApp.GetSelectionFilters
        bCurrentSelectionFilterStatus = swApp.GetApplySelectionFilter()
        oCavToColl = New Collection
        oCavDataToColl = New Collection
        oGraphicsColl = New Collection
        TransVectColl = New Collection
        oLVar = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
	End Sub
    ''' <summary>
    ''' Returns a new dialog only when none is open. A second call returns Nothing, and DisplayForm
    ''' then does nothing.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) _
    As frmAllignCavity
        If myInstance Is Nothing Then
            myInstance = New frmAllignCavity(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    'Show an instance of form
    Public Sub ShowForm()
        ' Parents the dialog to the main application window through its window handle.
        Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub
    ''' <summary>
    ''' Cleans up every preview graphic and then drops the collection itself. Any caller that keeps
    ''' previewing must create a new collection afterwards, as GetNewPosition does.
    ''' </summary>
    Private Sub ClearGraphicColl()
        If Not oGraphicsColl Is Nothing Then
            For Each oGraphicObj As CreateGraphics In oGraphicsColl
                If Not oGraphicObj Is Nothing Then
                    oGraphicObj.CleanUP()
                End If
            Next
            oGraphicsColl.Clear()
            oGraphicsColl = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Shows the form only if GetInstance hands out a fresh instance.
    ''' </summary>
    Sub DisplayForm()
        SetResourceManager(resManager)
        Dim FormRef As frmAllignCavity
        FormRef = GetInstance(swApp, partDoc, LengthUnit)
        If FormRef Is Nothing Then Exit Sub
        Show(New SolidWorksWindow(swApp.Frame.GetHWnd))

    End Sub

    ''' <summary>
    ''' Marks the dialog as cancelled before closing, so that selection events arriving during the
    ''' close are ignored.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        isCancel = True
        Close()
    End Sub

    ''' <summary>
    ''' Called from the selection notification, not from the designer event of the same name, while
    ''' the To toggle is on. It accepts only revolve cuts, base bodies and hole-wizard features that
    ''' read as valid cavities. It also resolves built-in cavities to their owning cavity by GUID
    ''' and rejects slots, O-rings and undercuts. In single mode it replaces the To set, while in
    ''' multiple mode each pick toggles the cavity in or out of the set.
    ''' </summary>
    Private Sub cmdCavityTo_CheckedChanged()
        If cmdCavityTo.Checked = True Then
            Dim nHitPntType As Integer
            Dim nHitPntObj As Integer
            Dim vHitPnt As Object
            Dim dHitPntX As Double
            Dim dHitPntY As Double
            Dim dHitPntZ As Double
            Dim nHitPnt(1) As Integer
            Dim oCavity As Feature
            Dim oBHoleCavity As VESTReadCavityData980.Extensions.classes.CavityData
            If cmdCavityTo.Checked = True Then
                ' Reset first so that any early exit leaves the To side marked as not chosen.
                nTo = -1
                If swSelMgr.GetSelectedObjectCount > 0 Then
                    If isCancel = True Then Exit Sub
                    ' The last selected item sits at index GetSelectedObjectCount. An item of type
                    ' 2 is read as a face and mapped to its owning feature, and type 22 is read as
                    ' a feature directly. Anything else leaves oCavity as Nothing, and the pick
                    ' ends.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 2 Then
                        oface = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        oCavity = oface.GetFeature
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 22 Then
                        oCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    Else : End If
                    If oCavity Is Nothing Then Exit Sub
                    If oCavity.GetTypeName = "RevCut" Or UCaseN(oCavity.GetTypeName) = UCaseN("BaseBody") _
                        Or oCavity.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                    Else : Exit Sub
                    End If
                    ' In single mode the toggle is released as soon as the type is accepted, so
                    ' the next pick is not taken as another To cavity.
                    If chkMultiple.Checked = False Then cmdCavityTo.Checked = False
                    ' BHGroup features are read from the picked face, and all other features from
                    ' the feature itself.
                    If oCavity.Name.Contains("BHGroup") And Not oface Is Nothing Then
                        oBHoleCavity = New CavityData(oface, swApp, LengthUnit, partDoc)
                    Else
                        oBHoleCavity = New CavityData(swApp, oCavity, partDoc, LengthUnit)
                    End If
                    If oBHoleCavity.PrepareCavityForRead = False Then
                        If Not oCavity.Name.Contains("BHGroup") Then MsgBox(resManager.GetString("TheSelectedFeatureIsNotAValidMdtoolsCavity"), _
                                                  MsgBoxStyle.Critical, "MDTools")
                        Exit Sub
                    End If
                    Try
                        ' A built-in cavity keeps the GUID of the cavity it belongs to in Free1,
                        ' and both the data and the feature are swapped for that cavity. An empty
                        ' GUID ends the pick. Errors from the lookup are swallowed and the data
                        ' read so far is kept.
                        If oBHoleCavity.IsBulitInUC Then
                            If oBHoleCavity.Free1 = String.Empty Then Exit Sub
                            oBHoleCavity = oLVar.GetCavityDataWithGUID(swApp, partDoc, oBHoleCavity.Free1)
                            oCavity = oBHoleCavity.swFeature
                        End If

                    Catch ex As Exception

                    End Try

                    If UCaseN(Trim(oBHoleCavity.CavityType)) = "SLOT" Or UCaseN(Trim(oBHoleCavity.CavityType)) = "ORING" _
                        Or UCaseN(Trim(oBHoleCavity.CavityType)) = "UNDERCUT" Then
                        MsgBox(resManager.GetString("ThisCommandDoesntSupportSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If
                    ' In single mode the set is emptied and refilled with this one cavity. In
                    ' multiple mode, picking a cavity that is already held removes it, and
                    ' removing the last one marks the To side as unset again.
                    If chkMultiple.Checked = False Then
                        Try
                            oCavToColl.Clear()
                            oCavDataToColl.Clear()
                        Catch ex As Exception

                        End Try
                        nTo = 1
                        oCavToColl.Add(oCavity, oCavity.Name)
                        oCavDataToColl.Add(oBHoleCavity, oCavity.Name)
                    Else
                        If oCavToColl.Contains(oCavity.Name) Then
                            oCavToColl.Remove(oCavity.Name)
                            oCavDataToColl.Remove(oCavity.Name)
                            If oCavToColl.Count <= 0 Then nTo = -1
                        Else
                            nTo = 1
                            oCavToColl.Add(oCavity, oCavity.Name)
                            oCavDataToColl.Add(oBHoleCavity, oCavity.Name)
                        End If
                    End If

                    ' If a With cavity is already chosen, the preview is recomputed at once.
                    ' Otherwise OK stays disabled and, in single mode, the With toggle is switched
                    ' on so the next pick goes to it.
                    If nWith = 1 And oCavToColl.Count > 0 Then
                        cmdOK.Enabled = True
                        GetNewPosition()
                        partDoc.ClearSelection2(True)
                    Else
                        cmdOK.Enabled = False
                        If chkMultiple.Checked = False Then cmdCavityWith.Checked = True
                    End If
                    oBHoleCavity = Nothing
                    oCavity = Nothing
                End If
            Else
            End If
            oBHoleCavity = Nothing
            oCavity = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Adds or toggles a To cavity that is handed in directly instead of picked. It uses the same
    ''' type and readability checks as the To handler, but without BHGroup face reading, built-in
    ''' lookup or the slot, O-ring and undercut rejection. It always toggles, whatever the multiple
    ''' setting is.
    ''' </summary>
    Friend Sub ProcessFirstCavitySelection(ByVal oCavity As Feature)
        If oCavity Is Nothing Then Exit Sub
        If (oCavity.GetTypeName.ToLowerInvariant = "RevCut".ToLowerInvariant Or oCavity.GetTypeName.ToLowerInvariant = "BaseBody".ToLowerInvariant _
            Or oCavity.GetTypeName.ToLowerInvariant = "AdvHoleWzd".ToLowerInvariant) Then
            Dim oBHoleCavity As VESTReadCavityData980.Extensions.classes.CavityData
            oBHoleCavity = New CavityData(swApp, oCavity, partDoc, LengthUnit)
            If oBHoleCavity.PrepareCavityForRead = False Then
                MsgBox(resManager.GetString("TheSelectedFeatureIsNotAValidMdtoolsCavity"), _
                       MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End If

            If oCavToColl.Contains(oCavity.Name) Then
                oCavToColl.Remove(oCavity.Name)
                oCavDataToColl.Remove(oCavity.Name)
                If oCavToColl.Count <= 0 Then nTo = -1
            Else
                nTo = 1
                oCavToColl.Add(oCavity, oCavity.Name)
                oCavDataToColl.Add(oBHoleCavity, oCavity.Name)
            End If
            oBHoleCavity = Nothing
            oCavity = Nothing
        Else
            Exit Sub
        End If
        If chkMultiple.Checked = False Then cmdCavityTo.Checked = False
        nTo = 1
        If nWith = 1 Then
            cmdOK.Enabled = True
            GetNewPosition()
            partDoc.ClearSelection2(True)
        Else
            cmdOK.Enabled = False
            If chkMultiple.Checked = False Then cmdCavityWith.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Selection handler for the With side, run while the With toggle is on. It accepts the same
    ''' feature types as the To side, shows the cavity's coordinate triad, reads and resolves the
    ''' cavity data into oCavDataWith, and rejects slots, O-rings and undercuts. A cavity already
    ''' held in the To set is refused. If no To cavity is held yet, control is handed back to the To
    ''' toggle.
    ''' </summary>
    Private Sub cmdCavityWith_CheckedChanged()
        If cmdCavityWith.Checked = True Then
            If ToInclude = False Then Exit Sub
            Dim nHitPntType As Integer
            Dim nHitPntObj As Integer
            Dim vHitPnt As Object
            Dim dHitPntX As Double
            Dim dHitPntY As Double
            Dim dHitPntZ As Double
            Dim nHitPnt(1) As Integer

            If cmdCavityWith.Checked = True Then
                nWith = -1
                If swSelMgr.GetSelectedObjectCount > 0 Then
                    If isCancel = True Then Exit Sub

                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 2 Then

                        oface = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        oCavWith = oface.GetFeature
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 22 Then
                        oCavWith = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    Else
                    End If

                    If oCavWith Is Nothing Then Exit Sub
                    If oCavWith.GetTypeName = "RevCut" Or UCaseN(oCavWith.GetTypeName) = UCaseN("BaseBody") _
                        Or oCavWith.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                        ' GetCoordinateSystem fills oCoordinateSystem, whose X and Y axes
                        ' GetNewPosition aligns along, so it must run before any preview is
                        ' computed.
                        ToInclude = False
                        GetCoordinateSystem(oCavWith)
                        ToInclude = True
                    Else : Exit Sub
                    End If
                    ' Released right away, because only one reference cavity is held.
                    cmdCavityWith.Checked = False
                    nWith = 1
                    If oCavWith.Name.Contains("BHGroup") And Not oface Is Nothing Then
                        oCavDataWith = New CavityData(oface, swApp, LengthUnit, partDoc)
                    Else
                        oCavDataWith = New CavityData(swApp, oCavWith, partDoc, LengthUnit)
                    End If

                    If oCavDataWith.PrepareCavityForRead = False Then
                        If Not oCavWith.Name.Contains("BHGroup") Then MsgBox(resManager.GetString("TheSelectedFeatureIsNotAValidMdtoolsCavity"), _
                                                  MsgBoxStyle.Critical, "MDTools")
                        cmdOK.Enabled = False
                        nWith = -1
                        Exit Sub
                    End If

                    Try

                        If oCavDataWith.IsBulitInUC Then
                            If oCavDataWith.Free1 = String.Empty Then Exit Sub
                            oCavDataWith = oLVar.GetCavityDataWithGUID(swApp, partDoc, oCavDataWith.Free1)
                            oCavWith = oCavDataWith.swFeature
                        End If

                    Catch ex As Exception

                    End Try
                    If UCaseN(Trim(oCavDataWith.CavityType)) = "SLOT" Or UCaseN(Trim(oCavDataWith.CavityType)) = "ORING" _
                        Or UCaseN(Trim(oCavDataWith.CavityType)) = "UNDERCUT" Then
                        MsgBox(resManager.GetString("ThisCommandDoesntSupportSlotsUndercuts"), _
                               MsgBoxStyle.Information, "MDTools")
                        cmdOK.Enabled = False
                        Exit Sub
                    End If
                    ' A cavity cannot be aligned to itself. The With state is reset, the filter
                    ' for selection type 2 is turned on, and the With toggle is checked again.
                    If oCavToColl.Count > 0 Then
                        If oCavToColl.Contains(oCavWith.Name) Then
                            MsgBox(resManager.GetString("CannotAlignACavityToItself"), vbInformation, "MDTools")
                            swApp.SetSelectionFilter(2, True)
                            nWith = -1
                            cmdCavityWith.Checked = True
                        Else
                            GetNewPosition()
                        End If
                    Else
                        cmdCavityTo.Checked = True
                    End If

                End If
            Else
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the reference coordinate system from a cavity and disables OK in each refused case.
    ''' It resolves built-in cavities by GUID, requires CavityVersion 2 or later, and refuses slots,
    ''' O-rings and undercuts. With a named face location, the system comes from the face name plus
    ''' the face point nearest the model origin; without a name it is derived from the face itself.
    ''' If the cavity cannot be read at all, the previous coordinate system is left in place.
    ''' </summary>
    Private Sub GetCoordinateSystem(ByVal oCavity As Feature)
        Dim oCavData As New CavityData(swApp, oCavity, partDoc, LengthUnit)
        Dim Fc As Face2 = Nothing, Ind As Short
        Dim sFaceLocation As String
        Dim vPt As Object
        If oCavData.PrepareCavityForRead = True Then
            Try
                If oCavData.IsBulitInUC Then
                    If oCavData.Free1 = String.Empty Then
                        cmdOK.Enabled = False
                        Exit Sub
                    Else
                        Dim oLVar As LayoutVariables = New LayoutVariables(swApp, partDoc)
                        oCavData = oLVar.GetCavityDataWithGUID(swApp, partDoc, oCavData.Free1)
                        oLVar = Nothing
                    End If

                End If

            Catch ex As Exception

            End Try
            If oCavData.CavityVersion < 2 Then
                MsgBox(resManager.GetString("OldVersionCavities") & vbCrLf _
                & resManager.GetString("PleaseUpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                cmdOK.Enabled = False
                Exit Sub
            End If
            If UCaseN(Trim(oCavData.CavityType)) = "SLOT" Or UCaseN(Trim(oCavData.CavityType)) = "ORING" _
                Or UCaseN(Trim(oCavData.CavityType)) = "UNDERCUT" Then
                cmdOK.Enabled = False
                Exit Sub
            End If
            sFaceLocation = oCavData.FaceLocation
            oCavData.GetCavityFace(Fc)
            If sFaceLocation <> "" Then
                oCoordinateSystem.GetCoordinateSystemFromFaceName(sFaceLocation, GetNearestPointOnFace(swMathUtil, Fc, 0, 0, 0))
            Else
                oCoordinateSystem.GetCoordinateSystemFromFace(Fc, Nothing, True)
            End If
            oCoordinateSystem.DoNotShow(1017)
            oCoordinateSystem.showTriad()
        End If
        Fc = Nothing
        oCavData = Nothing
    End Sub
    ''' <summary>
    ''' For every To cavity, works out the translation that brings it in line with the With cavity
    ''' and shows it as a preview. It needs oCavDataWith and oCoordinateSystem, both set by the With
    ''' handler. For each To cavity it builds two candidate targets, one reached along the X axis
    ''' and one along the Y axis, snaps them onto the To cavity's own face and picks one. The chosen
    ''' target minus the current center is the vector stored in TransVectColl and applied to a new
    ''' preview graphic.
    ''' </summary>
    Private Sub GetNewPosition()
        Dim swMthXf As MathTransform

        Dim ovtcenterWith, ovtCenterTo As MathPoint
        Dim vtCenterWith As MathVector
        Dim ovToXaxisIntersectWith, ovToYaxisIntersectWith As MathPoint
        Dim ovtXaxisProj, ovtYaxisProj, ovtDefaultProj As MathPoint
        Dim Fac As Face2 = Nothing
        Dim oAxisP, oYaxisP, oDefFNormal As MathVector
        Dim oWFace As Face2

        Dim swGraphicObj As CreateGraphics
        Dim oLocalCavCollTo As Collection
        Dim Ind As Short
        Dim noOfPart As Integer
        Dim NewLocGFace As Face2
        Dim OnOppositeFaces As Integer = 0

        ' The With insertion point is required. Without it, OK is disabled and the old preview
        ' stays on screen.
        If oCavDataWith.CavityCenterModelCord(ovtcenterWith) = False Then
            MsgBox(resManager.GetString("TheInsertionPointOfCavity") & oCavDataWith.ComponentID & resManager.GetString("CouldNotBeFound"),  _
                   MsgBoxStyle.Critical, "MDTools")
            cmdOK.Enabled = False
            Exit Sub
        End If
        Dim wFac As Face2 = Nothing
        If oCavDataWith.GetCavityFace(wFac) Then
            oDefFNormal = swMathUtil.CreateVector(wFac.Normal)
        Else : End If
        ' Without the With face normal the plane intersections below cannot be formed, so the
        ' method stops quietly before touching the preview.
        If oDefFNormal Is Nothing Then Exit Sub
        ' Previews and stored vectors are rebuilt from scratch on every call, so a cavity toggled
        ' out of the set leaves no stale entry behind.
        ClearGraphicColl()
        oGraphicsColl = New Collection
        TransVectColl.Clear()
        ' Counts the To cavities that lie on the face opposite the With face. The opposite-face
        ' rule below only applies when there is at most one such cavity.
        For Each oCavityToData As CavityData In oCavDataToColl
            If IsOnOppositeFaces(oCavityToData.FaceLocation, oCavDataWith.FaceLocation) Then OnOppositeFaces = OnOppositeFaces + 1
        Next

        ' Each To cavity needs its insertion point in model coordinates. A single missing point
        ' aborts the whole preview and disables OK.
        For Each oCavityToData As CavityData In oCavDataToColl
            'Check if Default Pnt of CavToData exist
            If oCavityToData.CavityCenterModelCord(ovtCenterTo) = False Then
                MsgBox(resManager.GetString("TheInsertionPointOfCavity") & oCavityToData.ComponentID & resManager.GetString("CouldNotBeFound"),  _
                       MsgBoxStyle.Critical, "MDTools")
                cmdOK.Enabled = False
                Exit Sub
            End If

            'Check if given cavity is faced away from the revolute plane of Default cavity.
            vtCenterWith = oDefFNormal.Cross(oCoordinateSystem.YAxis)
            ' n = normalised (face normal × Y axis) is the normal of the plane through the With
            ' center that contains the normal and Y. cofMV1 solves n·(To + t·X − With) = 0, so To
            ' + cofMV1·X is where the X line through the To center meets that plane. Example:
            ' X=(1,0,0), Y=(0,1,0) and normal (0,0,1) give n=(−1,0,0). With (10,5,0) and To
            ' (2,3,0) give cofMV1 = −8/−1 = 8 and the point (10,3,0).
            vtCenterWith = vtCenterWith.Normalise

            'vtCenターWithがゼロに近い時はY軸に平行する
            'vtCenターWithがゼロに近くない時は90°のです
            Dim cofMV1 As Double = ((vtCenterWith.ArrayData(0) * (ovtcenterWith.ArrayData(0) - ovtCenterTo.ArrayData(0))) + (vtCenterWith.ArrayData(1) * (ovtcenterWith.ArrayData(1) - ovtCenterTo.ArrayData(1))) + (vtCenterWith.ArrayData(2) * (ovtcenterWith.ArrayData(2) - ovtCenterTo.ArrayData(2)))) / ((vtCenterWith.ArrayData(0) * oCoordinateSystem.XAxis.ArrayData(0)) + (vtCenterWith.ArrayData(1) * oCoordinateSystem.XAxis.ArrayData(1)) + (vtCenterWith.ArrayData(2) * oCoordinateSystem.XAxis.ArrayData(2)))
            ovToXaxisIntersectWith = mdlUCS.CreatePoint(swMathUtil, ovtCenterTo.ArrayData(0) + cofMV1 * oCoordinateSystem.XAxis.ArrayData(0), ovtCenterTo.ArrayData(1) + cofMV1 * oCoordinateSystem.XAxis.ArrayData(1), ovtCenterTo.ArrayData(2) + cofMV1 * oCoordinateSystem.XAxis.ArrayData(2))

            ' The same construction for the Y axis, using the plane through the With center
            ' spanned by the normal and X. In the example n=(0,1,0), so cofMV2 = 2/1 = 2 and the
            ' point is (2,5,0).
            vtCenterWith = oDefFNormal.Cross(oCoordinateSystem.XAxis)
            vtCenterWith = vtCenterWith.Normalise

            'Here it is decided that vtCenターWithが0に近いときはX軸に平行するために、90ど度があります。その以外は0°
            Dim cofMV2 As Double = ((vtCenterWith.ArrayData(0) * (ovtcenterWith.ArrayData(0) - ovtCenterTo.ArrayData(0))) + (vtCenterWith.ArrayData(1) * (ovtcenterWith.ArrayData(1) - ovtCenterTo.ArrayData(1))) + (vtCenterWith.ArrayData(2) * (ovtcenterWith.ArrayData(2) - ovtCenterTo.ArrayData(2)))) / ((vtCenterWith.ArrayData(0) * oCoordinateSystem.YAxis.ArrayData(0)) + (vtCenterWith.ArrayData(1) * oCoordinateSystem.YAxis.ArrayData(1)) + (vtCenterWith.ArrayData(2) * oCoordinateSystem.YAxis.ArrayData(2)))
            ovToYaxisIntersectWith = mdlUCS.CreatePoint(swMathUtil, ovtCenterTo.ArrayData(0) + cofMV2 * oCoordinateSystem.YAxis.ArrayData(0), ovtCenterTo.ArrayData(1) + cofMV2 * oCoordinateSystem.YAxis.ArrayData(1), ovtCenterTo.ArrayData(2) + cofMV2 * oCoordinateSystem.YAxis.ArrayData(2))


            ' All three candidates, the X and Y intersections and the With center itself, are
            ' snapped to their nearest points on the To cavity's face, so any move keeps the
            ' cavity on that face.
            oCavityToData.GetCavityFace(NewLocGFace)


            '========= Align on To cavity Plane ==============================================
            '==================================================================================
            ' OR to find Alignment point on To cavity Face starts
            ovtXaxisProj = GetNearestPointOnFace(swMathUtil, NewLocGFace, ovToXaxisIntersectWith.ArrayData(0), ovToXaxisIntersectWith.ArrayData(1), ovToXaxisIntersectWith.ArrayData(2))
            ovtYaxisProj = GetNearestPointOnFace(swMathUtil, NewLocGFace, ovToYaxisIntersectWith.ArrayData(0), ovToYaxisIntersectWith.ArrayData(1), ovToYaxisIntersectWith.ArrayData(2))
            ovtDefaultProj = GetNearestPointOnFace(swMathUtil, NewLocGFace, ovtcenterWith.ArrayData(0), ovtcenterWith.ArrayData(1), ovtcenterWith.ArrayData(2))

            ' A To cavity on the face opposite the With face, if it is the only one there, goes to
            ' the With center projected onto its own face. On the same face, a coefficient that
            ' rounds to zero at 6 decimals means the pair already share one axis. The user then
            ' decides whether to stack them, and declining disables OK and stops the preview.
            If IsOnOppositeFaces(oCavityToData.FaceLocation, oCavDataWith.FaceLocation) And OnOppositeFaces <= 1 Then
                oNewCavityCenter = ovtDefaultProj
        
            ElseIf oCavityToData.FaceLocation = oCavDataWith.FaceLocation And (Math.Round(cofMV1, 6) = 0 Or Math.Round(cofMV2, 6) = 0) Then
                If MsgBox(resManager.GetString("Cavities") & " " & oCavityToData.DisplayName & " & " & oCavDataWith.DisplayName & " " & resManager.GetString("AreAlreadyAlignedOnOneAxis") & Environment.NewLine & resManager.GetString("DoYouWantToPlaceBothTheCavitiesAtTheSameLocation"), MsgBoxStyle.YesNo, "MDTools") = MsgBoxResult.Yes Then
                    oNewCavityCenter = ovtcenterWith
                Else
                    cmdOK.Enabled = False
                    Exit Sub
                End If

            ElseIf oUtil.IsTendsToZero((ovtXaxisProj.ArrayData(0) - ovtCenterTo.ArrayData(0))) And oUtil.IsTendsToZero((ovtXaxisProj.ArrayData(1) - ovtCenterTo.ArrayData(1))) _
                And oUtil.IsTendsToZero((ovtXaxisProj.ArrayData(2) - ovtCenterTo.ArrayData(2))) Then
                ' The X candidate snaps back onto the current center, so the Y candidate is used
                ' instead. If the Y candidate does the same, the cavity stays where it is.
                If oUtil.IsTendsToZero((ovtYaxisProj.ArrayData(0) - ovtCenterTo.ArrayData(0))) And oUtil.IsTendsToZero((ovtYaxisProj.ArrayData(1) - ovtCenterTo.ArrayData(1))) _
                    And oUtil.IsTendsToZero((ovtYaxisProj.ArrayData(2) - ovtCenterTo.ArrayData(2))) Then
                    oNewCavityCenter = ovtCenterTo
                Else
                    oNewCavityCenter = ovtYaxisProj
                End If
            Else
                '  not aligned with To revolving plane
                If oUtil.IsTendsToZero((ovtYaxisProj.ArrayData(0) - ovtCenterTo.ArrayData(0))) And oUtil.IsTendsToZero((ovtYaxisProj.ArrayData(1) - ovtCenterTo.ArrayData(1))) _
                    And oUtil.IsTendsToZero((ovtYaxisProj.ArrayData(2) - ovtCenterTo.ArrayData(2))) Then
                    ' Only the X candidate differs from the current center.
                    oNewCavityCenter = ovtXaxisProj

                Else
                    ' Both candidates move the cavity, so the shorter move along its axis wins,
                    ' with ties going to X; a zero Y coefficient also picks X. In the example |8|
                    ' > |2|, so the Y candidate (2,5,0) is chosen and the move is (0,2,0).
                    If Math.Abs(cofMV1) <= Math.Abs(cofMV2) Or cofMV2 = 0 Then
                        oNewCavityCenter = ovtXaxisProj
                    Else : oNewCavityCenter = ovtYaxisProj
                    End If
                End If

            End If

            ' The translation is the chosen target minus the current To center, in model
            ' coordinates.
            Dim mvCavCenter As MathVector = mdlUCS.CreateVector(swMathUtil, oNewCavityCenter.ArrayData(0) - ovtCenterTo.ArrayData(0), oNewCavityCenter.ArrayData(1) - ovtCenterTo.ArrayData(1), oNewCavityCenter.ArrayData(2) - ovtCenterTo.ArrayData(2))

            ' Errors while building the preview are swallowed. Without a graphic object, the
            ' cavity gets neither a translated preview nor a stored vector.
            Try
                swGraphicObj = New CreateGraphics(swApp, swApp.ActiveDoc, LengthUnit)
                swGraphicObj.CreateGraphicsFromDataV3(oCavityToData, oSuprressedFPColl, Nothing, Nothing, Nothing, Nothing, False, False)
            Catch ex As Exception

            End Try

            If Not mvCavCenter Is Nothing And Not swGraphicObj Is Nothing Then
                ' A pure translation built from an identity rotation, the move vector and scale 1.
                swMthXf = swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1, 0, 0), mdlUCS.CreateVector(swMathUtil, 0, 1, 0), _
                                                mdlUCS.CreateVector(swMathUtil, 0, 0, 1), mvCavCenter, 1)

                If Not swMthXf Is Nothing Then
                    swGraphicObj.TransformGraphics(swMthXf)
                End If
                ' Stored under the feature name so that cmdOK_Click finds the vector for the same
                ' cavity.
                TransVectColl.Add(mvCavCenter, oCavityToData.swFeature.Name)
            End If
            oGraphicsColl.Add(swGraphicObj)
            swGraphicObj = Nothing
            mvCavCenter = Nothing
        Next
        ' Redraw is suspended while all previews are drawn and restored in Finally, so an error
        ' while drawing cannot leave the view frozen.
        oPartDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            If Not oGraphicsColl Is Nothing Then
                For Each oGraphicObj As CreateGraphics In oGraphicsColl
                    If Not oGraphicObj Is Nothing Then oGraphicObj.showGraphicsNew(True)
                Next
            End If

        Catch ex As Exception

        Finally
            oPartDoc.ActiveView.EnableGraphicsUpdate = True
            oPartDoc.GraphicsRedraw2()
        End Try
        oPartDoc.ClearSelection2(True)
        swMthXf = Nothing
        ovtcenterWith = Nothing
        ovtCenterTo = Nothing
        vtCenterWith = Nothing
        ovToXaxisIntersectWith = Nothing
        ovToYaxisIntersectWith = Nothing
        ovtXaxisProj = Nothing
        ovtYaxisProj = Nothing
        ovtDefaultProj = Nothing
        Fac = Nothing
        oAxisP = Nothing
        oYaxisP = Nothing
        oDefFNormal = Nothing
        oWFace = Nothing
        ' Reaching this point means no To cavity aborted the loop, so OK becomes available.
        cmdOK.Enabled = True

        '=======================Aligming completed on to cavity's face ( Its end of Else-If part) ==================
    End Sub
    ''' <summary>
    ''' Treats face letters as the opposite pairs A–C, B–F and D–E, ignoring case. The same letter,
    ''' or any other pairing, counts as not opposite. For example, "a" and "C" give True, while "A"
    ''' and "B" give False.
    ''' </summary>
    Private Function IsOnOppositeFaces(ByVal strFace1 As String, ByVal strFace2 As String) As Boolean
        If strFace1.ToUpperInvariant = strFace2.ToUpperInvariant Then
            Return False
        ElseIf ((strFace1.ToUpperInvariant = "A") And (strFace2.ToUpperInvariant = "C")) Or ((strFace1.ToUpperInvariant = "C") And (strFace2.ToUpperInvariant = "A")) Then
            Return True
        ElseIf ((strFace1.ToUpperInvariant = "B") And (strFace2.ToUpperInvariant = "F")) Or ((strFace1.ToUpperInvariant = "F") And (strFace2.ToUpperInvariant = "B")) Then
            Return True
        ElseIf ((strFace1.ToUpperInvariant = "D") And (strFace2.ToUpperInvariant = "E")) Or ((strFace1.ToUpperInvariant = "E") And (strFace2.ToUpperInvariant = "D")) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Applies the previewed moves to the model inside one undo record, with tree, display and
    ''' graphics updates turned off. Virtual cavities move through MoveCavity. Real ones move
    ''' through a point of their selection sketch, shifted by the stored vector after converting it
    ''' into sketch coordinates. After one rebuild, feature errors go to the layout helper. Then the
    ''' document state is restored, the undo record closed and change identifiers stored before the
    ''' form closes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        cmdOK.Enabled = False
        Dim swMthXf As MathTransform
        Dim CavAxis As shaftLine
        Dim swSketchPt As SketchPoint
        Dim swVtCavtoData As Object
        Dim swSketchSeg As SketchSegment
        Dim swFeature As Feature
        Dim oCavDataTo As VESTReadCavityData980.Extensions.classes.CavityData
        Dim ordCavCenter As MathPoint
        Dim ClstFc As Face2
        Dim oCavTo As Feature

        Dim NodrAxisP, oCToCCenter, oCTransLenVector As MathVector
        Dim CTPnt1, CtPnt2, CtPntMid As MathPoint
        Dim oCTAX, oCAX As shaftLine
        Dim oLocalCavColl As Collection
        Dim Ind As Short
        Dim ErrStr As String = ""
        Dim bAddToDBStatus As Boolean
        Dim NoDRCUpdated As Boolean = False
        Dim NoDRCCross As Boolean = False
        Dim oLocalFootPFC As Face2

        Dim DBcollArr As Collection

        Dim strFootPrintID As String
        Dim strFPF As String
        Dim decodeString As String
        Dim decodeKeyString As String
        Dim oCavityStructure As CCavityStructure
        Dim ObCavityDefaultAxis As shaftLine
        Dim oTemFace As Face2

        Dim FacePoint As MathPoint
        Dim oAxisVertex As Vertex
        Dim CavComNM As String
        Dim oCavityPlaneXFModCord As MathTransform
        Dim NodRAAxisP As MathVector
        Dim uParam As Double
        Dim vParam As Double
        Dim OrigAxisP As MathPoint
        Dim GetNewCavityNormalPoint As Boolean
        Dim getUtility As VESTReadCavityData980.Extensions.classes.Utility
        Dim MoveSkCoord As MathPoint
        Dim TransLenVector As MathVector
        Dim oSkTR As MathTransform
        Dim SkPtArr As Object
        Dim sGraph As CreateGraphics
        Dim ChangesMade As Boolean = False
        Dim IsAngleBeta As Boolean = False
        Dim BOM As Boolean = False
        Dim LableChanges As Boolean = False
        Dim oSketchIns As Sketch
        Dim oParentFeat As Feature
        Dim vPrent As Object
        Dim objsketch As Sketch
        Dim oMathvtr As MathVector
        Dim oGroundTr As MathTransform
        Dim swPt As SketchPoint
        Dim swcomp As Object

        If oCavDataToColl Is Nothing Then
            MsgBox(resManager.GetString("SelectCavitiesToAlign"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        ElseIf Not oCavDataToColl.Count > 0 Then
            MsgBox(resManager.GetString("SelectCavitiesToAlign"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        ElseIf oCavDataWith Is Nothing Then
            MsgBox(resManager.GetString("SelectCavityToAlignWith"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        ' The With cavity is read again and still refused if it is a slot, O-ring or undercut; in
        ' that case the dialog closes.
        If oCavDataWith.PrepareCavityForRead = True Then
            If UCaseN(Trim(oCavDataWith.CavityType)) = "SLOT" Or UCaseN(Trim(oCavDataWith.CavityType)) = "ORING" _
                    Or UCaseN(Trim(oCavDataWith.CavityType)) = "UNDERCUT" Then
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                Close()
                Exit Sub
            End If
        End If
        ' Everything up to FinishRecordingUndoObject becomes one undo step. Any exit after this
        ' point must restore the settings below and finish the record, as the sketch-point failure
        ' branch does.
        partDoc.Extension.StartRecordingUndoObject()

        partDoc.ActiveView.SuppressWaitCursorDuringRedraw = False

        ' These settings stay in force until they are reset after the loop. AddToDB places sketch
        ' edits straight into the model without inferencing, and per-entity display stays off.
        partDoc.SetAddToDB(True)

        partDoc.SetDisplayWhenAdded(False)

        partDoc.FeatureManager.EnableFeatureTree = False
        partDoc.FeatureManager.EnableFeatureTreeWindow = False
        partDoc.ActiveView.EnableGraphicsUpdate = False
        Dim CtoData As CavityData
        oCavTo = Nothing
        ' Unless the With cavity is virtual, each entry collected for the preview is passed to
        ' SuppressUnSuppressCavityOrFP with False.
        If oSuprressedFPColl.Count > 0 And oCavDataWith.IsVirtual = False Then
            For Ind = 1 To oSuprressedFPColl.Count
                oLVar.SuppressUnSuppressCavityOrFP(swApp, oSuprressedFPColl(Ind), False)
            Next
        End If
        For Each CtoData In oCavDataToColl
            ' Virtual cavities have no sketch to edit. Their center is shifted by the stored
            ' vector and the cavity is moved directly.
            If CtoData.IsVirtual Then

                If CtoData.CavityCenterModelCord(ordCavCenter) = False Then

                End If

                TransLenVector = TransVectColl(CtoData.swFeature.Name)
                ordCavCenter = ordCavCenter.AddVector(TransLenVector)
                CtoData.MoveCavity(ordCavCenter, CtoData.IsSunCavity)

            Else

                ' Footprints that are hole-wizard cavities, or have a circle version of 6 or more,
                ' move through their footprint selection sketch. Other footprints move through the
                ' cavity selection sketch. When CavityID differs from FootPrintID, the sketch is
                ' taken from the parent cavity instead.
                If CtoData.IsFootPrint And (CtoData.IsAdvanceHoleCavity = True Or evaluateCircleDia(CtoData.CavityVersion) >= 6) Then

                    If Not CtoData.CavityID = CtoData.FootPrintID Then
                        CtoData.GetFootPrintParentCavity(oCavTo)
                        oCavDataTo = New CavityData(swApp, oCavTo, partDoc, LengthUnit)
                        If oCavDataTo.PrepareCavityForRead Then oCavDataTo.GetFootPrintSelectionSketch(oSketch)
                        oCavTo = Nothing
                        oCavDataTo = Nothing
                    Else
                        CtoData.GetFootPrintSelectionSketch(oSketch)
                    End If
                ElseIf CtoData.IsFootPrint Then
                    If Not CtoData.CavityID = CtoData.FootPrintID Then
                        CtoData.GetFootPrintParentCavity(oCavTo)
                        oCavDataTo = New CavityData(swApp, oCavTo, partDoc, LengthUnit)
                        If oCavDataTo.PrepareCavityForRead Then oCavDataTo.GetCavitySelectionSketch(oSketch)
                        oCavTo = Nothing
                        oCavDataTo = Nothing
                    Else
                        CtoData.GetCavitySelectionSketch(oSketch)

                    End If
                Else
                    CtoData.GetCavitySelectionSketch(oSketch)
                    ' For a hole-wizard sun cavity, the ProfileFeature parent of the selection
                    ' sketch is used instead; if there are several, the last one found wins.
                    If CtoData.IsSunCavity Then
                        Dim oSkNew As Feature = oSketch
                        If CtoData.IsSunCavity And CtoData.IsAdvanceHoleCavity = True Then
                            Dim svP As Object() = oSkNew.GetParents
                            For Each Feat As Feature In svP
                                If Feat.GetTypeName.ToUpperInvariant = "ProfileFeature".ToUpperInvariant Then
                                    oSketch = Feat.GetSpecificFeature2
                                End If
                            Next
                        End If
                    End If
                End If
                ' The stored vector is in model space. Multiplying it by the sketch's
                ' model-to-sketch transform gives its sketch components. For these footprints the
                ' whole sketch is translated from its first point by the X and Y components.
                If CtoData.IsFootPrint And (CtoData.IsAdvanceHoleCavity = True Or evaluateCircleDia(CtoData.CavityVersion) >= 6) Then
                    swMthXf = oSketch.ModelToSketchTransform
                    TransLenVector = TransVectColl(CtoData.swFeature.Name)
                    TransLenVector = TransLenVector.MultiplyTransform(swMthXf)
                    SkPtArr = oSketch.GetSketchPoints
                    swSketchPt = SkPtArr(0)
                    swFeature = oSketch
                    swFeature.Select2(False, 0)

                    partDoc.EditSketch()
                    partDoc.SketchModifyTranslate(swSketchPt.X, swSketchPt.Y, TransLenVector.ArrayData(0), TransLenVector.ArrayData(1))

                Else
                    swMthXf = oSketch.ModelToSketchTransform
                    TransLenVector = TransVectColl(CtoData.swFeature.Name)
                    TransLenVector = TransLenVector.MultiplyTransform(swMthXf)
                    SkPtArr = oSketch.GetSketchPoints


                    swSketchPt = SkPtArr(0)

                    swFeature = oSketch
                    swFeature.Select2(False, 0)

                    partDoc.EditSketch()
                    ' Other sketches move only their first point, by all three components. A fully
                    ' or over-constrained sketch is left as it is.
                    If oSketch.GetConstrainedStatus = swConstrainedStatus_e.swFullyConstrained Or oSketch.GetConstrainedStatus = swConstrainedStatus_e.swOverConstrained Then

                    Else
                        '=======================================================================================================================
                        If swSketchPt.SetCoords(swSketchPt.X + TransLenVector.ArrayData(0), swSketchPt.Y + TransLenVector.ArrayData(1), _
                                                    swSketchPt.Z + TransLenVector.ArrayData(2)) Then
                        Else
                            ' If the point refuses to move, the sketch is closed and every
                            ' document setting changed above is restored. The undo record is
                            ' finished before the error is reported, so the tree and graphics are
                            ' not left disabled.
                            partDoc.SketchManager.InsertSketch(True)
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            partDoc.ActiveView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AlignCavities"))
                            MsgBox(resManager.GetString("ErrorOccuredInMovingThePointForCavity") & CtoData.ComponentID & resManager.GetString("AS4"), MsgBoxStyle.Critical, "MDTools")
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next
        If oSuprressedFPColl.Count > 0 And oCavDataWith.IsVirtual = False Then
            For Ind = 1 To oSuprressedFPColl.Count
                oLVar.SuppressUnSuppressCavityOrFP(swApp, oSuprressedFPColl(Ind), False)
            Next
        End If
        ' One rebuild applies all sketch edits. Each To feature that then reports an error goes to
        ' the layout helper for repair. Otherwise the first failing feature in the block, if there
        ' is one, is handled the same way.
        partDoc.EditRebuild3()
        For Each CtoData In oCavDataToColl
            If CtoData.swFeature.GetErrorCode <> swFeatureError_e.swFeatureErrorNone Then
                If oLVar Is Nothing Then oLVar = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                oLVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, CtoData.swFeature, CtoData.swFeature.Name, False)
            Else
                Dim FailedToCreateCavity As Boolean = False
                If oLVar Is Nothing Then oLVar = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                Dim sFeatureName As String = oLVar.GetFeatureFailedInBlock(swApp, partDoc, FailedToCreateCavity)
                If Not sFeatureName Is Nothing And sFeatureName <> "" Then
                    oLVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, CtoData.swFeature, sFeatureName, FailedToCreateCavity)
                End If
            End If
        Next

        partDoc.FeatureManager.EnableFeatureTree = True
        partDoc.FeatureManager.EnableFeatureTreeWindow = True

        partDoc.ActiveView.EnableGraphicsUpdate = True

        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True

        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AlignCavities"))

        ' In virtual mode the undo history is cleared after the record is closed.
        If VESTReadCavityData980.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, partDoc, False) = True Then
            partDoc.ClearUndoList()
        End If

        Dim oCoordColl As Collection = New Collection
        Dim IsDrawChanges As Boolean = False

        Dim IsStampingAttached As Boolean = False
        Dim IsMakeBom As Boolean

        ' CtoData still holds the last cavity of the loop, so the flags come from that cavity
        ' alone. A footprint sets BOM, Free6 equal to "1" marks label changes, a positive beta
        ' angle is flagged, and attached undercuts set IsMakeBom.
        If Not CtoData.IsVirtual Then
            If Not BOM Then BOM = CtoData.IsFootPrint
            If Not LableChanges Then LableChanges = IIf(CtoData.Free6 = "1", True, False)

            If Not IsAngleBeta Then
                Dim dAngleB As Double = EvaluateToDoubleT(CtoData.AngleBeta)
                If dAngleB > 0 Then IsAngleBeta = True
            End If

            If Not IsMakeBom Then
                Dim oColl As Collection = New Collection
                oColl = CtoData.GetUndercutsAttachedWithThisCavity
                If Not oColl Is Nothing Then
                    If oColl.Count > 0 Then
                        IsMakeBom = True
                    End If
                End If
            End If

            Try
                ' A change identifier that contains N or T already counts as stamping. Otherwise
                ' the layout helper checks for stamping attached to the cavity or footprint. Any
                ' error here just leaves the flag False.
                Dim TolerenceString As String = DrawingAnnotations.GetChangeIdentifierValue(partDoc)
                If TolerenceString <> "" AndAlso (TolerenceString.Contains("N") Or TolerenceString.Contains("T")) Then
                    IsStampingAttached = True
                    TolerenceString = Nothing
                Else
                    Dim oLVar As New LayoutVariables(swApp, partDoc)
                    Dim oPlaceStampingColl As Collection = New Collection
                    If oLVar.IsStampingAttachedToCavityOrFP(CtoData, oPlaceStampingColl) Then
                        IsStampingAttached = True
                    End If
                    oPlaceStampingColl = Nothing
                End If

            Catch ex As Exception

            End Try

            DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.ALL, BOM, LableChanges, IsAngleBeta, False, IsStampingAttached, IsMakeBom, IsStampingAttached, False)
        End If

        swMthXf = Nothing
        swSketchPt = Nothing
        swFeature = Nothing
        oCavTo = Nothing
        oCavDataTo = Nothing
        ' The multiple-selection choice is saved so the dialog opens the same way next time.
        My.Settings.AlignMultiple = chkMultiple.Checked
        My.Settings.Save()
        Close()

    End Sub

    Private Sub frmAllignCavity_Load( _
    ByVal eventSender As System.Object, _
    ByVal eventArgs As System.EventArgs) _
    Handles MyBase.Load

        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        Try
            SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception
        End Try
        ' Cavity selection filters are applied here. The To toggle starts checked, so the first
        ' pick fills the To set.
        SetCavitySelectionFilters(swApp)
        isCancel = False
        cmdCavityTo.Checked = True
        swApp.ActiveDoc.SetPickMode()
        chkMultiple.Checked = My.Settings.AlignMultiple
    End Sub

    ''' <summary>
    ''' Releases everything the dialog holds: it restores selection filters, clears the selection,
    ''' removes the triad and previews, empties the collections and drops document references. It
    ''' then disposes the form and resets the single instance so GetInstance can create a new one;
    ''' an error on the way still resets myInstance.
    ''' </summary>
    Private Sub frmAllignCavity_FormClosed( _
        ByVal eventSender As System.Object, _
        ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) _
        Handles MyBase.FormClosed
        Try
            isCancel = True ' If click on close btn(on form) then no need to take other selection
            If Not swApp Is Nothing Then
                SetForegroundWindow(swApp.Frame.GetHwnd())
                ResetSelectionFilters(swApp)
            End If
            If Not partDoc Is Nothing Then partDoc.ClearSelection2(True)
            oNewCavityCenter = Nothing

            If Not oCoordinateSystem Is Nothing Then
                oCoordinateSystem.CleanUP()
            End If
            oCoordinateSystem = Nothing
            ClearGraphicColl()
            Try
                TransVectColl.Clear()
                TransVectColl = Nothing
            Catch ex As Exception

            End Try
            If Not oCavDataToColl Is Nothing Then
                oCavDataToColl.Clear()
                oCavDataToColl = Nothing
            End If
            oCavDataWith = Nothing
            partDoc = Nothing
            oSketch = Nothing
            oCavWith = Nothing
            If Not oCavToColl Is Nothing Then
                oCavToColl.Clear()
                oCavToColl = Nothing
            End If
            oUtil = Nothing
            swApp = Nothing
            swSelMgr = Nothing
            swMathUtil = Nothing
            resManager = Nothing
            myInstance.Dispose()
            MyBase.Dispose()
            myInstance = Nothing
            oPartDoc = Nothing
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Routes each new selection in the part to the To handler when its toggle is on, or else to
    ''' the With handler when that one is on. With neither toggle checked, picks are ignored.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If cmdCavityTo.Checked = True Then
            cmdCavityTo_CheckedChanged()
        Else
            If cmdCavityWith.Checked = True Then
                cmdCavityWith_CheckedChanged()
            End If
        End If
    End Function

#End Region

#Region "Speed up"

    ''' <summary>
    ''' KeyDown records the key and the shift state first. KeyPress then maps Enter to OK, Tab to
    ''' moving focus (backwards when Shift is held) and Escape to Cancel.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                    Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Return Then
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

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                    Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

#End Region

#Region "Button Function"
    ''' <summary>
    ''' Takes focus whenever the mouse enters the form, so the key handlers above work without a
    ''' click.
    ''' </summary>
    Private Sub frmAllignCavity_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.MouseEnter
        Me.Focus()
    End Sub

    ''' <summary>
    ''' The destination label switches between singular and plural wording to match the
    ''' multiple-selection mode.
    ''' </summary>
    Private Sub chkMultiple_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkMultiple.CheckedChanged
        If chkMultiple.Checked Then
            lblDestination.Text = resManager.GetString("TheseCavities")
        Else
            lblDestination.Text = resManager.GetString("ThisCavity")
        End If
    End Sub

#End Region

#Region "Defined Functions"
    ''' <summary>
    ''' Shared, so it replaces the resource manager for every instance. DisplayForm passes the
    ''' current one back in before showing.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        ' Set the resource manager to be used so this form will appear to be in the same language as the application.
        resManager = oResourceManager
    End Sub
#End Region

#Region "Check Box Apearance"
    ''' <summary>
    ''' These designer-event handlers only restyle the toggle. Selection handling is done by the
    ''' parameterless overloads that NewSelectionNotify calls.
    ''' </summary>
    Private Sub cmdCavityTo_CheckedChanged(sender As Object, e As EventArgs) Handles cmdCavityTo.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(cmdCavityTo)
    End Sub

    Private Sub cmdCavityWith_CheckedChanged(sender As Object, e As EventArgs) Handles cmdCavityWith.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(cmdCavityWith)
    End Sub
#End Region

End Class
