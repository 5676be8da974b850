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
        Private nPorts As Integer
        ''' <summary>How many ports the cavity has: as set, or up to the last port that holds a depth.</summary>
        Public Property NumberOfPorts As Integer
            Get
                Dim n As Integer = nPorts
                For i As Short = 1 To 6
                    If Trim(GetPortDepth(i)) <> "" Then n = Math.Max(n, i)
                Next
                Return n
            End Get
            Set(ByVal value As Integer)
                nPorts = value
            End Set
        End Property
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
        Public Function GetCircleDia(ByVal Index As Short) As String
            Return GetValue("CircleDia" & Index)
        End Function
        Public Function GetCircleDepth(ByVal Index As Short) As String
            Return GetValue("CircleDepth" & Index)
        End Function
        Public Function GetCircleAngle(ByVal Index As Short) As String
            Return GetValue("CircleAngle" & Index)
        End Function


        Public Function GetPortDia(ByVal Index As Short) As String
            Return GetValue("Port" & Index & "Diameter")
        End Function
        Public Function GetPortDiameter(ByVal Index As Short) As String
            Return GetPortDia(Index)
        End Function
        Public Sub SetPortDia(ByVal Index As Short, ByVal Value As Object)
            SetValue("Port" & Index & "Diameter", Value)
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

    End Class

End Namespace
