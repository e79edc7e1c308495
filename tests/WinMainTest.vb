''' <summary>
''' Runs MyOnEventUser while a one-second timer plays the user. The first tick presses Up and
''' minimizes the form, and the second records the window state and closes it.
''' </summary>
Public Class WinMainTest

    Dim Ticks As Integer, Zustand As FormWindowState

    <Fact>
    Public Sub StartsSteersSurvivesALostDeviceAndEnds()

        Dim Uhr As New Timer With {.Interval = 1000}
        ' Ticks fire only while messages are pumped, such as by DoEvents.
        AddHandler Uhr.Tick, AddressOf OnTick
        Uhr.Start()
        MyOnEventUser()
        Assert.NotEqual(FormWindowState.Minimized, Zustand)
        Assert.Equal(2.02F, MYUSER.MYMK3D.camWeltPositionZ)
        Assert.False(MYUSER.MYMK3D.DeviceLost)
        Assert.Null(MYUSER.GetDirectX3DForm())

    End Sub

    Private Sub OnTick()

        Ticks += 1
        With MYUSER.GetDirectX3DForm
            If Ticks = 1 Then
                SendKeys.SendWait("{UP}")
                .WindowState = FormWindowState.Minimized
            ElseIf Ticks = 2 Then
                Zustand = .WindowState
                .Close()
            End If
        End With

    End Sub

End Class
