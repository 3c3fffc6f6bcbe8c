Option Explicit On

Imports System.Text

'=====================================================================================
Public Class TicketSearchCriteria
	''' <summary>
	''' When True, GetSQL selects a count (or, for the archive file, only ticket ids) instead of the
	''' column list, and m_nMaxRows is not applied, so the caller gets the true number of matches
	''' rather than a capped one.
	''' </summary>
	Public m_bCountRecordsOnly As Boolean = False
	''' <summary>
	''' Row cap emitted as "TOP n" by GetSQL when above zero; zero or a negative value leaves the
	''' TOP clause out entirely. Describe reports it as "[Limit n]".
	''' </summary>
	Public m_nMaxRows As Int32 = 500

	''' <summary>
	''' Long-term database name, used only when the data source is LongTermServer; GetSQL wraps it
	''' in brackets and doubles any "]", so a name like "A]B" becomes "[A]]B]". Describe prefixes
	''' "[LTS-DB:name]" when it is non-empty.
	''' </summary>
	Public m_szDatabase As String
	''' <summary>
	''' Gates the completed-date range filter. Clear turns it on, so a freshly cleared search covers
	''' tickets completed today. When both date flags are on, this one also wins the index hint in
	''' GetSQL because it is assigned last.
	''' </summary>
	Public m_bCompletedDate As Boolean
	Public m_dtCompletedDate_From As Date = Nothing
	Public m_dtCompletedDate_To As Date = Nothing

	''' <summary>
	''' Gates the work_date range filter; Clear leaves it off but still resets both bounds to today.
	''' </summary>
	Public m_bWorkDate As Boolean
	Public m_dtWorkDate_From As Date = Nothing
	Public m_dtWorkDate_To As Date = Nothing

	''' <summary>
	''' Each text criterion means "no filter" when empty. Clear sets them to empty strings, which
	''' matters because HaveSearchCriteria, GetSQL and Describe read .Length directly without a
	''' Nothing check.
	''' </summary>
	Public m_szTicket As String
	Public m_szTicketType As String
	Public m_szTicketPriority As String
	Public m_szTicketCategory As String
	Public m_szChannel As String
	Public m_szOperator As String
	Public m_szMember As String
	Public m_szResponse As String
	''' <summary>
	''' Only has an effect when both a response code and a member code are set; GetSQL then also
	''' requires the response row to belong to that member.
	''' </summary>
	Public m_bLinkResponseToMember As Boolean = False
	Public m_szUOB As String
	Public m_szDepth7ft As String
	Public m_szLookup As String
	''' <summary>
	''' Verified filter: 0 adds no filter, 1 keeps tickets with no verify record, 2 keeps tickets
	''' that have one. Other positive values still add the Ticket_Verifies join but no condition.
	''' </summary>
	Public m_nVerified As Int32

	''' <summary>
	''' When set, GetSQL splits its m_szFIPS into a 2-character state part and a 3-character county
	''' part, so "12345" yields st '12' and co '345'. The code needs at least five characters, or
	''' Substring throws ArgumentOutOfRangeException.
	''' </summary>
	Public m_COUNTY As CCounty = Nothing
	''' <summary>
	''' Place, subdivision, lot, street and cross streets are matched as contains (LIKE '%value%');
	''' the address must equal either the from or the to address exactly.
	''' </summary>
	Public m_szPlace As String
	Public m_szSubdivision As String
	Public m_szAddress As String
	Public m_szLot As String
	Public m_szStreet As String
	Public m_szCross1 As String
	Public m_szCross2 As String

	''' <summary>
	''' Up to four grid names, each matched as a prefix against Ticket_Polygons names and OR-ed
	''' together. FixGrids1234 packs them to the front so that an empty slot does not hide a later
	''' value.
	''' </summary>
	Public m_szGrids1 As String, m_szGrids2 As String, m_szGrids3 As String, m_szGrids4 As String

	''' <summary>
	''' Company name and caller are contains matches; the company phone and caller type are exact
	''' matches; the caller phone is a contains match.
	''' </summary>
	Public m_szCompany As String
	Public m_szCompanyPhone As String
	Public m_szCaller As String
	Public m_szCallerType As String
	Public m_szCallerPhone As String

	''' <summary>
	''' Location, header, remarks, comments, extent and best time are split into words by GetSQL,
	''' and every word must appear. Done-for, work type and contact are single contains matches.
	''' </summary>
	Public m_szDoneFor As String
	Public m_szWorkType As String
	Public m_szLocation As String
	Public m_szContact As String
	Public m_szHeader As String
	Public m_szRemarks As String
	Public m_szComments As String
	Public m_szExtent As String
	Public m_szBestTime As String

	''' <summary>
	''' Tri-state flags: 0 means no filter, 1 means the flag must be set, -1 means it must be clear.
	''' GetSQL ignores other values, while Describe prints any nonzero value other than 1 as the
	''' negative label. m_bit_Polygon uses the same convention but tests whether shape vertices
	''' exist.
	''' </summary>
	Public m_bit_Blasting As Int32
	Public m_bit_Boring As Int32
	Public m_bit_On_Going_Job As Int32
	Public m_bit_RR As Int32
	Public m_bit_Meet As Int32
	Public m_bit_Polygon As Int32
	Public m_bit_Premarked As Int32

	''' <summary>
	''' Columns selected in addition to the fixed id, ticket, revision and original_ticket. It holds
	''' the caller's CTicketColumn instances, which ContainsColumn compares by reference; 48 is only
	''' the initial capacity.
	''' </summary>
	Public m_COLUMNS As ArrayList = New ArrayList(48)
	'-------------------------------------------------------------------------------------
	Public Sub New(ByRef TicketColumns As ArrayList)
		Me.Clear(TicketColumns)
	End Sub
	'-------------------------------------------------------------------------------------
	Public Function ContainsColumn(ByRef TCOL As CTicketColumn) As Boolean
		For Each aCol As CTicketColumn In Me.m_COLUMNS
			If aCol Is TCOL Then
				Return True
			End If
		Next
		Return False
	End Function
	'-------------------------------------------------------------------------------------
	Public Sub Clear(ByRef TicketColumns As ArrayList)
		' From is midnight today and To is 23:59:59 today, so both date ranges default to the
		' current calendar day. For example, a call at 14:30 still yields 00:00:00 through
		' 23:59:59 of that day.
		Dim dtTo As Date = Now
		Dim dtFrom As Date = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
		dtTo = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)

		Me.m_szDatabase = ""

		' Only the completed-date range starts active; the work-date range keeps the same bounds
		' but stays off until the caller sets m_bWorkDate.
		Me.m_bCompletedDate = True
		Me.m_dtCompletedDate_From = dtFrom
		Me.m_dtCompletedDate_To = dtTo

		Me.m_bWorkDate = False
		Me.m_dtWorkDate_From = dtFrom
		Me.m_dtWorkDate_To = dtTo

		Me.m_szTicket = ""
		Me.m_szTicketType = ""
		Me.m_szTicketPriority = ""
		Me.m_szTicketCategory = ""
		Me.m_szChannel = ""
		Me.m_szOperator = ""
		Me.m_szMember = ""
		Me.m_bLinkResponseToMember = False
		Me.m_szResponse = ""
		Me.m_szUOB = ""
		Me.m_szDepth7ft = String.Empty
		Me.m_szLookup = ""

		' Nothing means no county filter; GetSQL and Describe test for Nothing, not for an empty
		' FIPS code.
		Me.m_COUNTY = Nothing
		Me.m_szPlace = ""
		Me.m_szSubdivision = String.Empty
		Me.m_szAddress = String.Empty
		Me.m_szLot = String.Empty
		Me.m_szStreet = ""
		Me.m_szCross1 = ""
		Me.m_szCross2 = ""

		Me.m_szGrids1 = ""
		Me.m_szGrids2 = ""
		Me.m_szGrids3 = ""
		Me.m_szGrids4 = ""

		Me.m_szCompany = ""
		Me.m_szCompanyPhone = ""
		Me.m_szCaller = ""
		Me.m_szCallerType = ""
		Me.m_szCallerPhone = ""

		Me.m_szDoneFor = ""
		Me.m_szWorkType = ""
		Me.m_szLocation = ""
		Me.m_szContact = ""
		Me.m_szHeader = ""
		Me.m_szRemarks = ""
		Me.m_szComments = ""
		Me.m_szExtent = ""
		Me.m_szBestTime = ""

		' All tri-state flags and the verified filter return to 0, meaning no filter.
		Me.m_bit_Blasting = 0
		Me.m_bit_Boring = 0
		Me.m_bit_On_Going_Job = 0
		Me.m_bit_RR = 0
		Me.m_bit_Meet = 0
		Me.m_bit_Polygon = 0
		Me.m_bit_Premarked = 0
		Me.m_nVerified = 0

		' The column list is rebuilt from scratch. Only entries whose IsDefault is True are kept,
		' in the order they appear in TicketColumns; an empty list leaves only the four fixed
		' columns GetSQL always selects.
		Me.m_COLUMNS.Clear()
		For Each TC As CTicketColumn In TicketColumns
			If TC.IsDefault Then Me.m_COLUMNS.Add(TC)
		Next
	End Sub
	'-------------------------------------------------------------------------------------
	Public Function HaveGrids() As Boolean
		If Me.m_szGrids1.Length > 0 Then Return True
		If Me.m_szGrids2.Length > 0 Then Return True
		If Me.m_szGrids3.Length > 0 Then Return True
		If Me.m_szGrids4.Length > 0 Then Return True
		Return False
	End Function
	'-------------------------------------------------------------------------------------
	Public Sub FixGrids1234()
		Dim arr As ArrayList = New ArrayList(4)
		If Me.m_szGrids1.Length > 0 Then arr.Add(Me.m_szGrids1)
		If Me.m_szGrids2.Length > 0 Then arr.Add(Me.m_szGrids2)
		If Me.m_szGrids3.Length > 0 Then arr.Add(Me.m_szGrids3)
		If Me.m_szGrids4.Length > 0 Then arr.Add(Me.m_szGrids4)
		' All four slots are blanked before refilling, so the slots past the number of collected
		' values end up empty.
		Me.m_szGrids1 = "" : Me.m_szGrids2 = "" : Me.m_szGrids3 = "" : Me.m_szGrids4 = ""
		If arr.Count >= 1 Then Me.m_szGrids1 = CStr(arr(0))
		If arr.Count >= 2 Then Me.m_szGrids2 = CStr(arr(1))
		If arr.Count >= 3 Then Me.m_szGrids3 = CStr(arr(2))
		If arr.Count >= 4 Then Me.m_szGrids4 = CStr(arr(3))
	End Sub
	'-------------------------------------------------------------------------------------
	Public Function HaveSearchCriteria() As Boolean
		Dim b As Boolean = False
		If Me.m_szTicket.Length > 0 Then Return True
		If Me.m_szTicketType.Length > 0 Then Return True
		If Me.m_szTicketPriority.Length > 0 Then Return True
		If Me.m_szTicketCategory.Length > 0 Then Return True
		If Me.m_szChannel.Length > 0 Then Return True
		If Me.m_szOperator.Length > 0 Then Return True
		If Me.m_szMember.Length > 0 Then Return True
		If Me.m_szResponse.Length > 0 Then Return True
		If Me.m_szUOB.Length > 0 Then Return True
		If Me.m_szLookup.Length > 0 Then Return True

		' Any nonzero value counts here, including negative values that GetSQL adds no clause for.
		If Me.m_nVerified <> 0 Then Return True

		If Me.m_COUNTY IsNot Nothing Then Return True
		If Me.m_szPlace.Length > 0 Then Return True
		If Me.m_szSubdivision.Length > 0 Then Return True
		If Me.m_szAddress.Length > 0 Then Return True
		If Me.m_szLot.Length > 0 Then Return True
		If Me.m_szStreet.Length > 0 Then Return True
		If Me.m_szCross1.Length > 0 Then Return True
		If Me.m_szCross2.Length > 0 Then Return True

		If Me.m_szGrids1.Length > 0 Then Return True
		If Me.m_szGrids2.Length > 0 Then Return True
		If Me.m_szGrids3.Length > 0 Then Return True
		If Me.m_szGrids4.Length > 0 Then Return True

		If Me.m_szCompany.Length > 0 Then Return True
		If Me.m_szCompanyPhone.Length > 0 Then Return True
		If Me.m_szCaller.Length > 0 Then Return True
		If Me.m_szCallerType.Length > 0 Then Return True
		If Me.m_szCallerPhone.Length > 0 Then Return True

		If Me.m_szDoneFor.Length > 0 Then Return True
		If Me.m_szWorkType.Length > 0 Then Return True
		If Me.m_szLocation.Length > 0 Then Return True
		If Me.m_szContact.Length > 0 Then Return True
		If Me.m_szHeader.Length > 0 Then Return True
		If Me.m_szRemarks.Length > 0 Then Return True
		If Me.m_szComments.Length > 0 Then Return True
		If Me.m_szExtent.Length > 0 Then Return True
		If Me.m_szBestTime.Length > 0 Then Return True

		If Me.m_bit_Blasting <> 0 Then Return True
		If Me.m_bit_Boring <> 0 Then Return True
		If Me.m_bit_On_Going_Job <> 0 Then Return True
		If Me.m_bit_RR <> 0 Then Return True
		If Me.m_bit_Meet <> 0 Then Return True
		If Me.m_bit_Polygon <> 0 Then Return True
		If Me.m_bit_Premarked <> 0 Then Return True
		If Me.m_szDepth7ft.Length > 0 Then Return True

		Return b
	End Function
	'-------------------------------------------------------------------------------------
	Public Function GetSQL(ByRef theAppData As AppData) As String
		Dim DataSource As AppData.SearchDataSource = theAppData.DataSource
		Dim szUserMembers As String = theAppData.m_szUserMembers
		Dim sql As StringBuilder = New StringBuilder(2048)
		Dim szFields As StringBuilder = New StringBuilder(2048)

		'---- always pull these columns
		szFields.Append("T.[id], T.[ticket], T.[revision], T.[original_ticket]")

		'---- specified columns
		For Each Column As CTicketColumn In Me.m_COLUMNS
			' ticket, revision and original_ticket are skipped because the fixed list above
			' already selects them, which would otherwise give duplicate columns.
			If (Column.ColumnName() <> "ticket") And (Column.ColumnName() <> "revision") And (Column.ColumnName() <> "original_ticket") Then
				szFields.AppendFormat(",T.[{0}]", Column.ColumnName())
			End If
		Next

		Dim szLongTermDB As String = ""
		If (DataSource = AppData.SearchDataSource.LongTermServer) Then
			' Square-bracket quoting with "]" doubled keeps the name a single identifier when it
			' is placed before "..[Tickets]".
			szLongTermDB = String.Format("[{0}]", m_szDatabase.Replace("]", "]]"))
		End If

		' The packing has to happen before the grid WHERE clause further down, which only looks at
		' Grids2-4 once Grids1 is set.
		FixGrids1234() ' makes Gx valid if Gx+1 has value

		Dim szUseIndex As String = "" '--- with NOLOCK INDEX=???
		Dim szTOP As String = "" '--- limit row count
		Dim szFROM As String = "" '--- the FROM clause
		Dim szLIKE As String = "%" '--- wildcard

		'--- ignore row limit from cached data & pass through true count
		If (Me.m_bCountRecordsOnly) Then
			' Count mode: the archive file gets plain ids so the caller can count the returned
			' rows, while the servers return one COUNT(*) row named [count]. szFields and
			' m_nMaxRows are not used in this mode.
			If (DataSource = AppData.SearchDataSource.ArchiveFile) Then
				szTOP = "T.[id]"
			Else
				szTOP = "COUNT(*) AS [count]"
			End If
		Else
			' With m_nMaxRows = 500 this yields "TOP 500 T.[id], T.[ticket], ..." plus the chosen
			' columns. In subquery mode it sits on the outer SELECT, so the limit applies to
			' distinct tickets.
			If (Me.m_nMaxRows > 0) Then
				szTOP = String.Format("TOP {0} {1}", Me.m_nMaxRows, szFields.ToString)
			Else
				szTOP = szFields.ToString
			End If
		End If

		'---------------------------------------------------------------------------
		'--- determine if we need to use NOLOCK plus an INDEX for performance
		szUseIndex = ""
		' Both assignments may run; when both date flags are on, [completed] replaces [work_date]
		' because it comes second. The hint is emitted only for the server sources.
		If (Me.m_bWorkDate) Then szUseIndex = "[work_date]"
		If (Me.m_bCompletedDate) Then szUseIndex = "[completed]"

		'---------------------------------------------------------------------------
		'--- determine a usable INDEX for the database
		Dim bNeedSubQuery As Boolean = False
		Dim bTicketMember As Boolean = False
		Dim bTicketPolygon As Boolean = False
		Dim bLinkMember As Boolean = False
		Dim bTicketResponse As Boolean = False
		Dim bTicketVerifies As Boolean = False
		Dim bPolygonVertices As Boolean = False
		Dim bPlaces As Boolean = False

		' The Ticket_Places join is used only for one particular center name and only when a place
		' is entered. Otherwise the place is matched on the Tickets table's own column.
		If (theAppData.m_szCenterName = "OUPS") Then
			If (Me.m_szPlace.Length > 0) Then bPlaces = True
		End If

		' User limits that involve members need the Ticket_Members join even without a member
		' code, because the user-limit clause below refers to TM.[member_id].
		If (theAppData.UserSearchLimit_EFFECTIVE = SearchLimit.Member) Then bTicketMember = True
		If (theAppData.UserSearchLimit_EFFECTIVE = SearchLimit.PhoneAndMember) Then bTicketMember = True
		If (theAppData.UserSearchLimit_EFFECTIVE = SearchLimit.PhoneOrMember) Then bTicketMember = True

		If (Me.m_szMember.Length > 0) Then bTicketMember = True
		If (Me.m_szResponse.Length > 0) Then bTicketResponse = True
		If (Me.HaveGrids()) Then bTicketPolygon = True

		' A member code also adds the derived table M, which turns the code into member_id values
		' so TM can be matched against it.
		If (Me.m_szMember.Length > 0) Then
			bLinkMember = True
			bTicketMember = True
		End If

		' Only positive values join Ticket_Verifies. A negative value counts as a criterion in
		' HaveSearchCriteria but produces neither a join nor a condition here.
		If (Me.m_nVerified > 0) Then bTicketVerifies = True
		If (Me.m_bit_Polygon <> 0) Then bPolygonVertices = True

		' The subquery is needed only for the verify, polygon and member joins. The places,
		' vertices and response joins do not trigger it on their own.
		If (bTicketVerifies) Or (bTicketPolygon) Or (bTicketMember) Then
			bNeedSubQuery = True
		End If

		' The inner SELECT reuses the alias T. Its closing parenthesis is appended after the last
		' WHERE condition near the end of the method.
		If (bNeedSubQuery) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer
					sql.AppendFormat("SELECT {0} FROM [Tickets] T WITH (NOLOCK) WHERE T.[id] IN (", szTOP)
				Case AppData.SearchDataSource.LongTermServer
					sql.AppendFormat("SELECT {0} FROM {1}..[Tickets] T WITH (NOLOCK) WHERE T.[id] IN (", szTOP, szLongTermDB)
				Case AppData.SearchDataSource.ArchiveFile
					sql.AppendFormat("SELECT {0} FROM [Tickets] T WHERE T.[id] IN (", szTOP)
			End Select

			sql.Append("SELECT DISTINCT T.[id]")
		Else
			sql.AppendFormat("SELECT {0}", szTOP)
		End If
		' The index hint is emitted only for the server sources. The archive-file FROM clause is
		' the same whether or not a date flag chose an index.
		If (szUseIndex.Length > 0) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer
					sql.AppendFormat(" FROM [Tickets] T WITH (NOLOCK INDEX({0}))", szUseIndex)
				Case AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(" FROM {0}..[Tickets] T WITH (NOLOCK INDEX({1}))", szLongTermDB, szUseIndex)
				Case AppData.SearchDataSource.ArchiveFile
					sql.AppendFormat(" FROM [Tickets] T", szUseIndex)
			End Select
		Else
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer
					sql.Append(" FROM [Tickets] T WITH (NOLOCK)")
				Case AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(" FROM {0}..[Tickets] T WITH (NOLOCK)", szLongTermDB)
				Case AppData.SearchDataSource.ArchiveFile
					sql.Append(" FROM [Tickets] T")
			End Select
		End If

		' This is an inner join on ticket and revision, so tickets without a place row drop out
		' when a place is searched through Ticket_Places.
		If (bPlaces) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer
					sql.Append(" JOIN [Ticket_Places] TPL WITH (NOLOCK INDEX(ticket)) ON (T.[ticket]=TPL.[ticket] AND T.[revision]=TPL.[revision])")
				Case AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(" JOIN {0}..[Ticket_Places] TPL WITH (NOLOCK INDEX(ticket)) ON (T.[ticket]=TPL.[ticket] AND T.[revision]=TPL.[revision])", szLongTermDB)
				Case AppData.SearchDataSource.ArchiveFile
					sql.Append(" JOIN [Ticket_Places] TPL ON (T.[ticket]=TPL.[ticket] AND T.[revision]=TPL.[revision])")
			End Select
		End If
		' A LEFT OUTER JOIN keeps tickets that have no vertex rows, which the -1 (polygon not on
		' ticket) test below depends on, since it looks for a NULL TSV.[id].
		If (bPolygonVertices) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer
					sql.Append(" LEFT OUTER JOIN [Ticket_Shape_Vertices] TSV WITH (NOLOCK INDEX(Ticket)) ON (T.[ticket]=TSV.[ticket] AND T.[revision]=TSV.[revision])")
				Case AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(" LEFT OUTER JOIN {0}..[Ticket_Shape_Vertices] TSV WITH (NOLOCK INDEX(Ticket)) ON (T.[ticket]=TSV.[ticket] AND T.[revision]=TSV.[revision])", szLongTermDB)
				Case AppData.SearchDataSource.ArchiveFile
					sql.Append(" LEFT OUTER JOIN [Ticket_Shape_Vertices] TSV ON (T.[ticket]=TSV.[ticket] AND T.[revision]=TSV.[revision])")
			End Select
		End If
		' A LEFT JOIN keeps tickets with no verify row, their TV columns NULL, which is what the
		' "not verified" condition tests for.
		If (bTicketVerifies) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer
					sql.Append(" LEFT JOIN [Ticket_Verifies] TV WITH (NOLOCK INDEX(Ticket)) ON T.[ticket]=TV.[ticket] AND T.[revision]=TV.[revision]")
				Case AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(" LEFT JOIN {0}..[Ticket_Verifies] TV WITH (NOLOCK INDEX(Ticket)) ON T.[ticket]=TV.[ticket] AND T.[revision]=TV.[revision]", szLongTermDB)
				Case AppData.SearchDataSource.ArchiveFile
					sql.Append(" LEFT JOIN [Ticket_Verifies] TV ON T.[ticket]=TV.[ticket] AND T.[revision]=TV.[revision]")
			End Select
		End If
		' Member tables are added as comma-separated cross joins and their join conditions are
		' written into the WHERE clause. If no member has the code, M is empty and the query
		' returns no rows. The code is quoted by doubling single quotes.
		If (bLinkMember) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer
					sql.Append(", [Ticket_Members] TM WITH (NOLOCK INDEX(ticket))")
					sql.AppendFormat(", (SELECT [member_id] FROM [Members] WITH (NOLOCK INDEX(code)) WHERE [code]='{0}') M", Me.m_szMember.Replace("'", "''"))
				Case AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(", {0}..[Ticket_Members] TM WITH (NOLOCK INDEX(ticket))", szLongTermDB)
					sql.AppendFormat(", (SELECT [member_id] FROM {0}..[Members] WITH (NOLOCK INDEX(code)) WHERE [code]='{1}') M", szLongTermDB, Me.m_szMember.Replace("'", "''"))
				Case AppData.SearchDataSource.ArchiveFile
					sql.AppendFormat(", [Ticket_Members] TM, (SELECT [member_id] FROM [Members] WHERE [code]='{0}') M", Me.m_szMember.Replace("'", "''"))
			End Select
		Else
			' With no member code, TM is still added when the user limit filters by member, so
			' that TM.[member_id] is available to the user-limit clause.
			If (bTicketMember) Then
				Select Case DataSource
					Case AppData.SearchDataSource.MainServer
						sql.Append(", [Ticket_Members] TM WITH (NOLOCK INDEX(ticket))")
					Case AppData.SearchDataSource.LongTermServer
						sql.AppendFormat(", {0}..[Ticket_Members] TM WITH (NOLOCK INDEX(ticket))", szLongTermDB)
					Case AppData.SearchDataSource.ArchiveFile
						sql.Append(", [Ticket_Members] TM")
				End Select
			End If
		End If
		' The responses and polygons tables are also comma-joined, and their ticket/revision
		' conditions are written into the WHERE clause below.
		If (bTicketResponse) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer
					sql.Append(", [Ticket_Responses] TR WITH (NOLOCK INDEX(ticket))")
				Case AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(", {0}..[Ticket_Responses] TR WITH (NOLOCK INDEX(ticket))", szLongTermDB)
				Case AppData.SearchDataSource.ArchiveFile
					sql.Append(", [Ticket_Responses] TR")
			End Select
		End If
		If (bTicketPolygon) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer
					sql.Append(", [Ticket_Polygons] TP WITH (NOLOCK INDEX(ticket))")
				Case AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(", {0}..[Ticket_Polygons] TP WITH (NOLOCK INDEX(ticket))", szLongTermDB)
				Case AppData.SearchDataSource.ArchiveFile
					sql.Append(", [Ticket_Polygons] TP")
			End Select
		End If


		'------------ ADD criteria as AND criteria ---------------------------------
		sql.Append(" WHERE 1=1")

		' For -1, a NULL vertex id keeps tickets without vertices. For 1, the condition requires a
		' vertex row and keeps only the one with sequence 1. Values other than 1 and -1 add no
		' condition.
		If (bPolygonVertices) Then
			Select Case Me.m_bit_Polygon
				Case -1
					sql.Append(" AND TSV.[id] IS NULL")
				Case 1
					sql.Append(" AND TSV.[id] IS NOT NULL AND TSV.[sequence]=1")
			End Select
		End If

		' These ticket/revision equalities turn the comma joins into real joins. The application
		' settings decide whether TM.[show] and TM.[deliver] must also be nonzero.
		If (bLinkMember) Then
			sql.Append(" AND T.[ticket] = TM.[ticket] AND T.[revision] = TM.[revision] AND TM.[member_id] = M.[member_id]")
			If (theAppData.m_bNoRequireMemberShowBit = False) Then sql.Append(" AND TM.[show]<>0")
			If (theAppData.m_bMemberDeliverFlag = True) Then sql.Append(" AND TM.[deliver]<>0")
		Else
			If (bTicketMember) Then
				sql.Append(" AND T.[ticket] = TM.[ticket] AND T.[revision] = TM.[revision]")
				If (theAppData.m_bNoRequireMemberShowBit = False) Then sql.Append(" AND TM.[show]<>0")
				If (theAppData.m_bMemberDeliverFlag = True) Then sql.Append(" AND TM.[deliver]<>0")
			End If
		End If
		' This ties Ticket_Polygons to the ticket revision; the grid name conditions further down
		' then filter TP.[name].
		If (bTicketPolygon) Then
			sql.Append(" AND T.[ticket] = TP.[ticket] AND T.[revision] = TP.[revision]")
		End If
		' The response code must match exactly. The member link is added only when the user asked
		' for it and a member code produced the M table.
		If (bTicketResponse) Then
			sql.Append(" AND T.[ticket] = TR.[ticket] AND T.[revision] = TR.[revision]")
			sql.AppendFormat(" AND TR.[response]='{0}'", Me.m_szResponse.Replace("'", "''"))
			If Me.m_bLinkResponseToMember AndAlso bLinkMember Then sql.Append(" AND TR.[member_id]=M.[member_id]")
		End If

		Dim UserLimit As SearchLimit = theAppData.UserSearchLimit_EFFECTIVE
		Dim szPhoneOrCompany As String = String.Empty
		' When enabled, the user's company name becomes an alternative inside the phone
		' parentheses. For example, phone 5551234 and company X give "(T.[phone]='5551234' OR
		' T.[name]='X')".
		If (theAppData.m_bPhoneOrCompany = True) Then szPhoneOrCompany = String.Format("OR T.[name]='{0}'", theAppData.m_szUserCompany.Replace("'", "''"))
		' Restricts results to what the user may see. m_szUserMembers is inserted verbatim into IN
		' (...), so it must already be a comma-separated id list, such as "3,7", which becomes IN
		' (3,7). The Phone limit needs no TM join, and other limit values add nothing.
		Select Case theAppData.UserSearchLimit_EFFECTIVE
			Case SearchLimit.Member
				sql.AppendFormat(" AND TM.[member_id] IN ({0})", theAppData.m_szUserMembers)
			Case SearchLimit.Phone
				sql.AppendFormat(" AND (T.[phone]='{0}' {1})", theAppData.m_szUserPhone.Replace("'", "''"), szPhoneOrCompany)
			Case SearchLimit.PhoneAndMember
				sql.AppendFormat(" AND (T.[phone]='{0}' {1}) AND TM.[member_id] IN ({2})", theAppData.m_szUserPhone.Replace("'", "''"), szPhoneOrCompany, theAppData.m_szUserMembers)
			Case SearchLimit.PhoneOrMember
				sql.AppendFormat(" AND (T.[phone]='{0}' {1} OR TM.[member_id] IN ({2}))", theAppData.m_szUserPhone.Replace("'", "''"), szPhoneOrCompany, theAppData.m_szUserMembers)
		End Select

		' Both bounds are inclusive and are formatted as 12-hour times with an AM/PM designator;
		' the default bounds 00:00:00 and 23:59:59 format as "12:00:00 AM" and "11:59:59 PM". The
		' servers receive quoted strings, and the archive file receives #...# literals.
		If (Me.m_bCompletedDate) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer, AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(" AND T.[completed] >= '{0}'", Me.m_dtCompletedDate_From.ToString("yyyy-MM-dd hh:mm:ss tt"))
					sql.AppendFormat(" AND T.[completed] <= '{0}'", Me.m_dtCompletedDate_To.ToString("yyyy-MM-dd hh:mm:ss tt"))
				Case AppData.SearchDataSource.ArchiveFile
					sql.AppendFormat(" AND T.[completed] >= #{0}#", Me.m_dtCompletedDate_From.ToString("yyyy-MM-dd hh:mm:ss tt"))
					sql.AppendFormat(" AND T.[completed] <= #{0}#", Me.m_dtCompletedDate_To.ToString("yyyy-MM-dd hh:mm:ss tt"))
			End Select
		End If
		' The work-date range uses the same formatting and inclusive bounds as the completed
		' range, and applies only when m_bWorkDate is set.
		If (Me.m_bWorkDate) Then
			Select Case DataSource
				Case AppData.SearchDataSource.MainServer, AppData.SearchDataSource.LongTermServer
					sql.AppendFormat(" AND T.[work_date] >= '{0}'", Me.m_dtWorkDate_From.ToString("yyyy-MM-dd hh:mm:ss tt"))
					sql.AppendFormat(" AND T.[work_date] <= '{0}'", Me.m_dtWorkDate_To.ToString("yyyy-MM-dd hh:mm:ss tt"))
				Case AppData.SearchDataSource.ArchiveFile
					sql.AppendFormat(" AND T.[work_date] >= #{0}#", Me.m_dtWorkDate_From.ToString("yyyy-MM-dd hh:mm:ss tt"))
					sql.AppendFormat(" AND T.[work_date] <= #{0}#", Me.m_dtWorkDate_To.ToString("yyyy-MM-dd hh:mm:ss tt"))
			End Select
		End If

		'--- add a years of activity filter to the long-term database query
		If (theAppData.DataSource = AppData.SearchDataSource.LongTermServer) Then
			' Subtracting the retention days plus today's elapsed hours, minutes and seconds lands
			' on midnight at the start of the day N days back. For example, 30 days at 14:05:10
			' gives 00:00:00 thirty days earlier. This bound uses a 24-hour format.
			If (theAppData.m_nLongTermRetentionDays > 0) Then
				Dim dtNow As Date = DateTime.Now
				Dim RetentionThen As Date = Now.Subtract(New TimeSpan(theAppData.m_nLongTermRetentionDays, dtNow.Hour, dtNow.Minute, dtNow.Second))
				sql.AppendFormat(" AND T.[completed] >= '{0}'", RetentionThen.ToString("yyyy-MM-dd HH:mm:ss"))
			End If
		End If

		' Reused as the word list for each multi-word text field below.
		Dim arr() As String = Nothing

		' An asterisk is turned into "%", and any "%" switches the match from equality to LIKE;
		' for example "12*" gives LIKE '12%'. The converted value is written back into m_szTicket,
		' so a later Describe shows the "%".
		If (m_szTicket.Length > 0) Then
			If (m_szTicket.IndexOf("*") >= 0) Then m_szTicket = m_szTicket.Replace("*", "%")
			If (m_szTicket.IndexOf("%") >= 0) Then
				sql.AppendFormat(" AND T.[ticket] LIKE '{0}'", m_szTicket.Replace("'", "''"))
			Else
				sql.AppendFormat(" AND T.[ticket] = '{0}'", m_szTicket.Replace("'", "''"))
			End If
		End If
		If theAppData.GetLimitLTSearchForLanletra = True Then
			'---- concept is that a Lanletra ticket starts with a uppercase letter meaning that its id is in our lanletra block
			sql.Append(" AND T.[ticket] LIKE '[A-X]%'")
		End If
		' Type, priority, category and channel are exact matches with single quotes doubled.
		If (m_szTicketType.Length > 0) Then sql.AppendFormat(" AND T.[type] = '{0}'", m_szTicketType.Replace("'", "''"))
		If (m_szTicketPriority.Length > 0) Then sql.AppendFormat(" AND T.[priority] = '{0}'", m_szTicketPriority.Replace("'", "''"))
		If (m_szTicketCategory.Length > 0) Then sql.AppendFormat(" AND T.[category] = '{0}'", m_szTicketCategory.Replace("'", "''"))
		If (m_szChannel.Length > 0) Then sql.AppendFormat(" AND T.[channel] = '{0}'", m_szChannel.Replace("'", "''"))
		' When the application forces the operator, the server user name replaces the operator
		' criterion, so a typed operator is ignored.
		If (theAppData.ForceOperator) Then
			sql.AppendFormat(" AND T.[account] = '{0}'", theAppData.ServerUsername.Replace("'", "''"))
		Else
			If (m_szOperator.Length > 0) Then sql.AppendFormat(" AND T.[account] = '{0}'", m_szOperator.Replace("'", "''"))
		End If

		' 1 selects tickets whose joined verify column is NULL and 2 those where it is present;
		' both rely on the LEFT JOIN added above.
		If (Me.m_nVerified > 0) Then
			Select Case Me.m_nVerified
				Case 1
					sql.Append(" AND TV.[verified] IS NULL")
				Case 2
					sql.Append(" AND TV.[verified] IS NOT NULL")
			End Select
		End If

		' The state and county columns are compared with the two slices of the FIPS code, which
		' are inserted without quote doubling.
		If (Me.m_COUNTY IsNot Nothing) Then
			sql.AppendFormat(" AND T.[st] = '{0}'", Me.m_COUNTY.m_szFIPS.Substring(0, 2))
			sql.AppendFormat(" AND T.[co] = '{0}'", Me.m_COUNTY.m_szFIPS.Substring(2, 3))
		End If

		' The place is matched against Ticket_Places when that join was added and against the
		' Tickets column otherwise, with the same contains pattern either way.
		If (Me.m_szPlace.Length > 0) Then
			If (bPlaces) Then
				sql.AppendFormat(" AND TPL.[place] LIKE '{0}{1}{0}'", szLIKE, m_szPlace.Replace("'", "''"))
			Else
				sql.AppendFormat(" AND T.[place] LIKE '{0}{1}{0}'", szLIKE, m_szPlace.Replace("'", "''"))
			End If
		End If
		If (Me.m_szSubdivision.Length > 0) Then sql.AppendFormat(" AND T.[subdivision] LIKE '{0}{1}{0}'", szLIKE, m_szSubdivision.Replace("'", "''"))
		' The address is an exact match against either end of the address range, not a contains
		' match like the neighbouring fields.
		If (Me.m_szAddress.Length > 0) Then sql.AppendFormat(" AND (T.[st_from_address] = '{0}' OR T.[st_to_address]='{0}')", m_szAddress.Replace("'", "''"))
		If (Me.m_szLot.Length > 0) Then sql.AppendFormat(" AND T.[lot] LIKE '{0}{1}{0}'", szLIKE, m_szLot.Replace("'", "''"))
		If (m_szStreet.Length > 0) Then sql.AppendFormat(" AND T.[street] LIKE '{0}{1}{0}'", szLIKE, m_szStreet.Replace("'", "''"))
		If (m_szCross1.Length > 0) Then sql.AppendFormat(" AND T.[cross1] LIKE '{0}{1}{0}'", szLIKE, m_szCross1.Replace("'", "''"))
		If (m_szCross2.Length > 0) Then sql.AppendFormat(" AND T.[cross2] LIKE '{0}{1}{0}'", szLIKE, m_szCross2.Replace("'", "''"))

		' Grid names are prefix matches, because the format puts the value ({1}) before the
		' wildcard ({0}); for example "AB" gives LIKE 'AB%'. One grid gives a plain AND. Two or
		' more give a parenthesized OR group, and after packing Grids3 and Grids4 can only be set
		' when Grids2 is.
		If (m_szGrids1.Length > 0) Then
			If (m_szGrids2.Length = 0) Then
				If (m_szGrids1.Length > 0) Then sql.AppendFormat(" AND TP.[name] LIKE '{1}{0}'", szLIKE, m_szGrids1.Replace("'", "''"))
			Else
				sql.Append(" AND (")
				sql.AppendFormat(" (TP.[name] LIKE '{1}{0}')", szLIKE, m_szGrids1.Replace("'", "''"))
				sql.AppendFormat(" OR (TP.[name] LIKE '{1}{0}')", szLIKE, m_szGrids2.Replace("'", "''"))
				If (m_szGrids3.Length > 0) Then sql.AppendFormat(" OR (TP.[name] LIKE '{1}{0}')", szLIKE, m_szGrids3.Replace("'", "''"))
				If (m_szGrids4.Length > 0) Then sql.AppendFormat(" OR (TP.[name] LIKE '{1}{0}')", szLIKE, m_szGrids4.Replace("'", "''"))
				sql.Append(") ")
			End If
		End If

		' The company name is a contains match; the caller type is exact; the caller and caller
		' phone are contains matches.
		If (m_szCompany.Length > 0) Then sql.AppendFormat(" AND T.[name] LIKE '{0}{1}{0}'", szLIKE, m_szCompany.Replace("'", "''"))
		' Single quotes and hyphens are removed from the company phone rather than escaped, and
		' the rest must match exactly; for example "555-1234" is compared as '5551234'.
		If (m_szCompanyPhone.Length > 0) Then sql.AppendFormat(" AND T.[phone] = '{0}'", m_szCompanyPhone.Replace("'", "").Replace("-", ""))
		If (Me.m_szCaller.Length > 0) Then sql.AppendFormat(" AND T.[caller] LIKE '{0}{1}{0}'", szLIKE, m_szCaller.Replace("'", "''"))
		If (Me.m_szCallerType.Length > 0) Then sql.AppendFormat(" AND T.[caller_type] = '{0}'", m_szCallerType.Replace("'", "''"))
		If (Me.m_szCallerPhone.Length > 0) Then sql.AppendFormat(" AND T.[caller_phone] LIKE '{0}{1}{0}'", szLIKE, m_szCallerPhone.Replace("'", "''"))

		If (m_szDoneFor.Length > 0) Then sql.AppendFormat(" AND T.[done_for] LIKE '{0}{1}{0}'", szLIKE, m_szDoneFor.Replace("'", "''"))
		If (m_szWorkType.Length > 0) Then sql.AppendFormat(" AND T.[work_type] LIKE '{0}{1}{0}'", szLIKE, m_szWorkType.Replace("'", "''"))

		' Percent signs are removed from the input and it is split on single spaces; empty pieces
		' from repeated spaces are skipped. Each word becomes its own AND ... LIKE '%word%', so
		' "main oak" requires both words in any order. The header, remarks, comments, extent and
		' best-time blocks below work the same way on their own columns.
		If (Me.m_szLocation.Length > 0) Then
			arr = m_szLocation.Replace(szLIKE, String.Empty).Split(" ".ToCharArray)
			For Each szWord As String In arr
				If (szWord.Length > 0) Then sql.AppendFormat(" AND T.[location] LIKE '{0}{1}{0}'", szLIKE, szWord.Replace("'", "''"))
			Next
		End If

		If (Me.m_szContact.Length > 0) Then sql.AppendFormat(" AND T.[contact] LIKE '{0}{1}{0}'", szLIKE, Me.m_szContact.Replace("'", "''"))
		If (m_szHeader.Length > 0) Then
			arr = m_szHeader.Replace(szLIKE, String.Empty).Split(" ".ToCharArray)
			For Each szWord As String In arr
				If (szWord.Length > 0) Then sql.AppendFormat(" AND T.[header] LIKE '{0}{1}{0}'", szLIKE, szWord.Replace("'", "''"))
			Next
		End If
		If (Me.m_szRemarks.Length > 0) Then
			arr = m_szRemarks.Replace(szLIKE, String.Empty).Split(" ".ToCharArray)
			For Each szWord As String In arr
				If (szWord.Length > 0) Then sql.AppendFormat(" AND T.[remarks] LIKE '{0}{1}{0}'", szLIKE, szWord.Replace("'", "''"))
			Next
		End If
		If (Me.m_szComments.Length > 0) Then
			arr = m_szComments.Replace(szLIKE, String.Empty).Split(" ".ToCharArray)
			For Each szWord As String In arr
				If (szWord.Length > 0) Then sql.AppendFormat(" AND T.[comments] LIKE '{0}{1}{0}'", szLIKE, szWord.Replace("'", "''"))
			Next
		End If
		If (Me.m_szExtent.Length > 0) Then
			arr = m_szExtent.Replace(szLIKE, String.Empty).Split(" ".ToCharArray)
			For Each szWord As String In arr
				If (szWord.Length > 0) Then sql.AppendFormat(" AND T.[extent] LIKE '{0}{1}{0}'", szLIKE, szWord.Replace("'", "''"))
			Next
		End If
		If (m_szBestTime.Length > 0) Then
			arr = m_szBestTime.Replace(szLIKE, String.Empty).Split(" ".ToCharArray)
			For Each szWord As String In arr
				If (szWord.Length > 0) Then sql.AppendFormat(" AND T.[best_time] LIKE '{0}{1}{0}'", szLIKE, szWord.Replace("'", "''"))
			Next
		End If

		' The archive file compares flags with True/False literals and the servers with 0/1. The
		' same pattern repeats for on-going job, railroad, meet and premarked.
		If (m_bit_Blasting <> 0) Then
			Select Case m_bit_Blasting
				Case -1 ' false
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[blasting]=False")
					Else
						sql.Append(" AND T.[blasting]=0")
					End If
				Case 1 ' true
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[blasting]=True")
					Else
						sql.Append(" AND T.[blasting]=1")
					End If
			End Select
		End If

		If (m_bit_Boring <> 0) Then
			' For one particular center name, boring is stored as 'Y'/'N' text and is compared
			' that way whatever the data source; other centers use the usual boolean comparison.
			If (theAppData.m_szCenterName = "JULIE") Then
				Select Case m_bit_Boring
					Case -1 ' false
						sql.Append(" AND T.[boring]='N'")
					Case 0 ' all
					Case 1 ' true
						sql.Append(" AND T.[boring]='Y'")
				End Select
			Else
				Select Case m_bit_Boring
					Case -1 ' false
						If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
							sql.Append(" AND T.[boring]=False")
						Else
							sql.Append(" AND T.[boring]=0")
						End If
					Case 1 ' true
						If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
							sql.Append(" AND T.[boring]=True")
						Else
							sql.Append(" AND T.[boring]=1")
						End If
				End Select
			End If
		End If

		If (m_bit_On_Going_Job <> 0) Then
			Select Case m_bit_On_Going_Job
				Case -1 ' false
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[on_going_job]=False")
					Else
						sql.Append(" AND T.[on_going_job]=0")
					End If
				Case 1 ' true
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[on_going_job]=True")
					Else
						sql.Append(" AND T.[on_going_job]=1")
					End If
			End Select
		End If
		If (m_bit_RR <> 0) Then
			Select Case m_bit_RR
				Case -1 ' false
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[rr]=False")
					Else
						sql.Append(" AND T.[rr]=0")
					End If
				Case 1 ' true
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[rr]=True")
					Else
						sql.Append(" AND T.[rr]=1")
					End If
			End Select
		End If
		If (m_bit_Meet <> 0) Then
			Select Case m_bit_Meet
				Case -1 ' false
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[meet]=False")
					Else
						sql.Append(" AND T.[meet]=0")
					End If
				Case 1 ' true
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[meet]=True")
					Else
						sql.Append(" AND T.[meet]=1")
					End If
			End Select
		End If
		If (m_bit_Premarked <> 0) Then
			Select Case m_bit_Premarked
				Case -1 ' false
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[premarked]=False")
					Else
						sql.Append(" AND T.[premarked]=0")
					End If
				Case 1 ' true
					If (theAppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
						sql.Append(" AND T.[premarked]=True")
					Else
						sql.Append(" AND T.[premarked]=1")
					End If
			End Select
		End If

		' UOB, depth and lookup are exact matches with single quotes doubled.
		If (m_szUOB.Length > 0) Then sql.AppendFormat(" AND T.[uob]='{0}'", m_szUOB.Replace("'", "''"))
		If (m_szDepth7ft.Length > 0) Then sql.AppendFormat(" AND T.[depth_7ft]='{0}'", m_szDepth7ft.Replace("'", "''"))

		If (m_szLookup.Length > 0) Then sql.AppendFormat(" AND T.[lookup]='{0}'", m_szLookup.Replace("'", "''"))

		' This closes the "T.[id] IN (" opened for the subquery. It must come after every
		' condition so that all of them filter the inner SELECT.
		If (bNeedSubQuery) Then
			sql.Append(")")
		End If

		'--- final cleanup
		sql.Replace("1=1 AND", "")

		' The replace just above removes the placeholder, turning "WHERE 1=1 AND T.[x]..." into
		' "WHERE  T.[x]...". If no condition was added, "WHERE 1=1" stays and matches every row.
		Return sql.ToString
	End Function
	'-------------------------------------------------------------------------------------
	Public Function Describe(ByVal szCenter As String) As String
		Dim sql As StringBuilder = New StringBuilder(2048)

		If (Me.m_szDatabase.Length > 0) Then sql.AppendFormat("[LTS-DB:{0}]", Me.m_szDatabase)
		' This entry ends with a space instead of the usual ", " separator, so a following
		' completed-date entry reads "[Limit 500] COMPLETED between ...".
		If (Me.m_nMaxRows > 0) Then
			If (sql.Length > 0) Then sql.Append(" ")
			sql.AppendFormat("[Limit {0}] ", Me.m_nMaxRows)
		End If

		FixGrids1234() ' makes Gx valid if Gx+1 has value

		' The day count is the span rounded to whole days. The default range of 00:00 to 23:59:59
		' is about 0.99999 days, so it shows as [1 Days].
		If (Me.m_bCompletedDate) Then sql.AppendFormat("COMPLETED between {0} And {1} [{2} Days]", m_dtCompletedDate_From.ToString("MM/dd/yyyy hh:mm tt"), m_dtCompletedDate_To.ToString("MM/dd/yyyy hh:mm tt"), Math.Round(m_dtCompletedDate_To.Subtract(m_dtCompletedDate_From).TotalDays, 0))
		If (Me.m_bWorkDate) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("WORK DATE Between {0} And {1} [{2} Days]", m_dtWorkDate_From.ToString("MM/dd/yyyy hh:mm tt"), m_dtWorkDate_To.ToString("MM/dd/yyyy hh:mm tt"), Math.Round(m_dtWorkDate_To.Subtract(m_dtWorkDate_From).TotalDays, 0))
		End If

		If (Me.m_szTicket.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("TICKET Like {0}", m_szTicket)
		End If
		If (Me.m_szTicketType.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("TYPE {0}", m_szTicketType)
		End If
		If (Me.m_szTicketPriority.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("PRIORITY {0}", m_szTicketPriority)
		End If
		If (Me.m_szTicketCategory.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("CATEGORY {0}", m_szTicketCategory)
		End If

		If (Me.m_szChannel.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("CHANNEL {0}", m_szChannel)
		End If
		If (Me.m_szOperator.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("OPERATOR {0}", Me.m_szOperator)
		End If
		If (Me.m_szMember.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("MEMBER CODE {0}", m_szMember)
		End If
		' 0 adds nothing, 1 and 2 add their labels, and any other value adds nothing.
		Select Case Me.m_nVerified
			Case 0 ' do not filter

			Case 1 ' not verified
				If (sql.Length > 0) Then sql.Append(", ")
				sql.Append("Not Verified")

			Case 2 ' verified
				If (sql.Length > 0) Then sql.Append(", ")
				sql.Append("Verified")
		End Select

		If (Me.m_szResponse.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("Response Code {0}", m_szResponse)
			' The Yes/No link note appears only when a member code is also set, matching the only
			' case where GetSQL applies the link.
			If (m_szMember.Length > 0) Then sql.AppendFormat(" (Link to Member: {0})", IIf(Me.m_bLinkResponseToMember, "Yes", "No"))
		End If

		If (Me.m_COUNTY IsNot Nothing) Then
			If (sql.Length > 0) Then sql.Append(", ")
			' Shows the raw FIPS code followed by whatever the county's ToString returns.
			sql.AppendFormat("COUNTY {0}: {1}", Me.m_COUNTY.m_szFIPS, Me.m_COUNTY.ToString)
		End If

		If (Me.m_szPlace.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("PLACE like {0}", m_szPlace)
		End If
		If (Me.m_szSubdivision.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("SUBDIVISION like {0}", Me.m_szSubdivision)
		End If
		If (Me.m_szAddress.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("ADDRESS like {0}", m_szAddress)
		End If
		If (Me.m_szLot.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("LOT like {0}", m_szLot)
		End If
		If (Me.m_szStreet.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("STREET Like {0}", m_szStreet)
		End If
		If (Me.m_szCross1.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("Cross 1 Like {0}", m_szCross1)
		End If
		If (Me.m_szCross2.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("Cross 2 Like {0}", m_szCross2)
		End If

		' The packed grids are listed after "GRIDS Like" and joined with " Or ", mirroring the OR
		' group GetSQL builds.
		If (Me.m_szGrids1.Length > 0) Then

			If (sql.Length > 0) Then sql.Append(", ")
			sql.Append("GRIDS Like ")
			If (m_szGrids1.Length > 0) Then sql.Append(m_szGrids1)
			If (m_szGrids2.Length > 0) Then sql.AppendFormat(" Or {0}", m_szGrids2)
			If (m_szGrids3.Length > 0) Then sql.AppendFormat(" Or {0}", m_szGrids3)
			If (m_szGrids4.Length > 0) Then sql.AppendFormat(" Or {0}", m_szGrids4)
		End If

		If (Me.m_szCompany.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("COMPANY Like {0}", m_szCompany)
		End If
		If (Me.m_szCompanyPhone.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			' The phone is passed through HelperFunc.UnformatPhone for display, while GetSQL
			' strips quotes and hyphens itself.
			sql.AppendFormat("COMPANY PHONE = {0}", HelperFunc.UnformatPhone(Me.m_szCompanyPhone))
		End If
		If (Me.m_szCaller.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("CALLER Like {0}", m_szCaller)
		End If
		If (Me.m_szCallerType.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("CALLER TYPE {0}", Me.m_szCallerType)
		End If
		If (Me.m_szCallerPhone.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("CALLER PHONE Like {0}", Me.m_szCallerPhone)
		End If

		If (Me.m_szDoneFor.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("DONE FOR Like {0}", Me.m_szDoneFor)
		End If
		If (Me.m_szWorkType.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("WORK TYPE Like {0}", Me.m_szWorkType)
		End If
		If (Me.m_szLocation.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("LOCATION Like {0}", Me.m_szLocation)
		End If
		If (Me.m_szContact.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("CONTACT Like {0}", Me.m_szContact)
		End If
		If (Me.m_szHeader.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("HEADER Like {0}", Me.m_szHeader)
		End If
		If (Me.m_szRemarks.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("REMARKS Like {0}", Me.m_szRemarks)
		End If
		If (Me.m_szComments.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("COMMENTS like {0}", Me.m_szComments)
		End If
		If (Me.m_szExtent.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("EXTENT like {0}", Me.m_szExtent)
		End If

		' The label is "Callback" for one particular center name and "BestTime" for every other
		' value of szCenter.
		If (Me.m_szBestTime.Length > 0) Then
			Dim szTimeString As String = "BestTime"
			If (szCenter = "JULIE") Then szTimeString = "Callback"
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("{0} like {1}", szTimeString, Me.m_szBestTime)
		End If

		' Each flag prints its positive label for 1 and its negative label for any other nonzero
		' value.
		If (m_bit_Blasting <> 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			If (m_bit_Blasting = 1) Then
				sql.Append("Blasting")
			Else
				sql.Append("Not Blasting")
			End If
		End If
		If (m_bit_Boring <> 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			If (m_bit_Boring = 1) Then
				sql.Append("Boring")
			Else
				sql.Append("Not Boring")
			End If
		End If
		If (m_bit_On_Going_Job <> 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			If (m_bit_On_Going_Job = 1) Then
				sql.Append("On-Going Job")
			Else
				sql.Append("Not On-Going Job")
			End If
		End If
		If (m_bit_RR <> 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			If (m_bit_RR = 1) Then
				sql.Append("In/Near RR Easement")
			Else
				sql.Append("Not In/Near RR Easement")
			End If
		End If
		If (m_bit_Meet <> 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			If (m_bit_Meet = 1) Then
				sql.Append("Meet=YES")
			Else
				sql.Append("Meet=NO")
			End If
		End If
		If (m_bit_Polygon <> 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			If (m_bit_Polygon = 1) Then
				sql.Append("Polygon on ticket")
			Else
				sql.Append("Polygon not on ticket")
			End If
		End If
		If (m_bit_Premarked <> 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			If (m_bit_Premarked = 1) Then
				sql.Append("Premarked: YES")
			Else
				sql.Append("Premarked: NO")
			End If
		End If

		' UOB, depth and lookup are shown as name=value pairs without quoting.
		If (m_szUOB.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("U/O/B={0}", m_szUOB)
		End If
		If (m_szDepth7ft.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("Depth>7ft={0}", m_szDepth7ft)
		End If

		If (m_szLookup.Length > 0) Then
			If (sql.Length > 0) Then sql.Append(", ")
			sql.AppendFormat("Lookup={0}", m_szLookup)
		End If

		' The result is empty only when m_nMaxRows is not positive and no database, date range or
		' other criterion is set.
		Return sql.ToString
	End Function
	'-------------------------------------------------------------------------------------
End Class
'=====================================================================================
