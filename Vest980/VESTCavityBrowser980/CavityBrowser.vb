' Stand-in, written for this project from its callers in VelneNex (the maker's library is missing).
' The add-in's browser of the part's cavities. The callers hold its refresh while they change the part
' (differUpdate = True) and then ask it to refresh (UpdateBrowser). No browser is shown here.
Namespace VESTCavityBrowser980
    Public Class CavityBrowser
        ''' <summary>While True the browser waits with its refresh.</summary>
        Public differUpdate As Boolean

        Public Sub UpdateBrowser()
        End Sub
    End Class
End Namespace
