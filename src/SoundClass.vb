Public Class SoundClass

    ''' <summary>
    ''' Plays a .wav file and returns at once; the sound goes on playing.
    ''' </summary>
    Public Sub PlaySoundFile(ByVal fname As String)
        Dim player As New System.Media.SoundPlayer(fname)
        player.Play()
    End Sub
End Class
