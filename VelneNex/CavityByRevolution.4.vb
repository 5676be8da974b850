' Copies or moves a cavity, or a whole footprint of cavities, to a point on a face, and carries
' along its attached undercuts, O-ring grooves, slots, orifices and embossed engravings. The
' source and everything attached to it are first read into in-memory objects. A CCavityStructure
' (plus member structures for a footprint) is then built unless the caller passed one, and any new
' net name, depth or diameter is applied to it. When BCutCavity is set, the source is deleted
' before the new cavity is inserted, either through VirtualFootprint in virtual mode or through
' the structure-based creation routines. The attachments are then recreated against the new parent
' feature, which is looked up by name. The part is locked and display, feature-tree and browser
' updates are held off throughout, so each Exit Function and the normal end restore them and
' unlock.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTManifold980
Imports VESTVirtualFeature980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions
Imports VESTCavityStructure980
Imports VESTCreateSlot980
Imports VESTAssyEnvelope980
Imports System.Windows.Forms
Imports VESTColorCavity980


Partial Public Class CavityByRevolution
    ''' <summary>
    ''' oface and oPoint give the target face and insertion point, and oCav is the source feature.
    ''' StrComponentID becomes the component ID used to name the new features. BCutCavity turns the
    ''' copy into a move: the source and its matched orifice features are deleted. oCavityStruct and
    ''' oFPStruct are ByRef, so when passed as Nothing they are filled from the source and handed
    ''' back to the caller. Passing IsCopyAttachedSlot False skips slot gathering entirely.
    ''' </summary>
    Public Function CreateCopyofCavity(ByVal oface As Face2, ByVal oPoint As MathPoint, _
    ByVal oCav As Object, _
    Optional ByVal StrComponentID As String = "", Optional ByRef BCutCavity As Boolean = False, Optional ByRef oCavityStruct As CCavityStructure = Nothing, Optional ByRef oFPStruct As CCavityStructs = Nothing, Optional ByVal IsCopyAttachedSlot As Boolean = True) As Boolean

        ' Class-level field, stored first because every later FeatureByName lookup ("<id>-<type>",
        ' "<id>") and Attname are built from it.
        strComponentFootprintID = StrComponentID
        ' Held for the whole operation; the early exit below, each Exit Function and the end of
        ' the method each call UnLock.
        partDoc.Lock()
        ' collUnderCuts, collOrings and collSlotSketches are overwritten for each source cavity.
        ' The collection*Objects collections below accumulate rebuilt CUnderCut, CORing, CSlot and
        ' CCavityStructure objects across all cavities, and those are what gets recreated after
        ' insertion.
        Dim collUnderCuts As New Collection
        Dim collOrings As New Collection
        Dim collSlotSketches As New Collection
        Dim collectionOrificeFeatures As New Collection
        ' These flags are only ever set to True, never reset, so one cavity with attachments is
        ' enough; the undercut, O-ring and emboss flags end up in StoreChangeIdentifier.
        Dim bCopyAttachedUnderCuts As Boolean = False
        Dim bCopyAttachedOrings As Boolean = False
        Dim bCopyAttachedSlots As Boolean = False
        Dim bCopyAttachedEmboses As Boolean = False
        Dim collctnEngravings As New Collection
        Dim collectionStampsAttachedToFP As New Collection
        ' VB names are case-insensitive, so IsVirtualCavity further down is this same member. It
        ' picks the slot reader and the virtual or real insertion path.
        isVirtualCavity = classes.LayoutVariables.IsVirtualMode(swApp, partDoc, False)
        Dim collectionUnderCutObjects As New Collection
        Dim collectionORingGrooveObjects As New Collection
        Dim collectionSlotObjects As New Collection
        Dim collectionOrificeObjects As New Collection
        Dim oCavityData As classes.CavityData
        Dim oFPCavityData As classes.CavityData
        Dim oParentFtr As Object
        Dim oEntity As Entity
        ' check if it is a manifold

        Dim oManifold As Manifold
        ' The part counts as a manifold only when stored data exists and
        ' Manifold.ReadFromXMLString accepts it. isManifold is consulted only in the footprint
        ' branch to decide on SuppressCavityAndDrawCircle.
        Dim strStoredManifoldDataHI As String = CommonFunctions.GetStoredManifoldDataHI(partDoc)
        Dim isHIStoredPart As Boolean
        Dim isManifold As Boolean
        If strStoredManifoldDataHI.Trim <> String.Empty Then
            oManifold = New Manifold
            isHIStoredPart = oManifold.ReadFromXMLString(strStoredManifoldDataHI.Trim)
            If isHIStoredPart = True Then
                isManifold = True
            End If
        End If
        oManifold = Nothing
        ' Maps key "k-" plus PortApplicationName (CavityType for a single cavity) to the source
        ' CavityID. It is passed to CopyUCAndOrings, CopySlots and CopyOrifice. Collection.Add
        ' throws on a duplicate key, hence the Contains checks before each Add.
        Dim collCavitiesWithOrifices As New Collection
        Dim collctnOrificeFeatures As New Collection
        ' All orifice cavities of the part are read once up front. Each is later tied to a source
        ' cavity through its Free1 value.
        collctnOrificeFeatures = layoutVariables.GetAllOrificeCavityCollection(swApp, partDoc, LengthUnit)
        Dim colCavitiesInFootprint As Collection
        ' If PrepareCavityForRead fails, no attachments are gathered; the structure step further
        ' down tries its own read of oCav again.
        Dim oMyCav As New classes.CavityData(swApp, oCav, partDoc, LengthUnit)
        If oMyCav.PrepareCavityForRead Then
            If oMyCav.IsFootPrint Then
                ' Fills colCavitiesInFootprint ByRef with every cavity feature of the footprint,
                ' including the one whose CavityID equals FootPrintID.
                oMyCav.GetAllCavitiesOfFootprint(colCavitiesInFootprint)
                If colCavitiesInFootprint.Count > 0 Then
                    For Each sCav As Feature In colCavitiesInFootprint
                        Dim collctnUniqueCavFaces As New Collection
                        ' A feature whose name contains "BHGroup" is expanded to its unique cavity
                        ' faces. A Nothing result becomes an empty collection so the Count test
                        ' below cannot fail.
                        If sCav.Name.Contains("BHGroup") Then
                            collctnUniqueCavFaces = CommonFunctions.GetUniqueCavitiesFaceFromGroupBHFeature(swApp, sCav)
                            If collctnUniqueCavFaces Is Nothing Then collctnUniqueCavFaces = New Collection
                        End If
                        ' A BHGroup feature that yields no faces falls through to the Else branch
                        ' and is read as an ordinary single feature.
                        If sCav.Name.Contains("BHGroup") And collctnUniqueCavFaces.Count > 0 Then
                            For Each sCavFace As Face2 In collctnUniqueCavFaces
                                ' Each face of the group gets its own CavityData, so attachments
                                ' are collected per face rather than per group feature.
                                oCavityData = New classes.CavityData(sCavFace, swApp, LengthUnit, partDoc)

                                If oCavityData.PrepareCavityForRead Then
                                    ' In this branch the Contains test only guards the Add; a face
                                    ' whose key already exists still has its attachments gathered.
                                    If Not collCavitiesWithOrifices.Contains("k" & "-" & oCavityData.PortApplicationName) Then collCavitiesWithOrifices.Add(oCavityData.CavityID, "k" & "-" & oCavityData.PortApplicationName)
                                    collUnderCuts = oCavityData.GetAllUnderCutsAttachedToCavity
                                    If collUnderCuts.Count > 0 Then bCopyAttachedUnderCuts = True
                                    collOrings = oCavityData.GetAllORingGroovesAttachedToCavity
                                    If collOrings.Count > 0 Then bCopyAttachedOrings = True
                                    ' Virtual mode reads slots with the VM reader and leaves
                                    ' bCopyAttachedSlots untouched; otherwise slot sketch features
                                    ' are read.
                                    If IsCopyAttachedSlot Then
                                        If isVirtualCavity Then
                                            collSlotSketches = oCavityData.GetAllSlotsAttachedToThisCavityVM

                                        Else

                                            collSlotSketches = oCavityData.GetAllSlotSketchesAttachedToCavity
                                            If collSlotSketches.Count > 0 Then bCopyAttachedSlots = True
                                        End If


                                        ' Computed once, on first need: scans the footprint for
                                        ' the cavity whose CavityID equals its FootPrintID. If
                                        ' none matches, it is left holding the last cavity tried.
                                        ' Slots use it as their reference.
                                        If oFPCavityData Is Nothing Then
                                            For Each sFPCav As Feature In colCavitiesInFootprint
                                                oFPCavityData = New classes.CavityData(swApp, sFPCav, partDoc, LengthUnit)
                                                If oFPCavityData.PrepareCavityForRead Then
                                                    If oFPCavityData.CavityID = oFPCavityData.FootPrintID Then
                                                        Exit For
                                                    End If
                                                End If

                                            Next
                                        End If

                                    End If
                                    ' Only active undercuts are kept. Free9 receives the
                                    ' undercut's own CavityID and Rotation its AngleAlpha, and "?"
                                    ' replaces MachiningID when IsCalledFromCopyMultiple is set.
                                    For Each sUnderCut As Feature In collUnderCuts
                                        Dim oCavityDataUC As classes.CavityData = New classes.CavityData(swApp, sUnderCut, partDoc, LengthUnit)

                                        Dim oUC As New CUnderCut
                                        oCavityDataUC.PopulateCavityObject(oUC)
                                        If oCavityDataUC.IsActiveCavity Then
                                            If IsCalledFromCopyMultiple Then
                                                oUC.MachiningID = "?"
                                            End If
                                            oUC.Free9 = oCavityDataUC.CavityID
                                            oUC.Rotation = oCavityDataUC.AngleAlpha
                                            collectionUnderCutObjects.Add(oUC)
                                        End If
                                    Next
                                    ' O-ring grooves already come back as CavityData, not
                                    ' features, and are not filtered by activity. IsBuiltInOR is
                                    ' carried over explicitly.
                                    For Each oCavityDataOR As classes.CavityData In collOrings
                                        Dim orGroove As New CORing
                                        oCavityDataOR.PopulateCavityObject(orGroove)
                                        orGroove.IsBuiltInOR = oCavityDataOR.IsBulitInOR
                                        If IsCalledFromCopyMultiple Then
                                            orGroove.MachiningID = "?"
                                        End If

                                        collectionORingGrooveObjects.Add(orGroove)
                                    Next
                                    ' Slots are rebuilt the same way as undercuts. Each active one
                                    ' is also passed through ChangeSlotCPAccordingToOffset with
                                    ' the footprint's root data and the insertion point before it
                                    ' is stored.
                                    For Each sSlot As Feature In collSlotSketches
                                        Dim oCavityDataSL As classes.CavityData = New classes.CavityData(swApp, sSlot, partDoc, LengthUnit)

                                        Dim slotObj As New CSlot
                                        oCavityDataSL.PopulateCavityObject(slotObj)
                                        If oCavityDataSL.IsActiveCavity Then
                                            If IsCalledFromCopyMultiple Then
                                                slotObj.MachiningID = "?"
                                            End If
                                            slotObj.Free9 = oCavityDataSL.CavityID
                                            slotObj.Rotation = oCavityDataSL.AngleAlpha
                                            ChangeSlotCPAccordingToOffset(oFPCavityData, CType(slotObj, CSlot), oPoint)
                                            collectionSlotObjects.Add(CType(slotObj, CSlot))
                                        End If
                                    Next
                                    ' Orifices are gathered only for a move. The match trims and
                                    ' upper-cases both sides, so a Free1 of " c12 " matches a
                                    ' CavityID of "C12".
                                    If BCutCavity Then
                                        If collctnOrificeFeatures IsNot Nothing Then
                                            For Each oCavStruct As classes.CavityData In collctnOrificeFeatures

                                                If oCavStruct.Free1.ToUpperInvariant.Trim = oCavityData.CavityID.ToUpperInvariant.Trim Then
                                                    Dim oCavStructCopy As New CCavityStructure
                                                    ' Keyed by CavityID: the orifice feature goes to the
                                                    ' delete list, its emboss text into
                                                    ' collctnEngravings, and a CCavityStructure copy of
                                                    ' it into collectionOrificeObjects for CopyOrifice
                                                    ' to recreate.
                                                    collectionOrificeFeatures.Add(oCavStruct.swFeature, oCavStruct.CavityID)
                                                    ReadEmbossText(swApp, collctnEngravings, oCavStruct, partDoc)
                                                    CopyDataInStructureFromCavity(oCavStruct, oCavStructCopy)
                                                    collectionOrificeObjects.Add(oCavStructCopy, oCavStruct.CavityID)
                                                    oCavStructCopy = Nothing
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            ' Unlike the group branch, a cavity whose key is already in
                            ' collCavitiesWithOrifices is skipped entirely here.
                            oCavityData = New classes.CavityData(swApp, sCav, partDoc, LengthUnit)
                            If oCavityData.PrepareCavityForRead And Not collCavitiesWithOrifices.Contains("k" & "-" & oCavityData.PortApplicationName) Then
                                collCavitiesWithOrifices.Add(oCavityData.CavityID, "k" & "-" & oCavityData.PortApplicationName)
                                ' Same gathering as in the group branch; the collections are
                                ' replaced for this cavity, while the flags and object collections
                                ' keep what earlier cavities added.
                                collUnderCuts = oCavityData.GetAllUnderCutsAttachedToCavity
                                If collUnderCuts.Count > 0 Then bCopyAttachedUnderCuts = True
                                collOrings = oCavityData.GetAllORingGroovesAttachedToCavity
                                If collOrings.Count > 0 Then bCopyAttachedOrings = True
                                If IsCopyAttachedSlot Then
                                    If isVirtualCavity Then
                                        collSlotSketches = oCavityData.GetAllSlotsAttachedToThisCavityVM

                                    Else

                                        collSlotSketches = oCavityData.GetAllSlotSketchesAttachedToCavity
                                        If collSlotSketches.Count > 0 Then bCopyAttachedSlots = True
                                    End If


                                    ' Same one-time search for the footprint's root cavity as in
                                    ' the group branch.
                                    If oFPCavityData Is Nothing Then
                                        For Each sFPCav As Feature In colCavitiesInFootprint
                                            oFPCavityData = New classes.CavityData(swApp, sFPCav, partDoc, LengthUnit)
                                            If oFPCavityData.PrepareCavityForRead Then
                                                If oFPCavityData.CavityID = oFPCavityData.FootPrintID Then
                                                    Exit For
                                                End If
                                            End If

                                        Next
                                    End If

                                End If
                                ' Undercuts, O-rings and slots are rebuilt exactly as for group
                                ' faces, with the same "?" machining ID, Free9 and Rotation rules.
                                For Each sUnderCut As Feature In collUnderCuts
                                    Dim oCavityDataUC As classes.CavityData = New classes.CavityData(swApp, sUnderCut, partDoc, LengthUnit)


                                    Dim oUC As New CUnderCut
                                    oCavityDataUC.PopulateCavityObject(oUC)
                                    If oCavityDataUC.IsActiveCavity Then
                                        If IsCalledFromCopyMultiple Then
                                            oUC.MachiningID = "?"
                                        End If
                                        oUC.Free9 = oCavityDataUC.CavityID
                                        oUC.Rotation = oCavityDataUC.AngleAlpha
                                        collectionUnderCutObjects.Add(oUC)
                                    End If
                                Next
                                For Each oCavityDataOR As classes.CavityData In collOrings
                                    Dim orGroove As New CORing
                                    oCavityDataOR.PopulateCavityObject(orGroove)
                                    If IsCalledFromCopyMultiple Then
                                        orGroove.MachiningID = "?"
                                    End If
                                    orGroove.IsBuiltInOR = oCavityDataOR.IsBulitInOR
                                    collectionORingGrooveObjects.Add(orGroove)
                                Next
                                For Each sSlot As Feature In collSlotSketches
                                    Dim oCavityDataSL As classes.CavityData = New classes.CavityData(swApp, sSlot, partDoc, LengthUnit)

                                    Dim slotObj As New CSlot
                                    oCavityDataSL.PopulateCavityObject(slotObj)
                                    If oCavityDataSL.IsActiveCavity Then
                                        If IsCalledFromCopyMultiple Then
                                            slotObj.MachiningID = "?"
                                        End If
                                        slotObj.Free9 = oCavityDataSL.CavityID
                                        slotObj.Rotation = oCavityDataSL.AngleAlpha
                                        ' The slot offset is taken relative to the footprint root
                                        ' found above, not to the cavity that owns the slot.
                                        ChangeSlotCPAccordingToOffset(oFPCavityData, CType(slotObj, CSlot), oPoint)
                                        collectionSlotObjects.Add(CType(slotObj, CSlot))
                                    End If
                                Next
                                ' Orifice matching uses the same trimmed, case-insensitive
                                ' comparison as the group branch.
                                If BCutCavity Then
                                    If collctnOrificeFeatures IsNot Nothing Then
                                        For Each oCavStruct As classes.CavityData In collctnOrificeFeatures

                                            If oCavStruct.Free1.ToUpperInvariant.Trim = oCavityData.CavityID.ToUpperInvariant.Trim Then
                                                Dim oCavStructCopy As New CCavityStructure
                                                collectionOrificeFeatures.Add(oCavStruct.swFeature, oCavStruct.CavityID)
                                                ReadEmbossText(swApp, collctnEngravings, oCavStruct, partDoc)
                                                CopyDataInStructureFromCavity(oCavStruct, oCavStructCopy)
                                                collectionOrificeObjects.Add(oCavStructCopy, oCavStruct.CavityID)
                                                oCavStructCopy = Nothing
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next


                    'Checking If Any Embossing attached to any cavity in the footprint
                    Try
                        ' Embossings are gathered for a footprint whether or not it is being cut.
                        ' Any exception in this block is swallowed, which only leaves
                        ' collctnEngravings shorter.
                        Dim intNumberOfEmbossing As Int16 = 0
                        intNumberOfEmbossing = GetNumberOfEmbossings(partDoc)
                        If intNumberOfEmbossing > 0 Then
                            ' In virtual mode the stamp names come from the virtual reader, given
                            ' the footprint cavities, and bCopyAttachedEmboses stays False;
                            ' otherwise the real-feature check sets it.
                            If oMyCav.IsVirtual Then
                                layoutVariables.IsStampingAttachedToVirtualCavity(swApp, partDoc, oMyCav, collectionStampsAttachedToFP, LengthUnit, colCavitiesInFootprint)
                            Else
                                Dim isEmbossingAttachedToCavity As Boolean = layoutVariables.IsStampingAttachedToCavityOrFP(oMyCav, collectionStampsAttachedToFP)
                                If isEmbossingAttachedToCavity Then
                                    bCopyAttachedEmboses = True
                                End If
                            End If
                            If collectionStampsAttachedToFP.Count > 0 Then

                                ' Each stamp name is offered to every readable footprint cavity,
                                ' so collctnEngravings collects whatever
                                ' ReadEmbossTextAttachedToCavity finds for each name and cavity
                                ' pair.
                                For Each strEmbossingName As String In collectionStampsAttachedToFP
                                    For Each sCav As Feature In colCavitiesInFootprint

                                        oCavityData = New classes.CavityData(swApp, sCav, partDoc, LengthUnit)
                                        If oCavityData.PrepareCavityForRead Then
                                            ReadEmbossTextAttachedToCavity(swApp, collctnEngravings, oCavityData, partDoc, strEmbossingName)


                                        End If

                                    Next
                                Next
                            End If
                        End If
                        intNumberOfEmbossing = Nothing

                    Catch ex As Exception

                    End Try


                End If
            Else
                ' Single cavity: the key uses CavityType rather than PortApplicationName. The
                ' collection is still empty here, so this Add cannot collide.
                collCavitiesWithOrifices.Add(oMyCav.CavityID, "k" & "-" & oMyCav.CavityType)
                collUnderCuts = oMyCav.GetAllUnderCutsAttachedToCavity
                If collUnderCuts.Count > 0 Then bCopyAttachedUnderCuts = True
                collOrings = oMyCav.GetAllORingGroovesAttachedToCavity
                If collOrings.Count > 0 Then bCopyAttachedOrings = True
                If IsCopyAttachedSlot Then
                    If isVirtualCavity Then
                        collSlotSketches = oMyCav.GetAllSlotsAttachedToThisCavityVM

                    Else

                        collSlotSketches = oMyCav.GetAllSlotSketchesAttachedToCavity
                        If collSlotSketches.Count > 0 Then bCopyAttachedSlots = True
                    End If

                End If

                ' Here an undercut is populated only after it is found active, whereas the
                ' footprint branches populate first and test activity afterwards.
                For Each sCav As Feature In collUnderCuts
                    Dim oCavityDataUC As classes.CavityData = New classes.CavityData(swApp, sCav, partDoc, LengthUnit)
                    Dim oUC As New CUnderCut
                    If oCavityDataUC.IsActiveCavity Then
                        oCavityDataUC.PopulateCavityObject(oUC)
                        If IsCalledFromCopyMultiple Then
                            oUC.MachiningID = "?"
                        End If
                        oUC.Free9 = oCavityDataUC.CavityID
                        ' When ApparentFaceLocation is "E" or "F", AngleAlpha is kept as is. For
                        ' any other value, it is first passed through GetCorrectFPEnvelopeAngle
                        ' with True.
                        If oCavityDataUC.ApparentFaceLocation = "E" Or oCavityDataUC.ApparentFaceLocation = "F" Then
                            oUC.Rotation = oCavityDataUC.AngleAlpha
                        Else
                            oUC.Rotation = oCavityDataUC.GetCorrectFPEnvelopeAngle(oCavityDataUC.AngleAlpha, True)
                        End If

                        collectionUnderCutObjects.Add(oUC)
                    End If
                Next
                For Each oCavityDataOR As classes.CavityData In collOrings
                    Dim orGroove As New CORing

                    oCavityDataOR.PopulateCavityObject(orGroove)
                    orGroove.IsBuiltInOR = oCavityDataOR.IsBulitInOR
                    If IsCalledFromCopyMultiple Then
                        orGroove.MachiningID = "?"
                    End If
                    collectionORingGrooveObjects.Add(orGroove)

                Next
                ' The activity test reads oSlot.IsActive from the populated slot object, and the
                ' offset reference is the source cavity itself.
                For Each sCav As Feature In collSlotSketches
                    Dim oCavityDataSL As classes.CavityData = New classes.CavityData(swApp, sCav, partDoc, LengthUnit)
                    Dim oSlot As New CSlot
                    oCavityDataSL.PopulateCavityObject(oSlot)
                    If oSlot.IsActive Then
                        If IsCalledFromCopyMultiple Then
                            oSlot.MachiningID = "?"
                        End If
                        oSlot.Free9 = oCavityDataSL.CavityID
                        oSlot.Rotation = oCavityDataSL.AngleAlpha
                        ChangeSlotCPAccordingToOffset(oMyCav, CType(oSlot, CSlot), oPoint)
                        collectionSlotObjects.Add(CType(oSlot, CSlot))
                    End If
                Next
                ' For a single cavity, embossings and orifices are gathered only when cutting.
                ' Emboss errors are swallowed just as in the footprint branch.
                If BCutCavity Then
                    Try



                        Dim intNumberOfEmbossing As Int16 = 0
                        intNumberOfEmbossing = GetNumberOfEmbossings(partDoc)
                        If intNumberOfEmbossing > 0 Then
                            If oMyCav.IsVirtual Then
                                layoutVariables.IsStampingAttachedToVirtualCavity(swApp, partDoc, oMyCav, collectionStampsAttachedToFP, LengthUnit)
                            Else

                                Dim isEmbossingAttachedToCavity As Boolean = layoutVariables.IsStampingAttachedToCavityOrFP(oMyCav, collectionStampsAttachedToFP)
                                If isEmbossingAttachedToCavity Then
                                    bCopyAttachedEmboses = True
                                End If
                            End If
                            If collectionStampsAttachedToFP.Count > 0 Then

                                For Each strEmbossingName As String In collectionStampsAttachedToFP

                                    ReadEmbossTextAttachedToCavity(swApp, collctnEngravings, oMyCav, partDoc, strEmbossingName)


                                Next
                            End If
                        End If

                        intNumberOfEmbossing = Nothing

                    Catch ex As Exception

                    End Try
                    If collctnOrificeFeatures IsNot Nothing Then
                        For Each oCavStruct As classes.CavityData In collctnOrificeFeatures

                            ' This comparison is exact, without the trimming and upper-casing used
                            ' in the footprint branches, so " c12 " would not match "C12" here.
                            If oCavStruct.Free1 = oMyCav.CavityID Then
                                Dim oCavStructCopy As New CCavityStructure
                                collectionOrificeFeatures.Add(oCavStruct.swFeature, oCavStruct.CavityID)
                                ReadEmbossText(swApp, collctnEngravings, oCavStruct, partDoc)
                                CopyDataInStructureFromCavity(oCavStruct, oCavStructCopy)
                                collectionOrificeObjects.Add(oCavStructCopy, oCavStruct.CavityID)
                                oCavStructCopy = Nothing
                            End If
                        Next
                    End If
                End If
            End If
        End If
        oMyCav = Nothing

        ' Runs only when the caller passed no structure. A supplied oCavityStruct is used exactly
        ' as given, with no reading from oCav.
        If oCavityStruct Is Nothing Then




            oCavityData = New classes.CavityData(swApp, oCav, partDoc, LengthUnit)
            If oCavityData.PrepareCavityForRead Then

                'Read old data in structure for pasting
                oCavityStruct = New CCavityStructure
                ' A move keeps the source data unchanged. A copy passes True in the fourth
                ' argument, may replace CavityIDMachining with "?", and sets FootPrintID to the
                ' copy's own CavityID.
                If BCutCavity Then
                    CopyDataInStructureFromCavity(oCavityData, oCavityStruct)
                Else
                    CopyDataInStructureFromCavity(oCavityData, oCavityStruct, , True)

                    'If copying from Patch Model command
                    If IsCalledFromCopyMultiple Then
                        oCavityStruct.CavityIDMachining = "?"
                    End If
                    oCavityStruct.FootPrintID = oCavityStruct.CavityID
                End If


                ' Footprints also record their rotation in FPEnvelopeAngle, and their member
                ' cavities are read into oFPStruct. The last PopulateFPDataNew argument is False
                ' for a move and True for a copy.
                If oCavityData.IsFootPrint = True Then
                    oCavityStruct.FPEnvelopeAngle = oCavityData.GetFootprintRotationAngle
                    oFPStruct = New CCavityStructs
                    If BCutCavity Then

                        PopulateFPDataNew(swApp, partDoc, oCavityData, oFPStruct, LengthUnit, False, False)
                    Else

                        PopulateFPDataNew(swApp, partDoc, oCavityData, oFPStruct, LengthUnit, False, True)
                        ' oFPStruct is 1-based. On a copy, every member is re-pointed at the new
                        ' footprint's CavityID.
                        For i As Integer = 1 To oFPStruct.Count

                            If IsCalledFromCopyMultiple Then
                                oFPStruct(i).CavityIDMachining = "?"
                            End If
                            oFPStruct(i).FootPrintID = oCavityStruct.CavityID

                        Next



                    End If

                End If
            End If


        End If

        ' Nothing could be read and nothing was supplied. Only the lock needs undoing, because
        ' display and tree updates have not been suspended yet.
        If oCavityStruct Is Nothing Then
            partDoc.UnLock()
            Exit Function
        End If
        ' Single-cavity branch. The Else further down handles footprints with the same overrides
        ' but its own insertion routes.
        If oCavityStruct.IsFootPrint = False Then
            ' For "DH" and "PORT" only Port1 is renamed. For "CV", each port whose diameter
            ' evaluates to 0 while its depth does not gets the new net name.
            If NewCavityNetname <> "" Then


                If oCavityStruct.CavityType.ToUpperInvariant = "DH" Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                ElseIf oCavityStruct.CavityType.ToUpperInvariant = "PORT" Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                ElseIf oCavityStruct.CavityType.ToUpperInvariant = "CV" Then
                    ' Example: Port2Diameter evaluating to 0 and Port2Depth to 12 renames Port2;
                    ' Port3Diameter evaluating to 8 leaves Port3 as it was.
                    If evaluateCircleDia(oCavityStruct.Port1Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port1Depth) <> 0 Then
                        oCavityStruct.Port1NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port2Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port2Depth) <> 0 Then
                        oCavityStruct.Port2NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port3Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port3Depth) <> 0 Then
                        oCavityStruct.Port3NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port4Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port4Depth) <> 0 Then
                        oCavityStruct.Port4NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port5Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port5Depth) <> 0 Then
                        oCavityStruct.Port5NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port6Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port6Depth) <> 0 Then
                        oCavityStruct.Port6NetName = NewCavityNetname
                    End If

                End If


            End If

            ' The depth and diameter override goes to Circle0 when Circle1Dia is empty, otherwise
            ' to Circle12 when Circle12Dia is set. With Circle1Dia set and Circle12Dia empty,
            ' nothing changes.
            If NewCavityDepth > 0 Then
                If oCavityStruct.Circle1Dia = "" Then
                    oCavityStruct.Circle0Depth = CStr(NewCavityDepth)
                    oCavityStruct.Circle0Dia = NewCavityDia
                ElseIf oCavityStruct.Circle12Dia <> "" Then
                    oCavityStruct.Circle12Depth = CStr(NewCavityDepth)
                    oCavityStruct.Circle12Dia = NewCavityDia
                End If
            End If

            ' Suspends redraw and the feature tree while the SolidWorks API adds entities straight
            ' to the database without displaying them. Each path below reverses these settings.
            oModelView.SuppressWaitCursorDuringRedraw = False
            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False

            oModelView.EnableGraphicsUpdate = False
            ' differUpdate holds off browser refreshes until the insertion is finished; it is
            ' cleared again before UpdateBrowser is called.
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.differUpdate = True

            End If

            If BCutCavity Then
                ' A safe entity survives the rebuild that deleting the source triggers, so the
                ' target face can be recovered from it afterwards.
                oEntity = CType(oface, Entity)
                oEntity = oEntity.GetSafeEntity


                ' The source is deleted before insertion so that a move does not leave the old
                ' cavity behind. The Boolean result is not acted on.
                If layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oCav, True, True, BCutCavity) Then
                End If
                If BCutCavity Then
                    For Each oCavity As Feature In collectionOrificeFeatures
                        If layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oCavity, True, True, BCutCavity) Then
                        End If
                    Next
                End If
                collectionOrificeFeatures = Nothing
                ' The target face is taken back from the safe entity, because the original face
                ' reference may not outlive the deletions.
                oface = CType(oEntity, Face2)
            End If
            ' Virtual insertion: port information is adjusted and the component ID set before
            ' VirtualFootprint inserts the cavity at oPoint with the current FootPrintRotation.
            If IsVirtualCavity Then
                changePortInformation(oCavityStruct)
                oCavityStruct.ComponentID = strComponentFootprintID
                Dim ovirtualCavityCopy As New VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct)
                If Not ovirtualCavityCopy Is Nothing Then
                    ovirtualCavityCopy.ComponetID = strComponentFootprintID
                    ovirtualCavityCopy.InsertCavity(oface, oPoint, FootPrintRotation, True)
                End If
                ovirtualCavityCopy = Nothing

                ' The new parent is looked up first as "<componentID>-<CavityType>", then as
                ' "<componentID>" alone.
                oParentFtr = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)
                If oParentFtr Is Nothing Then
                    oParentFtr = partDoc.FeatureByName(strComponentFootprintID)
                End If
                Try
                    ' Undercuts and O-rings share one Try with slots, so an exception in
                    ' CopyUCAndOrings also skips CopySlots; the message is shown under "MDTools".
                    CopyUCAndOrings(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionUnderCutObjects, collectionORingGrooveObjects, True, BCutCavity)
                    CopySlots(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionSlotObjects, BCutCavity)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                ' Engravings and orifices are recreated only for a move. Engraving errors are
                ' ignored, while orifice errors are shown.
                If BCutCavity Then
                    Try

                        CopyEngravings(CType(oParentFtr, Feature), oface, collctnEngravings)
                    Catch ex As Exception
                    End Try
                End If
                If BCutCavity Then
                    Try
                        CopyOrifice(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionOrificeObjects, collctnEngravings, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                End If


                ' UI settings are restored before UnLock, and the rebuild runs after it.
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.UnLock()
                partDoc.EditRebuild3()
                Try

                    ' After a move the browser is refreshed only when BrowserGroupByFace is set;
                    ' after a copy it is always refreshed.
                    If BCutCavity = True Then

                        If layoutVariables.BrowserGroupByFace Then
                            If Not objMDToolsBrowser Is Nothing Then
                                objMDToolsBrowser.differUpdate = False
                            End If
                            If Not objMDToolsBrowser Is Nothing Then
                                objMDToolsBrowser.UpdateBrowser()
                            End If
                        End If
                    Else
                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.differUpdate = False
                        End If
                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.UpdateBrowser()
                        End If

                    End If
                Catch ex As Exception
                End Try

                ' The virtual path ends here, so it skips the feature-error repair, envelope
                ' creation and StoreChangeIdentifier below.
                Exit Function
            Else
                Try
                    ' A failure to set ComponentID is ignored and insertion continues.
                    oCavityStruct.ComponentID = strComponentFootprintID
                Catch
                End Try
                ' Axis planes are created before insertion, which the creation routines below
                ' follow.
                CreateAxisPlanes()
                ' Example: component ID "C7" and PortApplicationName "P" give Attname "AttC7-P".
                Attname = "Att" & strComponentFootprintID & "-" & oCavityStruct.PortApplicationName
                Dim bCavIsInserted As Boolean = False
                ' CavityVersion is compared as text, character by character, so "5.1" passes the
                ' first test while "5.0" falls to the "2.0" test. A version matching neither
                ' leaves bCavIsInserted False.
                If CavityVersion > "5.0" Then
                    ' Above "5.0", a positive AngleBeta or the IsFeatureFailedCCR flag selects
                    ' CreateCavityFromStructureData; otherwise the hole-based routine is used.
                    If (oCavityStruct.AngleBeta > 0 Or IsFeatureFailedCCR) And Not oCavityStruct.IsFootPrint Then
                        bCavIsInserted = CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname)
                    Else
                        bCavIsInserted = CreateCavityFromStructureDataHole(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname)
                    End If
                ElseIf CavityVersion > "2.0" Then
                    bCavIsInserted = CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname)
                End If

                ' Failed insertion: the UI is restored, the part unlocked and the browser
                ' refreshed, without any rebuild, attachment copy or change record.
                If bCavIsInserted = False Then
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    partDoc.UnLock()

                    Try

                        If BCutCavity = True Then

                            If layoutVariables.BrowserGroupByFace Then
                                If Not objMDToolsBrowser Is Nothing Then
                                    objMDToolsBrowser.differUpdate = False
                                End If
                                If Not objMDToolsBrowser Is Nothing Then
                                    objMDToolsBrowser.UpdateBrowser()
                                End If
                            End If
                        Else
                            If Not objMDToolsBrowser Is Nothing Then
                                objMDToolsBrowser.differUpdate = False
                            End If
                            If Not objMDToolsBrowser Is Nothing Then
                                objMDToolsBrowser.UpdateBrowser()
                            End If

                        End If

                    Catch ex As Exception
                    End Try

                    Exit Function

                End If
                ' The parent is found by "<componentID>-<CavityType>"; the bare component ID is
                ' tried only after the repair step.
                oParentFtr = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)
                Try
                    If Not oParentFtr Is Nothing Then
                        Dim cCavLayoutVariable As New classes.LayoutVariables(swApp, partDoc)
                        ' A parent feature in error gets the shift-or-increase repair under its
                        ' own name and is recoloured. Otherwise GetFeatureFailedInBlock may name a
                        ' failed feature to repair, and it sets sUnSuppressSketches ByRef.
                        If oParentFtr.GetErrorCode() <> 0 Then
                            cCavLayoutVariable.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oParentFtr, oParentFtr.Name)

                            Dim oColor As New Coloring(swApp, partDoc, LengthUnit)
                            Dim bColored As Boolean = oColor.ColorCavityWithCavityObject(oParentFtr)

                            If bColored Then
                            End If
                        Else
                            Dim sUnSuppressSketches As Boolean = False
                            Dim sFeatureFailedInBlock As String = cCavLayoutVariable.GetFeatureFailedInBlock(swApp, partDoc, sUnSuppressSketches)
                            If sFeatureFailedInBlock IsNot Nothing And sFeatureFailedInBlock <> "" Then
                                cCavLayoutVariable.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oParentFtr, sFeatureFailedInBlock, sUnSuppressSketches)

                                Dim oColor As New Coloring(swApp, partDoc, LengthUnit)
                                Dim bColored As Boolean = oColor.ColorCavityWithCavityObject(oParentFtr)

                                If bColored Then
                                End If
                            End If
                        End If
                        cCavLayoutVariable = Nothing

                    End If
                Catch
                End Try

                If oParentFtr Is Nothing Then
                    oParentFtr = partDoc.FeatureByName(strComponentFootprintID)
                End If


                Try
                    CopyUCAndOrings(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionUnderCutObjects, collectionORingGrooveObjects, True, BCutCavity)
                    CopySlots(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionSlotObjects, BCutCavity)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                If BCutCavity Then
                    Try
                        CopyEngravings(CType(oParentFtr, Feature), oface, collctnEngravings)
                    Catch ex As Exception
                    End Try
                End If
                If BCutCavity Then
                    Try
                        CopyOrifice(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionOrificeObjects, collctnEngravings, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                End If

                ' UI settings are restored here, but the lock stays until UnLock after the If
                ' block, which is followed by a rebuild.
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True


                ' The parent is re-read by its type-suffixed name, and the envelope and error
                ' check after the If block use this value.
                oParentFtr = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)

            End If
        Else

            ' Footprint branch: the stored envelope angle becomes FootPrintRotation, which both
            ' the virtual insertion and RotateFootprintByAngle read.
            FootPrintRotation = evaluateCircleDia(oCavityStruct.FPEnvelopeAngle)

            If NewCavityDepth > 0 Then
                If oCavityStruct.Circle1Dia = "" Then
                    oCavityStruct.Circle0Depth = CStr(NewCavityDepth)
                    oCavityStruct.Circle0Dia = NewCavityDia
                ElseIf oCavityStruct.Circle12Dia <> "" Then
                    oCavityStruct.Circle12Depth = CStr(NewCavityDepth)
                    oCavityStruct.Circle12Dia = NewCavityDia
                End If
            End If
            If NewCavityNetname <> "" Then


                If oCavityStruct.CavityType.ToUpperInvariant = "DH" Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                ElseIf oCavityStruct.CavityType.ToUpperInvariant = "PORT" Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                ElseIf CommonFunctions.UCaseN(oCavityStruct.CavityType) = "CV" Then
                    If evaluateCircleDia(oCavityStruct.Port1Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port1Depth) <> 0 Then
                        oCavityStruct.Port1NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port2Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port2Depth) <> 0 Then
                        oCavityStruct.Port2NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port3Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port3Depth) <> 0 Then
                        oCavityStruct.Port3NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port4Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port4Depth) <> 0 Then
                        oCavityStruct.Port4NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port5Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port5Depth) <> 0 Then
                        oCavityStruct.Port5NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port6Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port6Depth) <> 0 Then
                        oCavityStruct.Port6NetName = NewCavityNetname
                    End If

                End If
            End If

            ' Same suspension as the single-cavity branch, except that browser deferral is
            ' switched on only when cutting.
            oModelView.SuppressWaitCursorDuringRedraw = False
            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False

            oModelView.EnableGraphicsUpdate = False
            ' A moved footprint deletes its source, and outside virtual mode also the orifice
            ' features. When BrowserGroupByFace is set, the browser is refreshed right after the
            ' deletion.
            If BCutCavity Then
                If Not objMDToolsBrowser Is Nothing Then
                    objMDToolsBrowser.differUpdate = True

                End If
                oEntity = CType(oface, Entity)
                oEntity = oEntity.GetSafeEntity


                If layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oCav, True, True, BCutCavity) Then
                End If
                If BCutCavity And Not IsVirtualCavity Then

                    For Each oCavity As Feature In collectionOrificeFeatures
                        If layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oCavity, True, True, BCutCavity) Then
                        End If
                    Next
                End If
                Try

                    If layoutVariables.BrowserGroupByFace Then
                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.differUpdate = False
                        End If
                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.UpdateBrowser()
                        End If
                    End If

                Catch ex As Exception
                End Try
                oface = CType(oEntity, Face2)

            End If

            If IsVirtualCavity Then
                ' The 1-based oFPStruct is turned into the zero-based array VirtualFootprint
                ' takes. Example: Count 3 gives newFPStruct(0..2), each re-pointed at the main
                ' CavityID. The array stays Nothing when oFPStruct is Nothing.
                Dim newFPStruct() As CCavityStructure
                If Not (oFPStruct Is Nothing) And oCavityStruct.IsFootPrint Then
                    For i As Integer = 1 To oFPStruct.Count
                        Dim nCavStruct As New CCavityStructure
                        nCavStruct = oFPStruct(i)
                        ReDim Preserve newFPStruct(i - 1)
                        nCavStruct.FootPrintID = oCavityStruct.CavityID
                        changePortInformation(nCavStruct)
                        newFPStruct(i - 1) = nCavStruct

                    Next
                End If
                changePortInformation(oCavityStruct)

                oCavityStruct.FootPrintID = oCavityStruct.CavityID
                oCavityStruct.ComponentID = strComponentFootprintID
                Dim ovirtualCavityCopy As New VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, newFPStruct)
                If Not ovirtualCavityCopy Is Nothing Then
                    ovirtualCavityCopy.ComponetID = strComponentFootprintID
                    ovirtualCavityCopy.InsertCavity(oface, oPoint, FootPrintRotation, True)
                    If oCavityStruct.IsFootPrint Then
                        ' For a footprint the parent is looked up as "<id>-<PortApplicationName>",
                        ' then "<id>-<CavityType>", then "<id>".
                        oParentFtr = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)

                    End If

                End If
                If oParentFtr Is Nothing Then
                    oParentFtr = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)

                End If
                If oParentFtr Is Nothing Then
                    oParentFtr = partDoc.FeatureByName(strComponentFootprintID)
                End If
                Try
                    CopyUCAndOrings(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionUnderCutObjects, collectionORingGrooveObjects, True, BCutCavity)
                    CopySlots(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionSlotObjects, BCutCavity)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try
                If BCutCavity Then
                    Try
                        CopyEngravings(CType(oParentFtr, Feature), oface, collctnEngravings)
                    Catch ex As Exception
                    End Try
                End If
                If BCutCavity Then
                    Try
                        CopyOrifice(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionOrificeObjects, collctnEngravings, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                End If

                ' On a manifold part the cavities are suppressed and circles drawn, with the third
                ' argument True only outside virtual mode. The virtual variant below runs
                ' regardless of the manifold check.
                If isManifold Then
                    If IsVirtualCavity Then
                        SuppressCavityAndDrawCircle(oCavityStruct, oFPStruct, False, LengthUnit)
                    Else
                        SuppressCavityAndDrawCircle(oCavityStruct, oFPStruct, True, LengthUnit)
                    End If


                End If
                SuppressCavityAndDrawCircleVirtual(oCavityStruct, oFPStruct, LengthUnit)
                ovirtualCavityCopy = Nothing

                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.UnLock()
                partDoc.EditRebuild3()
                Try

                    If BCutCavity = True Then

                        If layoutVariables.BrowserGroupByFace Then
                            If Not objMDToolsBrowser Is Nothing Then
                                objMDToolsBrowser.differUpdate = False
                            End If
                            If Not objMDToolsBrowser Is Nothing Then
                                objMDToolsBrowser.UpdateBrowser()
                            End If
                        End If
                    Else
                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.differUpdate = False
                        End If
                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.UpdateBrowser()
                        End If

                    End If
                Catch ex As Exception
                End Try

                ' The virtual footprint path also returns early, skipping the repair, envelope and
                ' change-record steps.
                Exit Function

            Else
                CreateAxisPlanes()

                Attname = "Att" & strComponentFootprintID & "-" & oCavityStruct.PortApplicationName
                Dim bCavIsInserted As Boolean = False
                ' bInsertAsCavity becomes True when the footprint or any member has a positive
                ' AngleBeta; the first such member ends the scan.
                Dim bInsertAsCavity As Boolean = False
                If oCavityStruct.AngleBeta > 0 Then

                    bInsertAsCavity = True

                End If
                If bInsertAsCavity = False Then
                    If Not (oFPStruct Is Nothing) Then

                        For i As Int16 = 1 To oFPStruct.Count
                            If oFPStruct(i).AngleBeta > 0 Then
                                bInsertAsCavity = True
                                Exit For
                            End If
                        Next
                    End If

                End If
                ' Same text comparison of CavityVersion as in the single-cavity branch; oFPStruct
                ' is passed along so the members are inserted too.
                If CavityVersion > "5.0" Then


                    If bInsertAsCavity = True And Not oCavityStruct.IsFootPrint Then
                        bCavIsInserted = CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFPStruct)
                    Else

                        bCavIsInserted = CreateCavityFromStructureDataHole(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFPStruct)
                    End If
                ElseIf (CavityVersion > "2.0") Then

                    bCavIsInserted = CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFPStruct)
                End If
                If bCavIsInserted = False Then
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    partDoc.UnLock()
                    Try

                        If BCutCavity = True Then

                            If layoutVariables.BrowserGroupByFace Then
                                If Not objMDToolsBrowser Is Nothing Then
                                    objMDToolsBrowser.differUpdate = False
                                End If
                                If Not objMDToolsBrowser Is Nothing Then
                                    objMDToolsBrowser.UpdateBrowser()
                                End If
                            End If
                        Else
                            If Not objMDToolsBrowser Is Nothing Then
                                objMDToolsBrowser.differUpdate = False
                            End If
                            If Not objMDToolsBrowser Is Nothing Then
                                objMDToolsBrowser.UpdateBrowser()
                            End If

                        End If
                    Catch ex As Exception
                    End Try
                    Exit Function

                End If
                ' A footprint's parent carries PortApplicationName in its name rather than
                ' CavityType.
                If oCavityStruct.IsFootPrint Then
                    oParentFtr = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                End If
                Try
                    If Not oParentFtr Is Nothing Then
                        Dim cCavLayoutVariable As New classes.LayoutVariables(swApp, partDoc)
                        If oParentFtr.GetErrorCode() <> 0 Then
                            cCavLayoutVariable.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oParentFtr, oParentFtr.Name)

                            ' After repair, the feature is recoloured only when its type name is
                            ' "AdvHoleWzd".
                            Dim oFeature As Feature = swApp.ActiveDoc.FeatureByName(oParentFtr.swFeature.Name)
                            If oFeature.GetTypeName.Trim.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                Dim oColor As New Coloring(swApp, partDoc, LengthUnit)
                                Dim bColored As Boolean = oColor.ColorCavityWithCavityObject(oParentFtr)

                                If bColored Then
                                End If
                            End If
                            oFeature = Nothing
                        Else
                            Dim sUnSuppressSketches As Boolean = False
                            Dim sFeatureFailedInBlock As String = cCavLayoutVariable.GetFeatureFailedInBlock(swApp, partDoc, sUnSuppressSketches)
                            If sFeatureFailedInBlock IsNot Nothing And sFeatureFailedInBlock <> "" Then
                                cCavLayoutVariable.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oParentFtr, sFeatureFailedInBlock, sUnSuppressSketches)

                                Dim oFeature As Feature = swApp.ActiveDoc.FeatureByName(oParentFtr.swFeature.Name)
                                If oFeature.GetTypeName.Trim.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                    Dim oColor As New Coloring(swApp, partDoc, LengthUnit)
                                    Dim bColored As Boolean = oColor.ColorCavityWithCavityObject(oParentFtr)

                                    If bColored Then
                                    End If
                                End If
                                oFeature = Nothing
                            End If
                        End If
                        cCavLayoutVariable = Nothing

                    End If
                Catch
                End Try
                If oParentFtr Is Nothing Then
                    oParentFtr = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)
                End If
                If oParentFtr Is Nothing Then
                    oParentFtr = partDoc.FeatureByName(strComponentFootprintID)
                End If
                Try
                    CopyUCAndOrings(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionUnderCutObjects, collectionORingGrooveObjects, True, BCutCavity)
                    CopySlots(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionSlotObjects, BCutCavity)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                ' Example: FootPrintRotation 90, a parent that is not "AdvHoleWzd" and
                ' CavityVersion "5.2" cause a rotation by "90". Version 6 or above, or a Hole
                ' Wizard parent, skips it.
                If Not oParentFtr Is Nothing And Not IsVirtualCavity Then
                    Dim oForientParent As Feature = CType(oParentFtr, Feature)
                    If FootPrintRotation <> 0 And Not (oForientParent.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Or CommonFunctions.EvaluateToDoubleT(oCavityStruct.CavityVersion) >= 6) Then
                        RotateFootprintByAngle(swApp, partDoc, oParentFtr, CStr(FootPrintRotation))
                    End If
                End If
                If BCutCavity Then
                    Try
                        CopyEngravings(CType(oParentFtr, Feature), oface, collctnEngravings)
                    Catch ex As Exception
                    End Try
                End If
                If BCutCavity Then
                    Try
                        CopyOrifice(collCavitiesWithOrifices, CType(oParentFtr, Feature), collectionOrificeObjects, collctnEngravings, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                End If

                ' Same manifold handling as the virtual footprint path, but without the
                ' unconditional virtual suppression call.
                If isManifold Then
                    If IsVirtualCavity Then
                        SuppressCavityAndDrawCircle(oCavityStruct, oFPStruct, False, LengthUnit)
                    Else
                        SuppressCavityAndDrawCircle(oCavityStruct, oFPStruct, True, LengthUnit)
                    End If

                End If
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True
            End If
        End If

        ' Reached only by the non-virtual successful paths, which restored the UI but kept the
        ' lock until now.
        partDoc.UnLock()
        partDoc.EditRebuild3()
        oEntity = Nothing
        ' An envelope is built only for a plain cavity or a footprint's root (CavityID equal to
        ' FootPrintID, ignoring case), never for a plain "BH" cavity, and only when Free9 holds
        ' text. Free9 is handed to CreateEnvelope.
        If oCavityStruct.IsFootPrint = False Or oCavityStruct.CavityID.ToLowerInvariant = oCavityStruct.FootPrintID.ToLowerInvariant Then
            If oCavityStruct.CavityType.ToLowerInvariant <> "BH".ToLowerInvariant Or oCavityStruct.IsFootPrint Then
                If oCavityStruct.Free9 Is Nothing Then
                    oCavityStruct.Free9 = String.Empty
                End If
                If oCavityStruct.Free9 <> String.Empty Then
                    Dim oCreateEnvelope As New VESTAssyEnvelope980.CreateEnvelope(swApp, partDoc, LengthUnit)
                    oCreateEnvelope.CreateEnvelope(oParentFtr, oCavityStruct.Free9)
                    oCreateEnvelope = Nothing
                End If
            End If
        End If
        ' The same browser refresh rule as the early exits. Finally always clears differUpdate,
        ' even if the refresh throws.
        Try


            If BCutCavity = True Then

                If layoutVariables.BrowserGroupByFace Then
                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.differUpdate = False
                    End If
                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.UpdateBrowser()
                    End If
                End If
            Else
                If Not objMDToolsBrowser Is Nothing Then
                    objMDToolsBrowser.differUpdate = False
                End If
                If Not objMDToolsBrowser Is Nothing Then
                    objMDToolsBrowser.UpdateBrowser()
                End If

            End If
        Catch ex As Exception
        Finally
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.differUpdate = False
            End If
        End Try
        Try
            Dim cBoolError As Boolean = True
            ' GetErrorCode2 fills cBoolError with whether the error is only a warning. Real errors
            ' get the centre-point shift and a recolour. This call shares one Try with the change
            ' record, so an exception here skips StoreChangeIdentifier too.
            If oParentFtr.GetErrorCode2(cBoolError) <> 0 Then
                If Not cBoolError Then
                    Dim oLayoutVariables As New classes.LayoutVariables(swApp, partDoc)
                    oLayoutVariables.ShiftCavityCenterPointToResolveFeatureError(oParentFtr, LengthUnit)
                    oLayoutVariables = Nothing
                    Dim oColor As New Coloring(swApp, partDoc, LengthUnit)
                    oColor.ColorCavityWithCavityObject(oParentFtr)
                    oColor = Nothing
                End If
            End If
            ' A copy is recorded as RemoveReplace and a move as Copy. Free6 equal to "1" and a
            ' positive AngleBeta each become flags, and the emboss flag is passed only for a move.
            If BCutCavity = False Then
                If Not oCavityStruct Is Nothing Then
                    DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.RemoveReplace, oCavityStruct.IsFootPrint, CBool(IIf(oCavityStruct.Free6 = "1", True, False)), CBool(IIf(oCavityStruct.AngleBeta > 0, True, False)), False, False, bCopyAttachedUnderCuts, _
                                                                 False, bCopyAttachedOrings)
                Else
                    DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.RemoveReplace, False, False, False, False, False, bCopyAttachedUnderCuts, _
                                        False, bCopyAttachedOrings)
                End If
            Else
                If Not oCavityStruct Is Nothing Then
                    DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.Copy, oCavityStruct.IsFootPrint, CBool(IIf(oCavityStruct.Free6 = "1", True, False)), CBool(IIf(oCavityStruct.AngleBeta > 0, True, False)), False, False, bCopyAttachedUnderCuts, _
                                                                 bCopyAttachedEmboses, bCopyAttachedOrings)
                Else
                    DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.Copy, False, False, False, False, False, bCopyAttachedUnderCuts, _
                                        bCopyAttachedEmboses, bCopyAttachedOrings)
                End If

            End If
        Catch ex As Exception

        End Try
        oParentFtr = Nothing

    End Function


End Class
