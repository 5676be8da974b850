' Stand-in, written for this project from its callers in VelneNex (the maker's library is missing).
' Slots: cuts a slot or an undercut into a cavity of the part. The maker's feature-building code is
' not here: no feature is cut, and the feature handed back is Nothing (the callers then write no
' data for it). SlotData and UnderCutdata read and write a slot's or undercut's data through
' VESTReadCavityData980's CavityData, as the other cavity features are read.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTCreateSlot980
    Public Class Slots
        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal sAccessCode As String)
        End Sub

        Public Sub DrawUndercutFeature(ByVal oParentCavity As Object, ByVal sComponentID As String, ByVal dCenterOffset As Double, ByVal dHeight As Double,
                                       ByVal dDepth As Double, ByVal dRadius As Double, ByVal oRotation As Object, ByVal sNetName As String, ByVal sCavityID As String,
                                       ByVal sMachiningID As String, ByVal bOption As Boolean, ByRef oUnderCutFeature As Feature, ByVal bIsBuiltIn As Boolean,
                                       ByVal bMandatory As Boolean)
            oUnderCutFeature = Nothing
        End Sub

        Public Sub DrawSlotFeature(ByVal oParentFeature As Feature, ByVal sComponentID As String, ByVal dWidth As Double, ByVal dDepth As Double,
                                   ByVal dDiameter As Double, ByVal oRotation As Object, ByVal sNetName As String, ByVal sCavityID As String,
                                   ByVal sMachiningID As String, ByRef oSlotFeature As Feature, ByVal oOption As Object, ByVal oCenterPoint As MathPoint)
            oSlotFeature = Nothing
        End Sub
    End Class

    ''' <summary>The data of a slot feature of the part.</summary>
    Public Class SlotData
        Protected oData As VESTReadCavityData980.Extensions.classes.CavityData

        Public Sub New(ByVal oApp As SldWorks, ByVal oFeature As Feature, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
            oData = New VESTReadCavityData980.Extensions.classes.CavityData(oApp, oFeature, oModel, nLengthUnit)
            oData.PrepareCavityForRead()
        End Sub

        Public Property Circle0Depth As String
            Get
                Return oData.Circle0Depth
            End Get
            Set(ByVal value As String)
                oData.Circle0Depth = value
            End Set
        End Property

        ''' <summary>Writes the changed data back to the feature.</summary>
        Public Sub Update()
            oData.Update()
        End Sub
    End Class

    ''' <summary>The data of an undercut feature of the part.</summary>
    Public Class UnderCutdata
        Inherits SlotData

        Public Sub New(ByVal oApp As SldWorks, ByVal oFeature As Feature, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
            MyBase.New(oApp, oFeature, oModel, nLengthUnit)
        End Sub

        Public ReadOnly Property Circle0Angle As String
            Get
                Return oData.Circle0Angle
            End Get
        End Property

        Public Property Port1NetName As String
            Get
                Return oData.GetPortNetName(1)
            End Get
            Set(ByVal value As String)
                oData.SetPortNetName(1, value)
            End Set
        End Property
    End Class
End Namespace
