''' <summary>
''' One sound of the game, loaded from a WAV stream. Play starts it and returns at once, so the
''' game goes on while it plays.
''' </summary>
Public Class CSound
    Dim player As Media.SoundPlayer

    Public Sub New(ByVal stream As IO.Stream)
        player = New Media.SoundPlayer(stream)
    End Sub

    Sub Play()
        player.Play()
    End Sub
End Class
