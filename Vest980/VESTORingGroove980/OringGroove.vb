' Stand-in, written for this project from its callers in VelneNex (the maker's library is missing).
' Cuts a library cavity's O-ring groove into the cavity. The maker's feature-building code is not
' here: no groove is cut, and the groove feature handed back is Nothing.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTORingGroove980
    Public Class OringGroove
        ''' <summary>Whether the groove is part of the library cavity (not added by the user).</summary>
        Public bIsBuiltInOR As Boolean

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        End Sub

        Public Sub CreateOringGroove(ByVal oCavity As Object, ByVal dGrooveRadius As Double, ByVal dDiameter As Double, ByVal dGrooveWidth As Double,
                                     ByVal dGrooveDepth As Double, ByVal sDashNumber As String, ByVal bIsCounterbore As Boolean, ByVal dCircle0Dia As Double,
                                     ByVal sComponentID As String, ByRef oGrooveFeature As Feature, Optional ByVal bSeparateID As Boolean = False,
                                     Optional ByRef sMachiningID As String = "", Optional ByVal oOption As Object = Nothing, Optional ByVal bOption As Boolean = False)
            oGrooveFeature = Nothing
        End Sub

        Public Sub CreateOringVirtualGroove(ByVal oCavity As Object, ByVal dGrooveRadius As Double, ByVal dDiameter As Double, ByVal dGrooveWidth As Double,
                                            ByVal dGrooveDepth As Double, ByVal sDashNumber As String, ByVal bIsCounterbore As Boolean, ByVal dCircle0Dia As Double,
                                            ByVal sComponentID As String, ByRef oGrooveFeature As Feature, ByVal sMachining() As String, ByVal bSeparateID As Boolean,
                                            ByRef sMachiningID As String, ByVal oOption As Object, ByVal bOption As Boolean)
            oGrooveFeature = Nothing
        End Sub
    End Class
End Namespace
