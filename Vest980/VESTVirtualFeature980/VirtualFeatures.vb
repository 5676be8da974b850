' Written for this project from its callers in VelneNex (the maker's library is missing).
' The virtual (light-weight) cavities, undercuts, slots and O-ring grooves that the code inserts when
' the part is in virtual mode (LayoutVariables.IsVirtualMode): nothing is cut. Each is a sketch on
' the block face named by its component ID ("ComponentID-PortApplicationName" in a footprint, as
' CreateStampingInVirtualMode looks for it), its first point the centre and a circle of its diameter, tagged Cavity-ID- (REFFEATUREID =
' its CavityID) and carrying its whole structure as FeatureCavityStructure text, as
' VESTReadCavityData980's CavityData reads virtual cavities; undercuts, slots and grooves have their
' parent's CavityID in Free1, as the other undercuts do.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

Namespace VESTVirtualFeature980
    Public Class VESTVirtualFeature
        ''' <summary>Names of the attributes of virtual features.</summary>
        Public Class CVRPConst
            ''' <summary>The attribute of a virtual child cavity that holds its parent's feature ID.</summary>
            Public Const sVirtualParentFeatureID As String = "VirtualParentFeatureID"
            ''' <summary>The attribute of a virtual cavity that lists its children's feature IDs ("12;15").</summary>
            Friend Const sVirtualChildFeatureID As String = "VirtualChildFeatureID"
        End Class
    End Class

    ''' <summary>Makes the virtual features: a sketch on the face with the structure as text.</summary>
    Friend Class VirtualMaker
        Private ReadOnly swApp As SldWorks
        Private ReadOnly oModel As ModelDoc2
        Private ReadOnly nUnit As swLengthUnit_e

        Public Sub New(ByVal oApp As SldWorks, ByVal oPart As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
            swApp = oApp
            oModel = oPart
            nUnit = nLengthUnit
        End Sub

        ''' <summary>Metres from a length in the unit given.</summary>
        Public Function Metres(ByVal dValue As Object) As Double
            Return (New Utility).ChangeValueInInternalUnit(dValue, nUnit)
        End Function

        ''' <summary>
        ''' A virtual feature named sName on the face: centred on oCenter (model) moved by dX, dY
        ''' (metres, along the face sketch's axes turned dRotation degrees), with a circle of dDiameter.
        ''' </summary>
        Public Function Make(ByVal oFace As Face2, ByVal oCenter As MathPoint, ByVal dX As Double, ByVal dY As Double, ByVal dRotation As Double,
                             ByVal dDiameter As Double, ByVal sName As String, ByVal oStruct As CCavityStructure) As Feature
            If oFace Is Nothing OrElse oCenter Is Nothing Then Return Nothing
            oModel.ClearSelection2(True)
            oFace.Select2(False, 0)
            oModel.InsertSketch2(True)
            Dim oSketch As Sketch = oModel.GetActiveSketch2
            If oSketch Is Nothing Then Return Nothing
            Dim p() As Double = oCenter.MultiplyTransform(oSketch.ModelToSketchTransform).ArrayData
            Dim a As Double = dRotation * Math.PI / 180
            Dim x As Double = p(0) + dX * Math.Cos(a) - dY * Math.Sin(a), y As Double = p(1) + dX * Math.Sin(a) + dY * Math.Cos(a)
            oModel.CreatePoint2(x, y, 0)
            If dDiameter > 0 Then oModel.SketchManager.CreateCircleByRadius(x, y, 0, dDiameter / 2)
            oModel.InsertSketch2(True)
            Dim sFree As String = sName
            Dim i As Integer = 1
            Do While oModel.FeatureByName(sFree) IsNot Nothing
                sFree = sName & "-" & i
                i += 1
            Loop
            oSketch.Name = sFree
            Dim oCutter As New VESTCreateSlot980.FeatureCutter(swApp, oModel)
            oCutter.AddRefID(oSketch, "Cavity-ID-" & sFree, oStruct.CavityID)
            oStruct.IsVirtual = True
            Dim oDef As AttributeDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes5_1")
            For Each sParam As String In {"CavityVersion", "SoftwareVersion", "FeatureCavityStructure", VESTVirtualFeature.CVRPConst.sVirtualChildFeatureID, VESTVirtualFeature.CVRPConst.sVirtualParentFeatureID}
                oDef.AddParameter(sParam, swParamType_e.swParamTypeString, 0, 0)
            Next
            oDef.Register()
            Dim oAtt As SolidWorks.Interop.sldworks.Attribute = oDef.CreateInstance5(oModel, oSketch, "Att" & sFree, 1, swInConfigurationOpts_e.swThisConfiguration)
            If oAtt Is Nothing Then Return Nothing
            CType(oAtt.GetParameter("CavityVersion"), Parameter).SetStringValue2("6.0", swInConfigurationOpts_e.swAllConfiguration, "")
            CType(oAtt.GetParameter("SoftwareVersion"), Parameter).SetStringValue2("980.0", swInConfigurationOpts_e.swAllConfiguration, "")
            CType(oAtt.GetParameter("FeatureCavityStructure"), Parameter).SetStringValue2(oStruct.GetString, swInConfigurationOpts_e.swAllConfiguration, "")
            oModel.ClearSelection2(True)
            Return oSketch
        End Function

        Private Shared Function Text(ByVal d As Double) As String
            Return d.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A virtual undercut, slot or groove of the parent cavity, at the parent's centre moved dOffset along dRotation (or at oCenter).</summary>
        Public Function MakeAttached(ByVal oParent As Object, ByVal sType As String, ByVal sComponentID As String, ByVal sCavityID As String, ByVal sMachiningID As String,
                                     ByVal sNetName As String, ByVal dDiameter As Double, ByVal dDepth As Double, ByVal dHeight As Double, ByVal dOffset As Double,
                                     ByVal dRotation As Double, ByVal oCenter As MathPoint, Optional ByVal bIsBuiltIn As Boolean = False,
                                     Optional ByVal sMachining() As String = Nothing) As Feature
            Dim oCav As CavityData = TryCast(oParent, CavityData)
            If oCav Is Nothing Then oCav = New CavityData(swApp, oParent, oModel, nUnit)
            Dim oFace As Face2 = Nothing
            If Not oCav.GetCavityFace(oFace) Then Return Nothing
            If oCenter Is Nothing Then oCenter = oCav.getCavityCenterPointOnFace(swApp.GetMathUtility)
            Dim s As New CCavityStructure
            s.CavityID = If(sCavityID = "", Guid.NewGuid.ToString, sCavityID)
            s.CavityType = sType : s.ComponentID = sComponentID : s.CavityIDMachining = sMachiningID
            s.Free1 = oCav.CavityID : s.Free2 = If(bIsBuiltIn, "1", "0") : s.Free5 = Text(dOffset)
            s.NumberofPorts = 1 : s.SetPortNetName(1, sNetName)
            s.SetCircleDia(0, Text(dDiameter)) : s.SetCircleDepth(0, Text(dDepth)) : s.SetCircleAngle(0, Text(dHeight))
            s.AngleAlpha = dRotation
            ' The machining steps: operation, tool, diameter and depth of each in turn.
            If sMachining IsNot Nothing Then
                For i As Integer = 0 To sMachining.Length - 4 Step 4
                    Dim n As Short = CShort(i \ 4 + 1)
                    s.SetMachineOperation(n, sMachining(i)) : s.SetMachineTool(n, sMachining(i + 1)) : s.SetMachineDia(n, sMachining(i + 2)) : s.SetMachineDepth(n, sMachining(i + 3))
                Next
            End If
            Return Make(oFace, oCenter, Metres(dOffset), 0, dRotation, Metres(dDiameter), sComponentID, s)
        End Function
    End Class

    ''' <summary>A virtual cavity or footprint (with its child cavities).</summary>
    Public Class VirtualFootprint
        Private oFeature As Feature
        Private ReadOnly oMaker As VirtualMaker
        Private ReadOnly oModel As ModelDoc2
        Private ReadOnly oCavity As CCavityStructure
        Private ReadOnly oChildren As New List(Of CCavityStructure)

        ''' <summary>The component ID the inserted cavity gets.</summary>
        Public ComponetID As String

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByVal oCavityStruct As Object, Optional ByVal oChildCavities As Object = Nothing)
            oMaker = New VirtualMaker(oApp, oModel, nLengthUnit)
            Me.oModel = oModel
            oCavity = TryCast(oCavityStruct, CCavityStructure)
            If TypeOf oChildCavities Is IEnumerable Then
                For Each o As Object In CType(oChildCavities, IEnumerable)
                    If TypeOf o Is CCavityStructure AndAlso o IsNot oCavity Then oChildren.Add(CType(o, CCavityStructure))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Inserts the cavity on the face at the point, turned by the angle (degrees), and a
        ''' footprint's members at their places from it; True when it was made.
        ''' </summary>
        Public Function InsertCavity(ByVal oFace As Face2, ByVal oPoint As Object, Optional ByVal dRotation As Double = 0, Optional ByVal bOption1 As Boolean = True, Optional ByVal bOption2 As Boolean = True) As Boolean
            oFeature = Nothing
            If oCavity Is Nothing Then Return False
            If ComponetID <> "" Then oCavity.ComponentID = ComponetID
            If oCavity.IsFootPrint Then oCavity.FootPrintID = oCavity.CavityID
            oFeature = oMaker.Make(oFace, TryCast(oPoint, MathPoint), 0, 0, dRotation, MaxDiameter(oCavity), oCavity.ComponentID & If(oCavity.IsFootPrint, "-" & oCavity.PortApplicationName, ""), oCavity)
            If oFeature Is Nothing Then Return False
            For Each c As CCavityStructure In oChildren
                c.ComponentID = oCavity.ComponentID : c.FootPrintID = oCavity.CavityID : c.IsFootPrint = True
                oMaker.Make(oFace, TryCast(oPoint, MathPoint), oMaker.Metres(c.CavityXDim), oMaker.Metres(c.CavityYDim), dRotation, MaxDiameter(c), c.ComponentID & "-" & c.PortApplicationName, c)
            Next
            Return True
        End Function

        ''' <summary>The largest step diameter (metres): the circle that stands for the cavity.</summary>
        Private Function MaxDiameter(ByVal s As CCavityStructure) As Double
            Dim d As Double = 0
            For i As Short = 0 To 12
                d = Math.Max(d, oMaker.Metres((New Utility).EvaluateCircleDia(s.GetCircleDia(i))))
            Next
            Return d
        End Function

        ''' <summary>The feature made by InsertCavity.</summary>
        Public ReadOnly Property GetFeature As Feature
            Get
                Return oFeature
            End Get
        End Property

        ''' <summary>Records the child's feature ID in its parent (VirtualChildFeatureID, a ";" list).</summary>
        Public Sub UpdateChildInfoInParent(ByVal nParentFeatureID As Integer, ByVal nChildFeatureID As Integer)
            Dim oParent As Feature = oModel.FeatureById(nParentFeatureID)
            If oParent Is Nothing Then Exit Sub
            Dim oSub As Feature = oParent.GetFirstSubFeature
            Do While oSub IsNot Nothing
                Dim oAtt As SolidWorks.Interop.sldworks.Attribute = TryCast(oSub.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute)
                Dim p As Parameter = If(oAtt Is Nothing, Nothing, oAtt.GetParameter(VESTVirtualFeature.CVRPConst.sVirtualChildFeatureID))
                If p IsNot Nothing Then
                    Dim s As String = Trim(p.GetStringValue)
                    p.SetStringValue2(If(s = "", "", s & ";") & nChildFeatureID, swInConfigurationOpts_e.swAllConfiguration, "")
                    Exit Sub
                End If
                oSub = oSub.GetNextSubFeature
            Loop
        End Sub
    End Class

    ''' <summary>A virtual undercut of a cavity (sizes in the length unit given).</summary>
    Public Class VirtualUC
        ''' <summary>The undercut's own CavityID (a new one when not set).</summary>
        Public CavityID As String
        Private ReadOnly oMaker As VirtualMaker
        Private ReadOnly oParent As Object
        Private ReadOnly dDiameter, dHeight, dOffset, dDepth, dRotation As Double
        Private ReadOnly sComponentID, sMachiningID, sNetName As String
        Private ReadOnly bIsBuiltIn As Boolean

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByVal oParentCavity As Object, ByVal dDiameter As Double,
                       ByVal dHeight As Double, ByVal dOffset As Double, ByVal dDepth As Double, ByVal dRotation As Double, ByVal sComponentID As String,
                       ByVal sMachiningID As String, ByVal sNetName As String, ByVal bIsBuiltIn As Boolean)
            oMaker = New VirtualMaker(oApp, oModel, nLengthUnit)
            oParent = oParentCavity
            Me.dDiameter = dDiameter : Me.dHeight = dHeight : Me.dOffset = dOffset : Me.dDepth = dDepth : Me.dRotation = dRotation
            Me.sComponentID = sComponentID : Me.sMachiningID = sMachiningID : Me.sNetName = sNetName : Me.bIsBuiltIn = bIsBuiltIn
        End Sub

        Public Function CreateUC(ByVal bOption As Boolean) As Feature
            Return oMaker.MakeAttached(oParent, "UNDERCUT", sComponentID, CavityID, sMachiningID, sNetName, dDiameter, dDepth, dHeight, dOffset, dRotation, Nothing, bIsBuiltIn)
        End Function
    End Class

    ''' <summary>A virtual slot of a cavity (sizes in the length unit given).</summary>
    Public Class VirtualSlot
        Private ReadOnly oMaker As VirtualMaker
        Private ReadOnly oParent As Object
        Private ReadOnly dDiameter, dWidth, dDepth, dRotation As Double
        Private ReadOnly sComponentID, sMachiningID, sNetName As String
        Private sCavityID As String = ""

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByVal oParentCavity As Object, ByVal dDiameter As Double,
                       ByVal dWidth As Double, ByVal dDepth As Double, ByVal dRotation As Double, ByVal sComponentID As String, ByVal sMachiningID As String,
                       ByVal sNetName As String)
            oMaker = New VirtualMaker(oApp, oModel, nLengthUnit)
            oParent = oParentCavity
            Me.dDiameter = dDiameter : Me.dWidth = dWidth : Me.dDepth = dDepth : Me.dRotation = dRotation
            Me.sComponentID = sComponentID : Me.sMachiningID = sMachiningID : Me.sNetName = sNetName
        End Sub

        Public Sub SetSlotId(ByVal sCavityID As String)
            Me.sCavityID = sCavityID
        End Sub

        Public Function CreateSlot(ByVal bOption As Boolean) As Feature
            Return CreateSlotAtLocation(bOption, Nothing, Nothing)
        End Function

        Public Function CreateSlotAtLocation(ByVal bOption As Boolean, ByVal oCenterPoint As MathPoint, ByVal oOption As Object) As Feature
            Return oMaker.MakeAttached(oParent, "SLOT", sComponentID, sCavityID, sMachiningID, sNetName, dDiameter, dDepth, dWidth, 0, dRotation, oCenterPoint)
        End Function
    End Class
End Namespace
