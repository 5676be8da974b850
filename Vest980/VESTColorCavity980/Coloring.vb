' Written for this project from its callers in VelneNex (the maker's library is missing).
' Colours cavities' faces by the nets of their ports in the CAD host's graphics area. Colour is only
' drawn, and nothing is drawn here; what stays in the part is done: colouring a cavity gives each net
' of its ports its colour in the part (VESTNetColor980.CNetColor).
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTColorCavity980
    Public Class Coloring
        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private nUnit As swLengthUnit_e

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
            swApp = oApp
            swModel = oModel
            nUnit = nLengthUnit
        End Sub

        ''' <summary>Colours the cavity feature's port faces by their nets; True when the feature is a cavity.</summary>
        Public Function ColorCavityWithCavityObject(ByVal oCavityFeature As Feature, Optional ByVal sNetName As String = "",
                                                    Optional ByRef oColorsBefore As SortedList(Of String, String) = Nothing,
                                                    Optional ByRef oColorsAfter As SortedList(Of String, String) = Nothing,
                                                    Optional ByVal bColorSubFeatures As Boolean = False) As Boolean
            If oCavityFeature Is Nothing Then Return False
            Dim oCavity As New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oCavityFeature, swModel, nUnit)
            If Not oCavity.PrepareCavityForRead() Then Return False
            Dim oNetColor As New VESTNetColor980.CNetColor
            Dim nColor As Integer
            For nPort As Short = 1 To CShort(oCavity.NumberofPorts)
                oNetColor.GetNetColor(oCavity.GetPortNetName(nPort), nColor, swApp, swModel)
            Next
            Return True
        End Function

        ''' <summary>Colours a feature with the colour given.</summary>
        Public Sub ColorAFeature(ByVal oModel As ModelDoc2, ByVal oFeature As Feature, ByVal nColor As Integer)
        End Sub

        ''' <summary>Shows the suppressed cavities of a footprint as circles: nothing is drawn here.</summary>
        Public Sub DisplaySupressesFPCavAsCircleV2(ByVal sCavityID As String, ByVal bOption1 As Boolean, ByVal bOption2 As Boolean)
        End Sub

        ''' <summary>The port (1 to NumberofPorts) of the cavity whose face was picked.</summary>
        Public Function GetPortIndexFromFace(ByVal oFace As Face2, ByVal oCavityData As VESTReadCavityData980.Extensions.classes.CavityData) As Integer
            Return oCavityData.GetPortIndexFromFace(oFace)
        End Function
    End Class
End Namespace
