Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes

''' <summary>
''' The maker's feature-building libraries the jobs rest on: the undercut (VESTCreateSlot980), the
''' O-ring groove (VESTORingGroove980) and the stamped text (VESTEmbossText980), made on the part by
''' the project's code and read back through the project's reader.
''' </summary>
Public Class FeatureLibraryTests

    ' CV08-2's mandatory undercut (diameter 17.5, 3 high, its middle 26 deep) is cut with it.
    <Fact>
    Public Sub InsertingCV082CutsItsUndercut()
        ' NewHost fills part through its argument. Every later step in this test works on that
        ' part.
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        ' InsertLibraryCavity drives the insert and location dialogs. It returns the read-back
        ' data of the cavity whose ComponentID is C1, or Nothing if no such cavity was made.
        Dim cd As CavityData = InsertJobsTests.InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "C1", "Face A", "40", "30")
        ' Nothing is done to make the undercut: it comes with inserting the library cavity.
        Dim ucs As Collection = cd.GetUndercutsAttachedWithThisCavity()
        Assert.Equal(1, ucs.Count)
        Dim uc As VESTReadCavityData980.mUndercutData = ucs(1)
        ' Sizes are compared as text, in the order diameter, depth, height and offset. The
        ' undercut's feature name is the cavity ID followed by _UC_ and 1.
        Assert.Equal({"C1_UC_1", "17.5", "26", "3", "0"}, {uc.swFeature.Name, uc.Diameter, uc.Depth, uc.Height, uc.Offset})
        Assert.True(uc.IsBuiltInCavity)
        Assert.Equal("RevCut", uc.swFeature.GetTypeName2())
        ' Reading the undercut's own feature as cavity data gives the same face letter as its
        ' cavity, which was placed on Face A.
        Dim ucData As New CavityData(swApp, uc.swFeature, part)
        Assert.Equal("A", ucData.FaceLocation)
        ' Only the cavity itself counts as a cavity.
        Assert.Equal(1, New LayoutVariables(swApp, part).GetCavitiesOnlyCollection(swApp, part).Count)
    End Sub

    ' The library's groove of SAE-6 (outer diameter 17.4, 2.4 wide, 1.6 deep), cut into an SAE-6 as
    ' the insertion does for drill holes.
    <Fact>
    Public Sub LibraryGrooveIsCutIntoTheCavity()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cd As CavityData = InsertJobsTests.InsertLibraryCavity(swApp, part, "Ports and Plugs", "SAE-6", "P1", "Face B", "40", "30")
        ' Built with Nothing for both arguments, because it is only used here for LibraryPath.
        Dim lv As New LayoutVariables(Nothing, Nothing)
        ' Both database readers are opened in MM units and stay open until both are closed after
        ' the groove is cut.
        Dim library As New VESTDatabaseutility980.CavityLibrary(lv.LibraryPath, "MM")
        Dim addOns As New VESTDatabaseutility980.CavityAddOns(lv.LibraryPath, "MM")
        Dim cbr As New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM)
        ' This reads the groove sizes for this cavity from the library and add-on data and cuts
        ' the groove onto cd's feature.
        cbr.CheckAndInsertORingForCavityStructure(cd, cd.swFeature, library, addOns)
        library.CloseConn() : addOns.CloseConn()
        Dim grooves As Collection = cd.GetAllORingGroovesAttachedToCavity()
        Assert.Equal(1, grooves.Count)
        Dim groove As CavityData = grooves(1)
        ' In the groove's read-back data, the width 2.4 sits in Circle0Angle and the depth 1.6 in
        ' Circle0Depth. CavityIDMachining reads back as "?".
        Assert.Equal({"P1 O-ring", "17.4", "2.4", "1.6", "?"}, {groove.swFeature.Name, groove.Circle0Dia, groove.Circle0Angle, groove.Circle0Depth, groove.CavityIDMachining})
        Assert.True(groove.IsBulitInOR)
        ' The groove takes the face letter of its cavity, which was inserted on Face B.
        Assert.Equal("B", groove.FaceLocation)
    End Sub

    ' A cavity handed over from the schematic with a text gets the text stamped beside it,
    ' linked to the cavity as the readers of stampings look for it.
    <Fact>
    Public Sub SchematicCavityGetsItsTextStamped()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim c As New VESTManifold980.Cavity
        ' CavityID SCH-P7 is the key the cavity is later looked up by. ComponentID P7 names the
        ' feature.
        c.CavityName = "SAE-6" : c.ComponentID = "P7" : c.CavityID = "SCH-P7" : c.CavityType = "PORT" : c.PortApplicationName = "PORT" : c.Port1NetName = "T" : c.NumberOfPorts = 1
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim success As Boolean
        ' The first action starts the insertion with the stamp text P7, height 3 and font Arial.
        ' The following actions answer it in turn: pick Face B, then type X 50 and Y 20 and press
        ' OK.
        WhileOpen(Sub() ec.InsertCavityfromSchematic({c}, success, True, New VESTManifold980.EmbossText With {.Text = "P7", .TextHeight = 3, .Font = "Arial"}),
                  Sub() part.Pick("Face B", False),
                  Sub()
                      Find(Of TextBox)("frmSpecifyLocation", "txtXVal").Text = "50"
                      Find(Of TextBox)("frmSpecifyLocation", "txtYVal").Text = "20"
                      Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick()
                  End Sub)
        ' The cavity is found by its schematic ID, not by its component ID.
        Dim cd As CavityData = New LayoutVariables(swApp, part).GetCavityDataWithGUID(swApp, part, "SCH-P7")
        Dim stamps As New Collection
        ' True means a stamping is linked to the cavity; the stamps collection is filled as a side
        ' effect and not checked.
        Assert.True(New LayoutVariables(swApp, part).IsStampingAttachedToCavityOrFP(cd, stamps))
        Dim texts As New Collection
        ' Call is needed so a method can run on a newly built object as a statement. The texts
        ' linked to cd are added to texts.
        Call New VelneNex.CavityByRevolution(swApp, part, swLengthUnit_e.swMM).ReadEmbossText(swApp, texts, cd, part)
        Assert.Equal(1, texts.Count)
        Assert.Equal({"P7", "SCH-P7", "Arial"}, {texts(1).StampName, texts(1).AttachedCavityID, texts(1).TextFont})
        ' Height 3 and depth of cut 0.00001 are compared as exact Double values.
        Assert.Equal({3.0, 0.00001}, {texts(1).TextHeight, texts(1).DepthOfCut})
    End Sub

    ' A copy of CV08-2 gets a copy of its undercut, read back from the original's data.
    <Fact>
    Public Sub CopyingACavityCopiesItsUndercut()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        InsertJobsTests.InsertLibraryCavity(swApp, part, "Cartridge Valves", "CV08-2", "C1", "Face A", "40", "30")
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        ' The copy starts from the pick on the source's "C1-CV face" and takes C2 as its new ID.
        ' It is placed on Face B with the location dialog's own X and Y, since none are typed.
        WhileOpen(Sub() ec.Copy(),
                  Sub() part.Pick("C1-CV face", False),
                  Sub() Find(Of TextBox)("frmCopyCavity", "txtComponentID").Text = "C2",
                  Sub() Find(Of Button)("frmCopyCavity", "cmdOK").PerformClick(),
                  Sub() part.Pick("Face B", False),
                  Sub() Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick())
        ' The copy's feature is named like the source's: the new ID followed by -CV.
        Dim copy As New CavityData(swApp, part.FeatureByName("C2-CV"), part)
        Dim ucs As Collection = copy.GetUndercutsAttachedWithThisCavity()
        Assert.Equal(1, ucs.Count)
        Dim uc As VESTReadCavityData980.mUndercutData = ucs(1)
        ' The copied undercut keeps the original's diameter, depth and height. Offset and name are
        ' not checked.
        Assert.Equal({"17.5", "26", "3"}, {uc.Diameter, uc.Depth, uc.Height})
        ' The copied undercut sits on Face B, the face picked for the copy, not on the original's
        ' Face A.
        Assert.Equal("B", New CavityData(swApp, uc.swFeature, part).FaceLocation)
    End Sub

    ' On a part in virtual mode, CV08-2 becomes a virtual cavity (nothing cut) with its
    ' undercut as a virtual undercut, both read back as virtual.
    <Fact>
    Public Sub VirtualPartGetsVirtualCavityAndUndercut()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        ' The part is marked virtual before anything is inserted, so the insertion below follows
        ' the virtual path.
        VelneNex.CommonFunctions.StoreVirtualPartAttribute(swApp, part)
        Dim c As New VESTManifold980.Cavity
        ' This differs from the port case by being type CV, with two ports and net P.
        c.CavityName = "CV08-2" : c.ComponentID = "C7" : c.CavityID = "SCH-C7" : c.CavityType = "CV" : c.PortApplicationName = "CV" : c.Port1NetName = "P" : c.NumberOfPorts = 2
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        Dim success As Boolean
        WhileOpen(Sub() ec.InsertCavityfromSchematic({c}, success, True),
                  Sub() part.Pick("Face B", False),
                  Sub()
                      Find(Of TextBox)("frmSpecifyLocation", "txtXVal").Text = "50"
                      Find(Of TextBox)("frmSpecifyLocation", "txtYVal").Text = "20"
                      Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick()
                  End Sub)
        Dim cd As CavityData = New LayoutVariables(swApp, part).GetCavityDataWithGUID(swApp, part, "SCH-C7")
        Assert.True(cd.IsVirtual)
        ' Here the cavity's feature is named just C7, without the -CV suffix a cut cavity gets.
        Assert.Equal({"C7", "B", "CV08-2"}, {cd.swFeature.Name, cd.FaceLocation, cd.CavityName})
        Dim ucs As Collection = cd.GetUndercutsAttachedWithThisCavity()
        Assert.Equal(1, ucs.Count)
        Dim uc As VESTReadCavityData980.mUndercutData = ucs(1)
        Assert.True(uc.IsVirtual)
        Assert.Equal({"C7_UC_1", "17.5", "26", "3"}, {uc.swFeature.Name, uc.Diameter, uc.Depth, uc.Height})
        ' A face count of zero confirms the virtual cavity cut no geometry into the part.
        Assert.Equal(0, cd.swFeature.GetFaceCount())
    End Sub

    ' A copy of an SAE-6 with its groove gets the groove too, with the same sizes.
    <Fact>
    Public Sub CopyingACavityCopiesItsGroove()
        Dim part As PartDoc = Nothing
        Dim swApp As SldWorks = NewHost(part)
        Dim cd As CavityData = InsertJobsTests.InsertLibraryCavity(swApp, part, "Ports and Plugs", "SAE-6", "P1", "Face B", "40", "30")
        Dim groove As New VESTORingGroove980.OringGroove(swApp, part, swLengthUnit_e.swMM)
        groove.CreateOringGroove(cd, 0.4, 17.4, 2.4, 1.6, "906", False, 25, "", Nothing, False, "?")
        Dim ec As New VelneNex.EditCavity(swApp, part, NoLicenceCheck)
        WhileOpen(Sub() ec.Copy(),
                  Sub() part.Pick("P1-PORT face", False),
                  Sub() Find(Of TextBox)("frmCopyCavity", "txtComponentID").Text = "P2",
                  Sub() Find(Of Button)("frmCopyCavity", "cmdOK").PerformClick(),
                  Sub() part.Pick("Face A", False),
                  Sub() Find(Of Button)("frmSpecifyLocation", "cmdOK").PerformClick())
        ' Grooves are looked up from the copy's feature P2-PORT: the new ID followed by the
        ' application suffix.
        Dim grooves As Collection = New CavityData(swApp, part.FeatureByName("P2-PORT"), part).GetAllORingGroovesAttachedToCavity()
        Assert.Equal(1, grooves.Count)
        Dim copy As CavityData = grooves(1)
        ' Besides the sizes, Free3 and Free6 carry over from the original groove. The face is A
        ' because the copy was placed on Face A.
        Assert.Equal({"P2 O-ring", "17.4", "2.4", "1.6", "0.4", "906", "A"}, {copy.swFeature.Name, copy.Circle0Dia, copy.Circle0Angle, copy.Circle0Depth, copy.Free3, copy.Free6, copy.FaceLocation})
    End Sub
End Class
