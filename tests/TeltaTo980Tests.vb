Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

''' <summary>
''' TeltaTo980's selection dialogs, opened through Utility.SelectObject and by Rotate
''' Footprint, used as a user would: picks in the host, typing in the fields, clicking
''' the buttons.
''' </summary>
Public Class TeltaTo980Tests

    ' ---- rotate a footprint by the angle typed ----

    <Fact>
    Public Sub RotateFootprintTurnsThePickedFootprintByTheTypedAngle()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertFootprint(swApp, part)
        ' The user picks the footprint; the add-in hands the picked objects over.
        part.Pick("F1-P", False)
        Dim picked As New Collection
        picked.Add(part.SelectionManager.GetSelectedObject6(1, -1))
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)

        WhileOpen(Sub() ec.RotateFootprint(picked),
                  Sub() Find(Of TextBox)("frmSelectCavity", "TxtRotationAngle").Text = "30",
                  Sub() Find(Of Button)("frmSelectCavity", "cmdOK").PerformClick())

        ' The footprint, its parent and its member, now holds the angle typed (not the 90 offered).
        For Each cavity As String In {"F1-P", "F1-T"}
            Assert.Equal("30", Read(swApp, part, cavity).FPEnvelopeAngle)
        Next
    End Sub

    ' Each check of the angle stops OK with a message; 360 itself is allowed.
    <Fact>
    Public Sub RotationAngleMustBeANumberFromMinus360To360()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim angle As String = "90"
        Dim refused As New List(Of String)
        Dim steps As New List(Of Action)
        For Each typed As String In New String() {"", "ten", "361", "-361"}
            Dim t As String = typed
            steps.Add(Sub() Find(Of TextBox)("frmSelectCavity", "TxtRotationAngle").Text = t)
            steps.Add(Sub() Find(Of Button)("frmSelectCavity", "cmdOK").PerformClick())
            steps.Add(Sub() If AnswerMessageBox() IsNot Nothing Then refused.Add(t))
        Next
        steps.Add(Sub() Find(Of TextBox)("frmSelectCavity", "TxtRotationAngle").Text = "360")
        steps.Add(Sub() Find(Of Button)("frmSelectCavity", "cmdOK").PerformClick())

        WhileOpen(Sub() SelectObject(swApp, part, TeltaTo980.Utility.SelectionObject.Cavities, 4, Nothing, angle), steps.ToArray())

        Assert.Equal(New String() {"", "ten", "361", "-361"}, refused.ToArray())
        Assert.Equal("360", angle)
    End Sub

    ''' <summary>
    ''' The angle box is shown inside its frame, above the buttons, where the user can type in it;
    ''' Cancel then turns nothing: the footprint keeps its angle, 30 (not 30 + the 90 offered).
    ''' </summary>
    <Fact>
    Public Sub RotateFootprintShowsTheAngleBoxAndCancelTurnsNothing()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertFootprint(swApp, part)
        part.Pick("F1-P", False)
        Dim picked As New Collection
        picked.Add(part.SelectionManager.GetSelectedObject6(1, -1))
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        ec.RotateFootprint(picked, "30")
        Dim shown As Boolean
        WhileOpen(Sub() ec.RotateFootprint(picked),
                  Sub()
                      Dim frame As GroupBox = Find(Of GroupBox)("frmSelectCavity", "frameShowPorts")
                      Dim box As TextBox = Find(Of TextBox)("frmSelectCavity", "TxtRotationAngle")
                      shown = box.Visible AndAlso frame.ClientRectangle.Contains(box.Bounds) AndAlso frame.Bottom <= Find(Of Button)("frmSelectCavity", "cmdOK").Top
                      box.Text = "45"
                  End Sub,
                  Sub() Find(Of Button)("frmSelectCavity", "cmdCancel").PerformClick())
        Assert.True(shown)
        For Each cavity As String In {"F1-P", "F1-T"}
            Assert.Equal("30", Read(swApp, part, cavity).FPEnvelopeAngle)
        Next
    End Sub

    ' ---- select a face, a cavity, several cavities ----

    <Fact>
    Public Sub SelectFaceHandsBackThePickedFaceAndPoint()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim pt As MathPoint = Nothing
        Dim chosen As Collection = Nothing
        swApp.SetUserPreferenceToggle(204, False)

        WhileOpen(Sub() chosen = SelectObject(swApp, part, TeltaTo980.Utility.SelectionObject.Face, 0, pt),
                  Sub() Find(Of CheckBox)("frmSelectFace", "chkFace").CheckState = CheckState.Checked,
                  Sub() part.Pick("Face A"),
                  Sub() Find(Of Button)("frmSelectFace", "cmdOK").PerformClick())

        Assert.Equal("Face A", CType(chosen(1), Face2).Name)
        ' The point is where the face was picked: the stand-in picks a face at its centre.
        Dim box() As Double = CType(chosen(1), Face2).GetBox
        Dim xyz() As Double = pt.ArrayData
        For i As Integer = 0 To 2
            Assert.Equal((box(i) + box(i + 3)) / 2, xyz(i), 9)
        Next
        ' Picking turned on selection through transparency (204); closing gives the user's setting back.
        Assert.False(swApp.GetUserPreferenceToggle(204))
    End Sub

    ' A cavity's face picked after a planar face is not taken: OK hands back the planar face.
    <Fact>
    Public Sub SelectFaceKeepsThePlanarFaceWhenACavityFaceIsPicked()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertInclinedDrill(swApp, part, "B1")
        Dim pt As MathPoint = Nothing
        Dim chosen As Collection = Nothing

        WhileOpen(Sub() chosen = SelectObject(swApp, part, TeltaTo980.Utility.SelectionObject.Face, 0, pt),
                  Sub() Find(Of CheckBox)("frmSelectFace", "chkFace").CheckState = CheckState.Checked,
                  Sub() part.Pick("Face A"),
                  Sub() part.Pick("B1-DH face"),
                  Sub() Find(Of Button)("frmSelectFace", "cmdOK").PerformClick())

        Assert.Equal("Face A", CType(chosen(1), Face2).Name)
    End Sub

    <Fact>
    Public Sub SelectCavityEndsWithTheFirstCavityPicked()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertInclinedDrill(swApp, part, "B1")
        Dim chosen As Collection = Nothing

        WhileOpen(Sub() chosen = SelectObject(swApp, part, TeltaTo980.Utility.SelectionObject.Cavity, 0, Nothing),
                  Sub() part.Pick("Face B"),
                  Sub() part.Pick("B1-DH"))

        Assert.Equal(New String() {"B1-DH"}, Names(chosen))
        Assert.Null(Application.OpenForms("frmSelectCavity"))
    End Sub

    <Fact>
    Public Sub SelectCavitiesHandsBackTheListedCavities()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertInclinedDrill(swApp, part, "B1")
        InsertInclinedDrill(swApp, part, "B2")
        Dim chosen As Collection = Nothing
        ' The user has an edge filter set but not applied.
        swApp.SetSelectionFilter(swSelectType_e.swSelEDGES, True)

        WhileOpen(Sub() chosen = SelectObject(swApp, part, TeltaTo980.Utility.SelectionObject.Cavities, 3, Nothing),
                  Sub() part.Pick("B1-DH"),
                  Sub() part.Pick("B2-DH"),
                  Sub() Find(Of Button)("frmSelectMultipleCavities", "cmdOK").PerformClick())

        Assert.Equal(New String() {"B1-DH", "B2-DH"}, Names(chosen))
        ' Closing gives the user's filter back, still not applied.
        Assert.Contains(CInt(swSelectType_e.swSelEDGES), CType(swApp.GetSelectionFilters(), Integer()))
        Assert.False(swApp.GetApplySelectionFilter())
    End Sub

    ''' <summary>
    ''' Closed from the title bar while picking, the dialog cancels: nothing is handed back and
    ''' the user's pick-through-transparency setting is given back.
    ''' </summary>
    <Fact>
    Public Sub SelectCavitiesClosedFromTheTitleBarCancels()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertInclinedDrill(swApp, part, "B1")
        Dim chosen As Collection = Nothing
        swApp.SetUserPreferenceToggle(204, False)

        WhileOpen(Sub() chosen = SelectObject(swApp, part, TeltaTo980.Utility.SelectionObject.Cavities, 3, Nothing),
                  Sub() part.Pick("B1-DH"),
                  Sub() Application.OpenForms("frmSelectMultipleCavities").Close())

        Assert.Null(chosen)
        Assert.Null(Application.OpenForms("frmSelectMultipleCavities"))
        Assert.False(swApp.GetUserPreferenceToggle(204))
    End Sub

    ' A feature that is no cavity is not listed; picking a listed cavity again takes it off.
    <Fact>
    Public Sub SelectCavitiesSkipsOtherFeaturesAndDropsARepick()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertInclinedDrill(swApp, part, "B1")
        InsertInclinedDrill(swApp, part, "B2")
        Dim chosen As Collection = Nothing

        WhileOpen(Sub() chosen = SelectObject(swApp, part, TeltaTo980.Utility.SelectionObject.Cavities, 3, Nothing),
                  Sub() part.Pick("B1-DH"),
                  Sub() part.Pick("Boss-Extrude1"),
                  Sub() part.Pick("B2-DH"),
                  Sub() part.Pick("B1-DH"),
                  Sub() Find(Of Button)("frmSelectMultipleCavities", "cmdOK").PerformClick())

        Assert.Equal(New String() {"B2-DH"}, Names(chosen))
    End Sub

    ' ---- helpers ----

    Private Shared Function SelectObject(ByVal swApp As SldWorks, ByVal part As PartDoc, ByVal what As TeltaTo980.Utility.SelectionObject, ByVal command As Short, ByRef pt As MathPoint, Optional ByRef angle As String = "90") As Collection
        Return New TeltaTo980.Utility(swApp, part, swLengthUnit_e.swMM).SelectObject(what, pt, False, False, False, angle, command, Nothing, Nothing)
    End Function

    Private Shared Function Names(ByVal features As Collection) As String()
        Return features.Cast(Of Feature).Select(Function(f) f.Name).ToArray()
    End Function

    ''' <summary>A drill inclined by 10 degrees (a revolved cut) with the given ID on face A.</summary>
    Private Shared Sub InsertInclinedDrill(ByVal app As SldWorks, ByVal part As PartDoc, ByVal id As String)
        Dim s As New CCavityStructure
        s.CavityID = "GUID-" & id : s.CavityType = "DH" : s.PortApplicationName = "DH" : s.CavityName = "Drill10"
        s.SetCircleDia(0, "10") : s.SetCircleDepth(0, "30") : s.SetCircleAngle(0, "118")
        s.NumberofPorts = 1 : s.SetPortNetName(1, "P") : s.SetMachineOperation(1, "DRILL")
        s.AngleBeta = 10
        Insert(app, part, s, id, New CCavityStructs)
    End Sub

    ''' <summary>A footprint F1 on face A: its parent drill P and a drill T 20 mm off.</summary>
    Private Shared Sub InsertFootprint(ByVal app As SldWorks, ByVal part As PartDoc)
        Dim coll As New CCavityStructs
        For Each m As String() In {New String() {"FP-1", "P", "0"}, New String() {"FP-2", "T", "20"}}
            Dim s As New CCavityStructure
            s.CavityID = m(0) : s.PortApplicationName = m(1) : s.CavityXDim = m(2) : s.CavityYDim = "0"
            s.CavityType = "DH" : s.IsFootPrint = True : s.FootPrintID = "FP-1"
            s.SetCircleDia(0, "8") : s.SetCircleDepth(0, "20") : s.SetCircleAngle(0, "118")
            coll.Add(s)
        Next
        Insert(app, part, coll.Item(1), "F1", coll)
    End Sub

    Private Shared Sub Insert(ByVal app As SldWorks, ByVal part As PartDoc, ByVal s As CCavityStructure, ByVal id As String, ByVal coll As CCavityStructs)
        part.Pick("Face A", False)
        Dim sm As SelectionMgr = part.SelectionManager
        Dim face As Face2 = CType(sm.GetSelectedObject6(1, -1), Face2)
        Dim point As MathPoint = CType(CType(app.GetMathUtility, MathUtility).CreatePoint(sm.GetSelectionPoint2(1, -1)), MathPoint)
        Assert.True(New VelneNex.CavityByRevolution(app, part, swLengthUnit_e.swMM).ReCreateCavity(face, point, s, id, coll))
        part.ClearSelection2(True)
    End Sub

    ''' <summary>Turned by 30 and then by 45 (the angle handed in), the footprint's members hold 75.</summary>
    <Fact>
    Public Sub RotateFootprintTwiceAddsTheAngles()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Footprints", "D03", "F1", "Face B", "100", "60")
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        For Each angle As String In {"30", "45"}
            Dim picked As New Collection
            picked.Add(part.FeatureByName("F1-T"))
            ec.RotateFootprint(picked, angle)
        Next
        Assert.Equal("75", Read(swApp, part, "F1-T").FPEnvelopeAngle)
    End Sub

End Class
