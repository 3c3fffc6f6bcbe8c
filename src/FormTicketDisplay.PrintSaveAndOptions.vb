' Print, save and display-option handlers for the ticket form. The print button collects options
' through FormPrintTicket and copies them into form fields. Which path runs is fixed before that
' dialog opens. If the map tab was visited and the map holds an image, PrintDocumentTicket is
' shown in a preview: BeginPrint prepares the text and fonts, and PrintPage draws the headers, the
' paged text and a freshly rendered map. Otherwise one ticket row and the options go to
' FormTicketPrinter. The checkbox handlers rebuild the on-screen text in txtTicket, and the save
' button writes that text to a file.
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

    Private Sub btnPrintTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintTicket.Click
        Dim bPrintMap As Boolean
        Dim drTicket As DataRow
        Dim fPrintTicket As FormPrintTicket

        ' Both print paths open a PrintDialog, so the check for an installed printer comes before
        ' any dialog.
        If PrinterSettings.InstalledPrinters.Count = 0 Then
            MsgBox("No installed printers found.  You must install a printer before you can print.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The path is fixed here, before the options dialog opens. The m_bPrintMap value chosen in
        ' that dialog only decides whether PrintPage draws a map; it does not decide which path
        ' runs.
        bPrintMap = (m_bMapTabHit AndAlso Not Me.Map.Image Is Nothing)
        fPrintTicket = New FormPrintTicket()
        ' The dialog starts from the current checkbox states.
        fPrintTicket.m_bPrintTicketDetails = CheckBoxShowTicketDetails.Checked
        fPrintTicket.m_bPrintTicketDeliveries = CheckBoxShowMemberDeliveries.Checked
        fPrintTicket.m_bPrintMemberContacts = CheckBoxShowMemberContacts.Checked
        fPrintTicket.m_AppData = m_AppData
        ' On Cancel the form fields keep their earlier values, because nothing is copied back.
        If fPrintTicket.ShowDialog(Me) = DialogResult.Cancel Then
            fPrintTicket.Dispose()
            Exit Sub
        End If

        ' BeginPrint and PrintPage read these fields, so they must be set before
        ' PrintDocumentTicket is used.
        m_bPrintTicket = fPrintTicket.m_bPrintTicket
        m_bPrintTicketDetails = fPrintTicket.m_bPrintTicketDetails
        m_bPrintTicketDeliveries = fPrintTicket.m_bPrintTicketDeliveries
        m_bPrintMemberContacts = fPrintTicket.m_bPrintMemberContacts
        m_bPrintInHouseComments = fPrintTicket.m_bPrintTicketComments
        m_bPrintMap = fPrintTicket.m_bPrintMap

        fPrintTicket.Dispose()
        fPrintTicket = Nothing

        ' Row 0 of the ticket table is taken as the current ticket, so the table must have at
        ' least one row.
        drTicket = m_TicketData.m_DT_Ticket.Rows(0)

        If bPrintMap Then
            ' For example, ticket 123 at revision 2 gives "Ticket 123-2".
            PrintDocumentTicket.DocumentName = String.Format("Ticket {0}-{1}", CStr(drTicket("ticket")), CStr(drTicket("revision")))

            Dim Print_Dialog As PrintDialog = New PrintDialog()
            Print_Dialog.Document = Me.PrintDocumentTicket
            ' This dialog only sets the printer settings on PrintDocumentTicket. Pages are
            ' produced when the preview renders the document, or when the user prints from the
            ' preview.
            If Print_Dialog.ShowDialog(Me) <> DialogResult.OK Then
                Print_Dialog.Dispose()
                Exit Sub
            End If

            Dim WorkingArea As Rectangle = SystemInformation.WorkingArea
            ' The preview is inset by an eighth of the screen on each side. A 1600x900 working
            ' area gives edges of 200 and 112, so the preview is 1200x676.
            Dim nWidthEdge As Integer = CInt(CDbl(WorkingArea.Width) / 8.0)
            Dim nHeightEdge As Integer = CInt(CDbl(WorkingArea.Height) / 8.0)

            Dim PP_Dialog As PrintPreviewDialog = New PrintPreviewDialog()
            PP_Dialog.Document = Me.PrintDocumentTicket

            PP_Dialog.WindowState = FormWindowState.Normal
            PP_Dialog.Width = WorkingArea.Width - (nWidthEdge * 2)
            PP_Dialog.Height = WorkingArea.Height - (nHeightEdge * 2)
            PP_Dialog.StartPosition = FormStartPosition.CenterParent

            PP_Dialog.ShowDialog(Me)
            PP_Dialog.Dispose()
            Print_Dialog.Dispose()
        Else
            Dim fp As FormTicketPrinterThreadParam = New FormTicketPrinterThreadParam()
            fp.m_AppData = m_AppData

            'NOTE: If I pass the m_TicketData object over, when the thread runs, it changes the form's DataGrid values
            'to the data in the thread, not the form.  I'm not sure why.  However, passing in the actual row allows you
            'to pass the data without affecting the DataGrid.
            fp.m_TicketsDR = New ArrayList(1)
            ' The print parameters carry a one-element list holding just this row.
            fp.m_TicketsDR.Add(m_TicketData.m_DT_Ticket.Rows(0))

            fp.m_bPrintDetails = m_bPrintTicketDetails
            fp.m_bPrintDeliveries = m_bPrintTicketDeliveries
            fp.m_bPrintMemberContacts = m_bPrintMemberContacts
            fp.m_bPrintInHouseComments = m_bPrintInHouseComments
            fp.m_bPrintMap = m_bPrintMap
            fp.m_bPrintTicket = m_bPrintTicket
            fp.m_szLTSDB = m_szLTSDB

            ' print on seperate thread for background printing
            Dim Printer As FormTicketPrinter
            Printer = New FormTicketPrinter()
            Printer.m_PARAM = fp

            Dim Dlg As PrintDialog
            Dlg = New PrintDialog()
            ' The printer choice is stored on fp.m_PrintDocument, so it reaches FormTicketPrinter
            ' through the shared parameter object.
            Dlg.Document = fp.m_PrintDocument
            If Dlg.ShowDialog(Me) <> DialogResult.OK Then
                Dlg.Dispose()
                Printer.Dispose()
                Exit Sub
            End If
            ' If the printer dialog is cancelled, both objects are disposed and FormTicketPrinter
            ' is never shown.
            Printer.ShowDialog(Me)
            Printer.Dispose()
            Dlg.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Runs at the start of each print or preview pass. A new StringReader is made each time, so a
    ''' second pass (printing after previewing) starts again from the top of the text.
    ''' </summary>
    Private Sub PrintDocumentTicket_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocumentTicket.BeginPrint
        If m_bPrintTicket Then
            ' Unlike the on-screen text, this version can include in-house comments.
            m_szPrintTicketText = m_TicketData.GetFormattedTicket(m_AppData, m_bPrintTicketDetails, m_bPrintMemberContacts, m_bPrintTicketDeliveries, m_bPrintInHouseComments)
            m_SR_TicketText = New StringReader(m_szPrintTicketText)
        Else
            m_szPrintTicketText = Nothing
            m_SR_TicketText = Nothing
        End If

        Dim fontsize As Integer = 10 'main ticket body font size

        ' Each font is created only when its field is still Nothing, so later print passes reuse
        ' it.
        If m_FontHeader Is Nothing Then
            m_FontHeader = New Font("Courier New", fontsize, FontStyle.Bold, GraphicsUnit.Point)
        End If

        If m_FontDetail Is Nothing Then
            m_FontDetail = New Font("Courier New", fontsize, FontStyle.Regular, GraphicsUnit.Point)
        End If

        ' Resetting the counter makes the first PrintPage of each pass measure line heights and
        ' number pages from 1.
        m_nPrintPage = 0
    End Sub

    Private Sub PrintDocumentTicket_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocumentTicket.EndPrint
    End Sub

    Private Sub PrintDocumentTicket_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocumentTicket.PrintPage
        Dim Margins As Rectangle = e.MarginBounds
        Dim g As Graphics = e.Graphics

        Dim X As Integer = Margins.Left
        Dim Y As Integer = Margins.Top

        Dim Brush As Brush = Brushes.Black
        Dim szDraw As String
        Dim textSize As SizeF

        m_nPrintPage += 1
        If m_nPrintPage = 1 Then
            'THIS BLOCK OF CODE ONLY RUNS WHEN THE FIRST PAGE IS PRINTED 
            textSize = g.MeasureString("ABC", m_FontDetail)
            m_nFontDetailHeight = CInt(textSize.Height)

            textSize = g.MeasureString("ABC", m_FontHeader)
            m_nFontHeaderHeight = CInt(textSize.Height)
        End If

        ' Every page repeats the two header rows and the rule below them.
        Dim drTicket As DataRow = m_TicketData.m_DT_Ticket.Rows(0)
        szDraw = String.Format("Ticket {0}-{1}", CStr(drTicket("ticket")), CStr(drTicket("revision")))
        g.DrawString(szDraw, m_FontHeader, Brush, X, Y)

        szDraw = String.Format("{0}/{1}", m_AppData.m_szCenterName, m_AppData.m_szServerName)
        textSize = g.MeasureString(szDraw, m_FontHeader)
        ' Right-aligned text starts at the right margin minus its measured width.
        g.DrawString(szDraw, m_FontHeader, Brush, (Margins.Right - textSize.Width), Y)

        Y += m_nFontHeaderHeight
        szDraw = String.Format("{0} by {1}", Now.ToString("g"), m_AppData.ServerUsername)
        g.DrawString(szDraw, m_FontHeader, Brush, X, Y)

        szDraw = String.Format("Page {0}", m_nPrintPage)
        textSize = g.MeasureString(szDraw, m_FontHeader)
        g.DrawString(szDraw, m_FontHeader, Brush, (Margins.Right - textSize.Width), Y)

        Y += m_nFontHeaderHeight
        g.DrawLine(Pens.Black, Margins.Left, Y, Margins.Right, Y)

        ' print ticket if requested
        If Not m_SR_TicketText Is Nothing Then
            szDraw = m_SR_TicketText.ReadLine
            While Not (szDraw Is Nothing)
                g.DrawString(szDraw, m_FontDetail, Brush, X, Y)
                Y += m_nFontDetailHeight
                ' The page breaks when another line would not fit and the reader still has text.
                ' For example, with a bottom of 1000 and a line height of 16, drawing at Y=976
                ' moves Y to 992, and 992+16 reaches 1000. The next line is still unread, so it
                ' starts the next page.
                If Y + m_nFontDetailHeight >= Margins.Bottom AndAlso m_SR_TicketText.Peek <> -1 Then
                    e.HasMorePages = True
                    Exit Sub
                End If
                szDraw = m_SR_TicketText.ReadLine
            End While
        End If

        ' print map if requested
        If m_bPrintMap Then
            ' A blank header-height gap separates the text from the map.
            Y += m_nFontHeaderHeight
            ' The map is only started if the text ended within the top quarter of the margin area.
            ' For example, top 100 and height 800 give a limit of 300. Otherwise a new page is
            ' started, and since the text is used up, that page has only the headers above the
            ' map.
            If Y > (Margins.Top + (Margins.Height / 4)) Then
                e.HasMorePages = True
                Exit Sub
            End If

            Dim maxW As Integer
            Dim maxH As Integer
            Dim nDim As Integer

            ' The map is a square whose side is the smaller of the free width and the free height,
            ' each less 30, and never more than 1024. For example, width 650, Y=200 and bottom
            ' 1000 give 620 and 770, so the side is 620.
            maxW = Margins.Width - 30
            maxH = Margins.Bottom - Y - 30

            nDim = maxW
            If nDim > maxH Then nDim = maxH
            If nDim > 1024 Then nDim = 1024

            If Margins.Bottom < (Y + nDim + 30) Then
                e.HasMorePages = True
                Exit Sub
            End If

            ' A hidden PictureBox of the map's size receives the image from QuickMapZoom.
            Dim pbMap As PictureBox = New PictureBox()
            Dim MapCoordinates As TicketSearch.PolyMap.MapCoordinates = New TicketSearch.PolyMap.MapCoordinates()

            pbMap.Location = New Point(0, 0)
            pbMap.Visible = False
            pbMap.Name = "PrintMap"
            pbMap.Size = New System.Drawing.Size(nDim, nDim)

            ' Uses the current map centre and the altitude panel text. The call fills pbMap and
            ' MapCoordinates, and a returned string starting with "ERR" counts as failure.
            szDraw = m_AppData.m_Lanletra.QuickMapZoom(m_TicketData.GetTicketState(), _
                                                     m_TicketData.GetTicketCounty(True), _
                                                     m_QMAP.m_MapCoords.CenterY, _
                                                     m_QMAP.m_MapCoords.CenterX, _
                                                     Me.pnlAltitude.Text, _
                                                     pbMap, _
                                                     MapCoordinates)
            If szDraw.StartsWith("ERR") Then
                MsgBox("Error Retrieving Map for Printing", MsgBoxStyle.Exclamation, "Printing Error")
                ' A failed map fetch cancels the whole print job, not just the map.
                e.Cancel = True
                e.HasMorePages = False
                Exit Sub
            End If

            ' The print map's coordinates are swapped into m_QMAP.m_MapCoords for the RENDER_MAP
            ' call and restored afterwards, so the on-screen map's coordinates are left unchanged.
            Dim TempMapCoordinates As TicketSearch.PolyMap.MapCoordinates = m_QMAP.m_MapCoords
            m_QMAP.m_MapCoords = MapCoordinates
            Dim gm As Graphics = Graphics.FromImage(pbMap.Image)
            RENDER_MAP(gm)
            gm.Dispose()
            m_QMAP.m_MapCoords = TempMapCoordinates

            Y += 15
            ' Centres the square horizontally. With left 100, width 650 and side 620, the map
            ' starts at 115.
            Dim PlacementX As Integer = CInt(Margins.Left + (Margins.Width / 2) - (nDim / 2))
            g.DrawImage(pbMap.Image, PlacementX, Y, pbMap.Image.Width, pbMap.Image.Height)
            ' The frame sits 3 units outside the image on every side.
            g.DrawRectangle(Pens.Black, (PlacementX - 3), (Y - 3), (pbMap.Image.Width + 6), (pbMap.Image.Height + 6))

            ' The temporary image and PictureBox are released after each printed map.
            pbMap.Image.Dispose()
            pbMap.Image = Nothing
            pbMap.Dispose()
            pbMap = Nothing
        End If


        ' Reaching this line means the text and the optional map are both finished, so the
        ' document ends.
        e.HasMorePages = False
    End Sub

    Private Sub CheckBoxShowTicketDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowTicketDetails.CheckedChanged
        ' Ticket details force member deliveries on and lock that box until details are turned off
        ' again.
        If Me.CheckBoxShowTicketDetails.Checked Then
            Me.CheckBoxShowMemberDeliveries.Checked = True
            Me.CheckBoxShowMemberDeliveries.Enabled = False
        Else
            Me.CheckBoxShowMemberDeliveries.Enabled = True
        End If
        ' The on-screen text always leaves out in-house comments.
        txtTicket.Text = m_TicketData.GetFormattedTicket(m_AppData, Me.CheckBoxShowTicketDetails.Checked, Me.CheckBoxShowMemberContacts.Checked, Me.CheckBoxShowMemberDeliveries.Checked, False)
    End Sub

    Private Sub CheckBoxShowMemberContacts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowMemberContacts.CheckedChanged
        txtTicket.Text = m_TicketData.GetFormattedTicket(m_AppData, Me.CheckBoxShowTicketDetails.Checked, Me.CheckBoxShowMemberContacts.Checked, Me.CheckBoxShowMemberDeliveries.Checked, False)
    End Sub

    Private Sub ListViewResponses_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewResponses.SelectedIndexChanged
        ' Only a single selection is acted on, and clearing the selection does nothing.
        If Me.ListViewResponses.SelectedItems.Count <> 1 Then Exit Sub

        'When the response list is clicked, find the highlighted Response Type from the 
        'list to the left and select it to put the user in the proper response.
        Dim lvi As ListViewItem = Me.ListViewResponses.SelectedItems(0)
        ' The item's Tag holds a response type name. The first item in ListViewResponseTypes with
        ' matching text is selected and scrolled into view.
        Dim Response As String = CType(lvi.Tag, String)

        Dim tmpLVI As ListViewItem
        For Each tmpLVI In ListViewResponseTypes.Items
            If tmpLVI.Text = Response Then
                tmpLVI.Selected = True
                tmpLVI.EnsureVisible()
                Exit Sub
            End If
        Next

    End Sub

    Private Sub btnSaveTicket_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveTicket.Click
        SaveFileDialog1.DefaultExt = "txt"
        SaveFileDialog1.Filter = "Text File (*.txt)|*.txt"
        SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The default file name is built from the ticket number and revision, as in "123-2.txt".
        SaveFileDialog1.FileName = String.Format("{0}-{1}.txt", Me.m_TicketData.GetTicketNumber(), Me.m_TicketData.GetTicketRevision())

        If SaveFileDialog1.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

        Dim sw As StreamWriter
        sw = Nothing
        Try
            ' StreamWriter with a path creates the file or overwrites an existing one.
            sw = New StreamWriter(SaveFileDialog1.FileName)
            sw.WriteLine(txtTicket.Text)
            sw.Flush()
            sw.Close()
        Catch ex As Exception
            If Not sw Is Nothing Then
                ' The writer tries to flush again as it closes, and that can fail the same way.
                Try
                    sw.Dispose()
                Catch
                End Try
            End If
            ' Any failure, whether opening, writing or closing, ends in this message with the
            ' exception text under a blank line.
            MsgBox(String.Format("Error Saving File:{0}{0}{1}", vbCrLf, ex.Message), MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub CheckBoxShowMemberDeliveries_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowMemberDeliveries.CheckedChanged
        txtTicket.Text = m_TicketData.GetFormattedTicket(m_AppData, Me.CheckBoxShowTicketDetails.Checked, Me.CheckBoxShowMemberContacts.Checked, Me.CheckBoxShowMemberDeliveries.Checked, False)
    End Sub

    Private Sub btnMemberClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMemberClear.Click
        ' Clears the member list and notifications, then repaints the map.
        lvMembers.Clear()
        MemberNotifications.Clear()
        Map.Refresh()
    End Sub
End Class
