' Stand-in, written for this project from its callers in VelneNex (the maker's library is missing).
' The assembly envelope: the space a valve or fitting in a cavity takes above the face, drawn as a
' body from the cavity's envelope dimensions (CCavityStructure.Free9). The maker's feature-building code
' is not here: no envelope body is made, and there is none to delete.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTAssyEnvelope980
    Public Class CreateEnvelope
        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        End Sub

        Public Sub CreateEnvelope(ByVal oCavityFeature As Feature, ByVal sEnvelopeDimensions As String, Optional ByVal bOption1 As Boolean = False, Optional ByVal bOption2 As Boolean = False)
        End Sub
    End Class

    Public Class DeleteEnvelope
        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        End Sub

        Public Sub DeleteVirtualEnvelopeBeforeRotation(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal oCavityFeature As Feature)
        End Sub
    End Class
End Namespace
