Partial Public Class App
    Inherits System.Windows.Application

    Public Sub New()
        ' The emulator takes this frame from RootVisual and navigates it.
        RootVisual = New Microsoft.Phone.Controls.PhoneApplicationFrame
    End Sub

End Class
