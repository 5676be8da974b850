Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

''' <summary>The rules of the cavity data model: units, the structure list, the structure text, drill and angle rules, manifold XML.</summary>
Public Class CavityDataTests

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
        Assert.Equal(Math.PI, u.ChangeValueInInternalUnitAngle(180, swAngleUnit_e.swDEGREES), 9)
        Assert.Equal(180.0, u.GetValueFromInternalUnitAngle(Math.PI, swAngleUnit_e.swRADIANS), 9)
    End Sub

    <Fact>
    Public Sub MixedFractionsAreReadAndBadTextIsZero()
        Dim u As New Utility
        Assert.Equal(1.375, u.EvaluateCircleDia("1-3/8"), 9)
        Assert.Equal(0.0, u.EvaluateCircleDia("1-2"))
        Assert.Equal(0.0, u.EvaluateCircleDia("3/0"))
    End Sub

    <Fact>
    Public Sub StructureListIsOneBasedAndKeyed()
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
