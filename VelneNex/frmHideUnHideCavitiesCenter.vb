' A single-instance dialog that shows or hides the selection sketch of every cavity in the active
' part. Which action runs depends on which of two option buttons is checked when OK is pressed.
' GetInstance creates the form only while no instance exists, and the FormClosed handler clears
' that shared instance so a later call can create another. SetResourceManager must run before OK
' is clicked, because the error message and the undo label are read from the shared resource
' manager.
Option Strict Off
Option Explicit On
Imports VesApp
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Friend Class frmHideUnHideCavitiesCenter
	Inherits System.Windows.Forms.Form

    Private LengthUnit As swLengthUnit_e
    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private partDoc As SolidWorks.Interop.sldworks.ModelDoc2
    Private Shared myInstance As frmHideUnHideCavitiesCenter
    Private FAccessCode As String
    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' Only the first call returns a form. While that form is open, every further call returns
    ''' Nothing, so callers must check the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As frmHideUnHideCavitiesCenter
        If myInstance Is Nothing Then
            myInstance = New frmHideUnHideCavitiesCenter(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If partDoc Is Nothing Then
            MsgBox(resManager.GetString("TheActiveDocumentShouldBeAPartDocument"), MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End If
        ' The start and finish calls group every blank or unblank into one undo step. If neither
        ' option is checked, an empty undo step is still recorded and the form closes.
        partDoc.Extension.StartRecordingUndoObject()
        If Option1.Checked Then
            ShowCenter()
        ElseIf Option2.Checked Then
            HideCenter()
        End If
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ShowHideCavityCenter"))
        Me.Close()
    End Sub

    Private Sub frmHideUnHideCavitiesCenter_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmHideUnHideCavitiesCenter_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            CommonFunctions.SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ShowCenter()
        Dim FeatureDetailFeat As Feature
        Dim Feat As Sketch = Nothing
        Dim oCavityData As VESTReadCavityData980.Extensions.classes.CavityData
        Dim colCavitiesOnly As New Collection
        partDoc.ClearSelection2(True)
        colCavitiesOnly = oLayoutVariables.GetCavitiesOnlyCollection(swApp, partDoc, CType(-1, swLengthUnit_e), False)
        ' Each cavity whose selection sketch is found has that sketch selected alone, because
        ' Append is False. UnblankSketch then acts on that one sketch.
        For Each oCavityData In colCavitiesOnly
            If oCavityData.GetCavitySelectionSketch(Feat) Then
                CObj(Feat).Select2(False, 0)
                partDoc.UnblankSketch()
            End If
            ' Feat is reset so that a cavity whose lookup fails does not reuse the sketch from the
            ' previous cavity.
            Feat = Nothing
        Next
        colCavitiesOnly = Nothing
        FeatureDetailFeat = Nothing
        oCavityData = Nothing
        Feat = Nothing
    End Sub
    Private Sub HideCenter()
        Dim FeatureDetailFeat As Feature
        Dim Feat As Sketch = Nothing
        Dim oCavityData As VESTReadCavityData980.Extensions.classes.CavityData
        Dim colCavitiesOnly As New Collection
        colCavitiesOnly = oLayoutVariables.GetCavitiesOnlyCollection(swApp, partDoc, CType(-1, swLengthUnit_e), False)
        For Each oCavityData In colCavitiesOnly
            ' Unlike ShowCenter, this path does not clear the selection first. Select2 with Append
            ' False still replaces any selection for each sketch.
            If oCavityData.GetCavitySelectionSketch(Feat) Then
                CObj(Feat).Select2(False, 0)
                partDoc.BlankSketch()
            End If
            Feat = Nothing
        Next
        colCavitiesOnly = Nothing
        FeatureDetailFeat = Nothing
        oCavityData = Nothing
        Feat = Nothing
    End Sub
    ''' <summary>
    ''' If any step throws, the Catch still clears myInstance, so GetInstance can create a new form
    ''' afterwards.
    ''' </summary>
    Private Sub frmHideUnHideCavitiesCenter_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            CommonFunctions.SetForegroundWindow(swApp.Frame.GetHwnd)
            partDoc = Nothing
            swApp = Nothing
            oLayoutVariables = Nothing
            myInstance.Dispose()
            myInstance = Nothing
            resManager = Nothing
            MyBase.Dispose()
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
        End Try
    End Sub

    Private Sub frmHideUnHideCavitiesCenter_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        ' The form takes focus as soon as the pointer enters it, so it reacts to input without an
        ' extra click.
        Me.Focus()
    End Sub
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class
