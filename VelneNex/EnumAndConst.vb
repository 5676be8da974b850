Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTManifold980
Imports VESTCavityStructure980
Imports VESTReadCavityData980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTReadCavityData980.CableCavityFunctions
Imports System.io
Imports System.Collections.ObjectModel
Imports VestLocalization
Imports VESTLockCheck980


''' <summary>
''' Being a Module, every Public member is shared and reachable unqualified from the rest of the
''' project, so the public fields below behave as process-wide state that any form or routine can
''' read or overwrite.
''' </summary>
Public Module EnumAndConst
    Public Const LB_FINDSTRING As Short = &H18F
    ''' <summary>
    ''' These flags and the face fields below are single global values rather than per-form state;
    ''' whoever sets one for an operation has to reset it, or the next operation starts with the
    ''' leftover value.
    ''' </summary>
    Public bMoveformUnloaded As Boolean
    Public IsAxisFlipped As Boolean

    Public isCancel As Boolean
    Public strFaceName As String
    Public nOriginIndex As Short
    ''' <summary>
    ''' Declared without As, so the constant takes the Double type of its literal. Worked example:
    ''' 90 * PIEBY180 gives about 1.5708 radians.
    ''' </summary>
    Public Const PIEBY180 = 0.0174532925199433 ' Pi / 180: converts an input angle from degrees to radians
    ''' <summary>
    ''' RotateFootprintByAngle and GetCavityDiaAtDepth use this constant, while FPAngle and
    ''' GetTransformationForFootprintRotation use Math.PI; the two agree to about 14 decimal places,
    ''' so mixed use gives the same angles for practical purposes.
    ''' </summary>
    Public Const Pi As Double = 3.14159265358979  ' value of pi
    ''' <summary>
    ''' With a cut-off of exactly 0, a comparison against this constant only treats an exact zero as
    ''' zero; AccuracyFactorv1 is the nonzero alternative.
    ''' </summary>
    Public Const AccuracyFactor As Double = 0    'cut-off to check near zero numbers: AccuracyFactor is used as a function of angle between PLANE, AXIS ..
    Public Const AccuracyFactorv1 As Double = 0.000254  'cut-off to check near zero numbers: AccuracyFactor is used as a function of angle between PLANE, AXIS ..
    ''' <summary>
    ''' Every MsgBox in this module passes this string as its title, so changing it changes the
    ''' caption of all their error dialogs at once.
    ''' </summary>
    Public Const DIALOGBOXCAPTION As String = "MDTools"
    ''' <summary>
    ''' AddAttributeFromCavityStructAdvHole has a parameter also named FaceNormal; inside that
    ''' function the name means the MathVector argument, not this string.
    ''' </summary>
    Public FaceNormal As String
    ''' <summary>
    ''' Values start at 1, so the default value 0 of an uninitialised variable of this enum matches
    ''' no named member and can be used to tell "not set" apart from face A.
    ''' </summary>
    Public Enum enumFaceName
        A = 1
        B = 2
        C = 3
        D = 4
        E = 5
        F = 6
    End Enum
    ''' <summary>
    ''' Members come in plus/minus pairs per axis: odd values are the plus direction and the
    ''' following even value the minus direction, so (value + 1) \ 2 gives 1, 2 or 3 for the x, y or
    ''' z axis.
    ''' </summary>
    Enum FaceDirection
        xPlus = 1
        xMinus = 2
        yPlus = 3
        yMinus = 4
        zPlus = 5
        zMinus = 6
    End Enum
    ' Under Mono, which has no user32, the child form is owned by the host's main window.
    Public Function SetParent(ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
        ' Control.FromHandle finds only windows that belong to managed controls of this process;
        ' for any other handle it yields Nothing, the TryCast gives Nothing, and the child is left
        ' without a new owner.
        Dim oChild As Form = TryCast(Control.FromHandle(New IntPtr(hWndChild)), Form)
        ' If the parent handle is not a managed Form, the TryCast yields Nothing and the child's
        ' Owner is cleared rather than set.
        If Not oChild Is Nothing Then oChild.Owner = TryCast(Control.FromHandle(New IntPtr(hWndNewParent)), Form)
        ' Returns the requested parent handle itself, not any previous parent, so a caller cannot
        ' use the result to restore an earlier owner.
        Return hWndNewParent
    End Function
    ''' <summary>
    ''' Initial value only: each attribute routine below overwrites this with "980.0" before
    ''' writing, so once any of them has run, every reader sees that value.
    ''' </summary>
    Public SOFTWAREVERSION As String = "MDTools"
    ''' <summary>
    ''' Also reassigned to "6.0" by each attribute routine; AddAttributeFromCavityStruct writes it
    ''' into the "CavityVersion" parameter, which RotateFootprintByAngle later compares against 6 to
    ''' choose its footprint path.
    ''' </summary>
    Public CavityVersion As String = "6.0"
    Public ENABLEDCOLOR As Color = System.Drawing.SystemColors.Window
    Public DISABLEDCOLOR As Color = System.Drawing.SystemColors.Control
    ''' <summary>
    ''' One shared instance serves every localized message in the module; it is private, so other
    ''' modules reach its strings only through fields such as ENTERNUMERICVALUE.
    ''' </summary>
    Private resManager As New ResManager
    ''' <summary>
    ''' The lookup runs once when the module is initialised and the text is stored, so a later
    ''' change of UI language does not change this field.
    ''' </summary>
    Public ENTERNUMERICVALUE As String = resManager.GetString("EnterANumericValue")


    ''' <summary>
    ''' Selects the first list entry whose text, trimmed and passed through UCaseN, equals the
    ''' trimmed library name passed through UCaseN. With no match the current selection stays as it
    ''' was; any exception, for example from a Nothing LibName when Trim is called, is swallowed and
    ''' also leaves the selection unchanged.
    ''' </summary>
    Public Sub SetActiveLibrary(ByRef oLibList As ListBox, ByVal LibName As String)
        Try
            Dim nIndex As Integer
            ' Scans from index 0 and exits on the first hit, so when two entries match, the
            ' earlier one is selected.
            For nIndex = 0 To oLibList.Items.Count - 1
                If UCaseN(LibName.Trim()) = UCaseN(oLibList.Items(nIndex).ToString.Trim()) Then
                    oLibList.SelectedIndex = nIndex
                    Exit Sub
                End If
            Next nIndex
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Places the form at 0,0 and then hands its handle and the SolidWorks main frame handle to
    ''' SetParent above, so the form is owned by the host window before it is made visible.
    ''' </summary>
    Public Sub ShowFormOnTop(ByRef ChildW As System.Windows.Forms.Form, ByRef ParentW As SldWorks)
        ChildW.Left = 0
        ChildW.Top = 0

        ' Reading ChildW.Handle creates the form's window handle if it does not exist yet, which
        ' SetParent needs in order to find the form through Control.FromHandle; the returned value
        ' is kept in a local and not used further.
        Dim CavityFormHandle As Integer = SetParent(ChildW.Handle.ToInt32(), ParentW.Frame().GetHWnd())
        ChildW.Visible = True
    End Sub
    ''' <summary>
    ''' Each call produces a new random GUID in the default hyphenated text form, 36 characters such
    ''' as xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx.
    ''' </summary>
    Public Function GetGUID() As String
        GetGUID = Guid.NewGuid.ToString()
    End Function

    ''' <summary>
    ''' Builds the full cavity parameter set on an attribute definition and registers it.
    ''' AddAttributeFromCavityStruct fetches these parameters by exactly the same names and calls a
    ''' method on each result, so every name written there must first be added here, with the same
    ''' spelling and index ranges.
    ''' </summary>
    Public Sub CreateAttributeFromCavityStructNew(ByRef oCavData As CCavityStructure, ByRef oAttset As AttributeDef)

        ' Only a raised error reaches the handler; the Boolean each AddParameter returns goes into
        ' nStatus and is overwritten by the next call, so a False result does not interrupt the
        ' sequence.
        On Error GoTo ERR_CARCreateAttributeFromCavityStructure

        ' Assigned here, before any parameter is added, so the "CavityVersion" and
        ' "SoftwareVersion" parameters below take these shared values as their defaults.
        SOFTWAREVERSION = "980.0"

        CavityVersion = "6.0"

        Dim nStatus As Boolean
        Dim i As Integer
        nStatus = oAttset.AddParameter("CavityID", swParamType_e.swParamTypeDouble, 0, 0)
        ' Unlike almost every other parameter, which gets 0 as its default, the two version
        ' parameters get the current version strings as their defaults.
        nStatus = oAttset.AddParameter("CavityVersion", swParamType_e.swParamTypeDouble, CavityVersion, 0)
        nStatus = oAttset.AddParameter("SoftwareVersion", swParamType_e.swParamTypeDouble, SOFTWAREVERSION, 0)
        nStatus = oAttset.AddParameter("CavityIDMachining", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("AngleAlpha", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("AngleBeta", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("FPEnvelopeAngle", swParamType_e.swParamTypeDouble, 0, 0)
        ' Six ports, named Port1… to Port6…; AddAttributeFromCavityStruct loops over the same 1 to
        ' 6 range with the same name pattern.
        For i = 1 To 6
            nStatus = oAttset.AddParameter("Port" & i & "NetName", swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("Port" & i & "Diameter", swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("Port" & i & "Depth", swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("Port" & i & "ConnectingCavity", swParamType_e.swParamTypeDouble, 0, 0)
            ' "PortNParametersName" later holds two dimension parameter names joined by ';', taken
            ' from oPortDimParametersName.
            nStatus = oAttset.AddParameter("Port" & i & "ParametersName", swParamType_e.swParamTypeDouble, 0, 0)
        Next
        nStatus = oAttset.AddParameter("CavityName", swParamType_e.swParamTypeDouble, 0, 0)
        ' The same CavityData.IsMDToolsLite flag picks between "CavityTypeL" and "CavityType" in
        ' AddAttributeFromCavityStruct, so the flag must have the same value when the definition
        ' is built and when it is filled; otherwise the lookup targets a parameter that was never
        ' defined here.
        If CavityData.IsMDToolsLite Then
            nStatus = oAttset.AddParameter("CavityTypeL", swParamType_e.swParamTypeDouble, 0, 0)
        Else
            nStatus = oAttset.AddParameter("CavityType", swParamType_e.swParamTypeDouble, 0, 0)
        End If
        nStatus = oAttset.AddParameter("ThreadSize", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ThreadPitch", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ThreadCircle", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ThreadClass", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ThreadCircle1", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ThreadSize1", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ThreadPitch1", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ThreadClass1", swParamType_e.swParamTypeDouble, 0, 0)
        ' AddAttributeFromCavityStruct writes this parameter only for some cavity types; for BH
        ' and LP types it keeps whatever value it already has.
        nStatus = oAttset.AddParameter("NumberofPorts", swParamType_e.swParamTypeDouble, 0, 0)
        ' Seven machining steps, numbered 1 to 7, each with an operation, tool, diameter and
        ' depth.
        For i = 1 To 7
            nStatus = oAttset.AddParameter("MachineOperation" & i, swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("MachineTool" & i, swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("MachineDia" & i, swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("MachineDepth" & i, swParamType_e.swParamTypeDouble, 0, 0)
        Next
        nStatus = oAttset.AddParameter("FootPrintOEMName", swParamType_e.swParamTypeDouble, 0, 0)
        ' Circle steps are zero-based, 0 to 12, thirteen in all; this matches the 0 to 12 loop and
        ' the thirteen-element arrays in AddAttributeFromCavityStruct and the step walk in
        ' GetCavityDiaAtDepth.
        For i = 0 To 12
            nStatus = oAttset.AddParameter("CircleDia" & i, swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("CircleDepth" & i, swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("CircleAngle" & i, swParamType_e.swParamTypeDouble, 0, 0)
        Next
        ' Ten O-ring grooves, numbered 1 to 10, each with a cavity diameter, width and depth.
        For i = 1 To 10
            nStatus = oAttset.AddParameter("ORing" & i & "CavityDia", swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("ORing" & i & "Width", swParamType_e.swParamTypeDouble, 0, 0)
            nStatus = oAttset.AddParameter("ORing" & i & "Depth", swParamType_e.swParamTypeDouble, 0, 0)
        Next
        nStatus = oAttset.AddParameter("PlugPort", swParamType_e.swParamTypeDouble, 0, 0)

        nStatus = oAttset.AddParameter("PlugHeadHeight", swParamType_e.swParamTypeDouble, 0, 0)

        nStatus = oAttset.AddParameter("InsertionDepth", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("MaxPressure", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("AssemblyName", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("PortApplicationName", swParamType_e.swParamTypeDouble, 0, 0)
        ' Written by AddAttributeFromCavityStruct only when PortApplicationName is exactly "BH1".
        nStatus = oAttset.AddParameter("EnvelopDimensions", swParamType_e.swParamTypeDouble, 0, 0)
        'sun cavity parameters
        nStatus = oAttset.AddParameter("IsSunCavity", swParamType_e.swParamTypeInteger, 1, 0)
        ' IsSunCavity just above, and IsFootPrint further down, are the Integer-typed flags with
        ' default 1; AddAttributeFromCavityStruct sets them to 1 or 0 with SetDoubleValue2, not as
        ' strings.
        nStatus = oAttset.AddParameter("Step0Dia", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Step0Depth", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Step0Angle", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("LSCircleNumber", swParamType_e.swParamTypeDouble, 0, 0)
        ' Step0Dia to LSDepth are filled only when the structure is a sun cavity; LSDepth also
        ' serves as the fallback for Free3.
        nStatus = oAttset.AddParameter("LSDepth", swParamType_e.swParamTypeDouble, 0, 0)
        'pattern parameters
        nStatus = oAttset.AddParameter("IsFootPrint", swParamType_e.swParamTypeInteger, 1, 0)
        ' FOOTPRINTID, CavityXDim and CavityYDim are filled only when AddAttributeFromCavityStruct
        ' is called with bPattern True.
        nStatus = oAttset.AddParameter("FOOTPRINTID", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("CavityXDim", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("CavityYDim", swParamType_e.swParamTypeDouble, 0, 0)

        ' The default is taken from the structure at definition time, 1 or 0, and
        ' AddAttributeFromCavityStruct writes it again from the same property.
        If oCavData.IsDimensionedFromThisCav Then
            nStatus = oAttset.AddParameter("IsDimensionedFromThisCav", swParamType_e.swParamTypeInteger, 1, 0)
        Else
            nStatus = oAttset.AddParameter("IsDimensionedFromThisCav", swParamType_e.swParamTypeInteger, 0, 0)
        End If
        nStatus = oAttset.AddParameter("StandardSpotfaceDia", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("StandardSpotfaceDepth", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("MaxCircle12Dia", swParamType_e.swParamTypeDouble, 0, 0)
        ' General-purpose slots; AddAttributeFromCavityStruct gives Free3, Free4 and Free5 special
        ' content, namely an LSDepth fallback, serialized port properties and the work-plane
        ' parameter name.
        nStatus = oAttset.AddParameter("Free1", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free2", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free3", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free4", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free5", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free6", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free7", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free8", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free9", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free10", swParamType_e.swParamTypeDouble, 0, 0)


        ' The tool chart takes four groups of seven, depth, diameter, operation and tool, each
        ' numbered 1 to 7, and each written one by one at the end of AddAttributeFromCavityStruct.
        nStatus = oAttset.AddParameter("ToolChartDepth1", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDepth2", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDepth3", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDepth4", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDepth5", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDepth6", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDepth7", swParamType_e.swParamTypeDouble, 0, 0)

        nStatus = oAttset.AddParameter("ToolChartDia1", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDia2", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDia3", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDia4", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDia5", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDia6", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartDia7", swParamType_e.swParamTypeDouble, 0, 0)

        nStatus = oAttset.AddParameter("ToolChartOperation1", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartOperation2", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartOperation3", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartOperation4", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartOperation5", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartOperation6", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartOperation7", swParamType_e.swParamTypeDouble, 0, 0)

        nStatus = oAttset.AddParameter("ToolChartTool1", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartTool2", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartTool3", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartTool4", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartTool5", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartTool6", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("ToolChartTool7", swParamType_e.swParamTypeDouble, 0, 0)

        ' Called last, once every parameter has been added, so the registered definition carries
        ' the complete list.
        nStatus = oAttset.Register()
        Exit Sub

' The handler clears the error and shows one generic localized message; a Sub returns nothing, so
' the caller cannot tell from here that registration failed.
ERR_CARCreateAttributeFromCavityStructure:
        Err.Clear()
        MsgBox(resManager.GetString("UnableToAddAllTheAttributes"), vbCritical, DIALOGBOXCAPTION)
    End Sub
    ''' <summary>
    ''' Registers the reduced definition used for advanced-hole cavities: the two version
    ''' parameters, "FeatureCavityStructure", "AdvanceHoleCavityNormal" and "Free5".
    ''' AddAttributeFromCavityStructAdvHole fetches exactly these five names.
    ''' </summary>
    Public Sub CreateAttributeFromCavityStructAdvHole(ByRef oCavData As CCavityStructure, ByRef oAttset As AttributeDef)

        On Error GoTo ERR_CARCreateAttributeFromCavityStructure

        SOFTWAREVERSION = "980.0"

        CavityVersion = "6.0"

        Dim nStatus As Boolean
        nStatus = oAttset.AddParameter("CavityVersion", swParamType_e.swParamTypeDouble, CavityVersion, 0)
        nStatus = oAttset.AddParameter("SoftwareVersion", swParamType_e.swParamTypeDouble, SOFTWAREVERSION, 0)
        ' This one parameter later holds the whole cavity structure as a single string produced by
        ' CCavityStructure.GetString.
        nStatus = oAttset.AddParameter("FeatureCavityStructure", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("AdvanceHoleCavityNormal", swParamType_e.swParamTypeDouble, 0, 0)
        nStatus = oAttset.AddParameter("Free5", swParamType_e.swParamTypeDouble, 0, 0)

        ' Register runs after all five AddParameter calls; an error in any of them jumps to the
        ' handler and skips registration.
        nStatus = oAttset.Register()


        Exit Sub

ERR_CARCreateAttributeFromCavityStructure:
        Err.Clear()
        MsgBox(resManager.GetString("UnableToAddAllTheAttributes"), vbCritical, DIALOGBOXCAPTION)
    End Sub
    ''' <summary>
    ''' Copies a CCavityStructure into an attribute created from the definition built by
    ''' CreateAttributeFromCavityStructNew, one GetParameter and one SetStringValue2 per field, each
    ''' for all configurations. Most text fields replace an empty value with a single space. The
    ''' function returns True only after the last write; an error before the On Error Resume Next
    ''' further down jumps to the handler, leaves the remaining parameters unwritten and returns the
    ''' default False.
    ''' </summary>
    Public Function AddAttributeFromCavityStruct(ByRef oCavData As CCavityStructure, ByRef oParametersName As Collection, ByRef oAtt As Attribute, ByRef strFootPrintID As String, ByRef strAngAlphaParamName As String, ByRef strAngBetaParamName As String, ByRef strWorkPlaneParamName As String, ByRef strFPConLn As String, ByRef oPortDimParametersName(,) As String, Optional ByRef bPattern As Boolean = False) As Boolean
        ' Purpose:
        '   Copy data from structure to attribute on part file.
        '
        ' Define Variables
        On Error GoTo ERR_CARAddAttributeFromCavityStruct

        ' The shared version fields are reassigned before they are written into the attribute
        ' below.
        SOFTWAREVERSION = "980.0"

        CavityVersion = "6.0"

        Dim nStatus As Boolean
        Dim oParameter As Parameter
        Dim iParamCount, i As Short
        Dim strCavity As String

        oParameter = oAtt.GetParameter("CavityID")
        ' CavityID, CavityIDMachining, FPEnvelopeAngle, FOOTPRINTID and Free5 are written as
        ' given, without the empty-to-space substitution used for most other fields.
        nStatus = oParameter.SetStringValue2(oCavData.CavityID, swInConfigurationOpts_e.swAllConfiguration, "")

        oParameter = oAtt.GetParameter("CavityVersion")
        nStatus = oParameter.SetStringValue2(CavityVersion, swInConfigurationOpts_e.swAllConfiguration, "")

        oParameter = oAtt.GetParameter("SoftwareVersion")
        nStatus = oParameter.SetStringValue2(SOFTWAREVERSION, swInConfigurationOpts_e.swAllConfiguration, "")

        oParameter = oAtt.GetParameter("CavityIDMachining")
        nStatus = oParameter.SetStringValue2(oCavData.CavityIDMachining, swInConfigurationOpts_e.swAllConfiguration, "")

        oParameter = oAtt.GetParameter("AngleAlpha")
        ' IIf is an ordinary function, so both of its branches are evaluated before the choice is
        ' made; here both are plain strings, so this only matters if an argument is changed to
        ' something with side effects.
        nStatus = oParameter.SetStringValue2(IIf(strAngAlphaParamName = "", " ", strAngAlphaParamName), swInConfigurationOpts_e.swAllConfiguration, "")
        oParameter = oAtt.GetParameter("AngleBeta")
        nStatus = oParameter.SetStringValue2(IIf(strAngBetaParamName = "", " ", strAngBetaParamName), swInConfigurationOpts_e.swAllConfiguration, "")
        oParameter = oAtt.GetParameter("FPEnvelopeAngle")
        nStatus = oParameter.SetStringValue2(strFPConLn, swInConfigurationOpts_e.swAllConfiguration, "")

        For iParamCount = 1 To 6

            ' GetParameter is called on a name built from the loop index; a name missing from the
            ' definition makes the next method call fail and sends control to the handler.
            strCavity = oCavData.GetPortNetName(iParamCount)
            oParameter = oAtt.GetParameter("Port" & CStr(iParamCount) & "NetName")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            strCavity = oCavData.GetPortDiameter(iParamCount)
            oParameter = oAtt.GetParameter("Port" & CStr(iParamCount) & "Diameter")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            strCavity = oCavData.GetPortDepth(iParamCount)
            oParameter = oAtt.GetParameter("Port" & CStr(iParamCount) & "Depth")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            strCavity = oCavData.GetPortConnectingCavity(iParamCount)
            oParameter = oAtt.GetParameter("Port" & CStr(iParamCount) & "ConnectingCavity")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            ' Each port has two dimension names, at columns 1 and 2 of its row, joined with ';'
            ' and each blank replaced by a space. Worked example: ("D1", "") becomes "D1; ". The
            ' array must reach at least index (6, 2); row and column 0 are not read.
            Dim strParamName1 As String = IIf(oPortDimParametersName(iParamCount, 1) = "", " ", oPortDimParametersName(iParamCount, 1))

            Dim strParamName2 As String = IIf(oPortDimParametersName(iParamCount, 2) = "", " ", oPortDimParametersName(iParamCount, 2))
            oParameter = oAtt.GetParameter("Port" & CStr(iParamCount) & "ParametersName")
            nStatus = oParameter.SetStringValue2(strParamName1 & ";" & strParamName2, swInConfigurationOpts_e.swAllConfiguration, "")
        Next iParamCount


        strCavity = oCavData.CavityName
        oParameter = oAtt.GetParameter("CavityName")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.CavityType
        ' Same IsMDToolsLite switch as in the definition, so the type lands in "CavityTypeL" or
        ' "CavityType" to match what was registered.
        If CavityData.IsMDToolsLite Then
            oParameter = oAtt.GetParameter("CavityTypeL")
        Else
            oParameter = oAtt.GetParameter("CavityType")
        End If

        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ThreadSize
        oParameter = oAtt.GetParameter("ThreadSize")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ThreadPitch
        oParameter = oAtt.GetParameter("ThreadPitch")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ThreadCircle
        oParameter = oAtt.GetParameter("ThreadCircle")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ThreadClass
        oParameter = oAtt.GetParameter("ThreadClass")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")
        strCavity = oCavData.ThreadCircle1
        oParameter = oAtt.GetParameter("ThreadCircle1")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")
        strCavity = oCavData.ThreadSize1
        oParameter = oAtt.GetParameter("ThreadSize1")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ThreadPitch1
        oParameter = oAtt.GetParameter("ThreadPitch1")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ThreadClass1
        oParameter = oAtt.GetParameter("ThreadClass1")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")


        Dim strInteger As String
        ' Only the exact string "CV" copies the structure's own NumberofPorts; any other type
        ' except BH and LP writes "1", and BH and LP leave the parameter's current value
        ' untouched.
        If oCavData.CavityType = "CV" Then
            strInteger = oCavData.NumberofPorts
            oParameter = oAtt.GetParameter("NumberofPorts")
            nStatus = oParameter.SetStringValue2(strInteger, swInConfigurationOpts_e.swAllConfiguration, "")
        Else
            ' Here both sides go through UCaseN before comparing, while the "CV" test above
            ' compares the raw string, so the two tests do not treat letter case the same way.
            If UCaseN(oCavData.CavityType) <> UCaseN("BH") And UCaseN(oCavData.CavityType) <> UCaseN("LP") Then
                strInteger = "1"
                oParameter = oAtt.GetParameter("NumberofPorts")
                nStatus = oParameter.SetStringValue2(strInteger, swInConfigurationOpts_e.swAllConfiguration, "")
            End If
        End If

        ' Machining rows 1 to 7 match the names registered by the definition routine; an empty
        ' getter result becomes a single space.
        For i = 1 To 7
            strCavity = oCavData.GetMachineOperation(i)
            oParameter = oAtt.GetParameter("MachineOperation" & CStr(i))
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            strCavity = oCavData.GetMachineTool(i)
            oParameter = oAtt.GetParameter("MachineTool" & CStr(i))
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            strCavity = oCavData.GetMachineDia(i)
            oParameter = oAtt.GetParameter("MachineDia" & CStr(i))
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            strCavity = oCavData.GetMachineDepth(i)
            oParameter = oAtt.GetParameter("MachineDepth" & CStr(i))
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        Next i

        strCavity = oCavData.FootPrintOEMName
        oParameter = oAtt.GetParameter("FootPrintOEMName")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        ' These three arrays, indices 0 to 12, map each circle step to the dimension parameter
        ' that drives it, filled from oParametersName below and written together with the step
        ' value afterwards.
        Dim strCircleDia(12) As String
        Dim strCircleDepth(12) As String
        Dim strCircleAngle(12) As String
        Dim nAvlIndex As Short
        Dim strCircleIndex As String
        Dim strCircleParamName As String
        Dim nCount As Integer

        nCount = oParametersName.Count
        For iParamCount = 1 To nCount
            ' Each collection entry has the form "dimName;KIND_index". Worked example:
            ' "D7;CircleDia_3" splits at the first ';' into "D7" and "CircleDia_3", then at the
            ' first '_' into the kind "CircleDia" and index 3, so strCircleDia(3) becomes "D7".
            ' Entries without ';' or '_' are skipped.
            nAvlIndex = InStr(1, CStr(oParametersName(iParamCount)), ";")

            If nAvlIndex > 0 Then

                strCircleParamName = Left(CStr(oParametersName.Item(iParamCount)), nAvlIndex - 1)
                ' Right with Len minus the separator position keeps everything after the first
                ' ';'; InStr positions are 1-based, so Left with nAvlIndex - 1 keeps everything
                ' before it.
                strCircleIndex = Right(CStr(oParametersName.Item(iParamCount)), Len(oParametersName.Item(iParamCount)) - nAvlIndex)
                nAvlIndex = InStr(1, strCircleIndex, "_")
                If nAvlIndex > 0 Then
                    If UCaseN(Left(strCircleIndex, nAvlIndex - 1)) = "CIRCLEDIA" Then
                        ' CShort must give an index from 0 to 12; a non-numeric or out-of-range
                        ' index raises an error and sends the function to its handler, returning
                        ' False. A later entry for the same kind and index overwrites an earlier
                        ' one.
                        strCircleDia(CShort(Right(strCircleIndex, Len(strCircleIndex) - nAvlIndex))) = strCircleParamName


                    ElseIf UCaseN(Left(strCircleIndex, nAvlIndex - 1)) = "CIRCLEDEPTH" Then
                        strCircleDepth(CShort(Right(strCircleIndex, Len(strCircleIndex) - nAvlIndex))) = strCircleParamName
                    ElseIf UCaseN(Left(strCircleIndex, nAvlIndex - 1)) = "CIRCLEANGLE" Then


                        strCircleAngle(CShort(Right(strCircleIndex, Len(strCircleIndex) - nAvlIndex))) = strCircleParamName
                    End If
                End If
            End If

        Next iParamCount

        ' Each circle parameter receives "dimName;value". Worked example: name "D7" with
        ' GetCircleDia(3) = "12.5" gives "D7;12.5"; no name with value "12.5" gives ";12.5"; only
        ' when both are empty is a single space written.
        For iParamCount = 0 To 12
            oParameter = oAtt.GetParameter("CircleDia" & CStr(iParamCount))
            ' The And here is not short-circuit, so both the array entry and the structure's
            ' getter are evaluated for every step.
            nStatus = oParameter.SetStringValue2(IIf(strCircleDia(iParamCount) = "" And oCavData.GetCircleDia(iParamCount) = "", " ", strCircleDia(iParamCount) & ";" & oCavData.GetCircleDia(iParamCount)), swInConfigurationOpts_e.swAllConfiguration, "")

            oParameter = oAtt.GetParameter("CircleDepth" & CStr(iParamCount))
            nStatus = oParameter.SetStringValue2(IIf(strCircleDepth(iParamCount) = "" And oCavData.GetCircleDepth(iParamCount) = "", " ", strCircleDepth(iParamCount) & ";" & oCavData.GetCircleDepth(iParamCount)), swInConfigurationOpts_e.swAllConfiguration, "")
            oParameter = oAtt.GetParameter("CircleAngle" & CStr(iParamCount))
            nStatus = oParameter.SetStringValue2(IIf(strCircleAngle(iParamCount) = "" And oCavData.GetCircleAngle(iParamCount) = "", " ", strCircleAngle(iParamCount) & ";" & oCavData.GetCircleAngle(iParamCount)), swInConfigurationOpts_e.swAllConfiguration, "")
        Next iParamCount

        ' O-ring rows 1 to 10, same name pattern as registered; empty values become a space.
        For i = 1 To 10
            strCavity = oCavData.GetORingCavityDia(i)
            oParameter = oAtt.GetParameter("ORing" & CStr(i) & "CavityDia")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            strCavity = oCavData.GetORingWidth(i)
            oParameter = oAtt.GetParameter("ORing" & CStr(i) & "Width")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            strCavity = oCavData.GetORingDepth(i)
            oParameter = oAtt.GetParameter("ORing" & CStr(i) & "Depth")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")
        Next i

        strCavity = oCavData.PlugPort
        oParameter = oAtt.GetParameter("PlugPort")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.PlugHeadHeight
        oParameter = oAtt.GetParameter("PlugHeadHeight")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.InsertionDepth
        oParameter = oAtt.GetParameter("InsertionDepth")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.MaxPressure
        oParameter = oAtt.GetParameter("MaxPressure")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.AssemblyName
        oParameter = oAtt.GetParameter("AssemblyName")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.PortApplicationName
        oParameter = oAtt.GetParameter("PortApplicationName")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        ' The envelope dimensions are written only for the exact, case-sensitive application name
        ' "BH1"; for every other value the parameter keeps what it had.
        If oCavData.PortApplicationName = "BH1" Then
            strCavity = oCavData.EnvelopDimensions
            oParameter = oAtt.GetParameter("EnvelopDimensions")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")
        End If
        'sun cavity parameters
        If oCavData.IsSunCavity Then
            ' These five step values are guarded by IsDBNull rather than by the empty-string test,
            ' so an empty string passes through unchanged instead of becoming a space. For a
            ' non-sun cavity only the flag is cleared and the step parameters are left as they
            ' were.
            oParameter = oAtt.GetParameter("IsSunCavity")
            nStatus = oParameter.SetDoubleValue2(1, swInConfigurationOpts_e.swAllConfiguration, "")
            oParameter = oAtt.GetParameter("Step0Dia")
            nStatus = oParameter.SetStringValue2(IIf(IsDBNull(oCavData.Step0Dia), " ", oCavData.Step0Dia), swInConfigurationOpts_e.swAllConfiguration, "")

            oParameter = oAtt.GetParameter("Step0Depth")
            nStatus = oParameter.SetStringValue2(IIf(IsDBNull(oCavData.Step0Depth), " ", oCavData.Step0Depth), swInConfigurationOpts_e.swAllConfiguration, "")
            oParameter = oAtt.GetParameter("Step0Angle")
            nStatus = oParameter.SetStringValue2(IIf(IsDBNull(oCavData.Step0Angle), " ", oCavData.Step0Angle), swInConfigurationOpts_e.swAllConfiguration, "")

            oParameter = oAtt.GetParameter("LSCircleNumber")
            nStatus = oParameter.SetStringValue2(IIf(IsDBNull(oCavData.LSCircleNumber), " ", oCavData.LSCircleNumber), swInConfigurationOpts_e.swAllConfiguration, "")

            oParameter = oAtt.GetParameter("LSDepth")
            nStatus = oParameter.SetStringValue2(IIf(IsDBNull(oCavData.LSDepth), " ", oCavData.LSDepth), swInConfigurationOpts_e.swAllConfiguration, "")
        Else
            oParameter = oAtt.GetParameter("IsSunCavity")
            nStatus = oParameter.SetDoubleValue2(0, swInConfigurationOpts_e.swAllConfiguration, "")
        End If

        ' When bPattern is False only the flag is cleared; FOOTPRINTID, CavityXDim and CavityYDim
        ' keep their previous contents.
        If bPattern = True Then
            oParameter = oAtt.GetParameter("IsFootPrint")
            nStatus = oParameter.SetDoubleValue2(1, swInConfigurationOpts_e.swAllConfiguration, "")
            oParameter = oAtt.GetParameter("FOOTPRINTID")
            nStatus = oParameter.SetStringValue2(strFootPrintID, swInConfigurationOpts_e.swAllConfiguration, "")
            strCavity = oCavData.CavityXDim
            oParameter = oAtt.GetParameter("CavityXDim")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

            strCavity = oCavData.CavityYDim
            oParameter = oAtt.GetParameter("CavityYDim")
            nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")
        Else
            oParameter = oAtt.GetParameter("IsFootPrint")
            nStatus = oParameter.SetDoubleValue2(0, swInConfigurationOpts_e.swAllConfiguration, "")
        End If

        ' From here to the end, a failing line is skipped and the next one runs, so the function
        ' still reaches the assignment of True even if some of the remaining parameters could not
        ' be written.
        On Error Resume Next
        If oCavData.IsDimensionedFromThisCav = True Then
            oParameter = oAtt.GetParameter("IsDimensionedFromThisCav")
            nStatus = oParameter.SetDoubleValue2(1, swInConfigurationOpts_e.swAllConfiguration, "")
        Else
            oParameter = oAtt.GetParameter("IsDimensionedFromThisCav")
            nStatus = oParameter.SetDoubleValue2(0, swInConfigurationOpts_e.swAllConfiguration, "")
        End If

        strCavity = oCavData.StandardSpotfaceDia
        oParameter = oAtt.GetParameter("StandardSpotfaceDia")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.StandardSpotfaceDepth
        oParameter = oAtt.GetParameter("StandardSpotfaceDepth")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.MaxCircle12Dia
        oParameter = oAtt.GetParameter("MaxCircle12Dia")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.Free1
        oParameter = oAtt.GetParameter("Free1")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.Free2
        oParameter = oAtt.GetParameter("Free2")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")
        oParameter = oAtt.GetParameter("Free3")
        strCavity = oCavData.Free3

        ' When Free3 is empty or only whitespace, the structure's LSDepth is stored instead.
        ' Worked example: Free3 = "  " and LSDepth = "4" writes "4". Fetching the parameter before
        ' reading Free3 does not change the result.
        nStatus = oParameter.SetStringValue2(IIf(Trim(strCavity) = "", oCavData.LSDepth, strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        ' Free4 does not take the structure's own Free4; it receives the XML text of an
        ' EECavityProperites object built here from preferred faces and the six ports' flow, type
        ' and rank.
        Dim ep As New EECavityProperites
        '  If ExtendedPreferredface is present assign it else default 63
        ep.PreferredFaces = IIf(oCavData.PreferredFaces <= 0, 63, oCavData.PreferredFaces)
        ' Six elements, indices 0 to 5; port n of the structure is stored at index n - 1.
        Dim eps(5) As EEPortProperites
        For iParamCount = 1 To 6
            eps(iParamCount - 1) = New EEPortProperites
            eps(iParamCount - 1).Flow = oCavData.GetPortFlow(iParamCount)
            eps(iParamCount - 1).PortType = oCavData.GetPortType(iParamCount)
            eps(iParamCount - 1).Rank = oCavData.GetPortRank(iParamCount)
        Next iParamCount
        ep.Ports = eps
        ' The object is serialized before it is released; if GetXMLString yields an empty string,
        ' a space is stored.
        strCavity = ep.GetXMLString
        ep = Nothing
        oParameter = oAtt.GetParameter("Free4")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.Free5
        oParameter = oAtt.GetParameter("Free5")
        ' Free5 receives the work-plane parameter name passed in, written as given, in the same
        ' way AddAttributeFromCavityStructAdvHole fills its Free5.
        nStatus = oParameter.SetStringValue2(strWorkPlaneParamName, swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.Free6
        oParameter = oAtt.GetParameter("Free6")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.Free7
        oParameter = oAtt.GetParameter("Free7")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.Free8
        oParameter = oAtt.GetParameter("Free8")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.Free9
        oParameter = oAtt.GetParameter("Free9")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.Free10
        oParameter = oAtt.GetParameter("Free10")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        ' The 28 tool-chart fields follow, each read from its own structure property and written
        ' with the empty-to-space rule.
        strCavity = oCavData.ToolChartDepth1
        oParameter = oAtt.GetParameter("ToolChartDepth1")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDepth2
        oParameter = oAtt.GetParameter("ToolChartDepth2")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDepth3
        oParameter = oAtt.GetParameter("ToolChartDepth3")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDepth4
        oParameter = oAtt.GetParameter("ToolChartDepth4")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDepth5
        oParameter = oAtt.GetParameter("ToolChartDepth5")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDepth6
        oParameter = oAtt.GetParameter("ToolChartDepth6")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDepth7
        oParameter = oAtt.GetParameter("ToolChartDepth7")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDia1
        oParameter = oAtt.GetParameter("ToolChartDia1")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDia2
        oParameter = oAtt.GetParameter("ToolChartDia2")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDia3
        oParameter = oAtt.GetParameter("ToolChartDia3")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDia4
        oParameter = oAtt.GetParameter("ToolChartDia4")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDia5
        oParameter = oAtt.GetParameter("ToolChartDia5")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDia6
        oParameter = oAtt.GetParameter("ToolChartDia6")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartDia7
        oParameter = oAtt.GetParameter("ToolChartDia7")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartOperation1
        oParameter = oAtt.GetParameter("ToolChartOperation1")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartOperation2
        oParameter = oAtt.GetParameter("ToolChartOperation2")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartOperation3
        oParameter = oAtt.GetParameter("ToolChartOperation3")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartOperation4
        oParameter = oAtt.GetParameter("ToolChartOperation4")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartOperation5
        oParameter = oAtt.GetParameter("ToolChartOperation5")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartOperation6
        oParameter = oAtt.GetParameter("ToolChartOperation6")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartOperation7
        oParameter = oAtt.GetParameter("ToolChartOperation7")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartTool1
        oParameter = oAtt.GetParameter("ToolChartTool1")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartTool2
        oParameter = oAtt.GetParameter("ToolChartTool2")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartTool3
        oParameter = oAtt.GetParameter("ToolChartTool3")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartTool4
        oParameter = oAtt.GetParameter("ToolChartTool4")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartTool5
        oParameter = oAtt.GetParameter("ToolChartTool5")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartTool6
        oParameter = oAtt.GetParameter("ToolChartTool6")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        strCavity = oCavData.ToolChartTool7
        oParameter = oAtt.GetParameter("ToolChartTool7")
        nStatus = oParameter.SetStringValue2(IIf(strCavity = "", " ", strCavity), swInConfigurationOpts_e.swAllConfiguration, "")

        ' Reached on both the normal path and, because of On Error Resume Next, after any skipped
        ' failure in the last part.
        AddAttributeFromCavityStruct = True
        oParameter = Nothing

        Exit Function

' Reached only from errors raised before the On Error Resume Next; the function keeps its default
' False and the caller sees a generic message.
ERR_CARAddAttributeFromCavityStruct:
        Err.Clear()
        MsgBox(resManager.GetString("UnableToAddAllTheAttributes"), vbCritical, DIALOGBOXCAPTION)
    End Function
    ''' <summary>
    ''' Fills the five parameters of the advanced-hole definition: both versions, the whole
    ''' structure as one string, the face normal, and the work-plane parameter name. Returns True
    ''' after the last write; any error, including a Nothing FaceNormal, jumps to the handler and
    ''' returns False.
    ''' </summary>
    Public Function AddAttributeFromCavityStructAdvHole(ByRef oCavData As CCavityStructure, ByVal FaceNormal As MathVector, ByRef oAtt As Attribute, ByRef strWorkPlaneParamName As String) As Boolean
        ' Purpose:
        '   Copy data from structure to attribute on part file.
        '
        ' Define Variables
        On Error GoTo ERR_CARAddAttributeFromCavityStruct

        ' Each component is converted to text with the current culture and joined by ';'. Worked
        ' example: a normal of (0, 0, 1) becomes "0;0;1"; a component of 0.5 appears as "0.5" or
        ' "0,5" depending on the locale's decimal separator.
        Dim strFaceNormal As String = FaceNormal.ArrayData(0) & ";" & FaceNormal.ArrayData(1) & ";" & FaceNormal.ArrayData(2)

        SOFTWAREVERSION = "980.0"

        CavityVersion = "6.0"

        Dim nStatus As Boolean

        Dim oParameter As Parameter

        oParameter = oAtt.GetParameter("CavityVersion")
        nStatus = oParameter.SetStringValue2(CavityVersion, swInConfigurationOpts_e.swAllConfiguration, "")

        oParameter = oAtt.GetParameter("SoftwareVersion")
        nStatus = oParameter.SetStringValue2(SOFTWAREVERSION, swInConfigurationOpts_e.swAllConfiguration, "")

        oParameter = oAtt.GetParameter("FeatureCavityStructure")
        ' The complete structure travels in this single string, so a reader must parse it back
        ' with the matching CCavityStructure logic.
        nStatus = oParameter.SetStringValue2(oCavData.GetString, swInConfigurationOpts_e.swAllConfiguration, "")

        oParameter = oAtt.GetParameter("AdvanceHoleCavityNormal")
        nStatus = oParameter.SetStringValue2(strFaceNormal, swInConfigurationOpts_e.swAllConfiguration, "")

        oParameter = oAtt.GetParameter("Free5")
        nStatus = oParameter.SetStringValue2(strWorkPlaneParamName, swInConfigurationOpts_e.swAllConfiguration, "")
        AddAttributeFromCavityStructAdvHole = True
        oParameter = Nothing

        Exit Function

ERR_CARAddAttributeFromCavityStruct:
        Err.Clear()
        MsgBox(resManager.GetString("UnableToAddAllTheAttributes"), vbCritical, DIALOGBOXCAPTION)
    End Function
    ''' <summary>
    ''' Projects (X, Y, Z) onto the plane of the face. If the projection falls inside the face's
    ''' bounding box it is returned; otherwise SolidWorks' closest-point query on the face is used
    ''' instead.
    ''' </summary>
    Public Function GetNearestPointOnFace(ByRef swMathUtil As MathUtility, ByRef oface As Face2, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathPoint
        Dim oBox As Object
        Dim oPoint As MathPoint
        oBox = oface.GetBox()
        Dim dblPlaneParam() As Double
        ReDim dblPlaneParam(3)
        Dim depSurPlaneParam As Object
        ' PlaneParams gives the plane normal in elements 0 to 2 and a point on the plane in
        ' elements 3 to 5.
        depSurPlaneParam = oface.GetSurface.PlaneParams()
        dblPlaneParam(0) = depSurPlaneParam(0)
        dblPlaneParam(1) = depSurPlaneParam(1)
        dblPlaneParam(2) = depSurPlaneParam(2)
        ' The plane is stored as n·p + d = 0, with d = -(n·p0). Worked example: normal (0, 0, 1)
        ' through (0, 0, 2) gives d = -2.
        dblPlaneParam(3) = -((depSurPlaneParam(0) * depSurPlaneParam(3)) + (depSurPlaneParam(1) * depSurPlaneParam(4)) + (depSurPlaneParam(2) * depSurPlaneParam(5)))
        Dim pt(2) As Double
        ' Each coordinate subtracts the normal times the signed distance n·p + d, which is a true
        ' perpendicular projection when the normal has unit length. Worked example with the plane
        ' above: (1, 1, 5) has signed distance 3 and projects to (1, 1, 2).
        pt(0) = X - (dblPlaneParam(0) * ((dblPlaneParam(0) * X) + (dblPlaneParam(1) * Y) + (dblPlaneParam(2) * Z) + dblPlaneParam(3)))
        pt(1) = Y - (dblPlaneParam(1) * ((dblPlaneParam(0) * X) + (dblPlaneParam(1) * Y) + (dblPlaneParam(2) * Z) + dblPlaneParam(3)))
        pt(2) = Z - (dblPlaneParam(2) * ((dblPlaneParam(0) * X) + (dblPlaneParam(1) * Y) + (dblPlaneParam(2) * Z) + dblPlaneParam(3)))
        ' GetBox returns minimum x, y, z in elements 0 to 2 and maximum x, y, z in 3 to 5. The
        ' test is against this axis-aligned box only, so a projection inside the box but outside
        ' the face outline is still taken as the answer.
        If ((pt(0) >= oBox(0)) And (pt(0) <= oBox(3))) And ((pt(1) >= oBox(1)) And (pt(1) <= oBox(4))) And ((pt(2) >= oBox(2)) And (pt(2) <= oBox(5))) Then
            oPoint = swMathUtil.CreatePoint(pt)
        Else 'Logic for Round Faces
            Dim internalPt As Object
            ' Used when the projection lies outside the box, for example on curved faces whose
            ' surface is not the plane described above; the first three returned values are the
            ' point's coordinates.
            internalPt = oface.GetClosestPointOn(X, Y, Z)
            oPoint = CreatePoint(swMathUtil, internalPt(0), internalPt(1), internalPt(2))
        End If
        GetNearestPointOnFace = oPoint
        oPoint = Nothing
    End Function

    ''' <summary>
    ''' Returns True only for a straight edge whose start and end points both coincide, within the
    ''' IsTendsToZero tolerance of Utility, with their nearest points on the face. Curved edges
    ''' return False; an exception is swallowed and the result is whatever was last assigned, False
    ''' if nothing was.
    ''' </summary>
    Public Function DoesEdgeLieOnFace(ByRef swMathUtil As MathUtility, ByRef oEdge As Edge, ByRef oface As Face2) As Boolean
        Try

            ' Tells whether Edge lies on "Face"
            Dim oUtil As New Extensions.classes.Utility
            Dim crv As Curve
            Dim vPnt As Object
            Dim Pnt As MathPoint
            crv = oEdge.GetCurve
            If crv.IsLine Then
                ' For a line, the first six curve parameters are the start point followed by the
                ' end point.
                vPnt = oEdge.GetCurveParams2()
                Pnt = GetNearestPointOnFace(swMathUtil, oface, vPnt(0), vPnt(1), vPnt(2))
                If oUtil.IsTendsToZero(vPnt(0) - Pnt.ArrayData(0)) And oUtil.IsTendsToZero(vPnt(1) - Pnt.ArrayData(1)) And oUtil.IsTendsToZero(vPnt(2) - Pnt.ArrayData(2)) Then
                    DoesEdgeLieOnFace = True
                Else
                    DoesEdgeLieOnFace = False
                End If
                ' The end point is tested only if the start point passed; a straight segment with
                ' both ends on a plane lies wholly in that plane.
                If DoesEdgeLieOnFace Then
                    Pnt = GetNearestPointOnFace(swMathUtil, oface, vPnt(3), vPnt(4), vPnt(5))
                    If oUtil.IsTendsToZero(vPnt(3) - Pnt.ArrayData(0)) And oUtil.IsTendsToZero(vPnt(4) - Pnt.ArrayData(1)) And oUtil.IsTendsToZero(vPnt(5) - Pnt.ArrayData(2)) Then
                        DoesEdgeLieOnFace = True
                    Else
                        DoesEdgeLieOnFace = False
                    End If
                End If
            End If
            crv = Nothing
            Pnt = Nothing
            oUtil = Nothing
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Finds the closest points between the infinite lines P1P2 and P3P4. With u = P2 - P1, v = P4
    ''' - P3 and w = P3 - P1, the code's a = v·u, b = u·u, c = u·w, d = v·v and e = v·w, and L1, L2
    ''' are the line parameters of those points, returned ByRef together with the points.
    ''' </summary>
    Public Sub GetIntersectionPoints(ByRef swMathUtil As MathUtility, ByRef oPt1 As MathPoint, _
    ByRef oPt2 As MathPoint, ByRef oPt3 As MathPoint, ByRef oPt4 As MathPoint, ByRef oIntPt1 As MathPoint, ByRef oIntPt2 As MathPoint, ByRef L1 As Double, ByRef L2 As Double)
        Dim a As Double
        Dim b As Double
        Dim c As Double
        Dim d As Double
        Dim e As Double
        a = ((oPt4.ArrayData(0) - oPt3.ArrayData(0)) * (oPt2.ArrayData(0) - oPt1.ArrayData(0))) + _
            ((oPt4.ArrayData(1) - oPt3.ArrayData(1)) * (oPt2.ArrayData(1) - oPt1.ArrayData(1))) + _
            ((oPt4.ArrayData(2) - oPt3.ArrayData(2)) * (oPt2.ArrayData(2) - oPt1.ArrayData(2)))
        b = ((oPt2.ArrayData(0) - oPt1.ArrayData(0)) ^ 2) + _
            ((oPt2.ArrayData(1) - oPt1.ArrayData(1)) ^ 2) + _
            ((oPt2.ArrayData(2) - oPt1.ArrayData(2)) ^ 2)

        c = ((oPt2.ArrayData(0) - oPt1.ArrayData(0)) * (oPt3.ArrayData(0) - oPt1.ArrayData(0))) + _
            ((oPt2.ArrayData(1) - oPt1.ArrayData(1)) * (oPt3.ArrayData(1) - oPt1.ArrayData(1))) + _
            ((oPt2.ArrayData(2) - oPt1.ArrayData(2)) * (oPt3.ArrayData(2) - oPt1.ArrayData(2)))
        d = ((oPt4.ArrayData(0) - oPt3.ArrayData(0)) ^ 2) + _
            ((oPt4.ArrayData(1) - oPt3.ArrayData(1)) ^ 2) + _
            ((oPt4.ArrayData(2) - oPt3.ArrayData(2)) ^ 2)

        e = ((oPt4.ArrayData(0) - oPt3.ArrayData(0)) * (oPt3.ArrayData(0) - oPt1.ArrayData(0))) + _
            ((oPt4.ArrayData(1) - oPt3.ArrayData(1)) * (oPt3.ArrayData(1) - oPt1.ArrayData(1))) + _
            ((oPt4.ArrayData(2) - oPt3.ArrayData(2)) * (oPt3.ArrayData(2) - oPt1.ArrayData(2)))
        ' a² - db is zero when the lines are parallel or a point pair coincides; then L1 and L2
        ' keep the values the caller passed in, and the two points are built from those.
        If Not ((a * a) - (d * b)) = 0 Then

            ' Cramer's rule on L1·b - L2·a = c and L1·a - L2·d = e. Worked example: P1 (0,0,0), P2
            ' (1,0,0), P3 (0.5,0,1), P4 (0.5,1,1) gives a = 0, b = 1, c = 0.5, d = 1, e = 0, so L1
            ' = 0.5 and L2 = 0.
            L1 = ((a * (e)) - (d * (c))) / ((a * a) - (d * b))
            L2 = ((b * (e)) - (a * (c))) / ((a * a) - (d * b))
        End If
        ' L1 and L2 are not clamped, so a point may lie beyond its segment; a value from 0 to 1
        ' means within it. With the example above the points are (0.5,0,0) and (0.5,0,1), one unit
        ' apart.
        oIntPt1 = CreatePoint(swMathUtil, oPt1.ArrayData(0) + (L1 * (oPt2.ArrayData(0) - oPt1.ArrayData(0))), _
                                          oPt1.ArrayData(1) + (L1 * (oPt2.ArrayData(1) - oPt1.ArrayData(1))), _
                                          oPt1.ArrayData(2) + (L1 * (oPt2.ArrayData(2) - oPt1.ArrayData(2))))
        oIntPt2 = CreatePoint(swMathUtil, oPt3.ArrayData(0) + (L2 * (oPt4.ArrayData(0) - oPt3.ArrayData(0))), _
                                          oPt3.ArrayData(1) + (L2 * (oPt4.ArrayData(1) - oPt3.ArrayData(1))), _
                                          oPt3.ArrayData(2) + (L2 * (oPt4.ArrayData(2) - oPt3.ArrayData(2))))

    End Sub

    Public Function GetDistanceBetweenPoints(ByRef oPt1 As MathPoint, ByRef oPt2 As MathPoint) As Double
        'Returns the distance between two Math Points.
        If oPt1 IsNot Nothing And oPt2 IsNot Nothing Then
            ' Euclidean distance in the points' units. Worked example: (0,0,0) and (3,4,0) give 5.
            ' If either point is Nothing the function returns its default, 0.
            GetDistanceBetweenPoints = (((oPt1.ArrayData(0) - oPt2.ArrayData(0)) ^ 2 + (oPt1.ArrayData(1) - oPt2.ArrayData(1)) ^ 2 + (oPt1.ArrayData(2) - oPt2.ArrayData(2)) ^ 2) ^ 0.5)
        End If
    End Function

    ''' <summary>
    ''' Projects oPt3 onto the segment P1P2, returns the point as oPt and the distance as the
    ''' result, and gives the unclamped line parameter through Lambda. If P1 and P2 coincide, it
    ''' returns 0 and leaves oPt and Lambda untouched.
    ''' </summary>
    Public Function GetMinimumDistanceOfPointFromLine(ByRef swMathUtil As MathUtility, ByRef oPt1 As MathPoint, ByRef oPt2 As MathPoint, ByRef oPt3 As MathPoint, ByRef oPt As MathPoint, Optional ByRef Lambda As Double = 0) As Double
        'Given two points oPt1 and oPt2 defining a line and oPt3 which is a point not on the line, oPt is a point on the line, such that the distance between oPt and oPt3 is minimum
        Dim DeNominator As Double
        Dim dblLambda As Double
        DeNominator = (oPt2.ArrayData(0) - oPt1.ArrayData(0)) ^ 2 + (oPt2.ArrayData(1) - oPt1.ArrayData(1)) ^ 2 + (oPt2.ArrayData(2) - oPt1.ArrayData(2)) ^ 2
        If Not DeNominator = 0 Then
            ' λ = u·(P3 - P1) / |u|². Worked example: P1 (0,0,0), P2 (2,0,0), P3 (3,1,0) gives λ =
            ' 6 / 4 = 1.5.
            dblLambda = (((oPt2.ArrayData(0) - oPt1.ArrayData(0)) * (oPt3.ArrayData(0) - oPt1.ArrayData(0))) + ((oPt2.ArrayData(1) - oPt1.ArrayData(1)) * (oPt3.ArrayData(1) - oPt1.ArrayData(1))) + ((oPt2.ArrayData(2) - oPt1.ArrayData(2)) * (oPt3.ArrayData(2) - oPt1.ArrayData(2)))) / DeNominator
            Lambda = dblLambda

            ' Clamping to [0, 1] turns the line distance into a segment distance: the example's λ
            ' of 1.5 becomes 1, so oPt is (2,0,0) and the distance is √2 ≈ 1.414, while Lambda
            ' still reports 1.5.
            If (dblLambda > 0) And (dblLambda < 1) Then
            Else
                If dblLambda > 1 Then
                    dblLambda = 1
                ElseIf dblLambda < 0 Then
                    dblLambda = 0
                End If
            End If
            oPt = CreatePoint(swMathUtil, oPt1.ArrayData(0) + (dblLambda * (oPt2.ArrayData(0) - oPt1.ArrayData(0))), _
                                          oPt1.ArrayData(1) + (dblLambda * (oPt2.ArrayData(1) - oPt1.ArrayData(1))), _
                                          oPt1.ArrayData(2) + (dblLambda * (oPt2.ArrayData(2) - oPt1.ArrayData(2))))
            GetMinimumDistanceOfPointFromLine = GetDistanceBetweenPoints(oPt, oPt3)
        End If
    End Function
    ''' <summary>
    ''' Reports whether any feature of the active document has strCompId either as its full name or
    ''' as its name with the last "-suffix" removed. The document and feature-name lookups run
    ''' outside the Try, so with no active document the exception reaches the caller; errors inside
    ''' the loop are swallowed and the result is whatever was found so far.
    ''' </summary>
    Public Function CheckDuplicateCompID(swApp As SldWorks, strCompId As String) As Boolean

        ' The parameter is passed by value, so trimming affects only the local copy, not the
        ' caller's string.
        strCompId = Trim(strCompId)
        Dim swModel As ModelDoc2
        Dim FeatNames() As String
        Dim varFeatNames As FeatureManager
        Dim bDupFeatFound As Boolean
        Dim i As Integer
        Dim strID As String
        Dim arrTemp() As String
        Dim CurrentFeatId As String


        swModel = swApp.ActiveDoc

        varFeatNames = swModel.FeatureManager

        bDupFeatFound = False

        FeatNames = varFeatNames.FeatureStatistics.FeatureNames

        Try
            For i = LBound(FeatNames) To UBound(FeatNames)
                CurrentFeatId = FeatNames(i)
                ' The last hyphen-separated part and its hyphen are cut off. Worked example:
                ' "A-B-7" splits into A, B and 7, and Left keeps 5 - 2 = 3 characters, "A-B". A
                ' name without a hyphen is compared whole.
                arrTemp = Split(CurrentFeatId, "-")
                If UBound(arrTemp) > 0 Then
                    strID = Left(CurrentFeatId, Len(CurrentFeatId) - (Len(arrTemp(UBound(arrTemp))) + 1))
                Else
                    strID = CurrentFeatId
                End If
                If UCaseN(strID) = UCaseN(strCompId) Then
                    bDupFeatFound = True
                    Exit For
                End If
                ' The full name is compared too, so "X-1" counts as a duplicate of the ID "X-1"
                ' here even though its stripped form is "X".
                If UCaseN(CurrentFeatId) = UCaseN(strCompId) Then
                    bDupFeatFound = True
                    Exit For
                End If

            Next

        Catch ex As Exception

        End Try

        If bDupFeatFound = False Then
            CheckDuplicateCompID = False
        Else
            CheckDuplicateCompID = True
        End If

        swModel = Nothing

    End Function
    ''' <summary>
    ''' Same suffix stripping as the overload above, but over a given array and comparing only the
    ''' stripped form. Worked example: a feature "X-1" matches the ID "X" but not the ID "X-1". A
    ''' Nothing array makes LBound fail inside the Try, so the result is False.
    ''' </summary>
    Public Function CheckDuplicateCompID(strFeatNames() As String, strCompId As String) As Boolean
        strCompId = Trim(strCompId)
        Dim bDupFeatFound As Boolean
        Dim i As Integer
        Dim strID As String
        Dim arrTemp() As String
        Dim CurrentFeatId As String

        bDupFeatFound = False

        Try
            For i = LBound(strFeatNames) To UBound(strFeatNames)
                CurrentFeatId = strFeatNames(i)
                arrTemp = Split(CurrentFeatId, "-")
                If UBound(arrTemp) > 0 Then
                    strID = Left(CurrentFeatId, Len(CurrentFeatId) - (Len(arrTemp(UBound(arrTemp))) + 1))
                Else
                    strID = CurrentFeatId
                End If
                If UCaseN(strID) = UCaseN(strCompId) Then
                    bDupFeatFound = True
                    Exit For
                End If

            Next

        Catch ex As Exception

        End Try

        If bDupFeatFound = False Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Rotates a cavity's footprint by strFPRotAngle degrees. Depending on whether the cavity is
    ''' virtual, belongs to a footprint, and which feature type and cavity version it has, it
    ''' rotates sketches about the cavity centre, adds to an angle dimension, or rewrites stored
    ''' envelope angles. Each failure shows a message and leaves through its own Exit Sub; otherwise
    ''' it ends by recording a drawing change identifier.
    ''' </summary>
    Public Sub RotateFootprintByAngle(ByRef swApp As SldWorks, ByRef partDoc As ModelDoc2, ByVal oCav As Object, ByVal strFPRotAngle As String)
        Dim RotAngle As Double
        ' An empty string and any non-numeric text both mean no rotation.
        If strFPRotAngle = "" Then
            RotAngle = 0
        Else
            If IsNumeric(Trim(strFPRotAngle)) Then

                RotAngle = Trim(strFPRotAngle)
                If RotAngle <= 0 Then
                    ' Negative angles are brought up by whole turns. Worked example: "-90" becomes
                    ' 270, then 270 · π / 180 ≈ 4.712 radians. Positive values above 360 are not
                    ' reduced.
                    While (RotAngle < 0)
                        RotAngle = RotAngle + 360
                    End While
                End If
                ' Radians are needed because sketch rotation and the system value of an angular
                ' dimension both work in radians; the virtual-cavity branches instead use
                ' strFPRotAngle in degrees.
                RotAngle = (RotAngle * Pi) / 180
            Else
                RotAngle = 0
            End If
        End If
        Dim RotationAngle As Double
        RotationAngle = RotAngle
        Dim oFeat As Feature
        Dim oDim As Dimension
        Dim oSketch As Sketch
        Dim System1 As Object
        Dim dblngTotalDimension As Double
        Dim intLockState As Integer
        Dim FPPointFP As MathPoint
        Dim IsUndercutAvl As Boolean

        Dim oCableCavities As Collection
        Dim TransFPPointFP As MathTransform
        Dim oCavStruct As CCavityStructure
        Dim oFPStructure As CCavityStructure
        oCableCavities = New Collection

        Dim oPt1 As MathPoint
        Dim oPt2 As MathPoint

        Dim oCavityData As CavityData

        oCavityData = New CavityData(swApp, oCav, , swLengthUnit_e.swMETER)
        Dim oLayoutVariables As New LayoutVariables
        Dim swUnitsOfMeasurement As swLengthUnit_e
        swUnitsOfMeasurement = oLayoutVariables.getMDToolsUnitOfMeasurement(swApp, partDoc)

        ' Every path depends on the cavity's stored data being readable; if not, the user is told
        ' it is not a valid cavity and nothing changes.
        If oCavityData.PrepareCavityForRead() Then
            ' This branch handles a cavity that is not part of a footprint: no footprint ID, or
            ' the footprint flag is off.
            If oCavityData.FootPrintID = "" Or Not oCavityData.IsFootPrint Then
                If oCavityData.IsVirtual Then
                    ' Free9 is replaced by an empty string when Nothing so the blank test below
                    ' cannot fail; for a virtual cavity the rotation happens only when Free9 is
                    ' non-blank, and Free9 is later passed to CreateEnvelope.
                    If oCavityData.Free9 Is Nothing Then
                        oCavityData.Free9 = String.Empty
                    End If
                    If Not oCavityData.Free9 = String.Empty And Not oCavityData.Free9.Trim() = "" Then
                        ' Delete virtual cavity assembly envelope.
                        Dim cavityName As String = oCavityData.CavityID
                        ' The old virtual envelope is deleted before the stored angle changes and
                        ' a new one is created afterwards from the updated cavity.
                        Dim deleteEnvelope As New VESTAssyEnvelope980.DeleteEnvelope(swApp, partDoc, swUnitsOfMeasurement)
                        deleteEnvelope.DeleteVirtualEnvelopeBeforeRotation(swApp, partDoc, oCavityData.swFeature)
                        ' rotate Virtual cavity.
                        Dim angle As Double
                        ' Angles here are in degrees. Worked example: if the stored angle and the
                        ' requested angle evaluate to 300 and 90, the sum 390 Mod 360 gives 30; a
                        ' negative sum keeps its sign under Mod.
                        angle = MOrificePlug.evaluateCircleDia(oCavityData.FPEnvelopeAngle)

                        angle += MOrificePlug.evaluateCircleDia(strFPRotAngle)
                        angle = angle Mod 360
                        oCavityData.FPEnvelopeAngle = angle
                        oCavityData.Update(True)
                        ' create assembly envelope.
                        Dim feature As Feature = oLayoutVariables.GetCavityWithGUID(swApp, cavityName)
                        oCavityData = New CavityData(swApp, feature, , swLengthUnit_e.swMETER)
                        Dim createEnvelope As New VESTAssyEnvelope980.CreateEnvelope(swApp, partDoc, swUnitsOfMeasurement)
                        createEnvelope.CreateEnvelope(feature, oCavityData.Free9, True, False)
                        deleteEnvelope = Nothing
                        createEnvelope = Nothing
                    End If
                Else
                    ' An advanced-hole cavity rotates its envelope sketch about the cavity centre
                    ' and returns at once, without recording a change identifier; if the centre or
                    ' sketch cannot be found it continues to the assembly-envelope step below.
                    If oCavityData.swFeature.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then

                        Dim ptCenter As MathPoint
                        If oCavityData.CavityCenterModelCord(ptCenter) Then
                            oSketch = oCavityData.GetEnvelopeSketch(oCavityData.swFeature)
                            If Not oSketch Is Nothing Then
                                ' The centre is first found in model coordinates and then mapped
                                ' into the sketch's own coordinates, because SketchModifyRotate
                                ' takes a centre in the sketch's 2D plane.
                                ptCenter = ptCenter.MultiplyTransform(oSketch.ModelToSketchTransform)
                                oFeat = oSketch
                                ' Select2 with Append False clears any earlier selection, so
                                ' SketchModifyRotate acts on this sketch alone.
                                oFeat.Select2(False, 0)
                                partDoc.SketchModifyRotate(ptCenter.ArrayData(0), ptCenter.ArrayData(1), RotationAngle)
                                oSketch = Nothing
                                oFeat = Nothing
                                oCavityData = Nothing
                                ptCenter = Nothing
                                Exit Sub
                            End If
                        End If

                    Else

                        If oCavityData.GetCavityOffsetSketch(oSketch) Then

                            oFeat = oSketch

                            ' The FPEnvelopeAngle field holds the name of the angle dimension on
                            ' the offset sketch; its current system value is read in radians.
                            oDim = oFeat.Parameter(oCavityData.FPEnvelopeAngle)
                            System1 = oDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                            oSketch = Nothing
                            oFeat = Nothing
                        End If
                        ' oDim stays Nothing when the offset sketch was not found, which is
                        ' reported as a missing footprint dimension.
                        If oDim Is Nothing Then
                            MsgBox(resManager.GetString("FootprintDimensionParameterDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                            oDim = Nothing
                            oFeat = Nothing
                            oSketch = Nothing
                            TransFPPointFP = Nothing
                            oCavStruct = Nothing
                            oFPStructure = Nothing
                            oCableCavities = Nothing
                            oPt1 = Nothing
                            oPt2 = Nothing
                            oCavityData = Nothing
                            Exit Sub
                        Else
                            ' The radian rotation is added to the current angle. Worked example:
                            ' 0.5236 plus π/2 gives about 2.094 radians, i.e. 30° becomes 120°.
                            dblngTotalDimension = System1(0) + RotAngle
                            intLockState = oDim.SetSystemValue3(dblngTotalDimension, swInConfigurationOpts_e.swThisConfiguration, "")
                            ' A return status of 0 is treated as success; any other status is
                            ' reported and the routine stops.
                            If intLockState = 0 Then
                            Else
                                MsgBox(resManager.GetString("ErrorInChangingFootprintRotationAngleParameter"), vbCritical, DIALOGBOXCAPTION)
                                oDim = Nothing
                                oFeat = Nothing
                                oSketch = Nothing
                                TransFPPointFP = Nothing
                                oCavStruct = Nothing
                                oFPStructure = Nothing
                                oCableCavities = Nothing
                                oPt1 = Nothing
                                oPt2 = Nothing
                                oCavityData = Nothing
                                Exit Sub
                            End If
                        End If
                    End If
                    If oCavityData.CavityCenterModelCord(FPPointFP) Then
                        Dim swSketch As Sketch
                        ' When an assembly envelope sketch exists it is rotated too; without one,
                        ' the change identifier is recorded here and the routine returns instead
                        ' of rotating.
                        If oCavityData.GetAssyEnvelopeSketch(swSketch) Then
                        Else
                            oCableCavities = oCavityData.GetUndercutsAttachedWithThisCavity()
                            If oCableCavities.Count > 0 Then
                                IsUndercutAvl = True
                            Else
                                IsUndercutAvl = False
                            End If
                            ' The flags passed are whether Free6 is "1", whether AngleBeta
                            ' evaluates above 0, and whether any undercut is attached to the
                            ' cavity.
                            DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, 10, True, IIf(oCavityData.Free6 = "1", True, False), IIf(EvaluateToDoubleT(oCavityData.AngleBeta) > 0, True, False), False, False, IsUndercutAvl, False, False)

                            oDim = Nothing
                            oFeat = Nothing
                            oSketch = Nothing
                            TransFPPointFP = Nothing
                            oCavStruct = Nothing
                            oFPStructure = Nothing
                            oCableCavities = Nothing
                            oPt1 = Nothing
                            oPt2 = Nothing
                            oCavityData = Nothing
                            Exit Sub
                        End If
                        FPPointFP = FPPointFP.MultiplyTransform(swSketch.ModelToSketchTransform)
                        oFeat = swSketch
                        oFeat.Select2(False, 0)

                        partDoc.SketchModifyRotate(FPPointFP.ArrayData(0), FPPointFP.ArrayData(1), RotationAngle)
                        ' The inverse transform brings the point back to model coordinates after
                        ' rotation; the point is not used again in this branch.
                        FPPointFP = FPPointFP.MultiplyTransform(swSketch.ModelToSketchTransform.Inverse)
                        oFeat = Nothing
                    Else
                        MsgBox(resManager.GetString("CavityCenterpointDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                        oDim = Nothing
                        oFeat = Nothing
                        oSketch = Nothing
                        TransFPPointFP = Nothing
                        oCavStruct = Nothing
                        oFPStructure = Nothing
                        oCableCavities = Nothing
                        oPt1 = Nothing
                        oPt2 = Nothing
                        oCavityData = Nothing
                        Exit Sub
                    End If
                End If
            Else
                ' Footprint members: the rotation is applied to the footprint's parent cavity,
                ' whether virtual or not.
                If oCavityData.IsVirtual Then
                    If oCavityData.GetFootPrintParentCavity(oFeat) Then
                        If objMDToolsBrowser IsNot Nothing Then
                            ' Browser updates are deferred while the footprint is rewritten and
                            ' released again, followed by one refresh, after the suppression step
                            ' below.
                            objMDToolsBrowser.differUpdate = True
                        End If
                        ' From here oCavityData is the parent cavity, and the final
                        ' change-identifier step also uses the parent.
                        oCavityData = New CavityData(swApp, oFeat, , swLengthUnit_e.swMETER)
                        Dim angle As Double
                        angle = MOrificePlug.evaluateCircleDia(oCavityData.FPEnvelopeAngle)
                        angle += MOrificePlug.evaluateCircleDia(strFPRotAngle)
                        ' Same degree arithmetic as the non-footprint virtual case: stored angle
                        ' plus requested angle, Mod 360.
                        angle = angle Mod 360
                        oCavityData.FPEnvelopeAngle = angle
                        TransFPPointFP = Nothing
                        oCavStruct = New CCavityStructure
                        Dim oFPCabCavsStructs As CCavityStructs
                        If oCavityData.PrepareCavityForRead Then
                            ' The parent is copied into a structure and, for a footprint, each
                            ' member cavity into its own structure, so RotateFootprint can rewrite
                            ' them together.
                            CopyDataInStructureFromCavity(oCavityData, oCavStruct, False, False)

                            If oCavityData.IsFootPrint Then
                                oFPCabCavsStructs = New CCavityStructs
                                PopulateFPDataNew(swApp, partDoc, oCavityData, oFPCabCavsStructs, swUnitsOfMeasurement, False, False)
                            End If
                        End If

                        Dim oFPCabCavs() As CCavityStructure
                        ' oFPCabCavs stays Nothing when there are no member structures or the
                        ' parent is not flagged as a footprint, and RotateFootprint then receives
                        ' Nothing for the members.
                        If oFPCabCavsStructs IsNot Nothing Then

                            If oCavStruct.IsFootPrint Then
                                Dim i As Integer
                                Dim ncount As Integer
                                ncount = oFPCabCavsStructs.Count
                                For i = 1 To ncount
                                    Dim oStrct As New CCavityStructure
                                    oStrct = oFPCabCavsStructs.Item(i)
                                    ' The array grows by one element per member, so after the loop
                                    ' it holds exactly ncount structures at indices 0 to ncount -
                                    ' 1.
                                    ReDim Preserve oFPCabCavs(i - 1)

                                    ' Each member is tied to the parent through its CavityID and
                                    ' given the new angle before being passed on.
                                    oStrct.FootPrintID = oCavStruct.CavityID
                                    Call changePortInformation(oStrct)
                                    oStrct.FPEnvelopeAngle = angle
                                    oFPCabCavs(i - 1) = oStrct
                                Next i
                            End If

                        End If

                        Call changePortInformation(oCavStruct)
                        ' The parent names itself as its own footprint, and it is this equality of
                        ' CavityID and FootPrintID that the later loop uses to tell the parent
                        ' from its members.
                        oCavStruct.FootPrintID = oCavStruct.CavityID
                        oCavStruct.ComponentID = oCavityData.ComponentID
                        oCavStruct.FPEnvelopeAngle = angle
                        ' RotateFootprint gets the parent and member structures with the new angle
                        ' already set in each one.
                        oCavityData.RotateFootprint(oCavStruct, oFPCabCavs)
                        Try
                            ' With stored manifold data, cavities with ports but a blank first
                            ' port net name are suppressed and drawn as circles; without it,
                            ' members whose Free7 is "FALSE" are. Any exception, for example when
                            ' the member collection is Nothing, is swallowed.
                            Dim strManfiFestData As String = GetStoredManifoldDataHI(partDoc)
                            If Not (strManfiFestData = String.Empty) Then
                                If oCavStruct.IsFootPrint Then
                                    ' The parent is tested first, then every member with the same
                                    ' rule, skipping any whose CavityID is blank.
                                    If oCavStruct.NumberofPorts > 0 Then
                                        If oCavStruct.Port1NetName.Trim() = "" Then
                                            If Not oCavStruct.CavityID.Trim() = "" Then
                                                mdlFunctions.SupressCavityAndDrawSuppressedCircle(swApp, partDoc, oCavStruct.CavityID)
                                            End If
                                        End If
                                    End If

                                    Dim nCount As Integer
                                    Dim i As Integer
                                    nCount = oFPCabCavsStructs.Count
                                    For i = 1 To nCount
                                        If oFPCabCavsStructs.Item(i).NumberofPorts > 0 Then
                                            If oFPCabCavsStructs.Item(i).Port1NetName.Trim() = "" Then
                                                If Not oFPCabCavsStructs.Item(i).CavityID.Trim() = "" Then
                                                    mdlFunctions.SupressCavityAndDrawSuppressedCircle(swApp, partDoc, oFPCabCavsStructs.Item(i).CavityID)
                                                End If
                                            End If
                                        End If
                                    Next i
                                End If
                            Else
                                Dim nCount As Integer
                                Dim i As Integer
                                nCount = oFPCabCavsStructs.Count
                                For i = 1 To nCount
                                    ' Compared after ToUpperInvariant and Trim, so "false" and "
                                    ' False " also lead to suppression.
                                    If oFPCabCavsStructs.Item(i).Free7.ToUpperInvariant.Trim() = "FALSE" Then
                                        If Not oFPCabCavsStructs.Item(i).CavityID.Trim() = "" Then
                                            mdlFunctions.SupressCavityAndDrawSuppressedCircle(swApp, partDoc, oFPCabCavsStructs.Item(i).CavityID)
                                        End If
                                    End If
                                Next i

                            End If
                        Catch ex As Exception

                        End Try

                        If objMDToolsBrowser IsNot Nothing Then
                            objMDToolsBrowser.differUpdate = False
                        End If

                        If objMDToolsBrowser IsNot Nothing Then

                            ' The refresh follows resetting differUpdate, so the browser rebuilds
                            ' once with the rotated footprint.
                            objMDToolsBrowser.UpdateBrowser()

                        End If
                    End If
                Else
                    ' A non-virtual footprint member also acts on its parent; if the parent cannot
                    ' be found, an error is shown and nothing changes.
                    If oCavityData.GetFootPrintParentCavity(oFeat) Then
                        If Not oFeat Is Nothing Then
                            oCavityData = New CavityData(swApp, oFeat, , swLengthUnit_e.swMETER)
                        End If

                        'Note: If Assy Envelope do not match then update assy envelope. currently assuming that in the case of 2006 version part will not have updated dim.But this may not be true in some part
                        If oFeat.GetTypeName.ToUpperInvariant() = "AdvHoleWzd".ToUpperInvariant() Or EvaluateToDoubleT(oCavityData.CavityVersion) >= 6 Then
                            ' This path serves parents that are advanced-hole features or have a
                            ' stored CavityVersion of 6 or more; older parents take the
                            ' dimension-based path further down.
                            If oCavityData.PrepareCavityForRead Then
                                ' Without an offset sketch the sketch rotations are skipped, but
                                ' the stored angles below are still updated.
                                If oCavityData.GetCavityOffsetSketch(oSketch) Then
                                    Dim oFPSelectionSketch As Sketch
                                    Dim oFPEnvelopeSketch As Sketch
                                    Dim oFeature As Feature
                                    If oCavityData.GetFootPrintSelectionSketch(oFPSelectionSketch) Then
                                        ' The centre is fetched afresh in model coordinates for
                                        ' each sketch, since each sketch has its own
                                        ' model-to-sketch transform.
                                        If oCavityData.CavityCenterModelCord(FPPointFP) Then
                                            FPPointFP = FPPointFP.MultiplyTransform(oFPSelectionSketch.ModelToSketchTransform)
                                            oFeature = oFPSelectionSketch
                                            oFeature.Select2(False, 0)
                                            partDoc.SketchModifyRotate(FPPointFP.ArrayData(0), FPPointFP.ArrayData(1), RotationAngle)
                                        Else
                                            MsgBox(resManager.GetString("CavityCenterpointDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                            oFeat = Nothing
                                            oSketch = Nothing
                                            oFPSelectionSketch = Nothing
                                            oCavityData = Nothing
                                            TransFPPointFP = Nothing
                                            FPPointFP = Nothing
                                            Exit Sub
                                        End If
                                    Else
                                        MsgBox(resManager.GetString("FootprintSketchDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                        oFeat = Nothing
                                        oSketch = Nothing
                                        oFPSelectionSketch = Nothing
                                        oCavityData = Nothing
                                        TransFPPointFP = Nothing
                                        Exit Sub
                                    End If
                                    ' The envelope sketch is optional here: if it is missing,
                                    ' nothing is rotated for it and no error is shown.
                                    If oCavityData.GetFootPrintEnvelopeSketch(oFPEnvelopeSketch) Then
                                        If oCavityData.CavityCenterModelCord(FPPointFP) Then
                                            FPPointFP = FPPointFP.MultiplyTransform(oFPEnvelopeSketch.ModelToSketchTransform)
                                            oFeature = oFPEnvelopeSketch
                                            oFeature.Select2(False, 0)
                                            partDoc.SketchModifyRotate(FPPointFP.ArrayData(0), FPPointFP.ArrayData(1), RotationAngle)

                                        Else
                                            MsgBox(resManager.GetString("CavityCenterpointDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                            oFeat = Nothing
                                            oFeature = Nothing
                                            oFPEnvelopeSketch = Nothing
                                            oSketch = Nothing
                                            oFPSelectionSketch = Nothing
                                            oCavityData = Nothing
                                            TransFPPointFP = Nothing
                                            FPPointFP = Nothing
                                            Exit Sub
                                        End If
                                    End If
                                End If

                                ' strAngle stays Nothing except for the RevCut case of version 6
                                ' or more, and the member loop below checks this to choose how to
                                ' update each cavity.
                                Dim strAngle As String = Nothing

                                ' For every parent except a RevCut of version 6 or more, the
                                ' parent's stored angle is set to the corrected sum of its current
                                ' and requested angles and saved.
                                If Not (oFeat.GetTypeName.ToUpperInvariant() = "RevCut".ToUpperInvariant() And EvaluateToDoubleT(oCavityData.CavityVersion) >= 6) Then

                                    oCavityData.FPEnvelopeAngle = oCavityData.GetCorrectFPEnvelopeAngle((MOrificePlug.evaluateCircleDia(oCavityData.FPEnvelopeAngle) + MOrificePlug.evaluateCircleDia(strFPRotAngle)), True)
                                    oCavityData.Update(True)
                                Else
                                    ' FPAngle returns degrees as a Double; assigning it to a
                                    ' String converts it to text, which is parsed again in the
                                    ' loop below.
                                    strAngle = FPAngle(oCavityData)
                                End If
                                Dim oCavColl As New Collection

                                ' The loop covers every cavity of the footprint, the parent
                                ' included.
                                oCavityData.GetAllCavitiesOfFootprint(oCavColl)

                                If oCavColl IsNot Nothing Then

                                    If oCavColl.Count > 0 Then

                                        Dim oCavityData1 As CavityData

                                        For i As Short = 1 To oCavColl.Count

                                            oCavityData1 = New CavityData(swApp, oCavColl(i), , swLengthUnit_e.swMETER)
                                            If oCavityData1.PrepareCavityForRead Then
                                                If strAngle IsNot Nothing Then
                                                    ' Members get the corrected sum of the parent's
                                                    ' dimension angle and the requested angle; the
                                                    ' parent itself, whose CavityID equals its
                                                    ' FootPrintID, has its angle dimension raised by the
                                                    ' radian rotation instead.
                                                    If Not oCavityData1.CavityID = oCavityData1.FootPrintID Then
                                                        oCavityData1.FPEnvelopeAngle = oCavityData.GetCorrectFPEnvelopeAngle((MOrificePlug.evaluateCircleDia(strAngle) + MOrificePlug.evaluateCircleDia(strFPRotAngle)), True)
                                                        oCavityData1.Update(True)
                                                    Else
                                                        If oCavityData1.GetCavityOffsetSketch(oSketch) Then

                                                            oFeat = oSketch

                                                            oDim = oFeat.Parameter(oCavityData1.FPEnvelopeAngle)
                                                            System1 = oDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                                                            oSketch = Nothing
                                                            oFeat = Nothing

                                                        End If
                                                        If Not oDim Is Nothing Then
                                                            dblngTotalDimension = System1(0) + RotAngle

                                                            intLockState = oDim.SetSystemValue3(dblngTotalDimension, swInConfigurationOpts_e.swThisConfiguration, "")
                                                            If intLockState = 0 Then
                                                            Else
                                                                ' A failed dimension update ends the routine without
                                                                ' a message and skips the remaining cavities and the
                                                                ' change identifier.
                                                                Exit Sub
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    ' Without strAngle, every cavity of the footprint
                                                    ' simply copies the parent's updated stored angle.
                                                    oCavityData1.FPEnvelopeAngle = oCavityData.FPEnvelopeAngle
                                                    oCavityData1.Update(True)

                                                End If
                                            End If

                                        Next i
                                    End If
                                End If

                            Else
                                MsgBox(resManager.GetString("NotAValidMdtoolsCavity"), vbCritical, DIALOGBOXCAPTION)
                                oDim = Nothing
                                oFeat = Nothing
                                oSketch = Nothing
                                TransFPPointFP = Nothing
                                oCavStruct = Nothing
                                oFPStructure = Nothing
                                oCableCavities = Nothing
                                oPt1 = Nothing
                                oPt2 = Nothing
                                oCavityData = Nothing
                                Exit Sub
                            End If

                        Else
                            ' Older footprints rotate by changing the parent's angle dimension and
                            ' then turning the envelope, selection and assembly sketches about the
                            ' centre.
                            oCavityData = New CavityData(swApp, oFeat, , swLengthUnit_e.swMETER)
                            If oCavityData.PrepareCavityForRead Then

                                If oCavityData.GetCavityOffsetSketch(oSketch) Then

                                    oFeat = oSketch

                                    ' As in the non-footprint path, the dimension name comes from
                                    ' FPEnvelopeAngle and its value is in radians.
                                    oDim = oFeat.Parameter(oCavityData.FPEnvelopeAngle)
                                    System1 = oDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                                    oSketch = Nothing
                                    oFeat = Nothing
                                End If

                                If oDim Is Nothing Then
                                    MsgBox(resManager.GetString("FootprintDimensionParameterDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                    oDim = Nothing
                                    oFeat = Nothing
                                    oSketch = Nothing
                                    TransFPPointFP = Nothing
                                    oCavStruct = Nothing
                                    oFPStructure = Nothing
                                    oCableCavities = Nothing
                                    oPt1 = Nothing
                                    oPt2 = Nothing
                                    oCavityData = Nothing
                                    Exit Sub
                                Else
                                    dblngTotalDimension = System1(0) + RotAngle

                                    intLockState = oDim.SetSystemValue3(dblngTotalDimension, swInConfigurationOpts_e.swThisConfiguration, "")
                                    If intLockState = 0 Then
                                    Else
                                        MsgBox(resManager.GetString("ErrorInChangingFootprintRotationAngleParameter"), vbCritical, DIALOGBOXCAPTION)
                                        oDim = Nothing
                                        oFeat = Nothing
                                        oSketch = Nothing
                                        TransFPPointFP = Nothing
                                        oCavStruct = Nothing
                                        oFPStructure = Nothing
                                        oCableCavities = Nothing
                                        oPt1 = Nothing
                                        oPt2 = Nothing
                                        oCavityData = Nothing
                                        Exit Sub
                                    End If
                                End If

                                If oCavityData.CavityCenterModelCord(FPPointFP) Then

                                    If oCavityData.GetFootPrintEnvelopeSketch(oSketch) Then

                                    Else
                                        ' Cleared explicitly because the failed lookup may have
                                        ' left a value in the ByRef argument, and the test below
                                        ' relies on Nothing to skip the envelope rotation.
                                        oSketch = Nothing
                                    End If

                                    If oSketch IsNot Nothing Then
                                        FPPointFP = FPPointFP.MultiplyTransform(oSketch.ModelToSketchTransform)

                                        oFeat = oSketch
                                        oFeat.Select2(False, 0)

                                        partDoc.SketchModifyRotate(FPPointFP.ArrayData(0), FPPointFP.ArrayData(1), RotationAngle)
                                        ' Brought back to model coordinates so that the next
                                        ' sketch's transform, applied below, starts from model
                                        ' space again.
                                        FPPointFP = FPPointFP.MultiplyTransform(oSketch.ModelToSketchTransform.Inverse)

                                    End If

                                    ' Unlike the envelope sketch, the selection sketch is
                                    ' required; without it an error is shown and the routine stops
                                    ' after the dimension has already been changed.
                                    If oCavityData.GetFootPrintSelectionSketch(oSketch) Then

                                    Else
                                        MsgBox(resManager.GetString("FootprintSketchDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                        oDim = Nothing
                                        oFeat = Nothing
                                        oSketch = Nothing
                                        TransFPPointFP = Nothing
                                        oCavStruct = Nothing
                                        oFPStructure = Nothing
                                        oCableCavities = Nothing
                                        oPt1 = Nothing
                                        oPt2 = Nothing
                                        oCavityData = Nothing
                                        Exit Sub
                                    End If
                                    FPPointFP = FPPointFP.MultiplyTransform(oSketch.ModelToSketchTransform)

                                    oFeat = oSketch
                                    oFeat.Select2(False, 0)

                                    partDoc.SketchModifyRotate(FPPointFP.ArrayData(0), FPPointFP.ArrayData(1), RotationAngle)

                                    ' Without an assembly envelope sketch, the change identifier
                                    ' is recorded here and the routine returns instead of rotating
                                    ' that sketch.
                                    If Not oCavityData.GetAssyEnvelopeSketch(oSketch) Then
                                        oCableCavities = oCavityData.GetUndercutsAttachedWithThisCavity()
                                        If oCableCavities.Count > 0 Then
                                            IsUndercutAvl = True
                                        Else
                                            IsUndercutAvl = False
                                        End If
                                        DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, 10, True, IIf(oCavityData.Free6 = "1", True, False), IIf(EvaluateToDoubleT(oCavityData.AngleBeta) > 0, True, False), False, False, IsUndercutAvl, False, False)

                                        oDim = Nothing
                                        oFeat = Nothing
                                        oSketch = Nothing
                                        TransFPPointFP = Nothing
                                        oCavStruct = Nothing
                                        oFPStructure = Nothing
                                        oCableCavities = Nothing
                                        oPt1 = Nothing
                                        oPt2 = Nothing
                                        oCavityData = Nothing
                                        Exit Sub
                                    End If
                                    FPPointFP = FPPointFP.MultiplyTransform(oSketch.ModelToSketchTransform)

                                    oFeat = oSketch
                                    oFeat.Select2(False, 0)

                                    partDoc.SketchModifyRotate(FPPointFP.ArrayData(0), FPPointFP.ArrayData(1), RotationAngle)
                                    FPPointFP = FPPointFP.MultiplyTransform(oSketch.ModelToSketchTransform.Inverse)


                                Else
                                    MsgBox(resManager.GetString("CavityCenterpointDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                    oDim = Nothing
                                    oFeat = Nothing
                                    oSketch = Nothing
                                    TransFPPointFP = Nothing
                                    oCavStruct = Nothing
                                    oFPStructure = Nothing
                                    oCableCavities = Nothing
                                    oPt1 = Nothing
                                    oPt2 = Nothing
                                    oCavityData = Nothing
                                    Exit Sub
                                End If

                            Else
                                MsgBox(resManager.GetString("NotAValidMdtoolsCavity"), vbCritical, DIALOGBOXCAPTION)
                                oDim = Nothing
                                oFeat = Nothing
                                oSketch = Nothing
                                TransFPPointFP = Nothing
                                oCavStruct = Nothing
                                oFPStructure = Nothing
                                oCableCavities = Nothing
                                oPt1 = Nothing
                                oPt2 = Nothing
                                oCavityData = Nothing
                                Exit Sub
                            End If

                        End If

                    Else
                        MsgBox(resManager.GetString("ErrorInAccessingParentCavity"), vbCritical, DIALOGBOXCAPTION)
                        oDim = Nothing
                        oFeat = Nothing
                        oSketch = Nothing
                        TransFPPointFP = Nothing
                        oCavStruct = Nothing
                        oFPStructure = Nothing
                        oCableCavities = Nothing
                        oPt1 = Nothing
                        oPt2 = Nothing
                        oCavityData = Nothing
                        Exit Sub
                    End If
                End If

            End If
        Else
            MsgBox(resManager.GetString("NotAValidMdtoolsCavity"), vbCritical, DIALOGBOXCAPTION)
            oDim = Nothing
            oFeat = Nothing
            oSketch = Nothing
            TransFPPointFP = Nothing
            oCavStruct = Nothing
            oFPStructure = Nothing
            oCableCavities = Nothing
            oPt1 = Nothing
            oPt2 = Nothing
            oCavityData = Nothing
            Exit Sub
        End If
        ' The undercut check is repeated here, because earlier checks only ran on early-exit
        ' paths.
        oCableCavities = oCavityData.GetUndercutsAttachedWithThisCavity()
        If oCableCavities.Count > 0 Then
            IsUndercutAvl = True
        Else
            IsUndercutAvl = False
        End If

        ' The same flags as on the early paths: Free6 equal to "1", AngleBeta above 0, and whether
        ' undercuts exist.
        DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, 10, True, IIf(oCavityData.Free6 = "1", True, False), IIf(EvaluateToDoubleT(oCavityData.AngleBeta) > 0, True, False), False, False, IsUndercutAvl, False, False)

        oDim = Nothing
        oFeat = Nothing
        oSketch = Nothing
        TransFPPointFP = Nothing
        oCavStruct = Nothing
        oFPStructure = Nothing
        oCableCavities = Nothing
        oPt1 = Nothing
        oPt2 = Nothing
        oCavityData = Nothing
    End Sub
    ''' <summary>
    ''' Reads the footprint angle dimension on the parent's offset sketch, converts it from radians
    ''' to degrees and returns it corrected by GetCorrectFPEnvelopeAngle. A missing name, sketch,
    ''' dimension or value gives 0 before correction; an exception gives the default 0 without
    ''' correction.
    ''' </summary>
    Private Function FPAngle(ByVal oCavity As CavityData) As Double
        Try
            Dim _FPAngle As Double = 0


            Dim oFeat As Feature
            Dim oSketch As Sketch
            Dim oDim As Dimension

            Dim angleName As String = oCavity.FPEnvelopeAngle
            'If footprint has no angle, use the default value
            If angleName = "" Then
                _FPAngle = 0
            Else
                If oCavity.GetParentCavityOffsetSketchForFootPrint(oSketch) Then

                    oFeat = oSketch
                    oDim = oFeat.Parameter(angleName)
                    If Not oDim Is Nothing Then
                        Dim System1 As Object
                        System1 = oDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                        If Not IsNothing(System1) Then
                            ' Worked example: a system value of 0.5236 radians gives 0.5236 · 180
                            ' / π ≈ 30 degrees.
                            _FPAngle = (System1(0) * 180) / Math.PI
                        Else
                            _FPAngle = 0
                        End If
                    Else
                        _FPAngle = 0
                    End If

                Else
                    _FPAngle = 0
                End If
                oSketch = Nothing
                oFeat = Nothing
                oDim = Nothing
            End If
            FPAngle = oCavity.GetCorrectFPEnvelopeAngle(_FPAngle, True)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Builds a rotation about the z axis through the origin of whatever frame the transform is
    ''' later applied to. Worked example: 90 degrees becomes π/2 radians, a quarter turn
    ''' counter-clockwise when looking down the +z axis.
    ''' </summary>
    Public Function GetTransformationForFootprintRotation(ByVal swApp As SldWorks, ByVal FPRotationAngle As Double) As MathTransform
        Dim AxisPt(2) As Double
        Dim p As Object
        FPRotationAngle = FPRotationAngle * Math.PI / 180
        p = CType(swApp.GetMathUtility, MathUtility).CreatePoint(AxisPt)
        GetTransformationForFootprintRotation = CType(swApp.GetMathUtility, MathUtility).CreateTransformRotateAxis(p, CreateVector(swApp.GetMathUtility, 0, 0, 1), FPRotationAngle)

    End Function
    ''' <summary>
    ''' Looks a feature up by a numeric ID string. Empty, whitespace-only or non-numeric text gives
    ''' Nothing, as does an ID with no matching feature.
    ''' </summary>
    Private Function GetFeature(ByVal FeatureID As String, ByVal oPartDoc As ModelDoc2) As Feature
        If Not (FeatureID.Trim() = "") Then
            If (IsNumeric(FeatureID)) Then
                Dim oFeature As Feature
                Dim swPartDoc As PartDoc
                swPartDoc = oPartDoc
                ' CInt rounds to the nearest integer with ties to even, so "12.6" looks up 13 and
                ' "12.5" looks up 12.
                oFeature = swPartDoc.FeatureById(CInt(FeatureID))
                If Not oFeature Is Nothing Then
                    GetFeature = oFeature
                Else
                    GetFeature = Nothing
                End If
            Else
                GetFeature = Nothing
            End If
        Else
            GetFeature = Nothing
        End If
    End Function

    ''' <summary>
    ''' Walks the circle steps from 0 upward and returns the diameter at the given depth,
    ''' interpolating along a tapered step. A depth of 0, a Nothing cavity, or a depth beyond the
    ''' last step returns the default 0. Depths of steps 1 to 11 are measured from step 0's depth;
    ''' steps 0 and 12 use their own depth as is.
    ''' </summary>
    Public Function GetCavityDiaAtDepth(ByRef oCavData As CavityData, ByVal Depth As Double) As Double
        Dim FaceAngle As Short
        Dim k As Short
        Dim CircleDepth As Double
        If Not Depth = 0 Then
            If Not oCavData Is Nothing Then

                FaceAngle = 0

                Dim bLoopFlag As Boolean
                bLoopFlag = True


                ' FaceAngle is the current step index; the walk stops on a hit or once the index
                ' passes 12.
                While (bLoopFlag = True And FaceAngle <= 12)
                    ' k is the next step with a non-zero diameter. Steps whose diameter evaluates
                    ' to 0 are skipped, so the taper runs straight to step k. With no step after
                    ' this one (step 12, or a lone step 0) k is 13 and the walk ends after it.
                    k = FaceAngle + 1
                    While (k <= 12 AndAlso MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(k)) = 0)
                        k = k + 1
                    End While
                    ' Depth offsets do not include the taper lengths added below: step n's flat
                    ' section ends at depth(n) + depth(0), whatever the cones before it added.
                    If FaceAngle = 0 Or FaceAngle = 12 Then
                        CircleDepth = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(FaceAngle))
                    Else
                        CircleDepth = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(FaceAngle)) + MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(0))
                    End If

                    ' Inside the straight section the step's own diameter is returned. Worked
                    ' example: step 0 with diameter 20 and depth 10 gives 20 for a depth of 8.
                    If Depth <= CircleDepth Then
                        GetCavityDiaAtDepth = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(FaceAngle))
                        bLoopFlag = False
                    End If

                    If bLoopFlag = True Then


                        ' A 90-degree step angle means a square shoulder with no taper, so nothing
                        ' is added and the walk goes straight to the next step.
                        If Not MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(FaceAngle)) = 90 Then
                            If Not FaceAngle = 12 Then
                                ' The taper length is half the diameter drop over tan(angle).
                                ' Worked example: from 20 down to 10 at 45 degrees adds (20 - 10)
                                ' / (2 · 1) = 5, so the taper of step 0 runs from depth 10 to 15.
                                CircleDepth = CircleDepth + ((MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(FaceAngle)) - MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(k))) / (2 * Math.Tan(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(FaceAngle)) * Pi / 180)))
                            Else
                                ' Step 12 tapers to a point, so the whole diameter is used:
                                ' diameter 10 at 45 degrees adds 5.
                                CircleDepth = CircleDepth + (MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(FaceAngle)) / (2 * Math.Tan(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(FaceAngle)) * Pi / 180)))
                            End If
                            If Depth <= CircleDepth Then
                                If Not FaceAngle = 12 Then
                                    ' Linear interpolation inside the taper. Worked example
                                    ' continuing above: at depth 12 the diameter is 10 + 2 · (15 -
                                    ' 12) · 1 = 16.
                                    GetCavityDiaAtDepth = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(k)) + (2 * (CircleDepth - Depth) * (Math.Tan(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(FaceAngle)) * Pi / 180)))
                                Else
                                    GetCavityDiaAtDepth = (2 * (CircleDepth - Depth) * (Math.Tan(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(FaceAngle)) * Pi / 180)))
                                End If

                                bLoopFlag = False
                            End If
                        End If
                    End If
                    ' Moving to k skips the zero-diameter steps; when k is 13 the loop condition
                    ' ends the walk with no value assigned.
                    If bLoopFlag = True Then
                        FaceAngle = k
                    End If
                End While

            End If
        End If
    End Function
    ''' <summary>
    ''' Filters a key press for a positive decimal field by setting the ByRef KeyAscii to 0 for
    ''' rejected keys; the caller must pass that value on for the key to be dropped. Digits, '.',
    ''' ',' and a few control codes pass; everything else, including '-' and spaces, is rejected.
    ''' </summary>
    Public Sub FloatPositiveFeild_onkeyPress(ByRef KeyAscii As Short, ByVal textBoxFeild As System.Windows.Forms.TextBox)

        ' This procedure is called when a key is pressed.
        ' Disallows non numeric values and a second decimal separator.
        Dim strText As String
        strText = Trim(textBoxFeild.Text)
        ' Each separator is checked only against existing copies of itself, so text may contain
        ' one '.' and one ',' at the same time.
        If KeyAscii = Asc(".") Or KeyAscii = Asc(",") Or (KeyAscii >= Asc("0") And KeyAscii <= Asc("9")) Then
            If KeyAscii = Asc(".") Then
                If InStr(strText, ".") > 0 Then
                    ' A repeated separator is allowed only when the whole text is selected,
                    ' because typing then replaces the old text. Worked example: "3.5" with
                    ' nothing selected rejects a further '.', while with all of it selected '.' is
                    ' accepted.
                    If textBoxFeild.SelectedText = textBoxFeild.Text Then
                    Else
                        KeyAscii = 0
                    End If
                Else
                    If Trim(textBoxFeild.Text) = "" Then

                    End If
                End If
            ElseIf KeyAscii = Asc(",") Then
                If InStr(strText, ",") > 0 Then
                    If textBoxFeild.SelectedText = textBoxFeild.Text Then

                    Else
                        KeyAscii = 0
                    End If
                Else
                    If Trim(textBoxFeild.Text) = "" Then
                    End If
                End If
            End If
        ElseIf KeyAscii = 8 Then 'Back space
            ' Backspace, copy, paste and code 26 leave KeyAscii unchanged and are passed through.
            Exit Sub
        ElseIf KeyAscii = 22 Then ' Ctrl+V
            Exit Sub
        ElseIf KeyAscii = 3 Then ' Ctrl+C
            Exit Sub
        ElseIf KeyAscii = 26 Then
            Exit Sub
        Else
            ' Any other character is cleared to 0, which blocks letters, signs and spaces.
            KeyAscii = 0
        End If
    End Sub

End Module
