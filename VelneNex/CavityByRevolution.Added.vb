Imports SolidWorks.Interop.swconst

' Written for this build: members of CavityByRevolution that its code calls and whose
' declarations are missing from the code.
Partial Public Class CavityByRevolution

    ''' <summary>
    ''' A length in the part's unit (mm or inch) to metres, as utility.ChangeValueInInternalUnit.
    ''' </summary>
    Private Function ChangeValueInInternalUnit(ByVal Value As Object, ByVal eLengthUnit As swLengthUnit_e) As Double
        Return utility.ChangeValueInInternalUnit(Value, eLengthUnit)
    End Function

    ''' <summary>
    ''' A length in metres to the part's unit (mm or inch), as utility.GetValueFromInternalUnit.
    ''' </summary>
    Private Function GetValueFromInternalUnit(ByVal Value As Object, ByVal eLengthUnit As swLengthUnit_e) As Double
        Return utility.GetValueFromInternalUnit(Value, eLengthUnit)
    End Function

    ''' <summary>
    ''' Records an orifice plug merged into a cavity in the cavity's AddedOrificeData: an
    ''' OrificeData element with one child per plug, holding its cavity name, the first merged step
    ''' (StartStepIndex), its steps and its ports (PortsCount). frmAddModifyCavity reads these back
    ''' (ProcessForAddedOrifice, GetAttachedOrificeData). Data that is blank or not OrificeData is
    ''' started afresh.
    ''' </summary>
    Private Sub AddNewOrificeData(ByRef strAddedOrificeData As String, ByVal CavityName As String, ByVal StartStepIndex As Integer, ByVal StepsCount As Integer, ByVal PortsCount As Integer, ByVal IsFromSchematic As Boolean, ByVal CavityID As String)
        Dim oDoc As New System.Xml.XmlDocument
        oDoc.XmlResolver = Nothing
        Try
            If strAddedOrificeData IsNot Nothing AndAlso strAddedOrificeData.Trim <> String.Empty Then oDoc.LoadXml(strAddedOrificeData)
        Catch ex As Exception
            oDoc = New System.Xml.XmlDocument
        End Try
        If oDoc.DocumentElement Is Nothing OrElse oDoc.DocumentElement.Name.ToLowerInvariant <> "OrificeData".ToLowerInvariant Then
            oDoc = New System.Xml.XmlDocument
            oDoc.AppendChild(oDoc.CreateElement("OrificeData"))
        End If
        Dim oElem As System.Xml.XmlElement = oDoc.CreateElement("Orifice")
        oElem.SetAttribute("CavityName", CavityName)
        oElem.SetAttribute("StartStepIndex", CStr(StartStepIndex))
        oElem.SetAttribute("StepsCount", CStr(StepsCount))
        oElem.SetAttribute("PortsCount", CStr(PortsCount))
        If IsFromSchematic AndAlso CavityID IsNot Nothing Then oElem.SetAttribute("CavityID", CavityID)
        oDoc.DocumentElement.AppendChild(oElem)
        strAddedOrificeData = oDoc.OuterXml
    End Sub
End Class
