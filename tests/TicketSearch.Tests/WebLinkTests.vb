' Starting from the center's web login link, and the CMS delivery export.
Public Class WebLinkTests

    ' What the program's web login answers for the link: "OK" or its refusal (read from mono's
    ' trace of LoginFromWeb's return), or Nothing where it returns none within a minute.
    Private Shared Function LoginAnswer(ByVal link As String) As String
        Dim answer As String = Nothing
        ' Set from the output callback once the trace line arrives, so the wait below can end
        ' before its full minute.
        Dim answered As New Threading.ManualResetEvent(False)
        Using program As Process = StandIn.Program(link, Path.GetTempPath(), "--trace=M:TicketSearch.LanletraCommands:LoginFromWeb",
                                                   Sub(sender As Object, e As DataReceivedEventArgs)
                                                       ' e.Data is Nothing when the output stream ends,
                                                       ' hence the empty-string fallback; the group
                                                       ' captures everything after "STRING:<word>:" up to
                                                       ' the final bracket.
                                                       Dim leave As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(If(e.Data, ""), "LEAVE: TicketSearch\.LanletraCommands:LoginFromWeb .*\[STRING:\w+:(.*)\]$")
                                                       If leave.Success Then
                                                           answer = leave.Groups(1).Value
                                                           answered.Set()
                                                       End If
                                                   End Sub)
            ' On timeout the answer stays Nothing, and the program is killed either way.
            answered.WaitOne(60000)
            program.Kill()
        End Using
        Return answer
    End Function

    <Fact>
    Public Sub FreshLinkLogsInAndStaleOrWrongOneIsRefused()
        Using server As New StandIn()
            ' A link stamped 25 hours back is past the 24-hour limit, and a wrong password is
            ' refused with its own message.
            Assert.Equal("OK", LoginAnswer(server.Server.Link("oper1", "oper1", Now)))
            Assert.Equal("ERR - Login credentials are more than 24 hours old, log in again!", LoginAnswer(server.Server.Link("oper1", "oper1", Now.AddHours(-25))))
            Assert.Equal("ERR - Invalid account or password", LoginAnswer(server.Server.Link("oper1", "wrong", Now)))
        End Using
    End Sub

    <Fact>
    Public Sub CmsExportWritesOneFilePerSelectedTicket()
        ' A fresh GUID-named folder keeps this run's export files apart from anything else in the
        ' temp folder.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Dim previous As String = Environment.CurrentDirectory
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = ToolsTests.Listing(server, "CMS", "cms")
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            ' Selecting rows 0 and 2 exports tickets A000000101 and A000000103, one file for each.
            list.Items(0).Selected = True
            list.Items(2).Selected = True
            Dim handlers As New Dictionary(Of Type, Action(Of Form))
            ' The prompt is a plain Form with a single TextBox; its OK button is matched with the
            ' "&" mnemonic marker removed.
            handlers(GetType(Form)) =
                Sub(f As Form)
                    f.Controls.OfType(Of TextBox).Single().Text = "RBW01"
                    f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                End Sub
            Dim keyUp As Reflection.MethodInfo = GetType(TicketSearch.Form1).GetMethod("Form1_KeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Try
                ' The program writes its files by a relative path, so the current directory points
                ' at the test folder and is restored in Finally.
                Environment.CurrentDirectory = folder
                StandIn.Drive(Sub() keyUp.Invoke(main, New Object() {main, New KeyEventArgs(Keys.F11 Or Keys.Control Or Keys.Alt Or Keys.Shift)}), handlers)
            Finally
                Environment.CurrentDirectory = previous
            End Try
        End Using
        ' Under Mono the program's "TICKETS\<date>_<n>.txt" is a file of that name in the folder.
        Dim files As String() = Directory.GetFiles(folder, "TICKETS\*").OrderBy(Function(f) f).ToArray()
        ' Sorting the names puts the file of the first selected ticket first, which the checks
        ' below rely on.
        Assert.Equal(2, files.Length)
        Dim first As String = File.ReadAllText(files(0))
        Assert.Contains("Subject: LORVEMEX RBW01 ", first)
        Assert.Contains("A000000101 NORM NORM", first)
        Assert.Contains(vbCrLf & "RBW01 00001 STANDIN ", first)
        Assert.Contains("MAPLE RIDGE RD", first)
        Assert.Contains("A000000103", File.ReadAllText(files(1)))
        Directory.Delete(folder, True)
    End Sub

End Class
