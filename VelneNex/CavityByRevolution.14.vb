' Places drilled cavities in the open SolidWorks part: an offset hole inside an already selected
' cavity, and a set of four mounting holes near the corners of one manifold face.
' CreatePlaneOffsetHole checks that the offset hole fits inside MOrificePlug.selectedCavityData.
' It then builds either a virtual footprint or real geometry through CreateOffsetHole.
' MountingHoles computes four corner points from the manifold size, the form's edge distance and
' the bolt diameter, then calls CreateMountingHole once per point. Both paths copy a Cavity into a
' CCavityStructure with CopyDataInStructure, and they share swApp, partDoc, LengthUnit,
' swMathUtil, oFaceToInsert and oPointToInsert.
Option Strict Off
Option Explicit On

Imports VESTCavityStructure980
Imports VESTCavityStructure980.CCavityStructs
Imports VESTCavityStructure980.CCavityStructure
Imports VESTCavityStructure980.CCavityCoordinates
Imports VESTReadCavityData980.Extensions.classes
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VESTDatabaseutility980
Imports VESTORingGroove980
Imports VESTCreateSlot980
Imports VESTEmbossText980
Imports VestLocalization
Imports VESTVirtualFeature980
Imports VESTManifold980

Imports System.Runtime.InteropServices
Partial Public Class CavityByRevolution

  ''' <summary>
  ''' Returns False only when no face can be found or when the containment test fails. Once both
  ''' checks pass it returns True, whichever insertion path runs afterwards.
  ''' </summary>
  Private Function CreatePlaneOffsetHole(ByRef oOffsetHoleFormObj As FInsertOffsetHole, ByRef offsetHoleCavity As Cavity,
            Optional ByRef dAngleBeta As Double = 0#, Optional ByRef dAngleAlpha As Double = 0#, Optional ByRef oface As Face2 = Nothing, Optional ByRef oInsertionPoint As MathPoint = Nothing) As Boolean

    ' With no face passed in, the selected cavity's own face is used as the insertion face.
    If oface Is Nothing Then
      If Not MOrificePlug.selectedCavityData.GetCavityFace(oface) Then
        MsgBox(resManager.GetString("CouldNotFindFaceObject"), MsgBoxStyle.Critical, "MDTools")
        Return False
      End If
    End If

    If Not MOrificePlug.selectedCavityData Is Nothing Then
      Dim oSelectedCavPoint As MathPoint = Nothing
      ' If the selected cavity's centre can't be obtained, the containment test is skipped and
      ' insertion goes ahead.
      If MOrificePlug.selectedCavityData.CavityCenterModelCord(oSelectedCavPoint) Then
        ' The centre is projected onto the face so the distance to the insertion point is measured
        ' in the face, not through the body.
        oSelectedCavPoint = GetNearestPointOnFace(swMathUtil, oface, oSelectedCavPoint.ArrayData(0), oSelectedCavPoint.ArrayData(1), oSelectedCavPoint.ArrayData(2))
        ' The distance is converted from internal units to LengthUnit. That distance plus half the
        ' smallest offset-hole diameter must not exceed half the largest diameter of the existing
        ' cavity. Example: distance 3, smallest offset diameter 4 and largest existing diameter 10
        ' give 3 + 2 = 5 <= 5, which passes; a distance of 3.5 is rejected.
        If Not (utility.GetValueFromInternalUnit(GetDistanceBetweenPoints(oSelectedCavPoint, oInsertionPoint), LengthUnit) + MOrificePlug.GetMinDiaOffsetHole(offsetHoleCavity) / 2 <= MOrificePlug.GetMaxDiaExistingCavity(MOrificePlug.selectedCavityData) / 2) Then
          MsgBox(resManager.GetString("OffsetHoleMustBeWithinTheSelectedCavity"), MsgBoxStyle.Information, "MDTools")
          Return False
        End If
      End If
      oSelectedCavPoint = Nothing
    End If

    ' The bottom port's net name is read before any geometry is built, so both paths receive it as
    ' the new cavity's first port net.
    Dim bottomPortNetName As String = GetBottomPortNetName(MOrificePlug.selectedCavityData)
    ' The last step depth is set from the selected cavity's height first, so the rounding below
    ' works on the updated depth.
    UpdateLastStepDepthOffsetHole(offsetHoleCavity, GetCavityHeightForOffsetHole(swApp, partDoc, LengthUnit, MOrificePlug.selectedCavityData))
    ' Only one depth is rounded to nDecimalDepth, using that circle's diameter and angle. Circle
    ' 12 takes priority, and circle 0 is used only when circle 12 has no depth text.
    If Not offsetHoleCavity.Circle12Depth.Trim = "" Then
      offsetHoleCavity.SetCircleDepth(12, layoutVariables.GetDrillDepthAccToPrecision(CDbl(offsetHoleCavity.Circle12Depth), CDbl(offsetHoleCavity.GetCircleDia(12)), CDbl(offsetHoleCavity.GetCircleAngle(12)), nDecimalDepth))
    ElseIf Not offsetHoleCavity.Circle0Depth.Trim = "" Then
      offsetHoleCavity.SetCircleDepth(0, layoutVariables.GetDrillDepthAccToPrecision(CDbl(offsetHoleCavity.Circle0Depth), CDbl(offsetHoleCavity.GetCircleDia(0)), CDbl(offsetHoleCavity.GetCircleAngle(0)), nDecimalDepth))
    End If
    ' Virtual path: the whole insertion is wrapped in one undo object labelled InsertOffsetHole,
    ' after which the part's undo list is cleared.
    If MOrificePlug.selectedCavityData.IsVirtual Then
      partDoc.Extension.StartRecordingUndoObject()
      Dim oCavStruct As New CCavityStructure
      Dim oVFootPrint1 As VirtualFootprint
      ' Data are copied in full-cavity mode with a fresh GUID, so the new virtual cavity never
      ' shares the parent's CavityID.
      If CopyDataInStructure(offsetHoleCavity, oCavStruct, False, True) = True Then
        oCavStruct.ComponentID = Trim(oOffsetHoleFormObj.txtComponentID.Text)
        oCavStruct.AngleAlpha = dAngleAlpha
        oCavStruct.AngleBeta = dAngleBeta
        oCavStruct.Port1NetName = bottomPortNetName
        ' When the constrained box is ticked, Free1 stores the parent CavityID, and the parent
        ' later records the child's feature ID.
        If oOffsetHoleFormObj.chkISConstrained.CheckState = System.Windows.Forms.CheckState.Checked Then oCavStruct.Free1 = MOrificePlug.selectedCavityData.CavityID
        oVFootPrint1 = New VirtualFootprint(swApp, partDoc, LengthUnit, oCavStruct, Nothing)
        oVFootPrint1.ComponetID = Trim(oOffsetHoleFormObj.txtComponentID.Text)
        oVFootPrint1.InsertCavity(oface, oInsertionPoint, 0, True, True)
        Dim oChildFeat As Feature = oVFootPrint1.GetFeature
        ' The child's VirtualParentFeatureID attribute is written whether or not the hole is
        ' constrained.
        SetVirtualCavAttribute(swApp, partDoc, oChildFeat, "VirtualParentFeatureID", CStr(MOrificePlug.selectedCavityData.swFeature.GetID))
        If oOffsetHoleFormObj.chkISConstrained.CheckState = System.Windows.Forms.CheckState.Checked Then oVFootPrint1.UpdateChildInfoInParent(MOrificePlug.selectedCavityData.swFeature.GetID, oChildFeat.GetID)
      End If
      partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("InsertOffsetHole"), True)
      partDoc.ClearUndoList()
      oCavStruct = Nothing
      oVFootPrint1 = Nothing
    Else
      CreateOffsetHole(oOffsetHoleFormObj, offsetHoleCavity, oface, oInsertionPoint, bottomPortNetName, dAngleBeta, dAngleAlpha)
    End If
    Return True
  End Function

  ''' <summary>
  ''' Always returns True. bCreateNewGUID chooses between a new GUID and the cavity's own ID.
  ''' bFpData chooses footprint mode, which copies envelope data instead of step, plug and
  ''' second-thread data.
  ''' </summary>
  Public Function CopyDataInStructure(ByRef cavity As Cavity, ByRef cavityStruct As CCavityStructure, _
           Optional ByRef bFpData As Boolean = False, Optional ByRef bCreateNewGUID As Boolean = True) As Boolean
    If bCreateNewGUID Then
      cavityStruct.CavityID = EnumAndConst.GetGUID()
    Else
      cavityStruct.CavityID = cavity.CavityID
    End If

    cavityStruct.CavityName = cavity.CavityName
    cavityStruct.CavityType = cavity.CavityType
    cavityStruct.CavityIDMachining = cavity.CavityIDMachining

    ' Circle slots 0 through 12 are copied, 13 in all. A slot whose value is Nothing is skipped,
    ' so the structure keeps whatever it already held there.
    For nVarCount As Short = 0 To 12
      If Not cavity.GetCircleAngle(nVarCount) Is Nothing Then
        cavityStruct.SetCircleAngle(nVarCount, cavity.GetCircleAngle(nVarCount))
      End If
      If Not cavity.GetCircleDepth(nVarCount) Is Nothing Then
        cavityStruct.SetCircleDepth(nVarCount, cavity.GetCircleDepth(nVarCount))
      End If
      If Not cavity.GetCircleDia(nVarCount) Is Nothing Then
        cavityStruct.SetCircleDia(nVarCount, cavity.GetCircleDia(nVarCount))
      End If
    Next
    ' The cavity's thread set 1 goes into the structure's unnumbered thread fields. Thread set 2
    ' goes into the fields numbered 1 further down.
    cavityStruct.ThreadSize = cavity.ThreadSize1
    cavityStruct.ThreadPitch = cavity.ThreadPitch1
    cavityStruct.ThreadCircle = cavity.ThreadCircle1
    cavityStruct.ThreadClass = cavity.ThreadClass1
    ' Machining slots 1 to 7 are copied without a Nothing check, unlike the circle slots.
    For nVarCount As Short = 1 To 7
      cavityStruct.SetMachineDepth(nVarCount, cavity.GetMachineDepth(nVarCount))
      cavityStruct.SetMachineDia(nVarCount, cavity.GetMachineDia(nVarCount))
      cavityStruct.SetMachineOperation(nVarCount, cavity.GetMachineOperation(nVarCount))
      cavityStruct.SetMachineTool(nVarCount, cavity.GetMachineTool(nVarCount))
    Next

    ' Ports 1 to 6 are each copied inside their own Try. An exception from any getter or setter
    ' skips only the remaining fields of that port, and the loop moves on to the next port.
    For nVarCount As Short = 1 To 6
      Try
        cavityStruct.SetPortConnectingCavity(nVarCount, cavity.GetPortConnectingCavity(nVarCount))
        cavityStruct.SetPortDepth(nVarCount, cavity.GetPortDepth(nVarCount))
        cavityStruct.SetPortDiameter(nVarCount, cavity.GetPortDia(nVarCount))
        cavityStruct.SetPortType(nVarCount, cavity.GetPortConnectionType(nVarCount))
        cavityStruct.SetPortFlow(nVarCount, cavity.GetPortFlow(nVarCount))
      Catch ex As Exception
      End Try
    Next

    ' Full-cavity mode: step 0, last-step depths, second thread, plug and pressure data are
    ' copied, and IsFootPrint comes from the cavity.
    If bFpData = False Then
      cavityStruct.IsSunCavity = cavity.IsSunCavity
      cavityStruct.Step0Dia = cavity.Step0Dia
      cavityStruct.Step0Depth = cavity.Step0Depth
      cavityStruct.Step0Angle = cavity.Step0Angle
      cavityStruct.LSDepth = cavity.MinLSDepth
      cavityStruct.MaxLSDepth = cavity.MaxLSDepth
      ' Val turns the circle-number text into a number; text that doesn't start with a number
      ' gives 0.
      cavityStruct.LSCircleNumber = Val(cavity.LSCircleNumber)

      cavityStruct.ThreadSize1 = cavity.ThreadSize2
      cavityStruct.ThreadPitch1 = cavity.ThreadPitch2
      cavityStruct.ThreadCircle1 = cavity.ThreadCircle2
      cavityStruct.ThreadClass1 = cavity.ThreadClass2

      cavityStruct.NumberofPorts = cavity.NumberOfPorts

      cavityStruct.PlugHeadHeight = cavity.PlugHeadHeight
      cavityStruct.InsertionDepth = cavity.InsertionDepth
      cavityStruct.MaxPressure = cavity.MaxPressure

      cavityStruct.FootPrintOEMName = cavity.FootPrintOEMName
      cavityStruct.IsFootPrint = cavity.IsFootPrint

      cavityStruct.PlugPort = cavity.PlugPort
    Else
      ' Footprint mode forces IsFootPrint to True and copies the X/Y and envelope dimensions
      ' instead.
      cavityStruct.IsFootPrint = True
      cavityStruct.FootPrintOEMName = cavity.FootPrintOEMName
      cavityStruct.CavityXDim = cavity.CavityXDim
      cavityStruct.CavityYDim = cavity.CavityYDim
      cavityStruct.EnvelopDimensions = cavity.EnvelopDimensions
      cavityStruct.NumberofPorts = cavity.NumberOfPorts
    End If
    ' These fields are copied in both modes, and the cavity's comments are kept in Free7.
    cavityStruct.PortApplicationName = cavity.PortApplicationName
    cavityStruct.MaxCircle12Dia = cavity.MaxCircle12Dia
    cavityStruct.IsDimensionedFromThisCav = cavity.IsDimensionedFromThisCav
    cavityStruct.Free7 = cavity.Comments
    cavityStruct.PreferredFaces = cavity.FacePreference
    Return True
  End Function

  ''' <summary>
  ''' For a cavity type other than "CV", the result is Port1NetName. For "CV", it is the net of the
  ''' first port whose evaluated diameter is 0. If no port matches, the function returns Nothing,
  ''' the default for an unassigned String result.
  ''' </summary>
  Private Function GetBottomPortNetName(ByVal Cavity As CavityData) As String
    If UCaseN(Cavity.CavityType) <> "CV" Then
      GetBottomPortNetName = Cavity.Port1NetName
      Exit Function
    End If
    For i As Integer = 1 To Cavity.NumberOfPorts
      If evaluateCircleDia(Cavity.GetPortDiameter(i)) = 0 Then
        GetBottomPortNetName = Cavity.GetPortNetName(i)
        Exit Function
      End If
    Next
  End Function


  ''' <summary>
  ''' Every early Exit Function returns False, which is the Boolean default. Callers must set
  ''' oFaceToInsert and swMathUtil before calling. On success this method sets oPointToInsert,
  ''' swMathUtil and oFaceToInsert to Nothing, so each must be assigned again before the next call.
  ''' </summary>
  Friend Function MountingHoles(ByRef oMountingFormObj As frmInsertMountingHole, ByRef boltHoleCavity As Cavity, Optional ByRef dAngleBeta As Double = 0#, Optional ByRef dAngleAlpha As Double = 0#) As Boolean
    If swApp Is Nothing Then Exit Function
    If partDoc Is Nothing Then
      MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), MsgBoxStyle.Critical, "MDTools")
      Exit Function
    Else
      If partDoc.GetType <> swDocumentTypes_e.swDocPART Then
        MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), MsgBoxStyle.Critical, "MDTools")
        Exit Function
      End If
    End If

    Randomize()
    If oFaceToInsert Is Nothing Then
      MsgBox(resManager.GetString("InvalidFaceSelection"), MsgBoxStyle.Critical, "MDTools")
      Exit Function
    Else
      ' The face side letter picks the plane the four holes lie in, and which two manifold extents
      ' bound them.
      Dim FaceSide As String = DecideFaceSide(oFaceToInsert)
      Dim dZ As Double
      Dim dX As Double
      Dim dY As Double
      ' The manifold extents and the edge distance are converted to internal units so they match
      ' the diameter and the model coordinates.
      layoutVariables.GetManifoldSize(swApp, partDoc, dX, dY, dZ, 0, 0, 0)
      dY = ChangeValueInInternalUnit(dY, LengthUnit)
      dZ = ChangeValueInInternalUnit(dZ, LengthUnit)
      dX = ChangeValueInInternalUnit(dX, LengthUnit)
      Dim MountingHoleDist As Double = CDbl(oMountingFormObj.TextDistEdge.Text)
      MountingHoleDist = ChangeValueInInternalUnit(MountingHoleDist, LengthUnit)
      Dim dia As Double = ChangeValueInInternalUnit(evaluateCircleDia(boltHoleCavity.Circle0Dia), LengthUnit)
      Dim a(2), b(2), c(2), e(2) As Double
      ' Faces A and C: holes lie at Y = 0 for A or Y = -dZ for C, spread over X and -Z within dX
      ' and dY. Example: dX = 100, dY = 60, distance 10 and diameter 8 give 6 > 0, 14 < 100 and 14
      ' < 60. The corners are then x = 10 and 90, and z = -10 and -50.
      If UCaseN(FaceSide) = UCaseN("A") Or UCaseN(FaceSide) = UCaseN("C") Then
        If MountingHoleDist - dia / 2.0 > 0 And MountingHoleDist + dia / 2.0 < dX And MountingHoleDist - dia / 2.0 > 0 And MountingHoleDist + dia / 2.0 < dY Then
          If UCaseN(FaceSide) = UCaseN("A") Then
            a(0) = MountingHoleDist : a(1) = 0 : a(2) = -MountingHoleDist
            b(0) = MountingHoleDist : b(1) = 0 : b(2) = -(dY - MountingHoleDist)
            c(0) = dX - MountingHoleDist : c(1) = 0 : c(2) = -MountingHoleDist
            e(0) = dX - MountingHoleDist : e(1) = 0 : e(2) = -(dY - MountingHoleDist)
          Else
            a(0) = MountingHoleDist : a(1) = -dZ : a(2) = -MountingHoleDist
            b(0) = MountingHoleDist : b(1) = -dZ : b(2) = -(dY - MountingHoleDist)
            c(0) = dX - MountingHoleDist : c(1) = -dZ : c(2) = -MountingHoleDist
            e(0) = dX - MountingHoleDist : e(1) = -dZ : e(2) = -(dY - MountingHoleDist)
          End If
          ' Two holes on the same side sit dX - 2 * distance apart, or dY - 2 * distance apart. If
          ' that gap is no more than one diameter they touch. Example: dX = 100, distance 47 and
          ' diameter 8 give |47 - 53| = 6, so the entry is rejected and focus returns to the
          ' distance box.
          If System.Math.Abs(a(0) - c(0)) <= dia Or System.Math.Abs(a(2) - b(2)) <= dia Then
            MsgBox(resManager.GetString("HolesOverlapEachOtherEnterCorrectEdgeDistance"), MsgBoxStyle.Information, "MDTools")
            oMountingFormObj.TextDistEdge.Focus()
            Return False
          End If
        Else
            MsgBox(resManager.GetString("HolesAreOutsideOfTheManifoldFace"), MsgBoxStyle.Information, "MDTools")
            Return False
        End If
      ElseIf UCaseN(FaceSide) = UCaseN("B") Or UCaseN(FaceSide) = UCaseN("F") Then
        If MountingHoleDist - dia / 2 > 0 And MountingHoleDist + dia / 2 < dX And MountingHoleDist - dia / 2 > 0 And MountingHoleDist + dia / 2 < dZ Then
          If UCaseN(FaceSide) = UCaseN("B") Then
            a(0) = MountingHoleDist : a(1) = -MountingHoleDist : a(2) = 0
            b(0) = MountingHoleDist : b(1) = -(dZ - MountingHoleDist) : b(2) = 0
            c(0) = dX - MountingHoleDist : c(1) = -MountingHoleDist : c(2) = 0
            e(0) = dX - MountingHoleDist : e(1) = -(dZ - MountingHoleDist) : e(2) = 0
          Else
            a(0) = MountingHoleDist : a(1) = -MountingHoleDist : a(2) = -dY
            b(0) = MountingHoleDist : b(1) = -(dZ - MountingHoleDist) : b(2) = -dY
            c(0) = dX - MountingHoleDist : c(1) = -MountingHoleDist : c(2) = -dY
            e(0) = dX - MountingHoleDist : e(1) = -(dZ - MountingHoleDist) : e(2) = -dY
          End If
          If System.Math.Abs(a(0) - c(0)) <= dia Or System.Math.Abs(a(1) - b(1)) <= dia Then
            MsgBox(resManager.GetString("HolesOverlapEachOtherEnterCorrectEdgeDistance"), MsgBoxStyle.Information, "MDTools")
            oMountingFormObj.TextDistEdge.Focus()
            Return False
          End If
        Else
          MsgBox(resManager.GetString("HolesAreOutsideOfTheManifoldFace"), MsgBoxStyle.Information, "MDTools")
          oMountingFormObj.TextDistEdge.Focus()
          Return False
        End If
      ElseIf UCaseN(FaceSide) = UCaseN("D") Or UCaseN(FaceSide) = UCaseN("E") Then
        If MountingHoleDist - dia / 2 > 0 And MountingHoleDist + dia / 2 < dY And MountingHoleDist - dia / 2 > 0 And MountingHoleDist + dia / 2 < dZ Then
          If UCaseN(FaceSide) = UCaseN("D") Then
            a(0) = 0 : a(1) = -MountingHoleDist : a(2) = -MountingHoleDist
            b(0) = 0 : b(1) = -(dZ - MountingHoleDist) : b(2) = -MountingHoleDist
            c(0) = 0 : c(1) = -MountingHoleDist : c(2) = -(dY - MountingHoleDist)
            e(0) = 0 : e(1) = -(dZ - MountingHoleDist) : e(2) = -(dY - MountingHoleDist)
          Else
            a(0) = dX : a(1) = -MountingHoleDist : a(2) = -MountingHoleDist
            b(0) = dX : b(1) = -(dZ - MountingHoleDist) : b(2) = -MountingHoleDist
            c(0) = dX : c(1) = -MountingHoleDist : c(2) = -(dY - MountingHoleDist)
            e(0) = dX : e(1) = -(dZ - MountingHoleDist) : e(2) = -(dY - MountingHoleDist)
          End If
          If System.Math.Abs(a(2) - c(2)) <= dia Or System.Math.Abs(a(1) - b(1)) <= dia Then
            MsgBox(resManager.GetString("HolesOverlapEachOtherEnterCorrectEdgeDistance"), MsgBoxStyle.Information, "MDTools")
            oMountingFormObj.TextDistEdge.Focus()
            Return False
          End If
        Else
          MsgBox(resManager.GetString("HolesAreOutsideOfTheManifoldFace"), MsgBoxStyle.Information, "MDTools")
          oMountingFormObj.TextDistEdge.Focus()
          Return False
        End If
      Else
        MsgBox(resManager.GetString("FaceCouldNotBeRetrieved"), MsgBoxStyle.Critical, "MDTools")
        Return False
      End If

      ' differUpdate stays True while the four holes are created, so the browser is refreshed once
      ' afterwards instead of per hole.
      If mdlInsertCavity.objMDToolsBrowser IsNot Nothing Then
        mdlInsertCavity.objMDToolsBrowser.differUpdate = True
      End If
      oPointToInsert = swMathUtil.CreatePoint(a)
      ' The holes are created in the order a, b, c, e, with component IDs made from the form text
      ' plus 1 to 4.
      CreateMountingHole(boltHoleCavity, oFaceToInsert, oPointToInsert, oMountingFormObj.txtComponentID.Text & "1", dAngleBeta, dAngleAlpha)
      oPointToInsert = swMathUtil.CreatePoint(b)
      CreateMountingHole(boltHoleCavity, oFaceToInsert, oPointToInsert, oMountingFormObj.txtComponentID.Text & "2", dAngleBeta, dAngleAlpha)
      oPointToInsert = swMathUtil.CreatePoint(c)
      CreateMountingHole(boltHoleCavity, oFaceToInsert, oPointToInsert, oMountingFormObj.txtComponentID.Text & "3", dAngleBeta, dAngleAlpha)
      oPointToInsert = swMathUtil.CreatePoint(e)
      CreateMountingHole(boltHoleCavity, oFaceToInsert, oPointToInsert, oMountingFormObj.txtComponentID.Text & "4", dAngleBeta, dAngleAlpha)
      If mdlInsertCavity.objMDToolsBrowser IsNot Nothing Then
        mdlInsertCavity.objMDToolsBrowser.differUpdate = False
      End If
      If mdlInsertCavity.objMDToolsBrowser IsNot Nothing Then
        mdlInsertCavity.objMDToolsBrowser.UpdateBrowser()
      End If
      oPointToInsert = Nothing
      swMathUtil = Nothing
      oFaceToInsert = Nothing
      Return True
    End If
  End Function

  ''' <summary>
  ''' Shows a message and returns if the face or point is missing. Otherwise it copies the bolt-hole
  ''' data with a fresh GUID and sets CavityIDMachining to "?". It then inserts a virtual footprint
  ''' or real geometry, depending on whether the part is in virtual mode.
  ''' </summary>
  Public Sub CreateMountingHole(ByRef boltHoleCavity As Cavity, ByRef oface As Face2, ByRef oPoint As MathPoint, ByVal ComponentID As String, Optional ByRef dAngleBeta As Double = 0.0#, Optional ByRef dAngleAlpha As Double = 0.0#)
    If oface Is Nothing Then
      MsgBox(resManager.GetString("NoFaceSelected"), MsgBoxStyle.Critical, "MDTools")
      Exit Sub
    End If
    If oPoint Is Nothing Then
      MsgBox(resManager.GetString("NoPointSelected"), MsgBoxStyle.Critical, "MDTools")
      Exit Sub
    End If
    Dim oCaviStruct As New CCavityStructure
    Dim oCaviStructs As New CCavityStructs
    CopyDataInStructure(boltHoleCavity, oCaviStruct, , True)
    oCaviStruct.CavityIDMachining = "?"
    Dim bVirtualCavity As Boolean
    bVirtualCavity = VESTReadCavityData980.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, partDoc, False)
    Dim attName As String
    If bVirtualCavity = True Then
      oCaviStruct.ComponentID = ComponentID
      Dim oVFootPrint1 As New VirtualFootprint(swApp, partDoc, LengthUnit, oCaviStruct, Nothing)
      oVFootPrint1.ComponetID = ComponentID
      oVFootPrint1.InsertCavity(oface, oPoint, 0, True, True)
      oVFootPrint1 = Nothing
      oCaviStruct = Nothing
      oCaviStructs = Nothing
    Else
      ' Non-virtual path: the part is locked, and the feature tree and graphics updates are
      ' switched off while the cavity is built. The failure branch and the success branch both
      ' restore these settings and unlock the part, so any new exit point must do the same.
      partDoc.Lock()
      Dim swFeatMgr As FeatureManager
      swFeatMgr = partDoc.FeatureManager
      oModelView.SuppressWaitCursorDuringRedraw = False
      partDoc.SetAddToDB(True)
      partDoc.SetDisplayWhenAdded(False)
      swFeatMgr.EnableFeatureTree = False
      swFeatMgr.EnableFeatureTreeWindow = False
      oModelView.EnableGraphicsUpdate = False
      CreateAxisPlanes()

      ' The attribute name combines the component ID with the port application name, for example
      ' "Att" & "MH1" & "-" & name.
      attName = "Att" & ComponentID & "-" & oCaviStruct.PortApplicationName
      If CreateCavityFromStructureDataHole(oface, oPoint, oCaviStruct, ComponentID, attName, oCaviStructs, False, Nothing, "", False, False) = False Then
        swFeatMgr.EnableFeatureTree = True
        swFeatMgr.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        oModelView.SuppressWaitCursorDuringRedraw = True
        partDoc.UnLock()
        Exit Sub
      End If
      partDoc.SetDisplayWhenAdded(True)
      partDoc.SetAddToDB(False)
      swFeatMgr.EnableFeatureTree = True
      swFeatMgr.EnableFeatureTreeWindow = True
      oModelView.EnableGraphicsUpdate = True
      oModelView.SuppressWaitCursorDuringRedraw = True
      partDoc.UnLock()
      swFeatMgr = Nothing
      oCaviStruct = Nothing
      oCaviStructs = Nothing
    End If
  End Sub

End Class
