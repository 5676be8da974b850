''' <summary>
''' The CAD main window as an owner for Form.Show and Form.ShowDialog: it wraps the window handle
''' that Frame.GetHWnd returns, so dialogs stay above the CAD window.
''' </summary>
Public Class SolidWorksWindow
    Implements System.Windows.Forms.IWin32Window

    Private ReadOnly hWnd As IntPtr

    Public Sub New(ByVal handle As IntPtr)
        hWnd = handle
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return hWnd
        End Get
    End Property
End Class
