' Drives the cavity-location dialog, which picks the ports on two connecting cavities, rotates and
' re-places the preview graphics, and checks the typed X and Y values. A selection made in the
' part document reaches oPartDoc_NewSelectionNotify, which sends it to the handler of whichever
' pick checkbox is checked. Those handlers fill the port combos through PopulatePortNumberList.
' The CheckedChanged handlers keep at most one pick mode active and switch the application's
' selection filters to match. The preview is rebuilt from oCavityStruct and moved by the offset
' between oPointToInsert and oNewCavityCenterPt. A few geometry helpers work out offsets, depths
' and port net names from cavity dimensions.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices

Imports VESTCavityStructure980.CCavityStructure
Imports VESTCavityStructure980.CCavityStructs
Imports VESTDatabaseutility980.modDataBase
Imports VESTReadCavityData980.modRead
Imports VESTCavityBrowser980.Cavity_Browser
Imports VESTCavityGraphics980.CreateGraphics
Imports System.ComponentModel
Imports VestLocalization

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form
    'used to store the new Center Pt of Cavity for create graphics and also for checking the pt

    'this holds the cavity details for swap fn


    Private Sub PopulatePortNumberList(ByVal selectedFace As Face2, Optional ByVal DropDownList As Boolean = True)

        Dim i As Short
        Dim numPorts As Short
        Dim j As Short
        Dim oCavData As VESTReadCavityData980.Extensions.classes.CavityData
        ' IsCavity1 picks which connecting cavity and which port combo to fill, and the two
        ' branches below mirror each other. The method exits early, without filling the combo, for
        ' old non-virtual cavities, unsupported types, angle holes, the other slot's cavity, or
        ' the cavity being cut.
        If IsCavity1 = True Then

            ' If PrepareCavityForRead fails, nothing is shown and the Else branch drops the
            ' ConnectingCavity1 reference, so callers see that no cavity is held.
            oCavData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
            If oCavData.PrepareCavityForRead Then
                ' Non-virtual cavities whose version evaluates below 2 are rejected outright.
                ' Virtual cavities skip this version gate.
                If evaluateCircleDia(oCavData.CavityVersion) < 2 And Not oCavData.IsVirtual Then
                    MsgBox(resManager.GetString("ThisCavityHasBeenCreatedUsingAnOlderVersionOfMdtools") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub

                End If

                ' Slot, O-ring and undercut rejections exit without clearing the port combo,
                ' unlike the bolt-hole, locating-pin and angle-hole cases that follow.
                If UCaseN(Trim(oCavData.CavityType)) = UCaseN(Trim("SLOT")) Or UCaseN(Trim(oCavData.CavityType)) = UCaseN(Trim("ORING")) Or UCaseN(Trim(oCavData.CavityType)) = UCaseN(Trim("UNDERCUT")) Then
                    MsgBox(resManager.GetString("ThisCommandDoesntSupportSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                ElseIf UCaseN(oCavData.CavityType) = "BH" Then
                    MsgBox(resManager.GetString("CannotConnectToBoltHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub

                ElseIf UCaseN(oCavData.CavityType) = "LP" Then
                    MsgBox(resManager.GetString("CannotConnectToLocatingPinHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                ElseIf evaluateCircleDia(oCavData.AngleBeta) > 0 Then
                    MsgBox(resManager.GetString("CannotConnectToAnAngleHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub

                End If

                ' Two cavities are treated as the same when their Name values match, so a cavity
                ' cannot fill both connecting slots.
                If Not ConnectingCavity2 Is Nothing Then
                    If ConnectingCavity1.Name = ConnectingCavity2.Name Then
                        MsgBox(resManager.GetString("SelectedCavityIsSameAsCavity") & resManager.GetString("A2") & ". " & resManager.GetString("SelectADifferentCavity"), MsgBoxStyle.Information, "MDTools")
                        ComboConnectingCavity1Port.Items.Clear()
                        Exit Sub
                    End If
                End If

                ' During the Cut Cavity command, the chosen cavity must not be the cavity being
                ' cut. A match is either the same CavityID, or the same FootPrintID when the
                ' chosen cavity is a footprint.
                If strCommandName = "Cut Cavity" Then
                    If Not ConnectingCavity1 Is Nothing Then
                        If oCavData.CavityID = oCavityStruct.CavityID Or (oCavData.FootPrintID = oCavityStruct.FootPrintID And oCavData.IsFootPrint) Then
                            MsgBox("Cannot connect to same cavity.", MsgBoxStyle.Information, "MDTools")
                            ComboConnectingCavity1Port.Items.Clear()
                            Exit Sub
                        End If
                    End If
                End If
                ComboConnectingCavity1Port.Items.Clear()


                numPorts = oCavData.NumberOfPorts

                ' Zero ports and one port give the same result: a single locked entry "1", so a
                ' port value always exists for later reads.
                If numPorts = 0 Then
                    ComboConnectingCavity1Port.Items.Add(CStr(1))
                    ComboConnectingCavity1Port.SelectedIndex = 0
                    ComboConnectingCavity1Port.Enabled = False

                ElseIf numPorts = 1 Then
                    ComboConnectingCavity1Port.Items.Add(CStr(1))
                    ComboConnectingCavity1Port.SelectedIndex = 0
                    ComboConnectingCavity1Port.Enabled = False

                Else
                    ' With two or more ports, entries run from "1" to numPorts. For example,
                    ' numPorts = 3 gives "1", "2" and "3", and the user may choose among them.
                    For j = 1 To numPorts
                        ComboConnectingCavity1Port.Items.Add(CStr(j))
                    Next
                    ComboConnectingCavity1Port.Enabled = True


                    ' Errors raised while resolving the port from the picked face are swallowed,
                    ' leaving the combo filled but with no selection.
                    Try
                        If Not selectedFace Is Nothing Then
                            Dim oColor As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                            ' A positive index from the picked face preselects that port.
                            ' Otherwise the list opens, when DropDownList allows it, so the user
                            ' can pick a port.
                            Dim PortIndex As Integer = oColor.GetPortIndexFromFace(selectedFace, oCavData)
                            If PortIndex > 0 Then
                                Me.ComboConnectingCavity1Port.Text = PortIndex
                            Else
                                If DropDownList Then
                                    ComboConnectingCavity1Port.DroppedDown = True

                                End If

                            End If
                        Else
                            If DropDownList Then
                                ComboConnectingCavity1Port.DroppedDown = True
                            End If

                        End If
                    Catch ex As Exception

                    End Try
                End If
                ' Unchecking fires chkConnectingCavity1_CheckedChanged, which resets the selection
                ' filters. Clearing the document selection and pumping messages then ends the pick
                ' mode.
                chkConnectingCavity1.CheckState = CheckState.Unchecked
                partDoc.ClearSelection2(True)
                Application.DoEvents()
            Else
                ConnectingCavity1 = Nothing
            End If
        Else 'Cavity 2 case


            ' Same flow as the Cavity 1 branch, but it reads ConnectingCavity2 and fills
            ' ComboConnectingCavity2Port.
            oCavData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
            If oCavData.PrepareCavityForRead Then
                If evaluateCircleDia(oCavData.CavityVersion) < 2 And Not oCavData.IsVirtual Then
                    MsgBox(resManager.GetString("ThisCavityHasBeenCreatedUsingAnOlderVersionOfMdtools") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                ' Here the type is compared with upper-case literals directly, and the result is
                ' the same as the Cavity 1 checks.
                If UCaseN(Trim(oCavData.CavityType)) = "SLOT" Or UCaseN(Trim(oCavData.CavityType)) = "ORING" Or UCaseN(Trim(oCavData.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                ElseIf UCaseN(oCavData.CavityType) = "BH" Then
                    MsgBox(resManager.GetString("CannotConnectToBoltHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                ElseIf UCaseN(oCavData.CavityType) = "LP" Then
                    MsgBox(resManager.GetString("CannotConnectToLocatingPinHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                ElseIf evaluateCircleDia(oCavData.AngleBeta) > 0 Then
                    MsgBox(resManager.GetString("CannotConnectToAnAngleHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                End If

                If Not ConnectingCavity1 Is Nothing Then
                    ' The Cavity 1 reference is checked for Nothing before its Name is read.
                    ' ConnectingCavity2 is the cavity being handled in this branch.
                    If ConnectingCavity1.Name = ConnectingCavity2.Name Then
                        MsgBox(resManager.GetString("SelectedCavityIsSameAsCavity") & resManager.GetString("A1") & ". " & resManager.GetString("SelectADifferentCavity"), MsgBoxStyle.Information, "MDTools")
                        ComboConnectingCavity2Port.Items.Clear()
                        Exit Sub
                    End If
                End If

                If strCommandName = "Cut Cavity" Then
                    If Not ConnectingCavity2 Is Nothing Then
                        If oCavData.CavityID = oCavityStruct.CavityID Or (oCavData.FootPrintID = oCavityStruct.FootPrintID And oCavData.IsFootPrint) Then
                            MsgBox("Cannot connect to same cavity.", MsgBoxStyle.Information, "MDTools")
                            ComboConnectingCavity2Port.Items.Clear()
                            Exit Sub
                        End If
                    End If
                End If

                ComboConnectingCavity2Port.Items.Clear()

                numPorts = oCavData.NumberOfPorts

                If numPorts = 0 Then
                    ComboConnectingCavity2Port.Items.Add(CStr(1))
                    ComboConnectingCavity2Port.SelectedIndex = 0
                    ComboConnectingCavity2Port.Enabled = False

                ElseIf numPorts = 1 Then
                    ComboConnectingCavity2Port.Items.Add(CStr(1))
                    ComboConnectingCavity2Port.SelectedIndex = 0
                    ComboConnectingCavity2Port.Enabled = False

                Else
                    For j = 1 To numPorts
                        ComboConnectingCavity2Port.Items.Add(CStr(j))
                    Next
                    ComboConnectingCavity2Port.Enabled = True

                    Try
                        If Not selectedFace Is Nothing Then
                            Dim oColor As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                            Dim PortIndex As Integer = oColor.GetPortIndexFromFace(selectedFace, oCavData)
                            If PortIndex > 0 Then
                                Me.ComboConnectingCavity2Port.Text = PortIndex
                            Else
                                If DropDownList Then ComboConnectingCavity2Port.DroppedDown = True
                            End If
                        Else
                            If DropDownList Then ComboConnectingCavity2Port.DroppedDown = True
                        End If
                    Catch ex As Exception

                    End Try
                End If
                chkConnectingCavity2.CheckState = CheckState.Unchecked
                partDoc.ClearSelection2(True)
                Application.DoEvents()
            Else
                ConnectingCavity2 = Nothing
            End If
        End If
        ' Drops the reader object on every path that reaches the end. The early Exit Sub paths
        ' skip this line.
        oCavData = Nothing

    End Sub



    'Rotate cavity
    Private Sub cmdRotate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRotate.Click

        ' Screen updates stay off while the preview is torn down and rebuilt, which avoids
        ' flicker, and are turned back on at the end.
        partDoc.ActiveView.EnableGraphicsUpdate = False


        ' FPEnvelopeAngle steps through 0, 90, 180, 270 and then wraps back to 0. Any value other
        ' than 270 gets 90 added, so a value such as 45 would become 135 rather than snapping to
        ' the cycle.
        If Not evaluateCircleDia(oCavityStruct.FPEnvelopeAngle) = 270 Then
            oCavityStruct.FPEnvelopeAngle = evaluateCircleDia(oCavityStruct.FPEnvelopeAngle) + 90
        Else
            oCavityStruct.FPEnvelopeAngle = 0
        End If

        'Clean up & then create graphics once they are modified
        If Not (oGraphics Is Nothing) Then
            ' The old preview is cleaned up before a new CreateGraphics is built, so two previews
            ' never show at once.
            oGraphics.CleanUP()
            oGraphics = Nothing
        End If
        oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
        oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert)
        ' The composed transform has identity axes, translation (insert point minus new centre)
        ' and scale 1. Its inverse moves the preview by (new centre minus insert point). For
        ' example, insert (0,0,0) and centre (0.01,0,0) shift the graphics by +0.01 in X.
        oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oNewCavityCenterPt.ArrayData(0) + oPointToInsert.ArrayData(0), -oNewCavityCenterPt.ArrayData(1) + oPointToInsert.ArrayData(1), -oNewCavityCenterPt.ArrayData(2) + oPointToInsert.ArrayData(2)), 1).Inverse())
        oGraphics.showGraphics()

        ' The redraw must follow re-enabling updates, or the new preview would not appear.
        partDoc.ActiveView.EnableGraphicsUpdate = True
        partDoc.GraphicsRedraw2()


    End Sub


    ''' <summary>
    ''' OffsetComp is the output parameter. R1 takes the larger radius and R2 the smaller, whichever
    ''' order d1 and d2 arrive in.
    ''' </summary>
    Private Sub CalCulateOffsetDepth(ByRef OffsetComp As Double, ByRef offset As Double, ByRef d1 As Double, ByRef d2 As Double)

        Dim R1 As Double
        Dim R2 As Double
        If d1 >= d2 Then
            R1 = d1 / 2
            R2 = d2 / 2
        Else
            R1 = d2 / 2
            R2 = d1 / 2
        End If
        ' When offset + R2 < R1, the smaller circle lies wholly inside the larger one and the
        ' result is zero.
        If offset + R2 < R1 Then
            OffsetComp = 0
        Else
            ' This branch uses d1 and d2 in the order passed, not R1 and R2. For example, d1=10,
            ' d2=6, offset=4: 4+3 ≥ 5, so the result is sqrt(|9 − (4−5)²|) = sqrt(8) ≈ 2.83. Abs
            ' keeps the square root real when the difference goes negative.
            OffsetComp = System.Math.Sqrt(System.Math.Abs((d2 / 2) ^ 2 - (offset - d1 / 2) ^ 2))

        End If

    End Sub

    ''' <summary>
    ''' Returns the larger radius plus sqrt(r² − (0.8r)²) of the smaller radius r, which equals
    ''' 0.6r.
    ''' </summary>
    Private Function GetMaxOffset(ByRef d1 As Double, ByRef d2 As Double) As Double
        Dim bigRad As Double
        Dim smallRad As Double

        Dim ReturnVal As Double

        If d1 >= d2 Then
            bigRad = d1 / 2
            smallRad = d2 / 2
        Else
            bigRad = d2 / 2
            smallRad = d1 / 2
        End If

        ' Example: d1=20, d2=10 gives bigRad 10 and smallRad 5. sqrt(25 − 16) = 3, so the result
        ' is 13.
        ReturnVal = Math.Sqrt((smallRad ^ 2) - (0.8 * smallRad) ^ 2) + bigRad

        GetMaxOffset = ReturnVal

    End Function


    ''' <summary>
    ''' Finds the last of the 13 circle rows (0 to 12) whose depth string is not empty. k stays 0
    ''' when every row is empty, so row 0 is used.
    ''' </summary>
    Private Function GetCavTipDepth(ByRef oCavData As VESTReadCavityData980.Extensions.classes.CavityData) As Double
        Dim i As Integer
        Dim k As Integer

        For i = 0 To 12
            If oCavData.GetCircleDepth(i) <> "" Then
                k = i
            End If
        Next i

        Dim Angle1 As Double
        Dim Dia As Double


        Angle1 = evaluateCircleDia(oCavData.GetCircleAngle(k))
        Dia = evaluateCircleDia(oCavData.GetCircleDia(k)) / 2

        ' The half-diameter divided by the tangent of the row angle, converted from degrees by
        ' pi/180, gives the depth, scaled by UnitConverter. Example: diameter 10 and angle 45 give
        ' 5 / tan 45° = 5 units before scaling. Angle 0 returns the radius and angle 90 returns 0.
        If Angle1 <> 0 And Angle1 <> 90 Then
            GetCavTipDepth = (Dia / Math.Tan(Angle1 * 0.017453292519943278)) * UnitConverter
        ElseIf Angle1 = 0 Then
            GetCavTipDepth = Dia * UnitConverter
        Else
            GetCavTipDepth = 0
        End If

    End Function

    ' Function GetNetNameBPort - returns the Net Name of the second port for attached cavity
    '------------------------------------------------------------------------------------
    'Arguments:
    '   1. oCavData - Cavity Structure for the attached cavity
    '------------------------------------------------------------------------------------
    'Return - Net Name of the second port in the attached cavity
    '------------------------------------------------------------------------------------

    Public Function GetNetNameBPort(ByRef oCavData As VESTCavityStructure980.CCavityStructure, Optional ByRef Pnum As Short = 0) As String
        ' DH and PORT cavities always report port 1. CV cavities check ports 1 to 6 in order, and
        ' each port with zero diameter and non-zero depth overwrites the earlier result, so the
        ' highest-numbered such port wins.
        GetNetNameBPort = ""
        If UCaseN(oCavData.CavityType) = UCaseN("DH") Then
            GetNetNameBPort = oCavData.Port1NetName
            Pnum = 1
        ElseIf UCaseN(oCavData.CavityType) = UCaseN("PORT") Then
            GetNetNameBPort = oCavData.Port1NetName
            Pnum = 1
        ElseIf UCaseN(oCavData.CavityType) = UCaseN("CV") Then
            GetNetNameBPort = ""
            ' If no CV port matches, the result stays "" and Pnum keeps whatever value the caller
            ' passed in.
            If evaluateCircleDia(oCavData.Port1Diameter) = 0 And evaluateCircleDia(oCavData.Port1Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port1NetName
                Pnum = 1
            End If
            If evaluateCircleDia(oCavData.Port2Diameter) = 0 And evaluateCircleDia(oCavData.Port2Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port2NetName
                Pnum = 2
            End If
            If evaluateCircleDia(oCavData.Port3Diameter) = 0 And evaluateCircleDia(oCavData.Port3Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port3NetName
                Pnum = 3
            End If
            If evaluateCircleDia(oCavData.Port4Diameter) = 0 And evaluateCircleDia(oCavData.Port4Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port4NetName
                Pnum = 4
            End If
            If evaluateCircleDia(oCavData.Port5Diameter) = 0 And evaluateCircleDia(oCavData.Port5Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port5NetName
                Pnum = 5
            End If
            If evaluateCircleDia(oCavData.Port6Diameter) = 0 And evaluateCircleDia(oCavData.Port6Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port6NetName
                Pnum = 6
            End If
        Else
            ' Any other cavity type returns an empty net name but still sets Pnum to 1.
            GetNetNameBPort = ""
            Pnum = 1
        End If
    End Function
    ''' <summary>
    ''' bFlag gates the update, so the location changes only once per edit and only when the text is
    ''' numeric. Clearing it stops repeat calls on later focus loss.
    ''' </summary>
    Private Sub txtYVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Leave
        If bFlag = True Then
            If IsNumeric(txtYVal.Text) Then
                ChangeCavityLocation(False, False, False, True, True)
                bFlag = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selects all of txtXVal when the scroll bar gets focus, so typing replaces the whole value.
    ''' </summary>
    Private Sub scrX_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrX.Enter
        txtXVal.SelectionStart = 0
        txtXVal.SelectionLength = Len(txtXVal.Text)
        txtXVal.ScrollToCaret()
    End Sub

    Private Sub scrX_Scroll(ByVal eventSender As Object, ByVal eventArgs As ScrollEventArgs) Handles scrX.Scroll
        ' The case compares a constant with itself and always matches, so every scroll event
        ' passes NewValue to scrX_Change, whatever its event type.
        Select Case System.Windows.Forms.ScrollEventType.ThumbTrack
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                scrX_Change(eventArgs.NewValue)


        End Select
    End Sub

    ''' <summary>
    ''' Same whole-text selection as scrX_Enter, applied to txtYVal.
    ''' </summary>
    Private Sub scrY_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrY.Enter
        txtYVal.SelectionStart = 0
        txtYVal.SelectionLength = Len(txtYVal.Text)
        txtYVal.ScrollToCaret()
    End Sub
    Private Sub scrY_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrY.Scroll


        ' As with scrX, the case always matches, so each scroll event passes NewValue to
        ' scrY_Change.
        Select Case System.Windows.Forms.ScrollEventType.ThumbTrack
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                scrY_Change(eventArgs.NewValue)


        End Select

    End Sub
    ''' <summary>
    ''' Setting e.Cancel keeps focus in the box until the text is numeric, and a message tells the
    ''' user why.
    ''' </summary>
    Private Sub txtXVal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtXVal.Validating
        ' Skipping validation while Cancel is the active control lets the user close the dialog
        ' with non-numeric text still in the box.
        If Me.ActiveControl Is Me.CancelButton Then Exit Sub
        Dim Cancel As Boolean = e.Cancel
        If Not IsNumeric(txtXVal.Text) Then
            Cancel = True
        Else
            Cancel = False
        End If
        If Cancel Then
            MsgBox(resManager.GetString("CavityLocationShouldBeNumeric"), MsgBoxStyle.Information, "MDTools")
        End If
        e.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Mirrors txtXVal_Validating for the Y value.
    ''' </summary>
    Private Sub txtYVal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtYVal.Validating
        If Me.ActiveControl Is Me.CancelButton Then Exit Sub
        Dim Cancel As Boolean = e.Cancel
        If Not IsNumeric(txtYVal.Text) Then
            Cancel = True
        Else
            Cancel = False
        End If
        If Cancel Then
            MsgBox(resManager.GetString("CavityLocationShouldBeNumeric"), MsgBoxStyle.Information, "MDTools")
        End If
        e.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Sends each new document selection to the first checked pick mode in this priority order. The
    ''' face mode is used only while PrevFaceSelectionActive is False. The function sets no return
    ''' value, so it returns 0.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify

        If chkSlectface.CheckState = CheckState.Checked And PrevFaceSelectionActive = False Then
            Call chkSlectface_CheckStateChanged()

        ElseIf chkConnectingCavity1.CheckState = CheckState.Checked Then
            Call chkConnectingCavity1_CheckStateChanged()
        ElseIf chkConnectingCavity2.CheckState = CheckState.Checked Then
            Call chkConnectingCavity2_CheckStateChanged()
        ElseIf chkSelectReferenceX.CheckState = CheckState.Checked Then
            Call chkSelectReferenceX_CheckStateChanged()
        ElseIf chkSelectReferenceY.CheckState = CheckState.Checked Then
            Call chkSelectReferenceY_CheckStateChanged()
        ElseIf chkWallThciknessCavity1.CheckState = CheckState.Checked Then
            Call chkWallThciknessCavity1_CheckStateChanged()
        Else
            Exit Function
        End If
    End Function


    ''' <summary>
    ''' Checking this box unchecks every other pick checkbox. Each of those handlers then runs and
    ''' resets the filters before the face filters are set below.
    ''' </summary>
    Private Sub chkSlectface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSlectface.CheckedChanged
        Call ChangeAppearanceOfCheckBoxForWin11(chkSlectface)
        If chkSlectface.Checked = True Then
            If chkConnectingCavity1.Checked = True Then chkConnectingCavity1.Checked = False
            If chkConnectingCavity2.Checked = True Then chkConnectingCavity2.Checked = False
            If chkSelectReferenceX.Checked = True Then chkSelectReferenceX.Checked = False
            If chkSelectReferenceY.Checked = True Then chkSelectReferenceY.Checked = False
            If chkWallThciknessCavity1.Checked = True Then chkWallThciknessCavity1.Checked = False

            ' An existing selection is cleared first, so only a newly picked face reaches the
            ' selection callback.
            Dim swSelMgr As SelectionMgr = swApp.ActiveDoc.SelectionManager
            If swSelMgr.GetSelectedObjectCount2(0) > 0 Then
                StopSelection = True 'used to avoid the selection call back
                swApp.ActiveDoc.clearselection2(True)
                chkSlectface.Checked = True
                StopSelection = False
                PrevFaceSelectionActive = False

            End If


            ' Restricts picking to faces and puts the document into pick mode.
            SetFaceSelectionFilters(swApp, False)
            swApp.ActiveDoc.SetPickMode()
        Else
            ' Unchecking restores the default selection filters.
            ResetSelectionFilters(swApp)

        End If

    End Sub

    ''' <summary>
    ''' The pick modes are mutually exclusive, and the cavity pick switches the selection filters to
    ''' features.
    ''' </summary>
    Private Sub chkConnectingCavity1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConnectingCavity1.CheckedChanged
        Call ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity1)

        Try
            If sender.Checked And chkSlectface.Checked Then chkSlectface.Checked = False


        Catch ex As Exception

        End Try


        ' sender is late-bound, which works under Option Strict Off. Unchecking the other boxes
        ' runs their handlers first.
        If sender.Checked Then

            If chkSlectface.Checked = True Then chkSlectface.Checked = False
            If chkConnectingCavity2.Checked = True Then chkConnectingCavity2.Checked = False
            If chkSelectReferenceX.Checked = True Then chkSelectReferenceX.Checked = False
            If chkSelectReferenceY.Checked = True Then chkSelectReferenceY.Checked = False
            If chkWallThciknessCavity1.Checked = True Then chkWallThciknessCavity1.Checked = False

            SetFeatureSelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()

        Else
            ' Unchecking this box also fires when PopulatePortNumberList finishes, and restores
            ' the normal filters.
            ResetSelectionFilters(swApp)

        End If

    End Sub

    ''' <summary>
    ''' Mirrors the Cavity 1 handler: it clears the other pick modes and enables feature selection
    ''' for the second cavity.
    ''' </summary>
    Private Sub chkConnectingCavity2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConnectingCavity2.CheckedChanged
        Call ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity2)
        Try

        Catch ex As Exception

        End Try

        If sender.Checked Then
            If chkSlectface.Checked = True Then chkSlectface.Checked = False
            If chkConnectingCavity1.Checked = True Then chkConnectingCavity1.Checked = False
            If chkSelectReferenceX.Checked = True Then chkSelectReferenceX.Checked = False
            If chkSelectReferenceY.Checked = True Then chkSelectReferenceY.Checked = False
            If chkWallThciknessCavity1.Checked = True Then chkWallThciknessCavity1.Checked = False

            ' Feature filters let the user pick the cavity feature in the document. Face selection
            ' is not used here.
            SetFeatureSelectionFilters(swApp)

            swApp.ActiveDoc.SetPickMode()
        Else

            ResetSelectionFilters(swApp)
        End If

    End Sub
End Class
