' Stand-in for the CAD host: prints a part's feature tree (names, type names, suppression, dimensions, hole elements, attributes).
Imports System.Globalization
Imports System.Text
Imports SolidWorks.Interop.sldworks

Namespace SolidWorks.Host
    Public Module TreePrinter
        ''' <summary>The tree of the document, one feature a line, sub-features, dimensions and attribute parameters indented below.</summary>
        Public Function Print(ByVal doc As ModelDoc2) As String
            Dim sb As New StringBuilder
            sb.AppendLine(doc.GetTitle())
            For Each f As Feature In doc.Features
                PrintFeature(sb, f, 1)
            Next
            For Each n As Note In doc.Notes
                sb.Append("  ").Append(n.Name).Append(" [Note] ").Append(n.TagName).Append(" = ").AppendLine(n.noteText)
            Next
            Return sb.ToString()
        End Function

        Private Sub PrintFeature(ByVal sb As StringBuilder, ByVal f As Feature, ByVal depth As Integer)
            Dim pad As New String(" "c, depth * 2)
            sb.Append(pad).Append(f.Name).Append(" [").Append(f.TypeName).Append("]")
            If f.Suppressed Then sb.Append(" suppressed")
            If f.HiddenInTree Then sb.Append(" hidden")
            sb.AppendLine()
            For Each d As Dimension In f.Dimensions
                sb.Append(pad).Append("  ").Append(d.Name).Append(" = ").AppendLine(d.SystemValue.ToString("0.######", CultureInfo.InvariantCulture))
            Next
            ' A hole keeps its steps in its definition: one line an element (metres).
            Dim hole As AdvancedHoleFeatureData = TryCast(f.Definition, AdvancedHoleFeatureData)
            If hole IsNot Nothing AndAlso hole.GetNearSideElements() IsNot Nothing Then
                Dim i As Integer = 0
                For Each e As Object In CType(hole.GetNearSideElements(), Object())
                    Dim el As AdvancedHoleElementData = TryCast(e, AdvancedHoleElementData)
                    i += 1
                    If el Is Nothing Then Continue For
                    sb.Append(pad).Append("  Element").Append(i).Append(If(TypeOf el Is CountersinkElementData, " countersink", " straight"))
                    sb.Append(": diameter = ").Append(el.Diameter.ToString("0.######", CultureInfo.InvariantCulture))
                    sb.Append(", depth = ").AppendLine(Math.Max(el.BlindDepth, el.Length).ToString("0.######", CultureInfo.InvariantCulture))
                Next
            End If
            Dim a As Attribute = TryCast(f.Specific, Attribute)
            If a IsNot Nothing Then
                For Each p As Parameter In a.Params
                    sb.Append(pad).Append("  ").Append(p.Name).Append(" = ").AppendLine(p.ValueText())
                Next
            End If
            For Each s As Feature In f.SubFeatures
                PrintFeature(sb, s, depth + 1)
            Next
        End Sub
    End Module
End Namespace
