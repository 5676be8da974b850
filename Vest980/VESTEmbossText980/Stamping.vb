' Written for this project from its callers in VelneNex (the maker's library is missing).
' Stamps (engraves) a cavity's text into the face beside it: a sketch on the face holding the text
' (font, height in the part's unit, style and colour as set here), cut as deep as asked. The sketch
' carries the attribute VESTATTRIBUTEEMBOSSn that CavityByRevolution.ReadEmbossText reads
' (VESTPARAM_1 the text's ID, VESTPARAM_2 the cavity's CavityID, VESTPARAM_3 the rotation), counted
' in the part's VESTEMBOSSATTRIBUTECOUNTNUMBER; the stamp (the cut, or the sketch when nothing is
' cut) carries STAMPINGID-..., whose REFFEATUREID is the CavityID, as LayoutVariables looks for it.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes

Namespace VESTEmbossText980
    Public Class Stamping
        Public StampingTextSize As String
        Public StampingTextFontName As String
        Public TxtRotation As String
        Public StampingTextColor As Object
        Public TxtHAlignment As swTextJustification_e
        Public TxtVAlignment As swTextAlignmentVertical_e
        Public txtFontBold As Boolean
        Public txtFontItalic As Boolean
        Public txtFontUnderLine As Boolean
        Public txtFontStrikeThru As Boolean

        Private ReadOnly swApp As SldWorks
        Private ReadOnly oModel As ModelDoc2
        Private ReadOnly nUnit As swLengthUnit_e

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal oPart As Object, ByVal nLengthUnit As swLengthUnit_e)
            swApp = oApp
            Me.oModel = oModel
            nUnit = nLengthUnit
        End Sub

        ''' <summary>Puts the text on the face at oPoint (model coordinates) for the cavity, cut dDepthOfCut deep (metres; no cut when 0).</summary>
        Public Sub CreateStampingText(ByVal oPoint As MathPoint, ByVal oFace As Face2, ByVal sText As String, ByVal oCavityFeature As Feature, ByVal dRotation As Double,
                                      ByVal bOption1 As Boolean, ByVal oOption1 As Object, ByVal bNewSketch As Boolean, ByVal oOption2 As Object, ByVal dDepthOfCut As Double)
            Dim oCavity As New CavityData(swApp, oCavityFeature, oModel, nUnit)
            Dim oCutter As New VESTCreateSlot980.FeatureCutter(swApp, oModel)
            oModel.ClearSelection2(True)
            oFace.Select2(False, 0)
            oModel.InsertSketch2(True)
            Dim oSketch As Sketch = oModel.GetActiveSketch2
            Dim p() As Double = oPoint.MultiplyTransform(oSketch.ModelToSketchTransform).ArrayData
            Dim oText As SketchText = oModel.InsertSketchText(p(0), p(1), 0, sText, TxtHAlignment, 0, 0, 100, 0)
            Dim oFormat As TextFormat = oText.GetTextFormat
            oFormat.TypeFaceName = If(StampingTextFontName, "Arial")
            If StampingTextSize <> "" Then oFormat.CharHeight = (New Utility).ChangeValueInInternalUnit(StampingTextSize, nUnit)
            oFormat.Bold = txtFontBold : oFormat.Italic = txtFontItalic : oFormat.Underline = txtFontUnderLine : oFormat.Strikeout = txtFontStrikeThru
            oText.SetTextFormat(False, oFormat)
            If StampingTextColor IsNot Nothing Then oText.Color = CInt(StampingTextColor)
            oModel.InsertSketch2(True)
            Dim id() As Integer = oText.GetID
            AddParameters(oSketch, "VESTATTRIBUTEEMBOSS" & NextEmbossing(), {"VESTPARAM_1", id(0) & "" & id(1), "VESTPARAM_2", oCavity.CavityID, "VESTPARAM_3", dRotation.ToString(Globalization.CultureInfo.InvariantCulture)})
            Dim oStamp As Feature = oSketch
            If dDepthOfCut > 0 Then
                oModel.ClearSelection2(True)
                oSketch.Select2(False, 0)
                Dim oCut As Feature = oModel.FeatureManager.FeatureCut4(True, False, False, swEndConditions_e.swEndCondBlind, 0, dDepthOfCut, 0, False, False, False, False, 0, 0,
                                                                        False, False, False, False, False, True, True, False, False, False, 0, 0, False, False)
                If oCut IsNot Nothing Then oStamp = oCut
            End If
            oModel.ClearSelection2(True)
            oCutter.AddRefID(oStamp, "STAMPINGID-" & oCavityFeature.Name, oCavity.CavityID)
        End Sub

        ''' <summary>Counts one more stamping in the part's count attribute and gives its number (the first free one).</summary>
        Private Function NextEmbossing() As Integer
            Dim oCount As Feature = oModel.FeatureByName("VESTEMBOSSATTRIBUTECOUNTNUMBER")
            If oCount Is Nothing Then oCount = AddParameters(oModel, "VESTEMBOSSATTRIBUTECOUNTNUMBER", {"VESTEMPOSSVALUEPARAM_1", "0"})
            Dim oParam As Parameter = CType(oCount.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute).GetParameter("VESTEMPOSSVALUEPARAM_1")
            Dim n As Integer = CInt(Val(oParam.GetStringValue)) + 1
            Do While oModel.FeatureByName("VESTATTRIBUTEEMBOSS" & n) IsNot Nothing
                n += 1
            Loop
            oParam.SetStringValue2(CStr(n), swInConfigurationOpts_e.swAllConfiguration, "")
            Return n
        End Function

        ''' <summary>An attribute of this name on the owner (a feature or the part) holding the name/value pairs as text.</summary>
        Private Function AddParameters(ByVal oOwner As Object, ByVal sName As String, ByVal sValues() As String) As Feature
            Dim oDef As AttributeDef = swApp.DefineAttribute(sName)
            For i As Integer = 0 To sValues.Length - 2 Step 2
                oDef.AddParameter(sValues(i), swParamType_e.swParamTypeString, 0, 0)
            Next
            oDef.Register()
            Dim oAtt As SolidWorks.Interop.sldworks.Attribute = oDef.CreateInstance5(oModel, oOwner, sName, 1, swInConfigurationOpts_e.swAllConfiguration)
            For i As Integer = 0 To sValues.Length - 2 Step 2
                CType(oAtt.GetParameter(sValues(i)), Parameter).SetStringValue2(sValues(i + 1), swInConfigurationOpts_e.swAllConfiguration, "")
            Next
            Return oAtt
        End Function
    End Class
End Namespace
