' Lets the user place a slot cavity on a planar face of the active SolidWorks part and, if wanted,
' connect it to an existing cartridge-valve cavity. GetInstance or the constructor captures the
' application, document, selection manager, graphics and coordinate-system helpers and precision
' settings. Load then fills default slot sizes, the unit converter and the step increment, and
' disables the placement groups. Ticking chkSlectface reads the last selected face, runs
' InitalizeData to find the cavity centre, redraws the preview and attaches a manipulator. Ticking
' chkConnectSlotTo reads the selected face or body feature as the connecting cavity, checks it and
' hands its data on for port choice. Both handlers depend on the constructor having set swSelMgr,
' partDoc and the helpers, and they share the mdlInsertCavity fields that construction and Load
' reset.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData980.Extensions.classes
Imports VestLocalization.ResManager
Imports VESTCavityStructure980
Imports VESTCavityBrowser980
Imports VESTNetColor980
Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selected together with disabling FrRotation once a connecting cavity is accepted, so
    ''' rotation is fixed for connected slots.
    ''' </summary>
    Public WithEvents Option0 As System.Windows.Forms.RadioButton

#Region "Declrations"
    Dim unhookRequired As Boolean = True

    Dim isKeyPressed As Boolean = False
    Dim isKeyDown As Boolean = True
    ''' <summary>
    ''' Set True only when the constructor receives a part document.
    ''' </summary>
    Private isInitialised As Boolean = False ' Is the class initialised
    ''' <summary>
    ''' Taken from swApp.ActiveDoc rather than from the document argument. It is declared WithEvents
    ''' so part events can be handled.
    ''' </summary>
    Private WithEvents oPartDoc As SolidWorks.Interop.sldworks.PartDoc
    Private oLayoutVariables As LayoutVariables
    Private oGraphics As VESTCavityGraphics980.CreateGraphics
    Private oCoordinateSystem As VESTCavityGraphics980.CoordinateSystem
    ''' <summary>
    ''' Both of these are replaced by the caller's objects when the constructor gets a part.
    ''' </summary>
    Friend oCavityStruct As New CCavityStructure
    Friend oCavityStructColl As New CCavityStructs
    Private oConnectingCavData As CavityData
    ''' <summary>
    ''' Manipulator handler, declared WithEvents so drag events reach this form.
    ''' </summary>
    Private WithEvents swDragHdlr As swManipulatorHandler
    ''' <summary>
    ''' When True, the face-selection handler leaves without reading the selection.
    ''' </summary>
    Private StopSelection As Boolean = False
    ''' <summary>
    ''' SelectFace sets this True and SelectFaceForXDrill sets it False. When it is False and a
    ''' connecting cavity already exists, picking a face does not rebuild the preview graphics.
    ''' </summary>
    Private AllowChangeInConnCavity As Boolean = True
    Private IsVirtualCavity As Boolean = False
    Private SlotNetName As String = ""
    Private NetMisMatchedAccepted As Boolean = False
    Private MinSlotDepth As Double = 0.0R
    Private nDecimalDia As Integer = 3
    Private overLoad As Boolean
#End Region

#Region "Methods"

    ''' <summary>
    ''' Gives back Nothing, not the open form, while myInstance is set, so callers must test the
    ''' result. A fresh resource manager is created for each new instance.
    ''' </summary>
    Public Shared Function GetInstance(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByRef oCavStrct As CCavityStructure, ByRef oFPCollection As CCavityStructs, Optional ByVal oCpyFormObj As frmCopyCavity = Nothing, Optional ByVal oCtFormObj As frmCutPaste = Nothing, Optional ByVal oInsertFormObj As Object = Nothing) As frmSpecifySlotLocation

        If Not (myInstance Is Nothing) Then
            Return Nothing
        End If


        resManager = New VestLocalization.ResManager


        myInstance = New frmSpecifySlotLocation(Value, oDocument, nLengthUnit, oCavStrct, oFPCollection, oCpyFormObj, oCtFormObj, oInsertFormObj)
        GetInstance = myInstance
    End Function

    ''' <summary>
    ''' Controls are localized before the arguments are checked, so even a form built without
    ''' SolidWorks objects shows translated text.
    ''' </summary>
    Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByRef oCavStrct As CCavityStructure, ByRef oFPCollection As CCavityStructs, Optional ByVal oCpyFormObj As frmCopyCavity = Nothing, Optional ByVal oCtFormObj As frmCutPaste = Nothing, Optional ByVal oInsertFormObj As Object = Nothing)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Check and initialize resource manager
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager

        End If

        'Update Resource manager
        resManager.UpdateFromResourceFile(Me.Controls, Text)

        'Update Tooltip from Resource manager
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        ' Returning here leaves isInitialised False and every SolidWorks helper unset.
        If Value Is Nothing Or oDocument Is Nothing Then
            Exit Sub
        End If


        ' Only part documents are wired up. Any other document type leaves the form without
        ' SolidWorks state.
        If oDocument.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART Then

            Me.swApp = Value
            Me.partDoc = oDocument
            Me.swMathUtil = Me.swApp.GetMathUtility
            Me.swSelMgr = partDoc.SelectionManager
            ' Relies on the passed document being the active one.
            Me.oPartDoc = swApp.ActiveDoc

            oCavityStruct = oCavStrct ' Actual cavity
            oCavityStructColl = oFPCollection

            Me.oCopyCavityFormObj = oCpyFormObj
            Me.oCutCavityFormObj = oCtFormObj
            oInsertCavityFormObj = oInsertFormObj

            ' Virtual mode is read once, at construction.
            IsVirtualCavity = LayoutVariables.IsVirtualMode(swApp, oPartDoc, False)
            oUtil = New VESTReadCavityData980.Extensions.classes.Utility

            oLayoutVariables = New LayoutVariables(swApp, partDoc)

            oCoordinateSystem = New VESTCavityGraphics980.CoordinateSystem(swApp, partDoc)
            LengthUnit = nLengthUnit
            oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)

            ' Set Up Values
            mdlFunctions.nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.LOCATION)
            ' These precisions go into module-level fields, so they apply to every user of
            ' mdlFunctions, including the rounding in Load and InitalizeData.
            mdlFunctions.nDecimalDepth = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.DEPTH)
            mdlFunctions.nDecimalAngle = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.ANGLE)
            Me.isInitialised = True
            objEEOpt = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, partDoc)

            ' Clears any face or point left from an earlier placement so it cannot be used by
            ' mistake.
            mdlInsertCavity.oFaceToInsert = Nothing
            mdlInsertCavity.oPointToInsert = Nothing
        End If


    End Sub


    ''' <summary>
    ''' Forwards the browser to a module field that other insert-cavity code reads.
    ''' </summary>
    Public WriteOnly Property MDToolsBrowser()
        Set(ByVal value)
            mdlInsertCavity.objMDToolsBrowser = value
        End Set
    End Property

#Region "Events"
    Private Sub frmSpecifySlotLocation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' This is a shared setting, so it turns off cross-thread checks for every control in the
        ' process, not only this form.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        'MDT-971 A var is needed to indicate when the user was pressed the Cancel-Button
        isCancel = False

        ' A failure to position the dialog is ignored so loading goes on.
        Try
            'Set dialog position
            CommonFunctions.SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception

        End Try

        If IsMDToolsLite Then GroupBox1.Enabled = False

        ' An existing slot structure fills the boxes from its Circle0 values. Otherwise unit
        ' defaults are used, and Tag keeps the numeric default beside the text.
        If oSlotStruct IsNot Nothing Then
            TxtSlDia.Text = CDbl(oSlotStruct.Circle0Dia)
            TxtSlwidth.Text = CDbl(oSlotStruct.Circle0Angle)
            TxtSlDepth.Text = CDbl(oSlotStruct.Circle0Depth)
        Else
            ' The inch defaults are 0.25 diameter, 0.5 width and 1.0 depth. The millimetre branch
            ' uses the same sizes converted, for example 0.25 in × 25.4 = 6.35 mm.
            If LengthUnit = swLengthUnit_e.swINCHES Then
                TxtSlDia.Text = 0.25
                TxtSlwidth.Text = 0.5
                TxtSlDia.Tag = 0.25
                TxtSlwidth.Tag = 0.5
                TxtSlDepth.Text = System.Math.Round(1.0, nDecimalDepth)
                TxtSlDepth.Tag = 1.0
                UnitConverter = 0.0254
            Else
                TxtSlDia.Text = 6.35
                TxtSlwidth.Text = 12.7
                TxtSlDia.Tag = 6.35
                TxtSlwidth.Tag = 12.7
                TxtSlDepth.Text = System.Math.Round(25.4, nDecimalDepth)
                TxtSlDepth.Tag = 25.4
                UnitConverter = 0.001
            End If
        End If

        ' The original net name comes from the first port whose evaluated diameter is 0. If no
        ' port matches, or there are no ports, sOriginalNetName keeps its value.
        If oCavityStruct IsNot Nothing Then
            ' ----> Here calcualte the Original Net Name
            Dim NoOfPorts As Integer = oCavityStruct.NumberofPorts
            For index As Integer = 1 To NoOfPorts
                If evaluateCircleDia(oCavityStruct.GetPortDiameter(index)) = 0.0R Then
                    sOriginalNetName = oCavityStruct.GetPortNetName(index)
                    Exit For
                End If
            Next
        End If

        IsOK = False
        bFlag = False

        IsFirstTime = True

        ' UnitConverter turns internal metres into display units: 0.0127 m / 0.0254 = 0.5 in. For
        ' non-mm units the increment follows location precision: 0 decimals gives 1.0, 1 decimal
        ' gives 0.1, and 2 or more give 0.05. The Else branch covers every unit other than
        ' millimetres.
        If LengthUnit = swLengthUnit_e.swMM Then
            UnitConverter = 0.001
            Increment = 1.0
        Else
            UnitConverter = 0.0254
            If nDecimalLocation = 0 Then
                Increment = 1.0
            ElseIf nDecimalLocation = 1 Then
                Increment = 0.1
            Else
                Increment = 0.05
            End If
        End If

        ' oCavity is later compared by CavityID in the connect handler, to block connecting a
        ' cavity to itself.
        oCavity = New CavityData(swApp, cavityobj, partDoc, LengthUnit)
        If oCavity.PrepareCavityForRead = False Then
        End If

        ' These stay disabled until a planar face is accepted in the face-selection handler.
        GroupBox1.Enabled = False
        FrRotation.Enabled = False
        grpConnectSlotTo.Enabled = False

        ' Resets shared depths and net names so values from a previous insert do not carry over.
        mdlInsertCavity.Cavity1Depth = 0.0R
        mdlInsertCavity.Cavity2Depth = 0.0R
        mdlInsertCavity.NewCavityDepth = 0.0R
        Cav1NetName = ""
        Cav2NetName = ""

        InitilizeScrolBars()
        ' Clears any selection made before the form opened, so the next face the user picks is the
        ' one read.
        partDoc.ClearSelection2(True)

    End Sub
    Public Sub showForm(Optional ByVal oParentForm As Form = Nothing)

        ' Shown modeless and owned by the SolidWorks frame window, so it stays in front of it.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))

    End Sub

#Region "Copy Cavity Form event"
    ''' <summary>
    ''' Enables connection changes and then ticks chkSlectface to start face picking.
    ''' </summary>
    Public Sub SelectFace(ByRef CommandName As String)
        AllowChangeInConnCavity = True

        strCommandName = CommandName
        chkSlectface.CheckState = CheckState.Checked
    End Sub
    ''' <summary>
    ''' Ticks face picking and then locks connection changes, so a connecting cavity chosen earlier
    ''' is kept.
    ''' </summary>
    Public Sub SelectFaceForXDrill(Optional ByVal CommandName As String = "Insert Cavity")
        strCommandName = CommandName
        chkSlectface.CheckState = CheckState.Checked
        AllowChangeInConnCavity = False
    End Sub

    Private Sub chkSlectface_CheckStateChanged()
        Try
            If chkSlectface.CheckState = CheckState.Checked = True Then
                If swSelMgr Is Nothing Then Exit Sub
                If StopSelection Then Exit Sub
                ' The last selected item is used, since selection-manager indices run from 1 to
                ' the count.
                If swSelMgr.GetSelectedObjectCount > 0 Then
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        oFaceToInsert = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        ' The pick point comes back as coordinates and is wrapped as a math point.
                        ' It is also kept as oCavityCPoint.
                        oPointToInsert = swMathUtil.CreatePoint(swSelMgr.GetSelectionPoint(swSelMgr.GetSelectedObjectCount))
                        oCavityCPoint = oPointToInsert

                        oEntity = oFaceToInsert

                        Dim iSurface As SolidWorks.Interop.sldworks.Surface = CType(oFaceToInsert.GetSurface(), SolidWorks.Interop.sldworks.Surface)
                        ' A non-planar face clears the face and point, so none of the placement
                        ' steps below run.
                        If iSurface.IsPlane = False Then
                            oFaceToInsert = Nothing
                            oPointToInsert = Nothing
                        Else
                            ' A face outside the cavity's preferred faces needs the user's
                            ' consent. Declining clears the face and point, so placement below is
                            ' skipped, though the groups are still enabled and the slot values
                            ' loaded.
                            If CommonFunctions.IsOnPreferredFace(oFaceToInsert, oCavityStruct.PreferredFaces) = False Then
                                Dim msg As String = resManager.GetString("SelectedfaceinnotpreferredtoinsertthisCavity")
                                msg = msg & vbNewLine & vbNewLine & resManager.GetString("PreferredFaces") & resManager.GetString("AS1")
                                msg = msg & vbNewLine & CommonFunctions.PreferredFaces(oCavityStruct.PreferredFaces)
                                msg = msg & vbNewLine & vbNewLine & resManager.GetString("DoYouWantToContinue")
                                If MsgBox(msg, MsgBoxStyle.YesNo + MsgBoxStyle.Information, "MDTools") <> MsgBoxResult.Yes Then
                                    oFaceToInsert = Nothing
                                    oPointToInsert = Nothing
                                End If

                            End If

                            GroupBox1.Enabled = True
                            FrRotation.Enabled = True
                            grpConnectSlotTo.Enabled = True

                            LoadSlotValues(oSlotStruct)
                        End If
                        iSurface = Nothing
                    Else
                        ' Any selection that is not a face is dropped in the same way.
                        oFaceToInsert = Nothing
                        oPointToInsert = Nothing
                    End If
                End If

                ' Placement goes ahead only with both a face and a point.
                If oFaceToInsert IsNot Nothing Then
                    If oPointToInsert IsNot Nothing Then
                        InitalizeData()
                        Try
                            ' With connection changes locked and a connecting cavity set, the
                            ' preview is left as it is and only pending messages are processed.
                            If AllowChangeInConnCavity = False And oConnectingCavity IsNot Nothing Then
                                Application.DoEvents()

                            Else
                                ' The preview is rebuilt from scratch: CleanUP removes the old
                                ' graphics before a new helper draws the cavity and slot at the
                                ' pick point.
                                If oGraphics IsNot Nothing Then oGraphics.CleanUP()
                                oGraphics = Nothing
                                oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
                                oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert, False, False)
                                oGraphics.showGraphics()
                                DrawSlotPreviewGraphics(oPointToInsert)
                            End If
                        Catch ex As Exception

                        End Try

                        ' Unticking ends face mode, and clearing the selection keeps that face
                        ' from being read as a connecting cavity.
                        chkSlectface.CheckState = CheckState.Unchecked
                        partDoc.ClearSelection2(True)

                        ' If no connecting cavity exists yet, connect mode is ticked so the next
                        ' pick chooses one, and the port choice is reset.
                        If grpConnectSlotTo.Enabled = True Then
                            If oConnectingCavity Is Nothing Then
                                chkConnectSlotTo.Checked = True
                                ComboConnectingCavity1Port.SelectedIndex = -1
                            End If
                        End If
                        ' The manipulator and OK become available only after a face has been
                        ' placed.
                        CreateManipulator()
                        cmdOK.Enabled = True
                        Try
                            CommonFunctions.SetForegroundWindow(Me.Handle)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            ' Other errors in the handler are shown to the user instead of being thrown.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Because of On Error Resume Next, any failing step is skipped and later steps run with
    ''' whatever values are already set.
    ''' </summary>
    Private Sub InitalizeData()

        On Error Resume Next
        Dim sFaceSide As String = CommonFunctions.DecideActualFaceSide(oFaceToInsert)


        oCoordinateSystem.GetCoordinateSystemFromFace(oFaceToInsert, Nothing, True)

        oCoordinateSystem.DoNotShow(swUserPreferenceIntegerValue_e.swDisplayReferenceTriad)
        oCoordinateSystem.showTriad()

        ' The cavity axis is the reverse of the face coordinate system's Z axis.
        oCavityAxis = mdlUCS.CreateVector(swMathUtil, -oCoordinateSystem.ZAxis.ArrayData(0), -oCoordinateSystem.ZAxis.ArrayData(1), -oCoordinateSystem.ZAxis.ArrayData(2))
        ' Moving the pick point into face-local coordinates makes X and Y in-plane offsets and Z
        ' its distance from the face plane. It is moved back to world coordinates after the text
        ' boxes are filled.
        oNewCavityCenterPt = oPointToInsert.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

        ' The drill depth is converted to internal units for later depth calculations.
        dFinalDepth = oUtil.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.GetDrillDepth), LengthUnit)

        Dim PortCount As Integer

        ' A port-type cavity takes the net of port 1. Other types take the net of the first port
        ' whose diameter is 0.
        If CommonFunctions.UCaseN(oCavityStruct.CavityType.Trim) = "PORT" Then
            sNetNameCavity = oCavityStruct.GetPortNetName(1)

        Else
            PortCount = oCavityStruct.NumberofPorts
            For Index As Integer = 1 To PortCount
                If evaluateCircleDia(oCavityStruct.GetPortDiameter(Index)) = 0 Then

                    sNetNameCavity = oCavityStruct.GetPortNetName(Index)
                    Exit For
                End If
            Next
        End If

        txtXVal.Text = System.Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
        txtYVal.Text = System.Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
        offsetZfromFace = oNewCavityCenterPt.ArrayData(2)

        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)

        ' The radius is 0.125 display units in metres: 0.125 × 0.0254 = 0.003175 m in inches, and
        ' 0.000125 m in millimetres.
        DrillRadius = 0.125 * UnitConverter

        LastStepDia = 0
        ' Scanning down from circle 11 finds the highest-numbered circle with a positive diameter.
        ' For example, with circles 1–4 set, circle 4 is used.
        For nCntr As Integer = 11 To 1 Step -1
            If evaluateCircleDia(oCavityStruct.GetCircleDia(nCntr)) > 0 Then
                LastStepDia = evaluateCircleDia(oCavityStruct.GetCircleDia(nCntr))
                Exit For
            End If
        Next
        'Default Type A
        If LastStepDia = 0 And evaluateCircleDia(oCavityStruct.Circle12Dia) > 0 Then
            LastStepDia = evaluateCircleDia(oCavityStruct.Circle0Dia)
        End If
    End Sub

    Private Sub chkConnectSlotTo_CheckedChanged() Handles chkConnectSlotTo.CheckedChanged
        If chkConnectSlotTo.CheckState = CheckState.Checked = True Then
            ' Face mode is switched off first so the two modes do not both use the same selection.
            If chkSlectface.Checked Then chkSlectface.Checked = False

            oConnectingCavity = Nothing

            If swApp Is Nothing Then
                oConnectingCavity = Nothing
                Exit Sub
            End If

            ' With nothing selected, only the selection is cleared below and the box stays ticked.
            If swSelMgr.GetSelectedObjectCount > 0 Then
                'MDT-971 Prevent, that the cavity will connect to another/old cavity
                If isCancel Then 'Something is happen 
                    Exit Sub
                End If
                ' A picked face is replaced by the feature that owns it. Body features are used
                ' directly, and any other type leaves without changes.
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                    Dim oFace As SolidWorks.Interop.sldworks.Face2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    oConnectingCavity = oFace.GetFeature

                    oFace = Nothing
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                    oConnectingCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                Else
                    Exit Sub
                End If

                If oConnectingCavity Is Nothing Then
                    If swApp IsNot Nothing Then swApp.SetApplySelectionFilter(False)
                    Exit Sub
                End If


                ' Only RevCut or BaseBody features are read as cavities.
                If oConnectingCavity.GetTypeName = "RevCut" Or _
                    oConnectingCavity.GetTypeName = "BaseBody" Then
                    ConnectingCavData = New CavityData(swApp, oConnectingCavity, partDoc, LengthUnit)

                    ' If the feature cannot be read as a cavity, the user is told, face mode is
                    ' unticked and the selection filter is turned off.
                    If ConnectingCavData.PrepareCavityForRead = False Then
                        MsgBox(resManager.GetString("SelectedCavityIsNotACavity"), MsgBoxStyle.Information, "MDTools")
                        Err.Clear()
                        chkSlectface.CheckState = CheckState.Unchecked
                        If swApp IsNot Nothing Then swApp.SetApplySelectionFilter(False)
                        Exit Sub
                    End If
                    ' For a built-in cavity, Free1 holds a GUID. The data and feature are swapped
                    ' for the cavity found by that GUID, and an empty Free1 ends the handler.
                    If ConnectingCavData.IsBulitInUC Then
                        If ConnectingCavData.Free1 = String.Empty Then
                            Exit Sub
                        End If
                        Dim oLayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
                        ConnectingCavData = oLayoutVariables.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, ConnectingCavData.Free1)
                        oConnectingCavity = ConnectingCavData.swFeature
                        oLayoutVariables = Nothing
                    End If
                    ' Each rejection below clears oConnectingCavity and keeps the box ticked so
                    ' another cavity can be picked. Setting Checked to True when it is already
                    ' True raises no new event.
                    If ConnectingCavData.CavityType <> "CV" Then
                        oConnectingCavity = Nothing
                        MsgBox(resManager.GetString("SelectACartridgeValve"), MsgBoxStyle.Information, "MDTools")
                        chkConnectSlotTo.Checked = True
                        Exit Sub
                    End If
                    ' Any inclination other than zero is refused.
                    If EvaluateToDouble(ConnectingCavData.AngleBeta) <> "0" Then
                        oConnectingCavity = Nothing
                        MsgBox(resManager.GetString("CanNotConnectToInclinedCavity"), MsgBoxStyle.Information, "MDTools")
                        chkConnectSlotTo.Checked = True
                        Exit Sub
                    End If


                    ' Unless the command is Copy Cavity, a cavity whose ID matches oCavity's,
                    ' ignoring case, is refused.
                    If strCommandName.ToUpperInvariant <> "Copy Cavity".ToUpperInvariant Then
                        If ConnectingCavData.CavityID.ToUpperInvariant() = oCavity.CavityID.ToUpperInvariant() Then
                            oConnectingCavity = Nothing
                            MsgBox(resManager.GetString("CanNotConnectToSameCavity"), MsgBoxStyle.Information, "MDTools")
                            chkConnectSlotTo.Checked = True
                            Exit Sub
                        End If
                    End If
                    Dim oFirstCircleDia As Double = 0.0R
                    Dim oFinalDepth As Double = 0.0R

                    Dim nCount As Short
                    ' nCount becomes the first port with a non-empty, non-zero diameter string,
                    ' and stays 0 if there is none.
                    For nCnt As Short = 1 To ConnectingCavData.NumberOfPorts
                        If ConnectingCavData.GetPortDiameter(nCnt) <> "" And ConnectingCavData.GetPortDiameter(nCnt) <> "0" And ConnectingCavData.GetPortDiameter(nCnt) <> String.Empty Then
                            nCount = nCnt
                            Exit For

                        End If
                    Next
                    ' The accepted cavity's data is passed on, and the port list is dropped open
                    ' below if it has items.
                    GetPortDataExcludingBottom(ConnectingCavData)

                    cmdOK.Enabled = True

                    Option0.Checked = True
                    FrRotation.Enabled = False

                    ' Unticking ends connect mode. The handler runs again but does nothing while
                    ' unchecked.
                    chkConnectSlotTo.CheckState = CheckState.Unchecked

                    If ComboConnectingCavity1Port.Items.Count > 0 Then
                        ComboConnectingCavity1Port.DroppedDown = True
                    End If
                End If

            End If


            ' Every ticked path that reaches this point clears the selection and lets pending UI
            ' messages run.
            partDoc.ClearSelection2(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub
#End Region
#End Region

#End Region
End Class
