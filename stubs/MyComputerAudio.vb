' Stand-in for the sound device behind My.Computer.Audio.Play, compiled into XPTrackClient.
' Under Mono the base Play loads the file on a thread-pool thread, and a missing Windows sound
' file ends the process; this Audio only notes what it would play.
Namespace My

    Partial Friend Class MyComputer

        Private ReadOnly m_Audio As New NotingAudio()

        Public Shadows ReadOnly Property Audio() As NotingAudio
            Get
                Return m_Audio
            End Get
        End Property

    End Class

    Friend Class NotingAudio

        Public Sub Play(ByVal sLocation As String)
            System.Diagnostics.Trace.WriteLine("Audio.Play: " & sLocation)
        End Sub

    End Class

End Namespace
