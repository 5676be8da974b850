Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System
Imports System.Convert
Imports System.Data
Imports System.Math
Imports System.Windows.Forms
Imports VESTCavityStructure980
Imports VESTConstants980
Imports VestLocalization.CommonFunctions
Imports VESTReadCavityData980
Imports VESTDatabaseUtility980
Imports VESTCavityExtractor980
Imports VestLocalization
Imports VESTAddCavity980

Imports VESTManifold980
Imports VESTVirtualFeature980

Partial Public Class CavityByRevolution

    '*********************************************************************************
    'Name       : InsertCavityReplace
    'Arguments  : selCavityData, selected cavity is replaced by new cavity
    '             with head close, replacingCavity, cavity to be replace
    '             strCavityName, in case if new cavity is of type port
    '                            so that it can retain the name.
    'Return     : Boolean, True if function executes well,
    '             False if function does not executes well.
    '*********************************************************************************
    Friend Function InsertCavityReplace(ByRef selCavityData As VESTReadCavityData980.Extensions.classes.CavityData,
                                        ByVal replacingCavity As VESTManifold980.Cavity, ByVal strComponentFootprintID_ As String, _
                                         ByRef strCavityName As String, ByRef OptFP As Boolean, retainSpotFaceDepth As Boolean, retainDrillDia As Boolean, retainDrillDepth As Boolean, _
                                         Optional ByRef footPrintCavities() As VESTManifold980.Cavity = Nothing, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0) As Boolean
        strComponentFootprintID = strComponentFootprintID_
        strCavName = strCavityName

        ' Only part documents are handled. The check runs before anything is locked or recorded,
        ' so returning here leaves the model untouched.
        If Not partDoc.GetType = swDocumentTypes_e.swDocPART Then
            MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), MsgBoxStyle.Critical, "MDTools")
            Return False '////terminated
        End If

        Dim selectedFace As Face2 = Nothing
        Dim OrificeCenterPt As MathPoint = Nothing
        Dim faceEntity As Entity

        Dim cavStruct As New VESTCavityStructure980.CCavityStructure
        Dim CavitiesStruct As New CCavityStructs
        Dim cavstrNewSelected As New VESTCavityStructure980.CCavityStructure       'Used to read cavity parameters of the cavities being inserted.
        Dim cavstr As New VESTCavityStructure980.CCavityStructure       'Used to read cavity parameters of the replacing old cavity.
        Dim CavDataSavedCavityStruct As New CCavityStructs
        Dim repCavStruct As New CCavityStructure
        Dim TempCavStructures() As CCavityStructure

        Dim currentCavityData As VESTReadCavityData980.Extensions.classes.CavityData = Nothing
        Dim currentParentFeature As Feature = Nothing

        Dim bIsBlind As Boolean

        Dim bSelectedIsAVCSP As Boolean = False
        Dim ReplaceByEnvDimension As String
        Dim objFeat As Object

        ' The features used as the target can change further down (cascaded footprint
        ' replacement), so the selected feature is held separately from selCavityData.
        Dim selectedFeature As Feature = selCavityData.swFeature         'Replace using some INTERNALLY created cavityData...

        ' bSelectedIsAVCSP decides between deleting and recreating the cavity (True) and editing
        ' the existing Advanced Hole feature in place (False). It stays False only when the
        ' selected feature is an Advanced Hole and both cavities are plain: neither is a footprint
        ' and neither is a sun cavity.
        If Not selectedFeature.GetTypeName2().ToLowerInvariant = "AdvHoleWzd".ToLowerInvariant Then
            bSelectedIsAVCSP = True
        ElseIf Not selCavityData.IsFootPrint = replacingCavity.IsFootPrint Then
            bSelectedIsAVCSP = True
        ElseIf Not selCavityData.IsSunCavity = replacingCavity.IsSunCavity Then
            bSelectedIsAVCSP = True
        ElseIf selCavityData.IsSunCavity And replacingCavity.IsSunCavity Then
            bSelectedIsAVCSP = True
        ElseIf selCavityData.IsFootPrint And replacingCavity.IsFootPrint Then
            bSelectedIsAVCSP = True

        End If


        If selCavityData.IsFootPrint Then   'If Footprint 
            If (OptFP = True Or replacingCavity.IsFootPrint = True) Then 'If Replacing with Footprint 
                '  Current cavity data was that of foot print and 
                ' now we are replacing it either by foot print or
                ' by a simple cavity.
                If selCavityData.IsVirtual Then
                    ' FootPrintID equal to CavityID means the footprint itself was selected, not
                    ' one of its member cavities.
                    If selCavityData.FootPrintID = selCavityData.CavityID Then
                        OrificeCenterPt = selCavityData.getCavityCenterPointOnFace(swApp.GetMathUtility)
                    Else
                        'IF selCavityData is footprint cavity

                        Dim footprintParentFeature As Feature = Nothing
                        ' A virtual member cavity takes its centre from its parent footprint. If
                        ' the parent is not found or cannot be read, OrificeCenterPt stays Nothing
                        ' and the method stops at the point check further down.
                        If selCavityData.GetFootPrintParentCavity(footprintParentFeature) = True Then
                            Dim footprintParentData As VESTReadCavityData980.Extensions.classes.CavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, footprintParentFeature, partDoc, LengthUnit)
                            If footprintParentData.PrepareCavityForRead Then
                                OrificeCenterPt = footprintParentData.getCavityCenterPointOnFace(swApp.GetMathUtility)
                            End If
                            footprintParentData = Nothing
                            footprintParentFeature = Nothing
                        End If  '/// If selCavityData.GetFootPrintParentCavity(footprintParentFeature) = True
                    End If
                Else
                    selCavityData.GetParentCavityCenterPoint(swApp, OrificeCenterPt)
                    '///  If is old footprint then center of first cavity will be taken.
                    '/// If old foot print is selected and center is asked.
                End If
                selCavityData.GetCavityFace(selectedFace)
                ' If the replacingCavity is a part /
                ' of foot print, take help of the first
                ' Foot print cavity and if replacingCavity is 
                ' independent cavity then take replacingCavity
                ' to populate the array of cavitystrucs.
                PopulateFPDataNew(swApp, partDoc, selCavityData, CavDataSavedCavityStruct, LengthUnit, False, False)

                ' Copy the replacingCavity directly to
                ' cavstr. this cavstr will behave like
                ' a replacing cavity structure and previous
                ' fp data will not be used.
                CopyDataInStructure(replacingCavity, cavStruct, False, True)
                ' The rotation angle is kept from the old footprint, or from the parent footprint
                ' when a member was selected.
                If selCavityData.FootPrintID = selCavityData.CavityID Then
                    'IF selCavityData is footprint
                    cavStruct.FPEnvelopeAngle = CStr(selCavityData.GetFootprintRotationAngle)
                Else
                    'IF selCavityData is footprint cavity
                    Dim angleParentFeature As Feature = Nothing
                    If selCavityData.GetFootPrintParentCavity(angleParentFeature) = True Then
                        currentCavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, angleParentFeature, partDoc, LengthUnit)
                        If currentCavityData.PrepareCavityForRead Then
                            cavStruct.FPEnvelopeAngle = CStr(currentCavityData.GetFootprintRotationAngle)
                        End If
                    End If
                End If

                ' Do for all individual cavities of FP cavity.
                If IsNothing(footPrintCavities) = False Then
                    ' Each new member is matched to an old member with the same
                    ' PortApplicationName. The first old member that hands back retained values
                    ' sets bIsBlind and ends the search for that member.
                    For iCavity As Integer = LBound(footPrintCavities) To UBound(footPrintCavities)
                        ' First read position dimensions
                        ' and other info of the selected
                        ' cavity being inserted.
                        CopyDataInStructure(footPrintCavities(iCavity), cavstrNewSelected, True, True)
                        ' Second get the relative distance
                        ' of the cavity from footprint origin and
                        ' other information of the footprint
                        '  e.g port size, teplate, etc, etc.
                        '  That you want to keep,
                        ' by reading the footprint.

                        cavstrNewSelected.FootPrintID = selCavityData.FootPrintID

                        If selCavityData.FootPrintID = selCavityData.CavityID Then
                            'IF selCavityData is footprint
                            cavstrNewSelected.FPEnvelopeAngle = CStr(selCavityData.GetFootprintRotationAngle)
                        Else
                            'IF selCavityData is footprint cavity
                            If Not currentCavityData Is Nothing Then cavstrNewSelected.FPEnvelopeAngle = CStr(currentCavityData.GetFootprintRotationAngle)
                        End If
                        ' Third From the cavstr and
                        ' cavstrnext get all io data that
                        ' you dont want to change and paste
                        ' that in cavstr only.
                        For iFPCavInstances As Int16 = 1 To CavDataSavedCavityStruct.Count
                            If cavstrNewSelected.PortApplicationName = CavDataSavedCavityStruct(iFPCavInstances).PortApplicationName Then
                                If GetBackCavityParameterFromOldcavityToNewcavity(CavDataSavedCavityStruct(iFPCavInstances), cavstrNewSelected, retainSpotFaceDepth, retainDrillDia, retainDrillDepth) Then
                                    bIsBlind = True
                                    Exit For
                                End If

                            End If
                        Next iFPCavInstances

                        ' A fresh structure is created after each Add so the next iteration does
                        ' not write into the entry just added.
                        CavitiesStruct.Add(cavstrNewSelected, "")
                        cavstrNewSelected = New CCavityStructure
                    Next
                End If  '////If IsNothing(footPrintCavities) = False 

                ''//// Start backing old data back to the FP data.

                If bIsBlind = True Then
                    If selCavityData.FootPrintID = selCavityData.CavityID Then
                        currentCavityData = selCavityData
                    Else

                        If selCavityData.GetFootPrintParentCavity(currentParentFeature) = True Then
                            currentCavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, currentParentFeature, partDoc, LengthUnit)
                            If currentCavityData.PrepareCavityForRead Then
                            End If
                        End If  ' If selCavityData.GetFootPrintParentCavity(currentParentFeature) = true
                    End If
                    cavstrNewSelected = Nothing
                    cavstrNewSelected = New CCavityStructure
                    CopyDataInStructureFromCavity(currentCavityData, cavstrNewSelected, False, False)

                    cavstrNewSelected.CavityID = currentCavityData.CavityID
                    cavstrNewSelected.FPEnvelopeAngle = CStr(currentCavityData.GetFootprintRotationAngle)

                    If GetBackCavityParameterFromOldcavityToNewcavity(cavstrNewSelected, cavStruct, retainSpotFaceDepth, retainDrillDia, retainDrillDepth) Then
                        cavStruct.FootPrintID = currentCavityData.FootPrintID
                        cavStruct.FPEnvelopeAngle = cavstrNewSelected.FPEnvelopeAngle
                    End If
                End If  '//// If bIsBlind = true Then

                '==================================================================================================

                If Not bSelectedIsAVCSP And _
                    MOrificePlug.selectedCavityData.IsFootPrint And _
                    MOrificePlug.selectedCavityData.IsAdvanceHoleCavity And _
                    Not MOrificePlug.selectedCavityData.CavityID = MOrificePlug.selectedCavityData.FootPrintID Then

                    ' When a member of an Advanced Hole footprint was selected, the parent
                    ' footprint feature becomes the target, so the replacement cascades to the
                    ' whole footprint.
                    selectedFeature = currentParentFeature 'If selected cavity is footprint cavity replace cascaded
                End If
                '' New style of footprint. /////
                '' Changes in every cavity should be made on footprint. Here first cavity gets changed 
                '' by changing the cavitystruct and sending it as replacing cavitystruct. Now other cavities remain.
                '' For cascaded replacement.
            Else ' If  OptFP = False
                ' If replacing with simple cavity then
                ' call function to insert simple holeCaity
                selCavityData.CavityCenterModelCord(OrificeCenterPt)
                selCavityData.GetCavityFace(selectedFace)

                ' Copy from selected is not required here.
                ' Asidebecause in this case we are replacing FP by normal cavity
                ' it will get proper info being read from replacingCavity.

                ' Copy the replacingCavity directly to
                ' cavstr. this cavstr will behave like
                ' a replacing cavity structure and previous
                ' fp data will not be used.
                CopyDataInStructure(replacingCavity, repCavStruct, False, True)

                ' One to one replacement possible
                ' no situation arises where footprint is to be inserted.

                ' MUST SEE HERE :-  First copy data from selected cavity because after that
                ' input was being made from replacingcavity itself, which is not required.

                If selCavityData.FootPrintID = selCavityData.CavityID Then
                    ' cavStruct and repCavStruct refer to the same structure from here on, so the
                    ' retained values are written into the replacement data.
                    cavStruct = repCavStruct
                    GetBackCavityParameterForFpCavity(selCavityData, cavStruct)
                    PopulateFPDataNew(swApp, partDoc, selCavityData, CavitiesStruct, LengthUnit, False, False)
                    ' Every existing member is tagged with the selected footprint's ID, so they
                    ' stay grouped under it when reinserted.
                    For iFPCavInstances As Int16 = 1 To CavitiesStruct.Count
                        CavitiesStruct(iFPCavInstances).FootPrintID = selCavityData.FootPrintID
                    Next iFPCavInstances
                    cavStruct.FPEnvelopeAngle = CStr(selCavityData.GetFootprintRotationAngle)
                Else
                    'This is to copy parameters of new cavity selected from database.
                    'Hence always value from 0 need to be copied.
                    If selCavityData.GetFootPrintParentCavity(currentParentFeature) = True Then
                        currentCavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, currentParentFeature, partDoc, LengthUnit)
                        If currentCavityData.PrepareCavityForRead Then
                        End If
                    End If ' If selCavityData.GetFootPrintParentCavity(currentParentFeature) = true
                    CopyDataInStructureFromCavity(currentCavityData, cavStruct, False, False)
                    cavStruct.CavityID = currentCavityData.CavityID
                    currentCavityData.CavityCenterModelCord(OrificeCenterPt)

                    ' Retain the footprint angle for the new cavity.
                    Dim parentFeature As Feature = Nothing
                    If selCavityData.GetFootPrintParentCavity(parentFeature) Then
                        currentCavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, parentFeature, partDoc, LengthUnit)
                        If currentCavityData.PrepareCavityForRead = True Then
                            cavStruct.FPEnvelopeAngle = CStr(currentCavityData.GetFootprintRotationAngle)
                        End If
                    End If

                    PopulateFPDataNew(swApp, partDoc, selCavityData, CavDataSavedCavityStruct, LengthUnit, False, False)

                    ' The member with the same PortApplicationName as the selected cavity is
                    ' swapped for the replacement but keeps its X and Y position. All other
                    ' members are kept unchanged.
                    For iFPCavInstances As Int16 = 1 To CavDataSavedCavityStruct.Count
                        If CavDataSavedCavityStruct(iFPCavInstances).PortApplicationName = selCavityData.PortApplicationName Then
                            GetBackCavityParameterForFpCavity(selCavityData, repCavStruct)
                            repCavStruct.CavityXDim = CavDataSavedCavityStruct(iFPCavInstances).CavityXDim
                            repCavStruct.CavityYDim = CavDataSavedCavityStruct(iFPCavInstances).CavityYDim
                            CavitiesStruct.Add(repCavStruct, "")
                        Else
                            CavDataSavedCavityStruct(iFPCavInstances).FootPrintID = selCavityData.FootPrintID
                            CavitiesStruct.Add(CavDataSavedCavityStruct(iFPCavInstances), "")

                        End If
                    Next iFPCavInstances

                    ' Collection indexes start at 1. This line needs at least one member in
                    ' CavitiesStruct.
                    cavStruct.FootPrintID = CavitiesStruct(1).FootPrintID
                    cavStruct.CavityID = CavitiesStruct(1).FootPrintID
                End If

                currentCavityData = Nothing
                currentParentFeature = Nothing

                repCavStruct = Nothing
                ' Because this is set to Nothing, the angled-member check further down does not
                ' run for this branch.
                CavDataSavedCavityStruct = Nothing
            End If 'End of If OptFP = True Then
            'If replacing with new cavity replacing w/o new cavity
            'ie replacing with foot print
        Else ' If selCavityData is not footprint Then
            ' A plain cavity is being replaced: its centre on the face and its face are taken
            ' directly.
            OrificeCenterPt = selCavityData.getCavityCenterPointOnFace(swMathUtil)
            selCavityData.GetCavityFace(selectedFace)

            ' Copy the replacingCavity directly to
            ' cavstr. this cavstr will behave like
            ' a replacing cavity structure and previous
            ' fp data will not be used.
            CopyDataInStructure(replacingCavity, cavStruct, False, True)
            Dim ReplaceByCavityBeta As String = cavStruct.Circle12Depth

            ' Now copy into cavstr data from current cavity
            ' which is selected for Replacing
            ' This is used to copy / extract all parameters from
            ' it to be used as optional parameters or 
            ' using in place of Replace By data.
            CopyDataInStructureFromCavity(selCavityData, cavstr, False, False)
            cavstr.CavityID = selCavityData.CavityID

            ' Now we have got values from selected cavity
            ' and cavity from database. Now just use GetBackOldcavity... function
            ' to make all values accurate which we want to have
            ' from replaceByCavity or from selected cavity.
            ' here only use these values from old cavity which is
            ' not required to change like spot face diameter, 
            '  drill dia, drill depth.
            GetBackCavityParameterFromOldcavityToNewcavity(cavstr, cavStruct, retainSpotFaceDepth, retainDrillDia, retainDrillDepth)
            ' This is the case of replacing a simple cavity with a footprint
            If IsNothing(footPrintCavities) = False Then
                ' A plain cavity is being replaced by a footprint, so the new members are copied
                ' unchanged, with no old values to match.
                For iCavity As Integer = LBound(footPrintCavities) To UBound(footPrintCavities)
                    ' First read position dimensions
                    ' and other info of the selected
                    ' cavity being inserted
                    CopyDataInStructure(footPrintCavities(iCavity), cavstrNewSelected, True, True)
                    CavitiesStruct.Add(cavstrNewSelected, "")
                    cavstrNewSelected = Nothing
                    cavstrNewSelected = New CCavityStructure
                Next

            End If
        End If '.. of flag check footprint of selectCavityData and replacing
        cavstrNewSelected = Nothing
        cavstr = Nothing

        ' Both checks run before Lock and StartRecordingUndoObject, so returning here leaves no
        ' undo object or disabled setting to restore.
        If selectedFace Is Nothing Then
            MsgBox(resManager.GetString("CouldNotFindFaceObject"), MsgBoxStyle.Critical, "MDTools")
            Return False '////terminated
        End If
        If OrificeCenterPt Is Nothing Then
            MsgBox(resManager.GetString("NoPointSelected"), MsgBoxStyle.Critical, "MDTools")
            Return False '////terminated
        End If

        '########### Now cav struct should have had all data,
        '########### Now fusion of changed and unchanged data is done

        partDoc.Lock()

        ' From here on, every exit must re-enable the feature tree and graphics, restore
        ' SetAddToDB and SetDisplayWhenAdded, close the undo object and unlock the document.
        Dim swFeatMan As FeatureManager = partDoc.FeatureManager()

        ''
        ''''''Start recording here so that a user can undo any 
        ''''''changes that are made as a result of inserting cavity.
        ''
        partDoc.Extension.StartRecordingUndoObject()

        ''
        ''''''This setting is used to stop display of annoying wait cursor,
        ''''''which is displayed during redraw operation of models.
        ''
        oModelView.SuppressWaitCursorDuringRedraw = False

        ' SetAddToDB(True) adds sketch entities straight to the database without snapping or
        ' inference. SetDisplayWhenAdded(False) avoids a redraw per entity. Both are reset at
        ' every exit below.
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)

        ' Tree and graphics updates are off during the edit so the many intermediate steps are not
        ' redrawn one by one.
        swFeatMan.EnableFeatureTree = False
        swFeatMan.EnableFeatureTreeWindow = False
        oModelView.EnableGraphicsUpdate = False

        faceEntity = CType(selectedFace, Entity)

        Try
            ' A safe entity survives the feature deletions and changes that follow, where the
            ' plain face pointer may not. If it cannot be obtained, the plain entity is used.
            faceEntity = faceEntity.GetSafeEntity
        Catch ex As Exception

        End Try

        ' The browser update is deferred during the delete, refreshed once afterwards, then
        ' deferred again until the end of the method.
        If bSelectedIsAVCSP = True Then
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = True
            ' The whole old cavity or footprint is deleted, because it is recreated below rather
            ' than edited.
            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, MOrificePlug.selectedFeature, True, True, True)
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = True
        Else
            'Assuming same type of Cavities........
            Dim undercutColl As Collection
            Try
                ' In the in-place path the hole feature is kept, but its attached undercuts,
                ' o-rings, slot sketches and orifices are removed so they can be re-added for the
                ' new parameters. Each lookup has its own Try, so one failure does not stop the
                ' others.
                undercutColl = selCavityData.GetAllUnderCutsAttachedToCavity
                If undercutColl Is Nothing = False Then
                    If undercutColl.Count > 0 Then
                        For Each swFeat As Feature In undercutColl
                            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, swFeat, False, True, True)
                            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        Next
                    End If ' If underCutColl.Count > 0 then
                End If 'If underCutColl Is Nothing = False Then
            Catch ex As Exception
                'do nothing
            End Try

            Dim oRingColl As Collection
            Try
                oRingColl = selCavityData.GetAllORingGroovesAttachedToCavity
                If oRingColl Is Nothing = False Then
                    If oRingColl.Count > 0 Then
                        For Each CD As VESTReadCavityData980.Extensions.classes.CavityData In oRingColl
                            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, CD.swFeature, False, True, True)
                            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        Next
                    End If ' If oRingColl.Count > 0 then
                End If 'If oRingColl Is Nothing = False Then
            Catch ex As Exception
                'do nothing
            End Try

            Dim slotSketchColl As Collection
            Try
                slotSketchColl = selCavityData.GetAllSlotSketchesAttachedToCavity
                If slotSketchColl Is Nothing = False Then
                    If slotSketchColl.Count > 0 Then
                        For Each sfeat As Feature In slotSketchColl
                            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, sfeat, False, True, True)
                            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        Next
                    End If ' If slotSketchColl.Count > 0 then
                End If 'If slotSketchColl Is Nothing = False Then
            Catch ex As Exception
                'do nothing
            End Try

            Dim OrificeColl As Collection
            Try
                OrificeColl = layoutVariables.GetAllOrificeCavityCollection(swApp, partDoc, LengthUnit)
                If OrificeColl Is Nothing = False Then
                    If OrificeColl.Count > 0 Then
                        Dim CD1 As VESTReadCavityData980.Extensions.classes.CavityData
                        For Each CD1 In OrificeColl
                            ' An orifice belongs to this cavity when its Free1 value equals the
                            ' cavity ID, ignoring case and surrounding spaces.
                            If CD1.Free1.Trim.ToUpperInvariant = selCavityData.CavityID.Trim.ToUpperInvariant Then
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, CD1.swFeature, False, True, True)
                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                            End If
                        Next
                    End If ' If OrificeColl.Count > 0 then
                End If 'If OrificeColl Is Nothing = False Then
            Catch ex As Exception
                'do nothing
            End Try

        End If 'If bSelectedIsAVCSP = True Then

        ' The stored selection may point at a feature that was just deleted, so it is cleared.
        MOrificePlug.selectedFeature = Nothing

        ' The safe entity obtained earlier replaces the face pointer for insertion.
        selectedFace = faceEntity
        ''Retaining Angle if selected cavity is virtual
        Dim sAngle As String = cavStruct.FPEnvelopeAngle

        If selCavityData.IsVirtual Then
            ' Insert a Virtual Cavity directly inside Virtual footprint
            If IsNothing(CavitiesStruct) = False And cavStruct.IsFootPrint = True Then
                ' Members are moved from the 1-based collection into the zero-based array, grown
                ' by one each pass, so iCav 1 goes to index 0. With no members, or no footprint,
                ' TempCavStructures stays Nothing.
                For iCav As Int32 = 1 To CavitiesStruct.Count
                    Dim tempcav As New CCavityStructure
                    tempcav = CavitiesStruct(iCav)
                    ReDim Preserve TempCavStructures(iCav - 1)
                    tempcav.FootPrintID = cavStruct.CavityID
                    changePortInformation(tempcav)
                    TempCavStructures(iCav - 1) = tempcav
                Next
            End If
            changePortInformation(cavStruct)
            '' Changed.
            cavStruct.FootPrintID = cavStruct.CavityID
            cavStruct.ComponentID = strComponentFootprintID
            ' The virtual footprint is built from the main structure and the member array. Members
            ' already carry the new footprint ID set above.
            Dim virtFP As VESTVirtualFeature980.VirtualFootprint = New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, LengthUnit, cavStruct, TempCavStructures)

            If Not virtFP Is Nothing Then
                virtFP.ComponetID = strComponentFootprintID
                virtFP.InsertCavity(selectedFace, OrificeCenterPt, MOrificePlug.evaluateCircleDia(sAngle), True, False)
            End If
            Try

                ' O-ring and undercut failures are ignored, so the cavity that was already
                ' inserted stays in place.
                InsertMandatoryORingIfExistForVirtualCavity(swApp, cavStruct, CavitiesStruct) ' #Fixed: Rev_-4_Bug_-_17
                InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, cavStruct, CavitiesStruct) ' #Fixed: Rev_-4_Bug_-_17
            Catch ex As Exception
            End Try
            virtFP = Nothing
        Else ' Else of If SelectedCavityData.isVirtual Then
            ' Decide whether the cavity has to be inserted
            ' according to the cavity angle.
            Dim insertCavity As Boolean = False

            ' CDbl throws if AngleBeta is not numeric. A value above zero marks an angled cavity.
            If CDbl(selCavityData.AngleBeta) > 0 Then insertCavity = True
            If selCavityData.IsFootPrint Then
                If insertCavity = False Then
                    If IsNothing(CavDataSavedCavityStruct) = False Then
                        For itr As Int16 = 1 To CavDataSavedCavityStruct.Count
                            If CavDataSavedCavityStruct(itr).AngleBeta > 0 Then
                                insertCavity = True
                                Exit For
                            End If
                        Next
                    End If 'isNothing(CavDataSavedCavityStruct) = false

                    ' For a selected footprint, an angled member counts only when the replacement
                    ' is also a footprint.
                    If insertCavity = True And replacingCavity.IsFootPrint = False Then insertCavity = False
                End If
            End If

            If bSelectedIsAVCSP = True Then
                CreateAxisPlanes()

                ' Example: component ID "F12" and port name "P1" give "AttF12-P1".
                Dim strFeatName As String = "Att" & strComponentFootprintID & "-" & cavStruct.PortApplicationName

                If Not CavitiesStruct Is Nothing And cavStruct.IsFootPrint = True Then
                    cavStruct.FootPrintID = cavStruct.CavityID
                    For iFPCavInstances As Int32 = 1 To CavitiesStruct.Count
                        Dim cavstruct1 As New CCavityStructure
                        cavstruct1 = CavitiesStruct(iFPCavInstances)
                        cavstruct1.FootPrintID = cavStruct.CavityID

                        ' ReplaceByEnvDimension starts as Nothing, which VB compares equal to an
                        ' empty string, so the first member with non-empty envelope dimensions
                        ' supplies the value.
                        If ReplaceByEnvDimension = "" And cavstruct1.EnvelopDimensions <> "" Then
                            ReplaceByEnvDimension = cavstruct1.EnvelopDimensions
                        End If
                    Next
                End If


                If Not CavitiesStruct Is Nothing And cavStruct.IsFootPrint = True Then
                    For iFPCavInstances As Int32 = 1 To CavitiesStruct.Count
                        Dim cavstruct1 As New CCavityStructure
                        cavstruct1 = CavitiesStruct(iFPCavInstances)

                        If UCaseN(cavstruct1.PortApplicationName) = "BH1" Then

                            ' If no member had envelope dimensions, BH1 members receive Nothing
                            ' here.
                            cavstruct1.EnvelopDimensions = ReplaceByEnvDimension

                        End If

                    Next

                End If

                ' Angled cavities whose version is below 6, or that are not footprints, use the
                ' structure-based builder. All others use the hole builder.
                If (insertCavity = True And (EvaluateToDoubleT(cavStruct.CavityVersion) < 6 Or cavStruct.IsFootPrint = False)) Then 'if replacing parameter is file   ' #Fixed: Rev_AngularHole_Bug_1
                    If CreateCavityFromStructureData(selectedFace, OrificeCenterPt, cavStruct, strComponentFootprintID, strFeatName, CavitiesStruct, False, Nothing, "", False) = False Then
                        ' On failure every disabled setting is restored and the undo object is
                        ' closed before returning, so the model is left editable.
                        swFeatMan.EnableFeatureTree = True
                        swFeatMan.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True

                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ReplaceCavity"))

                        partDoc.UnLock()

                        Return False
                    End If 'call this same function so to insert cavity alog with ccavity struture data.
                    If cavStruct.IsFootPrint = True Then
                        'Add code to Rotate Footprint
                        objFeat = CObj(partDoc).FeatureByName(strComponentFootprintID & "-" & cavStruct.PortApplicationName)
                        If Not objFeat Is Nothing Then
                            If sAngle <> "" Then RotateFootprintByAngle(swApp, partDoc, objFeat, sAngle)
                            objFeat = Nothing
                        End If
                    End If
                Else 'if replacing parameter is file
                    If CreateCavityFromStructureDataHole(selectedFace, OrificeCenterPt, cavStruct, strComponentFootprintID, strFeatName, CavitiesStruct, False, Nothing, "", False, False) = False Then
                        swFeatMan.EnableFeatureTree = True
                        swFeatMan.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True

                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ReplaceCavity"))

                        partDoc.UnLock()

                        Return False
                    End If 'Call this same function so to insert cavity alog with ccavity struture data.
                End If ' If insertCavity = True Then
            Else ' else of If bSelectedIsAVCSP = True then
                '
                ' Modify the definition of the existing hole feature
                ' with the parameters of the replacing cavity.
                '
                Dim AdvHoleDef As AdvancedHoleFeatureData = selectedFeature.GetDefinition()
                ' AccessSelections must come before ModifyDefinition on a feature definition, or
                ' the definition cannot be modified.
                AdvHoleDef.AccessSelections(partDoc, Nothing)

                Dim AdHoleElemData() As AdvancedHoleElementData = Nothing

                Dim NewCavity As CavityByRevolution = New CavityByRevolution(swApp, partDoc, LengthUnit)
                ' The new instance builds the near-side elements from the replacing cavity's
                ' parameters into AdHoleElemData.
                NewCavity.EditCreateCavityWithParamHole(cavStruct, True, AdHoleElemData)

                AdvHoleDef.SetNearSideElements(AdHoleElemData)

                selectedFeature.ModifyDefinition(AdvHoleDef, partDoc, Nothing)

                ' The stored structure string is replaced so that later reads of this feature see
                ' the new parameters.
                cavStruct.ComponentID = strComponentFootprintID
                SetVirtualCavAttribute(swApp, partDoc, selectedFeature, "FeatureCavityStructure", cavStruct.GetString)


                ' Make coloring settings fro normal cavities.

                Try
                    If Not selCavityData.swFeature Is Nothing Then
                        Dim oColor As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                        ' Colours are reapplied because the edited hole keeps the old colouring
                        ' otherwise. Failures here are ignored.
                        If oColor.ColorCavityWithCavityObject(selCavityData.swFeature, "", Nothing, Nothing, True) = True Then
                        End If
                        oColor = Nothing
                    End If
                Catch ex As Exception

                End Try

            End If  '/// end of if   else of if bSelectedIsAVCSP = True Then
        End If ' Else of If selCavityData.IsVirtual Then

        Try
            ' Mandatory o-rings and undercuts are re-added for both the recreated and the edited
            ' cavity. Failures are ignored so the replacement itself is kept.
            InsertMandatoryORingIfExistForCavity(cavStruct, CavitiesStruct) ' #Fixed: Rev_-4_Bug_-_17
            InsertMandatoryUnderCutIfExistForCavity(cavStruct, CavitiesStruct) ' #Fixed: Rev_-4_Bug_-_17
        Catch ex As Exception
        End Try

        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        swFeatMan.EnableFeatureTree = True
        swFeatMan.EnableFeatureTreeWindow = True
        oModelView.SuppressWaitCursorDuringRedraw = True
        ' The document is unlocked before EditRebuild3, and graphics are re-enabled only after the
        ' rebuild, so intermediate states are not drawn.
        partDoc.UnLock()

        partDoc.EditRebuild3()

        oModelView.EnableGraphicsUpdate = True
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()


        ' This call is used to store the change identifier against the part in vest file. 
        ' By using the following call change ptincicples avoids to recreate full layout 
        ' which could otherwise be cumbersome once the file become very large.
        If selCavityData Is Nothing = False Then

            ' Only non-virtual cavities record the change identifier.
            If selCavityData.IsVirtual = False Then
                DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.ReposOrRecreateOrReplace, False, False, False, True, False, False, False, False)
            End If
        End If

        ' The undo object is closed last, so the rebuild and attribute changes undo together with
        ' the replacement.
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ReplaceCavity"))

        ''Makenothing
        swFeatMan = Nothing
        '******************************************
        ''Makenothing
        OrificeCenterPt = Nothing
        ''Makenothing
        selectedFace = Nothing

        faceEntity = Nothing
        cavStruct = Nothing
        CavitiesStruct = Nothing
        objFeat = Nothing

        ' All Objects must be set to nothing.
        cavstrNewSelected = Nothing
        cavstr = Nothing
        currentCavityData = Nothing
        repCavStruct = Nothing
        currentParentFeature = Nothing
        CavDataSavedCavityStruct = Nothing

        Return True
    End Function
End Class
