' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Namespace VESTManifold980

    ''' <summary>
    ''' One cavity of the cavity library (or one being drawn or edited): its steps (circles 0 to 12),
    ''' ports, machining steps, threads and O-rings. Text values are kept as the library gives them.
    ''' </summary>
    Public Class Cavity
        Inherits CavityValues

        Public Property AngleAlpha As Double
        Public Property AngleBeta As Double
        Public Property IsFootPrint As Boolean
        Public Property IsSunCavity As Boolean
        Public Property IsDimensionedFromThisCav As Boolean
        Public Property IsConstructionPort As Boolean
        Public Property IsOrifice As Boolean
        Public Property NumberOfPorts As Integer
        Public Property NumberOfSteps As Integer
        ''' <summary>The face the cavity is preferably put on (index of the block face).</summary>
        Public Property FacePreference As Integer

        Public Property AssemblyEnvelopDimensions As String
            Get
                Return GetValue("AssemblyEnvelopDimensions")
            End Get
            Set(ByVal value As String)
                SetValue("AssemblyEnvelopDimensions", value)
            End Set
        End Property
        Public Property Comments As String
            Get
                Return GetValue("Comments")
            End Get
            Set(ByVal value As String)
                SetValue("Comments", value)
            End Set
        End Property
        Public Property FootPrintID As String
            Get
                Return GetValue("FootPrintID")
            End Get
            Set(ByVal value As String)
                SetValue("FootPrintID", value)
            End Set
        End Property
        Public Property ThreadCircle2 As String
            Get
                Return GetValue("ThreadCircle2")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadCircle2", value)
            End Set
        End Property
        Public Property ThreadClass2 As String
            Get
                Return GetValue("ThreadClass2")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadClass2", value)
            End Set
        End Property
        Public Property ThreadPitch2 As String
            Get
                Return GetValue("ThreadPitch2")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadPitch2", value)
            End Set
        End Property
        Public Property ThreadSize2 As String
            Get
                Return GetValue("ThreadSize2")
            End Get
            Set(ByVal value As String)
                SetValue("ThreadSize2", value)
            End Set
        End Property
        Public Property Circle0Dia As String
            Get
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
        Public Function GetCircleDia(ByVal Index As Short) As String
            Return GetValue("CircleDia" & Index)
        End Function
        Public Sub SetCircleDia(ByVal Index As Short, ByVal Value As Object)
            SetValue("CircleDia" & Index, Value)
        End Sub
        Public Function GetCircleDepth(ByVal Index As Short) As String
            Return GetValue("CircleDepth" & Index)
        End Function
        Public Sub SetCircleDepth(ByVal Index As Short, ByVal Value As Object)
            SetValue("CircleDepth" & Index, Value)
        End Sub
        Public Function GetCircleAngle(ByVal Index As Short) As String
            Return GetValue("CircleAngle" & Index)
        End Function
        Public Sub SetCircleAngle(ByVal Index As Short, ByVal Value As Object)
            SetValue("CircleAngle" & Index, Value)
        End Sub

        Public Function GetMachineOperation(ByVal Index As Short) As String
            Return GetValue("MachineOperation" & Index)
        End Function
        Public Sub SetMachineOperation(ByVal Index As Short, ByVal Value As Object)
            SetValue("MachineOperation" & Index, Value)
        End Sub
        Public Function GetMachineTool(ByVal Index As Short) As String
            Return GetValue("MachineTool" & Index)
        End Function
        Public Sub SetMachineTool(ByVal Index As Short, ByVal Value As Object)
            SetValue("MachineTool" & Index, Value)
        End Sub
        Public Function GetMachineDia(ByVal Index As Short) As String
            Return GetValue("MachineDia" & Index)
        End Function
        Public Sub SetMachineDia(ByVal Index As Short, ByVal Value As Object)
            SetValue("MachineDia" & Index, Value)
        End Sub
        Public Function GetMachineDepth(ByVal Index As Short) As String
            Return GetValue("MachineDepth" & Index)
        End Function
        Public Sub SetMachineDepth(ByVal Index As Short, ByVal Value As Object)
            SetValue("MachineDepth" & Index, Value)
        End Sub

        Public Function GetPortNetName(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "NetName")
        End Function
        Public Sub SetPortNetName(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "NetName", Value)
        End Sub
        Public Function GetPortDia(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "Diameter")
        End Function
        Public Function GetPortDiameter(ByVal Index As Short) As String
            Return GetPortDia(Index)
        End Function
        Public Sub SetPortDia(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Diameter", Value)
        End Sub
        Public Function GetPortDepth(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "Depth")
        End Function
        Public Sub SetPortDepth(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Depth", Value)
        End Sub
        Public Function GetPortConnectingCavity(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "ConnectingCavity")
        End Function
        Public Sub SetPortConnectingCavity(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "ConnectingCavity", Value)
        End Sub
        ''' <summary>The port's connection type; Nothing when the library gives none.</summary>
        Public Function GetPortConnectionType(ByVal Index As Short) As String
            Dim v As String = Nothing
            If Values.TryGetValue("Port" & Index & "Type", v) Then Return v
            Return Nothing
        End Function
        Public Sub SetPortConnectionType(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Type", Value)
        End Sub
        ''' <summary>The flow through the port; 0 when none is set.</summary>
        Public Function GetPortFlow(ByVal Index As Short) As Double
            Dim s As String = GetValue("Port" & Index & "Flow")
            If IsNumeric(s) Then Return CDbl(s)
            Return 0
        End Function
        Public Sub SetPortFlow(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Flow", Value)
        End Sub

    End Class

End Namespace
