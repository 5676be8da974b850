Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes
Imports VelneNex

''' <summary>
''' The commands started by picking a cavity in frmSelectCavity (add a drill step, add a
''' counterbore, offset hole, orifice plug, replace one or all similar cavities), opened as the
''' add-in opens them but behind the licence check; and of the cavity edit what runs without the edit
''' dialog's WPF preview: the tool library (frmTool, here from Add Drill) and the net picker.
''' </summary>
Public Class PickCavityJobsTests

    ''' <summary>
    ''' Puts a cavity on face A with CavityByRevolution (a 20 x 10 step over a 10 x 40 drill, port 1
    ''' on net P, one machining row), tilted by beta (alpha then 15), and returns its feature, "C1-CV" (id and type).
    ''' </summary>
    Private Shared Function InsertCavity(ByVal app As SldWorks, ByVal part As PartDoc, Optional ByVal id As String = "C1", Optional ByVal type As String = "CV", Optional ByVal beta As Double = 0) As Feature
        part.Pick("Face A", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim pick() As Double = CType(sm.GetSelectionPoint2(1, -1), Double())
        If id <> "C1" Then pick(0) += 0.05
        Dim s As New CCavityStructure
        s.CavityID = "GUID-" & id : s.CavityType = type : s.PortApplicationName = type : s.CavityName = "CV10"
        s.SetCircleDia(0, "20") : s.SetCircleDepth(0, "10") : s.SetCircleAngle(0, "180")
        s.SetCircleDia(1, "10") : s.SetCircleDepth(1, "40") : s.SetCircleAngle(1, "118")
        s.NumberofPorts = 1 : s.SetPortNetName(1, "P")
        s.SetMachineOperation(1, "DRILL") : s.SetMachineDia(1, "10") : s.SetMachineDepth(1, "40")
        s.AngleBeta = beta : If beta <> 0 Then s.AngleAlpha = 15
        Dim cbr As New CavityByRevolution(app, part, swLengthUnit_e.swMM)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(pick), MathPoint)
        Assert.True(cbr.ReCreateCavity(face, point, s, id, New CCavityStructs))
        part.ClearSelection2(True)
        Return CType(part.FeatureByName(id & "-" & type), Feature)
    End Function

    Private Shared Function Cavities(ByVal app As SldWorks, ByVal part As PartDoc) As Collection
        Return New LayoutVariables(app, part).GetAllCavityDataCollection(app, part)
    End Function

    ''' <summary>Opens frmSelectCavity for the command, as the add-in does, then picks the cavity's face.</summary>
    Private Shared Sub PickCavity(ByVal app As SldWorks, ByVal part As PartDoc, ByVal command As SelectCavityCalloutID, ByVal cav As Feature, ByVal ParamArray steps() As Action)
        Dim all As New List(Of Action) From {Sub() part.Pick(cav.Name & " face")}
        all.AddRange(steps)
        WhileOpen(Sub() frmSelectCavity.GetInstance(app, part, NoLicenceCheck, command).ShowForm(), all.ToArray())
    End Sub

    ''' <summary>Reads the open message box's text into the list and answers it (a step that expects a refusal).</summary>
    Private Shared Function Answer(ByVal messages As List(Of String)) As Action
        Return Sub()
                   Dim text As String = AnswerMessageBox()
                   If text IsNot Nothing Then messages.Add(text)
               End Sub
    End Function

    ''' <summary>Chooses a library and a cavity in a library dialog's two lists.</summary>
    Private Shared Function Choose(ByVal form As String, ByVal library As String, ByVal cavity As String) As Action
        Return Sub()
                   Find(Of ListBox)(form, "lstLibraryName").SelectedItem = library
                   Find(Of ListBox)(form, "lstCavityName").SelectedItem = cavity
               End Sub
    End Function

    Private Shared Function Click(ByVal form As String, ByVal button As String) As Action
        Return Sub() Find(Of Button)(form, button).PerformClick()
    End Function

    Private Shared Function Type(ByVal form As String, ByVal box As String, ByVal text As String) As Action
        Return Sub() Find(Of TextBox)(form, box).Text = text
    End Function

    ' ---- add a drill step ----

    <Fact>
    Public Sub AddDrillPutsTheToolLibrarysDrillBelowTheCavity()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)

        PickCavity(app, part, SelectCavityCalloutID.AddDrill, cav,
                   Click("frmAddDrill", "cmdDrillTool"),
                   Sub()
                       ' The tool library (frmTool): the 6 mm drill.
                       Dim grid As DataGridView = Find(Of DataGridView)("frmTool", "dataGridView")
                       grid.ClearSelection()
                       grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = "6").Selected = True
                       Find(Of Button)("frmTool", "cmdOK").PerformClick()
                   End Sub,
                   Type("frmAddDrill", "TextDepth", "60"),
                   Click("frmAddDrill", "cmdOK"))

        Dim cd As CavityData = Read(app, part, cav)
        Assert.Equal("6", cd.GetCircleDia(12))
        Assert.Equal(0.006, CType(CType(CType(cd.swFeature.GetDefinition, AdvancedHoleFeatureData).GetNearSideElements, Object()).Last, AdvancedHoleElementData).Diameter, 6)
        ' The new drill's machining row comes first; the cavity's own drill moves down.
        Assert.Equal("$STEP12", cd.GetMachineDia(1))
        Assert.Equal("DRILL", cd.GetMachineOperation(2))
    End Sub

    ' A drill as wide as the cavity's narrowest step does not fit: refused, the cavity unchanged.
    <Fact>
    Public Sub AddDrillRefusesADrillNotNarrowerThanTheCavity()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        Dim messages As New List(Of String)

        PickCavity(app, part, SelectCavityCalloutID.AddDrill, cav,
                   Type("frmAddDrill", "TextDia", "12"),
                   Type("frmAddDrill", "TextDepth", "60"),
                   Click("frmAddDrill", "cmdOK"),
                   Answer(messages))

        Assert.Contains("less than", messages.Single())
        Assert.Equal("", Read(app, part, cav).GetCircleDia(12))
    End Sub

    ' The tool library wants a tool chosen before OK; cancelling it leaves the typed diameter.
    <Fact>
    Public Sub ToolLibraryWantsAToolChosen()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        Dim messages As New List(Of String)
        Dim dia As String = Nothing

        PickCavity(app, part, SelectCavityCalloutID.AddDrill, cav,
                   Type("frmAddDrill", "TextDia", "5"),
                   Click("frmAddDrill", "cmdDrillTool"),
                   Sub() Find(Of DataGridView)("frmTool", "dataGridView").ClearSelection(),
                   Click("frmTool", "cmdOK"),
                   Answer(messages),
                   Click("frmTool", "cmdCancel"),
                   Sub() dia = Find(Of TextBox)("frmAddDrill", "TextDia").Text)

        Assert.Contains("tool", messages.Single())
        Assert.Equal("5", dia)
    End Sub

    ' frmSelectCavity refuses bolt holes for Add Drill before any dialog opens.
    <Fact>
    Public Sub AddDrillRefusesABoltHole()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part, "B1", "BH")
        Dim messages As New List(Of String)
        Dim drillOpened As Boolean

        PickCavity(app, part, SelectCavityCalloutID.AddDrill, cav,
                   Sub() drillOpened = Application.OpenForms("frmAddDrill") IsNot Nothing,
                   Answer(messages))

        Assert.Contains("bolt holes", messages.Single())
        Assert.False(drillOpened)
    End Sub

    ' ---- add a counterbore ----

    <Fact>
    Public Sub AddCounterBoreMakesANewWiderFirstStep()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)

        PickCavity(app, part, SelectCavityCalloutID.AddCounterBore, cav,
                   Type("frmAddCounterBore", "TextDia", "30"),
                   Type("frmAddCounterBore", "TextDepth", "5"),
                   Click("frmAddCounterBore", "cmdOK"))

        Dim cd As CavityData = Read(app, part, part.FeatureByName("C1-CV"))
        Assert.Equal("30", cd.GetCircleDia(0))
        Assert.Equal(0.03, CType(CType(CType(cd.swFeature.GetDefinition, AdvancedHoleFeatureData).GetNearSideElements, Object()).First, AdvancedHoleElementData).Diameter, 6)
        Assert.Equal("5", cd.GetCircleDepth(0))
        ' The old steps move down one; the counterbore's machining row follows the drill's.
        Assert.Equal("20", cd.GetCircleDia(1))
        Assert.Equal("10", cd.GetCircleDia(2))
        Assert.Equal("$STEP0", cd.GetMachineDia(2))
    End Sub

    ' The counterbore must be wider than the cavity's first step.
    <Fact>
    Public Sub AddCounterBoreRefusesACounterboreNotWiderThanTheFirstStep()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        Dim messages As New List(Of String)

        PickCavity(app, part, SelectCavityCalloutID.AddCounterBore, cav,
                   Type("frmAddCounterBore", "TextDia", "20"),
                   Type("frmAddCounterBore", "TextDepth", "5"),
                   Click("frmAddCounterBore", "cmdOK"),
                   Answer(messages))

        Assert.Contains("greater than 20", messages.Single())
        Assert.Equal("20", Read(app, part, cav).GetCircleDia(0))
    End Sub

    ''' <summary>
    ''' A counterbore on CV08-2 (a Hole Wizard cavity) puts its old first step, 1 deep, below the
    ''' counterbore: its ports and its built-in undercut go 1 deeper.
    ''' </summary>
    <Fact>
    Public Sub AddCounterBoreTakesTheUndercutDownWithThePorts()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(app, part, "Cartridge Valves", "CV08-2", "V1", "Face A", "40", "30")

        PickCavity(app, part, SelectCavityCalloutID.AddCounterBore, part.FeatureByName("V1-CV"),
                   Type("frmAddCounterBore", "TextDia", "32"),
                   Type("frmAddCounterBore", "TextDepth", "2"),
                   Click("frmAddCounterBore", "cmdOK"))

        Assert.Equal("27", Read(app, part, "V1-CV").GetPortDepth(2))
        Assert.Equal("27", Read(app, part, "V1_UC_1").Circle0Depth)
    End Sub

    ' ---- insert an offset hole ----

    <Fact>
    Public Sub InsertOffsetHolePutsALibraryHoleBesideTheCavity()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        Dim centre As MathPoint = Nothing
        Read(app, part, cav).CavityCenterModelCord(centre)
        app.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, True)

        PickCavity(app, part, SelectCavityCalloutID.InsertOffsetHole, cav,
                   Choose("FInsertOffsetHole", "Ports and Plugs", "ORIFICE-M6"),
                   Type("FInsertOffsetHole", "txtComponentID", "O1"),
                   Type("FInsertOffsetHole", "txtXVal", "3"),
                   Click("FInsertOffsetHole", "cmdOK"))

        ' The user's setting to enter dimension values on creation is given back.
        Assert.True(app.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate))

        Dim hole As CavityData = Read(app, part, part.FeatureByName("O1-PORT"))
        Assert.Equal("ORIFICE-M6", hole.CavityName)
        ' The hole knows the cavity it is offset from, and sits 3 mm from its centre.
        Assert.Equal("GUID-C1", hole.Free1)
        Dim c As MathPoint = Nothing
        Assert.True(hole.CavityCenterModelCord(c))
        Dim a() As Double = centre.ArrayData, b() As Double = c.ArrayData
        Assert.Equal(0.003, Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2 + (a(2) - b(2)) ^ 2), 9)
    End Sub

    ' The offset hole must be narrower than the cavity it is offset from.
    <Fact>
    Public Sub InsertOffsetHoleRefusesAHoleWiderThanTheCavity()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        Dim messages As New List(Of String)

        PickCavity(app, part, SelectCavityCalloutID.InsertOffsetHole, cav,
                   Choose("FInsertOffsetHole", "Ports and Plugs", "SAE-6"),
                   Type("FInsertOffsetHole", "txtComponentID", "O1"),
                   Click("FInsertOffsetHole", "cmdOK"),
                   Answer(messages))

        Assert.Contains("greater than", messages.Single())
        Assert.Equal(1, Cavities(app, part).Count)
    End Sub

    ' ---- insert an orifice plug into a cavity ----

    <Fact>
    Public Sub InsertOrificePlugMergesThePlugIntoTheCavity()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(app, part, "Cartridge Valves", "CV08-2", "V1", "Face B", "40", "50", "N1")

        PickCavity(app, part, SelectCavityCalloutID.InsertOrificePlugonCavity, part.FeatureByName("V1-CV"),
                   Choose("FInsertOrificePlugOnCavity", "Ports and Plugs", "ORIFICE-M6"),
                   Type("FInsertOrificePlugOnCavity", "txtComponentID", "OR1"),
                   Sub() Find(Of CheckBox)("FInsertOrificePlugOnCavity", "optMergeCavities").Checked = True,
                   Click("FInsertOrificePlugOnCavity", "cmdOK"),
                   Click("frmMachiningSequence", "cmdOK"))

        ' One cavity under the typed ID: the plug's steps follow the cavity's, its drill is the new
        ' bottom step; the plug's port comes first, then the cavity's bottom port with its net, then
        ' the side port without one. The cavity's built-in undercut stays.
        Dim cd As CavityData = Read(app, part, "OR1-CV")
        Assert.Equal("OR1", cd.ComponentID)
        Assert.Equal("CV08-2-ORIFICE-M6", cd.CavityName)
        Assert.Equal("9", cd.GetCircleDia(5))
        Assert.Equal("4", cd.GetCircleDia(12))
        Assert.Equal(0.004, CType(CType(CType(cd.swFeature.GetDefinition, AdvancedHoleFeatureData).GetNearSideElements, Object()).Last, AdvancedHoleElementData).Diameter, 6)
        Assert.Contains("ORIFICE-M6", cd.AddedOrificeData)
        Assert.Equal({"", "N1", ""}, {cd.GetPortNetName(1), cd.GetPortNetName(2), cd.GetPortNetName(3)})
        Assert.Equal("15.88", cd.GetPortDiameter(3))
        Assert.True(Read(app, part, "V1_UC_1").IsBulitInUC)
    End Sub

    ' The cavity ID is asked for before anything is inserted.
    <Fact>
    Public Sub InsertOrificePlugWantsACavityID()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        Dim messages As New List(Of String)

        PickCavity(app, part, SelectCavityCalloutID.InsertOrificePlugonCavity, cav,
                   Choose("FInsertOrificePlugOnCavity", "Ports and Plugs", "ORIFICE-M6"),
                   Type("FInsertOrificePlugOnCavity", "txtComponentID", " "),
                   Click("FInsertOrificePlugOnCavity", "cmdOK"),
                   Answer(messages))

        Assert.Contains("ID", messages.Single())
        Assert.Equal(1, Cavities(app, part).Count)
    End Sub

    ' ---- replace a cavity ----

    <Fact>
    Public Sub ReplaceCavityPutsTheLibraryCavityInItsPlace()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        Dim centre As MathPoint = Nothing
        Read(app, part, cav).CavityCenterModelCord(centre)

        PickCavity(app, part, SelectCavityCalloutID.ReplaceCavity, cav,
                   Choose("FReplaceCavity", "Cartridge Valves", "CV08-2"),
                   Click("FReplaceCavity", "cmdOK"))

        Dim all As Collection = Cavities(app, part)
        Assert.Equal(1, all.Count)
        Dim cd As CavityData = CType(all(1), CavityData)
        Assert.True(cd.PrepareCavityForRead)
        Assert.Equal("CV08-2", cd.CavityName)
        Assert.Equal("28", cd.GetCircleDia(0))
        Assert.Equal(0.028, CType(CType(CType(cd.swFeature.GetDefinition, AdvancedHoleFeatureData).GetNearSideElements, Object()).First, AdvancedHoleElementData).Diameter, 6)
        ' Same ID, place and net as the cavity it replaced.
        Assert.Equal("C1", cd.ComponentID)
        Assert.Equal("P", cd.GetPortNetName(1))
        Dim c As MathPoint = Nothing
        Assert.True(cd.CavityCenterModelCord(c))
        Assert.Equal(CType(centre.ArrayData, Double()), CType(c.ArrayData, Double()))
    End Sub

    ' A new ID that another cavity already has is refused.
    <Fact>
    Public Sub ReplaceCavityRefusesAnIDInUse()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        InsertCavity(app, part, "C2")
        Dim messages As New List(Of String)

        PickCavity(app, part, SelectCavityCalloutID.ReplaceCavity, cav,
                   Choose("FReplaceCavity", "Cartridge Valves", "CV08-2"),
                   Type("FReplaceCavity", "txtComponentID", "C2"),
                   Click("FReplaceCavity", "cmdOK"),
                   Answer(messages))

        Assert.Contains("already exists", messages.Single())
        Assert.Equal("CV10", Read(app, part, cav).CavityName)
    End Sub

    ' ---- replace all similar cavities ----

    <Fact>
    Public Sub ReplaceAllCavityReplacesEveryCavityOfTheSameName()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        InsertCavity(app, part, "C2")

        PickCavity(app, part, SelectCavityCalloutID.ReplaceAllCavity, cav,
                   Choose("FReplaceCavity", "Cartridge Valves", "CV08-2"),
                   Click("FReplaceCavity", "cmdOK"))

        Dim all As Collection = Cavities(app, part)
        Assert.Equal(2, all.Count)
        For Each cd As CavityData In all
            Assert.True(cd.PrepareCavityForRead)
            Assert.Equal("CV08-2", cd.CavityName)
        Next
    End Sub

    ' ---- what the edit dialog uses that runs without its WPF preview ----

    ''' <summary>
    ''' The net picker the edit dialog opens from a port's net cell: it lists the nets the part
    ''' uses, and a click on one hands its name back and closes.
    ''' </summary>
    <Fact>
    Public Sub NetPickerHandsBackTheClickedNet()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        InsertCavity(app, part)
        Dim picked As String = Nothing
        Dim listed As String() = Nothing

        WhileOpen(Sub()
                      frmPopup.SetResourceManager(New VestLocalization.ResManager)
                      Dim popup As New frmPopup(app, part)
                      AddHandler popup.NetSelected, Sub(name As String) picked = name
                      popup.Show()
                  End Sub,
                  Sub()
                      Dim list As ListView = Find(Of ListView)("frmPopup", "ListView1")
                      listed = list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                      list.Items(0).Selected = True
                      ' A left click on the list, as the user gives it.
                      GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                  End Sub)

        Assert.Equal({"P"}, listed)
        Assert.Equal("P", picked)
        Assert.Null(Application.OpenForms("frmPopup"))
    End Sub

    ' ---- the pick itself ----

    ' Without the access code the licence check refuses and no dialog opens.
    <Fact>
    Public Sub SelectCavityOpensNothingWithoutALicence()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim messages As New List(Of String)

        WhileOpen(Sub() frmSelectCavity.GetInstance(app, part, "", SelectCavityCalloutID.AddDrill).ShowForm(),
                  Answer(messages))

        Assert.Null(Application.OpenForms("frmSelectCavity"))
    End Sub

    ' ---- the ID and the built-in undercut as the code writes them ----

    ''' <summary>Replaced with a new ID, the cavity (its hole edited in place) reads back the ID typed.</summary>
    <Fact>
    Public Sub ReplaceCavityWithANewIDReadsItBack()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)

        PickCavity(app, part, SelectCavityCalloutID.ReplaceCavity, cav,
                   Choose("FReplaceCavity", "Ports and Plugs", "PLUG-M10x1"),
                   Type("FReplaceCavity", "txtComponentID", "Q7"),
                   Click("FReplaceCavity", "cmdOK"))

        Assert.Equal("Q7", Read(app, part, cav).ComponentID)
    End Sub

    ''' <summary>Replace All edits each hole in place: each cavity keeps its ID.</summary>
    <Fact>
    Public Sub ReplaceAllCavityKeepsEachID()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        Dim cav As Feature = InsertCavity(app, part)
        InsertCavity(app, part, "C2")

        PickCavity(app, part, SelectCavityCalloutID.ReplaceAllCavity, cav,
                   Choose("FReplaceCavity", "Ports and Plugs", "SAE-6"),
                   Click("FReplaceCavity", "cmdOK"))

        Assert.Equal({"C1", "C2"}, Cavities(app, part).Cast(Of CavityData).Select(Function(c) c.ComponentID).ToArray)
    End Sub

    ''' <summary>
    ''' An ID changed as Edit Cavity's OK changes it (ComponentID, then Update) reads back changed:
    ''' a Hole Wizard cavity's and an inclined (revolved) one's.
    ''' </summary>
    <Fact>
    Public Sub IDChangedAsEditCavityChangesItReadsBack()
        Dim part As PartDoc = Nothing
        Dim app As SldWorks = NewHost(part)
        For Each cav As Feature In {InsertCavity(app, part, type:="DH", beta:=30), InsertCavity(app, part, "C2")}
            Dim cd As CavityData = Read(app, part, cav)
            cd.ComponentID = "E" & cd.ComponentID
            cd.Update(True)
        Next

        Assert.Equal({"EC1", "EC2"}, Cavities(app, part).Cast(Of CavityData).Select(Function(c) c.ComponentID).ToArray)
    End Sub

End Class
