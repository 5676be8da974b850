' Part of the move form: it measures the combined bounding box of a model's solid bodies and wires
' the X and Y distance text boxes for numeric entry. GetManifoldBoundingBlock writes its result
' into the module-level BoxMinX..BoxMaxZ values rather than returning it. Each distance box
' validates on every text change, selects its text on entry and filters keystrokes. Leaving the X
' box applies the new cavity location when bFlag is set, and then flags that an update is
' required.
#Region "Imports"
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.Math
Imports VESTCavityStructure980.Module_Main
Imports VESTCavityStructure980.Module_Global_Variables
Imports VESTCavityStructure980.Module_Move_Edit
Imports VESTCavityStructure980.Module_Common_Functions
Imports VESTCavityStructure980.Module_Component_Box
Imports VESTCavityStructure980.Module_DFM
Imports VESTDRC980
Imports VESTDRC980.Module_DRC


#End Region

Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

#Region "Variables"
    'Variables
    'Common variables for move and edit the cavity

#End Region


#Region "Functions"
    ''' <summary>
    ''' Merges every solid body's GetBodyBox corners into one box. For example, X ranges of 0..10
    ''' and -5..3 give BoxMinX -5 and BoxMaxX 10. Any exception is swallowed, so the Box values keep
    ''' whatever was set before the failure, which includes an earlier call's values when no body
    ''' was read.
    ''' </summary>
    Sub GetManifoldBoundingBlock(ByVal swModel As ModelDoc2)
        Try
            Dim vBodies As Object
            Dim vBody As Object
            Dim myBody As body2
            Dim iBody As Short
            ' False means hidden bodies are included as well as visible ones.
            vBodies = swModel.GetBodies2(swBodyType_e.swSolidBody, False)
            For iBody = LBound(vBodies) To UBound(vBodies)
                myBody = vBodies(iBody)
                vBody = myBody.GetBodyBox

                ' The first body seeds all six bounds and orders each corner pair. Later bodies
                ' can then only widen them.
                If iBody = LBound(vBodies) Then
                    If vBody(0) >= vBody(3) Then
                        BoxMinX = vBody(3)
                        BoxMaxX = vBody(0)
                    Else
                        BoxMinX = vBody(0)
                        BoxMaxX = vBody(3)
                    End If


                    If vBody(1) >= vBody(4) Then
                        BoxMinY = vBody(4)
                        BoxMaxY = vBody(1)
                    Else
                        BoxMinY = vBody(1)
                        BoxMaxY = vBody(4)
                    End If

                    If vBody(2) >= vBody(5) Then
                        BoxMinZ = vBody(5)
                        BoxMaxZ = vBody(2)
                    Else
                        BoxMinZ = vBody(2)
                        BoxMaxZ = vBody(5)
                    End If

                Else
                    ' Both corner coordinates are tested on each axis, because either corner may
                    ' hold the larger value.
                    If vBody(0) > BoxMaxX Then BoxMaxX = vBody(0)
                    If vBody(3) > BoxMaxX Then BoxMaxX = vBody(3)

                    If vBody(0) < BoxMinX Then BoxMinX = vBody(0)
                    If vBody(3) < BoxMinX Then BoxMinX = vBody(3)

                    If vBody(1) > BoxMaxY Then BoxMaxY = vBody(1)
                    If vBody(4) > BoxMaxY Then BoxMaxY = vBody(4)

                    If vBody(1) < BoxMinY Then BoxMinY = vBody(1)
                    If vBody(4) < BoxMinY Then BoxMinY = vBody(4)

                    If vBody(2) > BoxMaxZ Then BoxMaxZ = vBody(2)
                    If vBody(5) > BoxMaxZ Then BoxMaxZ = vBody(5)

                    If vBody(2) < BoxMinZ Then BoxMinZ = vBody(2)
                    If vBody(5) < BoxMinZ Then BoxMinZ = vBody(5)

                End If

                ' Drops the reference to the body before the next iteration.
                myBody = Nothing

            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region


#Region "Events"
    ''' <summary>
    ''' Runs on every edit, so partial input is checked as it is typed.
    ''' </summary>
    Private Sub txtDistX_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistX.TextChanged
        ValidateNumericData(txtDistX, True)
    End Sub

    Private Sub txtDistX_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistX.Enter
        SelectText(txtDistX)
    End Sub

    Private Sub txtDistX_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDistX.KeyPress
        ' Filters each keystroke against the nDecimalLocation setting before it reaches the text.
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtDistX, eventArgs, nDecimalLocation, True)
    End Sub

    ''' <summary>
    ''' Returning early when Cancel takes focus lets the user cancel without the location being
    ''' applied. In that case bRequiredUpdate is also left unchanged.
    ''' </summary>
    Private Sub txtDistX_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistX.Leave
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If bFlag Then
            If IsNumeric(txtDistX.Text) Then
                ' A False result puts focus back in the box, so the user stays there until the
                ' location change succeeds.
                If changeCavityLocation(True, False, False, True) Then
                Else
                    txtDistX.Focus()
                End If
            End If
        End If
        ' Set whether or not the move succeeded, or whether the text was numeric.
        bRequiredUpdate = True
    End Sub

    ''' <summary>
    ''' The Y box uses the same validation, selection and key filtering as the X box.
    ''' </summary>
    Private Sub txtDistY_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistY.TextChanged
        ValidateNumericData(txtDistY, True)
    End Sub

    Private Sub txtDistY_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistY.Enter
        SelectText(txtDistY)
    End Sub

    Private Sub txtDistY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDistY.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtDistY, eventArgs, nDecimalLocation, True)
    End Sub
#End Region


End Class
