' Fills the add-drill dialog from a selected cavity and tears it down again on close. On load the
' form positions itself over the SolidWorks window and calls CopyOfActivate. That method reads the
' cavity through CavityData and refuses bolt holes, locating pins, parents with no free step and
' full seven-row machine tables. Otherwise it fills the machining rows, the maximum drill diameter
' and the last and second-last circle values. Checking a position button hands its row number to
' MoveData, and closing hides any preview graphics and drops the object references the form held.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.swconst
Partial Public Class frmAddDrill
   Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

   ''' <summary>
   ''' Cavity object, read late-bound; CopyOfActivate passes it to CavityData and takes the
   ''' component ID from its Name, so it must be set before Load runs.
   ''' </summary>
   Dim oCav As Object
   ''' <summary>
   ''' Shared instance; the close handler disposes it and then sets it to Nothing, also when
   ''' disposing throws.
   ''' </summary>
   Private Shared myInstance As frmAddDrill

   ''' <summary>
   ''' Runs from Load and fills the dialog. Each refusal sets iscancel and hides the form, and any
   ''' runtime error jumps to ErrHndl, which does the same with the error text. j never changes from
   ''' 1, so row 1 is the preselected position whenever the method reaches its end.
   ''' </summary>
   Private Sub CopyOfActivate()
      On Error GoTo ErrHndl
      Dim j As Short
      j = 1
      ' Nothing below reads the cavity unless PrepareCavityForRead succeeds.
      oCavData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)

      If oCavData.PrepareCavityForRead Then
         oCavData.CavityAxis(oCavityAxis)
         ' The type is trimmed and upper-cased before comparing, so case and padding do not
         ' matter.
         If UCaseN(Trim(oCavData.CavityType)) = "BH" Or UCaseN(Trim(oCavData.CavityType)) = "LP" Then
            Me.Hide()
            MsgBox(resManager.GetString("CannotAddADrillToABoltHoleAndALocatingPin"), 64, "MDTools")
            iscancel = True
            Exit Sub
         Else
            ' A parent with zero free steps leaves nowhere to attach the drill.
            If MOrificePlug.NumberOfFreeStepsInParent(oCavData) = 0 Then
               Me.Hide()
               MsgBox(resManager.GetString("NoStepIsFreeForAddingADrill"), 64, "MDTools")
               iscancel = True
               Exit Sub
            End If

            'Count total number of drill Operations and updating throughout the code
            TotalNumberOfOperations = 0
            Dim i As Short
            For i = 1 To 7
               'this is handled because sometimes Tool No is filled but no other property is filled.
               If Trim(oCavData.GetMachineDia(i)) <> "" Or Trim(oCavData.GetMachineDepth(i)) <> "" Or Trim(oCavData.GetMachineOperation(i)) <> "" Or Trim(oCavData.GetMachineTool(i)) <> "" Then
                  TotalNumberOfOperations = TotalNumberOfOperations + 1
               End If
            Next
            ' With all seven rows used there is no room for another operation; unlike the other
            ' refusals, this one also closes the form.
            If TotalNumberOfOperations = 7 Then
               Me.Hide()
               MsgBox(resManager.GetString("NoMoreMachineSequenceCanBeAdded"), 64, "MDTools")
               Me.Close()
               iscancel = True
               Exit Sub
            End If

            i = 12 'index for getting last circle dia,depth and angle
            Dim xxxDia As Double
            xxxDia = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(i))

            ' The i = 12 term forces at least one step, so circle 12 itself is never taken here;
            ' the loop then walks down until a diameter is non-zero. Example: circles 0 to 4 set
            ' and 5 to 12 empty stops at i = 4, so MaxDrillDia is the diameter of circle 4.
            Do While (xxxDia = 0 Or i = 12) And i >= 0
               i = i - 1
               xxxDia = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(i))
            Loop

            MaxDrillDia = xxxDia

            lblMaxDia.Text = CStr(MaxDrillDia)

            IsEqualIncluded = False

            ' When MaxCircle12Dia is set and smaller, it caps the drill; the label then reads <=
            ' and IsEqualIncluded records that the cap itself is allowed.
            If oCavData.MaxCircle12Dia <> "" Then
               If MaxDrillDia > oUtil.EvaluateCircleDia(oCavData.MaxCircle12Dia) Then
                  MaxDrillDia = oUtil.EvaluateCircleDia(oCavData.MaxCircle12Dia)
                  lblMaxDia.Text = CStr(MaxDrillDia)
                  Label6.Text = "<="
                  IsEqualIncluded = True
               End If
            End If

            ' Used rows are enabled and filled, and each Tag keeps a copy of the depth and
            ' diameter as read, beside the editable text. An empty row is enabled only if it is
            ' row 1 or directly follows a used row, which marks where a new drill may go. Example:
            ' rows 1 to 3 used enables options 1 to 4 and leaves iPrevSelectedRow = 4.
            For i = 1 To 7

               If Trim(oCavData.GetMachineDia(i)) <> "" Or Trim(oCavData.GetMachineDepth(i)) <> "" Or Trim(oCavData.GetMachineOperation(i)) <> "" Or Trim(oCavData.GetMachineTool(i)) <> "" Then
                  Select Case i
                     Case 1
                        optPosition1.Enabled = True
                        txtMachineDepth1.Text = oCavData.GetMachineDepth(i)
                        txtMachineDepth1.Tag = oCavData.GetMachineDepth(i)
                        txtMachineDia1.Tag = oCavData.GetMachineDia(i)
                        txtMachineDia1.Text = oCavData.GetMachineDia(i)
                        txtMachineTool1.Text = oCavData.GetMachineTool(i)
                        txtMachineOperation1.Text = oCavData.GetMachineOperation(i)
                     Case 2
                        optPosition2.Enabled = True
                        txtMachineDepth2.Text = oCavData.GetMachineDepth(i)
                        txtMachineDepth2.Tag = oCavData.GetMachineDepth(i)
                        txtMachineDia2.Tag = oCavData.GetMachineDia(i)
                        txtMachineDia2.Text = oCavData.GetMachineDia(i)
                        txtMachineTool2.Text = oCavData.GetMachineTool(i)
                        txtMachineOperation2.Text = oCavData.GetMachineOperation(i)
                     Case 3
                        optPosition3.Enabled = True
                        txtMachineDepth3.Text = oCavData.GetMachineDepth(i)
                        txtMachineDepth3.Tag = oCavData.GetMachineDepth(i)
                        txtMachineDia3.Tag = oCavData.GetMachineDia(i)
                        txtMachineDia3.Text = oCavData.GetMachineDia(i)
                        txtMachineTool3.Text = oCavData.GetMachineTool(i)
                        txtMachineOperation3.Text = oCavData.GetMachineOperation(i)
                     Case 4
                        optPosition4.Enabled = True
                        txtMachineDepth4.Text = oCavData.GetMachineDepth(i)
                        txtMachineDepth4.Tag = oCavData.GetMachineDepth(i)
                        txtMachineDia4.Tag = oCavData.GetMachineDia(i)
                        txtMachineDia4.Text = oCavData.GetMachineDia(i)
                        txtMachineTool4.Text = oCavData.GetMachineTool(i)
                        txtMachineOperation4.Text = oCavData.GetMachineOperation(i)
                     Case 5
                        optPosition5.Enabled = True
                        txtMachineDepth5.Text = oCavData.GetMachineDepth(i)
                        txtMachineDepth5.Tag = oCavData.GetMachineDepth(i)
                        txtMachineDia5.Tag = oCavData.GetMachineDia(i)
                        txtMachineDia5.Text = oCavData.GetMachineDia(i)
                        txtMachineTool5.Text = oCavData.GetMachineTool(i)
                        txtMachineOperation5.Text = oCavData.GetMachineOperation(i)
                     Case 6
                        optPosition6.Enabled = True
                        txtMachineDepth6.Text = oCavData.GetMachineDepth(i)
                        txtMachineDepth6.Tag = oCavData.GetMachineDepth(i)
                        txtMachineDia6.Tag = oCavData.GetMachineDia(i)
                        txtMachineDia6.Text = oCavData.GetMachineDia(i)
                        txtMachineTool6.Text = oCavData.GetMachineTool(i)
                        txtMachineOperation6.Text = oCavData.GetMachineOperation(i)
                     Case 7
                        optPosition7.Enabled = True
                        txtMachineDepth7.Text = oCavData.GetMachineDepth(i)
                        txtMachineDepth7.Tag = oCavData.GetMachineDepth(i)
                        txtMachineDia7.Tag = oCavData.GetMachineDia(i)
                        txtMachineDia7.Text = oCavData.GetMachineDia(i)
                        txtMachineTool7.Text = oCavData.GetMachineTool(i)
                        txtMachineOperation7.Text = oCavData.GetMachineOperation(i)
                  End Select
               Else
                  If i <> 1 Then
                     If Trim(oCavData.GetMachineDia(i - 1)) <> "" Or Trim(oCavData.GetMachineDepth(i - 1)) <> "" Or Trim(oCavData.GetMachineOperation(i - 1)) <> "" Or Trim(oCavData.GetMachineTool(i - 1)) <> "" Then
                        Select Case i
                           Case 1
                              optPosition1.Enabled = True
                           Case 2
                              optPosition2.Enabled = True
                           Case 3
                              optPosition3.Enabled = True
                           Case 4
                              optPosition4.Enabled = True
                           Case 5
                              optPosition5.Enabled = True
                           Case 6
                              optPosition6.Enabled = True
                           Case 7
                              optPosition7.Enabled = True
                        End Select
                        ' iPrevSelectedRow ends at the last empty row that follows a used one.
                        iPrevSelectedRow = i
                     End If
                  Else
                     optPosition1.Enabled = True
                     iPrevSelectedRow = 1
                  End If
               End If
            Next

            Dim yyyDia As Double
            ' Circle 12 is the top slot; when it holds a diameter, its values become the last
            ' circle directly.
            i = 12 'index for getting last circle dia,depth and angle
            yyyDia = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(i))

            If yyyDia <> 0 Then
               lastCircleDia = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(i))
               strLastCircleDia = oCavData.GetCircleDia(i)
               lastCircleDepth = oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(i))
               lastCircleAngle = oUtil.EvaluateCircleDia(oCavData.GetCircleAngle(i))
               lastCircle = i
               'Puttign last circle detail here because if there are no more circles to drill

               IsSunCav = oCavData.IsSunCavity
               ' Only a sun cavity reads an offset depth; any other cavity uses zero.
               If IsSunCav Then
                  offsetDepth = oUtil.EvaluateCircleDia(oCavData.OffsetDistance)
               Else
                  offsetDepth = 0
               End If
            End If


            ' This is the same walk as for MaxDrillDia, so the second-last circle is the highest
            ' non-zero slot below 12.
            Do While (yyyDia = 0 Or i = 12) And i >= 0
               i = i - 1
               yyyDia = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(i))
            Loop

            secondlastCircleDia = yyyDia
            strSecondLastCircleDia = oCavData.GetCircleDia(i)

            ' For any slot but 0, the depth of slot 0 is added. Example: depth(3) = 10 and
            ' depth(0) = 5 give 15.
            If i = 0 Then
               secondlastCircleDepth = oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(i))
            Else
               secondlastCircleDepth = oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(i)) + oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(0))
            End If

            secondlastCircle = i
            secondlastCircleAngle = oUtil.EvaluateCircleDia(oCavData.GetCircleAngle(i))

            ' With a zero last diameter, the second-last values move up to last and the
            ' second-last fields are cleared; Nothing sets numeric fields to zero. The
            ' current-diameter label shows the text only when the promoted circle is slot 0, and
            ' 0.000 otherwise.
            If lastCircleDia = 0 Then
               lastCircleDia = secondlastCircleDia
               strLastCircleDia = strSecondLastCircleDia
               lastCircleDepth = secondlastCircleDepth
               lastCircle = secondlastCircle
               secondlastCircle = Nothing
               lastCircleAngle = secondlastCircleAngle
               secondlastCircleDia = Nothing
               secondlastCircleDepth = Nothing
               secondlastCircleAngle = Nothing
               If lastCircle = 0 Then
                  lblCurrentDia.Text = strLastCircleDia
               Else
                  lblCurrentDia.Text = "0.000"
               End If
            Else
               lblCurrentDia.Text = strLastCircleDia
            End If

            If MaxDrillDia <> 0 Then
            End If

            ' A virtual cavity takes its centre from the face through the math utility; others use
            ' model coordinates.
            If oCavData.IsVirtual Then
               oPoint = oCavData.getCavityCenterPointOnFace(swApp.GetMathUtility)
            Else
               oCavData.CavityCenterModelCord(oPoint)
            End If

            ' The preview centre is split by sun cavity instead: sun cavities use the face point,
            ' others the model coordinates.
            If oCavData.IsSunCavity = False Then
               If oCavData.CavityCenterModelCord(oPreviewCenterPoint) Then
               End If
            Else
               oPreviewCenterPoint = oCavData.getCavityCenterPointOnFace(swApp.GetMathUtility)
            End If

            oCavData.GetCavityFace(oface)

            Dim strCavityCompName
            ' The component ID drops a trailing port application name, compared
            ' case-insensitively. Example: Name ABC-12-XYZ with PortApplicationName XYZ gives
            ' ABC-12-, with the hyphen kept. A name with no hyphen is used whole.
            strCavityCompName = Split(oCav.Name, "-")

            If UBound(strCavityCompName) > 0 Then
               If UCaseN(strCavityCompName(UBound(strCavityCompName))) = UCaseN(oCavData.PortApplicationName) Then
                  StrComponentID = Strings.Left(oCav.Name, Len(oCav.Name) - Len(oCavData.PortApplicationName))
               Else
                  StrComponentID = oCav.Name
               End If
            Else
               StrComponentID = strCavityCompName(0)
            End If


         End If
      End If
      ' This is set even when PrepareCavityForRead fails, because it sits outside both If blocks.
      drillAngle = 59


      ' Checking the button raises CheckedChanged, and so MoveData(1), only if it was not already
      ' checked. The refusals return before reaching this.
      Select Case j
         Case 1
            optPosition1.Checked = True
         Case 2
            optPosition2.Checked = True
         Case 3
            optPosition3.Checked = True
         Case 4
            optPosition4.Checked = True
         Case 5
            optPosition5.Checked = True
         Case 6
            optPosition6.Checked = True
         Case 7
            optPosition7.Checked = True
      End Select


      Dim layoutVar As VESTReadCavityData980.Extensions.classes.LayoutVariables
      layoutVar = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
      ' The tip-depth box is checked whenever the layout does not use full bore depth.
      depthToTipCheckBox.Checked = Not layoutVar.IsFullBoreDepth

      layoutVar = Nothing

      Exit Sub
' Any runtime error in the method lands here; the form is hidden and cancelled, not closed.
ErrHndl:
      Me.Hide()
      MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
      iscancel = True
   End Sub

   Private Sub frmAddDrill_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

   End Sub

   Private Sub frmAddDrill_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
      Try
         ' Positioning failures are swallowed so the dialog still opens.
         Call SetDialogPosition(Me, swApp, True, False)
      Catch ex As Exception

      End Try

      ' This is reset before CopyOfActivate, which sets it again on any refusal.
      isCancel = False

      ' The flag is shared by all forms, so this switches off the cross-thread check for the whole
      ' process.
      System.Windows.Forms.Form.CheckForIllegalCrossThreadCalls = False
      CopyOfActivate()
   End Sub


   ''' <summary>
   ''' Returns focus to the SolidWorks main window and hides the preview: a temporary body through
   ''' Hide, otherwise through HideBody. It then releases the references. If myInstance is Nothing
   ''' or disposing throws, the Catch still clears it.
   ''' </summary>
   Private Sub frmAddDrill_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
      Try
         Call SetForegroundWindow(swApp.Frame.GetHwnd)

         If Not oGraphics Is Nothing Then
            If oGraphics.IsTemporaryBody Then
               oGraphics.Hide(partDoc)
            Else
               oGraphics.HideBody(True)
            End If
         End If
         swApp = Nothing
         partDoc = Nothing
         oCav = Nothing
         oCavData = Nothing
         oUtil = Nothing
         oPoint = Nothing
         oface = Nothing
         resManager = Nothing
         myInstance.Dispose()
         MyBase.Dispose()
         myInstance = Nothing
         GC.Collect()
      Catch exp As Exception
         myInstance = Nothing
      End Try
      ' Catching an exception also fills Err in VB, so it is cleared here to avoid leaving a stale
      ' error for later code that checks Err.
      If Err.Number <> 0 Then
         Err.Clear()
      End If
   End Sub

   ''' <summary>
   ''' Only the button becoming checked acts; the button being unchecked raises the same event and
   ''' is ignored, so MoveData runs once per switch. eventSender.Checked is resolved late-bound
   ''' under Option Strict Off.
   ''' </summary>
   Private Sub optPosition1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition1.CheckedChanged
      If eventSender.Checked Then

         MoveData(1)
      End If
   End Sub

   ''' <summary>
   ''' Rows 2 to 7 follow the same pattern, each passing its own row number to MoveData.
   ''' </summary>
   Private Sub optPosition2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition2.CheckedChanged
      If eventSender.Checked Then
         MoveData(2)
      End If
   End Sub

   Private Sub optPosition3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition3.CheckedChanged
      If eventSender.Checked Then
         MoveData(3)
      End If
   End Sub

   Private Sub optPosition4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition4.CheckedChanged
      If eventSender.Checked Then
         MoveData(4)
      End If
   End Sub

   Private Sub optPosition5_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition5.CheckedChanged
      If eventSender.Checked Then
         MoveData(5)
      End If
   End Sub

   Private Sub optPosition6_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition6.CheckedChanged
      If eventSender.Checked Then
         MoveData(6)
      End If
   End Sub

   Private Sub optPosition7_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition7.CheckedChanged
      If eventSender.Checked Then
         MoveData(7)
      End If
   End Sub
End Class
