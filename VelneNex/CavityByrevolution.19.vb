' Places offset-hole cavities in the active SolidWorks part and ties each new cavity's sketch to a
' footprint or library point. CreateOffsetHole copies the cavity into a CCavityStructure and opens
' an undo record. It then freezes the feature tree and graphics, and picks a creation routine from
' CavityVersion and the beta angle. If the form asks for it, it next calls ConstrainCavity, which
' dimensions the first cavity sketch point against the matching footprint point. Each exit after
' the freeze re-enables the tree and graphics and closes the undo record. The remaining helpers
' tag features with a REFFEATUREID attribute, build a plane from two points and a face, and fetch
' a horizontal profile segment through the shared partDoc, swApp and selection fields.
Option Strict Off
Option Explicit On

Imports System
Imports VESTCavityStructure980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swpublished
Imports System.Linq
Imports System.Math
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTManifold980
Imports System.Runtime.InteropServices

Partial Public Class CavityByRevolution




    ''' <summary>
    ''' True only when the step runs deeper than the cylinder and PortEnd lies strictly between the
    ''' two depths, with both gaps rejected where IsTendsToZero holds for them; e.g. CylinderDepth
    ''' 10, TotalStepDepth 20, PortEnd 15 gives True, while PortEnd 10 or 20, or TotalStepDepth 8,
    ''' gives False.
    ''' </summary>
    Private Function CheckPortExistsInBetwennStepAndEndInMiddleCone(ByVal CylinderDepth As Double, TotalStepDepth As Double, PortEnd As Double) As Boolean
        If TotalStepDepth > CylinderDepth Then
            If Not IsTendsToZero(PortEnd - CylinderDepth) And Not IsTendsToZero(TotalStepDepth - PortEnd) And PortEnd > CylinderDepth And PortEnd < TotalStepDepth Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds one offset-hole cavity from offsetHoleCavity at oPoint on oface, storing the passed
    ''' angles and netName into the copied structure before creation; failures are reported by
    ''' message box, never thrown.
    ''' </summary>
    Private Sub CreateOffsetHole(ByRef oOffsetHoleFormObj As FInsertOffsetHole, ByRef offsetHoleCavity As Cavity, ByRef oface As SolidWorks.Interop.sldworks.Face2, ByRef oPoint As SolidWorks.Interop.sldworks.MathPoint, ByVal netName As String, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0)
        Dim bStateFrozen As Boolean = False
        Try

            ' The trimmed component ID is kept in a shared field because it names both the created
            ' cavity and the feature ConstrainCavity looks up afterwards.
            strComponentFootprintID = Trim(oOffsetHoleFormObj.txtComponentID.Text)

            Dim oCavityData As CCavityStructure
            oCavityData = New CCavityStructure
            CopyDataInStructure(offsetHoleCavity, oCavityData, False, True)
            oCavityData.AngleAlpha = dAngleAlpha
            oCavityData.AngleBeta = dAngleBeta
            oCavityData.Port1NetName = netName
            ' The undo record is opened first so every change below, including the constraint
            ' step, undoes as one "InsertOffsetHole" action; bStateFrozen tells the Catch block
            ' whether there is state to restore.
            partDoc.Extension.StartRecordingUndoObject()
            bStateFrozen = True
            oModelView.SuppressWaitCursorDuringRedraw = False
            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            oModelView.EnableGraphicsUpdate = False
            CreateAxisPlanes()
            Dim dAngleBetaCompare As Boolean
            ' Only a strictly positive beta counts; zero or a negative beta routes a version above
            ' "5.0" to the hole routine.
            If oCavityData.AngleBeta > 0 Then
                dAngleBetaCompare = True
            End If
            ' CavityVersion is compared against "5.0" and "2.0" as strings; above "5.0", a
            ' positive-beta non-footprint cavity uses CreateCavityFromStructureData and everything
            ' else uses CreateCavityFromStructureDataHole; between "2.0" and "5.0" the former is
            ' used; otherwise no creation call runs here, though the constraint step below still
            ' runs.
            If EnumAndConst.CavityVersion > "5.0" Then
                If (dAngleBetaCompare And oCavityData.IsFootPrint = False) Then
                    ' On failure the frozen flags are restored and the undo record closed before
                    ' leaving, so the constraint step is skipped.
                    If CreateCavityFromStructureData(oface, oPoint, oCavityData, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oCavityData.PortApplicationName, Nothing, False, Nothing, "", False) = False Then
                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))
                        oCavityData = Nothing
                        Exit Sub
                    End If
                Else

                    If CreateCavityFromStructureDataHole(oface, oPoint, oCavityData, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oCavityData.PortApplicationName, Nothing, False, Nothing, "", False, False) = False Then
                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))
                        oCavityData = Nothing
                        Exit Sub
                    End If
                End If
            ElseIf EnumAndConst.CavityVersion > "2.0" Then

                If CreateCavityFromStructureData(oface, oPoint, oCavityData, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oCavityData.PortApplicationName, Nothing, False, Nothing, "", False) = False Then
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))
                    oCavityData = Nothing
                    Exit Sub
                End If

            End If
            ' ConstrainCavity looks up the feature named ComponentID-PortApplicationName, and the
            ' rebuild applies the dimensions it adds while the sketch is being edited.
            If oOffsetHoleFormObj.chkISConstrained.CheckState = CheckState.Checked Then
                ConstrainCavity(Trim(strComponentFootprintID) & "-" & oCavityData.PortApplicationName)
                partDoc.EditRebuild3()
            End If
            ' Restores the same flags set during the freeze, then closes the undo record so the
            ' whole insertion appears as one undo step.
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)
            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True
            oModelView.EnableGraphicsUpdate = True
            oModelView.SuppressWaitCursorDuringRedraw = True
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))
            oCavityData = Nothing
        Catch ex As Exception
            ' Err.Description carries the message of the caught exception; restoration runs only
            ' if the freeze had started, since an earlier failure changed nothing.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
            If bStateFrozen Then
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))
            End If
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Finds the cavity feature by name and locates one footprint point, then adds a horizontal and
    ''' a vertical dimension between it and the first point of the cavity sketch; nothing happens if
    ''' no feature has that name.
    ''' </summary>
    Private Sub ConstrainCavity(ByVal str_Renamed As String)

        Dim tempFeature As SolidWorks.Interop.sldworks.Feature
        Dim tempFeatureSelected As Object
        Dim oCavData As CavityData
        Dim oPt2_cavity As SolidWorks.Interop.sldworks.SketchPoint
        Dim oPt2_FP As SolidWorks.Interop.sldworks.SketchPoint = Nothing
        Dim skCavity As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim skFootPrint As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim oFPSktPts As Object
        Dim oMathTransForm As SolidWorks.Interop.sldworks.MathTransform
        Dim skFPModelMathPoint As SolidWorks.Interop.sldworks.MathPoint = Nothing
        Dim iSktPtsLoop As Short

        'Adding Dimensions for Physical Cavity. Here Footprint sketch points and Cavity Sketch points is Constrained.
        tempFeature = partDoc.FeatureByName(str_Renamed)
        If tempFeature Is Nothing = False Then
            oCavData = New CavityData(swApp, tempFeature, partDoc, LengthUnit)
            ' Free1 receives the selected cavity's ID only when the cavity data could be prepared
            ' for reading.
            If oCavData.PrepareCavityForRead Then oCavData.Free1 = selectedCavityData.CavityID
            ' Update path: the selected cavity is a footprint whose own ID differs from its
            ' footprint ID, so the point comes from the selected footprint sketch rather than a
            ' newly created one.
            If selectedCavityData.IsFootPrint = True And selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                'For update, Physical Cavity Sketch is to be constrained with Footprint Point. ( As Footprint of this cavity may be changed in update )

                selectedCavityData.GetFootPrintSelectionSketch(skFootPrint)

                ' The cavity center is in model coordinates; multiplying by the sketch's
                ' model-to-sketch transform makes it comparable with the sketch point X, Y and Z.
                oMathTransForm = skFootPrint.ModelToSketchTransform
                selectedCavityData.CavityCenterModelCord(skFPModelMathPoint)
                skFPModelMathPoint = skFPModelMathPoint.MultiplyTransform(oMathTransForm)
                oFPSktPts = skFootPrint.GetSketchPoints()
                'SP value should be from the selected Footprint not from newly created Fp because after deleting selected fp ,can be selected ,so we have to take value from selected cavity
                For iSktPtsLoop = 0 To UBound(oFPSktPts)
                    oPt2_FP = oFPSktPts(iSktPtsLoop)
                    If IsTendsToZero(skFPModelMathPoint.ArrayData(0) - oPt2_FP.X) And IsTendsToZero(skFPModelMathPoint.ArrayData(1) - oPt2_FP.Y) And IsTendsToZero(skFPModelMathPoint.ArrayData(2) - oPt2_FP.Z) Then
                        iSktPtsLoop = UBound(oFPSktPts) + 1
                    End If
                Next
                oMathTransForm = Nothing

                'For update, Physical Cavity Sketch is to be constrained with Footprint Point. ( As Footprint of this cavity may be changed in update )
                oCavData.GetCavitySelectionSketch(skCavity)
                oFPSktPts = skCavity.GetSketchPoints()
                ' Only the first point of the cavity sketch is constrained.
                oPt2_cavity = oFPSktPts(0)
                ' The cavity sketch must be selected and opened for editing so the dimensions are
                ' added inside it.
                otempFeat = skCavity
                otempFeat.Select2(False, 0)
                partDoc.EditSketch()
                swSelData = swSelMgr.CreateSelectData

                oPt2_cavity.Select4(False, swSelData)
                oPt2_FP.Select4(True, swSelData)
                ' The dimension text is placed at the midpoint of the two points; if no dimension
                ' is returned, a vertical-points relation is added between the same two reselected
                ' points instead.
                tempFeatureSelected = partDoc.AddHorizontalDimension2(CDbl((oPt2_cavity.X + oPt2_FP.X) / 2#), CDbl((oPt2_cavity.Y + oPt2_FP.Y) / 2#), CDbl((oPt2_cavity.Z + oPt2_FP.Z) / 2#))

                If tempFeatureSelected Is Nothing Then
                    oPt2_cavity.Select4(False, swSelData)
                    oPt2_FP.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgVERTPOINTS")
                End If

                swSelData = swSelMgr.CreateSelectData

                oPt2_cavity.Select4(False, swSelData)
                oPt2_FP.Select4(True, swSelData)
                ' Same fallback pattern for the vertical dimension, using a horizontal-points
                ' relation.
                tempFeatureSelected = partDoc.AddVerticalDimension2(CDbl((oPt2_cavity.X + oPt2_FP.X) / 2#), CDbl((oPt2_cavity.Y + oPt2_FP.Y) / 2#), CDbl((oPt2_cavity.Z + oPt2_FP.Z) / 2#))
                If tempFeatureSelected Is Nothing Then
                    oPt2_cavity.Select4(False, swSelData)
                    oPt2_FP.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgHORIZPOINTS")
                End If
            Else
                'When first time create cavity from library

                selectedCavityData.GetCavitySelectionSketch(skFootPrint)
                oFPSktPts = skFootPrint.GetSketchPoints()
                oPt2_FP = oFPSktPts(0)

                oCavData.GetCavitySelectionSketch(skCavity)
                oFPSktPts = skCavity.GetSketchPoints()
                oPt2_cavity = oFPSktPts(0)
                otempFeat = skCavity
                otempFeat.Select2(False, 0)
                partDoc.EditSketch()
                swSelData = swSelMgr.CreateSelectData

                oPt2_cavity.Select4(False, swSelData)
                oPt2_FP.Select4(True, swSelData)
                tempFeatureSelected = partDoc.AddHorizontalDimension2(CDbl((oPt2_cavity.X + oPt2_FP.X) / 2#), CDbl((oPt2_cavity.Y + oPt2_FP.Y) / 2#), CDbl((oPt2_cavity.Z + oPt2_FP.Z) / 2#))

                If tempFeatureSelected Is Nothing Then
                    oPt2_cavity.Select4(False, swSelData)
                    oPt2_FP.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgVERTPOINTS")
                End If

                swSelData = swSelMgr.CreateSelectData

                oPt2_cavity.Select4(False, swSelData)
                oPt2_FP.Select4(True, swSelData)
                tempFeatureSelected = partDoc.AddVerticalDimension2(CDbl((oPt2_cavity.X + oPt2_FP.X) / 2#), CDbl((oPt2_cavity.Y + oPt2_FP.Y) / 2#), CDbl((oPt2_cavity.Z + oPt2_FP.Z) / 2#))
                If tempFeatureSelected Is Nothing Then
                    oPt2_cavity.Select4(False, swSelData)
                    oPt2_FP.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgHORIZPOINTS")
                End If
                ' Only this branch rebuilds here; CreateOffsetHole rebuilds again after this call.
                partDoc.EditRebuild3()
            End If
            ' Advance hole cavities are refreshed after their sketch gains the new dimensions.
            If oCavData.IsAdvanceHoleCavity Then
                oCavData.Update(False)
            End If
        End If
        tempFeature = Nothing
        tempFeatureSelected = Nothing
        oCavData = Nothing
        oPt2_cavity = Nothing
        oPt2_FP = Nothing
        skCavity = Nothing
        skFootPrint = Nothing
        oMathTransForm = Nothing
        skFPModelMathPoint = Nothing
    End Sub
    ''' <summary>
    ''' Attaches a "VestMDTools" attribute to otempFeat and writes CavityID into its REFFEATUREID
    ''' parameter for all configurations; returns False without changes when the feature cannot be
    ''' selected.
    ''' </summary>
    Public Function AddRefIDToFeature(ByRef otempFeat As SolidWorks.Interop.sldworks.Feature, ByRef Attname As String, ByRef CavityID As String) As Boolean

        Dim lBoolStatus As Boolean
        Dim oFeatEntity As Entity
        Dim i As Short = 1
        Dim strAttName1 As String

        strAttName1 = Attname
        ' Picks the first unused name: Attname, then Attname-1, Attname-2, and so on; e.g. with
        ' "A" and "A-1" taken, "A-2" is used.
        Do While partDoc.FeatureManager.IsNameUsed(1, strAttName1)
            strAttName1 = Attname & "-" & i
            i += 1
        Loop


        oFeatEntity = otempFeat
        If otempFeat.Select2(True, 0) Then

            oSkAttSets = swApp.DefineAttribute("VestMDTools")
            oSkAtt = oSkAttSets.CreateInstance5(partDoc, oFeatEntity, strAttName1, 1, 1)
            ' A failed instance creation is retried after adding REFFEATUREID to the definition
            ' and registering it.
            If oSkAtt Is Nothing Then
                lBoolStatus = oSkAttSets.AddParameter("REFFEATUREID", 1, 0, 0)
                lBoolStatus = oSkAttSets.Register

                oSkAtt = oSkAttSets.CreateInstance5(partDoc, oFeatEntity, strAttName1, 1, 1)

                oSkParam = oSkAtt.GetParameter("REFFEATUREID")
            Else

                oSkParam = oSkAtt.GetParameter("REFFEATUREID")

                ' An instance without REFFEATUREID is deleted and recreated from the re-registered
                ' definition so the parameter exists before it is written.
                If oSkParam Is Nothing Then
                    lBoolStatus = oSkAtt.Delete(True)
                    lBoolStatus = oSkAttSets.AddParameter("REFFEATUREID", 1, 0, 0)
                    lBoolStatus = oSkAttSets.Register
                    oSkAtt = oSkAttSets.CreateInstance5(partDoc, oFeatEntity, strAttName1, 1, 1)
                    oSkParam = oSkAtt.GetParameter("REFFEATUREID")
                Else

                End If
            End If
            lBoolStatus = oSkParam.SetStringValue2(CavityID, swInConfigurationOpts_e.swAllConfiguration, "")
            AddRefIDToFeature = True
            ' The shared attribute fields are cleared after each call so no later call reuses this
            ' instance.
            oSkAtt = Nothing
            oSkAttSets = Nothing

        Else
            AddRefIDToFeature = False
        End If
        oFeatEntity = Nothing
    End Function

    ''' <summary>
    ''' Builds a new MathPoint from the sketch point's X, Y and Z and hands it back through the
    ''' ByRef argument.
    ''' </summary>
    Public Sub ConvertSketchPointtoMathPoint(ByRef oSktPt As SolidWorks.Interop.sldworks.SketchPoint, ByRef oMathPt As SolidWorks.Interop.sldworks.MathPoint)
        Dim dGeometry(2) As Double

        dGeometry(0) = oSktPt.X
        dGeometry(1) = oSktPt.Y
        dGeometry(2) = oSktPt.Z
        oMathPt = swMathUtil.CreatePoint(dGeometry)
    End Sub
    ''' <summary>
    ''' Inserts a reference plane coincident with both sketch points and perpendicular to the
    ''' manifold face; returns Nothing if insertion fails or throws.
    ''' </summary>
    Public Function CreateInterMediateFPPlane(ByVal oModelDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oCavitySketchPoint As SolidWorks.Interop.sldworks.SketchPoint, ByVal oLargestHorizontalLineEndPoint As SolidWorks.Interop.sldworks.SketchPoint, ByVal oManifoldFace As SolidWorks.Interop.sldworks.Face2) As SolidWorks.Interop.sldworks.RefPlane
        Dim oRetCode As Boolean = False
        Dim Plane As SolidWorks.Interop.sldworks.RefPlane = Nothing

        Dim entity1 As Entity = oManifoldFace

        Try

            ' Selections are appended with marks 0, 1 and 2, which InsertRefPlane reads as its
            ' first, second and third references in that order.
            oRetCode = oCavitySketchPoint.Select2(True, 0)
            oRetCode = oLargestHorizontalLineEndPoint.Select2(True, 1)
            oRetCode = entity1.Select2(True, 2)
            Plane = oModelDoc.FeatureManager.InsertRefPlane(SolidWorks.Interop.swconst.swRefPlaneReferenceConstraints_e.swRefPlaneReferenceConstraint_Coincident, 0, SolidWorks.Interop.swconst.swRefPlaneReferenceConstraints_e.swRefPlaneReferenceConstraint_Coincident, 0, SolidWorks.Interop.swconst.swRefPlaneReferenceConstraints_e.swRefPlaneReferenceConstraint_Perpendicular, 0)
            If Not (Plane Is Nothing) Then
                CreateInterMediateFPPlane = Plane
            End If
            CreateInterMediateFPPlane = CreateInterMediateFPPlane
        Catch ex As Exception
            CreateInterMediateFPPlane = CreateInterMediateFPPlane
        End Try

    End Function
    ''' <summary>
    ''' Despite its name, returns the first segment in the cavity profile sketch that carries a
    ''' horizontal relation, also passing it out through oCylinderAxis and its end point through
    ''' oEndSketchPoint; any exception yields Nothing.
    ''' </summary>
    Public Function GetSecondLargestHoriZontalLine(ByRef swApp As SldWorks, ByVal oCavData As CavityData, ByRef oCylinderAxis As SketchSegment, ByRef oEndSketchPoint As SketchPoint) As SolidWorks.Interop.sldworks.SketchSegment
        Try
            Dim oCavityCylinderName As String = Nothing
            If oCavData.PrepareCavityForRead Then oCavityCylinderName = oCavData.GetProfileSketchName()
            Dim sktFeat As SolidWorks.Interop.sldworks.Feature = CType(swApp.ActiveDoc, PartDoc).FeatureByName(oCavityCylinderName)
            Dim oSker As SolidWorks.Interop.sldworks.Sketch = sktFeat.GetSpecificFeature
            Dim m_segment As SolidWorks.Interop.sldworks.SketchSegment() = Nothing
            Dim oSktPt As SolidWorks.Interop.sldworks.SketchPoint = Nothing
            Dim oSktLine As SolidWorks.Interop.sldworks.SketchLine = Nothing
            Dim i As Integer = 0
            Dim bFound As Boolean = False
            Dim oSkTempLine As SketchLine = Nothing
            Dim oSktTempPt As SketchPoint = Nothing

            For Each skLine1 As SketchSegment In oSker.GetSketchSegments()
                For Each skRel As SolidWorks.Interop.sldworks.SketchRelation In skLine1.GetRelations()
                    ' Stops at the first horizontal relation, and bFound then stops the segment
                    ' scan, so m_segment holds at most one segment.
                    If skRel.GetRelationType() = swConstraintType_e.swConstraintType_HORIZONTAL Then
                        ReDim Preserve m_segment(i)
                        m_segment(i) = skLine1
                        i = i + 1
                        bFound = True
                        Exit For
                    End If
                Next
                If bFound Then
                    oSkTempLine = skLine1
                    Exit For
                End If
            Next
            If Not oSkTempLine Is Nothing Then
                ' oEndSketchPoint stays unchanged when no horizontal segment is found.
                oSktTempPt = oSkTempLine.GetEndPoint2
                oEndSketchPoint = oSktTempPt
            End If
            If Not m_segment Is Nothing Then
                oCylinderAxis = m_segment(0)
                Return oCylinderAxis
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
