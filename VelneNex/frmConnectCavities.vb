' Holds the designer-generated half of a form that connects two cavities in a SolidWorks part,
' plus the state the form keeps. The constructor builds the controls and translates their text. It
' then binds the form to the given SolidWorks session and part document and creates the graphics,
' coordinate-system and layout helpers for that document. Last, it copies the part's
' energy-efficiency options and decimal precisions and records the current selection filters. The
' fields below hold the cavity features, points, axes, depths, diameters and net names.
Option Strict Off
Option Explicit On

Imports VESTCavityStructure980.Extensions
Imports VESTCavityStructure980.Extensions.Plane
Imports VESTCavityStructure980.Extensions.Types
Imports VESTCavityStructure980.Extensions.MathNetClass.Geometry
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports SwConst
Imports VESTReadCavityData980.Extensions.classes
Imports VESTReadCavityData980.Extensions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Value and oDocument are declared ByRef, but the constructor never reassigns them. It only
    ''' stores them in swApp and partDoc, and every helper object below is built from that pair.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()
        ' IsUserModified is False only while InitializeComponent runs and becomes True once it
        ' returns. This gives any code that reads the flag a way to tell designer setup apart from
        ' later changes.
        IsUserModified = False
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        IsUserModified = True
        ' resManager is Shared, so the first form created makes it and later instances reuse it.
        ' Localization must come after InitializeComponent, because Me.Controls and ToolTip1 exist
        ' only after that call.
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        swApp = Value
        partDoc = oDocument
        ' oPartDoc comes from the application's active document, not from oDocument. It is
        ' declared WithEvents, so the form can handle that document's events.
        oPartDoc = swApp.ActiveDoc
        swMathUtil = swApp.GetMathUtility()
        swSelMgr = partDoc.SelectionManager
        ' LengthUnit must be set before this point, because CreateGraphics on the next lines
        ' receives it.
        LengthUnit = nLengthUnit
        oCoordSystem = New VESTCavityGraphics980.CoordinateSystem(swApp, partDoc)
        oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
        oUtil = New VESTReadCavityData980.Extensions.classes.Utility
        oLayoutVariables = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
        objEEOpt = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, partDoc)
        ' These three precisions are written into shared fields of mdlFunctions. Any other code
        ' reading those fields sees the values of this part once the form is created.
        mdlFunctions.nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.Location)
        mdlFunctions.nDecimalDepth = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.Depth)
        mdlFunctions.nDecimalAngle = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.Angle)
        ' A snapshot of the application's selection filters and whether filtering is switched on,
        ' taken at construction and kept in the two fields declared further down.
        vCurrentSelectionFilters = swApp.GetSelectionFilters()
        bCurrentSelectionFilterStatus = swApp.GetApplySelectionFilter()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The designer components are disposed only on an explicit Dispose, not during
        ' finalization. The base class is called in both cases.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents optWithTip As System.Windows.Forms.RadioButton
    Public WithEvents optWithSide As System.Windows.Forms.RadioButton
    Public WithEvents ChkFlipSide As System.Windows.Forms.CheckBox
    Public WithEvents chkWallThciknessCavity1 As System.Windows.Forms.CheckBox
    Public WithEvents txtWallThickness As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents frmWallThicknesswith As System.Windows.Forms.GroupBox
    Public WithEvents chkQdFlip As System.Windows.Forms.CheckBox
    Public WithEvents optQD As System.Windows.Forms.RadioButton
    Public WithEvents optCC As System.Windows.Forms.RadioButton
    Public WithEvents txtDrillDiameter As System.Windows.Forms.TextBox
    Public WithEvents ComboConnectingCavity1Port As System.Windows.Forms.ComboBox
    Public WithEvents chkConnectingCavity2 As System.Windows.Forms.CheckBox
    Public WithEvents ComboConnectingCavity2Port As System.Windows.Forms.ComboBox
    Public WithEvents chkConnectingCavity1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkEEDiaOpt As System.Windows.Forms.CheckBox
    Friend WithEvents chkEEDepthOpt As System.Windows.Forms.CheckBox
#End Region

    ''' <summary>
    ''' Form state shared by the event handlers of this partial class. The defaults are
    ''' unhookRequired True, isKeyPressed False, and IsCavitySelected False.
    ''' </summary>
    Dim LastStepDia As Double
    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    Private WithEvents oPartDoc As SolidWorks.Interop.sldworks.PartDoc
    Dim LengthUnit As swLengthUnit_e
    Dim swApp As SolidWorks.Interop.sldworks.SldWorks
    Dim partDoc As SolidWorks.Interop.sldworks.ModelDoc2
    Dim swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    ''' <summary>
    ''' ConnectingCavity is Friend, so other code in the assembly can read it. The parent, first,
    ''' second and wall-thickness cavities stay private to the form.
    ''' </summary>
    Friend ConnectingCavity As Feature
    Dim ConnectingParentCavity As Feature
    Dim ConnectingCavity1 As Feature
    Dim ConnectingCavity2 As Feature
    Dim WallThickCavity As Feature


    Dim oFaceForCavity As Face2
    Dim oCenterpoint As MathPoint
    Dim oNewCavityCenterPt As MathPoint
    ''' <summary>
    ''' Points and axes kept per cavity. The names pair a value with cavity 1 or cavity 2 so each
    ''' side can be computed separately.
    ''' </summary>
    Dim oCavPtWRTCav1 As MathPoint
    Dim oCavPtWRTCav2 As MathPoint
    Dim oPortPtWRTCav1 As MathPoint
    Dim oPortPtWRTCav2 As MathPoint

    Dim oBottomPrtCav1 As Body2
    Dim oBottomPrtCav2 As Body2

    Dim oCav1Axis As MathVector
    Dim oCav2Axis As MathVector

    Dim oCav1CPt As MathPoint
    Dim oCav2CPt As MathPoint

    Dim oCavityAxis As MathVector
    Dim dFinalDepth As Double
    Dim dFinalDia As Double
    Dim sFinalNetName As String
    Dim sOriginalNetName As String

    Dim dCavity1Depth As Double
    Dim dCavity2Depth As Double

    Dim dCav1BottomCircleDia As Double
    Dim dCav2BottomCircleDia As Double

    Dim isCCClicked As Boolean
    Dim bFlag As Boolean
    Dim sNetNameCavity As String
    Dim sNetNameCavity1 As String
    Dim sNetNameCavity2 As String
    Dim Increment As Double
    Dim UnitConverter As Double
    Dim isCancel As Boolean
    Dim isX As Boolean
    Dim IsCavity1 As Boolean
    Dim FlipDirect As Boolean
    Dim IsFirstTime As Boolean
    ''' <summary>
    ''' Port data kept for each of the two cavities: diameter at the port, whether the port is at
    ''' the bottom, depth, tip depth, distance to center and net name.
    ''' </summary>
    Dim Cav1CavityDiaAtPort As Double
    Dim Cav2CavityDiaAtPort As Double
    Dim Cav1isBottomPort As Boolean
    Dim Cav2isBottomPort As Boolean
    Dim Cav1PortDepth As Double
    Dim Cav2PortDepth As Double
    Dim Cav1PortDia As Double
    Dim Cav2PortDia As Double
    Dim Cav1TipDepth As Double
    Dim Cav2TipDepth As Double
    Dim Cav1DistanceToCenter As Double
    Dim Cav2DistanceToCenter As Double
    Dim Cav1NetName As String
    Dim Cav2NetName As String


    Dim dMaxOffset1 As Double
    Dim dMaxOffset2 As Double
    Dim bEnableSelectionThruTransparency As Boolean
    Dim vCurrentSelectionFilters As Object
    Dim bCurrentSelectionFilterStatus As Boolean

    ''' <summary>
    ''' Shared, so one reference serves all instances of the form.
    ''' </summary>
    Private Shared myInstance As frmConnectCavities

    Dim FAccessCode As String
    Dim objEEOpt As VESTReadCavityData980.EEOptions
    ''' <summary>
    ''' deltaDepthEE and its two variants hold depth changes for the combined result, for cavity 1
    ''' and for cavity 2. They go with objEEOpt, which is filled from the part in the constructor.
    ''' </summary>
    Dim deltaDepthEE As Double
    Dim deltaDepthEE1 As Double
    Dim deltaDepthEE2 As Double

    Dim swManip As SolidWorks.Interop.sldworks.Manipulator
    Dim swTriad As SolidWorks.Interop.sldworks.TriadManipulator

    Private Shared resManager As VestLocalization.ResManager
    Dim IsCavitySelected As Boolean = False
    Dim IsUserModified As Boolean = False
    ''' <summary>
    ''' CalculateDepthWRT1 is True by default, which selects cavity 1 as the reference for depth
    ''' calculations unless code changes it.
    ''' </summary>
    Dim CalculateDepthWRT1 As Boolean = True
End Class
