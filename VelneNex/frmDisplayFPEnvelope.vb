' Shows or hides cavity envelope geometry in the open SolidWorks part from a small dialog,
' recording the whole change as one undo step. On OK the dialog takes one of two paths. In virtual
' mode it selects the features listed in a stored part attribute and suppresses or unsuppresses
' them together. Otherwise it walks footprint and assembly cavities, blanking or unblanking their
' envelope sketches and suppressing or unsuppressing virtual child features. Option1 means show
' and Option2 means hide. GetInstance hands out a single shared form, FormClosed clears it again,
' and SetResourceManager must supply the shared resManager before OK is pressed.
Option Strict Off
Option Explicit On

Imports VESTReadCavityData980

#Region "Imports"
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Data
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
#End Region

Friend Class frmDisplayFPEnvelope

    ''' <summary>
    ''' Passed to the CavityData constructor in GetEnvelopeSketch.
    ''' </summary>
    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
	Private swApp As SolidWorks.Interop.sldworks.SldWorks
	Private partDoc As SolidWorks.Interop.sldworks.ModelDoc2

    ''' <summary>
    ''' Holds the one live dialog; GetInstance sets it and FormClosed sets it back to Nothing.
    ''' </summary>
    Private Shared myInstance As frmDisplayFPEnvelope
	Private FAccessCode As String
    ''' <summary>
    ''' Shared across instances and cleared in FormClosed, so SetResourceManager has to be called
    ''' again before a later instance reads its strings in cmdOK_Click.
    ''' </summary>
    Private Shared resManager As ResManager

    ''' <summary>
    ''' Builds a form only when none exists; while one is open it returns Nothing, so callers must
    ''' test the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, _
                                                ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As frmDisplayFPEnvelope

        If myInstance Is Nothing Then
            myInstance = New VelneNex.frmDisplayFPEnvelope(Value, oDocument, nLengthUnit)
            Return myInstance
        End If

        Return Nothing

    End Function

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
	End Sub

    ''' <summary>
    ''' Groups every suppress, unsuppress, blank and unblank call into one named undo record, then
    ''' closes the dialog whether the work succeeded or failed.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim undoStarted As Boolean = False
        Try
            Label1.Text = resManager.GetString("PleaseWait")
            Me.Enabled = False
            ' All edits after this point undo together under the "ShowHideEnvelope" resource name.
            partDoc.Extension.StartRecordingUndoObject()
            undoStarted = True
            ' In virtual mode ShowEnvelopes is just Option1.Checked, so any other radio state
            ' hides; the non-virtual helpers change nothing when neither option is checked.
            If VESTReadCavityData980.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, partDoc, False) Then
                ShowHideVirtualEnvelopes(Option1.Checked, chkFootprintEnv.Checked, chkAssyEnv.Checked)
            Else
                If chkFootprintEnv.CheckState = System.Windows.Forms.CheckState.Checked Then ShowHideFootprintEnvelope()
                If chkAssyEnv.CheckState = System.Windows.Forms.CheckState.Checked Then ShowHideAssyEnvelope()
            End If
            ' Cleared before FinishRecordingUndoObject so that, if the finish call itself throws,
            ' the Catch block does not try to finish the record a second time.
            undoStarted = False
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ShowHideEnvelope"))
            Me.Enabled = True
        Catch ex As Exception
            ' Closes an undo record left open by a failure part way through; an error from this
            ' close is swallowed so the user sees the original message.
            If undoStarted Then
                Try
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ShowHideEnvelope"))
                Catch
                End Try
            End If
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            Me.Enabled = True
        End Try
        ' Closing fires FormClosed, which releases the shared instance so GetInstance can build a
        ' new one.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the ";"-separated feature IDs stored under "VESTVirtualEnvelopes" and appends each
    ''' matching feature to one selection, plus its children when showing. A single EditUnsuppress2
    ''' or EditSuppress2 then acts on the whole selection. For example, "12;15;" splits into "12",
    ''' "15" and "", and the empty entry is skipped.
    ''' </summary>
    Private Sub ShowHideVirtualEnvelopes(ByVal ShowEnvelopes As Boolean, ByVal IncludeFPEnvelopes As Boolean, ByVal IncludeCompOutlines As Boolean)
        Dim strIDArray() As String
        Dim oFeature As SolidWorks.Interop.sldworks.Feature

        Dim strVirtualID As String = CommonFunctions.GetStoredVirtualPartAttribute(swApp, partDoc, "VESTVirtualEnvelopes")

        If Trim(strVirtualID) <> "" Then
            partDoc.ClearSelection2(True)
            strIDArray = Split(strVirtualID, ";")
            For Each strParentIDstr As String In strIDArray
                If strParentIDstr Is Nothing Then
                    Continue For
                End If

                If Trim(strParentIDstr) = "" Then
                    Continue For
                End If
                ' Each non-blank entry is converted with CInt and used as a feature ID.
                oFeature = CType(partDoc, SolidWorks.Interop.sldworks.PartDoc).FeatureById(CInt(strParentIDstr))

                If oFeature IsNot Nothing Then
                    Dim strEntityType As String = CommonFunctions.GetStoredVirtualCavAttribute(swApp, partDoc, oFeature, "VirtualEntityType")
                    ' Entity types are compared in lower case, so the stored attribute's casing
                    ' does not matter; each kind is only collected when its checkbox is set.
                    If strEntityType.ToLowerInvariant = CommonFunctions.VirtualEntityType.Envelope.ToString.ToLowerInvariant And IncludeFPEnvelopes Then
                        oFeature.Select(True)
                        ' Children join the selection only when showing, so the unsuppress covers
                        ' them too; hiding selects only the parents.
                        If ShowEnvelopes Then SelectChildFeatures(swApp, partDoc, oFeature)
                    ElseIf strEntityType.ToLowerInvariant = CommonFunctions.VirtualEntityType.ComponentOutline.ToString.ToLowerInvariant And IncludeCompOutlines Then
                        oFeature.Select(True)
                        If ShowEnvelopes Then SelectChildFeatures(swApp, partDoc, oFeature)
                    End If

                End If

            Next

            ' One edit call applies to everything accumulated in the selection above.
            If ShowEnvelopes Then
                partDoc.EditUnsuppress2()
            Else
                partDoc.EditSuppress2()
            End If

            partDoc.ClearSelection2(True)
        End If
    End Sub

    ''' <summary>
    ''' Appends every feature listed in the parent's "VirtualChildFeatureID" attribute to the
    ''' current selection. An empty attribute splits into one empty entry, which GetFeature turns
    ''' into Nothing, so nothing is selected for it.
    ''' </summary>
    Private Sub SelectChildFeatures(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, ByRef oPart As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oParent As SolidWorks.Interop.sldworks.Feature)
        Dim strChildIDArray() As String
        Dim idx As Short
        Dim strID As String
        Dim oChild As SolidWorks.Interop.sldworks.Feature
        strID = CommonFunctions.GetStoredVirtualCavAttribute(oApp, oPart, oParent, "VirtualChildFeatureID")
        strChildIDArray = strID.Split(";"c)

        For idx = LBound(strChildIDArray) To UBound(strChildIDArray)
            oChild = GetFeature(strChildIDArray(idx), oPart)
            If oChild IsNot Nothing Then oChild.Select(True)
        Next
    End Sub

    ''' <summary>
    ''' Places the dialog relative to the SolidWorks window; a failure is ignored so the dialog
    ''' still opens.
    ''' </summary>
    Private Sub frmDisplayFPEnvelope_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            CommonFunctions.SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fetches cavities with the last argument False and handles each one in one of two ways. For a
    ''' virtual cavity, its child features typed Envelope are unsuppressed (Option1) or suppressed
    ''' (Option2). For a non-virtual footprint cavity, its envelope sketch is unblanked or blanked
    ''' instead.
    ''' </summary>
    Private Sub ShowHideFootprintEnvelope()
        Dim oCaveties As Collection = New Microsoft.VisualBasic.Collection
        Dim oCavity As VESTReadCavityData980.Extensions.classes.CavityData
        Dim oEnvSketch As Sketch = Nothing

        oCaveties = olayoutVariable.GetCavitiesOnlyCollection(swApp, partDoc, -1, False)
        Dim oFeature As SolidWorks.Interop.sldworks.Feature
        For Each oCavity In oCaveties
            If oCavity.IsVirtual Then
                Dim strChildIDArray() As String
                Dim idx As Short
                Dim oChild As SolidWorks.Interop.sldworks.Feature
                Dim strChildID As String = CommonFunctions.GetStoredVirtualCavAttribute(swApp, partDoc, oCavity.swFeature, "VirtualChildFeatureID")
                strChildIDArray = strChildID.Split(";"c)

                For idx = LBound(strChildIDArray) To UBound(strChildIDArray)
                    oChild = GetFeature(strChildIDArray(idx), partDoc)
                    If oChild IsNot Nothing Then
                        ' Only children whose stored entity type is Envelope are touched; other
                        ' child types fall through the Select Case unchanged.
                        Select Case (CommonFunctions.GetStoredVirtualCavAttribute(swApp, partDoc, oChild, "VirtualEntityType").ToLowerInvariant)
                            Case CommonFunctions.VirtualEntityType.Envelope.ToString.ToLowerInvariant
                                If Option1.Checked Then
                                    SupressUnSupressVirtualFeature(oChild, partDoc, False)
                                ElseIf Option2.Checked Then
                                    SupressUnSupressVirtualFeature(oChild, partDoc, True)
                                End If

                        End Select
                    End If
                    oChild = Nothing
                Next
                strChildID = Nothing
                strChildIDArray = Nothing
            Else
                If oCavity.IsFootPrint Then
                    If oCavity.GetFootPrintEnvelopeSketch(oEnvSketch) Then
                        ' Select2 with False replaces the selection, so the following blank or
                        ' unblank acts only on this sketch.
                        oEnvSketch.Select2(False, 0)
                        If Option1.Checked Then
                            partDoc.UnblankSketch()
                        ElseIf Option2.Checked Then
                            partDoc.BlankSketch()
                        End If

                    End If
                End If
            End If

        Next ' oCavity
        oEnvSketch = Nothing
        oCaveties = Nothing
        oCavity = Nothing
        oFeature = Nothing
    End Sub

    ''' <summary>
    ''' Same idea as ShowHideFootprintEnvelope, but it fetches cavities with the last argument True
    ''' and treats each item as a Feature. Virtual children typed ComponentOutline are suppressed or
    ''' unsuppressed, and the envelope sketch found by GetEnvelopeSketch is blanked or unblanked.
    ''' </summary>
    Private Sub ShowHideAssyEnvelope()
        Dim oCaveties As Collection = New Microsoft.VisualBasic.Collection
        Dim oCavity As VESTReadCavityData980.Extensions.classes.CavityData
        Dim oEnvSketch As Sketch

        oCaveties = olayoutVariable.GetCavitiesOnlyCollection(swApp, partDoc, -1, True)


        Dim oFeature As SolidWorks.Interop.sldworks.Feature
        ' Evaluated once before the loop; when called from cmdOK_Click, IsVirtualMode has just
        ' returned False there.
        Dim isVirtual As Boolean = VESTReadCavityData980.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, partDoc, False)
        For Each oFeature In oCaveties
            If isVirtual Then
                '' virtual 
                Dim strChildIDArray() As String
                Dim idx As Short
                Dim oChild As SolidWorks.Interop.sldworks.Feature
                Dim strChildID As String = CommonFunctions.GetStoredVirtualCavAttribute(swApp, partDoc, oFeature, "VirtualChildFeatureID")
                strChildIDArray = strChildID.Split(";"c)

                For idx = LBound(strChildIDArray) To UBound(strChildIDArray)
                    oChild = GetFeature(strChildIDArray(idx), partDoc)
                    If oChild IsNot Nothing Then
                        Select Case (CommonFunctions.GetStoredVirtualCavAttribute(swApp, partDoc, oChild, "VirtualEntityType").ToLowerInvariant)
                            Case CommonFunctions.VirtualEntityType.ComponentOutline.ToString.ToLowerInvariant
                                If Option1.Checked Then
                                    SupressUnSupressVirtualFeature(oChild, partDoc, False)
                                ElseIf Option2.Checked Then
                                    SupressUnSupressVirtualFeature(oChild, partDoc, True)
                                End If

                        End Select
                    End If
                    oChild = Nothing
                Next
                strChildID = Nothing
                strChildIDArray = Nothing
            End If

            ' Runs for every cavity feature, virtual or not, after any child handling above.
            oEnvSketch = GetEnvelopeSketch(oFeature)
            If oEnvSketch IsNot Nothing Then
                oEnvSketch.Select2(False, 0)
                If Option1.Checked Then
                    partDoc.UnblankSketch()
                ElseIf Option2.Checked Then
                    partDoc.BlankSketch()
                End If
            End If

        Next ' oCavity
        oEnvSketch = Nothing
        oCaveties = Nothing
        oCavity = Nothing
        oFeature = Nothing
    End Sub

    ''' <summary>
    ''' Dialog-free variant for assembly envelopes that takes the show/hide choice as a flag. It
    ''' only blanks or unblanks sketches and does not touch virtual children. GetEnvelopeSketch
    ''' builds CavityData from the form's partDoc field, so ObjModelDoc is expected to be that same
    ''' document.
    ''' </summary>
    Public Function ManageAssyEnvelop(ByVal ObjModelDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal ShowEnevelope As Boolean)

        Dim oCaveties As Collection = New Microsoft.VisualBasic.Collection
        Dim oCavity As VESTReadCavityData980.Extensions.classes.CavityData
        Dim oEnvSketch As Sketch

        oCaveties = olayoutVariable.GetCavitiesOnlyCollection(swApp, ObjModelDoc, -1, True)


        Dim oFeature As SolidWorks.Interop.sldworks.Feature
        For Each oFeature In oCaveties
            oEnvSketch = GetEnvelopeSketch(oFeature)
            If oEnvSketch IsNot Nothing Then
                oEnvSketch.Select2(False, 0)
                If ShowEnevelope Then
                    ObjModelDoc.UnblankSketch()
                Else
                    ObjModelDoc.BlankSketch()
                End If
            End If
        Next ' oCavity
        oEnvSketch = Nothing
        oCaveties = Nothing
        oCavity = Nothing
        oFeature = Nothing
    End Function
    ''' <summary>
    ''' Dialog-free footprint variant: only footprint cavities whose envelope sketch is found are
    ''' blanked or unblanked; non-footprint and virtual handling is skipped.
    ''' </summary>
    Public Function ManageFootprintEnvelop(ByVal ObjModelDoc As ModelDoc2, ByVal ShowEnevelope As Boolean)

        Dim oCaveties As Collection = New Microsoft.VisualBasic.Collection
        Dim oCavity As VESTReadCavityData980.Extensions.classes.CavityData
        Dim oEnvSketch As Sketch = Nothing

        oCaveties = olayoutVariable.GetCavitiesOnlyCollection(swApp, ObjModelDoc, -1, False)
        Dim oFeature As SolidWorks.Interop.sldworks.Feature
        For Each oCavity In oCaveties
            If oCavity.IsFootPrint Then
                If oCavity.GetFootPrintEnvelopeSketch(oEnvSketch) Then
                    ' Guards against a True result that still leaves the sketch as Nothing.
                    If oEnvSketch IsNot Nothing Then
                        oEnvSketch.Select2(False, 0)
                        If ShowEnevelope Then
                            ObjModelDoc.UnblankSketch()
                        Else
                            ObjModelDoc.BlankSketch()
                        End If
                    End If

                End If
            End If
        Next ' oCavity
        oEnvSketch = Nothing
        oCaveties = Nothing
        oCavity = Nothing
        oFeature = Nothing
    End Function

    ''' <summary>
    ''' Finds a cavity's envelope sketch among the children of its selection sketch. A child
    ''' qualifies when it is a ProfileFeature whose first subfeature has a REFFEATUREID parameter
    ''' equal to the cavity ID and a name starting with "ENVELOPESKETCHID". For example, a
    ''' subfeature named "ENVELOPESKETCHID_3" gives "ENVELOPESKETCHID" from Left(…, 16) and matches.
    ''' The result is Nothing when the cavity cannot be prepared or nothing matches.
    ''' </summary>
    Private Function GetEnvelopeSketch(ByRef oCavToDelete As SolidWorks.Interop.sldworks.Feature) As SolidWorks.Interop.sldworks.Sketch
        Dim oCavity As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oCavToDelete, partDoc, LengthUnit)
        Dim oCavSkt As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim oFeat As SolidWorks.Interop.sldworks.Feature
        Dim oAttrib As SolidWorks.Interop.sldworks.Attribute
        Dim oParam As SolidWorks.Interop.sldworks.Parameter
        Dim oSkt As Sketch
        Dim oSketch As Sketch = Nothing
        Dim oSubFeat As SolidWorks.Interop.sldworks.Feature

        If oCavity.PrepareCavityForRead Then

            Dim CavityID As String = oCavity.CavityID
            ' Starts True and flips to False on the first match, which ends the loop, so the
            ' earliest matching child wins.
            Dim foundEnvFeat As Boolean = True

            Dim strFeatNameSub As String
            Dim swSketchName As String = "ENVELOPESKETCHID"

            If oCavity.GetCavitySelectionSketch(oSkt) Then

                oFeat = DirectCast(oSkt, Feature)

                Dim swChildArray As Object = oFeat.GetChildren
                If Not IsNothing(swChildArray) Then
                    Dim i As Short = LBound(swChildArray)
                    Do While i <= UBound(swChildArray) And foundEnvFeat
                        oFeat = swChildArray(i)
                        If oFeat.GetTypeName() = "ProfileFeature" Then
                            oSubFeat = oFeat.GetFirstSubFeature
                            If oSubFeat IsNot Nothing Then
                                ' The subfeature's specific feature is read as an Attribute so its
                                ' stored parameters can be checked.
                                oAttrib = oSubFeat.GetSpecificFeature2
                                If oAttrib IsNot Nothing Then
                                    oParam = oAttrib.GetParameter("REFFEATUREID")
                                    If oParam IsNot Nothing Then
                                        strFeatNameSub = Microsoft.VisualBasic.Left(oSubFeat.Name, 16)
                                        If oParam.GetStringValue = CavityID And strFeatNameSub = swSketchName Then
                                            foundEnvFeat = False
                                            ' The returned sketch comes from the ProfileFeature
                                            ' itself, not from the subfeature that carried the
                                            ' attribute.
                                            oSketch = oFeat.GetSpecificFeature2
                                            oCavSkt = oSketch
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        i += 1
                    Loop
                End If
            End If
        End If
        ' Releases every working reference; only oCavSkt is handed back.
        oSketch = Nothing
        oSkt = Nothing
        oCavity = Nothing
        oFeat = Nothing
        oAttrib = Nothing
        oParam = Nothing
        oSubFeat = Nothing
        Return oCavSkt
    End Function

    ''' <summary>
    ''' Returns focus to the SolidWorks main window and releases the COM references and shared
    ''' state. Whatever fails, myInstance is still cleared so a new dialog can be created.
    ''' </summary>
    Private Sub frmDisplayFPEnvelope_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            CommonFunctions.SetForegroundWindow(CInt(swApp.Frame().GetHwnd))
            swApp = Nothing
            partDoc = Nothing
            olayoutVariable = Nothing
            resManager = Nothing

            myInstance.Dispose()
            myInstance = Nothing
            MyBase.Dispose()
            System.GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Gives the form keyboard focus as soon as the pointer enters it.
    ''' </summary>
    Private Sub frmDisplayFPEnvelope_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Must be called before cmdOK_Click runs, because that handler reads strings from the shared
    ''' resManager.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Returns Nothing for blank or non-numeric IDs and for IDs with no matching feature; otherwise
    ''' it returns the part's feature with that ID.
    ''' </summary>
    Private Function GetFeature(ByVal FeatureID As String, ByVal oPartDoc As ModelDoc2) As SolidWorks.Interop.sldworks.Feature
        If FeatureID.Trim() <> "" Then
            If IsNumeric(FeatureID) Then
                Dim oFeat As SolidWorks.Interop.sldworks.Feature
                oFeat = CType(oPartDoc, SolidWorks.Interop.sldworks.PartDoc).FeatureById(CInt(FeatureID))
                If oFeat IsNot Nothing Then
                    Return oFeat
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Selects the parent by name as a BODYFEATURE, replacing the selection. Suppressing acts on
    ''' the parent alone. Unsuppressing first appends the parent's children by name so they are
    ''' restored with it. Returns True after either edit, and the default False when the parent
    ''' cannot be selected.
    ''' </summary>
    Private Function SupressUnSupressVirtualFeature(ByVal oParentFeat As SolidWorks.Interop.sldworks.Feature, ByVal swModel As SolidWorks.Interop.sldworks.ModelDoc2, ByVal vSupress As Boolean) As Boolean
        If swModel.Extension.SelectByID2(oParentFeat.Name, "BODYFEATURE", 0, 0, 0, False, 0, Nothing, 0) Then
            If vSupress Then
                swModel.EditSuppress2()
                Return True
            Else
                Dim oFeatArr As Object = oParentFeat.GetChildren
                If Not oFeatArr Is Nothing Then
                    Dim oFeature As SolidWorks.Interop.sldworks.Feature
                    For Each oFeature In oFeatArr
                        ' A child that fails to select is simply left out of the unsuppress.
                        If swModel.Extension.SelectByID2(oFeature.Name, "BODYFEATURE", 0, 0, 0, True, 0, Nothing, 0) Then
                        End If
                    Next
                End If
                swModel.EditUnsuppress2()
                Return True
            End If
        End If
    End Function
End Class
