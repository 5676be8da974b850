' Keeps a per-part record of which cavities should show a construction circle, and draws or
' deletes that circle as a sketch on the cavity face. The record is one string parameter on an
' attribute instance, found as a feature by name. Each row is the row separator, then the cavity
' ID, the field separator and a Short flag: 1 after a circle is drawn, 0 after it is cleared.
' DisplaySuppressesFootprintCavityAsCircle and ShowHideAllSuppressedFootprintCavityAsCircle check
' the footprint, ports and unit, then call CreateSuppressCavityCircle and write the flag. Deletion
' finds the circle by the same ComponentID-PortApplicationName-SuppressedCircle feature name that
' creation assigns.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes

Module DisplayCircleForSuppressedFPCavities
    ''' <summary>
    ''' Attribute definition name, passed to DefineAttribute only when the attribute instance has to
    ''' be created.
    ''' </summary>
    Private Const ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo As String = "VESTMDTOOLSSuppressCavityCircle"
    Private Const ATTB_ShowSuppressCircle As String = "SUPPRESSCAVITYCIRCLEINFO" 'this attribute stores information like which cavities in Part have circle visibility suppressed, used later for showing all circle 

    'V~!F!~V separates the fields of suppressed cavity circle info (CavityID, IsShow), used in string building
    Private Const VESTFIELDSEPERATORVEST As String = "V~!F!~V"

    ' V~!R!~V separates the rows of suppressed cavity circle info (CavityID, IsShow)
    Private Const VESTROWSEPERATORVEST As String = "V~!R!~V"

    ''' <summary>
    ''' Shared between CreateSuppressCavityCircle, which sets it from the new sketch, and
    ''' AddRelationByType, which reads it, so a relation can only be added after a circle sketch has
    ''' been opened.
    ''' </summary>
    Private swSketchRelMan As SolidWorks.Interop.sldworks.SketchRelationManager
    ''' <summary>
    ''' Scans the stored rows for the first whose ID matches CavityID, ignoring case, and returns
    ''' its flag. It returns 0 when CavityID is blank, nothing is stored, or no row matches, so a
    ''' missing row reads the same as a stored 0.
    ''' </summary>
    Public Function GetStoredSuppCavityCircleInfo(oApp As SldWorks, CavityID As String, oPartDoc As ModelDoc2) As Short
        GetStoredSuppCavityCircleInfo = False

        Dim CirlceAttbValue As String
        CirlceAttbValue = getPartComponentDefAttributeValue(ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo, ATTB_ShowSuppressCircle, ATTB_ShowSuppressCircle, oPartDoc, oApp)
        CirlceAttbValue = Trim(CirlceAttbValue)
        ' The attribute is read before this check, but a blank ID still returns 0 without
        ' scanning.
        If Trim(CavityID) = "" Then
            Exit Function
        End If
        If Trim(CirlceAttbValue) <> "" Then
            Dim eColIndex As Short
            Dim vParam1Array As Object
            ' Because each row begins with the separator, the first element after Split is empty
            ' and is skipped below.
            vParam1Array = Split(CirlceAttbValue, VESTROWSEPERATORVEST)
            For eColIndex = 0 To UBound(vParam1Array)
                If Trim(CStr(vParam1Array(eColIndex))) = "" Then Continue For
                Dim vOneCavInfo As Object
                Dim OneCavityID As String
                vOneCavInfo = Split(CStr(vParam1Array(eColIndex)), VESTFIELDSEPERATORVEST)
                OneCavityID = vOneCavInfo(0)
                ' The stored ID is trimmed but CavityID is only upper-cased, so a CavityID with
                ' surrounding spaces matches no row.
                If UCase(Trim(OneCavityID)) = UCase(CavityID) Then
                    ' The flag text is converted to Short, e.g. "1" gives 1. The loop stops at the
                    ' first match.
                    GetStoredSuppCavityCircleInfo = vOneCavInfo(1)
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Returns "" when there is no feature named AttributeName, when it is not an attribute, or
    ''' when it lacks ParamName. Otherwise it returns the parameter's string value. AttributeSetName
    ''' is not consulted on this read path.
    ''' </summary>
    Private Function getPartComponentDefAttributeValue(ByVal AttributeSetName As String, AttributeName As String, ParamName As String, ByRef oPartDoc As ModelDoc2, ByRef oAppObj As SldWorks) As String
        Dim swFeat As Feature
        Dim swAttb As Attribute
        Dim swParam As Parameter

        swFeat = oPartDoc.FeatureByName(AttributeName)
        If swFeat Is Nothing Then
            getPartComponentDefAttributeValue = ""
        Else
            ' GetSpecificFeature2 turns the feature into its Attribute object so the named
            ' parameter can be read.
            swAttb = swFeat.GetSpecificFeature2()
            If Not swAttb Is Nothing Then
                swParam = swAttb.GetParameter(ParamName)
                If Not swParam Is Nothing Then
                    getPartComponentDefAttributeValue = swParam.GetStringValue
                Else
                    getPartComponentDefAttributeValue = ""
                End If
            Else
                getPartComponentDefAttributeValue = ""
            End If
        End If
        swFeat = Nothing
        swAttb = Nothing
        swParam = Nothing
    End Function
    ''' <summary>
    ''' Replaces any row for CavityID, ignoring case, with a new row holding isShowCircle, which
    ''' always ends up last. Example: stored "R A F 1 R B F 0" (R and F are the separators), with
    ''' CavityID "A" and flag 0, becomes "R B F 0 R A F 0".
    ''' </summary>
    Public Sub SetSuppressedCavityCircleInfo(oApp As SldWorks, CavityID As String, ByRef oPartDoc As ModelDoc2, isShowCircle As Short)

        Dim StoredAttbValue As String
        StoredAttbValue = String.Empty

        Dim NewCavityCircleAttb As String
        ' The row is built before the blank check, but nothing is written when CavityID is blank.
        NewCavityCircleAttb = VESTROWSEPERATORVEST & CavityID & VESTFIELDSEPERATORVEST & CStr(isShowCircle)

        If Trim(CavityID) = "" Then Exit Sub

        StoredAttbValue = getPartComponentDefAttributeValue(ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo, ATTB_ShowSuppressCircle, ATTB_ShowSuppressCircle, oPartDoc, oApp)

        StoredAttbValue = Trim(StoredAttbValue)

        Dim ArrCircleInfo() As String
        Dim vParam1Array, vOneCavInfo As Object
        Dim eColIndex, rColIndex As Short
        Dim isCircleEntryExist As Boolean
        isCircleEntryExist = False
        rColIndex = -1
        If Trim(StoredAttbValue) <> "" Then
            vParam1Array = Split(StoredAttbValue, VESTROWSEPERATORVEST)
            For eColIndex = 0 To UBound(vParam1Array)
                If Trim(CStr(vParam1Array(eColIndex))) = "" Then Continue For
                vOneCavInfo = Split(CStr(vParam1Array(eColIndex)), VESTFIELDSEPERATORVEST)
                ' Every existing row for this cavity is dropped here, so the rewritten string
                ' holds at most one row per ID under case-insensitive comparison.
                If UCase(Trim(vOneCavInfo(0))) = UCase(CavityID) Then
                    Continue For
                Else
                    Dim newCavAttb As String
                    newCavAttb = ""
                    ' Kept rows are rebuilt with trimmed fields and their own leading separator.
                    ' An empty second field makes index 1 fail, since only one field is present.
                    newCavAttb = newCavAttb & VESTROWSEPERATORVEST & Trim(vOneCavInfo(0))
                    newCavAttb = newCavAttb & VESTFIELDSEPERATORVEST & Trim(vOneCavInfo(1))
                    rColIndex = rColIndex + 1
                    ReDim Preserve ArrCircleInfo(rColIndex)
                    ArrCircleInfo(rColIndex) = newCavAttb
                End If
            Next
            ' Each element already starts with the row separator, so Join leaves an empty row
            ' between neighbours. Readers skip empty rows, so this does not change what is read
            ' back.
            If rColIndex >= 0 Then
                StoredAttbValue = Join(ArrCircleInfo, VESTROWSEPERATORVEST)
            Else
                StoredAttbValue = String.Empty
            End If
        End If
        ' The new row starts with its own separator, so it can be appended straight onto an empty
        ' or non-empty string.
        StoredAttbValue = StoredAttbValue & NewCavityCircleAttb

        ' The whole string is written back, replacing the previous value.
        setPartComponentDefAttribute(ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo, ATTB_ShowSuppressCircle, StoredAttbValue, ATTB_ShowSuppressCircle, oApp, oPartDoc)


    End Sub
    ''' <summary>
    ''' Writes AttributeValue into the string parameter, creating the attribute instance on the
    ''' document when no feature of that name exists. With On Error Resume Next, any failing call is
    ''' passed over and the error is cleared at the end, so callers never see an exception or a
    ''' result.
    ''' </summary>
    Private Sub setPartComponentDefAttribute(ByVal AttributeSetName As String, AttributeName As String, AttributeValue As String, ParamName As String, ByRef oAppObj As SldWorks, ByRef oPartDoc As ModelDoc2)
        On Error Resume Next

        Dim swAttDef As AttributeDef
        Dim swFeat As Feature
        Dim swAttb As Attribute
        Dim swParam As Parameter
        Dim boolstatus As Boolean

        swFeat = oPartDoc.FeatureByName(AttributeName)



        If swFeat Is Nothing Then
            swAttDef = oAppObj.DefineAttribute(AttributeSetName)
            ' Options after the name are passed as given. A Nothing result is taken to mean the
            ' definition still lacks the parameter and is not registered.
            swAttb = swAttDef.CreateInstance5(oPartDoc, oPartDoc, AttributeName, 1, 1)
            If swAttb Is Nothing Then
                boolstatus = swAttDef.AddParameter(ParamName, 1, 0, 0)
                boolstatus = swAttDef.Register
                swAttb = swAttDef.CreateInstance5(oPartDoc, oPartDoc, AttributeName, 1, 1)
                If Not swAttb Is Nothing Then
                    swParam = swAttb.GetParameter(ParamName)
                End If
            Else
                swParam = swAttb.GetParameter(ParamName)
                ' An instance created without the parameter is deleted and recreated after the
                ' parameter is added to the definition.
                If swParam Is Nothing Then
                    boolstatus = swAttb.Delete(True)
                    boolstatus = swAttDef.AddParameter(ParamName, 1, 0, 0)
                    boolstatus = swAttDef.Register
                    swAttb = swAttDef.CreateInstance5(oPartDoc, oPartDoc, AttributeName, 1, 1)
                    If Not swAttb Is Nothing Then
                        swParam = swAttb.GetParameter(ParamName)
                    End If
                End If
            End If
            If Not swParam Is Nothing Then
                boolstatus = swParam.SetStringValue2(AttributeValue, 1, "")
            End If
        Else
            ' Existing feature: only the parameter value is overwritten; the definition is not
            ' touched.
            swAttb = swFeat.GetSpecificFeature2()
            If Not swAttb Is Nothing Then
                swParam = swAttb.GetParameter(ParamName)
            End If
            If Not swParam Is Nothing Then
                boolstatus = swParam.SetStringValue2(AttributeValue, 1, "")
            End If
        End If
        swFeat = Nothing
        swAttb = Nothing
        swParam = Nothing
        swAttDef = Nothing
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Fills the dictionary passed in with one entry per stored row: cavity ID as key and flag as
    ''' value. The dictionary object itself is changed, so callers may ignore the return value.
    ''' Dictionary.Add throws on a repeated key; the writer drops case-insensitive duplicates before
    ''' it appends.
    ''' </summary>
    Public Function GetStoredSuppCavityCircleInfoAsColl(oSwApp As SldWorks, ByRef oPartDoc As ModelDoc2, ByVal CavityInfoColl As Collections.Generic.Dictionary(Of String, Short)) As Collections.Generic.Dictionary(Of String, Short)
        Dim StoredAttbValue As String

        StoredAttbValue = getPartComponentDefAttributeValue(ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo, ATTB_ShowSuppressCircle, ATTB_ShowSuppressCircle, oPartDoc, oSwApp)
        StoredAttbValue = Trim(StoredAttbValue)
        If Trim(StoredAttbValue) <> "" Then
            Dim eColIndex As Short
            Dim vParam1Array As Object
            vParam1Array = Split(StoredAttbValue, VESTROWSEPERATORVEST)
            For eColIndex = 0 To UBound(vParam1Array)
                If Trim(CStr(vParam1Array(eColIndex))) = "" Then Continue For
                Dim vOneCavInfo As Object
                vOneCavInfo = Split(CStr(vParam1Array(eColIndex)), VESTFIELDSEPERATORVEST)
                ' CShort throws if a row lacks a numeric second field, and that error is not
                ' caught here.
                CavityInfoColl.Add(CStr(vOneCavInfo(0)), CShort(vOneCavInfo(1)))
            Next
        End If
        GetStoredSuppCavityCircleInfoAsColl = CavityInfoColl
    End Function
    ''' <summary>
    ''' Draws the circle for one footprint cavity and stores flag 1, returning True only when a
    ''' circle was made. Unlike DrawCircleOnCavity, it also checks the layout setting, the footprint
    ''' membership and, optionally, the stored flag before the shared checks.
    ''' </summary>
    Public Function DisplaySuppressesFootprintCavityAsCircle(ByVal SelectedCavity As Object, oSwApp As SldWorks, oPartDoc As ModelDoc2, CheckBlankNet As Boolean, Optional CheckCircleVisibilityValue As Boolean = True) As Boolean
        Dim SelectedCavityData As CavityData
        SelectedCavityData = New CavityData(oSwApp, SelectedCavity, oPartDoc, swLengthUnit_e.swMETER)

        Dim LayoutVar As LayoutVariables
        LayoutVar = New LayoutVariables(oSwApp, oPartDoc)

        Dim isPrepared As Boolean
        isPrepared = SelectedCavityData.PrepareCavityForRead
        ' A cavity that cannot be read returns False without touching the stored record.
        If isPrepared = False Then

            Err.Clear()
            SelectedCavityData = Nothing
            Exit Function
        End If
        ' When the layout turns these circles off, the flag is recorded as 0, but no existing
        ' circle is deleted here.
        If LayoutVar.CircleForSuppressedFootprintCavities = False Then
            Try
                SetSuppressedCavityCircleInfo(oSwApp, SelectedCavityData.CavityID, oPartDoc, 0)
            Catch ex As Exception
            End Try
            DisplaySuppressesFootprintCavityAsCircle = False
            Exit Function
        End If
        If SelectedCavityData.IsFootPrint = False Then
            Err.Clear()
            SelectedCavityData = Nothing
            Exit Function
        End If



        Dim intCirlceAttbValue As Short
        ' A cavity with no stored row reads as 0, so with CheckCircleVisibilityValue True it is
        ' only drawn once a non-zero flag has been recorded for it.
        intCirlceAttbValue = GetStoredSuppCavityCircleInfo(oSwApp, SelectedCavityData.CavityID, oPartDoc)
        If intCirlceAttbValue = 0 And CheckCircleVisibilityValue = True Then

            SelectedCavityData = Nothing
            Exit Function
        End If

        Dim FPCavColl As Collection
        Dim ActiveCavCntInFp As Short
        Dim oFpCav As CavityData
        ' Every cavity sharing this FootPrintID is counted; cavities that fail
        ' PrepareCavityForRead are not counted as active.
        FPCavColl = LayoutVar.GetFPDataCollWithGUID(oSwApp, oPartDoc, SelectedCavityData.FootPrintID)
        ActiveCavCntInFp = 0
        For Each oFpCav In FPCavColl
            If oFpCav.PrepareCavityForRead = True Then
                If oFpCav.IsActiveCavity = True Then
                    ActiveCavCntInFp = ActiveCavCntInFp + 1
                End If
            End If
        Next
        ' With no active cavity left in the footprint, every member's circle is deleted and its
        ' flag set to 0, and nothing is drawn. Errors per member, such as a missing circle, are
        ' swallowed.
        If ActiveCavCntInFp = 0 Then
            For Each oFpCav In FPCavColl
                Dim exNoItem As Exception
                Try
                    DeleteSuppressedCavityCircle(oSwApp, oPartDoc, oFpCav.swFeature, True)
                Catch exNoItem
                End Try
            Next
            Err.Clear()
            SelectedCavityData = Nothing
            Exit Function
        End If
        '-------------------------------------------------------------------------------
        If SelectedCavityData.NumberOfPorts > 0 Then
            ' A cavity needs at least one port. When CheckBlankNet is set, port 1 must also have a
            ' non-blank net name.
            If SelectedCavityData.Port1NetName.Trim = "" And CheckBlankNet = True Then
                Err.Clear()
                SelectedCavityData = Nothing
                Exit Function
            End If
        Else
            Err.Clear()
            SelectedCavityData = Nothing
            Exit Function
        End If
        'getDB Unit
        Dim DatabaseUnit As String
        DatabaseUnit = LayoutVar.GetDatabaseUnit(oSwApp, oPartDoc, True)
        Dim LengthUnit As swLengthUnit_e
        LengthUnit = swLengthUnit_e.swMM
        ' The database unit decides how Circle0Dia is read: "INCH" in any case selects inches, and
        ' anything else, including "", selects millimetres.
        If DatabaseUnit.ToUpperInvariant = "INCH".ToUpperInvariant Then
            LengthUnit = swLengthUnit_e.swINCHES
        End If

        ' The flag is only written to 1 when the sketch was created; otherwise the function
        ' returns False.
        If Not CreateSuppressCavityCircle(oSwApp, SelectedCavityData, LengthUnit) Then Exit Function
        Try
            ' The flag is written as 1 once the circle's sketch is made on the cavity face.
            SetSuppressedCavityCircleInfo(oSwApp, SelectedCavityData.CavityID, oPartDoc, 1)
        Catch ex As Exception
        End Try
        LayoutVar = Nothing
        SelectedCavityData = Nothing
        DisplaySuppressesFootprintCavityAsCircle = True
    End Function
    ''' <summary>
    ''' Optionally records flag 0 first, then deletes the circle feature whose name is built as
    ''' CreateSuppressCavityCircle names it. The flag is written even if no circle exists. A cavity
    ''' that cannot be read shows a message box and leaves both untouched.
    ''' </summary>
    Public Sub DeleteSuppressedCavityCircle(oSwApp As SldWorks, ByRef oPartDoc As ModelDoc2, ByVal SelectedCavity As Object, Optional ChangeAttbValue As Boolean = False)
        If SelectedCavity Is Nothing Then Exit Sub
        Dim SelectedCavityData As CavityData
        Dim DeleteCircleFeatureName As String
        SelectedCavityData = New CavityData(oSwApp, SelectedCavity, oPartDoc, swLengthUnit_e.swMETER)
        Dim isPrepared As Boolean
        isPrepared = SelectedCavityData.PrepareCavityForRead
        If isPrepared = False Then
            MsgBox("Prepare Cavity for Read failed")
            Err.Clear()
            SelectedCavityData = Nothing
            Exit Sub
        End If
        DeleteCircleFeatureName = SelectedCavityData.CavityID
        Dim ex As Exception
        Try
            If ChangeAttbValue Then
                SetSuppressedCavityCircleInfo(oSwApp, DeleteCircleFeatureName, oPartDoc, 0)
            End If
        Catch ex
        End Try
        ' This name must match TempCircleFeatureName in CreateSuppressCavityCircle, or the circle
        ' will not be found.
        DeleteCircleFeatureName = SelectedCavityData.ComponentID & "-" & SelectedCavityData.PortApplicationName & "-SuppressedCircle"
        ' oPartDoc is ByRef, so the caller's variable also receives the active document when it
        ' was Nothing.
        If oPartDoc Is Nothing Then oPartDoc = CType(oSwApp.ActiveDoc, ModelDoc2)
        Try
            Dim VirtualCavCircleFeature As Feature
            ' A missing feature yields Nothing, the Select2 call then throws, and the Catch
            ' swallows it, so a cavity without a circle is passed over quietly.
            VirtualCavCircleFeature = CType(oPartDoc, PartDoc).FeatureByName(DeleteCircleFeatureName)
            VirtualCavCircleFeature.Select2(False, 0)

            With oPartDoc.Extension
                .DeleteSelection2(3)
            End With
        Catch ex
        Finally
            ' Runs whether or not the delete succeeded, so no selection is left behind.
            oPartDoc.ClearSelection2(True)
        End Try

        SelectedCavityData = Nothing
    End Sub
    ''' <summary>
    ''' Deletes a circle given the circle object itself, which is selected through a late-bound
    ''' Select2 call. No stored flag is changed.
    ''' </summary>
    Public Sub DeleteSuppressedCavityCircle(oSwApp As SldWorks, ByRef oPartDoc As ModelDoc2, ByVal DisplayCircle As Object)
        If oPartDoc Is Nothing Then oPartDoc = CType(oSwApp.ActiveDoc, ModelDoc2)

        Try
            DisplayCircle.Select2(False, 0)

            With oPartDoc.Extension
                .DeleteSelection2(3)
            End With
        Catch ex As Exception
        Finally
            oPartDoc.ClearSelection2(True)
        End Try
    End Sub


    Public Function CreateSuppressCavityCircle(oApp As SldWorks, ParentCavity As CavityData, LengthUnit As swLengthUnit_e) As Boolean
        ' A failing step is skipped and the rest still runs, so the preference is restored and
        ' the undo record finished even when drawing fails. When the cavity face cannot be
        ' selected or no sketch is made on it, it stops there and returns False: nothing is drawn
        ' or renamed.
        On Error Resume Next

        Dim oPartDoc As ModelDoc2
        ' Works on the active document, not on any document held by ParentCavity.
        oPartDoc = CType(oApp.ActiveDoc, ModelDoc2)
        Dim swFeatMgr As FeatureManager
        swFeatMgr = oPartDoc.FeatureManager
        Dim swModelView As ModelView
        swModelView = CType(oPartDoc.ActiveView, ModelView)
        ' Every exit after this point calls FinishRecordingUndoObject2, so the drawing becomes one
        ' undoable step named ShowSuppressedCircle.
        oPartDoc.Extension.StartRecordingUndoObject()


        Dim TempCircleFeatureName As String
        TempCircleFeatureName = ParentCavity.ComponentID & "-" & ParentCavity.PortApplicationName

        TempCircleFeatureName = TempCircleFeatureName & "-SuppressedCircle"
        '-----------------------------------------------------------
        Dim CavityCenterPoint As MathPoint
        ' Output arguments: the center comes back in model coordinates and is moved into sketch
        ' space after the sketch exists.
        ParentCavity.CavityCenterModelCord(CavityCenterPoint)
        Dim CavityFace As Face2
        ParentCavity.GetCavityFace(CavityFace)
        Dim CavityDiameter As Double
        CavityDiameter = CommonFunctions.EvaluateToDoubleT(ParentCavity.Circle0Dia)
        Dim swUtil As Utility
        swUtil = New Utility
        Dim DiameterInInternalUnit As Double
        ' The radius used below is half this converted value, e.g. a converted diameter of 0.004
        ' gives a radius of 0.002.
        DiameterInInternalUnit = swUtil.ChangeValueInInternalUnit(CavityDiameter, LengthUnit)
        swUtil = Nothing

        Dim swEnt As Entity
        Dim status As Boolean
        Dim swSelMgr As SelectionMgr
        swSelMgr = CType(oPartDoc.SelectionManager, SelectionMgr)
        Dim swSelData As SelectData
        swSelData = swSelMgr.CreateSelectData
        swEnt = CavityFace
        ' Selecting the face before InsertSketch opens the new sketch on that face; status False
        ' skips the insert.
        status = swEnt.Select2(False, 1)
        Dim oCircleCenter As SketchPoint
        oCircleCenter = oPartDoc.CreatePoint2(0.0#, 0.0#, 0.0#)
        '=================================================================================
        Dim newSketch As Sketch
        If status Then oPartDoc.SketchManager.InsertSketch(True)
        newSketch = CType(oPartDoc.GetActiveSketch2(), Sketch)
        ' No active sketch means no face was selected or no sketch opened. It returns False with
        ' nothing drawn.
        If newSketch Is Nothing Then
            oPartDoc.Extension.FinishRecordingUndoObject2("ShowSuppressedCircle", True)
            Exit Function
        End If

        Dim skMathTransf As MathTransform
        skMathTransf = newSketch.ModelToSketchTransform

        Dim swsketchPoints As Object
        Dim lstartpoint As MathPoint

        ' Maps the cavity center into the face sketch's 2D frame so the circle is centred on the
        ' cavity.
        lstartpoint = CType(CavityCenterPoint.MultiplyTransform(skMathTransf), MathPoint)


        Dim skSegmentCircle As SketchSegment


        ' The current value of toggle 9 is saved and turned off just around drawing, then restored
        ' after the rebuild.
        Dim existLockSettings As Integer = CInt(oApp.GetUserPreferenceToggle(9))
        oApp.SetUserPreferenceToggle(9, False)
        skSegmentCircle = oPartDoc.SketchManager.CreateCircleByRadius(CDbl(lstartpoint.ArrayData(0)), CDbl(lstartpoint.ArrayData(1)), CDbl(lstartpoint.ArrayData(2)), DiameterInInternalUnit / 2)
        ' The circle is kept as construction geometry, so the sketch is only a visual marker.
        skSegmentCircle.ConstructionGeometry = True
        skSegmentCircle.Select4(False, swSelData)
        skSegmentCircle.ConstructionGeometry = True
        Dim circleFeature As Feature
        Dim PartCenterskPoint As SketchPoint
        Dim CavitySketch As Sketch
        Dim SkRelation As SketchRelation
        ' Virtual cavities get no relation; their circle stays where it was drawn.
        If ParentCavity.IsVirtual = False Then
            ' The anchor point depends on the cavity kind: a footprint member whose ID differs
            ' from FootPrintID, a footprint parent with an advanced hole, or else the first point
            ' of the cavity's selection sketch.
            If ParentCavity.IsFootPrint = True And ParentCavity.FootPrintID <> ParentCavity.CavityID Then
                ParentCavity.GetFPNonParentCavityCenterSketchPoint(PartCenterskPoint)
            ElseIf ParentCavity.IsFootPrint = True And ParentCavity.FootPrintID = ParentCavity.CavityID And ParentCavity.IsAdvanceHoleCavity Then
                ParentCavity.GetFPParentCavityCenterSketchPoint(PartCenterskPoint)
            Else
                ParentCavity.GetCavitySelectionSketch(CavitySketch)
                PartCenterskPoint = CavitySketch.GetSketchPoints2()(0)
            End If
            ' Sets the shared module field that AddRelationByType reads.
            swSketchRelMan = newSketch.RelationManager
            If Not PartCenterskPoint Is Nothing Then
                swsketchPoints = newSketch.GetSketchPoints()
                ' The new sketch's first point is taken as the circle's center, to be made
                ' coincident with the cavity's point.
                oCircleCenter = swsketchPoints(0)

                SkRelation = AddRelationByType(swConstraintType_e.swConstraintType_COINCIDENT, oCircleCenter, PartCenterskPoint)
            End If
        End If
        ' Taken while the new sketch is still open, so the renamed feature is this circle's
        ' sketch; deletion depends on this name.
        circleFeature = oPartDoc.Extension.GetLastFeatureAdded
        circleFeature.Name = TempCircleFeatureName
        oPartDoc.ClearSelection2(True)
        ' The second InsertSketch call closes the sketch opened above.
        oPartDoc.SketchManager.InsertSketch(True)
        oPartDoc.EditRebuild3()
        oApp.SetUserPreferenceToggle(9, CBool(existLockSettings))

        ' For virtual cavities, the circle is tagged with attributes and its ID is added to the
        ' parent's child list. Example: "12" becomes "12;37".
        If ParentCavity.IsVirtual = True Then
            CommonFunctions.StoreVirtualCavityAttribute(oApp, oPartDoc, circleFeature)
            CommonFunctions.SetVirtualCavAttribute(oApp, oPartDoc, circleFeature, "VirtualEntityType", "VESTSuppressCircle")
            Dim ParentCavityFeature As Feature
            ParentCavityFeature = ParentCavity.swFeature
            If Not ParentCavityFeature Is Nothing Then
                Dim ExistingCircleFeatureID As String
                ExistingCircleFeatureID = CommonFunctions.GetStoredVirtualCavAttribute(oApp, oPartDoc, ParentCavityFeature, "VirtualChildFeatureID")
                If ExistingCircleFeatureID.Trim = "" Then
                    ExistingCircleFeatureID = CStr(circleFeature.GetID)
                Else
                    ExistingCircleFeatureID = ExistingCircleFeatureID & ";" & CStr(circleFeature.GetID)
                End If
                CommonFunctions.SetVirtualCavAttribute(oApp, oPartDoc, ParentCavityFeature, "VirtualChildFeatureID", ExistingCircleFeatureID)

            End If
        End If

        ' Reached on success and after any skipped failure, since On Error Resume Next continues
        ' past errors.
        oPartDoc.Extension.FinishRecordingUndoObject2("ShowSuppressedCircle", True)
        CreateSuppressCavityCircle = True
    End Function
    ''' <summary>
    ''' Packs one or two points into an array and adds the relation through swSketchRelMan. The
    ''' module field must already be set by CreateSuppressCavityCircle. A Nothing second point gives
    ''' a one-element array.
    ''' </summary>
    Private Function AddRelationByType(ByRef swrelationtype As SolidWorks.Interop.swconst.swConstraintType_e, ByRef oObject1 As SolidWorks.Interop.sldworks.SketchPoint, ByRef oObject2 As SolidWorks.Interop.sldworks.SketchPoint) As SolidWorks.Interop.sldworks.SketchRelation

        Dim oSelectedObject() As SketchPoint

        ReDim Preserve oSelectedObject(0)
        oSelectedObject(0) = oObject1
        If oObject2 IsNot Nothing Then
            ReDim Preserve oSelectedObject(1)
            oSelectedObject(1) = oObject2

        End If
        'Calling Add Relation 
        AddRelationByType = swSketchRelMan.AddRelation(oSelectedObject, swrelationtype)

    End Function

    ''' <summary>
    ''' Selects oObj1, moves X, Y and Z from sketch space to model space, and places a diameter
    ''' dimension there with its last text format set to 10 points. It returns Nothing when no
    ''' dimension is created.
    ''' </summary>
    Private Function CreateDiameterDimension(oApp As SldWorks, oPartDoc As ModelDoc2, ByRef oObj1 As Object, X As Double, Y As Double, Z As Double, sketchToModeltransform As MathTransform, swSelData As SelectData) As DisplayDimension
        Dim nRet As Boolean
        Dim coord_relative(2) As Double

        nRet = oObj1.Select4(False, swSelData)

        coord_relative(0) = X
        coord_relative(1) = Y
        coord_relative(2) = Z
        Dim swMathUtil As MathUtility
        Dim swMathPt As MathPoint
        swMathUtil = oApp.GetMathUtility()
        swMathPt = swMathUtil.CreatePoint(coord_relative)

        ' The transform must map sketch to model, because AddDiameterDimension2 takes model
        ' coordinates.
        swMathPt = swMathPt.MultiplyTransform(sketchToModeltransform)

        Dim swDisplayDimension As DisplayDimension
        Dim swAnno As Annotation
        Dim swTextFormat As TextFormat

        swDisplayDimension = oPartDoc.AddDiameterDimension2(swMathPt.ArrayData(0), swMathPt.ArrayData(1), swMathPt.ArrayData(2))
        If swDisplayDimension IsNot Nothing Then

            'Modify text format of the dimension text
            swAnno = swDisplayDimension.GetAnnotation()
            ' The last text format is the one changed, at index count minus 1.
            swTextFormat = swAnno.GetTextFormat(swAnno.GetTextFormatCount - 1)
            swTextFormat.CharHeightInPts = 10
            nRet = swAnno.SetTextFormat(swAnno.GetTextFormatCount - 1, False, swTextFormat)
            CreateDiameterDimension = swDisplayDimension
        End If
        'Releasing the handles
        swDisplayDimension = Nothing
        swAnno = Nothing

        swTextFormat = Nothing
        swMathPt = Nothing
    End Function
    ''' <summary>
    ''' Redraws or removes circles for every cavity in the stored record. Show draws only on
    ''' cavities that are not active; everything else, and every cavity when hiding, has its circle
    ''' deleted and its flag set to 0. It returns False when nothing is stored.
    ''' </summary>
    Public Function ShowHideAllSuppressedFootprintCavityAsCircle(oSwApp As SldWorks, ByVal oPartDoc As ModelDoc2, CheckBlankNet As Boolean, Optional CheckCircleVisibilityValue As Boolean = True, Optional isShowCircle As Boolean = True) As Boolean
        Dim StoreActiveCavColl As Collections.Generic.Dictionary(Of String, Short)

        Dim LayoutVar As LayoutVariables
        StoreActiveCavColl = New Collections.Generic.Dictionary(Of String, Short)
        ' The dictionary is filled in place, and the loop walks this snapshot, so the record
        ' rewrites made by draw and delete below do not disturb the iteration.
        GetStoredSuppCavityCircleInfoAsColl(oSwApp, oPartDoc, StoreActiveCavColl)
        If StoreActiveCavColl.Count <= 0 Then
            Exit Function
        End If
        LayoutVar = New LayoutVariables(oSwApp, oPartDoc)

        For Each ActiveCavity As KeyValuePair(Of String, Short) In StoreActiveCavColl
            Dim ActiveCavRowNo As Short
            Dim FPActiveCavColl As Collection
            ActiveCavRowNo = 0
            FPActiveCavColl = New Collection

            Dim SelectedCavityData As CavityData

            SelectedCavityData = LayoutVar.GetCavityDataWithGUID(oSwApp, oPartDoc, ActiveCavity.Key)

            ' IDs that no longer resolve to a cavity, or that fail to prepare, are passed over.
            If SelectedCavityData Is Nothing = False Then
                If SelectedCavityData.PrepareCavityForRead = True Then
                    ' Active cavities fall into the delete branch even when showing, so their
                    ' circle is removed and their flag cleared.
                    If isShowCircle = True And SelectedCavityData.IsActiveCavity = False Then
                        DrawCircleOnCavity(SelectedCavityData, oSwApp, oPartDoc, CheckBlankNet, False)
                    Else
                        DeleteSuppressedCavityCircle(oSwApp, oPartDoc, SelectedCavityData.swFeature, True)
                    End If
                End If
            End If
        Next
        LayoutVar = Nothing
        ShowHideAllSuppressedFootprintCavityAsCircle = True
    End Function
    ''' <summary>
    ''' Draws the circle for a cavity and stores flag 1, returning True on success. It skips the
    ''' layout, footprint and stored-flag checks of DisplaySuppressesFootprintCavityAsCircle.
    ''' CheckCircleVisibilityValue is not read.
    ''' </summary>
    Private Function DrawCircleOnCavity(ByVal SelectedCavityData As CavityData, oSwApp As SldWorks, oPartDoc As ModelDoc2, CheckBlankNet As Boolean, Optional CheckCircleVisibilityValue As Boolean = True) As Boolean

        Dim isPrepared As Boolean
        isPrepared = SelectedCavityData.PrepareCavityForRead
        If isPrepared = False Then

            Err.Clear()
            SelectedCavityData = Nothing
            Exit Function
        End If
        Dim LayoutVar As LayoutVariables
        LayoutVar = New LayoutVariables(oSwApp, oPartDoc)

        Dim FPCavColl As Collection
        Dim ActiveCavCntInFp As Short

        ' Same footprint rule as DisplaySuppressesFootprintCavityAsCircle: if no member of the
        ' footprint is active, all members' circles are deleted and their flags set to 0.
        FPCavColl = LayoutVar.GetFPDataCollWithGUID(oSwApp, oPartDoc, SelectedCavityData.FootPrintID)
        ActiveCavCntInFp = 0
        Dim oFpCav As CavityData
        For Each oFpCav In FPCavColl
            If oFpCav.PrepareCavityForRead = True Then
                If oFpCav.IsActiveCavity = True Then
                    ActiveCavCntInFp = ActiveCavCntInFp + 1
                End If
            End If
        Next
        If ActiveCavCntInFp = 0 Then
            For Each oFpCav In FPCavColl
                Dim exNoItem As Exception
                Try
                    DeleteSuppressedCavityCircle(oSwApp, oPartDoc, oFpCav.swFeature, True)
                Catch exNoItem
                End Try
            Next
            Err.Clear()
            SelectedCavityData = Nothing
            Exit Function
        End If
        '-------------------------------------------------------------------------------
        If SelectedCavityData.NumberOfPorts > 0 Then
            ' A cavity without ports is never drawn, and a blank port 1 net stops drawing only
            ' when CheckBlankNet is True.
            If SelectedCavityData.Port1NetName.Trim = "" And CheckBlankNet = True Then
                Err.Clear()
                SelectedCavityData = Nothing
                Exit Function
            End If
        Else
            Err.Clear()
            SelectedCavityData = Nothing
            Exit Function
        End If
        'getDB Unit
        Dim DatabaseUnit As String
        DatabaseUnit = LayoutVar.GetDatabaseUnit(oSwApp, oPartDoc, True)
        Dim LengthUnit As swLengthUnit_e
        LengthUnit = swLengthUnit_e.swMM
        ' The comparison ignores case, so "inch" and "Inch" both select inches.
        If DatabaseUnit.ToUpperInvariant = "INCH".ToUpperInvariant Then
            LengthUnit = swLengthUnit_e.swINCHES
        End If

        If Not CreateSuppressCavityCircle(oSwApp, SelectedCavityData, LengthUnit) Then Exit Function
        Dim ex As Exception
        Try
            ' Only reached after the sketch was created; this keeps the stored flag in step with
            ' the drawn circle.
            SetSuppressedCavityCircleInfo(oSwApp, SelectedCavityData.CavityID, oPartDoc, 1)
        Catch ex
        End Try
        LayoutVar = Nothing
        DrawCircleOnCavity = True
    End Function

End Module
