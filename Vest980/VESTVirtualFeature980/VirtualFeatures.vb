' Stand-in, written for this project from its callers in VelneNex (the maker's library is missing).
' The virtual (light-weight) cavities, undercuts and slots that the code inserts when the part is in
' virtual mode (LayoutVariables.IsVirtualMode). The maker's feature-building code is not here: no
' virtual feature is made, and the feature handed back is Nothing.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTVirtualFeature980
    Public Class VESTVirtualFeature
        ''' <summary>Names of the attributes of virtual features.</summary>
        Public Class CVRPConst
            ''' <summary>The attribute of a virtual child cavity that holds its parent's feature ID.</summary>
            Public Const sVirtualParentFeatureID As String = "VirtualParentFeatureID"
        End Class
    End Class

    ''' <summary>A virtual cavity or footprint (with its child cavities).</summary>
    Public Class VirtualFootprint
        Private oFeature As Feature

        ''' <summary>The component ID the inserted cavity gets.</summary>
        Public ComponetID As String

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByVal oCavityStruct As Object, Optional ByVal oChildCavities As Object = Nothing)
        End Sub

        ''' <summary>Inserts the cavity on the face at the point, turned by the angle; True when it was made.</summary>
        Public Function InsertCavity(ByVal oFace As Face2, ByVal oPoint As Object, Optional ByVal dRotation As Double = 0, Optional ByVal bOption1 As Boolean = True, Optional ByVal bOption2 As Boolean = True) As Boolean
            oFeature = Nothing
            Return False
        End Function

        ''' <summary>The feature made by InsertCavity.</summary>
        Public ReadOnly Property GetFeature As Feature
            Get
                Return oFeature
            End Get
        End Property

        ''' <summary>Records the child's feature ID in its parent.</summary>
        Public Sub UpdateChildInfoInParent(ByVal nParentFeatureID As Integer, ByVal nChildFeatureID As Integer)
        End Sub
    End Class

    ''' <summary>A virtual undercut of a cavity.</summary>
    Public Class VirtualUC
        Public CavityID As String

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByVal oParentCavity As Object, ByVal dDiameter As Double,
                       ByVal dHeight As Double, ByVal dOffset As Double, ByVal dDepth As Double, ByVal dRotation As Double, ByVal sComponentID As String,
                       ByVal sMachiningID As String, ByVal sNetName As String, ByVal bIsBuiltIn As Boolean)
        End Sub

        Public Function CreateUC(ByVal bOption As Boolean) As Feature
            Return Nothing
        End Function
    End Class

    ''' <summary>A virtual slot of a cavity.</summary>
    Public Class VirtualSlot
        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByVal oParentCavity As Object, ByVal dDiameter As Double,
                       ByVal dWidth As Double, ByVal dDepth As Double, ByVal dRotation As Double, ByVal sComponentID As String, ByVal sMachiningID As String,
                       ByVal sNetName As String)
        End Sub

        Public Sub SetSlotId(ByVal sCavityID As String)
        End Sub

        Public Function CreateSlot(ByVal bOption As Boolean) As Feature
            Return Nothing
        End Function

        Public Function CreateSlotAtLocation(ByVal bOption As Boolean, ByVal oCenterPoint As MathPoint, ByVal oOption As Object) As Feature
            Return Nothing
        End Function
    End Class
End Namespace
