' Written for this project from its callers in VelneNex (the maker's library is missing).
' The colours, pressures and types of the hydraulic nets of a part. Each net the part uses is kept in
' the part as the attribute "VESTNETCOLOR" & net name, whose parameter VESTNETCOLOR holds
' "colour V max pressure V net type" (the callers, e.g. CommonFunctions.NetNameUsedInManifold, read the
' colour before the first "V"). A net gets its colour the first time it is asked for: P red, T blue,
' A green, B yellow, X and Y orange and violet, any other name one of a fixed set of colours by its
' letters. Ports on no net get the dead-area colour. Colours are OLE colours (red in the low byte, as
' RGB() gives them).
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTNetColor980
    Public Class CNetColor
        Private Const AttributeName As String = "VESTNETCOLOR"
        Private Shared ReadOnly oNamed As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
            {"P", RGB(220, 0, 0)}, {"T", RGB(0, 0, 220)}, {"A", RGB(0, 170, 0)}, {"B", RGB(230, 200, 0)},
            {"X", RGB(255, 128, 0)}, {"Y", RGB(150, 0, 200)}}
        Private Shared ReadOnly nOthers() As Integer = {RGB(0, 170, 170), RGB(170, 0, 120), RGB(120, 80, 40), RGB(90, 140, 255), RGB(120, 200, 60), RGB(255, 110, 160)}
        Private Const DeadAreaColor As Integer = &HA0A0A0

        ''' <summary>The colour of the named net (given it in the part the first time); "" (no net) gives the dead-area colour.</summary>
        Public Sub GetNetColor(ByVal sNetName As String, ByRef nColor As Integer, ByVal swApp As SldWorks, ByVal swModel As ModelDoc2)
            If sNetName Is Nothing OrElse Trim(sNetName) = "" Then
                nColor = DeadAreaColor
                Exit Sub
            End If
            Dim sFields() As String = ReadNet(swModel, sNetName)
            If sFields IsNot Nothing AndAlso Val(sFields(0)) <> 0 Then
                nColor = CInt(Val(sFields(0)))
            Else
                nColor = NewColor(sNetName)
                WriteNet(swApp, swModel, sNetName, 0, CStr(nColor))
            End If
        End Sub

        Public Sub GetDeadAreaColor(ByRef nColor As Integer, ByVal swApp As SldWorks, ByVal swModel As ModelDoc2)
            nColor = DeadAreaColor
        End Sub

        ''' <summary>The red, green and blue parts of the named net's colour.</summary>
        Public Sub GetNetConstituentColor(ByVal sNetName As String, ByRef nRed As Integer, ByRef nGreen As Integer, ByRef nBlue As Integer, ByVal swApp As SldWorks, ByVal swModel As ModelDoc2)
            Dim nColor As Integer
            GetNetColor(sNetName, nColor, swApp, swModel)
            nRed = nColor And &HFF
            nGreen = (nColor >> 8) And &HFF
            nBlue = (nColor >> 16) And &HFF
        End Sub

        ''' <summary>The highest pressure the net works at, as stored in the part; "" when none is stored.</summary>
        Public Sub GetNetMaxPressure(ByVal swApp As SldWorks, ByVal sNetName As String, ByRef sMaxPressure As String, ByVal swModel As ModelDoc2)
            Dim sFields() As String = ReadNet(swModel, sNetName)
            sMaxPressure = If(sFields Is Nothing, "", sFields(1))
        End Sub

        ''' <summary>The type of the net's ports (Pressure, Tank ...) as stored in the part; String.Empty when none is stored.</summary>
        Public Sub GetNetType(ByVal swApp As SldWorks, ByVal sNetName As String, ByRef sNetType As String, ByVal swModel As ModelDoc2)
            Dim sFields() As String = ReadNet(swModel, sNetName)
            sNetType = If(sFields Is Nothing, String.Empty, sFields(2))
        End Sub

        ''' <summary>Stores the type of the net's ports in the part.</summary>
        Public Sub SetNetType(ByVal swApp As SldWorks, ByVal sNetName As String, ByVal sNetType As String, ByVal swModel As ModelDoc2)
            If sNetName Is Nothing OrElse Trim(sNetName) = "" Then Exit Sub
            Dim nColor As Integer
            GetNetColor(sNetName, nColor, swApp, swModel)
            WriteNet(swApp, swModel, sNetName, 2, sNetType)
        End Sub

        ''' <summary>The nets stored in the part, each with its colour.</summary>
        Public Function GetNetColorCollFromPartModelV2(ByVal swModel As ModelDoc2, ByVal swApp As SldWorks) As SortedList(Of String, Integer)
            Dim oNets As New SortedList(Of String, Integer)
            Dim oFeature As Feature = swModel.FirstFeature
            While oFeature IsNot Nothing
                Dim sName As String = oFeature.Name
                If sName.StartsWith(AttributeName, StringComparison.Ordinal) AndAlso sName.Length > AttributeName.Length Then
                    Dim sNet As String = sName.Substring(AttributeName.Length)
                    Dim sFields() As String = ReadNet(swModel, sNet)
                    If sFields IsNot Nothing AndAlso Not oNets.ContainsKey(sNet) Then oNets.Add(sNet, CInt(Val(sFields(0))))
                End If
                oFeature = oFeature.GetNextFeature
            End While
            Return oNets
        End Function

        ' The net's three fields, or Nothing when the part holds nothing for the net.
        Private Shared Function ReadNet(ByVal swModel As ModelDoc2, ByVal sNetName As String) As String()
            Dim oParameter As Parameter = NetParameter(swModel, sNetName)
            If oParameter Is Nothing OrElse oParameter.GetStringValue() = "" Then Return Nothing
            Dim sFields() As String = oParameter.GetStringValue().Split("V"c)
            ReDim Preserve sFields(2)
            For i As Integer = 0 To 2
                If sFields(i) Is Nothing Then sFields(i) = ""
            Next
            Return sFields
        End Function

        Private Shared Sub WriteNet(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal sNetName As String, ByVal nField As Integer, ByVal sValue As String)
            Dim oParameter As Parameter = NetParameter(swModel, sNetName)
            If oParameter Is Nothing Then
                Dim oDefinition As AttributeDef = swApp.DefineAttribute(AttributeName)
                oDefinition.AddParameter(AttributeName, swParamType_e.swParamTypeString, 0, 0)
                oDefinition.Register()
                Dim oAttribute As SolidWorks.Interop.sldworks.Attribute = oDefinition.CreateInstance5(swModel, Nothing, AttributeName & sNetName, 0, swInConfigurationOpts_e.swAllConfiguration)
                If oAttribute Is Nothing Then Exit Sub
                oParameter = oAttribute.GetParameter(AttributeName)
            End If
            Dim sFields() As String = ReadNet(swModel, sNetName)
            If sFields Is Nothing Then sFields = {"", "", ""}
            sFields(nField) = sValue
            oParameter.SetStringValue2(Join(sFields, "V"), swInConfigurationOpts_e.swAllConfiguration, "")
        End Sub

        Private Shared Function NetParameter(ByVal swModel As ModelDoc2, ByVal sNetName As String) As Parameter
            If swModel Is Nothing OrElse sNetName Is Nothing Then Return Nothing
            Dim oFeature As Feature = swModel.FeatureByName(AttributeName & sNetName)
            If oFeature Is Nothing Then Return Nothing
            Dim oAttribute As SolidWorks.Interop.sldworks.Attribute = TryCast(oFeature.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute)
            If oAttribute Is Nothing Then Return Nothing
            Return oAttribute.GetParameter(AttributeName)
        End Function

        Private Shared Function NewColor(ByVal sNetName As String) As Integer
            Dim nColor As Integer
            If oNamed.TryGetValue(Trim(sNetName), nColor) Then Return nColor
            Dim nSum As Integer = 0
            For Each c As Char In UCase(Trim(sNetName))
                nSum += AscW(c)
            Next
            Return nOthers(nSum Mod nOthers.Length)
        End Function
    End Class
End Namespace
