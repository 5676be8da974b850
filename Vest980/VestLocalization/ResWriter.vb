' Written for this project from its caller in TeltaTo980 (the maker's library is missing).
' Saves a form's title, control texts and tool tips, in the format of Strings.xml (see ResManager.vb),
' to <local application data>/VestLocalization/<FormName>.xml, as a starting point for a translation.
Imports System.Xml

Namespace VestLocalization
    Public Class ResWriter
        Public Sub SaveToResourceFile(ByVal oControls As Control.ControlCollection, ByVal sFormText As String, ByVal oToolTips As Collection)
            Dim sForm As String = ResManager.FormName(oControls)
            Dim oDoc As New XmlDocument
            oDoc.AppendChild(oDoc.CreateElement("strings"))
            AddEntry(oDoc, sForm, sFormText)
            For Each oControl As Control In ResManager.AllControls(oControls)
                If oControl.Text <> "" Then AddEntry(oDoc, sForm & "." & oControl.Name, oControl.Text)
                If oToolTips IsNot Nothing Then
                    For Each oToolTip As ToolTip In oToolTips
                        Dim sTip As String = oToolTip.GetToolTip(oControl)
                        If sTip <> "" Then AddEntry(oDoc, sForm & "." & oControl.Name & ".ToolTip", sTip)
                    Next
                End If
            Next
            Dim sFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "VestLocalization")
            IO.Directory.CreateDirectory(sFolder)
            oDoc.Save(IO.Path.Combine(sFolder, sForm & ".xml"))
        End Sub

        Private Sub AddEntry(ByVal oDoc As XmlDocument, ByVal sKey As String, ByVal sText As String)
            Dim oNode As XmlElement = oDoc.CreateElement("s")
            oNode.SetAttribute("key", sKey)
            oNode.InnerText = sText
            oDoc.DocumentElement.AppendChild(oNode)
        End Sub
    End Class
End Namespace
