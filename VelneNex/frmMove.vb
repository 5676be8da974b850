' Partial Windows form that holds the controls and SolidWorks state for moving a cavity feature in
' a part document. The form has X and Y distance and increment text boxes, two horizontal scroll
' bars, OK, Cancel and change-origin buttons, and a UCS picture. The two constructors differ only
' in how the cavity is supplied: either as a Feature directly, or as a Face2 whose GetFeature
' gives the feature. Both constructors build the controls first, then localize them, cache the
' SolidWorks objects, create the shared helper objects and reset the shared precision and pending
' insert face.
Option Strict Off
Option Explicit On
Imports VestLocalization
Imports System.Math
Imports VESTReadCavityData980.Extensions.constants
Imports VESTReadCavityData980.Extensions.functions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Only a disposing call releases the designer's components container; the base Dispose
		' runs whether or not Disposing is set.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Receives the localized tooltip text that both constructors load from the resource file.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdChangeOrigin As System.Windows.Forms.Button
    Public WithEvents txtIncDistY As System.Windows.Forms.TextBox
    Public WithEvents ScrY As System.Windows.Forms.HScrollBar
    Public WithEvents ScrX As System.Windows.Forms.HScrollBar
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtIncDistX As System.Windows.Forms.TextBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtDistX As System.Windows.Forms.TextBox
    Public WithEvents txtDistY As System.Windows.Forms.TextBox
    Public WithEvents imgUCS As System.Windows.Forms.PictureBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
#End Region
	
	Dim unhookRequired As Boolean = True
	 
	Dim isKeyPressed As Boolean = False
	Dim isKeyDown As Boolean = True
	 
    ''' <summary>
    ''' Set from the constructor argument, which defaults to millimetres, and also passed to the
    ''' graphics helper so both use the same unit.
    ''' </summary>
    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Private oCav As SolidWorks.Interop.sldworks.Feature
	Private oCavface As SolidWorks.Interop.sldworks.Face2
	Private oCavityCenter As SolidWorks.Interop.sldworks.MathPoint 
    Private oNewCavityCenter As SolidWorks.Interop.sldworks.MathPoint
    Private oTranslationVect As SolidWorks.Interop.sldworks.MathVector
	Dim otrans As SolidWorks.Interop.sldworks.MathTransform
    Private oface As SolidWorks.Interop.sldworks.Face2
    Private oMinPointOnFace As SolidWorks.Interop.sldworks.MathPoint 
	Private oMaxPointOnFace As SolidWorks.Interop.sldworks.MathPoint 
	Private swApp As SolidWorks.Interop.sldworks.SldWorks
	Private partDoc As SolidWorks.Interop.sldworks.ModelDoc2
	Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
	Private bFlag As Boolean
	Private bInvalidFootprint As Boolean
	Private vMaterialProp As Object
	Private minY As Double
	Private minX As Double
	Private maxX As Double
	Private maxY As Double
	Private bRequiredUpdate As Boolean
	Private FAccessCode As String
	Private fX As Boolean
	Private fY As Boolean
	'These variables need to be global so that they can be used in different subs
	Private swDragHdlr As swTriadManipHdlrMoveCavity
    Private swManip As SolidWorks.Interop.sldworks.Manipulator
	Private swTriad As SolidWorks.Interop.sldworks.TriadManipulator
    Dim faceNormal As SolidWorks.Interop.sldworks.MathVector
	Friend SkipUpdate As Boolean = False
	Dim offsetZfromFace As Double
	Private SuupressErrorMsg As Boolean = False
	
	Dim OffsetX As Double = 0
	Dim offsetY As Double = 0
	Dim IsSlotSelected As Boolean = False
    Dim ZeroTolrenceValue As Double = Round(0.000001, 5)
    ''' <summary>
    ''' Created at field initialization, so each form instance starts with its own empty collection.
    ''' </summary>
    Dim oSuppressedCavColl As New Collection

    'Initialize the form.
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, Optional ByRef oCavity As SolidWorks.Interop.sldworks.Feature = Nothing, Optional ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e = SolidWorks.Interop.swconst.swLengthUnit_e.swMM)
        MyBase.New()
        InitializeComponent()
        ' The resource manager is created only when none exists yet, so later forms reuse it.
        ' Localization must come after InitializeComponent, because it walks Me.Controls and needs
        ' the controls to exist.
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        swApp = Value
        partDoc = oDocument
        ' The math utility and selection manager are fetched once here and kept for the life of
        ' the form.
        swMathUtil = swApp.GetMathUtility
        swSelMgr = partDoc.SelectionManager

        LengthUnit = nLengthUnit
        ' May be Nothing, since the cavity parameter is optional in this overload.
        oCav = oCavity
        oUtil = New VESTReadCavityData980.Extensions.classes.Utility

        ' These helpers are all rebuilt for the current application and document each time a form
        ' is constructed, replacing any earlier instances.
        oLayoutVariables = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
        oCoordSystem = New VESTCavityGraphics980.CoordinateSystem(swApp, partDoc)
        oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
        ' Reads the document's coordinate display precision into the shared decimal count.
        mdlFunctions.nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.ShowCoordinatePrecision)
        ' Clears any face left pending for insertion before this move form works on the document.
        mdlInsertCavity.oFaceToInsert = Nothing
    End Sub

    'Initialize the form.
    Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, Optional ByRef oCavityFace As SolidWorks.Interop.sldworks.Face2 = Nothing, Optional ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e = SolidWorks.Interop.swconst.swLengthUnit_e.swMM)
        MyBase.New()
        InitializeComponent()
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        swApp = Value
        partDoc = oDocument
        swMathUtil = swApp.GetMathUtility
        swSelMgr = partDoc.SelectionManager

        LengthUnit = nLengthUnit
        ' The face is kept along with its owning feature, so oCavface and oCav describe the same
        ' cavity.
        oCavface = oCavityFace
        oCav = oCavityFace.GetFeature
        oUtil = New VESTReadCavityData980.Extensions.classes.Utility

        oLayoutVariables = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)
        oCoordSystem = New VESTCavityGraphics980.CoordinateSystem(swApp, partDoc)
        oGraphics = New VESTCavityGraphics980.CreateGraphics(swApp, partDoc, LengthUnit)
        mdlFunctions.nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.ShowCoordinatePrecision)
        ' Same shared reset as in the feature-based constructor, so both entry points leave the
        ' shared state identical.
        mdlInsertCavity.oFaceToInsert = Nothing

    End Sub
End Class
