' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980

Namespace VESTReadCavityData980.Extensions.classes

    ''' <summary>
    ''' The cavities of a part as a whole (finding, deleting, suppressing, highlighting cavities and
    ''' footprints) and the settings the cavity commands work with: length unit, precision,
    ''' cavity library, virtual mode and the energy-efficiency options.
    ''' </summary>
    Public Class LayoutVariables

        ''' <summary>The folder holding the cavity library databases (MMVESTMDToolsLibrary / InchVESTMDToolsLibrary).</summary>
        Public Shared Property LibraryPath As String = DefaultLibraryPath()

        Private Shared strActiveLibraryName As String = ""

        Private swApp As SldWorks
        Private oModel As ModelDoc2

        ''' <summary>
        ''' The add-in's setting "use standard diameters", for the whole application: drills are sized
        ''' to a tool of the tool library (PickTool). On unless the add-in turns it off.
        ''' </summary>
        Public Shared Property UseStandardDiameterSetting As Boolean = True
        ''' <summary>Whether drills are sized to a tool of the tool library: the add-in's setting.</summary>
        Public ReadOnly Property UseStandardDiameter As Boolean
            Get
                Return UseStandardDiameterSetting
            End Get
        End Property
        Public Property IsFullBoreDepth As Boolean
        Public Property BrowserGroupByFace As Boolean
        Public Property CircleForSuppressedFootprintCavities As Boolean
        Public ReadOnly Property IsSeparateIDForOring As Boolean = False
        ''' <summary>"1" when the cavities are to be coloured by net after a change.</summary>
        Public ReadOnly Property UpdateNetFlag As String = "1"
        ''' <summary>The component ID new construction (cross-drill) plugs are named after, and the last index used.</summary>
        Public ReadOnly Property XDrillDefaultID As String = "XP"
        Public ReadOnly Property LastXDrillIndex As Integer = 0
        ''' <summary>The least wall left between two cavities before a break is reported (mm, inch).</summary>
        Public ReadOnly Property MinBreakToleranceMM As Double = 0.5
        Public ReadOnly Property MinBreakToleranceInch As Double = 0.02

        Public Sub New()
        End Sub

        Public Sub New(ByVal swApp As SldWorks, Optional ByVal Model As Object = Nothing)
            Me.swApp = swApp
            oModel = TryCast(Model, ModelDoc2)
        End Sub

        Public WriteOnly Property Application As SldWorks
            Set(ByVal value As SldWorks)
                swApp = value
            End Set
        End Property

        Private Shared Function DefaultLibraryPath() As String
            Dim env As String = Environment.GetEnvironmentVariable("VESTMDTOOLS_LIBRARY")
            If env IsNot Nothing AndAlso env.Trim <> "" Then Return env
            Return IO.Path.Combine(IO.Path.GetDirectoryName(GetType(LayoutVariables).Assembly.Location), "Library")
        End Function

        ' ------------------------------------------------------------ settings

        ''' <summary>The length unit the cavity commands use for the part: mm (the cavity data's unit).</summary>
        Public Shared Function getMDToolsUnitOfMeasurement(ByVal swApp As SldWorks, ByVal Model As Object, Optional ByVal ReadFromPart As Boolean = True) As swLengthUnit_e
            Return swLengthUnit_e.swMM
        End Function

        ''' <summary>The unit of the cavity library to use: "MM" or "Inch", after the part's unit.</summary>
        Public Function GetDatabaseUnit(ByVal swApp As SldWorks, ByVal Model As Object, Optional ByVal ReadFromPart As Boolean = True) As String
            If getMDToolsUnitOfMeasurement(swApp, Model, ReadFromPart) = swLengthUnit_e.swINCHES Then Return "Inch"
            Return "MM"
        End Function

        ''' <summary>Decimals shown for locations and depths (3 in mm, 4 in inch) and for angles (2).</summary>
        Public Function GetCurrentPrecision(ByVal swApp As SldWorks, ByVal Model As Object, ByVal Kind As PrecisionType) As Integer
            If Kind = PrecisionType.Angle Then Return 2
            If getMDToolsUnitOfMeasurement(swApp, Model) = swLengthUnit_e.swINCHES Then Return 4
            Return 3
        End Function

        ''' <summary>A drill depth rounded to the depth precision (3 decimals when none is given).</summary>
        Public Function GetDrillDepthAccToPrecision(ByVal Depth As Double, ByVal Diameter As Double, Optional ByVal Angle As Double = 0, Optional ByVal Precision As Integer = 3) As Double
            Return Math.Round(Depth, Precision)
        End Function

        ''' <summary>The index of the drill step of a structure (see CCavityStructure.GetDrillIndex).</summary>
        Public Function GetDrillIndexFromStructure(ByVal oStructure As CCavityStructure) As Short
            Return oStructure.GetDrillIndex
        End Function

        ''' <summary>The least wall thickness between cavities: 0.125 inch or 3 mm.</summary>
        Public Function GetDefaultWallThickness(ByVal Unit As String) As Double
            If UCase(Trim(Unit)) = "INCH" Then Return 0.125
            Return 3
        End Function

        ''' <summary>Whether the part is designed in virtual mode: its cavities are virtual features, not cuts.</summary>
        Public Shared Function IsVirtualMode(ByVal swApp As SldWorks, ByVal Model As Object, Optional ByVal ShowMessage As Boolean = False) As Boolean
            Dim m As ModelDoc2 = TryCast(Model, ModelDoc2)
            If m Is Nothing AndAlso swApp IsNot Nothing Then m = TryCast(swApp.ActiveDoc, ModelDoc2)
            If m Is Nothing Then Return False
            Return m.FeatureByName("VESTVIRTUALPART") IsNot Nothing
        End Function

        Public Function GetUseStandardDiaInPart(ByVal swApp As SldWorks, ByVal Model As Object) As Boolean
            Return UseStandardDiameter
        End Function

        Public Function GetActiveLibraryName(ByVal swApp As SldWorks, Optional ByVal Model As Object = Nothing) As String
            Return strActiveLibraryName
        End Function

        Public Sub SetActiveLibraryName(ByVal LibraryName As String, ByVal swApp As SldWorks, Optional ByVal Model As Object = Nothing)
            strActiveLibraryName = If(LibraryName, "")
        End Sub

        ''' <summary>Whether the host revision ("30.1.0" ...) is at least the major version given.</summary>
        Public Function CompareSolidWorksVersion(ByVal RevisionNumber As String, ByVal VersionNo As Object) As Boolean
            Dim major As Double = Val(Split(If(RevisionNumber, ""), ".")(0))
            Return major >= Val(CStr(VersionNo))
        End Function

        ''' <summary>
        ''' The energy-efficiency options of the part; the application's options when the part has
        ''' none of its own (ImperialUnit follows the part's unit).
        ''' </summary>
        Public Function GetEnergyEfficiencyOptionsFromPart(ByVal swApp As SldWorks, ByVal Model As Object) As EEOptions
            Dim o As EEOptions = GetEnergyEfficiencyOptionsOnlyFromPart(swApp, Model)
            If o.XDrillCavity Is Nothing AndAlso o.XDrillCavityMM Is Nothing AndAlso EEOptions.ApplicationOptions IsNot Nothing Then
                o = EEOptions.ApplicationOptions
            End If
            o.ImperialUnit = (getMDToolsUnitOfMeasurement(swApp, Model) = swLengthUnit_e.swINCHES)
            Return o
        End Function

        ''' <summary>The options stored in the part alone; nothing is stored there by these commands, so they are empty.</summary>
        Public Function GetEnergyEfficiencyOptionsOnlyFromPart(ByVal swApp As SldWorks, ByVal Model As Object) As EEOptions
            Dim o As New EEOptions
            o.ImperialUnit = (getMDToolsUnitOfMeasurement(swApp, Model) = swLengthUnit_e.swINCHES)
            Return o
        End Function

        ' ------------------------------------------------------------ finding cavities

        Private Function ModelOf(ByVal swApp As SldWorks, ByVal Model As Object) As ModelDoc2
            Dim m As ModelDoc2 = TryCast(Model, ModelDoc2)
            If m Is Nothing Then m = oModel
            If m Is Nothing AndAlso swApp IsNot Nothing Then m = TryCast(swApp.ActiveDoc, ModelDoc2)
            If m Is Nothing AndAlso Me.swApp IsNot Nothing Then m = TryCast(Me.swApp.ActiveDoc, ModelDoc2)
            Return m
        End Function

        ''' <summary>Every feature of the part that reads as a cavity (cut, Hole Wizard or virtual), in tree order.</summary>
        Public Function GetAllCavityDataCollection(ByVal swApp As SldWorks, ByVal Model As Object, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM) As Collection
            Dim c As New Collection
            Dim m As ModelDoc2 = ModelOf(swApp, Model)
            If m Is Nothing Then Return c
            Dim app As SldWorks = If(swApp, Me.swApp)
            Dim f As Feature = m.FirstFeature
            Do While f IsNot Nothing
                Dim cd As New CavityData(app, f, m, LengthUnit)
                If cd.CavityID <> "" Then c.Add(cd)
                f = f.GetNextFeature
            Loop
            Return c
        End Function

        Private Shared Function IsAddOn(ByVal cd As CavityData) As Boolean
            Dim t As String = UCase(Trim(cd.CavityType))
            Return t = "UNDERCUT" OrElse t = "SLOT" OrElse t = "ORING"
        End Function

        ''' <summary>
        ''' The cavities alone: no undercuts, slots or O-ring grooves; as cavity data, or with AsFeatures
        ''' their features (frmDisplayFPEnvelope reads the items as Feature when it passes True).
        ''' </summary>
        Public Function GetCavitiesOnlyCollection(ByVal swApp As SldWorks, ByVal Model As Object, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM, Optional ByVal AsFeatures As Boolean = False) As Collection
            Dim c As New Collection
            For Each cd As CavityData In GetAllCavityDataCollection(swApp, Model, LengthUnit)
                If Not IsAddOn(cd) Then c.Add(If(AsFeatures, CObj(cd.swFeature), cd))
            Next
            Return c
        End Function

        ''' <summary>The features of the cavities alone (as GetCavitiesOnlyCollection), for listing them by face.</summary>
        Public Function GetAllCavityCollection(ByVal swApp As SldWorks, ByVal Model As Object, Optional ByVal ActiveOnly As Boolean = False, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM) As Collection
            Dim c As New Collection
            For Each cd As CavityData In GetCavitiesOnlyCollection(swApp, Model, LengthUnit)
                If Not ActiveOnly OrElse cd.IsActiveCavity Then c.Add(cd.swFeature)
            Next
            Return c
        End Function

        ''' <summary>The orifice plugs of the part (cavities whose type is OP or ORIFICE).</summary>
        Public Function GetAllOrificeCavityCollection(ByVal swApp As SldWorks, ByVal Model As Object, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM) As Collection
            Dim c As New Collection
            For Each cd As CavityData In GetAllCavityDataCollection(swApp, Model, LengthUnit)
                Dim t As String = UCase(Trim(cd.CavityType))
                If t = "OP" OrElse t = "ORIFICE" OrElse t.StartsWith("ORIFICE") Then c.Add(cd)
            Next
            Return c
        End Function

        ''' <summary>
        ''' Splits the cavities into screw-in cartridge carriers (type SB), footprint members and
        ''' the manifold's own ports (type PORT).
        ''' </summary>
        Public Sub GetMiscCavityDataCollections(ByVal swApp As SldWorks, ByVal Model As Object, ByRef SBCarrierCol As Collection, ByRef FootPrintCavityCol As Collection, ByRef ManifoldCol As Collection, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM)
            If SBCarrierCol Is Nothing Then SBCarrierCol = New Collection
            If FootPrintCavityCol Is Nothing Then FootPrintCavityCol = New Collection
            If ManifoldCol Is Nothing Then ManifoldCol = New Collection
            For Each cd As CavityData In GetCavitiesOnlyCollection(swApp, Model, LengthUnit)
                Dim t As String = UCase(Trim(cd.CavityType))
                If t = "SB" Then SBCarrierCol.Add(cd)
                If cd.IsFootPrint Then FootPrintCavityCol.Add(cd)
                If t = "PORT" Then ManifoldCol.Add(cd)
            Next
        End Sub

        ''' <summary>The cavity whose CavityID is GUID, or Nothing.</summary>
        Public Function GetCavityDataWithGUID(ByVal swApp As SldWorks, ByVal Model As Object, ByVal GUID As String) As CavityData
            For Each cd As CavityData In GetAllCavityDataCollection(swApp, Model)
                If String.Equals(Trim(cd.CavityID), Trim(GUID), StringComparison.OrdinalIgnoreCase) Then Return cd
            Next
            Return Nothing
        End Function

        ''' <summary>The feature of the cavity whose CavityID is GUID, in the active part, or Nothing.</summary>
        Public Function GetCavityWithGUID(ByVal swApp As SldWorks, ByVal GUID As String) As Feature
            Dim cd As CavityData = GetCavityDataWithGUID(swApp, Nothing, GUID)
            If cd Is Nothing Then Return Nothing
            Return cd.swFeature
        End Function

        ''' <summary>The cavities of the footprint FootPrintID (the parent included).</summary>
        Public Function GetFPDataCollWithGUID(ByVal swApp As SldWorks, ByVal Model As Object, ByVal FootPrintID As String) As Collection
            Dim c As New Collection
            For Each cd As CavityData In GetAllCavityDataCollection(swApp, Model)
                If cd.IsFootPrint AndAlso String.Equals(Trim(cd.FootPrintID), Trim(FootPrintID), StringComparison.OrdinalIgnoreCase) Then c.Add(cd)
            Next
            Return c
        End Function

        ''' <summary>
        ''' For a drill (DH) placed at the structure's centre: the cavity on the same face whose
        ''' centre it sits on (within 0.01 mm), which then holds it as an offset hole; Nothing when none.
        ''' </summary>
        Public Sub GetUnConstraintOffsetHoleParentCavity(ByVal oStructure As CCavityStructure, ByVal Cavities As Collection, ByRef Parent As Object)
            Parent = Nothing
            Dim c As MathPoint = Nothing
            If oStructure Is Nothing OrElse Cavities Is Nothing OrElse Not oStructure.CavityCenterModelCord(c) Then Exit Sub
            Dim p() As Double = CType(c.ArrayData, Double())
            For Each cd As CavityData In Cavities
                Dim q As MathPoint = Nothing
                If cd.FaceLocation = oStructure.FaceLocation AndAlso cd.getCavityCenterPointOnFace(Nothing) IsNot Nothing Then
                    q = cd.getCavityCenterPointOnFace(Nothing)
                    Dim a() As Double = CType(q.ArrayData, Double())
                    If Math.Abs(a(0) - p(0)) < 0.00001 AndAlso Math.Abs(a(1) - p(1)) < 0.00001 AndAlso Math.Abs(a(2) - p(2)) < 0.00001 Then
                        Parent = cd
                        Exit Sub
                    End If
                End If
            Next
        End Sub

        ''' <summary>The nets of the part: the distinct net names on the cavities' ports, in the order met.</summary>
        Private Function NetNames() As List(Of String)
            Dim l As New List(Of String)
            For Each cd As CavityData In GetCavitiesOnlyCollection(swApp, oModel)
                For i As Short = 1 To 6
                    Dim n As String = Trim(cd.GetPortNetName(i))
                    If n <> "" AndAlso Not l.Contains(n) Then l.Add(n)
                Next
            Next
            Return l
        End Function

        Public Function GetNumberOfNets() As Integer
            Return NetNames.Count
        End Function

        ''' <summary>The name of the net at a 1-based position.</summary>
        Public Function GetNetName(ByVal Index As Integer) As String
            Dim l As List(Of String) = NetNames()
            If Index < 1 OrElse Index > l.Count Then Return ""
            Return l(Index - 1)
        End Function

        ''' <summary>The colour of the net at a 1-based position: its VESTNETCOLOR attribute, 0 when it has none.</summary>
        Public Function GetNetColor(ByVal Index As Integer) As Integer
            Dim n As String = GetNetName(Index)
            If n = "" OrElse oModel Is Nothing Then Return 0
            Dim f As Feature = oModel.FeatureByName(n)
            If f Is Nothing Then Return 0
            Dim att As SolidWorks.Interop.sldworks.Attribute = TryCast(f.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute)
            If att Is Nothing Then Return 0
            Dim p As Parameter = att.GetParameter("VESTNETCOLOR")
            If p Is Nothing Then Return 0
            Return CInt(Val(p.GetStringValue))
        End Function

        ''' <summary>
        ''' The size of the manifold block (the part's solid body box) in the part's unit, and its
        ''' lowest corner.
        ''' </summary>
        Public Function GetManifoldSize(ByVal swApp As SldWorks, ByVal Model As Object, ByRef Length As Double, ByRef Width As Double, ByRef Height As Double,
                                        Optional ByRef X As Double = 0, Optional ByRef Y As Double = 0, Optional ByRef Z As Double = 0) As Boolean
            Dim m As ModelDoc2 = ModelOf(swApp, Model)
            Dim part As PartDoc = TryCast(m, PartDoc)
            If part Is Nothing Then Return False
            Dim bodies As Object = part.GetBodies2(swBodyType_e.swSolidBody, True)
            If bodies Is Nothing Then Return False
            Dim first As Boolean = True
            Dim b(5) As Double
            For Each body As Body2 In CType(bodies, Object())
                Dim box As Object = body.GetBodyBox
                For i As Integer = 0 To 2
                    If first OrElse box(i) < b(i) Then b(i) = box(i)
                    If first OrElse box(i + 3) > b(i + 3) Then b(i + 3) = box(i + 3)
                Next
                first = False
            Next
            If first Then Return False
            Dim u As New Utility
            Dim unit As swLengthUnit_e = getMDToolsUnitOfMeasurement(swApp, m)
            Length = u.GetValueFromInternalUnit(b(3) - b(0), unit)
            Width = u.GetValueFromInternalUnit(b(5) - b(2), unit)
            Height = u.GetValueFromInternalUnit(b(4) - b(1), unit)
            X = u.GetValueFromInternalUnit(b(0), unit)
            Y = u.GetValueFromInternalUnit(b(1), unit)
            Z = u.GetValueFromInternalUnit(b(2), unit)
            Return True
        End Function

        ''' <summary>
        ''' The name of the first feature of the part that failed to rebuild (an error, not a
        ''' warning), with whether it is suppressed; "" when none failed.
        ''' </summary>
        Public Function GetFeatureFailedInBlock(ByVal swApp As SldWorks, ByVal Model As Object, ByRef IsSuppressed As Boolean) As String
            IsSuppressed = False
            Dim m As ModelDoc2 = ModelOf(swApp, Model)
            If m Is Nothing Then Return ""
            Dim f As Feature = m.FirstFeature
            Do While f IsNot Nothing
                Dim isWarning As Boolean
                If f.GetErrorCode2(isWarning) <> 0 AndAlso Not isWarning Then
                    IsSuppressed = f.IsSuppressed
                    Return f.Name
                End If
                f = f.GetNextFeature
            Loop
            Return ""
        End Function

        ' ------------------------------------------------------------ stamping

        ''' <summary>
        ''' The stampings (embossed texts) that belong to the cavity or its footprint: features that
        ''' carry a VestMDTools attribute named STAMPINGID-... whose REFFEATUREID is the cavity's
        ''' CavityID, its FootPrintID or the CavityID of a member of its footprint. Stampings gets the
        ''' names of their text attributes (VESTATTRIBUTEEMBOSSn on the text's sketch), which the
        ''' callers hand to ReadEmbossTextAttachedToCavity.
        ''' </summary>
        Public Function IsStampingAttachedToCavityOrFP(ByVal Cavity As CavityData, ByRef Stampings As Collection) As Boolean
            If Stampings Is Nothing Then Stampings = New Collection
            If Cavity Is Nothing Then Return False
            Dim ids As New List(Of String) From {Cavity.CavityID, Cavity.FootPrintID}
            If Cavity.IsFootPrint Then
                For Each member As CavityData In GetFPDataCollWithGUID(swApp, Nothing, Cavity.FootPrintID)
                    ids.Add(member.CavityID)
                Next
            End If
            For Each name As String In FindStampings(ids)
                If Not Stampings.Contains(name) Then Stampings.Add(name, name)
            Next
            Return Stampings.Count > 0
        End Function

        ''' <summary>The names of the text attributes of the stampings whose REFFEATUREID is one of IDs.</summary>
        Private Function FindStampings(ByVal IDs As List(Of String)) As List(Of String)
            Dim names As New List(Of String)
            Dim m As ModelDoc2 = ModelOf(swApp, Nothing)
            If m Is Nothing Then Return names
            Dim f As Feature = m.FirstFeature
            Do While f IsNot Nothing
                Dim s As Feature = f.GetFirstSubFeature
                Do While s IsNot Nothing
                    If s.GetTypeName = "Attribute" AndAlso s.Name.StartsWith("STAMPINGID-", StringComparison.OrdinalIgnoreCase) Then
                        Dim att As SolidWorks.Interop.sldworks.Attribute = TryCast(s.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute)
                        Dim p As Parameter = If(att Is Nothing, Nothing, att.GetParameter(CavityData.RefIDParameter))
                        If p IsNot Nothing AndAlso IDs.Exists(Function(id) id <> "" AndAlso String.Equals(p.GetStringValue, id, StringComparison.OrdinalIgnoreCase)) Then
                            ' The stamp is the text's sketch, or the cut that absorbed it.
                            Dim sketches As IEnumerable(Of Feature) = If(TryCast(f.GetParents, Object()), {}).OfType(Of Feature)()
                            If f.GetTypeName = "ProfileFeature" Then sketches = {f}
                            For Each sketch As Feature In sketches
                                Dim a As Feature = sketch.GetFirstSubFeature
                                Do While a IsNot Nothing
                                    If a.GetTypeName = "Attribute" AndAlso a.Name.StartsWith("VESTATTRIBUTEEMBOSS", StringComparison.OrdinalIgnoreCase) AndAlso Not names.Contains(a.Name) Then names.Add(a.Name)
                                    a = a.GetNextSubFeature
                                Loop
                            Next
                        End If
                    End If
                    s = s.GetNextSubFeature
                Loop
                f = f.GetNextFeature
            Loop
            Return names
        End Function

        ''' <summary>As IsStampingAttachedToCavityOrFP, for a virtual cavity; Cavities gets the cavity's feature when one is found.</summary>
        Public Function IsStampingAttachedToVirtualCavity(ByVal swApp As SldWorks, ByVal Model As Object, ByVal Cavity As CavityData, ByRef Stampings As Collection,
                                                          Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM, Optional ByRef Cavities As Collection = Nothing) As Boolean
            If Me.swApp Is Nothing Then Me.swApp = swApp
            If oModel Is Nothing Then oModel = TryCast(Model, ModelDoc2)
            Dim found As Boolean = IsStampingAttachedToCavityOrFP(Cavity, Stampings)
            If found AndAlso Cavities IsNot Nothing Then Cavities.Add(Cavity.swFeature)
            Return found
        End Function

        ' ------------------------------------------------------------ changing cavities

        ''' <summary>The cavity and, when asked, the features that belong to it.</summary>
        Private Function FeaturesToChange(ByVal swApp As SldWorks, ByVal Model As ModelDoc2, ByVal Feature As Feature, ByVal WithAttached As Boolean,
                                          ByVal WithReferences As Boolean, ByVal WholeFootprint As Boolean) As List(Of Feature)
            Dim list As New List(Of Feature)
            Dim cd As New CavityData(swApp, Feature, Model, swLengthUnit_e.swMM)
            Dim cavities As New List(Of CavityData)
            If WholeFootprint AndAlso cd.IsFootPrint Then
                For Each member As CavityData In GetFPDataCollWithGUID(swApp, Model, cd.FootPrintID)
                    cavities.Add(member)
                Next
            End If
            If cavities.Count = 0 Then cavities.Add(cd)
            For Each c As CavityData In cavities
                ' The cavity and, when asked, its undercuts, slots and O-ring grooves: each with what it was built from.
                Dim own As New List(Of CavityData) From {c}
                If WithAttached Then
                    For Each coll As Collection In {c.GetAllUnderCutsAttachedToCavity, c.GetAllSlotSketchesAttachedToCavity}
                        For Each f As Feature In coll
                            own.Add(New CavityData(swApp, f, Model, swLengthUnit_e.swMM))
                        Next
                    Next
                    own.AddRange(c.GetAllORingGroovesAttachedToCavity.Cast(Of CavityData))
                End If
                For Each o As CavityData In own
                    If o.swFeature IsNot Nothing AndAlso Not list.Contains(o.swFeature) Then list.Add(o.swFeature)
                    If WithReferences Then
                        For Each prefix As String In {"WORKPLANEID-", "PLANEPLACEMENTSKETCH-", "OFFSETPLANEID-", "Cavity-ID-", "FOOTPRINTREFFEATUREID-", "EID-", "ENVELOPESKETCHID"}
                            Dim f As Feature = o.FindReferencedFeature(prefix)
                            If f IsNot Nothing AndAlso Not list.Contains(f) Then list.Add(f)
                        Next
                        ' A bolt-hole group's attributes on the faces of its holes (CavityByRevolution.AddAttributesForFPBHs).
                        Dim faces As Object() = If(o.swFeature Is Nothing, Nothing, TryCast(o.swFeature.GetFaces, Object()))
                        For Each face As Object In If(faces, New Object() {})
                            For Each setName As String In {"MDToolsGroupBH", "MDToolsGroupBH1"}
                                Dim att As Feature = TryCast(CType(face, Entity).FindAttribute(swApp.DefineAttribute(setName), 0), Feature)
                                If att IsNot Nothing AndAlso Not list.Contains(att) Then list.Add(att)
                            Next
                        Next
                    End If
                Next
            Next
            Return list
        End Function

        ''' <summary>
        ''' Deletes a cavity: with WholeFootprint every cavity of its footprint, with DeleteReferences
        ''' the sketches and planes it was built from and its envelope sketches (footprint and
        ''' assembly envelope), with DeleteAttached its undercuts, slots and O-ring grooves.
        ''' </summary>
        Public Function DeleteCavityOrFootPrint(ByVal swApp As SldWorks, ByVal Model As Object, ByVal Feature As Object, Optional ByVal WholeFootprint As Boolean = True,
                                                Optional ByVal DeleteReferences As Boolean = True, Optional ByVal DeleteAttached As Boolean = True) As Boolean
            Dim m As ModelDoc2 = ModelOf(swApp, Model)
            Dim f As Feature = TryCast(Feature, Feature)
            If m Is Nothing OrElse f Is Nothing Then Return False
            Return DeleteFeatures(m, FeaturesToChange(swApp, m, f, DeleteAttached, DeleteReferences, WholeFootprint))
        End Function

        Private Shared Function DeleteFeatures(ByVal m As ModelDoc2, ByVal list As List(Of Feature)) As Boolean
            m.ClearSelection2(True)
            Dim selected As Boolean = False
            For Each x As Feature In list
                If x.Select2(True, 0) Then selected = True
            Next
            If Not selected Then Return False
            Dim ok As Boolean = m.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Absorbed)
            m.ClearSelection2(True)
            Return ok
        End Function

        ''' <summary>
        ''' Deletes one cavity (as DeleteCavityOrFootPrint, never the other cavities of its
        ''' footprint), the cavity's data given or read. IsFootPrintParent: the cavity is a
        ''' footprint's parent that is made again (EditCavity.ReCreateChildFpCavityToRev), so the
        ''' footprint's sketch, which holds the members' points and becomes the new parent's, stays.
        ''' </summary>
        Public Function DeleteCavity(ByVal swApp As SldWorks, ByVal Model As Object, ByVal Feature As Object, ByVal IsFootPrintParent As Boolean, ByVal DeleteReferences As Boolean,
                                     Optional ByVal Cavity As CavityData = Nothing, Optional ByVal DeleteAttached As Boolean = True) As Boolean
            If Feature Is Nothing AndAlso Cavity IsNot Nothing Then Feature = Cavity.swFeature
            Dim m As ModelDoc2 = ModelOf(swApp, Model)
            Dim f As Feature = TryCast(Feature, Feature)
            If m Is Nothing OrElse f Is Nothing Then Return False
            Dim list As List(Of Feature) = FeaturesToChange(swApp, m, f, DeleteAttached, DeleteReferences, False)
            If IsFootPrintParent Then list.Remove(New CavityData(swApp, f, m, swLengthUnit_e.swMM).FindReferencedFeature("FOOTPRINTREFFEATUREID-"))
            Return DeleteFeatures(m, list)
        End Function

        ''' <summary>Deletes every cavity of a collection (features or cavity data); False when any one fails.</summary>
        Public Function DeleteCollection(ByVal swApp As SldWorks, ByVal Model As Object, ByVal Cavities As Collection, Optional ByVal WholeFootprint As Boolean = False,
                                         Optional ByVal DeleteAttached As Boolean = True) As Boolean
            If Cavities Is Nothing Then Return False
            Dim ok As Boolean = True
            Dim features As New List(Of Feature)
            For Each o As Object In Cavities
                Dim f As Feature = If(TypeOf o Is CavityData, CType(o, CavityData).swFeature, TryCast(o, Feature))
                If f IsNot Nothing Then features.Add(f)
            Next
            For Each f As Feature In features
                ' A footprint member may already be gone with an earlier member of the same footprint.
                If ModelOf(swApp, Model).FeatureByName(f.Name) Is Nothing Then Continue For
                ok = DeleteCavityOrFootPrint(swApp, Model, f, WholeFootprint, True, DeleteAttached) AndAlso ok
            Next
            Return ok
        End Function

        ''' <summary>
        ''' Suppresses the cavity when it is not suppressed and unsuppresses it when it is, with its
        ''' undercuts, slots and O-ring grooves; with WholeFootprint every cavity of its footprint
        ''' goes the same way.
        ''' </summary>
        Public Function SuppressUnSuppressCavityOrFP(ByVal swApp As SldWorks, ByVal Feature As Object, Optional ByVal WholeFootprint As Boolean = False, Optional ByVal Model As Object = Nothing) As Boolean
            Dim f As Feature = TryCast(Feature, Feature)
            Dim m As ModelDoc2 = ModelOf(swApp, Model)
            If f Is Nothing OrElse m Is Nothing Then Return False
            Dim suppress As Boolean = Not f.IsSuppressed
            Dim list As List(Of Feature) = FeaturesToChange(swApp, m, f, True, False, WholeFootprint)
            m.ClearSelection2(True)
            For Each x As Feature In list
                x.Select2(True, 0)
            Next
            Dim ok As Boolean
            If suppress Then
                ok = m.EditSuppress2
            Else
                ok = m.EditUnsuppress2
            End If
            m.ClearSelection2(True)
            Return ok
        End Function

        ''' <summary>Suppresses or unsuppresses the cavity feature given (the footprint member's own cut).</summary>
        Public Function SupressUnSupressBodiesUsingParent(ByVal Feature As Object, ByVal Model As Object, ByVal Suppress As Boolean, Optional ByVal IsParent As Boolean = False, Optional ByVal Rebuild As Boolean = False) As Boolean
            Dim f As Feature = TryCast(Feature, Feature)
            Dim m As ModelDoc2 = ModelOf(swApp, Model)
            If f Is Nothing OrElse m Is Nothing Then Return False
            m.ClearSelection2(True)
            f.Select2(False, 0)
            Dim ok As Boolean = If(Suppress, m.EditSuppress2, m.EditUnsuppress2)
            m.ClearSelection2(True)
            If Rebuild Then m.EditRebuild3()
            Return ok
        End Function

        ''' <summary>
        ''' Shows a cavity as chosen: every edge of its faces is drawn in the highlight colour
        ''' (Highlight False takes the colour off again, as RemoveHighLightFromCavity does).
        ''' </summary>
        Public Function HighLightCavity(ByVal swApp As SldWorks, ByVal Feature As Object, ByVal Highlight As Boolean) As Boolean
            Dim f As Feature = TryCast(Feature, Feature)
            If f Is Nothing Then Return False
            Dim faces As Object = f.GetFaces
            If faces Is Nothing Then Return False
            For Each face As Face2 In CType(faces, Object())
                Dim edges As Object = face.GetEdges
                If edges Is Nothing Then Continue For
                For Each e As Edge In CType(edges, Object())
                    e.Display(2, 1, 0.5, 0, Highlight)
                Next
            Next
            Return True
        End Function

        ''' <summary>Highlights every cavity of a bolt-hole group (the cavities of the same footprint).</summary>
        Public Function HighLightCavityBHGroup(ByVal swApp As SldWorks, ByVal Cavity As CavityData, ByVal Highlight As Boolean) As Boolean
            If Cavity Is Nothing Then Return False
            Dim members As New Collection
            Cavity.GetAllCavitiesOfFootprint(members)
            If members.Count = 0 Then members.Add(Cavity.swFeature)
            Dim ok As Boolean = True
            For Each f As Feature In members
                ok = HighLightCavity(swApp, f, Highlight) AndAlso ok
            Next
            Return ok
        End Function

        ''' <summary>Moves the cavity of a feature so that its centre is at Point.</summary>
        Public Function MoveCavityToPoint(ByVal swApp As SldWorks, ByVal Feature As Object, ByVal Point As MathPoint) As Boolean
            Return New CavityData(swApp, Feature, ModelOf(swApp, Nothing), swLengthUnit_e.swMM).MoveCavity(Point)
        End Function

        ' A cavity whose cut fails (coincident faces ...) is moved off by a tiny step and tried again.
        Private Const ShiftStep As Double = 0.000001

        Private Function ShiftCavity(ByVal Feature As Object, ByVal Distance As Double) As Boolean
            Dim cd As New CavityData(swApp, Feature, ModelOf(swApp, Nothing), swLengthUnit_e.swMM)
            Dim c As MathPoint = Nothing
            Dim ax As MathVector = Nothing
            If Not (cd.CavityCenterModelCord(c) AndAlso cd.CavityAxis(ax)) Then Return False
            Dim p() As Double = CType(c.ArrayData, Double()), a() As Double = CType(ax.ArrayData, Double())
            ' Shift across the axis: along the first coordinate direction the axis does not follow.
            Dim d() As Double = If(Math.Abs(a(0)) < 0.9, New Double() {1, 0, 0}, New Double() {0, 1, 0})
            Dim target As MathPoint = CType(CType(swApp.GetMathUtility, MathUtility).CreatePoint(New Double() {p(0) + d(0) * Distance, p(1) + d(1) * Distance, p(2) + d(2) * Distance}), MathPoint)
            Return cd.MoveCavity(target)
        End Function

        Public Function ShiftCavityCenterPointToResolveFeatureError(ByVal Feature As Object, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM) As Boolean
            Return ShiftCavity(Feature, ShiftStep)
        End Function

        Public Function ShiftCavityCenterPointToResolveFeatureErrorOnConvert(ByVal Feature As Object, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM) As Boolean
            Return ShiftCavity(Feature, ShiftStep)
        End Function

        Public Function ShiftCavityCenterPointToResolveFeatureErrorByMultipler(ByVal Feature As Object, ByVal LengthUnit As swLengthUnit_e, ByVal Multiplier As Double) As Boolean
            Return ShiftCavity(Feature, ShiftStep * Multiplier)
        End Function

        ''' <summary>Undoes the shifts made before (Multiplier: the sum of the multipliers used, e.g. 1 + 10 + 100 = 111).</summary>
        Public Function ShiftCavityCenterPointToResolveFeatureErrorToOriginalPosition(ByVal Feature As Object, ByVal LengthUnit As swLengthUnit_e, ByVal Multiplier As Double) As Boolean
            Return ShiftCavity(Feature, -ShiftStep * Multiplier)
        End Function

        ''' <summary>Shifts the cavity named FeatureName (or the feature given) to resolve a failed cut.</summary>
        Public Function ShiftCavityCenterOrIncreaseiaToResolveFeatureError(ByVal swApp As SldWorks, ByVal Model As Object, ByVal Feature As Object, ByVal FeatureName As String,
                                                                           Optional ByVal IsAdvancedHole As Boolean = False) As Boolean
            If Me.swApp Is Nothing Then Me.swApp = swApp
            If oModel Is Nothing Then oModel = TryCast(Model, ModelDoc2)
            Dim f As Object = Feature
            If f Is Nothing AndAlso oModel IsNot Nothing AndAlso FeatureName <> "" Then f = oModel.FeatureByName(FeatureName)
            If f Is Nothing Then Return False
            Return ShiftCavity(f, ShiftStep)
        End Function

    End Class

End Namespace
