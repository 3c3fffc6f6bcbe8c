' The ticket window's voice recording of the call, from the stand-in's recording server.
Public Class VoiceTests

    Private Shared Function Play(ByVal server As StandIn, ByVal ticket As String, ByVal revision As String, ByRef recording As Byte()) As List(Of String)
        Using display As TicketSearch.FormTicketDisplay = StandIn.OpenTicket(StandIn.MainWindow(server.Login()), ticket, revision)
            Dim messages As List(Of String) = StandIn.Drive(Sub() StandIn.Find(Of Button)(display, "btnVoiceRecording").PerformClick(), New Dictionary(Of Type, Action(Of Form)))
            recording = CType(GetType(TicketSearch.FormTicketDisplay).GetField("m_WAV_Recording", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(display), Byte())
            Return messages
        End Using
    End Function

    <Fact>
    Public Sub RecordingIsDownloadedAndAMissingOneIsReported()
        Using server As New StandIn()
            Dim recording As Byte() = Nothing
            Assert.Empty(Play(server, "A000000101", "00", recording))
            Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(recording, 0, 4))
            Assert.Equal(44 + 95 * 8000, recording.Length)

            Assert.Equal({"No voice recording found for this ticket."}, Play(server, "A000000103", "01", recording))
            Assert.Null(recording)
        End Using
    End Sub

End Class
