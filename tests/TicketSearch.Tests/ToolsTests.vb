' Copy to clipboard, the diagnostics dialog and the crash report.
Public Class ToolsTests

    ' A main window listing the LREQ tickets of the last five days that the user may see.
    Friend Shared Function Listing(ByVal server As StandIn, Optional ByVal account As String = "admin", Optional ByVal password As String = "admin") As TicketSearch.Form1
        Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login(account, password))
        SearchTests.Search(main, AddressOf SearchTests.FiveDaysOfLREQ)
        Return main
    End Function

    Private Shared Function Copy(ByVal main As TicketSearch.Form1, ByVal format As String, ByVal selectionOnly As Boolean) As String
        ' Maps a dialog type to what Drive is handed to do with it, so the copy dialog opened by
        ' the click is filled in from this test's arguments.
        Dim handlers As New Dictionary(Of Type, Action(Of Form))
        handlers(GetType(TicketSearch.FormCopyClipboard)) =
            Sub(f As Form)
                ' The format argument is the name of the radio button to check, such as
                ' RadioButtonExcel or RadioButtonText.
                StandIn.Find(Of RadioButton)(f, format).Checked = True
                StandIn.Find(Of CheckBox)(f, "CheckBoxSelectionOnly").Checked = selectionOnly
                StandIn.Find(Of Button)(f, "btnOK").PerformClick()
            End Sub
        ' The result is read from the clipboard only after Drive returns, so it holds what the
        ' dialog's OK produced.
        StandIn.Drive(Sub() StandIn.Click(main, "btnCopyToClipboard_Click"), handlers)
        Return Clipboard.GetText()
    End Function

    <Fact>
    Public Sub CopyPutsTheRowsOnTheClipboardInBothFormats()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = Listing(server)
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            ' Only the second row is selected, so the selection-only Excel copy below gives the
            ' header plus one row: two lines.
            list.Items(1).Selected = True

            ' Splitting on CRLF with RemoveEmptyEntries drops the trailing blank, so the count is
            ' header lines plus rows only.
            Dim lines() As String = Copy(main, "RadioButtonExcel", True).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(2, lines.Length)
            ' The Excel format wraps every field in double quotes and separates the fields with
            ' tabs.
            Assert.StartsWith("""Ticket""" & vbTab & """Rev""" & vbTab, lines(0))
            Assert.StartsWith("""A000000102""" & vbTab & """00""" & vbTab, lines(1))

            ' An afternoon time keeps its hour in 24-hour form.
            list.Items(1).SubItems(1).Text = "01:30 PM"
            ' The plain text copy of all rows has a header, a dashed rule and the three listed
            ' tickets: five lines.
            lines = Copy(main, "RadioButtonText", False).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(5, lines.Length)
            Assert.StartsWith("Ticket      Rev", lines(0))
            Assert.StartsWith("----------  ---", lines(1))
            Assert.StartsWith("A000000101  00 ", lines(2))
            Assert.StartsWith("A000000102  13:30:00", lines(3))
        End Using
    End Sub

    <Fact>
    Public Sub DiagnosticsDialogTalliesTicketsByDayAndMonth()
        Using server As New StandIn()
            ' No search is run here; the dialog counts the tickets on its own.
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            Dim byDay, byMonth As String(), rules As Integer
            Dim handlers As New Dictionary(Of Type, Action(Of Form))
            handlers(GetType(TicketSearch.FormQueryInfoDlg)) =
                Sub(f As Form)
                    ' The steps run in order: refresh the rules, read their count, count the
                    ' tickets, read both tallies, then close the form so Drive can return.
                    StandIn.Click(f, "LinkLabel_RefreshRules_LinkClicked")
                    rules = StandIn.Find(Of ListView)(f, "ListViewRules").Items.Count
                    StandIn.Click(f, "LinkLabelCountTickets_LinkClicked")
                    byDay = StandIn.Find(Of ListView)(f, "ListViewTicketsByDay").Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray()
                    byMonth = StandIn.Find(Of ListView)(f, "ListViewTicketsByMonth").Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray()
                    f.Close()
                End Sub
            ' Form1_KeyUp is non-public, so it is found by reflection and invoked with
            ' Ctrl+Alt+Shift+F12 to open the diagnostics dialog.
            Dim keyUp As Reflection.MethodInfo = GetType(TicketSearch.Form1).GetMethod("Form1_KeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim messages As List(Of String) = StandIn.Drive(Sub() keyUp.Invoke(main, New Object() {main, New KeyEventArgs(Keys.F12 Or Keys.Control Or Keys.Alt Or Keys.Shift)}), handlers)
            Assert.Contains("Ticket Count Successfully Received", messages)
            ' Four tickets, one per day, give four "1" cells; the month tally is checked only by
            ' its sum of 4, since the days may fall in one month or two.
            Assert.Equal({"1", "1", "1", "1"}, byDay)
            Assert.Equal(4, byMonth.Sum(Function(c) Integer.Parse(c)))
            Assert.True(rules > 0)
        End Using
    End Sub

    <Fact>
    Public Sub CrashReportIsSentToTheServerOfTheSettingsFile()
        Using server As New StandIn()
            ' Server A's port is no number: the program crashes while it reads its settings.
            Dim ini As String = Path.ChangeExtension(New Uri(GetType(TicketSearch.Form1).Assembly.CodeBase).LocalPath, ".ini")
            File.WriteAllText(ini, String.Format("web_host=http://127.0.0.1/ticketsearch{0}web_port={1}{0}web_porta=A{0}", vbCrLf, server.Port))
            Dim received As DataTable
            ' The program is started with no link, and the temp folder as its working directory.
            Using program As Process = StandIn.Program(Nothing, Path.GetTempPath())
                Try
                    StandIn.Key(StandIn.Window("^TicketSearch$"), "space")
                    ' Polls the error_reports table up to 100 times, 200 ms apart, for about 20
                    ' seconds before giving up.
                    For attempt As Integer = 1 To 100
                        received = server.Connect().GetSqlDs("SELECT [message] FROM [error_reports]").Tables(0)
                        If received.Rows.Count > 0 Then Exit For
                        Threading.Thread.Sleep(200)
                    Next
                Finally
                    ' Killing the program and deleting the broken settings file in Finally keeps
                    ' later tests from starting with it.
                    program.Kill()
                    File.Delete(ini)
                End Try
            End Using
            ' The report names the host and the web_port value, followed by a line feed.
            Assert.Contains("Server: 127.0.0.1:" & server.Port & vbLf, CStr(received.Rows(0)(0)))
            Assert.Contains("InvalidCastException", CStr(received.Rows(0)(0)))
        End Using
    End Sub

End Class
