' Part of the application server stand-in: the voice-recording servers, which can't be had. A GET
' of /<base64 of "client_name:yyMMddHHmmss:client_secs">/<ticket>.wav answers a made-up PCM WAV
' of client_secs seconds (a plain tone) for a call listed in voice_recordings (seed.sql), and
' HTTP 500 for any other.
Public Module Voice

    ' run: the server's query with its parameters @p0, @p1...
    Public Function Recording(ByVal run As Func(Of String, String(), DataTable), ByVal urlPath As String) As Byte()
        Dim parts As Match = Regex.Match(urlPath, "^/(.+)/([^/]+)\.wav$")
        If Not parts.Success Then Return Nothing
        Dim key As String
        Try
            key = Encoding.ASCII.GetString(Convert.FromBase64String(parts.Groups(1).Value))
        Catch ex As FormatException
            Return Nothing
        End Try
        If run("SELECT ticket FROM voice_recordings WHERE recording_key = @p0 AND ticket = @p1", New String() {key, parts.Groups(2).Value}).Rows.Count = 0 Then Return Nothing
        Return Tone(Integer.Parse(key.Substring(key.LastIndexOf(":") + 1)))
    End Function

    ' An 8 kHz, 8-bit mono PCM WAV of a 440 Hz tone.
    Private Function Tone(ByVal seconds As Integer) As Byte()
        Const Rate As Integer = 8000
        Dim samples As Integer = seconds * Rate
        Dim output As New MemoryStream()
        Dim w As New BinaryWriter(output)
        w.Write(Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + samples) : w.Write(Encoding.ASCII.GetBytes("WAVEfmt "))
        w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(Rate) : w.Write(Rate) : w.Write(CShort(1)) : w.Write(CShort(8))
        w.Write(Encoding.ASCII.GetBytes("data")) : w.Write(samples)
        For i As Integer = 0 To samples - 1
            w.Write(CByte(128 + 60 * Math.Sin(2 * Math.PI * 440 * i / Rate)))
        Next
        w.Flush()
        Return output.ToArray()
    End Function

End Module
