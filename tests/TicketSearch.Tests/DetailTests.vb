' The ticket window: DETAILS → Form1's detail batch → FormTicketDisplay.
Public Class DetailTests

    ''' <summary>
    ''' Each row gives a center and a text that center's ticket header must hold. The third value is
    ''' read only in the UTAH branch, so the other rows pass Nothing.
    ''' </summary>
    <Theory>
    <InlineData("VUPS", "MBRCOD 00001 VUPSa", "Include Deliveries")>
    <InlineData("UTAH", "MBRCDE 00000 UTAH", "555-020-0001")>
    <InlineData("USAS", " USAS ", Nothing)>
    <InlineData("JULIE", "JULIEa", Nothing)>
    <InlineData("UNCC", "Addr:      100-180", Nothing)>
    Public Sub TicketTextFollowsTheCenterAndTheOptions(ByVal center As String, ByVal header As String, ByVal withOption As String)
        Using server As New StandIn(center)
            Using display As TicketSearch.FormTicketDisplay = StandIn.OpenTicket(StandIn.MainWindow(server.Login()), "A000000101", "00")
                Dim text As TextBox = StandIn.Find(Of TextBox)(display, "txtTicket")
                Dim plain As String = text.Text
                Assert.Contains(header, plain)
                ' Deliveries start off, so no EMAIL line may appear until
                ' CheckBoxShowMemberDeliveries is set. Each Checked change rebuilds txtTicket,
                ' which is why text.Text is read again after every toggle.
                Assert.DoesNotContain("EMAIL", plain)
                StandIn.Find(Of CheckBox)(display, "CheckBoxShowMemberDeliveries").Checked = True
                Dim deliveries As String = text.Text
                Assert.Contains("EMAIL", deliveries)
                StandIn.Find(Of CheckBox)(display, "CheckBoxShowTicketDetails").Checked = True
                ' Details add to the text rather than replacing it, so the length must grow past
                ' the deliveries-only text, and the added part must include N40W82A1.
                Assert.True(text.Text.Length > deliveries.Length)
                Assert.Contains("N40W82A1", text.Text)
                If center = "UTAH" Then
                    Assert.Contains(withOption, text.Text)
                    ' The option's text was present before this box was touched, so member
                    ' contacts start on for UTAH; unchecking must remove that text again.
                    StandIn.Find(Of CheckBox)(display, "CheckBoxShowMemberContacts").Checked = False
                    Assert.DoesNotContain(withOption, text.Text)
                End If
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RecordTabsShowTheTicketsRows()
        Using server As New StandIn("VUPS")
            Using display As TicketSearch.FormTicketDisplay = StandIn.OpenTicket(StandIn.MainWindow(server.Login()), "A000000101", "00")
                Dim tabs As TabControl = StandIn.Find(Of TabControl)(display, "TabControlTicket")
                ' The tab list is compared exactly and in order. The row counts are those of
                ' A000000101 rev 00: three members, two polygons and two deliveries.
                Assert.Equal({"Ticket", "Verifies", "Comments", "Members", "Grids", "Deliveries", "Responses", "MAP"}, tabs.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())
                Assert.Equal(3, StandIn.Find(Of ListView)(display, "ListViewMembers").Items.Count)
                Assert.Equal(2, StandIn.Find(Of ListView)(display, "ListViewPolygons").Items.Count)
                Assert.Equal(2, StandIn.Find(Of ListView)(display, "ListViewDeliveries").Items.Count)
                ' The Responses tab is selected before its lists are used, as a user would do it.
                ' Response 001 is found by its Tag rather than its display text, and selecting it
                ' must select the matching entry in ListViewResponseTypes.
                tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(t) t.Text = "Responses")
                Dim responses As ListView = StandIn.Find(Of ListView)(display, "ListViewResponses")
                Dim response As ListViewItem = responses.Items.Cast(Of ListViewItem).Single(Function(i) CStr(i.Tag) = "001")
                response.Selected = True
                Assert.Equal("001", StandIn.Find(Of ListView)(display, "ListViewResponseTypes").SelectedItems(0).Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheTicketText()
        ' A fresh GUID name keeps runs from colliding, and AddCommonDialogs is handed this path
        ' for the save dialog.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        Using server As New StandIn()
            Using display As TicketSearch.FormTicketDisplay = StandIn.OpenTicket(StandIn.MainWindow(server.Login()), "A000000103", "01")
                Dim handlers As New Dictionary(Of Type, Action(Of Form))
                StandIn.AddCommonDialogs(handlers, path)
                StandIn.Drive(Sub() StandIn.Find(Of Button)(display, "btnSaveTicket").PerformClick(), handlers)
                ' Line endings are normalized before comparing. "a\r\n" becomes "a\r\r\n" after
                ' the LF step and collapses back to "a\r\n", while a bare "a\n" becomes "a\r\n".
                ' The file must equal the box text plus one trailing CRLF.
                Assert.Equal(StandIn.Find(Of TextBox)(display, "txtTicket").Text & vbCrLf, File.ReadAllText(path).Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
            End Using
        End Using
        ' The file is deleted only after the server and window are disposed, so a failing assert
        ' leaves it in the temp folder.
        File.Delete(path)
    End Sub

End Class
