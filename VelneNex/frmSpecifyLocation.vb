Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports System.Math
Imports VestLocalization
Imports VESTNetColor980
Imports VESTCavityStructure980
Imports VESTDRC980
Imports VESTManifold980
Imports VESTReadCavityData980
Imports CavityXSectionControl980
Imports TeltaTo980
Imports VESTMDToolsSettings980

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed members are released only on an explicit Dispose call, not from the finalizer,
        ' where the objects they reference may already have been collected.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs last so the form's own window handle is released after the component
        ' container; leaving it out would keep the handle alive.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These control fields are maintained by the Windows Forms designer, so hand edits to them may
    ''' be rewritten the next time the form is changed in the designer.
    ''' </summary>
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
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkEEDiaOpt As System.Windows.Forms.CheckBox
    Friend WithEvents chkEEDepthOpt As System.Windows.Forms.CheckBox

#Region " GLOBAL DECLARATIONS "
    ''' <summary>
    ''' Fields declared with Dim at class level are private to the class but visible from every
    ''' partial file of it.
    ''' </summary>
    Dim LastStepDia As Double

    Dim oSelectedFaceOrigin As MathPoint
    Dim oNewCavityCenterPt As MathPoint

    Dim opointtoinsert2d As SolidWorks.Interop.sldworks.MathPoint
    Dim oSelectedFaceOrigin2d As SolidWorks.Interop.sldworks.MathPoint
    Dim Reference1 As SolidWorks.Interop.sldworks.Edge
    Dim Reference2 As SolidWorks.Interop.sldworks.Edge
    Dim Reference1Cavity As SolidWorks.Interop.sldworks.Feature
    Dim Reference1CavityFace As SolidWorks.Interop.sldworks.Face2
    Dim Reference2Cavity As SolidWorks.Interop.sldworks.Feature
    Dim Reference2CavityFace As SolidWorks.Interop.sldworks.Face2
    Dim ConnectingCavity1 As SolidWorks.Interop.sldworks.Feature
    Dim ConnectingCavity2 As SolidWorks.Interop.sldworks.Feature
    Dim ClearanceCavity1 As SolidWorks.Interop.sldworks.Feature
    Dim ClearanceCavity2 As Feature
    Dim oXEndPoint As SolidWorks.Interop.sldworks.MathPoint
    Dim oYEndPoint As SolidWorks.Interop.sldworks.MathPoint
    'to prevent error on insert after cut
    Dim oInsertCavityFormObj As frmInsertCavity
    Dim oCopyCavityFormObj As frmCopyCavity
    Dim oCutCavityFormObj As frmCutPaste

    ' These variables are used to store the axis of Cavity1 and 2
    Dim oCav1Axis As MathVector
    Dim oCav2Axis As MathVector
    Dim oCavityAxis As MathVector

    ' These variables are used to store coodinates of Cavity1 and 2 ports
    Dim oCav1PortCPoint2D As MathPoint
    Dim oCav2PortCPoint2D As MathPoint

    ' These variables are used to store coordinates of Cavity 1 and 2  their distance from WallFace
    Dim oCav1CPoint2D As MathPoint
    Dim oCav2CPoint2D As MathPoint

    ' Variables used for Thick wall cavity 
    Dim WallThickCavity As Feature
    Dim WallThickCavityFace As Face2

    ' Variables used for Cavity Point coordinates with respect to cavity:1,2 
    Dim oCavPtWRTCav1 As MathPoint
    Dim oCavPtWRTCav2 As MathPoint

    ' Variables used for Port Point coordinates with respect to cavity:1,2 
    Dim oPortPtWRTCav1 As MathPoint
    Dim oPortPtWRTCav2 As MathPoint

    'For the tips at the bottom of hole
    Dim oBottomPrtCav1 As Body2
    Dim oBottomPrtCav2 As Body2

    'used to find the angle between two coordinate system
    Dim oCav1CPt As MathPoint
    Dim oCav2CPt As MathPoint
    Dim swApp As SolidWorks.Interop.sldworks.SldWorks
    Dim partDoc As SolidWorks.Interop.sldworks.ModelDoc2
    Dim swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    Dim LengthUnit As swLengthUnit_e
    Dim UnitConverter As Double
    Dim vCurrentSelectionFilters As Object
    Dim bCurrentSelectionFilterStatus As Boolean

    Dim dFinalDepth As Double
    Dim dFinalDia As Double
    Dim sFinalNetName As String
    Dim sOriginalNetName As String

    Dim Increment As Double
    Dim isX As Boolean
    Dim selectionType As Short
    Dim IsCavity1 As Boolean     ' Used for Connecting cavity1
    Dim DrillRadius As Double
    Dim strCommandName As String
    Dim IsConnectingCavitySelected As Boolean  ' Used for Connecting cavities
    Dim UpdateForCavity1 As Boolean
    Dim Cav1CavityDiaAtPort As Double
    Dim Cav2CavityDiaAtPort As Double
    Dim Cav1XDisplacement As Double
    Dim Cav2XDisplacement As Double
    Dim Cav1YDisplacement As Double
    Dim Cav2YDisplacement As Double
    Dim Cav1isBottomPort As Boolean
    Dim Cav2isBottomPort As Boolean
    Dim Cav1PortDepth As Double
    Dim Cav2PortDepth As Double
    Dim Cav1PortDia As Double       ' used while handling 1 instance at the time for of bc
    Dim Cav2PortDia As Double       ' used while handling 1 instance at the time for of bc
    Dim Cav1TipDepth As Double
    Dim Cav2TipDepth As Double
    Dim Cav1DistanceToCenter As Double
    Dim Cav2DistanceToCenter As Double
    Dim Cav1NetName As String
    Dim Cav2NetName As String
    Dim bCav1Con As Boolean
    Dim bCav2Con As Boolean
    Dim iStillSelecting As Boolean
    Dim bFlag As Boolean
    Dim isCancel As Boolean
    Dim IsFirstTime As Boolean
    Dim isCCClicked As Boolean

    Dim FlipDirect As Boolean

    Dim dCavity1Depth As Double
    Dim dCavity2Depth As Double

    '' Tip Depth At Bottom
    Dim dCav1BottomCircleDia As Double
    Dim dCav2BottomCircleDia As Double

    Dim sNetNameCavity As String
    Dim sNetNameCavity1 As String
    Dim sNetNameCavity2 As String

    Dim dMaxOffset1 As Double
    Dim dMaxOffset2 As Double

    ''' <summary>
    ''' Public field with no validation, so any caller holding the form can read or overwrite it.
    ''' </summary>
    Public IsOK As Boolean

    Dim offsetZfromFace As Double

#End Region
    'Added for Retrieval of Cavity Properties

#Region " PUBLIC PROPERTIES "
    'Added for Retrieval of Cavity Properties
    Dim objEEOpt As VESTReadCavityData980.EEOptions    'Added for Europeon Flange option

    Dim deltaDepthEE As Double    'Added for Europeon Flange option
    Dim deltaDepthEE1 As Double    'Added for Europeon Flange option
    Dim deltaDepthEE2 As Double    'Added for Europeon Flange option

    ''' <summary>
    ''' Shared, so every instance of this form in the process reads and writes the same reference;
    ''' the last assignment wins.
    ''' </summary>
    Private Shared myInstance As frmSpecifyLocation

    Dim swManip As Manipulator
    Dim swTriad As TriadManipulator

    Public cavity As VESTManifold980.Cavity

    ''' <summary>
    ''' A Visual Basic Collection indexes from 1, not 0, so loops over it must start at 1.
    ''' </summary>
    Public oSuppressedColl As Microsoft.VisualBasic.Collection ' To display the de-suppress object group

    Dim Cavity1Flow As Double
    Dim Cavity2Flow As Double
    Dim tmpValue As Double

#End Region

End Class
