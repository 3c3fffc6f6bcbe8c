' Moves a ticket search between the stored criteria and this form's controls, and checks it when
' the dialog closes. InitControlData copies each field of m_SearchCriteria into its control, and
' the two CheckedChanged handlers enable the date pickers to match their check boxes. When the
' form closes with OK or Retry, GET_FORM_DATA reads the controls back into m_SearchCriteria and
' VALIDATE_SEARCH checks them; either failing cancels the close. On success, Retry marks the
' search as count-only, and OK passes the chosen output columns, as a comma-joined list, to the
' search window's column order in m_AppData. ExpandTicketNumber pads a short ticket number with
' zeros to a center's ticket length.
Option Explicit On 

Imports System.Text
Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
	'AppData ref

#Region " Windows Form Designer generated code "
#End Region
#End Region

    ''' <summary>
    ''' Fills the controls from m_SearchCriteria and m_AppData one group at a time. Order matters in
    ''' places: the saved operator is written before the ForceOperator lock, so the login name
    ''' always wins, and setting the date check boxes can fire the CheckedChanged handlers below,
    ''' which enable or disable the pickers.
    ''' </summary>
    Public Sub InitControlData()
        Dim SearchCriteria As TicketSearchCriteria = Me.m_SearchCriteria
        SET_HELP_TEXT()

        Dim arColumns As ArrayList
        Dim item As System.Windows.Forms.ListViewItem
        Dim col As CTicketColumn
        Dim szUOB As String
        Dim szDepth As String

#Region "Set MaxRows Combo"
        ' Only the five listed row counts have their own combo entry. Any other value, such as
        ' 750, falls back to index 0, the same entry used for 500.
        Select Case SearchCriteria.m_nMaxRows
            Case 500
                Me.ComboBoxMaxRows.SelectedIndex = 0
            Case 1000
                Me.ComboBoxMaxRows.SelectedIndex = 1
            Case 2500
                Me.ComboBoxMaxRows.SelectedIndex = 2
            Case 5000
                Me.ComboBoxMaxRows.SelectedIndex = 3
            Case 10000
                Me.ComboBoxMaxRows.SelectedIndex = 4
            Case Else
                ComboBoxMaxRows.SelectedIndex = 0
        End Select
        'tickets to retrieve combo
#End Region

#Region "Database"
        ' The database combo is only restored for the long-term server. An empty database name
        ' selects the first entry; otherwise the saved name is matched against the combo's items.
        If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
            If SearchCriteria.m_szDatabase = "" Then
                Me.ComboBoxDatabase.SelectedIndex = 0
            Else
                Me.ComboBoxDatabase.SelectedItem = SearchCriteria.m_szDatabase
            End If
        End If
#End Region

#Region "WorkDate, CompletedDate"
        ' The Completed check box is only restored while it is enabled, but both pickers are
        ' always filled, so the saved range survives even when the check box cannot be changed.
        If Me.CheckBox_Completed.Enabled Then
            Me.CheckBox_Completed.Checked = SearchCriteria.m_bCompletedDate
        End If
        Me.DateTimePicker_Completed_FROM.Value = SearchCriteria.m_dtCompletedDate_From
        Me.DateTimePicker_Completed_TO.Value = SearchCriteria.m_dtCompletedDate_To

        ' Changing Checked here raises CheckBox_WorkDate_CheckedChanged, which enables or disables
        ' the two Work Date pickers to match.
        Me.CheckBox_WorkDate.Checked = SearchCriteria.m_bWorkDate
        Me.DateTimePicker_WorkDate_FROM.Value = SearchCriteria.m_dtWorkDate_From
        Me.DateTimePicker_WorkDate_TO.Value = SearchCriteria.m_dtWorkDate_To

#End Region

#Region "Ticket, TicketType"
        Me.txtTicket.Text = SearchCriteria.m_szTicket

        Me.ComboBox_TicketType.Text = SearchCriteria.m_szTicketType

        ' The USAS center enters priority in a plain text box; every other center uses the combo.
        If m_AppData.m_szCenterName = "USAS" Then
            Me.txtTicketPriority.Text = SearchCriteria.m_szTicketPriority
        Else
            Me.ComboBox_TicketPriority.Text = SearchCriteria.m_szTicketPriority
        End If

        Me.ComboBox_TicketCategory.Text = SearchCriteria.m_szTicketCategory

        Me.ComboBoxLookup.Text = SearchCriteria.m_szLookup

        Me.ComboBox_Channel.Text = SearchCriteria.m_szChannel

        If Me.ComboBox_Operator.Enabled Then
            Me.ComboBox_Operator.Text = SearchCriteria.m_szOperator
        End If
        ' Runs after the saved operator is restored, so a forced operator replaces it with the
        ' upper-cased login name. The combo is then disabled, which also makes the Enabled test
        ' above skip the saved operator on any later call.
        If m_AppData.ForceOperator Then
            'Operator lock is set
            'force operator to the login USERNAME
            Me.ComboBox_Operator.Text = m_AppData.ServerUsername.ToUpper

            Me.ComboBox_Operator.Enabled = False  'lock it down
        End If
        If m_AppData.m_szCenterName = "USAS" Then
            Me.txtMember.Text = SearchCriteria.m_szMember
        Else
            ' Clearing the selection first keeps an earlier list pick from outliving the saved
            ' member text.
            Me.ComboBox_Member.SelectedItem = Nothing
            Me.ComboBox_Member.Text = SearchCriteria.m_szMember
        End If


        ' Maps the one-letter code to a combo index: "U" gives 1, "O" gives 2, "B" gives 3. Empty
        ' or any other code gives the blank entry at 0.
        szUOB = SearchCriteria.m_szUOB
        Select Case szUOB
            Case "U"
                Me.ComboBoxUOB.SelectedIndex = 1
            Case "O"
                Me.ComboBoxUOB.SelectedIndex = 2
            Case "B"
                Me.ComboBoxUOB.SelectedIndex = 3
            Case Else
                Me.ComboBoxUOB.SelectedIndex = 0    'blank item
        End Select

        ' Same idea for depth: "Y", "N" and "U" give indexes 1 to 3, and an empty or unknown code
        ' gives the blank entry.
        szDepth = SearchCriteria.m_szDepth7ft
        Select Case szDepth
            Case String.Empty
                Me.ComboBoxDepth7ft.SelectedIndex = 0    'blank item
            Case "Y"
                Me.ComboBoxDepth7ft.SelectedIndex = 1
            Case "N"
                Me.ComboBoxDepth7ft.SelectedIndex = 2
            Case "U"
                Me.ComboBoxDepth7ft.SelectedIndex = 3
            Case Else
                Me.ComboBoxDepth7ft.SelectedIndex = 0    'blank item
        End Select

        'verification status
        If Me.ComboBoxVerified.Enabled Then
            ' The stored number is used directly as the index, so it must lie within the combo's
            ' item count or the assignment throws ArgumentOutOfRangeException.
            Me.ComboBoxVerified.SelectedIndex = SearchCriteria.m_nVerified
        End If

        'ticket response type
        Dim rt As CResponseType
        If m_AppData.TicketResponseSearchingEnabled Then
            If SearchCriteria.m_szResponse.Length > 0 Then
                ' Looks up the saved response code in the response-type table. An unknown code
                ' yields Nothing and leaves the combo as it was, while an empty code clears both
                ' the selection and the text.
                rt = CType(m_AppData.m_RESPONSE_TYPES_HASH.Item(SearchCriteria.m_szResponse), CResponseType)
                If rt IsNot Nothing Then
                    Me.ComboBoxResponse.SelectedItem = rt
                End If
            Else
                Me.ComboBoxResponse.SelectedItem = Nothing
                Me.ComboBoxResponse.Text = String.Empty
            End If

        End If
        ' The link check box is restored whether or not response searching is enabled.
        Me.CheckBoxLinkResponseToMember.Checked = SearchCriteria.m_bLinkResponseToMember

#End Region

#Region "GPS"
        Me.txtGrids1.Text = SearchCriteria.m_szGrids1
        Me.txtGrids2.Text = SearchCriteria.m_szGrids2
        Me.txtGrids3.Text = SearchCriteria.m_szGrids3
        Me.txtGrids4.Text = SearchCriteria.m_szGrids4
#End Region

#Region "JOB LOCATION"
        ' With a drop-list county combo, the saved county object is selected, or the first entry
        ' when there is none. With an editable combo, only the county name is written as text, or
        ' an empty string.
        If m_bDropListCountyCombo Then
            If SearchCriteria.m_COUNTY Is Nothing Then
                Me.ComboBox_County.SelectedIndex = 0
            Else
                Me.ComboBox_County.SelectedItem = SearchCriteria.m_COUNTY
            End If
        Else
            If SearchCriteria.m_COUNTY Is Nothing Then
                Me.ComboBox_County.Text = ""
            Else
                Me.ComboBox_County.Text = SearchCriteria.m_COUNTY.m_szCOUNTY
            End If
        End If

        Me.txtPlace.Text = SearchCriteria.m_szPlace
        Me.txtSubdivision.Text = SearchCriteria.m_szSubdivision
        Me.txtAddress.Text = SearchCriteria.m_szAddress
        Me.txtLot.Text = SearchCriteria.m_szLot
        Me.txtStreet.Text = SearchCriteria.m_szStreet
        Me.txtCross1.Text = SearchCriteria.m_szCross1
        Me.txtCross2.Text = SearchCriteria.m_szCross2
#End Region

#Region "Caller"
        Me.txtCompany.Text = SearchCriteria.m_szCompany
        ' Only the company phone passes through HelperFunc.FormatPhone; the caller phone is shown
        ' as stored.
        Me.txtCompanyPhone.Text = HelperFunc.FormatPhone(SearchCriteria.m_szCompanyPhone)
        Me.txtCaller.Text = SearchCriteria.m_szCaller
        Me.ComboBox_CallerType.Text = SearchCriteria.m_szCallerType
        Me.txtCallerPhone.Text = SearchCriteria.m_szCallerPhone
        Me.txtDoneFor.Text = SearchCriteria.m_szDoneFor
#End Region

#Region "WorkType, Remarks"
        Me.txtWorkType.Text = SearchCriteria.m_szWorkType
        Me.txtLocation.Text = SearchCriteria.m_szLocation

        Me.txtContact.Text = SearchCriteria.m_szContact
        Me.txtHeader.Text = SearchCriteria.m_szHeader
        Me.txtRemarks.Text = SearchCriteria.m_szRemarks
        Me.txtComments.Text = SearchCriteria.m_szComments

        Me.txtExtent.Text = SearchCriteria.m_szExtent
        Me.txtBestTime.Text = SearchCriteria.m_szBestTime
#End Region

#Region "Set tristate controls"
        'Blasting
        Select Case SearchCriteria.m_bit_Blasting
            ' Tri-state flags use -1 for Unchecked, 0 for Indeterminate (no filter) and 1 for
            ' Checked. Any other value leaves the check box in its current state. Every flag below
            ' follows the same mapping.
            Case -1
                Me.CheckBoxBlasting.CheckState = System.Windows.Forms.CheckState.Unchecked
            Case 0
                Me.CheckBoxBlasting.CheckState = System.Windows.Forms.CheckState.Indeterminate
            Case 1
                Me.CheckBoxBlasting.CheckState = System.Windows.Forms.CheckState.Checked
        End Select

        'boring
        Select Case SearchCriteria.m_bit_Boring
            Case -1
                Me.CheckBoxBoring.CheckState = System.Windows.Forms.CheckState.Unchecked
            Case 0
                Me.CheckBoxBoring.CheckState = System.Windows.Forms.CheckState.Indeterminate
            Case 1
                Me.CheckBoxBoring.CheckState = System.Windows.Forms.CheckState.Checked
        End Select

        'ongoing job
        Select Case SearchCriteria.m_bit_On_Going_Job
            Case -1
                Me.CheckBoxOnGoing.CheckState = System.Windows.Forms.CheckState.Unchecked
            Case 0
                Me.CheckBoxOnGoing.CheckState = System.Windows.Forms.CheckState.Indeterminate
            Case 1
                Me.CheckBoxOnGoing.CheckState = System.Windows.Forms.CheckState.Checked
        End Select

        'RR
        Select Case SearchCriteria.m_bit_RR
            Case -1
                Me.CheckBoxRR.CheckState = System.Windows.Forms.CheckState.Unchecked
            Case 0
                Me.CheckBoxRR.CheckState = System.Windows.Forms.CheckState.Indeterminate
            Case 1
                Me.CheckBoxRR.CheckState = System.Windows.Forms.CheckState.Checked
        End Select

        'meet
        Select Case SearchCriteria.m_bit_Meet
            Case -1
                Me.CheckBoxMeet.CheckState = System.Windows.Forms.CheckState.Unchecked
            Case 0
                Me.CheckBoxMeet.CheckState = System.Windows.Forms.CheckState.Indeterminate
            Case 1
                Me.CheckBoxMeet.CheckState = System.Windows.Forms.CheckState.Checked
        End Select
        'meet (VUPS style)
        If m_AppData.m_szCenterName = "VUPS" Then
            ' The VUPS center has its own meet check box, which copies whatever state was just set
            ' on the standard one.
            Me.CheckBoxMeet_VUPS.CheckState = Me.CheckBoxMeet.CheckState
        End If
        Select Case SearchCriteria.m_bit_Polygon
            Case -1
                Me.CheckBoxPolygon.CheckState = System.Windows.Forms.CheckState.Unchecked
            Case 0
                Me.CheckBoxPolygon.CheckState = System.Windows.Forms.CheckState.Indeterminate
            Case 1
                Me.CheckBoxPolygon.CheckState = System.Windows.Forms.CheckState.Checked
        End Select

        'premarked
        Select Case SearchCriteria.m_bit_Premarked
            Case -1
                Me.CheckBoxPreMarked.CheckState = System.Windows.Forms.CheckState.Unchecked
            Case 0
                Me.CheckBoxPreMarked.CheckState = System.Windows.Forms.CheckState.Indeterminate
            Case 1
                Me.CheckBoxPreMarked.CheckState = System.Windows.Forms.CheckState.Checked
        End Select
#End Region

#Region " Output Columns "
        arColumns = m_AppData.GET_TICKET_COLUMNS()
        ' Each list item carries its CTicketColumn in Tag and is checked only when the criteria
        ' already contain that column.
        For Each item In Me.ListViewColumns.Items
            col = CType(item.Tag, CTicketColumn)
            item.Checked = SearchCriteria.ContainsColumn(col)
        Next
#End Region

    End Sub

    ''' <summary>
    ''' Keeps the Completed pickers usable only while the range is switched on. It also runs when
    ''' InitControlData changes Checked.
    ''' </summary>
    Private Sub CheckBox_Completed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Completed.CheckedChanged
        Me.DateTimePicker_Completed_FROM.Enabled = Me.CheckBox_Completed.Checked
        Me.DateTimePicker_Completed_TO.Enabled = Me.CheckBox_Completed.Checked
    End Sub

    ''' <summary>
    ''' Same rule for the Work Date pickers.
    ''' </summary>
    Private Sub CheckBox_WorkDate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_WorkDate.CheckedChanged
        Me.DateTimePicker_WorkDate_FROM.Enabled = Me.CheckBox_WorkDate.Checked
        Me.DateTimePicker_WorkDate_TO.Enabled = Me.CheckBox_WorkDate.Checked
    End Sub

    ''' <summary>
    ''' Only OK (search) and Retry (count only) read and validate the form; any other result closes
    ''' without touching m_SearchCriteria.
    ''' </summary>
    Private Sub FormSearch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim sb As StringBuilder
        Dim col As CTicketColumn

        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Or Me.DialogResult = System.Windows.Forms.DialogResult.Retry Then

            'get data from form
            If Not GET_FORM_DATA() Then
                ' Cancelling the close keeps the dialog open so the user can correct the input.
                e.Cancel = True
                Exit Sub
            End If

            'validate search criteria
            If Not VALIDATE_SEARCH() Then
                ' VALIDATE_SEARCH has already told the user what is wrong, so the close is simply
                ' cancelled.
                e.Cancel = True
                Exit Sub
            End If

            'so far so good
            'm_SearchCriteria contains the  search criteria
            Me.m_SearchCriteria.m_bCountRecordsOnly = (Me.DialogResult = System.Windows.Forms.DialogResult.Retry)
            'set the columns for the form object
            'allow for count only at any time
            If Not Me.m_SearchCriteria.m_bCountRecordsOnly Then
                ' Count-only searches leave the search window's columns alone. Otherwise the
                ' column names are joined in criteria order, so columns Ticket then County give
                ' "Ticket,County". An empty column list sends nothing.
                If Me.m_SearchCriteria.m_COLUMNS.Count > 0 Then
                    sb = New StringBuilder
                    For Each col In Me.m_SearchCriteria.m_COLUMNS
                        If sb.Length > 0 Then sb.Append(",")
                        sb.Append(col.ColumnName)
                    Next
                    'now set the column list on the SEARCH WINDOW
                    Me.m_AppData.m_SearchWindowColumnOrder.SetColumnList(sb.ToString)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure, after showing its message
    ''' box. Date-range checks come first, then the ticket-or-date rule, the output-column rule and
    ''' finally the rule for ranges longer than a day.
    ''' </summary>
    Private Function VALIDATE_SEARCH() As Boolean
        Dim SearchCriteria As TicketSearchCriteria = Me.m_SearchCriteria
        Dim szWarning As String

        ' The cutoff is only compared against on the long-term server. There it becomes midnight,
        ' N days before today, when retention days N is positive, so 30 days allows searches back
        ' to midnight of the day 30 days ago.
        Dim dateCutOff As Date = New Date(1995, 1, 1, 0, 0, 0)
        If Me.m_AppData.DataSource = AppData.SearchDataSource.LongTermServer AndAlso _
            Me.m_AppData.m_nLongTermRetentionDays > 0 Then

            'change the cutoff date based on current date and configured number of days in m_nLongTermRetentionDays
            Dim d As Date = Date.Now
            Dim ts As New TimeSpan(Me.m_AppData.m_nLongTermRetentionDays, 0, 0, 0)
            dateCutOff = d.Subtract(ts)
            'set to just the date
            dateCutOff = New Date(dateCutOff.Year, dateCutOff.Month, dateCutOff.Day, 0, 0, 0)
        End If


        'ensure that Completed Date range does not EXCEED nMaxSearchDays
        'but only if Completed Date IS Checked!!!
        If SearchCriteria.m_bCompletedDate Then
            ' A From date later than its To date is always rejected, on any server.
            If SearchCriteria.m_dtCompletedDate_From > SearchCriteria.m_dtCompletedDate_To Then
                MsgBox("Invalid Completed Date Range: From Date is later than the To Date.", MsgBoxStyle.Exclamation)
                Return False
            End If

            ' On the main server the span is limited to m_nMaxSearchDays. TotalDays keeps the
            ' fraction, so with a limit of 31 a span of 31 days and one hour (about 31.04) is
            ' rejected.
            If Me.m_AppData.DataSource = AppData.SearchDataSource.MainServer Then
                Dim ts As TimeSpan = SearchCriteria.m_dtCompletedDate_To.Subtract(SearchCriteria.m_dtCompletedDate_From)
                If ts.TotalDays > Me.m_nMaxSearchDays Then
                    MsgBox(String.Format("Invalid Completed Date Range: Maximum range of {0} days exceeded.", m_nMaxSearchDays), MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            If Me.m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
                ' Only the start of the range is compared with the cutoff; the end may be any
                ' later date.
                If SearchCriteria.m_dtCompletedDate_From < dateCutOff Then
                    MsgBox(String.Format("Invalid Completed Date: Earliest search date allowable is {0}", dateCutOff.ToString("MM/dd/yyyy")), MsgBoxStyle.Exclamation)
                    Return False
                End If

            End If
        End If

        'ensure that Work Date range does not EXCEED nMaxSearchDays
        'but only if Work Date IS Checked!!!
        If SearchCriteria.m_bWorkDate Then
            ' The Work Date checks mirror the Completed Date checks above, with the same From/To,
            ' span and cutoff rules.
            If SearchCriteria.m_dtWorkDate_From > SearchCriteria.m_dtWorkDate_To Then
                MsgBox("Invalid Work Date Range: From Date is later than the To Date.", MsgBoxStyle.Exclamation)
                Return False
            End If

            If Me.m_AppData.DataSource = AppData.SearchDataSource.MainServer Then
                Dim ts As TimeSpan = SearchCriteria.m_dtWorkDate_To.Subtract(SearchCriteria.m_dtWorkDate_From)
                If ts.TotalDays > Me.m_nMaxSearchDays Then
                    MsgBox(String.Format("Invalid Work Date Range: Maximum range of {0} days exceeded.", m_nMaxSearchDays), MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            If Me.m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
                If SearchCriteria.m_dtWorkDate_From < dateCutOff Then
                    MsgBox(String.Format("Invalid Work Date Date: Earliest search date allowable is {0}", dateCutOff.ToString("MM/dd/yyyy")), MsgBoxStyle.Exclamation)
                    Return False
                End If

            End If
        End If

        'user MUST populate either the Completed Date and/or the Work Date range.
        'if no date range specified, must have a ticket number
        If (Not SearchCriteria.m_bCompletedDate) And (Not SearchCriteria.m_bWorkDate) Then
            ' A search with no date range and no ticket is only refused on the main server; the
            ' long-term server lets it through.
            If SearchCriteria.m_szTicket.Length = 0 Then
                If Me.m_AppData.DataSource = AppData.SearchDataSource.MainServer Then
                    MsgBox("You must specify a Ticket or specify a Date Range using a Started, Completed and/or Work Date.", MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
        End If

        'user must check at least 1 Output Column (ticket and revision are always added to the criteria)
        If Me.ListViewColumns.CheckedItems.Count = 0 Then
            ' The count comes from the list view's checked items, not from the criteria's column
            ' list.
            MsgBox("No Output Columns specified for search.  Specify one or more output columns.", MsgBoxStyle.Exclamation)
            Return False
        End If

        ' Shared message for the two day-length checks below.
        szWarning = "You must specifiy at least one search criteria" & Chr(13) & Chr(10) & _
            "when searching across more than 1 day."

        'if searching COMPLETED DATE just ensure that duration is about 24 hours or less.  if over that, require at least 1 additional search criteria
        If SearchCriteria.m_bCompletedDate Then
            'completed date being searched
            Dim ts As TimeSpan = SearchCriteria.m_dtCompletedDate_To.Subtract(SearchCriteria.m_dtCompletedDate_From)
            ' A 24.1-hour tolerance allows a full-day range: a range ending 24 hours after its
            ' start passes, but one ending 24 hours and 10 minutes after (about 24.17) needs at
            ' least one more criterion from HaveSearchCriteria. When both dates are checked, only
            ' the Completed range is measured, because of the ElseIf.
            If ts.TotalHours > 24.1 Then
                If Not SearchCriteria.HaveSearchCriteria() Then
                    MsgBox(szWarning, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Ticket Search")
                    Return False
                End If
            End If
        ElseIf SearchCriteria.m_bWorkDate Then
            'work date being searched
            Dim ts As TimeSpan = SearchCriteria.m_dtWorkDate_To.Subtract(SearchCriteria.m_dtWorkDate_From)
            If ts.TotalHours > 24.1 Then
                If Not SearchCriteria.HaveSearchCriteria() Then
                    MsgBox(szWarning, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Ticket Search")
                    Return False
                End If
            End If

        End If

        ' Every check passed, so the close goes ahead.
        Return True

    End Function

    ''' <summary>
    ''' Returns blank input, input with a wildcard, or input already at or over nTicketLength
    ''' unchanged. Shorter input is left-padded with zeros to exactly nTicketLength characters,
    ''' keeping a leading letter or adding "A".
    ''' </summary>
    Private Function ExpandTicketNumber(ByVal szTicket As String, ByVal nTicketLength As Integer) As String
        'assumptions:  szTicket contains user entered search including optional wildcards such as * or % characters
        '   nTicketLength is the max ticket length for that center

        If szTicket.Length = 0 Then Return ""
        ' Both * and % count as wildcards, so a pattern is never padded.
        If szTicket.IndexOf("*") >= 0 Then Return szTicket
        If szTicket.IndexOf("%") >= 0 Then Return szTicket

        'if want to expand, just ensure is not too long before expanding
        If szTicket.Length >= nTicketLength Then Return szTicket

        'so now that we're here, we know that  szTicket contains no WILDCARDS and is SHORTER than the max ticket length for this center.

        If Me.m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
            If (m_AppData.m_szCenterName = "NCOC") Or (m_AppData.m_szCenterName = "NCOCC") Then
            End If
        End If


        Dim szVal As String
        ' With a length of 10, "B123" keeps its letter and pads "123" to nine digits, giving
        ' "B000000123". "123" gets "A" in front, giving "A000000123". The Replace also turns any
        ' spaces the user typed into zeros.
        If Char.IsLetter(szTicket.Chars(0)) Then
            szVal = String.Format("{0}{1}", szTicket.Chars(0), szTicket.Substring(1).PadLeft(nTicketLength - 1)).Replace(" ", "0")
        Else
            szVal = String.Format("A{0}", szTicket.PadLeft(nTicketLength - 1)).Replace(" ", "0")
        End If
        ' Because the input is non-empty and shorter than nTicketLength, nTicketLength is at least
        ' 2 here, so the pad width is never negative.
        Return szVal
    End Function

End Class
