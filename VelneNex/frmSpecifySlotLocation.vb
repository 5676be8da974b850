<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit Dispose. When called from the finalizer
        ' (Disposing False), managed objects may already be collected and must not be touched.
        If Disposing Then
            ' components stays Nothing when no designer component needed a container, so it is
            ' checked before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's window handle and child controls are
        ' always released.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means any Handles clause on these controls follows the field. Assigning a
    ''' different control rebinds the handlers, and assigning Nothing detaches them.
    ''' </summary>
    Public WithEvents ComboConnectingCavity1Port As System.Windows.Forms.ComboBox
    Public WithEvents chkConnectSlotTo As System.Windows.Forms.CheckBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents grpConnectSlotTo As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents txtXVal As System.Windows.Forms.TextBox
    Public WithEvents txtYVal As System.Windows.Forms.TextBox
    Public WithEvents scrY As System.Windows.Forms.HScrollBar
    Public WithEvents scrX As System.Windows.Forms.HScrollBar
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents chkSlectface As System.Windows.Forms.CheckBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents frameLocation As System.Windows.Forms.GroupBox
    Friend WithEvents Option90 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureR90 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureR0 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Numeric fields here start at 0, Boolean flags at False and object references at Nothing
    ''' until the form assigns them.
    ''' </summary>
    Private LastStepDia As Double

    'Temp. var to store the coordinate Selected plane origin in 2d space
    Private oSelectedFaceOrigin As SolidWorks.Interop.sldworks.MathPoint
    'This object variable will store the coordinate of cavity center point that was selected by the user
    Private oNewCavityCenterPt As SolidWorks.Interop.sldworks.MathPoint
    ' This object variable contains the coordinate of the cavity center point to insert the cavity in place of the existing cavity (3D)
    Private opointtoinsert2d As SolidWorks.Interop.sldworks.MathPoint
    Private oSelectedFaceOrigin2d As SolidWorks.Interop.sldworks.MathPoint

    Private oConnectingCavity As SolidWorks.Interop.sldworks.Feature
    Private oXEndPoint As SolidWorks.Interop.sldworks.MathPoint
    Private oYEndPoint As SolidWorks.Interop.sldworks.MathPoint

    ' Public reference to the underlying VEST data object

    Public oEntity As SolidWorks.Interop.sldworks.Entity

    ''' <summary>
    ''' Fields declared with Dim at class level are Private to this form.
    ''' </summary>
    Dim oInsertCavityFormObj As frmInsertCavity
    Dim oCopyCavityFormObj As frmCopyCavity
    Dim oCutCavityFormObj As frmCutPaste

    Dim oCav1Axis As SolidWorks.Interop.sldworks.MathVector
    Dim oCav2Axis As SolidWorks.Interop.sldworks.MathVector
    Dim oCavityAxis As SolidWorks.Interop.sldworks.MathVector

    Dim oCav1PortCPoint2D As SolidWorks.Interop.sldworks.MathPoint
    Dim oCav2PortCPoint2D As SolidWorks.Interop.sldworks.MathPoint

    Dim oCav1CPoint2D As SolidWorks.Interop.sldworks.MathPoint
    Dim oCav2CPoint2D As SolidWorks.Interop.sldworks.MathPoint

    Dim WallThickCavity As SolidWorks.Interop.sldworks.Feature

    Dim oCavPtWRTCav1 As SolidWorks.Interop.sldworks.MathPoint
    Dim oCavPtWRTCav2 As SolidWorks.Interop.sldworks.MathPoint
    Dim oPortPtWRTCav1 As SolidWorks.Interop.sldworks.MathPoint
    Dim oPortPtWRTCav2 As SolidWorks.Interop.sldworks.MathPoint

    Dim oBottomPrtCav1 As SolidWorks.Interop.sldworks.Body2
    Dim oBottomPrtCav2 As SolidWorks.Interop.sldworks.Body2
    Dim oCav1CPt As SolidWorks.Interop.sldworks.MathPoint
    Dim oCav2CPt As SolidWorks.Interop.sldworks.MathPoint

    Public swApp As SolidWorks.Interop.sldworks.SldWorks

    Dim partDoc As SolidWorks.Interop.sldworks.ModelDoc2
    Dim swMathUtil As SolidWorks.Interop.sldworks.MathUtility

    Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    Dim LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Dim UnitConverter As Double 'variable to store the conversion factor between the base coordinate system (Meters) and the part coordinate system
    Dim vCurrentSelectionFilters As Object 'Variable to store user selected Filters
    Dim bCurrentSelectionFilterStatus As Boolean 'flag to set True if the vCurrentSelectionFilters variable contains user selected filters
    Dim dFinalDepth As Double
    Dim dFinalDia As Double
    Dim sFinalNetName As String

    Private sOriginalNetName As String

    Private Increment As Double


    'Sets the scroll bar type X or Y.
    Private isX As Boolean

    Dim selectionType As Short

    ' flag to indicate that SelectFace is cavity1 selection or cavity2 selection
    Dim IsCavity1 As Boolean


    ' Variable to store the default value of the drillradius provided by the programmer
    Dim DrillRadius As Double

    ' Variable to store the command name
    Dim strCommandName As String

    ' Variable to store the flag for showing the selection of connecting cavity during extension or insertion of slot
    Dim IsConnectingCavitySelected As Boolean

    'Variable to set whether the OK Click for cavity 1 or cavity 2
    'It is True if the OKClick for both cavities requires to happen automatically
    Dim UpdateForCavity1 As Boolean

    Dim Cav1CavityDiaAtPort As Double
    Dim Cav2CavityDiaAtPort As Double

    'Cavity Displacement will donate the total cavity displacement between Cavity Top Port Point and the selected point of the cavity
    'Cav1XDisplacement and Cav2XDisplacement donate x displacement between the cavity Center line and the selected point of the Cavity
    Private Cav1XDisplacement As Double
    Private Cav2XDisplacement As Double
    Private Cav1YDisplacement As Double
    Private Cav2YDisplacement As Double

    'Check whether the cavity is bottom port or not
    Private Cav1isBottomPort As Boolean
    Private Cav2isBottomPort As Boolean

    ' variable to store the port depth of Existing Cavity1 and Cavity2.
    Private Cav1PortDepth As Double
    Private Cav2PortDepth As Double

    'variable to store the port dia of Existing Cavity 1 and Cavity 2
    Private Cav1PortDia As Double
    Private Cav2PortDia As Double

    'variable to store Depth of lowest point in Cavity1 Tip face
    Private Cav1TipDepth As Double
    Private Cav2TipDepth As Double

    ' variable to store the distance of center points of cavity 1 and 2 from plane line.
    Private Cav1DistanceToCenter As Double
    Private Cav2DistanceToCenter As Double

    ' variables to store netnames at cavity 1 and 2
    Private Cav1NetName As String
    Private Cav2NetName As String

    'Variable to store whether the slot connects with cavity1 or cavity2
    Private bCav1Con As Boolean
    Private bCav2Con As Boolean

    'variable to store the flag whether the routine is still acquiring selections or not
    Dim iStillSelecting As Boolean
    Dim bFlag As Boolean
    Dim isCancel As Boolean

    'Variable to declare whether the particular form is opening first time
    Dim IsFirstTime As Boolean

    Private isCCClicked As Boolean

    Private FlipDirect As Boolean

    Private dCavity1Depth As Double
    Private dCavity2Depth As Double

    Private dCav1BottomCircleDia As Double
    Private dCav2BottomCircleDia As Double

    Private sNetNameCavity As String

    Private sNetNameCavity1 As String
    Private sNetNameCavity2 As String

    Private dMaxOffset1 As Double
    Private dMaxOffset2 As Double
    Public IsOK As Boolean

    Dim offsetZfromFace As Double

    Private objEEOpt As VESTReadCavityData980.EEOptions

    Private deltaDepthEE As Double
    Private deltaDepthEE1 As Double
    Private deltaDepthEE2 As Double

    ''' <summary>
    ''' Shared, so a single value is held for every instance of this form rather than one per
    ''' dialog.
    ''' </summary>
    Private Shared myInstance As frmSpecifySlotLocation

    Private swManip As SolidWorks.Interop.sldworks.Manipulator
    Private swTriad As SolidWorks.Interop.sldworks.TriadManipulator

    ''' <summary>
    ''' Shared across all instances of this form.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    Public cavity As VESTManifold980.Cavity
    Public cavityobj As Object
    Public strID As String
    Public oSlotStructColl As VESTCavityStructure980.CCavityStructs
    ''' <summary>
    ''' A Visual Basic Collection is indexed from 1, not 0.
    ''' </summary>
    Public oSuppresedColl As Collection

    Private oNewCPointForCavity As SolidWorks.Interop.sldworks.MathPoint
    Private oCavityCPoint As SolidWorks.Interop.sldworks.MathPoint

    Private SlotRotation As Double
    Private NetMismatchExist As Boolean

End Class
