<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    <Fact>
    Public Sub ClosingTheMainWindowSavesTheLayoutAndEndsTheProgram()
        ' A fresh temporary directory serves as XDG_DATA_HOME, so the file checked at the end can
        ' only come from this run.
        Dim data As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' The program gets as its argument the text that server.Server.Link builds for oper1 at
        ' the current time.
        Using server As New StandIn(), program As Process = StandIn.Program(server.Server.Link("oper1", "oper1", Now), data)
            ' Waits for the main window by title, then sends it WM_DELETE_WINDOW as a close box
            ' would.
            StandIn.CloseWindow(StandIn.Window("^Ticket Search  --"))
            Dim ended As Boolean = program.WaitForExit(30000)
            ' A program still running after 30 seconds is killed, so that no process outlives the
            ' test, and the assertion then fails.
            If Not ended Then program.Kill()
            Assert.True(ended)
            Assert.Equal(0, program.ExitCode)
        End Using
        Assert.True(File.Exists(data & "\LANLETRA\TicketSearchColumns.ini"))
    End Sub

    <Fact>
    Public Sub RequestEnvelopeDecodesBackWithTheCipher()
        Dim listener As New HttpListener()
        Dim port As Integer = StandIn.FreePort()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Dim body As String = Nothing
        ' Takes exactly one request, keeps its body and answers "OK". The Join below makes body
        ' safe to read afterwards.
        Dim server As New Threading.Thread(
            Sub()
                Dim context As HttpListenerContext = listener.GetContext()
                Using reader As New StreamReader(context.Request.InputStream)
                    body = reader.ReadToEnd()
                End Using
                Dim reply() As Byte = Text.Encoding.ASCII.GetBytes("OK")
                context.Response.OutputStream.Write(reply, 0, reply.Length)
                context.Response.Close()
            End Sub)
        server.Start()

        Dim commands As New TicketSearch.LanletraCommands("127.0.0.1", CShort(port), "dispatch1", "secret", Now)
        ' GetCommand is expected to return the reply body unchanged.
        Assert.Equal("OK", commands.GetCommand("getini;a;b"))
        server.Join()
        listener.Stop()

        ' The first six characters and the rest of the body go to Crypto.f with False. Its result
        ' is expected to be a stamp ending in " GMT", a semicolon, then user, password and command
        ' joined by semicolons.
        Dim plain As String = TicketSearch.Crypto.f(body.Substring(0, 6), False, body.Substring(6))
        Dim stamp As String = plain.Substring(0, plain.IndexOf(";"))
        Assert.EndsWith(" GMT", stamp)
        ' The stamp must lie within five minutes of the current UTC time.
        Assert.True(Math.Abs((CDate(stamp.Replace(" GMT", "")) - DateTime.UtcNow).TotalMinutes) < 5)
        Assert.Equal("dispatch1;secret;getini;a;b", plain.Substring(stamp.Length + 1))
    End Sub

End Class
