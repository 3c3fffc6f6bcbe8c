' Holds one ticket's query results as a DataSet and a set of DataTables, and turns them into
' strings for display. Most getters read a named column from the first row of m_DT_Ticket through
' GetField_Tickets, which returns an empty string when the table, the row or the value is missing.
' The list builders walk the member, polygon and shape-vertex tables to build space- or
' comma-separated text. GetFormattedTicket picks a per-center formatter from
' theAppData.m_szCenterName, and the show flags are set by callers rather than loaded.
Partial Public Class CTicketData

	Public m_DS As DataSet = Nothing

	''' <summary>
	''' Only row 0 of this table is ever read; further rows are ignored by every getter here.
	''' </summary>
	Public m_DT_Ticket As DataTable = Nothing
	Public m_DT_Ticket_Members As DataTable = Nothing
	Public m_DT_Ticket_Deliveries As DataTable = Nothing
	Public m_DT_Ticket_Polygons As DataTable = Nothing
	Public m_DT_Ticket_Updates As DataTable = Nothing
	Public m_DT_Ticket_Shape_Vertices As DataTable = Nothing
	Public m_DT_Ticket_Verifies As DataTable = Nothing
	Public m_DT_Ticket_Appointments As DataTable = Nothing
	Public m_DT_Ticket_Responses As DataTable = Nothing
	Public m_DT_Member_Contacts As DataTable = Nothing
	Public m_DT_Ticket_Places As DataTable = Nothing

	'//these don't come from database
	Public m_bShowComments As Boolean = False
	Public m_bShowVerifies As Boolean = False
	Public m_bShowMembers As Boolean = False
	Public m_bShowPolygon As Boolean = False

	''' <summary>
	''' Copies references to the DataSet and nine of the tables, so both objects then share the same
	''' data. m_DT_Member_Contacts, m_DT_Ticket_Places and the show flags are not copied. Because
	''' m_DS is shared, calling Dispose on either object disposes the DataSet the other still points
	''' to.
	''' </summary>
	Public Sub CopyShallow(ByRef TD As CTicketData)

		m_DS = TD.m_DS

		m_DT_Ticket = TD.m_DT_Ticket
		m_DT_Ticket_Members = TD.m_DT_Ticket_Members
		m_DT_Ticket_Deliveries = TD.m_DT_Ticket_Deliveries
		m_DT_Ticket_Polygons = TD.m_DT_Ticket_Polygons
		m_DT_Ticket_Updates = TD.m_DT_Ticket_Updates
		m_DT_Ticket_Shape_Vertices = TD.m_DT_Ticket_Shape_Vertices
		m_DT_Ticket_Verifies = TD.m_DT_Ticket_Verifies
		m_DT_Ticket_Appointments = TD.m_DT_Ticket_Appointments
		m_DT_Ticket_Responses = TD.m_DT_Ticket_Responses

	End Sub

	''' <summary>
	''' Disposes only m_DS and clears that one field; the m_DT_ fields keep their references.
	''' </summary>
	Public Sub Dispose()
		If (m_DS Is Nothing = False) Then
			m_DS.Dispose()
			m_DS = Nothing
		End If
	End Sub

	''' <summary>
	''' The column must exist in m_DT_Ticket, or the row lookup throws; only a missing table, an
	''' empty table or a DBNull value give "".
	''' </summary>
	Private Function GetField_Tickets(ByVal szField As String) As String
		If (m_DT_Ticket Is Nothing) Then Return ""
		If (m_DT_Ticket.Rows.Count = 0) Then Return ""
		Dim row As DataRow = m_DT_Ticket.Rows(0)
		If (IsDBNull(row(szField))) Then Return ""
		Return CType(row(szField), String)
	End Function

	Public Function GetTicketNumber() As String
		Return GetField_Tickets("ticket")
	End Function

	Public Function GetTicketRevision() As String
		Return GetField_Tickets("revision")
	End Function

	Public Function GetTicketChannel() As String
		Return GetField_Tickets("channel")
	End Function

	Public Function GetTicketFIPS_ST() As String
		Return GetField_Tickets("st")
	End Function

	Public Function GetClientName() As String
		Return GetField_Tickets("client_name")
	End Function

	Public Function GetClientTime() As DateTime
		' An empty or blank value gives DateTime.MinValue; otherwise DateTime.Parse uses the
		' current culture and throws on text it cannot read.
		Dim szClientTime As String = GetField_Tickets("client_time").Trim()
		If (szClientTime.Length = 0) Then Return DateTime.MinValue
		Return DateTime.Parse(szClientTime)
	End Function

	Public Function GetClientSecs() As Integer
		Dim szClientSecs As String = GetField_Tickets("client_secs")
		' Only an empty string gives 0; a value with spaces or non-digits reaches Int32.Parse and
		' throws.
		If (szClientSecs.Length = 0) Then Return 0
		Return Int32.Parse(szClientSecs)
	End Function

	Public Function GetTicketFIPS_CO() As String
		Return GetField_Tickets("co")
	End Function

	Public Function GetTicketState() As String
		Return GetField_Tickets("state")
	End Function

	Public Function GetTicketCounty(ByVal bFixStPeriod As Boolean) As String
		Dim szCounty As String = GetField_Tickets("county").Trim()
		' With bFixStPeriod, "ST CLAIR" becomes "ST. CLAIR"; the county is trimmed in either case.
		If (bFixStPeriod = True AndAlso szCounty.StartsWith("ST ")) Then
			szCounty = String.Format("ST. {0}", szCounty.Substring(3))
		End If
		Return szCounty
	End Function

	Public Function GetTicketPlace() As String
		Return GetField_Tickets("place")
	End Function

	Public Function GetTicketStreet() As String
		Return GetField_Tickets("street").Trim()
	End Function

	Public Function GetTicketAddress() As String
		Return GetField_Tickets("st_from_address")
	End Function

	Public Function GetTicketAddressRange() As String
		Dim szAddressFrom As String = GetField_Tickets("st_from_address").Trim()
		Dim szAddressTo As String = GetField_Tickets("st_to_address").Trim()
		' Traced: from "100", to "200" gives "100-200"; to "100", "0" or "" falls through and
		' gives "100"; from "0" with to "" gives "". From "0" with to "50" still gives "0-50".
		If (szAddressFrom <> szAddressTo And szAddressTo <> "0" And szAddressTo <> "") Then
			Return String.Format("{0}-{1}", szAddressFrom, szAddressTo)
		End If
		If (szAddressFrom = "0") Then Return String.Empty
		Return szAddressFrom
	End Function

	Public Function GetTicketCross1() As String
		Return GetField_Tickets("cross1")
	End Function

	Public Function GetTicketLocation() As String
		Return GetField_Tickets("location")
	End Function

	Public Function GetTicketLatLong(ByRef nLat As Double, ByRef nLong As Double) As Boolean
		Dim szLatitude As String
		Dim szLongitude As String
		' On a False return nLat and nLong are left as the caller passed them.
		If (GetTicketLatLongStrings(szLatitude, szLongitude) = True) Then
			If (szLatitude.Length() = 0 Or szLatitude = "0") Then Return False
			If (szLongitude.Length() = 0 Or szLongitude = "0") Then Return False
			nLat = Double.Parse(szLatitude)
			nLong = Double.Parse(szLongitude)
			Return True
		End If
		Return False
	End Function

	Public Function GetTicketLatLongStrings(ByRef szLatitude As String, ByRef szLongitude As String) As Boolean
		If (m_DT_Ticket Is Nothing) Then Return False
		If (m_DT_Ticket.Rows.Count = 0) Then Return False
		Dim row As DataRow = m_DT_Ticket.Rows(0)

		Dim bFoundLatitude As Boolean = False
		Dim bFoundLongitude As Boolean = False
		Dim col As DataColumn
		' Both columns are checked by name, ignoring case, before the row is indexed, so a table
		' without them returns False instead of throwing.
		For Each col In m_DT_Ticket.Columns()
			If (col.ColumnName.ToLower() = "latitude") Then bFoundLatitude = True
			If (col.ColumnName.ToLower() = "longitude") Then bFoundLongitude = True
		Next col

		If (Not bFoundLatitude Or Not bFoundLongitude) Then Return False

		If (IsDBNull(row("latitude"))) Then Return False
		If (IsDBNull(row("longitude"))) Then Return False
		szLatitude = CType(row("latitude"), String).Trim()
		szLongitude = CType(row("longitude"), String).Trim()
		' The value "0" counts as no coordinate, as does an empty string or any text IsNumeric
		' rejects.
		If (szLatitude.Length() = 0 Or szLatitude = "0") Then Return False
		If (szLongitude.Length() = 0 Or szLongitude = "0") Then Return False
		If (IsNumeric(szLatitude) = False) Then Return False
		If (IsNumeric(szLongitude) = False) Then Return False
		Return True
	End Function

	''' <summary>
	''' Builds "ticket-revision" from the first row, then ",long,lat" for each valid pair. For
	''' example, lat1 40.5 and long1 -88.2 give ",-88.2,40.5".
	''' </summary>
	Public Function GetTicketShapeVertexString() As String
		If (m_DT_Ticket_Shape_Vertices Is Nothing) Then Return ""
		If (m_DT_Ticket_Shape_Vertices.Rows.Count = 0) Then Return ""
		Dim sb As New System.Text.StringBuilder(2048)
		Dim row As DataRow
		For Each row In m_DT_Ticket_Shape_Vertices.Rows()
			If (sb.Length = 0) Then sb.AppendFormat("{0}-{1}", CType(row("ticket"), String), CType(row("revision"), String))
			Dim bNeedToBreak As Boolean = False
			Dim i As Integer
			' Each row holds up to nine lat/long column pairs. A null in either column, a latitude
			' below 1.0 or a longitude above -1.0 ends the row and also ends the outer loop, so no
			' later rows are read. If the very first pair fails, only "ticket-revision" is
			' returned.
			For i = 1 To 9
				Dim szLatCol As String = String.Format("lat{0}", i)
				Dim szLongCol As String = String.Format("long{0}", i)
				If (IsDBNull(row(szLatCol))) Then
					bNeedToBreak = True
				End If
				If (IsDBNull(row(szLongCol))) Then
					bNeedToBreak = True
				End If
				If (bNeedToBreak = True) Then Exit For
				Dim nLat As Double = CType(row(szLatCol), Double)
				Dim nLong As Double = CType(row(szLongCol), Double)
				If (nLat < 1.0 Or nLong > -1.0) Then
					bNeedToBreak = True
				End If
				If (bNeedToBreak = True) Then Exit For
				sb.AppendFormat(String.Format(",{0},{1}", nLong.ToString(), nLat.ToString()))
			Next i
			If (bNeedToBreak = True) Then Exit For
		Next row
		Return sb.ToString()
	End Function

	'//common helpers.........
	Public Sub GetTicketGrids(ByRef theGRIDS As ArrayList, ByVal bFilterByShow As Boolean)
		If (m_DT_Ticket_Polygons Is Nothing) Then Exit Sub
		If (m_DT_Ticket_Polygons.Rows.Count = 0) Then Exit Sub
		Dim bHaveShow As Boolean = HELPER_HaveColumn(m_DT_Ticket_Polygons, "show")
		' Without a "show" column the filter is dropped and every polygon name is added.
		If (bHaveShow = False) Then bFilterByShow = False
		Dim row As DataRow
		For Each row In m_DT_Ticket_Polygons.Rows()
			If (bFilterByShow = True) Then
				If (CType(row("show"), Boolean) = True) Then theGRIDS.Add(CType(row("name"), String))
			Else
				theGRIDS.Add(CType(row("name"), String))
			End If
		Next row
	End Sub

	Private Function HELPER_CSTRNL(ByVal ob As Object) As String
		' Compares the type name rather than using IsDBNull. Passing Nothing throws on GetType.
		If (ob.GetType().ToString() = "System.DBNull") Then Return ""
		Return CType(ob, String)
	End Function

	Public Function HELPER_JuliePriority(ByVal szPri As String) As String
		' Maps by first letter only, so "NORM" gives "2", "EMER" gives "0", and other letters come
		' back unchanged. An empty string throws in Substring.
		Dim szP As String = szPri.Substring(0, 1)
		If (szP = "R" OrElse szP = "E") Then Return "0"
		If (szP = "S") Then Return "1"
		If (szP = "N") Then Return "2"
		If (szP = "I") Then Return "I"
		Return szPri.Substring(0, 1)
	End Function

	Public Function HELPER_YesNo(ByVal b As Boolean) As String
		Return CType(IIf(b, "Y", "N"), String)
	End Function

	Public Function HELPER_FormatZip(ByVal zip As String) As String
		' Hyphens are removed before the length test, so "123456789" and "12345-6789" both give
		' "12345-6789". Five or fewer characters are returned as they are.
		zip = zip.Replace("-", "").Trim()
		If (zip.Length > 5) Then Return zip.Substring(0, 5) + "-" + zip.Substring(5)
		Return zip
	End Function

	''' <summary>
	''' The match ignores case; a Nothing table gives False.
	''' </summary>
	Public Function HELPER_HaveColumn(ByRef DTable As DataTable, ByVal szColumn As String) As Boolean
		If (DTable Is Nothing) Then Return False
		Dim col As DataColumn
		Dim bHaveIt As Boolean
		Dim szColumnLowCase = szColumn.ToLower()
		For Each col In DTable.Columns
			If (col.ColumnName.ToLower() = szColumnLowCase) Then
				bHaveIt = True
				Exit For
			End If
		Next col
		Return bHaveIt
	End Function

	Public Function GetTicketMemberList(ByVal bFilterByShow As Boolean) As String
		Dim row As DataRow
		Dim bAdd As Boolean
		Dim sb As New System.Text.StringBuilder(1024)
		' No guard here: m_DT_Ticket_Members must be loaded, or the loop throws.
		For Each row In m_DT_Ticket_Members.Rows
			' row("show") is read and cast only when bFilterByShow is True; then every member row
			' needs a non-null "show" column.
			bAdd = True
			If (bFilterByShow = True) Then bAdd = CType(row("show"), Boolean)
			If (bAdd = True) Then
				If (sb.Length > 0) Then sb.Append(" ")
				' Appends the raw value, so a DBNull code adds an empty entry between spaces.
				sb.Append(row("code"))
			End If
		Next row
		Return sb.ToString()
	End Function

	'//returns list of grids with a space in between each.....
	Public Function GetTicketGridList(ByVal bFilterByShow As Boolean, ByVal szST As String) As String
		If (m_DT_Ticket_Polygons Is Nothing) Then Return ""
		If (m_DT_Ticket_Polygons.Rows.Count = 0) Then Return ""
		Dim bAdd As Boolean
		Dim row As DataRow
		Dim sb As New System.Text.StringBuilder(256)
		Dim bHaveShow As Boolean = HELPER_HaveColumn(m_DT_Ticket_Polygons, "show")
		' As in GetTicketGrids, a table without "show" ignores bFilterByShow.
		If (bHaveShow = False) Then bFilterByShow = False
		For Each row In m_DT_Ticket_Polygons.Rows()
			bAdd = True
			If (bFilterByShow = True) Then If (CType(row("show"), Boolean) = False) Then bAdd = False
			If (bAdd = True) Then
				' Only state "06" names are expanded into several grid names; all others are
				' trimmed and added as they are.
				If (szST = "06") Then
					If (sb.Length > 0) Then sb.Append(" ")
					sb.Append(HELPER_USAS_ExpandGridName(CType(row("name"), String).Trim()))
				Else
					If (sb.Length > 0) Then sb.Append(" ")
					sb.Append(CType(row("name"), String).Trim())
				End If
			End If
		Next row
		Return sb.ToString()
	End Function

	Public Function HELPER_USAS_ExpandGridName(ByVal szGrid As String) As String
		' Names under 7 or exactly 8 characters pass through. "ABCDEFG" gives "ABCDEFG1 ABCDEFG2
		' ABCDEFG3 ABCDEFG4". Longer names keep the first seven characters and pair them with each
		' later character, so "ABCDEFG23" gives "ABCDEFG2 ABCDEFG3".
		If (szGrid.Length < 7) Then Return szGrid
		If (szGrid.Length = 8) Then Return szGrid
		Dim i As Integer
		Dim sb As New System.Text.StringBuilder(80)
		If (szGrid.Length = 7) Then
			sb.AppendFormat("{0}1 {0}2 {0}3 {0}4", szGrid)
			Return sb.ToString()
		End If
		Dim szFirst As String = szGrid.Substring(0, 7)
		For i = 7 To szGrid.Length() - 1
			If (sb.Length > 0) Then sb.Append(" ")
			sb.AppendFormat("{0}{1}", szFirst, szGrid(i))
		Next i
		Return sb.ToString()
	End Function

	Public Function GetFormattedTicket(ByRef theAppData As AppData, _
		ByVal bShowDetails As Boolean, _
		ByVal bShowMemberContacts As Boolean, _
		ByVal bShowMemberDeliveries As Boolean, _
		ByVal bShowInHouseComments As Boolean) As String

		Dim szCenter As String = theAppData.m_szCenterName
		' m_DT_Ticket needs a row with a non-null "category" even for centers that never use it,
		' because this read comes before the dispatch.
		Dim row As DataRow = m_DT_Ticket.Rows(0)
		Dim szCategory As String = CType(row("category"), String)
		Dim bShowMembers As Object

		' Members are shown when either details or deliveries are asked for. bShowMemberContacts
		' reaches only the UTAH formatter and bShowInHouseComments only the USAS one.
		bShowMembers = (bShowDetails Or bShowMemberDeliveries)				'/show members

		Select Case szCenter
			Case "NCOC", "NCOCC"
				Return GetFormattedTicket_NCOC(theAppData, bShowDetails, bShowMembers)
			Case "USAS"
				Return GetFormattedTicket_USAS(theAppData, bShowDetails, bShowMembers, bShowInHouseComments)
			Case "UNCC"
				Return GetFormattedTicket_MELTAVEL(theAppData, bShowDetails, bShowMembers)
			Case "MISDIG", "MISSDIG"
				' MISDIG tickets in category "DSGN" get their own design layout; every other
				' category uses the normal one.
				If (szCategory = "DSGN") Then
					Return GetFormattedTicket_MIRIBEX_DESIGN(theAppData, bShowDetails, bShowMembers)
				Else
					Return GetFormattedTicket_MISSDIG(theAppData, bShowDetails, bShowMembers)
				End If
			Case "UTAH"
				Return GetFormattedTicket_UTAH(theAppData, bShowDetails, bShowMembers, bShowMemberContacts)
			Case "VUPS"
				Return GetFormattedTicket_VUPS_FORMAT_4(theAppData, bShowDetails, bShowMembers)
			Case "JULIE", "JULIE LTS"
				Return GetFormattedTicket_JULIE_FMT_0(theAppData, bShowDetails, bShowMembers)
			Case "OUPS"
				Return GetFormattedTicket_LORVEMEX(theAppData, bShowDetails, bShowMembers)
			' Any center name not listed, including a different capitalization of a listed one,
			' gets the generic layout.
			Case Else
				Return GetFormattedTicket_GENERIC(theAppData, bShowDetails, bShowMembers)
		End Select
	End Function

End Class
