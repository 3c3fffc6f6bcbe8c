' Starting from the center's web login link, and the CMS delivery export.
Public Class WebLinkTests

    ' Whether the program, started with the link, logs its start with the stand-in in time.
    Private Shared Function StartsFrom(ByVal server As StandIn, ByVal link As String, ByVal seconds As Integer) As Boolean
        Dim exe As String = New Uri(GetType(TicketSearch.Form1).Assembly.CodeBase).LocalPath
        Using program As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ """ & link & """") With {.UseShellExecute = False})
            Try
                For attempt As Integer = 1 To seconds * 5
                    If server.Connect().GetSqlDs("SELECT [account] FROM [program_log] WHERE [account] = 'oper1'").Tables(0).Rows.Count > 0 Then Return True
                    Threading.Thread.Sleep(200)
                Next
                Return False
            Finally
                program.Kill()
            End Try
        End Using
    End Function

    <Fact>
    Public Sub FreshLinkLogsInAndStaleOneIsRefused()
        Using server As New StandIn()
            Assert.Null(server.Server.Link("oper1", "wrong", Now))
            Assert.False(StartsFrom(server, server.Server.Link("oper1", "oper1", Now.AddHours(-25)), 8))
            Assert.True(StartsFrom(server, server.Server.Link("oper1", "oper1", Now), 60))
        End Using
    End Sub

    <Fact>
    Public Sub CmsExportWritesOneFilePerSelectedTicket()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Dim previous As String = Environment.CurrentDirectory
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = ToolsTests.Listing(server, "CMS", "cms")
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            list.Items(0).Selected = True
            list.Items(2).Selected = True
            Dim handlers As New Dictionary(Of Type, Action(Of Form))
            handlers(GetType(Form)) =
                Sub(f As Form)
                    f.Controls.OfType(Of TextBox).Single().Text = "RBW01"
                    f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                End Sub
            Dim keyUp As Reflection.MethodInfo = GetType(TicketSearch.Form1).GetMethod("Form1_KeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Try
                Environment.CurrentDirectory = folder
                StandIn.Drive(Sub() keyUp.Invoke(main, New Object() {main, New KeyEventArgs(Keys.F11 Or Keys.Control Or Keys.Alt Or Keys.Shift)}), handlers)
            Finally
                Environment.CurrentDirectory = previous
            End Try
        End Using
        Dim files As String() = Directory.GetFiles(Path.Combine(folder, "TICKETS")).OrderBy(Function(f) f).ToArray()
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
