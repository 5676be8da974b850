' Loads one cavity's stored data into this edit dialog and then marks which steps can be sunk or
' stretched. The Load handler builds CavityDataToEdit from the active feature, or from the
' bolt-hole face for bolt-hole groups. Once PrepareCavityForRead succeeds, it fills the name, OEM,
' type, circle-step, machine-step, port-grid, thread, angle and group-box controls, and copies
' each loaded value into the control's Tag as well. It then sets up the cross-section preview and
' calls ProcessForAddedOrifice last. ProcessForAddedOrifice parses the cavity's added-orifice XML
' and its port list to show the matching sink-step buttons. Both routines share the form-level
' CavityDataToEdit and cavity objects, so CavityDataToEdit must be built before either reads it.
Imports System.Xml
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.ComponentModel
Imports CalbeFen.Utilities
Imports CalbeFen
Imports CalbeFen.CustomMsgBox
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980.Extensions.classes
Imports VESTCavityStructure980
Imports EvteVex.Extensions.classes
Imports IxnoTra.My
Imports VESTManifold980

Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    Private Sub frmAddModifyCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Nothing is loaded unless isInitialised is True, so without it the dialog opens with its
        ' designer defaults.
        If isInitialised = True Then
            ' A failure to position the dialog is swallowed, so loading continues at whatever
            ' position the form already has.
            Try
                SetDialogPosition(Me, swApp, False, True)
            Catch ex As Exception
            End Try
            ' The position is recorded after SetDialogPosition has run, so dialogX and dialogY
            ' hold the adjusted location.
            dialogX = Me.Left
            dialogY = Me.Top
            Dim swFeat As Feature = feature
            ' Features whose name contains "BHGroup" are read through the constructor that takes
            ' the bolt-hole face. Every other feature is read from the feature itself, and the two
            ' constructors take their arguments in different orders.
            If swFeat.Name.Contains("BHGroup") Then
                Me.CavityDataToEdit = New VESTReadCavityData980.Extensions.classes.CavityData(oBoltHoleFace, swApp, LengthUnit, partDoc)

            Else
                Me.CavityDataToEdit = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, feature, partDoc, LengthUnit)

            End If

            ' If PrepareCavityForRead returns False, the else branch shows a message and exits, so
            ' the LS checkbox, grid selection, preview and orifice steps further down are skipped
            ' too.
            If CavityDataToEdit.PrepareCavityForRead Then
                Dim strName As String
                Dim sName() As String = Split(feature.Name, "-")

                'Name
                txtCavityID.Text = CavityDataToEdit.ComponentID
                txtCavityID.Tag = txtCavityID.Text
                strName = CavityDataToEdit.CavityIDMachining
                txtCavityMcID.Text = strName
                txtCavityMcID.Tag = strName

                'OEM
                strName = CavityDataToEdit.FootPrintOEMName
                ' For a footprint cavity with non-blank AddedOrificeData, the orifice cavity names
                ' are appended to the OEM name after a dash. For example, "ABC" with names "XYZ"
                ' gives "ABC-XYZ". This happens only if GetAttachedOrificeData returns True and
                ' yields a non-empty string.
                If CavityDataToEdit.IsFootPrint Then
                    If CavityDataToEdit.AddedOrificeData IsNot Nothing Then
                        If CavityDataToEdit.AddedOrificeData.Trim <> String.Empty Then
                            Dim strOrificeCavityNames As String = ""
                            If GetAttachedOrificeData(CavityDataToEdit, strOrificeCavityNames) = True Then
                                If strOrificeCavityNames <> String.Empty Then
                                    strName = strName & "-" & strOrificeCavityNames
                                End If

                            End If

                        End If

                    End If
                End If
                ' The tooltip repeats the full text so a long OEM name stays readable when the box
                ' is too narrow.
                TextOEMName.Text = strName
                TextOEMName.Tag = strName
                ToolTip1.SetToolTip(TextOEMName, TextOEMName.Text)

                'Type
                strCavityType = CavityDataToEdit.CavityType
                strName = CavityTypeDes(strCavityType)
                TextCavityType.Text = strName
                TextCavityType.Tag = strName
                ToolTip1.SetToolTip(TextCavityType, TextCavityType.Text)

                'Port Application Name
                If Not (UCase(CavityDataToEdit.CavityType) Like "*PORT*" Or UCase(CavityDataToEdit.CavityType) Like "*SAE*") Then
                    If CavityDataToEdit.IsFootPrint = True Then
                        lblPortAppName.Text = "Port Application Name : " & cavity.PortApplicationName
                        lblPortAppName.Visible = True
                        Me.Height = ChangeValueAccordingToDPI(712)

                    Else
                        lblPortAppName.Visible = False
                    End If

                End If

                Dim i16 As Short

                ' There are 13 circle steps, indexed 0 to 12. Index 0 pairs with the spot tool
                ' button, index 12 with the drill tool button, and indexes 1 to 11 with lblStep.
                For i16 = 0 To 12
                    'Circle Angle
                    strName = Trim(CavityDataToEdit.GetCircleAngle(i16))
                    If strName <> "" Then
                        ' Angle, depth and diameter values arrive as strings. A blank value leaves
                        ' the box untouched, so that box later counts as empty in the all-blank
                        ' test below.
                        txtCircleAngle(i16).Text = System.Math.Round(CDbl(strName), 4)
                        txtCircleAngle(i16).Tag = System.Math.Round(CDbl(strName), 4)

                    End If

                    'Circle Depth
                    strName = Trim(CavityDataToEdit.GetCircleDepth(i16))
                    If strName <> "" Then
                        ' Depth is rounded to 5 decimals for step 12, and for step 0 of a DH
                        ' cavity, and to 4 decimals elsewhere. For example, 1.234567 shows as
                        ' 1.23457 in those cases and as 1.2346 otherwise.
                        If i16 = 12 Or (i16 = 0 And (CommonFunctions.UCaseN(cavity.CavityType) = CommonFunctions.UCaseN("DH"))) Then
                            txtCircleDepth(i16).Text = System.Math.Round(CDbl(strName), 5)
                            txtCircleDepth(i16).Tag = System.Math.Round(CDbl(strName), 5)

                        Else
                            txtCircleDepth(i16).Text = System.Math.Round(CDbl(strName), 4)
                            txtCircleDepth(i16).Tag = System.Math.Round(CDbl(strName), 4)

                        End If
                        ' A depth box stays visible with its value but is disabled when
                        ' evaluateCircleDia of its text returns 0.
                        If evaluateCircleDia(txtCircleDepth(i16).Text) = 0 Then
                            txtCircleDepth(i16).Enabled = False
                        End If

                    End If

                    'Circle Dia
                    strName = Trim(CavityDataToEdit.GetCircleDia(i16))
                    If strName <> "" Then
                        ' A non-numeric diameter is shown exactly as stored, without rounding,
                        ' since CDbl could not convert it.
                        If IsNumeric(strName) Then
                            txtCircleDia(i16).Text = System.Math.Round(CDbl(strName), 4)
                            txtCircleDia(i16).Tag = System.Math.Round(CDbl(strName), 4)

                        Else
                            txtCircleDia(i16).Text = strName
                            txtCircleDia(i16).Tag = strName

                        End If

                    End If

                    'Dont display the values for machine step in case of Core Pins (Bug ID = 6723)
                    If (Trim(txtCircleAngle(i16).Text) = "") And (Trim(txtCircleDepth(i16).Text) = "") And (Trim(txtCircleDia(i16).Text) = "") Then
                        Call EnableDisableControl(txtCircleAngle(i16), False)
                        Call EnableDisableControl(txtCircleDepth(i16), False)
                        Call EnableDisableControl(txtCircleDia(i16), False)
                        If i16 = 0 Then
                            Call EnableDisableControl(cmdSpotTool, False)

                        ElseIf i16 = 12 Then
                            Call EnableDisableControl(cmdDrillTool, False)

                        Else
                            Call EnableDisableControl(lblStep(i16), False)

                        End If

                    End If

                Next

                'Max Drill diameter
                If CommonFunctions.UCaseN(cavity.CavityType) = CommonFunctions.UCaseN("DH") Or
                    CommonFunctions.UCaseN(cavity.CavityType) = CommonFunctions.UCaseN("BH") Or
                    CommonFunctions.UCaseN(cavity.CavityType) = CommonFunctions.UCaseN("LP") Then

                    ' DH footprints show the label with the MaximumDrillDiameter1 caption. Other
                    ' DH, BH and LP cavities hide it, and every other type shows it with the
                    ' MaximumNoseDiameter caption. The label text is set below in all cases, using
                    ' whatever maxDrillDiaStr holds.
                    If CommonFunctions.UCaseN(cavity.CavityType) = CommonFunctions.UCaseN("DH") And cavity.IsFootPrint Then
                        maxDrillDiaStr = resManager.GetString("MaximumDrillDiameter1")
                        lblMaxDrillDia.Visible = True

                    Else
                        lblMaxDrillDia.Visible = False

                    End If

                Else
                    lblMaxDrillDia.Visible = True
                    maxDrillDiaStr = resManager.GetString("MaximumNoseDiameter")

                End If
                lblMaxDrillDia.Text = maxDrillDiaStr & ": " & CavityDataToEdit.MaxCircle12Dia


                'MachineStep
                For i16 = 0 To 6

                    'Operation
                    strName = CavityDataToEdit.GetMachineOperation(i16 + 1)
                    ' The seven machine-step boxes are 0-based while the getters take a 1-based
                    ' step, so box 0 shows machine step 1.
                    txtMachineOperation(i16).Text = strName
                    txtMachineOperation(i16).Tag = strName

                    'tool 
                    strName = CavityDataToEdit.GetMachineTool(i16 + 1)
                    txtMachineTool(i16).Text = strName
                    txtMachineTool(i16).Tag = strName

                    'Circle Dia
                    strName = CavityDataToEdit.GetMachineDia(i16 + 1)
                    txtMachineDia(i16).Text = strName
                    txtMachineDia(i16).Tag = strName

                    'Circle Depth
                    strName = CavityDataToEdit.GetMachineDepth(i16 + 1)
                    txtMachineDepth(i16).Text = strName
                    txtMachineDepth(i16).Tag = strName

                Next

                'NetInformation

                dataGridNetInfo.Rows.Clear()
                ' Seven entries fill grid columns 0 to 6. For ordinary port rows these are port
                ' number, diameter, depth, flow, type, net name and connecting cavity. The array
                ' is reused for every row added.
                Dim row(6) As String

                'Port Detail
                If ((CommonFunctions.UCaseN(Trim(cavity.CavityType)) = CommonFunctions.UCaseN("CV") _
                    Or CommonFunctions.UCaseN(Trim(cavity.CavityType)) = CommonFunctions.UCaseN("PORT")) _
                    And cavity.Free1.Trim <> "") Then

                    ' CV or PORT cavities with a non-blank Free1 get one row per port, followed by
                    ' one extra row for the orifice parent's bottom port.
                    For i16 = 1 To cavity.NumberOfPorts

                        row(0) = i16
                        row(1) = System.Math.Round(evaluateCircleDia(CavityDataToEdit.GetPortDiameter(i16)), 4)
                        ' row(1) holds a string, so the comparison with 0 is numeric. A zero
                        ' diameter is therefore shown as a blank cell, and a zero flow is blanked
                        ' the same way in column 3.
                        If row(1) = 0 Then
                            row(1) = ""

                        End If

                        row(2) = System.Math.Round(evaluateCircleDia(CavityDataToEdit.GetPortDepth(i16)), 4)

                        row(3) = IIf(CavityDataToEdit.GetPortFlow(i16) = 0, "", CavityDataToEdit.GetPortFlow(i16))

                        row(4) = IIf(CavityDataToEdit.GetPortType(i16) Is Nothing, "", Trim(CavityDataToEdit.GetPortType(i16)))

                        row(5) = CavityDataToEdit.GetPortNetName(i16)

                        row(6) = CavityDataToEdit.GetPortConnectingCavity(i16)

                        dataGridNetInfo.Rows.Add(row)

                    Next


                    Dim strAddOrificeDia As String
                    Dim strAddOrificeBottomPortFlow, strAddOrificeBottomPortType As String

                    ' The three output strings are filled by GetOrificeParentCavBottomPortInfo.
                    ' Each one is checked for Nothing or zero before it is placed in the extra
                    ' row.
                    GetOrificeParentCavBottomPortInfo(swApp, partDoc, CavityDataToEdit, strAddOrificeDia, strAddOrificeBottomPortFlow, strAddOrificeBottomPortType)

                    ' The extra row is numbered one past the last port, so a cavity with 3 ports
                    ' gets a row numbered 4.
                    row(0) = cavity.NumberOfPorts + 1

                    row(1) = ""

                    row(2) = ""

                    row(3) = IIf(evaluateCircleDia(strAddOrificeDia) = 0, "", strAddOrificeDia)

                    row(4) = IIf(strAddOrificeBottomPortFlow Is Nothing, "", Trim(strAddOrificeBottomPortFlow))

                    row(5) = IIf(strAddOrificeBottomPortType Is Nothing, "", Trim(strAddOrificeBottomPortType))

                    row(6) = ""

                    Dim nRow As Integer = dataGridNetInfo.Rows.Add(row)
                    ' The orifice row is made read-only, given a tooltip on all seven cells and
                    ' shaded light gray, so it reads as information only.
                    dataGridNetInfo.Rows.Item(nRow).ReadOnly = True
                    Dim strTooltip As String = resManager.GetString("YouCantEditOrificeTopPortInformation")

                    For i As Short = 0 To 6
                        dataGridNetInfo.Rows.Item(nRow).Cells(i).ToolTipText = strTooltip

                    Next

                    dataGridNetInfo.Rows.Item(nRow).DefaultCellStyle.BackColor = Color.LightGray

                ElseIf CavityDataToEdit.CavityType.ToLowerInvariant = "Port".ToLowerInvariant Or CavityDataToEdit.CavityType.ToLowerInvariant = "DH".ToLowerInvariant Then

                    ' For Port or DH cavities that missed the first branch, columns 1, 2 and 6 are
                    ' grayed and made read-only through the CellTemplate before the row is added.
                    ' A single row is then filled for port 1, with only its number, flow, type and
                    ' net name.
                    Me.dataGridNetInfo.Columns(1).CellTemplate.Style.BackColor = System.Drawing.SystemColors.Control
                    Me.dataGridNetInfo.Columns(1).CellTemplate.Style.SelectionBackColor = System.Drawing.SystemColors.Control

                    Me.dataGridNetInfo.Columns(2).CellTemplate.Style.BackColor = System.Drawing.SystemColors.Control
                    Me.dataGridNetInfo.Columns(2).CellTemplate.Style.SelectionBackColor = System.Drawing.SystemColors.Control

                    Me.dataGridNetInfo.Columns(6).CellTemplate.Style.BackColor = System.Drawing.SystemColors.Control
                    Me.dataGridNetInfo.Columns(6).CellTemplate.Style.SelectionBackColor = System.Drawing.SystemColors.Control


                    Me.dataGridNetInfo.Columns(1).ReadOnly = True
                    Me.dataGridNetInfo.Columns(2).ReadOnly = True
                    Me.dataGridNetInfo.Columns(6).ReadOnly = True

                    row(0) = 1
                    row(3) = IIf(CavityDataToEdit.GetPortFlow(1) = 0, "", CavityDataToEdit.GetPortFlow(1))

                    row(4) = IIf(CavityDataToEdit.GetPortType(1) Is Nothing, "", Trim(CavityDataToEdit.GetPortType(1)))

                    row(5) = CavityDataToEdit.GetPortNetName(1)

                    dataGridNetInfo.Rows.Add(row)

                ElseIf cavity.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then

                    ' A CV cavity with a blank Free1 gets the same per-port rows as the first
                    ' branch, but no extra orifice row.
                    For i16 = 1 To cavity.NumberOfPorts

                        row(0) = i16
                        row(1) = System.Math.Round(evaluateCircleDia(CavityDataToEdit.GetPortDiameter(i16)), 4)
                        If row(1) = 0 Then
                            row(1) = ""

                        End If
                        row(2) = System.Math.Round(evaluateCircleDia(CavityDataToEdit.GetPortDepth(i16)), 4)

                        row(3) = IIf(CavityDataToEdit.GetPortFlow(i16) = 0, "", CavityDataToEdit.GetPortFlow(i16))

                        row(4) = IIf(CavityDataToEdit.GetPortType(i16) Is Nothing, "", Trim(CavityDataToEdit.GetPortType(i16)))

                        row(5) = CavityDataToEdit.GetPortNetName(i16)

                        row(6) = CavityDataToEdit.GetPortConnectingCavity(i16)

                        dataGridNetInfo.Rows.Add(row)

                    Next

                Else
                    ' Every other cavity type has no port grid content, so the whole port detail
                    ' frame is disabled.
                    framCartidgeValvePortDetail.Enabled = False

                End If

                ' The drill tool button is disabled for DH and LP cavities regardless of what the
                ' step loop above decided.
                If CommonFunctions.UCaseN(strCavityType) = "DH" Or CommonFunctions.UCaseN(strCavityType) = "LP" Then
                    cmdDrillTool.Enabled = False

                End If

                'Thread
                'Primary
                strName = CavityDataToEdit.ThreadSize
                ' Thread values are copied as stored strings with no rounding or conversion, for
                ' both the primary and the secondary thread.
                txtThreadSize.Text = strName
                txtThreadSize.Tag = strName

                strName = CavityDataToEdit.ThreadPitch
                txtThreadPitch.Text = strName
                txtThreadPitch.Tag = strName

                strName = CavityDataToEdit.ThreadClass
                txtThreadClass.Text = strName
                txtThreadClass.Tag = strName

                strName = CavityDataToEdit.ThreadCircle
                txtThreadCircle.Text = strName
                txtThreadCircle.Tag = strName

                'Secondary Thread
                strName = CavityDataToEdit.ThreadSize1
                txtThreadSize1.Text = strName
                txtThreadSize1.Tag = strName

                strName = CavityDataToEdit.ThreadPitch1
                txtThreadPitch1.Text = strName
                txtThreadPitch1.Tag = strName

                strName = CavityDataToEdit.ThreadClass1
                txtThreadClass1.Text = strName
                txtThreadClass1.Tag = strName

                strName = CavityDataToEdit.ThreadCircle1
                txtThreadCircle1.Text = strName
                txtThreadCircle1.Tag = strName

                'Comment
                TxtComments.Text = CavityDataToEdit.Free7

                'Angle Alpha,Beta
                If (CommonFunctions.UCaseN(strCavityType) = "PORT" Or CommonFunctions.UCaseN(strCavityType) = "DH" Or CommonFunctions.UCaseN(strCavityType) = "CV") Then

                    'Angle Alpha
                    txtAngleAlpha.Enabled = True
                    ' Alpha and beta angles are only editable for PORT, DH and CV cavities. A
                    ' blank stored angle leaves its box empty, and a value is otherwise rounded to
                    ' 4 decimals.
                    txtAngleBeta.Enabled = True
                    strName = Trim(CavityDataToEdit.AngleAlpha)
                    If strName <> "" Then
                        txtAngleAlpha.Text = System.Math.Round(CDbl(strName), 4)
                        txtAngleAlpha.Tag = System.Math.Round(CDbl(strName), 4)

                    End If

                    'Angle beta
                    strName = Trim(CavityDataToEdit.AngleBeta)
                    If strName <> "" Then
                        txtAngleBeta.Text = System.Math.Round(CDbl(strName), 4)
                        txtAngleBeta.Tag = System.Math.Round(CDbl(strName), 4)

                    End If

                    If CommonFunctions.UCaseN(strCavityType) = "CV" Then

                        ' For a CV sun cavity, the LS depth shown is cavity.MaxLSDepth minus the
                        ' rounded OffsetDistance from CavityDataToEdit. For example, 10.5 minus
                        ' 0.25 gives 10.25. The plug detail group is hidden in this case.
                        If cavity.IsSunCavity = True Then

                            Me.sunCavityGroupBox.Enabled = True
                            Me.sunCavityGroupBox.Visible = True
                            Dim dOffset As Double
                            txtLSCircleNo.Text = cavity.LSCircleNumber

                            'Offset distance is taken from CavityDataToEdit (Bug Id: 6354)
                            dOffset = CavityDataToEdit.OffsetDistance
                            dOffset = System.Math.Round(dOffset, 4)
                            txtLSDepth.Text = System.Math.Round(cavity.MaxLSDepth - dOffset, 4)
                            txtLSDepth.Tag = txtLSDepth.Text
                            Me.PortPlugDetailGroupBox.Enabled = False
                            Me.PortPlugDetailGroupBox.Visible = False

                        Else
                            Me.sunCavityGroupBox.Enabled = False
                            Me.PortPlugDetailGroupBox.Enabled = False
                            Me.PortPlugDetailGroupBox.Visible = False
                        End If

                    ElseIf CommonFunctions.UCaseN(strCavityType) = "PORT" Then

                        ' A PORT cavity shows the plug detail group and hides the sun cavity
                        ' group. The plug head height comes from cavity, while insertion depth and
                        ' maximum pressure come from CavityDataToEdit.
                        Me.PortPlugDetailGroupBox.Enabled = True
                        Me.PortPlugDetailGroupBox.Visible = True
                        strName = cavity.PlugHeadHeight
                        txtPlugHeadHeight.Text = strName
                        txtPlugHeadHeight.Tag = strName

                        'Instertion Depth
                        strName = CavityDataToEdit.InsertionDepth
                        txtInsertionDepth.Text = strName
                        txtInsertionDepth.Tag = strName

                        'Max Pressure
                        strName = CavityDataToEdit.MaxPressure
                        txtMaxPressure.Text = strName
                        txtMaxPressure.Tag = strName

                        Me.sunCavityGroupBox.Enabled = False
                        Me.sunCavityGroupBox.Visible = False

                    Else
                        Me.sunCavityGroupBox.Enabled = False
                        Me.sunCavityGroupBox.Visible = False
                        Me.PortPlugDetailGroupBox.Enabled = False
                        ' DH cavities leave the plug detail group visible but disabled.
                        Me.PortPlugDetailGroupBox.Visible = True
                    End If
                Else
                    ' All types outside PORT, DH and CV reach this branch, where the angle boxes
                    ' are disabled and the plug group is shown disabled.
                    Call EnableDisableControl(txtAngleAlpha, False)
                    Call EnableDisableControl(txtAngleBeta, False)
                    Me.sunCavityGroupBox.Enabled = False
                    Me.sunCavityGroupBox.Visible = False
                    Me.PortPlugDetailGroupBox.Enabled = False
                    Me.PortPlugDetailGroupBox.Visible = True
                End If

            Else
                MsgBox(resManager.GetString("TheCavityDoesNotContainAppropriateData"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub

            End If

            ' The LS-dimension checkbox only appears for sun cavities and starts from the saved
            ' DimensionFromLS setting.
            If CavityDataToEdit.IsSunCavity Then
                ChkDimFrmLS.Visible = True
                ChkDimFrmLS.Checked = My.Settings.DimensionFromLS

            Else
                ChkDimFrmLS.Visible = False

            End If

            dataGridNetInfo.ClearSelection()

            cavityXSectionControl.WorkingAreaColor = 65536

            ' The preview's nets and LS label flag are assigned before
            ' DrawCavityPreviewWithUndercut is called.
            cavityXSectionControl.Nets = getNets()

            cavityXSectionControl.ShowLSLabel = True
            DrawCavityPreviewWithUndercut()
            cmdOK.Focus()
            ' ProcessForAddedOrifice runs after all controls are filled, because it shows step
            ' buttons based on the loaded CavityDataToEdit.
            ProcessForAddedOrifice()

        End If

    End Sub

    ''' <summary>
    ''' Shows the sink-step buttons described by the added-orifice XML, and for CV cavities a
    ''' stretch button at the first port's end step. Any error is reported in a message box rather
    ''' than raised to the caller.
    ''' </summary>
    Private Sub ProcessForAddedOrifice()

        Try
            Dim oDoc As New XmlDocument
            ' With no XmlResolver, LoadXml does not fetch external DTDs or entities referenced by
            ' the stored string.
            oDoc.XmlResolver = Nothing
            Dim ss As String = CavityDataToEdit.AddedOrificeData
            ' bValid ends False when the string is null, blank, unparsable, or has a root element
            ' other than OrificeData (compared without regard to case). In those cases no orifice
            ' buttons are shown and the added port count stays 0.
            Dim bValid As Boolean = True
            If ss Is Nothing Then
                bValid = False

            ElseIf ss.Trim = String.Empty Then
                bValid = False

            Else
                Try

                    oDoc.LoadXml(ss)
                    If oDoc.DocumentElement.Name.ToLowerInvariant <> "OrificeData".ToLowerInvariant Then

                        bValid = False

                    End If

                Catch ex As Exception

                    bValid = False

                End Try

            End If

            Dim nAddPorts As Integer = 0

            If (bValid = True) Then
                For Each elem As XmlNode In oDoc.DocumentElement.ChildNodes

                    If elem.Attributes.GetNamedItem("StartStepIndex") IsNot Nothing Then

                        ' StartStepIndex is 1-based, so a child with StartStepIndex 3 reveals
                        ' btnSinkStep(2) and tags it "OR".
                        Dim nStartStepIndex As Integer = elem.Attributes.GetNamedItem("StartStepIndex").Value
                        btnSinkStep(nStartStepIndex - 1).Visible = True
                        btnSinkStep(nStartStepIndex - 1).Tag = "OR"

                    End If

                    If elem.Attributes.GetNamedItem("PortsCount") IsNot Nothing Then
                        ' PortsCount is summed over all child elements to give the ports the
                        ' orifices add to this cavity.
                        nAddPorts += CInt(elem.Attributes.GetNamedItem("PortsCount").Value)

                    End If

                Next

            End If


            If CavityDataToEdit.CavityType.Trim.ToLowerInvariant = "CV".ToLowerInvariant Then

                ' Ports added by orifices are subtracted first. For example, 5 ports with 2 added
                ' leaves 3, which qualifies, while 4 with none added does not.
                If (CavityDataToEdit.NumberOfPorts - nAddPorts = 2 Or CavityDataToEdit.NumberOfPorts - nAddPorts = 3) Then

                    Dim cPortList As Collection = New Collection
                    Dim oStretchParams As New StretchStepFunctions
                    oStretchParams.CavityDataToStretch = CavityDataToEdit
                    oStretchParams.GetCavityPorts(cavity, cPortList)
                    ' A VB Collection is 1-based, so cPortList(1) is the first port that
                    ' GetCavityPorts placed in the list.
                    Dim objPort As StretchStepFunctions.CavityPort = cPortList(1)
                    ' An end step of 0 or 12 gets no button. Otherwise EndStepIndex is used
                    ' directly as the button index, unlike the 1-based StartStepIndex above.
                    If objPort.EndStepIndex <> 0 And objPort.EndStepIndex <> 12 Then
                        btnSinkStep(objPort.EndStepIndex).Visible = True
                        btnSinkStep(objPort.EndStepIndex).Tag = "TopPort"
                        ToolTip1.SetToolTip(btnSinkStep(objPort.EndStepIndex), resManager.GetString("StretchCavityStep"))

                    End If

                    oStretchParams = Nothing

                    cPortList = Nothing

                End If

            End If

        Catch ex As Exception
            ' XML parse errors are already caught inside the inner Try, so this handler reports
            ' other failures, such as the port lookup or an out-of-range button index.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools ")

        End Try

    End Sub


End Class
