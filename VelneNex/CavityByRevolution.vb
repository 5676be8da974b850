' Holds the SolidWorks session objects, reference planes and axes, and cavity naming and parameter
' state that the rest of this partial class shares. The constructor captures the application and
' part document, derives the math utility, selection manager, feature manager and active view from
' them, and clears the pending cavity depth, diameter and net name. CreateAxisPlanes has to run
' before any code that reads XAxis, YAxis or ZAxis. It creates the three axes once, names and
' hides them, and on later calls finds them again by name. The boolean flag properties only store
' a value and start as False.
#Region "Imports"
Option Strict Off
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980.mdlCavityStructureModule
Imports VESTDatabaseutility980
Imports VestLocalization
Imports System.Runtime.InteropServices
Imports VESTReadCavityData980.Extensions.classes
Imports VESTReadCavityData980.Extensions.modules
Imports CavityXSectionControl980


#End Region
<ProgIdAttribute("CavityByRevolution_NET.CavityByRevolution")>
Partial Public Class CavityByRevolution

#Region "Global Variable Declaration"


    ''' <summary>
    ''' Taken as-is from the constructor argument; nothing shown here converts between units.
    ''' </summary>
    Dim LengthUnit As swLengthUnit_e

    '------------------------Global Var-----------------------------------------
    Dim featureColl() As Feature
    Public parentFeature As Feature
    Dim swApp As SldWorks
    Dim oModeler As Modeler
    Dim partDoc As ModelDoc2
    Dim swMathUtil As MathUtility
    Dim swSelMgr As SelectionMgr
    Public oModelView As ModelView
    '-----------------Cavity Feature Collections Variable--------
    Dim oCavityFeatColl As Collection
    '-----------------Reference Planes and Axises-----------------
    Dim XYPlane As Feature
    Dim YZPlane As Feature
    Dim ZXPlane As Feature
    Public XAxis As RefAxis
    Public YAxis As RefAxis
    Public ZAxis As RefAxis
    '-----------------Sketch Variables------------------
    Dim swSketch, CenterSketch As Sketch
    Dim Transform, InvTransform As MathTransform
    Public swSketchRelMan As SketchRelationManager
    Dim swsketchrel As SketchRelation
    Dim swSelData As SelectData
    Dim swDisplayDimension As DisplayDimension
    Dim oSkAttSets As AttributeDef
    Dim oSkAtt As SolidWorks.Interop.sldworks.Attribute
    Dim oSkParam As Parameter
    Dim otempFeat As Feature
    Dim oWorkPlaneFeature As Feature
    Dim swfeatmngr As FeatureManager
    Dim oRevfeature As Feature
    Dim oAdvHolefeature As Feature
    Dim FPConLn As SketchSegment
    Dim FPAngParam As Dimension
    Dim AngBetaDimension As Dimension
    Dim AngAlphaParameter As Dimension
    Dim cavityLibrary As CavityLibrary
    Dim strFootPID As String
    Dim bIsFootprint As Boolean
    Dim Attname As String
    Dim CavityTableName As String
    Dim CavityTableName1 As String
    Public oParametersName As Collection
    Public oPortDimParametersName(,) As String
    Dim strCavName As String
    Dim strCavName1 As String
    Dim FPEnvelopeID As String
    Dim strCavID As String
    Dim SOFTWAREVERSION As String
    Dim strAngBetaParamName As String
    Dim strAngAlphaParamName As String
    Dim strCircle0ParamName As String
    Dim strFPConLn As String
    Dim strComponentFootprintID As String
    Private AttachedStampings As Dictionary(Of String, String)

    Dim strP1Name As String
    Dim strP1NetName As String
    Dim strP2Name As String
    Dim strP2NetName As String
    Dim strP3Name As String
    Dim strP3NetName As String
    Dim strP4Name As String
    Dim strP4NetName As String
    Dim strP5Name As String
    Dim strP5Netname As String
    Dim strP6Name As String
    Dim strP6NetName As String
    Dim resManager As ResManager

    ''' <summary>
    ''' Backed by mvrIsOffsetHole, so it reads False until a caller sets it.
    ''' </summary>
    Public Property IsOffsetHole() As Boolean
        Get
            Return mvrIsOffsetHole
        End Get
        Set(value As Boolean)
            mvrIsOffsetHole = value
        End Set
    End Property

    Private mvrIsOffsetHole As Boolean = False

    ''' <summary>
    ''' Stored flag backed by mvarIsFeatureFailedCCR. It starts False and no code shown here changes
    ''' it.
    ''' </summary>
    Public Property IsFeatureFailedCCR() As Boolean
        Get
            Return mvarIsFeatureFailedCCR
        End Get
        Set(value As Boolean)
            mvarIsFeatureFailedCCR = value
        End Set
    End Property

    Private mvarIsFeatureFailedCCR As Boolean = False
    Private oSuppressedCavColl As New Collection
    Private vSuppressionState As Object
    Dim IsCallFromConvert As Boolean = False

    Public Property IsCalledFromCopyMultiple() As Boolean
        Get
            Return mvarIsCopyMultipleActive
        End Get
        Set(ByVal Value As Boolean)
            mvarIsCopyMultipleActive = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared without a type, so under Option Strict Off this field is an Object holding a
    ''' Boolean. The property getter converts it implicitly when read.
    ''' </summary>
    Private mvarIsCopyMultipleActive = False


    ''' <summary>
    ''' Everything derived from oDocument is read once here. If partDoc is replaced later, the
    ''' selection manager, feature manager and view fields still refer to the original document.
    ''' </summary>
    Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, _
            ByVal eLengthUnit As swLengthUnit_e)


        ' resManager has no initializer, so a new instance always takes this branch and creates
        ' the localization manager.
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager()
        End If

        ' Builds a "Major.Minor" string from the assembly version, for example major 3 and minor 2
        ' give "3.2".
        SOFTWAREVERSION = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
        swApp = Value
        partDoc = oDocument
        swMathUtil = swApp.GetMathUtility
        swSelMgr = partDoc.SelectionManager
        swfeatmngr = partDoc.FeatureManager
        oModelView = partDoc.ActiveView
        ' The helper objects are rebuilt for each instance. LayoutVariables is bound to the same
        ' application and document as this class.
        utility = New VESTReadCavityData980.Extensions.classes.Utility
        layoutVariables = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, partDoc)

        LengthUnit = eLengthUnit

        ' Clears the pending cavity values so that a new instance carries nothing over from
        ' earlier input.
        NewCavityDepth = 0
        NewCavityDia = ""
        NewCavityNetname = ""


    End Sub

    Sub CreateAxisPlanes()
        Dim swFeature As Feature = Nothing
        Dim bRet As Boolean
        ' Or evaluates all three lookups. If any one of the named axes is missing, all three are
        ' created again.
        If partDoc.FeatureByName("VESTXAXIS") Is Nothing Or partDoc.FeatureByName("VESTYAXIS") Is Nothing Or partDoc.FeatureByName("VESTZAXIS") Is Nothing Then

            ' Precondition: the document must contain a RefPlane feature. The loop has no
            ' end-of-list check, so it stops only when it finds one.
            swFeature = partDoc.FirstFeature
            While swFeature.GetTypeName() <> "RefPlane"
                swFeature = swFeature.GetNextFeature
            End While

            XYPlane = swFeature

            ' Depends on feature-tree order: the two features right after the first RefPlane are
            ' taken as the ZX plane and then the YZ plane.
            swFeature = swFeature.GetNextFeature
            ZXPlane = swFeature

            swFeature = swFeature.GetNextFeature
            YZPlane = swFeature

            swFeature = Nothing

            ' The first Select2 (append False) replaces the current selection and the second
            ' (append True) adds to it. InsertAxis2 then builds the axis where the two selected
            ' planes intersect, so XY and ZX give the X axis.
            bRet = XYPlane.Select2(False, 0)
            bRet = ZXPlane.Select2(True, 0)
            partDoc.InsertAxis2(True)
            swFeature = partDoc.Extension.GetLastFeatureAdded
            XAxis = swFeature.GetSpecificFeature2
            ' The fixed name lets the Else branch find this axis on later runs. The UI state hides
            ' it from the FeatureManager tree.
            swFeature.Name = "VESTXAXIS"
            swFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

            bRet = XYPlane.Select2(False, 0)
            bRet = YZPlane.Select2(True, 0)
            partDoc.InsertAxis2(True)
            swFeature = partDoc.Extension.GetLastFeatureAdded
            YAxis = swFeature.GetSpecificFeature2
            swFeature.Name = "VESTYAXIS"
            swFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

            bRet = YZPlane.Select2(False, 0)
            bRet = ZXPlane.Select2(True, 0)
            partDoc.InsertAxis2(True)
            swFeature = partDoc.Extension.GetLastFeatureAdded
            ZAxis = swFeature.GetSpecificFeature2
            swFeature.Name = "VESTZAXIS"
            swFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

        Else   ' added for revisiting part having axes selected.
            ' Reuses the existing axes, so a part that is opened again does not gain duplicate
            ' axis features.
            swFeature = partDoc.FeatureByName("VESTXAXIS")
            XAxis = swFeature.GetSpecificFeature2
            swFeature = partDoc.FeatureByName("VESTYAXIS")
            YAxis = swFeature.GetSpecificFeature2
            swFeature = partDoc.FeatureByName("VESTZAXIS")
            ZAxis = swFeature.GetSpecificFeature2
        End If

        ' Runs after either branch, so these two numbered toggles are switched off on every call.
        partDoc.SetUserPreferenceToggle(4, False)
        partDoc.SetUserPreferenceToggle(5, False)
        swFeature = Nothing
    End Sub

#End Region
    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Dim SkipColoringOnInsert As Boolean = False
    Dim oringColl() As ORing


End Class
