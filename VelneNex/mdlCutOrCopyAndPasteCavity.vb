' Copies or cuts a cavity to a picked point on a face, and adds the O-ring grooves and undercuts
' that the cavity library defines for virtual cavities. CopyCavity checks the selection and the
' cavity data, marks offset holes, hands the work to CavityByRevolution.CreateCopyofCavity and
' then records a change identifier. The two Insert...IfExistForVirtualCavity entry points open one
' CavityLibrary and one CavityAddOns connection, walk a footprint's structure collection or the
' single structure, and call private helpers that resolve library indices through
' FindInformationNeededForThisCavity before building grooves or undercuts. The SelectUCPortNumber
' overloads choose the port that an undercut depth falls on. Module-level fields such as
' StrComponentID, bCutCav and IsFeatureFailedCutOrCopy keep their values from one call to the
' next.
Imports VestLocalization
Imports VESTReadCavityData980
Imports VESTORingGroove980
Imports VESTCavityStructure980
Imports VESTDatabaseutility980
Imports VESTVirtualFeature980
Imports VESTReadCavityData980.DrawingAnnotations
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.classes

Module mdlCutOrCopyAndPasteCavity
    Public IsVirtualCavity As Boolean = False
    ''' <summary>
    ''' Shared localization lookup that supplies the text of every message box in this module.
    ''' </summary>
    Dim resManager As New VestLocalization.ResManager
    Dim strAngBetaParamName As String
    Dim strAngAlphaParamName As String
    Dim strCavID As String
    Dim FPEnvelopeID As String
    Dim strCircle0ParamName As String

    ''' <summary>
    ''' Set by CopyCavity from the caller's strCompId, or from the source cavity's ComponentID when
    ''' that is blank, then passed to CreateCopyofCavity; being module-level, it keeps the last
    ''' value until the next copy.
    ''' </summary>
    Dim StrComponentID As String
    Dim bIsFootP As Boolean
    Dim strFPID As String
    Dim strFPConLn As String
    ''' <summary>
    ''' Holds the bCut argument of the current CopyCavity call; it selects cut or copy in
    ''' CreateCopyofCavity and decides which change identifier is stored afterwards.
    ''' </summary>
    Dim bCutCav As Boolean
    Dim strCavName As String
    Public SwapCavityArrCount As Short
    ''' <summary>
    ''' Backing field for IsFeatureFailedCutOrCopy; CopyCavity copies it into the copier before
    ''' copying, so callers must set the property before calling CopyCavity.
    ''' </summary>
    Dim mvarIsFeatureFailedCutOrCopy As Boolean = False
    ''' <summary>
    ''' Plain get/set over a module-level field, so a value set once stays in force for every later
    ''' CopyCavity call until it is reset.
    ''' </summary>
    Public Property IsFeatureFailedCutOrCopy() As Boolean
        Get
            IsFeatureFailedCutOrCopy = mvarIsFeatureFailedCutOrCopy
        End Get
        Set(ByVal value As Boolean)
            mvarIsFeatureFailedCutOrCopy = value
        End Set
    End Property
    ''' <summary>
    ''' Validates the face, the point and the source cavity, then delegates the geometry to
    ''' CavityByRevolution. A missing face or point shows a message, while a missing oCav or
    ''' oCavityStruct exits silently. The cavity is refused when PrepareCavityForRead fails, when a
    ''' non-virtual cavity has CavityVersion below 2, or when its type is UNDERCUT.
    ''' </summary>
    Public Sub CopyCavity(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByRef partDoc As SolidWorks.Interop.sldworks.ModelDoc2,
                          ByVal oCav As Object, ByRef oTargetPoint As SolidWorks.Interop.sldworks.MathPoint,
                          ByRef oface As SolidWorks.Interop.sldworks.Face2,
                          ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e,
                          Optional ByVal strCompId As String = "",
                          Optional ByRef bCut As Boolean = False,
                          Optional ByRef oCavityStruct As CCavityStructure = Nothing,
                          Optional ByRef oFPStruct As CCavityStructs = Nothing, Optional ByVal IsCopyAttachedSlot As Boolean = True)

        If oface Is Nothing Then
            MsgBox(resManager.GetString("InvalidFaceSelection"), vbCritical, "MDTools")
            Exit Sub
        End If

        If oTargetPoint Is Nothing Then
            MsgBox(resManager.GetString("NoPointSelected"), vbCritical, "MDTools")
            Exit Sub
        End If
        ' Assigned before the null check below, so the module flag reflects this call even when
        ' the method leaves early.
        bCutCav = bCut
        ' Unlike the face and point checks, this early exit shows no message.
        If oCav Is Nothing Or oCavityStruct Is Nothing Then Exit Sub
        Dim oCavityData As VESTReadCavityData980.Extensions.classes.CavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)
        If oCavityData.PrepareCavityForRead = False Then
            MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), vbCritical, "MDTools")
            Exit Sub
        Else
            ' Example: a non-virtual cavity with CavityVersion 1 is refused; a virtual cavity with
            ' version 1 passes, because IsVirtual = True makes the And false.
            If oCavityData.CavityVersion < 2 And oCavityData.IsVirtual = False Then
                MsgBox(resManager.GetString("OldVersionCavity") & vbCrLf &
                       resManager.GetString("PleaseUpdateTheCavitiesBeforeRunningThisCommand"), vbCritical, "MDTools")
                Exit Sub
            Else
                ' UCaseN makes the test case-insensitive, so any spelling of undercut is blocked.
                If CommonFunctions.UCaseN(oCavityData.CavityType) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandCannotCopyUnderCutSlot"), vbCritical, "MDTools")
                    Exit Sub
                Else
                    ' Trim makes a whitespace-only strCompId count as empty, so the source
                    ' cavity's own ComponentID is used instead.
                    If Trim(strCompId) <> "" Then
                        StrComponentID = strCompId
                    Else
                        StrComponentID = oCavityData.ComponentID
                    End If
                End If
            End If
        End If
        Dim oCopyCavity As CavityByRevolution = New CavityByRevolution(swApp, partDoc, LengthUnit)
        ' Offset-hole detection applies only to a DH structure whose AngleAlpha evaluates to 0 and
        ' that is neither virtual nor a footprint; both sides are upper-cased, so the type test
        ' ignores case.
        If oCavityStruct.CavityType.ToUpperInvariant = "DH".ToUpperInvariant _
                And CommonFunctions.EvaluateToDoubleT(oCavityStruct.AngleAlpha) = 0 And oCavityData.IsVirtual = False And oCavityStruct.IsFootPrint = False Then
            Dim oLayoutVariables As LayoutVariables = New LayoutVariables(swApp, partDoc)
            Dim oCavColl As Collection = oLayoutVariables.GetAllCavityDataCollection(swApp, partDoc, LengthUnit)
            ' The structure is moved to the target point and given the source face location before
            ' the parent lookup, so the lookup sees the hole at its new place.
            oCavityStruct.SetCavityCenterModelCord(oTargetPoint)
            oCavityStruct.FaceLocation = oCavityData.FaceLocation
            Dim CavAttachedToFP As Object = Nothing
            oLayoutVariables.GetUnConstraintOffsetHoleParentCavity(oCavityStruct, oCavColl, CavAttachedToFP)
            ' The copy becomes an offset hole when Free1 holds non-blank text or a parent cavity
            ' was returned; the DH test in the second part always holds here because of the outer
            ' condition.
            If Trim(oCavityStruct.Free1) <> "" Or (CavAttachedToFP IsNot Nothing And CommonFunctions.UCaseN(oCavityStruct.CavityType) = "DH") Then
                oCopyCavity.IsOffsetHole = True
            End If
            oCavColl = Nothing
        End If
        ' Passed before CreateCopyofCavity so the copier sees the current failure flag.
        oCopyCavity.IsFeatureFailedCCR = IsFeatureFailedCutOrCopy
        ' The returned Boolean gates nothing: the change identifier below is stored whether or not
        ' the copy succeeded.
        If oCopyCavity.CreateCopyofCavity(oface, oTargetPoint, oCav, StrComponentID, bCutCav, oCavityStruct, oFPStruct, IsCopyAttachedSlot) Then
        End If
        ' A copy records eCopyCavitySketch and a cut records eRoughCavity; all eight remaining
        ' flags are passed as False in both cases.
        If bCutCav = False Then
            StoreChangeIdentifier(swApp, partDoc, eChangeInPart.eCopyCavitySketch, False, False, False, False, False, False, False, False)
        Else
            StoreChangeIdentifier(swApp, partDoc, eChangeInPart.eRoughCavity, False, False, False, False, False, False, False, False)
        End If
        oCavityData = Nothing
    End Sub

    ''' <summary>
    ''' Fills the structure from the cavity data and, by default, gives it a new CavityID so it does
    ''' not share the source's ID; pass bCreateNewGUID = False to keep the copied ID.
    ''' </summary>
    Public Sub CopyDataInStructureFromCavity(ByVal selCavityData As VESTReadCavityData980.Extensions.classes.CavityData,
                                             ByRef oCavityStruct As CCavityStructure, Optional ByRef bFpData As Boolean = False, Optional ByVal bCreateNewGUID As Boolean = True)

        selCavityData.CopyDataInStructure(oCavityStruct, bFpData)
        If bCreateNewGUID = True Then
            oCavityStruct.CavityID = EnumAndConst.GetGUID()
        End If
        ' Free7 receives IsActiveCavity as Boolean text, "True" or "False".
        oCavityStruct.Free7 = selCavityData.IsActiveCavity.ToString
    End Sub
    ''' <summary>
    ''' Serializes the flow, type and rank of ports 1 to 6 into XML stored in Free4, then blanks the
    ''' diameter of port 1 when it evaluates to 0.
    ''' </summary>
    Public Sub changePortInformation(ByRef oCavityStructure As CCavityStructure)
        Dim oPortInfo As New EECavityProperites
        Dim ports(0 To 5) As EEPortProperites
        Dim i As Short
        ' Always reads six ports whatever NumberofPorts says; the structure numbers ports from 1,
        ' while the array slots run from 0 to 5.
        For i = 1 To 6
            ports(i - 1) = New EEPortProperites
            ports(i - 1).Flow = oCavityStructure.GetPortFlow(i)
            ports(i - 1).PortType = oCavityStructure.GetPortType(i)
            ports(i - 1).Rank = oCavityStructure.GetPortRank(i)
        Next
        oPortInfo.Ports = ports
        ' Free4 is overwritten only when the XML is non-blank, so an empty serialization leaves
        ' the previous Free4 in place.
        If oPortInfo.GetXMLString.Trim <> "" Then
            oCavityStructure.Free4 = oPortInfo.GetXMLString
        End If

        'Setting portdiameter to "" with default value of "O" in Fp Struct
        If oCavityStructure.NumberofPorts > 0 Then
            ' Only port 1 is examined, and only when the structure has at least one port.
            If MOrificePlug.evaluateCircleDia(oCavityStructure.GetPortDiameter(1)) = 0 Then
                oCavityStructure.SetPortDiameter(1, "")
            End If
        End If

        oPortInfo = Nothing
    End Sub
    ''' <summary>
    ''' For a footprint, inserts mandatory O-ring grooves for every DH entry of oCavityStructColl
    ''' and skips BH entries; the collection must be supplied when IsFootPrint is True. The passed
    ''' structure is handled on its own only when no entry in the collection is the footprint
    ''' itself. Errors are swallowed, and both library connections are closed in Finally.
    ''' </summary>
    Public Sub InsertMandatoryORingIfExistForVirtualCavity(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByVal oCavityStruct As CCavityStructure, Optional ByVal oCavityStructColl As CCavityStructs = Nothing)
        Dim bIsFPExistInColk As Boolean = False
        Dim LayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(Nothing, Nothing)
        Dim oCavityLibrary As CavityLibrary
        Dim oCavityLibAddOns As CavityAddOns
        Try
            ' Both library objects are opened on the same library path and database unit, and they
            ' are shared by every helper call below.
            oCavityLibrary = New CavityLibrary(LayoutVariables.LibraryPath, LayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            oCavityLibAddOns = New CavityAddOns(LayoutVariables.LibraryPath, LayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            If oCavityStruct.IsFootPrint = True Then
                For idx As Short = 1 To oCavityStructColl.Count
                    ' Advances idx past consecutive BH entries inside the For. Example with three
                    ' items DH, BH, DH: idx 1 is handled, at idx 2 the loop moves to 3, item 3 is
                    ' handled, and the For's own step then ends the walk. A trailing BH pushes idx
                    ' past Count and leaves the For.
                    Do While oCavityStructColl.Item(idx).CavityType.ToUpperInvariant = "BH".ToUpperInvariant
                        idx += 1
                        If oCavityStructColl.Count < idx Then
                            Exit For
                        End If
                    Loop
                    ' Once any entry is the footprint itself, the separate handling of
                    ' oCavityStruct after the loop is skipped.
                    If oCavityStructColl.Item(idx).CavityID = oCavityStructColl.Item(idx).FootPrintID Then 'checking if cavity in collection is footPrint
                        bIsFPExistInColk = True
                    End If
                    If oCavityStructColl.Item(idx).CavityType.ToLowerInvariant = "DH".ToLowerInvariant Then
                        CheckAndInsertORingForCavityStructureVIrtual(swApp, oCavityStructColl.Item(idx), oCavityLibrary, oCavityLibAddOns)
                    End If
                Next
            End If
            ' Reached alone for non-footprints, or for a footprint whose collection holds no
            ' footprint entry.
            If bIsFPExistInColk = False Then
                If oCavityStruct.CavityType.ToLowerInvariant = "DH".ToLowerInvariant Then
                    CheckAndInsertORingForCavityStructureVIrtual(swApp, oCavityStruct, oCavityLibrary, oCavityLibAddOns)
                End If
            End If
        Catch ex As Exception
        Finally
            ' Connections are closed even when the insert threw, because this runs in Finally.
            If oCavityLibrary IsNot Nothing Then oCavityLibrary.CloseConn()
            oCavityLibrary = Nothing
            If oCavityLibAddOns IsNot Nothing Then oCavityLibAddOns.Closeconn()
            oCavityLibAddOns = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Resolves the cavity's library indices and, when the add-ons list an O-ring groove for them,
    ''' reads the groove dimensions and machining rows, finds the cavity in the active document by
    ''' CavityID, and builds a virtual groove through OringGroove.
    ''' </summary>
    Private Sub CheckAndInsertORingForCavityStructureVIrtual(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByVal oCavityStruct As CCavityStructure,
                   ByVal oCavityLibrary As CavityLibrary, ByVal oCavityLibAddOns As CavityAddOns)
        Dim LayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(Nothing, Nothing)

        Dim CavityInfo As New CavityOringGrooveProperty

        Dim tempPortApplicationName As String = oCavityStruct.PortApplicationName
        ' A footprint structure of type BH leaves the method here without any groove being built.
        If oCavityStruct.IsFootPrint = True Then
            If oCavityStruct.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                If oCavityStruct.PortApplicationName.ToUpperInvariant <> oCavityStruct.CavityType.ToUpperInvariant Then
                    tempPortApplicationName = oCavityStruct.CavityType.ToUpperInvariant
                End If
                Exit Sub
            End If
        End If
        ' CavityInfo is filled by late binding with LibraryCode, CavityIndex and FootprintIndex;
        ' nothing happens when the lookup fails.
        If FindInformationNeededForThisCavity(swApp, oCavityStruct.CavityName, oCavityStruct.LibraryName, tempPortApplicationName, CavityInfo, oCavityLibrary) Then
            Dim CLen As SolidWorks.Interop.swconst.swLengthUnit_e
            ' A database unit of INCH gives inches; any other value gives millimetres.
            If LayoutVariables.GetDatabaseUnit(swApp, Nothing, True).ToUpperInvariant = "INCH".ToUpperInvariant Then
                CLen = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES
            Else
                CLen = SolidWorks.Interop.swconst.swLengthUnit_e.swMM
            End If
            Try

                ' Both indices go through CInt, so they must hold integer text; a conversion
                ' failure is caught below and reported in a message.
                If oCavityLibAddOns.IsOringGrooveExistForCavity(CavityInfo.LibraryCode, CInt(CavityInfo.CavityIndex), CInt(CavityInfo.FootprintIndex)) Then
                    CavityInfo.OringIndex = oCavityLibAddOns.GetOringIndexForCavity(CavityInfo.LibraryCode, CInt(CavityInfo.CavityIndex), CInt(CavityInfo.FootprintIndex))
                    Dim oOringGroove As New VESTDatabaseutility980.OringGrooveProperty

                    Dim Orings As DataTable
                    Dim GrooveOuterDia As Double
                    Dim GrooveWidth, GrooveLength, GrooveRadius As Double
                    Dim IsCounterBore As Boolean
                    Dim oCav As classes.CavityData

                    Orings = New DataTable
                    oOringGroove = oCavityLibAddOns.GetOringGrooveInfo(CavityInfo.OringIndex)
                    Call oCavityLibAddOns.GetOringMachiningInfo(Orings, CavityInfo.OringIndex)
                    ' Each stored groove dimension is turned into a Double by evaluateCircleDia
                    ' before it is used as geometry.
                    GrooveOuterDia = evaluateCircleDia(oOringGroove.GrooveOuterDia)
                    GrooveWidth = evaluateCircleDia(oOringGroove.GrooveWidth)
                    GrooveLength = evaluateCircleDia(oOringGroove.GrooveLength)
                    GrooveRadius = evaluateCircleDia(oOringGroove.GrooveRadius)
                    IsCounterBore = oOringGroove.IsCounterBore
                    ' The cavity must already exist in the active document under the structure's
                    ' CavityID, since the groove is built on it.
                    oCav = LayoutVariables.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, oCavityStruct.CavityID)

                    Dim oOringGroove2 As New OringGroove(swApp, swApp.ActiveDoc, CLen)
                    oOringGroove2.bIsBuiltInOR = True
                    Dim oColOrings() As String
                    Dim bAddModify As String = String.Empty
                    Dim GrooveFace As SolidWorks.Interop.sldworks.Feature = Nothing
                    Try

                        If Orings.Rows.Count > 0 Then
                            For idxOr As Integer = 0 To Orings.Rows.Count - 1
                                ' Flattens the machining rows, four slots per row: operation,
                                ' tool, diameter, depth. Example: two rows give indices 0 to 7,
                                ' with row 2 in slots 4 to 7. A DBNull value becomes an empty
                                ' string.
                                ReDim Preserve oColOrings(0 To (4 * idxOr) + 3)
                                If IsDBNull(Orings.Rows(idxOr).Item("MachiningOperation")) Then
                                    oColOrings(4 * idxOr + 0) = ""
                                Else
                                    oColOrings(4 * idxOr + 0) = Orings.Rows(idxOr).Item("MachiningOperation")
                                End If
                                If IsDBNull(Orings.Rows(idxOr).Item("MachiningToolName")) Then
                                    oColOrings(4 * idxOr + 1) = ""
                                Else
                                    oColOrings(4 * idxOr + 1) = Orings.Rows(idxOr).Item("MachiningToolName")
                                End If

                                If IsDBNull(Orings.Rows(idxOr).Item("MachiningDiameter")) Then
                                    oColOrings(4 * idxOr + 2) = ""
                                Else
                                    oColOrings(4 * idxOr + 2) = Orings.Rows(idxOr).Item("MachiningDiameter")
                                End If

                                If IsDBNull(Orings.Rows(idxOr).Item("MachiningDepth")) Then
                                    oColOrings(4 * idxOr + 3) = ""
                                Else
                                    oColOrings(4 * idxOr + 3) = Orings.Rows(idxOr).Item("MachiningDepth")
                                End If
                            Next
                        Else
                            ' With no machining rows, the array still has eight slots, all left
                            ' unset.
                            ReDim oColOrings(0 To 7)
                        End If
                        Orings = Nothing
                    Catch ex As Exception
                    End Try
                    ' The evaluated Circle0Dia of the structure is passed as the cavity diameter;
                    ' bAddModify is empty and GrooveFace is Nothing.
                    oOringGroove2.CreateOringVirtualGroove(oCav, GrooveRadius, GrooveOuterDia, GrooveWidth, GrooveLength, oOringGroove.DashNumber, IsCounterBore, evaluateCircleDia(oCavityStruct.Circle0Dia), bAddModify, GrooveFace, oColOrings, False, "?", Nothing, True)

                    oOringGroove2 = Nothing

                End If
            Catch ex As Exception
                ' Any failure while building the groove is reported with the error text and does
                ' not stop the caller.
                MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityOringGroove") & vbCrLf & Err.Description, vbOKOnly, "MDTools")
            Finally
                CLen = SolidWorks.Interop.swconst.swLengthUnit_e.swMM
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Splits the ';'-joined reply of GetLibraryCodeCavityIndexAndFootPrintIndex into LibraryCode,
    ''' CavityIndex and FootprintIndex. Example: a reply of A;12;-1 sets them to A, 12 and -1.
    ''' CavityInfo is an Object, so the same call serves both the groove and the undercut property
    ''' classes. The function returns False on an empty reply, and it also returns False with a
    ''' message when an exception occurs, such as a reply with fewer than three parts.
    ''' </summary>
    Private Function FindInformationNeededForThisCavity(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks,
                                                        ByVal CavityName As String, ByVal LibraryName As String,
                                                        ByVal PortApplicationName As String,
                                                        ByRef CavityInfo As Object, ByVal oCavityLibrary As CavityLibrary) As Boolean
        Dim Found As Boolean = False
        Try
            Dim infoString As String = oCavityLibrary.GetLibraryCodeCavityIndexAndFootPrintIndex(LibraryName, CavityName, PortApplicationName)
            If infoString <> "" Or infoString <> String.Empty Then
                Dim tempData As String() = Split(infoString, ";")
                CavityInfo.LibraryCode = tempData(0)
                CavityInfo.CavityIndex = tempData(1)
                CavityInfo.FootprintIndex = tempData(2)
                Found = True
            End If

        Catch ex As Exception
            MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityOringGroove") & vbCrLf & Err.Description, vbOKOnly, "MDTools")
        End Try
        Return Found
    End Function
    ''' <summary>
    ''' Same traversal as the O-ring entry point, but it acts on entries of type CV and inserts
    ''' undercuts; errors are shown with the exception message, and both connections are closed in
    ''' Finally.
    ''' </summary>
    Public Sub InsertMandatoryUnderCutIfExistForVirtualCavity(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByVal oCavityStruct As CCavityStructure, Optional ByVal oCavityStructColl As CCavityStructs = Nothing)
        Dim oCavityLibrary As VESTDatabaseutility980.CavityLibrary
        Dim oCavityLibAddOns As VESTDatabaseutility980.CavityAddOns
        Try
            Dim bIsFPExistInColk As Boolean = False
            Dim LayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(Nothing, Nothing)
            oCavityLibrary = New VESTDatabaseutility980.CavityLibrary(LayoutVariables.LibraryPath, LayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            oCavityLibAddOns = New VESTDatabaseutility980.CavityAddOns(LayoutVariables.LibraryPath, LayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            If oCavityStruct.IsFootPrint = True Then
                ' BH entries are skipped in the same way as in the O-ring walk, and a trailing BH
                ' ends the For.
                For idx As Short = 1 To oCavityStructColl.Count
                    Do While oCavityStructColl.Item(idx).CavityType.ToUpperInvariant = "BH".ToUpperInvariant
                        idx += 1
                        If oCavityStructColl.Count < idx Then
                            Exit For
                        End If
                    Loop

                    If oCavityStructColl.Item(idx).CavityID = oCavityStructColl.Item(idx).FootPrintID Then 'Check wether Cavity exist in Collection is FootPrint
                        bIsFPExistInColk = True
                    End If
                    If oCavityStructColl.Item(idx).CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then
                        CheckAndInsertUnderCutForVirtualCavity(swApp, oCavityStructColl.Item(idx), oCavityLibrary, oCavityLibAddOns)
                    End If
                Next
            End If
            ' Prevents handling the passed structure a second time after the collection already
            ' contained the footprint.
            If bIsFPExistInColk = False Then 'Checking whether function already call for FPCavity 
                If oCavityStruct.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then
                    CheckAndInsertUnderCutForVirtualCavity(swApp, oCavityStruct, oCavityLibrary, oCavityLibAddOns)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If oCavityLibrary IsNot Nothing Then oCavityLibrary.CloseConn()
            oCavityLibrary = Nothing
            If oCavityLibAddOns IsNot Nothing Then oCavityLibAddOns.CloseConn()
            oCavityLibAddOns = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' For a cavity whose lookup gives a FootprintIndex of -1, creates one VirtualUC for each
    ''' undercut index the add-ons list, using the undercut's geometry, a fresh GUID and the net
    ''' name of the port at the undercut depth. For a BH footprint, the lookup uses BH as the port
    ''' application name.
    ''' </summary>
    Private Sub CheckAndInsertUnderCutForVirtualCavity(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByVal oCavityStruct As CCavityStructure, ByVal oCavityLibrary As VESTDatabaseutility980.CavityLibrary,
                                                       ByVal oCavityLibAddon As VESTDatabaseutility980.CavityAddOns)

        Dim LayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(Nothing, Nothing)

        Dim CavityInfo As New CavityUnderCutProperty

        Dim tempPortApplicationName As String = oCavityStruct.PortApplicationName
        If oCavityStruct.IsFootPrint = True Then
            If oCavityStruct.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                If oCavityStruct.PortApplicationName.ToUpperInvariant <> oCavityStruct.CavityType.ToUpperInvariant Then
                    tempPortApplicationName = oCavityStruct.CavityType.ToUpperInvariant
                End If
            End If
        End If
        If FindInformationNeededForThisCavity(swApp, oCavityStruct.CavityName, oCavityStruct.LibraryName, tempPortApplicationName, CavityInfo, oCavityLibrary) Then
            ' Undercuts are added only when the lookup returned a FootprintIndex of -1; any other
            ' value skips the cavity.
            If CavityInfo.FootprintIndex = -1 Then
                Dim CLen As SolidWorks.Interop.swconst.swLengthUnit_e
                If LayoutVariables.GetDatabaseUnit(swApp, Nothing, True).ToUpperInvariant = "INCH".ToUpperInvariant Then
                    CLen = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES
                Else
                    CLen = SolidWorks.Interop.swconst.swLengthUnit_e.swMM
                End If
                Try
                    If oCavityLibAddon.IsUnderCutExistForCavity(CavityInfo.LibraryCode, CInt(CavityInfo.CavityIndex), True) Then
                        Dim tempIndices() As String
                        oCavityLibAddon.GetCavityUnderCutIndices(tempIndices, CavityInfo.LibraryCode, CInt(CavityInfo.CavityIndex), True)
                        ' No undercut is created when GetCavityUnderCutIndices leaves the array
                        ' unset.
                        If tempIndices Is Nothing = False Then
                            For idxUC As Short = 0 To tempIndices.Length - 1
                                CavityInfo.UnderCutIndex = tempIndices(idxUC)
                                Dim oUnderCutProp As New UnderCutProperty
                                oUnderCutProp = oCavityLibAddon.GetUnderCutInfo(CavityInfo.UnderCutIndex)
                                Dim cav_UCC_o As Double = oUnderCutProp.UnderCutCenterOffset

                                Dim cav_UCC_h As Double = oUnderCutProp.UnderCutHeight
                                Dim cav_UCC_d As Double = oUnderCutProp.UnderCutDepth
                                Dim cav_UC_dia As Double = oUnderCutProp.UnderCutDiameter
                                Dim cav_UCC_angR As Double = oUnderCutProp.UnderCutRotationAngle
                                ' Names are 1-based per cavity. Example: ComponentID V1 gives
                                ' V1_UC_1 and V1_UC_2 for two undercuts.
                                Dim strName As String = oCavityStruct.ComponentID & "_UC_" & (idxUC + 1).ToString
                                Dim strGUID As String = EnumAndConst.GetGUID()
                                ' Re-read for each undercut from the active document by the
                                ' structure's CavityID, so the cavity must already exist there.
                                Dim cavdata As VESTReadCavityData980.Extensions.classes.CavityData = LayoutVariables.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, oCavityStruct.CavityID)
                                Dim strUCPortNetName As String = ""
                                ' When no port spans the undercut depth, -1 comes back and the net
                                ' name stays empty.
                                Dim i As Short = SelectUCPortNumber(cavdata, cav_UCC_d)
                                If i <> -1 Then
                                    strUCPortNetName = cavdata.GetPortNetName(i)
                                End If

                                Dim oVUC As New VirtualUC(swApp, swApp.ActiveDoc, CLen, cavdata, cav_UC_dia, cav_UCC_h, cav_UCC_o, cav_UCC_d, cav_UCC_angR, strName, strGUID, strUCPortNetName, True)
                                Call oVUC.CreateUC(True)
                                oVUC = Nothing
                            Next
                        End If

                    End If
                Catch ex As Exception
                    MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityUndercut") & vbCrLf & ex.Message, vbOKOnly, "MDTools")
                Finally
                    CLen = SolidWorks.Interop.swconst.swLengthUnit_e.swMM
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies columns 0 to 3 of grid rows 0 to 6 into machining slots 1 to 7; any exception, for
    ''' example from a grid with fewer rows, stops the copy silently.
    ''' </summary>
    Private Sub SetMachinInfoInPart(ByVal oUnderCutData As classes.CavityData, ByVal oDataGridView As DataGridView)
        Try
            For idx As Short = 0 To 6
                oUnderCutData.SetMachineOperation(idx + 1, CStr(oDataGridView.Item(0, idx).Value))
                oUnderCutData.SetMachineTool(idx + 1, CStr(oDataGridView.Item(1, idx).Value))
                oUnderCutData.SetMachineDia(idx + 1, CStr(oDataGridView.Item(2, idx).Value))
                oUnderCutData.SetMachineDepth(idx + 1, CStr(oDataGridView.Item(3, idx).Value))
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first port, in order 1 to NumberOfPorts, whose circle spans the undercut depth,
    ''' or -1 when none does. The span runs from depth - diameter/2 to depth + diameter/2, both ends
    ''' inclusive after rounding to 4 decimals. Example: a port at depth 20 with diameter 6 spans 17
    ''' to 23, so a depth of 18 picks it and a depth of 25 does not. Ports with an empty diameter
    ''' are skipped.
    ''' </summary>
    Public Function SelectUCPortNumber(ByVal oCavityData As classes.CavityData, ByVal UCDepth As Double) As Short
        Dim i As Short

        For i = 1 To oCavityData.NumberOfPorts
            If oCavityData.GetPortDiameter(i) <> "" Then
                If oCavityData.GetPortDiameter(i) <> 0.0 Then
                    Dim pconSurfaceAtPortHeight As Double = evaluateCircleDia(oCavityData.GetPortDepth(i)) - (evaluateCircleDia(oCavityData.GetPortDiameter(i)) / 2)
                    Dim pconSurfaceAtBottomDepth As Double = evaluateCircleDia(oCavityData.GetPortDepth(i)) + (evaluateCircleDia(oCavityData.GetPortDiameter(i)) / 2)
                    If (Math.Round(pconSurfaceAtPortHeight, 4) <= Math.Round(UCDepth, 4)) And (Math.Round(UCDepth, 4) <= Math.Round(pconSurfaceAtBottomDepth, 4)) Then
                        Return i
                    End If
                End If
            End If
        Next i
        Return -1
    End Function
    ''' <summary>
    ''' Applies the same span rule to a CCavityStructure, for callers that have no CavityData.
    ''' </summary>
    Public Function SelectUCPortNumber(ByVal oCavityData As CCavityStructure, ByVal UCDepth As Double) As Short
        Dim i As Short

        For i = 1 To oCavityData.NumberofPorts
            If oCavityData.GetPortDiameter(i) <> "" Then
                If oCavityData.GetPortDiameter(i) <> 0.0 Then
                    Dim pconSurfaceAtPortHeight As Double = evaluateCircleDia(oCavityData.GetPortDepth(i)) - (evaluateCircleDia(oCavityData.GetPortDiameter(i)) / 2)
                    Dim pconSurfaceAtBottomDepth As Double = evaluateCircleDia(oCavityData.GetPortDepth(i)) + (evaluateCircleDia(oCavityData.GetPortDiameter(i)) / 2)
                    If (Math.Round(pconSurfaceAtPortHeight, 4) <= Math.Round(UCDepth, 4)) And (Math.Round(UCDepth, 4) <= Math.Round(pconSurfaceAtBottomDepth, 4)) Then
                        Return i
                    End If
                End If
            End If
        Next i
        Return -1
    End Function

End Module
