Namespace Telrotix
    ''' <summary>
    ''' Plays the wav sounds embedded in the program.
    ''' </summary>
    Public Module WinMM
        ''' <summary>
        ''' Plays the embedded wav of that name to its end; a name that is not embedded throws.
        ''' </summary>
        Public Sub PlayWavResource(ByVal name As String)
            Using wav As System.IO.Stream = GetType(WinMM).Assembly.GetManifestResourceStream(name)
                Dim player As New System.Media.SoundPlayer(wav)
                player.PlaySync()
            End Using
        End Sub
    End Module
End Namespace
