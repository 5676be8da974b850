' Inserts a cavity, and for a footprint its port sub-cavities, into the active SolidWorks part
' from a CCavityStructure. In virtual design mode the structures go to a VirtualFootprint, which
' places them on a face at a point; otherwise the class's CreateCavityFromStructureData routines
' build the features. Both methods store the component ID and its "ATT" attribute name in class
' fields before any creation call, and the convert variant also uses the IsCallFromConvert and
' SkipColoringOnInsert fields. After creation, the convert variant fixes features that rebuild
' with errors by moving their centre point, applies envelopes, and ties "DH" cavities to another
' cavity looked up by ID.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTCavityStructure980
Imports VESTVirtualFeature980
Imports VestDatabaseUtility980.modCavityDatabaseUtility
Imports VestDatabaseUtility980.MdlGearDatabaseUtility
Imports VestDatabaseUtility980.ModAntFeedDataBaseUtility
Imports VESTLockCheck980.modLockcheck
Imports VESTDRC980.modDimensionMod
Imports VESTDRC980.modDrc
Imports VESTDRC980.MdlInformationCavity
Imports TeltaTo980.modFixRefference
Imports VESTCreateSlot980.modCreateSlot
Imports VESTCavityGraphics980.MdlInsertAutoshape
Imports VESTMDToolsSettings980.MdlGlobalConstants
Imports VESTNetColor980.MdlColoring

Partial Public Class CavityByRevolution



    ''' <summary>
    ''' Example: oCaviyCompID "C1" makes Attname "C1ATT". Returns False only when non-virtual
    ''' creation reports failure; the virtual path returns True whatever InsertCavity does.
    ''' </summary>
    Public Function UpgradePrvCavity(ByRef oCaviyCompID As String, ByRef oface As Face2,
                                     ByRef oPoint As MathPoint,
                                     ByRef oCavityStruct As CCavityStructure,
                                     Optional ByRef oCavityStructColl As CCavityStructs = Nothing,
                                     Optional ByRef oParentCavCPoint As MathPoint = Nothing,
                                     Optional ByRef FPRotation As Double = 0, Optional ByVal IsVirtualDesignMode As Boolean = False) As Boolean
        strComponentFootprintID = oCaviyCompID
        Attname = strComponentFootprintID & "ATT"
        ' The feature tree, tree window and graphics updates are switched off while many entities
        ' are added, and SetAddToDB(True) puts sketch entities straight into the model without
        ' inference snapping. Each exit path switches all of them back.
        oModelView.SuppressWaitCursorDuringRedraw = False
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)
        swfeatmngr.EnableFeatureTree = False
        swfeatmngr.EnableFeatureTreeWindow = False
        oModelView.EnableGraphicsUpdate = False
        If IsVirtualDesignMode Then
            Dim oFD As VirtualFootprint
            Dim oPortSubCavityStruct() As CCavityStructure
            ' For a footprint with a port collection, each port gets the parent's CavityID as its
            ' FootPrintID and goes into a zero-based array that grows by one per item, so a
            ' collection of 3 gives indexes 0 to 2. With no collection the array stays Nothing and
            ' is passed on as Nothing.
            If Not oCavityStructColl Is Nothing And oCavityStruct.IsFootPrint Then
                Dim oSubStruct As CCavityStructure
                Dim iCount As Integer = oCavityStructColl.Count
                Dim i As Integer = 0
                For i = 1 To iCount
                    oSubStruct = New CCavityStructure
                    oSubStruct = oCavityStructColl.Item(i)
                    ReDim Preserve oPortSubCavityStruct(i - 1)
                    oSubStruct.FootPrintID = oCavityStruct.CavityID
                    changePortInformation(oSubStruct)
                    oPortSubCavityStruct(i - 1) = oSubStruct
                Next
            End If

            ' The main structure goes through changePortInformation after its ports.
            changePortInformation(oCavityStruct)


            ' Here FootPrintID is set even when the structure is not a footprint; the convert
            ' variant sets it only for footprints.
            oCavityStruct.FootPrintID = oCavityStruct.CavityID
            oCavityStruct.ComponentID = strComponentFootprintID

            oFD = New VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, oPortSubCavityStruct)

            If Not oFD Is Nothing Then

                oFD.ComponetID = strComponentFootprintID
                ' The last two arguments are True, True here and True, False in the convert
                ' variant.
                oFD.InsertCavity(oface, oPoint, FPRotation, True, True)

            End If
            oFD = Nothing
        Else
            ' Axis planes are created before the non-virtual build.
            CreateAxisPlanes()

            ' On failure every UI and database setting changed above is restored before returning
            ' False.
            If CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oCavityStructColl, True, Nothing, "", False) = False Then
                UpgradePrvCavity = False
                swfeatmngr.EnableFeatureTree = True
                swfeatmngr.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                Exit Function
            End If


        End If
        ' Restores the settings in the reverse of the success path's earlier switches and reports
        ' success.
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        swfeatmngr.EnableFeatureTree = True
        swfeatmngr.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        oModelView.SuppressWaitCursorDuringRedraw = True
        UpgradePrvCavity = True
    End Function

    ''' <summary>
    ''' Unlike UpgradePrvCavity, this variant leaves the feature tree and graphics settings
    ''' unchanged. It adds the envelope step, the error-recovery shifts and the "DH" constraint
    ''' step.
    ''' </summary>
    Public Function UpgradePrvCavityForConvert(ByRef oCaviyCompID As String, ByRef oface As Face2,
                                     ByRef oPoint As MathPoint,
                                     ByRef oCavityStruct As CCavityStructure,
                                     Optional ByRef oCavityStructColl As CCavityStructs = Nothing,
                                     Optional ByRef oParentCavCPoint As MathPoint = Nothing,
                                     Optional ByRef FPRotation As Double = 0, Optional ByVal IsVirtualDesignMode As Boolean = False,
                                        Optional ByVal SuppressCavityFailureMsg As Boolean = False) As Boolean
        strComponentFootprintID = oCaviyCompID
        Attname = strComponentFootprintID & "ATT"
        If IsVirtualDesignMode Then
            Dim oFD As VirtualFootprint
            Dim oPortSubCavityStruct() As CCavityStructure
            If Not oCavityStructColl Is Nothing And oCavityStruct.IsFootPrint Then
                Dim oSubStruct As CCavityStructure
                Dim iCount As Integer = oCavityStructColl.Count
                Dim i As Integer = 0
                For i = 1 To iCount
                    oSubStruct = New CCavityStructure
                    oSubStruct = oCavityStructColl.Item(i)
                    ReDim Preserve oPortSubCavityStruct(i - 1)
                    oSubStruct.FootPrintID = oCavityStruct.CavityID
                    changePortInformation(oSubStruct)
                    oPortSubCavityStruct(i - 1) = oSubStruct
                Next
            End If

            changePortInformation(oCavityStruct)

            If oCavityStruct.IsFootPrint Then
                oCavityStruct.FootPrintID = oCavityStruct.CavityID
            End If
            oCavityStruct.ComponentID = strComponentFootprintID

            oFD = New VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, oPortSubCavityStruct)

            If Not oFD Is Nothing Then

                oFD.ComponetID = strComponentFootprintID
                oFD.InsertCavity(oface, oPoint, FPRotation, True, False)

            End If
            oFD = Nothing
            ' The created feature is named "ID-PortApplicationName" for a footprint and plain "ID"
            ' otherwise, so ID "C1" with port "P" gives "C1-P". A lookup exception is swallowed,
            ' leaving Nothing, and then no envelope is made.
            Dim CavityFeatObj As Object = Nothing
            Try
                If oCavityStruct.IsFootPrint = True Then
                    CavityFeatObj = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)

                Else
                    CavityFeatObj = partDoc.FeatureByName(strComponentFootprintID)
                End If
            Catch ex As Exception
            End Try
            'Apply Envelope to the Footprint Feature of SeprationPlacecd options
            If CavityFeatObj IsNot Nothing Then
                ' Free9 carries the envelope argument; Nothing or an empty string skips the
                ' envelope.
                If Not oCavityStruct.Free9 Is Nothing Then
                    If oCavityStruct.Free9 <> String.Empty Then
                        Dim oEnvelope As New VESTAssyEnvelope980.CreateEnvelope(swApp, partDoc, LengthUnit)
                        oEnvelope.CreateEnvelope(CavityFeatObj, oCavityStruct.Free9, False, True)
                        oEnvelope = Nothing
                    End If
                End If
            End If
        Else
            ' IsCallFromConvert stays True until the end of the method.
            IsCallFromConvert = True

            CreateAxisPlanes()

            ' The non-virtual path collects only port feature names, built as ComponentID & "-" &
            ' PortApplicationName, not the structures themselves.
            Dim oPortSubCavStructName() As String
            If Not oCavityStructColl Is Nothing And oCavityStruct.IsFootPrint Then
                Dim oSubStruct As CCavityStructure
                Dim iCount As Integer = oCavityStructColl.Count
                Dim i As Integer = 0
                For i = 1 To iCount
                    oSubStruct = New CCavityStructure
                    oSubStruct = oCavityStructColl.Item(i)
                    ReDim Preserve oPortSubCavStructName(i - 1)
                    oSubStruct.FootPrintID = oCavityStruct.CavityID
                    changePortInformation(oSubStruct)
                    oPortSubCavStructName(i - 1) = oSubStruct.ComponentID & "-" & oSubStruct.PortApplicationName
                Next
            End If

            SkipColoringOnInsert = False

            ' The footprint rotation is stored on the structure as its envelope angle.
            oCavityStruct.FPEnvelopeAngle = FPRotation
            Dim strErrMsg As String = ""
            Dim IsCavityCreationSuccesful As Boolean = False

            ' The cavity counts as angled if the main structure or any port has AngleBeta above 0.
            ' For example, main 0 and port 2 at 15 gives True, and the scan stops at port 2.
            Dim b_Is_Angled_cavity As Boolean = False
            If oCavityStruct.AngleBeta > 0 Then
                b_Is_Angled_cavity = True
            End If
            If Not b_Is_Angled_cavity Then
                If Not oCavityStructColl Is Nothing Then
                    Dim Num_Of_Subport As Short = oCavityStructColl.Count
                    For i As Short = 1 To Num_Of_Subport
                        If oCavityStructColl.Item(i).AngleBeta > 0 Then
                            b_Is_Angled_cavity = True
                            Exit For
                        End If
                    Next
                End If
            End If
            ' CavityVersion is compared as a string, so "5.1" takes the first branch and "3.0" the
            ' second. Above "5.0", only non-footprint angled cavities use
            ' CreateCavityFromStructureData; all others use the Hole routine. If neither branch
            ' runs, the result stays False and the failure path below runs.
            If CavityVersion > "5.0" Then

                If b_Is_Angled_cavity And oCavityStruct.IsFootPrint = False Then
                    IsCavityCreationSuccesful = CreateCavityFromStructureData(oface, oPoint, oCavityStruct,
                        strComponentFootprintID, Attname, oCavityStructColl, False,
                        oPortSubCavStructName, strErrMsg, SuppressCavityFailureMsg)
                Else
                    IsCavityCreationSuccesful = CreateCavityFromStructureDataHole(oface, oPoint, oCavityStruct,
                        strComponentFootprintID, Attname, oCavityStructColl, False,
                        oPortSubCavStructName, strErrMsg, SuppressCavityFailureMsg, False)
                End If

            ElseIf CavityVersion > "2.0" Then

                IsCavityCreationSuccesful = CreateCavityFromStructureData(oface, oPoint, oCavityStruct,
           strComponentFootprintID, Attname, oCavityStructColl, False,
                                                                            oPortSubCavStructName, strErrMsg, SuppressCavityFailureMsg)
            End If

            ' After a rebuild, strErrMsg is used as a feature name. If a feature with that name
            ' exists, it is selected and deleted before returning False.
            If IsCavityCreationSuccesful = False Then
                partDoc.EditRebuild3()
                Dim oFailedFeature As Feature = partDoc.FeatureByName(strErrMsg)
                If oFailedFeature Is Nothing Then
                Else
                    Dim bFailedFeatSelected As Boolean = oFailedFeature.Select2(False, 0)
                    partDoc.Extension.DeleteSelection2(3)
                End If
                SkipColoringOnInsert = False
                UpgradePrvCavityForConvert = False
                Exit Function
            End If

            ' Recovery ladder: GetErrorCode2 returns the feature's error code and sets bflag to
            ' whether it is only a warning. Only real errors, where bflag is False, trigger a
            ' centre-point shift and recolouring.
            Dim oSubCavity As Object
            Dim oSubCavityFeat As Feature
            Try
                oSubCavity = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
            Catch ex As Exception
            End Try
            Dim bflag As Boolean = True
            If oSubCavity.GetErrorCode2(bflag) <> 0 Then
                If bflag = False Then
                    Dim iLayoutVars As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                    iLayoutVars.ShiftCavityCenterPointToResolveFeatureErrorOnConvert(oSubCavity, LengthUnit)
                    iLayoutVars = Nothing
                    Dim ColorCavity As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                    ColorCavity.ColorCavityWithCavityObject(oSubCavity, "", Nothing, Nothing, True)
                    ColorCavity = Nothing
                End If

            End If

            ' The second step looks the feature up again after the first shift and shifts with
            ' multiplier 10.
            Try
                oSubCavity = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                oSubCavityFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
            Catch ex As Exception
            End Try
            If oSubCavity.GetErrorCode2(bflag) <> 0 Then
                If bflag = False Then
                    Dim iLayoutVars As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                    iLayoutVars.ShiftCavityCenterPointToResolveFeatureErrorByMultipler(oSubCavity, LengthUnit, 10)
                    iLayoutVars = Nothing
                    Dim ColorCavity As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                    ColorCavity.ColorCavityWithCavityObject(oSubCavity, "", Nothing, Nothing, True)
                    ColorCavity = Nothing
                End If

            End If

            ' The third step uses multiplier 100.
            Try
                oSubCavity = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                oSubCavityFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
            Catch ex As Exception
            End Try
            If oSubCavity.GetErrorCode2(bflag) <> 0 Then
                If bflag = False Then
                    Dim iLayoutVars As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                    iLayoutVars.ShiftCavityCenterPointToResolveFeatureErrorByMultipler(oSubCavity, LengthUnit, 100)
                    iLayoutVars = Nothing
                    Dim ColorCavity As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                    ColorCavity.ColorCavityWithCavityObject(oSubCavity, "", Nothing, Nothing, True)
                    ColorCavity = Nothing
                End If

            End If
            ' The last step reuses the feature from the 100 step and moves it back to its original
            ' position.
            If oSubCavity.GetErrorCode2(bflag) <> 0 Then
                If bflag = False Then
                    Dim iLayoutVars As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                    iLayoutVars.ShiftCavityCenterPointToResolveFeatureErrorToOriginalPosition(oSubCavity, LengthUnit, 111)
                    iLayoutVars = Nothing
                    Dim ColorCavity As New VESTColorCavity980.Coloring(swApp, partDoc, LengthUnit)
                    ColorCavity.ColorCavityWithCavityObject(oSubCavity, "", Nothing, Nothing, True)
                    ColorCavity = Nothing
                End If

            End If

            ' The component ID is written back onto the structure after creation.
            oCavityStruct.ComponentID = strComponentFootprintID


            ' The envelope flags here are True, False, the reverse of the virtual path's False,
            ' True.
            If Not oSubCavity Is Nothing Then
                If Not oCavityStruct.Free9 Is Nothing Then
                    If oCavityStruct.Free9 <> String.Empty Then
                        Dim oEnvelope As New VESTAssyEnvelope980.CreateEnvelope(swApp, partDoc, LengthUnit)
                        oEnvelope.CreateEnvelope(oSubCavity, oCavityStruct.Free9, True, False)
                        oEnvelope = Nothing
                    End If
                End If
            End If
            If oSubCavity Is Nothing Then
                oSubCavity = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                oSubCavityFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
            End If
            oSubCavity = Nothing

        End If


        ' Constraint the lower Cavity to the Top Cavity
        If oCavityStruct.CavityType.ToUpperInvariant = "DH".ToUpperInvariant And oCavityStruct.Free1 <> "" Then

            ' For a "DH" cavity, Free1 holds another cavity's ID, matched case-insensitively. That
            ' cavity's ComponentID replaces strComponentFootprintID and its data goes to
            ' MOrificePlug.selectedCavityData before ConstrainCavity. If no match is found, the
            ' method returns True without constraining and leaves IsCallFromConvert unchanged.
            Dim oCavData As VESTReadCavityData980.Extensions.classes.CavityData = Nothing
            GetCavityDataByID(oCavityStruct.Free1, swApp, oCavData)
            If Not oCavData Is Nothing Then
                ' Will Get the Component ID of the Lower Cavity to be Constrained
                strComponentFootprintID = oCavData.ComponentID
                MOrificePlug.selectedCavityData = oCavData

            Else
                UpgradePrvCavityForConvert = True
                SkipColoringOnInsert = False
                Exit Function
            End If

            ' The constrained feature's name comes from this structure's trimmed ComponentID and
            ' port name, so " C1 " and "P" give "C1-P".
            ConstrainCavity(Trim(oCavityStruct.ComponentID) & "-" & oCavityStruct.PortApplicationName)
            partDoc.EditRebuild3()
        End If
        UpgradePrvCavityForConvert = True
        SkipColoringOnInsert = False
        IsCallFromConvert = False
    End Function
    ''' <summary>
    ''' Reads every cavity's data from the active document, not partDoc, and takes the first
    ''' case-insensitive CavityID match. With no match, oCavData keeps whatever the caller passed
    ''' in.
    ''' </summary>
    Public Sub GetCavityDataByID(ByVal StrID As String, ByVal oApp As SldWorks, ByRef oCavData As VESTReadCavityData980.Extensions.classes.CavityData)
        Dim ilayoutV As New VESTReadCavityData980.Extensions.classes.LayoutVariables(oApp, oApp.ActiveDoc)
        Dim CavityDataArr As Collection = ilayoutV.GetAllCavityDataCollection(oApp, oApp.ActiveDoc, LengthUnit)
        For Each oItemCavData As VESTReadCavityData980.Extensions.classes.CavityData In CavityDataArr
            If oItemCavData.CavityID.ToUpperInvariant = StrID.ToUpperInvariant Then
                oCavData = oItemCavData
                Exit For
            End If
        Next
    End Sub

    ' Purpose to try to immediately free the memory for avoiding AccessViolation error
    Public Sub ForceFinalize()
        ' After the forced collection, WaitForPendingFinalizers blocks until the finalizers it
        ' queued have run.
        Finalize()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Class
