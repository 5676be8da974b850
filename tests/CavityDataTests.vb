Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

''' <summary>
''' A cavity made by VelneNex's CavityByRevolution reads back through CavityData; then the rules of
''' the cavity data model: units, the structure list, the structure text, drill and angle rules,
''' manifold XML.
''' </summary>
Public Class CavityDataTests

    ''' <summary>
    ''' Puts a 10 x 30 drill, ID C1, on face A of a new block at the face's pick point. With a beta
    ''' angle (alpha then 15) CavityByRevolution makes a revolve cut carrying the cavity attribute;
    ''' without one, a Hole Wizard hole carrying the structure text.
    ''' </summary>
    Private Shared Function InsertDrill(ByVal app As SldWorks, ByVal part As PartDoc, ByRef pick() As Double, ByVal AngleBeta As Double) As Feature
        ' Selecting face A puts it at index 1 of the selection manager, from which both the face
        ' and the point where it was picked are read; the pick array goes back to the caller
        ' through ByRef so a test can compare the cavity centre with it.
        part.Pick("Face A", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        pick = CType(sm.GetSelectionPoint2(1, -1), Double())
        ' One drill step at index 0 (diameter 10, depth 30, tip angle 118) and one port at index
        ' 1; ports count from 1 while circle steps count from 0.
        Dim s As New CCavityStructure
        s.CavityID = "GUID-1" : s.CavityType = "DH" : s.PortApplicationName = "DH" : s.CavityName = "Drill10"
        s.SetCircleDia(0, "10") : s.SetCircleDepth(0, "30") : s.SetCircleAngle(0, "118") : s.AngleBeta = AngleBeta
        s.NumberofPorts = 1 : s.SetPortNetName(1, "P") : s.SetPortFlow(1, 12.5) : s.SetPortType(1, "Pressure") : s.SetPortRank(1, 2)
        s.SetMachineOperation(1, "DRILL")
        ' Alpha is set only when beta is not 0, so the Hole Wizard case built with beta 0 carries
        ' no alpha.
        If AngleBeta <> 0 Then s.AngleAlpha = 15
        ' With swMM, the texts "10" and "30" and the port values are read as millimetres.
        Dim cbr As New VelneNex.CavityByRevolution(app, part, swLengthUnit_e.swMM)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(pick), MathPoint)
        ' The last argument is an empty structure list, because this drill is not a footprint
        ' member; a failed insert stops the test here.
        Assert.True(cbr.ReCreateCavity(face, point, s, "C1", New CCavityStructs))
        ' The feature is named by the ID given to ReCreateCavity, a dash and the port application
        ' name, so "C1" and "DH" give "C1-DH".
        Return CType(part.FeatureByName("C1-DH"), Feature)
    End Function

    ''' <summary>
    ''' Beta 30 takes the revolve-cut branch of InsertDrill, and each value set there is checked as
    ''' CavityData reads it back from the feature.
    ''' </summary>
    <Fact>
    Public Sub CavityWrittenByCavityByRevolutionReadsBack()
        Dim app As New SldWorks()
        Dim part As PartDoc = app.NewPart()
        Dim pick() As Double = Nothing
        Dim cd As New CavityData(app, InsertDrill(app, part, pick, 30), part, swLengthUnit_e.swMM)
        Assert.True(cd.PrepareCavityForRead)
        Assert.Equal("RevCut", cd.swFeature.GetTypeName)
        Assert.Equal("GUID-1", cd.CavityID)
        Assert.Equal("DH", cd.CavityType)
        Assert.Equal("C1", cd.ComponentID)
        Assert.Equal("10", cd.GetCircleDia(0))
        Assert.Equal("30", cd.GetCircleDepth(0))
        ' Step 0's depth is read from a named dimension, and this is the name the revolve cut
        ' gives it.
        Assert.Equal("D3", cd.GetCircleDepthParamName(0))
        ' Beta is read from the work plane's dimension, which holds 90 - beta; alpha from the
        ' placement sketch's dimension, which CavityData set when the cavity was made.
        Assert.Equal(30.0, cd.AngleBeta, 9)
        Assert.Equal(15.0, cd.AngleAlpha, 9)
        Assert.Equal("P", cd.GetPortNetName(1))
        ' Flow, type and rank travel in the extended properties (Free4).
        Assert.Equal(12.5, cd.GetPortFlow(1))
        Assert.Equal("Pressure", cd.GetPortType(1))
        Assert.Equal(2, cd.GetPortRank(1))
        Assert.False(cd.IsFootPrint)
        Assert.Equal("A", cd.FaceLocation)
        Dim c As MathPoint = Nothing
        Assert.True(cd.CavityCenterModelCord(c))
        ' The cavity centre equals the face's pick point exactly, so ReCreateCavity places the
        ' cavity at that point with no offset.
        Assert.Equal(pick, CType(c.ArrayData, Double()))
        Dim ax As MathVector = Nothing
        ' With beta 30 the expected Y component below is −cos 30° ≈ −0.866, so the axis has a
        ' component along −Y.
        Assert.True(cd.CavityAxis(ax))
        ' The axis leans by beta off face A's inward normal.
        Assert.Equal(-Math.Cos(Math.PI / 6), CType(ax.ArrayData, Double())(1), 9)
    End Sub

    ''' <summary>
    ''' Beta 0 makes a Hole Wizard hole, and the same values come back from the structure text
    ''' alone; passing Nothing for the ByRef pick just discards the point.
    ''' </summary>
    <Fact>
    Public Sub HoleWizardCavityReadsBackFromItsStructureText()
        Dim app As New SldWorks()
        Dim part As PartDoc = app.NewPart()
        Dim cd As New CavityData(app, InsertDrill(app, part, Nothing, 0), part, swLengthUnit_e.swMM)
        Assert.True(cd.IsAdvanceHoleCavity)
        Assert.False(cd.IsVirtual)
        Assert.Equal("GUID-1", cd.CavityID)
        Assert.Equal("C1", cd.ComponentID)
        Assert.Equal("30", cd.GetCircleDepth(0))
        Assert.Equal(12.5, cd.GetPortFlow(1))
        Assert.Equal("A", cd.FaceLocation)
    End Sub

    ''' <summary>
    ''' Both members carry FootPrintID "FP-1", so the one whose CavityID is "FP-1" is the parent;
    ''' they differ in port application name and in X offset (0 and 20 mm).
    ''' </summary>
    <Fact>
    Public Sub FootprintMemberFindsItsParentAndSitsAtItsOffset()
        Dim app As New SldWorks()
        Dim part As PartDoc = app.NewPart()
        part.Pick("Face A", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim pick() As Double = CType(sm.GetSelectionPoint2(1, -1), Double())
        Dim coll As New CCavityStructs
        For Each m As String() In {New String() {"FP-1", "P1", "0"}, New String() {"FP-2", "P2", "20"}}
            Dim s As New CCavityStructure
            s.CavityID = m(0) : s.PortApplicationName = m(1) : s.CavityXDim = m(2) : s.CavityYDim = "0"
            s.CavityType = "DH" : s.IsFootPrint = True : s.FootPrintID = "FP-1"
            s.SetCircleDia(0, "8") : s.SetCircleDepth(0, "20") : s.SetCircleAngle(0, "118")
            coll.Add(s)
        Next
        Dim cbr As New VelneNex.CavityByRevolution(app, part, swLengthUnit_e.swMM)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(pick), MathPoint)
        ' Item(1) is the first member added (FP-1), because the list is 1-based; the whole list is
        ' passed so the other members are placed as well.
        Assert.True(cbr.ReCreateCavity(face, point, coll.Item(1), "F1", coll))
        ' The member's feature name is the ID "F1", a dash and its port application name "P2".
        Dim member As New CavityData(app, part.FeatureByName("F1-P2"), part, swLengthUnit_e.swMM)
        Dim parent As Feature = Nothing
        Assert.True(member.GetFootPrintParentCavity(parent))
        Assert.Equal("FP-1", New CavityData(app, parent, part, swLengthUnit_e.swMM).CavityID)
        Dim c As MathPoint = Nothing
        Assert.True(member.CavityCenterModelCord(c))
        ' CavityXDim "20" is in millimetres, so the member sits 0.02 m along model X from the pick
        ' point.
        Assert.Equal(pick(0) + 0.02, CType(c.ArrayData, Double())(0), 9)
    End Sub

    ''' <summary>
    ''' The feature from InsertDrill is suppressed and then unsuppressed in turn, then deleted with
    ''' all three True flags.
    ''' </summary>
    <Fact>
    Public Sub SuppressTogglesAndDeleteTakesSketchesAndPlanes()
        Dim app As New SldWorks()
        Dim part As PartDoc = app.NewPart()
        Dim cavity As Feature = InsertDrill(app, part, Nothing, 30)
        Dim lv As New LayoutVariables(app, part)
        ' Suppressing is a toggle: the first call suppresses, the second unsuppresses.
        Assert.True(lv.SuppressUnSuppressCavityOrFP(app, cavity, False))
        Assert.True(cavity.IsSuppressed)
        Assert.True(lv.SuppressUnSuppressCavityOrFP(app, cavity, False))
        Assert.False(cavity.IsSuppressed)
        Assert.True(lv.DeleteCavityOrFootPrint(app, part, cavity, True, True, True))
        ' After the delete the layout finds no cavity, and the old feature no longer yields a
        ' selection sketch.
        Assert.Equal(0, lv.GetAllCavityDataCollection(app, part).Count)
        Assert.False((New CavityData(app, cavity, part, swLengthUnit_e.swMM)).GetCavitySelectionSketch(Nothing))
    End Sub

    <Fact>
    Public Sub LengthsGoToMetresAndBack()
        Dim u As New Utility
        Assert.Equal(0.0125, u.ChangeValueInInternalUnit(12.5, swLengthUnit_e.swMM), 9)
        ' Text is read as a diameter: a fraction of an inch.
        Assert.Equal(0.0127, u.ChangeValueInInternalUnit("1/2", swLengthUnit_e.swINCHES), 9)
        Assert.Equal(1.0, u.GetValueFromInternalUnit(0.0254, swLengthUnit_e.swINCHES), 9)
        Assert.Equal(0.3, u.GetValueFromInternalUnit(0.3, swLengthUnit_e.swMETER), 9)
    End Sub

    <Fact>
    Public Sub AnglesGoToRadiansAndBack()
        Dim u As New Utility
        ' 180 degrees gives π radians.
        Assert.Equal(Math.PI, u.ChangeValueInInternalUnitAngle(180, swAngleUnit_e.swDEGREES), 9)
        Assert.Equal(180.0, u.GetValueFromInternalUnitAngle(Math.PI, swAngleUnit_e.swRADIANS), 9)
    End Sub

    <Fact>
    Public Sub MixedFractionsAreReadAndBadTextIsZero()
        Dim u As New Utility
        ' "1-3/8" is read as 1 + 3/8 = 1.375; "1-2" has no fraction after the dash and "3/0"
        ' divides by zero, and both give 0.
        Assert.Equal(1.375, u.EvaluateCircleDia("1-3/8"), 9)
        Assert.Equal(0.0, u.EvaluateCircleDia("1-2"))
        Assert.Equal(0.0, u.EvaluateCircleDia("3/0"))
    End Sub

    <Fact>
    Public Sub StructureListIsOneBasedAndKeyed()
        ' Item takes either a 1-based position or the key given to Add; an empty key stores a
        ' without a key, and removing position 1 moves b up to position 1.
        Dim l As New CCavityStructs
        Dim a As New CCavityStructure With {.CavityID = "A"}
        Dim b As New CCavityStructure With {.CavityID = "B"}
        l.Add(a, "")
        l.Add(b, "KB")
        Assert.Same(a, l.Item(1))
        Assert.Same(b, l.Item("KB"))
        l.Remove(1)
        Assert.Equal(1, l.Count)
        Assert.Same(b, l.Item(1))
    End Sub

    <Fact>
    Public Sub StructureTextReadsBackEveryValue()
        Dim s As New CCavityStructure
        s.CavityID = "G-1" : s.CavityType = "CV" : s.IsFootPrint = True : s.AngleBeta = 30
        s.SetCircleDia(2, "12.5") : s.SetPortNetName(3, "P<1>") : s.SetPortFlow(1, 20)
        s.SetAddedOperation(0, New CCavityStructure.AddedOperation With {.StepIndex = 0, .OperationType = CCavityStructure.OpType.Cheese_Head_counter_Bore})
        Dim r As New CCavityStructure
        Assert.True(r.LoadFromString(s.GetString))
        Assert.Equal("G-1", r.CavityID)
        Assert.True(r.IsFootPrint)
        Assert.Equal(30.0, r.AngleBeta)
        Assert.Equal("12.5", r.GetCircleDia(2))
        Assert.Equal("P<1>", r.GetPortNetName(3))
        Assert.Equal(20.0, r.GetPortFlow(1))
        Assert.Equal(CCavityStructure.OpType.Cheese_Head_counter_Bore, r.GetAddedOperation(0).OperationType)
        Assert.False(r.LoadFromString("not a structure"))
    End Sub

    <Fact>
    Public Sub DrillIsCircle12ElseTheLastStep()
        Dim s As New CCavityStructure
        s.SetCircleDia(0, "20") : s.SetCircleDia(3, "10") : s.SetCircleDepth(3, "40")
        Assert.Equal(3S, s.GetDrillIndex)
        Assert.Equal("40", s.GetDrillDepth)
        s.SetCircleDia(12, "6")
        Assert.Equal(12S, s.GetDrillIndex)
        Assert.Equal(-1S, (New CCavityStructure).GetDrillIndex)
    End Sub

    <Fact>
    Public Sub EnvelopeAngleSumsAndWraps()
        ' Both arguments are Nothing, so this angle arithmetic needs no host or feature. "300+90"
        ' sums to 390, which wraps to 30 with True; "30-90" gives −60, which wraps to 300 with
        ' True and stays −60 with False.
        Dim cd As New CavityData(Nothing, Nothing)
        Assert.Equal(30.0, cd.GetCorrectFPEnvelopeAngle("300+90", True), 9)
        Assert.Equal(300.0, cd.GetCorrectFPEnvelopeAngle("30-90", True), 9)
        Assert.Equal(-60.0, cd.GetCorrectFPEnvelopeAngle("30-90", False), 9)
    End Sub

    <Fact>
    Public Sub ManifoldXmlGivesNetsFromOne()
        Dim m As New VESTManifold980.Manifold
        Assert.True(m.ReadFromXMLString("<Manifold LengthUnit=""mm""><Nets><Net Name=""P"" Color=""255""/><Net><NetName>T</NetName></Net></Nets></Manifold>"))
        Assert.Equal("mm", m.LengthUnit)
        Assert.Equal(2S, m.NumberOfNets)
        Assert.Equal("P", m.GetNet(1).NetName)
        Assert.Equal(255, m.GetNet(1).Netcolor)
        Assert.Equal("T", m.GetNet(2).NetName)
        Assert.False(m.ReadFromXMLString("<Manifold"))
        Assert.Equal(0S, m.NumberOfNets)
    End Sub

    <Fact>
    Public Sub PressureConvertsBetweenBarAndPsi()
        Dim u As New Utility
        Assert.Equal(145.03773773, u.ConvertPressureValue("10", "bar", "psi"), 6)
        Assert.Equal(10.0, u.ConvertPressureValue(10, "psi", "PSI"), 9)
    End Sub

End Class
