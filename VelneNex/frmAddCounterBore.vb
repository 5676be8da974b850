' Dialog that adds a counterbore as a new first step on top of an existing cavity in a SolidWorks
' part, then rebuilds the cavity and everything attached to it. GetInstance opens at most one form
' at a time. On load, the form counts the cavity's filled machining rows and reads its current
' first-step diameter as the lower limit for the new diameter. On OK, the form copies the cavity
' into a CCavityStructure and UpdateData shifts its circles, ports and references one step deeper.
' The form then deletes and recreates the cavity, reattaches slots, undercuts and O-ring grooves
' with adjusted depths, and records change identifiers. Closing the form releases every reference,
' including the shared instance, so a new form can be opened.
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions
Imports VESTManifold980.MOrificePlug
Imports System.Runtime.InteropServices
Imports System.Math
Imports VestLocalization
Imports VESTReadCavityData980.CommonFunctions
Imports CavityXSectionControl980
Imports VESTColorCavity980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTReadCavityData980.DrawingAnnotations
Imports VESTReadCavityData980.DBUtility
Imports VESTReadCavityData980.Extensions.classes.LayoutVariables
Imports System.Threading
Imports VESTNetColor980.CNetColor
Imports VESTCavityStructure980
Imports VESTCavityStructure980.CCavityStructure
Imports VESTCavityStructure980.CCavityStructure.AddedOperation
Imports VESTNetColor980

''' <summary>
''' Modeless dialog that exists as one instance at a time through myInstance. It holds the
''' SolidWorks application, part and view it was opened for, plus the values read on load that
''' cmdOK_Click later depends on.
''' </summary>
Friend Class frmAddCounterBore
    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    Dim isKeyDown As Boolean = True
    Dim lengthUnit As swLengthUnit_e
    ''' <summary>
    ''' Number of machining rows (1 to 7) that had any field filled when the form loaded. UpdateData
    ''' writes the new counterbore row at NumOP + 1, so this must be set before OK runs. For
    ''' example, two filled rows give NumOP = 2 and the new row is written at index 3.
    ''' </summary>
    Dim NumOP As Short
    ''' <summary>
    ''' Evaluated diameter of the cavity's current first circle, or 0 if the cavity could not be
    ''' read. OK rejects any counterbore diameter not strictly larger than this, and the tool picker
    ''' receives it as its first argument.
    ''' </summary>
    Dim maxDrillDia As Double
    ''' <summary>
    ''' Insertion point captured in cmdOK_Click before the cavity is deleted, then reused to place
    ''' the recreated cavity.
    ''' </summary>
    Dim point As MathPoint
    ''' <summary>
    ''' Cavity face captured before deletion. It is restored from a safe entity afterwards, because
    ''' deleting and recreating features can invalidate the original face pointer.
    ''' </summary>
    Dim face As Face2
    Dim swApp As SldWorks
    Dim partDoc As ModelDoc2
    Dim modelView As ModelView
    ''' <summary>
    ''' Single open form. GetInstance refuses to build a second one until FormClosed sets this back
    ''' to Nothing.
    ''' </summary>
    Private Shared myInstance As frmAddCounterBore
    ''' <summary>
    ''' Shared localization manager. It may be injected through SetResourceManager before
    ''' construction, and it is cleared on close.
    ''' </summary>
    Private Shared resManager As ResManager

    ''' <summary>
    ''' Keeps an injected resManager if one exists; otherwise it creates one. It then localizes
    ''' captions and tooltips before storing the references. modelView is taken from the part's
    ''' active view at this point, so the part must have an active view when the form is created.
    ''' </summary>
    Public Sub New(ByRef Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, Optional ByVal oCavityFeature As Feature = Nothing)
        MyBase.New()
        InitializeComponent()
        If resManager Is Nothing Then resManager = New ResManager()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        swApp = Value
        partDoc = oDocument
        modelView = partDoc.ActiveView
        lengthUnit = nLengthUnit
    End Sub

    ''' <summary>
    ''' Returns a new form only when none is open. While a form is open, it returns Nothing, so
    ''' callers must test the result before calling ShowForm.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, _
                                       Optional ByVal oCavFeat As Feature = Nothing) As frmAddCounterBore
        If (myInstance Is Nothing) Then
            myInstance = New frmAddCounterBore(Value, oDocument, nLengthUnit, oCavFeat)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Shows the form modelessly with the SolidWorks main frame as owner, found through its window
    ''' handle, so the dialog stays tied to that window.
    ''' </summary>
    Public Sub ShowForm()
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    Private Sub frmAddCounterBore_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Short
        Try
            ' Positioning errors are swallowed so that a failure to place the dialog never stops
            ' the cavity from being read.
            SetDialogPosition(Me, swApp, True, False)
        Catch ex As Exception
        End Try
        ' Opened with the same lengthUnit used by the other readers in this form.
        cavityData = New CavityData(swApp, selectedFeature, Nothing, lengthUnit)
        ' If the cavity cannot be read, NumOP and maxDrillDia keep their default of 0. The only
        ' diameter check left on OK is then "greater than 0".
        If cavityData.PrepareCavityForRead Then
            NumOP = 0
            ' The ElseIf chain counts each row at most once, as soon as any one of its four fields
            ' is non-blank. A fully blank row is skipped even if later rows are filled, so NumOP
            ' is a count of filled rows, not the index of the last one.
            For i = 1 To 7
                If Trim(cavityData.GetMachineDepth(i)) <> "" Then
                    NumOP = NumOP + 1
                ElseIf Trim(cavityData.GetMachineDia(i)) <> "" Then
                    NumOP = NumOP + 1
                ElseIf Trim(cavityData.GetMachineOperation(i)) <> "" Then
                    NumOP = NumOP + 1
                ElseIf Trim(cavityData.GetMachineTool(i)) <> "" Then
                    NumOP = NumOP + 1
                End If
            Next i
            maxDrillDia = evaluateCircleDia(cavityData.Circle0Dia)
            ' Shows the bound that cmdOK_Click enforces; for example, a diameter of 8 is shown as
            ' "> 8".
            lblMaxDia.Text = "> " & maxDrillDia
        End If
    End Sub

    ''' <summary>
    ''' Opens the tool picker with the current diameter text as the starting tool name. After the
    ''' dialog, only a non-blank ToolName replaces TextDia, so an empty result leaves the typed
    ''' diameter unchanged.
    ''' </summary>
    Private Sub cmdDrillTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDrillTool.Click
        isKeyPressed = False
        frmTool.SetResourceManager(resManager)
        Dim oTool As New frmTool(swApp, lengthUnit, 1)
        Dim bStatusBoltHole As Double
        If maxDrillDia <> 0 Then
            bStatusBoltHole = maxDrillDia
        End If
        Dim ToolName As String = TextDia.Text
        oTool.ShowToolDialog(bStatusBoltHole, 0, ToolName)
        If Trim(ToolName) <> "" Then TextDia.Text = ToolName
        oTool = Nothing
    End Sub

    ''' <summary>
    ''' Turns the copied structure into its after-counterbore form. Port, insertion and circle
    ''' depths are re-based, circles 0 to 10 move up one slot, and "$STEP" references in the
    ''' machining rows are renumbered to match. The new circle 0 is filled from the dialog, circle
    ''' 12 is deepened when needed, the new machining row is appended, and thread circle indexes are
    ''' incremented. Each call shifts everything again, so it must run exactly once per copy.
    ''' </summary>
    Private Sub UpdateData(ByRef oCavityStruct As CCavityStructure)
        Dim i, j, m As Integer
        Dim maxExstDepth, MaxExstDia, angleAtMaxExstCircleDepth As Double
        For i = 1 To 6
            If (oCavityStruct.GetPortDepth(i) <> "") Then
                oCavityStruct.SetPortDepth(i, CDbl(oCavityStruct.GetPortDepth(i)) + CDbl(oCavityStruct.Circle0Depth))
            End If
        Next 'i
        ' InsertionDepth is re-based by the same old first-step depth as the ports, and is left
        ' blank if it was blank.
        If (oCavityStruct.InsertionDepth <> "") Then
            oCavityStruct.InsertionDepth = CDbl(oCavityStruct.InsertionDepth) + CDbl(oCavityStruct.Circle0Depth)
        End If

        ' Runs downward from 10 to 0 so each circle m is copied into slot m+1 only after slot
        ' m+1's own content has already moved to m+2. For example, circle 10 goes to 11 first,
        ' then 9 to 10.
        For m = 10 To 0 Step -1
            j = 0
            If evaluateCircleDia(oCavityStruct.GetCircleDia(m)) > 0 Then
                For i = 1 To 6
                    ' Here circle 1 still holds its old value, because iteration m=1 wrote only to
                    ' slot 2. So this branch fires only when the cavity has a first circle but no
                    ' second circle and no circle 12. In that case, references to "$STEP0" become
                    ' "$STEP12" instead of "$STEP1".
                    If (m = 0) And (evaluateCircleDia(oCavityStruct.GetCircleDia(m + 1)) = 0) And (evaluateCircleDia(oCavityStruct.GetCircleDia(12)) = 0) Then
                        If (UCaseN(oCavityStruct.GetMachineDia(i)) = "$STEP" & m) Then
                            oCavityStruct.SetMachineDia(i, "$STEP12")
                        End If

                        If (UCaseN(oCavityStruct.GetMachineDepth(i)) = "$STEP" & m) Then
                            oCavityStruct.SetMachineDepth(i, "$STEP12")
                        End If
                    Else
                        If (UCaseN(oCavityStruct.GetMachineDia(i)) = "$STEP" & m) Then
                            ' "&" binds more loosely than "+" in VB, so m + 1 is added first. For
                            ' example, m = 3 turns "$STEP3" into "$STEP4".
                            oCavityStruct.SetMachineDia(i, "$STEP" & m + 1)
                        End If

                        If (UCaseN(oCavityStruct.GetMachineDepth(i)) = "$STEP" & m) Then
                            oCavityStruct.SetMachineDepth(i, "$STEP" & m + 1)
                        End If
                    End If
                Next 'i
            End If

            ' The old first circle keeps its own depth unchanged when it moves to slot 12
            ' (single-circle cavity) or slot 1. Circles already deeper than it get the old first
            ' depth added, in line with the port re-basing above.
            If m = 0 Then
                If (evaluateCircleDia(oCavityStruct.GetCircleDia(m + 1)) = 0) And (evaluateCircleDia(oCavityStruct.GetCircleDia(12)) = 0) Then
                    oCavityStruct.SetCircleDepth(12, oCavityStruct.GetCircleDepth(m))
                    oCavityStruct.SetCircleDia(12, oCavityStruct.GetCircleDia(m))
                    oCavityStruct.SetCircleAngle(12, oCavityStruct.GetCircleAngle(m))
                Else
                    oCavityStruct.SetCircleDepth(m + 1, oCavityStruct.GetCircleDepth(m))
                    oCavityStruct.SetCircleDia(m + 1, oCavityStruct.GetCircleDia(m))
                    oCavityStruct.SetCircleAngle(m + 1, oCavityStruct.GetCircleAngle(m))
                End If
            Else
                ' Slots with no diameter are not copied, so slot m+1 keeps whatever it held before
                ' for that m.
                If evaluateCircleDia(oCavityStruct.GetCircleDia(m)) > 0 Then
                    oCavityStruct.SetCircleDepth(m + 1, CDbl(oCavityStruct.GetCircleDepth(m)) + CDbl(oCavityStruct.Circle0Depth))
                    oCavityStruct.SetCircleDia(m + 1, oCavityStruct.GetCircleDia(m))
                    oCavityStruct.SetCircleAngle(m + 1, oCavityStruct.GetCircleAngle(m))
                End If
            End If

            ' Among the slots just written, tracks the greatest depth together with that circle's
            ' angle and evaluated diameter. The circle 12 extension below uses these three values.
            If evaluateCircleDia(oCavityStruct.GetCircleDepth(m + 1)) > maxExstDepth Then
                maxExstDepth = oCavityStruct.GetCircleDepth(m + 1)
                angleAtMaxExstCircleDepth = oCavityStruct.GetCircleAngle(m + 1)
                MaxExstDia = evaluateCircleDia(oCavityStruct.GetCircleDia(m + 1))
            End If
        Next

        ' The new counterbore becomes circle 0. Its diameter is stored as the typed text, its
        ' depth as the evaluated number, and its angle is fixed at "90".
        oCavityStruct.Circle0Dia = TextDia.Text
        oCavityStruct.Circle0Depth = evaluateCircleDia(TextDepth.Text)
        oCavityStruct.Circle0Angle = "90"
        Dim additionDepth As Double
        ' When circle 12 has a diameter, its depth is raised, never lowered, to reach past the
        ' deepest shifted circle. The target is that depth plus the new counterbore depth, plus
        ' the cone height ((MaxExstDia − circle 12 dia) / 2 × cot(angle)), plus 0.001. For
        ' example, diameters 10 and 6 at 45° give an addition of 2. A deepest depth of 20 with a
        ' counterbore depth of 5 then gives 27.001, which replaces a Circle12Depth of 25.
        If evaluateCircleDia(oCavityStruct.Circle12Dia) > 0 Then
            If MaxExstDia > 0 Then
                additionDepth = ((MaxExstDia - evaluateCircleDia(oCavityStruct.Circle12Dia)) / 2) * (Math.Cos(angleAtMaxExstCircleDepth * (Math.PI / 180)) / Math.Sin(angleAtMaxExstCircleDepth * (Math.PI / 180)))
            End If
            maxExstDepth = maxExstDepth + oCavityStruct.Circle0Depth + additionDepth + 0.001
            If (maxExstDepth > oCavityStruct.Circle12Depth) Then oCavityStruct.Circle12Depth = maxExstDepth
        End If
        ' Appends the dialog's machining values as the row right after the last counted row on
        ' load.
        oCavityStruct.SetMachineDepth(NumOP + 1, TextMSDepth.Text)
        oCavityStruct.SetMachineDia(NumOP + 1, TextMSDia.Text)
        oCavityStruct.SetMachineTool(NumOP + 1, TextMSToolName.Text)
        oCavityStruct.SetMachineOperation(NumOP + 1, TextMSOperation.Text)
        ' Every circle moved up one slot, so a stored thread circle index must follow it; for
        ' example, "2" becomes 3. Blank values are left blank.
        If oCavityStruct.ThreadCircle <> "" Then oCavityStruct.ThreadCircle = CShort(oCavityStruct.ThreadCircle) + 1
        If oCavityStruct.ThreadCircle1 <> "" Then oCavityStruct.ThreadCircle1 = CShort(oCavityStruct.ThreadCircle1) + 1

    End Sub

    Private Sub TextDepth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextDepth.TextChanged
        ' Each edit is passed to ValidateDiaNumericData as it happens, so the field is checked
        ' while typing rather than only on OK.
        ValidateDiaNumericData(TextDepth)
    End Sub

    Private Sub TextDia_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextDia.TextChanged
        ValidateDiaNumericData(TextDia)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the input, then captures the insertion point and face and registers the
    ''' counterbore operation. It copies and updates the structure, snapshots the attached slots and
    ''' undercuts, and deletes the old feature. It then recreates the cavity by one of three routes
    ''' (virtual footprint, advanced hole, or revolution) and adjusts the attached features. Finally
    ''' it stores change identifiers. The steps must stay in this order, because each one reads
    ''' geometry or data that a later step deletes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If evaluateCircleDia(TextDia.Text) <= 0 Then
            MsgBox(resManager.GetString("CboreDiameterShouldBeGreaterThan") & " " & resManager.GetString("A0") & ".", MsgBoxStyle.Information, "MDTools")
            TextDia.Focus()
            Exit Sub
        End If
        ' The new diameter must strictly exceed the existing first-step diameter. For example,
        ' with maxDrillDia 8, an entry of 8 is rejected and 8.5 is accepted.
        If evaluateCircleDia(TextDia.Text) <= maxDrillDia Then
            MsgBox(resManager.GetString("CboreDiameterShouldBeGreaterThan") & " " & System.Math.Round(maxDrillDia, 3) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            TextDia.Focus()
            Exit Sub
        End If
        If evaluateCircleDia(TextDepth.Text) <= 0 Then
            MsgBox(resManager.GetString("CboreDepthShouldBeGreaterThan") & " " & resManager.GetString("A0") & ".", MsgBoxStyle.Information, "MDTools")
            TextDepth.Focus()
            Exit Sub
        End If
        ' The center point is taken before anything is deleted: virtual cavities compute it on
        ' their face through the math utility, and others report it in model coordinates.
        If cavityData.IsVirtual Then
            point = cavityData.getCavityCenterPointOnFace(swApp.GetMathUtility)
        Else
            cavityData.CavityCenterModelCord(point)
        End If
        Thread.Sleep(1000)
        cavityData.GetCavityFace(face)
        Dim ent As Entity
        ent = face
        ent = ent.GetSafeEntity
        Dim tmpCav As New CCavityStructure
        Dim cavFoots As New CCavityStructs
        Dim foundCavity As Boolean = False
        Dim cavityID As String = cavityData.CavityID
        Dim cavStructs() As CCavityStructure
        Dim oAddedOperation As CCavityStructure.AddedOperation
        ' Registers a Cheese_Head_counter_Bore operation at step 0 on cavityData before the copy,
        ' so tmpCav carries it. The slot and undercut loops below look for this operation type
        ' among the added operations.
        oAddedOperation.StepIndex = 0
        oAddedOperation.OperationType = CCavityStructure.OpType.Cheese_Head_counter_Bore
        cavityData.AddOperation(oAddedOperation, True)
        ' The copy comes first, and UpdateData then rewrites the copy; cavityData itself is not
        ' shifted.
        CopyDataInStructureFromCavity(cavityData, tmpCav, False, False)
        UpdateData(tmpCav)
        Dim obj3 As CavityByRevolution = New CavityByRevolution(swApp, partDoc, lengthUnit)
        Dim cmpID As String = cavityData.DisplayName
        ' Starts one undo block that covers deletion and recreation. Each of the two recreation
        ' branches below closes it.
        partDoc.Extension.StartRecordingUndoObject()

        Dim pSlots As New Collection
        Dim UCS As New Collection
        Dim oringGrooves As New Collection
        Dim allAttachedSketches As New Collection
        Dim slots As Collection
        Dim underCuts As Collection
        Dim oslotCavData As CavityData
        Dim oUCCav As CavityData

        ' Reads the cavity again, bound to partDoc, to collect its attached slots and undercuts
        ' while the feature still exists.
        Dim oCavityData As CavityData = New CavityData(swApp, selectedFeature, partDoc, lengthUnit)
        If oCavityData.PrepareCavityForRead Then
            ' Records the cavity ID under the key "k-" plus its type; CopySlots later receives
            ' this collection.
            allAttachedSketches.Add(oCavityData.CavityID, "k-" & oCavityData.CavityType)
            underCuts = oCavityData.GetAllUnderCutsAttachedToCavity
            If oCavityData.IsVirtual Then
                slots = oCavityData.GetAllSlotsAttachedToThisCavityVM
            Else
                slots = oCavityData.GetAllSlotSketchesAttachedToCavity
            End If
            ' Slot and undercut objects are built only for cavities that are not advanced holes.
            ' Advanced holes keep their attached features and edit them in place further down.
            If Not cavityData.IsAdvanceHoleCavity Then
                ' Each slot is stored as a CSlot carrying its own cavity ID in Free9 and its
                ' rotation from AngleAlpha, so it can be rebuilt on the new feature after the
                ' parent is deleted.
                For Each oslotFeat As Feature In slots
                    oslotCavData = New CavityData(swApp, oslotFeat, partDoc, lengthUnit)
                    Dim p_Slot As VESTManifold980.CSlot = New VESTManifold980.CSlot
                    oslotCavData.PopulateCavityObject(p_Slot)
                    p_Slot.Free9 = oslotCavData.CavityID
                    p_Slot.Rotation = oslotCavData.AngleAlpha
                    pSlots.Add(p_Slot)
                Next
                For Each oUCFeat As Feature In underCuts
                    oUCCav = New CavityData(swApp, oUCFeat, partDoc, lengthUnit)
                    Dim UC As VESTManifold980.CUnderCut = New VESTManifold980.CUnderCut
                    oUCCav.PopulateCavityObject(UC)
                    UC.Free9 = oUCCav.CavityID
                    UC.Rotation = oUCCav.AngleAlpha
                    UCS.Add(UC)
                Next
            End If
        End If
        Dim objLayout As LayoutVariables = New LayoutVariables(swApp, partDoc)
        If Not cavityData.IsAdvanceHoleCavity Then
            ' Feature tree, graphics and display updates are switched off around the deletion, and
            ' each setting is restored afterwards in reverse order. Skipping the restore would
            ' leave the SolidWorks interface frozen.
            modelView.SuppressWaitCursorDuringRedraw = False
            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            modelView.EnableGraphicsUpdate = False

            objLayout.DeleteCavityOrFootPrint(swApp, partDoc, selectedFeature, True, True, True)

            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True
            modelView.EnableGraphicsUpdate = True
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)
            modelView.SuppressWaitCursorDuringRedraw = True
        Else
            ' For advanced holes, only the attached O-ring grooves are deleted, and errors in that
            ' loop are swallowed. A failure stops deleting the remaining grooves, but the
            ' interface settings are still restored.
            oringGrooves = oCavityData.GetAllORingGroovesAttachedToCavity
            If (oringGrooves.Count > 0) Then
                modelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                modelView.EnableGraphicsUpdate = False
                Try
                    For Each oORingCavData As CavityData In oringGrooves
                        objLayout.DeleteCavityOrFootPrint(swApp, partDoc, oORingCavData.swFeature, True, True, True)
                    Next
                Catch ex As Exception
                End Try
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                modelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                modelView.SuppressWaitCursorDuringRedraw = True
            End If
        End If

        oCavityData = Nothing
        ' Restores the face from the safe entity captured before deletion.
        face = ent
        If Not cavityData.IsAdvanceHoleCavity Then
            Try
                For Each p_Slot As VESTManifold980.CSlot In pSlots
                    Dim locdepth As Double
                    locdepth = p_Slot.Depth
                    ' For sun cavities, only the first added operation is examined (Exit For). For
                    ' other cavities, every added operation is examined, and each
                    ' Cheese_Head_counter_Bore entry adds the counterbore depth. For example, a
                    ' slot depth of 4 with a counterbore depth of 3 becomes 7.
                    If (tmpCav.IsSunCavity) Then
                        Dim iTotalAddedOps As Short = tmpCav.NoOfAddedOperation
                        For i As Short = 1 To iTotalAddedOps
                            Dim tmpOp As CCavityStructure.AddedOperation
                            tmpOp = New CCavityStructure.AddedOperation
                            tmpOp = tmpCav.GetAddedOperation(i)
                            Dim actualStepNumber As Integer = tmpOp.StepIndex
                            Dim strMachineType As String = tmpOp.OperationType
                            If CDbl(strMachineType) = CCavityStructure.OpType.Cheese_Head_counter_Bore Then
                                locdepth += evaluateCircleDia(TextDepth.Text)
                            End If
                            Exit For
                        Next i
                    Else
                        Dim iTotalAddedOps As Short = tmpCav.NoOfAddedOperation
                        For i As Short = 1 To iTotalAddedOps
                            Dim tmpOp As CCavityStructure.AddedOperation
                            tmpOp = New CCavityStructure.AddedOperation
                            tmpOp = tmpCav.GetAddedOperation(i)
                            Dim actualStepNumber As Integer = tmpOp.StepIndex
                            Dim strMachineType As String = tmpOp.OperationType
                            If CDbl(strMachineType) = CCavityStructure.OpType.Cheese_Head_counter_Bore Then
                                locdepth += evaluateCircleDia(TextDepth.Text)
                            End If
                        Next i
                    End If
                    p_Slot.Depth = locdepth
                Next p_Slot
            Catch ex As Exception
            End Try
            ' Only the first added operation is examined. If it is a counterbore, a sun cavity
            ' adds the depth of circle LSCircleNumber; otherwise the depth of circle StepIndex + 1
            ' of the updated structure is added, which is circle 1 for StepIndex 0.
            For Each UC As VESTManifold980.CUnderCut In UCS
                Dim locdepth As Double = UC.Depth
                Dim iTotalAddedOps As Short = tmpCav.NoOfAddedOperation
                For i As Short = 1 To iTotalAddedOps
                    Dim tmpOp As CCavityStructure.AddedOperation
                    tmpOp = New CCavityStructure.AddedOperation
                    tmpOp = tmpCav.GetAddedOperation(i)
                    Dim actualStepNumber As Integer = tmpOp.StepIndex
                    Dim strMachineType As String = tmpOp.OperationType
                    Dim dSpotDeapth As Double = 0
                    If tmpCav.IsSunCavity Then
                        dSpotDeapth = evaluateCircleDia(tmpCav.GetCircleDepth(tmpCav.LSCircleNumber))
                    End If
                    If CDbl(strMachineType) = CCavityStructure.OpType.Cheese_Head_counter_Bore Then
                        If tmpCav.IsSunCavity Then
                            locdepth += dSpotDeapth
                        Else
                            locdepth += evaluateCircleDia(tmpCav.GetCircleDepth(actualStepNumber + 1))
                        End If

                    End If
                    Exit For
                Next i
                UC.Depth = locdepth
            Next UC
        End If

        If cavityData.IsVirtual Then
            ' Each footprint structure is tagged with this cavity's ID and has its port
            ' information changed. It is then collected into cavStructs, which VirtualFootprint
            ' receives together with tmpCav.
            If cavFoots IsNot Nothing And tmpCav.IsFootPrint Then
                For iFoot As Integer = 1 To cavFoots.Count
                    Dim footStruct As CCavityStructure
                    footStruct = New CCavityStructure
                    footStruct = cavFoots.Item(iFoot)
                    ReDim Preserve cavStructs(iFoot - 1)
                    footStruct.FootPrintID = tmpCav.CavityID
                    changePortInformation(footStruct)
                    cavStructs(iFoot - 1) = footStruct
                Next
            End If
            changePortInformation(tmpCav)
            If tmpCav.IsFootPrint Then tmpCav.FootPrintID = tmpCav.CavityID
            tmpCav.ComponentID = cmpID
            Dim oVirtualFootprint As VESTVirtualFeature980.VirtualFootprint
            oVirtualFootprint = New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, lengthUnit, tmpCav, cavStructs)
            If oVirtualFootprint IsNot Nothing Then
                oVirtualFootprint.ComponetID = cmpID
                ' Inserts the updated virtual cavity at the face and point captured before
                ' deletion, using the footprint rotation held in mdlInsertCavity.
                oVirtualFootprint.InsertCavity(face, point, mdlInsertCavity.FootPrintRotation, True, True)
            End If
            oVirtualFootprint = Nothing
            partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("AddCounterBore"), True)
            partDoc.ClearUndoList()
            foundCavity = True
        Else
            ' For advanced holes, the existing feature is edited rather than recreated.
            ' AccessSelections must be called before ModifyDefinition. The near-side elements are
            ' rebuilt from tmpCav, the structure string is stored as the "FeatureCavityStructure"
            ' attribute, and the feature is recoloured. foundCavity stays False, which makes the
            ' code below edit the attached features in place.
            If cavityData.IsAdvanceHoleCavity Then
                Dim advHoleFeat As Feature = cavityData.swFeature
                Dim advHoleData As AdvancedHoleFeatureData = advHoleFeat.GetDefinition
                advHoleData.AccessSelections(partDoc, Nothing)
                Dim nearSideElements() As AdvancedHoleElementData = Nothing
                Dim objRevolution As CavityByRevolution = New CavityByRevolution(swApp, partDoc, lengthUnit)
                objRevolution.EditCreateCavityWithParamHole(tmpCav, True, nearSideElements)
                advHoleData.SetNearSideElements(nearSideElements)
                advHoleFeat.ModifyDefinition(advHoleData, partDoc, Nothing)
                SetVirtualCavAttribute(swApp, partDoc, advHoleFeat, "FeatureCavityStructure", tmpCav.GetString())
                Try
                    If Not cavityData.swFeature Is Nothing Then
                        Dim oCoolor As Coloring = New Coloring(swApp, partDoc, lengthUnit)
                        Dim colorList1 As SortedList(Of String, String) = Nothing
                        Dim colorList2 As SortedList(Of String, String) = Nothing
                        If (oCoolor.ColorCavityWithCavityObject(cavityData.swFeature, "", colorList1, colorList2, True)) Then
                        End If
                        oCoolor = Nothing
                    End If
                Catch ex As Exception
                End Try
            Else
                foundCavity = True
                ' Ordinary cavities are rebuilt by revolution at the captured face and point.
                ' foundCavity is set to True so the captured slots and undercuts are recreated on
                ' the new feature.
                obj3.ReCreateCavity(face, point, tmpCav, cmpID, cavFoots, False, False)
            End If
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AddCounterBore"))
        End If

        Dim PortNetName As String
        Dim ParentPortIndex As Short
        Try
            Dim cavID As String
            cavID = tmpCav.CavityID
            ' Finds the rebuilt cavity by the structure's GUID, because the earlier feature
            ' references no longer apply after recreation.
            oCavityData = objLayout.GetCavityDataWithGUID(swApp, partDoc, cavID)
            If foundCavity Then
                ' Recreates the slots, undercuts and O-ring grooves captured before deletion,
                ' attaching them to the new feature.
                obj3.CopySlots(allAttachedSketches, oCavityData.swFeature, pSlots, True)
                obj3.CopyUCAndOrings(allAttachedSketches, oCavityData.swFeature, UCS, oringGrooves, True, True)
            Else
                Try
                    If slots.Count > 0 Then
                        ' Advanced-hole route: each attached slot is edited directly. Its
                        ' Circle0Depth gets the same counterbore addition as the captured slots,
                        ' and Update writes it back.
                        For Each oslot As Feature In slots
                            Dim oSlotdata As VESTCreateSlot980.SlotData = New VESTCreateSlot980.SlotData(swApp, oslot, partDoc, lengthUnit)
                            Dim slotDepth As Double
                            slotDepth = evaluateCircleDia(oSlotdata.Circle0Depth)
                            If (tmpCav.IsSunCavity) Then
                                Dim iTotalAddedOps As Short = tmpCav.NoOfAddedOperation
                                For i As Short = 1 To iTotalAddedOps
                                    Dim tmpOp As CCavityStructure.AddedOperation
                                    tmpOp = New CCavityStructure.AddedOperation
                                    tmpOp = tmpCav.GetAddedOperation(i)
                                    Dim actualStepNumber As Integer = tmpOp.StepIndex
                                    Dim strMachineType As String = tmpOp.OperationType
                                    If CDbl(strMachineType) = CCavityStructure.OpType.Cheese_Head_counter_Bore Then
                                        slotDepth += evaluateCircleDia(TextDepth.Text)
                                    End If
                                    Exit For
                                Next i
                            Else
                                Dim iTotalAddedOps As Short = tmpCav.NoOfAddedOperation
                                For i As Short = 1 To iTotalAddedOps
                                    Dim tmpOp As CCavityStructure.AddedOperation
                                    tmpOp = New CCavityStructure.AddedOperation
                                    tmpOp = tmpCav.GetAddedOperation(i)
                                    Dim actualStepNumber As Integer = tmpOp.StepIndex
                                    Dim strMachineType As String = tmpOp.OperationType
                                    If CDbl(strMachineType) = CCavityStructure.OpType.Cheese_Head_counter_Bore Then
                                        slotDepth += evaluateCircleDia(TextDepth.Text)
                                    End If
                                Next i
                            End If
                            oSlotdata.Circle0Depth = slotDepth
                            oSlotdata.Update()

                        Next

                    End If
                    If underCuts.Count > 0 Then
                        ' The parent's feature, first-step depth and profile sketch name are
                        ' copied into locals before cavityData is released. Everything below reads
                        ' from those locals or from oUCCavData.
                        Dim oCavFeat As Feature = cavityData.swFeature
                        Dim circle0Depth As String = cavityData.Circle0Depth
                        Dim sketchName As String = cavityData.GetProfileSketchName
                        Dim objUtil As New VESTReadCavityData980.Extensions.classes.Utility
                        cavityData = Nothing
                        Dim oUCCavData As New CavityData(swApp, oCavFeat, partDoc, lengthUnit)
                        For Each oUCFeat As Feature In underCuts
                            ' The parent is re-read for every undercut. If that read fails, the
                            ' remaining undercuts are skipped.
                            If oUCCavData.PrepareCavityForRead = False Then Exit For
                            Dim objDispDimension As DisplayDimension = oUCFeat.GetFirstDisplayDimension
                            Dim objVec As MathVector
                            oUCCavData.CavityAxis(objVec)
                            Dim objDimension As Dimension
                            Dim vDirection As MathVector
                            ' Walks the undercut's dimensions to the first one whose line
                            ' direction matches the parent axis in all three components, within
                            ' IsTendsToZero tolerance. The loop exits after that dimension whether
                            ' or not its value matches.
                            While objDispDimension Is Nothing = False
                                objDimension = objDispDimension.GetDimension
                                If objDimension Is Nothing = False Then
                                    vDirection = objDimension.DimensionLineDirection
                                    If objUtil.IsTendsToZero(vDirection.ArrayData(0) - objVec.ArrayData(0)) And objUtil.IsTendsToZero(vDirection.ArrayData(1) - objVec.ArrayData(1)) And objUtil.IsTendsToZero(vDirection.ArrayData(2) - objVec.ArrayData(2)) Then

                                        ' Only a dimension whose value equals the parent's
                                        ' first-step depth, converted by ChangeValueInInternalUnit
                                        ' for comparison with SystemValue, is treated as driven by
                                        ' the parent's first step.
                                        If objUtil.IsTendsToZero(objUtil.ChangeValueInInternalUnit(evaluateCircleDia(circle0Depth), lengthUnit) - objDimension.SystemValue) Then
                                            partDoc.ClearSelection2(True)
                                            Dim swEqnMgr As EquationMgr
                                            swEqnMgr = partDoc.GetEquationMgr
                                            Dim eqn As String
                                            Dim bSucess As Boolean
                                            bSucess = partDoc.Extension.SelectByID2(objDispDimension.GetNameForSelection, "DIMENSION", 0, 0, 0, False, 0, Nothing, 0)
                                            Dim parName As String
                                            parName = oUCCavData.GetCircleDepthParamName(0)
                                            If parName <> String.Empty Then
                                                Dim oUCFeatCav As CavityData
                                                oUCFeatCav = New CavityData(swApp, oUCFeat, partDoc, lengthUnit)
                                                If oUCFeatCav.PrepareCavityForRead Then
                                                    If oUCFeatCav.Free10 <> "" Then
                                                        ' Replaces the equation at the index stored in the
                                                        ' undercut's Free10 with one of the form "dimension"
                                                        ' = "parameter@sketch". This ties the undercut's
                                                        ' dimension to the parent's circle-0 depth parameter
                                                        ' in its profile sketch. Nothing is changed when
                                                        ' Free10 is blank.
                                                        swEqnMgr.Delete(CInt(oUCFeatCav.Free10))
                                                        eqn = """" & objDispDimension.GetNameForSelection & """ = """ & parName & "@" & sketchName & """"
                                                        swEqnMgr.Add2(CInt(oUCFeatCav.Free10), eqn, True)
                                                    End If

                                                End If
                                                ' Rebuilds so the new equation takes effect before
                                                ' the undercut data is read back.
                                                partDoc.EditRebuild3()
                                                oUCFeatCav = Nothing

                                                Dim oUCFeatData As VESTCreateSlot980.UnderCutdata
                                                oUCFeatData = New VESTCreateSlot980.UnderCutdata(swApp, oUCFeat, partDoc, lengthUnit)
                                                Dim circle0Depth_UC As Double
                                                circle0Depth_UC = evaluateCircleDia(oUCFeatData.Circle0Depth)
                                                ' Only the first added operation is examined. If it
                                                ' is a counterbore, the undercut's depth grows by
                                                ' the sun cavity's spot depth, or otherwise by the
                                                ' parent first-step depth read before cavityData was
                                                ' released.
                                                Dim iTotalAddedOps As Short = tmpCav.NoOfAddedOperation
                                                For i As Short = 1 To iTotalAddedOps
                                                    Dim tmpOp As CCavityStructure.AddedOperation
                                                    tmpOp = New CCavityStructure.AddedOperation
                                                    tmpOp = tmpCav.GetAddedOperation(i)
                                                    Dim actualStepNumber As Integer = tmpOp.StepIndex
                                                    Dim strMachineType As String = tmpOp.OperationType
                                                    Dim dSpotDeapth As Double = 0
                                                    If tmpCav.IsSunCavity Then
                                                        dSpotDeapth = evaluateCircleDia(tmpCav.GetCircleDepth(tmpCav.LSCircleNumber))
                                                    End If
                                                    If CDbl(strMachineType) = CCavityStructure.OpType.Cheese_Head_counter_Bore Then
                                                        If tmpCav.IsSunCavity Then
                                                            circle0Depth_UC += dSpotDeapth
                                                        Else
                                                            circle0Depth_UC += evaluateCircleDia(circle0Depth)
                                                        End If
                                                    End If
                                                    Exit For
                                                Next i
                                                oUCFeatData.Circle0Depth = circle0Depth_UC
                                                oUCFeatData.Update()
                                                Try
                                                    ' The net name and parent port index are looked up
                                                    ' with the undercut's updated depth, and its
                                                    ' Circle0Angle is passed as the height argument.
                                                    PortNetName = GetPortNetName(oUCCavData, EvaluateToDoubleT(oUCFeatData.Circle0Depth), EvaluateToDoubleT(oUCFeatData.Circle0Angle))
                                                    ParentPortIndex = GetParentCavityPortIndexofUC(oUCCavData, EvaluateToDoubleT(oUCFeatData.Circle0Depth), EvaluateToDoubleT(oUCFeatData.Circle0Angle), 4)

                                                    If PortNetName <> "" Then
                                                        oUCFeatData.Port1NetName = PortNetName
                                                    Else

                                                    End If

                                                    Dim netColorIndex As Integer
                                                    Dim oNetColor As CNetColor = New CNetColor
                                                    Dim oColor As Coloring = New Coloring(swApp, partDoc, lengthUnit)
                                                    ' Coloring order: a found net name gives that net's
                                                    ' colour. With no name but a matched port,
                                                    ' GetNetColor is called with the empty name. With no
                                                    ' matched port, the dead-area colour is used. Any
                                                    ' error here is swallowed and leaves the undercut
                                                    ' uncoloured.
                                                    If PortNetName <> "" Then
                                                        oNetColor.GetNetColor(PortNetName, netColorIndex, swApp, partDoc)
                                                        oNetColor = Nothing
                                                        oColor.ColorAFeature(partDoc, oUCFeat, netColorIndex)
                                                        oColor = Nothing
                                                    Else
                                                        If ParentPortIndex <> -1 Then
                                                            oNetColor.GetNetColor(PortNetName, netColorIndex, swApp, partDoc)
                                                            oColor.ColorAFeature(partDoc, oUCFeat, netColorIndex)
                                                            oColor = Nothing
                                                        Else
                                                            oNetColor.GetDeadAreaColor(netColorIndex, swApp, partDoc)
                                                            oColor.ColorAFeature(partDoc, oUCFeat, netColorIndex)
                                                            oColor = Nothing
                                                        End If
                                                    End If
                                                    oNetColor = Nothing
                                                Catch ex As Exception
                                                End Try
                                                oUCFeatData = Nothing
                                            End If

                                            swEqnMgr = Nothing
                                        End If
                                        Exit While
                                    End If
                                End If
                                objDispDimension = oUCFeat.GetNextDisplayDimension(objDispDimension)
                            End While

                        Next
                    End If

                Catch ex As Exception
                End Try

            End If
            ' Change identifiers are stored for non-virtual cavities only. The spot-face flag is
            ' set when AngleBeta > 0, and the switched flag when any undercuts are attached. The
            ' remaining flag is set when the stored identifier contains "N" or "T", or when a
            ' stamping is attached; advanced holes skip that check.
            If Not oCavityData.IsVirtual Then
                Dim foodPrint As Boolean = oCavityData.IsFootPrint
                ' isConstructionPort is True only when Free6 is exactly "1".
                Dim isConstructionPort As Boolean = CBool(IIf(oCavityData.Free6 = "1", True, False))
                Dim bolIsCavityUCsInOutSpotFaceChanged As Boolean
                Dim bolIsCavityUCsInOutSpotFaceChangedForCV As Boolean
                Dim bolIsCMUCsSwitchedToCV As Boolean

                Dim oUCCollection As New Collection
                Dim anglebeta As Double = EvaluateToDoubleT(oCavityData.AngleBeta)

                If anglebeta > 0 Then
                    bolIsCavityUCsInOutSpotFaceChanged = True
                End If

                oUCCollection = oCavityData.GetUndercutsAttachedWithThisCavity
                If oUCCollection Is Nothing = False Then
                    If oUCCollection.Count > 0 Then
                        bolIsCMUCsSwitchedToCV = True
                    End If
                End If
                Try
                    If Not oCavityData.IsAdvanceHoleCavity Then
                        Dim id As String = DrawingAnnotations.GetChangeIdentifierValue(partDoc)
                        If id <> "" AndAlso (id.Contains("N") Or id.Contains("T")) Then
                            bolIsCavityUCsInOutSpotFaceChangedForCV = True
                            id = Nothing
                        Else
                            Dim objLayoutVar As LayoutVariables = New LayoutVariables(swApp, partDoc)
                            Dim colStmpings As New Collection
                            If objLayoutVar.IsStampingAttachedToCavityOrFP(oCavityData, colStmpings) Then
                                bolIsCavityUCsInOutSpotFaceChangedForCV = True
                            End If
                            colStmpings = Nothing
                            objLayoutVar = Nothing
                        End If
                    End If
                Catch ex As Exception
                End Try
                DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.CircleAddedOrRemoved, foodPrint, isConstructionPort, bolIsCavityUCsInOutSpotFaceChanged, False, bolIsCavityUCsInOutSpotFaceChangedForCV, bolIsCMUCsSwitchedToCV, bolIsCavityUCsInOutSpotFaceChangedForCV, False)
            End If
            ' Virtual cavities get a final rebuild so the inserted footprint and edited
            ' attachments are regenerated.
            If oCavityData.IsVirtual Then
                partDoc.EditRebuild3()
            End If
            ent = Nothing
            cavFoots = Nothing
            tmpCav = Nothing
            obj3 = Nothing
            oCavityData = Nothing
            objLayout = Nothing
        Catch ex As Exception
        End Try
        Try
            ' Reactivates the add-in's browser through its registered add-in object. Failures are
            ' ignored so the form still closes.
            swApp.GetAddInObject("VESTMDTools980.SwAddin").ActivateBrowser()
        Catch ex As Exception
        End Try

        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns "" when there is no parent or no port matches. For sun cavities, the depth is first
    ''' offset by the depth of circle LSCircleNumber. A CV parent yields the matched port's net
    ''' name, and PORT or DH parents yield Port1NetName. Any other type returns Nothing, which the
    ''' caller's &lt;&gt; "" test treats as empty.
    ''' </summary>
    Private Function GetPortNetName(ByVal oParentCavity As CavityData, ByVal UCDepthFormSpotface As Double, ByVal UCHeight As Double) As String

        If oParentCavity Is Nothing Then
            GetPortNetName = ""
        Else
            If oParentCavity.IsSunCavity Then UCDepthFormSpotface += oParentCavity.GetCircleDepth(oParentCavity.LSCircleNumber)
            Dim PortIndex As Short = GetParentCavityPortIndexofUC(oParentCavity, UCDepthFormSpotface, UCHeight, 4)
            If PortIndex <> -1 Then
                If oParentCavity.CavityType.ToUpperInvariant = "CV".ToUpperInvariant Then
                    GetPortNetName = oParentCavity.GetPortNetName(PortIndex)
                ElseIf oParentCavity.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Or oParentCavity.CavityType.ToUpperInvariant = "DH".ToUpperInvariant Then
                    GetPortNetName = oParentCavity.Port1NetName
                Else

                End If
            Else
                GetPortNetName = ""
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the 1-based index of the first parent port the undercut reaches, or -1 if none. For
    ''' a CV, a port with a diameter matches when the undercut's start (UCDepth) or end (UCDepth +
    ''' UCHeight) lies within depth ± diameter/2, or when the undercut spans that band. A port with
    ''' no diameter matches once the undercut's end reaches the port depth.
    ''' </summary>
    Private Function GetParentCavityPortIndexofUC(ByVal CavityData As CavityData, ByVal UCDepth As Double, ByVal UCHeight As Double, Optional ByVal nDecimalDepth As Short = 4) As Short
        GetParentCavityPortIndexofUC = -1
        If CavityData.CavityType.ToUpperInvariant = "CV".ToUpperInvariant Then
            Dim PTCount As Short = CavityData.NumberOfPorts
            For i As Short = 1 To PTCount
                If CavityData.GetPortDiameter(i) <> "" And CavityData.GetPortDiameter(i) <> "0" And CavityData.GetPortDiameter(i) <> String.Empty Then
                    Dim LowerLimitDepth As Double = 0.0
                    Dim UpperLimitDepth As Double = 0.0
                    LowerLimitDepth = EvaluateToDoubleT(CavityData.GetPortDepth(i)) - (EvaluateToDoubleT(CavityData.GetPortDiameter(i)) / 2)
                    UpperLimitDepth = EvaluateToDoubleT(CavityData.GetPortDepth(i)) + (EvaluateToDoubleT(CavityData.GetPortDiameter(i)) / 2)
                    ' VB's And binds tighter than Or, so this reads as (start in band) Or (end in
                    ' band). For example, port depth 20 and diameter 6 give a band of 17 to 23; an
                    ' undercut at 15 with height 4 ends at 19 and matches.
                    If UCDepth >= LowerLimitDepth And UCDepth <= UpperLimitDepth Or _
                            UCDepth + UCHeight >= LowerLimitDepth And UCDepth + UCHeight <= EvaluateToDoubleT(UpperLimitDepth) Then
                        GetParentCavityPortIndexofUC = i
                        Exit For
                    ElseIf UCDepth <= LowerLimitDepth And UCDepth + UCHeight > UpperLimitDepth Then
                        GetParentCavityPortIndexofUC = i
                        Exit For
                    Else

                    End If

                Else
                    Dim UCDepthAtParentCenter As Double = EvaluateToDoubleT(CavityData.GetPortDepth(i))
                    If UCDepth + UCHeight >= UCDepthAtParentCenter Then
                        GetParentCavityPortIndexofUC = i
                        Exit For
                    End If


                End If

            Next
        ElseIf CavityData.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Then
            ' A PORT returns 1 immediately when it has no InsertionDepth. Otherwise it returns 1
            ' when the insertion depth is at or above the undercut start, or when the undercut end
            ' passes it. A DH always gives 1, and other types give -1.
            Dim UCDepthAtParentCenter As Double

            If CavityData.InsertionDepth.Trim <> "" Then
                UCDepthAtParentCenter = EvaluateToDoubleT(CavityData.InsertionDepth)
            Else
                UCDepthAtParentCenter = EvaluateToDoubleT(CavityData.Circle0Depth)
                GetParentCavityPortIndexofUC = 1
                Exit Function
            End If
            If UCDepthAtParentCenter <= UCDepth Or UCDepth + UCHeight > UCDepthAtParentCenter Then
                GetParentCavityPortIndexofUC = 1
            End If
        ElseIf CavityData.CavityType.ToUpperInvariant = "DH".ToUpperInvariant Then
            GetParentCavityPortIndexofUC = 1
        End If
    End Function
    ''' <summary>
    ''' Brings the SolidWorks window back to the front and clears every reference, including the
    ''' shared resManager, cavityData and selectedFeature. Clearing myInstance lets GetInstance
    ''' build a new form. Errors during cleanup are ignored.
    ''' </summary>
    Private Sub frmAddCounterBore_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            SetForegroundWindow(swApp.Frame.GetHwnd)
            swApp = Nothing
            partDoc = Nothing
            modelView = Nothing
            selectedFeature = Nothing
            cavityData = Nothing
            point = Nothing
            face = Nothing
            resManager = Nothing
            myInstance.Dispose()
            myInstance = Nothing
            MyBase.Dispose()
            GC.Collect()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' KeyPress reports only a character, so this handler uses the key code and Shift state saved
    ''' by From_KeyDown, which fires first. Enter triggers OK, Escape triggers Cancel, and Tab moves
    ''' focus forward, or backward when Shift is held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            Me.ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then  'cancel
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    Private Sub frmAddCounterBore_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        ' Taking focus when the mouse enters lets the form's key handlers receive Enter, Tab and
        ' Escape without a click first.
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Replaces the shared localization manager. Calling this before GetInstance makes the
    ''' constructor use the given manager instead of creating a new one.
    ''' </summary>
    Public Shared Sub SetResourceManager(oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
End Class
