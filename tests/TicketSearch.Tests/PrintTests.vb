' Printing to the CUPS queue "PDF" (cups-pdf, which writes $HOME/PDF/*.pdf; .ci/run sets it up).
Public Class PrintTests

    Private Shared ReadOnly Folder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")

    Private Shared Function Existing() As HashSet(Of String)
        ' A missing folder counts as empty, so the first print in a fresh home still has a
        ' baseline.
        Return New HashSet(Of String)(If(Directory.Exists(Folder), Directory.GetFiles(Folder, "*.pdf"), New String() {}))
    End Function

    ' The text of the PDFs that cups-pdf writes beside those that existed before, in the order
    ' they were written, once count of them are there.
    Private Shared Function Printed(ByVal before As HashSet(Of String), ByVal count As Integer) As List(Of String)
        Dim files As New List(Of String)
        ' The loop polls up to 100 times at 200 ms, about 20 seconds. If fewer files arrive, the
        ' short list is returned and the callers' count asserts fail.
        For attempt As Integer = 1 To 100
            ' New files are sorted by write time so the list follows print order.
            files = Existing().Where(Function(f) Not before.Contains(f)).OrderBy(Function(f) File.GetLastWriteTime(f)).ToList()
            If files.Count >= count Then Exit For
            Threading.Thread.Sleep(200)
        Next
        ' The extra wait keeps the last file, seen as soon as it appears, from being read
        ' half-written.
        Threading.Thread.Sleep(500)
        ' "-layout" keeps the column positions, and "-" sends the text to standard output.
        Return files.Select(Function(f) Run("pdftotext", "-layout """ & f & """ -")).ToList()
    End Function

    Private Shared Function Run(ByVal program As String, ByVal arguments As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Output is read to the end before WaitForExit, so a full pipe cannot block the child
            ' process.
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    Private Shared Function Pages(ByVal text As String) As Integer
        ' Pages are split on form feeds (character 12), and blank pieces are not counted. "a\fb\f"
        ' splits into "a", "b" and "", giving 2.
        Return text.Split(ChrW(12)).Count(Function(p) p.Trim().Length > 0)
    End Function

    <Fact>
    Public Sub SelectedTicketsPrintWithTheirHeaders()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = ToolsTests.Listing(server)
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            ' Rows 0 and 2, printed as selection only, must yield one PDF per ticket, for 101-00
            ' and 103-01 in that order.
            list.Items(0).Selected = True
            list.Items(2).Selected = True
            Dim handlers As New Dictionary(Of Type, Action(Of Form))
            handlers(GetType(TicketSearch.FormPrintTicketSelection)) =
                Sub(f As Form)
                    StandIn.Find(Of RadioButton)(f, "RadioButtonPrintTickets").Checked = True
                    StandIn.Find(Of CheckBox)(f, "CheckBoxDetails").Checked = True
                    StandIn.Find(Of CheckBox)(f, "CheckBoxSelectionOnly").Checked = True
                    StandIn.Find(Of Button)(f, "btnOK").PerformClick()
                End Sub
            StandIn.AddCommonDialogs(handlers)
            Dim before As HashSet(Of String) = Existing()
            StandIn.Drive(Sub() StandIn.Click(main, "btnPrint_Click"), handlers)

            Dim pdfs As List(Of String) = Printed(before, 2)
            Assert.Equal(2, pdfs.Count)
            Assert.Contains("Ticket A000000101-00", pdfs(0))
            Assert.Contains("Ticket A000000103-01", pdfs(1))
            For Each pdf As String In pdfs
                Assert.Contains("by admin", pdf)
                Assert.Contains("MBRCOD 00001 VUPSa", pdf)
            Next
            ' Each page repeats the header; ticket 101 with its details runs over two pages.
            Assert.Equal(2, Pages(pdfs(0)))
            ' Splitting on the header text and subtracting one counts how often it occurs, once
            ' per page here.
            Assert.Equal(2, pdfs(0).Split({"Ticket A000000101-00"}, StringSplitOptions.None).Length - 1)
            Assert.Equal(1, Pages(pdfs(1)))
        End Using
    End Sub

    <Fact>
    Public Sub TicketWindowPrintsItsTicket()
        Using server As New StandIn()
            Using display As TicketSearch.FormTicketDisplay = StandIn.OpenTicket(StandIn.MainWindow(server.Login()), "A000000102", "00")
                Dim handlers As New Dictionary(Of Type, Action(Of Form))
                ' Only OK is pressed, so FormPrintTicket's defaults are accepted.
                handlers(GetType(TicketSearch.FormPrintTicket)) = Sub(f As Form) StandIn.Find(Of Button)(f, "btnOK").PerformClick()
                StandIn.AddCommonDialogs(handlers)
                Dim before As HashSet(Of String) = Existing()
                StandIn.Drive(Sub() StandIn.Find(Of Button)(display, "btnPrintTicket").PerformClick(), handlers)
                Dim pdf As String = Printed(before, 1).Single()
                Assert.Contains("Ticket A000000102-00", pdf)
                Assert.Contains("HOLLOW CREEK RD", pdf)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TicketListPrintsInDisplayOrder()
        Using server As New StandIn()
            Dim main As TicketSearch.Form1 = ToolsTests.Listing(server)
            Dim list As ListView = StandIn.Find(Of ListView)(main, "ListViewTickets")
            ' Moving column 2 to display position 0 checks that the list prints in screen order;
            ' its header must then show Type before Ticket.
            list.Columns(2).DisplayIndex = 0
            Dim handlers As New Dictionary(Of Type, Action(Of Form))
            handlers(GetType(TicketSearch.FormPrintTicketSelection)) =
                Sub(f As Form)
                    StandIn.Find(Of RadioButton)(f, "RadioButtonPrintList").Checked = True
                    StandIn.Find(Of Button)(f, "btnOK").PerformClick()
                End Sub
            ' Printing the list opens a preview, which this handler closes. One PDF is still
            ' expected.
            handlers(GetType(PrintPreviewDialog)) =
                Sub(f As Form)
                    f.Close()
                End Sub
            StandIn.AddCommonDialogs(handlers)
            Dim before As HashSet(Of String) = Existing()
            StandIn.Drive(Sub() StandIn.Click(main, "btnPrint_Click"), handlers)
            Dim pdfs As List(Of String) = Printed(before, 1)
            Dim pdf As String = pdfs.Single()
            ' The first line holding both "Ticket" and "Rev" is taken as the column header.
            Dim header As String = pdf.Split({vbLf}, StringSplitOptions.None).First(Function(l) l.Contains("Ticket") AndAlso l.Contains("Rev"))
            Assert.True(header.IndexOf("Type") < header.IndexOf("Ticket"))
            ' Rows must appear in the list's order, 101, then 102, then 103.
            Assert.True(pdf.IndexOf("A000000101") < pdf.IndexOf("A000000102"))
            Assert.True(pdf.IndexOf("A000000102") < pdf.IndexOf("A000000103"))
        End Using
    End Sub

End Class
