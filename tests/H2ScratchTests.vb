Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

Public Class H2Scratch
    <Fact>
    Public Sub InsertAndRead()
        Dim app As New SldWorks()
        Dim part As PartDoc = app.NewPart()
        Assert.True(part.Pick("Face A", False))
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim pt As Object = sm.GetSelectionPoint2(1, -1)
        Dim mu As MathUtility = CType(app.GetMathUtility, MathUtility)
        Dim s As New CCavityStructure
        s.CavityID = "GUID-1" : s.ComponentID = "C1" : s.CavityType = "DH" : s.PortApplicationName = "DH" : s.CavityName = "Drill10"
        s.SetCircleDia(0, "10") : s.SetCircleDepth(0, "30") : s.SetCircleAngle(0, "118")
        s.SetPortNetName(1, "P") : s.NumberofPorts = 1
        s.SetMachineOperation(1, "DRILL") : s.AngleBeta = 30 : s.AngleAlpha = 15 : s.SetPortFlow(1, 12.5) : s.SetPortType(1, "Pressure") : s.SetPortRank(1, 2)
        Dim cbr As New VelneNex.CavityByRevolution(app, part, swLengthUnit_e.swMM)
        Dim ok As Boolean = cbr.ReCreateCavity(face, CType(mu.CreatePoint(pt), MathPoint), s, "C1", New CCavityStructs)
        Console.WriteLine("insert: " & ok)
        Dim f As Feature = CType(part.FeatureByName("C1-DH"), Feature)
        Console.WriteLine("feature: " & (f IsNot Nothing))
        Dim cd As New CavityData(app, f, part, swLengthUnit_e.swMM)
        Console.WriteLine(cd.CavityID & " " & cd.CavityType & " " & CStr(cd.GetCircleDia(0)) & " " & CStr(cd.GetCircleDepth(0)) & " " & cd.GetPortNetName(1) & " face=" & cd.FaceLocation)
        Console.WriteLine("beta=" & cd.AngleBeta & " alpha=" & cd.AngleAlpha & " comp=" & cd.ComponentID & " disp=" & cd.DisplayName & " fp=" & cd.IsFootPrint & " sun=" & cd.IsSunCavity & " flow=" & cd.GetPortFlow(1) & " type=" & cd.GetPortType(1) & " rank=" & cd.GetPortRank(1) & " ports=" & cd.NumberofPorts & " prof=" & cd.GetProfileSketchName & " dn=" & cd.GetCircleDepthParamName(0))
        Dim ax As MathVector = Nothing
        Console.WriteLine("axis " & cd.CavityAxis(ax) & " " & If(ax Is Nothing, "", String.Join(",", CType(ax.ArrayData, Double()))))
        Dim lv As New LayoutVariables(app, part)
        Console.WriteLine("all=" & lv.GetAllCavityDataCollection(app, part).Count & " guid=" & (lv.GetCavityDataWithGUID(app, part, "GUID-1") IsNot Nothing))
        Console.WriteLine("supp=" & lv.SuppressUnSuppressCavityOrFP(app, f, True) & " " & f.IsSuppressed)
        Console.WriteLine("unsupp=" & lv.SuppressUnSuppressCavityOrFP(app, f, False) & " " & f.IsSuppressed)
        Console.WriteLine("del=" & lv.DeleteCavityOrFootPrint(app, part, f, True, True, True) & " left=" & (part.FeatureByName("C1-DH") IsNot Nothing) & " all=" & lv.GetAllCavityDataCollection(app, part).Count)
        Dim c As MathPoint = Nothing
        Console.WriteLine("center: " & cd.CavityCenterModelCord(c))
        If c IsNot Nothing Then Console.WriteLine(String.Join(",", CType(c.ArrayData, Double())) & " pick=" & String.Join(",", CType(pt, Double())))
    End Sub
End Class
