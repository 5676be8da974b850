Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

''' <summary>
''' The jobs that place a cavity again: copy, cut and paste, swap, align and move, started through
''' EditCavity behind the licence check as the add-in joins them.
''' </summary>
Public Class PlacementJobsTests

    ''' <summary>Puts a 10 x 30 drill with the given ID on a face, at the face's pick point (or the given point).</summary>
    Private Shared Function InsertDrill(ByVal app As SldWorks, ByVal part As PartDoc, ByVal id As String, ByVal faceName As String, Optional ByVal at() As Double = Nothing) As Feature
        part.Pick(faceName, False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim pick() As Double = If(at, CType(sm.GetSelectionPoint2(1, -1), Double()))
        Dim s As New CCavityStructure
        s.CavityID = "GUID-" & id : s.CavityType = "DH" : s.PortApplicationName = "DH" : s.CavityName = "Drill10"
        s.SetCircleDia(0, "10") : s.SetCircleDepth(0, "30") : s.SetCircleAngle(0, "118")
        s.NumberofPorts = 1 : s.SetPortNetName(1, "P")
        s.SetMachineOperation(1, "DRILL")
        Dim cbr As New VelneNex.CavityByRevolution(app, part, swLengthUnit_e.swMM)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(pick), MathPoint)
        Assert.True(cbr.ReCreateCavity(face, point, s, id, New CCavityStructs))
        part.ClearSelection2(True)
        Return CType(part.FeatureByName(id & "-DH"), Feature)
    End Function

    ''' <summary>Where the last pick in the host was made.</summary>
    Private Shared Function PickPoint(ByVal part As PartDoc) As Double()
        Dim sm As SelectionMgr = part.SelectionManager
        Return CType(sm.GetSelectionPoint2(sm.GetSelectedObjectCount2(-1), -1), Double())
    End Function

    Private Shared Function Centre(ByVal cd As CavityData) As Double()
        Dim c As MathPoint = Nothing
        Assert.True(cd.CavityCenterModelCord(c))
        Return CType(c.ArrayData, Double())
    End Function

    ' ---- copy a cavity ----

    <Fact>
    Public Sub CopyPutsANewCavityWithTheNewIDOnThePickedFace()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A")
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        ' Where a click on face B lands (the stand-in picks a face at its centre).
        part.Pick("Face B", False)
        Dim at() As Double = PickPoint(part)
        part.ClearSelection2(True)

        ' The cavity is picked (a face of it) in the host while the dialog waits for it.
        WhileOpen(Sub() ec.Copy(),
                  Sub() part.Pick(cavity.Name & " face", False),
                  Sub() Find(Of TextBox)("frmCopyCavity", "txtComponentID").Text = "C2",
                  Sub() Find(Of Button)("frmCopyCavity", "cmdOK").PerformClick(),
                  Sub() part.Pick("Face B", False),
                  Sub() Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick())

        Dim copy As CavityData = Read(swApp, part, "C2-DH")
        Assert.Equal("C2", copy.ComponentID)
        Assert.Equal("B", copy.FaceLocation)
        Assert.Equal("10", copy.GetCircleDia(0))
        ' Placed where face B was picked, the original left where it was.
        Assert.Equal(at, Centre(copy))
        Assert.Equal("A", Read(swApp, part, "C1-DH").FaceLocation)
    End Sub

    ''' <summary>Copying a member of a footprint copies the whole footprint, its members keeping their offsets.</summary>
    <Fact>
    Public Sub CopyOfAFootprintMemberCopiesTheFootprint()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        part.Pick("Face A", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim point As MathPoint = CType(CType(swApp.GetMathUtility, MathUtility).CreatePoint(sm.GetSelectionPoint2(1, -1)), MathPoint)
        Dim coll As New CCavityStructs
        For Each m As String() In {New String() {"FP-1", "P1", "0"}, New String() {"FP-2", "P2", "20"}}
            Dim s As New CCavityStructure
            s.CavityID = m(0) : s.PortApplicationName = m(1) : s.CavityXDim = m(2) : s.CavityYDim = "0"
            s.CavityType = "DH" : s.IsFootPrint = True : s.FootPrintID = "FP-1"
            s.SetCircleDia(0, "8") : s.SetCircleDepth(0, "20") : s.SetCircleAngle(0, "118")
            coll.Add(s)
        Next
        Assert.True(New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM).ReCreateCavity(face, point, coll.Item(1), "F1", coll))
        part.ClearSelection2(True)
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)

        WhileOpen(Sub() ec.Copy(),
                  Sub() part.Pick("F1-P2 face", False),
                  Sub() Find(Of TextBox)("frmCopyCavity", "txtComponentID").Text = "F2",
                  Sub() Find(Of Button)("frmCopyCavity", "cmdOK").PerformClick(),
                  Sub() part.Pick("Face B", False),
                  Sub() Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick())

        Dim p1 As CavityData = Read(swApp, part, "F2-P1")
        Dim p2 As CavityData = Read(swApp, part, "F2-P2")
        Assert.Equal({"F2", "F2"}, {p1.ComponentID, p2.ComponentID})
        Assert.Equal("B", p1.FaceLocation)
        Assert.Equal("B", p2.FaceLocation)
        Assert.NotEqual("FP-1", p1.FootPrintID)
        Assert.Equal(p1.FootPrintID, p2.FootPrintID)
        Assert.Equal(Centre(p1)(0) + 0.02, Centre(p2)(0), 9)
        Assert.Equal("FP-1", Read(swApp, part, "F1-P1").FootPrintID)
    End Sub

    ' ---- cut and paste a cavity to another face ----

    <Fact>
    Public Sub CutAndPasteMovesTheCavityToThePickedFace()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A")
        part.Pick("Face E", False)
        Dim at() As Double = PickPoint(part)
        part.ClearSelection2(True)
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)

        WhileOpen(Sub() ec.CutAndPaste(cavity),
                  Sub() part.Pick("Face E", False),
                  Sub() Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick())

        Dim moved As CavityData = Read(swApp, part, "C1-DH")
        Assert.Equal("E", moved.FaceLocation)
        Assert.Equal("GUID-C1", moved.CavityID)
        Assert.Equal(at, Centre(moved))
        Assert.Equal(1, New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part).Count)
    End Sub

    ' ---- swap two cavities ----

    ''' <summary>
    ''' Picked as the add-in's Swap command takes them: cavity 1, the face (and point) it goes to,
    ''' cavity 2, the face it goes to. Each keeps its ID and comes back at the other's place.
    ''' </summary>
    <Fact>
    Public Sub SwapPutsEachCavityAtTheOthersPlace()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim mu As MathUtility = CType(swApp.GetMathUtility, MathUtility)
        Dim drill1 As Feature = InsertDrill(swApp, part, "C1", "Face A")
        InsertDrill(swApp, part, "C2", "Face B")
        part.Pick("Face A", False)
        Call New VESTEmbossText980.Stamping(swApp, part, part, swLengthUnit_e.swMM).CreateStampingText(CType(mu.CreatePoint(New Double() {0.12, 0, -0.05}), MathPoint),
            CType(sm.GetSelectedObject6(1, -1), Face2), "T1", drill1, 0, False, Nothing, True, Nothing, 0.00001)
        part.ClearSelection2(True)
        For Each name As String In {"C1-DH", "Face B", "C2-DH", "Face A"}
            part.Pick(name)
        Next
        Dim pointB As MathPoint = CType(mu.CreatePoint(sm.GetSelectionPoint2(2, -1)), MathPoint)
        Dim pointA As MathPoint = CType(mu.CreatePoint(sm.GetSelectionPoint2(4, -1)), MathPoint)

        Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).CutAndPasteForSwapCavities(
            CType(sm.GetSelectedObject6(1, -1), Feature), pointB, CType(sm.GetSelectedObject6(2, -1), Face2),
            CType(sm.GetSelectedObject6(3, -1), Feature), pointA, CType(sm.GetSelectedObject6(4, -1), Face2))

        Dim c1 As CavityData = Read(swApp, part, "C1-DH")
        Dim c2 As CavityData = Read(swApp, part, "C2-DH")
        Assert.Equal("GUID-C1", c1.CavityID)
        Assert.Equal("B", c1.FaceLocation)
        Assert.Equal(CType(pointB.ArrayData, Double()), Centre(c1))
        Assert.Equal("GUID-C2", c2.CavityID)
        Assert.Equal("A", c2.FaceLocation)
        Assert.Equal(CType(pointA.ArrayData, Double()), Centre(c2))
        ' C1's text is stamped again beside it on face B, as far from its centre as before (20 mm along X).
        Dim texts As New Collection
        Call New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM).ReadEmbossText(swApp, texts, c1, part)
        Assert.Contains(texts.Cast(Of Object), Function(t) t.StampName = "T1" AndAlso Math.Abs(t.DiffInXCor - 0.02) < 0.000001 AndAlso Math.Abs(t.DiffInYcor) < 0.000001)
    End Sub

    ''' <summary>A footprint swapped with a drill gets its assembly envelope (from its structures) again at its new place.</summary>
    <Fact>
    Public Sub SwapMakesTheEnvelopeOfAFootprintAgain()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim mu As MathUtility = CType(swApp.GetMathUtility, MathUtility)
        ' A footprint F1 on face B: its parent FP and the drills P and T, each carrying the envelope 46 x 46 x 60.
        part.Pick("Face B", False)
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim point As MathPoint = CType(mu.CreatePoint(sm.GetSelectionPoint2(1, -1)), MathPoint)
        part.ClearSelection2(True)
        Dim parent As CCavityStructure = Nothing
        Dim members As New CCavityStructs
        For Each m As String() In {New String() {"FP-0", "FP", "0", "CV"}, New String() {"FP-1", "P", "0", "DH"}, New String() {"FP-2", "T", "20", "DH"}}
            Dim s As New CCavityStructure
            s.CavityID = m(0) : s.PortApplicationName = m(1) : s.CavityXDim = m(2) : s.CavityYDim = "0"
            s.CavityType = m(3) : s.IsFootPrint = True : s.FootPrintID = "FP-0" : s.Free9 = "46;46;60"
            s.SetCircleDia(0, "8") : s.SetCircleDepth(0, "20") : s.SetCircleAngle(0, "59")
            If parent Is Nothing Then parent = s Else members.Add(s)
        Next
        Assert.True(New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM).ReCreateCavity(face, point, parent, "F1", members))
        InsertDrill(swApp, part, "C2", "Face A")
        For Each name As String In {"F1-FP", "Face A", "C2-DH", "Face B"}
            part.Pick(name)
        Next
        Dim pointA As MathPoint = CType(mu.CreatePoint(sm.GetSelectionPoint2(2, -1)), MathPoint)
        Dim pointB As MathPoint = CType(mu.CreatePoint(sm.GetSelectionPoint2(4, -1)), MathPoint)

        Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).CutAndPasteForSwapCavities(
            CType(sm.GetSelectedObject6(1, -1), Feature), pointA, CType(sm.GetSelectedObject6(2, -1), Face2),
            CType(sm.GetSelectedObject6(3, -1), Feature), pointB, CType(sm.GetSelectedObject6(4, -1), Face2))

        Assert.Equal("A", Read(swApp, part, "F1-FP").FaceLocation)
        Assert.NotNull(part.FeatureByName("ENVELOPESKETCHID-F1"))
    End Sub

    ' ---- align cavities ----

    ''' <summary>
    ''' C1 is nearly in line with C2 along X: aligning C1 with C2 takes the shorter shift, so C1
    ''' keeps its X and takes C2's Z; C2 stays.
    ''' </summary>
    <Fact>
    Public Sub AlignMovesTheCavityInLineWithTheOtherByTheShorterShift()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim c1 As Feature = InsertDrill(swApp, part, "C1", "Face A", {0.05, 0, -0.045})
        InsertDrill(swApp, part, "C2", "Face A", {0.15, 0, -0.05})
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)

        WhileOpen(Sub() ec.AlignCavities(c1),
                  Sub() part.Pick("C2-DH face", False),
                  Sub() Find(Of Button)("frmAllignCavity", "cmdOK").PerformClick())

        Dim moved() As Double = Centre(Read(swApp, part, "C1-DH"))
        Assert.Equal(0.05, moved(0), 9)
        Assert.Equal(0.0, moved(1), 9)
        Assert.Equal(-0.05, moved(2), 9)
        Assert.Equal(New Double() {0.15, 0, -0.05}, Centre(Read(swApp, part, "C2-DH")))
    End Sub

    ' ---- move a cavity ----

    ''' <summary>On face A the move's X is the model's +X and its Y the model's -Z.</summary>
    <Fact>
    Public Sub MoveShiftsTheCavityByTheTypedIncrements()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A", {0.1, 0, -0.05})

        MoveBy(swApp, part, cavity, "10", "5")

        Dim moved() As Double = Centre(Read(swApp, part, "C1-DH"))
        Assert.Equal(0.11, moved(0), 9)
        Assert.Equal(0.0, moved(1), 9)
        Assert.Equal(-0.055, moved(2), 9)
    End Sub

    ''' <summary>Dragging the move's triad (its centre handle) over the face puts the cavity where it was let go.</summary>
    <Fact>
    Public Sub MoveByDraggingTheTriad()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A", {0.1, 0, -0.05})
        Dim target As MathPoint = CType(CType(swApp.GetMathUtility, MathUtility).CreatePoint(New Double() {0.08, 0, -0.03}), MathPoint)

        WhileMoveOpen(swApp, part, cavity,
                      Sub() part.ModelViewManager.Manipulators(0).Drag(0, target),
                      Sub() Find(Of Button)("frmMove", "cmdOk").PerformClick())

        Dim moved() As Double = Centre(Read(swApp, part, "C1-DH"))
        Assert.Equal(0.08, moved(0), 9)
        Assert.Equal(0.0, moved(1), 9)
        Assert.Equal(-0.03, moved(2), 9)
    End Sub

    ''' <summary>
    ''' Change Origin: with the origin taken at another cavity (C2), the move shows C1's place from
    ''' C2, and the typed distance is measured from C2.
    ''' </summary>
    <Fact>
    Public Sub MoveMeasuresFromTheOriginPickedInChangeOrigin()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A", {0.1, 0, -0.05})
        InsertDrill(swApp, part, "C2", "Face A", {0.05, 0, -0.03})
        Dim shown As String = Nothing

        WhileMoveOpen(swApp, part, cavity,
                      Sub() Find(Of Button)("frmMove", "cmdChangeOrigin").PerformClick(),
                      Sub() Find(Of RadioButton)("frmChangeOrigin", "OptOrigin").Checked = True,
                      Sub() part.Pick("C2-DH face", False),
                      Sub() Find(Of Button)("frmChangeOrigin", "cmdOK").PerformClick(),
                      Sub()
                          shown = Find(Of TextBox)("frmMove", "txtDistX").Text & ";" & Find(Of TextBox)("frmMove", "txtDistY").Text
                          Find(Of TextBox)("frmMove", "txtDistX").Text = "30"
                      End Sub,
                      Sub() Find(Of Button)("frmMove", "cmdOk").PerformClick())

        ' On face A the move's X is +X and its Y is -Z.
        Assert.Equal("50;20", shown)
        Dim moved() As Double = Centre(Read(swApp, part, "C1-DH"))
        Assert.Equal(0.08, moved(0), 9)
        Assert.Equal(-0.05, moved(2), 9)
    End Sub

    ''' <summary>
    ''' Change Origin: Flip X, then Flip Y, turns that axis about and Z with it, so the axes stay
    ''' right-handed (Z = X x Y) as Automatic's corners give them.
    ''' </summary>
    <Fact>
    Public Sub ChangeOriginFlipsKeepTheAxesRightHanded()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A", {0.1, 0, -0.05})
        Dim axes As New List(Of Double()())
        Dim take As Action = Sub()
                                 Dim cs As VESTCavityGraphics980.CoordinateSystem = CType(Application.OpenForms("frmChangeOrigin"), VelneNex.frmChangeOrigin).oCoordinateSystem
                                 axes.Add({CType(cs.XAxis.ArrayData, Double()), CType(cs.YAxis.ArrayData, Double()), CType(cs.ZAxis.ArrayData, Double())})
                             End Sub

        WhileMoveOpen(swApp, part, cavity,
                      Sub() Find(Of Button)("frmMove", "cmdChangeOrigin").PerformClick(),
                      Sub() Find(Of Button)("frmChangeOrigin", "cmdXAxis").PerformClick(),
                      take,
                      Sub() Find(Of Button)("frmChangeOrigin", "cmdYAxis").PerformClick(),
                      take,
                      Sub() Find(Of Button)("frmChangeOrigin", "cmdCancel").PerformClick())

        Assert.Equal(2, axes.Count)
        For Each a As Double()() In axes
            AssertAt({a(0)(1) * a(1)(2) - a(0)(2) * a(1)(1), a(0)(2) * a(1)(0) - a(0)(0) * a(1)(2), a(0)(0) * a(1)(1) - a(0)(1) * a(1)(0)}, a(2))
        Next
    End Sub

    ' ---- the checks the jobs make ----

    ''' <summary>Copy's OK wants a component ID, and one not used yet: each is refused with a message and nothing is copied.</summary>
    <Fact>
    Public Sub CopyRefusesAnEmptyOrUsedComponentID()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertDrill(swApp, part, "C1", "Face A")
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim said As New List(Of String)

        WhileOpen(Sub() ec.Copy(),
                  Sub() part.Pick("C1-DH face", False),
                  Sub() Find(Of Button)("frmCopyCavity", "cmdOK").PerformClick(),
                  Sub() said.Add(AnswerMessageBox()),
                  Sub() Find(Of TextBox)("frmCopyCavity", "txtComponentID").Text = "C1",
                  Sub() Find(Of Button)("frmCopyCavity", "cmdOK").PerformClick(),
                  Sub() said.Add(AnswerMessageBox()),
                  Sub() said.Add(If(Application.OpenForms("frmSpecifyLocation") Is Nothing, "no location", "location")))

        Assert.Equal({"Enter a valid component ID.", "The component ID has already been used.", "no location"}, said)
        Assert.Equal(1, New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part).Count)
    End Sub

    ''' <summary>
    ''' The move increments take one decimal point and no more decimals than the precision (3 in
    ''' mm): a second point, or a fourth decimal, typed into the box is swallowed.
    ''' </summary>
    <Fact>
    Public Sub MoveIncrementTakesOneDecimalPointAndThePrecision()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A", {0.1, 0, -0.05})
        Dim swallowed As New List(Of Boolean)

        WhileMoveOpen(swApp, part, cavity,
                      Sub()
                          Dim box As TextBox = Find(Of TextBox)("frmMove", "txtIncDistX")
                          For Each typed As String In {"12.5|.", "12.5|6", "12.125|6"}
                              box.Text = typed.Split("|"c)(0)
                              box.SelectionStart = box.TextLength
                              Dim e As New KeyPressEventArgs(typed.Split("|"c)(1)(0))
                              GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {e})
                              swallowed.Add(e.Handled)
                          Next
                      End Sub)

        Assert.Equal({True, False, True}, swallowed)
    End Sub

    ''' <summary>A non-numeric increment, and a move past the block face, are refused; the cavity stays.</summary>
    <Fact>
    Public Sub MoveRefusesNonNumericValuesAndPlacesOffTheBlock()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A", {0.1, 0, -0.05})
        Dim said As New List(Of String)

        WhileMoveOpen(swApp, part, cavity,
                      Sub() Find(Of TextBox)("frmMove", "txtIncDistX").Text = "ten",
                      Sub() Find(Of Button)("frmMove", "cmdOk").PerformClick(),
                      Sub() said.Add(AnswerMessageBox()),
                      Sub() Find(Of TextBox)("frmMove", "txtIncDistX").Text = "500",
                      Sub() Find(Of Button)("frmMove", "cmdOk").PerformClick(),
                      Sub() said.Add(AnswerMessageBox()))

        Assert.Equal({"Please enter a numeric value.", "The cavity could not be moved beyond the block face."}, said)
        Assert.Equal(New Double() {0.1, 0, -0.05}, Centre(Read(swApp, part, "C1-DH")))
    End Sub

    <Fact>
    Public Sub MoveRefusesASuppressedCavity()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A")
        Assert.True(New LayoutVariables(swApp, part).SuppressUnSuppressCavityOrFP(swApp, cavity, False))
        Dim picked As New Collection
        picked.Add(cavity)
        Dim said As String = Nothing
        Dim opened As Boolean = True

        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).MoveCavity(picked),
                  Sub() said = AnswerMessageBox(),
                  Sub() opened = Application.OpenForms("frmMove") IsNot Nothing)

        Assert.Contains("Cannot move a suppressed cavity", said)
        Assert.False(opened)
    End Sub

    <Fact>
    Public Sub AlignRefusesToAlignACavityWithItself()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim c1 As Feature = InsertDrill(swApp, part, "C1", "Face A")
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim said As String = Nothing
        Dim okEnabled As Boolean = True

        WhileOpen(Sub() ec.AlignCavities(c1),
                  Sub() part.Pick("C1-DH face", False),
                  Sub() said = AnswerMessageBox(),
                  Sub() okEnabled = Find(Of Button)("frmAllignCavity", "cmdOK").Enabled)

        Assert.Contains("Cannot align a cavity to itself.", said)
        Assert.False(okEnabled)
    End Sub

    ''' <summary>Swapping with a feature that is no cavity is refused before the part changes.</summary>
    <Fact>
    Public Sub SwapRefusesAFeatureThatIsNoCavity()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim c1 As Feature = InsertDrill(swApp, part, "C1", "Face A")
        Dim before As String = SolidWorks.Host.TreePrinter.Print(part)
        part.Pick("Face B", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim pt As MathPoint = CType(CType(swApp.GetMathUtility, MathUtility).CreatePoint(sm.GetSelectionPoint2(1, -1)), MathPoint)
        Dim block As Feature = CType(part.FeatureByName("Boss-Extrude1"), Feature)
        Dim said As String = Nothing

        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).CutAndPasteForSwapCavities(c1, pt, face, block, pt, face),
                  Sub() said = AnswerMessageBox())

        Assert.Contains("The selected cavity is not a valid cavity", said)
        Assert.Equal(before, SolidWorks.Host.TreePrinter.Print(part))
    End Sub

    ''' <summary>Copy started from the add-in with a picked cavity (handed to Copy): OK finishes it, with no second pick.</summary>
    <Fact>
    Public Sub CopyOfTheCavityPickedBeforeTheCommandIsFinishedWithOK()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cavity As Feature = InsertDrill(swApp, part, "C1", "Face A")
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        WhileOpen(Sub() ec.Copy(cavity),
                  Sub() Find(Of TextBox)("frmCopyCavity", "txtComponentID").Text = "C2",
                  Sub() Find(Of Button)("frmCopyCavity", "cmdOK").PerformClick(),
                  Sub() part.Pick("Face B", False),
                  Sub() Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick())
        Assert.Equal("B", Read(swApp, part, "C2-DH").FaceLocation)
    End Sub

    ' ---- what belongs to a cavity goes where the cavity goes (jobs 9, 17) ----

    ''' <summary>
    ''' Opens the move dialog of a picked cavity or slot, then does the steps. The dialog is modeless:
    ''' MoveCavity returns once it has loaded. Its load lets waiting events run, so a step begun
    ''' with it could run in the middle of the load, before the boxes and the triad are set.
    ''' </summary>
    Private Shared Sub WhileMoveOpen(ByVal app As SldWorks, ByVal part As PartDoc, ByVal picked As Object, ByVal ParamArray steps() As Action)
        Dim coll As New Collection
        coll.Add(picked)
        Call New VelneNex.EditCavity(app, part, NoLicenceCheck).MoveCavity(coll)
        WhileOpen(Sub()
                  End Sub, steps)
    End Sub

    ''' <summary>Opens the move dialog of a picked cavity or slot, types the increments and presses OK.</summary>
    Private Shared Sub MoveBy(ByVal app As SldWorks, ByVal part As PartDoc, ByVal picked As Object, ByVal x As String, ByVal y As String)
        WhileMoveOpen(app, part, picked,
                      Sub()
                          Find(Of TextBox)("frmMove", "txtIncDistX").Text = x
                          Find(Of TextBox)("frmMove", "txtIncDistY").Text = y
                      End Sub,
                      Sub() Find(Of Button)("frmMove", "cmdOk").PerformClick())
    End Sub

    ''' <summary>The centre of each cavity of the part, by feature name.</summary>
    Private Shared Function Centres(ByVal app As SldWorks, ByVal part As PartDoc) As Dictionary(Of String, Double())
        Return New LayoutVariables(app, part).GetAllCavityDataCollection(app, part).Cast(Of CavityData).ToDictionary(Function(cd) cd.swFeature.Name, Function(cd) Centre(cd))
    End Function

    Private Shared Sub AssertAt(ByVal expected() As Double, ByVal actual() As Double)
        For i As Integer = 0 To 2
            Assert.Equal(expected(i), actual(i), 9)
        Next
    End Sub

    ''' <summary>Moving a member of a footprint moves the whole footprint: its parent, each member and the bolt-hole group by the same offset.</summary>
    <Fact>
    Public Sub MoveOfAFootprintMemberMovesTheWholeFootprint()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Footprints", "D03", "F1", "Face B", "100", "60")
        Dim before As Dictionary(Of String, Double()) = Centres(swApp, part)

        MoveBy(swApp, part, part.FeatureByName("F1-T"), "10", "5")

        ' On face B the move's X is the model's +X and its Y the model's +Y.
        Dim after As Dictionary(Of String, Double()) = Centres(swApp, part)
        Assert.Equal({"F1-FP", "F1-P", "F1-T", "F1-A", "F1-B", "F1-BHGroup1"}, after.Keys)
        For Each name As String In before.Keys
            AssertAt({before(name)(0) + 0.01, before(name)(1) + 0.005, 0}, after(name))
        Next
    End Sub

    ''' <summary>Aligning a member of a footprint with another cavity moves the whole footprint by the member's shift.</summary>
    <Fact>
    Public Sub AlignOfAFootprintMemberMovesTheWholeFootprint()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Footprints", "D03", "F1", "Face B", "100", "60")
        InsertDrill(swApp, part, "C2", "Face B", {0.15, -0.1, 0})
        Dim before As Dictionary(Of String, Double()) = Centres(swApp, part)

        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).AlignCavities(part.FeatureByName("F1-T")),
                  Sub() part.Pick("C2-DH face", False),
                  Sub() Find(Of Button)("frmAllignCavity", "cmdOK").PerformClick())

        ' F1-T (Y -74.5) comes in line with C2 (Y -100) by the shorter shift, and the footprint with it.
        Dim after As Dictionary(Of String, Double()) = Centres(swApp, part)
        For Each name As String In before.Keys
            AssertAt({before(name)(0), before(name)(1) + If(name = "C2-DH", 0, -0.0255), 0}, after(name))
        Next
    End Sub

    ''' <summary>
    ''' What is made on a cavity is tied to its centre: a new slot moves at the first OK of its move
    ''' dialog (typed from the cavity's centre) and again at a later one, and moving the cavity
    ''' takes its undercut, O-ring groove and slot along.
    ''' </summary>
    <Fact>
    Public Sub UndercutGrooveAndSlotGoWithTheirCavity()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim v5 As CavityData = InsertJobsTests.InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "V5", "Face A", "40", "30")
        Dim slot As Feature = Nothing, groove As Feature = Nothing
        Call New VESTCreateSlot980.Slots(swApp, part, NoLicenceCheck).DrawSlotFeature(v5.swFeature, "V5_SL_0", 0.002, 0.005, 0.002, 0, "P", "GUID-SL", "?", slot, Nothing, Nothing)
        Call New VESTORingGroove980.OringGroove(swApp, part, swLengthUnit_e.swMM).CreateOringGroove(v5, 0.4, 17.4, 2.4, 1.6, "906", False, 28, "", groove)

        ' On face A the move's X is the model's +X and its Y the model's -Z.
        MoveBy(swApp, part, slot, "2", "1")
        AssertAt({0.042, 0, -0.031}, Centre(Read(swApp, part, slot)))

        MoveBy(swApp, part, v5.swFeature, "10", "5")
        AssertAt({0.05, 0, -0.035}, Centre(Read(swApp, part, "V5-CV")))
        AssertAt({0.05, 0, -0.035}, Centre(Read(swApp, part, "V5_UC_1")))
        AssertAt({0.05, 0, -0.035}, Centre(Read(swApp, part, groove)))
        AssertAt({0.052, 0, -0.036}, Centre(Read(swApp, part, slot)))

        MoveBy(swApp, part, slot, "3", "2")
        AssertAt({0.053, 0, -0.037}, Centre(Read(swApp, part, slot)))
    End Sub

    ''' <summary>A slot on a drill hole, a cavity of a lone step 0, moves within the drill.</summary>
    <Fact>
    Public Sub SlotOnADrillHoleMoves()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim drill As Feature = InsertDrill(swApp, part, "C1", "Face A", {0.1, 0, -0.05})
        Dim slot As Feature = Nothing
        Call New VESTCreateSlot980.Slots(swApp, part, NoLicenceCheck).DrawSlotFeature(drill, "C1_SL_0", 0.002, 0.005, 0.002, 0, "P", "GUID-SL", "?", slot, Nothing, Nothing)

        MoveBy(swApp, part, slot, "1", "1")

        AssertAt({0.101, 0, -0.051}, Centre(Read(swApp, part, slot)))
    End Sub

    ''' <summary>Cut and paste of a footprint member takes the whole footprint to the other face (its rotation read as a number).</summary>
    <Fact>
    Public Sub CutAndPasteOfAFootprintMemberMovesTheFootprint()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Footprints", "D03", "F1", "Face B", "100", "60")

        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).CutAndPaste(part.FeatureByName("F1-T")),
                  Sub() part.Pick("Face E", False),
                  Sub() Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick())

        Dim all As Collection = New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part)
        Assert.Equal(6, all.Count)
        Assert.All(all.Cast(Of CavityData), Sub(cd) Assert.Equal("E", cd.FaceLocation))
    End Sub

    ''' <summary>A footprint whose holes would leave the block (X 190, Y 95 on face A of 200 x 100) is refused, and nothing moves.</summary>
    <Fact>
    Public Sub CutAndPasteRefusesAFootprintWhoseHolesLeaveTheBlock()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Footprints", "D03", "F1", "Face B", "100", "60")
        Dim said As String = Nothing

        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).CutAndPaste(part.FeatureByName("F1-A")),
                  Sub() part.Pick("Face A", False),
                  Sub()
                      Find(Of TextBox)("frmSpecifyLocation", "txtXVal").Text = "190"
                      Find(Of TextBox)("frmSpecifyLocation", "txtYVal").Text = "95"
                      Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick()
                  End Sub,
                  Sub() said = AnswerMessageBox())

        Assert.Equal("Drill holes of the footprint are outside the manifold. Relocate the footprint such that it intersects the manifold.", said)
        Dim all As Collection = New LayoutVariables(swApp, part).GetAllCavityDataCollection(swApp, part)
        Assert.Equal(6, all.Count)
        Assert.All(all.Cast(Of CavityData), Sub(cd) Assert.Equal("B", cd.FaceLocation))
    End Sub

End Class
