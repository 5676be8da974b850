' Copies orifice plug cavities along with a parent cavity, and holds helpers that suppress
' unconnected cavities and find block faces by point or by normal direction.
' CopyOrificePlugWithCavity walks the plug structures that belong to the source cavity and records
' one undo object per plug. A plug on a virtual parent becomes a VirtualFootprint feature linked
' to the parent by attribute. A plug on a real parent is built from its structure data with
' feature tree and graphics updates switched off. Its sketch point is then tied to the parent's
' sketch point by a coincident relation, and engravings follow. The face helpers share
' IsTendsToZero and swActFix tolerances and return Nothing or False when nothing matches.
Option Strict Off
Option Explicit On
Imports System
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swdocumentmgr

Imports VESTCavityStructure980
Imports VESTReadCavityData980
Imports VESTDatabaseUtility980.VESTDatabaseUtility
Imports VESTVirtualFeature980
Imports VESTCavityGraphics980
Imports VestLocalization

Partial Public Class CavityByRevolution

#Region "Copy ByRevolutionWithCavity"

    ''' <summary>
    ''' Summary. Copies orifice plug along with a source cavity.
    ''' </summary>
    ''' <param name="SourceCavID">Source cavity Id.</param>
    ''' <param name="ParentCavityData">Cavity data of the parent cavity to which source orifice plug belongs</param>
    ''' <param name="OrificeVM">Copy orifice plug structure data.</param>
    ''' <param name="EngravingColl">Collection of engraving to be copied</param>
    ''' <remarks>Used in undo redo feature to copy orifice along with a cavity.  It also copies the orifice plug for cavities which have already been edited.</remarks>
    Public Sub CopyOrificePlugWithCavity(ByVal SourceCavID As String, ByVal ParentCavityData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal OrificeVM As Collection, ByVal EngravingColl As Collection)
        ' The With block lets the undo captions reach resManager through a leading dot; partDoc,
        ' oModelView, swApp, swSelMgr and the other document handles are class members shared with
        ' the rest of the class.
        With Me
            Dim CavityStruct As VESTCavityStructure980.CCavityStructure
            Dim ChildCavitiesStruct As VESTCavityStructure980.CCavityStructs
            'variables declared against changes for copying the orifice plug
            Dim ParentSketchPoint As SketchPoint
            Dim FootPrintSketchPoint As SketchPoint

            Dim CavitySketch As Sketch
            Dim FootPrintSketch As Sketch
            Dim bRet As Boolean
            Dim SketchRel As Object
            Dim pt As MathPoint
            Dim nSkCount As Short
            Dim MathUsk As MathTransform

            Dim CrtFace As Face2
            Dim CavID As String
            ' Only plug structures whose Free1 equals SourceCavID are copied; all others in
            ' OrificeVM are skipped. Each match opens and closes its own undo record, so copying
            ' two plugs yields two undo entries.
            For Each CavityStruct In OrificeVM
                If SourceCavID = CavityStruct.Free1 Then
                    'These are added for copying orifice plug
                    ChildCavitiesStruct = New VESTCavityStructure980.CCavityStructs
                    FootPrintSketchPoint = Nothing
                    ParentSketchPoint = Nothing
                    CavitySketch = Nothing
                    FootPrintSketch = Nothing

                    ' pt receives the parent cavity centre in model coordinates and CrtFace the
                    ' parent cavity face. Both place the new plug, and pt is reused further down
                    ' after being moved into footprint sketch space.
                    ParentCavityData.CavityCenterModelCord(pt)
                    ParentCavityData.GetCavityFace2(CrtFace)
                    Dim oFeat As Feature
                    ' The plug keeps its structure's ComponentID. The real feature is later found
                    ' by the name CavID & "-" & PortApplicationName, so this ID must match the one
                    ' used at creation.
                    CavID = CavityStruct.ComponentID
                    ' Every path below closes this recording: the virtual branch with
                    ' FinishRecordingUndoObject2, each creation failure before its Return, and the
                    ' normal end of the real branch.
                    partDoc.Extension.StartRecordingUndoObject()
                    ' A virtual parent gets a VirtualFootprint plug instead of a modelled cavity.
                    ' The attribute stores the parent feature ID on the plug, and
                    ' UpdateChildInfoInParent stores the plug ID on the parent, so the link is
                    ' kept from both sides.
                    If ParentCavityData.IsVirtual Then
                        Dim oVRPlug As New VirtualFootprint(swApp, partDoc, LengthUnit, CavityStruct, Nothing)
                        oVRPlug.ComponetID = CavID
                        oVRPlug.InsertCavity(CrtFace, pt)
                        Dim oCreatedPlug As Feature = oVRPlug.GetFeature
                        CommonFunctions.SetVirtualCavAttribute(swApp, partDoc, oCreatedPlug, VESTVirtualFeature.CVRPConst.sVirtualParentFeatureID, ParentCavityData.swFeature.GetID)
                        oVRPlug.UpdateChildInfoInParent(ParentCavityData.swFeature.GetID, oCreatedPlug.GetID)
                        ' Engravings are read against a CavityData built from the new plug and
                        ' inserted on the parent face, and only when PrepareCavityForRead
                        ' succeeds.
                        If EngravingColl.Count > 0 Then
                            Dim CVirtualParentData As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oCreatedPlug, partDoc, LengthUnit)
                            If CVirtualParentData.PrepareCavityForRead Then
                                InsertEngraving(EngravingColl, CrtFace, CVirtualParentData)
                            End If
                            CVirtualParentData = Nothing
                        End If
                        partDoc.Extension.FinishRecordingUndoObject2(.resManager.GetString("InsertOrificePlug"), True) 'CAPS 10449550
                        partDoc.ClearUndoList() 'to not to show the virtual cav components in the undo dropdown CAPS 10449550
                        oVRPlug = Nothing
                
                    Else
                        ' The real branch batches creation: wait cursor, display-when-added,
                        ' feature tree and graphics updates are turned off. Each failure exit and
                        ' the step at 160 turn them back on in the same set.
                        oModelView.SuppressWaitCursorDuringRedraw = False
                        partDoc.SetAddToDB(True)
                        partDoc.SetDisplayWhenAdded(False)
                        partDoc.FeatureManager.EnableFeatureTree = False
                        partDoc.FeatureManager.EnableFeatureTreeWindow = False
                        oModelView.EnableGraphicsUpdate = False

                        ' CreateAxisPlanes runs before any creation call below; it is called
                        ' whether or not a cavity is actually created.
                        CreateAxisPlanes()
                        ' A plug is created only when the parent allows the angle type. For
                        ' CavityVersion above "5.0", footprint plugs and hole plugs use different
                        ' builders. From above "2.0" up to "5.0", every plug uses
                        ' CreateCavityFromStructureData whatever its IsFootPrint value.
                        If ParentCavityData.IsAngleTypePossible Then
                            If EnumAndConst.CavityVersion > "5.0" Then
                                If CavityStruct.IsFootPrint Then
                                    Dim sCavName, sKeyName As String
                                    ' The creation name carries an "Att" prefix. For example,
                                    ' CavID "12" and port "P1" give "Att12-P1", while the lookup
                                    ' at 178 searches for "12-P1".
                                    sCavName = "Att" & CavID & "-" & CavityStruct.PortApplicationName
                                    bRet = False
                                    SketchRel = Nothing
                                    sKeyName = ""
                                    ' On failure the display state is restored and the undo record
                                    ' closed before returning. Any later matching plugs in
                                    ' OrificeVM are then not copied.
                                    If Not CreateCavityFromStructureData(CrtFace, pt, CavityStruct, CavID, sCavName,
                                     ChildCavitiesStruct, bRet, SketchRel, sKeyName, False) Then
                                        partDoc.FeatureManager.EnableFeatureTree = True
                                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                        oModelView.EnableGraphicsUpdate = True
                                        partDoc.SetDisplayWhenAdded(True)
                                        partDoc.SetAddToDB(False)
                                        oModelView.SuppressWaitCursorDuringRedraw = True
                                        partDoc.Extension.FinishRecordingUndoObject(.resManager.GetString("InsertOrificePlug"))
                                        CavityStruct = Nothing
                                        ChildCavitiesStruct = Nothing
                                        Return
                                    End If

                                Else
                                    ''HOLE CAV -VERSION 5.1 
                                    IsOffsetHole = True


                                    Dim sCavName, sKeyName As String
                                    sCavName = "Att" & CavID & "-" & CavityStruct.PortApplicationName
                                    ' hole function
                                    bRet = False
                                    SketchRel = Nothing
                                    sKeyName = ""
                                    If Not CreateCavityFromStructureDataHole(CrtFace, pt, CavityStruct, CavID, sCavName,
                                     ChildCavitiesStruct, bRet, SketchRel, sKeyName, False, False) Then
                                        partDoc.FeatureManager.EnableFeatureTree = True
                                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                        oModelView.EnableGraphicsUpdate = True
                                        partDoc.SetDisplayWhenAdded(True)
                                        partDoc.SetAddToDB(False)
                                        oModelView.SuppressWaitCursorDuringRedraw = True
                                        partDoc.Extension.FinishRecordingUndoObject(.resManager.GetString("InsertOrificePlug"))
                                        CavityStruct = Nothing
                                        ChildCavitiesStruct = Nothing
                                        Return
                                    End If
                                End If
                            Else
                                If EnumAndConst.CavityVersion > "2.0" Then
                                    Dim sCavName, sKeyName As String
                                    sCavName = "Att" & CavID & "-" & CavityStruct.PortApplicationName
                                    bRet = False
                                    SketchRel = Nothing
                                    sKeyName = ""
                                    If Not CreateCavityFromStructureData(CrtFace, pt, CavityStruct, CavID, sCavName,
                                     ChildCavitiesStruct, bRet, SketchRel, sKeyName, False) Then
                                        partDoc.FeatureManager.EnableFeatureTree = True
                                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                        oModelView.EnableGraphicsUpdate = True
                                        partDoc.SetDisplayWhenAdded(True)
                                        partDoc.SetAddToDB(False)
                                        oModelView.SuppressWaitCursorDuringRedraw = True
                                        partDoc.Extension.FinishRecordingUndoObject(.resManager.GetString("InsertOrificePlug"))
                                        CavityStruct = Nothing
                                        ChildCavitiesStruct = Nothing
                                        Return
                                    End If
                                End If
                            End If
                        End If

                        ' Updates are briefly turned back on so the created cavity is committed
                        ' and shown, then switched off again at 171 for the sketch relation edits.
                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        ' The swInputDimValOnCreate preference is saved in isLiveSectionTurnedOn
                        ' and forced off so the sketch edits below run without that preference.
                        ' Its saved value is put back at 239.
                        Dim isLiveSectionTurnedOn As Boolean
                        isLiveSectionTurnedOn = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
                        swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)

                        'Start Copying the orifice plug
                        oModelView.SuppressWaitCursorDuringRedraw = False
                        partDoc.SetAddToDB(True)
                        partDoc.SetDisplayWhenAdded(False)
                        partDoc.FeatureManager.EnableFeatureTree = False
                        partDoc.FeatureManager.EnableFeatureTreeWindow = False
                        oModelView.EnableGraphicsUpdate = False

                        ' If no feature carries the expected name, the relation and engraving
                        ' steps are skipped and only the state restore and undo close run.
                        oFeat = partDoc.FeatureByName(CavID & "-" & CavityStruct.PortApplicationName)
                        If Not oFeat Is Nothing Then

                            ' The CavityData of the new plug supplies its selection sketch. The
                            ' PrepareCavityForRead result does not gate the steps that follow.
                            Dim CVirtualParentData As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oFeat, partDoc, LengthUnit)
                            If CVirtualParentData.PrepareCavityForRead Then
                            End If
                            ' Free1 on the plug data is set to the parent's CavityID, the same
                            ' field used at 49 to match plugs to their source.
                            CVirtualParentData.Free1 = ParentCavityData.CavityID
                            ' A parent that belongs to a footprint but is not the footprint itself
                            ' is located through the footprint's selection sketch. In that case
                            ' the plug point must coincide with the footprint point lying at the
                            ' parent centre, not with the parent's own sketch.
                            If ParentCavityData.IsFootPrint And ParentCavityData.CavityID <> ParentCavityData.FootPrintID Then
                                ParentCavityData.GetFootPrintSelectionSketch(FootPrintSketch)
                                ' pt is moved from model space into the footprint sketch space so
                                ' its coordinates can be compared directly with the sketch points'
                                ' X, Y and Z.
                                MathUsk = FootPrintSketch.ModelToSketchTransform
                                pt = pt.MultiplyTransform(MathUsk)
                                SketchRel = FootPrintSketch.GetSketchPoints
                                ' Setting nSkCount past UBound ends the loop on the first matching
                                ' point. For example, with three points and a match at index 1,
                                ' nSkCount becomes 3, Next makes it 4, and the loop exits holding
                                ' point 1. With no match, FootPrintSketchPoint is left at the last
                                ' point.
                                For nSkCount = 0 To UBound(SketchRel)
                                    FootPrintSketchPoint = SketchRel(nSkCount)
                                    If IsTendsToZero(pt.ArrayData(0) - FootPrintSketchPoint.X) And IsTendsToZero(pt.ArrayData(1) - FootPrintSketchPoint.Y) And IsTendsToZero(pt.ArrayData(2) - FootPrintSketchPoint.Z) Then
                                        nSkCount = UBound(SketchRel) + 1
                                    End If
                                Next
                                MathUsk = Nothing

                                ' The plug's first selection sketch point is the one made
                                ' coincident with the footprint point found above.
                                CVirtualParentData.GetCavitySelectionSketch(CavitySketch)
                                SketchRel = CavitySketch.GetSketchPoints
                                ParentSketchPoint = SketchRel(0)

                                ' The plug sketch is opened for editing. The first Select4 clears
                                ' the selection and the second appends to it, so both points are
                                ' selected when the coincident constraint is added.
                                ' InsertSketch2(True) then leaves the sketch with a rebuild.
                                otempFeat = CavitySketch
                                otempFeat.Select2(False, 0)
                                partDoc.EditSketch()
                                swSelData = swSelMgr.CreateSelectData
                                Call ParentSketchPoint.Select4(False, swSelData)
                                Call FootPrintSketchPoint.Select4(True, swSelData)
                                partDoc.SketchAddConstraints("sgCOINCIDENT")
                                partDoc.InsertSketch2(True)
                            Else
                                ' A parent without a separate footprint ties the plug to the first
                                ' point of the parent's own cavity selection sketch.
                                ParentCavityData.GetCavitySelectionSketch(FootPrintSketch)
                                SketchRel = FootPrintSketch.GetSketchPoints
                                FootPrintSketchPoint = SketchRel(0)

                                CVirtualParentData.GetCavitySelectionSketch(CavitySketch)
                                SketchRel = CavitySketch.GetSketchPoints
                                ParentSketchPoint = SketchRel(0)

                                otempFeat = CavitySketch
                                otempFeat.Select2(False, 0)
                                partDoc.EditSketch()
                                swSelData = swSelMgr.CreateSelectData
                                Call ParentSketchPoint.Select4(False, swSelData)
                                Call FootPrintSketchPoint.Select4(True, swSelData)
                                partDoc.SketchAddConstraints("sgCOINCIDENT")
                                partDoc.InsertSketch2(True)
                            End If
                            ' Engravings are placed on the parent face CrtFace, using the new
                            ' plug's data as their parent.
                            If EngravingColl.Count > 0 Then
                                InsertEngraving(EngravingColl, CrtFace, CVirtualParentData)
                            End If
                        End If
                        'End copying the orifice plug
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, isLiveSectionTurnedOn)

                        ParentSketchPoint = Nothing
                        FootPrintSketchPoint = Nothing
                        CavitySketch = Nothing
                        FootPrintSketch = Nothing
                        swSelData = Nothing

                        ' This closes the undo record for the real branch with the same caption as
                        ' the failure exits.
                        partDoc.Extension.FinishRecordingUndoObject(.resManager.GetString("InsertOrificePlug"))
                    End If

                End If

            Next

        End With
    End Sub

#End Region

#Region "Rollback Relations Sub"
    'Underwent changed on 02/06/2009. Made compatible with V2.5 
    ''' <summary>
    ''' Summary. Rollback plug handles two unique scenarios. First is collapsing/expanding plug. Second is rollback plug.
    ''' Rollback plug handles two unique scenarios. First is collapsing/expanding plug. Second is rollback plug.
    ''' </summary>
    ''' <param name="ParentCavityStruct">Parent cavity data structure.</param>
    ''' <param name="ChildCavitiesStruct">Child cavity data structure object.</param>
    ''' <param name="IsDrawCricleOnly">User need.</param>
    ''' <param name="LengthUnit">User's unit preference.</param>
    ''' <remarks>This method is heavily modified due to change and redesign of footprint in version 2.0. The foot print changed
    ''' changed from real block to the simplistic rectangles with arcs and the cavities are positioned w.r.t the skeches inside 
    ''' the footprint.
    ''' </remarks>
    Private Sub SuppressCavityAndDrawCircle(ByVal ParentCavityStruct As VESTCavityStructure980.CCavityStructure, ByVal ChildCavitiesStruct As VESTCavityStructure980.CCavityStructs, ByVal IsDrawCricleOnly As Boolean, ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)

        ' Nothing is done unless the parent is a footprint. Within a footprint, the parent and
        ' every child are handled one by one with the same test.
        If ParentCavityStruct.IsFootPrint Then
            If ParentCavityStruct.NumberofPorts > 0 Then
                ' A cavity counts as unconnected when it has ports but its first port net name is
                ' blank after trimming, so a name of only spaces also qualifies. A blank CavityID
                ' skips the cavity.
                If ParentCavityStruct.Port1NetName.Trim = "" Then
                    If ParentCavityStruct.CavityID.Trim <> "" Then
                        ' IsDrawCricleOnly chooses between only drawing the suppressed-cavity
                        ' circle, which needs LengthUnit, and suppressing the cavity as well as
                        ' drawing it.
                        If IsDrawCricleOnly Then
                            DrawSuppressedCircle(swApp, partDoc, ParentCavityStruct.CavityID, LengthUnit)
                        Else
                            SupressCavityAndDrawSuppressedCircle(swApp, partDoc, ParentCavityStruct.CavityID)
                        End If
                    End If

                End If
            End If

            ' The children are visited with 1-based indices up to the count taken once before the
            ' loop. They are visited even when the parent itself failed the port tests.
            Dim ncount As Integer
            Dim ChildCavitiesColneCount As Integer
            ChildCavitiesColneCount = ChildCavitiesStruct.Count
            For ncount = 1 To ChildCavitiesColneCount

                If ChildCavitiesStruct.Item(ncount).NumberofPorts > 0 Then
                    If ChildCavitiesStruct.Item(ncount).Port1NetName.Trim = "" Then
                        If ChildCavitiesStruct.Item(ncount).CavityID.Trim <> "" Then
                            If IsDrawCricleOnly Then
                                DrawSuppressedCircle(swApp, partDoc, ChildCavitiesStruct.Item(ncount).CavityID, LengthUnit)
                            Else
                                SupressCavityAndDrawSuppressedCircle(swApp, partDoc, ChildCavitiesStruct.Item(ncount).CavityID)
                            End If
                        End If
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Summary. The following method suppresses the cavities with out drawing the suppressed circle.
    ''' The following method suppresses the cavities with out drawing the suppressed circle.
    ''' </summary>
    ''' <param name="ParentCavityStruct">Parent cavity data structure.</param>
    ''' <param name="ChildCavitiesStruct">Child cavity data structure object.</param>
    ''' <remarks>Instead of creating the cavity a cash block is inserted. Hence it is suppressed.</remarks>
    Private Sub SuppressCavityAndDrawCircleVirtual(ByVal ParentCavityStruct As VESTCavityStructure980.CCavityStructure, ByVal ChildCavitiesStruct As VESTCavityStructure980.CCavityStructs, ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)

        ' The virtual variant uses the Free8 flag in place of the port test. A cavity is
        ' suppressed when Free8 converts to False; LengthUnit is not used here.
        If ParentCavityStruct.IsFootPrint Then
            ' Free8 must hold text CBool accepts, such as "True", "False" or a number. For
            ' example, "0" converts to False, so that cavity is suppressed.
            If Not CBool(ParentCavityStruct.Free8.Trim) Then
                If ParentCavityStruct.CavityID.Trim <> "" Then
                    SupressCavityAndDrawSuppressedCircle(swApp, partDoc, ParentCavityStruct.CavityID)
                End If
            End If

            Dim nCount As Integer
            Dim ChildrenColneCount As Integer
            ChildrenColneCount = ChildCavitiesStruct.Count
            ' Children are processed in collection order from index 1, each with the same Free8
            ' and CavityID tests as the parent.
            For nCount = 1 To ChildrenColneCount
                If Not CBool(ChildCavitiesStruct.Item(nCount).Free8.Trim) Then
                    If ChildCavitiesStruct.Item(nCount).CavityID.Trim <> "" Then
                        SupressCavityAndDrawSuppressedCircle(swApp, partDoc, ChildCavitiesStruct.Item(nCount).CavityID)
                    End If
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Summary. The duty of the following method is to return the face intersecting a point.
    ''' The duty of the following method is to return the face intersecting a point.
    ''' </summary>
    ''' <param name="vFaceArr">Face array.</param>
    ''' <param name="oPt">Point object.</param>
    ''' <param name="oSelFace">Selected face</param>
    ''' <returns>Success or failure.</returns>
    ''' <remarks>The point will be on the block footprint.</remarks>
    Private Function GetFaceForPointOnBlock(ByRef vFaceArr As Object, ByRef oPt As MathPoint, ByRef oSelFace As Face2) As Boolean
        ' The result is found by projecting oPt onto each face in turn. A face is taken when its
        ' closest point equals oPt in all three coordinates within IsTendsToZero tolerance, that
        ' is, when the point lies on the face.
        Dim oFace As Face2
        Dim vPoint As Object
        Dim i As Short
        Dim bFound As Boolean
        Dim oUtility As New VESTReadCavityData980.Extensions.classes.Utility
        i = 0

        ' bFound is inverted: True means no face has matched yet. The loop stops at the first
        ' match, so a point on a shared edge returns the earlier face in vFaceArr.
        bFound = True

        ' Any exception, for instance from a non-array vFaceArr or a failing face call, ends the
        ' search silently. The result then reflects only what was found before the exception.
        Try
            Do While bFound And i <= UBound(vFaceArr)
                oFace = vFaceArr(i)
                vPoint = oFace.GetClosestPointOn(oPt.ArrayData(0), oPt.ArrayData(1), oPt.ArrayData(2))
                If oUtility.IsTendsToZero(vPoint(0) - oPt.ArrayData(0)) And oUtility.IsTendsToZero(vPoint(1) - oPt.Arraydata(1)) And oUtility.IsTendsToZero(vPoint(2) - oPt.ArrayData(2)) Then
                    oSelFace = oFace
                    bFound = False
                End If
                i = i + 1
            Loop

        Catch ex As Exception

        End Try

        oFace = Nothing
        oUtility = Nothing

        ' True is returned only when oSelFace was assigned; otherwise oSelFace keeps whatever the
        ' caller passed in.
        If bFound Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Summary. Gets faces from an existing body
    ''' </summary>
    ''' <param name="oPartDoc">Part Document.</param>
    ''' <returns>Face array.</returns>
    ''' <remarks></remarks>
    Public Function GetFacesFromExistingBody(ByRef oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2)
        Dim FaceArr()
        Dim vBodyArr
        Dim oBody As Body2
        Dim oFace As Face2
        Dim nCount As Short
        Dim i As Short
        'The following conditions were changed
        'For Block footprint V1.0 the body was extrusion. For V2.0 the footprint became a feature sketch and datum plane.
        'So for V1 the template check contains only Extrusion. For V2 contains Either Extrusion or Cut.
        vBodyArr = oPartDoc.GetBodies2(swBodyType_e.swSolidBody, False)
        If Not IsNothing(vBodyArr) Then
            oBody = vBodyArr(0)
            ' Exit For leaves oBody on the matching body. If none matches, oBody ends as the last
            ' body in the array, and its faces are still collected.
            For i = LBound(vBodyArr) To UBound(vBodyArr)
                oBody = vBodyArr(i)
                If oBody.GetFeatures(0).GetTypeName.ToString.ToUpperInvariant = UCaseN("Extrusion") Then
                    Exit For
                End If
            Next
            If Not oBody Is Nothing Then
                oFace = oBody.GetFirstFace
                nCount = 0
                ' Faces are gathered in the body's face order, keeping only those made by an
                ' extrusion, a cut or a chamfer. ReDim Preserve grows the array by one for each
                ' kept face.
                Do While Not oFace Is Nothing
                    If UCaseN(oFace.GetFeature.GetTypeName) = UCaseN("Extrusion") Or UCaseN(oFace.GetFeature.GetTypeName) = UCaseN("Cut") Or UCaseN(oFace.GetFeature.GetTypeName) = UCaseN("Chamfer") Then
                        ReDim Preserve FaceArr(nCount)
                        FaceArr(nCount) = oFace
                        nCount = nCount + 1
                    End If
                    oFace = oFace.GetNextFace
                Loop
            End If
            oBody = Nothing
        End If
        oBody = Nothing
        oFace = Nothing

        ' The array stays Nothing when there are no solid bodies or no face qualifies, so callers
        ' must check it before calling UBound.
        GetFacesFromExistingBody = FaceArr
    End Function

    ''' <summary>
    ''' A block face is picked by its outward normal. A is +Y, B is +Z, C is −Y, D is −X, E is +X
    ''' and F is −Z. FaceName is trimmed and upper-cased first, so " a " selects the +Y face.
    ''' </summary>
    Public Function getBlockFaceByName(ByVal faces As Object, ByVal FaceName As String) As SolidWorks.Interop.sldworks.Face2

        Dim i As Integer
        Dim oFace As Face2
        Dim vPoint As Object
        Dim oUtility As New VESTReadCavityData980.Extensions.classes.Utility
        getBlockFaceByName = Nothing

        With Me
            For i = LBound(faces) To UBound(faces)
                oFace = faces(i)
                If Not oFace Is Nothing Then
                    vPoint = oFace.Normal
                    Select Case FaceName.Trim.ToUpperInvariant
                        Case "A"
                            ' Only the named component is compared, within swActFix. A normal of
                            ' (0, 0.99999, 0) matches "A" when 0.00001 is below swActFix, and for
                            ' unit normals this also forces the other components near zero.
                            If System.Math.Abs(vPoint(1) - 1) < swActFix Then
                                getBlockFaceByName = oFace
                                Exit Function
                            End If
                        Case "B"
                            If System.Math.Abs(vPoint(2) - 1) < swActFix Then
                                getBlockFaceByName = oFace
                                Exit Function
                            End If
                        Case "C"
                            If System.Math.Abs(vPoint(1) - -1) < swActFix Then
                                getBlockFaceByName = oFace
                                Exit Function
                            End If
                        Case "D"
                            If System.Math.Abs(vPoint(0) - -1) < swActFix Then
                                getBlockFaceByName = oFace
                                Exit Function
                            End If
                        Case "E"
                            If System.Math.Abs(vPoint(0) - 1) < swActFix Then
                                getBlockFaceByName = oFace
                                Exit Function
                            End If
                        Case "F"
                            If System.Math.Abs(vPoint(2) - -1) < swActFix Then
                                getBlockFaceByName = oFace
                                Exit Function
                            End If

                    End Select

                End If
            Next
            ' This is reached when no face in the array has the requested normal, or when FaceName
            ' is not one of A to F. Empty entries in the array are skipped rather than tested.
            Return Nothing
        End With

    End Function
#End Region

End Class
