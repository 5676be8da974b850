' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Imports System.Xml
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTReadCavityData980

    ''' <summary>Which precision of the part is asked for. Several spellings name the same setting.</summary>
    Public Enum PrecisionType
        Location = 0
        ePT_Location = 0
        ptLocation = 0
        NPosition = 0
        Linear = 0
        Length = 1
        Depth = 1
        ePT_Depth = 1
        ptDepth = 1
        NDepth = 1
        Angle = 2
        ePT_Angle = 2
        ptAngle = 2
        NAngle = 2
        ShowCoordinatePrecision = 3
    End Enum

    ''' <summary>A cavity of the library named as a construction (cross-drill) port.</summary>
    Public Class XDrillCavityInfo
        Public LibraryName As String = ""
        Public CavityName As String = ""
    End Class

    ''' <summary>One row of a net's velocity table: the velocities allowed for a diameter ratio.</summary>
    Public Class VelocityDiaRatioRow
        Public DiaRatio As Double
        Public MinVelocity As Double
        Public MaxVeclocity As Double
    End Class

    ''' <summary>Energy-efficiency options of one kind of net (pressure or tank).</summary>
    Public Class NetSpecificOptions
        Public MinNominalVelocity As Double
        Public MaxNominalVeclocity As Double
        Public VelocityDiaRatio() As VelocityDiaRatioRow
    End Class

    ''' <summary>
    ''' The energy-efficiency options: the construction-port cavities (inch and mm libraries),
    ''' the per-net velocity limits and the optimisation switches.
    ''' </summary>
    Public Class EEOptions
        Public ImperialUnit As Boolean
        Public EEDiaOptimized As Boolean
        Public EEDepthOptimized As Boolean
        Public CheckXPortRatingAtInsertion As Boolean
        Public XDrillCavity() As XDrillCavityInfo
        Public XDrillCavityMM() As XDrillCavityInfo
        Public PressureNetOptions As NetSpecificOptions
        Public TankNetOptions As NetSpecificOptions

        ''' <summary>
        ''' The options set for the application (by the MDTools options dialog); a part without
        ''' options of its own uses these.
        ''' </summary>
        Public Shared Property ApplicationOptions As EEOptions
    End Class

    ''' <summary>Flow, type and rank of one port, as kept in the cavity's extended properties.</summary>
    Public Class EEPortProperites
        Public Flow As Double
        Public PortType As String = ""
        Public Rank As Integer
    End Class

    ''' <summary>
    ''' The extended properties of a cavity (preferred faces, and flow, type and rank of ports 1 to
    ''' 6), written as XML into the cavity attribute's Free4 parameter.
    ''' </summary>
    Public Class EECavityProperites
        Public PreferredFaces As Integer = 63
        Public Ports() As EEPortProperites

        ''' <summary>
        ''' <c>&lt;EECavity PreferredFaces="63"&gt;&lt;Port Flow=".." Type=".." Rank=".."/&gt;...&lt;/EECavity&gt;</c>,
        ''' one Port element for each entry of Ports, in order.
        ''' </summary>
        Public Function GetXMLString() As String
            Dim sb As New System.Text.StringBuilder
            Using w As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings With {.OmitXmlDeclaration = True})
                w.WriteStartElement("EECavity")
                w.WriteAttributeString("PreferredFaces", CStr(PreferredFaces))
                If Ports IsNot Nothing Then
                    For Each p As EEPortProperites In Ports
                        w.WriteStartElement("Port")
                        If p IsNot Nothing Then
                            w.WriteAttributeString("Flow", p.Flow.ToString(Globalization.CultureInfo.InvariantCulture))
                            w.WriteAttributeString("Type", If(p.PortType, ""))
                            w.WriteAttributeString("Rank", CStr(p.Rank))
                        End If
                        w.WriteEndElement()
                    Next
                End If
                w.WriteEndElement()
            End Using
            Return sb.ToString
        End Function

        ''' <summary>Reads text made by GetXMLString; False when the text is not such XML.</summary>
        Public Function ReadFromXMLString(ByVal Xml As String) As Boolean
            If Xml Is Nothing OrElse Xml.Trim = "" Then Return False
            Dim doc As New XmlDocument
            Try
                doc.LoadXml(Xml)
            Catch ex As XmlException
                Return False
            End Try
            If doc.DocumentElement.Name <> "EECavity" Then Return False
            PreferredFaces = CInt(Val(doc.DocumentElement.GetAttribute("PreferredFaces")))
            Dim list As New List(Of EEPortProperites)
            For Each e As XmlElement In doc.DocumentElement.SelectNodes("Port")
                Dim p As New EEPortProperites
                p.Flow = Val(e.GetAttribute("Flow"))
                p.PortType = e.GetAttribute("Type")
                p.Rank = CInt(Val(e.GetAttribute("Rank")))
                list.Add(p)
            Next
            Ports = list.ToArray
            Return True
        End Function
    End Class

    ''' <summary>An undercut attached to a cavity, as GetUndercutsAttachedWithThisCavity lists it.</summary>
    Public Class mUndercutData
        Public swFeature As Feature
        Public IsBuiltInCavity As Boolean
        Public IsVirtual As Boolean
        Public Diameter As String = ""
        Public Depth As String = ""
        Public Height As String = ""
        Public Offset As String = ""
        Public Rotation As Double
        Public ParentCavityPortIndex As String = ""
        Public Circle0Angle As String = ""
        Public Circle0Depth As String = ""
        Public Free1 As String = ""
        Public Free5 As String = ""
    End Class

    ''' <summary>
    ''' The change identifier a part carries for its drawings: which kind of change was last made
    ''' and which flags were raised since (F footprint, S, A, R, N stamping or profile, U undercut,
    ''' T punches or profile, X). Kept in the part attribute VESTChangeIdentifier.
    ''' </summary>
    Public Module DrawingAnnotations

        Public Enum eChangeInPart
            ALL = 0
            eChangeinModel = 1
            eModelChanged = 1
            ePartIsModified = 1
            Cavity = 2
            CavityModified = 3
            ChangeAddedCavity = 4
            ChangedInSimilarcavity = 5
            RemoveReplace = 6
            ReposOrRecreateOrReplace = 7
            Copy = 8
            eCopyCavitySketch = 8
            CircleAddedOrRemoved = 9
            eIsCavityMoved = 10
            eCIP_ComponentDelta = 11
            eRoughCavity = 12
        End Enum

        Public Const ChangeIdentifierName As String = "VESTChangeIdentifier"
        Private Const FlagLetters As String = "FSARNUTX"

        ''' <summary>
        ''' Stores "kind:flags" on the part, e.g. "10:FN". Flags already stored stay set, so the
        ''' letters accumulate until the drawing takes them.
        ''' </summary>
        Public Function StoreChangeIdentifier(ByVal swApp As SldWorks, ByVal Model As ModelDoc2, ByVal Change As eChangeInPart,
                                              ByVal Flag1 As Boolean, ByVal Flag2 As Boolean, ByVal Flag3 As Boolean, ByVal Flag4 As Boolean,
                                              ByVal Flag5 As Boolean, ByVal Flag6 As Boolean, ByVal Flag7 As Boolean, ByVal Flag8 As Boolean) As Boolean
            If swApp Is Nothing OrElse Model Is Nothing Then Return False
            Dim flags() As Boolean = {Flag1, Flag2, Flag3, Flag4, Flag5, Flag6, Flag7, Flag8}
            Dim old As String = GetChangeIdentifierValue(Model)
            Dim oldLetters As String = ""
            If old.Contains(":") Then oldLetters = old.Substring(old.IndexOf(":") + 1)
            Dim letters As String = ""
            For i As Integer = 0 To 7
                Dim c As Char = FlagLetters(i)
                If flags(i) OrElse oldLetters.Contains(c) Then letters &= c
            Next
            Dim value As String = CInt(Change) & ":" & letters

            Dim oParam As Parameter = Nothing
            Dim oFeat As Feature = Model.FeatureByName(ChangeIdentifierName)
            If oFeat IsNot Nothing Then
                Dim oAtt As SolidWorks.Interop.sldworks.Attribute = oFeat.GetSpecificFeature2
                If oAtt IsNot Nothing Then oParam = oAtt.GetParameter("ChangeIdentifier")
            End If
            If oParam Is Nothing Then
                Dim oDef As AttributeDef = swApp.DefineAttribute(ChangeIdentifierName)
                oDef.AddParameter("ChangeIdentifier", swParamType_e.swParamTypeString, 0, 0)
                oDef.Register()
                Dim oAtt As SolidWorks.Interop.sldworks.Attribute = oDef.CreateInstance5(Model, Model, ChangeIdentifierName, 0, swInConfigurationOpts_e.swAllConfiguration)
                If oAtt Is Nothing Then Return False
                oParam = oAtt.GetParameter("ChangeIdentifier")
            End If
            If oParam Is Nothing Then Return False
            Return oParam.SetStringValue2(value, swInConfigurationOpts_e.swAllConfiguration, "")
        End Function

        ''' <summary>The stored change identifier, or "" when the part has none.</summary>
        Public Function GetChangeIdentifierValue(ByVal Model As ModelDoc2) As String
            If Model Is Nothing Then Return ""
            Dim oFeat As Feature = Model.FeatureByName(ChangeIdentifierName)
            If oFeat Is Nothing Then Return ""
            Dim oAtt As SolidWorks.Interop.sldworks.Attribute = oFeat.GetSpecificFeature2
            If oAtt Is Nothing Then Return ""
            Dim oParam As Parameter = oAtt.GetParameter("ChangeIdentifier")
            If oParam Is Nothing Then Return ""
            Return oParam.GetStringValue
        End Function

    End Module

End Namespace
