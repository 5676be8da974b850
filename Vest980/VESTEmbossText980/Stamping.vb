' Stand-in, written for this project from its callers in VelneNex (the maker's library is missing).
' Stamps (engraves) a cavity's text into the face beside it. The maker's feature-building code is not
' here: the text settings are kept, and CreateStampingText makes no feature.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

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

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal oPart As Object, ByVal nLengthUnit As swLengthUnit_e)
        End Sub

        Public Sub CreateStampingText(ByVal oPoint As MathPoint, ByVal oFace As Face2, ByVal sText As String, ByVal oCavityFeature As Feature, ByVal dRotation As Double,
                                      ByVal bOption1 As Boolean, ByVal oOption1 As Object, ByVal bNewSketch As Boolean, ByVal oOption2 As Object, ByVal dDepthOfCut As Double)
        End Sub
    End Class
End Namespace
