' Lets the user show or hide ID notes on cavities of the active SolidWorks part, choosing cavities
' either by the face they lie on (six check boxes) or one at a time by clicking in the model.
' Chosen cavities build up in selectedCavities. UpdateDisplay adds the face-matched cavities and
' calls showHideCavityID for each one, which reads the cavity data, picks the label text from the
' chosen ID option, finds a center point and calls drawOrDeleteNote to insert, update or delete a
' tagged note. Click picking is driven by the part's NewSelectionNotify event while the cavity
' toggle is checked. Only one form exists at a time through GetInstance, and closing it restores
' selection filters, releases the SolidWorks objects and clears the shared instance.
Option Strict Off
Option Explicit On

Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.classes
Imports VestLocalization
Imports System.Windows.Forms.Integration


Partial Public Class frmShowID
    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so that each selection change in the part reaches
    ''' oPartDoc_NewSelectionNotify; it is set from the session's active document, not from the
    ''' oDocument argument.
    ''' </summary>
    Private WithEvents partDoc As PartDoc
    Private swApp As SldWorks
    Private modelDoc As ModelDoc2
    Private swSelMgr As SelectionMgr
    Private swMathUtil As MathUtility
    Private modelView As ModelView
    ''' <summary>
    ''' Items to label or unlabel on the next Show or Hide, added by face in UpdateDisplay and by
    ''' clicking in cmdCavity_CheckStateChanged; UpdateDisplay empties it when it finishes.
    ''' </summary>
    Private selectedCavities As Collection
    Private lengthUnit As swLengthUnit_e
    Dim bFlag As Boolean
    Dim bFlag1 As Boolean
    Dim layoutVariable As classes.LayoutVariables
    ''' <summary>
    ''' Font settings captured in cmdFont_Click; drawOrDeleteNote applies them only after
    ''' invActivated has been set.
    ''' </summary>
    Dim isBold As Boolean
    Dim fontName As String
    Dim fontSize As Integer
    Dim isItalic As Boolean
    Dim fontColor As Integer
    ''' <summary>
    ''' Becomes True once a font has been chosen; until then, notes keep the document's default text
    ''' format.
    ''' </summary>
    Dim invActivated As Boolean
    Dim enableSelectionThruTransparency As Boolean
    Dim currentSelectionFilters As Object
    Dim currentSelectionFilterStatus As Boolean
    ''' <summary>
    ''' The single live form; GetInstance creates one only while this is Nothing, and FormClosed
    ''' sets it back to Nothing.
    ''' </summary>
    Private Shared myInstance As frmShowID
    Private accessCode As String
    Private partName As String
    ''' <summary>
    ''' Shared by all instances; the constructor creates one only if SetResourceManager has not
    ''' supplied it, and FormClosed clears it.
    ''' </summary>
    Private Shared resManager As ResManager
    ''' <summary>
    ''' Read from the layout on load; when it is set, o-rings are matched to a face through their
    ''' parent cavity, and otherwise o-rings are never chosen by face.
    ''' </summary>
    Private IsSeprateOringID As Boolean

    ''' <summary>
    ''' Localizes the control texts and tooltips, then caches the session objects used later for
    ''' selection, geometry and display.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
        swApp = value
        modelDoc = oDocument
        partDoc = swApp.ActiveDoc
        swSelMgr = modelDoc.SelectionManager
        swMathUtil = swApp.GetMathUtility
        modelView = modelDoc.ActiveView
        lengthUnit = nLengthUnit
        selectedCavities = New Collection
        layoutVariable = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, modelDoc)
        ' Filter application is switched off first, so the filter list and apply flag stored next
        ' are read after that change.
        swApp.SetApplySelectionFilter(False)
        currentSelectionFilters = swApp.GetSelectionFilters
        currentSelectionFilterStatus = swApp.GetApplySelectionFilter

    End Sub

    ''' <summary>
    ''' Hands out a new form only when none exists; a second call while one is open returns Nothing,
    ''' so callers must check the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmShowID
        If (myInstance Is Nothing) Then
            myInstance = New frmShowID(value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Private Sub frmShowID_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

       
    End Sub

    ''' <summary>
    ''' Resets the pick list, places the dialog, extracts the bare part name, applies cavity
    ''' selection filters and starts with the face boxes set by the Select All logic.
    ''' </summary>
    Private Sub frmShowID_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        selectedCavities = New Collection
        isCancel = False
        ' Placing the dialog is best effort; a failure is ignored and loading goes on.
        Try
            CommonFunctions.SetDialogPosition(Me, swApp, True, False)
        Catch ex As Exception

        End Try

        ' Example: a path ending in \Parts\Block.A.SLDPRT gives "Block.A.SLDPRT" after the last
        ' backslash, then "Block" before the first dot; a name with no dot is kept whole.
        Dim pathList As Object = Split(modelDoc.GetPathName, "\")
        partName = pathList(UBound(pathList))
        pathList = Split(partName, ".")
        partName = pathList(0)
        pathList = Nothing

        CommonFunctions.SetCavitySelectionFilters(swApp)

        ' When the button shows the SelectAll text, this ticks all six face boxes, turns off click
        ' picking and relabels the button to None.
        selectAllButton_Click(selectAllButton, New System.EventArgs())

        ' Reads the layout's separate o-ring ID setting once per load, for use in
        ' selectCavitiesOnThisFace.
        Dim tempLayout As New classes.LayoutVariables(swApp, partDoc)
        IsSeprateOringID = tempLayout.IsSeparateIDForOring
        tempLayout = Nothing

    End Sub
    ''' <summary>
    ''' Shows the form modeless, with the SolidWorks main window as its owner.
    ''' </summary>
    Shadows Sub ShowForm()
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    ''' <summary>
    ''' Runs one Show (True) or Hide (False) pass: it resets edge display on the picked cavities,
    ''' adds cavities on the ticked faces, labels or unlabels every collected item inside one undo
    ''' record, and then empties the list.
    ''' </summary>
    Private Sub UpdateDisplay(ByVal ShowOrHide As Boolean)
        ' Lets pending window messages, such as repaints, run before the model work starts.
        System.Windows.Forms.Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Dim myFeature As Feature
        Dim faceFilter As Boolean = True
        Dim faceArray As Collection
        Dim feat As Feature
        Dim face As Object
        Dim edge As Object
        Dim singleFace As Face2
        Dim singleEdge As Edge
        Dim fIndex As Integer
        Dim eIndex As Integer
        Dim fNameIndex As Integer
        Dim fm As FeatureManager
        Dim index As Integer
        Dim vTemp As Object

        ' Calls Display with False on every edge of every face of the features already listed, the
        ' same reset done on close; errors are ignored so the pass still goes ahead.
        Try
            If selectedCavities IsNot Nothing Then
                For i = 1 To selectedCavities.Count Step 1
                    feat = selectedCavities(i)
                    face = feat.GetFaces
                    For fIndex = LBound(face) To UBound(face) Step 1
                        singleFace = face(fIndex)
                        edge = singleFace.GetEdges
                        For eIndex = LBound(edge) To UBound(edge) Step 1
                            singleEdge = edge(eIndex)
                            singleEdge.Display(1, 1, 1, 1, False)
                            singleEdge = Nothing
                        Next
                        singleFace = Nothing
                    Next
                    feat = Nothing
                Next
            End If
        Catch ex As Exception

        End Try

        ' Fetches every cavity in the document once per pass, and each ticked face then filters
        ' from this one list.
        If faceArray Is Nothing Then
            faceArray = layoutVariable.GetAllCavityCollection(swApp, modelDoc, False, CType(-1, swLengthUnit_e))
        End If

        ' The letters A to F stand for the top, front, bottom, left, right and back faces as
        ' ApparentFaceLocation reports them. Items are appended without a duplicate check, and a
        ' repeat leads drawOrDeleteNote to update the existing note on show or to find none left
        ' to delete on hide.
        If topCheckBox.Checked Then

            selectCavitiesOnThisFace(faceArray, "A")
        End If
        'front face
        If frontCheckBox.Checked Then

            selectCavitiesOnThisFace(faceArray, "B")
        End If

        'bottom face
        If bottomCheckBox.Checked Then

            selectCavitiesOnThisFace(faceArray, "C")
        End If
        'left face
        If leftCheckBox.Checked Then

            selectCavitiesOnThisFace(faceArray, "D")
        End If

        'right face
        If rightCheckBox.Checked Then

            selectCavitiesOnThisFace(faceArray, "E")
        End If

        'back face
        If BackCheckBox.Checked Then

            selectCavitiesOnThisFace(faceArray, "F")
        End If


        ' Everything up to FinishRecordingUndoObject becomes one undo step, named by the localized
        ' ShowHideCavityID string.
        modelDoc.Extension.StartRecordingUndoObject()
        fm = modelDoc.FeatureManager

        modelView.SuppressWaitCursorDuringRedraw = False
        'Turn off the command manager to increase speed
        modelDoc.SetAddToDB(True)
        modelDoc.SetDisplayWhenAdded(False)


        ' Turn graphics redraw OFF during this macro to make the macro faster
        fm.EnableFeatureTree = False
        fm.EnableFeatureTreeWindow = False
        modelView.EnableGraphicsUpdate = False

        Dim featureCount As Integer
        featureCount = selectedCavities.Count
        For index = 1 To featureCount Step 1
            vTemp = selectedCavities(index)

            ' A feature whose name contains BHGroup is a group, so its unique member cavities are
            ' labelled one by one instead of the group itself.
            If vTemp.Name.Contains("BHGroup") Then
                Dim AllReveFeatureInGroup As New Collection
                AllReveFeatureInGroup = CommonFunctions.GetUniqueCavitiesFaceFromGroupBHFeature(swApp, vTemp)
                For Each item In AllReveFeatureInGroup
                    showHideCavityID(item, ShowOrHide)
                Next
            Else
                showHideCavityID(vTemp, ShowOrHide)
            End If

            vTemp = Nothing
        Next index
        ' Turn graphics redraw on
        fm.EnableFeatureTree = True
        fm.EnableFeatureTreeWindow = True

        modelView.EnableGraphicsUpdate = True


        modelDoc.SetDisplayWhenAdded(True)
        modelDoc.SetAddToDB(False)
        modelView.SuppressWaitCursorDuringRedraw = True
        modelDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ShowHideCavityID"))
        fm = Nothing
        myFeature = Nothing
        ' After this, the next Show or Hide starts only from the check boxes and from new clicks.
        selectedCavities.Clear()
    End Sub
   
    ''' <summary>
    ''' Appends to selectedCavities each cavity whose face letter equals faceName. O-rings count
    ''' only when IsSeprateOringID is on, and then by the face of their parent cavity, found through
    ''' the GUID held in Free1.
    ''' </summary>
    Private Sub selectCavitiesOnThisFace(ByRef cavities As Collection, ByVal faceName As String)
        Dim cavityData As classes.CavityData
        Dim index As Integer


        For index = 1 To cavities.Count Step 1

            cavityData = New classes.CavityData(swApp, cavities(index), modelDoc, lengthUnit)
           
            ' The type is compared case-insensitively, but the location is upper-cased before it
            ' is compared with faceName, so callers must pass an upper-case letter.
            If (cavityData.CavityType.ToUpperInvariant() <> "ORing".ToUpperInvariant()) Then
                If (cavityData.ApparentFaceLocation.ToUpperInvariant() = faceName) Then
                    selectedCavities.Add(cavities(index))
                End If

            ElseIf (cavityData.CavityType.ToUpperInvariant() = "ORing".ToUpperInvariant()) And IsSeprateOringID Then
                Dim oringID As String = cavityData.Free1
                Dim oringData As classes.CavityData
                oringData = GetParentCavityData(oringID)
                ' An o-ring whose parent is not found has no face to be placed by, and is left out.
                If oringData IsNot Nothing AndAlso (oringData.ApparentFaceLocation.ToUpperInvariant() = faceName) Then
                    selectedCavities.Add(cavities(index))
                End If

            End If


            cavityData = Nothing
        Next index


    End Sub
    ''' <summary>
    ''' Looks up a cavity in the active document by GUID through a new LayoutVariables object; when
    ''' nothing matches, the function ends without a Return and yields Nothing.
    ''' </summary>
    Private Function GetParentCavityData(ByVal ParentID As String) As classes.CavityData
        Dim cavity As classes.CavityData
        Dim lv As New classes.LayoutVariables(swApp, CType(swApp.ActiveDoc, ModelDoc2))
        Dim oringData As classes.CavityData

        oringData = lv.GetCavityDataWithGUID(swApp, CType(swApp.ActiveDoc, ModelDoc2), ParentID)
        If oringData IsNot Nothing Then
            cavity = oringData
            Return cavity
        Else
            oringData = Nothing
        End If

        lv = Nothing
    End Function

    ''' <summary>
    ''' On show, it reuses the note whose tag matches tagName (trimmed, case-normalized) or inserts
    ''' a new one at the cavity center, then sets its text, format and position. On hide, it deletes
    ''' the first note whose tag equals tagName exactly. Either way, it redraws and clears the
    ''' selection.
    ''' </summary>
    Private Sub drawOrDeleteNote(ByRef portName As String, ByVal tagName As String, ByRef cavityCenter As MathPoint, ByVal face As Face2, ByVal ShowOrHide As Boolean, Optional ByVal ischildCavity As Boolean = False)
        Dim textFormat As TextFormat
        Dim i As Short
        Dim annotations As Object
        Dim note As Note
        Dim annotation As Annotation
        Dim noteAlreadyExist As Boolean

        If ShowOrHide Then
            noteAlreadyExist = False
            ' Scanning for an existing tag means a second Show replaces the label text instead of
            ' stacking a duplicate note.
            annotations = modelDoc.Extension.GetAnnotations()
            If annotations IsNot Nothing Then
                For i = 0 To UBound(annotations)
                    annotation = annotations(i)
                    If CType(annotation.GetType(), swAnnotationType_e) = swAnnotationType_e.swNote Then

                        note = annotation.GetSpecificAnnotation
                        If (CommonFunctions.UCaseN(Trim(note.TagName)) = CommonFunctions.UCaseN(Trim(tagName))) Then
                            noteAlreadyExist = True
                            Exit For
                        End If
                    End If
                Next i
            End If

            If Not noteAlreadyExist Then
                ' InsertNote attaches to the current selection, so the point at the cavity center
                ' is selected first; the tag set next lets later calls find this note.
                modelDoc.Extension.SelectByID2("", "EXTSKETCHPOINT", cavityCenter.ArrayData(0), cavityCenter.ArrayData(1), cavityCenter.ArrayData(2), False, 0, Nothing, 0)
                note = modelDoc.InsertNote(portName)
                If note IsNot Nothing Then
                    note.TagName = tagName
                    annotation = note.GetAnnotation
                End If
                
            Else
                modelDoc.Extension.SelectByID2("", "EXTSKETCHPOINT", cavityCenter.ArrayData(0), cavityCenter.ArrayData(1), cavityCenter.ArrayData(2), False, 0, Nothing, 0)
                ' Here note is the one found in the scan, so its text and tag are rewritten in
                ' place.
                If note IsNot Nothing Then
                    Call note.SetText(portName)
                    note.TagName = tagName
                    annotation = note.GetAnnotation
                End If
            End If

            If annotation IsNot Nothing Then
                textFormat = annotation.GetTextFormat(0)
                ' Without a chosen font, SetTextFormat is called with its use-document-default
                ' flag set to True.
                If invActivated Then
                    textFormat.TypeFaceName = fontName
                    textFormat.Bold = isBold
                    textFormat.Italic = isItalic
                    ' The height scales linearly with the dialog's point size; for example, 13 ×
                    ' 0.000269230… ≈ 0.0035.
                    textFormat.CharHeight = 0.0002692307692307692 * fontSize
                    annotation.Color = fontColor
                    annotation.SetTextFormat(0, False, textFormat)
                Else
                    annotation.SetTextFormat(0, True, textFormat)
                End If
                ' The first argument False turns the leader off, so only the text is shown.
                annotation.SetLeader2(False, 0, True, True, False, False)
                If Not ischildCavity Then
                    annotation.SetPosition(cavityCenter.ArrayData(0), cavityCenter.ArrayData(1), cavityCenter.ArrayData(2))
                Else
                    ' Offset labels move by 0.005 on each axis; for example, a center at (0.01,
                    ' 0.02, 0) places the note at (0.015, 0.025, 0.005).
                    annotation.SetPosition(cavityCenter.ArrayData(0) + 0.005, cavityCenter.ArrayData(1) + 0.005, cavityCenter.ArrayData(2) + 0.005)
                End If
                textFormat = Nothing
            End If
        Else
            'delete notes
            annotations = modelDoc.Extension.GetAnnotations()

            If annotations IsNot Nothing Then
                For i = 0 To UBound(annotations)
                    annotation = annotations(i)
                    If CType(annotation.GetType(), swAnnotationType_e) = swAnnotationType_e.swNote Then

                        note = annotation.GetSpecificAnnotation
                        ' Unlike the show path, this match is exact and case-sensitive, and only
                        ' the first matching note is deleted.
                        If (note.TagName = tagName) Then

                            Call annotation.Select3(False, Nothing)
                            Call modelDoc.Extension.DeleteSelection2(1)

                            Exit For
                        End If
                    End If
                Next i
            End If

        End If

        Dim featureMaxExtents(3) As Long
        ' The maximum extent box should be the bounding box to speed up the graphic redraw.
        featureMaxExtents(0) = 10
        featureMaxExtents(1) = 10
        featureMaxExtents(2) = 20
        featureMaxExtents(3) = 20

        modelView.GraphicsRedraw(featureMaxExtents)

        modelDoc.ClearSelection2(True)
        annotation = Nothing
        note = Nothing
        face = Nothing
        textFormat = Nothing
    End Sub
    ''' <summary>
    ''' Stores the font name, style and size for later notes and sets invActivated; any error jumps
    ''' to the label and is cleared. The dialog result is not checked, so the dialog's current font
    ''' is copied even when it is closed without choosing.
    ''' </summary>
    Private Sub cmdFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFont.Click
        On Error GoTo Error_Renamed
        CommonDialog1Font.ShowEffects = True
        Call CommonDialog1Font.ShowDialog()
        fontName = CommonDialog1Font.Font.Name
        isBold = CommonDialog1Font.Font.Bold
        isItalic = CommonDialog1Font.Font.Italic
        fontSize = CommonDialog1Font.Font.Size
        ' The color comes from CommonDialog1Color, not the font dialog, and is converted to the
        ' OLE integer form that annotation.Color takes.
        fontColor = System.Drawing.ColorTranslator.ToOle(CommonDialog1Color.Color)
        invActivated = True
Error_Renamed:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Labels or unlabels one cavity: it builds the CavityData, picks the label text, finds the
    ''' center and face, briefly unblanks footprint sketches, calls drawOrDeleteNote and blanks the
    ''' sketches again. Any exception shows its message and ends work on this item only, so the
    ''' caller's loop continues.
    ''' </summary>
    Private Sub showHideCavityID(ByVal revFeature As Object, ByVal ShowOrHide As Boolean)
        Try
            Dim currentSketch As Sketch
            Dim faceOfCavity As Face2
            Dim boolstatus As Boolean
            Dim skCount As Short
            Dim index As Integer
            Dim tempCavityData As classes.CavityData
            Dim oringD As classes.CavityData

            Dim nullMathPoint As MathPoint
            Dim revolvedInstanceCallout As Feature
            Dim portName As String
            Dim facecavity As Face2

            Dim ch As New Collection
            Dim isCavityCreatedInSection As Boolean = False
            ' Reading the object as a feature is tried first; if that throws, it is read as a
            ' face, which marks a cavity created in a section.
            Try

                tempCavityData = New classes.CavityData(swApp, revFeature, modelDoc, lengthUnit)
                isCavityCreatedInSection = False
            Catch ex As Exception
                facecavity = revFeature
                tempCavityData = New classes.CavityData(facecavity, swApp, lengthUnit, modelDoc)
                revFeature = facecavity
                isCavityCreatedInSection = True
            End Try

            Dim canUtilityObj As New classes.Utility

            ' Cavities that cannot be prepared for reading, and built-in ones, are skipped with no
            ' message.
            If (tempCavityData.PrepareCavityForRead = True) Then

                If tempCavityData.IsBulitInUC Then Exit Sub
                ' Label text by option: the component ID (footprints use the feature name, or
                ' DisplayName when built from a face; o-rings drop _ORING, so P1_ORING becomes
                ' P1), the machining ID, or otherwise the port application name for footprints
                ' other than BH and LP. An empty label skips drawOrDeleteNote, so Hide also leaves
                ' such a cavity alone.
                If (optCompID.Checked = True) Then
                    If (tempCavityData.IsFootPrint = True) Then
                        If (isCavityCreatedInSection) Then
                            portName = tempCavityData.DisplayName
                        Else
                            portName = revFeature.Name
                        End If

                    Else
                        If (tempCavityData.CavityType.ToUpperInvariant() = "ORING".ToUpperInvariant()) Then
                            portName = tempCavityData.ComponentID
                            If portName.Contains("_ORING") Then
                                portName = portName.Replace("_ORING", "")
                            End If
                        Else
                            portName = tempCavityData.ComponentID
                        End If
                    End If

                ElseIf (optMachiningID.Checked = True) Then
                    portName = tempCavityData.CavityIDMachining

                Else
                    If (tempCavityData.IsFootPrint = True) Then
                        If (CommonFunctions.UCaseN(Trim(tempCavityData.CavityType)) <> "BH" And CommonFunctions.UCaseN(Trim(tempCavityData.CavityType)) <> "LP") Then
                            portName = tempCavityData.PortApplicationName
                        Else
                            portName = ""
                        End If
                    Else
                        portName = ""
                    End If
                End If
                ' An o-ring takes its face and center from its parent, found by the GUID in Free1;
                ' if no parent is found, the call throws and the outer Catch reports it.
                If (tempCavityData.CavityType.ToUpperInvariant() = "ORing".ToUpperInvariant()) Then
                    oringD = GetParentCavityData(tempCavityData.Free1)
                    oringD.GetCavityFace(faceOfCavity)
                Else
                    tempCavityData.GetCavityFace(faceOfCavity)
                End If
                ' The center comes from CavityCenterModelCord, where a failure stops with a
                ' message, unless IsSunCavity is set; in that case it is a point on the cavity
                ' face.
                If Not (tempCavityData.IsSunCavity) Then
                    If (tempCavityData.CavityType.ToUpperInvariant() = "ORing".ToUpperInvariant()) Then

                        If Not (oringD.CavityCenterModelCord(nullMathPoint)) Then
                            MsgBox(resManager.GetString("TheCavityCenterCouldNotBeFound"), vbCritical, "MDTools")
                            Exit Sub
                        End If
                    Else

                        If Not (tempCavityData.CavityCenterModelCord(nullMathPoint)) Then
                            MsgBox(resManager.GetString("TheCavityCenterCouldNotBeFound"), vbCritical, "MDTools")
                            Exit Sub
                        End If
                        If (tempCavityData.IsFootPrint = True) Then
                            ' For a footprint whose FootPrintID differs from its CavityID, the
                            ' selection sketch is put in ch (skipping a name already there) and
                            ' unblanked while the note is placed, then blanked again below.
                            If (tempCavityData.FootPrintID <> tempCavityData.CavityID) Then
                                tempCavityData.GetFootPrintSelectionSketch(currentSketch)
                                If currentSketch IsNot Nothing Then
                                    revolvedInstanceCallout = currentSketch
                                    'Get only visualized hide sketch outside canvas
                                    boolstatus = True
                                    skCount = 1
                                    While boolstatus And skCount <= ch.Count
                                        If (CommonFunctions.UCaseN(Trim(ch.Item(skCount).Name)) = CommonFunctions.UCaseN(Trim(revolvedInstanceCallout.Name))) Then
                                            boolstatus = False
                                        End If
                                        skCount = skCount + 1
                                    End While

                                    If (boolstatus) Then
                                        ch.Add(revolvedInstanceCallout)
                                    End If

                                End If

                                For index = 1 To ch.Count
                                    modelDoc.Extension.SelectByID2(ch(index).Name, "SKETCH", nullMathPoint.ArrayData(0), nullMathPoint.ArrayData(1), nullMathPoint.ArrayData(2), False, 0, Nothing, 0)
                                    modelDoc.UnblankSketch()
                                Next

                                modelDoc.Extension.SelectByID2(CObj(currentSketch).Name, "SKETCH", nullMathPoint.ArrayData(0), nullMathPoint.ArrayData(1), nullMathPoint.ArrayData(2), False, 0, Nothing, 0)
                                modelDoc.UnblankSketch()
                            End If

                        End If
                    End If
                Else
                    Dim getCenterOfCavityData As classes.CavityData

                    getCenterOfCavityData = tempCavityData
                    nullMathPoint = getCenterOfCavityData.getCavityCenterPointOnFace(swApp.GetMathUtility)


                End If

                Dim tagNAME As String
                ' The tag is ID plus the cavity ID, or OringID plus it for o-rings; for example,
                ' cavity 12 gives ID12 or OringID12. Hide finds notes only by this tag.
                tagNAME = "ID" & tempCavityData.CavityID

                ' Slot, undercut and o-ring labels are placed at an offset from the center in
                ' drawOrDeleteNote.
                Dim isCavityCalloutShowOnSelf As Boolean = False
                If (tempCavityData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant()) Or (tempCavityData.CavityType.ToUpperInvariant() = "UNDERCUT".ToUpperInvariant()) Or (tempCavityData.CavityType.ToUpperInvariant() = "ORING".ToUpperInvariant()) Then
                    isCavityCalloutShowOnSelf = True
                End If
                If (tempCavityData.CavityType.ToUpperInvariant() = "ORING".ToUpperInvariant()) Then
                    tagNAME = "OringID" & tempCavityData.CavityID
                End If
                If portName <> "" Then

                    drawOrDeleteNote(portName, tagNAME, nullMathPoint, faceOfCavity, ShowOrHide, isCavityCalloutShowOnSelf)
                End If
                
                If (tempCavityData.IsFootPrint = True) Then
                    If (tempCavityData.FootPrintID <> tempCavityData.CavityID) Then

                        For index = 1 To ch.Count
                            modelDoc.Extension.SelectByID2(ch(index).Name, "SKETCH", nullMathPoint.ArrayData(0), nullMathPoint.ArrayData(1), nullMathPoint.ArrayData(2), False, 0, Nothing, 0)
                            modelDoc.BlankSketch()
                        Next

                    End If
                End If
                nullMathPoint = Nothing
            End If
            
            ch = Nothing
            currentSketch = Nothing
            faceOfCavity = Nothing

            tempCavityData = Nothing
            oringD = Nothing
            canUtilityObj = Nothing

        Catch e As Exception
            MsgBox(e.Message)
        End Try
  
    End Sub
    ''' <summary>
    ''' Runs on every selection in the part, but passes the selection on only while click picking is
    ''' checked; the function returns the Integer default, 0.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles partDoc.NewSelectionNotify
        If cmdCavity.Checked = True Then
            cmdCavity_CheckStateChanged()

        End If
    End Function


    ''' <summary>
    ''' Toggles the most recently selected cavity in selectedCavities. A match by name is removed
    ''' and unhighlighted; otherwise the cavity is highlighted and added, unless another listed item
    ''' has the same cavity ID.
    ''' </summary>
    Private Sub cmdCavity_CheckStateChanged()

        Dim swFace As Face2
        Dim revFeature As Feature
        Dim myCavityData As classes.CavityData
        If cmdCavity.Checked = True Then
            Try
                If swSelMgr Is Nothing Then Return
                If swSelMgr.GetSelectedObjectCount > 0 Then
                    ' Only the last selected item is read, so with several items selected just the
                    ' newest one counts; a face is resolved to its owning feature.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        revFeature = swFace.GetFeature
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFEATURES Then
                        revFeature = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    End If
                    If (revFeature IsNot Nothing) Then
                        ' Only RevCut (matched case-sensitively) and AdvHoleWzd (matched
                        ' case-insensitively) features that prepare for reading are accepted.
                        If (revFeature.GetTypeName = "RevCut" Or revFeature.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant) Then

                            myCavityData = New classes.CavityData(swApp, revFeature, modelDoc, lengthUnit)
                            If (myCavityData.PrepareCavityForRead) Then
                                Dim cavityLoop As Short
                                For cavityLoop = 1 To selectedCavities.Count
                                    If (revFeature.Name = selectedCavities(cavityLoop).Name) Then
                                        ' Leaving the sub right after the removal keeps the loop
                                        ' from running over the shortened list.
                                        selectedCavities.Remove(cavityLoop)
                                        CommonFunctions.RemoveHighLightFromCavity(revFeature)
                                        Exit Sub
                                    End If
                                Next
                                If Not (isFeatureAlreadySelected(revFeature)) Then
                                    If layoutVariable.HighLightCavity(swApp, revFeature, True) Then

                                    End If
                                    selectedCavities.Add(revFeature)
                                Else
                                End If
                            End If

                        End If

                    End If

                End If

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True when any listed item has the same cavity ID as feature, compared after UCaseN,
    ''' so two features that share an ID cannot both be picked.
    ''' </summary>
    Private Function isFeatureAlreadySelected(ByRef feature As Object) As Boolean
        Dim myCavityData As classes.CavityData
        Dim i As Integer
        Dim searchForCavityID As String
        Dim searchForFootPrintID As String

        myCavityData = New classes.CavityData(swApp, feature, partDoc, lengthUnit)
        With myCavityData
            searchForFootPrintID = .FootPrintID
            searchForCavityID = .CavityID
        End With
        myCavityData = Nothing

        For i = 1 To selectedCavities.Count
            myCavityData = New classes.CavityData(swApp, selectedCavities(i), partDoc, lengthUnit)
            With myCavityData
                If (CommonFunctions.UCaseN(searchForCavityID) = CommonFunctions.UCaseN(.CavityID)) Then
                    Return True
                End If
            End With
        Next

        Return False

    End Function

    ''' <summary>
    ''' Entering click mode limits picking to features and faces, switches to pick mode, unticks all
    ''' face boxes and resets the button label to SelectAll; leaving it turns filter application
    ''' off.
    ''' </summary>
    Private Sub cmdCavity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCavity.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(cmdCavity)
        If cmdCavity.Checked = True Then
            Dim filterEdge(2) As Integer
            filterEdge(1) = swSelectType_e.swSelFEATURES
            filterEdge(2) = swSelectType_e.swSelFACES
            swApp.SetUserPreferenceToggle(204, True)
            swApp.SetSelectionFilters(filterEdge, True)

            swApp.ActiveDoc.SetPickMode()
            selectAllButton.Text = resManager.GetString("SelectAll")
            frontCheckBox.Checked = False
            BackCheckBox.Checked = False
            topCheckBox.Checked = False
            bottomCheckBox.Checked = False
            leftCheckBox.Checked = False
            rightCheckBox.Checked = False
        Else
            swApp.SetApplySelectionFilter(False)
        End If
    End Sub

    ''' <summary>
    ''' The button text decides the action: the SelectAll label ticks all six boxes and leaves click
    ''' mode, any other label unticks them, and then the label swaps. Because the state is read from
    ''' the localized label, both labels must come from the same resManager strings.
    ''' </summary>
    Private Sub selectAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectAllButton.Click
        If (selectAllButton.Text = resManager.GetString("SelectAll")) Then
            frontCheckBox.Checked = True
            BackCheckBox.Checked = True
            topCheckBox.Checked = True
            bottomCheckBox.Checked = True
            leftCheckBox.Checked = True
            rightCheckBox.Checked = True

            cmdCavity.Checked = False
        Else
            frontCheckBox.Checked = False
            BackCheckBox.Checked = False
            topCheckBox.Checked = False
            bottomCheckBox.Checked = False
            leftCheckBox.Checked = False
            rightCheckBox.Checked = False
        End If

        If selectAllButton.Text = resManager.GetString("SelectAll") Then
            selectAllButton.Text = resManager.GetString("None")
        Else
            selectAllButton.Text = resManager.GetString("SelectAll")

        End If
    End Sub

    ''' <summary>
    ''' Disables the font button once the sending option becomes checked; reading Checked on an
    ''' Object relies on late binding under Option Strict Off.
    ''' </summary>
    Private Sub optHide_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If eventSender.Checked Then
            cmdFont.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the font button when the sending option becomes checked.
    ''' </summary>
    Private Sub optShow_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If eventSender.Checked Then
            cmdFont.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Removes labels from the collected cavities, then leaves click mode; UpdateDisplay has
    ''' already emptied the list.
    ''' </summary>
    Private Sub butHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butHide.Click
        UpdateDisplay(False)
        cmdCavity.Checked = False
    End Sub

    ''' <summary>
    ''' Adds or updates labels on the collected cavities, then leaves click mode.
    ''' </summary>
    Private Sub butShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butShow.Click
        UpdateDisplay(True)
        cmdCavity.Checked = False
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Teardown: it sets isCancel, returns focus to SolidWorks, restores selection filters, resets
    ''' edge display of the picked cavities, clears the selection, drops every SolidWorks reference
    ''' and clears myInstance so GetInstance can create a new form.
    ''' </summary>
    Private Sub frmShowID_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            isCancel = True

            System.Windows.Forms.Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()


            If swApp IsNot Nothing Then
                Call SetForegroundWindow(swApp.Frame().GetHwnd())
                CommonFunctions.ResetSelectionFilters(swApp)

                Try
                    Dim feat As Feature
                    Dim face As Object
                    Dim edge As Object
                    Dim singleFace As Face2
                    Dim singleEdge As Edge
                    Dim fIndex As Integer
                    Dim eIndex As Integer

                    If selectedCavities IsNot Nothing Then
                        For i = 1 To selectedCavities.Count Step 1
                            feat = selectedCavities(i)
                            face = feat.GetFaces
                            For fIndex = LBound(face) To UBound(face) Step 1
                                singleFace = face(fIndex)
                                edge = singleFace.GetEdges
                                For eIndex = LBound(edge) To UBound(edge) Step 1
                                    singleEdge = edge(eIndex)
                                    singleEdge.Display(1, 1, 1, 1, False)
                                    singleEdge = Nothing
                                Next
                                singleFace = Nothing
                            Next
                            feat = Nothing
                        Next
                    End If
                Catch ex As Exception

                End Try

            End If

            If modelDoc IsNot Nothing Then
                modelDoc.ClearSelection2(True)
            End If

            modelDoc = Nothing
            swSelMgr = Nothing
            swMathUtil = Nothing
            modelView = Nothing
            swApp = Nothing
            selectedCavities = Nothing
            layoutVariable = Nothing
            ' With the shared resManager cleared, the next constructor makes a new one unless
            ' SetResourceManager is called first.
            resManager = Nothing
            myInstance.Dispose()
            Me.Dispose()
            myInstance = Nothing

            partDoc = Nothing

            GC.Collect()

        Catch e As Exception
            ' If teardown fails partway, myInstance is still cleared so a new form can be opened.
            myInstance = Nothing
            GC.Collect()
        End Try
        
    End Sub
    Private Sub frmShowID_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

    End Sub

#Region "Form Key Down/Up/Escape handlers"

    ''' <summary>
    ''' Enter and Escape both act as Cancel and close the form, and Tab moves focus backward when
    ''' Shift was held. The key code and Shift state come from From_KeyDown, which runs before this
    ''' handler.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            Me.cmdCancel.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            Me.cmdCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Records the key and Shift state for From_KeyPress.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not (e.Shift)
    End Sub
#End Region

    Private Sub frmShowID_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Takes focus when the mouse enters, so the form's key handlers receive keys without a
        ' click first.
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Lets a caller supply the localizer before construction; the constructor then keeps it
    ''' instead of creating one.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

End Class
