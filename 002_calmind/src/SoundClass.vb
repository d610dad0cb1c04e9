''' <summary>
''' Plays a WAV file through the framework's sound player and returns when it has finished.
''' calmind uses it for due audio reminders, LittleDoc for its sound commands and cue sounds.
''' </summary>
Public Class SoundClass
    Public Sub PlaySoundFile(ByVal filename As String)
        Dim player As New System.Media.SoundPlayer(IO.Path.GetFullPath(filename))
        player.PlaySync()
    End Sub
End Class
