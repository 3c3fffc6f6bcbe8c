' The search jobs of the main window: SEARCH → FormSearch → criteria → GetSQL → the stand-in →
' the ticket list, driven as a user drives the dialogs.
Public Class SearchTests

    ' Opens SEARCH in the main window, lets fill set up the dialog, then presses the button named
    ' (btnSearch or btnCount). A dialog that is refused, or that opens again, is cancelled. Gives
    ' the message boxes shown.
    Friend Shared Function Search(ByVal main As TicketSearch.Form1, ByVal fill As Action(Of TicketSearch.FormSearch), Optional ByVal button As String = "btnSearch") As List(Of String)
        ' Holds the first FormSearch dialog the handler is given. Drive hands the same dialog over
        ' again on later ticks once the handler has returned. Within a second of the click, a
        ' repeat sighting is left alone so the button's work can finish. After that second, or for
        ' any other dialog, the handler cancels it so the modal call in Drive's action can return.
        Dim first As Form = Nothing
        Dim clicked As Date
        Dim handlers As New Dictionary(Of Type, Action(Of Form))
        ' Drive looks handlers up by f.GetType(), so only a dialog whose exact type is FormSearch
        ' reaches this handler.
        handlers(GetType(TicketSearch.FormSearch)) =
            Sub(f As Form)
                If first Is Nothing Then
                    first = f
                    fill(CType(f, TicketSearch.FormSearch))
                    ' PerformClick runs the button's click handler right here on the window's
                    ' thread, so clicked is stamped only after that handler has returned.
                    StandIn.Find(Of Button)(f, button).PerformClick()
                    clicked = Now
                ElseIf f IsNot first OrElse (Now - clicked).TotalSeconds > 1 Then
                    ' Cancelling closes a dialog that was refused and left open, or one that
                    ' opened again after the search, so btnNewSearch_Click can return.
                    f.DialogResult = DialogResult.Cancel
                End If
            End Sub
        ' btnNewSearch_Click takes two parameters, so StandIn.Click calls it with (Nothing,
        ' Nothing). Its modal dialog is worked by the handler above, and Drive returns the texts
        ' of the message boxes that were read and closed meanwhile.
        Return StandIn.Drive(Sub() StandIn.Click(main, "btnNewSearch_Click"), handlers)
    End Function

    Private Shared Function Listed(ByVal main As TicketSearch.Form1) As String
        Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
        ' Sorting makes the comparison independent of the list's own order: items A000000103 and
        ' A000000101 give "A000000101,A000000103", and an empty list gives "".
        Return String.Join(",", list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray())
    End Function

    Friend Shared Sub FromDaysAgo(ByVal search As Form, ByVal days As Integer)
        ' Only the FROM picker changes, and the TO date keeps what the dialog set. Today has no
        ' time part, so days = 5 gives midnight five days back.
        StandIn.Find(Of DateTimePicker)(search, "DateTimePicker_Completed_FROM").Value = Today.AddDays(-days)
    End Sub

    ' The LREQ tickets of the last five days (A000000101, -102, -103 for an unlimited user).
    Friend Shared Sub FiveDaysOfLREQ(ByVal search As TicketSearch.FormSearch)
        FromDaysAgo(search, 5)
        StandIn.Find(Of ComboBox)(search, "ComboBox_TicketCategory").Text = "LREQ"
    End Sub

    ''' <summary>
    ''' Each row names a criterion set by the Select Case below and the sorted, comma-joined tickets
    ''' expected. "completed" matches no Case, so it searches with the dialog's defaults alone, and
    ''' "nothing" expects an empty list.
    ''' </summary>
    <Theory>
    <InlineData("completed", "A000000103")>
    <InlineData("ticket", "A000000101")>
    <InlineData("work date", "A000000101")>
    <InlineData("member", "A000000101,A000000103")>
    <InlineData("county", "A000000101,A000000104")>
    <InlineData("response", "A000000101")>
    <InlineData("grid", "A000000101,A000000104")>
    <InlineData("type", "A000000102")>
    <InlineData("street", "A000000103")>
    <InlineData("nothing", "")>
    Public Sub SearchListsTheMatchingTickets(ByVal criterion As String, ByVal expected As String)
        ' Disposing the StandIn stops its server, and its long-term server if one was started,
        ' even when an assertion fails.
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            Dim messages As List(Of String) = Search(main,
                Sub(f)
                    Select Case criterion
                        ' Only the digits 101 are typed, and A000000101 is expected, so the ticket
                        ' box is expected to match on part of the number.
                        Case "ticket" : StandIn.Find(Of TextBox)(f, "txtTicket").Text = "101"
                        Case "work date"
                            ' The completed-date filter is switched off and the work-date filter
                            ' on. The window runs from midnight two days ahead to 23:00 that same
                            ' day.
                            StandIn.Find(Of CheckBox)(f, "CheckBox_Completed").Checked = False
                            StandIn.Find(Of CheckBox)(f, "CheckBox_WorkDate").Checked = True
                            StandIn.Find(Of DateTimePicker)(f, "DateTimePicker_WorkDate_FROM").Value = Today.AddDays(2)
                            StandIn.Find(Of DateTimePicker)(f, "DateTimePicker_WorkDate_TO").Value = Today.AddDays(2).AddHours(23)
                        Case "member" : FromDaysAgo(f, 5) : StandIn.Find(Of ComboBox)(f, "ComboBox_Member").Text = "RBW01"
                        Case "county"
                            FromDaysAgo(f, 5)
                            Dim counties As ComboBox = StandIn.Find(Of ComboBox)(f, "ComboBox_County")
                            ' FindString gives the index of the first item starting with "ALDER",
                            ' or -1 when there is none, which leaves no county selected.
                            counties.SelectedIndex = counties.FindString("ALDER")
                        ' Index 1 is the response list's second entry.
                        Case "response" : FromDaysAgo(f, 5) : StandIn.Find(Of ComboBox)(f, "ComboBoxResponse").SelectedIndex = 1
                        Case "grid" : FromDaysAgo(f, 5) : StandIn.Find(Of TextBox)(f, "txtGrids1").Text = "N40W82A"
                        Case "type" : FromDaysAgo(f, 5) : StandIn.Find(Of ComboBox)(f, "ComboBox_TicketType").Text = "EMER"
                        Case "street" : FromDaysAgo(f, 5) : StandIn.Find(Of TextBox)(f, "txtStreet").Text = "PEBBLE"
                        Case "nothing" : StandIn.Find(Of TextBox)(f, "txtCompany").Text = "NO SUCH COMPANY"
                    End Select
                End Sub)
            ' A refused search shows a message box, so none may have appeared.
            Assert.Empty(messages)
            Assert.Equal(expected, Listed(main))
            ' The If is needed because "".Split gives one empty element. "A000000101,A000000104"
            ' gives 2, and "" gives 0.
            Dim count As Integer = If(expected = "", 0, expected.Split(","c).Length)
            ' 0 gives "No Tickets Found", 1 gives "1 Ticket Found", and 2 gives "2 Tickets Found".
            Assert.Equal(If(count = 0, "No Tickets Found", count & If(count = 1, " Ticket Found", " Tickets Found")),
                         StandIn.Find(Of Label)(main, "Label_TicketCount").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ResultListIsFilledOnTheWindowsOwnThread()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            Dim fillers As New HashSet(Of Integer)
            ' Each ColumnWidthChanged raised while the list is filled records the thread it was
            ' raised on. If none is raised, the set stays empty and the check below fails.
            AddHandler StandIn.Find(Of ListView)(main, "ListViewTickets").ColumnWidthChanged, Sub() fillers.Add(Threading.Thread.CurrentThread.ManagedThreadId)
            Search(main, AddressOf FiveDaysOfLREQ)
            Assert.Equal("A000000101,A000000102,A000000103", Listed(main))
            ' The set must hold this thread's id and no other.
            Assert.Equal({Threading.Thread.CurrentThread.ManagedThreadId}, fillers)
        End Using
    End Sub

    <Fact>
    Public Sub UserLimitedToItsMembersSeesOnlyTheirTickets()
        Using server As New StandIn()
            ' Logs in as mbruser and gets the main window back from ToolsTests.Listing. The search
            ' it ran is expected to list just these two tickets.
            Dim main As TicketSearch.Form1 = ToolsTests.Listing(server, "mbruser", "mbruser")
            Assert.Equal("A000000101,A000000103", Listed(main))
        End Using
    End Sub

    <Fact>
    Public Sub InvalidSearchesAreRefusedWithTheFormsMessage()
        Using server As New StandIn()
            ' One login serves all four runs, but each run gets a new main window, so nothing from
            ' one refused search carries over to the next.
            Dim app As TicketSearch.AppData = server.Login()
            Dim refusals As New List(Of String)
            ' The order matters, since refusals(i) is checked against fill i: 40 days back exceeds
            ' the range, FROM two days ahead is later than TO, all output columns are unticked,
            ' and a three-day range alone is not enough criteria.
            For Each fill As Action(Of TicketSearch.FormSearch) In {
                    Sub(f) FromDaysAgo(f, 40),
                    Sub(f) StandIn.Find(Of DateTimePicker)(f, "DateTimePicker_Completed_FROM").Value = Today.AddDays(2),
                    Sub(f) StandIn.Click(f, "LinkLabel_Columns_Check_None_LinkClicked"),
                    Sub(f) FromDaysAgo(f, 3)}
                Dim main As TicketSearch.Form1 = StandIn.MainWindow(app)
                ' Every message of a run is joined with "|" so that Contains can find the expected
                ' one among them.
                refusals.Add(String.Join("|", Search(main, fill).ToArray()))
                ' A refused search must leave the ticket list empty.
                Assert.Equal("", Listed(main))
            Next
            Assert.Contains("Maximum range of 31 days exceeded", refusals(0))
            Assert.Contains("From Date is later than the To Date", refusals(1))
            Assert.Contains("No Output Columns specified", refusals(2))
            Assert.Contains("at least one search criteria", refusals(3))
        End Using
    End Sub

    <Fact>
    Public Sub OutputColumnUntickedInTheListIsLeftOutOfTheSearch()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            Dim unticked As String = Nothing, wasTicked As Boolean
            Search(main,
                Sub(f)
                    FiveDaysOfLREQ(f)
                    ' The Columns tab is shown first so that ListViewColumns is laid out and
                    ' GetItemAt can hit-test its rows.
                    StandIn.Find(Of TabControl)(f, "TabControl1").SelectedTab = StandIn.Find(Of TabPage)(f, "TabPage_COLUMNS")
                    ' The row that a click on the list's first line hits.
                    Dim columns As ListView = StandIn.Find(Of ListView)(f, "ListViewColumns")
                    ' Hit-tests x = 40, two pixels below the top of the first row, as a mouse
                    ' click there would. It gives Nothing when no row lies at that point.
                    Dim row As ListViewItem = columns.GetItemAt(40, columns.Items(0).Bounds.Top + 2)
                    ' Leaving early keeps wasTicked False, so Assert.True(wasTicked) below fails
                    ' instead of a null error.
                    If row Is Nothing Then Return
                    wasTicked = row.Checked
                    row.Checked = False
                    ' The row's Tag is cast to CTicketColumn, and its ColumnLabel is the header
                    ' text looked for among the ticket list's columns.
                    unticked = CType(row.Tag, TicketSearch.CTicketColumn).ColumnLabel()
                End Sub)
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            Assert.True(wasTicked)
            Assert.NotEmpty(list.Items)
            ' The unticked column's label must be missing from the result list's headers.
            Assert.DoesNotContain(unticked, list.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
        End Using
    End Sub

    <Fact>
    Public Sub CountShowsTheNumberAndReopensTheSearch()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            ' The first dialog counts; the one that opens after the count is cancelled.
            Dim shown As Integer = 0, counted As Date
            Dim handlers As New Dictionary(Of Type, Action(Of Form))
            handlers(GetType(TicketSearch.FormSearch)) =
                Sub(f As Form)
                    If shown = 0 Then
                        shown = 1
                        ' Clears the ticket type before counting. The count expects one match.
                        StandIn.Find(Of ComboBox)(f, "ComboBox_TicketType").Text = ""
                        StandIn.Find(Of Button)(f, "btnCount").PerformClick()
                        counted = Now
                    ElseIf (Now - counted).TotalSeconds > 1 Then
                        shown = 2
                        ' Cancelling the dialog that is still, or again, showing ends
                        ' btnNewSearch_Click.
                        f.DialogResult = DialogResult.Cancel
                    End If
                End Sub
            ' Exactly one message box is expected, with this text, singular noun included.
            Assert.Equal({"There are 1 matching Ticket"}, StandIn.Drive(Sub() StandIn.Click(main, "btnNewSearch_Click"), handlers))
            ' A value of 2 shows that a search dialog was showing more than a second after the
            ' count.
            Assert.Equal(2, shown)
            ' Counting must not fill the ticket list.
            Assert.Equal("", Listed(main))
        End Using
    End Sub

    <Fact>
    Public Sub ResetRestoresTheDefaultsAndFillsTheListsOnce()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            Dim members, membersAfterReset As Integer, ticketAfterReset As String = Nothing
            Search(main,
                Sub(f)
                    ' The item count before Reset is compared with the count after it. With 12
                    ' members before, 12 are expected after, while 24 would mean the list was
                    ' filled twice.
                    members = StandIn.Find(Of ComboBox)(f, "ComboBox_Member").Items.Count
                    StandIn.Find(Of TextBox)(f, "txtTicket").Text = "101"
                    StandIn.Find(Of Button)(f, "btnReset").PerformClick()
                    ticketAfterReset = StandIn.Find(Of TextBox)(f, "txtTicket").Text
                    membersAfterReset = StandIn.Find(Of ComboBox)(f, "ComboBox_Member").Items.Count
                End Sub)
            Assert.Equal("", ticketAfterReset)
            Assert.Equal(members, membersAfterReset)
            ' After Reset the search runs on the defaults, so it expects the same single ticket as
            ' the "completed" row of the theory.
            Assert.Equal("A000000103", Listed(main))
        End Using
    End Sub

    <Fact>
    Public Sub ResetAlsoClearsTheVerifiedFilterOfTheLastSearch()
        ' The center is passed on to AppServer.Server.
        Using server As New StandIn("UTAH")
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            ' The first search leaves ComboBoxVerified at index 2. The second search opens a new
            ' dialog and presses Reset in it.
            Search(main, Sub(f) StandIn.Find(Of ComboBox)(f, "ComboBoxVerified").SelectedIndex = 2)
            Dim verifiedAfterReset As Integer = -1
            Search(main,
                Sub(f)
                    StandIn.Find(Of Button)(f, "btnReset").PerformClick()
                    verifiedAfterReset = StandIn.Find(Of ComboBox)(f, "ComboBoxVerified").SelectedIndex
                End Sub)
            ' Reset must put the verified filter back at index 0.
            Assert.Equal(0, verifiedAfterReset)
        End Using
    End Sub

    <Fact>
    Public Sub ResponsePickedAfterTheMemberEnablesTheLink()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            Dim linkEnabled As Boolean = False
            Search(main,
                Sub(f)
                    ' The member is set before the response, and this order is what the test name
                    ' names.
                    StandIn.Find(Of ComboBox)(f, "ComboBox_Member").Text = "RBW01"
                    StandIn.Find(Of ComboBox)(f, "ComboBoxResponse").SelectedIndex = 1
                    linkEnabled = StandIn.Find(Of CheckBox)(f, "CheckBoxLinkResponseToMember").Enabled
                End Sub)
            Assert.True(linkEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub HelpTabIsKeptWithItsTextForUtahOnly()
        ' Each center gets a fresh server and login.
        For Each center As String In {"UTAH", "VUPS"}
            Using server As New StandIn(center)
                Dim helpText As String = Nothing
                Search(StandIn.MainWindow(server.Login()),
                    Sub(f)
                        Dim tabs As TabControl = StandIn.Find(Of TabControl)(f, "TabControl1")
                        ' Looks the help tab up by name with FirstOrDefault, so a missing tab
                        ' leaves helpText Nothing instead of throwing.
                        Dim help As TabPage = tabs.TabPages.Cast(Of TabPage).FirstOrDefault(Function(t) t.Name = "TabPage_HELP")
                        If help IsNot Nothing Then helpText = StandIn.Find(Of RichTextBox)(help, "RichTextBox_HELP").Text
                    End Sub)
                ' UTAH must keep the tab with text, and VUPS must have no tab at all.
                If center = "UTAH" Then Assert.False(String.IsNullOrWhiteSpace(helpText)) Else Assert.Null(helpText)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ListSortsByColumnAndSelectsAllWithCtrlA()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = ToolsTests.Listing(server)
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            ' The column-click handler is private, so it is fetched by reflection and invoked with
            ' the list as sender.
            Dim click As Reflection.MethodInfo = GetType(TicketSearch.Form1).GetMethod("ListViewTickets_ColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' The list starts in ascending ticket order, and one click on column 0 reverses it.
            Assert.Equal({"A000000101", "A000000102", "A000000103"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            click.Invoke(main, New Object() {list, New ColumnClickEventArgs(0)})
            Assert.Equal({"A000000103", "A000000102", "A000000101"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())

            ' A single selected row turns on btnTicketDetails.
            list.Items(1).Selected = True
            Assert.True(StandIn.Find(Of Button)(main, "btnTicketDetails").Enabled)
            ' Ctrl+A goes through the private KeyDown handler and selects all three rows. With
            ' several rows selected, Details is expected to turn off while Print and Copy stay on.
            GetType(TicketSearch.Form1).GetMethod("ListViewTickets_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, New Object() {list, New KeyEventArgs(Keys.Control Or Keys.A)})
            Assert.Equal(3, list.SelectedItems.Count)
            Assert.False(StandIn.Find(Of Button)(main, "btnTicketDetails").Enabled)
            Assert.True(StandIn.Find(Of Button)(main, "btnPrint").Enabled)
            Assert.True(StandIn.Find(Of Button)(main, "btnCopyToClipboard").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ColumnLayoutIsSavedAndRestoredAtTheNextStart()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            ' The form's controls are set up before the search, as Form1's start does.
            main.InitFormControls()
            ' Ticks the default output columns so that the result list has enough columns for
            ' index 3.
            Search(main, Sub(f) StandIn.Click(f, "LinkLabel_Columns_Check_Default_LinkClicked"))
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            ' Remembers the header at collection index 3, then moves it to display position 0.
            Dim third As String = list.Columns(3).Text
            list.Columns(3).DisplayIndex = 0
            ' Writes the current display order through the program's own save routine.
            StandIn.Click(main, "HELPER_SaveListViewTicketsColumnOrder")

            ' A new login and window act as the next start.
            Dim restarted As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            ' The saved order is read before InitFormControls builds the list, which is the order
            ' this check needs.
            restarted.m_AppData.m_SearchWindowColumnOrder.LoadSettings()
            restarted.InitFormControls()
            Dim columns As ListView.ColumnHeaderCollection = StandIn.Find(Of ListView)(restarted, "ListViewTickets").Columns
            ' Single throws unless exactly one header sits at display position 0, and that header
            ' must be the one moved.
            Assert.Equal(third, columns.Cast(Of ColumnHeader).Single(Function(c) c.DisplayIndex = 0).Text)
        End Using
    End Sub

End Class
