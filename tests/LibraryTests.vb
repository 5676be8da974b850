' Tests of the maker's libraries in Vest980: the cavity and tool libraries read from the sample library
' files (made at first use in a new folder), the licence check, and a coordinate system from a face.
Imports VESTDatabaseutility980

Public Class LibraryTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder under the temp path, named with a new GUID in "N" form (32 hex
    ''' digits, no hyphens), so library files made by one test never meet another test's files.
    ''' </summary>
    Private ReadOnly sFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "h3lib-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' The folder must exist before any library is built on it; a missing folder throws
        ' DirectoryNotFoundException, as ALibraryFolderThatIsNotThereIsAnError shows.
        IO.Directory.CreateDirectory(sFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The delete is recursive, so it also removes the library and tool files that a test's
        ' first use of a library writes into the folder.
        IO.Directory.Delete(sFolder, True)
    End Sub

    <Fact>
    Public Sub CavityLibraryListsLibrariesAndCavitiesAndReadsAFootprint()
        Dim oLibrary As New CavityLibrary(sFolder, "MM")
        Dim sLibraries() As String = Nothing
        ' PopulateLibraryName fills the array passed ByRef rather than returning it; the expected
        ' names come back in alphabetical order.
        oLibrary.PopulateLibraryName(sLibraries)
        Assert.Equal({"Bolt Holes", "Cartridge Valves", "Footprints", "Ports and Plugs"}, sLibraries)
        Dim sCavities() As String = Nothing
        oLibrary.PopulateCavityList("Ports and Plugs", sCavities)
        Assert.Equal({"ORIFICE-M6", "PLUG-M10x1", "SAE-6"}, sCavities)

        Dim oChildren() As VESTManifold980.Cavity = Nothing
        ' A footprint comes back as the cavity itself, and its member cavities come back through
        ' the ByRef array; oChildren(1) is the second member, because the array is zero-based.
        Dim oFootprint As VESTManifold980.Cavity = oLibrary.GetSelectedCavity("Footprints", "D03", oChildren)
        ' The connection is closed before the asserts, since every value they check has already
        ' been copied into oFootprint and oChildren.
        oLibrary.CloseConn()
        Assert.True(oFootprint.IsFootPrint)
        Assert.Equal(8, oChildren.Length)
        Assert.Equal("T", oChildren(1).PortApplicationName)
        Assert.Equal("12.7", oChildren(1).CavityXDim)
        Assert.Equal("7.5", oChildren(1).GetCircleDia(0))
        ' Reading the cavity library also leaves the tools file in the folder, and its name
        ' carries the "MM" unit given to the constructor.
        Assert.True(IO.File.Exists(IO.Path.Combine(sFolder, "MMVESTMDToolsLibrary.mdb")))
    End Sub

    <Fact>
    Public Sub ACavityIsReadWithItsStepsPortsAndMachining()
        Dim oLibrary As New CavityLibrary(sFolder, "MM")
        Dim oChildren() As VESTManifold980.Cavity = Nothing
        Dim oCavity As VESTManifold980.Cavity = oLibrary.GetSelectedCavity("Cartridge Valves", "CV08-2", oChildren)
        ' A name that is not in the library gives Nothing, and this call also reuses oChildren;
        ' the Null check on oChildren below therefore sees the state this last call leaves.
        Assert.Null(oLibrary.GetSelectedCavity("Cartridge Valves", "No such cavity", oChildren))
        oLibrary.CloseConn()
        Assert.Null(oChildren)
        Assert.Equal("CV", oCavity.CavityType)
        Assert.Equal("Cartridge Valves", oCavity.LibraryName)
        Assert.Equal("19.05", oCavity.GetCircleDia(1))
        Assert.Equal("41.3", oCavity.GetCircleDepth(12))
        Assert.Equal("15.88", oCavity.GetPortDia(2))
        Assert.Equal("Drill 12.7", oCavity.GetMachineTool(1))
    End Sub

    <Fact>
    Public Sub OnlyLibrariesAndCavitiesOfTheTypeAskedForAreListed()
        Dim oLibrary As New CavityLibrary(sFolder, "MM")
        ' Each of these calls passes "BH" as the last argument, and only libraries and cavities of
        ' that type come back.
        Dim sBoltHoleLibraries() As String = oLibrary.GetLibraries(False, 0, False, "BH")
        Dim sBoltHoles() As String = oLibrary.GetCavitiesInALibrary("Bolt Holes", False, 0, False, "BH")
        Dim sNone() As String = oLibrary.GetCavitiesInALibrary("Cartridge Valves", False, 0, False, "BH")
        oLibrary.CloseConn()
        ' The footprint's own bolt holes belong to the footprint, not to its library's list.
        Assert.Equal({"Bolt Holes"}, sBoltHoleLibraries)
        Assert.Equal({"M10x25", "M8x20"}, sBoltHoles)
        ' When nothing matches, the result is Nothing, not an empty array.
        Assert.Null(sNone)
    End Sub

    <Fact>
    Public Sub ACavityInAFootprintIsFoundByItsPortApplication()
        Dim oLibrary As New CavityLibrary(sFolder, "MM")
        ' The answer is three numbers joined by semicolons. For a cavity inside a footprint, the
        ' third number is its place in the footprint ("3;7;5"). A cavity that stands alone gets -1
        ' there ("1;1;-1"), and an unknown cavity gives an empty string.
        Dim sTankHole As String = oLibrary.GetLibraryCodeCavityIndexAndFootPrintIndex("Footprints", "DH 7.5", "T")
        Dim sOwnCavity As String = oLibrary.GetLibraryCodeCavityIndexAndFootPrintIndex("Cartridge Valves", "CV08-2", "CV")
        Dim sMissing As String = oLibrary.GetLibraryCodeCavityIndexAndFootPrintIndex("Cartridge Valves", "No such cavity", "CV")
        oLibrary.CloseConn()
        Assert.Equal("3;7;5", sTankHole)
        Assert.Equal("1;1;-1", sOwnCavity)
        Assert.Equal("", sMissing)
    End Sub

    <Fact>
    Public Sub AddOnsGiveTheUndercutsAndTheORingGrooveOfALibraryCavity()
        Dim oAddOns As New CavityAddOns(sFolder, "MM")
        Dim sIndices() As String = Nothing
        ' The matching undercut indices come back as strings through the ByRef array, so the first
        ' one is converted with CInt before GetUnderCutInfo can use it.
        oAddOns.GetCavityUnderCutIndices(sIndices, "1", 1, True)
        Dim oUnderCut As UnderCutProperty = oAddOns.GetUnderCutInfo(CInt(sIndices(0)))
        ' The same arguments ("2", 2, -1) are passed to both the existence check and
        ' GetOringIndexForCavity, so the groove that is found is the one that is read.
        Dim bGroove As Boolean = oAddOns.IsOringGrooveExistForCavity("2", 2, -1)
        Dim oGroove As OringGrooveProperty = oAddOns.GetOringGrooveInfo(oAddOns.GetOringIndexForCavity("2", 2, -1))
        Dim oMachining As System.Data.DataTable = Nothing
        oAddOns.GetOringMachiningInfo(oMachining, 1)
        Dim bNoGroove As Boolean = oAddOns.IsOringGrooveExistForCavity("1", 1, -1)
        oAddOns.CloseConn()
        Assert.Equal({"1"}, sIndices)
        Assert.Equal(17.5, oUnderCut.UnderCutDiameter)
        Assert.True(bGroove)
        Assert.Equal("17.4", oGroove.GrooveOuterDia)
        Assert.Equal("Groove tool 2.4", oMachining.Rows(0)("MachiningToolName"))
        Assert.False(bNoGroove)
    End Sub

    <Fact>
    Public Sub ToolLibraryListsToolsOfATypeAndUnitWithinTheDiameters()
        Dim oTools As New ToolLibrary(sFolder, "MM")
        Dim sDrills() As String = Nothing, sPlugs() As String = Nothing, sNone() As String = Nothing
        ' The diameter bounds are inclusive, because 6 and 8.5 both appear. Each entry is a
        ' semicolon pair that starts with the diameter, and the entries come back in rising
        ' diameter order.
        oTools.GetToolsList(ToolLibrary.VestToolType.vtyp_Drill, 6, 8.5, sDrills)
        ' 0 to 99999 acts as "any diameter", so this call lists every orifice plug.
        oTools.GetToolsList(ToolLibrary.VestToolType.vtyp_Orifice_Plug, 0, 99999, sPlugs)
        oTools.GetToolsList(ToolLibrary.VestToolType.vtyp_Flat_Bottom_Drill, 20, 30, sNone)
        oTools.CloseConn()
        Assert.Equal({"6;60", "6.8;70", "8;90", "8.5;90"}, sDrills)
        Assert.Equal({"6;8", "8;10", "10;12"}, sPlugs)
        ' A type with no tool in the range leaves the array as Nothing.
        Assert.Null(sNone)
        ' Unlike the cavity tools file, this file name has no unit prefix.
        Assert.True(IO.File.Exists(IO.Path.Combine(sFolder, "ToolingAndManufacturing.mdb")))
    End Sub

    ''' <summary>
    ''' Connect takes a drill of the tool library, the add-in's setting being on: SAE-6 on face B to the
    ''' side port of CV08-2 on face A may be drilled up to 14.2999 (below its 14.3 thread); the library's
    ''' largest drill under that is 12.7. The drill reaches CV08-2's axis, 50 mm in.
    ''' </summary>
    <Fact>
    Public Sub ConnectTakesADrillOfTheToolLibrary()
        Dim part As SolidWorks.Interop.sldworks.PartDoc = Nothing
        ' NewHost returns the application and fills part through the ByRef argument.
        Dim swApp As SolidWorks.Interop.sldworks.SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "C1", "Face A", "100", "50")
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Ports and Plugs", "SAE-6", "P1", "Face B", "100", "108")
        ' WhileOpen runs the first action, which opens the dialog, and then the following steps in
        ' order. The port face is picked before the cavity face, so P1 is the cavity that gets
        ' drilled.
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).ConnectToCavity(),
                  Sub() part.Pick("P1-PORT face"),
                  Sub() part.Pick("C1-CV face"),
                  Sub() Find(Of Button)("frmConnectCavities", "cmdOK").PerformClick())
        Dim cd As VESTReadCavityData980.Extensions.classes.CavityData = Read(swApp, part, "P1-PORT")
        Assert.Equal("12.7", cd.GetDrillDia)
        ' The depth is compared to 4 decimal places after Val, because the stored depth is text.
        Assert.Equal(50.0, Val(cd.GetDrillDepth), 4)
    End Sub

    ''' <summary>A slot on CV08-2 may be moved within its largest drill (its MaxCircle12Dia of 14): no refusal.</summary>
    <Fact>
    Public Sub ASlotOnACartridgeCavityMovesWithinItsLargestDrill()
        Dim part As SolidWorks.Interop.sldworks.PartDoc = Nothing
        Dim swApp As SolidWorks.Interop.sldworks.SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "C1", "Face A", "100", "50")
        Dim slot As SolidWorks.Interop.sldworks.Feature = Nothing
        ' The slot is drawn on C1-CV's feature and comes back through the ByRef slot argument,
        ' which MoveCavity then receives inside a Collection.
        Call New VESTCreateSlot980.Slots(swApp, part, NoLicenceCheck).DrawSlotFeature(part.FeatureByName("C1-CV"), "S1", 0.004, 0.005, 0.002, 0, "P", "GUID-S1", "", slot, Nothing, Nothing)
        ' said starts out non-Nothing, so the Null assert can only pass if the step actually ran
        ' and AnswerMessageBox found no message box.
        Dim said As String = "not asked"
        WhileOpen(Sub() Call New VelneNex.EditCavity(swApp, part, NoLicenceCheck).MoveCavity(New Collection From {slot}),
                  Sub() Find(Of TextBox)("frmMove", "txtIncDistX").Text = "2",
                  Sub() Find(Of Button)("frmMove", "cmdOk").PerformClick(),
                  Sub() said = AnswerMessageBox())
        Assert.Null(said)
    End Sub

    <Fact>
    Public Sub ALibraryFolderThatIsNotThereIsAnError()
        ' The constructor call is wrapped in a Sub lambda because Assert.Throws needs an action,
        ' and the exception comes from the constructor itself.
        Assert.Throws(Of IO.DirectoryNotFoundException)(Sub()
                                                             Dim oLibrary As New CavityLibrary(IO.Path.Combine(sFolder, "missing"), "MM")
                                                         End Sub)
    End Sub

    <Fact>
    Public Sub TheLicenceCheckAlwaysRefuses()
        Dim oCheck As New VESTLockCheck980.CLockCheck
        ' Access is refused both with no application and with a fresh SldWorks, and in both cases
        ' with an empty code.
        Assert.False(oCheck.CheckAccess(VESTLockCheck980.CLockCheck.AccessType.CanModifyCavities, "", Nothing))
        Assert.False(oCheck.CheckAccess(VESTLockCheck980.CLockCheck.AccessType.CanModifyAllowedModels, "", New SolidWorks.Interop.sldworks.SldWorks))
    End Sub
    <Fact>
    Public Sub ACoordinateSystemFromTheTopFaceMeasuresFromItsCorner()
        Dim swApp As New SolidWorks.Interop.sldworks.SldWorks
        Dim swPart As SolidWorks.Interop.sldworks.ModelDoc2 = swApp.NewPart()
        Dim oTop As SolidWorks.Interop.sldworks.Face2 = Nothing
        ' GetBodies2(0, False) asks for the solid bodies. The loop keeps the last face whose
        ' normal has a Y component above 0.999, which is the face pointing up +Y.
        For Each oBody As SolidWorks.Interop.sldworks.Body2 In swPart.GetBodies2(0, False)
            Dim oFace As SolidWorks.Interop.sldworks.Face2 = oBody.GetFirstFace()
            While oFace IsNot Nothing
                If oFace.Normal(1) > 0.999 Then oTop = oFace
                oFace = oFace.GetNextFace()
            End While
        Next
        ' GetBox gives the face's minimum corner in (0)-(2) and its maximum corner in (3)-(5). The
        ' top face's corner is therefore min X, max Y, max Z, and the local point (0.01, 0.02, 0)
        ' maps to (dBox(0)+0.01, dBox(4), dBox(5)-0.02).
        Dim dBox() As Double = oTop.GetBox()

        Dim oCoordinateSystem As New VESTCavityGraphics980.CoordinateSystem(swApp, swPart)
        oCoordinateSystem.GetCoordinateSystemFromFace(oTop, Nothing, True)

        ' Face side A (the top): Z out of the block, X along the model X, Y towards the front edge;
        ' a point 0.01 along X and 0.02 along Y from the corner.
        Assert.Equal({0.0, 1.0, 0.0}, CType(oCoordinateSystem.ZAxis.ArrayData, Double()))
        Dim oLocal As SolidWorks.Interop.sldworks.MathPoint = swApp.GetMathUtility().CreatePoint(New Double() {0.01, 0.02, 0})
        Dim dModel() As Double = oLocal.MultiplyTransform(oCoordinateSystem.GetTransformation).ArrayData
        Assert.Equal(dBox(0) + 0.01, dModel(0), 9)
        Assert.Equal(dBox(4), dModel(1), 9)
        Assert.Equal(dBox(5) - 0.02, dModel(2), 9)
        ' Applying the transform and then its inverse must return the local coordinates, so the
        ' local Y of 0.02 comes back.
        Dim dBack() As Double = oLocal.MultiplyTransform(oCoordinateSystem.GetTransformation).MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse).ArrayData
        Assert.Equal(0.02, dBack(1), 9)
    End Sub
    <Fact>
    Public Sub ANetsTypeAndColourAreKeptInThePart()
        Dim swApp As New SolidWorks.Interop.sldworks.SldWorks
        Dim swPart As SolidWorks.Interop.sldworks.ModelDoc2 = swApp.NewPart()
        Dim oNetColor As New VESTNetColor980.CNetColor
        Dim sType As String = Nothing, nColor As Integer
        oNetColor.GetNetType(swApp, "P", sType, swPart)
        ' Before any SetNetType call, a net's type reads back as an empty string, not Nothing.
        Assert.Equal(String.Empty, sType)

        oNetColor.SetNetType(swApp, "P", "Pressure", swPart)
        ' The values are read through a second CNetColor instance, so they must come from the
        ' part, not from the object that set them.
        Dim oOther As New VESTNetColor980.CNetColor
        oOther.GetNetType(swApp, "P", sType, swPart)
        oOther.GetNetColor("P", nColor, swApp, swPart)
        Assert.Equal("Pressure", sType)
        ' RGB packs red + green*256 + blue*65536, so this is 220; it is the colour the "Pressure"
        ' type gives.
        Assert.Equal(RGB(220, 0, 0), nColor)
        Assert.Equal({"P"}, oOther.GetNetColorCollFromPartModelV2(swPart, swApp).Keys.ToArray())
    End Sub
    <Fact>
    Public Sub EveryTextTheCodeAsksForIsInTheResourceFile()
        Dim oTexts As New Dictionary(Of String, String)
        Dim oDoc As New System.Xml.XmlDocument
        ' The key/text pairs come from the XML embedded in the localisation assembly. A key that
        ' appears twice keeps its last text.
        oDoc.Load(GetType(VestLocalization.ResManager).Assembly.GetManifestResourceStream("VestLocalization.Strings.xml"))
        For Each oNode As System.Xml.XmlElement In oDoc.DocumentElement.SelectNodes("s")
            oTexts(oNode.GetAttribute("key")) = oNode.InnerText
        Next
        ' The source folders are looked up one level above the folder holding the test assembly.
        Dim sRoot As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(LibraryTests).Assembly.Location), ".."))
        Dim sMissing As New List(Of String)
        For Each sPart As String In {"VelneNex", "TeltaTo980"}
            For Each sFile As String In IO.Directory.GetFiles(IO.Path.Combine(sRoot, sPart), "*.vb")
                ' Only GetString calls with a literal key in quotes are matched; a key built from
                ' a variable or by concatenation is not checked. GetFiles searches only the top
                ' level of each folder.
                For Each oMatch As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(IO.File.ReadAllText(sFile), "GetString\(\s*""([^""]+)""\s*\)")
                    Dim sKey As String = oMatch.Groups(1).Value
                    ' A key counts as missing when the resource file lacks it or gives it empty
                    ' text.
                    If Not oTexts.ContainsKey(sKey) OrElse oTexts(sKey) = "" Then sMissing.Add(sKey)
                Next
            Next
        Next
        ' Asserting on the list, rather than stopping at the first miss, makes a failure name
        ' every missing key at once.
        Assert.Empty(sMissing)
    End Sub
End Class
