' Inserts a cavity feature into the active part at a preselected face and point, then adds the
' mandatory undercuts and the O-ring step that the cavity library lists for it. InsertCavityNew
' first applies pending depth, diameter and net-name overrides from mdlInsertCavity to the cavity
' structure. It then suspends display and feature-tree updates, wraps the work in one undo record
' and calls CreateCavityFromStructureData. On success it rotates footprints and runs the two
' mandatory-insertion routines before restoring display state and rebuilding. Those routines open
' library and add-on database connections, pair footprint structures with the class-level
' featureColl or fall back to parentFeature, and close the connections in Finally.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports System.Math
Partial Public Class CavityByRevolution

#Region "Port Tags Intialization"
#End Region

    ''' <summary>
    ''' Returns True only when a face and a point are preset in mdlInsertCavity and
    ''' CreateCavityFromStructureData succeeds. Every other path leaves the default False. The
    ''' optional angle arguments are not read in this body.
    ''' </summary>
    Public Function InsertCavityNew(ByVal oCavityStruct As VESTCavityStructure980.CCavityStructure, ByVal oFootPrintStructure As VESTCavityStructure980.CCavityStructs, ByVal strCavityName As String, Optional ByVal dAngleBeta As Double = 0, Optional ByVal dAngleAlpha As Double = 0) As Boolean
        ' Any failing statement is skipped and the next one runs, so later steps still execute
        ' after an earlier call throws.
        On Error Resume Next
        ' Clears the class-level port name fields so values from a previous insertion do not carry
        ' into this one.
        strP1Name = ""
        strP1NetName = ""
        strP2Name = ""
        strP2NetName = ""
        strP3Name = ""
        strP3NetName = ""
        strP4Name = ""
        strP4NetName = ""
        strP5Name = ""
        strP5Netname = ""
        strP6Name = ""
        strP6NetName = ""
        ' Stored in a class field because it builds both the attribute name and the feature name
        ' looked up after creation.
        strComponentFootprintID = oCavityStruct.ComponentID
        strCavName = strCavityName
        ' The depth and diameter override applies only when NewCavityDepth is positive. If neither
        ' Circle1Dia nor Circle12Dia is set, it goes to circle 0. Otherwise, if Circle12Dia is
        ' set, it goes to circle 12. A structure with only Circle1Dia set is left unchanged.
        If mdlInsertCavity.NewCavityDepth > 0 Then
            If oCavityStruct.Circle1Dia = "" And oCavityStruct.Circle12Dia = "" Then
                oCavityStruct.Circle0Depth = CStr(mdlInsertCavity.NewCavityDepth)
                oCavityStruct.Circle0Dia = mdlInsertCavity.NewCavityDia
            ElseIf oCavityStruct.Circle12Dia <> "" Then
                oCavityStruct.Circle12Depth = CStr(mdlInsertCavity.NewCavityDepth)
                oCavityStruct.Circle12Dia = mdlInsertCavity.NewCavityDia
            End If
        End If
        ' DH and PORT cavities take the net name on port 1. CV cavities take it on every port
        ' whose diameter evaluates to 0 while its depth evaluates to nonzero. Other cavity types
        ' keep their net names.
        If mdlInsertCavity.NewCavityNetname <> "" Then
            If oCavityStruct.CavityType.ToUpperInvariant() = "DH" Then
                oCavityStruct.Port1NetName = mdlInsertCavity.NewCavityNetname
            ElseIf oCavityStruct.CavityType.ToUpperInvariant() = "PORT" Then
                oCavityStruct.Port1NetName = mdlInsertCavity.NewCavityNetname
            ElseIf oCavityStruct.CavityType.ToUpperInvariant() = "CV" Then
                If MOrificePlug.evaluateCircleDia(oCavityStruct.Port1Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port1Depth) <> 0 Then
                    oCavityStruct.Port1NetName = mdlInsertCavity.NewCavityNetname
                End If
                If MOrificePlug.evaluateCircleDia(oCavityStruct.Port2Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port2Depth) <> 0 Then
                    oCavityStruct.Port2NetName = mdlInsertCavity.NewCavityNetname
                End If
                If MOrificePlug.evaluateCircleDia(oCavityStruct.Port3Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port3Depth) <> 0 Then
                    oCavityStruct.Port3NetName = mdlInsertCavity.NewCavityNetname
                End If
                If MOrificePlug.evaluateCircleDia(oCavityStruct.Port4Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port4Depth) <> 0 Then
                    oCavityStruct.Port4NetName = mdlInsertCavity.NewCavityNetname
                End If
                If MOrificePlug.evaluateCircleDia(oCavityStruct.Port5Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port5Depth) <> 0 Then
                    oCavityStruct.Port5NetName = mdlInsertCavity.NewCavityNetname
                End If
                If MOrificePlug.evaluateCircleDia(oCavityStruct.Port6Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port6Depth) <> 0 Then
                    oCavityStruct.Port6NetName = mdlInsertCavity.NewCavityNetname
                End If
            End If
        End If
        Dim i As Integer
        Dim oFace As Face2
        Dim oPoint As MathPoint
        Dim swFeatMgr As FeatureManager
        Dim oFeature As Object
        Dim bIsWarning As Boolean
        ' Copies the cavity name onto every footprint member, because the undercut library lookup
        ' later searches by each member's CavityName.
        For i = 1 To oFootPrintStructure.Count
            oFootPrintStructure.Item(i).CavityName = oCavityStruct.CavityName
        Next
        oFace = mdlInsertCavity.oFaceToInsert
        oPoint = mdlInsertCavity.oPointToInsert
        ' With no face the function does nothing. With a face but no point it only shows a
        ' message. Both cases return False.
        If Not oFace Is Nothing Then
            System.Windows.Forms.Application.DoEvents()
            If oPoint Is Nothing Then
                MsgBox(resManager.GetString("NoPointSelected"), MsgBoxStyle.Critical, "MDTools")
            Else
                ' Locks the document, opens one undo record and disables display, tree and
                ' graphics updates. Both branches below reverse every one of these steps, so an
                ' added exit path must do the same.
                partDoc.Lock()
                swFeatMgr = partDoc.FeatureManager
                partDoc.Extension.StartRecordingUndoObject()
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                swFeatMgr.EnableFeatureTree = False
                swFeatMgr.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False
                ' differUpdate defers browser refreshes until cleanup clears it and calls
                ' UpdateBrowser once.
                If Not mdlInsertCavity.objMDToolsBrowser Is Nothing Then
                    mdlInsertCavity.objMDToolsBrowser.differUpdate = True
                End If
                System.Windows.Forms.Application.DoEvents()
                CreateAxisPlanes()
                System.Windows.Forms.Application.DoEvents()
                ' With component ID "C12" and port application "P1", this gives "AttC12-P1". The
                ' feature is later found by the name "C12-P1".
                Attname = "Att" & strComponentFootprintID & "-" & oCavityStruct.PortApplicationName
                System.Windows.Forms.Application.DoEvents()
                ' The failure branch restores the same flags and closes the undo record, but does
                ' not rebuild. The function then returns False.
                If Not CreateCavityFromStructureData(oFace, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFootPrintStructure, False, Nothing, "", False) Then
                    swFeatMgr.EnableFeatureTree = True
                    swFeatMgr.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertCavity"))
                    partDoc.UnLock()
                    If Not mdlInsertCavity.objMDToolsBrowser Is Nothing Then
                        mdlInsertCavity.objMDToolsBrowser.differUpdate = False
                    End If
                    If Not mdlInsertCavity.objMDToolsBrowser Is Nothing Then
                        mdlInsertCavity.objMDToolsBrowser.UpdateBrowser()
                    End If
                Else
                    ' The new feature is fetched by name so that it can be rotated and checked for
                    ' errors.
                    oFeature = CObj(partDoc).FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                    oCavityStruct.ComponentID = strComponentFootprintID
                    If oCavityStruct.IsFootPrint Then
                        If Not oFeature Is Nothing Then
                            ' Rotation applies only to footprints when FootPrintRotation is
                            ' nonzero. The rebuild right after it makes the rotated geometry
                            ' current before the O-ring and undercut steps.
                            If mdlInsertCavity.FootPrintRotation <> 0 Then
                                EnumAndConst.RotateFootprintByAngle(swApp, partDoc, oFeature, CStr(mdlInsertCavity.FootPrintRotation))
                                partDoc.EditRebuild3()
                            End If
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                    ' Both mandatory add-ons run while the document is still locked and adding to
                    ' the database, so their features fall into the same undo record.
                    InsertMandatoryORingIfExistForCavity(oCavityStruct, oFootPrintStructure)
                    InsertMandatoryUnderCutIfExistForCavity(oCavityStruct, oFootPrintStructure)
                    ' Unlocks and re-enables display first, so the rebuild that follows updates
                    ' the visible model.
                    partDoc.UnLock()
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    swFeatMgr.EnableFeatureTree = True
                    swFeatMgr.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.EditRebuild3()
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertCavity"))
                    swFeatMgr = Nothing
                    oFace = Nothing
                    oPoint = Nothing
                    ' GetErrorCode2 writes back through this argument whether the error is only a
                    ' warning.
                    bIsWarning = True
                    ' Only a real error, not a warning, triggers the corrective steps. The code
                    ' first shifts the cavity center point and then recolors the cavity.
                    If oFeature.GetErrorCode2(bIsWarning) <> 0 Then
                        If Not bIsWarning Then
                            Dim oLayoutVar As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                            oLayoutVar.ShiftCavityCenterPointToResolveFeatureError(oFeature, LengthUnit)
                            oLayoutVar = Nothing
                            Dim oColoring As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                            oColoring.ColorCavityWithCavityObject(oFeature, "", Nothing, Nothing, True)
                            oColoring = Nothing
                        End If
                    End If
                    If Not mdlInsertCavity.objMDToolsBrowser Is Nothing Then
                        mdlInsertCavity.objMDToolsBrowser.differUpdate = False
                    End If
                    If Not mdlInsertCavity.objMDToolsBrowser Is Nothing Then
                        mdlInsertCavity.objMDToolsBrowser.UpdateBrowser()
                    End If
                    oFeature = Nothing
                    ' Setting the function name is the only place that makes the result True.
                    InsertCavityNew = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds library undercuts to CV cavities. For a footprint, each member structure is paired with
    ''' a feature in featureColl. If no member has CavityID equal to FootPrintID, the passed
    ''' structure is handled with parentFeature instead. oCavityStructColl must be supplied when the
    ''' structure is a footprint.
    ''' </summary>
    Public Sub InsertMandatoryUnderCutIfExistForCavity(ByVal oCavityStruct As VESTCavityStructure980.CCavityStructure, Optional ByVal oCavityStructColl As VESTCavityStructure980.CCavityStructs = Nothing)
        Dim oCavityLibrary As VESTDatabaseutility980.CavityLibrary
        Dim oCavityAddon As VESTDatabaseutility980.CavityAddOns
        Try
            Dim bParentFound As Boolean = False
            Dim oLayoutVar As New VESTReadCavityData980.Extensions.classes.LayoutVariables(Nothing, Nothing)
            ' Both database connections open with the same library path and unit. They are passed
            ' down to every per-cavity call and closed in Finally even after an exception.
            oCavityLibrary = New VESTDatabaseutility980.CavityLibrary(oLayoutVar.LibraryPath, oLayoutVar.GetDatabaseUnit(swApp, Nothing, True))
            oCavityAddon = New VESTDatabaseutility980.CavityAddOns(oLayoutVar.LibraryPath, oLayoutVar.GetDatabaseUnit(swApp, Nothing, True))
            If oCavityStruct.IsFootPrint Then
                If featureColl IsNot Nothing Then
                    ' If the first feature is not a hole-wizard feature, structure n pairs
                    ' directly with feature n.
                    If featureColl(1).GetTypeName2().ToUpperInvariant() <> "AdvHoleWzd".ToUpperInvariant() Then
                        For n As Short = 1 To oCavityStructColl.Count
                            If oCavityStructColl.Item(n).CavityID = oCavityStructColl.Item(n).FootPrintID Then
                                bParentFound = True
                            End If
                            If oCavityStructColl.Item(n).CavityType.ToLowerInvariant() = "CV".ToLowerInvariant() Then
                                CheckAndInsertUnderCutForCavity(oCavityStructColl.Item(n), featureColl(n), oCavityLibrary, oCavityAddon)
                            End If
                        Next
                    Else
                        ' In the hole-wizard case, BH structures are skipped when advancing, so
                        ' the next non-BH structure takes the current feature. Any exception here
                        ' ends the pairing without a message.
                        Try
                            Dim nStructIndex As Short = 1
                            For nFeatIndex As Short = 1 To featureColl.Count()
                                Do While oCavityStructColl.Item(nStructIndex).CavityType.ToUpperInvariant() = "BH".ToUpperInvariant()
                                    nStructIndex = nStructIndex + 1
                                Loop
                                If oCavityStructColl.Item(nStructIndex).CavityID = oCavityStructColl.Item(nStructIndex).FootPrintID Then
                                    bParentFound = True
                                End If
                                If oCavityStructColl.Item(nStructIndex).CavityType.ToLowerInvariant() = "CV".ToLowerInvariant() Then
                                    CheckAndInsertUnderCutForCavity(oCavityStructColl.Item(nStructIndex), featureColl(nFeatIndex), oCavityLibrary, oCavityAddon)
                                End If
                                nStructIndex = nStructIndex + 1
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
            ' A member whose CavityID equals its FootPrintID counts as the parent and is already
            ' handled in the loop. Otherwise the passed structure gets its undercuts on
            ' parentFeature.
            If Not bParentFound Then
                If oCavityStruct.CavityType.ToLowerInvariant() = "CV".ToLowerInvariant() Then
                    CheckAndInsertUnderCutForCavity(oCavityStruct, parentFeature, oCavityLibrary, oCavityAddon)
                End If
            End If
        Catch ex As Exception
            ' Errors from setup or pairing are shown in a plain message box. The Finally block
            ' still closes the connections.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        Finally
            If oCavityLibrary IsNot Nothing Then oCavityLibrary.CloseConn()
            oCavityLibrary = Nothing
            If oCavityAddon IsNot Nothing Then oCavityAddon.CloseConn()
            oCavityAddon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the cavity in the library and, if the add-on table lists undercuts for it, draws
    ''' each one on oCavity as a mandatory undercut feature.
    ''' </summary>
    Public Sub CheckAndInsertUnderCutForCavity(ByVal oCavityStruct As VESTCavityStructure980.CCavityStructure, ByRef oCavity As Object, ByVal oCavityLibrary As VESTDatabaseutility980.CavityLibrary, ByVal oCavityAddon As VESTDatabaseutility980.CavityAddOns)
        Dim oLayoutVar As New VESTReadCavityData980.Extensions.classes.LayoutVariables(Nothing, Nothing)
        Dim oUnderCutProp As New VESTDatabaseutility980.CavityUnderCutProperty
        Dim strPortAppName As String = oCavityStruct.PortApplicationName
        ' For a footprint BH member whose port application differs from its type, the lookup uses
        ' the type instead. For example, "P1" with type "bh" is looked up as "BH".
        If oCavityStruct.IsFootPrint Then
            If oCavityStruct.CavityType.ToUpperInvariant() = "BH".ToUpperInvariant() Then
                If oCavityStruct.PortApplicationName.ToUpperInvariant() <> oCavityStruct.CavityType.ToUpperInvariant() Then
                    strPortAppName = oCavityStruct.CavityType.ToUpperInvariant()
                End If
            End If
        End If
        Dim bMandatory As Boolean = True
        Dim bFound As Boolean = FindInformationNeededForThisCavity(oCavityStruct.CavityName, oCavityStruct.LibraryName, strPortAppName, oUnderCutProp, oCavityLibrary)
        Dim strUnderCutIndices() As String
        If bFound Then
            ' Undercuts are inserted only when the library's footprint index for this cavity is
            ' -1. Any other index leaves the cavity unchanged.
            If CDbl(oUnderCutProp.FootprintIndex) = -1 Then
                Try
                    If oCavityAddon.IsUnderCutExistForCavity(oUnderCutProp.LibraryCode, CInt(oUnderCutProp.CavityIndex), True) Then
                        oCavityAddon.GetCavityUnderCutIndices(strUnderCutIndices, oUnderCutProp.LibraryCode, CInt(oUnderCutProp.CavityIndex), True)
                        If strUnderCutIndices IsNot Nothing Then
                            ' Undercut names count from 1 in array order. Indices {"7","9"} on
                            ' component "C12" give "C12_UC_1" and "C12_UC_2".
                            For nIndex As Short = 0 To strUnderCutIndices.Length - 1
                                oUnderCutProp.UnderCutIndex = CLng(strUnderCutIndices(nIndex))
                                Dim oUnderCut As New VESTDatabaseutility980.UnderCutProperty
                                oUnderCut = oCavityAddon.GetUnderCutInfo(CInt(oUnderCutProp.UnderCutIndex))
                                Dim dCenterOffset As Double = oUnderCut.UnderCutCenterOffset
                                Dim dHeight As Double = oUnderCut.UnderCutHeight
                                Dim dDepth As Double = oUnderCut.UnderCutDepth
                                Dim dDiameter As Double = oUnderCut.UnderCutDiameter
                                Dim dRotationAngle As Double = oUnderCut.UnderCutRotationAngle
                                Dim strUnderCutName As String = oCavityStruct.ComponentID & "_UC_" & (nIndex + 1).ToString()
                                Dim strGUID As String = EnumAndConst.GetGUID()
                                Dim oUtility As New VESTReadCavityData980.Extensions.classes.Utility
                                ' Offset and height are converted to internal units here. Depth
                                ' waits until after the port choice.
                                dCenterOffset = oUtility.ChangeValueInInternalUnit(dCenterOffset, LengthUnit)
                                dHeight = oUtility.ChangeValueInInternalUnit(dHeight, LengthUnit)
                                Dim strNetName As String = ""
                                ' The port is chosen from the unconverted depth, so that
                                ' conversion must stay after this call. A result of -1 leaves the
                                ' undercut with an empty net name.
                                Dim nPortNumber As Short = mdlCutOrCopyAndPasteCavity.SelectUCPortNumber(oCavityStruct, dDepth)
                                If nPortNumber <> -1 Then strNetName = oCavityStruct.GetPortNetName(nPortNumber)
                                dDepth = oUtility.ChangeValueInInternalUnit(dDepth, LengthUnit)
                                dDiameter = oUtility.ChangeValueInInternalUnit(dDiameter, LengthUnit)
                                oUtility = Nothing
                                Dim oSlots As VESTCreateSlot980.Slots
                                oSlots = New VESTCreateSlot980.Slots(swApp, swApp.ActiveDoc, "1000")
                                ' The diameter is halved to pass a radius. The rotation angle is
                                ' passed without unit conversion.
                                oSlots.DrawUndercutFeature(oCavity, strUnderCutName, dCenterOffset, dHeight, dDepth, dDiameter / 2, dRotationAngle, strNetName, strGUID, "", False, Nothing, bMandatory, True)
                                oSlots = Nothing
                            Next
                        End If
                    End If
                Catch ex As Exception
                    ' A failure stops the remaining undercuts for this cavity and is reported. It
                    ' is not rethrown.
                    MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityUndercut") & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "MDTools")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses the library reply as "code;cavity index;footprint index". For example, "L1;42;-1"
    ''' sets LibraryCode "L1", CavityIndex "42" and FootprintIndex "-1". CavityInfo is late-bound,
    ''' so any object with those three settable members works.
    ''' </summary>
    Private Function FindInformationNeededForThisCavity(ByVal CavityName As String, ByVal LibraryName As String, ByVal PortApplicationName As String, ByRef CavityInfo As Object, ByVal oCavityLibrary As VESTDatabaseutility980.CavityLibrary) As Boolean
        Dim bFound As Boolean = False
        Try
            Dim strInfo As String = oCavityLibrary.GetLibraryCodeCavityIndexAndFootPrintIndex(LibraryName, CavityName, PortApplicationName)
            ' True for any non-empty reply. An empty reply leaves CavityInfo untouched and returns
            ' False.
            If strInfo <> "" Or strInfo <> String.Empty Then
                Dim strValues() As String = Split(strInfo, ";")
                CavityInfo.LibraryCode = strValues(0)
                CavityInfo.CavityIndex = strValues(1)
                CavityInfo.FootprintIndex = strValues(2)
                ' Set only after all three assignments. A reply with fewer than three parts throws
                ' first, so the function returns False after the message.
                bFound = True
            End If
        Catch ex As Exception
            MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityOringGroove") & vbCrLf & Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
        Return bFound
    End Function

    ''' <summary>
    ''' Mirrors the undercut routine but handles DH cavities through
    ''' CheckAndInsertORingForCavityStructure. The parentFeature fallback runs only when
    ''' parentFeature is set, and all exceptions are swallowed without a message.
    ''' </summary>
    Public Sub InsertMandatoryORingIfExistForCavity(ByVal oCavityStruct As VESTCavityStructure980.CCavityStructure, Optional ByVal oCavityStructColl As VESTCavityStructure980.CCavityStructs = Nothing)
        Dim bParentFound As Boolean = False
        Dim oCavityLibrary As VESTDatabaseutility980.CavityLibrary
        Dim oCavityAddon As VESTDatabaseutility980.CavityAddOns
        Try
            Dim oLayoutVar As New VESTReadCavityData980.Extensions.classes.LayoutVariables(Nothing, Nothing)
            oCavityLibrary = New VESTDatabaseutility980.CavityLibrary(oLayoutVar.LibraryPath, oLayoutVar.GetDatabaseUnit(swApp, Nothing, True))
            oCavityAddon = New VESTDatabaseutility980.CavityAddOns(oLayoutVar.LibraryPath, oLayoutVar.GetDatabaseUnit(swApp, Nothing, True))
            If oCavityStruct.IsFootPrint Then
                If featureColl IsNot Nothing Then
                    ' Uses the same pairing as the undercut routine: direct index pairing for
                    ' non-hole-wizard features, and BH structures skipped for hole-wizard
                    ' features.
                    If featureColl(1).GetTypeName2().ToUpperInvariant() <> "AdvHoleWzd".ToUpperInvariant() Then
                        For n As Short = 1 To oCavityStructColl.Count
                            If oCavityStructColl.Item(n).CavityID = oCavityStructColl.Item(n).FootPrintID Then bParentFound = True
                            If oCavityStructColl.Item(n).CavityType.ToLowerInvariant() = "DH".ToLowerInvariant() Then CheckAndInsertORingForCavityStructure(oCavityStructColl.Item(n), featureColl(n), oCavityLibrary, oCavityAddon)
                        Next
                    Else
                        Try
                            Dim nStructIndex As Short = 1
                            For nFeatIndex As Short = 1 To featureColl.Count()
                                Do While oCavityStructColl.Item(nStructIndex).CavityType.ToUpperInvariant() = "BH".ToUpperInvariant()
                                    nStructIndex = nStructIndex + 1
                                Loop
                                If oCavityStructColl.Item(nStructIndex).CavityID = oCavityStructColl.Item(nStructIndex).FootPrintID Then bParentFound = True
                                If oCavityStructColl.Item(nStructIndex).CavityType.ToLowerInvariant() = "DH".ToLowerInvariant() Then CheckAndInsertORingForCavityStructure(oCavityStructColl.Item(nStructIndex), featureColl(nFeatIndex), oCavityLibrary, oCavityAddon)
                                nStructIndex = nStructIndex + 1
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
            ' The parent fallback runs only when no footprint member matched its own FootPrintID.
            If Not bParentFound Then
                If parentFeature IsNot Nothing Then
                    If oCavityStruct.CavityType.ToLowerInvariant() = "DH".ToLowerInvariant() Then CheckAndInsertORingForCavityStructure(oCavityStruct, parentFeature, oCavityLibrary, oCavityAddon)
                End If
            End If
        Catch ex As Exception
        Finally
            ' Closing here ensures both connections are released even when the O-ring step throws.
            If oCavityLibrary IsNot Nothing Then oCavityLibrary.CloseConn()
            oCavityLibrary = Nothing
            If oCavityAddon IsNot Nothing Then oCavityAddon.CloseConn()
            oCavityAddon = Nothing
        End Try
    End Sub

End Class
