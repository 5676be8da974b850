' Drives a drill-operation dialog for a cavity feature in a SolidWorks document. GetInstance
' creates the form only when no instance exists, and ShowForm opens it owned by the SolidWorks
' main window. Toggling the flat-bottom box sets the operation name and tip angle. It then
' recomputes a minimum and maximum drill depth from the class's stored diameters, depths and
' angles of the last two circles, and picks the step number used in the "$STEP" references. The
' tool button opens a tool-library dialog, copies back the chosen diameter and matches the
' flat-bottom box to the choice made there. updateforMidStep repoints step references in every
' position row that is not selected.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.swconst
Imports sw = SolidWorks.Interop.sldworks
Imports swpublished = SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swpublished
Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Seven position radio buttons; in updateforMidStep, optPositionN guards txtMachineDiaN and
    ''' txtMachineDepthN with the same N.
    ''' </summary>
    Public WithEvents optPosition1 As System.Windows.Forms.RadioButton
    Public WithEvents optPosition2 As System.Windows.Forms.RadioButton
    Public WithEvents optPosition3 As System.Windows.Forms.RadioButton
    Public WithEvents optPosition4 As System.Windows.Forms.RadioButton
    Public WithEvents optPosition5 As System.Windows.Forms.RadioButton
    Public WithEvents optPosition6 As System.Windows.Forms.RadioButton
    Public WithEvents optPosition7 As System.Windows.Forms.RadioButton
#End Region

    ' LengthUnit variable to select the Unit System for Dimensions.

    ' Temporary variable

    ' for localization


    Public Shared Function GetInstance(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, ByVal nLengthUnit As swLengthUnit_e) As frmAddDrill
        ' Acts as a single-instance gate: when a form already exists this returns Nothing rather
        ' than the existing form, so callers must check the result before calling ShowForm.
        If (myInstance Is Nothing = True) Then
            myInstance = New frmAddDrill(Value, oDocument, oCavityFeature, nLengthUnit)
            GetInstance = myInstance
        Else
            GetInstance = Nothing
        End If
    End Function

    Public Sub ShowForm()
        ' The SolidWorks main frame handle, wrapped in SolidWorksWindow, is passed to Show as the
        ' owner, so the dialog stays modeless but sits over the SolidWorks window.
        Me.Show(New SolidWorksWindow(CLng(swApp.Frame.GetHWnd)))

    End Sub

    Private Sub updateforMidStep(ByVal secondCircleName As String, ByVal lastCircleName As String)
        ' Each of the seven rows is handled the same way: a row whose radio button is unchecked
        ' has any diameter or depth text exactly equal to secondCircleName replaced by
        ' lastCircleName. The checked row is left untouched, and text that only partly matches is
        ' not changed.
        If optPosition1.Checked = False Then


            If Me.txtMachineDia1.Text = secondCircleName Then
                Me.txtMachineDia1.Text = lastCircleName
            End If

            If Me.txtMachineDepth1.Text = secondCircleName Then
                Me.txtMachineDepth1.Text = lastCircleName
            End If

        End If

        If optPosition2.Checked = False Then


            If Me.txtMachineDia2.Text = secondCircleName Then
                Me.txtMachineDia2.Text = lastCircleName
            End If

            If Me.txtMachineDepth2.Text = secondCircleName Then
                Me.txtMachineDepth2.Text = lastCircleName
            End If

        End If

        If optPosition3.Checked = False Then


            If Me.txtMachineDia3.Text = secondCircleName Then
                Me.txtMachineDia3.Text = lastCircleName
            End If

            If Me.txtMachineDepth3.Text = secondCircleName Then
                Me.txtMachineDepth3.Text = lastCircleName
            End If

        End If

        If optPosition4.Checked = False Then


            If Me.txtMachineDia4.Text = secondCircleName Then
                Me.txtMachineDia4.Text = lastCircleName
            End If

            If Me.txtMachineDepth4.Text = secondCircleName Then
                Me.txtMachineDepth4.Text = lastCircleName
            End If

        End If

        If optPosition5.Checked = False Then


            If Me.txtMachineDia5.Text = secondCircleName Then
                Me.txtMachineDia5.Text = lastCircleName
            End If

            If Me.txtMachineDepth5.Text = secondCircleName Then
                Me.txtMachineDepth5.Text = lastCircleName
            End If

        End If

        If optPosition6.Checked = False Then


            If Me.txtMachineDia6.Text = secondCircleName Then
                Me.txtMachineDia6.Text = lastCircleName
            End If

            If Me.txtMachineDepth6.Text = secondCircleName Then
                Me.txtMachineDepth6.Text = lastCircleName
            End If

        End If

        If optPosition7.Checked = False Then


            If Me.txtMachineDia7.Text = secondCircleName Then
                Me.txtMachineDia7.Text = lastCircleName
            End If

            If Me.txtMachineDepth7.Text = secondCircleName Then
                Me.txtMachineDepth7.Text = lastCircleName
            End If

        End If

    End Sub

    Private Sub CheckFlatBottomDrill_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckFlatBottomDrill.CheckStateChanged

        ' Flat bottom forces a fixed 90 angle and locks the angle box, greying it with the Control
        ' colour so the value can't be edited while checked.
        If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked Then
            TextMSOperation.Text = "F.B.DRILL"
            TextAngle.Text = "90"
            TextAngle.Enabled = False
            TextAngle.BackColor = System.Drawing.SystemColors.Control
            drillAngle = 90

        Else
            ' TextAngle.Tag holds the angle restored on uncheck. drillAngle falls back to the Tag
            ' when the restored text is blank.
            TextAngle.Text = CStr(TextAngle.Tag)
            TextAngle.Enabled = True
            TextAngle.BackColor = System.Drawing.SystemColors.Window
            TextMSOperation.Text = "DRILL"

            If TextAngle.Text <> "" Then
                drillAngle = CDbl(TextAngle.Text)
            Else
                drillAngle = CDbl(TextAngle.Tag)
            End If
        End If


        ' The depth window depends on whether a second-last circle exists and whether the drill is
        ' wider than the last circle. A zero MaxDrillDepth means no upper limit applies. Angle
        ' values pass through AngleConverter/180 before Math.Tan, which works in radians. An angle
        ' of exactly 90 takes the plain depth instead, skipping the tangent.
        If drillDia <> 0 Then
            If secondlastCircleDia <> 0 Then
                If drillDia > lastCircleDia Then
                    If secondlastCircleAngle <> 90 Then
                        ' Depth at which the drill diameter meets the second-last circle's taper.
                        ' For example, depth 5, diameter 10, drill 8 and a tangent of 2 give 5 +
                        ' (10 − 8)/(2·2) = 5.5.
                        MinDrillDepth = secondlastCircleDepth + (secondlastCircleDia - drillDia) / (2 * Math.Tan(secondlastCircleAngle * AngleConverter / 180))
                        If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked Then
                            MaxDrillDepth = lastCircleDepth
                        Else
                            ' Pulls the limit up by the drill's own taper over the width
                            ' difference. For example, depth 10, drill 8, last diameter 6 and a
                            ' tangent of 1 give 10 − 2/2 = 9. A flat-bottom drill skips this and
                            ' uses the last depth directly.
                            MaxDrillDepth = lastCircleDepth - (drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180))
                        End If
                    Else
                        MinDrillDepth = secondlastCircleDepth
                        If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked Then
                            MaxDrillDepth = lastCircleDepth
                        Else
                            MaxDrillDepth = lastCircleDepth - (drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180))
                        End If

                    End If

                    ' A drill wider than the last circle is tied to the step after the second-last
                    ' circle.
                    drillCircle = secondlastCircle + 1
                Else

                    If lastCircleAngle <> 90 Then
                        MinDrillDepth = lastCircleDepth + (lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180))
                        MaxDrillDepth = 0 'Not Valid in this case
                    Else
                        MinDrillDepth = lastCircleDepth
                        MaxDrillDepth = 0 'Not Valid in this case
                    End If

                    'for Sun cav
                    If IsSunCav = True Then
                        ' For a Sun cavity the minimum is lowered by offsetDepth, and fT is
                        ' cleared.
                        MinDrillDepth = MinDrillDepth - offsetDepth
                        fT = False
                    End If

                    drillCircle = lastCircle
                End If
            Else
                ' Without a second-last circle but with a nonzero lastCircle, a wider drill gets
                ' no limits at all, and the step is fixed at 12.
                If lastCircle <> 0 Then
                    If drillDia > lastCircleDia Then
                        MinDrillDepth = 0
                        MaxDrillDepth = 0
                    Else

                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + (lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180))
                            MaxDrillDepth = 0 'Not Valid in this case
                        Else
                            MinDrillDepth = lastCircleDepth
                            MaxDrillDepth = 0 'Not Valid in this case
                        End If
                    End If
                    drillCircle = 12
                Else
                    ' With lastCircle zero, a wider drill keeps a maximum from the drill taper and
                    ' uses step 0. A narrower one gets only a minimum, with step 12.
                    If drillDia > lastCircleDia Then
                        MinDrillDepth = 0
                        MaxDrillDepth = lastCircleDepth - (drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180))
                        drillCircle = 0
                    Else
                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + (lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180))
                            MaxDrillDepth = 0 'Not Valid in this case
                        Else
                            MinDrillDepth = lastCircleDepth
                            MaxDrillDepth = 0 'Not Valid in this case
                        End If
                        drillCircle = 12
                    End If
                End If
            End If
            ' Both references name the same step, so drillCircle 3 writes "$STEP3" into the
            ' diameter and depth boxes.
            TextMSDia.Text = "$STEP" & CStr(drillCircle)
            TextMSDepth.Text = "$STEP" & CStr(drillCircle)
            ' Depths are rounded to three decimals for the labels only; MinDrillDepth and
            ' MaxDrillDepth keep full precision.
            lblGr8Val.Text = Math.Round(MinDrillDepth, 3)
            lblLessValue.Text = Math.Round(MaxDrillDepth, 3)
        Else
            ' A zero drill diameter means no drill is chosen yet: the labels show zero, step 13 is
            ' recorded and the step references are cleared.
            lblGr8Val.Text = "0.000"
            lblLessValue.Text = "0.000"
            drillCircle = 13
            TextMSDia.Text = ""
            TextMSDepth.Text = ""
        End If


    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub

    Private Sub cmdDrillTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDrillTool.Click

        ' Gettting Tool Library

        Dim myToolDB As frmTool
        Dim IsLibrary As Short
        Dim dMaxDrillDia As Double
        Dim strDia As String

        ' The value 2 is passed to frmTool as its library mode.
        IsLibrary = 2

        Call frmTool.SetResourceManager(resManager)
        myToolDB = New frmTool(swApp, LengthUnit, IsLibrary)

        ' The tool dialog opens with its flat-bottom option matching this form's check box.
        If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            myToolDB.optFlatBottom.Checked = False
        Else
            myToolDB.optFlatBottom.Checked = True
        End If


        ' dMaxDrillDia stays at its default zero unless MaxDrillDia is set, so a zero MaxDrillDia
        ' passes zero.
        If MaxDrillDia <> 0 Then
            dMaxDrillDia = MaxDrillDia
        End If

        strDia = TextDia.Text

        myToolDB.showToolDialog((0), dMaxDrillDia, strDia)

        ' If Tool is selected Update it on the Textbox
        If Trim(strDia) <> "" Then
            ' strDia is read again after the dialog, and a non-blank value replaces TextDia.
            ' Setting CheckState raises CheckStateChanged only when the state actually changes,
            ' and that handler then recomputes the operation name, angle and depth limits.
            TextDia.Text = strDia
            If myToolDB.IsFlatBottomDrillSelected Then
                CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End If

        myToolDB = Nothing

    End Sub
End Class
