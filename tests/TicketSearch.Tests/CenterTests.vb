Public Class CenterTests

    ' The search dialog as Form1's SEARCH opens it, loaded.
    Private Shared Function OpenSearch(ByVal main As TicketSearch.Form1) As TicketSearch.FormSearch
        Dim search As New TicketSearch.FormSearch()
        search.m_Form1 = main
        search.m_AppData = main.m_AppData
        search.m_SearchCriteria = main.m_SearchCriteria
        search.Show()
        Return search
    End Function

    <Theory>
    <InlineData("USAS", "Limit 10,000", " USAS ")>
    <InlineData("JULIE", "CheckBoxPreMarked", "JULIEa")>
    Public Sub SearchDialogAndTicketWindowFollowTheCenter(ByVal center As String, ByVal centerOnly As String, ByVal header As String)
        Using server As New StandIn(center)
            Dim main As TicketSearch.Form1 = StandIn.MainWindow(server.Login())
            Using search As TicketSearch.FormSearch = OpenSearch(main)
                If center = "USAS" Then
                    Assert.Contains(centerOnly, StandIn.Find(Of ComboBox)(search, "ComboBoxMaxRows").Items.Cast(Of Object).Select(Function(o) o.ToString()))
                Else
                    Assert.True(StandIn.Find(Of CheckBox)(search, centerOnly).Visible)
                End If
            End Using
            Using display As TicketSearch.FormTicketDisplay = StandIn.OpenTicket(main, "A000000101", "00")
                Assert.Equal("Details:  Ticket A000000101-00", display.Text)
                Assert.Contains(header, StandIn.Find(Of TextBox)(display, "txtTicket").Text)
            End Using
        End Using
    End Sub

End Class
