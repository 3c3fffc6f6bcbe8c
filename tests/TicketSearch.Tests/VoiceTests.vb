' The ticket window's voice recording of the call, from the stand-in's recording server.
Public Class VoiceTests

    ' Presses the ticket window's voice button; gives the messages shown, the buffer it plays and
    ' the length it counts down.
    Private Shared Function Play(ByVal server As StandIn, ByVal ticket As String, ByVal revision As String, ByRef recording As Byte(), ByRef length As TimeSpan) As List(Of String)
        Using display As TicketSearch.FormTicketDisplay = StandIn.OpenTicket(StandIn.MainWindow(server.Login()), ticket, revision)
            Dim messages As List(Of String) = StandIn.Drive(Sub() StandIn.Find(Of Button)(display, "btnVoiceRecording").PerformClick(), New Dictionary(Of Type, Action(Of Form)))
            recording = CType(GetType(TicketSearch.FormTicketDisplay).GetField("m_WAV_Recording", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(display), Byte())
            length = CType(GetType(TicketSearch.FormTicketDisplay).GetField("m_WAV_PlayLength", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(display), TimeSpan)
            Return messages
        End Using
    End Function

    <Fact>
    Public Sub RecordingIsDownloadedAndAMissingOneIsReported()
        Using server As New StandIn()
            Dim recording As Byte() = Nothing, length As TimeSpan
            Assert.Empty(Play(server, "A000000101", "00", recording, length))
            Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(recording, 0, 4))
            Assert.Equal(TimeSpan.FromSeconds(95), length)

            Assert.Equal({"No voice recording found for this ticket."}, Play(server, "A000000103", "01", recording, length))
            Assert.Null(recording)
        End Using
    End Sub

End Class
