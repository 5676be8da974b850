Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

''' <summary>
''' The insert jobs: a library cavity or footprint through frmInsertCavity and frmSpecifyLocation,
''' cavities handed over from the schematic, mounting holes, upgrading cavities of older versions,
''' and cavities from structure data.
''' </summary>
Public Class InsertJobsTests

    ' ---- insert a library cavity ----

    ''' <summary>
    ''' Inserts a library cavity as a user does through Insert Cavity: chooses the library and the
    ''' cavity, types the ID and the first net, presses OK, picks the face in the host, types X and
    ''' Y and presses OK of the location dialog. Returns the cavity's read-back data (Nothing when
    ''' the cavity was not made). Other jobs' tests use it to put a cavity on a part.
    ''' </summary>
    Friend Shared Function InsertLibraryCavity(ByVal swApp As SldWorks, ByVal part As PartDoc, ByVal library As String, ByVal cavity As String,
                                               ByVal id As String, ByVal face As String, ByVal x As String, ByVal y As String,
                                               Optional ByVal net As String = "P") As CavityData
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        WhileOpen(Sub() ec.InsertNewCavity(),
                  Sub() Find(Of ListBox)("frmInsertCavity", "lstLibraryName").SelectedItem = library,
                  Sub()
                      Find(Of ListBox)("frmInsertCavity", "lstCavityName").SelectedItem = cavity
                      Find(Of TextBox)("frmInsertCavity", "txtComponentID").Text = id
                      Find(Of TextBox)("frmInsertCavity", "_txtNetName_0").Text = net
                      Find(Of Button)("frmInsertCavity", "cmdOK").PerformClick()
                  End Sub,
                  Sub() part.Pick(face, False),
                  Sub()
                      Find(Of TextBox)("frmSpecifyLocation", "txtXVal").Text = x
                      Find(Of TextBox)("frmSpecifyLocation", "txtYVal").Text = y
                      Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick()
                  End Sub)
        Dim lv As New LayoutVariables(swApp, part)
        For Each cd As CavityData In lv.GetAllCavityDataCollection(swApp, part)
            If cd.ComponentID = id Then Return cd
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub InsertNewCavityPutsTheLibraryCavityAtTheTypedPlace()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cd As CavityData = InsertLibraryCavity(swApp, part, "Ports and Plugs", "SAE-6", "P1", "Face A", "40", "30")
        Assert.NotNull(cd)
        Assert.Equal("SAE-6", cd.CavityName)
        Assert.Equal("A", cd.FaceLocation)
        Assert.Equal("8", cd.GetCircleDia(12))
        Assert.Equal("20", cd.GetCircleDepth(12))
        Assert.Equal("P", cd.GetPortNetName(1))
        ' X and Y from the corner of face A (the top, Y 0) that the location dialog measures from.
        Assert.Equal(New Double() {0.04, 0, -0.03}, Centres(swApp, part)("P1"))
    End Sub

    <Fact>
    Public Sub InsertNewFootprintMakesItsDrillAndBoltHoles()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Assert.NotNull(InsertLibraryCavity(swApp, part, "Footprints", "D03", "F1", "Face B", "100", "60"))
        ' The footprint, its four drill holes at their library offsets, its bolt holes in one group.
        Dim made As List(Of String) = New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part).Cast(Of CavityData) _
            .Select(Function(cd) cd.swFeature.Name & " " & cd.CavityXDim & " " & cd.CavityYDim).ToList()
        Assert.Equal({"F1-FP  ", "F1-P 21.5 25.9", "F1-T 12.7 15.5", "F1-A 21.5 5.1", "F1-B 30.2 15.5", "F1-BHGroup1 0 0"}, made)
        ' The group sits at its first bolt hole, BH1, on the footprint's own point (X 100, Y 60 on face B).
        Assert.Equal(New Double() {0.1, -0.09, 0}, Centres(swApp, part)("F1-BHGroup1"))
        ' Each member is tied to the footprint.
        Dim parent As Feature = Nothing
        Assert.True(New CavityData(swApp, part.FeatureByName("F1-T"), part, swLengthUnit_e.swMM).GetFootPrintParentCavity(parent))
        Assert.Equal("F1-FP", parent.Name)
    End Sub

    ''' <summary>OK of the insert dialog with the given ID: the message it shows, if any.</summary>
    Private Shared Function OkWithId(ByVal swApp As SldWorks, ByVal part As PartDoc, ByVal id As String) As String
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim said As String = Nothing
        WhileOpen(Sub() ec.InsertNewCavity(),
                  Sub() Find(Of ListBox)("frmInsertCavity", "lstLibraryName").SelectedItem = "Ports and Plugs",
                  Sub()
                      Find(Of ListBox)("frmInsertCavity", "lstCavityName").SelectedItem = "SAE-6"
                      Find(Of TextBox)("frmInsertCavity", "txtComponentID").Text = id
                      Find(Of Button)("frmInsertCavity", "cmdOK").PerformClick()
                  End Sub,
                  Sub()
                      ' The location dialog opens only once the ID is accepted.
                      If Application.OpenForms("frmSpecifyLocation") Is Nothing Then said = AnswerMessageBox()
                  End Sub)
        Return said
    End Function

    ' An empty ID and an ID already used are refused before a face is asked for.
    <Fact>
    Public Sub InsertNeedsAnUnusedId()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Assert.Equal("Please enter the Component ID.", OkWithId(swApp, part, " "))
        Assert.NotNull(InsertLibraryCavity(swApp, part, "Ports and Plugs", "SAE-6", "P1", "Face A", "40", "30"))
        Assert.Equal("Cavity ID already exists. Please enter a different Cavity ID.", OkWithId(swApp, part, "P1"))
        Assert.Single(New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part).Cast(Of CavityData), Function(c) c.CavityType = "PORT")
        Assert.Null(OkWithId(swApp, part, "P2"))
    End Sub

    ''' <summary>The depths of a hole's elements added up (mm), or of those of one diameter (mm).</summary>
    Private Shared Function HoleDepth(ByVal part As PartDoc, ByVal feature As String, Optional ByVal diameter As Double = 0) As Double
        Dim hole As AdvancedHoleFeatureData = CType(CType(part.FeatureByName(feature), Feature).GetDefinition, AdvancedHoleFeatureData)
        Return Math.Round(CType(hole.GetNearSideElements, Object()).Cast(Of AdvancedHoleElementData) _
            .Where(Function(e) diameter = 0 OrElse Math.Abs(e.Diameter * 1000 - diameter) < 0.001).Sum(Function(e) e.BlindDepth) * 1000, 6)
    End Function

    ''' <summary>
    ''' The sample library read as the code reads it: each cavity's hole elements add up to its library
    ''' depth (a port, a cartridge cavity, a footprint's lone drill hole and bolt holes) and threads have
    ''' their length; the cartridge's net rows show, the net typed goes to its bottom port, and its
    ''' valve's envelope is drawn.
    ''' </summary>
    <Fact>
    Public Sub LibraryCavitiesAreAsDeepAsTheLibraryAndTakeTheTypedNet()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim rows As Boolean() = Nothing
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).InsertNewCavity(),
                  Sub() Find(Of ListBox)("frmInsertCavity", "lstLibraryName").SelectedItem = "Cartridge Valves",
                  Sub()
                      Find(Of ListBox)("frmInsertCavity", "lstCavityName").SelectedItem = "CV08-2"
                      rows = {Find(Of TextBox)("frmInsertCavity", "_txtNetName_0").Visible, Find(Of TextBox)("frmInsertCavity", "_txtNetName_1").Visible}
                  End Sub)
        Assert.Equal({True, True}, rows)
        Assert.NotNull(InsertLibraryCavity(swApp, part, "Ports and Plugs", "SAE-6", "P1", "Face A", "40", "30"))
        Assert.Equal("T", InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "C1", "Face B", "60", "60", "T").GetPortNetName(1))
        Assert.NotNull(InsertLibraryCavity(swApp, part, "Footprints", "D03", "F1", "Face C", "100", "60"))
        Assert.Equal({20.0, 41.3, 20.0, 15.0}, {"P1-PORT", "C1-CV", "F1-P", "F1-BHGroup1"}.Select(Function(f) HoleDepth(part, f)).ToArray())
        Assert.Equal({12.0, 15.0}, {HoleDepth(part, "P1-PORT", 14.3), HoleDepth(part, "C1-CV", 19.05)})
        Assert.NotNull(part.FeatureByName("ENVELOPESKETCHID-C1"))
    End Sub

    ' ---- insert cavities handed over from the schematic ----

    ''' <summary>A cavity as the schematic hands it over: its name, ID, type and first net.</summary>
    Private Shared Function SchematicCavity(ByVal name As String, ByVal id As String, ByVal type As String, ByVal net As String) As VESTManifold980.Cavity
        Dim c As New VESTManifold980.Cavity
        c.CavityName = name : c.ComponentID = id : c.CavityID = "SCH-" & id
        c.CavityType = type : c.PortApplicationName = type : c.Port1NetName = net : c.NumberOfPorts = 1
        Return c
    End Function

    <Fact>
    Public Sub SchematicCavityIsFoundInTheLibraryAndInsertedWithItsNet()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim success As Boolean
        WhileOpen(Sub() ec.InsertCavityfromSchematic({SchematicCavity("SAE-6", "P7", "PORT", "T")}, success, True),
                  Sub() part.Pick("Face B", False),
                  Sub()
                      Find(Of TextBox)("frmSpecifyLocation", "txtXVal").Text = "50"
                      Find(Of TextBox)("frmSpecifyLocation", "txtYVal").Text = "20"
                      Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick()
                  End Sub)
        Dim cd As CavityData = Nothing
        For Each c As CavityData In New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part)
            If c.ComponentID = "P7" Then cd = c
        Next
        Assert.NotNull(cd)
        Assert.Equal("SCH-P7", cd.CavityID)
        Assert.Equal("B", cd.FaceLocation)
        Assert.Equal("20", cd.GetCircleDepth(12))
        Assert.Equal("T", cd.GetPortNetName(1))
        Assert.True(success)
    End Sub

    ' A cavity whose ID is in use, or whose name no library holds, is not inserted: a message says why.
    <Fact>
    Public Sub SchematicCavityWithAnIdInUseOrUnknownNameIsRefused()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Assert.NotNull(InsertLibraryCavity(swApp, part, "Ports and Plugs", "SAE-6", "P1", "Face A", "40", "30"))
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim success As Boolean
        Dim said As String = Nothing
        WhileOpen(Sub() ec.InsertCavityfromSchematic({SchematicCavity("SAE-6", "P1", "PORT", "T")}, success, True),
                  Sub() said = AnswerMessageBox())
        Assert.Equal("Component ID already exists.Please enter a different component ID.", said)
        WhileOpen(Sub() ec.InsertCavityfromSchematic({SchematicCavity("SAE-99", "P2", "PORT", "T")}, success, True),
                  Sub() said = AnswerMessageBox())
        Assert.Equal("Cavity data doesn't exist. (P2: SAE-99)", said)
        Assert.Null(Application.OpenForms("frmSpecifyLocation"))
        Assert.Equal({"P1"}, Centres(swApp, part).Keys.ToArray())
    End Sub

    <Fact>
    Public Sub SchematicOrificePlugIsMergedIntoThePickedCavity()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Assert.NotNull(InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "C1", "Face A", "40", "30", ""))
        Dim orifice As VESTManifold980.Cavity = SchematicCavity("ORIFICE-M6", "OP1", "PORT", "P")
        orifice.IsOrifice = True
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim success As Boolean
        Dim asked As String = Nothing
        WhileOpen(Sub() ec.InsertCavityfromSchematic({orifice}, success, True),
                  Sub() part.Pick("C1-CV face", False),
                  Sub()
                      Find(Of CheckBox)("frmSelectOrificeCavity", "optMergeCavities").Checked = True
                      Find(Of Button)("frmSelectOrificeCavity", "cmdOK").PerformClick()
                  End Sub,
                  Sub() asked = AnswerMessageBox(),
                  Sub() Find(Of Button)("frmMachiningSequence", "cmdOK").PerformClick())
        ' The cavity had no net at its bottom port: the user was asked before it took the plug's.
        Assert.StartsWith("Net name not specified for the cavity", asked)
        ' Merged: one cavity, now under the ID the dialog made of C1 and the plug's (C1-OP1), whose
        ' last step is the plug's drill and whose machining sequence starts with it.
        Assert.DoesNotContain("OP1", Centres(swApp, part).Keys)
        Dim cd As CavityData = Read(swApp, part, "C1-OP1-CV")
        Assert.Equal("C1-OP1", cd.ComponentID)
        Assert.Equal("CV08-2-ORIFICE-M6", cd.CavityName)
        Assert.Equal("4", cd.GetCircleDia(12))
        Assert.Equal("Drill 4", cd.GetMachineTool(1))
        Assert.Contains("ORIFICE-M6", cd.AddedOrificeData)
    End Sub

    ' ---- mounting holes ----

    ''' <summary>The centre of each cavity on the part, by its ID (the first cavity of an ID).</summary>
    Private Shared Function Centres(ByVal swApp As SldWorks, ByVal part As PartDoc) As Dictionary(Of String, Double())
        Dim d As New Dictionary(Of String, Double())
        For Each cd As CavityData In New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part)
            Dim c As MathPoint = Nothing
            cd.CavityCenterModelCord(c)
            If Not d.ContainsKey(cd.ComponentID) Then d(cd.ComponentID) = CType(c.ArrayData, Double()).Select(Function(v) Math.Round(v, 6)).ToArray()
        Next
        Return d
    End Function

    <Fact>
    Public Sub MountingHolesGoAtTheTypedDistanceFromTheEdges()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        WhileOpen(Sub() ec.InsertMountingHoles(),
                  Sub()
                      Find(Of ComboBox)("frmInsetMHnew", "cmbLibrary").SelectedItem = "Bolt Holes"
                      Find(Of ComboBox)("frmInsetMHnew", "cmbCavity").SelectedItem = "M8x20"
                      Find(Of RadioButton)("frmInsetMHnew", "rdMHcount4").Checked = True
                  End Sub,
                  Sub() part.Pick("Face B", False),
                  Sub()
                      Find(Of TextBox)("frmInsetMHnew", "txtDist").Text = "15"
                      Find(Of TextBox)("frmInsetMHnew", "txtComponentID").Text = "MH"
                      Find(Of Button)("frmInsetMHnew", "btnOK").PerformClick()
                  End Sub)
        ' Face B (the front, Z 0) of the 200 x 150 block: a hole 15 mm in from each corner.
        Dim c As Dictionary(Of String, Double()) = Centres(swApp, part)
        Assert.Equal(New Double() {0.015, -0.015, 0}, c("MH1"))
        Assert.Equal(New Double() {0.015, -0.135, 0}, c("MH2"))
        Assert.Equal(New Double() {0.185, -0.015, 0}, c("MH3"))
        Assert.Equal(New Double() {0.185, -0.135, 0}, c("MH4"))
        Dim cd As New CavityData(swApp, part.FeatureByName("MH1-BH"), part, swLengthUnit_e.swMM)
        Assert.Equal("M8x20", cd.CavityName)
        ' A threaded hole is blind: the library depth.
        Assert.Equal("24", cd.GetCircleDepth(12))
    End Sub

    <Fact>
    Public Sub MountingHolesForAGivenCavityTakeTheLibraryDataAndTheDiagonal()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim bolt As New VESTManifold980.Cavity With {.LibraryName = "Bolt Holes", .CavityName = "M10x25", .FacePreference = 63}
        WhileOpen(Sub() ec.InsertMountingHolesHyDrawInterface(bolt, 2, False, True, 20),
                  Sub() part.Pick("Face A", False),
                  Sub()
                      Find(Of TextBox)("frmInsetMHnew", "txtComponentID").Text = "MB"
                      Find(Of Button)("frmInsetMHnew", "btnOK").PerformClick()
                  End Sub)
        ' Two holes on face A (the top, Y 0) on one diagonal, 20 mm in from the edges.
        Dim c As Dictionary(Of String, Double()) = Centres(swApp, part)
        Assert.Equal(2, c.Count)
        Assert.Equal(New Double() {0.02, 0, -0.02}, c("MB1"))
        Assert.Equal(New Double() {0.18, 0, -0.08}, c("MB2"))
        Assert.Equal("30", New CavityData(swApp, part.FeatureByName("MB1-BH"), part, swLengthUnit_e.swMM).GetCircleDepth(12))
    End Sub

    ' Holes that would not lie wholly on the face are refused with a message; nothing is made.
    <Fact>
    Public Sub MountingHolesOffTheFaceAreRefused()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim said As String = Nothing, proposed As String = Nothing
        WhileOpen(Sub() ec.InsertMountingHoles(),
                  Sub()
                      Find(Of ComboBox)("frmInsetMHnew", "cmbLibrary").SelectedItem = "Bolt Holes"
                      Find(Of ComboBox)("frmInsetMHnew", "cmbCavity").SelectedItem = "M10x25"
                  End Sub,
                  Sub() part.Pick("Face B", False),
                  Sub()
                      proposed = Find(Of TextBox)("frmInsetMHnew", "txtDist").Text
                      Find(Of TextBox)("frmInsetMHnew", "txtDist").Text = "3"
                      Find(Of TextBox)("frmInsetMHnew", "txtComponentID").Text = "MH"
                      Find(Of Button)("frmInsetMHnew", "btnOK").PerformClick()
                  End Sub,
                  Sub() said = AnswerMessageBox())
        ' The 10 mm hole (its step 0): 3 mm of wall and half the hole are proposed, and 3 puts it over the edge.
        Assert.Equal("8", proposed)
        Assert.Equal("Holes are outside of the manifold face.", said)
        Assert.Empty(Centres(swApp, part))
    End Sub

    ' ---- mounting holes, older dialog ----

    <Fact>
    Public Sub LibraryMountingHolesGoOnThePickedFaceAtTheEdgeDistance()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        ' As the dialog last closed (copy, cut, show IDs ...) leaves the shared cancel flag.
        VelneNex.EnumAndConst.isCancel = True
        WhileOpen(Sub()
                      VelneNex.frmInsertMountingHole.SetResourceManager(New VestLocalization.ResManager)
                      VelneNex.frmInsertMountingHole.GetInstance(swApp, part, swLengthUnit_e.swMM).ShowForm()
                  End Sub,
                  Sub() Find(Of ListBox)("frmInsertMountingHole", "lstLibraryName").SelectedItem = "Bolt Holes",
                  Sub()
                      Find(Of ListBox)("frmInsertMountingHole", "lstCavityName").SelectedItem = "M10x25"
                      Find(Of TextBox)("frmInsertMountingHole", "TextDistEdge").Text = "25"
                      Find(Of Button)("frmInsertMountingHole", "cmdOK").PerformClick()
                  End Sub,
                  Sub() part.Pick("Face E", False))
        ' Face E (X 200) of the 100 deep, 150 high block: four holes 25 mm in from its edges,
        ' named after the default ID MBolt.
        Dim c As Dictionary(Of String, Double()) = Centres(swApp, part)
        Assert.Equal(4, c.Count)
        Assert.Equal(New Double() {0.2, -0.025, -0.025}, c("MBolt1"))
        Assert.Equal(New Double() {0.2, -0.125, -0.025}, c("MBolt2"))
        Assert.Equal(New Double() {0.2, -0.025, -0.075}, c("MBolt3"))
        Assert.Equal(New Double() {0.2, -0.125, -0.075}, c("MBolt4"))
        Dim cd As New CavityData(swApp, part.FeatureByName("MBolt1-BH"), part, swLengthUnit_e.swMM)
        Assert.Equal("M10x25", cd.CavityName)
        Assert.Equal("E", cd.FaceLocation)
    End Sub

    ' Without a distance from the edges no face is asked for and nothing is made.
    <Fact>
    Public Sub LibraryMountingHolesNeedTheEdgeDistance()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim said As String = Nothing
        Dim faceAsked As Boolean
        WhileOpen(Sub()
                      VelneNex.frmInsertMountingHole.SetResourceManager(New VestLocalization.ResManager)
                      VelneNex.frmInsertMountingHole.GetInstance(swApp, part, swLengthUnit_e.swMM).ShowForm()
                  End Sub,
                  Sub() Find(Of ListBox)("frmInsertMountingHole", "lstLibraryName").SelectedItem = "Bolt Holes",
                  Sub()
                      Find(Of ListBox)("frmInsertMountingHole", "lstCavityName").SelectedItem = "M10x25"
                      Find(Of TextBox)("frmInsertMountingHole", "TextDistEdge").Text = ""
                      Find(Of Button)("frmInsertMountingHole", "cmdOK").PerformClick()
                  End Sub,
                  Sub() said = AnswerMessageBox(),
                  Sub() faceAsked = Application.OpenForms("frmSelectFace") IsNot Nothing)
        Assert.Equal("Enter the distance from edge.", said)
        Assert.False(faceAsked)
        Assert.Empty(Centres(swApp, part))
    End Sub

    ' ---- upgrade or convert cavities of older versions ----

    ''' <summary>A library cavity as a structure, the way the insert dialogs copy it.</summary>
    Private Shared Function LibraryStructure(ByVal swApp As SldWorks, ByVal library As String, ByVal cavity As String, ByVal subs As CCavityStructs) As CCavityStructure
        Dim library_ As New VESTDatabaseutility980.CavityLibrary(New LayoutVariables(swApp).LibraryPath, "MM")
        Dim members() As VESTManifold980.Cavity = Nothing
        Dim s As New CCavityStructure
        VelneNex.frmInsertCavity.CopyDataFromWELRITOCavity(library_.GetSelectedCavity(library, cavity, members), s)
        s.LibraryName = library
        If members IsNot Nothing Then
            For Each m As VESTManifold980.Cavity In members
                Dim ms As New CCavityStructure
                VelneNex.frmInsertCavity.CopyDataFromWELRITOCavity(m, ms)
                ms.LibraryName = library
                subs.Add(ms)
            Next
        End If
        library_.CloseConn()
        Return s
    End Function

    ''' <summary>A face of the part and its pick point (the face's centre), as a caller hands them on.</summary>
    Private Shared Function FaceAndPoint(ByVal swApp As SldWorks, ByVal part As PartDoc, ByVal face As String, ByRef point As MathPoint) As Face2
        part.Pick(face, False)
        Dim sm As SelectionMgr = part.SelectionManager
        point = CType(swApp.GetMathUtility, MathUtility).CreatePoint(sm.GetSelectionPoint2(1, -1))
        Dim f As Face2 = sm.GetSelectedObject6(1, -1)
        part.ClearSelection2(True)
        Return f
    End Function

    <Fact>
    Public Sub UpgradedCavityIsMadeAgainFromItsStructure()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim point As MathPoint = Nothing
        Dim face As Face2 = FaceAndPoint(swApp, part, "Face A", point)
        Dim s As CCavityStructure = LibraryStructure(swApp, "Ports and Plugs", "SAE-6", New CCavityStructs)
        Dim cbr As New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM)
        Assert.True(cbr.UpgradePrvCavity("U1", face, point, s, New CCavityStructs))
        ' Made again as a revolve cut of this version, at the point handed on.
        Dim cd As New CavityData(swApp, part.FeatureByName("U1"), part, swLengthUnit_e.swMM)
        Assert.Equal("RevCut", cd.swFeature.GetTypeName)
        Assert.Equal("SAE-6", cd.CavityName)
        Assert.Equal("A", cd.FaceLocation)
        Assert.Equal(CType(point.ArrayData, Double()), Centres(swApp, part)("U1"))
    End Sub

    ' On a virtual design the footprint is drawn turned by the rotation handed on: a member 21.5 mm along X and 25.9 mm along Y, turned by 90 degrees, lies 25.9 mm back along X and 21.5 mm along Y.
    <Fact>
    Public Sub VirtualUpgradeTurnsTheFootprintByTheRotationGiven()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim point As MathPoint = Nothing
        Dim face As Face2 = FaceAndPoint(swApp, part, "Face B", point)
        Dim subs As New CCavityStructs
        Dim s As CCavityStructure = LibraryStructure(swApp, "Footprints", "D03", subs)
        Dim cbr As New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM)
        Assert.True(cbr.UpgradePrvCavity("V1", face, point, s, subs, Nothing, 90, True))
        Dim parent As SketchPoint = CType(CType(part.FeatureByName("V1-FP"), Feature).GetSpecificFeature2, Sketch).GetSketchPoints2(0)
        Dim member As SketchPoint = CType(CType(part.FeatureByName("V1-P"), Feature).GetSpecificFeature2, Sketch).GetSketchPoints2(0)
        Assert.Equal(-0.0259, member.X - parent.X, 6)
        Assert.Equal(0.0215, member.Y - parent.Y, 6)
    End Sub

    <Fact>
    Public Sub ConvertedCavityIsMadeAsAHoleOfThisVersion()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim point As MathPoint = Nothing
        Dim face As Face2 = FaceAndPoint(swApp, part, "Face B", point)
        Dim s As CCavityStructure = LibraryStructure(swApp, "Ports and Plugs", "SAE-6", New CCavityStructs)
        Dim cbr As New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM)
        Assert.True(cbr.UpgradePrvCavityForConvert("U2", face, point, s, New CCavityStructs))
        ' A straight cavity becomes a hole named after its ID and application.
        Dim cd As New CavityData(swApp, part.FeatureByName("U2-PORT"), part, swLengthUnit_e.swMM)
        Assert.Equal("AdvHoleWzd", cd.swFeature.GetTypeName)
        Assert.Equal("U2", cd.ComponentID)
        Assert.Equal("B", cd.FaceLocation)
        Assert.Equal("20", cd.GetCircleDepth(12))
        Assert.Equal(CType(point.ArrayData, Double()), Centres(swApp, part)("U2"))
    End Sub

    ' A cavity placed 60 mm off the block: the upgrade and the convert both refuse it with the code's own message, and no cavity is made.
    <Fact>
    Public Sub UpgradeOrConvertOffTheBlockIsRefused()
        For Each convert As Boolean In {False, True}
            Dim part As PartDoc = Nothing
            Dim swApp As SldWorks = NewHost(part)
            Dim point As MathPoint = Nothing
            Dim face As Face2 = FaceAndPoint(swApp, part, "Face B", point)
            point = CType(swApp.GetMathUtility, MathUtility).CreatePoint(New Double() {0.26, -0.075, 0})
            Dim s As CCavityStructure = LibraryStructure(swApp, "Ports and Plugs", "SAE-6", New CCavityStructs)
            Dim cbr As New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM)
            Dim made As Boolean = True
            Dim said As New List(Of String)
            WhileOpen(Sub() made = If(convert, cbr.UpgradePrvCavityForConvert("U3", face, point, s, New CCavityStructs), cbr.UpgradePrvCavity("U3", face, point, s, New CCavityStructs)),
                      Sub() said.Add(AnswerMessageBox()), Sub() said.Add(AnswerMessageBox()), Sub() said.Add(AnswerMessageBox()))
            Assert.False(made)
            Assert.Equal({"Unable to create cavity" & vbCrLf & "Cavity may be lying outside manifold block."}, said.Where(Function(m) m IsNot Nothing).ToArray())
            Assert.Empty(Centres(swApp, part))
        Next
    End Sub

    ' ---- insert or re-create a cavity from structure data ----

    <Fact>
    Public Sub InsertCavityNewMakesTheStructureAtTheChosenPointWithTheNewDrill()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim point As MathPoint = Nothing
        Dim face As Face2 = FaceAndPoint(swApp, part, "Face A", point)
        Dim subs As New CCavityStructs
        Dim s As CCavityStructure = LibraryStructure(swApp, "Ports and Plugs", "SAE-6", subs)
        s.ComponentID = "N1"
        Dim cbr As New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM)
        ' What the location dialog leaves for the insertion: the face and point, the drill, the net.
        VelneNex.mdlInsertCavity.oFaceToInsert = face
        VelneNex.mdlInsertCavity.oPointToInsert = point
        VelneNex.mdlInsertCavity.NewCavityDepth = 35
        VelneNex.mdlInsertCavity.NewCavityDia = "9"
        VelneNex.mdlInsertCavity.NewCavityNetname = "T"
        Assert.True(cbr.InsertCavityNew(s, subs, "SAE-6"))
        Dim cd As New CavityData(swApp, part.FeatureByName("N1-PORT"), part, swLengthUnit_e.swMM)
        Assert.Equal("SAE-6", cd.CavityName)
        Assert.Equal("35", cd.GetCircleDepth(12))
        Assert.Equal("9", cd.GetCircleDia(12))
        Assert.Equal("T", cd.GetPortNetName(1))
        Assert.Equal(CType(point.ArrayData, Double()), Centres(swApp, part)("N1"))
    End Sub

    ' With no face chosen there is nothing to insert on: False, and the part is unchanged.
    <Fact>
    Public Sub InsertCavityNewWithoutAFaceMakesNothing()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim subs As New CCavityStructs
        Dim s As CCavityStructure = LibraryStructure(swApp, "Ports and Plugs", "SAE-6", subs)
        s.ComponentID = "N2"
        Dim cbr As New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM)
        VelneNex.mdlInsertCavity.oFaceToInsert = Nothing
        Assert.False(cbr.InsertCavityNew(s, subs, "SAE-6"))
        Assert.Empty(Centres(swApp, part))
    End Sub

    <Fact>
    Public Sub CavityIsMadeAgainInclined()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim old As CavityData = InsertLibraryCavity(swApp, part, "Ports and Plugs", "SAE-6", "C1", "Face A", "40", "30")
        Dim point As MathPoint = Nothing
        old.CavityCenterModelCord(point)
        Dim face As Face2 = Nothing
        old.GetCavityFace2(face)
        Dim s As CCavityStructure = LibraryStructure(swApp, "Ports and Plugs", "SAE-6", New CCavityStructs)
        s.ComponentID = "C1" : s.CavityID = old.CavityID : s.AngleBeta = 30
        Dim cbr As New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM)
        cbr.ReCreateCavityForInclination(swApp, part, old.swFeature, point, face, swLengthUnit_e.swMM, s, New CCavityStructs)
        ' The hole is replaced by a revolve cut at 30 degrees at the same place, same ID.
        Dim cd As CavityData = Assert.Single(New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part).Cast(Of CavityData), Function(c) c.CavityType = "PORT")
        Assert.Equal("C1", cd.ComponentID)
        Assert.Equal("RevCut", cd.swFeature.GetTypeName)
        Assert.Equal(30.0, cd.AngleBeta, 6)
        Assert.Equal(CType(point.ArrayData, Double()), Centres(swApp, part)("C1"))
    End Sub

    <Fact>
    Public Sub FootprintMembersAreReadIntoStructures()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim point As MathPoint = Nothing
        Dim face As Face2 = FaceAndPoint(swApp, part, "Face B", point)
        ' A D03 footprint converted from the structures of an older one.
        Dim subs As New CCavityStructs
        Dim s As CCavityStructure = LibraryStructure(swApp, "Footprints", "D03", subs)
        Dim cbr As New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM)
        Assert.True(cbr.UpgradePrvCavityForConvert("F1", face, point, s, subs))
        Dim fp As New CavityData(swApp, part.FeatureByName("F1-FP"), part, swLengthUnit_e.swMM)
        Dim coll As New CCavityStructs
        cbr.PopulateFPDataNewForInclination(swApp, part, fp, coll, swLengthUnit_e.swMM)
        ' The drill holes and the bolt holes of the group, each with its place in the footprint, the parent left out.
        Assert.Equal({"P", "T", "A", "B", "BH1", "BH2", "BH3", "BH4"}, Enumerable.Range(1, coll.Count).Select(Function(i) coll.Item(i).PortApplicationName).ToArray())
        Assert.All(Enumerable.Range(1, coll.Count), Sub(i) Assert.Equal(fp.CavityID, coll.Item(i).FootPrintID))
        Assert.Equal({"21.5", "25.9"}, {coll.Item(1).CavityXDim, coll.Item(1).CavityYDim})
        Assert.Equal({"40.5", "-0.75"}, {coll.Item(6).CavityXDim, coll.Item(6).CavityYDim})
    End Sub

    ''' <summary>
    ''' The insert dialog ends after its insertion, on a real and on a virtual part, and when the
    ''' location is cancelled, so the command opens it again; in multiple mode it comes back for the
    ''' next cavity.
    ''' </summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub InsertCavityRunsAgainAndComesBackInMultipleMode(ByVal virtualPart As Boolean)
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        If virtualPart Then VelneNex.CommonFunctions.StoreVirtualPartAttribute(swApp, part)
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        ' Whether the user sees the insert dialog, after each insertion and after the command again.
        Dim shown As New List(Of Boolean)
        Dim look = Sub() shown.Add(Application.OpenForms.Cast(Of Form).Any(Function(f) f.Name = "frmInsertCavity" AndAlso f.Visible))
        ' No face: the location dialog is cancelled.
        Dim insert = Sub(id As String, multiple As Boolean, face As String)
                         Find(Of ListBox)("frmInsertCavity", "lstLibraryName").SelectedItem = "Ports and Plugs"
                         Find(Of ListBox)("frmInsertCavity", "lstCavityName").SelectedItem = "SAE-6"
                         Find(Of TextBox)("frmInsertCavity", "txtComponentID").Text = id
                         Find(Of CheckBox)("frmInsertCavity", "chkMutipleCavity").Checked = multiple
                         Find(Of Button)("frmInsertCavity", "cmdOK").PerformClick()
                         If Application.OpenForms("frmSpecifyLocation") IsNot Nothing Then
                             If face IsNot Nothing Then part.Pick(face, False)
                             Find(Of Button)("frmSpecifyLocation", If(face Is Nothing, "cmdCancel", "cmdOK")).PerformClick()
                         End If
                         look()
                     End Sub
        RunModeless(Sub()
                        ec.InsertNewCavity()
                        insert("P1", True, "Face A")
                        insert("P2", False, "Face B")
                        ec.InsertNewCavity()
                        insert("P3", False, Nothing)
                        ec.InsertNewCavity()
                        look()
                    End Sub)
        Assert.Equal({True, False, False, True}, shown)
        Assert.Equal({"P1", "P2"}, New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part).Cast(Of CavityData).Select(Function(c) c.ComponentID))
    End Sub

    ''' <summary>
    ''' An orifice plug from the schematic, not merged, is a cavity of its own with the library's port
    ''' and the schematic's net, which the picked cavity's bottom port takes as the message says.
    ''' </summary>
    <Fact>
    Public Sub SchematicOrificePlugNotMergedKeepsItsPortAndGivesItsNet()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Assert.NotNull(InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "C1", "Face A", "40", "30", "T"))
        Dim orifice As VESTManifold980.Cavity = SchematicCavity("ORIFICE-M6", "OP1", "PORT", "P")
        orifice.IsOrifice = True
        Dim success As Boolean
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).InsertCavityfromSchematic({orifice}, success, True),
                  Sub() part.Pick("C1-CV face", False),
                  Sub()
                      Find(Of CheckBox)("frmSelectOrificeCavity", "optMergeCavities").Checked = False
                      Find(Of Button)("frmSelectOrificeCavity", "cmdOK").PerformClick()
                  End Sub,
                  Sub() AnswerMessageBox())
        Assert.True(success)
        Dim plug As CavityData = Read(swApp, part, "OP1-PORT")
        Assert.Equal(1, plug.NumberOfPorts)
        Assert.Equal("P", plug.GetPortNetName(1))
        Assert.Equal("P", Read(swApp, part, "C1-CV").GetPortNetName(1))
    End Sub

    ''' <summary>
    ''' An orifice plug handed over with its own data and a blank depth for circle 0 (read as 0) is
    ''' placed like any other.
    ''' </summary>
    <Fact>
    Public Sub SchematicOrificePlugWithABlankCircle0DepthIsPlaced()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Assert.NotNull(InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "C1", "Face A", "40", "30", "T"))
        Dim orifice As VESTManifold980.Cavity = SchematicCavity("ORIFICE-M6", "OP1", "PORT", "P")
        orifice.IsOrifice = True
        orifice.NumberOfSteps = 3
        orifice.SetCircleDia(0, "9") : orifice.SetCircleDepth(0, "") : orifice.SetCircleAngle(0, "90")
        orifice.SetCircleDia(1, "6") : orifice.SetCircleDepth(1, "6") : orifice.SetCircleAngle(1, "90")
        orifice.SetCircleDia(12, "4") : orifice.SetCircleDepth(12, "10") : orifice.SetCircleAngle(12, "59")
        orifice.SetPortDepth(1, "10")
        Dim success As Boolean
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).InsertCavityfromSchematic({orifice}, success, False),
                  Sub() part.Pick("C1-CV face", False),
                  Sub()
                      Find(Of CheckBox)("frmSelectOrificeCavity", "optMergeCavities").Checked = False
                      Find(Of Button)("frmSelectOrificeCavity", "cmdOK").PerformClick()
                  End Sub,
                  Sub() AnswerMessageBox())
        Assert.True(success)
        Assert.Equal("4", Read(swApp, part, "OP1-PORT").GetCircleDia(12))
    End Sub

End Class
