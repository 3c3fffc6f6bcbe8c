' Dialog that copies the rows of a ticket list view to the clipboard, either as space-aligned
' plain text or as quoted, tab-separated text for a spreadsheet. The caller assigns the list view
' to m_ListViewTickets before the form loads, and loading enables the selection-only option only
' when rows are selected. When the dialog closes with OK, the closing handler reads the radio
' buttons and check boxes into the private fields. COPY_TO_CLIPBOARD then dispatches on the chosen
' format to one of two builders, each of which writes its whole text to the clipboard in one call.
Option Explicit On 
Option Strict On

Public Class FormCopyClipboard

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Label_STA shows the apartment state of the UI thread; Clipboard.SetDataObject needs a
    ''' single-threaded apartment. m_ListViewTickets must already be set, because its selection is
    ''' read here.
    ''' </summary>
    Private Sub FormCopyClipboard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Label_STA.Text = System.Threading.Thread.CurrentThread.ApartmentState.ToString
        If m_ListViewTickets.SelectedItems.Count > 0 Then
            Me.CheckBoxSelectionOnly.Enabled = True
        Else
            Me.CheckBoxSelectionOnly.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Copying happens while the form closes, and only when it closes with OK; any other result
    ''' discards the choices. If neither radio button is checked, m_nFormat keeps its previous
    ''' value, which is plain text by default.
    ''' </summary>
    Private Sub FormCopyClipboard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If (Me.DialogResult = System.Windows.Forms.DialogResult.OK) Then
            If (Me.RadioButtonText.Checked = True) Then
                m_nFormat = TicketSearchCopyFormat.Format_Plain_Text
            End If
            If (Me.RadioButtonExcel.Checked = True) Then
                m_nFormat = TicketSearchCopyFormat.Format_Excel_Text
            End If
            m_bIncludeHeaders = Me.CheckBoxColumnHeaders.Checked
            m_bSelectionOnly = Me.CheckBoxSelectionOnly.Checked
            COPY_TO_CLIPBOARD()
        End If
    End Sub

    Public Enum TicketSearchCopyFormat
        Format_Plain_Text = 1
        Format_Excel_Text = 2
    End Enum

    ''' <summary>
    ''' List whose columns and rows are copied; the caller sets it, and it is read at load and again
    ''' when copying.
    ''' </summary>
    Public m_ListViewTickets As System.Windows.Forms.ListView = Nothing
    ''' <summary>
    ''' These defaults apply until the dialog closes with OK and overwrites them.
    ''' </summary>
    Private m_nFormat As TicketSearchCopyFormat = TicketSearchCopyFormat.Format_Plain_Text
    Private m_bIncludeHeaders As Boolean = True
    Private m_bSelectionOnly As Boolean = False

    ''' <summary>
    ''' Only the two enum values are handled; any other value copies nothing.
    ''' </summary>
    Private Sub COPY_TO_CLIPBOARD()
        Select Case (m_nFormat)
            Case TicketSearchCopyFormat.Format_Plain_Text
                COPY_TO_CLIPBOARD_PLAIN_TEXT()
            Case TicketSearchCopyFormat.Format_Excel_Text
                COPY_TO_CLIPBOARD_EXCEL_TEXT()
        End Select
    End Sub

    ''' <summary>
    ''' Builds one line per row, with each cell left-aligned in a column as wide as its longest
    ''' text, two spaces between columns and CR LF after each line.
    ''' </summary>
    Private Sub COPY_TO_CLIPBOARD_PLAIN_TEXT()

        Dim it_Column As System.Windows.Forms.ColumnHeader = Nothing
        Dim it_Item As System.Windows.Forms.ListViewItem = Nothing
        Dim i As Integer, j As Integer, N_COLS As Integer
        Dim e_Items As ICollection = Nothing
        Dim s_Data As System.Text.StringBuilder = New System.Text.StringBuilder

        ' IIf picks either the selected rows or all rows; both are read as an ICollection so the
        ' loops below treat them alike.
        e_Items = CType(IIf(m_bSelectionOnly, m_ListViewTickets.SelectedItems, m_ListViewTickets.Items), System.Collections.ICollection)
        N_COLS = m_ListViewTickets.Columns.Count
        ' Widths are stored from index 1, matching the 1-based column counter used below.
        Dim N_COL_WIDTHS(N_COLS + 1) As Integer
        For j = 1 To i
            N_COL_WIDTHS(j) = 0
        Next j

        ' Each width is the longest of the header text, when headers are included, and every
        ' copied cell in that column. For example, header "Status" with cells "Open" and
        ' "Resolved" gives 8.
        If m_bIncludeHeaders = True Then
            i = 0
            For Each it_Column In m_ListViewTickets.Columns
                i += 1
                If N_COL_WIDTHS(i) < it_Column.Text.Length Then
                    N_COL_WIDTHS(i) = it_Column.Text.Length
                End If
            Next
        End If
        For Each it_Item In e_Items
            For i = 1 To it_Item.SubItems.Count
                If N_COL_WIDTHS(i) < it_Item.SubItems(i - 1).Text.Length Then
                    N_COL_WIDTHS(i) = it_Item.SubItems(i - 1).Text.Length
                End If
            Next
        Next
        Dim S_COL_HDR As String
        Dim S_ITEM_TEXT As String
        Dim S_FORMAT As String

        ' The header row is followed by a row of dashes that underlines each column.
        If m_bIncludeHeaders = True Then
            i = 0
            For Each it_Column In m_ListViewTickets.Columns
                i += 1
                ' A width of 8 builds "{0,-8:G}", which pads the text with spaces on the right to
                ' 8 characters; a width of 0 adds no padding.
                S_FORMAT = String.Format("{0}0,-{1}:G{2}", "{", N_COL_WIDTHS(i).ToString, "}")
                s_Data.AppendFormat(S_FORMAT, it_Column.Text)
                ' Two spaces go between columns but not after the last one.
                If i < N_COLS Then
                    s_Data.Append("  ")
                End If
            Next
            s_Data.Append(vbCrLf)
            i = 0
            For Each it_Column In m_ListViewTickets.Columns
                i += 1
                S_FORMAT = String.Format("{0}0,-{1}:G{2}", "{", N_COL_WIDTHS(i).ToString, "}")
                ' Dashes fill each column's full width.
                s_Data.AppendFormat(S_FORMAT, New String("-"c, N_COL_WIDTHS(i)))
                If i < N_COLS Then
                    s_Data.Append("  ")
                End If
            Next
            s_Data.Append(vbCrLf)
        End If
        For Each it_Item In e_Items
            For i = 1 To it_Item.SubItems.Count
                S_ITEM_TEXT = it_Item.SubItems(i - 1).Text
                ' Text ending in " PM" is written in 24-hour form, as the Excel copy writes it,
                ' when the rest still parses as a date. For example, "1:30 PM" is written as
                ' "13:30:00". Other text is left unchanged.
                If S_ITEM_TEXT.Trim.Length >= 4 Then
                    If (S_ITEM_TEXT.EndsWith(" PM") = True) Then
                        If (IsDate(S_ITEM_TEXT.Substring(0, S_ITEM_TEXT.Length - 3)) = True) Then
                            S_ITEM_TEXT = Format(CDate(S_ITEM_TEXT), CStr(IIf(CDate(S_ITEM_TEXT).Date = Date.MinValue, "HH:mm:ss", System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern & " HH:mm:ss")))
                        End If
                    End If
                End If
                S_FORMAT = String.Format("{0}0,-{1}:G{2}", "{", N_COL_WIDTHS(i).ToString, "}")
                s_Data.AppendFormat(S_FORMAT, S_ITEM_TEXT)
                If i < N_COLS Then
                    s_Data.Append("  ")
                End If
            Next
            s_Data.Append(vbCrLf)
        Next

        ' A clipboard failure is reported in a message box and not raised, so the dialog still
        ' closes.
        Try
            System.Windows.Forms.Clipboard.SetDataObject(s_Data.ToString)
        Catch ex As System.Exception
            MsgBox(String.Format("Failed to copy to clipboard:{0}{0}{1}", vbCrLf, ex.Message), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Builds spreadsheet text: each cell in double quotes followed by a tab, and each row ended by
    ''' a carriage return.
    ''' </summary>
    Private Sub COPY_TO_CLIPBOARD_EXCEL_TEXT()

        Dim s_Data As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim tiq_col As System.Windows.Forms.ColumnHeader


        Dim j As Integer

        ' The header row of quoted column titles is followed by two CR LF pairs.
        If m_bIncludeHeaders = True Then
            For Each tiq_col In m_ListViewTickets.Columns
                s_Data.AppendFormat("""{0}""{1}", tiq_col.Text, vbTab)
            Next
            s_Data.Append(vbCrLf)
            s_Data.Append(vbCrLf)
        End If

        Dim CTX_ITEMS As ICollection = Nothing
        Dim tiq_item As System.Windows.Forms.ListViewItem
        CTX_ITEMS = CType(IIf(m_bSelectionOnly, m_ListViewTickets.SelectedItems, m_ListViewTickets.Items), System.Collections.ICollection)

        Dim S_ITEM As String
        For Each tiq_item In CTX_ITEMS
            For j = 0 To tiq_item.SubItems.Count - 1
                S_ITEM = tiq_item.SubItems(j).Text
                ' Same PM conversion as in the plain text copy.
                If S_ITEM.Trim.Length >= 4 Then
                    If (S_ITEM.EndsWith(" PM") = True) Then
                        If (IsDate(S_ITEM.Substring(0, S_ITEM.Length - 3)) = True) Then
                            S_ITEM = Format(CDate(S_ITEM), CStr(IIf(CDate(S_ITEM).Date = Date.MinValue, "HH:mm:ss", System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern & " HH:mm:ss")))
                        End If
                    End If
                End If
                ' Quotes inside a cell are doubled so the quoted field stays intact; for example
                ' 5"x becomes "5""x" followed by a tab.
                s_Data.AppendFormat("""{0}""{1}", S_ITEM.Replace("""", """"""), vbTab)
            Next
            s_Data.Append(vbCr)
        Next

        ' As in the plain text copy, a failure only shows a message.
        Try
            System.Windows.Forms.Clipboard.SetDataObject(s_Data.ToString)
        Catch ex As System.Exception
            MsgBox(String.Format("Failed to copy to clipboard:{0}{0}{1}", vbCrLf, ex.Message), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
