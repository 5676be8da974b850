' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Imports System.Xml

Namespace VESTManifold980

    ''' <summary>A point given by its three coordinates (the unit is the caller's).</summary>
    Public Class UnitPoint
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Class

    ''' <summary>A text embossed on a face next to a cavity.</summary>
    Public Class EmbossText
        Public Property Text As String = ""
        Public Property Font As String = ""
        Public Property TextHeight As Double
        ''' <summary>Rotation of the text in degrees.</summary>
        Public Property Rotation As Double
    End Class

    ''' <summary>The machining steps shared by slots and undercuts (steps 1 to 7).</summary>
    Public MustInherit Class CMachinedFeature
        Public Property ParentCavityID As String = ""
        Public Property ComponentID As String = ""
        Public Property MachiningID As String = ""
        Public Property NetName As String = ""
        Public Property Diameter As String = ""
        Public Property Depth As String = ""
        Public Property Rotation As Double
        Public Property Free9 As String = ""
        Public Property Free10 As String = ""

        Private ReadOnly oOperation(7) As String, oTool(7) As String, oDia(7) As String, oDepth(7) As String

        Public Function GetMachineOperation(ByVal Index As Short) As String
            Return If(oOperation(Index), "")
        End Function
        Public Sub SetMachineOperation(ByVal Index As Short, ByVal Value As String)
            oOperation(Index) = Value
        End Sub
        Public Function GetMachineTool(ByVal Index As Short) As String
            Return If(oTool(Index), "")
        End Function
        Public Sub SetMachineTool(ByVal Index As Short, ByVal Value As String)
            oTool(Index) = Value
        End Sub
        Public Function GetMachineDia(ByVal Index As Short) As String
            Return If(oDia(Index), "")
        End Function
        Public Sub SetMachineDia(ByVal Index As Short, ByVal Value As String)
            oDia(Index) = Value
        End Sub
        Public Function GetMachineDepth(ByVal Index As Short) As String
            Return If(oDepth(Index), "")
        End Function
        Public Sub SetMachineDepth(ByVal Index As Short, ByVal Value As String)
            oDepth(Index) = Value
        End Sub
    End Class

    ''' <summary>A slot cut from a cavity.</summary>
    Public Class CSlot
        Inherits CMachinedFeature
        Public Property Width As String = ""
        Public Property IsActive As Boolean = True
        ''' <summary>The slot centre in model coordinates, in the cavity's length unit.</summary>
        Public Property SlotCenterModelCord As New UnitPoint
    End Class

    ''' <summary>An undercut in a cavity step.</summary>
    Public Class CUnderCut
        Inherits CMachinedFeature
        Public Property Height As String = ""
        Public Property OffsetDistance As String = ""
        Public Property IsBuiltInCavity As Boolean
    End Class

    ''' <summary>An O-ring groove in a cavity step (two machining steps: groove and counterbore).</summary>
    Public Class CORing
        Public Property ParentCavityID As String = ""
        Public Property ComponentID As String = ""
        Public Property MachiningID As String = ""
        Public Property IsBuiltInOR As Boolean
        Public Property Diameter As String = ""
        Public Property GrooveRadius As String = ""
        Public Property GrooveWidth As String = ""
        Public Property GrooveDepth As String = ""
        Public Property OringDashNumber As String = ""
        Public Property IsCounterbore As Boolean
        Public Property MachineOperation1 As String = ""
        Public Property MachineTool1 As String = ""
        Public Property MachineDia1 As String = ""
        Public Property MachineDepth1 As String = ""
        Public Property MachineOperation2 As String = ""
        Public Property MachineTool2 As String = ""
        Public Property MachineDia2 As String = ""
        Public Property MachineDepth2 As String = ""
    End Class

    ''' <summary>A net (hydraulic line) of the manifold and its colour.</summary>
    Public Class Net
        Public Property NetName As String = ""
        Public Property Netcolor As Integer
    End Class

    ''' <summary>
    ''' The manifold data a schematic stores on the part (attribute VESTSchematicData, parameter
    ''' ManifoldData), read from its XML:
    ''' <c>&lt;Manifold LengthUnit="mm"&gt;&lt;Net Name="P1" Color="255"/&gt;...&lt;/Manifold&gt;</c>.
    ''' Nets may sit at any depth below the root; a net's name may also be a NetName child element.
    ''' </summary>
    Public Class Manifold

        Private ReadOnly oNets As New List(Of Net)

        ''' <summary>The manifold's length unit as the schematic names it ("mm", "inch" ...).</summary>
        Public Property LengthUnit As String = ""

        Public ReadOnly Property NumberOfNets As Short
            Get
                Return CShort(oNets.Count)
            End Get
        End Property

        ''' <summary>The net at a 1-based position.</summary>
        Public Function GetNet(ByVal Index As Integer) As Net
            Return oNets(Index - 1)
        End Function

        ''' <summary>Reads the manifold from XML; False (and nothing read) when the text is not XML.</summary>
        Public Function ReadFromXMLString(ByVal Xml As String) As Boolean
            oNets.Clear()
            LengthUnit = ""
            If Xml Is Nothing OrElse Xml.Trim = "" Then Return False
            Dim doc As New XmlDocument
            Try
                doc.LoadXml(Xml)
            Catch ex As XmlException
                Return False
            End Try
            Dim root As XmlElement = doc.DocumentElement
            LengthUnit = root.GetAttribute("LengthUnit")
            If LengthUnit = "" Then
                Dim u As XmlNode = root.SelectSingleNode("LengthUnit")
                If u IsNot Nothing Then LengthUnit = u.InnerText
            End If
            For Each n As XmlElement In root.SelectNodes("//Net")
                Dim oNet As New Net
                oNet.NetName = n.GetAttribute("Name")
                If oNet.NetName = "" Then
                    Dim nn As XmlNode = n.SelectSingleNode("NetName")
                    If nn IsNot Nothing Then oNet.NetName = nn.InnerText
                End If
                If IsNumeric(n.GetAttribute("Color")) Then oNet.Netcolor = CInt(n.GetAttribute("Color"))
                oNets.Add(oNet)
            Next
            Return True
        End Function

    End Class

End Namespace
