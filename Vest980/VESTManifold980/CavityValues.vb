' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Namespace VESTManifold980

    ''' <summary>
    ''' The text values that a library cavity (Cavity) and a cavity structure (CCavityStructure) both
    ''' carry, kept by name as the library and the cavity attribute give them.
    ''' </summary>
    Public MustInherit Class CavityValues

        ''' <summary>
        ''' Holds every value under its key, and keys are compared without regard to case, so
        ''' "cavityid" and "CavityID" name the same entry and a later write under either spelling
        ''' replaces the earlier one. Each instance gets its own dictionary. ReadOnly fixes only the
        ''' reference, so derived classes can still add, replace or remove entries through it. A key
        ''' that was never written is simply absent rather than stored as empty.
        ''' </summary>
        Protected ReadOnly Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Returns the stored text for Key, or "" when the key is absent or maps to Nothing, so
        ''' callers never receive Nothing from here. An empty result therefore cannot tell a
        ''' never-written key from one written as empty, because both read back the same. Key must
        ''' not be Nothing, since the dictionary lookup rejects a null key. The keys built in this
        ''' class are literals or concatenations, so they are never null.
        ''' </summary>
        Protected Function GetValue(ByVal Key As String) As String
            Dim v As String = Nothing
            ' TryGetValue leaves v as Nothing on a miss. The second test also covers an entry that
            ' holds Nothing, which can only come from code writing Values directly, because
            ' SetValue never stores Nothing.
            If Values.TryGetValue(Key, v) AndAlso v IsNot Nothing Then Return v
            Return ""
        End Function

        ''' <summary>
        ''' Stores Value as text under Key, replacing any earlier entry whose key matches regardless
        ''' of case. Taking Object lets the indexed setters further down pass numbers or database
        ''' field values straight through without converting them first. Protected Friend makes it
        ''' reachable from derived classes and from code in the same assembly.
        ''' </summary>
        Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As Object)
            ' A missing value and a database null (DBNull.Value, as read from a data row or
            ' reader) are both stored as "". Afterwards they read back exactly like a value that
            ' was never set.
            If Value Is Nothing OrElse IsDBNull(Value) Then
                Values(Key) = ""
            Else
                ' CStr applies the usual VB conversions. A Boolean becomes "True" or "False", and
                ' a number is formatted with the current culture, so SetCircleDia(3, 12.5) stores
                ' "12.5" under a culture with a period decimal separator but "12,5" under one with
                ' a comma. An object that CStr cannot convert raises InvalidCastException before
                ' the assignment, so the entry keeps its old value.
                Values(Key) = CStr(Value)
            End If
        End Sub

        ''' <summary>
        ''' Each property from here on wraps one dictionary key: the getter reads through GetValue
        ''' and the setter writes through SetValue. Nothing is parsed or checked, so any text is
        ''' kept as given, including non-numeric text in a dimension field. Setting a property to
        ''' Nothing stores "" and reads back as "".
        ''' </summary>
        Public Property CavityID As String
            Get
                ' Reads the entry that any code filling the dictionary writes under "CavityID".
                ' Because keys ignore case, a source that spells it "CAVITYID" still lands here.
                Return GetValue("CavityID")
            End Get
            Set(ByVal value As String)
                SetValue("CavityID", value)
            End Set
        End Property
        Public Property CavityIDMachining As String
            Get
                ' This is a separate key from CavityID, so writing one never changes the other,
                ' and nothing keeps the two in step.
                Return GetValue("CavityIDMachining")
            End Get
            Set(ByVal value As String)
                SetValue("CavityIDMachining", value)
            End Set
        End Property
        Public Property CavityName As String
            Get
                ' Plain text is returned as stored, with no trimming, so leading or trailing
                ' spaces from the source survive.
                Return GetValue("CavityName")
            End Get
            Set(ByVal value As String)
                SetValue("CavityName", value)
            End Set
        End Property
        Public Property CavityType As String
            Get
                ' The type is kept as free text. Comparisons against it elsewhere are ordinary
                ' string comparisons, not the case-insensitive key matching used inside the
                ' dictionary.
                Return GetValue("CavityType")
            End Get
            Set(ByVal value As String)
                SetValue("CavityType", value)
            End Set
        End Property
        Public Property CavityXDim As String
            Get
                ' The X and Y dimensions stay text. A caller that needs a number must parse the
                ' value itself and handle "" for an unset dimension.
                Return GetValue("CavityXDim")
            End Get
            Set(ByVal value As String)
                SetValue("CavityXDim", value)
            End Set
        End Property
        Public Property CavityYDim As String
            Get
                Return GetValue("CavityYDim")
            End Get
            Set(ByVal value As String)
                SetValue("CavityYDim", value)
            End Set
        End Property
        Public Property ComponentID As String
            Get
                Return GetValue("ComponentID")
            End Get
            Set(ByVal value As String)
                SetValue("ComponentID", value)
            End Set
        End Property
        Public Property EnvelopDimensions As String
            Get
                ' The key keeps the spelling "EnvelopDimensions" exactly. A writer using any other
                ' spelling creates a separate entry that this property never reads, although
                ' differences of case alone still match.
                Return GetValue("EnvelopDimensions")
            End Get
            Set(ByVal value As String)
                SetValue("EnvelopDimensions", value)
            End Set
        End Property
        Public Property FootPrintOEMName As String
            Get
                ' An empty result means either an empty source value or no value at all, because
                ' GetValue maps both to "".
                Return GetValue("FootPrintOEMName")
            End Get
            Set(ByVal value As String)
                SetValue("FootPrintOEMName", value)
            End Set
        End Property
        Public Property InsertionDepth As String
            Get
                ' Depth values are held as text like the other dimensions; no unit is attached or
                ' converted here.
                Return GetValue("InsertionDepth")
            End Get
            Set(ByVal value As String)
                SetValue("InsertionDepth", value)
            End Set
        End Property
        Public Property LibraryName As String
            Get
                Return GetValue("LibraryName")
            End Get
            Set(ByVal value As String)
                SetValue("LibraryName", value)
            End Set
        End Property
        Public Property LSCircleNumber As String
            Get
                ' The name suggests a number, but the value is still stored and returned as text,
                ' "" when unset.
                Return GetValue("LSCircleNumber")
            End Get
            Set(ByVal value As String)
                SetValue("LSCircleNumber", value)
            End Set
        End Property
        Public Property LSDepth As String
            Get
                ' LSDepth has its own key. Nothing here relates it to MinLSDepth or MaxLSDepth.
                Return GetValue("LSDepth")
            End Get
            Set(ByVal value As String)
                SetValue("LSDepth", value)
            End Set
        End Property
        Public Property MaxCircle12Dia As String
            Get
                ' MaxCircle12Dia has its own key "MaxCircle12Dia", distinct from the "CircleDia12"
                ' entry behind Circle12Dia, so setting one leaves the other untouched.
                Return GetValue("MaxCircle12Dia")
            End Get
            Set(ByVal value As String)
                SetValue("MaxCircle12Dia", value)
            End Set
        End Property
        Public Property MaxLSDepth As String
            Get
                ' MaxLSDepth and MinLSDepth are stored independently. Nothing checks that the
                ' minimum is not above the maximum.
                Return GetValue("MaxLSDepth")
            End Get
            Set(ByVal value As String)
                SetValue("MaxLSDepth", value)
            End Set
        End Property
        Public Property MaxPressure As String
            Get
                ' Held as text, so ordering or limit checks against it must parse it first. A
                ' string comparison of "90" and "100" would put "100" first.
                Return GetValue("MaxPressure")
            End Get
            Set(ByVal value As String)
                SetValue("MaxPressure", value)
            End Set
        End Property
        Public Property MinLSDepth As String
            Get
                Return GetValue("MinLSDepth")
            End Get
            Set(ByVal value As String)
                SetValue("MinLSDepth", value)
            End Set
        End Property
        Public Property PlugHeadHeight As String
            Get
                Return GetValue("PlugHeadHeight")
            End Get
            Set(ByVal value As String)
                SetValue("PlugHeadHeight", value)
            End Set
        End Property
        ''' <summary>Whether the cavity is a plug port, read as a Boolean; Nothing when unset, which its callers test first.</summary>
        Public Property PlugPort As String
            Get
                Dim v As String = GetValue("PlugPort")
                ' An empty stored value comes back as Nothing here, whether it was never set, set
                ' to Nothing, or set from a database null. This is the only getter in the class
                ' that can return Nothing, so code that compares or parses it must test for
                ' Nothing first. Any non-empty text, such as "True", is returned unchanged.
                Return If(v = "", Nothing, v)
            End Get
            Set(ByVal value As String)
                ' Setting "" or Nothing makes the getter return Nothing again on the next read.
                SetValue("PlugPort", value)
            End Set
        End Property
        Public Property PortApplicationName As String
            Get
                ' Returned as stored; "" when absent.
                Return GetValue("PortApplicationName")
            End Get
            Set(ByVal value As String)
                SetValue("PortApplicationName", value)
            End Set
        End Property
        Public Property Step0Angle As String
            Get
                ' The Step0 keys put the index in the middle ("Step0Angle", "Step0Depth",
                ' "Step0Dia"), unlike the Circle entries further down, whose keys end with the
                ' index.
                Return GetValue("Step0Angle")
            End Get
            Set(ByVal value As String)
                SetValue("Step0Angle", value)
            End Set
        End Property
        Public Property Step0Depth As String
            Get
                Return GetValue("Step0Depth")
            End Get
            Set(ByVal value As String)
                SetValue("Step0Depth", value)
            End Set
        End Property
        Public Property Step0Dia As String
            Get
                Return GetValue("Step0Dia")
            End Get
            Set(ByVal value As String)
                SetValue("Step0Dia", value)
            End Set
        End Property
        Public Property ThreadCircle1 As String
            Get
                ' The Thread entries are each a single fixed key ending in 1; no indexed method in
                ' this class builds these keys.
                Return GetValue("ThreadCircle1")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadCircle1", value)
            End Set
        End Property
        Public Property ThreadClass1 As String
            Get
                Return GetValue("ThreadClass1")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadClass1", value)
            End Set
        End Property
        Public Property ThreadPitch1 As String
            Get
                Return GetValue("ThreadPitch1")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadPitch1", value)
            End Set
        End Property
        Public Property ThreadSize1 As String
            Get
                Return GetValue("ThreadSize1")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadSize1", value)
            End Set
        End Property
        Public Property Free1 As String
            Get
                ' Free1 through Free10 are general text entries keyed "Free1" to "Free10". Nothing
                ' in this class gives them meaning or validates them.
                Return GetValue("Free1")
            End Get
            Set(ByVal value As String)
                SetValue("Free1", value)
            End Set
        End Property
        Public Property Free2 As String
            Get
                Return GetValue("Free2")
            End Get
            Set(ByVal value As String)
                SetValue("Free2", value)
            End Set
        End Property
        Public Property Free3 As String
            Get
                Return GetValue("Free3")
            End Get
            Set(ByVal value As String)
                SetValue("Free3", value)
            End Set
        End Property
        Public Property Free4 As String
            Get
                Return GetValue("Free4")
            End Get
            Set(ByVal value As String)
                SetValue("Free4", value)
            End Set
        End Property
        Public Property Free5 As String
            Get
                Return GetValue("Free5")
            End Get
            Set(ByVal value As String)
                SetValue("Free5", value)
            End Set
        End Property
        Public Property Free6 As String
            Get
                Return GetValue("Free6")
            End Get
            Set(ByVal value As String)
                SetValue("Free6", value)
            End Set
        End Property
        Public Property Free7 As String
            Get
                Return GetValue("Free7")
            End Get
            Set(ByVal value As String)
                SetValue("Free7", value)
            End Set
        End Property
        Public Property Free8 As String
            Get
                Return GetValue("Free8")
            End Get
            Set(ByVal value As String)
                SetValue("Free8", value)
            End Set
        End Property
        Public Property Free9 As String
            Get
                Return GetValue("Free9")
            End Get
            Set(ByVal value As String)
                SetValue("Free9", value)
            End Set
        End Property
        Public Property Free10 As String
            Get
                Return GetValue("Free10")
            End Get
            Set(ByVal value As String)
                SetValue("Free10", value)
            End Set
        End Property
        Public Property Port1NetName As String
            Get
                ' Port keys follow the pattern "Port" + index + field, which is the same pattern
                ' GetPortNetName, SetPortNetName, GetPortDepth and SetPortDepth build. For
                ' example, after SetPortNetName(1, "A"), this property returns "A".
                Return GetValue("Port1NetName")
            End Get
            Set(ByVal value As String)
                SetValue("Port1NetName", value)
            End Set
        End Property
        Public Property Port1Diameter As String
            Get
                ' Diameter keys for ports 1 to 6 are built only by these fixed properties. The
                ' indexed methods at the end of the class build keys for net name, depth,
                ' connecting cavity and flow.
                Return GetValue("Port1Diameter")
            End Get
            Set(ByVal value As String)
                SetValue("Port1Diameter", value)
            End Set
        End Property
        Public Property Port1Depth As String
            Get
                Return GetValue("Port1Depth")
            End Get
            Set(ByVal value As String)
                SetValue("Port1Depth", value)
            End Set
        End Property
        Public Property Port2NetName As String
            Get
                Return GetValue("Port2NetName")
            End Get
            Set(ByVal value As String)
                SetValue("Port2NetName", value)
            End Set
        End Property
        Public Property Port2Diameter As String
            Get
                Return GetValue("Port2Diameter")
            End Get
            Set(ByVal value As String)
                SetValue("Port2Diameter", value)
            End Set
        End Property
        Public Property Port2Depth As String
            Get
                Return GetValue("Port2Depth")
            End Get
            Set(ByVal value As String)
                SetValue("Port2Depth", value)
            End Set
        End Property
        Public Property Port3NetName As String
            Get
                Return GetValue("Port3NetName")
            End Get
            Set(ByVal value As String)
                SetValue("Port3NetName", value)
            End Set
        End Property
        Public Property Port3Diameter As String
            Get
                Return GetValue("Port3Diameter")
            End Get
            Set(ByVal value As String)
                SetValue("Port3Diameter", value)
            End Set
        End Property
        Public Property Port3Depth As String
            Get
                Return GetValue("Port3Depth")
            End Get
            Set(ByVal value As String)
                SetValue("Port3Depth", value)
            End Set
        End Property
        Public Property Port4NetName As String
            Get
                Return GetValue("Port4NetName")
            End Get
            Set(ByVal value As String)
                SetValue("Port4NetName", value)
            End Set
        End Property
        Public Property Port4Diameter As String
            Get
                Return GetValue("Port4Diameter")
            End Get
            Set(ByVal value As String)
                SetValue("Port4Diameter", value)
            End Set
        End Property
        Public Property Port4Depth As String
            Get
                Return GetValue("Port4Depth")
            End Get
            Set(ByVal value As String)
                SetValue("Port4Depth", value)
            End Set
        End Property
        Public Property Port5NetName As String
            Get
                Return GetValue("Port5NetName")
            End Get
            Set(ByVal value As String)
                SetValue("Port5NetName", value)
            End Set
        End Property
        Public Property Port5Diameter As String
            Get
                Return GetValue("Port5Diameter")
            End Get
            Set(ByVal value As String)
                SetValue("Port5Diameter", value)
            End Set
        End Property
        Public Property Port5Depth As String
            Get
                Return GetValue("Port5Depth")
            End Get
            Set(ByVal value As String)
                SetValue("Port5Depth", value)
            End Set
        End Property
        Public Property Port6NetName As String
            Get
                ' Port 6 is the highest port with a fixed property. An indexed call with 7 or more
                ' writes a key such as "Port7NetName", which only the indexed getters read back.
                Return GetValue("Port6NetName")
            End Get
            Set(ByVal value As String)
                SetValue("Port6NetName", value)
            End Set
        End Property
        Public Property Port6Diameter As String
            Get
                Return GetValue("Port6Diameter")
            End Get
            Set(ByVal value As String)
                SetValue("Port6Diameter", value)
            End Set
        End Property
        Public Property Port6Depth As String
            Get
                Return GetValue("Port6Depth")
            End Get
            Set(ByVal value As String)
                SetValue("Port6Depth", value)
            End Set
        End Property
        Public Property MachineOperation1 As String
            Get
                ' Machine entries use keys like "MachineOperation1". GetMachineOperation(1) and
                ' SetMachineOperation(1, ...) touch this same entry, so the fixed property and the
                ' indexed method are two views of one value.
                Return GetValue("MachineOperation1")
            End Get
            Set(ByVal value As String)
                SetValue("MachineOperation1", value)
            End Set
        End Property
        Public Property MachineTool1 As String
            Get
                Return GetValue("MachineTool1")
            End Get
            Set(ByVal value As String)
                SetValue("MachineTool1", value)
            End Set
        End Property
        Public Property MachineDia1 As String
            Get
                ' Read here and by GetMachineDia(1), since both build the key "MachineDia1".
                Return GetValue("MachineDia1")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDia1", value)
            End Set
        End Property
        Public Property MachineDepth1 As String
            Get
                Return GetValue("MachineDepth1")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDepth1", value)
            End Set
        End Property
        Public Property MachineOperation2 As String
            Get
                Return GetValue("MachineOperation2")
            End Get
            Set(ByVal value As String)
                SetValue("MachineOperation2", value)
            End Set
        End Property
        Public Property MachineTool2 As String
            Get
                Return GetValue("MachineTool2")
            End Get
            Set(ByVal value As String)
                SetValue("MachineTool2", value)
            End Set
        End Property
        Public Property MachineDia2 As String
            Get
                Return GetValue("MachineDia2")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDia2", value)
            End Set
        End Property
        Public Property MachineDepth2 As String
            Get
                Return GetValue("MachineDepth2")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDepth2", value)
            End Set
        End Property
        Public Property MachineOperation3 As String
            Get
                Return GetValue("MachineOperation3")
            End Get
            Set(ByVal value As String)
                SetValue("MachineOperation3", value)
            End Set
        End Property
        Public Property MachineTool3 As String
            Get
                Return GetValue("MachineTool3")
            End Get
            Set(ByVal value As String)
                SetValue("MachineTool3", value)
            End Set
        End Property
        Public Property MachineDia3 As String
            Get
                Return GetValue("MachineDia3")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDia3", value)
            End Set
        End Property
        Public Property MachineDepth3 As String
            Get
                Return GetValue("MachineDepth3")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDepth3", value)
            End Set
        End Property
        Public Property MachineOperation4 As String
            Get
                Return GetValue("MachineOperation4")
            End Get
            Set(ByVal value As String)
                SetValue("MachineOperation4", value)
            End Set
        End Property
        Public Property MachineTool4 As String
            Get
                Return GetValue("MachineTool4")
            End Get
            Set(ByVal value As String)
                SetValue("MachineTool4", value)
            End Set
        End Property
        Public Property MachineDia4 As String
            Get
                Return GetValue("MachineDia4")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDia4", value)
            End Set
        End Property
        Public Property MachineDepth4 As String
            Get
                Return GetValue("MachineDepth4")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDepth4", value)
            End Set
        End Property
        Public Property MachineOperation5 As String
            Get
                Return GetValue("MachineOperation5")
            End Get
            Set(ByVal value As String)
                SetValue("MachineOperation5", value)
            End Set
        End Property
        Public Property MachineTool5 As String
            Get
                Return GetValue("MachineTool5")
            End Get
            Set(ByVal value As String)
                SetValue("MachineTool5", value)
            End Set
        End Property
        Public Property MachineDia5 As String
            Get
                Return GetValue("MachineDia5")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDia5", value)
            End Set
        End Property
        Public Property MachineDepth5 As String
            Get
                Return GetValue("MachineDepth5")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDepth5", value)
            End Set
        End Property
        Public Property MachineOperation6 As String
            Get
                Return GetValue("MachineOperation6")
            End Get
            Set(ByVal value As String)
                SetValue("MachineOperation6", value)
            End Set
        End Property
        Public Property MachineTool6 As String
            Get
                Return GetValue("MachineTool6")
            End Get
            Set(ByVal value As String)
                SetValue("MachineTool6", value)
            End Set
        End Property
        Public Property MachineDia6 As String
            Get
                Return GetValue("MachineDia6")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDia6", value)
            End Set
        End Property
        Public Property MachineDepth6 As String
            Get
                Return GetValue("MachineDepth6")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDepth6", value)
            End Set
        End Property
        Public Property MachineOperation7 As String
            Get
                ' Index 7 is the highest machine step with fixed properties.
                ' SetMachineOperation(8, x) stores "MachineOperation8", which only
                ' GetMachineOperation(8) reads back.
                Return GetValue("MachineOperation7")
            End Get
            Set(ByVal value As String)
                SetValue("MachineOperation7", value)
            End Set
        End Property
        Public Property MachineTool7 As String
            Get
                Return GetValue("MachineTool7")
            End Get
            Set(ByVal value As String)
                SetValue("MachineTool7", value)
            End Set
        End Property
        Public Property MachineDia7 As String
            Get
                Return GetValue("MachineDia7")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDia7", value)
            End Set
        End Property
        Public Property MachineDepth7 As String
            Get
                Return GetValue("MachineDepth7")
            End Get
            Set(ByVal value As String)
                SetValue("MachineDepth7", value)
            End Set
        End Property
        Public Property ORing1CavityDia As String
            Get
                ' The O-ring entries for 1 to 10 each have cavity diameter, width and depth keys
                ' such as "ORing1Width". Only these fixed properties build these keys, and nothing
                ' here relates them to each other or to the circle entries.
                Return GetValue("ORing1CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing1CavityDia", value)
            End Set
        End Property
        Public Property ORing1Width As String
            Get
                Return GetValue("ORing1Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing1Width", value)
            End Set
        End Property
        Public Property ORing1Depth As String
            Get
                Return GetValue("ORing1Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing1Depth", value)
            End Set
        End Property
        Public Property ORing2CavityDia As String
            Get
                Return GetValue("ORing2CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing2CavityDia", value)
            End Set
        End Property
        Public Property ORing2Width As String
            Get
                Return GetValue("ORing2Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing2Width", value)
            End Set
        End Property
        Public Property ORing2Depth As String
            Get
                Return GetValue("ORing2Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing2Depth", value)
            End Set
        End Property
        Public Property ORing3CavityDia As String
            Get
                Return GetValue("ORing3CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing3CavityDia", value)
            End Set
        End Property
        Public Property ORing3Width As String
            Get
                Return GetValue("ORing3Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing3Width", value)
            End Set
        End Property
        Public Property ORing3Depth As String
            Get
                Return GetValue("ORing3Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing3Depth", value)
            End Set
        End Property
        Public Property ORing4CavityDia As String
            Get
                Return GetValue("ORing4CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing4CavityDia", value)
            End Set
        End Property
        Public Property ORing4Width As String
            Get
                Return GetValue("ORing4Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing4Width", value)
            End Set
        End Property
        Public Property ORing4Depth As String
            Get
                Return GetValue("ORing4Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing4Depth", value)
            End Set
        End Property
        Public Property ORing5CavityDia As String
            Get
                Return GetValue("ORing5CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing5CavityDia", value)
            End Set
        End Property
        Public Property ORing5Width As String
            Get
                Return GetValue("ORing5Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing5Width", value)
            End Set
        End Property
        Public Property ORing5Depth As String
            Get
                Return GetValue("ORing5Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing5Depth", value)
            End Set
        End Property
        Public Property ORing6CavityDia As String
            Get
                Return GetValue("ORing6CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing6CavityDia", value)
            End Set
        End Property
        Public Property ORing6Width As String
            Get
                Return GetValue("ORing6Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing6Width", value)
            End Set
        End Property
        Public Property ORing6Depth As String
            Get
                Return GetValue("ORing6Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing6Depth", value)
            End Set
        End Property
        Public Property ORing7CavityDia As String
            Get
                Return GetValue("ORing7CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing7CavityDia", value)
            End Set
        End Property
        Public Property ORing7Width As String
            Get
                Return GetValue("ORing7Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing7Width", value)
            End Set
        End Property
        Public Property ORing7Depth As String
            Get
                Return GetValue("ORing7Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing7Depth", value)
            End Set
        End Property
        Public Property ORing8CavityDia As String
            Get
                Return GetValue("ORing8CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing8CavityDia", value)
            End Set
        End Property
        Public Property ORing8Width As String
            Get
                Return GetValue("ORing8Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing8Width", value)
            End Set
        End Property
        Public Property ORing8Depth As String
            Get
                Return GetValue("ORing8Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing8Depth", value)
            End Set
        End Property
        Public Property ORing9CavityDia As String
            Get
                Return GetValue("ORing9CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing9CavityDia", value)
            End Set
        End Property
        Public Property ORing9Width As String
            Get
                Return GetValue("ORing9Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing9Width", value)
            End Set
        End Property
        Public Property ORing9Depth As String
            Get
                Return GetValue("ORing9Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing9Depth", value)
            End Set
        End Property
        Public Property ORing10CavityDia As String
            Get
                ' Whole keys are compared, so "ORing10CavityDia" and "ORing1CavityDia" stay
                ' separate entries even though one name starts with the other.
                Return GetValue("ORing10CavityDia")
            End Get
            Set(ByVal value As String)
                SetValue("ORing10CavityDia", value)
            End Set
        End Property
        Public Property ORing10Width As String
            Get
                Return GetValue("ORing10Width")
            End Get
            Set(ByVal value As String)
                SetValue("ORing10Width", value)
            End Set
        End Property
        Public Property ORing10Depth As String
            Get
                Return GetValue("ORing10Depth")
            End Get
            Set(ByVal value As String)
                SetValue("ORing10Depth", value)
            End Set
        End Property
        Public Property Circle0Dia As String
            Get
                ' The property name puts the index before the field, but the key puts it after
                ' ("CircleDia0"). This matches the keys SetCircleDia, SetCircleDepth and
                ' SetCircleAngle build, so this getter reads back what SetCircleDia(0, value)
                ' wrote. A key spelled "Circle0Dia" would be a different entry that no property
                ' reads.
                Return GetValue("CircleDia0")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia0", value)
            End Set
        End Property
        Public Property Circle0Depth As String
            Get
                Return GetValue("CircleDepth0")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth0", value)
            End Set
        End Property
        Public Property Circle0Angle As String
            Get
                ' Angles are text like the rest. No unit is implied or converted here.
                Return GetValue("CircleAngle0")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle0", value)
            End Set
        End Property
        Public Property Circle1Dia As String
            Get
                Return GetValue("CircleDia1")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia1", value)
            End Set
        End Property
        Public Property Circle1Depth As String
            Get
                Return GetValue("CircleDepth1")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth1", value)
            End Set
        End Property
        Public Property Circle1Angle As String
            Get
                Return GetValue("CircleAngle1")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle1", value)
            End Set
        End Property
        Public Property Circle2Dia As String
            Get
                Return GetValue("CircleDia2")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia2", value)
            End Set
        End Property
        Public Property Circle2Depth As String
            Get
                Return GetValue("CircleDepth2")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth2", value)
            End Set
        End Property
        Public Property Circle2Angle As String
            Get
                Return GetValue("CircleAngle2")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle2", value)
            End Set
        End Property
        Public Property Circle3Dia As String
            Get
                Return GetValue("CircleDia3")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia3", value)
            End Set
        End Property
        Public Property Circle3Depth As String
            Get
                Return GetValue("CircleDepth3")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth3", value)
            End Set
        End Property
        Public Property Circle3Angle As String
            Get
                Return GetValue("CircleAngle3")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle3", value)
            End Set
        End Property
        Public Property Circle4Dia As String
            Get
                Return GetValue("CircleDia4")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia4", value)
            End Set
        End Property
        Public Property Circle4Depth As String
            Get
                Return GetValue("CircleDepth4")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth4", value)
            End Set
        End Property
        Public Property Circle4Angle As String
            Get
                Return GetValue("CircleAngle4")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle4", value)
            End Set
        End Property
        Public Property Circle5Dia As String
            Get
                Return GetValue("CircleDia5")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia5", value)
            End Set
        End Property
        Public Property Circle5Depth As String
            Get
                Return GetValue("CircleDepth5")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth5", value)
            End Set
        End Property
        Public Property Circle5Angle As String
            Get
                Return GetValue("CircleAngle5")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle5", value)
            End Set
        End Property
        Public Property Circle6Dia As String
            Get
                Return GetValue("CircleDia6")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia6", value)
            End Set
        End Property
        Public Property Circle6Depth As String
            Get
                Return GetValue("CircleDepth6")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth6", value)
            End Set
        End Property
        Public Property Circle6Angle As String
            Get
                Return GetValue("CircleAngle6")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle6", value)
            End Set
        End Property
        Public Property Circle7Dia As String
            Get
                Return GetValue("CircleDia7")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia7", value)
            End Set
        End Property
        Public Property Circle7Depth As String
            Get
                Return GetValue("CircleDepth7")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth7", value)
            End Set
        End Property
        Public Property Circle7Angle As String
            Get
                Return GetValue("CircleAngle7")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle7", value)
            End Set
        End Property
        Public Property Circle8Dia As String
            Get
                Return GetValue("CircleDia8")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia8", value)
            End Set
        End Property
        Public Property Circle8Depth As String
            Get
                Return GetValue("CircleDepth8")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth8", value)
            End Set
        End Property
        Public Property Circle8Angle As String
            Get
                Return GetValue("CircleAngle8")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle8", value)
            End Set
        End Property
        Public Property Circle9Dia As String
            Get
                Return GetValue("CircleDia9")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia9", value)
            End Set
        End Property
        Public Property Circle9Depth As String
            Get
                Return GetValue("CircleDepth9")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth9", value)
            End Set
        End Property
        Public Property Circle9Angle As String
            Get
                Return GetValue("CircleAngle9")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle9", value)
            End Set
        End Property
        Public Property Circle10Dia As String
            Get
                ' The index is appended as decimal digits, so "CircleDia10" never collides with
                ' "CircleDia1".
                Return GetValue("CircleDia10")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia10", value)
            End Set
        End Property
        Public Property Circle10Depth As String
            Get
                Return GetValue("CircleDepth10")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth10", value)
            End Set
        End Property
        Public Property Circle10Angle As String
            Get
                Return GetValue("CircleAngle10")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle10", value)
            End Set
        End Property
        Public Property Circle11Dia As String
            Get
                Return GetValue("CircleDia11")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia11", value)
            End Set
        End Property
        Public Property Circle11Depth As String
            Get
                Return GetValue("CircleDepth11")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth11", value)
            End Set
        End Property
        Public Property Circle11Angle As String
            Get
                Return GetValue("CircleAngle11")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle11", value)
            End Set
        End Property
        Public Property Circle12Dia As String
            Get
                ' Circle 12 is the highest circle with a fixed property. SetCircleDia(13, x)
                ' stores "CircleDia13", which no property of this class reads.
                Return GetValue("CircleDia12")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDia12", value)
            End Set
        End Property
        Public Property Circle12Depth As String
            Get
                Return GetValue("CircleDepth12")
            End Get
            Set(ByVal value As String)
                SetValue("CircleDepth12", value)
            End Set
        End Property
        Public Property Circle12Angle As String
            Get
                Return GetValue("CircleAngle12")
            End Get
            Set(ByVal value As String)
                SetValue("CircleAngle12", value)
            End Set
        End Property
        ''' <summary>
        ''' Builds the key by appending Index to "CircleDia". The &amp; operator turns the Short
        ''' into its decimal text, so Index 3 gives "CircleDia3", which Circle3Dia reads. Value may
        ''' be a number, text, Nothing or DBNull and goes through SetValue's conversion. No range
        ''' check is made, so -1 gives "CircleDia-1", which no property reads.
        ''' </summary>
        Public Sub SetCircleDia(ByVal Index As Short, ByVal Value As Object)
            SetValue("CircleDia" & Index, Value)
        End Sub
        ''' <summary>
        ''' Uses the same keying with "CircleDepth". SetCircleDepth(5, "2") makes Circle5Depth
        ''' return "2".
        ''' </summary>
        Public Sub SetCircleDepth(ByVal Index As Short, ByVal Value As Object)
            SetValue("CircleDepth" & Index, Value)
        End Sub
        ''' <summary>
        ''' SetCircleAngle(0, Nothing) stores "", so Circle0Angle reads back "" afterwards.
        ''' </summary>
        Public Sub SetCircleAngle(ByVal Index As Short, ByVal Value As Object)
            SetValue("CircleAngle" & Index, Value)
        End Sub
        ''' <summary>
        ''' Returns "" for an index that was never set. GetMachineOperation(2) returns the same
        ''' value as the MachineOperation2 property.
        ''' </summary>
        Public Function GetMachineOperation(ByVal Index As Short) As String
            Return GetValue("MachineOperation" & Index)
        End Function
        ''' <summary>
        ''' A DBNull passed in, as from a database row, clears the entry to "" rather than removing
        ''' it.
        ''' </summary>
        Public Sub SetMachineOperation(ByVal Index As Short, ByVal Value As Object)
            SetValue("MachineOperation" & Index, Value)
        End Sub
        ''' <summary>
        ''' GetMachineTool(7) reads the entry behind MachineTool7. Indices beyond 7 read keys that
        ''' only SetMachineTool writes.
        ''' </summary>
        Public Function GetMachineTool(ByVal Index As Short) As String
            Return GetValue("MachineTool" & Index)
        End Function
        Public Sub SetMachineTool(ByVal Index As Short, ByVal Value As Object)
            SetValue("MachineTool" & Index, Value)
        End Sub
        ''' <summary>
        ''' GetMachineDia(4) reads "MachineDia4", the same entry as the MachineDia4 property.
        ''' </summary>
        Public Function GetMachineDia(ByVal Index As Short) As String
            Return GetValue("MachineDia" & Index)
        End Function
        Public Sub SetMachineDia(ByVal Index As Short, ByVal Value As Object)
            SetValue("MachineDia" & Index, Value)
        End Sub
        ''' <summary>
        ''' Follows the same key pattern; a value set through MachineDepth3 is returned by
        ''' GetMachineDepth(3).
        ''' </summary>
        Public Function GetMachineDepth(ByVal Index As Short) As String
            Return GetValue("MachineDepth" & Index)
        End Function
        Public Sub SetMachineDepth(ByVal Index As Short, ByVal Value As Object)
            SetValue("MachineDepth" & Index, Value)
        End Sub
        ''' <summary>
        ''' The index sits in the middle of the key here, so GetPortNetName(3) builds "Port3NetName"
        ''' and returns the Port3NetName value.
        ''' </summary>
        Public Function GetPortNetName(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "NetName")
        End Function
        Public Sub SetPortNetName(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "NetName", Value)
        End Sub
        ''' <summary>
        ''' GetPortDepth(2) reads "Port2Depth", the entry behind Port2Depth.
        ''' </summary>
        Public Function GetPortDepth(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "Depth")
        End Function
        Public Sub SetPortDepth(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Depth", Value)
        End Sub
        ''' <summary>
        ''' ConnectingCavity keys have no fixed property. This method and SetPortConnectingCavity
        ''' are the only members of the class that build them, and the result is "" when unset.
        ''' </summary>
        Public Function GetPortConnectingCavity(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "ConnectingCavity")
        End Function
        Public Sub SetPortConnectingCavity(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "ConnectingCavity", Value)
        End Sub
        ''' <summary>
        ''' Converts the stored flow text to a Double and returns 0 for "" or non-numeric text. A
        ''' stored "0", an unset flow and unparseable text are therefore all returned as 0.
        ''' IsNumeric and CDbl both follow the current culture, so SetPortFlow(2, 3.25) followed by
        ''' GetPortFlow(2) gives 3.25 when both calls run under the same culture.
        ''' </summary>
        Public Function GetPortFlow(ByVal Index As Short) As Double
            Dim s As String = GetValue("Port" & Index & "Flow")
            ' The IsNumeric test guards CDbl, so text such as "n/a" yields 0 instead of raising
            ' InvalidCastException.
            If IsNumeric(s) Then Return CDbl(s)
            Return 0
        End Function
        ''' <summary>
        ''' Stores any value as text without checking that it is numeric. The check happens only
        ''' when GetPortFlow reads the value back.
        ''' </summary>
        Public Sub SetPortFlow(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Flow", Value)
        End Sub
    End Class
End Namespace
