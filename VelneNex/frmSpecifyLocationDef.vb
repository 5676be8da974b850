' Partial dialog class for a SolidWorks part that sets up the document context and turns user
' selections into one or two connecting cavities and their port lists. GetInstance creates at most
' one form through the constructor. The constructor binds the application, part, selection manager
' and parent-form references, and reads precision and energy-efficiency options into shared
' fields. The Load handler then sets the checkbox states, unit factors and depth resets from those
' fields. The XDrill entry points and the two connecting-cavity handlers fill ConnectingCavity1/2
' and call PopulatePortNumberList, with IsCavity1 marking which slot is being filled.
#Region "Imports statements"

Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes.CavityData
Imports VESTReadCavityData980.Extensions.classes.Utility
Imports VESTReadCavityData980.Extensions.classes.LayoutVariables

Imports VESTReadCavityData980.PrecisionType
Imports VESTReadCavityData980.CavityType
Imports VESTReadCavityData980.ProjFaceType
Imports VESTReadCavityData980.OLOType
Imports VESTCavityStructure980.CCavityStructs
Imports VESTCavityStructure980.CCavityStructure
Imports VESTCavityStructure980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityGraphics980
Imports VESTCavityGraphics980.CreateGraphics
Imports VESTCavityGraphics980.CoordinateSystem
#End Region
'imports statements end here....

Partial Public Class frmSpecifyLocation
	Inherits System.Windows.Forms.Form

#Region "Member Variables of the Class - Common to both the Dialog boxes"
	Private unhookRequired As Boolean = True
	Private isKeyPressed As Boolean = False
	Private isKeyDown As Boolean = True
	''' <summary>
	''' Becomes True only when the constructor has received a non-null application and document and
	''' the document is a part.
	''' </summary>
	Private isInitialised As Boolean = False
	Private oCavityStructColl As New CCavityStructs
	'Instance variable to store Length unit of the document
	Friend StopSelection As Boolean = False
	'Multi Drill Enhancement - To restrict the ability to change the connecting cavities while creating cavities on a Stock Cavity(Adv Hole)
	Private AllowChangeInConnCavity As Boolean = True

	''' <summary>
	''' Set from IsVirtualMode in the constructor; when True, the connecting-cavity handlers accept
	''' only "BaseBody" features.
	''' </summary>
	Private IsVirtualCavity As Boolean = False
	Private IsUserModified As Boolean = False
	Private PrevFaceSelectionActive As Boolean = False
	Private CalculateDepthWRT1 As Boolean = True
#End Region

#Region "Code used for setting a reference point for manipulator motion Tracking - this is used for Empty cavity Def."
	''' <summary>
	''' Callers must expect Nothing: a second call returns Nothing while myInstance is set, instead
	''' of returning the existing form.
	''' </summary>
	Public Shared Function GetInstance(Value As SldWorks, oDocument As ModelDoc2, nLengthUnit As swLengthUnit_e, ByRef oCavStrct As CCavityStructure, ByRef oFPCollection As CCavityStructs, Optional oCpyFormObj As frmCopyCavity = Nothing, Optional oCtFormObj As frmCutPaste = Nothing, Optional oInsertFormObj As Object = Nothing) As frmSpecifyLocation
		If myInstance Is Nothing Then
			resManager = New VestLocalization.ResManager
			myInstance = New frmSpecifyLocation(Value, oDocument, nLengthUnit, oCavStrct, oFPCollection, oCpyFormObj, oCtFormObj, oInsertFormObj)
			Return myInstance
		Else
			Return Nothing
		End If

	End Function


	Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, nLengthUnit As swLengthUnit_e, ByRef oCavStrct As CCavityStructure, ByRef oFPCollection As CCavityStructs, Optional oCpyFormObj As frmCopyCavity = Nothing, Optional oCtFormObj As frmCutPaste = Nothing, Optional oInsertFormObj As Object = Nothing)
		MyBase.New()
		' IsUserModified is False only while InitializeComponent runs, so code that reads it can
		' tell designer-set values from later changes.
		IsUserModified = False
		InitializeComponent()
		IsUserModified = True
		If Not resManager Is Nothing Then

			resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

			resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
		Else

			resManager = New VestLocalization.ResManager
			resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
			resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
		End If
		' All document-dependent setup below is skipped unless both references are given and the
		' document is a part; otherwise those shared fields keep their earlier values and
		' isInitialised stays False.
		If Value IsNot Nothing And oDocument IsNot Nothing Then
			If oDocument.GetType = swDocumentTypes_e.swDocPART Then
				swApp = Value
				partDoc = oDocument
				'Instance variable to store the Math Utility of the document
				swMathUtil = swApp.GetMathUtility
				swSelMgr = partDoc.SelectionManager
				' oPartDoc is taken from the application's active document, while partDoc is the
				' document passed in.
				oPartDoc = CType(swApp.ActiveDoc, PartDoc)

				'Store the pointers to parent form
				oCavityStruct = oCavStrct
				' The parent's collection is assigned here, replacing the empty CCavityStructs the
				' field was initialised with.
				oCavityStructColl = oFPCollection
				oCopyCavityFormObj = oCpyFormObj
				oCutCavityFormObj = oCtFormObj
				oInsertCavityFormObj = oInsertFormObj

				IsVirtualCavity = IsVirtualMode(swApp, oPartDoc, False)

				oUtil = New Utility
				oLayoutVariables = New LayoutVariables(swApp, partDoc)
				oCoordinateSystem = New CoordinateSystem(swApp, partDoc)
				'Store the LengthUnit of Document
				LengthUnit = nLengthUnit
				oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)

				'Get current precision level of Oview
				nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.ptLocation)
				nDecimalDepth = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.ptDepth)
				nDecimalAngle = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.ptAngle)

				isInitialised = True

				'Get EE options from Model (Enabled/Disabled)
				objEEOpt = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, partDoc)

				'Reset these public objects, to avoid previously selected objects getting picked up again
				oFaceToInsert = Nothing
				oPointToInsert = Nothing

			End If
		End If
	End Sub


	Public WriteOnly Property MDToolsBrowser() As Object
		Set(ByVal Value As Object)
			objMDToolsBrowser = Value
		End Set
	End Property
#End Region

#Region "Form Events"
	Private Sub frmSpecifyLocation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		'Disable the -Cross threading exception
		System.Windows.Forms.Form.CheckForIllegalCrossThreadCalls = False

		'Set location and size of the form to what the user has left it at the last time.
		Try
			SetDialogPosition(Me, swApp, False, False)
		Catch ex As Exception

		End Try

		' In Lite mode both energy-efficiency boxes are cleared and GroupBox1 is disabled, so the
		' part's EE options are not applied.
		If IsMDToolsLite Then
			Try
				chkEEDiaOpt.Checked = False
			Catch ex As Exception

			End Try
			Try
				chkEEDepthOpt.Checked = False
			Catch ex As Exception

			End Try
			GroupBox1.Enabled = False
		Else
			'Added the following code for Bug #3993
			If Not oCavityStruct Is Nothing Then
				' Only port 1 is checked; both sides pass through UCaseN so they are compared in
				' the same form. A Drain or Pilot port turns off diameter optimisation and locks
				' its checkbox before the part options are applied below.
				Select Case UCaseN(oCavityStruct.GetPortType(1))
					Case UCaseN("Drain"), UCaseN("Pilot")
						objEEOpt.EEDiaOptimized = False
						chkEEDiaOpt.Enabled = False

				End Select
			End If

			'Get EE options from Part (Enable/Disable)
			Try
				' The boxes are only ever set True from the options here; if reading objEEOpt
				' throws, the box is cleared instead.
				If objEEOpt.EEDiaOptimized Then chkEEDiaOpt.Checked = True
			Catch ex As Exception
				chkEEDiaOpt.Checked = False
			End Try
			Try
				If objEEOpt.EEDepthOptimized Then chkEEDepthOpt.Checked = True
			Catch ex As Exception
				chkEEDepthOpt.Checked = False
			End Try
		End If

		If Not oCavityStruct Is Nothing Then
			Dim lIndex As Integer
			lIndex = oCavityStruct.NumberofPorts()
			Dim i As Integer
			' Ports are numbered from 1. The loop stops at the first port whose evaluated circle
			' diameter is 0 and keeps its net name; if no port has diameter 0, sOriginalNetName is
			' left unchanged.
			For i = 1 To lIndex

				Dim strLocDiameter As Double = MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(i))
				If strLocDiameter = 0 Then
					sOriginalNetName = oCavityStruct.GetPortNetName(i)
					Exit For
				End If
			Next i
		End If

		' These flags are reset on every load, so a reused form starts as if cancelled until OK
		' sets otherwise.
		isCancel = True
		IsOK = False

		bFlag = False
		IsFirstTime = True

		' UnitConverter is metres per display unit: 0.001 for millimetres, 0.0254 for inches.
		If LengthUnit = swLengthUnit_e.swMM Then
			Me.txtWallThickness.Text = oLayoutVariables.GetDefaultWallThickness("MM")
			UnitConverter = 0.001
			Increment = 1
		Else
			UnitConverter = 0.0254
			' The inch step follows location precision: 0 decimals gives 1, 1 decimal gives 0.1,
			' and 2 or more (for example 3) gives 0.05.
			If nDecimalLocation = 0 Then
				Increment = 1
			ElseIf nDecimalLocation = 1 Then
				Increment = 0.1
			Else
				Increment = 0.05
			End If
			Me.txtWallThickness.Text = oLayoutVariables.GetDefaultWallThickness("INCH")
		End If

		Cavity1Depth = 0
		Cavity2Depth = 0
		NewCavityDepth = 0
		Cav1NetName = ""
		Cav2NetName = ""

		' Runs after UnitConverter and Increment have been set.
		InitilizeScrolBars()
		' The handlers below read the most recently selected object, so any existing selection is
		' cleared to stop it being taken as a connecting cavity.
		partDoc.ClearSelection2(True)
	End Sub

	Public Sub showForm(Optional oParentForm As Windows.Forms.Form = Nothing)
		' The form is shown modeless, owned by the SolidWorks main window through its handle.
		Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
	End Sub

	''' <summary>
	''' Checking chkSlectface raises its CheckStateChanged event; this variant leaves connecting
	''' cavities changeable.
	''' </summary>
	Sub SelectFace(ByRef CommandName As String)
		AllowChangeInConnCavity = True
		strCommandName = CommandName
		chkSlectface.CheckState = CheckState.Checked
	End Sub

	''' <summary>
	''' Same as SelectFace, but connecting cavities are locked afterwards, and the command name
	''' defaults to "Insert Cavity".
	''' </summary>
	Sub SelectFaceForXDrill(Optional ByVal CommandName As String = "Insert Cavity")
		strCommandName = CommandName
		chkSlectface.CheckState = CheckState.Checked
		AllowChangeInConnCavity = False
	End Sub

	Public Sub UpdateFormForXDrill(ByVal ConnCavity1 As VESTReadCavityData980.Extensions.classes.CavityData, ByVal ConnCavity2 As VESTReadCavityData980.Extensions.classes.CavityData, ByVal Port1Index As Integer, ByVal Port2Index As Integer, ByVal PrefDia As Double, ByVal EEMode As Boolean)
		AllowChangeInConnCavity = False
		' Each block swallows its own exceptions, so a failure with cavity 1 does not stop cavity
		' 2 or the control locking from running.
		Try
			If Not ConnCavity1 Is Nothing Then
				ConnectingCavity1 = ConnCavity1.swFeature
				IsCavity1 = True
				' IsCavity1 is set before PopulatePortNumberList, matching the port combo that is
				' filled next; passing Nothing means no face is supplied.
				PopulatePortNumberList(Nothing, False)
				Me.ComboConnectingCavity1Port.Text = Port1Index
			Else
				' Without a first cavity, changes stay allowed, only the EE mode and preferred
				' diameter are applied, and the method returns before the connection controls are
				' locked.
				AllowChangeInConnCavity = True
				Me.chkEEDiaOpt.Checked = EEMode
				Me.chkEEDiaOpt.Enabled = False
				Me.txtDrillDiameter.Text = PrefDia
				Exit Sub
			End If
		Catch ex As Exception

		End Try
		Try
			If Not ConnCavity2 Is Nothing Then
				ConnectingCavity2 = ConnCavity2.swFeature
				IsCavity1 = False
				PopulatePortNumberList(Nothing, False)
				Me.ComboConnectingCavity2Port.Text = Port2Index
			End If
		Catch ex As Exception

		End Try
		' With a first cavity, both connection checkboxes and port combos are disabled, so the
		' preset connections cannot be edited.
		chkConnectingCavity1.Enabled = False
		chkConnectingCavity2.Enabled = False
		ComboConnectingCavity1Port.Enabled = False
		ComboConnectingCavity2Port.Enabled = False
		Me.chkEEDiaOpt.Checked = EEMode
		Me.chkEEDiaOpt.Enabled = False
		Me.txtDrillDiameter.Text = PrefDia
	End Sub

	''' <summary>
	''' Checking the box turns the last selected object into ConnectingCavity1. The box stays
	''' checked if there is no selection manager or StopSelection is set.
	''' </summary>
	Private Sub chkConnectingCavity1_CheckStateChanged()
		If chkConnectingCavity1.CheckState = CheckState.Checked Then
			Dim swFace As Face2
			If swSelMgr Is Nothing Then Exit Sub

			IsCavity1 = True
			If StopSelection Then Exit Sub
			' The last selection is read (index equals the count). A face yields its owning
			' feature; a body feature is used directly and swFace stays Nothing. For other types
			' ConnectingCavity1 keeps its previous value.
			If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
				swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
				ConnectingCavity1 = swFace.GetFeature
			ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
				ConnectingCavity1 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
			Else
				If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 79 Then
					Exit Sub
				End If
			End If

			If Not ConnectingCavity1 Is Nothing Then
				' In virtual mode only "BaseBody" is accepted. Otherwise the feature must be
				' RevCut, Cut or AdvHoleWzd, and the last name is compared without regard to case.
				' A rejected feature clears ConnectingCavity1.
				If IsVirtualCavity Then
					If ConnectingCavity1.GetTypeName = "BaseBody" Then
						PopulatePortNumberList(swFace, True)
						chkConnectingCavity1.CheckState = CheckState.Unchecked
						swFace = Nothing
					Else
						ConnectingCavity1 = Nothing
					End If
				Else
					If ConnectingCavity1.GetTypeName = "RevCut" Or ConnectingCavity1.GetTypeName = "Cut" Or ConnectingCavity1.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
						chkConnectingCavity1.CheckState = CheckState.Unchecked
						PopulatePortNumberList(swFace, True)
						swFace = Nothing
					Else
						ConnectingCavity1 = Nothing
					End If
				End If
			End If

			' The selection is cleared and the box unchecked whether or not a cavity was accepted,
			' so the next pick starts fresh.
			partDoc.ClearSelection2(True)
			chkConnectingCavity1.CheckState = CheckState.Unchecked
			swFace = Nothing
		End If
	End Sub

	''' <summary>
	''' Mirrors the cavity 1 handler for ConnectingCavity2, but IsCavity1 is set to False before the
	''' selection-manager check.
	''' </summary>
	Private Sub chkConnectingCavity2_CheckStateChanged()
		If chkConnectingCavity2.CheckState = CheckState.Checked Then
			Dim swFace As Face2
			IsCavity1 = False
			If swSelMgr Is Nothing Then Exit Sub

			If StopSelection Then Exit Sub
			If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
				swFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
				ConnectingCavity2 = swFace.GetFeature
			ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
				ConnectingCavity2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
			Else
				If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 79 Then
					Exit Sub
				End If
			End If

			If Not ConnectingCavity2 Is Nothing Then
				If IsVirtualCavity Then
					If ConnectingCavity2.GetTypeName = "BaseBody" Then
						chkConnectingCavity2.CheckState = CheckState.Unchecked
						PopulatePortNumberList(swFace, True)
						swFace = Nothing
					Else
						ConnectingCavity2 = Nothing
					End If
				Else
					If ConnectingCavity2.GetTypeName = "RevCut" Or ConnectingCavity2.GetTypeName = "Cut" Or ConnectingCavity2.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
						PopulatePortNumberList(swFace, True)
						chkConnectingCavity2.CheckState = CheckState.Unchecked
						swFace = Nothing
					Else
						ConnectingCavity2 = Nothing
					End If
				End If
			End If
			' Unlike the cavity 1 handler, the document selection is not cleared here; only the
			' box is unchecked.
			chkConnectingCavity2.CheckState = CheckState.Unchecked
			swFace = Nothing
		End If
	End Sub

#End Region
End Class
