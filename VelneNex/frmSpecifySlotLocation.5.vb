' Positions a slot on the parent cavity so that it reaches a chosen port of a second, connecting
' cavity. It then fills the form's diameter, depth, width, rotation and location fields from that
' geometry. UpdateSlotForConnectingCavity reads the connecting cavity through CavityData and finds
' the port point in model space. It rejects parallel axes and refused net mismatches, then
' projects the port onto the parent axis to get the slot depth and the new cavity center. The
' helpers below turn dimension strings, which may be plain numbers or fractions, into values and
' walk a cavity's stepped profile of circles 0 to 12 to find the diameter at a depth, including
' tapered sections. The form fields oCavity, oCavityAxis, oCavityCPoint, oCoordinateSystem and
' UnitConverter are read throughout and must be set before the update runs.
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes
Imports VestLocalization

Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

#Region " Declaration"


#End Region

#Region "Custom function"
    ''' <summary>
    ''' Does nothing when no connecting cavity is held, and exits without changing the form when the
    ''' port text is empty or the cavity data cannot be read. On success it writes the slot fields
    ''' and stores the new cavity center in oNewCavityCenterPt, left in model coordinates. It also
    ''' redraws the previews, picks the 0 or 90 degree rotation and locks slot movement and the
    ''' rotation frame.
    ''' </summary>
    Public Sub UpdateSlotForConnectingCavity()

        Dim oCavityCenter As MathPoint
        Dim lPortNum As Int16
        Dim JunctionDia As Double

        Dim dPortDia As Double
        Dim dPortDepthFromSurface As Double
        Dim dCavDiaAtPortDepth As Double


        Dim strShowAsPortdia As String

        Dim MaxPortCutterEntryStepIndex As Int16

        Dim IntersectsAtCone As Boolean

        Dim OffsetPlaneDistToConnectedCav As Double
        Dim ConneCavAxis As MathVector
        Dim oPortPoint As MathPoint
        Dim oParentCavityPoint As MathPoint
        Dim oParentCavityAxis As MathVector

        If oConnectingCavity Is Nothing Then
        Else
            If Not oConnectingCavity Is Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then

                ' CavityData is built fresh on each call; PrepareCavityForRead must succeed before
                ' any value is read, and if it fails oPortPoint stays Nothing so the method exits
                ' further down.
                Dim oConnCavityData As New CavityData(swApp, oConnectingCavity, partDoc, LengthUnit)

                If oConnCavityData.PrepareCavityForRead Then

                    Dim PortCutterEntryDepth As Double

                    ' A sun cavity takes its center on its face, and its depths are later shifted
                    ' by OffsetDistance; other cavities use their model-coordinate center.
                    If oConnCavityData.IsSunCavity Then
                        OffsetPlaneDistToConnectedCav = oConnCavityData.OffsetDistance
                        oCavityCenter = oConnCavityData.getCavityCenterPointOnFace(swMathUtil)
                    Else
                        OffsetPlaneDistToConnectedCav = 0
                        oConnCavityData.CavityCenterModelCord(oCavityCenter)
                    End If

                    ' Non-numeric port text makes CShort throw here.
                    lPortNum = CShort(ComboConnectingCavity1Port.Text)
                    ' Returns the port depth from the cavity surface in model units, which is
                    ' later used to step along the connecting axis to reach the port point.
                    Call GetPortDiaAndDepth(lPortNum, dPortDia, _
                          dPortDepthFromSurface, dCavDiaAtPortDepth, oConnCavityData, LengthUnit)

                    ' The diameter helper works in the cavity's own units, so depth and diameter
                    ' are divided by UnitConverter going in and the result is multiplied by it
                    ' coming back.
                    dCavDiaAtPortDepth = GetDiaIncludingMandatoryUCDia(oConnCavityData, _
                                                           dPortDepthFromSurface / UnitConverter, _
                                                           dCavDiaAtPortDepth / UnitConverter) * UnitConverter

                    'To get the minimum drill depth from General UC

                    PortCutterEntryDepth = EvaluateToDouble(oConnCavityData.GetPortDepth(lPortNum)) + _
                                           EvaluateToDouble(oConnCavityData.GetCircleDepth(0)) - _
                                           EvaluateToDouble(oConnCavityData.GetPortDiameter(lPortNum)) / 2

                    ' The entry depth above is the port's axial position (port depth plus circle 0
                    ' depth) less the port radius, where the port's cutter first reaches; port
                    ' depth 12, circle 0 depth 3 and port diameter 4 give 13. A sun cavity's
                    ' depths are measured from its offset, so OffsetDistance is subtracted.
                    If oConnCavityData.IsSunCavity = True Then
                        PortCutterEntryDepth = PortCutterEntryDepth - EvaluateToDouble(oConnCavityData.OffsetDistance)
                    End If

                    ' dCavDiaAtPortDepth now holds the connecting cavity's diameter at the cutter
                    ' entry depth, scaled to model units; it is 0 when that depth lies past the
                    ' cavity bottom.
                    dCavDiaAtPortDepth = GetDiameterAtDepth(oConnCavityData, _
                                        PortCutterEntryDepth, MaxPortCutterEntryStepIndex, IntersectsAtCone) * UnitConverter


                    'Slot Dia = Port Dia at corss section formed by extrusion from closed port to 
                    ' other cavity.
                    strShowAsPortdia = oConnCavityData.GetPortDiameter(lPortNum)

                    ' The axis is filled by reference. The port point built next is the cavity
                    ' center moved dPortDepthFromSurface along it: center (0,0,0), axis (0,0,1)
                    ' and 0.015 give (0,0,0.015).
                    oConnCavityData.CavityAxis(ConneCavAxis)


                    'Port point on other cavity
                    oPortPoint = CreatePoint(swMathUtil, _
                                  (oCavityCenter.ArrayData(0) + _
                                   (dPortDepthFromSurface * ConneCavAxis.ArrayData(0))), _
                                  (oCavityCenter.ArrayData(1) + _
                                   (dPortDepthFromSurface * ConneCavAxis.ArrayData(1))), _
                                  (oCavityCenter.ArrayData(2) + _
                                   (dPortDepthFromSurface * ConneCavAxis.ArrayData(2))))


                    ' The parent axis is normalised once and reused for the parallel check, slot
                    ' depth, slot direction, rotation angle and movement freeze; it and oPortPoint
                    ' are only set on this path.
                    oParentCavityAxis = oCavityAxis.Normalise
                    ' Parallel axes cannot meet through a slot, so the connection is dropped, the
                    ' port list is cleared and the selection handler is re-run; setting
                    ' chkConnectSlotTo off and then on runs its change handling again while
                    ' leaving it checked.
                    If AreCavitiesParallel(oParentCavityAxis, ConneCavAxis) Then

                        oConnectingCavity = Nothing
                        MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " & _
                               resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.Information, "MDTools")

                        ComboConnectingCavity1Port.Items.Clear()
                        oPartDoc_NewSelectionNotify()

                        chkConnectSlotTo.Checked = False
                        chkConnectSlotTo.Checked = True

                        Exit Sub

                    End If

                    ' A refused net mismatch clears the port choice and opens the port list again
                    ' so another port can be picked.
                    If Not ValidateNetSelection(oConnCavityData) Then
                        ComboConnectingCavity1Port.SelectedIndex = -1
                        ComboConnectingCavity1Port.DroppedDown = True
                        ComboConnectingCavity1Port.Focus()
                        Exit Sub
                    End If

                End If
                oConnCavityData = Nothing

            End If
            If oCavity.IsSunCavity = True Then
                OffsetPlaneDistToConnectedCav = oCavity.OffsetDistance
            Else
                OffsetPlaneDistToConnectedCav = 0
            End If

            ' Reached with no port point when the port text is empty or the cavity data could not
            ' be read; the form is left unchanged.
            If oPortPoint Is Nothing Then Exit Sub

            ' Calculate slot depth
            Dim SlotDepth As Double
            ' The slot depth is the parent-axis component of the vector from oCavityCPoint to the
            ' port point, divided out of model units; 0.02 along the axis gives 20 if
            ' UnitConverter is 0.001.
            SlotDepth = GetSlotDepth(swMathUtil, oCavityCPoint, oPortPoint, oParentCavityAxis) / UnitConverter
            ' MinSlotDepth and each text box's Tag receive the same rounded, zero-floored value
            ' that is shown in the box.
            MinSlotDepth = Math.Round(ChangeNegativeValueToZero(SlotDepth), nDecimalDepth)
            ' The slot diameter is the connecting port's diameter string, which may be a fraction
            ' such as 3/4.
            TxtSlDia.Text = Math.Round(EvaluateToDouble(strShowAsPortdia), nDecimalDia)
            TxtSlDia.Tag = TxtSlDia.Text
            TxtSlDepth.Text = Math.Round(ChangeNegativeValueToZero(SlotDepth), nDecimalDepth)
            TxtSlDepth.Tag = TxtSlDepth.Text

            'dCavDiaAtPortDepth slot dia after trim operartion (may be diameter of step depth where slot trimmed)
            TxtSlwidth.Text = Math.Round(ChangeNegativeValueToZero( _
                                         Min(GetMaxDrillDia(oCavity), dCavDiaAtPortDepth / UnitConverter) _
                                          - evaluateCircleDia(strShowAsPortdia)), _
                                         nDecimalDepth)
            ' The width just set is the smaller of the parent's largest drill diameter and the
            ' connecting cavity's diameter at the cutter entry, less the port diameter, floored at
            ' zero; min(10, 8) minus 5 gives 3.
            TxtSlwidth.Tag = TxtSlwidth.Text

            ' Calculate new cavity center point

            Dim oSlotDirectionVector As MathVector
            ' The slot runs along the parent axis; the vector is copied and normalised so that the
            ' scale below is a true length.
            oSlotDirectionVector = CreateVector(swMathUtil, _
                                   oParentCavityAxis.ArrayData(0), _
                                   oParentCavityAxis.ArrayData(1), _
                                   oParentCavityAxis.ArrayData(2))
            oSlotDirectionVector = oSlotDirectionVector.Normalise

            ' Stepping back from the port point by the slot depth, scaled back to model units,
            ' places the new center level with oCavityCPoint along the axis when the port lies
            ' ahead of that point.
            oNewCavityCenterPt = CType(oPortPoint.AddVector(oSlotDirectionVector.Scale( _
                                     -SlotDepth * UnitConverter)), MathPoint)

            ' The stored selection entity is taken as the face to insert on.
            oFaceToInsert = CType(oEntity, SolidWorks.Interop.sldworks.Face2)

            ' The cavity preview is drawn between oPointToInsert and the new center before the
            ' manipulator is moved and the slot preview is drawn.
            Call DrawCavityPreviewGraphics(oPointToInsert, oNewCavityCenterPt)

            UpdateManipulatorPosition(False)
            DrawSlotPreviewGraphics(oNewCavityCenterPt)


            ' Only an angle of exactly 90 between the two axes selects the 90 option; every other
            ' angle falls back to 0.
            If GetRotationAngle(oParentCavityAxis, ConneCavAxis) = 90 Then
                SlotRotation = "90"
                Option90.Checked = True
            Else
                SlotRotation = "0"
                Option0.Checked = True
            End If

            ' Convert new coord of cavity center to current part/asm coord sys
            oNewCavityCenterPt = CType(oNewCavityCenterPt.MultiplyTransform _
                              (oCoordinateSystem.GetTransformation.Inverse), MathPoint)

            ' The center was moved into oCoordinateSystem's frame to read X and Y, which are shown
            ' as absolute values in form units. It is then moved back with the forward transform
            ' so oNewCavityCenterPt stays in model coordinates.
            txtXVal.Text = Math.Round((Math.Abs(oNewCavityCenterPt.ArrayData(0)) / _
                            UnitConverter), nDecimalLocation)
            txtYVal.Text = Math.Round((Math.Abs(oNewCavityCenterPt.ArrayData(1)) / _
                            UnitConverter), nDecimalLocation)

            oNewCavityCenterPt = CType(oNewCavityCenterPt.MultiplyTransform _
                                   (oCoordinateSystem.GetTransformation), MathPoint)

            ' With the slot tied to the port, its movement is frozen from both axes and the
            ' rotation option frame is disabled.
            FreezeSlotMovement(oParentCavityAxis, ConneCavAxis)

            FrRotation.Enabled = False

        End If

    End Sub
    ''' <summary>
    ''' Puts both scroll bars and their Tag values back to zero.
    ''' </summary>
    Private Sub InitilizeScrolBars()
        scrX.Tag = 0
        scrY.Tag = 0
        scrX.Value = 0
        scrY.Value = 0
    End Sub
    ''' <summary>
    ''' Turns a dimension string into a number. Empty gives 0 and numeric text is parsed directly. A
    ''' mixed fraction written whole-dash-fraction, such as 1-1/2, gives 1.5, and a bare fraction
    ''' such as 3/4 gives 0.75. Any other text, such as a word with no slash, raises inside the Try
    ''' and returns 0.
    ''' </summary>
    Public Function EvaluateToDouble(ByVal CDia As String) As Double
        Select Case CDia

            Case ""
                EvaluateToDouble = 0

            Case Else

                If IsNumeric(CDia) Then
                    EvaluateToDouble = CDbl(CDia)
                Else


                    If Not IsNumeric(CDia) Then
                        Try

                            Dim Integral As String
                            Dim Numerator As String
                            Dim Denominator As String

                            Dim Vals() As String

                            ' Splitting on the dash gives exactly two parts only for the mixed
                            ' form; one part means a bare fraction, and three or more parts fall
                            ' to the fraction branch and end in the Catch.
                            Vals = Split(CDia, "-")
                            If UBound(Vals) = 1 Then


                                Integral = Vals(0)
                                Vals = Split(Vals(1), "/")

                                Numerator = Vals(0)
                                Denominator = Vals(1)
                                EvaluateToDouble = CDbl(Integral) + (CDbl(Numerator) / CDbl(Denominator))

                            Else

                                Vals = Split(CDia, "/")
                                Numerator = Vals(0)
                                Denominator = Vals(1)

                                EvaluateToDouble = CDbl(Numerator) / CDbl(Denominator)

                            End If

                        Catch e As Exception
                            Return 0

                        End Try
                    End If


                End If

        End Select
    End Function

    ''' <summary>
    ''' Only a cavity whose type is CV, in any letter case, is read; for other types the ByRef
    ''' outputs keep what the caller passed. Values are scaled to meters with 0.001 for millimetres
    ''' and 0.0254 for inches; any other unit leaves the factor and the scaled outputs at 0.
    ''' </summary>
    Private Sub GetPortDiaAndDepth(ByVal PortNumber As Int16, _
                              ByRef PortDia As Double, _
                              ByRef PortDepthFromSurface As Double, _
                              ByRef CavityDiaAtPortDepth As Double, _
                               ByRef oCavity As VESTReadCavityData980.Extensions.classes.CavityData, _
                               ByRef LengthUnit As Integer)


        Dim LengthUnitConverter As Double


        If LengthUnit = swLengthUnit_e.swMM Then
            LengthUnitConverter = 0.001
        ElseIf LengthUnit = swLengthUnit_e.swINCHES Then
            LengthUnitConverter = 0.0254
        End If

        Dim PortDepth As Double
        Dim StepIndex As Int16
        Dim OffsetDistance As Double


        If UCase(oCavity.CavityType) = "CV" Then

            PortDepth = CDbl(oCavity.GetPortDepth(PortNumber))
            ' Port depth is stored relative to circle 0, so circle 0's depth is added to get the
            ' depth from the surface; 10 and 5 in millimetres give 0.015.
            PortDepthFromSurface = (CDbl(oCavity.GetPortDepth(PortNumber)) + _
                                    CDbl(oCavity.Circle0Depth)) * LengthUnitConverter
            PortDia = (evaluateCircleDia(oCavity.GetPortDiameter(PortNumber))) * LengthUnitConverter

            If PortDia = 0 Then
            Else
                StepIndex = 0


                ' Takes the diameter of the first of steps 1 to 12 whose depth is filled and at
                ' least the port depth; if none qualifies, the caller's value is left unchanged.
                For StepIndex = 1 To 12
                    If Not oCavity.GetCircleDepth(CShort(StepIndex)) = "" Then
                        If CDbl(oCavity.GetCircleDepth(CShort(StepIndex))) >= PortDepth Then
                            CavityDiaAtPortDepth = (evaluateCircleDia(oCavity.GetCircleDia(StepIndex))) * LengthUnitConverter
                            Exit For
                        End If
                    End If
                Next
            End If


            ' For a sun cavity the offset distance is removed, so the depth is measured from the
            ' offset.
            If oCavity.IsSunCavity Then
                OffsetDistance = CDbl(oCavity.OffsetDistance) * LengthUnitConverter
                PortDepthFromSurface = PortDepthFromSurface - OffsetDistance
            End If


        End If

    End Sub
    ''' <summary>
    ''' Euclidean distance between two points; if either is Nothing the function returns the default
    ''' 0.
    ''' </summary>
    Private Function GetDistanceBetweenPoints(ByRef oPt1 As SolidWorks.Interop.sldworks.MathPoint, _
                                            ByRef oPt2 As SolidWorks.Interop.sldworks.MathPoint) As Double


        If Not oPt1 Is Nothing And Not oPt2 Is Nothing Then

            GetDistanceBetweenPoints = ((((oPt1.ArrayData(0) - oPt2.ArrayData(0)) ^ 2) + _
                                        ((oPt1.ArrayData(1) - oPt2.ArrayData(1)) ^ 2) + _
                                        ((oPt1.ArrayData(2) - oPt2.ArrayData(2)) ^ 2)) ^ 0.5)
        End If


    End Function

    '' Net Column values are validated with the net names present in Selected port column
    Private Function ValidateNetSelection(ByVal oConnectedCavityData As CavityData) As Boolean

        Dim lPort As Int16
        Dim SlotPort As String = "" ' This is the Slot cutter which is coming from parent cavity port circle
        Dim ConnectedPort As String = "" ' Connected to nearest station

        lPort = CShort(ComboConnectingCavity1Port.Text)


        ' The slot takes its net from the parent cavity: port 1's net when port 1 has no diameter,
        ' otherwise the net of its last port.
        If EvaluateToDouble(oCavity.Port1Diameter) = 0 Then
            SlotPort = oCavity.Port1NetName

        Else
            SlotPort = oCavity.GetPortNetName(oCavity.NumberOfPorts)

        End If

        ConnectedPort = oConnectedCavityData.GetPortNetName(lPort)


        ' Names are compared trimmed and case-insensitively. When both are set and differ the user
        ' decides: Yes records the mismatch and adopts the connecting port's net, and No returns
        ' False so the caller reopens the port list.
        If Not ConnectedPort.Trim().ToUpperInvariant = SlotPort.Trim.ToUpperInvariant And SlotPort.Trim <> "" And ConnectedPort.Trim <> "" Then
            If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbCrLf & _
                      resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, "MDTools") = MsgBoxResult.Yes Then


                NetMismatchExist = True
                NetMisMatchedAccepted = True
                SlotNetName = ConnectedPort

            Else
                Return False
            End If

        ElseIf SlotPort.Trim = "" And ConnectedPort.Trim <> "" Then
            ' When only one side has a net, the slot takes that net and NetMismatchExist is set,
            ' but NetMisMatchedAccepted is not.
            SlotNetName = ConnectedPort
            NetMismatchExist = True

        ElseIf SlotPort.Trim <> "" And ConnectedPort.Trim = "" Then
            SlotNetName = SlotPort
            NetMismatchExist = True

        Else
            ' Reached when both nets are empty or when they match; SlotNetName is cleared in both
            ' cases.
            SlotNetName = ""

        End If
        Return True


    End Function

    ''' <summary>
    ''' Returns the length of the vector from the parent point to the port point along the parent
    ''' axis, never negative. For the vector (3,0,4) and axis (0,0,1), the length 5 times the cosine
    ''' 0.8 gives 4.
    ''' </summary>
    Private Function GetSlotDepth(ByVal swMathUtil As MathUtility, _
                                  ByVal oParentCavityPoint As MathPoint, _
                                  ByVal oConnCavityPortCPoint As MathPoint, _
                                  ByVal oParentCavAxis As MathVector) As Double


        Dim oConnCavityPortAxis As MathVector
        Dim dDot As Double
        Dim dLength As Double
        oConnCavityPortAxis = CreateVector(swMathUtil, _
                              oConnCavityPortCPoint.ArrayData(0) - _
                              oParentCavityPoint.ArrayData(0), _
                              oConnCavityPortCPoint.ArrayData(1) - _
                              oParentCavityPoint.ArrayData(1), _
                              oConnCavityPortCPoint.ArrayData(2) - _
                              oParentCavityPoint.ArrayData(2))

        oParentCavAxis = CreateVector(swMathUtil, oParentCavAxis.ArrayData(0), _
                                                 oParentCavAxis.ArrayData(1), _
                                                 oParentCavAxis.ArrayData(2))

        dDot = (oConnCavityPortAxis.Normalise.Dot(oParentCavAxis.Normalise))
        dLength = Abs(oConnCavityPortAxis.GetLength)

        GetSlotDepth = Abs(dLength * dDot)

    End Function
    ''' <summary>
    ''' Returns the largest drill diameter the cavity allows, in cavity units: MaxCircle12Dia when
    ''' it is above zero, otherwise the diameter at a limiting depth. A PORT type uses its insertion
    ''' depth, or circle 0 depth when that is blank. Other types use the first port with a blank
    ''' diameter, at its depth plus circle 0 depth. With no such port the depth stays 0, which
    ''' GetDiameterAtDepth answers with circle 0's diameter.
    ''' </summary>
    Private Function GetMaxDrillDia(ByVal oCavData As CavityData) As Double
        Dim dLimitingDepth As Double
        Dim count As Int16
        Dim bIntersectAtCone As Boolean
        If (EvaluateToDouble(oCavData.MaxCircle12Dia) <= 0) Then
            Dim nNumOfPort As Int16
            Dim nPortCount As Int16
            If (oCavData.CavityType.ToUpperInvariant() = "PORT".ToUpperInvariant()) Then

                If (oCavData.InsertionDepth.Trim() <> "") Then
                    dLimitingDepth = CDbl(oCavData.InsertionDepth)
                Else
                    dLimitingDepth = CDbl(oCavData.Circle0Depth())
                End If
            Else
                nNumOfPort = CShort(oCavData.NumberOfPorts())


                For nPortCount = 1 To nNumOfPort
                    If (oCavData.GetPortDiameter(nPortCount).Trim() = "") Then
                        dLimitingDepth = EvaluateToDouble(oCavData.GetPortDepth(nPortCount)) + _
                        EvaluateToDouble(oCavData.GetCircleDepth(0))
                        Exit For
                    End If
                Next

            End If
            ' For a sun cavity the depth is shifted by the offset less circle 0 depth and rounded
            ' to the form's depth precision.
            If (oCavData.IsSunCavity()) Then
                dLimitingDepth = Math.Round(dLimitingDepth - _
                            (CDbl(oCavData.OffsetDistance) - CDbl(oCavData.GetCircleDepth(0))), nDecimalDepth)

            End If
            Return GetDiameterAtDepth(oCavData, dLimitingDepth, count, bIntersectAtCone)
        Else
            Return EvaluateToDouble(oCavData.MaxCircle12Dia)
        End If

    End Function


    ''' <summary>
    ''' Walks the cavity profile from circle 0 to circle 12 and returns the diameter at Depth, in
    ''' cavity units. StepIndex and IntersectsAtCone report the step that was hit and whether the
    ''' point lies on a tapered section. A depth at or above the surface gives circle 0's diameter,
    ''' and a depth past the bottom gives 0 with AtEndOfStep set.
    ''' </summary>
    Private Function GetDiameterAtDepth(ByVal oCavityData As CavityData,
                                    ByVal Depth As Double,
                                    ByRef StepIndex As Integer,
                                    ByRef IntersectsAtCone As Boolean,
                                    Optional ByRef AtStartOfStep As Boolean = False,
                                    Optional ByRef AtEndOfStep As Boolean = False) _
                                    As Double


        'Function returns the diameter of the cavity at the specified depth.
        'The returned information is also usedto determine the 
        'maximum diameter drill that can be used on the parent cavity to create
        'the thru slot

        Dim StepDepth As Double
        Dim RefDepth As Double
        Dim PrevDepth As Double
        Dim ConeBaseDia As Double
        Dim i As Integer



        If Depth <= 0.0# Then
            AtStartOfStep = True
            Return EvaluateToDouble(oCavityData.Circle0Dia)
        End If

        ' An angle other than 90 on circle 12 means a conical tip whose length is the radius
        ' divided by the tangent of the angle; diameter 10 at 45 degrees adds 5 to the bottom
        ' depth.
        If (System.Math.Round(EvaluateToDouble(oCavityData.GetCircleAngle(12)), 1) <> 90) Then

            ConeBaseDia = EvaluateToDouble(oCavityData.GetCircleDia(12))
            RefDepth = EvaluateToDouble(oCavityData.GetCircleDepth(12)) + _
                (ConeBaseDia / 2 / Math.Tan(EvaluateToDouble(oCavityData.GetCircleAngle(12)) * Math.PI / 180))

        Else

            RefDepth = EvaluateToDouble(oCavityData.GetCircleDepth(12))

        End If

        ' Sun cavity depths are measured from the offset, so the bottom limit is shifted by the
        ' same amount as each step below.
        If oCavityData.IsSunCavity Then
            RefDepth = RefDepth - EvaluateToDouble(oCavityData.OffsetDistance)
        End If

        If Depth > RefDepth Then
            AtEndOfStep = True
            Return 0.0
        End If

        RefDepth = 0.0
        PrevDepth = 0.0

        For i = 0 To 12
            If EvaluateToDouble(oCavityData.GetCircleDepth(CShort(i))) > 0.0# Then

                ConeBaseDia = EvaluateToDouble(oCavityData.GetCircleDia(CShort(i)))

                ' Circle 0 and circle 12 depths are absolute, while steps 1 to 11 are stored
                ' relative to circle 0 and need its depth added.
                If i = 0 Or i = 12 Then
                    StepDepth = EvaluateToDouble(oCavityData.GetCircleDepth(CShort(i)))
                Else
                    StepDepth = EvaluateToDouble(oCavityData.GetCircleDepth(CShort(i))) + _
                                        EvaluateToDouble(oCavityData.GetCircleDepth(0))
                End If
                ' Reset for each step so a cone end found on an earlier step never carries over.
                RefDepth = 0.0
                If oCavityData.IsSunCavity = True Then
                    StepDepth = StepDepth - EvaluateToDouble(oCavityData.OffsetDistance)
                End If

                ' A depth inside the step, or exactly at the end of a tapering step, lies on that
                ' step's straight wall and gets its full diameter. AtStartOfStep is flagged when
                ' the depth equals where the previous step or cone ended, compared to four
                ' decimals.
                If Depth < StepDepth Or _
                   (Depth = StepDepth And _
                    Math.Round(EvaluateToDouble(oCavityData.GetCircleAngle(CShort(i))), 1) < 90) Then
                    StepIndex = i
                    IntersectsAtCone = False
                    If Math.Round(Depth, 4) = Math.Round(PrevDepth, 4) Then
                        AtStartOfStep = True
                    End If
                    Return (ConeBaseDia)

                Else

                    ' Past a tapered step's end, the wall narrows to the next step's diameter over
                    ' half the difference divided by tan(angle). For diameter 10 narrowing to 6 at
                    ' 45 degrees from depth 20, the cone ends at 22, and depth 21 gives 10 minus
                    ' 2, which is 8.
                    If Math.Round(EvaluateToDouble(oCavityData.GetCircleAngle(CShort(i))), 1) < 90.0 Then

                        Dim NextStepDia As Double = GetNextStepDia(i, oCavityData)
                        RefDepth = StepDepth + _
                          (ConeBaseDia - NextStepDia) / 2 / Math.Tan(EvaluateToDouble(oCavityData.GetCircleAngle(CShort(i))) * Math.PI / 180)

                        If Depth <= RefDepth Then

                            StepIndex = i
                            IntersectsAtCone = True
                            If Math.Round(Depth, 4) = Math.Round(RefDepth, 4) Then
                                AtEndOfStep = True
                            End If
                            Dim DiaReduction As Double = (Depth - StepDepth) * _
                                           Math.Tan(EvaluateToDouble(oCavityData.GetCircleAngle(CShort(i))) * Math.PI / 180) * 2

                            Return (ConeBaseDia - DiaReduction)

                        End If

                    End If


                    ' The next step starts at this step's cone end when there was one, otherwise
                    ' at its straight end.
                    If RefDepth > 0 Then
                        PrevDepth = RefDepth
                    Else
                        PrevDepth = StepDepth
                    End If

                End If

            End If


        Next
        ' Reached when no step with a positive depth contains Depth; this is reported as 0 on step
        ' 12, on a cone.
        StepIndex = 12
        IntersectsAtCone = True
        Return (0.0)

    End Function

    ''' <summary>
    ''' Returns the diameter a tapered step narrows to. This is the following step's diameter when
    ''' that step has a positive depth, else circle 12's when circle 12 has one, else 0. Step 12
    ''' itself always gets 0.
    ''' </summary>
    Private Function GetNextStepDia(ByVal StepIndex As Integer, ByVal oCavityData As CavityData) As Double

        GetNextStepDia = 0.0
        If StepIndex < 12 Then
            If EvaluateToDouble(oCavityData.GetCircleDepth(CShort(StepIndex + 1))) > 0.0 Then
                GetNextStepDia = EvaluateToDouble(oCavityData.GetCircleDia(CShort(StepIndex + 1)))
            Else
                If EvaluateToDouble(oCavityData.GetCircleDepth(12)) > 0.0 Then
                    GetNextStepDia = EvaluateToDouble(oCavityData.GetCircleDia(12))
                End If
            End If
        End If

    End Function

#End Region

End Class
