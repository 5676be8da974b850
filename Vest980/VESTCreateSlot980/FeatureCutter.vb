' Written for this project from its callers in VelneNex (the maker's library is missing).
' What Slots and OringGroove share: cutting a ring about a cavity's axis or a slot into its face with
' the host calls CavityByRevolution uses (a sketch on the face, a plane at an angle through its line,
' a profile sketch, a revolve cut), the centre tied to the cavity's centre point so that it goes where
' the cavity goes, and writing the cavity attribute that CavityData reads back.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes

Namespace VESTCreateSlot980
    Friend Class FeatureCutter
        Private ReadOnly swApp As SldWorks
        Private ReadOnly oModel As ModelDoc2
        Private ReadOnly nUnit As swLengthUnit_e

        Public Sub New(ByVal oApp As SldWorks, ByVal oPart As ModelDoc2)
            swApp = oApp
            oModel = oPart
            nUnit = LayoutVariables.getMDToolsUnitOfMeasurement(oApp, oPart)
        End Sub

        ''' <summary>The parent cavity, given as its data or its feature.</summary>
        Public Function ParentOf(ByVal oCavity As Object) As CavityData
            If TypeOf oCavity Is CavityData Then Return CType(oCavity, CavityData)
            Return New CavityData(swApp, oCavity, oModel, nUnit)
        End Function

        Public Function Number(ByVal oValue As Object) As Double
            If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 0
            If TypeOf oValue Is Double OrElse IsNumeric(oValue) Then Return CDbl(oValue)
            Return (New Utility).EvaluateCircleDia(oValue)
        End Function

        ''' <summary>A length in metres as the part's unit writes it (e.g. 0.0175 gives "17.5" in mm).</summary>
        Public Function ToUnit(ByVal dMetres As Double) As String
            Return Math.Round((New Utility).GetValueFromInternalUnit(dMetres, nUnit), 6).ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The depth of the cavity's first step (step 0) below its face, in metres.</summary>
        Public Function StepDepth(ByVal oCavity As CavityData) As Double
            Dim u As New Utility
            Return u.ChangeValueInInternalUnit(u.EvaluateCircleDia(oCavity.Circle0Depth), nUnit)
        End Function

        ''' <summary>
        ''' A sketch on the cavity's face with the ring's (or slot's) centre as its first point: the
        ''' cavity's centre moved dOffset along the direction turned dRotation degrees from the
        ''' sketch's X axis, tied to the cavity's centre point (TieToCentre; the names of the
        ''' dimensions that tie it in sDimensions). Gives the centre and that direction in model
        ''' coordinates.
        ''' </summary>
        Private Function FaceSketch(ByVal oParent As CavityData, ByVal oCenter As MathPoint, ByVal dOffset As Double, ByVal dRotation As Double,
                                    ByRef c() As Double, ByRef u() As Double, Optional ByRef sDimensions As String = "") As Sketch
            Dim oFace As Face2 = Nothing
            If oParent Is Nothing OrElse Not oParent.GetCavityFace(oFace) Then Return Nothing
            Dim oMath As MathUtility = swApp.GetMathUtility
            If oCenter Is Nothing Then oCenter = oParent.getCavityCenterPointOnFace(oMath)
            If oCenter Is Nothing Then Return Nothing
            oModel.ClearSelection2(True)
            oFace.Select2(False, 0)
            oModel.InsertSketch2(True)
            Dim oSketch As Sketch = oModel.GetActiveSketch2
            Dim oToModel As MathTransform = oSketch.ModelToSketchTransform.Inverse
            Dim p() As Double = oCenter.MultiplyTransform(oSketch.ModelToSketchTransform).ArrayData
            Dim a As Double = dRotation * Math.PI / 180
            Dim d() As Double = {Math.Cos(a), Math.Sin(a), 0}
            Dim oPoint As SketchPoint = oModel.CreatePoint2(p(0) + d(0) * dOffset, p(1) + d(1) * dOffset, 0)
            c = oMath.CreatePoint(New Double() {p(0) + d(0) * dOffset, p(1) + d(1) * dOffset, 0}).MultiplyTransform(oToModel).ArrayData
            u = oMath.CreateVector(d).MultiplyTransform(oToModel).ArrayData
            sDimensions = TieToCentre(oParent, oSketch, oPoint)
            Return oSketch
        End Function

        ''' <summary>
        ''' Ties a point of the sketch being edited to the cavity's centre point, as frmMove ties a
        ''' slot it has moved (ConstrainCavity): coincident with it when it lies there, else held by a
        ''' horizontal and a vertical dimension from it, so that the feature goes where the cavity
        ''' goes. Gives the dimensions' names ("D1;D2"), or "" for a coincident point.
        ''' </summary>
        Private Function TieToCentre(ByVal oParent As CavityData, ByVal oSketch As Sketch, ByVal oPoint As SketchPoint) As String
            Dim oCentre As SketchPoint = CentrePointOf(oParent)
            If oCentre Is Nothing OrElse oPoint Is Nothing Then Return ""
            Dim oMath As MathUtility = swApp.GetMathUtility
            Dim oCentreSketch As Sketch = oCentre.GetSketch
            Dim q() As Double = oMath.CreatePoint(New Double() {oCentre.X, oCentre.Y, oCentre.Z}).MultiplyTransform(oCentreSketch.ModelToSketchTransform.Inverse).MultiplyTransform(oSketch.ModelToSketchTransform).ArrayData
            If Math.Round(q(0), 6) = Math.Round(oPoint.X, 6) AndAlso Math.Round(q(1), 6) = Math.Round(oPoint.Y, 6) Then
                oSketch.RelationManager.AddRelation(New SketchPoint() {oPoint, oCentre}, swConstraintType_e.swConstraintType_COINCIDENT)
                Return ""
            End If
            Dim sNames(1) As String
            For i As Integer = 0 To 1
                oModel.ClearSelection2(True)
                oPoint.Select2(False, 0)
                oCentre.Select2(True, 0)
                Dim oDim As DisplayDimension = If(i = 0, oModel.AddHorizontalDimension2((oPoint.X + q(0)) / 2, (oPoint.Y + q(1)) / 2, 0),
                                                          oModel.AddVerticalDimension2((oPoint.X + q(0)) / 2, (oPoint.Y + q(1)) / 2, 0))
                If oDim IsNot Nothing Then sNames(i) = CType(oDim.GetDimension, Dimension).Name
            Next
            oModel.ClearSelection2(True)
            Return sNames(0) & ";" & sNames(1)
        End Function

        ''' <summary>The cavity's centre point: the first point of its sketch on the face, or of its hole's position sketch.</summary>
        Private Shared Function CentrePointOf(ByVal oParent As CavityData) As SketchPoint
            Dim oPoint As SketchPoint = Nothing
            If oParent.GetFPNonParentCavityCenterSketchPoint(oPoint) Then Return oPoint
            If Not oParent.IsAdvanceHoleCavity OrElse oParent.swFeature Is Nothing Then Return Nothing
            Dim f As Feature = oParent.swFeature.GetFirstSubFeature
            Do While f IsNot Nothing
                Dim oSketch As Sketch = TryCast(f.GetSpecificFeature2, Sketch)
                If oSketch IsNot Nothing AndAlso oSketch.GetSketchPoints2 IsNot Nothing Then Return CType(oSketch.GetSketchPoints2, Object())(0)
                f = f.GetNextSubFeature
            Loop
            Return Nothing
        End Function

        Private Function ToSketch(ByVal oSketch As Sketch, ByVal p() As Double) As Double()
            Dim oMath As MathUtility = swApp.GetMathUtility
            Return oMath.CreatePoint(p).MultiplyTransform(oSketch.ModelToSketchTransform).ArrayData
        End Function

        Private Shared Function Along(ByVal c() As Double, ByVal a() As Double, ByVal s As Double, ByVal u() As Double, ByVal t As Double) As Double()
            Return New Double() {c(0) + a(0) * s + u(0) * t, c(1) + a(1) * s + u(1) * t, c(2) + a(2) * s + u(2) * t}
        End Function

        ''' <summary>
        ''' A revolve cut named sName about an axis parallel to the cavity's, dOffset off it: the ring
        ''' from radius dR0 to dR1 between depths dZ0 and dZ1 below the face (metres). Its face sketch
        ''' and work plane carry Cavity-ID- and WORKPLANEID- attributes that point at sCavityID. With
        ''' dStepDepth (the depth of the cavity's step 0) its profile has that depth as a dimension
        ''' along the axis from the face, the one the code links to the cavity's step 0.
        ''' </summary>
        Public Function RevolveRing(ByVal oParent As CavityData, ByVal sName As String, ByVal sCavityID As String, ByVal dOffset As Double, ByVal dRotation As Double,
                                    ByVal dZ0 As Double, ByVal dZ1 As Double, ByVal dR0 As Double, ByVal dR1 As Double, Optional ByVal dStepDepth As Double = 0) As Feature
            Dim c() As Double = Nothing, u() As Double = Nothing
            Dim oAxis As MathVector = Nothing
            If oParent Is Nothing OrElse Not oParent.CavityAxis(oAxis) Then Return Nothing
            Dim oFaceSketch As Sketch = FaceSketch(oParent, Nothing, dOffset, dRotation, c, u)
            If oFaceSketch Is Nothing Then Return Nothing
            Dim pc() As Double = ToSketch(oFaceSketch, c)
            Dim dAngle As Double = dRotation * Math.PI / 180, dLength As Double = Math.Max(dR1, 0.001)
            Dim oLine As SketchSegment = oModel.CreateLine2(pc(0), pc(1), 0, pc(0) + dLength * Math.Cos(dAngle), pc(1) + dLength * Math.Sin(dAngle), 0)
            oModel.InsertSketch2(True)
            AddRefID(oFaceSketch, "Cavity-ID-" & sName, sCavityID)
            Dim oFace As Face2 = Nothing
            oParent.GetCavityFace(oFace)
            oModel.ClearSelection2(True)
            oFace.Select2(False, 0)
            oLine.Select2(True, 0)
            oModel.CreatePlaneAtAngle3(Math.PI / 2, False, False)
            Dim oPlane As Feature = oModel.Extension.GetLastFeatureAdded()
            AddRefID(oPlane, "WORKPLANEID-" & sName, sCavityID)
            oPlane.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)
            oModel.ClearSelection2(True)
            oPlane.Select2(False, 0)
            oModel.InsertSketch2(True)
            Dim oProfile As Sketch = oModel.GetActiveSketch2
            Dim a() As Double = oAxis.ArrayData
            Dim p()() As Double = {Along(c, a, dZ0, u, 0), Along(c, a, dZ1, u, 0), Along(c, a, dZ0, u, dR0), Along(c, a, dZ1, u, dR0), Along(c, a, dZ1, u, dR1), Along(c, a, dZ0, u, dR1)}
            For i As Integer = 0 To p.Length - 1
                p(i) = ToSketch(oProfile, p(i))
            Next
            Dim oAxisLine As SketchSegment = oModel.CreateLine2(p(0)(0), p(0)(1), 0, p(1)(0), p(1)(1), 0)
            oAxisLine.ConstructionGeometry = (dR0 > 0)
            If dR0 > 0 Then oModel.CreateLine2(p(2)(0), p(2)(1), 0, p(3)(0), p(3)(1), 0)
            oModel.CreateLine2(p(3)(0), p(3)(1), 0, p(4)(0), p(4)(1), 0)
            oModel.CreateLine2(p(4)(0), p(4)(1), 0, p(5)(0), p(5)(1), 0)
            oModel.CreateLine2(p(5)(0), p(5)(1), 0, p(2)(0), p(2)(1), 0)
            If dStepDepth > 0 Then
                Dim q0() As Double = ToSketch(oProfile, Along(c, a, 0, u, 0)), q1() As Double = ToSketch(oProfile, Along(c, a, dStepDepth, u, 0))
                Dim oTop As SketchPoint = oModel.CreatePoint2(q0(0), q0(1), 0)
                Dim oStep As SketchPoint = oModel.CreatePoint2(q1(0), q1(1), 0)
                oModel.ClearSelection2(True)
                oTop.Select2(False, 0)
                oStep.Select2(True, 0)
                oModel.AddDimension2((q0(0) + q1(0)) / 2, (q0(1) + q1(1)) / 2, 0)
                oModel.ClearSelection2(True)
            End If
            oModel.InsertSketch2(True)
            oModel.ClearSelection2(True)
            oProfile.Select2(False, 0)
            oAxisLine.Select2(True, 4)
            Dim oCut As Feature = oModel.FeatureManager.FeatureRevolveCut(2 * Math.PI, False, 0, 0, 0, True, True)
            oModel.ClearSelection2(True)
            If oCut Is Nothing Then Return Nothing
            oCut.Name = FreeName(sName)
            oFaceSketch.Select2(False, 0)
            oModel.BlankSketch()
            oModel.ClearSelection2(True)
            Return oCut
        End Function

        ''' <summary>
        ''' An extruded cut named sName: a slot dLength long (centre to centre) and dWidth wide on the
        ''' cavity's face, centred on oCenter (or the cavity's centre), turned dRotation degrees, dDepth
        ''' deep; sDimensions takes the names of the dimensions that tie it to the cavity's centre.
        ''' </summary>
        Public Function CutSlot(ByVal oParent As CavityData, ByVal sName As String, ByVal sCavityID As String, ByVal oCenter As MathPoint, ByVal dRotation As Double,
                                ByVal dLength As Double, ByVal dWidth As Double, ByVal dDepth As Double, Optional ByRef sDimensions As String = "") As Feature
            Dim c() As Double = Nothing, u() As Double = Nothing
            Dim oSketch As Sketch = FaceSketch(oParent, oCenter, 0, dRotation, c, u, sDimensions)
            If oSketch Is Nothing Then Return Nothing
            Dim pc() As Double = ToSketch(oSketch, c)
            Dim a As Double = dRotation * Math.PI / 180
            Dim dx As Double = Math.Cos(a) * dLength / 2, dy As Double = Math.Sin(a) * dLength / 2
            Dim nx As Double = -Math.Sin(a) * dWidth / 2, ny As Double = Math.Cos(a) * dWidth / 2
            oModel.CreateLine2(pc(0) - dx + nx, pc(1) - dy + ny, 0, pc(0) + dx + nx, pc(1) + dy + ny, 0)
            oModel.CreateArc2(pc(0) + dx, pc(1) + dy, 0, pc(0) + dx + nx, pc(1) + dy + ny, 0, pc(0) + dx - nx, pc(1) + dy - ny, 0, -1)
            oModel.CreateLine2(pc(0) + dx - nx, pc(1) + dy - ny, 0, pc(0) - dx - nx, pc(1) - dy - ny, 0)
            oModel.CreateArc2(pc(0) - dx, pc(1) - dy, 0, pc(0) - dx - nx, pc(1) - dy - ny, 0, pc(0) - dx + nx, pc(1) - dy + ny, 0, -1)
            oModel.InsertSketch2(True)
            AddRefID(oSketch, "Cavity-ID-" & sName, sCavityID)
            oModel.ClearSelection2(True)
            oSketch.Select2(False, 0)
            Dim oCut As Feature = oModel.FeatureManager.FeatureCut4(True, False, False, swEndConditions_e.swEndCondBlind, 0, dDepth, 0, False, False, False, False, 0, 0,
                                                                    False, False, False, False, False, True, True, False, False, False, 0, 0, False, False)
            oModel.ClearSelection2(True)
            If oCut Is Nothing Then Return Nothing
            oCut.Name = FreeName(sName)
            Return oCut
        End Function

        Private Function FreeName(ByVal sName As String) As String
            Dim s As String = sName
            Dim i As Integer = 1
            Do While oModel.FeatureByName(s) IsNot Nothing
                s = sName & "-" & i
                i += 1
            Loop
            Return s
        End Function

        ''' <summary>Tags a feature with a VestMDTools attribute (REFFEATUREID = sID), as CavityByRevolution tags its sketches and planes.</summary>
        Public Function AddRefID(ByVal oFeature As Feature, ByVal sAttName As String, ByVal sID As String) As Boolean
            Dim oDef As AttributeDef = swApp.DefineAttribute("VestMDTools")
            oDef.AddParameter(CavityData.RefIDParameter, swParamType_e.swParamTypeString, 0, 0)
            oDef.Register()
            Dim oAtt As SolidWorks.Interop.sldworks.Attribute = oDef.CreateInstance5(oModel, oFeature, FreeAttributeName(sAttName), 1, 1)
            If oAtt Is Nothing Then Return False
            Return CType(oAtt.GetParameter(CavityData.RefIDParameter), Parameter).SetStringValue2(sID, swInConfigurationOpts_e.swAllConfiguration, "")
        End Function

        Private Function FreeAttributeName(ByVal sName As String) As String
            Dim s As String = sName
            Dim i As Integer = 1
            Do While oModel.FeatureManager.IsNameUsed(swNameType_e.swAttributeName, s)
                s = sName & "-" & i
                i += 1
            Loop
            Return s
        End Function

        Private Shared ReadOnly AttributeNames() As String = BuildAttributeNames()

        Private Shared Function BuildAttributeNames() As String()
            Dim l As New List(Of String) From {"CavityID", "CavityVersion", "SoftwareVersion", "CavityIDMachining", "CavityName", "CavityType", "AngleAlpha",
                                               "PortApplicationName", "NumberofPorts", "IsSunCavity", "IsFootPrint", "IsDimensionedFromThisCav", "FOOTPRINTID",
                                               "CircleDia0", "CircleDepth0", "CircleAngle0", "Centeroffset", "Port1NetName"}
            For i As Integer = 1 To 10
                l.Add("Free" & i)
            Next
            For i As Integer = 1 To 7
                l.AddRange({"MachineOperation" & i, "MachineTool" & i, "MachineDia" & i, "MachineDepth" & i})
            Next
            Return l.ToArray()
        End Function

        ''' <summary>
        ''' Writes the cavity attribute on a cut made for a parent cavity: its type, IDs and net, the
        ''' parent's CavityID in Free1, Free2 "1" when built in, circle 0 as diameter, depth and
        ''' height or width (the part's unit), the rotation (degrees) in AngleAlpha, then the extra
        ''' name/value pairs given.
        ''' </summary>
        Public Function AddCavityAttribute(ByVal oFeature As Feature, ByVal sType As String, ByVal oParent As CavityData, ByVal sCavityID As String, ByVal sMachiningID As String,
                                           ByVal sNetName As String, ByVal bIsBuiltIn As Boolean, ByVal dDiameter As Double, ByVal dDepth As Double, ByVal dHeight As Double,
                                           ByVal dRotation As Double, ByVal sExtra() As String) As SolidWorks.Interop.sldworks.Attribute
            Dim oDef As AttributeDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")
            For Each sName As String In AttributeNames
                oDef.AddParameter(sName, swParamType_e.swParamTypeDouble, 0, 0)
            Next
            oDef.Register()
            Dim oAtt As SolidWorks.Interop.sldworks.Attribute = oDef.CreateInstance5(oModel, oFeature, FreeAttributeName("Att" & oFeature.Name), 1, swInConfigurationOpts_e.swThisConfiguration)
            If oAtt Is Nothing Then Return Nothing
            For Each sName As String In AttributeNames
                CType(oAtt.GetParameter(sName), Parameter).SetStringValue2(" ", swInConfigurationOpts_e.swAllConfiguration, "")
            Next
            Dim values As New List(Of String) From {"CavityID", sCavityID, "CavityVersion", "6.0", "SoftwareVersion", "980.0", "CavityIDMachining", sMachiningID,
                                                    "CavityType", sType, "Free1", oParent.CavityID, "Free2", If(bIsBuiltIn, "1", "0"), "NumberofPorts", "1",
                                                    "Port1NetName", sNetName, "CircleDia0", ToUnit(dDiameter), "CircleDepth0", ToUnit(dDepth),
                                                    "CircleAngle0", ToUnit(dHeight), "AngleAlpha", dRotation.ToString(Globalization.CultureInfo.InvariantCulture)}
            If sExtra IsNot Nothing Then values.AddRange(sExtra)
            For i As Integer = 0 To values.Count - 2 Step 2
                Dim p As Parameter = oAtt.GetParameter(values(i))
                If p IsNot Nothing Then p.SetStringValue2(If(values(i + 1) = "", " ", values(i + 1)), swInConfigurationOpts_e.swAllConfiguration, "")
            Next
            Return oAtt
        End Function
    End Class
End Namespace
