' Implements part of a SolidWorks dialog for connecting cavities. It finds which port of a cavity
' supplies the net name for a connection, keeps four selection check boxes mutually exclusive
' while switching SolidWorks selection filters to match, and runs a triad manipulator for dragging
' the cavity center. NewSelectionNotify passes each new part selection to the handler of whichever
' check box is checked. A drag raises LocationUpdated, which writes local X/Y values into the text
' boxes and calls ChangeCavityLocation, then hands the current oNewCavityCenterPt back to the drag
' handler. UpdateManipulatorPosition can move the triad only after CreateManipulator has built it,
' and KeyPress reads the key that KeyDown stored just before.
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports System.Windows.Forms.VisualStyles
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swaddincallback
Imports swcommands = SolidWorks.Interop.swcommands
Imports System.Windows.Forms
Imports VESTCavityStructure980.CavityStructure
Imports VESTDatabaseutility980.CavityDatabase
Imports VESTDatabaseutility980.CavityEmbossDatabase
Imports VESTDatabaseutility980.CavityVirtualDatabase
Imports VestLocalization
Imports swhelpid = SolidWorks.Interop.swconst.swDocSpecificHelpTopicID_e
Imports System.Collections.Generic
Imports CavityXSectionControl980
Imports VESTReadCavityData980.Extensions

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region "Defined UI Controls"
#End Region

    ''' <summary>
    ''' Picks the port whose net name stands for the cavity and returns that port's number through
    ''' Pnum. DH and PORT cavities always give port 1. CV cavities test ports 1 to 6 in order, and
    ''' each port whose diameter evaluates to zero with a nonzero depth overwrites the previous
    ''' result, so the last match wins. If ports 2 and 5 both match, the result is Port5NetName with
    ''' Pnum 5. If no CV port matches, the function returns an empty string and leaves Pnum as the
    ''' caller passed it. Any other type gives an empty string with Pnum 1.
    ''' </summary>
    Public Function GetNetNameBPort(ByRef oCavData As classes.CavityData, ByRef Pnum As Short) As String
        ' Both sides go through UCaseN, so the type comparison does not depend on the letter case
        ' stored in CavityType.
        If UCaseN(oCavData.CavityType) = UCaseN("DH") Then
            GetNetNameBPort = oCavData.Port1NetName
            Pnum = 1
        ElseIf UCaseN(oCavData.CavityType) = UCaseN("PORT") Then
            GetNetNameBPort = oCavData.Port1NetName
            Pnum = 1
        ElseIf UCaseN(oCavData.CavityType) = UCaseN("CV") Then
            ' Default for CV, kept when none of the six port checks below succeeds.
            GetNetNameBPort = ""
            If evaluateCircleDia(oCavData.Port1Diameter) = 0.0 And evaluateCircleDia(oCavData.Port1Depth) <> 0.0 Then
                GetNetNameBPort = oCavData.Port1NetName
                Pnum = 1
            End If
            If evaluateCircleDia(oCavData.Port2Diameter) = 0.0 And evaluateCircleDia(oCavData.Port2Depth) <> 0.0 Then
                GetNetNameBPort = oCavData.Port2NetName
                Pnum = 2
            End If
            If evaluateCircleDia(oCavData.Port3Diameter) = 0.0 And evaluateCircleDia(oCavData.Port3Depth) <> 0.0 Then
                GetNetNameBPort = oCavData.Port3NetName
                Pnum = 3
            End If
            If evaluateCircleDia(oCavData.Port4Diameter) = 0.0 And evaluateCircleDia(oCavData.Port4Depth) <> 0.0 Then
                GetNetNameBPort = oCavData.Port4NetName
                Pnum = 4
            End If
            If evaluateCircleDia(oCavData.Port5Diameter) = 0.0 And evaluateCircleDia(oCavData.Port5Depth) <> 0.0 Then
                GetNetNameBPort = oCavData.Port5NetName
                Pnum = 5
            End If
            If evaluateCircleDia(oCavData.Port6Diameter) = 0.0 And evaluateCircleDia(oCavData.Port6Depth) <> 0.0 Then
                GetNetNameBPort = oCavData.Port6NetName
                Pnum = 6
            End If
        Else
            GetNetNameBPort = ""
            Pnum = 1
        End If
    End Function
    Private Sub txtYVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Leave
        ' bFlag is set elsewhere, so leaving the Y box reapplies the location only after a pending
        ' edit. Clearing the flag afterwards stops a second Leave from repeating the update.
        If Not bFlag Then Exit Sub
        ChangeCavityLocation(False, False, True)
        bFlag = False
    End Sub
    Private Sub scrX_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrX.Scroll
        Dim eventEnum As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        If Not ((eventEnum = System.Windows.Forms.ScrollEventType.ThumbTrack)) Then Return

        ' Forwards the new scroll position to scrX_Change, the same handler used for other
        ' scrollbar changes.
        scrX_Change(eventArgs.NewValue)
    End Sub
    Private Sub scrY_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrY.Scroll
        Dim eventEnum As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        If Not ((eventEnum = System.Windows.Forms.ScrollEventType.ThumbTrack)) Then Return

        ' Forwards the new scroll position to scrY_Scroll's counterpart scrY_Change.
        scrY_Change(eventArgs.NewValue)
    End Sub
    ''' <summary>
    ''' Called by SolidWorks on each new selection in the part. Only the first checked box in this
    ''' order gets the selection: select cavity, connecting cavity 1, connecting cavity 2, then wall
    ''' thickness. The CheckedChanged handlers keep at most one of these boxes checked.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If chkSlectCavity.CheckState = CheckState.Checked Then
            chkSlectCavity_CheckStateChanged()
        ElseIf chkConnectingCavity1.CheckState = CheckState.Checked Then
            chkConnectingCavity1_CheckStateChanged()
        ElseIf chkConnectingCavity2.CheckState = CheckState.Checked Then
            chkConnectingCavity2_CheckStateChanged()
        ElseIf chkWallThciknessCavity1.CheckState = CheckState.Checked Then
            chkWallThciknessCavity1_CheckStateChanged()
        End If
    End Function
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPressKeyCode comes from From_KeyDown, which runs before KeyPress for the same
        ' keystroke. Enter presses OK and Escape presses Cancel.
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ' Moves focus forward, or backward when Shift was held according to the KeyDown state.
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Stores the key and Shift state for From_KeyPress, because KeyPressEventArgs carries only
        ' the character.
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub
    Private Sub frmConnectCavities_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
        ' Gives the form focus when the pointer enters, so the form's key handlers receive Enter,
        ' Tab and Escape.
        Me.Focus()
    End Sub
    Private Sub chkConnectingCavity1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConnectingCavity1.CheckedChanged
        Try
            ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity1)
            ' Unchecking the other boxes first runs their handlers, which call
            ' ResetSelectionFilters. Setting the cavity filters last means the filters end up
            ' active for this box. The mirrored handlers below follow the same order, and all
            ' three swallow any exception.
            If (chkConnectingCavity1.Checked = True) Then
                If chkSlectCavity.Checked = True Then
                    chkSlectCavity.Checked = False
                End If
                If chkConnectingCavity2.Checked = True Then
                    chkConnectingCavity2.Checked = False
                End If
                If chkWallThciknessCavity1.Checked = True Then
                    chkWallThciknessCavity1.Checked = False
                End If
                SetCavitySelectionFilters(swApp)
            Else
                ResetSelectionFilters(swApp)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub chkConnectingCavity2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConnectingCavity2.CheckedChanged
        Try
            ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity2)
            If (chkConnectingCavity2.Checked = True) Then
                If chkSlectCavity.Checked = True Then
                    chkSlectCavity.Checked = False
                End If
                If chkConnectingCavity1.Checked = True Then
                    chkConnectingCavity1.Checked = False
                End If
                If chkWallThciknessCavity1.Checked = True Then
                    chkWallThciknessCavity1.Checked = False
                End If
                SetCavitySelectionFilters(swApp)
            Else
                ResetSelectionFilters(swApp)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub chkWallThciknessCavity1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWallThciknessCavity1.CheckedChanged
        Try
            ChangeAppearanceOfCheckBoxForWin11(chkWallThciknessCavity1)
            If (chkWallThciknessCavity1.Checked = True) Then
                If chkSlectCavity.Checked = True Then
                    chkSlectCavity.Checked = False
                End If
                If chkConnectingCavity1.Checked = True Then
                    chkConnectingCavity1.Checked = False
                End If
                If chkConnectingCavity2.Checked = True Then
                    chkConnectingCavity2.Checked = False
                End If
                SetCavitySelectionFilters(swApp)
            Else
                ResetSelectionFilters(swApp)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub chkEE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEEDiaOpt.CheckedChanged
        Try
            ' Recalculates the connecting-cavity result whenever the end-effector diameter option
            ' is toggled. Errors are swallowed.
            UpdateForConnectingCavity(False, True)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub chkSlectCavity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSlectCavity.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSlectCavity)
        ' Enforces the same exclusivity as the other boxes but sets no filters itself. The
        ' unchecked boxes' handlers still call ResetSelectionFilters.
        If chkSlectCavity.Checked = True Then
            If chkConnectingCavity1.Checked = True Then
                chkConnectingCavity1.Checked = False
            End If
            If chkConnectingCavity2.Checked = True Then
                chkConnectingCavity2.Checked = False
            End If
            If chkWallThciknessCavity1.Checked = True Then
                chkWallThciknessCavity1.Checked = False
            End If
        End If
    End Sub
    Private Sub chkEEDepthOpt_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEEDepthOpt.CheckedChanged
        Try
            ' Same recalculation as for the diameter option, triggered by the depth option.
            UpdateForConnectingCavity(False, True)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CreateManipulator()
        ' Any failure while building the manipulator is skipped, and the error is cleared at the
        ' end so it does not reach the caller.
        On Error Resume Next
        Dim swModelView As ModelViewManager

        If swDragHdlr IsNot Nothing Then swDragHdlr = Nothing
        ' Removes the old manipulator from the view before creating a new one, so only one triad
        ' is displayed.
        If swManip IsNot Nothing Then
            swManip.Remove()
            swManip = Nothing
        End If
        If swTriad IsNot Nothing Then swTriad = Nothing

        swModelView = oPartDoc.ModelViewManager
        ' The handler receives the insertion point, the cavity face, its bounding box, the
        ' face-local transformation and the current center. UpdateLocation is False, so the
        ' handler starts without a location update pending.
        swDragHdlr = New swManipulatorHandler(swApp, oPartDoc, mdlInsertCavity.oPointToInsert, Nothing)
        swDragHdlr.ManifoldFace = oFaceForCavity
        swDragHdlr.InitializeBB()

        swDragHdlr.oTransformation = GetTransformation()
        swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
        swDragHdlr.UpdateLocation = False

        swManip = swModelView.CreateManipulator(swManipulatorType_e.swTriadManipulator, swDragHdlr)
        If Not (swManip Is Nothing) Then
            swTriad = CType(swManip.GetSpecificManipulator(), SolidWorks.Interop.sldworks.TriadManipulator)
            If Not swTriad Is Nothing Then
                ' Places the triad at the cavity center. Its X and Y axes come from the cavity
                ' coordinate system and its Z axis follows the face normal, matching
                ' GetTransformation.
                swTriad.Origin = oNewCavityCenterPt
                swTriad.XAxis = oCoordSystem.XAxis
                swTriad.YAxis = oCoordSystem.YAxis
                swTriad.ZAxis = swMathUtil.CreateVector(oFaceForCavity.Normal)
            End If
            swManip.DoNotShow(1016)
            swTriad.Cursor = 1
            swManip.Show(oPartDoc)
        End If

        swModelView = Nothing

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub swDragHdlr_LocationUpdated(ByVal NewLocation As SolidWorks.Interop.sldworks.MathPoint) Handles swDragHdlr.LocationUpdated
        Dim oTempPoint As MathPoint
        Dim oTransform As MathTransform
        partDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            ' The inverse of the coordinate-system transform maps the dragged model point into
            ' local coordinates. Only local X and Y are shown, so movement along the normal is not
            ' reflected.
            oTransform = oCoordSystem.GetTransformation()
            oTransform = oTransform.Inverse()
            oTempPoint = NewLocation.IMultiplyTransform(oTransform)
            'X Location
            txtXVal.Text = Round(oUtil.GetValueFromInternalUnit(oTempPoint.ArrayData(0), LengthUnit), nDecimalLocation)
            'Y Location
            txtYVal.Text = Round(oUtil.GetValueFromInternalUnit(oTempPoint.ArrayData(1), LengthUnit), nDecimalLocation)
            ' Lets the text box updates be processed before ChangeCavityLocation runs.
            System.Windows.Forms.Application.DoEvents()
            ChangeCavityLocation(False, False, True)

            ' The inner Try lets a failed handler update pass silently while location handling
            ' continues.
            Try
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        ' Runs after both Try blocks, so graphics updates turned off above are always turned back
        ' on, followed by a redraw.
        partDoc.ActiveView.EnableGraphicsUpdate = True
        partDoc.GraphicsRedraw2()
    End Sub
    ''' <summary>
    ''' Builds the face-local frame: X and Y axes from oCoordSystem, Z along the face normal,
    ''' translated to the coordinate-system origin with scale 1.
    ''' </summary>
    Private Function GetTransformation() As MathTransform
        Dim oVector As MathVector
        oVector = swMathUtil.CreateVector(oFaceForCavity.Normal)

        Return (swMathUtil.ComposeTransform(oCoordSystem.XAxis, oCoordSystem.YAxis, oVector, oCoordSystem.Origin.ConvertToVector, 1))
    End Function
    Friend Sub UpdateManipulatorPosition(Optional ByVal CreateNew As Boolean = False)
        Dim arrData(2) As Double
        Dim oNewPoint As MathPoint
        ' Copies the center coordinates into a new point instead of assigning oNewCavityCenterPt
        ' itself.
        arrData(0) = oNewCavityCenterPt.ArrayData(0)
        arrData(1) = oNewCavityCenterPt.ArrayData(1)
        arrData(2) = oNewCavityCenterPt.ArrayData(2)

        oNewPoint = swMathUtil.CreatePoint(arrData)
        ' When CreateNew is False, swManip must already exist, because its origin is set directly
        ' and UpdatePosition then moves the displayed triad.
        If CreateNew = True Then
            CreateManipulator()
        Else
            swManip.Origin = oNewPoint
            Dim bRet As Boolean = swManip.UpdatePosition
            Try
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As Exception

            End Try

        End If
        oNewPoint = Nothing
    End Sub
    ''' <summary>
    ''' Shared, so the resource manager can be supplied before any instance of the form exists.
    ''' </summary>
    Public Shared Sub SetResourceManager(oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
End Class
