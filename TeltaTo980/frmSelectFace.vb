''' <summary>
''' Lets the user pick a planar face in the active SolidWorks model and previews cavity graphics on
''' it. Ticking the face check box starts a polling loop that pumps Windows messages until something
''' is selected. It stores the face and pick point in shared MGeneralFunctions fields and enables
''' OK. OK and Cancel end the loop through the IsSelected and IsCancel flags. Load saves user
''' preference toggle 204, and FormClosed restores it along with the selection filters held in
''' MGeneralFunctions.
''' </summary>
Friend Class frmSelectFace
    Inherits System.Windows.Forms.Form

    Private isInitialised As Boolean = False

    ''' <summary>
    ''' IsCancel and IsSelected are the exit conditions the selection loop checks between DoEvents
    ''' calls; the button handlers set them while that loop is still running.
    ''' </summary>
    Public IsCancel As Boolean = False
    Public IsSelected As Boolean = False
    ''' <summary>
    ''' IsLoaded makes Activated disable OK only on the first activation, so a face picked earlier
    ''' keeps OK enabled.
    ''' </summary>
    Public IsLoaded As Boolean = False
    Private oApp As SolidWorks.Interop.sldworks.SldWorks
    Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    Private Model As SolidWorks.Interop.sldworks.ModelDoc2
    Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    Private oFrame As SolidWorks.Interop.sldworks.Frame
    Private oPreviewBody As VESTCavityGraphics980.CreateGraphics
    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    ''' <summary>
    ''' Holds toggle 204 as read in Load, so FormClosed can put it back after the check box handler
    ''' forces it on.
    ''' </summary>
    Private bEnableSelectionThruTransparency As Boolean
    Private Shared resManager As VestLocalization.ResManager

    Private Sub chkFace_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFace.CheckStateChanged
        On Error Resume Next

        If chkFace.CheckState = System.Windows.Forms.CheckState.Checked Then

            oApp.SetUserPreferenceToggle(204, True)
            oApp.SetSelectionFilter(SolidWorks.Interop.swconst.swSelectType_e.swSelFACES, True)

            IsSelected = False

            ' The loop runs inside this event handler, and each pass waits for a fresh pick, so
            ' the user can keep choosing faces until OK or Cancel.
            While Not IsSelected And Not IsCancel

                Model.ClearSelection2(True)
                Model.SetPickMode()
                While swSelMgr.GetSelectedObjectCount = 0 And Not IsCancel And Not IsSelected
                    ' DoEvents keeps the form responsive; OK and Cancel clicks run re-entrantly
                    ' here and set the flags that end both loops.
                    System.Windows.Forms.Application.DoEvents()
                    If swSelMgr Is Nothing Then
                        Return
                    End If
                End While

                If IsCancel Then
                    Return
                End If

                If swSelMgr.GetSelectedObjectCount > 0 Then

                    ' Only the last selected item is examined, since the index equals the count; a
                    ' non-face or non-planar pick leaves the earlier oSelFace in place.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = SolidWorks.Interop.swconst.swSelectType_e.swSelFACES Then
                        Dim oPickedFace As Object = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        If oPickedFace.GetSurface().IsPlane Then
                            MGeneralFunctions.oSelFace = oPickedFace
                            MGeneralFunctions.oSelPt = swMathUtil.CreatePoint(swSelMgr.GetSelectionPoint(swSelMgr.GetSelectedObjectCount))
                        End If

                    End If

                    ' Tests the stored face rather than this pick, so a face chosen earlier is
                    ' previewed again when a newer pick is rejected.
                    If Not MGeneralFunctions.oSelFace Is Nothing Then
                        If MGeneralFunctions.oSelFace.GetSurface().IsPlane Then
                            cmdOK.Enabled = True
                            ' Clearing the selection brings the count back to zero, so the inner
                            ' loop waits for the next pick.
                            Model.ClearSelection2(True)

                            oPreviewBody.CreateGraphicsFromData(Nothing, MGeneralFunctions.oCavityS, MGeneralFunctions.oFPS, MGeneralFunctions.oSelPt, MGeneralFunctions.oSelFace, False, False) 'first two should be accessed from calling form
                            oPreviewBody.showGraphics()
                        End If
                    End If
                End If
            End While

            oApp.SetApplySelectionFilter(False)
        End If
        ' With On Error Resume Next, a failing call is skipped and the error is cleared here
        ' without being reported.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        ' Unchecking raises CheckStateChanged, but that handler does nothing unless the box is
        ' Checked.
        chkFace.CheckState = System.Windows.Forms.CheckState.Unchecked

        If Not oPreviewBody Is Nothing Then
            oPreviewBody.CleanUP()
        End If

        oPreviewBody = Nothing

        MGeneralFunctions.oSelFace = Nothing
        MGeneralFunctions.oSelPt = Nothing

        ' The running loop sees this when DoEvents returns and exits before it touches the
        ' discarded preview.
        IsCancel = True

        If Not oApp Is Nothing Then
            oApp.SetApplySelectionFilter(False)
        End If
    End Sub


    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Ends the polling loop; unlike Cancel, oSelFace and oSelPt stay set for the calling code.
        IsSelected = True

        chkFace.CheckState = System.Windows.Forms.CheckState.Unchecked

        If Not oPreviewBody Is Nothing Then
            oPreviewBody.CleanUP()
        End If

        oPreviewBody = Nothing

        If Not oApp Is Nothing Then
            oApp.SetApplySelectionFilter(False)

        End If
    End Sub

    Private Sub frmSelectFace_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        If Not IsLoaded Then
            cmdOK.Enabled = False
        End If
        IsLoaded = True
        ' Clears IsCancel on each activation, so a new selection loop can run after an earlier
        ' cancel or close.
        IsCancel = False
    End Sub
    Public Sub showForm()
        If isInitialised Then
            Me.Show()
        End If
    End Sub
    Private Sub frmSelectFace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load

        If isInitialised = False Then
            Return
        End If
        bEnableSelectionThruTransparency = oApp.GetUserPreferenceToggle(204)
        ' Makes the form a child window of the SolidWorks main frame.
        Call MGeneralFunctions.SetParent(Me.Handle.ToInt32, oApp.Frame.gethwnd)

    End Sub
    Private Sub frmSelectFace_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            IsCancel = True
            IsLoaded = False

            If Not Model Is Nothing Then
                Model.ClearSelection2(True)
            End If

            If Not oPreviewBody Is Nothing Then
                oPreviewBody.CleanUP()
            End If

            oPreviewBody = Nothing

            If Not oApp Is Nothing Then
                oApp.SetUserPreferenceToggle(204, bEnableSelectionThruTransparency)
                ' Restores the filters and their on/off state from the shared MGeneralFunctions
                ' values.
                oApp.SetSelectionFilters(MGeneralFunctions.vCurrentSelectionFilter, True)
                oApp.SetApplySelectionFilter(MGeneralFunctions.bCurrentSelectionFilterStatus)
            End If


            oApp = Nothing
            oFrame = Nothing

            resManager = Nothing

            ' Forces a collection after the COM references are dropped, whether or not cleanup
            ' threw.
            GC.Collect()

        Catch ex As Exception
            GC.Collect()
        End Try

    End Sub
    Private Sub lblFace_Click(sender As Object, e As EventArgs) Handles lblFace.Click
        chkFace.Checked = Not chkFace.Checked
    End Sub

    Private Sub frmSelectFace_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                ' A close from the title bar is sent through the Cancel path; the close goes
                ' on, so FormClosed gives the user's selection settings back.
                cmdCancel_Click(sender, Nothing)
            End If
            MyBase.Dispose()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets the resource manager shared by all instances; FormClosed sets it to Nothing, so it has
    ''' to be set again before the form is used again.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

End Class
