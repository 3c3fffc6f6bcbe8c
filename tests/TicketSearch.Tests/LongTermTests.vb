' The data sources: the long-term storage server with its per-year databases, and e-mailing
' tickets from it.
Public Class LongTermTests

    ''' <summary>
    ''' Read once from the clock. The expected database names and dates are all relative to the
    ''' current year, so the tests hold whenever they run.
    ''' </summary>
    Private Shared ReadOnly LastYear As Integer = Now.Year - 1

    ' A main window switched to long-term storage, listing what fill searches for, by default last
    ' year's LREQ tickets.
    Private Shared Function LastYearsTickets(ByVal server As StandIn, Optional ByVal fill As Action(Of TicketSearch.FormSearch) = Nothing) As TicketSearch.Form1
        Dim app As TicketSearch.AppData = server.Login()
        ' The switch must succeed before MainWindow is built, so the window starts on long-term
        ' storage. m_szLastError becomes the assert's failure message.
        Assert.True(app.SetDataSource_LongTermServer("admin", "admin"), app.m_szLastError)
        Dim main As TicketSearch.Form1 = StandIn.MainWindow(app)
        If fill Is Nothing Then fill = Sub(f)
                                           ' Today is midnight, so the range runs from five days
                                           ' before a year ago to 23:00 on the same day a year
                                           ' ago, limited to LREQ tickets.
                                           StandIn.Find(Of DateTimePicker)(f, "DateTimePicker_Completed_FROM").Value = Today.AddYears(-1).AddDays(-5)
                                           StandIn.Find(Of DateTimePicker)(f, "DateTimePicker_Completed_TO").Value = Today.AddYears(-1).AddHours(23)
                                           StandIn.Find(Of ComboBox)(f, "ComboBox_TicketCategory").Text = "LREQ"
                                       End Sub
        Assert.Empty(SearchTests.Search(main, fill))
        Return main
    End Function

    <Fact>
    Public Sub LongTermServerOffersItsYearsAndSearchesAndOpensTicketsOfOne()
        Using server As New StandIn(withLongTerm:=True)
            Dim main As TicketSearch.Form1 = LastYearsTickets(server)
            ' Both year databases are offered, oldest first, and the newest becomes the search
            ' criteria's default database.
            Assert.Equal({"TICKETS_" & (LastYear - 1), "TICKETS_" & LastYear}, main.m_AppData.m_LTS_DATABASES.Cast(Of String).ToArray())
            Assert.Equal("TICKETS_" & LastYear, main.m_SearchCriteria.m_szDatabase)
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            Assert.Equal({"A000000101", "A000000102", "A000000103"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            ' Each list item's Tag holds the DataRow it was built from, which OpenTicket takes
            ' directly. The ticket text must show the date one day before a year ago, in MM/dd/yy
            ' form.
            Using display As TicketSearch.FormTicketDisplay = StandIn.OpenTicket(main, CType(list.Items(0).Tag, DataRow))
                Assert.Contains(Today.AddYears(-1).AddDays(-1).ToString("MM/dd/yy"), StandIn.Find(Of TextBox)(display, "txtTicket").Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LongTermServerSearchesByWorkDateWithItsIndex()
        Using server As New StandIn(withLongTerm:=True)
            Dim completedFree As Boolean
            Dim main As TicketSearch.Form1 = LastYearsTickets(server, Sub(f)
                                                                          ' The flag is captured inside fill, where the dialog
                                                                          ' is reachable. It records that the completed-date
                                                                          ' box can still be cleared on long-term storage.
                                                                          completedFree = StandIn.Find(Of CheckBox)(f, "CheckBox_Completed").Enabled
                                                                          StandIn.Find(Of CheckBox)(f, "CheckBox_Completed").Checked = False
                                                                          StandIn.Find(Of CheckBox)(f, "CheckBox_WorkDate").Checked = True
                                                                          ' The window covers a single day, two days after a
                                                                          ' year ago. Expecting only A000000101 shows that the
                                                                          ' work-date filter, not the completed range, decided
                                                                          ' the result.
                                                                          StandIn.Find(Of DateTimePicker)(f, "DateTimePicker_WorkDate_FROM").Value = Today.AddYears(-1).AddDays(2)
                                                                          StandIn.Find(Of DateTimePicker)(f, "DateTimePicker_WorkDate_TO").Value = Today.AddYears(-1).AddDays(2).AddHours(23)
                                                                      End Sub)
            Assert.True(completedFree)
            Assert.Equal({"A000000101"}, StandIn.Find(Of ListView)(main, "ListViewTickets").Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub EmailQueuesTheSelectedTicketsForDelivery()
        Using server As New StandIn("USAS", withLongTerm:=True)
            Dim main As TicketSearch.Form1 = LastYearsTickets(server)
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            ' Rows 0 and 2 are selected so that the SELECTED choice must queue exactly those two
            ' tickets and skip A000000102.
            list.Items(0).Selected = True
            list.Items(2).Selected = True
            Dim handlers As New Dictionary(Of Type, Action(Of Form))
            ' The handler is keyed by the dialog's type. It fills the address, picks selected-only
            ' and confirms.
            handlers(GetType(TicketSearch.FormEmailTickets)) =
                Sub(f As Form)
                    StandIn.Find(Of ComboBox)(f, "ComboBoxEMAIL").Text = "office@paving.example"
                    StandIn.Find(Of RadioButton)(f, "RadioButtonSELECTED").Checked = True
                    StandIn.Find(Of Button)(f, "btnOK").PerformClick()
                End Sub
            ' The click must produce exactly one message, the queue confirmation with its count of
            ' 2.
            Dim messages As List(Of String) = StandIn.Drive(Sub() StandIn.Click(main, "btnEmailTickets_Click"), handlers)
            Assert.Single(messages)
            Assert.StartsWith("2 Tickets have been Queued for Delivery to:", messages(0))

            ' Ordering by ticket fixes the row order to 101, then 103. Each queued row also
            ' records the year database the ticket came from.
            Dim queued As DataTable = main.m_AppData.m_LanletraLTS.GetSqlDs("SELECT [db], [email], [ticket], [revision] FROM [email_deliveries] ORDER BY [ticket]").Tables(0)
            Assert.Equal({"A000000101|00", "A000000103|01"}, queued.Rows.Cast(Of DataRow).Select(Function(r) r("ticket") & "|" & r("revision")).ToArray())
            Assert.Equal("office@paving.example", CStr(queued.Rows(0)("email")))
            Assert.Equal("TICKETS_" & LastYear, CStr(queued.Rows(0)("db")))
        End Using
    End Sub

End Class
