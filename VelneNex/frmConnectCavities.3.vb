' Form handlers for connecting cavities in a SolidWorks part: they take a cavity from the current
' selection, read its data through CavityData, build a coordinate system on the cavity's face and
' show its center as X/Y text. Selecting a cavity runs chkSlectCavity_CheckStateChanged, then
' ProcessSelectedCavity, then InitalizeData. That fills the shared fields (oCavityAxis,
' oFaceForCavity, dFinalDepth, oCoordSystem, oNewCavityCenterPt) that the quick-flip handler reads
' later, so a cavity must be initialized before flipping. A second selection check rejects a
' wall-thickness cavity on the same face location, and cancel hides the previews and ends undo
' recording.
Imports VESTReadCavityData980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Partial Friend Class frmConnectCavities
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Acts as a momentary button: a Checked state does the work and then resets the box to
	''' Unchecked.
	''' </summary>
	Private Sub chkQdFlip_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkQdFlip.CheckStateChanged
		Dim oLoc1 As MathPoint
		Dim oLoc2 As MathPoint
		Dim dVal1 As Double
		Dim dVal2 As Double
		Dim oFaceNormalPoint As MathPoint
		Dim oCav1NewAxis As MathVector
		' At least one port combo must hold text; otherwise the box is forced back off and nothing
		' moves.
		If ComboConnectingCavity1Port.Text <> "" Or ComboConnectingCavity2Port.Text <> "" Then
			If cmdOK.Enabled = True Then cmdOK.Focus()
			If chkQdFlip.CheckState = System.Windows.Forms.CheckState.Checked Then
				If Not ConnectingCavity1 Is Nothing Then
					' The cross product of the two axes is perpendicular to both cavities, so it
					' is the direction used to step sideways across cavity 1.
					oCav1NewAxis = oCavityAxis.Cross(oCav1Axis)
					' Each cavity is passed as a segment from its center to the point one drill
					' depth along its axis; oLoc2 from this call is projected onto the face next.
					Call GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0)), oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1)), oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2))), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + (dCavity1Depth * oCav1Axis.ArrayData(0)), oCav1CPt.ArrayData(1) + (dCavity1Depth * oCav1Axis.ArrayData(1)), oCav1CPt.ArrayData(2) + (dCavity1Depth * oCav1Axis.ArrayData(2))), oLoc1, oLoc2, dVal1, dVal2)
					oFaceNormalPoint = GetNearestPointOnFace(swMathUtil, oFaceForCavity, (oLoc2.ArrayData(0)), oLoc2.ArrayData(1), oLoc2.ArrayData(2))
					' FlipDirect alternates the side on each press. The offset is cavity 1's port
					' radius less 0.0001, so a port diameter of 0.01 moves the point 0.0049 along
					' the perpendicular.
					If Not FlipDirect Then
						oFaceNormalPoint = CreatePoint(swMathUtil, oFaceNormalPoint.ArrayData(0) + (oCav1NewAxis.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001)), oFaceNormalPoint.ArrayData(1) + (oCav1NewAxis.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001)), oFaceNormalPoint.ArrayData(2) + (oCav1NewAxis.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001)))
						FlipDirect = True
					Else
						oFaceNormalPoint = CreatePoint(swMathUtil, oFaceNormalPoint.ArrayData(0) - (oCav1NewAxis.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001)), oFaceNormalPoint.ArrayData(1) - (oCav1NewAxis.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001)), oFaceNormalPoint.ArrayData(2) - (oCav1NewAxis.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001)))
						FlipDirect = False
					End If
					' Converts the model-space point into the face coordinate system so X and Y
					' match the text boxes.
					oFaceNormalPoint = oFaceNormalPoint.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
					IsUserModified = False
					' Values are shown in display units (divided by UnitConverter) and rounded to
					' nDecimalLocation digits.
					txtXVal.Text = System.Math.Round(oFaceNormalPoint.ArrayData(0) / UnitConverter,  nDecimalLocation)
					txtYVal.Text = System.Math.Round(oFaceNormalPoint.ArrayData(1) / UnitConverter,  nDecimalLocation)
					IsUserModified = True
					oFaceNormalPoint = Nothing
					oLoc1 = Nothing
					oLoc2 = Nothing
					oCav1NewAxis = Nothing
				End If
				' Runs whether or not cavity 1 is set.
				ChangeCavityLocation(False, False, True)
				chkQdFlip.CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
		Else
			chkQdFlip.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub
	
	''' <summary>
	''' The last selected object is used, since its index equals the selection count. A face is
	''' resolved to its owning feature, and a body feature is taken as is. Any other type leaves
	''' ConnectingCavity unchanged, and ProcessSelectedCavity still runs.
	''' </summary>
	Private Sub chkSlectCavity_CheckStateChanged()
		Dim swFace As Face2
		
		If chkSlectCavity.CheckState = System.Windows.Forms.CheckState.Checked Then
			If swSelMgr.GetSelectedObjectCount > 0 Then
                ' After cancel has begun, selection is ignored.
                If isCancel Then Exit Sub
				If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
					swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
					ConnectingCavity = swFace.GetFeature
				ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then 
					ConnectingCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
				End If
				ProcessSelectedCavity()
			End If
			swFace = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Reads the chosen cavity into the form. If cavity 1 has not yet been picked, it checks that
	''' box so the next selection goes to cavity 1.
	''' </summary>
	Friend Sub ProcessSelectedCavity()
		Dim ConnectVal() As Integer
		Dim StrVal As Object
		Dim swFace As Face2
		
		ReDim ConnectVal(1)
		If ConnectingCavity Is Nothing Then Exit Sub
		If ConnectingCavity.GetTypeName = "RevCut" Or ConnectingCavity.GetTypeName = "BaseBody" Or (ConnectingCavity.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant) Then
			StrVal = ConnectingCavity.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, partDoc.GetConfigurationNames)
			Select Case StrVal(UBound(StrVal))
				Case "True"
					'Do nothing
				Case Else
					'Do nothing
			End Select
			swFace = Nothing
		End If
		chkSlectCavity.CheckState = System.Windows.Forms.CheckState.Unchecked
        Call InitalizeData()
		If Not swApp Is Nothing Then
			If ConnectingCavity1 Is Nothing Then chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		swFace = Nothing
	End Sub
	
	''' <summary>
	''' Builds CavityData for ConnectingCavity and closes the form for unsupported kinds. Otherwise
	''' it stores axis, center, face, depth, net name, drill and step diameters, and sets up the
	''' face coordinate system.
	''' </summary>
	Public Sub InitalizeData()
		Dim StrTemp As String
		
		oCavDataConnCavity = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity, partDoc, LengthUnit)
		If oCavDataConnCavity.PrepareCavityForRead() Then
			Try
				' A built-in cavity carries the GUID of its real cavity data in Free1, and that
				' data replaces the read result. An empty Free1 means unsupported. Any exception
				' here is swallowed and the first read is kept.
				If oCavDataConnCavity.IsBulitInUC Then
					If oCavDataConnCavity.Free1 = String.Empty Then
						MsgBox(resManager.GetString( "ThisCommandDoesntSupportBoltHolesLocatingPinsSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
						Me.Close()
						Exit Sub
					Else
						Dim oLayoutVar As VESTReadCavityData980.Extensions.classes.LayoutVariables
						oLayoutVar = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
						oCavDataConnCavity = oLayoutVar.GetCavityDataWithGUID(swApp, partDoc, oCavDataConnCavity.Free1)
						oLayoutVar = Nothing
					End If
				End If
			Catch ex As Exception
				
			End Try

			' Only CV, PORT and DH cavity types continue.
			StrTemp = UCaseN(Trim(oCavDataConnCavity.CavityType))
			If StrTemp <> "CV" And StrTemp <> "PORT" And StrTemp <> "DH" Then
				MsgBox(resManager.GetString( "ThisCommandDoesntSupportBoltHolesLocatingPinsSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
				Me.Close()
				Exit Sub
			End If
			' Angled cavities (AngleBeta above zero) are rejected.
			If oCavDataConnCavity.AngleBeta > 0 Then
				oCavDataConnCavity = Nothing
				MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingAngleHoles"), MsgBoxStyle.Information, "MDTools")
				Me.Close()
				Exit Sub
			End If
			' These calls fill the shared fields by reference; their return values are ignored.
			If oCavDataConnCavity.CavityAxis(oCavityAxis) Then
			End If
			If oCavDataConnCavity.CavityCenterModelCord(oCenterpoint) Then
			End If
			If oCavDataConnCavity.GetCavityFace(oFaceForCavity) Then
			End If
			dFinalDepth = oCavDataConnCavity.GetDrillDepth
			
			Dim iNumberOfPorts As Integer
			Dim iCounter As Integer
			iNumberOfPorts = oCavDataConnCavity.NumberOfPorts
			' Ports are numbered from 1. The net name comes from the first port whose diameter
			' evaluates to 0, and stays unchanged if none does.
			For iCounter = 1 To iNumberOfPorts
				If evaluateCircleDia(oCavDataConnCavity.GetPortDiameter(iCounter)) = 0 Then
					sNetNameCavity = oCavDataConnCavity.GetPortNetName(iCounter)
					Exit For
				End If
			Next
			
			Dim strFaceLoc As String
			strFaceLoc = oCavDataConnCavity.FaceLocation
			Dim ParentCavityID As String
			If oCavDataConnCavity.IsFootPrint Then
				ParentCavityID = oCavDataConnCavity.FootPrintID
				If oCavDataConnCavity.CavityID = ParentCavityID Then
					ConnectingParentCavity = ConnectingCavity
				Else
					If oCavDataConnCavity.GetFootPrintParentCavity(ConnectingParentCavity) Then
                    End If
				End If
			Else
				ParentCavityID = oCavDataConnCavity.CavityID
			End If
			
			' The drill diameter is filled only when circles 1 and 12 are blank. Tag keeps the
			' value as loaded.
			If Trim(oCavDataConnCavity.Circle1Dia) = "" And Trim(oCavDataConnCavity.Circle12Dia) = "" Then
				txtDrillDiameter.Text = oCavDataConnCavity.Circle0Dia
				txtDrillDiameter.Tag = txtDrillDiameter.Text 'original value
			End If
			
			LastStepDia = 0
			Dim iCtr As Integer
			' Scans from circle 11 down to find the deepest non-zero step; with circles 1 to 3
			' set, circle 3's diameter is taken.
			For iCtr = 11 To 1 Step - 1
				If evaluateCircleDia(oCavDataConnCavity.GetCircleDia(iCtr)) > 0 Then
					LastStepDia = evaluateCircleDia(oCavDataConnCavity.GetCircleDia(iCtr))
					Exit For
				End If
			Next iCtr
			' With no step found but a positive circle 12, Circle0Dia is used instead.
			If LastStepDia = 0 And evaluateCircleDia(oCavDataConnCavity.Circle12Dia) > 0 Then LastStepDia = evaluateCircleDia(oCavDataConnCavity.Circle0Dia)
			' Without a face-location name, the system is built from the face itself. Otherwise it
			' uses the named location with the face point nearest the origin.
			If strFaceLoc = "" Then
				Call oCoordSystem.GetCoordinateSystemFromFace(oFaceForCavity, Nothing, True)
			Else
				Call oCoordSystem.GetCoordinateSystemFromFaceName(strFaceLoc, GetNearestPointOnFace(swMathUtil, oFaceForCavity, 0, 0, 0))
			End If
			oCoordSystem.DoNotShow(1017)
			oCoordSystem.showTriad()
			' The center goes to face coordinates for display and back to model coordinates on the
			' next step, so oNewCavityCenterPt stays in model space as the flip handler expects.
			oNewCavityCenterPt = oCenterpoint.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
			
			IsUserModified = False
			txtXVal.Text = System.Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter,  nDecimalLocation)
			txtYVal.Text = System.Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter,  nDecimalLocation)
			IsUserModified = True
			
			oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)
			sOriginalNetName = sNetNameCavity
		End If
	End Sub
	
	''' <summary>
	''' Uses the same last-selection rule as cavity selection and rejects a wall-thickness cavity
	''' that shares the connecting cavity's face location.
	''' </summary>
	Private Sub chkWallThciknessCavity1_CheckStateChanged()
		Dim swFace As Face2
		Dim ConnectVal() As Integer
		
		If chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Checked Then
			ReDim ConnectVal(1)
			If swSelMgr.GetSelectedObjectCount > 0 Then
                If isCancel Then Exit Sub
				If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
					swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
					WallThickCavity = swFace.GetFeature
				ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then 
					WallThickCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
				End If
				If Not WallThickCavity Is Nothing Then
					If WallThickCavity.GetTypeName = "RevCut" Or WallThickCavity.GetTypeName = "BaseBody" Or (WallThickCavity.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant) Then
						swFace = Nothing
                        ' On a clash the selection is cleared and the box stays checked so another
                        ' cavity can be picked. Otherwise the box is cleared.
                        If CheckWallThkForParallelCavities() Then
                            WallThickCavity = Nothing
                            chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Checked
                            Exit Sub
                        Else
                            chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        End If
					End If
				End If
                ' Both placement options are reset whenever a selection existed, even if it was
                ' rejected.
                optWithSide.Checked = False
                optWithTip.Checked = False
            End If
            swFace = Nothing
        End If
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' isCancel is set first so selection handlers that fire during closing exit early.
		isCancel = True
		If Not oBottomPrtCav1 Is Nothing Then
			oBottomPrtCav1.Hide(partDoc)
			oBottomPrtCav1 = Nothing
		End If
		If Not oBottomPrtCav2 Is Nothing Then
			oBottomPrtCav2.Hide(partDoc)
			oBottomPrtCav2 = Nothing
		End If
		' Closes the undo record under the localized command name before the form goes away.
		partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ConnecttoCavity"))
		Me.Close()
	End Sub
	
    ''' <summary>
    ''' Returns True, clears WallThickCavity and warns the user only when both cavities read
    ''' successfully and their FaceLocation strings are equal. Every other path returns False. The
    ''' axes are read but not compared.
    ''' </summary>
    Private Function CheckWallThkForParallelCavities() As Boolean
        Dim oCol_Cav1 As VESTReadCavityData980.Extensions.classes.CavityData
        Dim oCol_Cav2 As VESTReadCavityData980.Extensions.classes.CavityData
        Dim CavityAxis1 As MathVector, CavityAxis2 As MathVector

        If Not ConnectingCavity Is Nothing And Not WallThickCavity Is Nothing Then
            oCol_Cav1 = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, ConnectingCavity, partDoc, LengthUnit)
            oCol_Cav2 = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, WallThickCavity, partDoc, LengthUnit)

            If oCol_Cav1.PrepareCavityForRead() Then
                oCol_Cav1.CavityAxis(CavityAxis1)
                If oCol_Cav2.PrepareCavityForRead() Then
                    oCol_Cav1.CavityAxis(CavityAxis2)

                    If (oCol_Cav2.FaceLocation = oCol_Cav1.FaceLocation) Then
                        oCol_Cav1 = Nothing
                        oCol_Cav2 = Nothing
                        WallThickCavity = Nothing
                        CavityAxis1 = Nothing
                        CavityAxis2 = Nothing
                        CheckWallThkForParallelCavities = True
                        MsgBox(resManager.GetString("CannotMaintainMinimumWallThicknessForParallelCavitiesSelectAnotherCavity"), vbOKOnly, "MDTools")
                    Else
                        oCol_Cav1 = Nothing
                        oCol_Cav2 = Nothing
                        CavityAxis1 = Nothing
                        CavityAxis2 = Nothing
                        CheckWallThkForParallelCavities = False
                    End If
                End If
            End If
        End If
    End Function
	
End Class
