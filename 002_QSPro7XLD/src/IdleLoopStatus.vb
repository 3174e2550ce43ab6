''' <summary>
''' What a player reports it is doing, as the state field of its currentItemBeingPlayed status
''' (see TNETLoader.ParseCurrentItemString). 0 is idle, 24 a video file and 26 the tuner, as the
''' loader reads them; the other numbers are this program's own choice.
''' </summary>
Public Class IdleLoopStatus

    Public Enum StateCode
        Idle = 0
        IdleWithStreamAddress = 1
        Image = 2
        ImageWithStreamAddress = 3
        ImageWhileStreaming = 4
        Streaming = 5
        PlayerError = 10
        StreamServerError = 11
        NetworkError = 12
        UnknownError = 13
        PlayingVideoFile = 24
        PlayingAudioFile = 25
        PlayingTuner = 26
        PlayingPictureFile = 27
        PlayingBrowserFile = 28
        FilePlayError = 29
    End Enum

End Class
