' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
' The texts are in Strings.xml beside this file, embedded in Vest980.dll as "VestLocalization.Strings.xml":
'   <strings><s key="Key">English text</s> ...</strings>
' GetString keys are the keys the code asks for; a form's title and its controls' texts and tool tips
' use the keys "FormName", "FormName.ControlName" and "FormName.ControlName.ToolTip".
Imports System.Xml

Namespace VestLocalization
    Public Class ResManager
        Private Shared oStrings As Dictionary(Of String, String)

        Public Sub New()
            If oStrings Is Nothing Then oStrings = LoadStrings()
        End Sub

        Private Shared Function LoadStrings() As Dictionary(Of String, String)
            Dim oDict As New Dictionary(Of String, String)(StringComparer.Ordinal)
            Using oStream As IO.Stream = GetType(ResManager).Assembly.GetManifestResourceStream("VestLocalization.Strings.xml")
                Dim oDoc As New XmlDocument
                oDoc.Load(oStream)
                For Each oNode As XmlElement In oDoc.DocumentElement.SelectNodes("s")
                    oDict(oNode.GetAttribute("key")) = oNode.InnerText
                Next
            End Using
            Return oDict
        End Function

        ''' <summary>The text for the key. A key the file does not hold gives the key itself.</summary>
        Public Function GetString(ByVal sKey As String) As String
            Dim sText As String = Nothing
            If sKey IsNot Nothing AndAlso oStrings.TryGetValue(sKey, sText) Then Return sText
            Return sKey
        End Function

        ''' <summary>Sets the form's title and its controls' texts from the file; a control without an entry keeps its text.</summary>
        Public Sub UpdateFromResourceFile(ByVal oControls As Control.ControlCollection, ByRef sFormText As String)
            Dim sForm As String = FormName(oControls)
            Dim sText As String = Nothing
            If oStrings.TryGetValue(sForm, sText) Then sFormText = sText
            For Each oControl As Control In AllControls(oControls)
                If oStrings.TryGetValue(sForm & "." & oControl.Name, sText) Then oControl.Text = sText
            Next
        End Sub

        ''' <summary>Sets the controls' tool tips from the file; a control without an entry keeps its tool tip.</summary>
        Public Sub UpdateToolTipFromResourseFile(ByVal oControls As Control.ControlCollection, ByVal oToolTip As ToolTip)
            If oToolTip Is Nothing Then Exit Sub
            Dim sForm As String = FormName(oControls)
            Dim sText As String = Nothing
            For Each oControl As Control In AllControls(oControls)
                If oStrings.TryGetValue(sForm & "." & oControl.Name & ".ToolTip", sText) Then oToolTip.SetToolTip(oControl, sText)
            Next
        End Sub

        Friend Shared Function FormName(ByVal oControls As Control.ControlCollection) As String
            Dim oForm As Form = oControls.Owner.FindForm()
            If oForm Is Nothing Then Return oControls.Owner.Name
            Return oForm.Name
        End Function

        Friend Shared Function AllControls(ByVal oControls As Control.ControlCollection) As List(Of Control)
            Dim oList As New List(Of Control)
            For Each oControl As Control In oControls
                oList.Add(oControl)
                oList.AddRange(AllControls(oControl.Controls))
            Next
            Return oList
        End Function
    End Class
End Namespace
