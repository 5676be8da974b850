' Exchanges two placed cavities (or footprints) in a SolidWorks part by reading both, deleting
' both and rebuilding each at the face and point passed for it, then restoring what was attached
' to them. Data flows from the two features into CavityData readers, then into CCavityStructure
' copies and shared collections of O-rings, undercuts, boring data and engravings. All of this is
' gathered before deletion, because the original features are gone once rebuilding starts.
' Rebuilding uses either the virtual-footprint path or the structure-data creation methods, and it
' relies on class-level state such as layoutVariables, strComponentFootprintID and bIsFootprint.
' Every exit after the document is locked restores the feature tree, graphics and add-to-database
' settings, and then unlocks the document.
Imports VESTCavityStructure980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTVirtualFeature980
Imports VESTReadCavityData980.DrawingAnnotations
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.classes

Imports VESTDRC980
Imports WindowsFormsIntegration
Imports system.windows.forms
Imports CavityXSectionControl980
Imports VESTColorCavity980
Imports VestLocalization

Partial Public Class CavityByRevolution

#Region "Swap Two Cavities"

    ''' <summary>
    ''' FaceObj1 and FacePoint1 are where cavity 1 is rebuilt, and FaceObj2 and FacePoint2 are where
    ''' cavity 2 is rebuilt. All six arguments are ByRef: on return the cavity features are Nothing,
    ''' and the faces are the safe entities taken before deletion, possibly exchanged if the
    ''' put-back path ran.
    ''' </summary>
    Public Function SwapTwoCavities(ByRef CavityObj1 As Feature, ByRef FacePoint1 As MathPoint, ByRef FaceObj1 As Face2, ByRef CavityObj2 As Feature, ByRef FacePoint2 As MathPoint, ByRef FaceObj2 As Face2) As Boolean

        ' Both readers are built before anything is changed, so an invalid selection stops the
        ' swap with the model untouched.
        Dim CavityData1 As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, CavityObj1, partDoc, LengthUnit)
        Dim CavityData2 As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, CavityObj2, partDoc, LengthUnit)
        ' A cavity that cannot be prepared for reading shows one message and leaves; nothing has
        ' been deleted at this point.
        If Not CavityData1.PrepareCavityForRead() Then
            MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), MsgBoxStyle.Critical, "MDTools")
            Exit Function
        End If
        If Not CavityData2.PrepareCavityForRead() Then
            MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), MsgBoxStyle.Critical, "MDTools")
            Exit Function
        End If

        ' Any exception raised while checking preferred faces is swallowed. Checking then stops,
        ' and the swap goes on without asking the user.
        Try
            If Not CommonFunctions.IsOnPreferredFace(CavityData2.ApparentFaceLocation, CavityData1.PreferredFaces) Then
                Dim message As String = resManager.GetString("SelectedfaceinnotpreferredtoinsertthisCavity1") & " " & resManager.GetString("AS1") & " " & CavityData1.ComponentID & "."
                message &= vbNewLine & vbNewLine & resManager.GetString("PreferredFaces") & resManager.GetString("AS1")
                message &= vbNewLine & CommonFunctions.PreferredFaces(CavityData1.PreferredFaces)
                message &= vbNewLine & vbNewLine & resManager.GetString("DoYouWantToContinue")
                ' Any answer other than Yes cancels the whole swap, still before any deletion.
                If Not MsgBox(message, MsgBoxStyle.YesNo + MsgBoxStyle.Information, "MDTools") = MsgBoxResult.Yes Then
                    Exit Function
                End If
            End If
            If Not CommonFunctions.IsOnPreferredFace(CavityData1.ApparentFaceLocation, CavityData2.PreferredFaces) Then
                Dim message As String = resManager.GetString("SelectedfaceinnotpreferredtoinsertthisCavity1") & " " & resManager.GetString("AS1") & " " & CavityData2.ComponentID & "."
                message &= vbNewLine & vbNewLine & resManager.GetString("PreferredFaces") & resManager.GetString("AS1")
                message &= vbNewLine & CommonFunctions.PreferredFaces(CavityData2.PreferredFaces)
                message &= vbNewLine & vbNewLine & resManager.GetString("DoYouWantToContinue")
                If Not MsgBox(message, MsgBoxStyle.YesNo + MsgBoxStyle.Information, "MDTools") = MsgBoxResult.Yes Then
                    Exit Function
                End If
            End If
        Catch ex As Exception

        End Try

        Dim iCavity As New CCavityStructure, iFPCavities As New CCavityStructs
        Dim iCavity2 As New CCavityStructure, iFPCavities2 As New CCavityStructs
        ' The O-ring, undercut and boring collections are shared by both cavities, while each
        ' cavity keeps its own hidden-cavity collection so that its attachments are copied back
        ' only onto its own rebuilt feature.
        Dim collUnderCuts As New Collection, collORings As New Collection, collBoringData As New Collection, collSlots As New Collection, collEngravedUnderCutData As New Collection, collHiddenCavity As New Collection, collHiddenCavity2 As New Collection, collAllCavityinStep As New Collection
        Dim intNoOfEmbossings As Int16 = 0, CavityDataOfEmbossing As CavityData
        Dim collEmbossedSketch As Collection, collEmbossCavity As Collection

        ' The number of embossings gates every stamping lookup below; with zero, no engraving data
        ' is read for either cavity.
        intNoOfEmbossings = GetNumberOfEmbossings(partDoc)
        ' layoutVariables is created on first use and kept in the class, so later calls reuse it.
        If layoutVariables Is Nothing Then layoutVariables = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
        collAllCavityinStep = layoutVariables.GetAllCavityDataCollection(swApp, partDoc, CType(-1, swLengthUnit_e))

        ' For a single (non-footprint) cavity, its data is copied into iCavity and its attachments
        ' are gathered with FacePoint1 and the other cavity's ID as context.
        If Not CavityData1.IsFootPrint Then

            CopyDataInStructureFromCavity(CavityData1, iCavity, False, False)
            iCavity.CavityID = CavityData1.CavityID
            PopulateDataForOringAndUnderCutsOfCavity(CavityData1.CavityID, collAllCavityinStep, collORings, collUnderCuts, collBoringData, False, True, FacePoint1, CavityData2.CavityID, True)
            ' The cavity ID is both item and key. Collection.Add raises an error for a key already
            ' present, and this call is outside any Try.
            collHiddenCavity.Add(CavityData1.CavityID, CavityData1.CavityID)
            Try
                If intNoOfEmbossings > 0 Then
                    collEmbossedSketch = New Microsoft.VisualBasic.Collection
                    ' Virtual cavities find their stamping sketches through a separate lookup from
                    ' real cavity features; both fill collEmbossedSketch with sketch names.
                    If CavityData1.IsVirtual Then
                        layoutVariables.IsStampingAttachedToVirtualCavity(swApp, partDoc, CavityData1, collEmbossedSketch, LengthUnit, Nothing)
                    Else
                        layoutVariables.IsStampingAttachedToCavityOrFP(CavityData1, collEmbossedSketch)
                    End If
                    If collEmbossedSketch.Count > 0 Then
                        For Each strSketch As String In collEmbossedSketch
                            ReadEmbossTextAttachedToCavity(swApp, collEngravedUnderCutData, CavityData1, partDoc, strSketch)
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        If Not CavityData2.IsFootPrint Then
            CopyDataInStructureFromCavity(CavityData2, iCavity2, False, False)
            iCavity2.CavityID = CavityData2.CavityID
            PopulateDataForOringAndUnderCutsOfCavity(CavityData2.CavityID, collAllCavityinStep, collORings, collUnderCuts, collBoringData, False, True, FacePoint2, CavityData1.CavityID, True)
            collHiddenCavity2.Add(CavityData2.CavityID, CavityData2.CavityID)
            Try
                If intNoOfEmbossings > 0 Then
                    collEmbossedSketch = New Microsoft.VisualBasic.Collection
                    If CavityData2.IsVirtual Then
                        layoutVariables.IsStampingAttachedToVirtualCavity(swApp, partDoc, CavityData2, collEmbossedSketch, LengthUnit, Nothing)
                    Else
                        layoutVariables.IsStampingAttachedToCavityOrFP(CavityData2, collEmbossedSketch)
                    End If
                    If collEmbossedSketch.Count > 0 Then
                        For Each strSketch As String In collEmbossedSketch
                            ReadEmbossTextAttachedToCavity(swApp, collEngravedUnderCutData, CavityData2, partDoc, strSketch)
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        Dim FPCavityData As New CCavityStructure, FPvCavityDataSwap1 As CavityData, swVcCavityFootprint1 As Feature = Nothing, sFpID As String, smvFP1 As String = "", smvFP2 As String = ""
        ' Footprints are handled by collecting the footprint parent and every member cavity, since
        ' all of them are deleted and rebuilt together.
        If CavityData1.IsFootPrint Or CavityData2.IsFootPrint Then
            If CavityData1.IsFootPrint Then
                sFpID = CavityData1.FootPrintID

                PopulateFPDataNew(swApp, partDoc, CavityData1, iFPCavities, LengthUnit, False, False)
                ' When the footprint ID equals the cavity's own ID, the selection is already the
                ' footprint parent. Otherwise the parent feature is looked up and read instead.
                If CavityData1.FootPrintID = CavityData1.CavityID Then
                    FPvCavityDataSwap1 = CavityData1
                ElseIf CavityData1.GetFootPrintParentCavity(swVcCavityFootprint1) Then
                    FPvCavityDataSwap1 = New CavityData(swApp, swVcCavityFootprint1, partDoc, LengthUnit)
                End If
                CopyDataInStructureFromCavity(FPvCavityDataSwap1, iCavity, True, False)
                ' Marks the structure as its own footprint parent, so the virtual path and the
                ' later envelope check both recognise it as the parent.
                iCavity.FootPrintID = iCavity.CavityID
                PopulateDataForOringAndUnderCutsOfCavity(FPvCavityDataSwap1.CavityID, collAllCavityinStep, collORings, collUnderCuts, collBoringData, False, True, FacePoint1, CavityData2.CavityID, True)
                ' Footprint entries are keyed by "k-" plus the port application name rather than
                ' by cavity ID, so names must be unique within one footprint.
                collHiddenCavity.Add(FPvCavityDataSwap1.CavityID, String.Concat("k-", FPvCavityDataSwap1.PortApplicationName))

                iCavity.CavityID = FPvCavityDataSwap1.CavityID
                ' The envelope angle is kept because the parent's data will be gone after
                ' deletion. It later sets the rotation of the rebuilt footprint, and in the
                ' virtual path it gives the circle diameter.
                smvFP1 = iCavity.FPEnvelopeAngle
                Try
                    If intNoOfEmbossings > 0 Then
                        collEmbossCavity = New Collection
                        collEmbossedSketch = New Microsoft.VisualBasic.Collection
                        ' For a footprint, stamping is read for every cavity of the footprint, and
                        ' each one that prepares for reading is checked against every sketch name.
                        CavityData1.GetAllCavitiesOfFootprint(collEmbossCavity)
                        If CavityData1.IsVirtual Then
                            layoutVariables.IsStampingAttachedToVirtualCavity(swApp, partDoc, CavityData1, collEmbossedSketch, LengthUnit, collEmbossCavity)
                        Else
                            layoutVariables.IsStampingAttachedToCavityOrFP(CavityData1, collEmbossedSketch)
                        End If
                        If collEmbossedSketch.Count > 0 Then
                            For Each strSketch As String In collEmbossedSketch
                                For Each swEmbCavity As Feature In collEmbossCavity
                                    CavityDataOfEmbossing = New CavityData(swApp, swEmbCavity, partDoc, LengthUnit)
                                    If CavityDataOfEmbossing.PrepareCavityForRead Then ReadEmbossTextAttachedToCavity(swApp, collEngravedUnderCutData, CavityDataOfEmbossing, partDoc, strSketch)
                                Next
                            Next
                        End If
                    End If
                Catch ex As Exception

                End Try
                ' Each member is relinked to the parent's cavity ID and has its O-rings, undercuts
                ' and boring data gathered, so the rebuilt footprint gets them back.
                For intCount As Integer = 1 To iFPCavities.Count
                    iFPCavities.Item(intCount).FootPrintID = iCavity.CavityID
                    PopulateDataForOringAndUnderCutsOfCavity(iFPCavities.Item(intCount).CavityID, collAllCavityinStep, collORings, collUnderCuts, collBoringData, False, True, FacePoint1, CavityData2.CavityID, True)
                    collHiddenCavity.Add(iFPCavities.Item(intCount).CavityID, String.Concat("k-", iFPCavities.Item(intCount).PortApplicationName))
                Next
                ' Clearing both references keeps the cavity-2 footprint branch from reusing cavity
                ' 1's parent if its own parent lookup fails.
                FPvCavityDataSwap1 = Nothing
                swVcCavityFootprint1 = Nothing
            End If
            If CavityData2.IsFootPrint Then
                sFpID = CavityData2.FootPrintID

                PopulateFPDataNew(swApp, partDoc, CavityData2, iFPCavities2, LengthUnit, False, False)
                If CavityData2.FootPrintID = CavityData2.CavityID Then
                    FPvCavityDataSwap1 = CavityData2
                ElseIf CavityData2.GetFootPrintParentCavity(swVcCavityFootprint1) Then
                    FPvCavityDataSwap1 = New CavityData(swApp, swVcCavityFootprint1, partDoc, LengthUnit)
                End If
                CopyDataInStructureFromCavity(FPvCavityDataSwap1, iCavity2, True, False)
                iCavity2.FootPrintID = iCavity2.CavityID
                PopulateDataForOringAndUnderCutsOfCavity(FPvCavityDataSwap1.CavityID, collAllCavityinStep, collORings, collUnderCuts, collBoringData, False, True, FacePoint2, CavityData1.CavityID, True)
                collHiddenCavity2.Add(FPvCavityDataSwap1.CavityID, String.Concat("k-", FPvCavityDataSwap1.PortApplicationName))
                iCavity2.CavityID = FPvCavityDataSwap1.CavityID
                smvFP2 = iCavity2.FPEnvelopeAngle
                Try
                    If intNoOfEmbossings > 0 Then
                        collEmbossCavity = New Collection
                        collEmbossedSketch = New Microsoft.VisualBasic.Collection
                        CavityData2.GetAllCavitiesOfFootprint(collEmbossCavity)
                        If CavityData2.IsVirtual Then
                            layoutVariables.IsStampingAttachedToVirtualCavity(swApp, partDoc, CavityData2, collEmbossedSketch, LengthUnit, collEmbossCavity)
                        Else
                            layoutVariables.IsStampingAttachedToCavityOrFP(CavityData2, collEmbossedSketch)
                        End If
                        If collEmbossedSketch.Count > 0 Then
                            For Each strSketch As String In collEmbossedSketch
                                For Each swEmbCavity As Feature In collEmbossCavity
                                    CavityDataOfEmbossing = New CavityData(swApp, swEmbCavity, partDoc, LengthUnit)
                                    If CavityDataOfEmbossing.PrepareCavityForRead Then ReadEmbossTextAttachedToCavity(swApp, collEngravedUnderCutData, CavityDataOfEmbossing, partDoc, strSketch)
                                Next
                            Next
                        End If
                    End If
                Catch ex As Exception

                End Try
                For intCount As Integer = 1 To iFPCavities2.Count
                    iFPCavities2.Item(intCount).FootPrintID = iCavity2.CavityID
                    PopulateDataForOringAndUnderCutsOfCavity(iFPCavities2.Item(intCount).CavityID, collAllCavityinStep, collORings, collUnderCuts, collBoringData, False, True, FacePoint2, CavityData1.CavityID, True)
                    collHiddenCavity2.Add(iFPCavities2.Item(intCount).CavityID, String.Concat("k-", iFPCavities2.Item(intCount).PortApplicationName))
                Next
                FPvCavityDataSwap1 = Nothing
                swVcCavityFootprint1 = Nothing
            End If
        End If

        Dim strComponentID As String = CavityData1.ComponentID
        Dim strComponentFootprintID2 As String = CavityData2.ComponentID

        partDoc.Lock()
        Dim swFeatMgr As FeatureManager = partDoc.FeatureManager
        oModelView.SuppressWaitCursorDuringRedraw = False
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)
        swFeatMgr.EnableFeatureTree = False
        swFeatMgr.EnableFeatureTreeWindow = False
        oModelView.EnableGraphicsUpdate = False
        Dim swEntity1 As Entity, swEntity2 As Entity
        swEntity1 = FaceObj1
        swEntity2 = FaceObj2
        swEntity1 = swEntity1.GetSafeEntity
        swEntity2 = swEntity2.GetSafeEntity

        ' Browser refreshes are deferred during both deletions and run once afterwards.
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = True

        ' From here on both original cavities no longer exist, so any later failure must rebuild
        ' them or lose them.
        layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, CavityObj1, True, True, True)
        layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, CavityObj2, True, True, True)
        Try
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()
        Catch ex As Exception

        End Try

        FaceObj1 = swEntity1

        FaceObj2 = swEntity2
        CavityObj1 = Nothing
        CavityObj2 = Nothing
        swEntity1 = Nothing
        swEntity2 = Nothing

        strComponentFootprintID = strComponentID
        Dim oFP As Object
        ' Set when cavity 1 could not be built at its new place and both are put back instead.
        Dim blnPutBack As Boolean
        Dim strfornow As String = strComponentFootprintID
        ' Only cavity 1's virtual flag picks this path, and both cavities are then rebuilt as
        ' virtual footprints.
        If CavityData1.IsVirtual Then
            Dim arriFP() As CCavityStructure, iFPCavities3 As New CCavityStructs
            ' The 1-based member collection is copied into a 0-based array, grown by one slot each
            ' pass: three members give indices 0, 1 and 2. For a non-footprint cavity the array
            ' stays Nothing.
            If Not iFPCavities Is Nothing And iCavity.IsFootPrint Then
                For intCount As Integer = 1 To iFPCavities.Count
                    Dim ifpCavity As New CCavityStructure
                    ifpCavity = iFPCavities.Item(intCount)
                    ReDim Preserve arriFP(intCount - 1)
                    ifpCavity.FootPrintID = iCavity.CavityID
                    changePortInformation(ifpCavity)
                    arriFP(intCount - 1) = ifpCavity
                    iFPCavities3.Add(ifpCavity, "")
                Next
            End If
            changePortInformation(iCavity)
            If iCavity.IsFootPrint Then iCavity.FootPrintID = iCavity.CavityID

            iCavity.ComponentID = strComponentFootprintID

            ' The virtual footprint takes the parent structure and the member array together and
            ' is inserted on cavity 1's target face at its point.
            Dim oVirtualFootprint As New VirtualFootprint(swApp, partDoc, LengthUnit, iCavity, arriFP)
            If Not oVirtualFootprint Is Nothing Then
                oVirtualFootprint.ComponetID = strComponentFootprintID
                oVirtualFootprint.InsertCavity(FaceObj1, FacePoint1, MOrificePlug.evaluateCircleDia(smvFP1), True, True)
            End If
            oVirtualFootprint = Nothing
            ' The part is rebuilt after the first insertion, before the second cavity is built.
            partDoc.EditRebuild3
            strComponentFootprintID = strComponentFootprintID2
            iFPCavities3 = Nothing
            Dim arriFP2() As CCavityStructure
            iFPCavities3 = New CCavityStructs
            If Not iFPCavities2 Is Nothing And iCavity2.IsFootPrint Then
                For intCount As Integer = 1 To iFPCavities2.Count
                    Dim ifpCavity As New CCavityStructure
                    ifpCavity = iFPCavities2.Item(intCount)
                    ReDim Preserve arriFP2(intCount - 1)
                    ifpCavity.FootPrintID = iCavity2.CavityID
                    changePortInformation(ifpCavity)
                    arriFP2(intCount - 1) = ifpCavity
                    iFPCavities3.Add(ifpCavity, "")
                Next
            End If
            changePortInformation(iCavity2)
            If iCavity2.IsFootPrint Then iCavity2.FootPrintID = iCavity2.CavityID

            iCavity2.ComponentID = strComponentFootprintID

            Dim oVirtualFootprint2 As New VirtualFootprint(swApp, partDoc, LengthUnit, iCavity2, arriFP2)
            If Not oVirtualFootprint2 Is Nothing Then
                oVirtualFootprint2.ComponetID = strComponentFootprintID
                oVirtualFootprint2.InsertCavity(FaceObj2, FacePoint2, MOrificePlug.evaluateCircleDia(smvFP2), True, True)
            End If
            oVirtualFootprint2 = Nothing
            partDoc.EditRebuild3
            Try
                If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
                If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()
            Catch ex As Exception

            End Try

        Else
RebuildCavity1:
            CreateAxisPlanes()
            ' Feature name is "Att", the component ID, a dash and the port application name:
            ' component "C12" with port "P1" gives "AttC12-P1".
            Dim strFeatureName As String = "Att" & strComponentFootprintID & "-" & iCavity.PortApplicationName
            Dim blnCreateFeature As Boolean = False
            Dim blnIsTaperCavity As Boolean = False

            ' A cavity counts as tapered if its own AngleBeta, or that of any footprint member, is
            ' above zero; this picks the creation method below.
            If iCavity.AngleBeta > 0 Then blnIsTaperCavity = True
            If Not blnIsTaperCavity Then
                If Not iFPCavities Is Nothing Then
                    For intCount As Int16 = 1 To iFPCavities.Count
                        If iFPCavities.Item(intCount).AngleBeta > 0 Then
                            blnIsTaperCavity = True
                            Exit For
                        End If
                    Next
                End If
            End If

            ' CavityVersion is compared as a string, character by character: "5.1" passes the
            ' first test, "3.0" only the second. A value that passes neither leaves
            ' blnCreateFeature False and is handled as a failure.
            If CavityVersion > "5.0" Then
                ' Only a tapered non-footprint cavity uses the general creation method; footprints
                ' and non-tapered cavities use the hole-based one.
                If blnIsTaperCavity And Not iCavity.IsFootPrint Then
                    blnCreateFeature = CreateCavityFromStructureData(FaceObj1, FacePoint1, iCavity, strComponentFootprintID, strFeatureName, iFPCavities, False, Nothing, "", False)
                Else
                    blnCreateFeature = CreateCavityFromStructureDataHole(FaceObj1, FacePoint1, iCavity, strComponentFootprintID, strFeatureName, iFPCavities, False, Nothing, "", False, False)
                End If
            ElseIf CavityVersion > "2.0" Then
                blnCreateFeature = CreateCavityFromStructureData(FaceObj1, FacePoint1, iCavity, strComponentFootprintID, strFeatureName, iFPCavities, False, Nothing, "", False)
            End If

            If Not blnCreateFeature Then
                ' Both originals are deleted by now. Rather than lose them, the targets are
                ' exchanged once, so that each cavity is built again where it stood (the other's
                ' target) with what was attached to it, and the function returns False.
                If Not blnPutBack Then
                    blnPutBack = True
                    Dim oFace As Face2 = FaceObj1 : FaceObj1 = FaceObj2 : FaceObj2 = oFace
                    Dim oPoint As MathPoint = FacePoint1 : FacePoint1 = FacePoint2 : FacePoint2 = oPoint
                    GoTo RebuildCavity1
                End If
                ' Reached only when cavity 1 has failed at both locations; the suppression
                ' settings are undone and the document unlocked before returning False.
                swFeatMgr.EnableFeatureTree = True
                swFeatMgr.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.UnLock()
                Exit Function
            End If
            ' After cavity 1 is built the part is rebuilt, and the same suppression settings as
            ' before deletion are applied again before cavity 2 is built.
            partDoc.EditRebuild3
            oModelView.SuppressWaitCursorDuringRedraw = False
            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)
            swFeatMgr.EnableFeatureTree = False
            swFeatMgr.EnableFeatureTreeWindow = False
            oModelView.EnableGraphicsUpdate = False

            'now other cavity

            CreateAxisPlanes()
            ' Switching the shared component ID makes the creation methods and feature names refer
            ' to cavity 2.
            strComponentFootprintID = strComponentFootprintID2
            strFeatureName = "Att" & strComponentFootprintID & "-" & iCavity2.PortApplicationName
            blnCreateFeature = False
            blnIsTaperCavity = False
            If iCavity2.AngleBeta > 0 Then blnIsTaperCavity = True

            If Not blnIsTaperCavity Then
                If Not iFPCavities2 Is Nothing Then
                    For intCount As Int16 = 1 To iFPCavities2.Count
                        If iFPCavities2.Item(intCount).AngleBeta > 0 Then
                            blnIsTaperCavity = True
                            Exit For
                        End If
                    Next
                End If
            End If

            If CavityVersion > "5.0" Then
                If blnIsTaperCavity And Not iCavity2.IsFootPrint Then
                    blnCreateFeature = CreateCavityFromStructureData(FaceObj2, FacePoint2, iCavity2, strComponentFootprintID, strFeatureName, iFPCavities2, False, Nothing, "", False)
                Else
                    blnCreateFeature = CreateCavityFromStructureDataHole(FaceObj2, FacePoint2, iCavity2, strComponentFootprintID, strFeatureName, iFPCavities2, False, Nothing, "", False, False)
                End If

            ElseIf CavityVersion > "2.0" Then
                blnCreateFeature = CreateCavityFromStructureData(FaceObj2, FacePoint2, iCavity2, strComponentFootprintID, strFeatureName, iFPCavities2, False, Nothing, "", False)

            End If

            ' If cavity 2 fails, cavity 1 stays in its new place, cavity 2 is not rebuilt, and the
            ' function returns False.
            If Not blnCreateFeature Then
                swFeatMgr.EnableFeatureTree = True
                swFeatMgr.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.UnLock()
                Exit Function
            End If
            ' Rebuilt footprints are turned by the envelope angle saved before deletion, found by
            ' the name component ID, dash, port application name. An empty saved angle skips the
            ' rotation.
            If iCavity.IsFootPrint Then
                oFP = partDoc.FeatureByName(String.Concat(strfornow, "-", iCavity.PortApplicationName))
                If Not oFP Is Nothing Then
                    If smvFP1 <> "" Then RotateFootprintByAngle(swApp, partDoc, oFP, smvFP1)
                    oFP = Nothing
                End If
            End If

            If iCavity2.IsFootPrint Then
                oFP = partDoc.FeatureByName(String.Concat(strComponentFootprintID, "-", iCavity2.PortApplicationName))
                If Not oFP Is Nothing Then
                    If smvFP2 <> "" Then RotateFootprintByAngle(swApp, partDoc, oFP, smvFP2)
                    oFP = Nothing
                End If
            End If

        End If
        Dim blnUnderCutExist As Boolean
        Dim blnUnderFaceConsult As Boolean = False, blnOrCutTypeConsult As Boolean = False
        Try
            ' Undercuts gathered before deletion are copied onto the rebuilt cavities; any of them
            ' marks the change as having an undercut.
            CopyUnderCutIfExistForCavity(iCavity.CavityID, iCavity.ComponentID, True, collUnderCuts, Nothing)
            CopyUnderCutIfExistForCavity(iCavity2.CavityID, iCavity2.ComponentID, True, collUnderCuts, Nothing)
            If collUnderCuts.Count() > 0 Then blnUnderCutExist = True
            ' bIsFootprint is class state that is only ever set True here, never cleared.
            If iCavity.IsFootPrint Or iCavity2.IsFootPrint Then bIsFootprint = True
        Catch ex As Exception

        End Try
        Dim dbltaperAngle As Double = CommonFunctions.EvaluateToDoubleT(iCavity.AngleBeta)
        Dim blnTaperCavity As Boolean
        If dbltaperAngle > 0 Then blnTaperCavity = True

        Dim blnIsShroudInsert As Boolean
        Dim swFeature1 As Object = Nothing
        blnIsShroudInsert = IIf(iCavity.Free6 = "1", True, False)
        If iCavity.IsFootPrint Then
            ' The rebuilt footprint is looked up by component ID plus port name, with the bare
            ' component ID as fallback.
            oFP = partDoc.FeatureByName(String.Concat(strfornow, "-", iCavity.PortApplicationName))

            If oFP Is Nothing Then oFP = partDoc.FeatureByName(strfornow)
            If Not oFP Is Nothing Then

                ' Only the IDs in this cavity's own hidden-cavity collection decide which stored
                ' O-rings and undercuts are copied onto this feature.
                CopyUCAndOrings(collHiddenCavity, oFP, collSlots, collORings, True, True)

                Try
                    CopyEngravings(oFP, FaceObj1, collEngravedUnderCutData)
                Catch ex As Exception

                End Try

                swFeature1 = oFP
                oFP = Nothing
            End If

        Else
            oFP = partDoc.FeatureByName(String.Concat(strfornow, "-", iCavity.CavityType))
            If oFP Is Nothing Then oFP = partDoc.FeatureByName(strfornow)
            If Not oFP Is Nothing Then

                CopyUCAndOrings(collHiddenCavity, oFP, collSlots, collORings, True, True)

                Try
                    CopyEngravings(oFP, FaceObj1, collEngravedUnderCutData)
                Catch ex As Exception

                End Try

                oFP = Nothing
            End If
        End If

        If Not blnIsShroudInsert Then blnIsShroudInsert = IIf(iCavity2.Free6 = "1", True, False)

        If Not blnTaperCavity Then
            dbltaperAngle = CommonFunctions.EvaluateToDoubleT(iCavity2.AngleBeta)
            If dbltaperAngle > 0 Then blnTaperCavity = True
        End If

        Dim swFeature2 As Object = Nothing

        If iCavity2.IsFootPrint Then
            oFP = partDoc.FeatureByName(String.Concat(strComponentFootprintID, "-", iCavity2.PortApplicationName))

            If oFP Is Nothing Then oFP = partDoc.FeatureByName(strComponentFootprintID)
            If Not oFP Is Nothing Then
                CopyUCAndOrings(collHiddenCavity2, oFP, collSlots, collORings, True, True)

                Try
                    CopyEngravings(oFP, FaceObj2, collEngravedUnderCutData)
                Catch ex As Exception

                End Try
                swFeature2 = oFP
                oFP = Nothing
            End If

        Else
            oFP = partDoc.FeatureByName(String.Concat(strComponentFootprintID, "-", iCavity2.CavityType))
            If oFP Is Nothing Then oFP = partDoc.FeatureByName(strComponentFootprintID)
            If Not oFP Is Nothing Then
                CopyUCAndOrings(collHiddenCavity2, oFP, collSlots, collORings, True, True)

                Try
                    CopyEngravings(oFP, FaceObj2, collEngravedUnderCutData)
                Catch ex As Exception

                End Try
                swFeature2 = oFP
                oFP = Nothing
            End If

        End If

        ' Slots and boring data are restored from the shared boring collection, using each
        ' cavity's target face and point and its member list.
        CopySlotIfExistForCavity(iCavity, True, collBoringData, FaceObj1, FacePoint1, iFPCavities)
        CopySlotIfExistForCavity(iCavity2, True, collBoringData, FaceObj2, FacePoint2, iFPCavities2)

        ' Normal path: the suppression settings are undone and the document unlocked before the
        ' final rebuild.
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        swFeatMgr.EnableFeatureTree = True
        swFeatMgr.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        oModelView.SuppressWaitCursorDuringRedraw = True

        partDoc.UnLock()
        partDoc.EditRebuild3()

        If collEngravedUnderCutData.Count > 0 Then

            ' Each stamp with a depth of cut of zero or less marks an or-cut-type change, and any
            ' deeper stamp marks an under-face change: depths 0 and 0.5 would set both flags.
            For Each Stampinfo1 As stampinfo In collEngravedUnderCutData
                If Stampinfo1.DepthOfCut <= 0 Then
                    blnOrCutTypeConsult = True
                Else
                    blnUnderFaceConsult = True
                End If
            Next
        End If

        If swFeature1 Is Nothing Then swFeature1 = partDoc.FeatureByName(String.Concat(iCavity.ComponentID, "-", iCavity.CavityType))
        If swFeature2 Is Nothing Then swFeature2 = partDoc.FeatureByName(String.Concat(iCavity2.ComponentID, "-", iCavity2.CavityType))

        If Not swFeature1 Is Nothing Then
            ' An envelope is made only for a non-footprint cavity or a footprint parent (cavity ID
            ' equals footprint ID, ignoring case), only for a type other than "BH" unless it is a
            ' footprint, and only when Free9 is not empty.
            If Not iCavity.IsFootPrint Or iCavity.CavityID.ToLowerInvariant = iCavity.FootPrintID.ToLowerInvariant Then
                If iCavity.CavityType.ToLowerInvariant <> "BH".ToLowerInvariant Or iCavity.IsFootPrint Then
                    If iCavity.Free9 Is Nothing Then iCavity.Free9 = String.Empty
                    If iCavity.Free9 <> String.Empty Then
                        Dim obCreateEnv = New VESTAssyEnvelope980.CreateEnvelope(swApp, partDoc, LengthUnit)
                        obCreateEnv.CreateEnvelope(swFeature1, iCavity.Free9, False, True)
                        obCreateEnv = Nothing
                    End If

                End If
            End If
        End If

        If Not swFeature2 Is Nothing Then
            ' Same envelope rule as for cavity 1, applied to cavity 2's rebuilt feature.
            If Not iCavity2.IsFootPrint Or iCavity2.CavityID.ToLowerInvariant = iCavity2.FootPrintID.ToLowerInvariant Then
                If iCavity2.CavityType.ToLowerInvariant <> "BH".ToLowerInvariant Or iCavity2.IsFootPrint Then

                    If iCavity2.Free9 Is Nothing Then iCavity2.Free9 = String.Empty
                    If iCavity2.Free9 <> String.Empty Then
                        Dim objSecondEnvelope = New VESTAssyEnvelope980.CreateEnvelope(swApp, partDoc, LengthUnit)
                        objSecondEnvelope.CreateEnvelope(swFeature2, iCavity2.Free9, False, True)
                        objSecondEnvelope = Nothing
                    End If
                End If
            End If
        End If

        Try
            'Update browser
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()
        Catch ex As Exception

        End Try
        ' Faces are compared by object reference. The same face object records a change in the
        ' model; different faces record the model as changed.
        If FaceObj1 Is FaceObj2 Then
            StoreChangeIdentifier(swApp, partDoc, eChangeInPart.eChangeinModel, bIsFootprint, blnIsShroudInsert, blnTaperCavity, False, blnOrCutTypeConsult, blnUnderCutExist, blnUnderFaceConsult, False)
        Else
            StoreChangeIdentifier(swApp, partDoc, eChangeInPart.eModelChanged, bIsFootprint, blnIsShroudInsert, blnTaperCavity, False, blnOrCutTypeConsult, blnUnderCutExist, blnUnderFaceConsult, False)
        End If
        ' This is the only place True is set, and not when the cavities were put back. Every
        ' earlier Exit Function returns False.
        SwapTwoCavities = Not blnPutBack

        ' Local references to readers, structures and COM objects are released before returning.
        CavityData1 = Nothing
        CavityData2 = Nothing

        iCavity = Nothing : iFPCavities = Nothing
        iCavity2 = Nothing : iFPCavities2 = Nothing
        FPCavityData = Nothing : CavityDataOfEmbossing = Nothing : FPvCavityDataSwap1 = Nothing : swVcCavityFootprint1 = Nothing

        swFeatMgr = Nothing
        swEntity1 = Nothing
        swEntity2 = Nothing
        oFP = Nothing
        collEmbossedSketch = Nothing
        collEmbossCavity = Nothing
        intNoOfEmbossings = 0
    End Function

#End Region

    
End Class
