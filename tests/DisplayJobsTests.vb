Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

''' <summary>
''' The display and housekeeping commands of EditCavity on cavities made by VelneNex's own
''' CavityByRevolution: locate, cavity IDs, envelopes, centres, delete, suppress and re-creating a
''' footprint member as an inclined revolve.
''' </summary>
Public Class DisplayJobsTests

    ''' <summary>
    ''' A 10 x 30 drill with the component ID given, on face A at x (mm from the face centre), as a
    ''' revolve cut (beta 30); with envelope dimensions ("width;length;height") it gets its assembly envelope.
    ''' </summary>
    Private Shared Function InsertDrill(ByVal app As SldWorks, ByVal part As PartDoc, ByVal id As String, ByVal x As Double, Optional ByVal envelope As String = "") As Feature
        ' Picking Face A fills the selection manager, whose first selected object and pick point
        ' become the drill's face and position.
        part.Pick("Face A", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        ' The pick point comes back in the model's metre units, which is why the millimetre offset
        ' below is divided by 1000.
        Dim pick() As Double = CType(sm.GetSelectionPoint2(1, -1), Double())
        ' The offset moves the point along X only; for example, x = 30 adds 0.03 to pick(0), and x
        ' = -30 takes 0.03 off it.
        pick(0) += x / 1000
        Dim s As New CCavityStructure
        ' The "GUID-" prefix goes into the cavity ID, which is why the labels later read
        ' "IDGUID-C1 = C1" while the feature is named from the bare ID.
        s.CavityID = "GUID-" & id : s.CavityType = "DH" : s.PortApplicationName = "DH" : s.CavityName = "Drill10"
        ' Index 0 is the first circle of the revolve profile: it gets the 10 mm diameter, the 30
        ' mm depth and the 118 point angle.
        s.SetCircleDia(0, "10") : s.SetCircleDepth(0, "30") : s.SetCircleAngle(0, "118") : s.AngleBeta = 30 : s.AngleAlpha = 15
        ' One port with net P gives the drill a port to carry when it is re-created.
        s.NumberofPorts = 1 : s.SetPortNetName(1, "P")
        Dim cbr As New VelneNex.CavityByRevolution(app, part, swLengthUnit_e.swMM)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(pick), MathPoint)
        ' An empty CCavityStructs means the drill has no footprint members; the given ID is passed
        ' as its name.
        Assert.True(cbr.ReCreateCavity(face, point, s, id, New CCavityStructs))
        ' The tests find every drill by this id & "-DH" name, for example "C1-DH", so the lookup
        ' depends on the cavity type staying "DH".
        Dim cavity As Feature = CType(part.FeatureByName(id & "-DH"), Feature)
        ' As inserting a library cavity does once the cavity is made (CavityByRevolution.InsertCavity).
        If envelope <> "" Then Call New VESTAssyEnvelope980.CreateEnvelope(app, part, swLengthUnit_e.swMM).CreateEnvelope(cavity, envelope, False, True)
        Return cavity
    End Function

    ''' <summary>A footprint F1 on face A: its parent drill P, a drill T 20 mm off and the bolt hole BH1 that brings its envelope; the parent gets a port of the net given.</summary>
    Private Shared Sub InsertFootprint(ByVal app As SldWorks, ByVal part As PartDoc, Optional ByVal parentPort As String = "")
        part.Pick("Face A", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim pick() As Double = CType(sm.GetSelectionPoint2(1, -1), Double())
        Dim parent As CCavityStructure = Nothing
        Dim coll As New CCavityStructs
        ' Each row holds the cavity ID, the application name, the X offset in mm and the cavity
        ' type; the members end up named "F1-" plus the application name, such as F1-T.
        For Each m As String() In {New String() {"FP-0", "FP", "0", "CV"}, New String() {"FP-1", "P", "0", "DH"}, New String() {"FP-2", "T", "20", "DH"}, New String() {"FP-3", "BH1", "-20", "BH"}}
            Dim s As New CCavityStructure
            s.CavityID = m(0) : s.PortApplicationName = m(1) : s.CavityXDim = m(2) : s.CavityYDim = "0"
            ' Every row shares FootPrintID "FP-0", which is the parent's own cavity ID, and the
            ' same Free9 triple.
            s.CavityType = m(3) : s.IsFootPrint = True : s.FootPrintID = "FP-0" : s.Free9 = "46;46;60"
            s.SetCircleDia(0, "8") : s.SetCircleDepth(0, "20") : s.SetCircleAngle(0, "59") ' half the drill point's 118
            ' The first row (FP-0, type CV) is kept as the parent, and only the other three go
            ' into the member collection passed along with it.
            If parent Is Nothing Then parent = s Else coll.Add(s)
        Next
        ' In a single-line If, both statements after Then depend on the condition, so with no net
        ' given the parent gets no port count either.
        If parentPort <> "" Then parent.NumberofPorts = 1 : parent.SetPortNetName(1, parentPort)
        Dim cbr As New VelneNex.CavityByRevolution(app, part, swLengthUnit_e.swMM)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(pick), MathPoint)
        ' "F1" names the footprint, and the members' features take it as their prefix.
        Assert.True(cbr.ReCreateCavity(face, point, parent, "F1", coll))
    End Sub

    ''' <summary>The line of the feature tree that names the feature (its state: suppressed, hidden).</summary>
    Private Shared Function TreeLine(ByVal part As PartDoc, ByVal name As String) As String
        ' The tree text is split on either line-ending form, and a line matches only when its
        ' trimmed text starts with the name followed by " [", so "Sketch1" does not match
        ' "Sketch10 [". The state appears at the end of the line, which is why the tests use
        ' EndsWith("hidden"); when nothing matches, the result is Nothing.
        Return SolidWorks.Host.TreePrinter.Print(part).Split({vbCrLf, vbLf}, StringSplitOptions.None).FirstOrDefault(Function(l) l.Trim.StartsWith(name & " ["))
    End Function

    ''' <summary>The name of the cavity's selection sketch (the sketch holding its centre point).</summary>
    Private Shared Function CentreSketch(ByVal app As SldWorks, ByVal part As PartDoc, ByVal cavity As Feature) As String
        Dim sk As Sketch = Nothing
        ' The assertion makes the helper fail outright if the cavity has no selection sketch,
        ' rather than returning a null name.
        Assert.True(New CavityData(app, cavity, part, swLengthUnit_e.swMM).GetCavitySelectionSketch(sk))
        Return CType(sk, Feature).Name
    End Function

    ''' <summary>The ID labels of the part: tag = text, in the order made.</summary>
    Private Shared Function Labels(ByVal part As PartDoc) As List(Of String)
        ' IndexOf + 7 skips the six characters of "[Note]" and the one after them, and Trim takes
        ' off whatever is left around the text. Lines keep their printed order.
        Return SolidWorks.Host.TreePrinter.Print(part).Split({vbCrLf, vbLf}, StringSplitOptions.None).Where(Function(l) l.Contains("[Note]")).Select(Function(l) l.Substring(l.IndexOf("[Note]") + 7).Trim).ToList()
    End Function

    ''' <summary>
    ''' The EditCavity commands take their cavities as a VB Collection, so this helper builds one
    ''' from any features passed in.
    ''' </summary>
    Private Shared Function Coll(ByVal ParamArray items() As Object) As Collection
        Dim c As New Collection
        For Each o As Object In items
            c.Add(o)
        Next
        Return c
    End Function

    ' ---- locate cavities ----

    <Fact>
    Public Sub LocateListsTheCavitiesAndTakesAClickOnARow()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        ' C2 is inserted before C1, so the sorted order checked at the end cannot come simply from
        ' insertion order.
        InsertDrill(swApp, part, "C2", 30)
        InsertDrill(swApp, part, "C1", 0)
        Dim rows As New List(Of String)
        Dim clearEnabled As Boolean
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).LocateCavity(),
                  Sub()
                      Dim grid As DataGridView = Find(Of DataGridView)("frmLocateCavity", "GridCavName")
                      For Each r As DataGridViewRow In grid.Rows
                          rows.Add(CStr(r.Cells(0).Value))
                      Next
                      ' Row 1 is made current before the click so that the click's row and the
                      ' grid's current row agree.
                      grid.CurrentCell = grid.Rows(1).Cells(0)
                      ' OnCellMouseClick is protected, so it is invoked through reflection to
                      ' raise CellMouseClick for column 0, row 1 the way a real left click would.
                      GetType(DataGridView).GetMethod("OnCellMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grid, {New DataGridViewCellMouseEventArgs(0, 1, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))})
                      ' Clear is read while the form is still open, because the form is gone once
                      ' OK is pressed.
                      clearEnabled = Find(Of Button)("frmLocateCavity", "cmdClear").Enabled
                  End Sub,
                  Sub() Find(Of Button)("frmLocateCavity", "cmdOK").PerformClick())
        ' Sorted by component ID; the click highlights the cavity (drawing only, which the stand-in does not keep) and enables Clear.
        Assert.Equal({"C1", "C2"}, rows.ToArray)
        Assert.True(clearEnabled)
        ' After OK, the form is closed and removed from the open forms.
        Assert.Null(Application.OpenForms("frmLocateCavity"))
    End Sub

    ' ---- show and hide cavity ID labels ----

    <Fact>
    Public Sub ShowIDLabelsEveryCavityOnTheCheckedFacesAndHideTakesThemOff()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertDrill(swApp, part, "C1", 0)
        InsertDrill(swApp, part, "C2", 30)
        Dim shown As List(Of String) = Nothing
        ' The steps run in order while the dialog is open: show, capture the labels, hide, then
        ' cancel.
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).ShowHideCavityID(),
                  Sub() Find(Of Button)("frmShowID", "butShow").PerformClick(),
                  Sub() shown = Labels(part),
                  Sub() Find(Of Button)("frmShowID", "butHide").PerformClick(),
                  Sub() Find(Of Button)("frmShowID", "cmdCancel").PerformClick())
        ' Each label reads "ID" plus the cavity ID as its tag, and the bare component ID as its
        ' text.
        Assert.Equal({"IDGUID-C1 = C1", "IDGUID-C2 = C2"}, shown.ToArray)
        ' Labels are read after Cancel, so hiding stays in effect even when the dialog is
        ' cancelled.
        Assert.Empty(Labels(part))
    End Sub

    ' Picking cavities in the host labels only those; the faces are unchecked when picking starts.
    <Fact>
    Public Sub ShowIDWithPickedCavitiesLabelsOnlyThose()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertDrill(swApp, part, "C1", 0)
        InsertDrill(swApp, part, "C2", 30)
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).ShowHideCavityID(),
                  Sub() Find(Of CheckBox)("frmShowID", "cmdCavity").Checked = True,
                  Sub() part.Pick("C2-DH face"),
                  Sub() Find(Of Button)("frmShowID", "butShow").PerformClick(),
                  Sub() Find(Of Button)("frmShowID", "cmdCancel").PerformClick())
        ' Only the picked C2 is labelled, even though face A holds C1 as well.
        Assert.Equal({"IDGUID-C2 = C2"}, Labels(part).ToArray)
    End Sub

    ' A part designed in virtual mode (it holds the VESTVIRTUALPART attribute) is refused.
    <Fact>
    Public Sub ShowIDRefusesAVirtualPart()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertDrill(swApp, part, "C1", 0)
        ' The attribute this call leaves on the part is what marks it as a virtual part before the
        ' command runs.
        VelneNex.CommonFunctions.VirtualPartAttributeRemoveCavID(swApp, part, "VESTVirtualCavities", "")
        Dim refused As Boolean, opened As Boolean
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).ShowHideCavityID(),
                  Sub()
                      ' A message box shows up in place of the form, and it must be answered so
                      ' that the command can return.
                      refused = OpenMessageBox() IsNot Nothing
                      opened = Application.OpenForms("frmShowID") IsNot Nothing
                      AnswerMessageBox()
                  End Sub)
        Assert.True(refused)
        Assert.False(opened)
        ' A refusal adds no labels.
        Assert.Empty(Labels(part))
    End Sub

    ' ---- show and hide envelopes ----

    ''' <summary>The sketch of the footprint's envelope and that of the cavity's assembly envelope.</summary>
    Private Shared Function Envelopes(ByVal app As SldWorks, ByVal part As PartDoc, ByVal member As String, ByVal cavity As String) As String()
        Dim fp As Sketch = Nothing
        ' The footprint envelope sketch is found through the member's CavityData, and the
        ' assertion fails the test if it is absent.
        Assert.True(New CavityData(app, part.FeatureByName(member), part, swLengthUnit_e.swMM).GetFootPrintEnvelopeSketch(fp))
        ' The assembly envelope is found by its "ENVELOPESKETCHID-" name, and its owner feature is
        ' the one whose tree line shows the hidden state.
        Dim assy As Feature = CType(part.FeatureByName("ENVELOPESKETCHID-" & cavity), Feature).GetOwnerFeature
        Return {CType(fp, Feature).Name, assy.Name}
    End Function

    <Fact>
    Public Sub HideEnvelopesBlanksFootprintAndAssemblyEnvelopesAndShowBringsThemBack()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        ' C1 gets its own 20;20;40 assembly envelope, so the part holds both kinds of envelope at
        ' once.
        InsertDrill(swApp, part, "C1", 30, "20;20;40")
        InsertFootprint(swApp, part)
        ' names(0) is the footprint envelope and names(1) is C1's assembly envelope.
        Dim names() As String = Envelopes(swApp, part, "F1-T", "C1")
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        WhileOpen(Sub() ec.ShowHideFPEnvelope(),
                  Sub() Find(Of RadioButton)("frmDisplayFPEnvelope", "Option2").Checked = True,
                  Sub() Find(Of Button)("frmDisplayFPEnvelope", "cmdOK").PerformClick())
        Assert.EndsWith("hidden", TreeLine(part, names(0)))
        Assert.EndsWith("hidden", TreeLine(part, names(1)))
        ' Showing footprint envelopes alone leaves the assembly envelope hidden, which shows that
        ' the two kinds are switched independently.
        ec.ManageFPEnvelopeVisibility(part, True)
        Assert.DoesNotContain("hidden", TreeLine(part, names(0)))
        Assert.EndsWith("hidden", TreeLine(part, names(1)))
        ec.ManageAssyEnvelopeVisibility(part, True)
        Assert.DoesNotContain("hidden", TreeLine(part, names(1)))
    End Sub

    ' Only the kinds of envelope ticked are hidden.
    <Fact>
    Public Sub HideEnvelopesLeavesTheKindNotTicked()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertDrill(swApp, part, "C1", 30, "20;20;40")
        InsertFootprint(swApp, part)
        Dim names() As String = Envelopes(swApp, part, "F1-T", "C1")
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).ShowHideFPEnvelope(),
                  Sub() Find(Of RadioButton)("frmDisplayFPEnvelope", "Option2").Checked = True,
                  Sub() Find(Of CheckBox)("frmDisplayFPEnvelope", "chkFootprintEnv").Checked = False,
                  Sub() Find(Of Button)("frmDisplayFPEnvelope", "cmdOK").PerformClick())
        Assert.DoesNotContain("hidden", TreeLine(part, names(0)))
        Assert.EndsWith("hidden", TreeLine(part, names(1)))
    End Sub

    ' The assembly envelope of a library cavity inserted as a hole (its centre sketch absorbed in the hole).
    <Fact>
    Public Sub AssemblyEnvelopeOfAnInsertedLibraryCavityHidesAndShows()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Assert.NotNull(InsertJobsTests.InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "C1", "Face A", "40", "30"))
        ' The name is read before any command runs, because the tests look the envelope up by its
        ' tree line afterwards.
        Dim envelope As String = CType(part.FeatureByName("ENVELOPESKETCHID-C1"), Feature).GetOwnerFeature.Name
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        WhileOpen(Sub() ec.ShowHideFPEnvelope(),
                  Sub() Find(Of RadioButton)("frmDisplayFPEnvelope", "Option2").Checked = True,
                  Sub() Find(Of Button)("frmDisplayFPEnvelope", "cmdOK").PerformClick())
        Assert.EndsWith("hidden", TreeLine(part, envelope))
        ec.ManageAssyEnvelopeVisibility(part, True)
        Assert.DoesNotContain("hidden", TreeLine(part, envelope))
        ' Passing False hides the envelope again, so the flag sets visibility directly rather than
        ' toggling it.
        ec.ManageAssyEnvelopeVisibility(part, False)
        Assert.EndsWith("hidden", TreeLine(part, envelope))
    End Sub

    ' ---- show and hide cavity centres ----

    <Fact>
    Public Sub HideCentresBlanksEachCentreSketchAndShowBringsThemBack()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim c1 As Feature = InsertDrill(swApp, part, "C1", 0)
        ' The sketch name is taken before the command, because the cavity's centre sketch is what
        ' gets blanked.
        Dim sketch As String = CentreSketch(swApp, part, c1)
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Assert.DoesNotContain("hidden", TreeLine(part, sketch))
        WhileOpen(Sub() ec.HideUnHideCavitiesCenter(),
                  Sub() Find(Of RadioButton)("frmHideUnHideCavitiesCenter", "Option2").Checked = True,
                  Sub() Find(Of Button)("frmHideUnHideCavitiesCenter", "cmdOK").PerformClick())
        Assert.EndsWith("hidden", TreeLine(part, sketch))
        ' This second run picks no option, and the form's default choice shows the centres again.
        WhileOpen(Sub() ec.HideUnHideCavitiesCenter(),
                  Sub() Find(Of Button)("frmHideUnHideCavitiesCenter", "cmdOK").PerformClick())
        Assert.DoesNotContain("hidden", TreeLine(part, sketch))
    End Sub

    ' ---- delete cavities ----

    <Fact>
    Public Sub DeleteAskedAndAnsweredYesTakesTheCavityAndItsSketches()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        ' C1 has an envelope, so its deletion can be checked for the envelope sketch as well as
        ' the centre sketch.
        Dim c1 As Feature = InsertDrill(swApp, part, "C1", 0, "20;20;40")
        InsertDrill(swApp, part, "C2", 30)
        Dim sketch As String = CentreSketch(swApp, part, c1)
        ' Both names are captured while C1 still exists, since the features cannot be looked up
        ' once they are deleted.
        Dim envelope As String = CType(part.FeatureByName("ENVELOPESKETCHID-C1"), Feature).GetOwnerFeature.Name
        ' The tests pass True as the last argument where a Yes/No box is answered, and False where
        ' the call runs with no box at all.
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).deleteCavity(Coll(c1), False, True),
                  Sub() AnswerMessageBox(DialogResult.Yes))
        Assert.Null(part.FeatureByName("C1-DH"))
        Assert.Null(part.FeatureByName(sketch))
        Assert.Null(part.FeatureByName(envelope))
        ' The neighbouring C2 survives, so only the chosen cavity's features are removed.
        Assert.NotNull(part.FeatureByName("C2-DH"))
    End Sub

    <Fact>
    Public Sub DeleteAnsweredNoKeepsTheCavity()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim c1 As Feature = InsertDrill(swApp, part, "C1", 0)
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).deleteCavity(Coll(c1), False, True),
                  Sub() AnswerMessageBox(DialogResult.No))
        ' Answering No leaves the cavity in place.
        Assert.NotNull(part.FeatureByName("C1-DH"))
    End Sub

    ' One member picked with the whole-footprint option takes every cavity of the footprint.
    <Fact>
    Public Sub DeleteWholeFootprintFromOneMember()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertDrill(swApp, part, "C1", 0)
        InsertFootprint(swApp, part)
        ' True as the second argument takes the whole footprint from one member, and False as the
        ' last means no question is asked.
        Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).deleteCavity(Coll(part.FeatureByName("F1-T")), True, False)
        Dim left As Collection = New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part)
        ' Of all the cavities read back, only the separate drill remains.
        Assert.Equal({"C1"}, left.Cast(Of CavityData).Select(Function(c) c.ComponentID).ToArray)
    End Sub

    ' From the flyout, the footprint's parent alone asks whether to delete the whole footprint.
    <Fact>
    Public Sub DeleteFromFlyoutOnTheFootprintParentTakesTheWholeFootprint()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertFootprint(swApp, part)
        ' Passing the parent alone with False still removes the whole footprint once Yes is
        ' answered.
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).deleteCavityFromFlyout(Coll(part.FeatureByName("F1-FP")), False, True),
                  Sub() AnswerMessageBox(DialogResult.Yes))
        ' With no drill inserted, deleting the footprint leaves no cavities at all.
        Assert.Equal(0, New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part).Count)
    End Sub

    <Fact>
    Public Sub SelectMultipleCavitiesToDeleteDeletesThePicked()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertDrill(swApp, part, "C1", 0)
        InsertDrill(swApp, part, "C2", 30)
        InsertDrill(swApp, part, "C3", -30)
        ' The number given to GetInstance chooses the action: 3 here deletes the picked cavities,
        ' and 5 in the later test suppresses them, as the assertions show.
        WhileOpen(Sub() VelneNex.frmSelectMultipleCavities.GetInstance(swApp, part, NoLicenceCheck, 3).showForm(),
                  Sub() part.Pick("C1-DH face"),
                  Sub() part.Pick("C3-DH face"),
                  Sub() Find(Of Button)("frmSelectMultipleCavities", "cmdOK").PerformClick())
        Assert.Null(part.FeatureByName("C1-DH"))
        Assert.NotNull(part.FeatureByName("C2-DH"))
        ' C2 was not picked, so it stays while C1 and C3 go.
        Assert.Null(part.FeatureByName("C3-DH"))
    End Sub

    ' ---- suppress and unsuppress ----

    <Fact>
    Public Sub SuppressCommandTogglesThePickedCavity()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim c1 As Feature = InsertDrill(swApp, part, "C1", 0)
        Dim c2 As Feature = InsertDrill(swApp, part, "C2", 30)
        ' The same call twice toggles: the first suppresses C1 and the second brings it back, with
        ' C2 untouched throughout.
        Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).SuppressUnsuppressCavity(Coll(c1))
        Assert.True(c1.IsSuppressed)
        Assert.False(c2.IsSuppressed)
        Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).SuppressUnsuppressCavity(Coll(c1))
        Assert.False(c1.IsSuppressed)
    End Sub

    <Fact>
    Public Sub SuppressWholeFootprintFromOneMember()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim c1 As Feature = InsertDrill(swApp, part, "C1", 0)
        InsertFootprint(swApp, part)
        ' True takes every member of the footprint; the bolt hole is suppressed as the group
        ' F1-BHGroup1.
        Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).SuppressUnsuppressCavity(Coll(part.FeatureByName("F1-T")), True)
        For Each n As String In {"F1-FP", "F1-P", "F1-T", "F1-BHGroup1"}
            ' The feature name is passed as the assertion message, so a failure shows which member
            ' stayed unsuppressed.
            Assert.True(CType(part.FeatureByName(n), Feature).IsSuppressed, n)
        Next
        Assert.False(c1.IsSuppressed)
    End Sub

    ' Two members of one footprint with the whole-footprint box: the footprint is toggled once, not twice.
    <Fact>
    Public Sub SelectMultipleCavitiesSuppressesAFootprintOnceForTwoOfItsMembers()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertFootprint(swApp, part)
        ' If each picked member toggled the whole footprint, the two picks would leave it
        ' unsuppressed, so everything suppressed proves it was toggled once.
        WhileOpen(Sub() VelneNex.frmSelectMultipleCavities.GetInstance(swApp, part, NoLicenceCheck, 5).showForm(),
                  Sub() Find(Of CheckBox)("frmSelectMultipleCavities", "ChkSelectFP").Checked = True,
                  Sub() part.Pick("F1-P face"),
                  Sub() part.Pick("F1-T face"),
                  Sub() Find(Of Button)("frmSelectMultipleCavities", "cmdOK").PerformClick())
        For Each n As String In {"F1-FP", "F1-P", "F1-T"}
            Assert.True(CType(part.FeatureByName(n), Feature).IsSuppressed, n)
        Next
    End Sub

    ' ---- a footprint member re-created as an inclined revolve ----

    <Fact>
    Public Sub FootprintMemberIsReCreatedAsARevolveAtItsCentre()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertFootprint(swApp, part)
        Dim before As New CavityData(swApp, part.FeatureByName("F1-T"), part, swLengthUnit_e.swMM)
        ' PrepareCavityForRead must succeed before the centre and angles can be read.
        Assert.True(before.PrepareCavityForRead)
        Dim centre As MathPoint = Nothing
        ' The centre is taken in model coordinates before the change, to compare with the one
        ' after.
        before.CavityCenterModelCord(centre)
        ' The schematic tilts the member (beta 30) and has it made again as a revolve.
        before.AngleBeta = 30
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        ec.ReCreateChildFpCavityToRev(swApp, part, before, swLengthUnit_e.swMM)
        ' The member is found again under the same feature name, so re-creating it keeps its name.
        Dim after As New CavityData(swApp, part.FeatureByName("F1-T"), part, swLengthUnit_e.swMM)
        Assert.True(after.PrepareCavityForRead)
        ' The re-created member is a revolve cut that keeps its cavity ID and its footprint ID.
        Assert.Equal("RevCut", after.swFeature.GetTypeName)
        Assert.Equal("FP-2", after.CavityID)
        Assert.Equal("FP-0", after.FootPrintID)
        Assert.Equal(30.0, after.AngleBeta, 9)
        Dim c As MathPoint = Nothing
        Assert.True(after.CavityCenterModelCord(c))
        ' The centre must match exactly, element by element, before and after the tilt.
        Assert.Equal(CType(centre.ArrayData, Double()), CType(c.ArrayData, Double()))
    End Sub

    ''' <summary>Deleted, CV08-2 takes its undercut's sketch and plane along, and a footprint its bolt-hole group's face attributes.</summary>
    <Fact>
    Public Sub DeleteLeavesNothingOfWhatTheCavityWasBuiltFrom()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "V1", "Face A", "40", "30")
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Footprints", "D03", "F1", "Face B", "100", "60")
        ' The library valve is deleted with a confirmation, and the footprint is then deleted
        ' whole without one.
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).deleteCavity(Coll(part.FeatureByName("V1-CV")), False, True),
                  Sub() AnswerMessageBox(DialogResult.Yes))
        Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).deleteCavity(Coll(part.FeatureByName("F1-T")), True, False)
        Dim tree As String = SolidWorks.Host.TreePrinter.Print(part)
        ' The tree text is searched for names that only the deleted cavities' build features
        ' carried.
        Assert.DoesNotContain("V1_UC_1", tree)
        Assert.DoesNotContain("MDToolsGroupBH", tree)
    End Sub

    ''' <summary>The footprint's parent, with a port, made again inclined at its centre: its port, its members' face and the footprint's sketch stay.</summary>
    <Fact>
    Public Sub FootprintParentIsReCreatedInclinedKeepingItsMembers()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        ' Giving the parent the net "FP" lets the test check that the port survives being
        ' re-created.
        InsertFootprint(swApp, part, "FP")
        Dim parent As CavityData = Read(swApp, part, "F1-FP")
        Dim centre As MathPoint = Nothing, c As MathPoint = Nothing, face As Face2 = Nothing
        parent.CavityCenterModelCord(centre)
        parent.AngleBeta = 30
        Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).ReCreateChildFpCavityToRev(swApp, part, parent, swLengthUnit_e.swMM)
        Dim after As CavityData = Read(swApp, part, "F1-FP")
        Assert.Equal(30.0, after.AngleBeta, 9)
        ' Port 1 keeps the net given when the footprint was made.
        Assert.Equal("FP", after.GetPortNetName(1))
        Assert.True(after.CavityCenterModelCord(c))
        Assert.Equal(CType(centre.ArrayData, Double()), CType(c.ArrayData, Double()))
        ' The footprint selection sketch is still found through a member, so re-creating the
        ' parent does not remove it.
        Assert.True(Read(swApp, part, "F1-T").GetFootPrintSelectionSketch(Nothing))
        Read(swApp, part, "F1-T").GetCavityFace2(face)
        ' The member still lies on Face A, the face the footprint was placed on.
        Assert.Equal("Face A", face.Name)
    End Sub
End Class
