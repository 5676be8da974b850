' Finds a sketch two levels below the given feature: it steps to the feature's first sub-feature
' and, only when that is a profile, returns the sketch of the first profile among its children,
' otherwise Nothing.
Imports VESTCavityGraphics980.NetDrawAsyGraphics
Imports VESTCavityGraphics980.NetDrawAsyGraphics.CDrawAsyGraphics

Partial Public Class CavityByRevolution


#Region "Methods and constants added to ease integration with clsCavityHelper"
    Private Function GetSunCavitySelectionSketch(ByVal oFeat As SolidWorks.Interop.sldworks.Feature) As SolidWorks.Interop.sldworks.Sketch

        Dim oSketch As SolidWorks.Interop.sldworks.Sketch = Nothing

        ' oFeat is passed ByVal, so reusing it for the first sub-feature leaves the caller's
        ' reference unchanged.
        oFeat = oFeat.GetFirstSubFeature()
        If oFeat Is Nothing Then Return oSketch

        Dim oFeatSketch As Object = oFeat.GetSpecificFeature2

        If oFeat.GetTypeName = "ProfileFeature" Then
            Dim arrSubFeats As Object

            arrSubFeats = oFeat.GetChildren()
            If IsNothing(arrSubFeats) = False Then
                Dim i As Short
                Dim oSubFeat As SolidWorks.Interop.sldworks.Feature

                ' Only the first child whose type name is ProfileFeature is used; if no child
                ' matches, oSketch stays Nothing.
                For i = LBound(arrSubFeats) To UBound(arrSubFeats)
                    oSubFeat = arrSubFeats(i)
                    If oSubFeat.GetTypeName = "ProfileFeature" Then
                        oSketch = oSubFeat.GetSpecificFeature2
                        Exit For
                    End If
                Next i
                oSubFeat = Nothing
            End If
        End If

        Return oSketch
    End Function

#End Region

End Class
