' Stand-in for Managed DirectX: no 3D; the device is lost while the window is minimized.
Namespace Microsoft.DirectX.Direct3D

    Public Class DeviceLostException
        Inherits Exception
    End Class

    Public Class Device

        Dim Window As Form
        Public Ambient As Color

        Public Sub New(ByVal window As Form)

            Me.Window = window

        End Sub

        Public Sub Clear(ByVal color As Color)

            Using g As Graphics = Window.CreateGraphics()
                g.Clear(color)
            End Using

        End Sub

        Public Sub DrawText(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal color As Color)

            Using g As Graphics = Window.CreateGraphics(), b As New SolidBrush(color)
                g.DrawString(text, Window.Font, b, x, y)
            End Using

        End Sub

        Public Sub Present()

            If Window.WindowState = FormWindowState.Minimized Then Throw New DeviceLostException

        End Sub

        ''' <summary>
        ''' Empty here, unlike a real Direct3D reset, which restores a lost device.
        ''' </summary>
        Public Sub Reset()

        End Sub

    End Class

End Namespace
