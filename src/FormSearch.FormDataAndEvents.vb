' Turns the search form's control values into the shared m_SearchCriteria object, and handles the
' form events that keep those controls consistent. GET_FORM_DATA reads the controls, chooses the
' long-term storage database and the expected ticket length, and checks member, response and
' county entries. When an entry fails, it shows a message and returns False, leaving the criteria
' partly filled. The date-picker LostFocus handlers keep each from/to range within
' m_nMaxSearchDays when searching the main server, and choosing a database year moves the pickers
' into that year. Reset clears the criteria, reloads archive-file date bounds, empties the results
' list on m_Form1 and reinitialises the controls. m_bInitialActivation suppresses the date
' handlers until the form is first activated.
Partial Public Class FormSearch
	Inherits System.Windows.Forms.Form

	'*************************************************
	'package variables
	'*************************************************
	'*************************************************


	'-----------------------------
	Private Function GET_FORM_DATA() As Boolean
		Dim LI As System.Windows.Forms.ListViewItem
		Dim col As CTicketColumn
		' Starts from the application-wide ticket length. Only the NCOC long-term branch below can
		' lower it to 8, and the result is passed to ExpandTicketNumber.
		Dim nExpectedTicketLength As Integer = m_AppData.m_nTicketLength
		'===============================================================
		m_SearchCriteria.m_nMaxRows = 5000
		' Maps the row-limit drop-down position to a cap. Any index outside 0 to 4, including -1
		' when nothing is selected, keeps the 5000 default set just above.
		If Me.ComboBoxMaxRows.SelectedIndex = 0 Then m_SearchCriteria.m_nMaxRows = 500
		If Me.ComboBoxMaxRows.SelectedIndex = 1 Then m_SearchCriteria.m_nMaxRows = 1000
		If Me.ComboBoxMaxRows.SelectedIndex = 2 Then m_SearchCriteria.m_nMaxRows = 2500
		If Me.ComboBoxMaxRows.SelectedIndex = 3 Then m_SearchCriteria.m_nMaxRows = 5000
		If Me.ComboBoxMaxRows.SelectedIndex = 4 Then m_SearchCriteria.m_nMaxRows = 10000
		'===============================================================
		With m_SearchCriteria
			' Both date ranges are copied even when their check box is off. The m_b flags say
			' whether each range applies.
			.m_bCompletedDate = CheckBox_Completed.Checked
			.m_dtCompletedDate_From = Me.DateTimePicker_Completed_FROM.Value
			.m_dtCompletedDate_To = Me.DateTimePicker_Completed_TO.Value
			.m_bWorkDate = CheckBox_WorkDate.Checked
			.m_dtWorkDate_From = Me.DateTimePicker_WorkDate_FROM.Value
			.m_dtWorkDate_To = Me.DateTimePicker_WorkDate_TO.Value
			'---------------------
			'determine the long term storage database we will search
			'---------------------
			.m_szDatabase = ""
			' Holds the year parsed from the chosen database name's suffix.
			Dim nLTS_Year As Integer
			' A database is chosen only for the long-term server source. Otherwise m_szDatabase
			' stays empty.
			If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
				' Index 0 is the automatic choice. Any later entry is used by its text as it
				' stands.
				If Me.ComboBoxDatabase.SelectedIndex > 0 Then
					'user has selected the database to search - use it
					.m_szDatabase = Me.ComboBoxDatabase.Text
				Else
					'select based on completed or work date
					Dim szYear As String
					'we are searching in the Long Term Storage database
					If .m_bCompletedDate Then
						' The completed-date range takes priority over the work-date range, and
						' only its FROM year counts. A FROM date in 2005 gives the base name
						' followed by _2005, if that year is available.
						szYear = .m_dtCompletedDate_From.Year.ToString
						If m_AppData.HAVE_LTS_DATABASE_YEAR(szYear) Then
							'we have the year we need to search
							.m_szDatabase = String.Format("{0}_{1}", m_AppData.m_szLongTermServerDatabase, szYear)
						End If
					ElseIf .m_bWorkDate Then
						szYear = .m_dtWorkDate_From.Year.ToString
						If m_AppData.HAVE_LTS_DATABASE_YEAR(szYear) Then
							'we have the year we need to search
							.m_szDatabase = String.Format("{0}_{1}", m_AppData.m_szLongTermServerDatabase, szYear)
						End If
					End If
					' Falls back to the current year's database when no date filter is checked or
					' the FROM year is unavailable. If that name is not in the list, the user is
					' asked to pick a database manually.
					If .m_szDatabase.Length = 0 Then
						'either no completed date selected or no work date selected
						.m_szDatabase = String.Format("{0}_{1}", m_AppData.m_szLongTermServerDatabase, Now.Year)
						If Not Me.ComboBoxDatabase.Items.Contains(.m_szDatabase) Then
							MsgBox(String.Format("Unable to determine Long-Term Storage database year from{0}search criteria.  Please select the database manually.", ControlChars.NewLine), MsgBoxStyle.Information)
							Return False
						End If
					End If
				End If 'If Me.ComboBoxDatabase.SelectedIndex > 0 Then
				'validate the selected database
				If (.m_szDatabase.Length > 0) And (Not Me.ComboBoxDatabase.Items.Contains(.m_szDatabase)) Then
					' Reached when the chosen or derived name is not in the drop-down list. The
					' name is emptied so the criteria do not keep it.
					.m_szDatabase = String.Empty
					MsgBox("Invalid Database Year.  Check the Database selection list.", MsgBoxStyle.Information)
					Return False
				Else
					'determine the ticket length according to the year of data we are searching
					If m_AppData.m_szCenterName.StartsWith("NCOC") Then
						' The year is the text after the last underscore. A name ending _2006
						' gives an expected ticket length of 8 for NCOC centers, and 2007 onward
						' keeps the application-wide length.
						nLTS_Year = Int32.Parse(.m_szDatabase.Substring(.m_szDatabase.LastIndexOf("_") + 1))
						If nLTS_Year < 2007 Then
							nExpectedTicketLength = 8
						End If
					End If
				End If
			End If 'If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
			' Runs after the database step because that step can change the expected length.
			.m_szTicket = ExpandTicketNumber(Me.txtTicket.Text.Trim, nExpectedTicketLength)
			.m_szTicketType = Me.ComboBox_TicketType.Text.Trim
			' USAS centers type priority and member into text boxes, while other centers use combo
			' boxes.
			If m_AppData.m_szCenterName = "USAS" Then
				.m_szTicketPriority = Me.txtTicketPriority.Text.Trim
			Else
				.m_szTicketPriority = Me.ComboBox_TicketPriority.Text.Trim

			End If
			.m_szTicketCategory = Me.ComboBox_TicketCategory.Text.Trim
			.m_szLookup = Me.ComboBoxLookup.Text.Trim
			.m_szChannel = Me.ComboBox_Channel.Text.Trim
			.m_szOperator = Me.ComboBox_Operator.Text.Trim

			If m_AppData.m_szCenterName = "USAS" Then
				.m_szMember = Me.txtMember.Text.Trim
				If .m_szMember.Length > 0 Then
					' A typed member code must pass HAVE_MEMBER. Empty text means no member
					' filter.
					If Not m_AppData.HAVE_MEMBER(.m_szMember) Then
						MsgBox("Invalid Member Code", MsgBoxStyle.Information)
						Return False
					End If
				End If
			Else
				.m_szMember = String.Empty
				' With no list item selected, typed text is checked as a member code. A selected
				' item supplies its CMemberCode value directly, so no lookup is needed.
				If Me.ComboBox_Member.SelectedItem Is Nothing Then
					.m_szMember = Me.ComboBox_Member.Text.Trim
					If .m_szMember.Length > 0 Then
						If Not m_AppData.HAVE_MEMBER(.m_szMember) Then
							MsgBox("Invalid Member Code", MsgBoxStyle.Information)
							Return False
						End If
					End If
				Else
					Dim CMC As CMemberCode
					CMC = CType(Me.ComboBox_Member.SelectedItem, CMemberCode)
					.m_szMember = CMC.m_szMemberCode
				End If
			End If

			' Read only when response searching is enabled. Otherwise m_szResponse keeps whatever
			' value the criteria already held.
			If m_AppData.TicketResponseSearchingEnabled Then
				.m_szResponse = String.Empty
				If Me.ComboBoxResponse.SelectedItem Is Nothing Then
					If Me.ComboBoxResponse.Text.Length > 0 Then
						.m_szResponse = Me.ComboBoxResponse.Text.Trim
						' Typed text is valid only if it is a key in the response-type table. A
						' selected item gives its abbreviation instead.
						If m_AppData.m_RESPONSE_TYPES_HASH(.m_szResponse) Is Nothing Then
							MsgBox("Invalid Response Code", MsgBoxStyle.Information)
							Return False
						End If
					End If
				Else
					Dim RT As CResponseType = Nothing
					RT = CType(Me.ComboBoxResponse.SelectedItem, CResponseType)
					.m_szResponse = RT.m_szAbbrev
				End If

			End If

			' A disabled check box forces False, whatever its checked state.
			If Me.CheckBoxLinkResponseToMember.Enabled Then
				.m_bLinkResponseToMember = Me.CheckBoxLinkResponseToMember.Checked
			Else
				.m_bLinkResponseToMember = False
			End If

			' Index 0 of the UOB list means no filter.
			If Me.ComboBoxUOB.SelectedIndex > 0 Then
				.m_szUOB = Me.ComboBoxUOB.Text.Trim
			Else
				.m_szUOB = ""
			End If
			' Index 0 means any value, and 1 to 3 map to Y, N and U. Any other index leaves the
			' field unchanged.
			Select Case Me.ComboBoxDepth7ft.SelectedIndex
				Case 0 : .m_szDepth7ft = String.Empty '"<anything>"
				Case 1 : .m_szDepth7ft = "Y"
				Case 2 : .m_szDepth7ft = "N"
				Case 3 : .m_szDepth7ft = "U"
			End Select
			'----------------
			If Me.ComboBoxVerified.Enabled Then
				' Stores the raw list index, and only while the box is enabled. A disabled box
				' leaves the earlier value in place.
				.m_nVerified = Me.ComboBoxVerified.SelectedIndex
			End If
			'----------------
			.m_szGrids1 = Me.txtGrids1.Text.Trim
			.m_szGrids2 = Me.txtGrids2.Text.Trim
			.m_szGrids3 = Me.txtGrids3.Text.Trim
			.m_szGrids4 = Me.txtGrids4.Text.Trim
			'----------------
			Dim szCounty As String
			' In drop-list mode, index 0 means no county and other items are CCounty objects. In
			' typed mode the text is looked up with GET_COUNTY, and an unknown name stops the
			' read.
			If m_bDropListCountyCombo Then
				If Me.ComboBox_County.SelectedIndex > 0 Then
					.m_COUNTY = CType(Me.ComboBox_County.SelectedItem, CCounty)
				Else
					.m_COUNTY = Nothing
				End If
			Else
				szCounty = Me.ComboBox_County.Text.Trim
				If szCounty.Length > 0 Then
					.m_COUNTY = m_AppData.GET_COUNTY(szCounty)
					If .m_COUNTY Is Nothing Then
						MsgBox("County Name Not Found!", MsgBoxStyle.Information)
						Return False
					End If
				Else
					.m_COUNTY = Nothing
				End If
			End If
			'----------------
			.m_szPlace = Me.txtPlace.Text.Trim
			'----------------
			.m_szSubdivision = Me.txtSubdivision.Text.Trim
			.m_szAddress = Me.txtAddress.Text.Trim
			.m_szLot = Me.txtLot.Text.Trim
			.m_szStreet = Me.txtStreet.Text.Trim
			.m_szCross1 = Me.txtCross1.Text.Trim
			.m_szCross2 = Me.txtCross2.Text.Trim
			'----------------
			.m_szCompany = Me.txtCompany.Text.Trim
			' Company phone is stored after HelperFunc.UnformatPhone, while caller phone is stored
			' as typed.
			.m_szCompanyPhone = HelperFunc.UnformatPhone(Me.txtCompanyPhone.Text.Trim)
			.m_szCaller = Me.txtCaller.Text.Trim
			.m_szCallerType = Me.ComboBox_CallerType.Text.Trim
			.m_szCallerPhone = Me.txtCallerPhone.Text.Trim
			'----------------
			.m_szDoneFor = Me.txtDoneFor.Text.Trim
			.m_szWorkType = Me.txtWorkType.Text.Trim
			.m_szLocation = Me.txtLocation.Text.Trim
			.m_szContact = Me.txtContact.Text.Trim
			.m_szHeader = Me.txtHeader.Text.Trim
			.m_szRemarks = Me.txtRemarks.Text.Trim
			.m_szComments = Me.txtComments.Text.Trim
			.m_szExtent = Me.txtExtent.Text.Trim
			.m_szBestTime = Me.txtBestTime.Text.Trim
			'-----------------
			Select Case Me.CheckBoxBlasting.CheckState
				' Each three-state check box becomes a tri-value: 1 for checked, 0 for
				' indeterminate and -1 for unchecked. The same mapping repeats for each flag
				' below.
				Case CheckState.Checked : .m_bit_Blasting = 1
				Case CheckState.Indeterminate : .m_bit_Blasting = 0
				Case CheckState.Unchecked : .m_bit_Blasting = -1
			End Select
			Select Case Me.CheckBoxBoring.CheckState
				Case CheckState.Checked : .m_bit_Boring = 1
				Case CheckState.Indeterminate : .m_bit_Boring = 0
				Case CheckState.Unchecked : .m_bit_Boring = -1
			End Select
			Select Case Me.CheckBoxOnGoing.CheckState
				Case CheckState.Checked : .m_bit_On_Going_Job = 1
				Case CheckState.Indeterminate : .m_bit_On_Going_Job = 0
				Case CheckState.Unchecked : .m_bit_On_Going_Job = -1
			End Select
			Select Case Me.CheckBoxRR.CheckState
				Case CheckState.Checked : .m_bit_RR = 1
				Case CheckState.Indeterminate : .m_bit_RR = 0
				Case CheckState.Unchecked : .m_bit_RR = -1
			End Select
			' VUPS centers read a separate meet check box, but both boxes feed the same m_bit_Meet
			' field.
			If m_AppData.m_szCenterName = "VUPS" Then
				Select Case Me.CheckBoxMeet_VUPS.CheckState
					Case CheckState.Checked : .m_bit_Meet = 1
					Case CheckState.Indeterminate : .m_bit_Meet = 0
					Case CheckState.Unchecked : .m_bit_Meet = -1
				End Select
			Else
				Select Case Me.CheckBoxMeet.CheckState
					Case CheckState.Checked : .m_bit_Meet = 1
					Case CheckState.Indeterminate : .m_bit_Meet = 0
					Case CheckState.Unchecked : .m_bit_Meet = -1
				End Select
			End If
			Select Case Me.CheckBoxPolygon.CheckState
				Case CheckState.Checked : .m_bit_Polygon = 1
				Case CheckState.Indeterminate : .m_bit_Polygon = 0
				Case CheckState.Unchecked : .m_bit_Polygon = -1
			End Select
			Select Case Me.CheckBoxPreMarked.CheckState
				Case CheckState.Checked : .m_bit_Premarked = 1
				Case CheckState.Indeterminate : .m_bit_Premarked = 0
				Case CheckState.Unchecked : .m_bit_Premarked = -1
			End Select
		End With
		'======================
		'identify the search columns
		m_SearchCriteria.m_COLUMNS.Clear()
		' The ticket and revision columns are added first whenever they appear in the full column
		' list. Then each checked list-view row adds the column held in its Tag.
		For Each col In m_AppData.GET_TICKET_COLUMNS
			If (col.ColumnName = "ticket") Or (col.ColumnName = "revision") Then
				m_SearchCriteria.m_COLUMNS.Add(col)  'add ticket and revision columns in all cases
			End If
		Next col
		'loop through the tickets columns adding the checked ones
		For Each LI In Me.ListViewColumns.Items
			If LI.Checked Then m_SearchCriteria.m_COLUMNS.Add(LI.Tag) 'add the column to the criteria to search
		Next LI
		'======================
		Return True
	End Function
	'-----------------------------
	Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
		' Cancelling leaves both the form and the criteria untouched.
		If MsgBox("Reset Search Form To Default?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) = MsgBoxResult.Cancel Then Exit Sub


		Me.m_SearchCriteria.Clear(m_AppData.GET_TICKET_COLUMNS)
		' For an archive file, the date bounds are reset to the file's minimum and maximum
		' completed and work dates.
		If m_AppData.DataSource = AppData.SearchDataSource.ArchiveFile Then
			If m_SearchCriteria Is Nothing Then
				m_SearchCriteria = New TicketSearchCriteria(m_AppData.GET_TICKET_COLUMNS)
			End If
			m_SearchCriteria.m_dtCompletedDate_From = m_AppData.ArchiveFile.Min_CompletedDate
			m_SearchCriteria.m_dtCompletedDate_To = m_AppData.ArchiveFile.Max_CompletedDate
			m_SearchCriteria.m_dtWorkDate_From = m_AppData.ArchiveFile.Min_WorkDate
			m_SearchCriteria.m_dtWorkDate_To = m_AppData.ArchiveFile.Max_WorkDate
		End If

		' Empties the results list on the owning form when one is attached. BeginUpdate/EndUpdate
		' suppresses repainting during the clear.
		If Not Me.m_Form1 Is Nothing Then
			Me.m_Form1.ListViewTickets.BeginUpdate()
			Me.m_Form1.ListViewTickets.Clear()
			Me.m_Form1.ListViewTickets.EndUpdate()
		End If
		' Runs after the criteria reset and the results clear, and focus then returns to the
		' ticket box.
		Me.InitControlData()
		Me.txtTicket.Focus()
	End Sub
	'-----------------------------
	Private Sub txtTicket_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTicket.Leave
	End Sub
	'-----------------------------
	Private Sub FormSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
		' Escape closes the form.
		If e.KeyCode = Keys.Escape Then
			e.Handled = True
			Me.Close()
		End If
		e.Handled = False
	End Sub
	'-----------------------------
	Private Sub ComboBoxDatabase_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDatabase.SelectedIndexChanged
		'===================================================================
		If Me.ComboBoxDatabase.SelectedIndex <= 0 Then Exit Sub
		' For a named database, the year after the first underscore is used. If either end of a
		' range lies outside that year, the whole range becomes the full year. With a name ending
		' _2009 and completed FROM in 2008, the range becomes 1 Jan 2009 00:00:00 to 31 Dec 2009
		' 23:59:59.
		Dim nLoc As Integer
		Dim szDatabase As String
		Dim nYear As Integer
		szDatabase = Me.ComboBoxDatabase.Text.Trim
		nLoc = szDatabase.IndexOf("_")
		nYear = Int32.Parse(szDatabase.Substring(nLoc + 1))
		If (Me.DateTimePicker_Completed_FROM.Value.Year <> nYear) Or _
			(Me.DateTimePicker_Completed_TO.Value.Year <> nYear) Then
			Me.DateTimePicker_Completed_FROM.Value = New Date(nYear, 1, 1)
			Me.DateTimePicker_Completed_TO.Value = New Date(nYear, 12, 31, 23, 59, 59)
		End If
		If (Me.DateTimePicker_WorkDate_FROM.Value.Year <> nYear) Or _
				(Me.DateTimePicker_WorkDate_TO.Value.Year <> nYear) Then
			Me.DateTimePicker_WorkDate_FROM.Value = New Date(nYear, 1, 1)
			Me.DateTimePicker_WorkDate_TO.Value = New Date(nYear, 12, 31, 23, 59, 59)
		End If
		'===================================================================
	End Sub
	'-----------------------------
	Private Sub txtTicket_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTicket.TextChanged
		' With m_bTicketNumberClearDates set, typing a ticket number unchecks both date filters.
		' Emptying the box re-checks only the completed-date filter.
		If m_bTicketNumberClearDates Then
			If Me.txtTicket.Text.Trim.Length > 0 Then
				'clear the date check boxes
				Me.CheckBox_Completed.Checked = False
				Me.CheckBox_WorkDate.Checked = False
			Else
				'The user is clearing out the ticket number - reset the completed dates to the earlest/latest available
				Me.CheckBox_Completed.Checked = True
			End If
		End If
	End Sub
	'-----------------------------
	Private Sub FormSearch_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		' Focus moves to the ticket box only on first activation. Clearing m_bInitialActivation
		' also lets the date LostFocus handlers begin adjusting values.
		If m_bInitialActivation Then
			m_bInitialActivation = False
			Me.txtTicket.Focus()
		End If
	End Sub
	'-----------------------------
	Private Sub DateTimePicker_Completed_TO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker_Completed_TO.LostFocus
		' Range limits apply only to the main server source, and only after the form's first
		' activation.
		If m_AppData Is Nothing Then Return
		If m_bInitialActivation Then Exit Sub 'ignore during initialization
		If m_AppData.DataSource <> AppData.SearchDataSource.MainServer Then Exit Sub
		'----------------------------------
		Dim dtFrom As Date
		Dim dtTo As Date
		' One less than m_nMaxSearchDays because both end days count. With 31, a TO of 31 March
		' allows FROM back to 1 March.
		Dim nDays As Integer = m_nMaxSearchDays - 1
		'----------------------------------
		dtFrom = Me.DateTimePicker_Completed_FROM.Value
		dtTo = Me.DateTimePicker_Completed_TO.Value
		'----------------------------------
		If dtTo < dtFrom Then 'check for 'TO' < 'From'
			' A TO before FROM pulls FROM back to midnight of the TO day and skips the span check.
			Me.DateTimePicker_Completed_FROM.Value = New Date(dtTo.Year, dtTo.Month, dtTo.Day, 0, 0, 0)
			Exit Sub
		End If
		'----------------------------------
		If dtFrom < dtTo.AddDays(-nDays) Then
			' FROM moves up to midnight of the earliest allowed day.
			dtFrom = dtTo.AddDays(-nDays)
			Me.DateTimePicker_Completed_FROM.Value = New Date(dtFrom.Year, dtFrom.Month, dtFrom.Day, 0, 0, 0)
		End If
	End Sub
	'-----------------------------
	Private Sub DateTimePicker_Completed_FROM_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker_Completed_FROM.LostFocus
		If m_AppData Is Nothing Then Return
		If m_bInitialActivation Then Exit Sub 'ignore during initialization
		If m_AppData.DataSource <> AppData.SearchDataSource.MainServer Then Exit Sub
		'----------------------------------
		Dim dtFrom As Date
		Dim dtTo As Date
		' Same span rule as the TO handler, applied forward from FROM.
		Dim nDays As Integer = m_nMaxSearchDays - 1
		'----------------------------------
		dtFrom = Me.DateTimePicker_Completed_FROM.Value
		dtTo = Me.DateTimePicker_Completed_TO.Value
		'----------------------------------
		If dtFrom > dtTo Then 'check for 'FROM' > 'TO'
			' A FROM after TO moves TO to 23:59:59 of the FROM day and skips the span check.
			Me.DateTimePicker_Completed_TO.Value = New Date(dtFrom.Year, dtFrom.Month, dtFrom.Day, 23, 59, 59)
			Exit Sub
		End If
		'----------------------------------
		If dtTo > dtFrom.AddDays(nDays) Then
			' TO is cut to 23:59:59 of the last allowed day. With 31 days and FROM on 1 March, TO
			' becomes 31 March 23:59:59.
			dtTo = dtFrom.AddDays(nDays)
			Me.DateTimePicker_Completed_TO.Value = New Date(dtTo.Year, dtTo.Month, dtTo.Day, 23, 59, 59)
		End If
		'----------------------------------
	End Sub
	'-----------------------------
	Private Sub DateTimePicker_WorkDate_TO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker_WorkDate_TO.LostFocus
		If m_AppData Is Nothing Then Return
		If m_bInitialActivation Then Exit Sub 'ignore during initialization
		If m_AppData.DataSource <> AppData.SearchDataSource.MainServer Then Exit Sub
		'-------------------------------
		Dim dtFrom As Date
		Dim dtTo As Date
		' Same rules as the completed-date TO handler, applied to the work-date pickers.
		Dim nDays As Integer = m_nMaxSearchDays - 1
		'-------------------------------
		dtFrom = Me.DateTimePicker_WorkDate_FROM.Value
		dtTo = Me.DateTimePicker_WorkDate_TO.Value
		'-------------------------------
		If dtTo < dtFrom Then 'check for 'TO' < 'From'
			' TO before FROM pulls FROM back to midnight of the TO day.
			Me.DateTimePicker_WorkDate_FROM.Value = New Date(dtTo.Year, dtTo.Month, dtTo.Day, 0, 0, 0)
			Exit Sub
		End If
		'-------------------------------
		If dtFrom < dtTo.AddDays(-nDays) Then
			dtFrom = dtTo.AddDays(-nDays)
			' FROM moves up to midnight of the earliest allowed day.
			Me.DateTimePicker_WorkDate_FROM.Value = New Date(dtFrom.Year, dtFrom.Month, dtFrom.Day, 0, 0, 0)
		End If
		'-------------------------------
	End Sub
	'-----------------------------
	Private Sub DateTimePicker_WorkDate_FROM_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker_WorkDate_FROM.LostFocus
		If m_AppData Is Nothing Then Return
		If m_bInitialActivation Then Exit Sub 'ignore during initialization
		If m_AppData.DataSource <> AppData.SearchDataSource.MainServer Then Exit Sub
		'-------------------------------
		Dim dtFrom As Date
		Dim dtTo As Date
		' Same rules as the completed-date FROM handler, applied to the work-date pickers.
		Dim nDays As Integer = m_nMaxSearchDays - 1
		'-------------------------------
		dtFrom = Me.DateTimePicker_WorkDate_FROM.Value
		dtTo = Me.DateTimePicker_WorkDate_TO.Value
		'-------------------------------
		If dtFrom > dtTo Then 'check for 'FROM' > 'TO'
			' FROM after TO moves TO to 23:59:59 of the FROM day.
			Me.DateTimePicker_WorkDate_TO.Value = New Date(dtFrom.Year, dtFrom.Month, dtFrom.Day, 23, 59, 59)
			Exit Sub
		End If
		'-------------------------------
		If dtTo > dtFrom.AddDays(nDays) Then
			dtTo = dtFrom.AddDays(nDays)
			' TO is cut to 23:59:59 of the last allowed day.
			Me.DateTimePicker_WorkDate_TO.Value = New Date(dtTo.Year, dtTo.Month, dtTo.Day, 23, 59, 59)
		End If
		'-------------------------------
	End Sub
	'-----------------------------
	Private Sub ComboBox_Member_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Member.SelectedIndexChanged
		' Member and response changes, whether picked or typed, each refresh dependent controls
		' through UpdateUI.
		UpdateUI()
	End Sub
	'-----------------------------
	Private Sub ComboBox_Member_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Member.TextChanged
		UpdateUI()
	End Sub
	'-----------------------------
	Private Sub ComboBoxResponse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxResponse.SelectedIndexChanged
		UpdateUI()
	End Sub
	'-----------------------------
	Private Sub ComboBoxResponse_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxResponse.TextChanged
		UpdateUI()
	End Sub
	'-----------------------------
	Private Sub ComboBox_County_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBox_County.Validating
		Dim szCounty As String
		Dim COUNTY As CCounty
		' Validated only in typed-county mode, with the uppercased text looked up. An unknown name
		' cancels validation so focus stays in the box. A match replaces the text with the stored
		' county name.
		If Not m_bDropListCountyCombo Then
			szCounty = Me.ComboBox_County.Text.Trim.ToUpper
			If szCounty.Length > 0 Then
				COUNTY = m_AppData.GET_COUNTY(szCounty)
				If COUNTY Is Nothing Then
					MsgBox("Unknown County", MsgBoxStyle.Information)
					e.Cancel = True
					Exit Sub
				Else
					Me.ComboBox_County.Text = COUNTY.m_szCOUNTY
				End If
			End If
		End If
	End Sub
End Class
