' Stand-in, written for this project from its callers in VelneNex (the maker's library is missing).
' The assembly envelope: the space a valve or fitting in a cavity takes above the face, from the
' cavity's envelope dimensions (CCavityStructure.Free9, "width;length;height"). It is drawn as its
' outline on the cavity's face, a sketch found and shown or hidden the way frmDisplayFPEnvelope finds
' it; the maker's body-building code is not here: no envelope body is made, and there is none to delete.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes

Namespace VESTAssyEnvelope980
    Public Class CreateEnvelope
        Private ReadOnly swApp As SldWorks
        Private ReadOnly model As ModelDoc2
        Private ReadOnly lengthUnit As swLengthUnit_e

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
            swApp = oApp
            model = oModel
            lengthUnit = nLengthUnit
        End Sub

        ''' <summary>
        ''' Draws the envelope of a cavity: a sketch on the cavity's face holding a rectangle of the
        ''' envelope's width and length about the cavity's centre, its centre point tied to the
        ''' point of the cavity's selection sketch (so it is that sketch's child), carrying the
        ''' attribute ENVELOPESKETCHID-&lt;component&gt; whose REFFEATUREID is the cavity's ID.
        ''' </summary>
        Public Sub CreateEnvelope(ByVal oCavityFeature As Feature, ByVal sEnvelopeDimensions As String, Optional ByVal bOption1 As Boolean = False, Optional ByVal bOption2 As Boolean = False)
            Dim cd As New CavityData(swApp, oCavityFeature, model, lengthUnit)
            Dim selection As Sketch = Nothing
            Dim face As Face2 = Nothing
            If Not (cd.PrepareCavityForRead AndAlso cd.GetCavitySelectionSketch(selection) AndAlso cd.GetCavityFace(face)) Then Exit Sub
            Dim dims() As String = Split(If(sEnvelopeDimensions, ""), ";")
            If dims.Length < 2 OrElse Not IsNumeric(dims(0)) OrElse Not IsNumeric(dims(1)) Then Exit Sub
            Dim u As New Utility
            Dim w As Double = u.ChangeValueInInternalUnit(CDbl(dims(0)), lengthUnit) / 2
            Dim l As Double = u.ChangeValueInInternalUnit(CDbl(dims(1)), lengthUnit) / 2
            Dim cavityPoint As SketchPoint = CType(selection.GetSketchPoints2, Object())(0)
            Dim centre As MathPoint = cd.getCavityCenterPointOnFace(CType(swApp.GetMathUtility, MathUtility))

            model.ClearSelection2(True)
            face.Select2(False, 0)
            model.InsertSketch2(True)
            Dim sk As Sketch = CType(model.GetActiveSketch2, Sketch)
            Dim p() As Double = CType(CType(centre.MultiplyTransform(sk.ModelToSketchTransform), MathPoint).ArrayData, Double())
            model.CreateLine2(p(0) - w, p(1) - l, 0, p(0) + w, p(1) - l, 0)
            model.CreateLine2(p(0) + w, p(1) - l, 0, p(0) + w, p(1) + l, 0)
            model.CreateLine2(p(0) + w, p(1) + l, 0, p(0) - w, p(1) + l, 0)
            model.CreateLine2(p(0) - w, p(1) + l, 0, p(0) - w, p(1) - l, 0)
            Dim mid As SketchPoint = CType(model.CreatePoint2(p(0), p(1), 0), SketchPoint)
            mid.Select4(False, Nothing)
            cavityPoint.Select4(True, Nothing)
            model.SketchAddConstraints("sgCOINCIDENT")
            model.ClearSelection2(True)
            model.InsertSketch2(True)

            Dim def As AttributeDef = CType(swApp.DefineAttribute("VestMDTools"), AttributeDef)
            def.AddParameter(CavityData.RefIDParameter, swParamType_e.swParamTypeString, 0, 0)
            def.Register()
            Dim att As SolidWorks.Interop.sldworks.Attribute = CType(def.CreateInstance5(model, sk, "ENVELOPESKETCHID-" & cd.ComponentID, 0, swInConfigurationOpts_e.swAllConfiguration), SolidWorks.Interop.sldworks.Attribute)
            If att IsNot Nothing Then CType(att.GetParameter(CavityData.RefIDParameter), Parameter).SetStringValue2(cd.CavityID, swInConfigurationOpts_e.swAllConfiguration, "")
        End Sub
    End Class

    Public Class DeleteEnvelope
        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        End Sub

        Public Sub DeleteVirtualEnvelopeBeforeRotation(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal oCavityFeature As Feature)
        End Sub
    End Class
End Namespace
