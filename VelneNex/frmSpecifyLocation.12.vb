' Keeps the form's selection check boxes mutually exclusive. Checking one clears the others,
' applies a SolidWorks selection filter set through swApp and puts the active document into pick
' mode; unchecking it resets the filters. Cancel releases the oGraphics helper, raises the
' isCancel and StopSelection flags and closes the form.
Option Strict Off
Option Explicit On

Imports VelneNex.ModifySketch

Imports SolidWorks.Interop.sldworks
Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    Private Sub chkWallThciknessCavity1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkWallThciknessCavity1.CheckedChanged


        ' The box is restyled on every change, whether it was checked or cleared.
        Call ChangeAppearanceOfCheckBoxForWin11(chkWallThciknessCavity1)

        Try
            ' With Option Strict Off, sender.Checked is resolved at run time, and any exception
            ' raised here is swallowed.
            If sender.Checked And chkSlectface.Checked Then
                chkSlectface.Checked = False
            End If
        Catch ex As Exception

        End Try

        ' Clearing another box fires that box's handler. The X, Y and wall-thickness handlers then
        ' call ResetSelectionFilters, so the other boxes are cleared first and this box's filters
        ' are set afterwards.
        If sender.Checked Then
            If chkSlectface.Checked Then chkSlectface.Checked = False

            If (chkConnectingCavity1.Checked) Then chkConnectingCavity1.Checked = False
            If (chkConnectingCavity2.Checked) Then chkConnectingCavity2.Checked = False
            If chkSelectReferenceX.Checked Then chkSelectReferenceX.Checked = False
            If chkSelectReferenceY.Checked Then chkSelectReferenceY.Checked = False


            ' This box uses feature filters, unlike the face and edge filters that the X and Y
            ' boxes apply.
            SetFeatureSelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()
        Else

            ResetSelectionFilters(swApp)

        End If
    End Sub

    Private Sub chkSelectReferenceX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSelectReferenceX.CheckedChanged
        Call ChangeAppearanceOfCheckBoxForWin11(chkSelectReferenceX)

        ' Follows the same exclusivity and filter order as the wall-thickness handler.
        If sender.Checked Then
            If chkSlectface.Checked Then chkSlectface.Checked = False

            If (chkConnectingCavity1.Checked) Then chkConnectingCavity1.Checked = False
            If (chkConnectingCavity2.Checked) Then chkConnectingCavity2.Checked = False
            If chkSelectReferenceY.Checked Then chkSelectReferenceY.Checked = False
            If chkWallThciknessCavity1.Checked Then chkWallThciknessCavity1.Checked = False


            SetFaceEdgeSelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()
        Else
            ResetSelectionFilters(swApp)

        End If
    End Sub

    Private Sub chkSelectReferenceY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSelectReferenceY.CheckedChanged
        Call ChangeAppearanceOfCheckBoxForWin11(chkSelectReferenceY)

        If sender.Checked Then
            If chkSlectface.Checked Then chkSlectface.Checked = False

            If (chkConnectingCavity1.Checked) Then chkConnectingCavity1.Checked = False
            If (chkConnectingCavity2.Checked) Then chkConnectingCavity2.Checked = False
            If chkSelectReferenceX.Checked Then chkSelectReferenceX.Checked = False
            If chkWallThciknessCavity1.Checked Then chkWallThciknessCavity1.Checked = False

            SetFaceEdgeSelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()
        Else
            ResetSelectionFilters(swApp)

        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' CleanUP is called only when a helper exists, but the field is cleared either way.
        If Not oGraphics Is Nothing Then
            oGraphics.CleanUP()
        End If
        oGraphics = Nothing

        ' Both flags are set before Close, so code that reads them after the form closes sees the
        ' cancel.
        isCancel = True

        StopSelection = True

        Me.Close()

    End Sub


End Class
