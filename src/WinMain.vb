' Runs one DirectX 3D session from start to exit. MyOnEventUser shows the 3D form, activates
' MYUSER.MYMK3D on it, places the camera, sets ambient light and loads textures into slots 1 to 3.
' It then draws frames until GetKeyAscii returns Escape. Device lost and reset events release and
' reload the same textures, and teardown undoes setup in reverse order.
Imports UserDefault
Imports System.Drawing
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX

Friend Module WinMain

    ''' <summary>
    ''' Shared by every routine here; its MYMK3D member holds the device, camera and textures.
    ''' </summary>
    Public MYUSER As New cUserDefault
    Public MyDeviceLost As Boolean
    Dim MyMode As Boolean
    Dim Num As Integer

    ''' <summary>
    ''' End runs as soon as MyOnEventUser returns, so all cleanup must happen inside that routine.
    ''' </summary>
    Sub Main()

        MyOnEventUser()
        End

    End Sub
    Public Sub LeseAlleSurfaces()

        MYUSER.MYMK3D.LeseTextur(1, "bmp\blatt.bmp", 0, 0, False)
        MYUSER.MYMK3D.LeseTextur(2, "bmp\wolken.bmp", 0, 0, False)
        MYUSER.MYMK3D.LeseTextur(3, "bmp\trocken.bmp", 0, 0, False)

    End Sub
    ''' <summary>
    ''' Slot numbers must match LeseAlleSurfaces, because OnMyDeviceReset reloads exactly what this
    ''' releases.
    ''' </summary>
    Public Sub LöscheAlleSurfaces()

        MYUSER.MYMK3D.LöscheTextur(1)
        MYUSER.MYMK3D.LöscheTextur(2)
        MYUSER.MYMK3D.LöscheTextur(3)

    End Sub
    Public Sub InitAllVertexes()

        Num = 0

    End Sub
    Public Sub KillAllVertexes()


        Num = 0

    End Sub
    Private Sub OnMyDeviceLost(ByVal TheForm As Form)

        KillAllVertexes()
        LöscheAlleSurfaces()


    End Sub
    Private Sub OnMyDeviceReset(ByVal TheForm As Form)

        MYUSER.MYMK3D.SetzeAllgemeinesLicht(Color.DarkGray)
        LeseAlleSurfaces()

        InitAllVertexes()

    End Sub
    Sub MyOnEventUser()

        Dim Ende As Boolean
        MyMode = True


        MYUSER.ShowDirectX3DForm()
        MYUSER.MYMK3D.Aktiviere(MYUSER.GetDirectX3DForm)

        MYUSER.MYMK3D.camWeltPositionX = 1.25F
        MYUSER.MYMK3D.camWeltPositionY = 0.5F
        MYUSER.MYMK3D.camWeltPositionZ = 2.0F

        MYUSER.MYMK3D.camRotatedX = 90S
        MYUSER.MYMK3D.camRotatedY = 90S

        MYUSER.MYMK3D.SetzeViewCam(MYUSER.MYMK3D.camRotatedX, MYUSER.MYMK3D.camRotatedY)
        MYUSER.MYMK3D.SetzeAllgemeinesLicht(Color.DarkGray)


        LeseAlleSurfaces()


        InitAllVertexes()

        ' Handlers are attached only after the first load, so a loss before this point does not
        ' reach them.
        AddHandler MYUSER.MYMK3D.MyDeviceLost, AddressOf OnMyDeviceLost
        AddHandler MYUSER.MYMK3D.MyDeviceReset, AddressOf OnMyDeviceReset

        Do
            ' The current frame still finishes before the loop ends.
            If (MYUSER.GetKeyAscii() = Keys.Escape) Then
                Ende = True
            End If
            ' While the device is lost, no frame is drawn and DoEvents keeps the form's messages
            ' processed.
            If MYUSER.MYMK3D.DeviceLost = False Then
                Try
                    MYUSER.MYMK3D.StartSynchronisation(False)

                    ' Saves the camera position before SchaueCam and BerechneCam may change it
                    ' this frame.
                    MYUSER.MYMK3D.camWeltPositionXBackup = MYUSER.MYMK3D.camWeltPositionX
                    MYUSER.MYMK3D.camWeltPositionYBackup = MYUSER.MYMK3D.camWeltPositionY
                    MYUSER.MYMK3D.camWeltPositionZBackup = MYUSER.MYMK3D.camWeltPositionZ

                    Call MYUSER.MYMK3D.SchaueCam(0.02F, 5S)

                    MYUSER.MYMK3D.BerechneCam()


                    MYUSER.MYMK3D.TextAusgabe(0, 5, "close to exit", True)


                    MYUSER.MYMK3D.EndeSynchronisation(mModul.FRAMES.FPS40)

                Catch ex As Direct3D.DeviceLostException
                    ' A loss during a frame is caught here; the loop continues rather than ending.
                    MYUSER.MYMK3D.ProgrammMaximieren(MYUSER.GetDirectX3DForm)
                End Try
            Else
                Application.DoEvents()
            End If

        Loop Until Ende = True

        ' Detaching first means neither handler runs during the teardown below.
        RemoveHandler MYUSER.MYMK3D.MyDeviceLost, AddressOf OnMyDeviceLost
        RemoveHandler MYUSER.MYMK3D.MyDeviceReset, AddressOf OnMyDeviceReset

        KillAllVertexes()

        LöscheAlleSurfaces()

        MYUSER.MYMK3D.DeAktiviere()

        MYUSER.DeleteDirectX3DForm()


    End Sub

End Module
