' Code-behind for a dialog that places a new cavity on a chosen face of a SolidWorks part. The
' user can type X and Y values or drag a triad manipulator. A drag raises LocationUpdated on the
' handler. That handler converts the world point into the face's local frame, fills the X and Y
' textboxes and calls ChangeCavityLocation, which moves the cavity. UpdateManipulatorPosition
' keeps the triad in step with oNewCavityCenterPt. Closing the dialog removes the manipulator and
' temporary graphics, re-suppresses features recorded in oSuppressedColl and releases the shared
' references. Two shared helpers check port and net type compatibility and compute a depth offset
' for EE cavities.
Option Strict Off
Option Explicit On
Imports System
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swdocumentmgr
Imports SolidWorks.Interop.swpublished
Imports System.Runtime.InteropServices
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports System.Convert
Imports System.Windows.Forms.MouseEventArgs
Imports VESTCavityStructure980
Imports VestLocalization

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

#Region "Variable declarations"

    'Class level variables

    'Collection variables to save the suppressed features in opeation 3 

#End Region

    'Public Controls

#Region "Variable declarations"
    'solidworks variables

    'user variables
#End Region

#Region "Manipulator Variables"
    ''' <summary>
    ''' Declared WithEvents so the handler's LocationUpdated event reaches
    ''' swDragHdlr_LocationUpdated. CreateManipulator rebuilds it each time.
    ''' </summary>
    Private WithEvents swDragHdlr As swManipulatorHandler
#End Region

#Region "Localization Variables"

#End Region


#Region "Event Properties "
    ''' <summary>
    ''' The part document seen through PartDoc. Its ModelViewManager creates the manipulator, and
    ''' the triad is shown in it.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Cleans up in dependency order: sibling dialogs, then the manipulator, then temporary
    ''' graphics, then the selection state and suppressed features, then references. Any exception
    ''' still triggers a graphics cleanup and Dispose in the outer Catch.
    ''' </summary>
    Private Sub frmSpecifyLocation_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Dim l_Cnt As Short

            If Not oCopyCavityFormObj Is Nothing Then
                oCopyCavityFormObj.Close()
            End If
            If Not oCutCavityFormObj Is Nothing Then
                oCutCavityFormObj.Close()
            End If
            ' The insert dialog ends too when this dialog was cancelled.
            If Not oInsertCavityFormObj Is Nothing And isCancel = True Then
                oInsertCavityFormObj.Close()
            End If

            ' The manipulator is removed from the view before its references are dropped; dropping
            ' the reference alone would leave the triad displayed.
            Try
                'Dispose the Drag handler
                If Not swDragHdlr Is Nothing Then
                    swDragHdlr = Nothing
                End If
                'Dispose Manipulator object
                If Not swManip Is Nothing Then
                    swManip.Remove()
                    swManip = Nothing
                End If
                'Dispose the Manipulator triad object
                If Not swTriad Is Nothing Then
                    swTriad = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                If Not oCoordinateSystem Is Nothing Then
                    oCoordinateSystem.CleanUP()
                    oCoordinateSystem = Nothing
                End If

                If Not oGraphics Is Nothing Then
                    Try
                        oGraphics.CleanUP()
                    Catch ex As Exception
                    End Try
                    oGraphics = Nothing
                End If
            Catch ex As Exception
            End Try

            If Not swApp Is Nothing Then
                ' Focus goes back to the SolidWorks frame window so the user can keep working in
                ' the model after the dialog closes.
                Call SetForegroundWindow(swApp.Frame.GetHwnd)
                ' Selection filters are reset only if at least one of the pick-from-model
                ' checkboxes was active. Filters are presumably changed only in that case.
                If chkSlectface.Checked = True Or chkSelectReferenceX.Checked = True Or chkSelectReferenceY.Checked = True Or chkConnectingCavity1.Checked = True Or chkConnectingCavity2.Checked = True Or chkWallThciknessCavity1.Checked = True Then
                    ResetSelectionFilters(swApp)
                End If
            End If
            If Not partDoc Is Nothing Then
                partDoc.ClearSelection2(True)
            End If
            
            Try
                If Not oSuppressedColl Is Nothing And oSuppressedColl.Count > 0 Then
                    chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Dim strCavity As String
                    Dim oFeature As Feature = Nothing
                    Dim aSelect As Boolean
                    Dim nSuppressstate As Object

                    ' Each name in oSuppressedColl is looked up and suppressed again.
                    ' IsSuppressed2 returns one state per configuration, and only the last entry
                    ' of that array decides whether the feature still needs suppressing.
                    For l_Cnt = 1 To oSuppressedColl.Count
                        strCavity = ""
                        strCavity = oSuppressedColl(l_Cnt)
                        Try
                            oFeature = partDoc.FeatureByName(strCavity)

                            If Not oFeature Is Nothing Then

                                ' The inner Try lets a failing feature be skipped while the loop
                                ' continues with the next name.
                                nSuppressstate = oFeature.IsSuppressed2(1, swApp.ActiveDoc.GetConfigurationNames)

                                If Not nSuppressstate(UBound(nSuppressstate)) = True Then
                                    aSelect = oFeature.Select2(False, 0)
                                    partDoc.EditSuppress2()
                                End If
                            End If
                        Catch exFeature As Exception
                            ' A feature that cannot be suppressed does not stop the remaining ones.
                            System.Diagnostics.Debug.WriteLine(strCavity & ": " & exFeature.Message)
                        End Try
                        oFeature = Nothing
                    Next
                    oSuppressedColl = Nothing
                End If
            Catch ex As Exception
            End Try

            ' Every geometry and application reference held by the form is released so the COM
            ' objects can be freed once the dialog is gone.
            oSelectedFaceOrigin = Nothing
            oNewCavityCenterPt = Nothing
            opointtoinsert2d = Nothing
            oSelectedFaceOrigin2d = Nothing
            Reference1 = Nothing
            Reference2 = Nothing
            Reference1Cavity = Nothing
            Reference2Cavity = Nothing
            ConnectingCavity1 = Nothing
            ConnectingCavity2 = Nothing
            ClearanceCavity1 = Nothing
            ClearanceCavity2 = Nothing
            oXEndPoint = Nothing
            oYEndPoint = Nothing
            oCavityStruct = Nothing
            oCavityStructColl = Nothing
            oCav1Axis = Nothing
            oCav2Axis = Nothing
            oCavityAxis = Nothing
            oCav1PortCPoint2D = Nothing
            oCav2PortCPoint2D = Nothing
            oCav1CPoint2D = Nothing
            oCav2CPoint2D = Nothing
            WallThickCavity = Nothing
            oCavPtWRTCav1 = Nothing
            oCavPtWRTCav2 = Nothing
            oPortPtWRTCav1 = Nothing
            oPortPtWRTCav2 = Nothing
            oCav1CPt = Nothing
            oCav2CPt = Nothing
            oBottomPrtCav1 = Nothing
            oBottomPrtCav2 = Nothing
            oUtil = Nothing
            swApp = Nothing
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing
            oLayoutVariables = Nothing
            oPartDoc = Nothing
            myInstance = Nothing
            resManager = Nothing
            MyBase.Dispose()
        Catch ex As Exception
            Try
                oGraphics.CleanUP()
            Catch
            End Try

            myInstance = Nothing
            MyBase.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' OK stays disabled until a valid location is entered, and the dialog counts as cancelled
    ''' until something clears isCancel.
    ''' </summary>
    Private Sub frmSpecifyLocation_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown
        cmdOK.Enabled = False
        isCancel = True
    End Sub
    ''' <summary>
    ''' Uses the key code saved in From_KeyDown, because KeyPress only receives a character. Enter
    ''' (13) clicks OK and Escape (27) clicks Cancel. Abs(-1) evaluates to 1, which converts to True
    ''' for Handled.
    ''' </summary>
    Private Sub From_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If KeyPressKeyCode = 13 Then
            eventArgs.Handled = System.Math.Abs(-1)
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = System.Windows.Forms.Keys.Tab Then
            ' Moves focus forward, or backward when Shift was held, as recorded in notShift.
            ProcessTabKey(notShift)
            eventArgs.Handled = True
        ElseIf KeyPressKeyCode = 27 Then
            eventArgs.Handled = System.Math.Abs(-1)
            cmdCancel.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' KeyDown fires before KeyPress. This is why the key code and Shift state are stored here for
    ''' From_KeyPress to read.
    ''' </summary>
    Private Sub From_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyPressKeyCode = eventArgs.KeyCode
        notShift = Not eventArgs.Shift
    End Sub
    ''' <summary>
    ''' Takes focus on hover so keyboard shortcuts work without a click after the user has been in
    ''' the SolidWorks window.
    ''' </summary>
    Private Sub frmSpecifyLocation_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.MouseEnter
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Toggling this EE option recalculates the connecting-cavity geometry, and any error is
    ''' swallowed so the checkbox still toggles.
    ''' </summary>
    Private Sub chkEEDiaOpt_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEEDiaOpt.CheckedChanged
        Try
            Call UpdateForConnectingCavity(False, True)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkEEDepthOpt_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEEDepthOpt.CheckedChanged
        Try
            Call UpdateForConnectingCavity(False, True)

        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' On Error Resume Next swallows every failure in this routine, including setting Cursor when
    ''' swTriad is Nothing. The error is cleared at the end.
    ''' </summary>
    Private Sub CreateManipulator()
        On Error Resume Next
        'If the user manipualted the windows instead of editing the Textboxes
        If Not swDragHdlr Is Nothing Then
            swDragHdlr = Nothing
        End If

        ' Any existing manipulator is removed before a new one is created, so only one triad is
        ' shown in the view.
        If Not swManip Is Nothing Then
            swManip.Remove()
            swManip = Nothing
        End If
        If Not swTriad Is Nothing Then
            swTriad = Nothing
        End If

        Dim swModel_View As ModelViewManager
        swModel_View = oPartDoc.ModelViewManager


        ' The handler gets the insertion point, the target face (used to initialise its bounding
        ' box), the face transformation and the current cavity center. UpdateLocation is set False
        ' before the manipulator starts sending drag events.
        swDragHdlr = New swManipulatorHandler(swApp, _
                           CType(oPartDoc, ModelDoc2), mdlInsertCavity.oPointToInsert, Nothing)

        swDragHdlr.ManifoldFace = mdlInsertCavity.oFaceToInsert
        swDragHdlr.InitializeBB()
        swDragHdlr.oTransformation = GetTransformation()
        swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
        swDragHdlr.UpdateLocation = False

        swManip = swModel_View.CreateManipulator(swManipulatorType_e.swTriadManipulator, swDragHdlr)

        If (Not swManip Is Nothing) Then

            swTriad = swManip.GetSpecificManipulator
            If (Not swTriad Is Nothing) Then
                ' The triad sits at the cavity center. Its X and Y axes follow the face coordinate
                ' system, and its Z axis is the face normal.
                swTriad.Origin = oNewCavityCenterPt
                swTriad.XAxis = oCoordinateSystem.XAxis
                swTriad.YAxis = oCoordinateSystem.YAxis
                swTriad.ZAxis = swMathUtil.CreateVector(mdlInsertCavity.oFaceToInsert.Normal)
            End If
            swManip.DoNotShow(1016)
            swTriad.Cursor = 1
            swManip.Show(oPartDoc)
        Else
        End If
        swModel_View = Nothing
        If (Err.Number <> 0) Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Graphics updates are switched off while the textboxes and cavity are updated, then switched
    ''' back on and redrawn. Because exceptions are caught inside, redrawing is always re-enabled.
    ''' </summary>
    Private Sub swDragHdlr_LocationUpdated(ByVal NewLocation As SolidWorks.Interop.sldworks.MathPoint) Handles swDragHdlr.LocationUpdated
        partDoc.ActiveView.EnableGraphicsUpdate = False
        Try

            Dim oTransformedPoint As MathPoint
            ' Multiplying by the inverse of the face coordinate transform turns the dragged world
            ' point into face-local coordinates. Elements 0 and 1 are then local X and Y in
            ' internal units.
            oTransformedPoint = NewLocation.IMultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
            txtXVal.Text = CStr(System.Math.Round(oUtil.GetValueFromInternalUnit(CDbl(oTransformedPoint.ArrayData(0)), LengthUnit), nDecimalLocation))
            txtYVal.Text = CStr(System.Math.Round(oUtil.GetValueFromInternalUnit(CDbl(oTransformedPoint.ArrayData(1)), LengthUnit), nDecimalLocation))
            ' DoEvents lets the textboxes repaint before ChangeCavityLocation, which may take a
            ' while.
            System.Windows.Forms.Application.DoEvents()
            Call ChangeCavityLocation(False, False, False, False, True)

            Try
                ' Passes the recomputed center back to the handler so the next drag starts from
                ' where the cavity actually moved.
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As Exception

            End Try

        Catch ex As Exception
        End Try
        partDoc.ActiveView.EnableGraphicsUpdate = True
        partDoc.GraphicsRedraw2()
    End Sub

    ''' <summary>
    ''' Builds a frame from the coordinate system's X and Y axes, the face normal as Z and the
    ''' coordinate system origin as translation, with scale 1. CreateManipulator passes it to the
    ''' drag handler.
    ''' </summary>
    Private Function GetTransformation() As MathTransform
        Dim oCavZAxis As MathVector
        oCavZAxis = swMathUtil.CreateVector(mdlInsertCavity.oFaceToInsert.Normal)
        GetTransformation = swMathUtil.ComposeTransform(oCoordinateSystem.XAxis, oCoordinateSystem.YAxis, oCavZAxis, oCoordinateSystem.Origin.ConvertToVector, 1)

    End Function

    ''' <summary>
    ''' Copies the center coordinates into a fresh MathPoint. With CreateNew the whole manipulator
    ''' is rebuilt; otherwise the existing triad is moved and the handler's center is updated. The
    ''' else path needs swManip to exist already.
    ''' </summary>
    Friend Sub UpdateManipulatorPosition(Optional ByVal CreateNew As Boolean = False)

        Dim adblPoint(2) As Double
        adblPoint(0) = oNewCavityCenterPt.ArrayData(0)
        adblPoint(1) = oNewCavityCenterPt.ArrayData(1)
        adblPoint(2) = oNewCavityCenterPt.ArrayData(2)

        Dim tempPoint As MathPoint
        tempPoint = swMathUtil.CreatePoint(adblPoint)

        If (CreateNew = True) Then
            CreateManipulator()
        Else
            swManip.Origin = tempPoint

            Dim TriadUpdated As Boolean
            TriadUpdated = swManip.UpdatePosition
            Try

                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt

            Catch ex As Exception

            End Try

        End If

        tempPoint = Nothing
    End Sub


#Region "cavity cunstruction form"

    'sets resource manager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        ' The method is Shared, so the resource manager is stored once and used by every instance
        ' of the form.
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Returns True when either type is blank, when the net is Suction, or for the listed pairs
    ''' (Pilot accepts a Suction port; Pressure accepts Tank, Drain or Suction; Drain and Tank
    ''' accept Pressure or Suction). Matching types and every other pair leave through Exit
    ''' Function, which returns the default value False. All comparisons ignore case.
    ''' </summary>
    Public Function ValidationForNetTypeOnConnect(ByVal CurPortType As String, ByVal NetType As String) As Boolean
        Select Case True
            Case CurPortType.Trim Is String.Empty
                Return True
            Case NetType.Trim Is String.Empty
                Return True
            Case NetType.ToLower = CurPortType.ToLower
                Exit Function
            Case NetType.ToLower = "Suction".ToLower
                Return True

            Case NetType.ToLower = "Pilot".ToLower
                Select Case CurPortType.ToLower
                    Case "Suction".ToLower
                        Return True
                    Case Else
                        Exit Function
                End Select

            Case NetType.ToLower = "Pressure".ToLower
                Select Case CurPortType.ToLower
                    Case "Tank".ToLower, "Drain".ToLower, "Suction".ToLower
                        Return True
                    Case Else
                        Exit Function
                End Select
            Case NetType.ToLower = "Drain".ToLower
                Select Case CurPortType.ToLower
                    Case "Pressure".ToLower, "Suction".ToLower
                        Return True
                    Case Else
                        Exit Function
                End Select

            Case NetType.ToLower = "Tank".ToLower
                Select Case CurPortType.ToLower
                    Case "Pressure".ToLower, "Suction".ToLower
                        Return True
                    Case Else
                        Exit Function
                End Select

        End Select

    End Function

    ''' <summary>
    ''' The result is returned through ByRef OffsetComp. If offset plus the smaller radius stays
    ''' inside the larger radius it is 0. Otherwise one of three formulas applies, chosen by bands
    ''' around ri_small (d2/2) whose width depends on R_i (d1/2).
    ''' </summary>
    Public Shared Sub CalCulateOffsetDepthEE(ByRef OffsetComp As Double, ByVal offset As Double, ByVal d1 As Double, ByVal d2 As Double, ByVal TipDepth As Double)

        Dim R As Double 'Outer radius of bigger
        Dim r_o As Double 'Outer radius of small
        Dim R_i As Double 'Inner radius of Bigger
        Dim ri_small As Double 'Inner radius of Small

        'Calculate radius of larger end    
        If d1 >= d2 Then
            R = d1 / 2
            r_o = d2 / 2

        Else
            R = d2 / 2
            r_o = d1 / 2
        End If

        'Calculate Inner small diameter of larger tube radius
        R_i = d1 / 2
        ri_small = d2 / 2

        ' Example: d1=10, d2=6, offset=1 gives 1+3 < 5, so the result is 0. With offset=2.5 the
        ' sum is 5.5, the bands are 1.75 and 3.625, and 2.5 falls between them, so the result is
        ' R_i/4 = 1.25.
        If (offset + r_o) < R Then
            offsetComp = 0
        Else
            Dim boundaryline, boundaryline2 As Double

            boundaryline = ri_small - R_i / 4
            boundaryline2 = ri_small + R_i / 8

            ' Values are rounded to 6 decimals before comparing so floating-point noise cannot
            ' push an offset that lies exactly on a band boundary into the wrong branch.
            If System.Math.Round(offset, 6) <= System.Math.Round(boundaryline, 6) Then
                ' Example: d1=10, d2=8, offset=1.5 gives boundaryline 2.75, so the result is
                ' sqrt(16−2.25) ≈ 3.708 minus TipDepth.
                offsetComp = Sqrt(System.Math.Abs(ri_small ^ 2 - offset ^ 2)) - TipDepth

            ElseIf System.Math.Round(offset, 6) > System.Math.Round(boundaryline, 6) And System.Math.Round(offset, 6) < System.Math.Round(boundaryline2, 6) Then
                offsetComp = R_i / 4

            ElseIf System.Math.Round(offset, 6) >= System.Math.Round(boundaryline2, 6) Then
                ' Example: d1=10, d2=6, offset=4 gives (4−5)^2 = 1, so the result is sqrt(9−1) ≈
                ' 2.828. Abs keeps the square root defined if the offset lies beyond the radius.
                offsetComp = Sqrt(System.Math.Abs(ri_small ^ 2 - (offset - R_i) ^ 2))
            Else
                offsetComp = 0
            End If

        End If
    End Sub

#End Region
End Class
