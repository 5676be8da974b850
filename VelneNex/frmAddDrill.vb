' Dialog form that takes the SolidWorks application, a part document, a cavity feature and the
' document's length unit, and keeps them for later drill-related work. Its constructor first
' builds the designer controls, then localizes their text and tooltips through one resource
' manager shared by all instances. It then records the caller's objects, picks a factor that
' scales document-unit lengths to metres, and reads the position, depth and angle decimal
' precisions once from layout settings. The remaining fields hold the drill state, the circle
' state and the preview geometry.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oCavityFeature As SolidWorks.Interop.sldworks.Feature, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The manager is Shared, so only the first form constructed creates it, and later
        ' instances reuse the same one.
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If

        ' This must run after InitializeComponent, because it walks Me.Controls, which exist only
        ' once the designer code has built them.
        Call resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' ToolTip1 is also created inside InitializeComponent, so this call depends on the same
        ' ordering.
        Call resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        swApp = Value
        partDoc = oDocument
        oUtil = New VESTReadCavityData980.Extensions.classes.Utility
        oCav = oCavityFeature
        LengthUnit = nLengthUnit
        ' The SolidWorks API works in metres, so the multiplier turns a value in the document's
        ' unit into metres: 0.5 in * 0.0254 = 0.0127 m, and 12 mm * 0.001 = 0.012 m.
        If LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES Then
            oUnitMultiplier = 0.0254
        ElseIf LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM Then
            oUnitMultiplier = 0.001
        ElseIf LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swCM Then
            oUnitMultiplier = 0.01
        ElseIf LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMETER Then
            oUnitMultiplier = 1.0
        ElseIf LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swFEET Then
            oUnitMultiplier = 0.3048
        End If


        ' The layout helper is built for this application and document, queried three times for
        ' separate precisions, and then released.
        Dim oLayoutVars As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
        nDecimalLocation = oLayoutVars.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.NPosition)
        nDecimalDepth = oLayoutVars.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.NDepth)
        nDecimalAngle = oLayoutVars.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.NAngle)
        oLayoutVars = Nothing

    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only when Dispose is called explicitly rather than from finalization,
        ' and only then are the managed components released.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base form's cleanup runs in both cases, whether or not components were released.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtMachineOperation1 As System.Windows.Forms.TextBox
    Public WithEvents txtMachineDia1 As System.Windows.Forms.TextBox
    Public WithEvents txtMachineDepth2 As System.Windows.Forms.TextBox
    Public WithEvents txtMachineTool2 As System.Windows.Forms.TextBox
    Public WithEvents txtMachineOperation2 As System.Windows.Forms.TextBox
    Public WithEvents txtMachineDepth3 As System.Windows.Forms.TextBox
    Public WithEvents txtMachineDia3 As System.Windows.Forms.TextBox
    Public WithEvents txtMachineTool3 As System.Windows.Forms.TextBox
    Public WithEvents txtMachineOperation3 As System.Windows.Forms.TextBox
    Public WithEvents txtMachineDepth4 As System.Windows.Forms.TextBox
    Friend WithEvents depthToTipCheckBox As System.Windows.Forms.CheckBox
#End Region
    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    Dim LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Dim oUnitMultiplier As Double


    Dim fT As Boolean = True

    Dim swApp As SolidWorks.Interop.sldworks.SldWorks

    Dim partDoc As SolidWorks.Interop.sldworks.ModelDoc2
    Dim oPoint As SolidWorks.Interop.sldworks.MathPoint
    Dim oface As SolidWorks.Interop.sldworks.Face2

    ''' <summary>
    ''' The last and second-last circle fields form two parallel groups, each holding an index,
    ''' depth, diameter, angle and a diameter string.
    ''' </summary>
    Dim lastCircle As Short
    Dim secondlastCircle As Short
    Dim lastCircleDepth As Double
    Dim lastCircleDia As Double
    Dim lastCircleAngle As Double
    Dim strLastCircleDia As String
    Dim strSecondLastCircleDia As String
    Dim secondlastCircleDepth As Double
    Dim secondlastCircleDia As Double
    Dim secondlastCircleAngle As Double


    Dim drillDepth As Double
    Dim drillDia As Double
    Dim drillAngle As Double
    Dim drillCircle As Short
    Dim IsSunCav As Boolean
    Dim offsetDepth As Double
    Dim TotalNumberOfOperations As Short
    Dim StrComponentID As String
    Dim MaxDrillDia As Double
    Dim MinDrillDepth As Double
    Dim MaxDrillDepth As Double
    'store the previous selected row
    Dim iPrevSelectedRow As Short

    'Property variable to store the instance

    'Property variable to store the data access related information
    Dim FAccessCode As String

    ''' <summary>
    ''' Being Shared, one instance lives for the process and is shared by every frmAddDrill, which
    ''' is why the constructor creates it only when it is absent.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    Private DepthToTip As Boolean = False

    Dim oGraphics As SolidWorks.Interop.sldworks.Body2
    Private Const AngleConverter As Double = 3.14159265358979
    Dim oCavityAxis As SolidWorks.Interop.sldworks.MathVector
    Dim oPreviewCenterPoint As SolidWorks.Interop.sldworks.MathPoint
End Class
