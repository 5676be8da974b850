' Copies slots (undercuts) and orifice plugs from source cavities onto destination cavities in the
' active SolidWorks part. There are two slot paths. In the first, CopySlotIfExistForCavity matches
' slot entries to cavity structures, CreateSlotForCavity resolves the parent cavity and new IDs,
' and DrawSlot builds the feature. In the second, CopySlots expands a footprint into its member
' cavities and hands each one to CopySlotIfExistsForCavity. Both paths build either a virtual slot
' or a real slot feature, depending on the parent cavity, and then write seven machining steps
' onto the new feature. All of them rely on the class-level swApp, partDoc and LengthUnit. When
' CutAndPaste is False, copies get fresh component and cavity IDs.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports VESTReadCavityData980.Extensions

Partial Public Class CavityByRevolution

#Region "Declaration"

#End Region

#Region "Copy Underlaps"
    ''' <summary>
    ''' Matches entries of oSlotCavityColl to cavities by the entry's Free1 value and creates one
    ''' slot per match. Nothing happens when oSlotCavityColl is Nothing. CP is accepted but not
    ''' forwarded, so CreateSlotForCavity always takes the center point from the slot entry.
    ''' </summary>
    Private Sub CopySlotIfExistForCavity(oCavityStruct As VESTCavityStructure980.CCavityStructure, CutAndPaste As Boolean, ByRef oSlotCavityColl As Collection, oFace As Face2, Optional CP As MathPoint = Nothing, Optional ByRef oCavityStructColl As VESTCavityStructure980.CCavityStructs = Nothing)
        Try
            If Not oSlotCavityColl Is Nothing Then
                If oCavityStruct.IsFootPrint Then
                    ' A footprint needs oCavityStructColl as well, because its slots may belong to
                    ' any member cavity. Here every entry is processed, not just the first match.
                    If Not oCavityStructColl Is Nothing And oSlotCavityColl.Count > 0 Then
                        ' The count is held in a Short. A collection with more than 32767 entries
                        ' raises an overflow, which the handler below reports.
                        Dim oRowCount As Short = oSlotCavityColl.Count
                        Dim iIndex As Short
                        For iIndex = 1 To oRowCount
                            ' Free1 holds the ID of the cavity the slot is attached to. The
                            ' comparison ignores case.
                            If oSlotCavityColl(iIndex).Free1.ToUpperInvariant = oCavityStruct.CavityID.ToUpperInvariant Then
                                CreateSlotForCavity(oSlotCavityColl(iIndex).Free1, iIndex, oCavityStruct, CutAndPaste, oSlotCavityColl, oFace)
                            Else
                                ' When the entry belongs to another member of the footprint, the
                                ' first structure with the same ID receives the slot and the inner
                                ' search stops.
                                Dim jIndex As Short
                                For jIndex = 1 To oCavityStructColl.Count
                                    If oSlotCavityColl(iIndex).Free1.ToUpperInvariant = oCavityStructColl(jIndex).CavityID.ToUpperInvariant Then
                                        CreateSlotForCavity(oSlotCavityColl(iIndex).Free1, iIndex, oCavityStructColl(jIndex), CutAndPaste, oSlotCavityColl, oFace)
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    End If
                Else
                    Dim oRowCount As Short = oSlotCavityColl.Count
                    Dim iIndex As Short
                    ' A plain cavity takes only the first matching entry; any later entries for
                    ' the same ID are ignored.
                    For iIndex = 1 To oRowCount
                        If oSlotCavityColl(iIndex).Free1.ToUpperInvariant = oCavityStruct.CavityID.ToUpperInvariant Then
                            CreateSlotForCavity(oSlotCavityColl(iIndex).Free1, iIndex, oCavityStruct, CutAndPaste, oSlotCavityColl, oFace)
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' The message uses Err.Description, which the runtime fills from the caught exception.
            MsgBox("The following error occurred while copying the Cavity UnderCut" + vbCrLf + Err.Description + ".", MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub
    ''' <summary>
    ''' Builds one slot from entry oSlotIndexInColl for the cavity whose GUID is attachedToCavityID.
    ''' If that GUID does not resolve to cavity data, nothing is drawn.
    ''' </summary>
    Private Sub CreateSlotForCavity(attachedToCavityID As String, oSlotIndexInColl As Short, oCavityStruct As VESTCavityStructure980.CCavityStructure, CutAndPaste As Boolean, ByRef oSlotCavityColl As Collection, oFace As Face2, Optional CP As MathPoint = Nothing)
        ' The number is the 1-based collection index minus one. For example, index 3 on component
        ' "C12" yields "C12_SL_2" when IDs are regenerated.
        Dim nSlotNoForCavity As Short = oSlotIndexInColl - 1
        Try
            Dim SlotCompID As String
            Dim SlotCavityID As String
            Dim BuiltInUC As Boolean
            Dim axis As MathVector = Nothing
            Dim genCav As classes.CavityData
            genCav = layoutVariables.GetCavityDataWithGUID(swApp, partDoc, attachedToCavityID)
            If Not genCav Is Nothing Then
                SlotCompID = oSlotCavityColl(oSlotIndexInColl).ComponentID
                SlotCavityID = oSlotCavityColl(oSlotIndexInColl).CavityID
                BuiltInUC = oSlotCavityColl(oSlotIndexInColl).IsBuiltInUC
                ' With CutAndPaste the slot keeps the component and cavity IDs stored in the
                ' entry. Otherwise both are replaced so the copy does not clash with the source.
                If Not CutAndPaste Then
                    ' nSlotNoForCavity follows the slot's position in oSlotCavityColl, so each slot
                    ' copied through here gets its own component ID.
                    SlotCompID = oCavityStruct.ComponentID & "_SL_" & nSlotNoForCavity.ToString
                    nSlotNoForCavity += 1
                    SlotCavityID = EnumAndConst.GetGUID()

                End If
                ' The entry fills CP with its stored center in model coordinates unless the caller
                ' supplied one.
                If CP Is Nothing Then
                    oSlotCavityColl(oSlotIndexInColl).GetCavityCenterModelCord(CP)
                End If
                oCavityStruct.GetCavityAxis(axis)
                If axis Is Nothing Then genCav.CavityAxis(axis)

                ' The entry's Circle0Dia, Circle0Depth and Circle0Angle fill the diameter, depth
                ' and width arguments, and AngleAlpha the angle. The machining data is flattened
                ' into the 28-slot array DrawSlot expects.
                DrawSlot(CP, attachedToCavityID, oSlotCavityColl(oSlotIndexInColl).Circle0Dia, oSlotCavityColl(oSlotIndexInColl).Circle0Depth, _
                    oSlotCavityColl(oSlotIndexInColl).Circle0Angle, oSlotCavityColl(oSlotIndexInColl).AngleAlpha, oSlotCavityColl(oSlotIndexInColl).Port1NetName, SlotCompID, _
                    GetMachiInfoInArray(oSlotCavityColl(oSlotIndexInColl)), oSlotCavityColl(oSlotIndexInColl).CavityIDMachining, SlotCavityID)
            End If
        Catch ex As Exception
            MsgBox("The following error occurred while copying the Cavity UnderCut" + vbCrLf + Err.Description + ".", MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub
    ''' <summary>
    ''' Creates a slot on the cavity identified by ParentCavID, then copies machining steps onto the
    ''' resulting feature. MachiningSeq must hold 28 values whenever a feature is produced. With the
    ''' default Nothing, the indexing below raises an error that the handler reports.
    ''' </summary>
    Friend Sub DrawSlot(SlotCenterPoint As MathPoint, ParentCavID As String, SlotDia As Double, SlotDepth As Double, SlotWidth As Double, SlotAplhaAngle As Double, SlotNet As String, SlotCompID As String, Optional MachiningSeq() As String = Nothing,
                           Optional SlotIDMachining As String = "", Optional SlotCavityID As String = "")
        ' Any error here ends the call with a message.
        Try
            Dim genCav As classes.CavityData
            genCav = layoutVariables.GetCavityDataWithGUID(swApp, partDoc, ParentCavID)
            Dim pFeatData As Feature = Nothing
            ' A virtual parent gets a VirtualSlot, and a real parent gets a slot feature drawn on
            ' its SolidWorks feature.
            If genCav.IsVirtual Then
                If Not genCav Is Nothing Then
                    ' The virtual slot receives the sizes as given together with LengthUnit, so no
                    ' conversion happens on this branch.
                    Dim VS As New VESTVirtualFeature980.VirtualSlot(swApp, CType(swApp.ActiveDoc, ModelDoc2), LengthUnit,
                                                                 genCav, SlotDia, SlotWidth, SlotDepth, SlotAplhaAngle,
                                                                 SlotCompID, SlotIDMachining, SlotNet)
                    pFeatData = VS.CreateSlotAtLocation(True, SlotCenterPoint, Nothing)
                End If
            Else
                Dim hostFeat As Feature = genCav.swFeature
                ' The real branch converts the three lengths to internal units first. The alpha
                ' angle is passed unchanged.
                Dim compdia As Double = utility.ChangeValueInInternalUnit(SlotDia, LengthUnit)
                Dim compDepth As Double = utility.ChangeValueInInternalUnit(SlotDepth, LengthUnit)
                Dim compwidth As Double = utility.ChangeValueInInternalUnit(SlotWidth, LengthUnit)
                Dim ObjSlot As New VESTCreateSlot980.Slots(swApp, partDoc, "1000")
                ObjSlot.DrawSlotFeature(hostFeat, SlotCompID, compwidth, compDepth, compdia, SlotAplhaAngle, SlotNet, SlotCavityID, SlotIDMachining, pFeatData, Nothing, SlotCenterPoint)
                ObjSlot = Nothing
            End If
            If Not pFeatData Is Nothing Then
                ' The new feature is read in meters, matching the internal units the sizes were
                ' just converted to.
                Dim CutData As New classes.CavityData(swApp, pFeatData, Nothing, swLengthUnit_e.swMETER)
                If CutData.PrepareCavityForRead Then
                    ' Steps 1 to 7 read four blocks of seven values. For i = 1 the indices are 0,
                    ' 7, 14 and 21; for i = 7 they are 6, 13, 20 and 27.
                    For i As Short = 1 To 7
                        CutData.SetMachineOperation(i, MachiningSeq(i - 1))
                        CutData.SetMachineTool(i, MachiningSeq(i + 6))
                        CutData.SetMachineDia(i, MachiningSeq(i + 13))
                        CutData.SetMachineDepth(i, MachiningSeq(i + 20))
                    Next
                End If

                ' Only the virtual case writes the values back with Update(False); the real slot
                ' feature is left as set.
                If genCav.IsVirtual Then CutData.Update(False)
                CutData = Nothing
            End If
            pFeatData = Nothing
            genCav = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub
    Private Function GetCavityByID1(swApp As SldWorks, cavities As Collection, partDoc As ModelDoc2, cavityID As String) As Feature
        ' Look for a cavity feature in a collection by its ID.
        For Each cav As Feature In cavities
            Dim cd As New classes.CavityData(swApp, cav, partDoc, swLengthUnit_e.swMETER)
            ' Features that fail PrepareCavityForRead are skipped, and the first readable match
            ' wins.
            If cd.PrepareCavityForRead Then
                ' IDs are compared after Trim and UCaseN on both sides, so spacing and letter case
                ' do not matter.
                If UCaseN(Trim(cd.CavityID)) = UCaseN(Trim(cavityID)) Then
                    Return cav
                End If
            End If
            cd = Nothing
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Packs the seven machining steps into one array in four blocks: operations at 0–6, tools at
    ''' 7–13, diameters at 14–20 and depths at 21–27. DrawSlot unpacks this same layout. The calls
    ''' on CUnderCut are late bound, so any object with these four getters works.
    ''' </summary>
    Friend Function GetMachiInfoInArray(CUnderCut As Object) As String()
        Dim MachInfoArray(27) As String
        Dim iIndex As Integer = 0
        For i As Short = 1 To 7
            MachInfoArray(iIndex) = CUnderCut.GetMachineOperation(i)
            iIndex += 1
        Next
        For i As Short = 1 To 7
            MachInfoArray(iIndex) = CUnderCut.GetMachineTool(i)
            iIndex += 1
        Next
        For i As Short = 1 To 7
            MachInfoArray(iIndex) = CUnderCut.GetMachineDia(i)
            iIndex += 1
        Next
        For i As Short = 1 To 7
            MachInfoArray(iIndex) = CUnderCut.GetMachineDepth(i)
            iIndex += 1
        Next

        Return MachInfoArray
    End Function
#End Region

    ''' <summary>
    ''' Copies the slots in SlotColl onto oCavity. For a footprint, each member cavity looks up its
    ''' source cavity ID in CavIDColl under the key "k-" plus its port application name; a member
    ''' named "P" uses key "k-P". A missing key raises an error, which stops the remaining members
    ''' and shows a message.
    ''' </summary>
    Public Sub CopySlots(CavIDColl As Collection, oCavity As Feature, SlotColl As Collection, CutAndPaste As Boolean)
        If SlotColl.Count > 0 Then
            Try
                Dim oFeatColl As New Collection
                Dim oCavData As New classes.CavityData(swApp, oCavity, partDoc, LengthUnit)
                If oCavData.PrepareCavityForRead Then
                    If oCavData.IsFootPrint Then
                        oCavData.GetAllCavitiesOfFootprint(oFeatColl)
                        If (oFeatColl.Count > 0) Then
                            For Each cavity As Feature In oFeatColl
                                Dim cData As New classes.CavityData(swApp, cavity, partDoc, LengthUnit)
                                If cData.PrepareCavityForRead Then
                                    CopySlotIfExistsForCavity(CavIDColl("k-" + cData.PortApplicationName), cData, SlotColl, CutAndPaste)
                                End If
                            Next
                        End If
                    Else
                        ' A single cavity takes its source ID from the first item of CavIDColl.
                        CopySlotIfExistsForCavity(CavIDColl.Item(1), oCavData, SlotColl, CutAndPaste)
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            End Try
        End If

    End Sub
#Region "Copy Orifice"
    ''' <summary>
    ''' Does the same footprint expansion as CopySlots, but for orifice plugs and engravings. It
    ''' acts only when CutAndPaste is True (the default) and OrificeColl is not empty.
    ''' </summary>
    Public Sub CopyOrifice(CavIDColl As Collection, oCavity As Feature, OrificeColl As Collection, EngravingColl As Collection, Optional CutAndPaste As Boolean = True)
        If CutAndPaste Then
            If OrificeColl.Count > 0 Then
                Try
                    Dim oFeatColl As New Collection
                    Dim oCavData As New classes.CavityData(swApp, oCavity, partDoc, LengthUnit)
                    If oCavData.PrepareCavityForRead Then
                        If oCavData.IsFootPrint Then
                            oCavData.GetAllCavitiesOfFootprint(oFeatColl)
                            If (oFeatColl.Count > 0) Then
                                For Each cavity As Feature In oFeatColl
                                    Dim cData As New classes.CavityData(swApp, cavity, partDoc, LengthUnit)
                                    If cData.PrepareCavityForRead Then
                                        CopyOrificePlugWithCavity(CavIDColl("k-" + cData.PortApplicationName), cData, OrificeColl, EngravingColl)
                                    End If
                                Next
                            End If
                        Else
                            CopyOrificePlugWithCavity(CavIDColl(1), oCavData, OrificeColl, EngravingColl)
                        End If
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Creates a copy on the destination cavity for every CSlot whose ParentCavityID equals
    ''' oSourceCavID. The match is exact and case-sensitive. Errors from any slot end the whole loop
    ''' with a message.
    ''' </summary>
    Public Sub CopySlotIfExistsForCavity(oSourceCavID As String, oDestinationCavData As classes.CavityData, SlotColl As Collection, CutAndPaste As Boolean, Optional oTargetPoint As MathPoint = Nothing)
        Dim SlotCenterPoint As MathPoint = Nothing
        Dim pFeatData As Feature = Nothing
        Try
            Dim nCount As Integer = 1
            If SlotColl.Count > 0 Then
                Dim nSlotNoForCavity As Short = 0
                For Each oSlot As VESTManifold980.CSlot In SlotColl
                    If oSlot.ParentCavityID = oSourceCavID Then
                        ' Diameter, depth and width are stored as values that evaluateCircleDia
                        ' turns into numbers through their string form.
                        Dim SlotDia As Double = MOrificePlug.evaluateCircleDia(CStr(oSlot.Diameter))
                        Dim SlotDepth As Double = MOrificePlug.evaluateCircleDia(CStr(oSlot.Depth))
                        Dim SlotWidth As Double = MOrificePlug.evaluateCircleDia(CStr(oSlot.Width))
                        Dim SlotCompID As String = oSlot.ComponentID
                        Dim SlotCavityID As String = oSlot.Free9
                        If Not CutAndPaste Then
                            ' The counter starts at 0 for each call and counts only matched slots.
                            ' For destination component "M1" with port "A", the second match
                            ' becomes "M1_A_SL_1" on a footprint and "M1_SL_1" otherwise.
                            If oDestinationCavData.IsFootPrint Then
                                SlotCompID = oDestinationCavData.ComponentID & "_" & oDestinationCavData.PortApplicationName & "_SL_" & nSlotNoForCavity.ToString
                            Else
                                SlotCompID = oDestinationCavData.ComponentID & "_SL_" & nSlotNoForCavity.ToString
                            End If
                            nSlotNoForCavity += 1
                            SlotCavityID = EnumAndConst.GetGUID()
                            ' The copy is marked with "?" as its machining ID, and that value then
                            ' goes to both creation branches.
                            oSlot.MachiningID = "?"
                        End If
                        Try
                            Dim oUtility As New classes.Utility
                            Dim swMathUtil As MathUtility = CType(swApp.GetMathUtility(), MathUtility)
                            Dim ptData(2) As Double
                            ptData(0) = oUtility.ChangeValueInInternalUnit(oSlot.SlotCenterModelCord.X, LengthUnit)
                            ptData(1) = oUtility.ChangeValueInInternalUnit(oSlot.SlotCenterModelCord.Y, LengthUnit)
                            ptData(2) = oUtility.ChangeValueInInternalUnit(oSlot.SlotCenterModelCord.Z, LengthUnit)
                            ' A stored center of exactly (0, 0, 0) counts as no stored position,
                            ' so no point is created from it.
                            If Not (oSlot.SlotCenterModelCord.X = 0 And oSlot.SlotCenterModelCord.Y = 0 And oSlot.SlotCenterModelCord.Z = 0) Then
                                SlotCenterPoint = CType(swMathUtil.CreatePoint(ptData), MathPoint)
                            End If
                            oUtility = Nothing
                        Catch ex As Exception

                        End Try
                        oDestinationCavData.CavityCenterModelCord(SlotCenterPoint)
                        ' A caller-supplied target point takes precedence over any stored or
                        ' cavity center.
                        If Not oTargetPoint Is Nothing Then SlotCenterPoint = oTargetPoint
                        If oDestinationCavData.IsVirtual Then
                            Dim VS As New VESTVirtualFeature980.VirtualSlot(swApp, CType(swApp.ActiveDoc, ModelDoc2), LengthUnit,
                                                                         oDestinationCavData, SlotDia, SlotWidth, SlotDepth, MOrificePlug.evaluateCircleDia(CStr(oSlot.Rotation)),
                                                                         SlotCompID, oSlot.MachiningID, oSlot.NetName)
                            VS.SetSlotId(SlotCavityID)
                            ' Without a point the virtual slot is placed by CreateSlot's own rule;
                            ' with one it is placed at that location.
                            If SlotCenterPoint Is Nothing Then
                                pFeatData = VS.CreateSlot(True)
                            Else
                                pFeatData = VS.CreateSlotAtLocation(True, SlotCenterPoint, Nothing)
                            End If
                            VS = Nothing
                        Else
                            Dim oUtility As New classes.Utility
                            ' The real branch converts lengths to internal units, while the
                            ' rotation goes through raw.
                            SlotDia = oUtility.ChangeValueInInternalUnit(SlotDia, LengthUnit)
                            SlotDepth = oUtility.ChangeValueInInternalUnit(SlotDepth, LengthUnit)
                            SlotWidth = oUtility.ChangeValueInInternalUnit(SlotWidth, LengthUnit)
                            oUtility = Nothing
                            Dim ObjSlot As New VESTCreateSlot980.Slots(swApp, CType(swApp.ActiveDoc, ModelDoc2), "1000")
                            If SlotCenterPoint Is Nothing Then
                                ObjSlot.DrawSlotFeature(oDestinationCavData.swFeature, SlotCompID, SlotWidth, SlotDepth, SlotDia, oSlot.Rotation, oSlot.NetName, SlotCavityID, oSlot.MachiningID, pFeatData, Nothing, Nothing)
                            Else
                                ObjSlot.DrawSlotFeature(oDestinationCavData.swFeature, SlotCompID, SlotWidth, SlotDepth, SlotDia, oSlot.Rotation, oSlot.NetName, SlotCavityID, oSlot.MachiningID, pFeatData, Nothing, SlotCenterPoint)
                            End If
                            ObjSlot = Nothing
                        End If
                        If Not pFeatData Is Nothing Then
                            ' Unlike DrawSlot, the new feature is read in LengthUnit. This matches
                            ' the getters on the CSlot, which are copied as they are.
                            Dim CutData As New classes.CavityData(swApp, pFeatData, partDoc, LengthUnit)
                            If CutData.PrepareCavityForRead Then
                                For i As Short = 1 To 7
                                    CutData.SetMachineOperation(i, oSlot.GetMachineOperation(i))
                                    CutData.SetMachineTool(i, oSlot.GetMachineTool(i))
                                    CutData.SetMachineDia(i, oSlot.GetMachineDia(i))
                                    CutData.SetMachineDepth(i, oSlot.GetMachineDepth(i))
                                Next
                            End If
                            ' Update(True) runs for every created feature, even when
                            ' PrepareCavityForRead failed and no machining values were set.
                            CutData.Update(True)
                        End If
                        nCount += 1
                    End If
                Next
            End If
        Catch ex As Exception
            ' The message box here has no title, unlike the other handlers in this class.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub
End Class
