' Written for this project from its callers in VelneNex (the maker's library is missing).
' Previews of cavities and slots in the CAD host's graphics area. They are only drawn, and nothing is
' drawn here: every member does nothing.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTCavityGraphics980
    Public Class CreateGraphics
        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        End Sub

        Public Sub CreateGraphicsFromData(ByVal oCavityData As Object, ByVal oCavityStruct As Object, ByVal oChildStructs As Object, ByVal oCenterPoint As MathPoint,
                                          ByVal oFace As Face2, Optional ByVal bOption1 As Boolean = False, Optional ByVal bOption2 As Boolean = False)
        End Sub

        Public Sub CreateGraphicsFromDataV3(ByVal oCavityData As Object, ByVal oSuppressedFootprints As Object, ByVal oCavityStruct As Object, ByVal oChildStructs As Object,
                                            ByVal oCenterPoint As MathPoint, ByVal oFace As Face2, ByVal bOption1 As Boolean, ByVal bOption2 As Boolean)
        End Sub

        Public Sub CreateSlotGraphics(ByVal SlotDia As Object, ByVal SlotDepthOrWidth As Object, ByVal SlotWidthOrAngle As Object, ByVal SlotRotation As Object,
                                      ByVal AngleAlpha As Object, ByVal AngleBeta As Object, ByVal oPoint As MathPoint, ByVal oFace As Face2, ByVal bOption As Boolean)
        End Sub

        Public Sub TransformGraphics(ByVal oTransform As MathTransform)
        End Sub

        Public Sub showGraphics()
        End Sub

        Public Sub showGraphicsNew(ByVal bShow As Boolean)
        End Sub

        Public Sub CleanUP()
        End Sub
    End Class
End Namespace
