Imports System.IO
Imports System.Media

' Plays a WAV file held in memory. The flags are the PlaySound ones that the callers pass:
' 1 (SND_ASYNC) plays without waiting.
Public Class Sound
    Private Const SND_ASYNC As Integer = 1

    Private Shared m_Player As SoundPlayer

    Public Shared Sub PlayWaveBuffer(ByVal buffer() As Byte, ByVal flags As Integer)
        PlayStop(flags)
        m_Player = New SoundPlayer(New MemoryStream(buffer))
        If (flags And SND_ASYNC) = SND_ASYNC Then
            m_Player.Play()
        Else
            m_Player.PlaySync()
        End If
    End Sub

    Public Shared Sub PlayStop(ByVal flags As Integer)
        If m_Player IsNot Nothing Then
            m_Player.Stop()
            m_Player = Nothing
        End If
    End Sub
End Class
