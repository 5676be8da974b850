' Inserts an orifice plug cavity into the open part at a picked face and point, driven by a form,
' a cavity definition and the class-level holding structure tmpStructureToStoreAddedOP. With the
' merge option unchecked, it builds a standalone cavity, either virtual through VirtualFootprint
' or real through CreateCavityFromStructureData or its Hole variant, and ties the new profile
' sketch point to the selected cavity's point. With the option checked, it folds the plug data
' into the selected cavity's structure and footprint port list, then creates or modifies, rotates
' and colors the feature. Each creating section runs inside an undo record with the feature tree,
' graphics and display-when-added switched off, and restores them before leaving.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VESTCavityStructure980
Imports VESTCavityStructure980.CCavityStructure
Imports Microsoft.VisualBasic.CallType
Imports VESTCavityStructure980.CCavityStructs
Imports VESTReadCavityData980.Extensions.classes
Imports VESTManifold980
Imports VESTColorCavity980
Partial Public Class CavityByRevolution

    ''' <summary>
    ''' oface must be non-null, or nothing happens. oPoint is the insert point; because it is ByRef,
    ''' the transform applied to it in the footprint-child branch is visible to the caller. A
    ''' dAngleBeta above zero sends a non-footprint cavity down the angled creation route. oFPColl
    ''' and parentCavityStructure are read only in merge mode for footprint cavities, so there they
    ''' must be supplied. CavityXDim and CavityYDim are stored as strings only in the footprint
    ''' merge branches.
    ''' </summary>
    Private Sub CreateOrificePlugOnCavity(ByRef oOrificePlugFormObj As FInsertOrificePlugOnCavity, ByRef orificePlugCavity As Cavity, ByRef oface As Face2, ByRef oPoint As MathPoint, _
                                         Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, Optional ByRef oFPColl As CCavityStructs = Nothing, _
                                                     Optional ByRef parentCavityStructure As CCavityStructure = Nothing, Optional ByRef CavityXDim As Double = 0, Optional ByRef CavityYDim As Double = 0)
        ' bUndoOpen records that an undo object has been started, so the Catch block knows it must
        ' close the record and restore the display switches.
        Dim bUndoOpen As Boolean = False
        ' bPrefChanged and bPrefVal let the Catch block put user preference toggle 196 back to the
        ' value it had before this method turned it off.
        Dim bPrefChanged As Boolean = False
        Dim bPrefVal As Boolean
        Try
            ' The trimmed ID lands in the class-level strComponentFootprintID in both branches. It
            ' later forms feature names as "<ID>-<PortApplicationName>" and attribute names as
            ' "Att<ID>-<PortApplicationName>".
            If oOrificePlugFormObj.optMergeCavities.CheckState = CheckState.Unchecked Then
                strComponentFootprintID = Trim$(oOrificePlugFormObj.txtComponentID.Text)
            Else
                strComponentFootprintID = Trim$(oOrificePlugFormObj.txtComponentID.Text)
            End If
            ''Freeflow cavity or CV cavity has to be created by override point means insert point. Insert point needs to be captured from screen
            If oface Is Nothing Then Exit Sub
            ' oOrificePlugCavStr is the structure the new cavity is built from. oFPstructs gathers
            ' the footprint port structures that the creation routines receive alongside it.
            Dim oOrificePlugCavStr As New CCavityStructure
            Dim oFPstructs As New CCavityStructs
            Dim sketchPointOnFace As SketchPoint = Nothing
            Dim FeatureSketchPt As SketchPoint
            Dim profileSketch As Sketch = Nothing
            Dim footprintSketch As Sketch = Nothing
            Dim footprintSketchRefPts As Object
            Dim mathTrans As MathTransform
            Dim i As Short
            Dim oFeat As Feature

            ' Standalone path: the plug becomes its own cavity rather than being merged into the
            ' selected one.
            If oOrificePlugFormObj.optMergeCavities.Checked = False Then
                ' The definition is copied first, so the angles set just after override whatever
                ' the copy brought in.
                CopyDataInStructure(orificePlugCavity, oOrificePlugCavStr, , True)
                oOrificePlugCavStr.AngleAlpha = dAngleAlpha
                oOrificePlugCavStr.AngleBeta = dAngleBeta
                ' Net names are carried over by type: a Port cavity takes its single net, a CV
                ' cavity takes every port from 1 to NumberofPorts, and any other type keeps only
                ' what the copy produced.
                If UCaseN(oOrificePlugCavStr.CavityType) = UCaseN("Port") Then
                    oOrificePlugCavStr.Port1NetName = orificePlugCavity.Port1NetName
                ElseIf UCaseN(oOrificePlugCavStr.CavityType) = UCaseN("CV") Then
                    For portNo As Integer = 1 To oOrificePlugCavStr.NumberofPorts
                        oOrificePlugCavStr.SetPortNetName(portNo, orificePlugCavity.GetPortNetName(portNo))
                    Next
                End If
                ' Depth is rounded to nDecimalDepth places from the depth, diameter and angle of
                ' the structure's drill circle, then stored back as a string.
                oOrificePlugCavStr.SetDrillDepth(CStr(layoutVariables.GetDrillDepthAccToPrecision(oOrificePlugCavStr.GetDrillDepth, oOrificePlugCavStr.GetDrillDia, oOrificePlugCavStr.GetCircleAngle(layoutVariables.GetDrillIndexFromStructure(oOrificePlugCavStr)), nDecimalDepth)))
                ' Every later exit from this branch must finish this undo record. The failure
                ' branches and the Catch block do so.
                partDoc.Extension.StartRecordingUndoObject()
                bUndoOpen = True
                ' For a virtual parent, Free1 keeps the parent cavity ID, linking the plug to the
                ' cavity it was placed on.
                If selectedCavityData.IsVirtual = True Then
                    oOrificePlugCavStr.Free1 = selectedCavityData.CavityID
                    oOrificePlugCavStr.ComponentID = strComponentFootprintID
                    'creating virtual orifice plug
                    Dim vfootprint As New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, LengthUnit, oOrificePlugCavStr, Nothing)
                    vfootprint.ComponetID = strComponentFootprintID
                    ' The virtual feature is created, tagged with the parent's feature ID in the
                    ' VirtualParentFeatureID attribute, and then registered as a child in the
                    ' parent's data.
                    vfootprint.InsertCavity(oface, oPoint)
                    Dim oNewFeature As Feature = vfootprint.GetFeature
                    SetVirtualCavAttribute(swApp, partDoc, oNewFeature, "VirtualParentFeatureID", selectedCavityData.swFeature.GetID)
                    vfootprint.UpdateChildInfoInParent(selectedCavityData.swFeature.GetID, oNewFeature.GetID)
                    ' After the record is finished, the undo list is cleared, so the insertion
                    ' does not remain as an undoable step.
                    partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("InsertOrificePlug"), True)
                    partDoc.ClearUndoList()
                    vfootprint = Nothing
                Else
                    ' Entities are added straight to the database with display, feature tree and
                    ' graphics updates off. Each early exit below restores these five settings in
                    ' reverse before returning.
                    oModelView.SuppressWaitCursorDuringRedraw = False
                    'SolidWorks 2009 FR Error in editing rebuilded sketched plane during topLevel assembly
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    oModelView.EnableGraphicsUpdate = False
                    CreateAxisPlanes()

                    Dim bIsAttempted As Boolean
                    bIsAttempted = False

                    ' bIsAttempted marks an angled plug. A beta of zero or less counts as
                    ' straight.
                    If oOrificePlugCavStr.AngleBeta > 0 Then
                        bIsAttempted = True
                    End If

                    ' CavityVersion is compared as a string. For example, "6.0" takes this branch,
                    ' "3.0" takes the ElseIf, and "2.0" or lower creates nothing here and goes
                    ' straight to the lookup below.
                    If CavityVersion > "5.0" Then
                        If bIsAttempted = True And oOrificePlugCavStr.IsFootPrint = False Then
                            ' Only an angled, non-footprint plug uses the structure-data route;
                            ' every other case uses the Hole route. With ID "P1" and port "CV",
                            ' the attribute name passed is "AttP1-CV".
                            If CreateCavityFromStructureData(oface, oPoint, oOrificePlugCavStr, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oOrificePlugCavStr.PortApplicationName, oFPstructs) = False Then
                                ' On failure the display state is restored and the undo record
                                ' closed. Preference 196 has not been touched yet, so it needs no
                                ' reset.
                                partDoc.FeatureManager.EnableFeatureTree = True
                                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                oModelView.EnableGraphicsUpdate = True
                                partDoc.SetDisplayWhenAdded(True)
                                partDoc.SetAddToDB(False)
                                oModelView.SuppressWaitCursorDuringRedraw = True
                                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                                oOrificePlugCavStr = Nothing
                                oFPstructs = Nothing
                                Exit Sub
                            End If
                        Else
                            If CreateCavityFromStructureDataHole(oface, oPoint, oOrificePlugCavStr, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oOrificePlugCavStr.PortApplicationName, oFPstructs) = False Then
                                partDoc.FeatureManager.EnableFeatureTree = True
                                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                oModelView.EnableGraphicsUpdate = True
                                partDoc.SetDisplayWhenAdded(True)
                                partDoc.SetAddToDB(False)
                                oModelView.SuppressWaitCursorDuringRedraw = True
                                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                                oOrificePlugCavStr = Nothing
                                oFPstructs = Nothing
                                Exit Sub
                            End If
                        End If
                    ElseIf CavityVersion > "2.0" Then
                        If CreateCavityFromStructureData(oface, oPoint, oOrificePlugCavStr, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oOrificePlugCavStr.PortApplicationName, oFPstructs) = False Then
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            oModelView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                            oOrificePlugCavStr = Nothing
                            oFPstructs = Nothing
                            Exit Sub
                        End If
                    End If

                    ' The display is restored briefly so that the preference can be read and
                    ' changed with normal settings in place.
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    Dim bPerVal As Boolean
                    ' The current toggle is saved, and bPrefChanged is set before the toggle is
                    ' switched off, so a failure in the sketch work below still restores it.
                    bPerVal = swApp.GetUserPreferenceToggle(196)
                    bPrefVal = bPerVal
                    bPrefChanged = True

                    swApp.SetUserPreferenceToggle(196, False)

                    ' The display is suppressed again for the sketch editing and constraint step.
                    oModelView.SuppressWaitCursorDuringRedraw = False
                    'SolidWorks 2009 FR Error in editing rebuilded sketched plane during topLevel assembly
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    oModelView.EnableGraphicsUpdate = False
                    ' The created cavity is found by its feature name. If it is missing, the
                    ' constraint step is skipped, but display, preference and rebuild are still
                    ' restored below.
                    oFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oOrificePlugCavStr.PortApplicationName)
                    If Not oFeat Is Nothing Then


                        ' oNewCavDat wraps the new feature so that its profile sketch can be
                        ' fetched and its Free1 set.
                        Dim oNewCavDat As New CavityData(swApp, oFeat, partDoc, LengthUnit)
                        If oNewCavDat.PrepareCavityForRead() Then
                        End If

                        oNewCavDat.Free1 = selectedCavityData.CavityID
                        ' A footprint port other than the footprint's own cavity must attach to
                        ' the matching point in the footprint selection sketch, not to that
                        ' sketch's first point.
                        If selectedCavityData.IsFootPrint = True And selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                            selectedCavityData.GetFootPrintSelectionSketch(footprintSketch)
                            ' oPoint is moved into the footprint sketch's coordinates, so that it
                            ' can be compared with sketch point X, Y and Z values.
                            mathTrans = footprintSketch.ModelToSketchTransform
                            oPoint = oPoint.MultiplyTransform(mathTrans)
                            footprintSketchRefPts = footprintSketch.GetSketchPoints
                            ' On a match, i is pushed past the upper bound to end the loop with
                            ' sketchPointOnFace on the matched point. With no match, the variable
                            ' ends on the last point of the array.
                            For i = 0 To UBound(footprintSketchRefPts)
                                sketchPointOnFace = footprintSketchRefPts(i)
                                If IsTendsToZero(oPoint.ArrayData(0) - sketchPointOnFace.X) = True And _
                                    IsTendsToZero(oPoint.ArrayData(1) - sketchPointOnFace.Y) = True And _
                                    IsTendsToZero(oPoint.ArrayData(2) - sketchPointOnFace.Z) = True Then
                                    i = UBound(footprintSketchRefPts) + 1
                                End If
                            Next
                            mathTrans = Nothing
                            ' The first point of the new cavity's profile sketch is the one made
                            ' coincident with the parent's point.
                            oNewCavDat.GetCavitySelectionSketch(profileSketch)
                            footprintSketchRefPts = profileSketch.GetSketchPoints
                            FeatureSketchPt = footprintSketchRefPts(0)
                            ' A sketch relation can only be added while the sketch is in edit
                            ' mode, which is why the profile sketch feature is selected and opened
                            ' here.
                            otempFeat = CType(profileSketch, Feature)
                            otempFeat.Select2(False, 0)
                            partDoc.EditSketch() 'Don't remove this Edit Sketch

                            ' The new point is selected, then the parent's point is appended to
                            ' the selection. The coincident relation makes the plug follow the
                            ' parent's location, and InsertSketch2(True) leaves the sketch with a
                            ' rebuild.
                            swSelData = swSelMgr.CreateSelectData()
                            FeatureSketchPt.Select4(False, swSelData)
                            sketchPointOnFace.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgCOINCIDENT")
                            partDoc.InsertSketch2(True)
                        Else
                            'Get the profile sketch
                            selectedCavityData.GetCavitySelectionSketch(footprintSketch)
                            footprintSketchRefPts = footprintSketch.GetSketchPoints
                            sketchPointOnFace = footprintSketchRefPts(0)

                            oNewCavDat.GetCavitySelectionSketch(profileSketch)
                            footprintSketchRefPts = profileSketch.GetSketchPoints
                            FeatureSketchPt = footprintSketchRefPts(0)
                            otempFeat = CType(profileSketch, Feature)
                            otempFeat.Select2(False, 0)
                            partDoc.EditSketch() 'Don't remove this Edit Sketch

                            swSelData = swSelMgr.CreateSelectData()
                            FeatureSketchPt.Select4(False, swSelData)
                            sketchPointOnFace.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgCOINCIDENT")
                            partDoc.InsertSketch2(True)
                        End If


                        ' Advanced-hole cavities get an explicit Update after the sketch changes,
                        ' so that their hole definition reflects the new position.
                        If oNewCavDat.IsAdvanceHoleCavity Then
                            oNewCavDat.Update(True)
                        End If
                    End If
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    ' The saved toggle value is restored, and the flag is cleared so that the
                    ' Catch block does not restore it a second time.
                    swApp.SetUserPreferenceToggle(196, bPerVal)
                    bPrefChanged = False
                    partDoc.EditRebuild3()
                    FeatureSketchPt = Nothing
                    sketchPointOnFace = Nothing
                    profileSketch = Nothing
                    footprintSketch = Nothing
                    swSelData = Nothing
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                End If
            Else
                ' Merge path: the plug data is written into the selected cavity's structure, or
                ' its footprint port list, instead of making a separate cavity.
                If selectedCavityData.IsFootPrint = True And selectedCavityData.IsAdvanceHoleCavity = False Then
                    Dim sPortname As String
                    sPortname = Nothing
                    ' The selected cavity is the footprint itself, so the ports in oFPColl are
                    ' copied unchanged, and the plug structure takes the footprint's rotation
                    ' angle as its envelope angle.
                    If selectedCavityData.CavityID = selectedCavityData.FootPrintID Then
                        'data added to original oFPstructs is updated to original footPrint Cavity collection/Structure
                        CopyDataInStructure(orificePlugCavity, oOrificePlugCavStr, False, False)
                        oOrificePlugCavStr.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                        oOrificePlugCavStr.AngleAlpha = dAngleAlpha
                        oOrificePlugCavStr.AngleBeta = dAngleBeta
                        oOrificePlugCavStr.FPEnvelopeAngle = CStr(selectedCavityData.GetFootprintRotationAngle)
                        For i = 1 To oFPColl.Count
                            oFPstructs.Add((oFPColl.Item(i)))
                        Next
                        oOrificePlugCavStr.FootPrintID = selectedCavityData.FootPrintID
                        ' oFPColl is ByRef, so clearing it here also clears the caller's
                        ' reference.
                        oFPColl = Nothing
                    Else
                        ' Selected cavity is a footprint port: the port structure whose
                        ' PortApplicationName matches the plug is replaced by the plug structure.
                        ' With ports A, B and C and a plug on B, oFPstructs becomes A, plug, C.
                        CopyDataInStructure(orificePlugCavity, oOrificePlugCavStr, False, False)
                        oOrificePlugCavStr.AngleAlpha = dAngleAlpha
                        oOrificePlugCavStr.AngleBeta = dAngleBeta
                        oOrificePlugCavStr.CavityXDim = CStr(CavityXDim)
                        oOrificePlugCavStr.CavityYDim = CStr(CavityYDim)
                        oOrificePlugCavStr.IsFootPrint = True

                        For i = 1 To oFPColl.Count
                            If oFPColl.Item(i).PortApplicationName = oOrificePlugCavStr.PortApplicationName Then
                                oOrificePlugCavStr.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData '(consider VID feature from which orificeplug is encountered by user)
                                oOrificePlugCavStr.FootPrintID = selectedCavityData.FootPrintID
                                oFPstructs.Add(oOrificePlugCavStr)
                            Else
                                oFPstructs.Add((oFPColl.Item(i)))
                            End If
                        Next
                        ' From here on oOrificePlugCavStr refers to parentCavityStructure, so the
                        ' ComponentID, Free6 and added-operation copies below go to the parent
                        ' structure, while the plug data travels in oFPstructs.
                        parentCavityStructure.FootPrintID = selectedCavityData.FootPrintID
                        oOrificePlugCavStr = parentCavityStructure
                        oFPColl = Nothing
                    End If


                ElseIf selectedCavityData.IsFootPrint = True And selectedCavityData.IsAdvanceHoleCavity = True Then
                    CopyDataInStructure(orificePlugCavity, oOrificePlugCavStr, False, False)
                    oOrificePlugCavStr.AngleAlpha = dAngleAlpha
                    oOrificePlugCavStr.AngleBeta = dAngleBeta
                    oOrificePlugCavStr.CavityXDim = CStr(CavityXDim)
                    oOrificePlugCavStr.CavityYDim = CStr(CavityYDim)
                    oOrificePlugCavStr.IsFootPrint = True

                    For i = 1 To oFPColl.Count
                        If oFPColl.Item(i).PortApplicationName = oOrificePlugCavStr.PortApplicationName Then
                            oOrificePlugCavStr.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData '(consider VID feature from which orificeplug is encountered by user)
                            oFPstructs.Add(oOrificePlugCavStr)
                        Else
                            oFPstructs.Add((oFPColl.Item(i)))
                        End If
                    Next
                    oFPstructs.Add(parentCavityStructure)

                Else 'This is for all other cavity types except footprint cavity
                    ' Any other cavity type is a single structure and needs no port list.
                    CopyDataInStructure(orificePlugCavity, oOrificePlugCavStr, False, False)
                    oOrificePlugCavStr.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                    oOrificePlugCavStr.AngleAlpha = dAngleAlpha
                    oOrificePlugCavStr.AngleBeta = dAngleBeta
                End If

                oOrificePlugCavStr.ComponentID = strComponentFootprintID
                oOrificePlugCavStr.Free6 = (orificePlugCavity.Free6)
                Dim circleDia As Double
                ' circleDia is evaluated before the holding structure is released at the end of
                ' the Try. It drives the footprint rotation after creation, and zero means no
                ' rotation.
                circleDia = evaluateCircleDia(tmpStructureToStoreAddedOP.FPEnvelopeAngle)
                Try
                    Dim Index As Integer
                    ' Slots 1 to 12 are copied unless their StepIndex is -1. Skipped slots keep
                    ' what CopyDataInStructure put there, and the count is copied as it stands.
                    oOrificePlugCavStr.NoOfAddedOperation = tmpStructureToStoreAddedOP.NoOfAddedOperation
                    For Index = 1 To 12
                        Dim addedOpData As AddedOperation = tmpStructureToStoreAddedOP.GetAddedOperation(Index)
                        If Not addedOpData.StepIndex = -1 Then
                            oOrificePlugCavStr.SetAddedOperation(Index, addedOpData)
                        End If
                    Next
                    ' Only advanced-hole footprints take the raw envelope angle string from the
                    ' holding structure. The standalone footprint case set it from the rotation
                    ' angle earlier.
                    If selectedCavityData.IsFootPrint = True And selectedCavityData.IsAdvanceHoleCavity = True Then
                        Dim FpEnvAngleData As String
                        FpEnvAngleData = tmpStructureToStoreAddedOP.FPEnvelopeAngle
                        oOrificePlugCavStr.FPEnvelopeAngle = FpEnvAngleData
                    End If
                    'Following was added for LS Cav 
                    Try
                        oOrificePlugCavStr.IsSunCavity = tmpStructureToStoreAddedOP.IsSunCavity
                        oOrificePlugCavStr.LSCircleNumber = tmpStructureToStoreAddedOP.LSCircleNumber
                        oOrificePlugCavStr.LSDepth = tmpStructureToStoreAddedOP.LSDepth
                        oOrificePlugCavStr.Free3 = tmpStructureToStoreAddedOP.Free3 'used in searchLSCavity of FL CV
                    Catch ex As Exception 'older cavity data can throw here
                    End Try
                    ' The shared holding structure is released. Any exception thrown in this Try
                    ' is swallowed, and insertion carries on with whatever was copied before it.
                    tmpStructureToStoreAddedOP = Nothing
                Catch ex As Exception

                End Try
                'While creating orifice Plug footPrint net name should available foot print port net if not exist free flow cavity net name is set
                If Not oOrificePlugCavStr Is Nothing And Not NetNameColl Is Nothing Then
                    'If footprintCavity then select foot print port net name and set it to FootPrint
                    If selectedCavityData.IsFootPrint = True And selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                        For i = 1 To oFPstructs.Count
                            If oFPstructs.Item(i).PortApplicationName = selectedCavityData.PortApplicationName Then
                                'if foot print available net count is zero then free flow net name must be used instead have to set it to footprint
                                If oFPstructs.Item(i).NumberofPorts = 0 Then
                                    oFPstructs.Item(i).SetPortNetName(1, NetNameColl.Item(1))
                                Else
                                    ' The last nets go to the last ports, walking backwards. With
                                    ' 4 ports and 2 nets, port 4 gets net 2 and port 3 gets net 1.
                                    ' With 2 ports and 3 nets, port 2 gets net 3, port 1 gets net
                                    ' 2, j = 0 is skipped, and net 1 is left unused.
                                    Dim netNumIndex As Integer
                                    netNumIndex = NetNameColl.Count
                                    For j As Integer = oFPstructs.Item(i).NumberofPorts To (oFPstructs.Item(i).NumberofPorts - NetNameColl.Count + 1) Step -1
                                        If j > 0 Then
                                            oFPstructs.Item(i).SetPortNetName(j, NetNameColl.Item(netNumIndex))
                                            netNumIndex = netNumIndex - 1
                                        End If
                                    Next
                                End If
                                Exit For
                            End If
                        Next
                    Else 'Not a footprintCavity then directly set port net name of free flow cavity to the common normal cavity
                        ' The same backward assignment is applied to the single structure when it
                        ' is not a footprint port.
                        If oOrificePlugCavStr.NumberofPorts = 0 Then
                            oOrificePlugCavStr.SetPortNetName(1, NetNameColl.Item(1))
                        Else
                            Dim netNumIndex As Integer
                            netNumIndex = NetNameColl.Count
                            For i = oOrificePlugCavStr.NumberofPorts To (oOrificePlugCavStr.NumberofPorts - NetNameColl.Count + 1) Step -1
                                If i > 0 Then
                                    oOrificePlugCavStr.SetPortNetName(i, NetNameColl.Item(netNumIndex))
                                    netNumIndex = netNumIndex - 1
                                End If
                            Next
                        End If
                    End If
                End If

                partDoc.Extension.StartRecordingUndoObject() 'this is added to have only feature (not value feature) while creating orifice plug
                bUndoOpen = True
                ' The display is suppressed for the whole creation step that follows. Every exit
                ' restores it before finishing the undo record.
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False

                'While creating VirtualOrificeplug, virtual part for each footprint port cavity needs to be created
                If selectedCavityData.IsVirtual = True Then
                    Dim portFeatures As CCavityStructure()
                    ' The 1-based oFPstructs is copied into the 0-based portFeatures array, each
                    ' entry stamped with the footprint ID and passed through
                    ' changePortInformation. For a non-footprint plug the array stays Nothing.
                    If Not oFPstructs Is Nothing And oOrificePlugCavStr.IsFootPrint = True Then
                        For portLoop As Integer = 1 To oFPstructs.Count
                            Dim portStruct As New CCavityStructure
                            portStruct = oFPstructs.Item(portLoop)
                            portStruct.FootPrintID = selectedCavityData.FootPrintID

                            ReDim Preserve portFeatures(portLoop - 1)
                            changePortInformation(portStruct)
                            portFeatures(portLoop - 1) = portStruct
                        Next
                    End If

                    oOrificePlugCavStr.ComponentID = strComponentFootprintID
                    oOrificePlugCavStr.FootPrintID = selectedCavityData.FootPrintID
                    ' Forcing the port name to "CV" gives a non-footprint plug the feature name
                    ' "<ID>-CV", which is the name looked up after creation.
                    If oOrificePlugCavStr.IsFootPrint = False Then
                        oOrificePlugCavStr.PortApplicationName = "CV"
                    End If
                    Dim vfootprint As New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, LengthUnit, oOrificePlugCavStr, portFeatures)
                    vfootprint.ComponetID = strComponentFootprintID
                    ' Unlike the standalone virtual insert, this call also passes the circle
                    ' diameter derived from the plug's envelope angle.
                    vfootprint.InsertCavity(oface, oPoint, evaluateCircleDia(oOrificePlugCavStr.FPEnvelopeAngle))

                    'Skip near side dimension for footprint port cavities:
                    'Suppressing new cavity ports if skipnearside of prev port is true
                    Try
                        ' Each port whose Free7 reads "FALSE" in any letter case, and whose
                        ' feature is present and unsuppressed, has its bodies suppressed through
                        ' its parent. The fifth argument is True only for the first structure, and
                        ' a failure on one port does not stop the rest.
                        For structIndex As Short = 1 To oFPstructs.Count
                            Try
                                If oFPstructs.Item(structIndex).Free7.ToUpperInvariant = "FALSE".ToUpperInvariant Then
                                    If partDoc.FeatureByName(strComponentFootprintID & "-" & oFPstructs.Item(structIndex).PortApplicationName).IsSuppressed = False Then
                                        layoutVariables.SupressUnSupressBodiesUsingParent(partDoc.FeatureByName(strComponentFootprintID & "-" & oFPstructs.Item(structIndex).PortApplicationName), partDoc, True, IIf(Not structIndex = 1, False, True), True)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try

                    Dim oNewFeature As Feature = vfootprint.GetFeature

                    ' The virtual feature is tagged with its parent's feature ID and registered as
                    ' a child, as in the standalone virtual case.
                    SetVirtualCavAttribute(swApp, partDoc, oNewFeature, "VirtualParentFeatureID", selectedCavityData.swFeature.GetID)
                    vfootprint.UpdateChildInfoInParent(selectedCavityData.swFeature.GetID, oNewFeature.GetID)
                    vfootprint = Nothing
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    ' The virtual path finishes here: the undo record is closed and the list
                    ' cleared, and the rotation and coloring below are never reached.
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                    partDoc.ClearUndoList()
                    oOrificePlugCavStr = Nothing
                    oFPstructs = Nothing
                    Exit Sub
                End If
                'added for orificePlug Hole
                If oOrificePlugCavStr.IsFootPrint = False Then
                    oOrificePlugCavStr.PortApplicationName = "CV"
                End If
                CreateAxisPlanes()
                Dim bIsAttempted As Boolean
                bIsAttempted = False

                If oOrificePlugCavStr.AngleBeta > 0 Then
                    bIsAttempted = True
                End If

                Dim bIsOffsetHole As Boolean
                bIsOffsetHole = False

                'Offset hole check is no more required
                IsOffsetHole = False
                ' Depth is rounded to nDecimalDepth places again, because the merged structure may
                ' carry different depth data than the definition did.
                oOrificePlugCavStr.SetDrillDepth(CStr(layoutVariables.GetDrillDepthAccToPrecision(oOrificePlugCavStr.GetDrillDepth, oOrificePlugCavStr.GetDrillDia, oOrificePlugCavStr.GetCircleAngle(CStr(layoutVariables.GetDrillIndexFromStructure(oOrificePlugCavStr))), nDecimalDepth)))

                If CavityVersion > "5.0" Then
                    If bIsAttempted = True And oOrificePlugCavStr.IsFootPrint = False Then
                        If CreateCavityFromStructureData(oface, oPoint, oOrificePlugCavStr, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oOrificePlugCavStr.PortApplicationName, oFPstructs) = False Then
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            oModelView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                            oOrificePlugCavStr = Nothing
                            oFPstructs = Nothing
                            Exit Sub
                        End If
                    Else
                        ' An existing advanced-hole cavity is modified in place: its near-side
                        ' elements are rebuilt from the plug structure, and no new feature is
                        ' created.
                        If selectedCavityData.IsAdvanceHoleCavity Then
                            Dim bMod As Boolean
                            bMod = False
                            Dim holeFeat As Feature
                            holeFeat = partDoc.FeatureByName(Trim(selectedCavityData.ComponentID & "-" & selectedCavityData.PortApplicationName))
                            Dim oAhData As AdvancedHoleFeatureData
                            ' AccessSelections must come before the definition is edited and
                            ' passed to ModifyDefinition.
                            oAhData = holeFeat.GetDefinition
                            oAhData.AccessSelections(partDoc, Nothing)
                            Dim bRet As Boolean
                            Dim oNSElements As AdvancedHoleElementData() = Nothing
                            ' EditCreateCavityWithParamHole fills oNSElements from the plug
                            ' structure. These become the hole's near-side elements.
                            EditCreateCavityWithParamHole(oOrificePlugCavStr, True, oNSElements)
                            oAhData.SetNearSideElements(oNSElements)
                            bRet = holeFeat.ModifyDefinition(oAhData, partDoc, Nothing)
                            If bRet = True Then
                                bMod = True
                            End If

                            ' For a footprint, every cavity in the part is checked, and its stored
                            ' structure is rewritten for the ones that belong to the selected
                            ' footprint and are not of type "BH".
                            If selectedCavityData.IsFootPrint Then
                                Dim oLVData As LayoutVariables = New LayoutVariables(swApp, partDoc)
                                Dim oFpCavDataColl As Collection
                                oFpCavDataColl = oLVData.GetAllCavityDataCollection(swApp, partDoc)
                                For Each oCavData As CavityData In oFpCavDataColl
                                    Dim iFpIndex As Integer
                                    Dim oFpCavStruct As CCavityStructure
                                    For iFpIndex = 1 To oFPstructs.Count
                                        oFpCavStruct = New CCavityStructure
                                        oFpCavStruct = oFPstructs.Item(iFpIndex)
                                        ' A cavity counts as matched when its CavityID equals a
                                        ' port structure's CavityID, ignoring case. The loop stops
                                        ' on the first match, and otherwise clears oFpCavStruct on
                                        ' each miss.
                                        If oCavData.CavityID.ToUpperInvariant = oFpCavStruct.CavityID.ToUpperInvariant Then
                                            'Its a Footprint cavity whose cavity id is matching with Footprint id so stop cav data change we need to find Footprint child cav lets skip here & find child cav in outer if 
                                            Exit For
                                        Else
                                            'Its a child cav so reset footprintstructure to  nothing to avoid wrong structure change in outer if
                                            oFpCavStruct = Nothing
                                        End If
                                    Next
                                    ' A matched cavity receives its own port structure in the
                                    ' FeatureCavityStructure attribute. An unmatched one in the
                                    ' same footprint instead causes the plug structure to be
                                    ' written onto the hole feature. Errors on any one cavity are
                                    ' ignored.
                                    Try
                                        'Replace CommonCavity structure data if cavity is footprint and not ADVH cav
                                        If oCavData.FootPrintID.ToUpperInvariant = selectedCavityData.FootPrintID.ToUpperInvariant _
                                        And oCavData.IsFootPrint = True And Not oFpCavStruct Is Nothing _
                                        And Not oCavData.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                                            oCavData.ComponentID = strComponentFootprintID
                                            oFpCavStruct.FootPrintID = selectedCavityData.FootPrintID
                                            SetVirtualCavAttribute(swApp, partDoc, oCavData.swFeature, "FeatureCavityStructure", oFpCavStruct.GetString)
                                        ElseIf oCavData.FootPrintID.ToUpperInvariant = selectedCavityData.FootPrintID.ToUpperInvariant _
                                        And oCavData.IsFootPrint = True And Not oCavData.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                                            oCavData.ComponentID = strComponentFootprintID
                                            'Since vcad has been created by "oFPstructs" we have updated Vrid on "oFPstructs".
                                            oOrificePlugCavStr.FootPrintID = selectedCavityData.FootPrintID
                                            SetVirtualCavAttribute(swApp, partDoc, holeFeat, "FeatureCavityStructure", oOrificePlugCavStr.GetString)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            Else
                                ' A non-footprint hole is renamed to "<ID>-<PortApplicationName>",
                                ' and its stored structure is replaced by the plug's.
                                selectedCavityData.ComponentID = strComponentFootprintID
                                holeFeat.Name = strComponentFootprintID & "-" & oOrificePlugCavStr.PortApplicationName
                                SetVirtualCavAttribute(swApp, partDoc, holeFeat, "FeatureCavityStructure", oOrificePlugCavStr.GetString)
                            End If
                            Dim underCuts As Collection
                            Dim oTopData As Utility
                            Dim oSelObj As Object
                            ' Built-in undercuts on the cavity have their depth equation
                            ' re-linked, so that it keeps following circle 0's depth after the
                            ' hole changed.
                            underCuts = selectedCavityData.GetAllUnderCutsAttachedToCavity()
                            If underCuts.Count > 0 Then
                                oTopData = New Utility
                                Dim oOldCavData As CavityData
                                For Each oSelObj In underCuts
                                    Dim oUCFeature As Feature = oSelObj
                                    oOldCavData = New CavityData(swApp, oUCFeature, partDoc, LengthUnit)
                                    If oOldCavData.IsBulitInUC = True Then
                                        Dim iDisplayDimension As DisplayDimension
                                        iDisplayDimension = oUCFeature.GetFirstDisplayDimension
                                        Dim depthDimention As Dimension
                                        Dim originalAxis As MathVector
                                        selectedCavityData.CavityAxis(originalAxis)
                                        ' A dimension is chosen only if its direction matches the
                                        ' cavity axis and its value equals circle 0's depth
                                        ' converted to internal units. The first such dimension
                                        ' ends the search.
                                        While Not iDisplayDimension Is Nothing
                                            depthDimention = iDisplayDimension.GetDimension
                                            If Not depthDimention Is Nothing Then
                                                Dim dimDirection As MathVector
                                                dimDirection = depthDimention.DimensionLineDirection
                                                If oTopData.IsTendsToZero(dimDirection.ArrayData(0) - originalAxis.ArrayData(0)) = True And _
                                                    oTopData.IsTendsToZero(dimDirection.ArrayData(1) - originalAxis.ArrayData(1)) = True And _
                                                        oTopData.IsTendsToZero(dimDirection.ArrayData(2) - originalAxis.ArrayData(2)) = True Then
                                                    'the direction of the depth dimension and the original axis has to be same
                                                    If oTopData.IsTendsToZero(oTopData.ChangeValueInInternalUnit(selectedCavityData.Circle0Depth, LengthUnit) - depthDimention.SystemValue) = True Then
                                                        ' for the depth dimension of the overhang circle0 has to be equal to the slot depth(circle 0 is overhang circle)
                                                        partDoc.ClearSelection2(True)
                                                        Dim oMathEquationMgr As EquationMgr
                                                        oMathEquationMgr = partDoc.GetEquationMgr
                                                        Dim bIsOk As Boolean
                                                        bIsOk = partDoc.Extension.SelectByID2(iDisplayDimension.GetNameForSelection(), "DIMENSION", 0, 0, 0, False, 0, Nothing, 0)
                                                        Dim strDimParameterName As String
                                                        strDimParameterName = selectedCavityData.GetCircleDepthParamName(0)
                                                        If Not strDimParameterName = String.Empty Then

                                                            If (oOldCavData.PrepareCavityForRead()) Then
                                                                If oOldCavData.Free10 <> "" Then
                                                                    ' The equation stored at index Free10 is deleted and
                                                                    ' re-added at the same index. With dimension
                                                                    ' "D1@Sketch5", parameter "D3" and sketch "Profile",
                                                                    ' the text becomes "D1@Sketch5" = "D3@Profile".
                                                                    oMathEquationMgr.Delete(CInt(oOldCavData.Free10))
                                                                    Dim dimencontext As String
                                                                    dimencontext = Chr(34) & iDisplayDimension.GetNameForSelection() & Chr(34) & " = " & Chr(34) & strDimParameterName &
                                                                    "@" & selectedCavityData.GetProfileSketchName & Chr(34)
                                                                    oMathEquationMgr.Add2(CInt(oOldCavData.Free10), dimencontext, True)
                                                                End If
                                                            End If
                                                            oOldCavData = Nothing
                                                        End If
                                                        oMathEquationMgr = Nothing
                                                        Exit While
                                                    End If
                                                End If
                                            End If
                                            iDisplayDimension = oUCFeature.GetNextDisplayDimension(iDisplayDimension)
                                        End While
                                    End If
                                Next
                                ' The rebuild runs once, after all undercuts have been processed.
                                partDoc.EditRebuild3()
                            End If
                            underCuts = Nothing
                        Else
                            IsOffsetHole = False
                            ' A non-advanced-hole footprint or straight plug goes through the Hole
                            ' route, with the same failure cleanup as the other creation calls.
                            If CreateCavityFromStructureDataHole(oface, oPoint, oOrificePlugCavStr, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oOrificePlugCavStr.PortApplicationName, oFPstructs) = False Then
                                partDoc.FeatureManager.EnableFeatureTree = True
                                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                oModelView.EnableGraphicsUpdate = True
                                partDoc.SetDisplayWhenAdded(True)
                                partDoc.SetAddToDB(False)
                                oModelView.SuppressWaitCursorDuringRedraw = True
                                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                                oOrificePlugCavStr = Nothing
                                oFPstructs = Nothing
                                Exit Sub
                            End If
                        End If
                    End If
                ElseIf CavityVersion > "2.0" Then
                    If CreateCavityFromStructureData(oface, oPoint, oOrificePlugCavStr, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oOrificePlugCavStr.PortApplicationName, oFPstructs) = False Then
                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                        oOrificePlugCavStr = Nothing
                        oFPstructs = Nothing
                        Exit Sub
                    End If
                End If

                ' The display is restored so that the new feature can be looked up and rotated
                ' under normal settings.
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True

                ' The lookup relies on the naming rule above: "<ID>-CV" for a normal cavity, or
                ' "<ID>-<selected port>" for a footprint.
                If selectedCavityData.IsFootPrint = False Then 'Normal Cavity
                    oFeat = partDoc.FeatureByName(strComponentFootprintID & "-CV")
                Else 'Footprint Cavity
                    oFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & selectedCavityData.PortApplicationName)
                End If
                Dim oNewdat As New CavityData(swApp, oFeat, partDoc, LengthUnit)
                If oNewdat.PrepareCavityForRead() Then
                End If

                ' Rotation applies only to non-advanced-hole cavities with a nonzero circleDia,
                ' and the value is passed to RotateFootprintByAngle as a string.
                If selectedCavityData.IsAdvanceHoleCavity = False Then

                    If Not circleDia = 0 Then
                        RotateFootprintByAngle(swApp, partDoc, oFeat, CStr(circleDia))
                    End If
                End If
                ' After the rebuild, the display is suppressed once more just for coloring, then
                ' restored before the undo record is closed.
                partDoc.EditRebuild3()
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False
                Dim oCol As New Coloring(swApp, partDoc, LengthUnit)
                oCol.ColorCavityWithCavityObject(oFeat, , Nothing, Nothing, True)
                oCol = Nothing

                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))

            End If 'if optMergeCavities.Value = Unchecked 
            oOrificePlugCavStr = Nothing
            oFPstructs = Nothing
            FeatureSketchPt = Nothing
            sketchPointOnFace = Nothing
            profileSketch = Nothing
            footprintSketch = Nothing
            mathTrans = Nothing
        Catch ex As Exception
            ' If the failure happened after an undo record was opened, the display switches are
            ' restored and the record is closed so the document is not left suppressed.
            If bUndoOpen Then
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
            End If
            ' The user preference is reset only if it was changed and not yet restored by the
            ' normal path.
            If bPrefChanged Then
                swApp.SetUserPreferenceToggle(196, bPrefVal)
            End If
            ' Err.Description is shown, so the message is that of the exception caught here.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub

End Class
