' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980

Namespace VESTReadCavityData980.Extensions.classes

    ''' <summary>
    ''' A cavity read back from the part. CavityByRevolution leaves on the part, for every cavity:
    ''' - the revolve cut, named "ComponentID-PortApplicationName" (or ComponentID alone for XML
    '''   data), carrying the attribute MDToolsS/WCCavityAttributes3_1 (CavityID, CavityType,
    '''   circles as "dimensionName;value", ports, machining, FOOTPRINTID, Free1-10 ...);
    ''' - the sketches and planes it was built from, each carrying a VestMDTools attribute whose
    '''   name starts with Cavity-ID- (face sketch), OFFSETPLANEID-, PLANEPLACEMENTSKETCH-,
    '''   WORKPLANEID-, FOOTPRINTREFFEATUREID-, EID- (footprint envelope) or ENVELOPESKETCHID-
    '''   (assembly envelope) and whose REFFEATUREID is the cavity's CavityID.
    ''' Hole Wizard and virtual cavities carry the whole structure as text in the parameter
    ''' FeatureCavityStructure instead. This class reads all of it back; setters change the values
    ''' held here and Update writes them to the attribute again.
    ''' </summary>
    Public Class CavityData
        Inherits CCavityStructure

        Friend Const RefIDParameter As String = "REFFEATUREID"

        ''' <summary>Whether the light edition writes CavityTypeL instead of CavityType.</summary>
        Public Shared Property IsMDToolsLite As Boolean = False

        Private ReadOnly swApp As SldWorks
        Private oModel As ModelDoc2
        Private ReadOnly oLengthUnit As swLengthUnit_e
        Private oFeature As Feature
        Private oCavityFace As Face2
        Private oMemberFace As Face2
        Private oAttribute As SolidWorks.Interop.sldworks.Attribute
        Private oStructureParameter As Parameter
        Private ReadOnly ParamNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private strAlphaParamName As String = ""
        Private strBetaParamName As String = ""
        Private strNameID As String = ""

        Public Property IsActiveCavity As Boolean
        Public Property IsBulitInUC As Boolean
        Public Property IsBulitInOR As Boolean
        Public Property Beaded As Boolean

        Public Sub New(ByVal swApp As SldWorks, ByVal Feature As Object, Optional ByVal Model As Object = Nothing, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM)
            Me.swApp = swApp
            oModel = TryCast(Model, ModelDoc2)
            If oModel Is Nothing AndAlso swApp IsNot Nothing Then oModel = TryCast(swApp.ActiveDoc, ModelDoc2)
            oLengthUnit = LengthUnit
            oFeature = TryCast(Feature, Feature)
            PrepareCavityForRead()
        End Sub

        ''' <summary>
        ''' The cavity whose face (a port or step face of the cut) is given; a face of a bolt-hole
        ''' group (a Hole Wizard hole with one hole a bolt hole) reads as the bolt hole it belongs to.
        ''' </summary>
        Public Sub New(ByVal CavityFace As Face2, ByVal swApp As SldWorks, ByVal LengthUnit As swLengthUnit_e, Optional ByVal Model As Object = Nothing)
            Me.New(swApp, If(CavityFace Is Nothing, Nothing, CavityFace.GetFeature), Model, LengthUnit)
            If CavityFace IsNot Nothing AndAlso GroupMemberAttribute(CavityFace) IsNot Nothing Then
                oMemberFace = CavityFace
                PrepareCavityForRead()
            End If
        End Sub

        ''' <summary>
        ''' The attribute (MDToolsGroupBH or MDToolsGroupBH1) that CavityByRevolution.AddAttributesForFPBHs
        ''' puts on each hole face of a bolt-hole group: the bolt hole's ID, application, place and machining ID.
        ''' </summary>
        Private Function GroupMemberAttribute(ByVal Face As Face2) As SolidWorks.Interop.sldworks.Attribute
            If swApp Is Nothing Then Return Nothing
            For Each setName As String In {"MDToolsGroupBH", "MDToolsGroupBH1"}
                Dim att As SolidWorks.Interop.sldworks.Attribute = TryCast(CType(Face, Entity).FindAttribute(swApp.DefineAttribute(setName), 0), SolidWorks.Interop.sldworks.Attribute)
                If att IsNot Nothing AndAlso att.GetParameter("HoleCavityID") IsNot Nothing Then Return att
            Next
            Return Nothing
        End Function

        Public ReadOnly Property swFeature As Feature
            Get
                Return oFeature
            End Get
        End Property

        ''' <summary>
        ''' The name the user knows the cavity by: its ID (Replace All hands it on as the new ID), or
        ''' for a footprint's cavity, which shares the footprint's ID, its feature's name.
        ''' </summary>
        Public ReadOnly Property DisplayName As String
            Get
                If oFeature Is Nothing OrElse Not IsFootPrint Then Return ComponentID
                Return oFeature.Name
            End Get
        End Property

        ''' <summary>
        ''' Reads the cavity from its feature. False when there is no feature or it carries no
        ''' cavity data (neither the cavity attribute nor a FeatureCavityStructure text).
        ''' </summary>
        Public Function PrepareCavityForRead() As Boolean
            oAttribute = Nothing
            oStructureParameter = Nothing
            Dim structureVersion As Parameter = Nothing
            If oFeature Is Nothing Then Return False
            Dim sub1 As Feature = oFeature.GetFirstSubFeature
            Do While sub1 IsNot Nothing
                If sub1.GetTypeName = "Attribute" Then
                    Dim att As SolidWorks.Interop.sldworks.Attribute = TryCast(sub1.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute)
                    If att IsNot Nothing Then
                        If att.GetParameter("CavityID") IsNot Nothing Then
                            oAttribute = att
                            Exit Do
                        ElseIf oStructureParameter Is Nothing AndAlso att.GetParameter("FeatureCavityStructure") IsNot Nothing Then
                            oStructureParameter = att.GetParameter("FeatureCavityStructure")
                            structureVersion = att.GetParameter("CavityVersion")
                        End If
                    End If
                End If
                sub1 = sub1.GetNextSubFeature
            Loop
            Dim typeName As String = UCase(oFeature.GetTypeName)
            IsAdvanceHoleCavity = (typeName = "ADVHOLEWZD" OrElse typeName = "HOLEWZD")
            IsActiveCavity = Not oFeature.IsSuppressed
            If oAttribute IsNot Nothing Then
                ReadCavityAttribute()
                IsVirtual = False
            ElseIf oStructureParameter IsNot Nothing Then
                ComponentID = ""
                If Not LoadFromString(oStructureParameter.GetStringValue) Then Return False
                ' The Hole Wizard attribute keeps the version beside the structure text.
                If structureVersion IsNot Nothing AndAlso Clean(structureVersion.GetStringValue) <> "" Then CavityVersion = Clean(structureVersion.GetStringValue)
                IsAdvanceHoleCavity = (typeName = "ADVHOLEWZD" OrElse typeName = "HOLEWZD")
                IsVirtual = Not IsAdvanceHoleCavity
            Else
                Return False
            End If
            ' An undercut built into its cavity says so in its own Free2 ("1", as Slots writes it).
            IsBulitInUC = UCase(Trim(CavityType)) = "UNDERCUT" AndAlso (UCase(Trim(Free2)) = "TRUE" OrElse Trim(Free2) = "1")
            ' The component ID: a Hole Wizard or virtual cavity keeps it in its structure text (the
            ' code writes it there, Edit Cavity changes it there). A revolve cut's attribute holds
            ' none, nor does a text the code wrote without one; and the members of a footprint
            ' that is not virtual share the footprint's ID, which the code names each of them by
            ' while their texts are copies of member data. For these it is the feature's name
            ' without the "-PortApplicationName" ending.
            Dim n As String = oFeature.Name
            Dim suffix As String = "-" & PortApplicationName
            If PortApplicationName <> "" AndAlso n.EndsWith(suffix, StringComparison.OrdinalIgnoreCase) Then n = n.Substring(0, n.Length - suffix.Length)
            strNameID = n
            If IsIDInName() OrElse Trim(ComponentID) = "" Then ComponentID = n
            ' A bolt hole of a group: the group's data with the bolt hole's own ID, application and place.
            Dim member As SolidWorks.Interop.sldworks.Attribute = If(oMemberFace Is Nothing, Nothing, GroupMemberAttribute(oMemberFace))
            If member IsNot Nothing Then
                Dim v As Func(Of String, String) = Function(name) If(member.GetParameter(name) Is Nothing, "", Clean(CType(member.GetParameter(name), Parameter).GetStringValue))
                CavityID = v("HoleCavityID")
                PortApplicationName = v("PortApplicationName")
                CavityIDMachining = v("HoleMachiningID")
                CavityXDim = v("CavityXDim")
                CavityYDim = v("CavityYDim")
                IsDimensionedFromThisCav = (UCase(v("IsDimensionFromThisCavity")) = "TRUE")
            End If
            Return True
        End Function

        ''' <summary>Whether the cavity's ID is its feature's name (see PrepareCavityForRead), not its structure text.</summary>
        Private Function IsIDInName() As Boolean
            Return oAttribute IsNot Nothing OrElse (IsFootPrint AndAlso Not IsVirtual)
        End Function

        Private Shared Function Clean(ByVal s As String) As String
            If s Is Nothing Then Return ""
            If s.Trim = "" Then Return ""
            Return s
        End Function

        Private Function ReadParam(ByVal Name As String) As String
            Dim p As Parameter = oAttribute.GetParameter(Name)
            If p Is Nothing Then Return ""
            Return Clean(p.GetStringValue)
        End Function

        Private Function ReadFlag(ByVal Name As String) As Boolean
            Dim s As String = ReadParam(Name)
            If s = "" Then
                Dim p As Parameter = oAttribute.GetParameter(Name)
                If p Is Nothing Then Return False
                Return p.GetDoubleValue <> 0
            End If
            Return Val(s) <> 0 OrElse UCase(s) = "TRUE"
        End Function

        ''' <summary>Splits "name;value": the name goes to ParamNames, the value is returned.</summary>
        Private Function ReadNamedValue(ByVal Key As String) As String
            Dim s As String = ReadParam(Key)
            Dim i As Integer = s.IndexOf(";"c)
            If i < 0 Then Return s
            ParamNames(Key) = s.Substring(0, i).Trim
            Return s.Substring(i + 1).Trim
        End Function

        Private Sub ReadCavityAttribute()
            ParamNames.Clear()
            For Each key As String In {"CavityID", "CavityVersion", "SoftwareVersion", "CavityIDMachining", "CavityName", "ThreadSize", "ThreadPitch",
                                       "ThreadCircle", "ThreadClass", "ThreadCircle1", "ThreadSize1", "ThreadPitch1", "ThreadClass1", "FootPrintOEMName",
                                       "PlugPort", "PlugHeadHeight", "InsertionDepth", "MaxPressure", "AssemblyName", "PortApplicationName",
                                       "EnvelopDimensions", "Step0Dia", "Step0Depth", "Step0Angle", "LSCircleNumber", "LSDepth", "FOOTPRINTID",
                                       "CavityXDim", "CavityYDim", "StandardSpotfaceDia", "StandardSpotfaceDepth", "MaxCircle12Dia", "FPEnvelopeAngle"}
                SetValue(key, ReadParam(key))
            Next
            SetValue("CavityType", ReadParam(If(IsMDToolsLite, "CavityTypeL", "CavityType")))
            For i As Integer = 1 To 10
                SetValue("Free" & i, ReadParam("Free" & i))
            Next
            For Each kind As String In {"Depth", "Dia", "Operation", "Tool"}
                For i As Integer = 1 To 7
                    SetValue("ToolChart" & kind & i, ReadParam("ToolChart" & kind & i))
                Next
            Next
            For i As Integer = 1 To 7
                For Each kind As String In {"Operation", "Tool", "Dia", "Depth"}
                    SetValue("Machine" & kind & i, ReadParam("Machine" & kind & i))
                Next
            Next
            For i As Integer = 0 To 12
                For Each kind As String In {"CircleDia", "CircleDepth", "CircleAngle"}
                    SetValue(kind & i, ReadNamedValue(kind & i))
                Next
            Next
            For i As Integer = 1 To 10
                For Each kind As String In {"CavityDia", "Width", "Depth"}
                    SetValue("ORing" & i & kind, ReadParam("ORing" & i & kind))
                Next
            Next
            For i As Integer = 1 To 6
                For Each kind As String In {"NetName", "Diameter", "Depth", "ConnectingCavity"}
                    SetValue("Port" & i & kind, ReadParam("Port" & i & kind))
                Next
                ParamNames("Port" & i & "ParametersName") = ReadParam("Port" & i & "ParametersName")
            Next
            ' Undercuts keep their centre offset as "dimensionName;value".
            SetValue("Centeroffset", ReadNamedValue("Centeroffset"))
            strAlphaParamName = ReadParam("AngleAlpha")
            ' Undercuts and slots (VESTCreateSlot980) keep their rotation itself here, in degrees.
            If IsNumeric(strAlphaParamName) Then MyBase.AngleAlpha = CDbl(strAlphaParamName)
            strBetaParamName = ReadParam("AngleBeta")
            NumberofPorts = CInt(Val(ReadParam("NumberofPorts")))
            IsSunCavity = ReadFlag("IsSunCavity")
            IsFootPrint = ReadFlag("IsFootPrint")
            IsDimensionedFromThisCav = ReadFlag("IsDimensionedFromThisCav")
            NumberOfSteps = 0
            For i As Short = 0 To 12
                If CStr(GetCircleDia(i)) <> "" Then NumberOfSteps += 1
            Next
            ' Free4 holds the extended properties: preferred faces and each port's flow, type and rank.
            Dim ep As New EECavityProperites
            PreferredFaces = 63
            If ep.ReadFromXMLString(Free4) Then
                PreferredFaces = ep.PreferredFaces
                For i As Integer = 0 To Math.Min(5, ep.Ports.Length - 1)
                    SetPortFlow(CShort(i + 1), ep.Ports(i).Flow)
                    SetPortType(CShort(i + 1), ep.Ports(i).PortType)
                    SetPortRank(CShort(i + 1), ep.Ports(i).Rank)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes the values held here back to the part: into the cavity attribute, or as
        ''' FeatureCavityStructure text for Hole Wizard and virtual cavities. Circles keep the
        ''' dimension names they were read with.
        ''' </summary>
        Public Sub Update(Optional ByVal Rebuild As Boolean = False)
            If oAttribute IsNot Nothing Then
                For Each kv As KeyValuePair(Of String, String) In Values
                    Dim key As String = kv.Key
                    If key = "CavityType" AndAlso IsMDToolsLite Then key = "CavityTypeL"
                    Dim p As Parameter = oAttribute.GetParameter(key)
                    If p Is Nothing Then Continue For
                    Dim v As String = kv.Value
                    If ParamNames.ContainsKey(kv.Key) Then
                        MoveCircleDimension(kv.Key, p.GetStringValue, kv.Value)
                        v = ParamNames(kv.Key) & ";" & v
                    End If
                    p.SetStringValue2(If(v = "", " ", v), swInConfigurationOpts_e.swAllConfiguration, "")
                Next
                WriteParam("NumberofPorts", CStr(NumberofPorts))
                WriteParam("IsSunCavity", If(IsSunCavity, "1", "0"))
                WriteParam("IsFootPrint", If(IsFootPrint, "1", "0"))
                WriteParam("IsDimensionedFromThisCav", If(IsDimensionedFromThisCav, "1", "0"))
                Dim ep As New EECavityProperites
                ep.PreferredFaces = If(PreferredFaces <= 0, 63, PreferredFaces)
                Dim eps(5) As EEPortProperites
                For i As Short = 1 To 6
                    eps(i - 1) = New EEPortProperites With {.Flow = GetPortFlow(i), .PortType = GetPortType(i), .Rank = GetPortRank(i)}
                Next
                ep.Ports = eps
                WriteParam("Free4", ep.GetXMLString)
            ElseIf oStructureParameter IsNot Nothing Then
                If IsAdvanceHoleCavity Then MoveHoleDrill(oStructureParameter.GetStringValue)
                oStructureParameter.SetStringValue2(GetString, swInConfigurationOpts_e.swAllConfiguration, "")
            End If
            ' A new ID of a cavity whose ID is its feature's name goes into the name.
            If IsIDInName() AndAlso ComponentID <> strNameID AndAlso Trim(ComponentID) <> "" Then
                oFeature.Name = ComponentID & oFeature.Name.Substring(strNameID.Length)
                strNameID = ComponentID
            End If
            If Rebuild AndAlso oModel IsNot Nothing Then oModel.EditRebuild3()
        End Sub

        ''' <summary>
        ''' A circle's depth or diameter changed from what the attribute holds (Old, "name;value"):
        ''' the dimension it names in the cut's profile sketch moves by as much (a diameter's
        ''' dimension is its radius, so by half).
        ''' </summary>
        Private Sub MoveCircleDimension(ByVal Key As String, ByVal Old As String, ByVal NewValue As String)
            Dim isDia As Boolean = Key.StartsWith("CircleDia", StringComparison.OrdinalIgnoreCase)
            If oFeature Is Nothing OrElse Not (isDia OrElse Key.StartsWith("CircleDepth", StringComparison.OrdinalIgnoreCase)) Then Exit Sub
            Dim oldValue As String = Clean(Old)
            If oldValue.Contains(";") Then oldValue = oldValue.Substring(oldValue.IndexOf(";"c) + 1)
            If oldValue.Trim = "" OrElse Clean(NewValue).Trim = "" OrElse oldValue.Trim = NewValue.Trim Then Exit Sub
            Dim d As Dimension = TryCast(oFeature.Parameter(ParamNames(Key)), Dimension)
            If d Is Nothing Then Exit Sub
            Dim delta As Double = (New Utility).ChangeValueInInternalUnit(EvaluateText(NewValue) - EvaluateText(oldValue), oLengthUnit)
            d.SystemValue = d.SystemValue + If(isDia, delta / 2, delta)
        End Sub

        ''' <summary>
        ''' A Hole Wizard cavity whose drill changed depth or diameter from the structure it holds
        ''' (OldStructure): the hole's last element (the drill) goes deeper by as much, and the
        ''' drill's elements from the bottom up take the new diameter.
        ''' </summary>
        Private Sub MoveHoleDrill(ByVal OldStructure As String)
            Dim old As New CCavityStructure
            If oFeature Is Nothing OrElse Not old.LoadFromString(OldStructure) OrElse old.GetDrillIndex <> GetDrillIndex Then Exit Sub
            Dim u As New Utility
            Dim deeper As Double = u.ChangeValueInInternalUnit(EvaluateText(GetDrillDepth) - EvaluateText(old.GetDrillDepth), oLengthUnit)
            Dim oldDia As Double = u.ChangeValueInInternalUnit(EvaluateText(old.GetDrillDia), oLengthUnit)
            Dim newDia As Double = u.ChangeValueInInternalUnit(EvaluateText(GetDrillDia), oLengthUnit)
            If u.IsTendsToZero(deeper) AndAlso u.IsTendsToZero(newDia - oldDia) Then Exit Sub
            Dim data As AdvancedHoleFeatureData = TryCast(oFeature.GetDefinition, AdvancedHoleFeatureData)
            If data Is Nothing Then Exit Sub
            data.AccessSelections(oModel, Nothing)
            Dim elements() As Object = TryCast(data.GetNearSideElements, Object())
            If elements Is Nothing OrElse elements.Length = 0 Then Exit Sub
            CType(elements(elements.Length - 1), AdvancedHoleElementData).BlindDepth += deeper
            For i As Integer = elements.Length - 1 To 0 Step -1
                Dim el As AdvancedHoleElementData = CType(elements(i), AdvancedHoleElementData)
                If Not u.IsTendsToZero(el.Diameter - oldDia) Then Exit For
                el.Diameter = newDia
            Next
            data.SetNearSideElements(elements)
            oFeature.ModifyDefinition(data, oModel, Nothing)
        End Sub

        Private Sub WriteParam(ByVal Name As String, ByVal Value As String)
            Dim p As Parameter = oAttribute.GetParameter(Name)
            If p IsNot Nothing Then p.SetStringValue2(If(Value = "", " ", Value), swInConfigurationOpts_e.swAllConfiguration, "")
        End Sub

        ''' <summary>
        ''' The name of the dimension that drives the depth of circle Index ("" if none). A Hole
        ''' Wizard cavity keeps its circles in its structure text, where the depth of circle Index
        ''' goes by the name CircleDepth(Index), as in the cavity attribute.
        ''' </summary>
        Public Function GetCircleDepthParamName(ByVal Index As Short) As String
            Dim s As String = Nothing
            If ParamNames.TryGetValue("CircleDepth" & Index, s) Then Return s
            If oAttribute Is Nothing AndAlso IsAdvanceHoleCavity AndAlso CStr(GetCircleDepth(Index)) <> "" Then Return "CircleDepth" & Index
            Return ""
        End Function

        ''' <summary>The name of the cavity's profile sketch (the sketch the revolve cut is made from).</summary>
        Public Function GetProfileSketchName() As String
            If oFeature Is Nothing Then Return ""
            Dim f As Feature = oFeature.GetFirstSubFeature
            Do While f IsNot Nothing
                If f.GetTypeName = "ProfileFeature" Then Return f.Name
                f = f.GetNextSubFeature
            Loop
            Return ""
        End Function

        ''' <summary>The alpha angle (degrees): the driving dimension in the placement sketch when there is one.</summary>
        Public Overrides Property AngleAlpha As Double
            Get
                Dim d As Dimension = GetReferencedDimension("PLANEPLACEMENTSKETCH-", strAlphaParamName)
                If d IsNot Nothing Then Return d.Value
                Return MyBase.AngleAlpha
            End Get
            Set(ByVal value As Double)
                MyBase.AngleAlpha = value
                Dim d As Dimension = GetReferencedDimension("PLANEPLACEMENTSKETCH-", strAlphaParamName)
                If d IsNot Nothing Then d.Value = value
            End Set
        End Property

        ''' <summary>The beta angle (degrees). The work plane's dimension holds its complement, 90 - beta.</summary>
        Public Overrides Property AngleBeta As Double
            Get
                Dim d As Dimension = GetReferencedDimension("WORKPLANEID-", strBetaParamName)
                If d IsNot Nothing Then Return 90 - d.Value
                Return MyBase.AngleBeta
            End Get
            Set(ByVal value As Double)
                MyBase.AngleBeta = value
                Dim d As Dimension = GetReferencedDimension("WORKPLANEID-", strBetaParamName)
                If d IsNot Nothing Then d.Value = 90 - value
            End Set
        End Property

        Private Function GetReferencedDimension(ByVal Prefix As String, ByVal ParamName As String) As Dimension
            If ParamName Is Nothing OrElse ParamName.Trim = "" Then Return Nothing
            Dim f As Feature = FindReferencedFeature(Prefix)
            If f Is Nothing Then Return Nothing
            Return TryCast(f.Parameter(ParamName), Dimension)
        End Function

        ''' <summary>
        ''' The feature built for this cavity that carries a VestMDTools attribute whose name
        ''' starts with Prefix and whose REFFEATUREID is this cavity's CavityID.
        ''' </summary>
        Friend Function FindReferencedFeature(ByVal Prefix As String) As Feature
            If oModel Is Nothing OrElse CavityID = "" Then Return Nothing
            Dim f As Feature = oModel.FirstFeature
            Do While f IsNot Nothing
                If HasReference(f, Prefix, CavityID) Then Return f
                Dim s As Feature = f.GetFirstSubFeature
                Do While s IsNot Nothing
                    If HasReference(s, Prefix, CavityID) Then Return s
                    s = s.GetNextSubFeature
                Loop
                f = f.GetNextFeature
            Loop
            Return Nothing
        End Function

        Private Shared Function HasReference(ByVal f As Feature, ByVal Prefix As String, ByVal ID As String) As Boolean
            Dim s As Feature = f.GetFirstSubFeature
            Do While s IsNot Nothing
                If s.GetTypeName = "Attribute" AndAlso s.Name.StartsWith(Prefix, StringComparison.OrdinalIgnoreCase) Then
                    Dim att As SolidWorks.Interop.sldworks.Attribute = TryCast(s.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute)
                    If att IsNot Nothing Then
                        Dim p As Parameter = att.GetParameter(RefIDParameter)
                        If p IsNot Nothing AndAlso String.Equals(p.GetStringValue, ID, StringComparison.OrdinalIgnoreCase) Then Return True
                    End If
                End If
                s = s.GetNextSubFeature
            Loop
            Return False
        End Function

        Private Function GetReferencedSketch(ByVal Prefix As String, ByRef oSketch As Sketch) As Boolean
            Dim f As Feature = FindReferencedFeature(Prefix)
            If f Is Nothing Then Return False
            oSketch = TryCast(f.GetSpecificFeature2, Sketch)
            Return oSketch IsNot Nothing
        End Function

        ''' <summary>The sketch on the block face that holds the cavity's insertion point (Cavity-ID-...).</summary>
        Public Function GetCavitySelectionSketch(ByRef oSketch As Sketch) As Boolean
            Return GetReferencedSketch("Cavity-ID-", oSketch)
        End Function

        ''' <summary>The sketch on the offset plane that places the cavity (PLANEPLACEMENTSKETCH-...).</summary>
        Public Function GetCavityOffsetSketch(ByRef oSketch As Sketch) As Boolean
            Return GetReferencedSketch("PLANEPLACEMENTSKETCH-", oSketch)
        End Function

        ''' <summary>The plane parallel to the face that the cavity starts from (OFFSETPLANEID-...).</summary>
        Public Function GetCavityOffsetPlane(ByRef oPlane As RefPlane) As Boolean
            Dim f As Feature = FindReferencedFeature("OFFSETPLANEID-")
            If f Is Nothing Then Return False
            oPlane = TryCast(f.GetSpecificFeature2, RefPlane)
            Return oPlane IsNot Nothing
        End Function

        ''' <summary>The footprint's reference sketch (FOOTPRINTREFFEATUREID-...).</summary>
        Public Function GetFootPrintSelectionSketch(ByRef oSketch As Sketch) As Boolean
            If GetReferencedSketch("FOOTPRINTREFFEATUREID-", oSketch) Then Return True
            Dim parent As Feature = Nothing
            If IsFootPrint AndAlso FootPrintID <> CavityID AndAlso GetFootPrintParentCavity(parent) Then
                Return New CavityData(swApp, parent, oModel, oLengthUnit).GetReferencedSketch("FOOTPRINTREFFEATUREID-", oSketch)
            End If
            Return False
        End Function

        ''' <summary>The footprint's envelope sketch (EID-...), held by the footprint's parent cavity.</summary>
        Public Function GetFootPrintEnvelopeSketch(ByRef oSketch As Sketch) As Boolean
            If GetReferencedSketch("EID-", oSketch) Then Return True
            Dim parent As Feature = Nothing
            If IsFootPrint AndAlso FootPrintID <> CavityID AndAlso GetFootPrintParentCavity(parent) Then
                Return New CavityData(swApp, parent, oModel, oLengthUnit).GetReferencedSketch("EID-", oSketch)
            End If
            Return False
        End Function

        ''' <summary>
        ''' The assembly envelope sketch of the cavity (ENVELOPESKETCHID..., made by
        ''' VESTAssyEnvelope980.CreateEnvelope; frmDisplayFPEnvelope finds it the same way).
        ''' </summary>
        Public Function GetAssyEnvelopeSketch(ByRef oSketch As Sketch) As Boolean
            Return GetReferencedSketch("ENVELOPESKETCHID", oSketch)
        End Function

        ''' <summary>The assembly envelope sketch of a cavity feature, or Nothing.</summary>
        Public Function GetEnvelopeSketch(ByVal Feature As Feature) As Sketch
            Dim o As Sketch = Nothing
            If Feature Is oFeature OrElse Feature Is Nothing Then
                If GetAssyEnvelopeSketch(o) Then Return o
                Return Nothing
            End If
            Dim other As New CavityData(swApp, Feature, oModel, oLengthUnit)
            If other.GetAssyEnvelopeSketch(o) Then Return o
            Return Nothing
        End Function

        ''' <summary>The offset sketch of the footprint's parent cavity (the one the footprint turns about).</summary>
        Public Function GetParentCavityOffsetSketchForFootPrint(ByRef oSketch As Sketch) As Boolean
            Dim parent As Feature = Nothing
            If Not GetFootPrintParentCavity(parent) Then Return False
            Return New CavityData(swApp, parent, oModel, oLengthUnit).GetCavityOffsetSketch(oSketch)
        End Function

        ''' <summary>The sketch of a slot: the slot's own feature when it is a sketch.</summary>
        Public Function GetSlotSketch(ByRef oSketch As Sketch) As Boolean
            If oFeature Is Nothing Then Return False
            oSketch = TryCast(oFeature.GetSpecificFeature2, Sketch)
            If oSketch IsNot Nothing Then Return True
            Return GetCavitySelectionSketch(oSketch)
        End Function

        ''' <summary>The cavity feature whose CavityID is this cavity's FootPrintID (the footprint's parent).</summary>
        Public Function GetFootPrintParentCavity(ByRef oParent As Feature) As Boolean
            If Not IsFootPrint OrElse FootPrintID = "" Then Return False
            If FootPrintID = CavityID Then
                oParent = oFeature
                Return oFeature IsNot Nothing
            End If
            For Each cd As CavityData In AllCavities()
                If String.Equals(cd.CavityID, FootPrintID, StringComparison.OrdinalIgnoreCase) Then
                    oParent = cd.swFeature
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>Adds to Coll the features of every cavity of this cavity's footprint (the parent included).</summary>
        Public Sub GetAllCavitiesOfFootprint(ByRef Coll As Collection)
            If Coll Is Nothing Then Coll = New Collection
            If Not IsFootPrint OrElse FootPrintID = "" Then Exit Sub
            For Each cd As CavityData In AllCavities()
                If cd.IsFootPrint AndAlso String.Equals(cd.FootPrintID, FootPrintID, StringComparison.OrdinalIgnoreCase) Then Coll.Add(cd.swFeature)
            Next
        End Sub

        ''' <summary>Every feature of the part that reads as a cavity, in feature order.</summary>
        Private Function AllCavities() As List(Of CavityData)
            Dim list As New List(Of CavityData)
            If oModel Is Nothing Then Return list
            Dim f As Feature = oModel.FirstFeature
            Do While f IsNot Nothing
                Dim cd As New CavityData(swApp, f, oModel, oLengthUnit)
                If cd.CavityID <> "" Then list.Add(cd)
                f = f.GetNextFeature
            Loop
            Return list
        End Function

        Private Function AttachedOfType(ByVal CavityType As String) As List(Of CavityData)
            Dim list As New List(Of CavityData)
            For Each cd As CavityData In AllCavities()
                If UCase(Trim(cd.CavityType)) = CavityType AndAlso String.Equals(Trim(cd.Free1), Trim(CavityID), StringComparison.OrdinalIgnoreCase) Then list.Add(cd)
            Next
            Return list
        End Function

        ''' <summary>The features of the undercuts made on this cavity (type UNDERCUT, Free1 = this CavityID).</summary>
        Public Function GetAllUnderCutsAttachedToCavity() As Collection
            Dim c As New Collection
            For Each cd As CavityData In AttachedOfType("UNDERCUT")
                c.Add(cd.swFeature)
            Next
            Return c
        End Function

        ''' <summary>The features (sketches) of the slots made on this cavity (type SLOT, Free1 = this CavityID).</summary>
        Public Function GetAllSlotSketchesAttachedToCavity() As Collection
            Dim c As New Collection
            For Each cd As CavityData In AttachedOfType("SLOT")
                c.Add(cd.swFeature)
            Next
            Return c
        End Function

        ''' <summary>The slots of a virtual cavity; virtual slots are features like the others.</summary>
        Public Function GetAllSlotsAttachedToThisCavityVM() As Collection
            Return GetAllSlotSketchesAttachedToCavity()
        End Function

        ''' <summary>The O-ring grooves of this cavity, as cavity data (type ORING, Free1 = this CavityID).</summary>
        Public Function GetAllORingGroovesAttachedToCavity() As Collection
            Dim c As New Collection
            For Each cd As CavityData In AttachedOfType("ORING")
                cd.IsBulitInOR = UCase(Trim(cd.Free2)) = "TRUE" OrElse Trim(cd.Free2) = "1"
                c.Add(cd)
            Next
            Return c
        End Function

        ''' <summary>The undercuts of this cavity with their sizes (mUndercutData).</summary>
        Public Function GetUndercutsAttachedWithThisCavity() As Collection
            Dim c As New Collection
            For Each cd As CavityData In AttachedOfType("UNDERCUT")
                Dim u As New mUndercutData
                u.swFeature = cd.swFeature
                u.IsVirtual = cd.IsVirtual
                u.IsBuiltInCavity = UCase(Trim(cd.Free2)) = "TRUE" OrElse Trim(cd.Free2) = "1"
                u.Diameter = cd.Circle0Dia
                u.Depth = cd.Circle0Depth
                u.Circle0Depth = cd.Circle0Depth
                u.Circle0Angle = cd.Circle0Angle
                u.Height = cd.Circle0Angle
                u.Offset = cd.UnderCutOffset
                u.Rotation = cd.AngleAlpha
                u.ParentCavityPortIndex = cd.Free10
                u.Free1 = cd.Free1
                u.Free5 = cd.Free5
                c.Add(u)
            Next
            Return c
        End Function

        ''' <summary>An undercut's centre offset: its Centeroffset value, or Free5 for a virtual undercut.</summary>
        Private ReadOnly Property UnderCutOffset As String
            Get
                If IsVirtual OrElse GetValue("Centeroffset") = "" Then Return Free5
                Return GetValue("Centeroffset")
            End Get
        End Property

        ''' <summary>Marks the structure (IsBuiltInUC) when one of this cavity's undercuts is built in; IsBulitInUC stays the cavity's own.</summary>
        Public Sub PopulateAttachedUCs()
            IsBuiltInUC = False
            For Each u As mUndercutData In GetUndercutsAttachedWithThisCavity()
                If u.IsBuiltInCavity Then IsBuiltInUC = True
            Next
        End Sub

        ''' <summary>
        ''' Copies the cavity into a library cavity (VESTManifold980.Cavity), a slot (CSlot) or an
        ''' undercut (CUnderCut), as the object given asks.
        ''' </summary>
        Public Sub PopulateCavityObject(ByVal Target As Object)
            If TypeOf Target Is VESTManifold980.Cavity Then
                Dim c As VESTManifold980.Cavity = CType(Target, VESTManifold980.Cavity)
                For Each kv As KeyValuePair(Of String, String) In Values
                    c.SetValue(kv.Key, kv.Value)
                Next
                c.ThreadSize1 = ThreadSize : c.ThreadPitch1 = ThreadPitch : c.ThreadCircle1 = ThreadCircle : c.ThreadClass1 = ThreadClass
                c.ThreadSize2 = ThreadSize1 : c.ThreadPitch2 = ThreadPitch1 : c.ThreadCircle2 = ThreadCircle1 : c.ThreadClass2 = ThreadClass1
                For i As Short = 1 To 6
                    c.SetPortFlow(i, GetPortFlow(i))
                    c.SetPortConnectionType(i, GetPortType(i))
                Next
                c.AngleAlpha = AngleAlpha : c.AngleBeta = AngleBeta
                c.IsFootPrint = IsFootPrint : c.IsSunCavity = IsSunCavity : c.IsDimensionedFromThisCav = IsDimensionedFromThisCav
                c.NumberOfPorts = NumberofPorts : c.NumberOfSteps = NumberOfSteps
            ElseIf TypeOf Target Is VESTManifold980.CORing Then
                ' An O-ring groove (VESTORingGroove980): circle 0 holds its outer diameter, depth and
                ' width, Free3 its radius, Free6 its dash number, Free7 "1" for a counterbore.
                Dim o As VESTManifold980.CORing = CType(Target, VESTManifold980.CORing)
                o.ParentCavityID = Free1 : o.ComponentID = ComponentID : o.MachiningID = CavityIDMachining
                o.Diameter = Circle0Dia : o.GrooveDepth = Circle0Depth : o.GrooveWidth = Circle0Angle : o.GrooveRadius = Free3
                o.OringDashNumber = Free6 : o.IsCounterbore = Trim(Free7) = "1"
                o.MachineOperation1 = GetMachineOperation(1) : o.MachineTool1 = GetMachineTool(1) : o.MachineDia1 = GetMachineDia(1) : o.MachineDepth1 = GetMachineDepth(1)
                o.MachineOperation2 = GetMachineOperation(2) : o.MachineTool2 = GetMachineTool(2) : o.MachineDia2 = GetMachineDia(2) : o.MachineDepth2 = GetMachineDepth(2)
            ElseIf TypeOf Target Is VESTManifold980.CMachinedFeature Then
                Dim m As VESTManifold980.CMachinedFeature = CType(Target, VESTManifold980.CMachinedFeature)
                m.ParentCavityID = Free1
                m.ComponentID = ComponentID
                m.MachiningID = CavityIDMachining
                m.NetName = Port1NetName
                m.Diameter = Circle0Dia
                m.Depth = Circle0Depth
                m.Rotation = AngleAlpha
                m.Free9 = Free9
                m.Free10 = Free10
                For i As Short = 1 To 7
                    m.SetMachineOperation(i, GetMachineOperation(i))
                    m.SetMachineTool(i, GetMachineTool(i))
                    m.SetMachineDia(i, GetMachineDia(i))
                    m.SetMachineDepth(i, GetMachineDepth(i))
                Next
                If TypeOf Target Is VESTManifold980.CUnderCut Then
                    Dim u As VESTManifold980.CUnderCut = CType(Target, VESTManifold980.CUnderCut)
                    u.Height = Circle0Angle
                    u.OffsetDistance = UnderCutOffset
                    u.IsBuiltInCavity = UCase(Trim(Free2)) = "TRUE" OrElse Trim(Free2) = "1"
                ElseIf TypeOf Target Is VESTManifold980.CSlot Then
                    Dim s As VESTManifold980.CSlot = CType(Target, VESTManifold980.CSlot)
                    s.Width = Circle0Angle
                    s.IsActive = IsActiveCavity
                    Dim pt As MathPoint = Nothing
                    If CavityCenterModelCord(pt) Then s.SlotCenterModelCord = (New Utility).MathPointToUnitPoint(pt)
                    Dim u As New Utility
                    s.SlotCenterModelCord.X = u.GetValueFromInternalUnit(s.SlotCenterModelCord.X, oLengthUnit)
                    s.SlotCenterModelCord.Y = u.GetValueFromInternalUnit(s.SlotCenterModelCord.Y, oLengthUnit)
                    s.SlotCenterModelCord.Z = u.GetValueFromInternalUnit(s.SlotCenterModelCord.Z, oLengthUnit)
                End If
            End If
        End Sub

        ''' <summary>Copies all of this cavity's data into a structure (to re-create or copy the cavity), its footprint data included.</summary>
        Public Sub CopyDataInStructure(ByRef Target As CCavityStructure, Optional ByVal CopyFootprintData As Boolean = False)
            If Target Is Nothing Then Target = New CCavityStructure
            CopyTo(Target)
            ' A footprint parent keeps its rotation as the name of its angle dimension; the structure takes the angle.
            If FPEnvelopeAngle <> "" Then Target.FPEnvelopeAngle = CStr(GetFootprintRotationAngle())
            Target.AngleAlpha = AngleAlpha
            Target.AngleBeta = AngleBeta
            Dim pt As MathPoint = Nothing
            If CavityCenterModelCord(pt) Then Target.SetCavityCenterModelCord(pt)
            Dim ax As MathVector = Nothing
            If CavityAxis(ax) Then Target.SetCavityAxis(ax)
        End Sub

        ''' <summary>Adds an operation (a counterbore ...) to the cavity in the next slot, and writes it when asked.</summary>
        Public Sub AddOperation(ByVal Operation As AddedOperation, Optional ByVal WriteToPart As Boolean = False)
            SetAddedOperation(NoOfAddedOperation + 1, Operation)
            If WriteToPart Then Update(False)
        End Sub

        Public ReadOnly Property NoOfOperationsAdded As Short
            Get
                Return NoOfAddedOperation
            End Get
        End Property

        ' ---------------------------------------------------------------- geometry

        Private Function MathUtil() As MathUtility
            If swApp Is Nothing Then Return Nothing
            Return CType(swApp.GetMathUtility, MathUtility)
        End Function

        ''' <summary>The model coordinates of the first point of a sketch.</summary>
        Private Function FirstSketchPointInModel(ByVal oSketch As Sketch, ByRef oPoint As MathPoint) As Boolean
            If oSketch Is Nothing OrElse MathUtil() Is Nothing Then Return False
            Dim pts As Object = oSketch.GetSketchPoints2
            If pts Is Nothing Then Return False
            Dim arr() As Object = CType(pts, Object())
            If arr.Length = 0 Then Return False
            Dim sp As SketchPoint = CType(arr(0), SketchPoint)
            Dim d() As Double = {sp.X, sp.Y, sp.Z}
            Dim p As MathPoint = CType(MathUtil.CreatePoint(d), MathPoint)
            oPoint = CType(p.MultiplyTransform(oSketch.ModelToSketchTransform.Inverse), MathPoint)
            Return True
        End Function

        ''' <summary>
        ''' The cavity centre in model coordinates (metres): the placement point on the offset
        ''' plane, or the insertion point on the face when there is no placement sketch.
        ''' </summary>
        Public Overrides Function CavityCenterModelCord(ByRef Center As MathPoint) As Boolean
            Dim o As Sketch = Nothing
            ' A bolt hole of a group: the centre of its hole's rim.
            If oMemberFace IsNot Nothing AndAlso oMemberFace.GetEdges IsNot Nothing AndAlso MathUtil() IsNot Nothing Then
                For Each e As Edge In CType(oMemberFace.GetEdges, Object())
                    Dim c As Object = CType(e.GetCurve, Curve).CircleParams
                    If c Is Nothing Then Continue For
                    Center = CType(MathUtil.CreatePoint(New Double() {c(0), c(1), c(2)}), MathPoint)
                    Return True
                Next
            End If
            If GetCavityOffsetSketch(o) AndAlso FirstSketchPointInModel(o, Center) Then Return True
            If GetCavitySelectionSketch(o) AndAlso FirstSketchPointInModel(o, Center) Then Return True
            ' A Hole Wizard hole is placed by the point of its own sketch.
            If IsAdvanceHoleCavity AndAlso oFeature IsNot Nothing Then
                Dim f As Feature = oFeature.GetFirstSubFeature
                Do While f IsNot Nothing
                    If f.GetTypeName = "ProfileFeature" AndAlso FirstSketchPointInModel(TryCast(f.GetSpecificFeature2, Sketch), Center) Then Return True
                    f = f.GetNextSubFeature
                Loop
            End If
            Return MyBase.CavityCenterModelCord(Center)
        End Function

        ''' <summary>The point where the cavity axis meets the block face (the insertion point).</summary>
        Public Function getCavityCenterPointOnFace(ByVal oMathUtil As MathUtility) As MathPoint
            Dim o As Sketch = Nothing
            Dim pt As MathPoint = Nothing
            If GetCavitySelectionSketch(o) AndAlso FirstSketchPointInModel(o, pt) Then Return pt
            If CavityCenterModelCord(pt) Then Return pt
            Return Nothing
        End Function

        ''' <summary>The footprint parent's centre point (model coordinates).</summary>
        Public Function GetParentCavityCenterPoint(ByVal swApp As SldWorks, ByRef Center As MathPoint) As Boolean
            Dim parent As Feature = Nothing
            If Not GetFootPrintParentCavity(parent) Then Return CavityCenterModelCord(Center)
            Return New CavityData(swApp, parent, oModel, oLengthUnit).CavityCenterModelCord(Center)
        End Function

        ''' <summary>The insertion point (on the face sketch) of the footprint's parent cavity.</summary>
        Public Function GetFPParentCavityCenterSketchPoint(ByRef oPoint As SketchPoint) As Boolean
            Dim parent As Feature = Nothing
            If Not GetFootPrintParentCavity(parent) Then Return GetFPNonParentCavityCenterSketchPoint(oPoint)
            Return New CavityData(swApp, parent, oModel, oLengthUnit).GetFPNonParentCavityCenterSketchPoint(oPoint)
        End Function

        ''' <summary>This cavity's insertion point: the point of its face sketch.</summary>
        Public Function GetFPNonParentCavityCenterSketchPoint(ByRef oPoint As SketchPoint) As Boolean
            Dim o As Sketch = Nothing
            If Not GetCavitySelectionSketch(o) Then Return False
            Dim arr() As Object = CType(o.GetSketchPoints2, Object())
            If arr Is Nothing OrElse arr.Length = 0 Then Return False
            oPoint = CType(arr(0), SketchPoint)
            Return True
        End Function


        ''' <summary>The block face the cavity was put on: the face its insertion sketch lies on.</summary>
        Public Function GetCavityFace(ByRef oFace As Face2) As Boolean
            If oCavityFace Is Nothing Then
                Dim o As Sketch = Nothing
                If GetCavitySelectionSketch(o) Then
                    Dim sk As Sketch = o
                    Dim refType As Integer
                    If sk IsNot Nothing Then oCavityFace = TryCast(sk.GetReferenceEntity(refType), Face2)
                End If
            End If
            ' A footprint member without a selection sketch of its own sits on its footprint's face.
            Dim parent As Feature = Nothing
            If oCavityFace Is Nothing AndAlso IsFootPrint AndAlso FootPrintID <> CavityID AndAlso GetFootPrintParentCavity(parent) Then
                Call New CavityData(swApp, parent, oModel, oLengthUnit).GetCavityFace(oCavityFace)
            End If
            oFace = oCavityFace
            Return oFace IsNot Nothing
        End Function

        Public Function GetCavityFace2(ByRef oFace As Face2) As Boolean
            Return GetCavityFace(oFace)
        End Function

        ''' <summary>The outward normal of the cavity's face; from the insertion sketch's normal when the face is gone.</summary>
        Private Function FaceNormal() As Double()
            Dim f As Face2 = Nothing
            If GetCavityFace(f) Then
                Dim n As Object = f.Normal
                Return New Double() {CDbl(n(0)), CDbl(n(1)), CDbl(n(2))}
            End If
            Dim o As Sketch = Nothing
            If GetCavitySelectionSketch(o) AndAlso MathUtil() IsNot Nothing Then
                Dim t As MathTransform = CType(o.ModelToSketchTransform.Inverse, MathTransform)
                Dim v As MathVector = CType(MathUtil.CreateVector(New Double() {0, 0, 1}), MathVector)
                v = CType(v.MultiplyTransform(t), MathVector)
                Dim a() As Double = CType(v.ArrayData, Double())
                Return New Double() {a(0), a(1), a(2)}
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The cavity axis: the unit vector from the face into the block, tilted from the face's
        ''' normal by beta towards the direction that alpha gives in the placement sketch (alpha
        ''' measured from the sketch's X axis, as CavityByRevolution dimensions it).
        ''' </summary>
        Public Function CavityAxis(ByRef oAxis As MathVector) As Boolean
            Dim n() As Double = FaceNormal()
            If n Is Nothing OrElse MathUtil() Is Nothing Then Return MyBase.GetCavityAxis(oAxis)
            Dim a() As Double = {-n(0), -n(1), -n(2)}
            Dim o As Sketch = Nothing
            Dim beta As Double = AngleBeta * Math.PI / 180, alpha As Double = AngleAlpha * Math.PI / 180
            If beta <> 0 AndAlso GetCavityOffsetSketch(o) Then
                Dim t As MathTransform = CType(o.ModelToSketchTransform.Inverse, MathTransform)
                Dim u() As Double = CType(CType(CType(MathUtil.CreateVector(New Double() {Math.Cos(alpha), Math.Sin(alpha), 0}), MathVector).MultiplyTransform(t), MathVector).ArrayData, Double())
                For i As Integer = 0 To 2
                    a(i) = a(i) * Math.Cos(beta) + u(i) * Math.Sin(beta)
                Next
            End If
            oAxis = CType(MathUtil.CreateVector(a), MathVector)
            Return True
        End Function

        Public Overrides Function GetCavityAxis(ByRef Axis As MathVector) As Boolean
            Return CavityAxis(Axis)
        End Function

        ''' <summary>
        ''' The block face ("A" to "F") the cavity is on, from the face's outward normal:
        ''' +Y A, +Z B, +X E, -X D, -Z F, -Y C (the same test as DecideFaceSide). A copied or
        ''' moved cavity keeps its old face in its structure text, so the stored value serves only
        ''' where the feature gives no face.
        ''' </summary>
        Public Overrides Property FaceLocation As String
            Get
                Dim n() As Double = FaceNormal()
                If n Is Nothing Then Return GetValue("FaceLocation")
                If n(1) > 0.707 Then Return "A"
                If n(2) > 0.707 Then Return "B"
                If n(0) > 0.707 Then Return "E"
                If n(0) < -0.707 Then Return "D"
                If n(2) < -0.707 Then Return "F"
                If n(1) < -0.707 Then Return "C"
                Return ""
            End Get
            Set(ByVal value As String)
                SetValue("FaceLocation", value)
            End Set
        End Property

        ''' <summary>The face as the user sees it; the same as FaceLocation unless set otherwise.</summary>
        Public Overrides Property ApparentFaceLocation As String
            Get
                Dim v As String = GetValue("ApparentFaceLocation")
                If v <> "" Then Return v
                Return FaceLocation
            End Get
            Set(ByVal value As String)
                SetValue("ApparentFaceLocation", value)
            End Set
        End Property

        ''' <summary>The footprint's rotation angle in degrees (the value of its envelope angle dimension).</summary>
        Public Function GetFootprintRotationAngle() As Double
            Dim raw As String = FPEnvelopeAngle
            If raw = "" Then Return 0
            If IsNumeric(raw) Then Return CDbl(raw)
            Dim o As Sketch = Nothing
            If GetCavityOffsetSketch(o) Then
                Dim d As Dimension = TryCast(FindReferencedFeature("PLANEPLACEMENTSKETCH-").Parameter(raw), Dimension)
                If d IsNot Nothing Then Return d.Value
            End If
            Dim parent As Feature = Nothing
            If FootPrintID <> CavityID AndAlso GetFootPrintParentCavity(parent) Then
                Return New CavityData(swApp, parent, oModel, oLengthUnit).GetFootprintRotationAngle
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Sums an angle written as a sum ("30+90", "300-45") and, when Normalize is True, brings it
        ''' into 0 to 360 degrees. Example: "300+90" gives 30.
        ''' </summary>
        Public Function GetCorrectFPEnvelopeAngle(ByVal Angle As Object, Optional ByVal Normalize As Boolean = True) As Double
            Dim s As String = If(Angle Is Nothing, "", CStr(Angle)).Replace(" ", "")
            Dim total As Double = 0
            Dim term As String = ""
            For Each ch As Char In s & "+"
                If (ch = "+"c OrElse ch = "-"c) AndAlso term <> "" AndAlso Not term.EndsWith("E", StringComparison.OrdinalIgnoreCase) Then
                    total += Val(term)
                    term = ""
                End If
                term &= ch
            Next
            If Normalize Then
                total = total Mod 360
                If total < 0 Then total += 360
            End If
            Return total
        End Function

        ''' <summary>The port (1 to 6) whose net is NetName; 0 when none is.</summary>
        Public Function GetPortNumberForNet(ByVal NetName As String, Optional ByVal swApp As SldWorks = Nothing) As Short
            For i As Short = 1 To 6
                If GetPortNetName(i) <> "" AndAlso String.Equals(Trim(GetPortNetName(i)), Trim(NetName), StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Whether the port leaves through the cavity's bottom (along the axis) rather than its side:
        ''' port 1 of a cavity with one port, and ports whose diameter is 0 while their depth is not.
        ''' </summary>
        Public Function IsBottomPort(ByVal PortIndex As Short) As Boolean
            If PortIndex = 1 AndAlso NumberofPorts <= 1 Then Return True
            Return EvaluateText(GetPortDiameter(PortIndex)) = 0 AndAlso EvaluateText(GetPortDepth(PortIndex)) <> 0
        End Function

        ''' <summary>
        ''' The port the face belongs to: the port whose depth range (from the port's depth back by its
        ''' diameter) holds the face's depth below the block face; 1 when none matches.
        ''' </summary>
        Public Function GetPortIndexFromFace(ByVal oFace As Face2) As Integer
            If oFace Is Nothing OrElse NumberofPorts <= 1 Then Return 1
            Dim c As MathPoint = Nothing
            Dim ax As MathVector = Nothing
            If Not (CavityCenterModelCord(c) AndAlso CavityAxis(ax)) Then Return 1
            Dim box As Object = oFace.GetBox
            Dim mid() As Double = {(box(0) + box(3)) / 2, (box(1) + box(4)) / 2, (box(2) + box(5)) / 2}
            Dim cc() As Double = CType(c.ArrayData, Double()), a() As Double = CType(ax.ArrayData, Double())
            Dim depth As Double = (mid(0) - cc(0)) * a(0) + (mid(1) - cc(1)) * a(1) + (mid(2) - cc(2)) * a(2)
            depth = (New Utility).GetValueFromInternalUnit(depth, oLengthUnit)
            For i As Short = 1 To CShort(Math.Min(6, NumberofPorts))
                Dim pDepth As Double = EvaluateText(GetPortDepth(i))
                Dim pDia As Double = EvaluateText(GetPortDiameter(i))
                If depth <= pDepth + 0.0001 AndAlso depth >= pDepth - pDia - 0.0001 Then Return i
            Next
            Return 1
        End Function

        ''' <summary>Whether the cavity could be made with an angle (beta) other than 90 degrees: a revolved, non-footprint cavity.</summary>
        Public ReadOnly Property IsAngleTypePossible As Boolean
            Get
                Return Not IsAdvanceHoleCavity AndAlso Not IsVirtual AndAlso Not IsFootPrint
            End Get
        End Property

        ' ---------------------------------------------------------------- moving and turning

        ''' <summary>
        ''' Moves the cavity so that its centre is NewCenter (model coordinates): the insertion
        ''' point on the face sketch and the placement point on the offset sketch move with it. The
        ''' parent of a footprint moves the footprint's reference sketch with it, to which the
        ''' points of its cavities and bolt holes are tied. What is tied to the cavity (its
        ''' footprint's members, its undercuts, slots and grooves) follows on the rebuild.
        ''' </summary>
        Public Function MoveCavity(ByVal NewCenter As MathPoint, Optional ByVal IsSunCavity As Boolean = False) As Boolean
            If NewCenter Is Nothing Then Return False
            Dim moved As Boolean = False
            Dim fp As Sketch = Nothing, old As MathPoint = Nothing
            If oModel IsNot Nothing AndAlso IsFootPrint AndAlso FootPrintID = CavityID AndAlso GetReferencedSketch("FOOTPRINTREFFEATUREID-", fp) AndAlso CavityCenterModelCord(old) Then
                Dim a() As Double = CType(CType(old.MultiplyTransform(fp.ModelToSketchTransform), MathPoint).ArrayData, Double())
                Dim b() As Double = CType(CType(NewCenter.MultiplyTransform(fp.ModelToSketchTransform), MathPoint).ArrayData, Double())
                Dim skf As Feature = fp
                oModel.ClearSelection2(True)
                skf.Select2(False, 0)
                oModel.EditSketch()
                oModel.SketchModifyTranslate(a(0), a(1), b(0), b(1))
                oModel.InsertSketch2(True)
                moved = True
            End If
            For Each prefix As String In {"Cavity-ID-", "PLANEPLACEMENTSKETCH-"}
                Dim o As Sketch = Nothing
                If GetReferencedSketch(prefix, o) Then
                    Dim sk As Sketch = o
                    If sk IsNot Nothing Then
                        Dim arr() As Object = CType(sk.GetSketchPoints2, Object())
                        If arr IsNot Nothing AndAlso arr.Length > 0 Then
                            Dim p As MathPoint = CType(NewCenter.MultiplyTransform(sk.ModelToSketchTransform), MathPoint)
                            Dim d() As Double = CType(p.ArrayData, Double())
                            CType(arr(0), SketchPoint).SetCoords(d(0), d(1), 0)
                            moved = True
                        End If
                    End If
                End If
            Next
            If moved AndAlso oModel IsNot Nothing Then oModel.EditRebuild3()
            Return moved
        End Function

        Public Function MoveCavityV2(ByVal NewCenter As MathPoint, Optional ByVal IsSunCavity As Boolean = False) As Boolean
            Return MoveCavity(NewCenter, IsSunCavity)
        End Function

        ''' <summary>
        ''' Moves a whole footprint so that this member's centre lands on NewCenter: every cavity of
        ''' the footprint moves by the same offset (those tied to the parent follow it; the others
        ''' are moved one by one).
        ''' </summary>
        Public Function MoveFootprintUsingChildCavity(ByVal NewCenter As MathPoint, Optional ByVal IsSunCavity As Boolean = False) As Boolean
            Dim old As MathPoint = Nothing
            If NewCenter Is Nothing OrElse Not CavityCenterModelCord(old) Then Return False
            Dim n() As Double = CType(NewCenter.ArrayData, Double()), o() As Double = CType(old.ArrayData, Double())
            Dim members As New Collection
            GetAllCavitiesOfFootprint(members)
            If members.Count = 0 Then Return MoveCavity(NewCenter, IsSunCavity)
            Dim targets As New List(Of KeyValuePair(Of CavityData, Double()))
            For Each f As Feature In members
                Dim cd As New CavityData(swApp, f, oModel, oLengthUnit)
                Dim c As MathPoint = Nothing
                If cd.CavityCenterModelCord(c) Then
                    Dim a() As Double = CType(c.ArrayData, Double())
                    targets.Add(New KeyValuePair(Of CavityData, Double())(cd, New Double() {a(0) + n(0) - o(0), a(1) + n(1) - o(1), a(2) + n(2) - o(2)}))
                End If
            Next
            Dim ok As Boolean = True
            For Each t As KeyValuePair(Of CavityData, Double()) In targets
                Dim c As MathPoint = Nothing
                If t.Key.CavityCenterModelCord(c) Then
                    Dim a() As Double = CType(c.ArrayData, Double())
                    If Math.Abs(a(0) - t.Value(0)) + Math.Abs(a(1) - t.Value(1)) + Math.Abs(a(2) - t.Value(2)) < 0.000000001 Then Continue For
                End If
                ok = t.Key.MoveCavity(CType(MathUtil.CreatePoint(t.Value), MathPoint), t.Key.IsSunCavity) AndAlso ok
            Next
            Return ok
        End Function

        ''' <summary>
        ''' Turns a footprint of a virtual cavity: the parent's and each member's stored structure
        ''' takes the new envelope angle from the structures given.
        ''' </summary>
        Public Sub RotateFootprint(ByVal ParentStructure As CCavityStructure, ByVal MemberStructures As Object)
            Dim all As New List(Of CCavityStructure)
            If ParentStructure IsNot Nothing Then all.Add(ParentStructure)
            If MemberStructures IsNot Nothing Then
                For Each s As Object In CType(MemberStructures, IEnumerable)
                    If TypeOf s Is CCavityStructure Then all.Add(CType(s, CCavityStructure))
                Next
            End If
            For Each cd As CavityData In AllCavities()
                For Each s As CCavityStructure In all
                    If String.Equals(cd.CavityID, s.CavityID, StringComparison.OrdinalIgnoreCase) Then
                        cd.FPEnvelopeAngle = s.FPEnvelopeAngle
                        cd.Update(False)
                    End If
                Next
            Next
            If oModel IsNot Nothing Then oModel.EditRebuild3()
        End Sub

        ''' <summary>A size laid out for 96 dpi scaled to the form's screen resolution.</summary>
        Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal oForm As Control) As Double
            If oForm Is Nothing Then Return Value
            Using g As Graphics = oForm.CreateGraphics
                Return Value * g.DpiX / 96.0
            End Using
        End Function

    End Class

    ''' <summary>A cavity structure as these classes pass it around.</summary>
    Public Class CavityStructure
        Inherits CCavityStructure
    End Class

End Namespace
