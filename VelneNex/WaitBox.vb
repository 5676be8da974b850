Public Class WaitBox
    Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' The manager is shared, so closing any WaitBox clears it for all of them.
    ''' </summary>
    Private Sub WaitBox_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        resManager = Nothing
    End Sub
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' SetResourceManager must be called before each construction, because resManager is used here.
    ''' </summary>
    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()
        ' This method localizes the controls on the form
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
