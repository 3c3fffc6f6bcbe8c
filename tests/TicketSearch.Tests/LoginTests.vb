Public Class LoginTests

    <Fact>
    Public Sub GoodLoginLoadsTheStartupData()
        Using server As New StandIn()
            Dim app As TicketSearch.AppData = server.Login()
            Assert.NotNull(app)
            Assert.Equal("VUPS", app.m_szCenterName)
            Assert.Equal("STANDIN", app.m_szServerName)
            Assert.Equal("Administrator", app.m_szUserIngroup)
            Assert.True(app.m_bMemberAccess_FULL)
            Assert.Equal(3, app.GET_MEMBER_CODES_ARRAY().Count)
            Assert.Equal(3, app.GET_COUNTIES().Count)
            Assert.NotEmpty(app.GET_TICKET_COLUMNS())
            Assert.True(app.HAVE_DB_INDEX("Tickets", "work_date"))
            Assert.Equal(3, app.m_RESPONSE_TYPES.Count)
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Using server As New StandIn()
            ' StandIn.Login gives Nothing when FormInitThread reports failure, or when it has not
            ' stopped within 60 seconds.
            Assert.Null(server.Login("admin", "wrong"))
        End Using
    End Sub

    <Fact>
    Public Sub StatementTheServerCannotRunFailsLoudly()
        Using server As New StandIn()
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(
                Function() server.Connect().GetSqlDs("SELECT [no_such_column] FROM [Tickets] WITH (NOLOCK)"))
            Assert.StartsWith("ERR", ex.Message)
            ' The stand-in answers sqlcrypto with a compressed error reply.
            ex = Assert.ThrowsAny(Of Exception)(Function() server.Connect().GetSqlCrypto("SELECT [ticket] FROM [Tickets]"))
            Assert.StartsWith("ERR", ex.Message)
        End Using
        ' A server that cannot be reached fails the same way, with the network's message.
        Dim unreachable As New TicketSearch.Lanletra("127.0.0.1", CShort(StandIn.FreePort()), "admin", "admin")
        ' FreePort only opens and closes a listener, so nothing is listening on that port when the
        ' client connects.
        Assert.StartsWith("ERR", Assert.ThrowsAny(Of Exception)(Function() unreachable.GetSqlDs("SELECT [ticket] FROM [Tickets]")).Message)
        Assert.StartsWith("ERR", Assert.ThrowsAny(Of Exception)(Function() unreachable.GetSqlCrypto("SELECT [ticket] FROM [Tickets]")).Message)
        ' GetPage does not throw here: its "ERR" text is the return value.
        Assert.StartsWith("ERR", unreachable.GetPage("/Parsley"))
    End Sub

End Class
