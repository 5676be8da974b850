Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

''' <summary>
''' Connecting cavities: the connect dialog, the cross-drill plug, the angular connection hole
''' and the recommended connection depth.
''' </summary>
Public Class ConnectJobsTests

    ''' <summary>
    ''' Puts a drill (one bottom port on net P) with CavityByRevolution.ReCreateCavity at the centre
    ''' of a face of the block, or shifted from it, tilted by beta (alpha 0); named "ID-DH". Face A is +Y, B +Z, C -Y (block
    ''' 200 x 150 x 100 mm).
    ''' </summary>
    Private Shared Function Drill(ByVal app As SldWorks, ByVal part As PartDoc, ByVal faceName As String, ByVal id As String, ByVal dia As String, ByVal depth As String, Optional ByVal shift() As Double = Nothing, Optional ByVal beta As Double = 0) As Feature
        part.Pick(faceName, False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim pick() As Double = CType(sm.GetSelectionPoint2(1, -1), Double())
        If shift IsNot Nothing Then pick = {pick(0) + shift(0), pick(1) + shift(1), pick(2) + shift(2)}
        Dim s As New CCavityStructure
        s.CavityID = "GUID-" & id : s.CavityType = "DH" : s.PortApplicationName = "DH" : s.CavityName = "Drill"
        s.SetCircleDia(0, dia) : s.SetCircleDepth(0, depth) : s.SetCircleAngle(0, "118") : s.AngleBeta = beta
        s.NumberofPorts = 1 : s.SetPortNetName(1, "P")
        s.SetMachineOperation(1, "DRILL")
        Dim cbr As New VelneNex.CavityByRevolution(app, part, swLengthUnit_e.swMM)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(pick), MathPoint)
        Assert.True(cbr.ReCreateCavity(face, point, s, id, New CCavityStructs))
        part.ClearSelection2(True)
        Return CType(part.FeatureByName(id & "-DH"), Feature)
    End Function

    Private Shared Function Read(ByVal app As SldWorks, ByVal part As PartDoc, ByVal f As Feature) As CavityData
        Return New CavityData(app, f, part, swLengthUnit_e.swMM)
    End Function

    ' ---- recommended connection depth ----

    ''' <summary>
    ''' A 10 mm drill on face B, 30 deep, meets a 10 mm drill from face A whose axis it crosses
    ''' 50 mm below face B: it should reach the axis and go on by a tenth of the diameter.
    ''' </summary>
    <Fact>
    Public Sub RecommendedDepthReachesTheCrossingAxisAndATenthMore()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav1 As Feature = Drill(app, part, "Face A", "C1", "10", "100")
        Dim cav2 As Feature = Drill(app, part, "Face B", "C2", "10", "30")
        Dim cur, offset, c2c As Double
        Dim parallel As Boolean = True
        Dim depth As Double = VelneNex.EEFunctions.GetRecommendedDepth(app, swLengthUnit_e.swMM, Read(app, part, cav2), Read(app, part, cav1), 1, cur, offset, c2c, parallel)
        Assert.Equal(51.0, depth, 4)
        Assert.Equal(30.0, cur, 4)
        Assert.Equal(0.0, offset, 4)
        Assert.Equal(50.0, c2c, 4)
        Assert.False(parallel)
    End Sub

    ''' <summary>Two drills on one axis from opposite faces: the depth is the distance between their centres.</summary>
    <Fact>
    Public Sub RecommendedDepthOfCoaxialDrillsIsTheirDistance()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav1 As Feature = Drill(app, part, "Face A", "C1", "10", "30")
        Dim cav2 As Feature = Drill(app, part, "Face C", "C2", "10", "30")
        Dim cur, offset As Double
        Dim parallel As Boolean = False
        Dim depth As Double = VelneNex.EEFunctions.GetRecommendedDepth(app, swLengthUnit_e.swMM, Read(app, part, cav2), Read(app, part, cav1), 1, cur, offset, Nothing, parallel)
        Assert.Equal(150.0, depth, 4)
        Assert.True(parallel)
    End Sub

    ' ---- angular connection hole ----

    <Fact>
    Public Sub AngularConnectionHoleIsMadeAndReadBack()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        part.Pick("Face B", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(sm.GetSelectionPoint2(1, -1)), MathPoint)
        Dim ec As New VelneNex.EditCavity(app, part, NoLicenceCheck)
        ec.InsertCavityAngularHoleConnection(face, point, 6, 40, 118, 15, 30, "AH1", "P1", "PNET")
        Dim cd As CavityData = Nothing
        ec.GetCavityAngularHoleCavityData(cd)
        Assert.True(cd.PrepareCavityForRead)
        Assert.Equal("AH1-DH", cd.swFeature.Name)
        Assert.Equal("DH", cd.CavityType)
        Assert.Equal(6.0, Val(cd.GetCircleDia(0)))
        Assert.Equal(30.0, cd.AngleBeta, 6)
        Assert.Equal(15.0, cd.AngleAlpha, 6)
        Assert.Equal("PNET", cd.GetPortNetName(1))
    End Sub

    ''' <summary>A second angular hole with an ID already used is refused: no second hole is made, none read back.</summary>
    <Fact>
    Public Sub AngularConnectionHoleRefusesAnIDInUse()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        part.Pick("Face B", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(sm.GetSelectionPoint2(1, -1)), MathPoint)
        Dim ec As New VelneNex.EditCavity(app, part, NoLicenceCheck)
        ec.InsertCavityAngularHoleConnection(face, point, 6, 40, 118, 15, 30, "AH1", "P1", "PNET")
        Dim refused As String = Nothing
        WhileOpen(Sub() ec.InsertCavityAngularHoleConnection(face, point, 8, 20, 118, 0, 45, "AH1", "P1", "T"),
                  Sub() refused = AnswerMessageBox())
        Assert.NotNull(refused)
        Assert.Equal(1, New LayoutVariables(app, part).GetAllCavityDataCollection(app, part).Count)
        Assert.Equal(6.0, Val(Read(app, part, part.FeatureByName("AH1-DH")).GetCircleDia(0)))
        ' Its read-back is of no hole, not of the one made before.
        Dim cd As CavityData = Nothing
        ec.GetCavityAngularHoleCavityData(cd)
        Assert.False(cd.PrepareCavityForRead)
    End Sub

    ' ---- connect cavities ----

    ''' <summary>
    ''' A 10 mm drill on face B, 30 deep, is connected to a 10 mm drill from face A, 100 deep, whose
    ''' axis it crosses 50 mm below face B: the user picks the drill, then the cavity to connect to
    ''' (its only port is taken), and presses OK. The drill is deepened to the axis and a tenth of
    ''' its diameter on and takes the net of the port it meets.
    ''' </summary>
    <Fact>
    Public Sub ConnectDeepensTheDrillToMeetTheOtherCavity()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav1 As Feature = Drill(app, part, "Face A", "C1", "10", "100")
        Dim cav2 As Feature = Drill(app, part, "Face B", "C2", "10", "30")
        Dim cd As CavityData = Read(app, part, cav1)
        cd.SetPortNetName(1, "T")
        cd.Update(False)
        Dim question As String = Nothing
        WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("C2-DH face"),
                  Sub() part.Pick("C1-DH face"),
                  Sub() Find(Of Button)("frmConnectCavities", "cmdOK").PerformClick(),
                  Sub() question = AnswerMessageBox(DialogResult.Yes))
        ' The ports are in different nets (P and T): the user is asked, and goes on.
        Assert.NotNull(question)
        Assert.Null(Application.OpenForms("frmConnectCavities"))
        Dim after As CavityData = Read(app, part, cav2)
        Assert.Equal(51.0, Val(after.GetDrillDepth), 4)
        Assert.Equal(0.051, CType(CType(CType(cav2.GetDefinition, AdvancedHoleFeatureData).GetNearSideElements, Object()).Last, AdvancedHoleElementData).BlindDepth, 6)
        Assert.Equal("T", after.GetPortNetName(1))
        Assert.Equal(100.0, Val(Read(app, part, cav1).GetDrillDepth), 4)
    End Sub

    ''' <summary>
    ''' With Optimize Depth (energy efficiency) the drill stops at the axis of the cavity it meets
    ''' when that cavity is as wide and runs on past it: no tenth of the diameter more.
    ''' </summary>
    <Fact>
    Public Sub ConnectWithOptimizedDepthStopsAtTheAxis()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Drill(app, part, "Face A", "C1", "10", "100")
        Dim cav2 As Feature = Drill(app, part, "Face B", "C2", "10", "30")
        WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("C2-DH face"),
                  Sub() part.Pick("C1-DH face"),
                  Sub() Find(Of CheckBox)("frmConnectCavities", "chkEEDepthOpt").Checked = True,
                  Sub() Find(Of Button)("frmConnectCavities", "cmdOK").PerformClick())
        Assert.Equal(50.0, Val(Read(app, part, cav2).GetDrillDepth), 4)
    End Sub

    ''' <summary>A drill diameter of 0 is refused on OK: the dialog stays open and nothing changes.</summary>
    <Fact>
    Public Sub ConnectRefusesADrillDiameterOfZero()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Drill(app, part, "Face A", "C1", "10", "100")
        Dim cav2 As Feature = Drill(app, part, "Face B", "C2", "10", "30")
        Dim refused As String = Nothing
        Dim stillOpen As Boolean
        WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("C2-DH face"),
                  Sub() part.Pick("C1-DH face"),
                  Sub() Find(Of TextBox)("frmConnectCavities", "txtDrillDiameter").Text = "0",
                  Sub() Find(Of Button)("frmConnectCavities", "cmdOK").PerformClick(),
                  Sub() refused = AnswerMessageBox(),
                  Sub() stillOpen = Application.OpenForms("frmConnectCavities") IsNot Nothing)
        Assert.NotNull(refused)
        Assert.True(stillOpen)
        Assert.Equal(30.0, Val(Read(app, part, cav2).GetDrillDepth), 4)
    End Sub

    ''' <summary>A cavity parallel to the drill can't be connected to: it is refused and no port is offered.</summary>
    <Fact>
    Public Sub ConnectRefusesAParallelCavity()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Drill(app, part, "Face F", "C1", "10", "30")
        Drill(app, part, "Face B", "C2", "10", "30")
        Dim refused As String = Nothing
        Dim ports As Integer = -1
        WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("C2-DH face"),
                  Sub() part.Pick("C1-DH face"),
                  Sub() refused = AnswerMessageBox(),
                  Sub() ports = Find(Of ComboBox)("frmConnectCavities", "ComboConnectingCavity1Port").Items.Count)
        Assert.NotNull(refused)
        Assert.Equal(0, ports)
    End Sub

    ' ---- cross-drill (construction port) plug ----

    ''' <summary>The construction port cavities chosen in the options: the sample library's plug (drills up to 8.5).</summary>
    Private Shared Sub ChoosePlugInOptions()
        VESTReadCavityData980.EEOptions.ApplicationOptions = New VESTReadCavityData980.EEOptions With {
            .XDrillCavityMM = {New VESTReadCavityData980.XDrillCavityInfo With {.LibraryName = "Ports and Plugs", .CavityName = "PLUG-M10x1"}}}
    End Sub

    ''' <summary>
    ''' Two 8 mm drills (from faces A and E) whose axes cross 50 mm below face B: the user picks them
    ''' as cavities 1 and 2, the dialog proposes the library plug and an 8 mm drill; Continue, a pick
    ''' on face B where the axes are, and OK put plug XP1 there, drilled down to the axes.
    ''' </summary>
    <Fact>
    Public Sub XDrillPlugIsPutWhereItReachesBothCavities()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Drill(app, part, "Face A", "C1", "8", "100")
        Drill(app, part, "Face E", "C2", "8", "120")
        ChoosePlugInOptions()
        Dim proposed As String = Nothing
        Try
            WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).InsertXDrillPlug(),
                      Sub() part.Pick("C1-DH face"),
                      Sub() part.Pick("C2-DH face"),
                      Sub() proposed = Find(Of ComboBox)("Insert_Construction_Holes", "cmbCavity").Text & " " & Find(Of TextBox)("Insert_Construction_Holes", "txtDrillDia").Text,
                      Sub() Find(Of Button)("Insert_Construction_Holes", "btnContinue").PerformClick(),
                      Sub() part.Pick("Face B"),
                      Sub() Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick())
        Finally
            VESTReadCavityData980.EEOptions.ApplicationOptions = Nothing
        End Try
        Assert.Equal("PLUG-M10x1 8", proposed)
        Dim plug As CavityData = Read(app, part, part.FeatureByName("XP1-PORT"))
        Assert.Equal("PLUG-M10x1", plug.CavityName)
        Assert.Equal("1", plug.Free6)
        Assert.Equal("8", plug.GetDrillDia)
        Assert.Equal(50.0, Val(plug.GetDrillDepth), 4)
        Dim c As MathPoint = Nothing
        Assert.True(plug.CavityCenterModelCord(c))
        Assert.Equal(New Double() {0.1, -0.075, 0}, CType(c.ArrayData, Double()))
        Assert.Empty(Application.OpenForms.Cast(Of Form).Where(Function(f) f.Name = "Insert_Construction_Holes" OrElse f.Name = "frmSpecifyLocation"))
    End Sub

    ''' <summary>The options window (its controls have no names).</summary>
    Private Shared Function Options() As Form
        Return Application.OpenForms("MDTools900Settings")
    End Function

    ''' <summary>
    ''' With no construction port cavities in the options, the user is told and the options open;
    ''' the plug chosen there is then offered. Continue before a cavity is proposed is refused.
    ''' </summary>
    <Fact>
    Public Sub XDrillPlugAsksForConstructionPortsFirst()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        VESTReadCavityData980.EEOptions.ApplicationOptions = Nothing
        Dim told As String = Nothing
        Dim offered As Integer = -1
        Dim refused As String = Nothing
        Try
            WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).InsertXDrillPlug(),
                      Sub() told = AnswerMessageBox(),
                      Sub() Options.Controls.OfType(Of ComboBox).First.SelectedItem = "Ports and Plugs",
                      Sub()
                          Dim cavities As CheckedListBox = Options.Controls.OfType(Of CheckedListBox).First
                          cavities.SetItemChecked(cavities.Items.IndexOf("PLUG-M10x1"), True)
                      End Sub,
                      Sub() Options.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick(),
                      Sub() offered = Find(Of ComboBox)("Insert_Construction_Holes", "cmbCavity").Items.Count,
                      Sub() Find(Of Button)("Insert_Construction_Holes", "btnContinue").PerformClick(),
                      Sub() refused = AnswerMessageBox())
        Finally
            VESTReadCavityData980.EEOptions.ApplicationOptions = Nothing
        End Try
        Assert.NotNull(told)
        Assert.Equal(1, offered)
        Assert.NotNull(refused)
        Assert.Null(part.FeatureByName("XP1-PORT"))
    End Sub

    ''' <summary>
    ''' With a wall thickness of 3 to a drill from face E whose axis crosses the drill's, the drill
    ''' moves 3 mm and both radii off that axis, square to both axes, and still connects.
    ''' </summary>
    <Fact>
    Public Sub ConnectKeepsTheWallThicknessToACrossingCavity()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Drill(app, part, "Face A", "C1", "10", "100")
        Dim cav2 As Feature = Drill(app, part, "Face B", "C2", "10", "30")
        Drill(app, part, "Face E", "C3", "10", "120")
        WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("C2-DH face"),
                  Sub() part.Pick("C1-DH face"),
                  Sub() Find(Of TextBox)("frmConnectCavities", "txtWallThickness").Text = "3",
                  Sub() Find(Of CheckBox)("frmConnectCavities", "chkWallThciknessCavity1").Checked = True,
                  Sub() part.Pick("C3-DH face"),
                  Sub() Find(Of RadioButton)("frmConnectCavities", "optWithSide").Checked = True,
                  Sub() Find(Of Button)("frmConnectCavities", "cmdOK").PerformClick())
        Dim c As MathPoint = Nothing
        Assert.True(Read(app, part, cav2).CavityCenterModelCord(c))
        Dim xyz() As Double = CType(c.ArrayData, Double())
        Assert.Equal(0.1, xyz(0), 9)
        Assert.Equal(-0.088, xyz(1), 9)
        Assert.Equal(51.0, Val(Read(app, part, cav2).GetDrillDepth), 4)
    End Sub

    ''' <summary>
    ''' A wall thickness that is no number is refused with a message, beside the cavity and at its
    ''' tip: the drill stays where it was and still connects.
    ''' </summary>
    <Fact>
    Public Sub ConnectRefusesAWallThicknessThatIsNoNumber()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Drill(app, part, "Face A", "C1", "10", "100")
        Dim cav2 As Feature = Drill(app, part, "Face B", "C2", "10", "30")
        Drill(app, part, "Face E", "C3", "10", "120")
        Dim refused As New List(Of String)
        WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("C2-DH face"),
                  Sub() part.Pick("C1-DH face"),
                  Sub() Find(Of TextBox)("frmConnectCavities", "txtWallThickness").Text = "abc",
                  Sub() Find(Of CheckBox)("frmConnectCavities", "chkWallThciknessCavity1").Checked = True,
                  Sub() part.Pick("C3-DH face"),
                  Sub() Find(Of RadioButton)("frmConnectCavities", "optWithSide").Checked = True,
                  Sub() refused.Add(AnswerMessageBox()),
                  Sub() Find(Of RadioButton)("frmConnectCavities", "optWithTip").Checked = True,
                  Sub() refused.Add(AnswerMessageBox()),
                  Sub() Find(Of Button)("frmConnectCavities", "cmdOK").PerformClick())
        Assert.Equal(2, refused.Where(Function(s) s IsNot Nothing).Count)
        Dim c As MathPoint = Nothing
        Assert.True(Read(app, part, cav2).CavityCenterModelCord(c))
        Assert.Equal(-0.075, CType(c.ArrayData, Double())(1), 9)
        Assert.Equal(51.0, Val(Read(app, part, cav2).GetDrillDepth), 4)
    End Sub

    ''' <summary>
    ''' The drill has a built-in undercut (its diameter written as 15-1/2, 4 high about 19 deep)
    ''' where the drill from face E crosses it, 20 deep: the wall thickness of 3 is kept from the
    ''' undercut, so the drill moves 3 mm, the undercut's radius and the other drill's radius off.
    ''' </summary>
    <Fact>
    Public Sub ConnectKeepsTheWallThicknessFromABuiltInUndercut()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Drill(app, part, "Face A", "C1", "10", "100")
        Dim cav2 As Feature = Drill(app, part, "Face B", "C2", "10", "30")
        Drill(app, part, "Face E", "C3", "10", "120", {0, 0, 0.03})
        Dim uc As Feature = Nothing
        Call New VESTCreateSlot980.Slots(app, part, NoLicenceCheck).DrawUndercutFeature(cav2, "C2_UC_0", 0, 0.004, 0.019, 0.008, 0, "P", "GUID-UC", "?", False, uc, True, True)
        Dim ucData As CavityData = Read(app, part, uc)
        ucData.Circle0Dia = "15-1/2"
        ucData.Update()
        WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("C2-DH face"),
                  Sub() part.Pick("C1-DH face"),
                  Sub() Find(Of TextBox)("frmConnectCavities", "txtWallThickness").Text = "3",
                  Sub() Find(Of CheckBox)("frmConnectCavities", "chkWallThciknessCavity1").Checked = True,
                  Sub() part.Pick("C3-DH face"),
                  Sub() Find(Of RadioButton)("frmConnectCavities", "optWithSide").Checked = True,
                  Sub() Find(Of Button)("frmConnectCavities", "cmdOK").PerformClick())
        Dim c As MathPoint = Nothing
        Assert.True(Read(app, part, cav2).CavityCenterModelCord(c))
        Assert.Equal(-0.09075, CType(c.ArrayData, Double())(1), 9)
    End Sub

    ''' <summary>
    ''' The drills' axes cross 20 mm off the middle of face B in X and in Y, and face B is clicked in
    ''' its middle: the plug goes above the crossing, drilled down to the axes as when clicked there.
    ''' </summary>
    <Fact>
    Public Sub XDrillPlugDepthDoesNotDependOnWhereTheFaceIsClicked()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Drill(app, part, "Face A", "C1", "8", "100", {0.02, 0, 0})
        Drill(app, part, "Face E", "C2", "8", "120", {0, -0.02, 0})
        ChoosePlugInOptions()
        Try
            WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).InsertXDrillPlug(),
                      Sub() part.Pick("C1-DH face"),
                      Sub() part.Pick("C2-DH face"),
                      Sub() Find(Of Button)("Insert_Construction_Holes", "btnContinue").PerformClick(),
                      Sub() part.Pick("Face B"),
                      Sub() Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick())
        Finally
            VESTReadCavityData980.EEOptions.ApplicationOptions = Nothing
        End Try
        Dim plug As CavityData = Read(app, part, part.FeatureByName("XP1-PORT"))
        Dim c As MathPoint = Nothing
        Assert.True(plug.CavityCenterModelCord(c))
        Assert.Equal(New Double() {0.12, -0.095, 0}, CType(c.ArrayData, Double()).Select(Function(v) Math.Round(v, 9)))
        Assert.Equal(50.0, Val(plug.GetDrillDepth), 4)
    End Sub

    ''' <summary>
    ''' A 6 mm drill on face C, parallel to a 10 mm drill from face A 3 mm off its axis: 150 across
    ''' less the other's 30, and the overlap allowance 1.1 * sqrt(6² - 5²).
    ''' </summary>
    <Fact>
    Public Sub RecommendedDepthOfParallelDrillsFromOppositeFaces()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav1 As Feature = Drill(app, part, "Face A", "C1", "10", "30", {0.003, 0, 0})
        Dim cav2 As Feature = Drill(app, part, "Face C", "C2", "6", "30")
        Dim cur, offset As Double
        Dim depth As Double = VelneNex.EEFunctions.GetRecommendedDepth(app, swLengthUnit_e.swMM, Read(app, part, cav2), Read(app, part, cav1), 1, cur, offset)
        Assert.Equal(120 + 1.1 * Math.Sqrt(11), depth, 4)
        Assert.Equal(3.0, offset, 4)
    End Sub

    ''' <summary>A drill on face B tilted by 30 meets the axis of a drill from face E 50 mm deep: 50 / cos 30 along its own axis.</summary>
    <Fact>
    Public Sub RecommendedDepthOfAnInclinedDrillIsAlongItsAxis()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav1 As Feature = Drill(app, part, "Face E", "C1", "10", "150")
        Dim cav2 As Feature = Drill(app, part, "Face B", "C2", "10", "30", Nothing, 30)
        Dim cur, offset, c2c As Double
        Dim depth As Double = VelneNex.EEFunctions.GetRecommendedDepth(app, swLengthUnit_e.swMM, Read(app, part, cav2), Read(app, part, cav1), 1, cur, offset, c2c, Nothing, True)
        Assert.Equal(50 / Math.Cos(Math.PI / 6), c2c, 3)
        Assert.Equal(c2c, depth, 3)
    End Sub

    ''' <summary>
    ''' A drill hole of a D03 footprint (F1-P, 7.5 mm, 20 deep) is connected to a 10 mm drill from face A
    ''' whose axis it crosses 50 mm below face B: it is drilled to that axis with the library's 6.8 drill.
    ''' </summary>
    <Fact>
    Public Sub ConnectFromAFootprintDrillHoleTakesALibraryDrill()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(app, part, "Footprints", "D03", "F1", "Face B", "100", "60")
        Drill(app, part, "Face A", "C1", "10", "100", {0.0215, 0, 0})
        WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("F1-P face"),
                  Sub() part.Pick("C1-DH face"),
                  Sub() Find(Of Button)("frmConnectCavities", "cmdOK").PerformClick())
        Dim hole As Feature = part.FeatureByName("F1-P")
        Assert.Equal("6.8", Read(app, part, hole).GetDrillDia)
        Assert.Equal(50.0, Val(Read(app, part, hole).GetDrillDepth), 4)
        Assert.Equal(0.05, CType(CType(CType(hole.GetDefinition, AdvancedHoleFeatureData).GetNearSideElements, Object()).Last, AdvancedHoleElementData).BlindDepth, 6)
    End Sub

    ''' <summary>
    ''' A drill on face B is connected to two drills whose axes cross 50 mm below face B, 20 mm off the
    ''' drill in X and in Y: it moves above the crossing and is drilled 50 deep, as when it stood there.
    ''' </summary>
    <Fact>
    Public Sub ConnectToTwoCavitiesDepthDoesNotDependOnWhereTheDrillStood()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Drill(app, part, "Face A", "C1", "8", "100", {0.02, 0, 0})
        Drill(app, part, "Face E", "C2", "8", "120", {0, -0.02, 0})
        Dim cav3 As Feature = Drill(app, part, "Face B", "C3", "8", "30")
        WhileOpen(Sub() Call New VelneNex.EditCavity(app, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("C3-DH face"),
                  Sub() part.Pick("C1-DH face"),
                  Sub() Find(Of CheckBox)("frmConnectCavities", "chkConnectingCavity2").Checked = True,
                  Sub() part.Pick("C2-DH face"),
                  Sub() Find(Of Button)("frmConnectCavities", "cmdOK").PerformClick())
        Dim c As MathPoint = Nothing
        Assert.True(Read(app, part, cav3).CavityCenterModelCord(c))
        Assert.Equal(New Double() {0.12, -0.095, 0}, CType(c.ArrayData, Double()).Select(Function(v) Math.Round(v, 9)))
        Assert.Equal(50.0, Val(Read(app, part, cav3).GetDrillDepth), 4)
    End Sub

End Class
