''' <summary>
''' Frame rates whose values are frames per second, for EndeSynchronisation.
''' </summary>
Public Module mModul

    Public Enum FRAMES
        FPS40 = 40
    End Enum

End Module
