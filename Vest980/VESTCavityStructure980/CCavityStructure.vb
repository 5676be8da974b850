' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Imports System.Xml
Imports SolidWorks.Interop.sldworks

Namespace VESTCavityStructure980

    ''' <summary>
    ''' All data of one cavity as the cavity commands pass it around: what the library gives for a
    ''' new cavity, and what is written to (and read back from) the cavity attribute on the part.
    ''' Text values are kept under the cavity attribute's parameter names (CircleDia0, Port1NetName,
    ''' MachineDia1, FOOTPRINTID ...), so the structure and the attribute use one set of names.
    ''' </summary>
    Public Class CCavityStructure
        Inherits VESTManifold980.CavityValues

        ''' <summary>The kinds of operation that can be added to a step of a cavity.</summary>
        Public Enum OpType
            ''' <summary>
            ''' The numbers of these members are what GetString writes in an Op element's type
            ''' attribute and what LoadFromString turns back into an OpType, so renumbering them
            ''' changes the meaning of texts already stored.
            ''' </summary>
            Drill = 0
            Cheese_Head_counter_Bore = 1
        End Enum

        ''' <summary>An operation added to one step of the cavity (a counterbore on step 0 ...).</summary>
        Public Structure AddedOperation
            ''' <summary>The step the operation belongs to; -1 for an empty slot (GetAddedOperation). A
            ''' value type: the callers declare one and set its fields without New.</summary>
            Public StepIndex As Integer
            ''' <summary>
            ''' Left unset, this is Drill (0). The empty slot from GetAddedOperation also carries
            ''' Drill, so a caller tells an empty slot by StepIndex = -1, not by the type.
            ''' </summary>
            Public OperationType As OpType
        End Structure

        ''' <summary>
        ''' Keyed by slot number, not by step. Slots may have gaps (1 and 4 only), and a slot set
        ''' twice keeps the last operation. Because AddedOperation is a structure, what
        ''' GetAddedOperation returns is a copy: changing its fields alters nothing here until it is
        ''' passed back to SetAddedOperation.
        ''' </summary>
        Private ReadOnly AddedOperations As New Dictionary(Of Integer, AddedOperation)
        ''' <summary>
        ''' Axis and centre are held only in memory. GetString does not write them, so a structure
        ''' rebuilt by LoadFromString has neither until SetCavityAxis and SetCavityCenterModelCord
        ''' are called again.
        ''' </summary>
        Private oCavityAxis As MathVector
        Private oCavityCenter As MathPoint

        ''' <summary>
        ''' Each flag goes into GetString as "1" or "0". LoadFromString takes only "1" as True, so a
        ''' text without the attribute gives False.
        ''' </summary>
        Public Property IsFootPrint As Boolean
        Public Property IsSunCavity As Boolean
        Public Property IsDimensionedFromThisCav As Boolean
        Public Property IsVirtual As Boolean
        Public Property IsAdvanceHoleCavity As Boolean
        Public Property IsBuiltInUC As Boolean
        ''' <summary>
        ''' Overridable: GetString reads the angle through this property, so a derived class's
        ''' version is what is saved, and CopyTo sets the target's angle through its setter. The
        ''' angle is written with the invariant culture (a period as decimal mark), which Val in
        ''' LoadFromString reads the same way on every locale.
        ''' </summary>
        Public Overridable Property AngleAlpha As Double
        Public Overridable Property AngleBeta As Double
        ''' <summary>
        ''' Kept apart from the text values: GetString writes these counts as attributes of the
        ''' root, not as P elements.
        ''' </summary>
        Public Property NumberofPorts As Integer
        Public Property NumberOfSteps As Integer
        ''' <summary>Bit set of the faces the cavity may be put on (1 = A ... 32 = F); 63 allows all.</summary>
        Public Property PreferredFaces As Integer
        ''' <summary>
        ''' SetAddedOperation raises this to the highest slot number given and never lowers it;
        ''' CopyTo sets it straight from the source. The CShort there throws OverflowException for a
        ''' slot above 32767.
        ''' </summary>
        Public Property NoOfAddedOperation As Short

        ''' <summary>
        ''' Every text property from here reads and writes the inherited value store under one fixed
        ''' parameter name. A value set through such a property is therefore also in Values, goes
        ''' out as a P element of GetString when not empty, and is carried over by CopyTo.
        ''' </summary>
        Public Property CavityVersion As String
            Get
                Return GetValue("CavityVersion")
            End Get
            Set(ByVal value As String)
                SetValue("CavityVersion", value)
            End Set
        End Property
        Public Property SoftwareVersion As String
            Get
                Return GetValue("SoftwareVersion")
            End Get
            Set(ByVal value As String)
                SetValue("SoftwareVersion", value)
            End Set
        End Property
        Public Property ThreadSize As String
            Get
                Return GetValue("ThreadSize")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadSize", value)
            End Set
        End Property
        Public Property ThreadPitch As String
            Get
                Return GetValue("ThreadPitch")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadPitch", value)
            End Set
        End Property
        Public Property ThreadCircle As String
            Get
                Return GetValue("ThreadCircle")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadCircle", value)
            End Set
        End Property
        Public Property ThreadClass As String
            Get
                Return GetValue("ThreadClass")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadClass", value)
            End Set
        End Property
        Public Property AssemblyName As String
            Get
                Return GetValue("AssemblyName")
            End Get
            Set(ByVal value As String)
                SetValue("AssemblyName", value)
            End Set
        End Property
        Public Property StandardSpotfaceDia As String
            Get
                Return GetValue("StandardSpotfaceDia")
            End Get
            Set(ByVal value As String)
                SetValue("StandardSpotfaceDia", value)
            End Set
        End Property
        Public Property StandardSpotfaceDepth As String
            Get
                Return GetValue("StandardSpotfaceDepth")
            End Get
            Set(ByVal value As String)
                SetValue("StandardSpotfaceDepth", value)
            End Set
        End Property
        Public Property FPEnvelopeAngle As String
            Get
                Return GetValue("FPEnvelopeAngle")
            End Get
            Set(ByVal value As String)
                SetValue("FPEnvelopeAngle", value)
            End Set
        End Property
        Public Property OffsetDistance As String
            Get
                Return GetValue("OffsetDistance")
            End Get
            Set(ByVal value As String)
                SetValue("OffsetDistance", value)
            End Set
        End Property
        Public Property AddedOrificeData As String
            Get
                Return GetValue("AddedOrificeData")
            End Get
            Set(ByVal value As String)
                SetValue("AddedOrificeData", value)
            End Set
        End Property
        ''' <summary>
        ''' Though overridable, GetString and CopyTo take the face location from Values, not from
        ''' this property, so an override changes what callers read but not what is saved or copied.
        ''' </summary>
        Public Overridable Property FaceLocation As String
            Get
                Return GetValue("FaceLocation")
            End Get
            Set(ByVal value As String)
                SetValue("FaceLocation", value)
            End Set
        End Property
        Public Overridable Property ApparentFaceLocation As String
            Get
                Return GetValue("ApparentFaceLocation")
            End Get
            Set(ByVal value As String)
                SetValue("ApparentFaceLocation", value)
            End Set
        End Property
        ''' <summary>
        ''' The key is the upper-case FOOTPRINTID. GetString writes the value twice, as the P
        ''' element named FOOTPRINTID and as a FootPrintID element; LoadFromString reads only the P
        ''' element back.
        ''' </summary>
        Public Property FootPrintID As String
            Get
                Return GetValue("FOOTPRINTID")
            End Get
            Set(ByVal value As String)
                SetValue("FOOTPRINTID", value)
            End Set
        End Property
        ''' <summary>
        ''' The tool chart holds seven rows, each a depth, diameter, operation and tool under names
        ''' ending in 1 to 7; there is no eighth row here.
        ''' </summary>
        Public Property ToolChartDepth1 As String
            Get
                Return GetValue("ToolChartDepth1")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDepth1", value)
            End Set
        End Property
        Public Property ToolChartDepth2 As String
            Get
                Return GetValue("ToolChartDepth2")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDepth2", value)
            End Set
        End Property
        Public Property ToolChartDepth3 As String
            Get
                Return GetValue("ToolChartDepth3")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDepth3", value)
            End Set
        End Property
        Public Property ToolChartDepth4 As String
            Get
                Return GetValue("ToolChartDepth4")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDepth4", value)
            End Set
        End Property
        Public Property ToolChartDepth5 As String
            Get
                Return GetValue("ToolChartDepth5")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDepth5", value)
            End Set
        End Property
        Public Property ToolChartDepth6 As String
            Get
                Return GetValue("ToolChartDepth6")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDepth6", value)
            End Set
        End Property
        Public Property ToolChartDepth7 As String
            Get
                Return GetValue("ToolChartDepth7")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDepth7", value)
            End Set
        End Property
        Public Property ToolChartDia1 As String
            Get
                Return GetValue("ToolChartDia1")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDia1", value)
            End Set
        End Property
        Public Property ToolChartDia2 As String
            Get
                Return GetValue("ToolChartDia2")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDia2", value)
            End Set
        End Property
        Public Property ToolChartDia3 As String
            Get
                Return GetValue("ToolChartDia3")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDia3", value)
            End Set
        End Property
        Public Property ToolChartDia4 As String
            Get
                Return GetValue("ToolChartDia4")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDia4", value)
            End Set
        End Property
        Public Property ToolChartDia5 As String
            Get
                Return GetValue("ToolChartDia5")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDia5", value)
            End Set
        End Property
        Public Property ToolChartDia6 As String
            Get
                Return GetValue("ToolChartDia6")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDia6", value)
            End Set
        End Property
        Public Property ToolChartDia7 As String
            Get
                Return GetValue("ToolChartDia7")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartDia7", value)
            End Set
        End Property
        Public Property ToolChartOperation1 As String
            Get
                Return GetValue("ToolChartOperation1")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartOperation1", value)
            End Set
        End Property
        Public Property ToolChartOperation2 As String
            Get
                Return GetValue("ToolChartOperation2")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartOperation2", value)
            End Set
        End Property
        Public Property ToolChartOperation3 As String
            Get
                Return GetValue("ToolChartOperation3")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartOperation3", value)
            End Set
        End Property
        Public Property ToolChartOperation4 As String
            Get
                Return GetValue("ToolChartOperation4")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartOperation4", value)
            End Set
        End Property
        Public Property ToolChartOperation5 As String
            Get
                Return GetValue("ToolChartOperation5")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartOperation5", value)
            End Set
        End Property
        Public Property ToolChartOperation6 As String
            Get
                Return GetValue("ToolChartOperation6")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartOperation6", value)
            End Set
        End Property
        Public Property ToolChartOperation7 As String
            Get
                Return GetValue("ToolChartOperation7")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartOperation7", value)
            End Set
        End Property
        Public Property ToolChartTool1 As String
            Get
                Return GetValue("ToolChartTool1")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartTool1", value)
            End Set
        End Property
        Public Property ToolChartTool2 As String
            Get
                Return GetValue("ToolChartTool2")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartTool2", value)
            End Set
        End Property
        Public Property ToolChartTool3 As String
            Get
                Return GetValue("ToolChartTool3")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartTool3", value)
            End Set
        End Property
        Public Property ToolChartTool4 As String
            Get
                Return GetValue("ToolChartTool4")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartTool4", value)
            End Set
        End Property
        Public Property ToolChartTool5 As String
            Get
                Return GetValue("ToolChartTool5")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartTool5", value)
            End Set
        End Property
        Public Property ToolChartTool6 As String
            Get
                Return GetValue("ToolChartTool6")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartTool6", value)
            End Set
        End Property
        Public Property ToolChartTool7 As String
            Get
                Return GetValue("ToolChartTool7")
            End Get
            Set(ByVal value As String)
                SetValue("ToolChartTool7", value)
            End Set
        End Property
        ''' <summary>
        ''' One connecting cavity per port for ports 1 to 6, the same range
        ''' UpdatePortDimensionWithoutValidation accepts.
        ''' </summary>
        Public Property Port1ConnectingCavity As String
            Get
                Return GetValue("Port1ConnectingCavity")
            End Get
            Set(ByVal value As String)
                SetValue("Port1ConnectingCavity", value)
            End Set
        End Property
        Public Property Port2ConnectingCavity As String
            Get
                Return GetValue("Port2ConnectingCavity")
            End Get
            Set(ByVal value As String)
                SetValue("Port2ConnectingCavity", value)
            End Set
        End Property
        Public Property Port3ConnectingCavity As String
            Get
                Return GetValue("Port3ConnectingCavity")
            End Get
            Set(ByVal value As String)
                SetValue("Port3ConnectingCavity", value)
            End Set
        End Property
        Public Property Port4ConnectingCavity As String
            Get
                Return GetValue("Port4ConnectingCavity")
            End Get
            Set(ByVal value As String)
                SetValue("Port4ConnectingCavity", value)
            End Set
        End Property
        Public Property Port5ConnectingCavity As String
            Get
                Return GetValue("Port5ConnectingCavity")
            End Get
            Set(ByVal value As String)
                SetValue("Port5ConnectingCavity", value)
            End Set
        End Property
        Public Property Port6ConnectingCavity As String
            Get
                Return GetValue("Port6ConnectingCavity")
            End Get
            Set(ByVal value As String)
                SetValue("Port6ConnectingCavity", value)
            End Set
        End Property
        ''' <summary>
        ''' The key is built from the index: GetCircleDia(3) reads CircleDia3, and index 12 is the
        ''' drill's tip-cone circle. The result is an Object; the drill methods below apply CStr to
        ''' it and treat a blank text as no circle.
        ''' </summary>
        Public Function GetCircleDia(ByVal Index As Short) As Object
            Return GetValue("CircleDia" & Index)
        End Function
        Public Function GetCircleDepth(ByVal Index As Short) As Object
            Return GetValue("CircleDepth" & Index)
        End Function
        Public Function GetCircleAngle(ByVal Index As Short) As Object
            Return GetValue("CircleAngle" & Index)
        End Function

        ''' <summary>
        ''' Port keys put the number in the middle: index 2 gives Port2Diameter, Port2Type and
        ''' Port2Rank.
        ''' </summary>
        Public Function GetPortDiameter(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "Diameter")
        End Function
        Public Sub SetPortDiameter(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Diameter", Value)
        End Sub
        ''' <summary>The flow through the port; 0 when none is set.</summary>
        Public Function GetPortType(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "Type")
        End Function
        Public Sub SetPortType(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Type", Value)
        End Sub
        ''' <summary>The port's rank; 0 when none is set.</summary>
        Public Function GetPortRank(ByVal Index As Short) As Integer
            ' Only numeric text counts. CInt then rounds to the nearest whole number, half to
            ' even, so "2.5" gives 2 and "3.5" gives 4. Blank or non-numeric text gives 0, the
            ' same as a rank of 0, and a number beyond the Integer range throws OverflowException.
            Dim s As String = GetValue("Port" & Index & "Rank")
            If IsNumeric(s) Then Return CInt(s)
            Return 0
        End Function
        Public Sub SetPortRank(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Rank", Value)
        End Sub


        ''' <summary>
        ''' There are only getters for the O-ring values. The keys are ORing1CavityDia, ORing1Width,
        ''' ORing1Depth and so on.
        ''' </summary>
        Public Function GetORingCavityDia(ByVal Index As Short) As String
            Return GetValue("ORing" & Index & "CavityDia")
        End Function
        Public Function GetORingWidth(ByVal Index As Short) As String
            Return GetValue("ORing" & Index & "Width")
        End Function
        Public Function GetORingDepth(ByVal Index As Short) As String
            Return GetValue("ORing" & Index & "Depth")
        End Function

        ''' <summary>
        ''' The step that is the drill: circle 12 when it has a diameter, otherwise the last of the
        ''' circles 0 to 11 that has one; -1 for a cavity with no circle.
        ''' </summary>
        Public Function GetDrillIndex() As Short
            ' Circle 12 is tested first, so it wins even when lower circles are filled: circles 0,
            ' 1 and 12 with diameters give 12.
            If Trim(CStr(GetCircleDia(enumCavityFeatureTypes.enumCavTipConeBot))) <> "" Then Return enumCavityFeatureTypes.enumCavTipConeBot
            ' Going down from 11, the highest filled circle wins and gaps do not matter: with
            ' diameters only on circles 0 and 5, the drill is 5.
            For i As Short = enumCavityFeatureTypes.enumCavTipConeTop To 0 Step -1
                If Trim(CStr(GetCircleDia(i))) <> "" Then Return i
            Next
            Return -1
        End Function
        Public Function GetDrillDia() As String
            ' Returns "" rather than a number when there is no circle; CDbl on that "" would throw
            ' InvalidCastException.
            Dim i As Short = GetDrillIndex()
            If i < 0 Then Return ""
            Return CStr(GetCircleDia(i))
        End Function
        ''' <summary>The drill step's depth; "0" for a structure with no step (a footprint's parent): the callers read it with CDbl.</summary>
        Public Function GetDrillDepth() As String
            Dim i As Short = GetDrillIndex()
            If i < 0 Then Return "0"
            Return CStr(GetCircleDepth(i))
        End Function
        Public Sub SetDrillDia(ByVal Value As Object)
            ' With no circle yet, the diameter goes to circle 0, which from then on is the drill
            ' step. Since the drill is found by its diameter, setting the drill's diameter to
            ' blank moves the drill to the next lower filled circle, and a later SetDrillDepth
            ' then writes there.
            Dim i As Short = GetDrillIndex()
            If i < 0 Then i = 0
            SetCircleDia(i, Value)
        End Sub
        Public Sub SetDrillDepth(ByVal Value As Object)
            ' This picks the step the same way SetDrillDia does. With no diameter anywhere, the
            ' depth goes to circle 0, so calling SetDrillDepth before SetDrillDia on an empty
            ' structure still puts both values on circle 0.
            Dim i As Short = GetDrillIndex()
            If i < 0 Then i = 0
            SetCircleDepth(i, Value)
        End Sub
        ''' <summary>
        ''' The least depth the drill may have: the deepest of the other steps, so the drill still
        ''' goes beyond them. 0 when the drill is the only step.
        ''' </summary>
        Public Function GetMinDrillDepth() As Double
            ' Worked case: circle 0 at depth "0.5", circle 1 at "1-3/8", drill on circle 12. Steps
            ' 0 and 1 are read as 0.5 and 1.375, and 1.375 is returned. With no circle at all, the
            ' drill index is -1, no other circle has a diameter, and the result is 0.
            Dim drill As Short = GetDrillIndex()
            ' Starting at 0 means negative depths never count: a structure whose other steps all
            ' evaluate below 0 gives 0.
            Dim deepest As Double = 0
            ' The range 0 to 12 covers the ordinary circles and both tip-cone circles. The drill
            ' is skipped by its index, and only circles with a diameter are counted, so a depth
            ' left on an emptied circle is ignored.
            For i As Short = 0 To 12
                If i <> drill AndAlso Trim(CStr(GetCircleDia(i))) <> "" Then
                    Dim d As Double = EvaluateText(CStr(GetCircleDepth(i)))
                    If d > deepest Then deepest = d
                End If
            Next
            Return deepest
        End Function

        Public Function GetAddedOperation(ByVal Index As Integer) As AddedOperation
            ' A missing slot (any Index, 0 or negative included) gives StepIndex -1 with
            ' OperationType Drill, never an exception.
            Dim op As AddedOperation = Nothing
            If AddedOperations.TryGetValue(Index, op) Then Return op
            Return New AddedOperation With {.StepIndex = -1}
        End Function
        ''' <summary>Puts an operation in slot Index (the callers number the slots 1 to 12); NoOfAddedOperation is the last slot used.</summary>
        Public Sub SetAddedOperation(ByVal Index As Integer, ByVal Operation As AddedOperation)
            ' Overwrites a slot already in use without notice. NoOfAddedOperation only grows:
            ' setting slot 3 then slot 1 leaves it at 3.
            AddedOperations(Index) = Operation
            If Index > NoOfAddedOperation Then NoOfAddedOperation = CShort(Index)
        End Sub

        Public Sub SetCavityAxis(ByVal Axis As MathVector)
            ' Stores the reference given; CopyTo hands the same object to the target, so both
            ' structures then share one axis.
            oCavityAxis = Axis
        End Sub
        ''' <summary>
        ''' Overridable, so a derived class may supply the axis another way. Here it is simply the
        ''' stored one, and False means SetCavityAxis was never called or was given Nothing.
        ''' </summary>
        Public Overridable Function GetCavityAxis(ByRef Axis As MathVector) As Boolean
            Axis = oCavityAxis
            Return Axis IsNot Nothing
        End Function
        Public Sub SetCavityCenterModelCord(ByVal Center As MathPoint)
            ' As with the axis, the point is kept by reference and shared by CopyTo.
            oCavityCenter = Center
        End Sub
        ''' <summary>The cavity centre in model coordinates (metres); False when none is known.</summary>
        Public Overridable Function CavityCenterModelCord(ByRef Center As MathPoint) As Boolean
            Center = oCavityCenter
            Return Center IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the diameter and depth given for a port of a CV cavity. The port's own diameter
        ''' and depth take the values; Circles, when given, is left as it is.
        ''' </summary>
        Public Sub UpdatePortDimensionWithoutValidation(ByVal PortIndex As Object, ByVal Diameter As String, ByVal Depth As String, ByVal Circles As Object)
            ' Val reads the leading number of any text: "2" and "2a" give 2, while "x" gives 0 and
            ' ends the call here. The Double is then rounded by CShort ("2.6" gives 3), and a
            ' number beyond the Short range throws OverflowException before the range check.
            Dim i As Short = CShort(Val(CStr(PortIndex)))
            If i < 1 OrElse i > 6 Then Exit Sub
            ' Both values are trimmed before they are stored, so " 12.5 " is kept as "12.5".
            SetPortDiameter(i, Trim(Diameter))
            SetPortDepth(i, Trim(Depth))
        End Sub

        ''' <summary>
        ''' The whole structure as one text (XML), for the FeatureCavityStructure attribute of
        ''' Hole Wizard and virtual cavities. LoadFromString reads it back.
        ''' </summary>
        Public Function GetString() As String
            Dim sb As New System.Text.StringBuilder
            ' The writer writes into the StringBuilder; OmitXmlDeclaration makes the text start at
            ' the CavityStructure element.
            Using w As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings With {.OmitXmlDeclaration = True})
                w.WriteStartElement("CavityStructure")
                ' The root element's attributes hold everything that is not a text value: flags as
                ' "1" or "0", angles and counts as numbers.
                w.WriteAttributeString("IsFootPrint", If(IsFootPrint, "1", "0"))
                w.WriteAttributeString("IsSunCavity", If(IsSunCavity, "1", "0"))
                w.WriteAttributeString("IsDimensionedFromThisCav", If(IsDimensionedFromThisCav, "1", "0"))
                w.WriteAttributeString("IsVirtual", If(IsVirtual, "1", "0"))
                w.WriteAttributeString("IsAdvanceHoleCavity", If(IsAdvanceHoleCavity, "1", "0"))
                w.WriteAttributeString("IsBuiltInUC", If(IsBuiltInUC, "1", "0"))
                w.WriteAttributeString("AngleAlpha", AngleAlpha.ToString(Globalization.CultureInfo.InvariantCulture))
                w.WriteAttributeString("AngleBeta", AngleBeta.ToString(Globalization.CultureInfo.InvariantCulture))
                w.WriteAttributeString("NumberofPorts", CStr(NumberofPorts))
                w.WriteAttributeString("NumberOfSteps", CStr(NumberOfSteps))
                w.WriteAttributeString("PreferredFaces", CStr(PreferredFaces))
                ' Empty texts are left out, so a value cleared to "" is absent from the text.
                ' Loading that text into a fresh structure leaves the key unset; loading it into a
                ' used one keeps the old value.
                For Each kv As KeyValuePair(Of String, String) In Values
                    If kv.Value <> "" Then
                        w.WriteStartElement("P")
                        w.WriteAttributeString("n", kv.Key)
                        w.WriteString(kv.Value)
                        w.WriteEndElement()
                    End If
                Next
                ' The footprint's ID also as an element of its own: GetUniqueCavitiesFaceFromGroupBHFeature
                ' and the footprint readers of CommonFunctions look it up by the tag FootPrintID.
                If FootPrintID <> "" Then w.WriteElementString("FootPrintID", FootPrintID)
                ' Each operation keeps its slot number, so gaps survive the round trip.
                ' NoOfAddedOperation is not written; LoadFromString rebuilds it from the highest
                ' slot.
                For Each kv As KeyValuePair(Of Integer, AddedOperation) In AddedOperations
                    w.WriteStartElement("Op")
                    w.WriteAttributeString("i", CStr(kv.Key))
                    w.WriteAttributeString("step", CStr(kv.Value.StepIndex))
                    w.WriteAttributeString("type", CStr(CInt(kv.Value.OperationType)))
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End Using
            ' Taken after End Using, once disposing the writer has flushed everything into the
            ' StringBuilder; read inside the block, the text could lack its closing tags.
            Return sb.ToString
        End Function

        ''' <summary>Reads a text made by GetString into this structure; False when it is not one.</summary>
        Public Function LoadFromString(ByVal Text As String) As Boolean
            ' Every False return happens before any field is touched, so a rejected text leaves
            ' the structure as it was.
            If Text Is Nothing OrElse Trim(Text) = "" Then Return False
            Dim doc As New XmlDocument
            Try
                ' Only XmlException is caught, so a malformed text returns False rather than
                ' throwing.
                doc.LoadXml(Text)
            Catch ex As XmlException
                Return False
            End Try
            Dim root As XmlElement = doc.DocumentElement
            ' The root must be named CavityStructure, as GetString writes it; any other
            ' well-formed XML is refused.
            If root Is Nothing OrElse root.Name <> "CavityStructure" Then Return False
            ' GetAttribute returns "" for a missing attribute, so absent flags load as False and
            ' absent numbers load through Val as 0. The flags and numbers are replaced outright,
            ' while the P and Op data below are merged into what the structure already holds.
            IsFootPrint = root.GetAttribute("IsFootPrint") = "1"
            IsSunCavity = root.GetAttribute("IsSunCavity") = "1"
            IsDimensionedFromThisCav = root.GetAttribute("IsDimensionedFromThisCav") = "1"
            IsVirtual = root.GetAttribute("IsVirtual") = "1"
            IsAdvanceHoleCavity = root.GetAttribute("IsAdvanceHoleCavity") = "1"
            IsBuiltInUC = root.GetAttribute("IsBuiltInUC") = "1"
            ' Val reads a period as the decimal mark on every locale, matching the invariant text
            ' GetString writes for the angles.
            AngleAlpha = Val(root.GetAttribute("AngleAlpha"))
            AngleBeta = Val(root.GetAttribute("AngleBeta"))
            NumberofPorts = CInt(Val(root.GetAttribute("NumberofPorts")))
            NumberOfSteps = CInt(Val(root.GetAttribute("NumberOfSteps")))
            PreferredFaces = CInt(Val(root.GetAttribute("PreferredFaces")))
            ' Only direct children named P are read, so the FootPrintID element is skipped. A key
            ' written twice keeps its last value, and keys already in Values that the text lacks
            ' stay as they were.
            For Each p As XmlElement In root.SelectNodes("P")
                Values(p.GetAttribute("n")) = p.InnerText
            Next
            For Each o As XmlElement In root.SelectNodes("Op")
                Dim op As New AddedOperation
                ' Missing attributes read as 0, and CType does not check the type number, so an
                ' unknown number is kept as an OpType with no named member. Going through
                ' SetAddedOperation keeps NoOfAddedOperation at the highest slot seen, counting
                ' slots already present.
                op.StepIndex = CInt(Val(o.GetAttribute("step")))
                op.OperationType = CType(CInt(Val(o.GetAttribute("type"))), OpType)
                SetAddedOperation(CInt(Val(o.GetAttribute("i"))), op)
            Next
            Return True
        End Function

        ''' <summary>Copies every value of this structure into Target.</summary>
        Friend Sub CopyTo(ByVal Target As CCavityStructure)
            ' Nothing is done when Target is Nothing.
            If Target Is Nothing Then Exit Sub
            ' Values and operations are merged: keys and slots the target already has but this
            ' structure lacks stay in the target.
            For Each kv As KeyValuePair(Of String, String) In Values
                Target.Values(kv.Key) = kv.Value
            Next
            For Each kv As KeyValuePair(Of Integer, AddedOperation) In AddedOperations
                Target.SetAddedOperation(kv.Key, kv.Value)
            Next
            Target.IsFootPrint = IsFootPrint
            Target.IsSunCavity = IsSunCavity
            Target.IsDimensionedFromThisCav = IsDimensionedFromThisCav
            Target.IsVirtual = IsVirtual
            Target.IsAdvanceHoleCavity = IsAdvanceHoleCavity
            Target.IsBuiltInUC = IsBuiltInUC
            Target.AngleAlpha = AngleAlpha
            Target.AngleBeta = AngleBeta
            Target.NumberofPorts = NumberofPorts
            Target.NumberOfSteps = NumberOfSteps
            Target.PreferredFaces = PreferredFaces
            ' Set last, this overrides whatever the SetAddedOperation calls above raised it to. A
            ' target that had slot 5, copied from a source whose highest slot is 2, ends with 2,
            ' though slot 5 is still in its dictionary.
            Target.NoOfAddedOperation = NoOfAddedOperation
            ' The references are copied, not the objects, so both structures then point to the
            ' same MathVector and MathPoint.
            Target.oCavityAxis = oCavityAxis
            Target.oCavityCenter = oCavityCenter
        End Sub

        ''' <summary>Reads a number written as evaluateCircleDia reads it ("12.5", "3/8", "1-3/8").</summary>
        Friend Shared Function EvaluateText(ByVal Text As String) As Double
            ' A new Utility is made for each call; GetMinDrillDepth calls this for every step
            ' depth it compares.
            Return (New VESTReadCavityData980.Extensions.classes.Utility).EvaluateCircleDia(Text)
        End Function

    End Class

End Namespace
