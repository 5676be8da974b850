' Partial form logic for adding or modifying a stepped cavity in a SolidWorks part: it validates
' port and step dimensions, stretches single steps, keeps the port net grid consistent and handles
' keyboard, focus and shutdown. ValidatePortInfo reads each step's diameter, depth and angle
' twice, from the text box Tag as the old table and from its Text as the new table, then asks
' CheckPortData whether every port edge stays in the same kind of step section as before. The sink
' buttons open a StretchStep dialog bounded by GetMinStepDepth and pass the depth change to
' StretchStepFunctions. KeyDown stores the key that KeyPress then acts on, and Shown sets
' IsFormLoaded, which gates net validation in CellValueChanged.
Option Explicit On

Imports System.Drawing.Graphics
Imports VESTManifold980
Imports VESTReadCavityData980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTEmbossText980.Extensions
Imports VESTEmbossText980.PartDocExtension
Imports VestLocalization


Partial Public Class frmAddModifyCavity
    Inherits Form

    ''' <summary>
    ''' Declared WithEvents so methods of this partial class can receive SolidWorks mouse events
    ''' through Handles clauses.
    ''' </summary>
    Private WithEvents swMouse As Mouse

    ''' <summary>
    ''' Returns True when a port's low-side edge (depth minus half its diameter) and high-side edge
    ''' (depth plus half) each fall in the same section of the same step both before and after the
    ''' edit. A section is either the straight bore, running from the previous cone's end to the
    ''' step depth, or the cone after it. Both tables need at least 13 rows of diameter, depth and
    ''' angle in radians. Example: port depth 3, diameter 2 and a row 0 depth of 1 give a low side
    ''' of 3 and a high side of 5.
    ''' </summary>
    Public Function CheckPortData(ByRef newPortDia As Double, ByRef newPortDepth As Double, _
    ByVal oldPortDia As Double, ByVal oldPortDepth As Double, _
    ByVal oldCavityData As Double(,), ByVal newCavityData As Double(,)) As Boolean

        Dim newStep As Short
        Dim oldLSPort As Double
        Dim newLSPort As Double
        Dim oldHSPort As Double
        Dim newHSPort As Double
        Dim oldZone As Double
        Dim newZone As Double
        Dim NewtempPos(2) As Double
        Dim tempPos(2) As Double
        Dim IsOldValid As Boolean
        Dim IsNewValid As Boolean

        ' Edges are shifted by the row 0 depth so they use the same reference as the step depths,
        ' which already include that base for rows 1 to 11.
        newLSPort = newPortDepth + newCavityData(0, 1) - newPortDia / 2
        newHSPort = newPortDepth + newCavityData(0, 1) + newPortDia / 2
        oldLSPort = oldPortDepth + oldCavityData(0, 1) - oldPortDia / 2
        oldHSPort = oldPortDepth + oldCavityData(0, 1) + oldPortDia / 2
        IsOldValid = False
        Dim cntr As Short
        Dim offset1 As Double
        Dim offset2 As Double
        ' When the diameter is zero both before and after and the depth is nonzero, the port is a
        ' single point. The high side then counts as already matched and only the low side is
        ' checked. The Port cavity type path relies on this by always passing diameter 0.
        If oldPortDia = 0 And newPortDia = 0 And newPortDepth <> 0 Then
            IsNewValid = True
        Else
            IsNewValid = False
        End If
        offset1 = 0
        ' Only steps with a nonzero diameter are examined, in order. A skipped step does not
        ' advance the running positions, so its cone end carries forward to the next examined
        ' step.
        For newStep = 0 To 12
            If newCavityData(newStep, 0) <> 0 Then
                ' Position 0 is where this step's straight section starts: 0 for the first step,
                ' otherwise the cone end computed for the previously examined step.
                If newStep = 0 Then
                    NewtempPos(0) = 0
                Else
                    NewtempPos(0) = NewtempPos(2)
                End If
                offset1 = 0
                NewtempPos(1) = newCavityData(newStep, 1)
                ' The cone narrows toward the next step's diameter. Step 12 narrows to 0, and when
                ' the next row is empty the row 12 diameter is used instead.
                If newStep = 12 Then
                    offset1 = 0
                ElseIf newCavityData(newStep + 1, 0) <> 0 Then
                    offset1 = newCavityData(newStep + 1, 0)
                Else
                    offset1 = newCavityData(12, 0)
                End If

                ' The cone's axial length is half the diameter drop divided by the tangent of the
                ' step angle. For example, narrowing from 10 to 6 at 45 degrees adds 2, so a step
                ' at depth 8 has its cone end at 10. An angle within 1e-7 of 90 degrees is a flat
                ' shoulder with zero length.
                If Math.Abs(newCavityData(newStep, 2) - Math.PI / 2) > 0.0000001 Then
                    NewtempPos(2) = NewtempPos(1) + ((newCavityData(newStep, 0) - offset1) / (2 * Math.Tan(newCavityData(newStep, 2))))
                Else
                    NewtempPos(2) = newCavityData(newStep, 1)
                End If
                ' The same three positions are built from the old table for the same row, so old
                ' and new steps are compared index for index.
                If newStep = 0 Then
                    tempPos(0) = 0
                Else
                    tempPos(0) = tempPos(2)
                End If
                offset2 = 0
                tempPos(1) = oldCavityData(newStep, 1)
                If newStep = 12 Then
                    offset2 = 0
                ElseIf oldCavityData(newStep + 1, 0) <> 0 Then
                    offset2 = oldCavityData(newStep + 1, 0)
                Else
                    offset2 = oldCavityData(12, 0)
                End If

                If Math.Abs(oldCavityData(newStep, 2) - Math.PI / 2) > 0.0000001 Then
                    tempPos(2) = tempPos(1) + ((oldCavityData(newStep, 0) - offset2) / (2 * Math.Tan(oldCavityData(newStep, 2))))
                Else
                    tempPos(2) = oldCavityData(newStep, 1)
                End If

                ' Once matched, the low side stays matched. The old and new values must both lie
                ' in the straight section, or both in the cone section, of this one step. Rounding
                ' to 6 decimals lets an edge sitting exactly on a boundary count in either
                ' neighbouring section.
                If IsOldValid = False Then
                    If (Math.Round(oldLSPort, 6) >= Math.Round(tempPos(0), 6) And Math.Round(oldLSPort, 6) <= Math.Round(tempPos(1), 6)) _
                    And (Math.Round(newLSPort, 6) >= Math.Round(NewtempPos(0), 6) And Math.Round(newLSPort, 6) <= Math.Round(NewtempPos(1), 6)) Then
                        IsOldValid = True
                    ElseIf (Math.Round(oldLSPort, 6) >= Math.Round(tempPos(1), 6) And Math.Round(oldLSPort, 6) <= Math.Round(tempPos(2), 6)) _
                    And (Math.Round(newLSPort, 6) >= Math.Round(NewtempPos(1), 6) And Math.Round(newLSPort, 6) <= Math.Round(NewtempPos(2), 6)) Then
                        IsOldValid = True
                    End If
                End If
                ' The high side is matched the same way and may match at a different step than the
                ' low side.
                If IsNewValid = False Then
                    If (Math.Round(oldHSPort, 6) >= Math.Round(tempPos(0), 6) And Math.Round(oldHSPort, 6) <= Math.Round(tempPos(1), 6)) _
                And (Math.Round(newHSPort, 6) >= Math.Round(NewtempPos(0), 6) And Math.Round(newHSPort, 6) <= Math.Round(NewtempPos(1), 6)) Then
                        IsNewValid = True
                    ElseIf (Math.Round(oldHSPort, 6) >= Math.Round(tempPos(1), 6) And Math.Round(oldHSPort, 6) <= Math.Round(tempPos(2), 6)) _
                    And (Math.Round(newHSPort, 6) >= Math.Round(NewtempPos(1), 6) And Math.Round(newHSPort, 6) <= Math.Round(NewtempPos(2), 6)) Then
                        IsNewValid = True
                    End If
                End If
                ' Returns as soon as both edges have matched. If the loop ends without that, an
                ' edge crossed a section or step boundary and the result is False.
                If IsOldValid = True And IsNewValid = True Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Sets the component ID on every cavity in the part whose footprint ID matches the given one
    ''' after UCaseN is applied to both sides. Only virtual cavities get Update called. An error on
    ''' one cavity is cleared and the loop continues with the next.
    ''' </summary>
    Private Sub updateFootPrintComponentID(ByRef componentID As String, ByRef footPrintID As String)
        Dim cavityColl As Collection = New Collection()
        Dim layoutVar As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
        cavityColl = layoutVar.GetAllCavityDataCollection(swApp, partDoc)

        ' There is nothing to update when the part has no cavity data.
        If cavityColl.Count = 0 Then
            Exit Sub
        End If
        Dim cavData As VESTReadCavityData980.Extensions.classes.CavityData
        For Each cavData In cavityColl
            Try
                If UCaseN(cavData.FootPrintID) = UCaseN(footPrintID) Then
                    cavData.ComponentID = componentID
                    If cavData.IsVirtual Then
                        cavData.Update()
                    End If
                End If
            Catch ex As Exception
                Err.Clear()
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Validates the port grid and the step boxes before the cavity is applied. On the first
    ''' failure it shows a message, focuses the offending cell and returns False. Checks run in this
    ''' order: port column 2 values, their bound against the cavity's total depth, column 1 values,
    ''' the highest-numbered filled depth box, and finally the position checks through CheckPortData
    ''' for CV cavities and for a Port cavity's insertion depth.
    ''' </summary>
    Private Function ValidatePortInfo() As Boolean
        Dim Inc As Short
        Dim maxPort As Double = 0

        Dim tempPort As Double
        Dim portIndex As Short

        If Not (dataGridNetInfo.Rows Is Nothing) Then
            If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then 'add net info only if cavity is orifice or plug
                ' Read-only rows are skipped, and every other row's column 2 value must be
                ' positive. The row holding the largest value is remembered in portIndex and
                ' maxPort. If every row is read-only, both stay 0.
                For Each rowItem As DataGridViewRow In dataGridNetInfo.Rows
                    If rowItem.ReadOnly Then
                        Continue For
                    End If
                    If evaluateCircleDia(rowItem.Cells(2).Value.ToString.Trim) <= 0 Then
                        MsgBox(resManager.GetString("EnterPositiveNumericValueForPort") & CStr(rowItem.Index + 1) & " " & resManager.GetString("Depth1"), 64 + 0, "MDTools")
                        rowItem.Cells(2).Selected = True
                        dataGridNetInfo.Focus()
                        Return (False)
                    End If
                    tempPort = evaluateCircleDia(rowItem.Cells(2).Value.ToString.Trim)
                    If maxPort < tempPort Then
                        maxPort = tempPort
                        portIndex = CShort(rowItem.Index)
                    End If
                Next
                ' The largest column 2 value must be smaller than the span from the row 0 depth
                ' box to the row 12 depth box, compared at 4 decimals. For example, depths 2 and
                ' 20 only allow values below 18.
                If Math.Round(evaluateCircleDia(dataGridNetInfo.Rows(portIndex).Cells(2).Value.ToString), 4) >= Math.Round((oUtility.EvaluateCircleDia(_txtCircleDepth_12.Text) - oUtility.EvaluateCircleDia(_txtCircleDepth_0.Text)), 4) Then
                    MsgBox(resManager.GetString("Port") & portIndex + 1 & resManager.GetString("DepthShouldBeLessThan") & CStr(Math.Round(oUtility.EvaluateCircleDia(_txtCircleDepth_12.Text) - oUtility.EvaluateCircleDia(_txtCircleDepth_0.Text), 4)) & resManager.GetString("AS4"), 64 + 0, "MDTools")
                    dataGridNetInfo.Rows(portIndex).Cells(2).Selected = True
                    dataGridNetInfo.Focus()
                    Return (False)
                End If
                For Each rowItem As DataGridViewRow In dataGridNetInfo.Rows
                    If rowItem.ReadOnly Then
                        Continue For
                    End If
                    ' Column 1 may be blank or zero only on the row found above, while a negative
                    ' value is refused on every editable row.
                    If Trim(rowItem.Cells(1).Value.ToString) = "" And rowItem.Index <> portIndex Then
                        MsgBox(resManager.GetString("Port") & rowItem.Index + 1 & " " & resManager.GetString("DiameterCannotBeBlank"), 64 + 0, "MDTools")
                        rowItem.Cells(1).Selected = True
                        dataGridNetInfo.Focus()
                        Return (False)
                    End If
                    If evaluateCircleDia(rowItem.Cells(1).Value.ToString.Trim) = 0 And Not (rowItem.Index = portIndex) Then
                        MsgBox(resManager.GetString("EnterPositiveNumericValueForPort") & CStr(rowItem.Index + 1) & " " & resManager.GetString("Diameter") & resManager.GetString("AS4"), 64 + 0, "MDTools")
                        rowItem.Cells(1).Selected = True
                        dataGridNetInfo.Focus()
                        Return (False)
                    End If
                    If evaluateCircleDia(rowItem.Cells(1).Value.ToString.Trim) < 0 Then
                        MsgBox(resManager.GetString("EnterPositiveNumericValueForPort") & CStr(rowItem.Index + 1) & " " & resManager.GetString("Diameter") & resManager.GetString("AS4"), 64 + 0, "MDTools")
                        rowItem.Cells(1).Selected = True
                        dataGridNetInfo.Focus()
                        Return (False)
                    End If
                Next rowItem

                ' Walks the depth boxes from 12 downward and checks only the first nonblank one,
                ' whose value must exceed maxPort. Exit For stops the loop after that box.
                For Inc = 12 To 0 Step -1
                    If Trim(txtCircleDepth(Inc).Text) <> "" Then
                        If oUtility.EvaluateCircleDia(txtCircleDepth(Inc).Text) <= maxPort Then
                            MsgBox(resManager.GetString("Port") & portIndex + 1 & " " & resManager.GetString("DepthShouldBeLessThan") & " " & CStr(oUtility.EvaluateCircleDia(txtCircleDepth(Inc).Text)) & resManager.GetString("AS4"), 64 + 0, "MDTools")
                            dataGridNetInfo.Rows(portIndex).Cells(2).Selected = True
                            dataGridNetInfo.Focus()
                            Return (False)
                        End If
                        Exit For
                    End If

                Next
            End If
        End If
        ' Rows hold diameter and depth in internal units and the angle in radians. Old values come
        ' from each box's Tag and new values from its Text.
        Dim oldCavityData(12, 2) As Double
        Dim newCavityData(12, 2) As Double

        ' A value that fails to parse or convert leaves its cell at 0, because each Catch is
        ' empty. The ascending loop fills row 0 first, so its depth is ready as the base added to
        ' rows 1 to 11. Rows 0 and 12 stay absolute.
        For Inc = 0 To 12
            Try
                oldCavityData(Inc, 0) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDia(Inc).Tag.ToString), LengthUnit)
            Catch ex As Exception
            End Try
            Try
                If Inc <> 0 And Inc <> 12 Then
                    oldCavityData(Inc, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(Inc).Tag.ToString), LengthUnit) + oldCavityData(0, 1)
                Else
                    oldCavityData(Inc, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(Inc).Tag.ToString), LengthUnit)
                End If
            Catch ex As Exception
            End Try
            Try
                ' Angles are entered in degrees and converted to radians for Math.Tan in
                ' CheckPortData.
                oldCavityData(Inc, 2) = evaluateCircleDia(txtCircleAngle(Inc).Tag.ToString) * Math.PI / 180
            Catch ex As Exception
            End Try
            Try
                newCavityData(Inc, 0) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDia(Inc).Text), LengthUnit)
            Catch ex As Exception
            End Try
            Try
                If Inc <> 0 And Inc <> 12 Then
                    newCavityData(Inc, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(Inc).Text), LengthUnit) + newCavityData(0, 1)
                Else
                    newCavityData(Inc, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(Inc).Text), LengthUnit)
                End If
            Catch ex As Exception
            End Try
            Try
                newCavityData(Inc, 2) = evaluateCircleDia(txtCircleAngle(Inc).Text) * Math.PI / 180
            Catch ex As Exception
            End Try


        Next
        ' Each editable CV port is compared with the stored values of the same port from
        ' CavityDataToEdit, whose port numbers are 1-based, hence Index + 1.
        If Not (dataGridNetInfo.Rows Is Nothing) Then
            If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then 'add net info only if cavity is orifice or plug
                For Each rowItem As DataGridViewRow In dataGridNetInfo.Rows
                    If rowItem.ReadOnly Then
                        Continue For
                    End If
                    Dim newPortDiameter As Double
                    Dim newPortDepth As Double
                    Dim oldPortDepth As Double
                    Dim oldPortDiameter As Double
                    Try
                        newPortDiameter = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(CStr(rowItem.Cells(2).Value.ToString.Trim)), LengthUnit)
                    Catch ex As Exception
                    End Try

                    Try
                        newPortDepth = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(CStr(rowItem.Cells(1).Value.ToString.Trim)), LengthUnit)
                    Catch ex As Exception
                    End Try
                    Try
                        oldPortDepth = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(CavityDataToEdit.GetPortDepth(CShort(rowItem.Index + 1))), LengthUnit)
                    Catch ex As Exception
                    End Try
                    Try
                        oldPortDiameter = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(CavityDataToEdit.GetPortDiameter(CShort(rowItem.Index + 1))), LengthUnit)
                    Catch ex As Exception
                    End Try

                    ' The first port whose edges leave their step sections stops validation.
                    If Not CheckPortData(newPortDepth, newPortDiameter, oldPortDiameter, oldPortDepth, oldCavityData, newCavityData) Then
                        MsgBox(resManager.GetString("InvalidPortOrStepDimension") & ".", MsgBoxStyle.OkOnly, "MDTools ")
                        Return False
                    End If

                Next rowItem

            End If
        End If

        ' A Port cavity has no grid diameter, so its insertion depth is passed with diameter 0 on
        ' both sides. CheckPortData then checks a single point that must stay in the same section.
        If cavity.CavityType.ToLowerInvariant = "Port".ToLowerInvariant Then
            Dim newPortDiameter As Double
            Dim newPortDepth As Double
            Dim oldPortDepth As Double
            Dim oldPortDiameter As Double
            Try
                newPortDepth = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtInsertionDepth.Text), LengthUnit)
            Catch ex As Exception
            End Try
            newPortDiameter = 0
            Try
                oldPortDepth = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtInsertionDepth.Tag.ToString), LengthUnit)
            Catch ex As Exception
            End Try

            oldPortDiameter = 0
            If Not CheckPortData(newPortDiameter, newPortDepth, oldPortDiameter, oldPortDepth, oldCavityData, newCavityData) Then
                MsgBox(resManager.GetString("InvalidPortOrStepDimension") & ". " + resManager.GetString("Port") + resManager.GetString("A1") + " " + resManager.GetString("CannotMovePortToANewStep"), MsgBoxStyle.Critical, "MDTools ")
                Return False
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Returns focus to the SolidWorks main window through its frame handle. It then drops the
    ''' form's references, clears the cross-section preview and disposes the shared instance. If any
    ''' step throws, the remaining steps are skipped, but myInstance is still set to Nothing and a
    ''' collection is forced.
    ''' </summary>
    Private Sub frmAddModifyCavity_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed

        Try

            SetForegroundWindow(CInt(CType(swApp.Frame(), Object).GetHwnd()))

            swApp = Nothing
            partDoc = Nothing

            CavityDataToEdit = Nothing
            feature = Nothing
            oScreenGraphics = Nothing
            oUtility = Nothing

            cavityXSectionControl.EraseDrawing()
            cavityXSectionControl = Nothing

            myInstance.Dispose()
            myInstance = Nothing
            resManager = Nothing
            'for clean exit in case of any error
            MyBase.Dispose()
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            GC.Collect()
        End Try

    End Sub
    ''' <summary>
    ''' KeyDown runs before KeyPress and stores the key in KeyPressKeyCode, so Enter, Tab and Escape
    ''' are recognised here and mapped to OK, focus movement and Cancel. Any key press also closes
    ''' an open popup.
    ''' </summary>
    Private Sub From_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ' ProcessTabKey moves forward when notShift is True and backward when Shift was held.
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
        If Not (Me.objPopup Is Nothing) Then
            Me.objPopup.Close()
            Me.objPopup = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Records the key and the Shift state for the KeyPress handler.
    ''' </summary>
    Private Sub From_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        If e.Shift = True Then
            notShift = False
        Else
            notShift = True
        End If

    End Sub

    ''' <summary>
    ''' Taking focus when the mouse enters lets the form's key handlers receive keys without a
    ''' click.
    ''' </summary>
    Private Sub frmAddModifyCavity_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        Focus()
    End Sub

    ''' <summary>
    ''' Sets the preview's ShowDimensionFromLS mode from the check box and redraws the preview. A
    ''' drawing error is ignored, so the mode change still stands.
    ''' </summary>
    Private Sub ChkDimFrmLS_CheckedChanged(sender As Object, e As EventArgs) Handles ChkDimFrmLS.CheckedChanged
        If ChkDimFrmLS.Checked Then
            cavityXSectionControl.ShowDimensionFromLS = True
        Else
            cavityXSectionControl.ShowDimensionFromLS = False
        End If
        Try
            cavityXSectionControl.EraseDrawing()
            SetVisualCavityData()
            DrawCavityPreviewWithUndercut()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub _txtCircleDepth_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtCircleDepth_1.GotFocus, _txtCircleDepth_2.GotFocus, _txtCircleDepth_3.GotFocus, _
       _txtCircleDepth_4.GotFocus, _txtCircleDepth_5.GotFocus, _txtCircleDepth_6.GotFocus, _
    _txtCircleDepth_7.GotFocus, _txtCircleDepth_8.GotFocus, _txtCircleDepth_9.GotFocus, _
    _txtCircleDepth_10.GotFocus, _txtCircleDepth_11.GotFocus


    End Sub
    Private Sub _txtCircleDepth_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtCircleDepth_1.LostFocus, _txtCircleDepth_2.LostFocus, _txtCircleDepth_3.LostFocus, _
       _txtCircleDepth_4.LostFocus, _txtCircleDepth_5.LostFocus, _txtCircleDepth_6.LostFocus, _
    _txtCircleDepth_7.LostFocus, _txtCircleDepth_8.LostFocus, _txtCircleDepth_9.LostFocus, _
    _txtCircleDepth_10.LostFocus, _txtCircleDepth_11.LostFocus

    End Sub

    ''' <summary>
    ''' Shared Click handler for the eleven sink step buttons. The step number is taken from the
    ''' button name after its 11-character prefix, so btnSinkStep7 gives step 7.
    ''' </summary>
    Private Sub SinkOrifice(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSinkStep1.Click, btnSinkStep2.Click, btnSinkStep3.Click, btnSinkStep4.Click, btnSinkStep5.Click, _
        btnSinkStep6.Click, btnSinkStep7.Click, btnSinkStep8.Click, btnSinkStep9.Click, btnSinkStep10.Click, _
        btnSinkStep11.Click

        Dim sourceButton As Button = DirectCast(sender, Button)
        Dim senderBtnName As String = sourceButton.Name
        senderBtnName = senderBtnName.Remove(0, 11)
        currentStepNo = CInt(senderBtnName)
        StepDimUpdate(CShort(currentStepNo))
        StretchStep.SetResourceManager(resManager)
        Dim StretchStepDlg As New StretchStep
        ' A button tagged TopPort gets the stretch caption, and any other button gets the sink
        ' caption.
        If sourceButton.Tag.ToString.Trim.ToLowerInvariant = "TopPort".ToLowerInvariant Then
            StretchStepDlg.DialogCaption = resManager.GetString("StretchCavityStep")
        Else
            StretchStepDlg.DialogCaption = resManager.GetString("SinkOrificePlug")
        End If

        StretchStepDlg.StepIndex = CInt(currentStepNo)
        ' The dialog starts at the current depth and is bounded below by the depth where the
        ' previous step's cone reaches this step's diameter.
        StretchStepDlg.MinStepDepth = GetMinStepDepth(currentStepNo)
        Dim currentStepDepth As Double = evaluateCircleDia(txtCircleDepth(currentStepNo).Text.Trim)
        StretchStepDlg.changeDepthVal = currentStepDepth
        ' Places the dialog beside the clicked button, using fixed offsets from the form's
        ' position.
        StretchStepDlg.Left = Left + sourceButton.Location.X + 42
        StretchStepDlg.Top = Top + sourceButton.Location.Y + 138

        ' The step is stretched only on OK, by the chosen depth minus the current one, so moving
        ' from 12 to 15 stretches by 3. The preview is then refreshed through the update button.
        If StretchStepDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim stretchStepObj As New StretchStepFunctions
            stretchStepObj.addModifyFormObj = Me
            stretchStepObj.CavityDataToStretch = CavityDataToEdit
            'perform the stretching
            stretchStepObj.StretchStep(currentStepNo, StretchStepDlg.changeDepthVal - currentStepDepth)
            stretchStepObj = Nothing
            cmdUpdatePreview.PerformClick()
            cmdOK.Focus()
        End If
        StretchStepDlg = Nothing
    End Sub
    ''' <summary>
    ''' Returns the depth where the previous step's cone ends, rounded to 4 places. This is the
    ''' previous depth plus half the diameter drop divided by the tangent of the previous step's
    ''' angle. Example: previous depth 8, diameters 10 and 6 and an angle of 45 give 10. An angle
    ''' within 0.0001 of 90 means a flat shoulder, so the previous depth itself is returned.
    ''' stepIndex must be at least 1, and the buttons supply 1 to 11.
    ''' </summary>
    Private Function GetMinStepDepth(ByVal stepIndex As Integer) As Double
        Dim prvDia, currentDia As Double
        Dim prvDepth, currentDepth, currentAngle As Double
        prvDia = evaluateCircleDia(txtCircleDia(stepIndex - 1).Text)
        currentDia = evaluateCircleDia(txtCircleDia(stepIndex).Text)
        prvDepth = evaluateCircleDia(txtCircleDepth(stepIndex - 1).Text)
        currentAngle = evaluateCircleDia(txtCircleAngle(stepIndex - 1).Text)
        If Math.Abs(currentAngle - 90) > 0.0001 Then
            currentDepth = Math.Round(prvDepth + ((prvDia - currentDia) * (0.5) / Math.Tan(currentAngle * Math.PI / 180)), 4)
        Else
            currentDepth = prvDepth
        End If
        Return currentDepth

    End Function

    ''' <summary>
    ''' isfocused is True only while the pointer is over one of the sink step buttons.
    ''' </summary>
    Private Sub Button1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnSinkStep1.MouseEnter, btnSinkStep2.MouseEnter, btnSinkStep3.MouseEnter, btnSinkStep4.MouseEnter, btnSinkStep5.MouseEnter, _
        btnSinkStep6.MouseEnter, btnSinkStep7.MouseEnter, btnSinkStep8.MouseEnter, btnSinkStep9.MouseEnter, btnSinkStep10.MouseEnter, _
        btnSinkStep11.MouseEnter
        isfocused = True
    End Sub
    Private Sub Button1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles btnSinkStep1.MouseLeave, btnSinkStep2.MouseLeave, btnSinkStep3.MouseLeave, btnSinkStep4.MouseLeave, btnSinkStep5.MouseLeave, _
        btnSinkStep6.MouseLeave, btnSinkStep7.MouseLeave, btnSinkStep8.MouseLeave, btnSinkStep9.MouseLeave, btnSinkStep10.MouseLeave, _
        btnSinkStep11.MouseLeave
        isfocused = False
    End Sub

    ''' <summary>
    ''' Clicking column 3 or 4 while column 3 is read-only shows a message that the cavity is from
    ''' an older version. Any click then loads the clicked port's dimensions, using the port number
    ''' in column 0. A header click has RowIndex -1, whose row lookup throws and is ignored.
    ''' </summary>
    Private Sub dataGridNetInfo_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dataGridNetInfo.CellClick
        Try
            If dataGridNetInfo.Columns(3).ReadOnly Then
                If e.ColumnIndex = 3 Or e.ColumnIndex = 4 Then
                    MsgBox(resManager.GetString("OldVersionCavity"), MsgBoxStyle.Information, "MDTools")
                End If
            End If
            cavityUpdated = False
            PortDimUpdate(CShort(dataGridNetInfo.Rows(e.RowIndex).Cells(0).Value))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs only after Shown has set IsFormLoaded, so values filled in during loading are not
    ''' validated. When a net name changes, its type comes from the part if the part knows it,
    ''' otherwise from CavityNetInfoColl, which is keyed by net name and updated here. The type is
    ''' then validated against the row's connection type, and any message becomes the cell's error
    ''' text.
    ''' </summary>
    Private Sub dataGridNetInfo_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dataGridNetInfo.CellValueChanged
        If IsFormLoaded Then
            If e.ColumnIndex = Column2.Index Then
                Dim mypos As Integer = e.RowIndex
                Dim connectionType = CStr(dataGridNetInfo.Rows(e.RowIndex).Cells(clmConnType.Index).Value)
                Dim netName = CStr(dataGridNetInfo.Rows(e.RowIndex).Cells(Column2.Index).Value)
                ' With either the connection type or the net name blank there is nothing to check,
                ' so earlier errors are cleared.
                If connectionType Is Nothing Or netName Is Nothing Or connectionType = "" Or netName = "" Then
                    dataGridNetInfo.Rows(e.RowIndex).Cells(clmConnType.Index).ErrorText = String.Empty
                    dataGridNetInfo.Rows(e.RowIndex).Cells(Column2.Index).ErrorText = String.Empty
                    Exit Sub
                End If
                oNetInfo = New VESTNetColor980.CNetColor
                Dim netType As String = String.Empty
                oNetInfo.GetNetType(swApp, netName, netType, partDoc)
                Dim errMSg As String
                ' An empty net type means the part supplied none, so the form's own collection
                ' decides it.
                If netType Is String.Empty Then
                    If CavityNetInfoColl.Contains(netName) Then
                        Dim newNetType As String = CStr(CavityNetInfoColl(netName))

                        If CheckMisMatchInNet(connectionType, newNetType) Then
                            CavityNetInfoColl.Remove(netName)
                            CavityNetInfoColl.Add(newNetType, netName)
                        End If
                        Dim IsOtherNetTypeExist As Boolean = False
                        Dim OtherNetType As String = String.Empty
                        ' If OtherNetTypeExist returns False, the entry is replaced by the other
                        ' row's type when one exists, or else by this row's connection type. A VB
                        ' Collection rejects a duplicate key, so each replacement removes the old
                        ' entry first.
                        If OtherNetTypeExist(mypos, netName, IsOtherNetTypeExist, OtherNetType, dataGridNetInfo) Then
                            'net type is fine
                        Else
                            If IsOtherNetTypeExist Then
                                CavityNetInfoColl.Remove(netName)
                                CavityNetInfoColl.Add(OtherNetType, netName)
                            Else
                                CavityNetInfoColl.Remove(netName)
                                CavityNetInfoColl.Add(connectionType, netName)
                            End If
                        End If
                    Else
                        ' A net seen here for the first time takes this row's connection type.
                        CavityNetInfoColl.Add(connectionType, netName)
                    End If

                End If
                errMSg = String.Empty
                dataGridNetInfo.Rows(e.RowIndex).Cells(clmConnType.Index).ErrorText = String.Empty
                dataGridNetInfo.Rows(e.RowIndex).Cells(Column2.Index).ErrorText = String.Empty
                If netType Is String.Empty Then
                    If CavityNetInfoColl.Contains(netName) Then
                        netType = CStr(CavityNetInfoColl(netName))
                    End If
                End If
                ValidationForNetType(connectionType, netName, errMSg, netType)
                dataGridNetInfo.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = errMSg
                ' Moves the current cell to the flow column once the net name is entered.
                dataGridNetInfo.CurrentCell = dataGridNetInfo.Rows(e.RowIndex).Cells(clmFlow.Index)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Selecting a row loads that port's dimensions, as a cell click does. Errors are ignored.
    ''' </summary>
    Private Sub dataGridNetInfo_SelectionChanged(sender As Object, e As EventArgs) Handles dataGridNetInfo.SelectionChanged
        Try
            cavityUpdated = False
            If dataGridNetInfo.SelectedRows.Count > 0 Then
                PortDimUpdate(CShort(dataGridNetInfo.SelectedRows(0).Cells(0).Value))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Set once the form is first shown, which enables the checks in CellValueChanged.
    ''' </summary>
    Private Sub frmAddModifyCavity_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        IsFormLoaded = True
    End Sub

    ''' <summary>
    ''' Leaving column 5 closes its popup, if one is open.
    ''' </summary>
    Private Sub dataGridNetInfo_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dataGridNetInfo.CellLeave
        If e.ColumnIndex = 5 Then
            If Not (Me.objPopup Is Nothing) Then
                Me.objPopup.Close()
                Me.objPopup = Nothing
            End If
        End If
    End Sub
End Class
