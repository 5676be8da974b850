' Stand-in, written for this project from its caller in VelneNex (the maker's library is missing).
' The design-rule check's window of bends and offsets of cross-drilled ports. Its caller only asks it to
' rank the cross ports anew (UpdateXPortRank); the maker's ranking is not here and changes nothing.
Imports SolidWorks.Interop.sldworks

Namespace VESTDRC980
    Public Class frmBendsOffsets
        Inherits System.Windows.Forms.Form

        Public Sub New(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal bOption As Boolean)
        End Sub

        Public Sub UpdateXPortRank()
        End Sub
    End Class
End Namespace
