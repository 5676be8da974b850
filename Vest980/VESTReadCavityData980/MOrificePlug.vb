' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes

Namespace VESTReadCavityData980

    ''' <summary>
    ''' The part-wide cavity look-ups the orifice-plug and cavity commands call without a
    ''' LayoutVariables object of their own; each one asks a LayoutVariables for the part.
    ''' </summary>
    Public Module MOrificePlug

        Public Function IsVirtualMode(ByVal swApp As SldWorks, ByVal Model As Object, Optional ByVal ShowMessage As Boolean = False) As Boolean
            Return LayoutVariables.IsVirtualMode(swApp, Model, ShowMessage)
        End Function

        Public Function GetCavityDataWithGUID(ByVal swApp As SldWorks, ByVal Model As Object, ByVal GUID As String) As CavityData
            Return New LayoutVariables(swApp, Model).GetCavityDataWithGUID(swApp, Model, GUID)
        End Function

        Public Function DeleteCavityOrFootPrint(ByVal swApp As SldWorks, ByVal Model As Object, ByVal Feature As Object, Optional ByVal WholeFootprint As Boolean = True,
                                                Optional ByVal DeleteReferences As Boolean = True, Optional ByVal DeleteAttached As Boolean = True) As Boolean
            Return New LayoutVariables(swApp, Model).DeleteCavityOrFootPrint(swApp, Model, Feature, WholeFootprint, DeleteReferences, DeleteAttached)
        End Function

    End Module

End Namespace
