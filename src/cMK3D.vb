Imports Microsoft.DirectX.Direct3D

''' <summary>
''' Wraps a device for one form. It keeps the camera position and turns it by the arrow keys, times
''' each frame, and tracks when the device is lost and reset.
''' </summary>
Public Class cMK3D

    Public Event MyDeviceLost(ByVal TheForm As Form)
    Public Event MyDeviceReset(ByVal TheForm As Form)
    ''' <summary>
    ''' Set when Present throws DeviceLostException. It is cleared only by a resize that leaves the
    ''' window not minimized.
    ''' </summary>
    Public DeviceLost As Boolean
    Public camWeltPositionX, camWeltPositionY, camWeltPositionZ As Single
    Public camWeltPositionXBackup, camWeltPositionYBackup, camWeltPositionZBackup As Single
    Public camRotatedX, camRotatedY As Short
    ''' <summary>
    ''' Look direction with length 1, set by SetzeViewCam. SchaueCam moves the camera along it.
    ''' </summary>
    Dim BlickX, BlickY, BlickZ As Single
    Dim WithEvents MyForm As Form
    Dim MyDevice As Device
    ''' <summary>
    ''' Only the last key is kept, so a second press before SchaueCam runs replaces the first.
    ''' </summary>
    Dim MyKey As Keys
    ''' <summary>
    ''' Four slots, indexes 0 to 3, addressed by Nr.
    ''' </summary>
    Dim Texturen(3) As Image
    Dim Uhr As New Stopwatch

    Public Sub Aktiviere(ByVal TheForm As Form)

        MyForm = TheForm
        MyDevice = New Device(TheForm)

    End Sub

    Private Sub MyForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyForm.KeyDown

        MyKey = e.KeyCode

    End Sub

    Private Sub MyForm_Resize() Handles MyForm.Resize

        ' A resize while the window is still minimized does nothing, and the device stays lost.
        If DeviceLost And MyForm.WindowState <> FormWindowState.Minimized Then
            MyDevice.Reset()
            DeviceLost = False
            RaiseEvent MyDeviceReset(MyForm)
        End If

    End Sub

    Public Sub DeAktiviere()

        MyDevice = Nothing

    End Sub

    Public Sub LeseTextur(ByVal Nr As Integer, ByVal Datei As String, ByVal Breite As Integer, ByVal Hoehe As Integer, ByVal Transparent As Boolean)

        Texturen(Nr) = Image.FromFile(Datei.Replace("\", "/"))

    End Sub

    Public Sub LöscheTextur(ByVal Nr As Integer)

        Texturen(Nr).Dispose()
        Texturen(Nr) = Nothing

    End Sub

    Public Sub SetzeAllgemeinesLicht(ByVal Farbe As Color)

        MyDevice.Ambient = Farbe

    End Sub

    Public Sub SetzeViewCam(ByVal RotX As Short, ByVal RotY As Short)

        ' Degrees become radians. RotY is measured from the Y axis and RotX turns within the XZ
        ' plane. For example, RotX 90 and RotY 90 give a direction of roughly (0, 0, 1).
        Dim X As Double = RotX * Math.PI / 180, Y As Double = RotY * Math.PI / 180
        BlickX = Math.Cos(X) * Math.Sin(Y)
        BlickY = Math.Cos(Y)
        BlickZ = Math.Sin(X) * Math.Sin(Y)

    End Sub

    Public Sub SchaueCam(ByVal Schritt As Single, ByVal Winkel As Short)

        Select Case MyKey
            Case Keys.Up, Keys.Down
                ' Negating the step lets the same sums move the camera backward.
                If MyKey = Keys.Down Then Schritt = -Schritt
                camWeltPositionX += Schritt * BlickX
                camWeltPositionY += Schritt * BlickY
                camWeltPositionZ += Schritt * BlickZ
            Case Keys.Left
                ' Turning changes only the angle. The look direction follows only when BerechneCam
                ' runs.
                camRotatedX += Winkel
            Case Keys.Right
                camRotatedX -= Winkel
        End Select
        ' The key is consumed, so one press gives one step.
        MyKey = 0

    End Sub

    Public Sub BerechneCam()

        SetzeViewCam(camRotatedX, camRotatedY)

    End Sub

    Public Sub TextAusgabe(ByVal X As Integer, ByVal Y As Integer, ByVal Text As String, ByVal Hell As Boolean)

        MyDevice.DrawText(Text, X, Y, If(Hell, Color.White, Color.Black))

    End Sub

    Public Sub StartSynchronisation(ByVal Hell As Boolean)

        ' Marks the start of the frame for the wait in EndeSynchronisation.
        Uhr.Restart()
        MyDevice.Clear(If(Hell, Color.White, Color.Black))

    End Sub

    Public Sub EndeSynchronisation(ByVal Rate As FRAMES)

        Try
            MyDevice.Present()
        Catch ex As DeviceLostException
            DeviceLost = True
            RaiseEvent MyDeviceLost(MyForm)
            ' The exception is rethrown, so the frame wait is skipped and the caller must handle
            ' the loss.
            Throw
        End Try
        Do
            Application.DoEvents()
        Loop Until Uhr.ElapsedMilliseconds >= 1000 \ Rate

    End Sub

    Public Sub ProgrammMaximieren(ByVal TheForm As Form)

        TheForm.WindowState = FormWindowState.Maximized

    End Sub

End Class
