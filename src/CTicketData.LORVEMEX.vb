' Builds a fixed-layout plain-text ticket printout from the first row of m_DT_Ticket, plus the
' related places, polygons, shape vertices and members tables. It reads every ticket column into
' locals first, then appends sections in this order: header, location, work details, dig-in list,
' dates, GPS and best fit or bounds, comments, caller, grids, polygon vertices, members and Lbps.
' HELPER_GetPoints fills one shared ArrayList with vertices from every shape-vertex row, and the
' formatter prints them two per line. Member codes and names are looked up through
' theAppData.GET_MEMBER.
Imports System.Text

Partial Public Class CTicketData

#Region "Ticket format function"
    'Ticket format function
	Private Function GetFormattedTicket_LORVEMEX(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean, ByVal bShowDeliveries As Boolean) As String
		Dim szOut As New StringBuilder(8192)

		Dim DR As DataRow
		' Only the first ticket row is read, so m_DT_Ticket must hold at least one row or Rows(0)
		' throws.
		DR = Me.m_DT_Ticket.Rows(0)

		' CStr throws on DBNull, so every column read this way must hold a value.
		Dim szTicket As String = CStr(DR("ticket"))
		Dim szRevision As String = CStr(DR("revision"))
		' For example, ticket "123" with revision "2" gives "123-2" for the header line.
		Dim szTicketVer As String = String.Format("{0}-{1}", szTicket, szRevision)

		Dim szTicketType As String = CStr(DR("type"))
		Dim szPriority As String = CStr(DR("priority"))
		Dim szTicketCategory As String = CStr(DR("category"))
		Dim szTicketLookup As String = CStr(DR("lookup"))
		Dim szOriginalTicket As String = CStr(DR("original_ticket"))

		Dim szChannel As String = CStr(DR("channel"))
		Dim szState As String = CStr(DR("state"))
		Dim szCounty As String = CStr(DR("county"))
		Dim szPlace As String = CStr(DR("place"))
		Dim szLotNumber As String = CStr(DR("lot_number"))
		Dim szSubdivision As String = CStr(DR("subdivision"))

		Dim szAddressFrom As String = CStr(DR("st_from_address"))
		Dim szAddressTo As String = CStr(DR("st_to_address"))
		Dim szStreet As String = CStr(DR("street"))
		Dim szCrossStreet1 As String = CStr(DR("cross1"))
		Dim szCrossStreet2 As String = CStr(DR("cross2"))

		Dim szWorkType As String = CStr(DR("work_type"))
		Dim szMeansOfExcavation As String = CStr(DR("means_of_excavation"))
		Dim szRRorHWY As String = CStr(DR("rr_or_highway"))
		Dim szMilemarkers As String = CStr(DR("mile_marker_from_to"))

		Dim szDoneFor As String = CStr(DR("done_for"))
		Dim szDoneBy As String = CStr(DR("done_by"))
		Dim szDigIn_Other As String = CStr(DR("digin_other"))

		Dim szCallerType As String = CStr(DR("caller_type"))
		Dim szCallerCompany As String = CStr(DR("name"))
		Dim szCompanyAddress1 As String = CStr(DR("address1"))
		Dim szCompanyAddress2 As String = CStr(DR("address2"))
		Dim szCallerCity As String = CStr(DR("city"))
		Dim szCallerState As String = CStr(DR("cstate"))
		Dim szCallerZip As String = CStr(DR("zip"))

		Dim szCallerPhone As String = CStr(DR("phone"))
		Dim szCallerPhoneExt As String = CStr(DR("phone_ext"))
		Dim szCallerName As String = CStr(DR("caller"))
		Dim szCallerAltPhone As String = CStr(DR("caller_phone"))
		Dim szCallerAltPhoneExt As String = CStr(DR("caller_phone_ext"))

		Dim szContactName As String = CStr(DR("contact"))
		Dim szContactPhone As String = CStr(DR("contact_phone"))
		Dim szContactPhoneExt As String = CStr(DR("contact_phone_ext"))
		Dim szCallerFax As String = CStr(DR("fax"))
		Dim szCallerEmail As String = CStr(DR("email"))

		Dim szGPSLatitude As String = CStr(DR("latitude"))
		Dim szGPSLongitude As String = CStr(DR("longitude"))

		' Location and remarks are the only text columns read through HelperFunc.GetString rather
		' than CStr.
		Dim szWorkLocation As String = HelperFunc.GetString(DR, "location")
		Dim szRemarks As String = HelperFunc.GetString(DR, "remarks")

		' CDate, CBool and CDbl also throw on DBNull, so these date, flag and coordinate columns
		' must be filled.
		Dim dtCompleted As DateTime = CDate(DR("completed"))
		Dim dtOriginal_Date As DateTime = CDate(DR("original_date"))
		Dim dtWork_date As DateTime = CDate(DR("work_date"))
		Dim dtStart_by As DateTime = CDate(DR("start_by"))
		Dim dtResponse_due As DateTime = CDate(DR("response_due"))

		Dim bIntersection As Boolean = CBool(DR("intersection"))
		Dim bBetween As Boolean = CBool(DR("between_str"))
		Dim bBlasting As Boolean = CBool(DR("blasting"))
		Dim bMeet As Boolean = CBool(DR("meet"))
		Dim bWhiteLined As Boolean = CBool(DR("white_paint"))
		Dim bResponseRequired As Boolean = CBool(DR("response_required"))

		Dim bDigIn_CATV As Boolean = CBool(DR("digin_catv"))
		Dim bDigIn_ELEC As Boolean = CBool(DR("digin_elec"))
		Dim bDigIn_FIBER As Boolean = CBool(DR("digin_fiber"))
		Dim bDigIn_GAS As Boolean = CBool(DR("digin_gas"))
		Dim bDigIn_BLOWING As Boolean = CBool(DR("digin_blowing"))
		Dim bDigIn_PHONE As Boolean = CBool(DR("digin_phone"))
		Dim bDigIn_SEWER As Boolean = CBool(DR("digin_sewer"))
		Dim bDigIn_WATER As Boolean = CBool(DR("digin_water"))
		Dim bDigIn_CHEMICALSPILL As Boolean = CBool(DR("digin_spill"))
		Dim bDigIn_UNKNOWN As Boolean = CBool(DR("digin_unknown"))

		Dim bMailPlans As Boolean = CBool(DR("plans_requested"))
		Dim bCallBack As Boolean = CBool(DR("call_requested"))

		'Fields that bestfit maps are sometimes stuck into
		Dim bestfit_y1, bestfit_x1, bestfit_y2, bestfit_x2, bestfit_y3, bestfit_x3, bestfit_y4, bestfit_x4 As Double

		'Extent is where the bounding box (North west lat lon and south east lat lons are stuck
		Dim extent_top, extent_left, extent_bottom, extent_right As Double

		' These values are printed only when their latitude is above 0.01 and their longitude is
		' below 0.01 (see the Best Fit and Bounds blocks).
		extent_top = CDbl(DR("extent_top"))
		extent_left = CDbl(DR("extent_left"))
		extent_bottom = CDbl(DR("extent_bottom"))
		extent_right = CDbl(DR("extent_right"))

		bestfit_y1 = CDbl(DR("bestfit_y1"))
		bestfit_x1 = CDbl(DR("bestfit_x1"))
		bestfit_y2 = CDbl(DR("bestfit_y2"))
		bestfit_x2 = CDbl(DR("bestfit_x2"))
		bestfit_y3 = CDbl(DR("bestfit_y3"))
		bestfit_x3 = CDbl(DR("bestfit_x3"))
		bestfit_y4 = CDbl(DR("bestfit_y4"))
		bestfit_x4 = CDbl(DR("bestfit_x4"))

		' The header stamps the completion time on a 24-hour clock, while every later date uses a
		' 12-hour clock with AM/PM.
		szOut.AppendFormat("MBRCOD 00001 OUPSa {0} {1} {2} {3} {4} {5}", dtCompleted.ToString("MM/dd/yy HH:mm:ss"), szTicketVer, szPriority, szTicketType, szTicketLookup, szTicketCategory)
		szOut.Append(vbCrLf)
		szOut.Append(vbCrLf)
		' Alignments such as {0,-10:G} left-justify and pad but never truncate, so a longer value
		' pushes the rest of the line right.
		szOut.AppendFormat("Ticket : {0,-10:G} Rev: {1,-3:G} Taken: {2} Channel: {3}", szTicket, szRevision, dtCompleted.ToString("MM/dd/yy hh:mm tt"), szChannel)
		szOut.Append(vbCrLf)
		szOut.AppendFormat("Old Tkt: {0,-19:G} Taken: {1}", szOriginalTicket, dtOriginal_Date.ToString("MM/dd/yy hh:mm tt"))
		szOut.Append(vbCrLf)
		szOut.Append(vbCrLf)
		szOut.AppendFormat("State: {0}  Cnty: {1,-10:G}  Place: {2}", szState, szCounty, szPlace)
		szOut.Append(vbCrLf)
		'add a listing of all locations known for this ticket
		If (Not Me.m_DT_Ticket_Places Is Nothing) AndAlso Me.m_DT_Ticket_Places.Columns.Contains("place") Then
			For Each DR_LOCATION As DataRow In Me.m_DT_Ticket_Places.Rows
				If (CStr(DR_LOCATION("place")) <> szPlace) Then
					szOut.AppendFormat("State: {0}  Cnty: {1,-10:G}  Place: {2}", DR_LOCATION("state"), DR_LOCATION("county"), DR_LOCATION("place"))
					szOut.Append(vbCrLf)
				End If
			Next
		End If
		If (szSubdivision.Length > 0) Then
			szOut.AppendFormat("Subdivsn: {0}", szSubdivision)
			szOut.Append(vbCrLf)
		End If
		If (szLotNumber.Length > 0) Then
			szOut.AppendFormat("Lot nbrs: {0}", szLotNumber)
			szOut.Append(vbCrLf)
		End If
		szOut.Append(vbCrLf)
		Dim szAddress As String
		' The match ignores case. Equal ends print one number, with "0" shown as blank; "100" and
		' "120" print "100-120".
		If (String.Compare(szAddressFrom, szAddressTo, True) = 0) Then
			szAddress = szAddressFrom
			If (szAddress = "0") Then szAddress = String.Empty
		Else : szAddress = String.Format("{0}-{1}", szAddressFrom, szAddressTo)
		End If
		szOut.AppendFormat("Address : {0}  Street: {1}", szAddress, szStreet)
		szOut.Append(vbCrLf)
		If (szCrossStreet1.Length > 0) Then
			szOut.AppendFormat("Cross 1 : {0,-40:G}  Intersection: {1}", szCrossStreet1, IIf(bIntersection, "Y", "N"))
			szOut.Append(vbCrLf)
		End If
		If (szCrossStreet2.Length > 0) Then
			szOut.AppendFormat("Cross 2 : {0,-45:G}  Between: {1}", szCrossStreet2, IIf(bBetween, "Y", "N"))
			szOut.Append(vbCrLf)
		End If
		szOut.AppendFormat("Rail/Hwy: {0,-3:G}  Milemarker(s): {1}", szRRorHWY, szMilemarkers)
		szOut.Append(vbCrLf)

		Dim szWork As String = String.Empty
		If (szWorkLocation.Length > 0) Then
			' The location is wrapped at 70 columns, and each line break is followed by "        :
			' " so continuation lines line up under the text. IndexOf is above zero only when a
			' break exists, because the string starts with the label.
			szWork = String.Format("Where   : {0}", HelperFunc.WordWrap(70, szWorkLocation))
			If (szWork.IndexOf(vbCrLf) > 0) Then szWork = szWork.Replace(vbCrLf, vbCrLf + "        : ")
			szOut.Append(szWork)
			szOut.Append(vbCrLf)
		Else
			szOut.Append("Where   : ")
			szOut.Append(vbCrLf)
		End If
		szOut.Append(vbCrLf)
		szOut.AppendFormat("WorkType: {0}", szWorkType)
		szOut.Append(vbCrLf)
		szOut.AppendFormat("Done for: {0}", szDoneFor)
		szOut.Append(vbCrLf)
		szOut.AppendFormat("Done by : {0}", szDoneBy)
		szOut.Append(vbCrLf)
		szOut.AppendFormat("Whitelined: {0}  Blasting: {1}", IIf(bWhiteLined, "Y", "N"), IIf(bBlasting, "Y", "N"))
		szOut.Append(vbCrLf)
		szOut.AppendFormat("Means of Excavation: {0}", szMeansOfExcavation)
		szOut.Append(vbCrLf)

		' The dig-in line appears only for category DGIN. bAfterFirst puts "/" between entries, so
		' gas, blowing and water print "GAS-BLOWING/WATER". Blowing is shown only together with
		' gas, and with no flags and no other text the line is just the label.
		If (szTicketCategory = "DGIN") Then
			Dim bAfterFirst As Boolean = False
			szOut.Append("Dig In  : ")
			If (bDigIn_CATV) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append("CATV")
				bAfterFirst = True
			End If
			If (bDigIn_ELEC) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append("ELECTRIC")
				bAfterFirst = True
			End If
			If (bDigIn_FIBER) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append("FIBER")
				bAfterFirst = True
			End If
			If (bDigIn_GAS) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append("GAS")
				bAfterFirst = True
				If (bDigIn_BLOWING) Then szOut.Append("-BLOWING")
			End If
			If (bDigIn_PHONE) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append("PHONE")
				bAfterFirst = True
			End If
			If (bDigIn_SEWER) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append("SEWER")
				bAfterFirst = True
			End If
			If (bDigIn_WATER) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append("WATER")
				bAfterFirst = True
			End If
			If (bDigIn_CHEMICALSPILL) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append("CHEMICAL SPILL")
				bAfterFirst = True
			End If
			If (bDigIn_UNKNOWN) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append("UNKNOWN")
				bAfterFirst = True
			End If
			If (szDigIn_Other.Length > 0) Then
				If (bAfterFirst) Then szOut.Append("/")
				szOut.Append(szDigIn_Other)
				bAfterFirst = True
			End If
			szOut.Append(vbCrLf)
		End If

		szOut.Append(vbCrLf)
		szOut.AppendFormat("Work date: {0}  Meet: {1}", dtWork_date.ToString("MM/dd/yy hh:mm tt"), IIf(bMeet, "Y", "N"))
		szOut.Append(vbCrLf)
		' Start-by and response-due times appear only when a response is required.
		If (bResponseRequired) Then
			szOut.AppendFormat("Start by : {0}  Response Due: {1}", dtStart_by.ToString("MM/dd/yy hh:mm tt"), dtResponse_due.ToString("MM/dd/yy hh:mm tt"))
			szOut.Append(vbCrLf)
		End If
		szOut.Append(vbCrLf)
		' The GPS line appears when either coordinate text is non-empty.
		If (szGPSLatitude.Length > 0) Or (szGPSLongitude.Length > 0) Then
			szOut.AppendFormat("GPS lat : {0}  GPS long: {1}", szGPSLatitude, szGPSLongitude)
			szOut.Append(vbCrLf)
		End If
		Dim bShowBestFitLine As Boolean = False
		' The best-fit box prints when x1 is below 0.01 and y1 is above 0.01. Corners 1 and 2 go
		' on the first line and 4 then 3 on the second. The format's trailing 0 forces six
		' decimals, so -85.5 prints as "-85.500000".
		If (bestfit_x1 < 0.01) And bestfit_y1 > 0.01 Then
			szOut.AppendFormat("Best Fit: {0}/{1} {2}/{3}", bestfit_y1.ToString("###.#####0"), bestfit_x1.ToString("###.#####0"), bestfit_y2.ToString("###.#####0"), bestfit_x2.ToString("###.#####0"))
			szOut.Append(vbCrLf)
			szOut.AppendFormat("        : {0}/{1} {2}/{3}", bestfit_y4.ToString("###.#####0"), bestfit_x4.ToString("###.#####0"), bestfit_y3.ToString("###.#####0"), bestfit_x3.ToString("###.#####0"))
			szOut.Append(vbCrLf)
			bShowBestFitLine = True
		End If
		' Bounds print only when no best-fit box was printed. The corners go clockwise from
		' top-left: top-left, top-right, then bottom-right, bottom-left.
		If Not (bShowBestFitLine) And (extent_left < 0.01) And (extent_top > 0.01) Then
			szOut.AppendFormat("Bounds  : {0}/{1} {2}/{3}", extent_top.ToString("###.#####0"), extent_left.ToString("###.#####0"), extent_top.ToString("###.#####0"), extent_right.ToString("###.#####0"))
			szOut.Append(vbCrLf)
			szOut.AppendFormat("        : {0}/{1} {2}/{3}", extent_bottom.ToString("###.#####0"), extent_right.ToString("###.#####0"), extent_bottom.ToString("###.#####0"), extent_left.ToString("###.#####0"))
			szOut.Append(vbCrLf)
		End If
		szOut.Append(vbCrLf)

		' Remarks use the same wrap-and-indent steps as the Where line, reusing szWork.
		If (szRemarks.Length > 0) Then
			szWork = String.Format("Comments: {0}", HelperFunc.WordWrap(70, szRemarks))
			If (szWork.IndexOf(vbCrLf) > 0) Then szWork = szWork.Replace(vbCrLf, vbCrLf + "        : ")
			szOut.Append(szWork)
			szOut.Append(vbCrLf)
		Else
			szOut.Append("Comments: ")
			szOut.Append(vbCrLf)
		End If
		szOut.Append(vbCrLf)

		' The design call-back and plan-mailing flags are printed only for category DSGN.
		If (szTicketCategory = "DSGN") Then
			szOut.AppendFormat("Design call back requested: {0}  Mailing of plan drawings requested: {1}", IIf(bCallBack, "Y", "N"), IIf(bMailPlans, "Y", "N"))
			szOut.Append(vbCrLf)
		End If

		' The caller name is padded to 30 characters, so the Phone column lines up when names are
		' shorter.
		szOut.AppendFormat("Caller  : {0,-30:G}  Phone: {1}", szCallerName, HelperFunc.FormatPhone(szCallerPhone))
		If (szCallerPhoneExt.Length > 0) Then
			szOut.AppendFormat("  Ext: {0}", szCallerPhoneExt)
		End If
		szOut.Append(vbCrLf)
		szOut.AppendFormat("Company : {0,-40:G}  Type: {1}", szCallerCompany, szCallerType)
		szOut.Append(vbCrLf)
		szOut.AppendFormat("Co addr : {0}", szCompanyAddress1)
		szOut.Append(vbCrLf)
		If (szCompanyAddress2.Length > 0) Then
			szOut.AppendFormat("Co addr2: {0}", szCompanyAddress2)
			szOut.Append(vbCrLf)
		End If
		szOut.AppendFormat("City    : {0}  St: {1}  Zip: {2}", szCallerCity, szCallerState, szCallerZip)
		szOut.Append(vbCrLf)
		' The alternate phone, fax, alternate contact and email lines each appear only when their
		' fields hold text.
		If (szCallerAltPhone.Length > 0) Then
			szOut.AppendFormat("Alt Tel#: {0}", HelperFunc.FormatPhone(szCallerAltPhone))
			If (szCallerAltPhoneExt.Length > 0) Then
				szOut.AppendFormat("  Ext: {0}", szCallerAltPhoneExt)
			End If
			szOut.Append(vbCrLf)
		End If
		If (szCallerFax.Length > 0) Then
			szOut.AppendFormat("Fax     : {0}", HelperFunc.FormatPhone(szCallerFax))
			szOut.Append(vbCrLf)
		End If
		' The alternate contact line prints if either the name or the phone is present, so one of
		' them may show blank.
		If (szContactName.Length > 0) Or (szContactPhone.Length > 0) Then
			szOut.AppendFormat("Alt cont: {0,-30:G}  Phone: {1}", szContactName, HelperFunc.FormatPhone(szContactPhone))
			If (szContactPhoneExt.Length > 0) Then szOut.AppendFormat("  Ext: {0}", szContactPhoneExt)
			szOut.Append(vbCrLf)
		End If
		If (szCallerEmail.Length > 0) Then
			szOut.AppendFormat("Email: {0}", szCallerEmail)
			szOut.Append(vbCrLf)
		End If
		szOut.Append(vbCrLf)

		Dim nCols As Integer = 0
		Dim nRows As Integer = 0
		Dim bSel As Boolean

		' Only grid rows with "show" set are printed. Each name is trimmed and padded to 14, four
		' per line, and later lines start with "        : ".
		szOut.Append("Grids   : ")
		For Each DRGrid As DataRow In Me.m_DT_Ticket_Polygons.Rows
			'remember if the show check is checked or not
			bSel = CBool(DRGrid("show"))
			If (bSel) Then
				Dim szGridName As String = CStr(DRGrid("name")).Trim.PadRight(14)
				If (nCols = 0) And nRows > 0 Then szOut.Append("        : ")
				szOut.Append(szGridName)
				nCols += 1
				If (nCols = 4) Then
					nCols = 0
					nRows += 1
					szOut.Append(vbCrLf)
				End If
			End If
		Next

		' And binds tighter than Or here. A CRLF is added when a line is part-filled, or when no
		' grid was printed at all so the empty "Grids   : " line still ends. A line filled exactly
		' to four already got its CRLF in the loop.
		If (nCols > 0) Or (nCols = 0) And (nRows = 0) Then szOut.Append(vbCrLf)
		szOut.Append(vbCrLf)

		' Polypts gathers the vertices of all shape rows, in row order and then column order
		' within each row.
		Dim Polypts As New ArrayList
		For Each DR_GRID As DataRow In Me.m_DT_Ticket_Shape_Vertices.Rows
			Me.HELPER_GetPoints(DR_GRID, Polypts)
		Next

		If (Polypts.Count > 0) Then
			nCols = 0
			nRows = 0
			szOut.Append("Polygon :")
			For Each pt As PolyMap.MapPoint In Polypts
				Dim szLatitude As String
				Dim szLongitude As String
				Dim szLatLon As String
				Dim nOffset As Double

				' Coordinates are rounded to six decimals and printed as lat/long pairs, two per
				' line, for example " 38.123456/-85.654321 38.2.../-85.7...".
				nOffset = Math.Round(pt.Y, 6)
				szLatitude = nOffset.ToString("###.#####0")

				nOffset = Math.Round(pt.X, 6)
				szLongitude = nOffset.ToString("###.#####0")

				szLatLon = String.Format("{0}/{1}", szLatitude, szLongitude)

				' Continuation lines start with "        :" and the following space, so pairs line
				' up under those after "Polygon :".
				If (nCols = 0) And nRows > 0 Then szOut.Append("        :")

				szOut.Append(" ")
				szOut.Append(szLatLon)

				nCols += 1
				If (nCols = 2) Then
					nCols = 0
					nRows += 1
					szOut.Append(vbCrLf)
				End If
			Next

			' Same line-closing rule as the grid list. The whole polygon block, including the
			' label, is left out when no point passed the HELPER_GetPoints filter.
			If (nCols > 0) Or (nCols = 0) And (nRows = 0) Then szOut.Append(vbCrLf)
		End If

		szOut.Append(vbCrLf)

		szOut.Append("Members:")
		szOut.Append(vbCrLf)

		' nLines counts the members printed. An odd count means the left column is filled, so the
		' next entry gets a two-space gap and an even count ends the line.
		Dim nLines As Integer = 0

		Dim bFoundTier2 As Boolean = False
		For Each DR_MEMBER As DataRow In Me.m_DT_Ticket_Members.Rows
			bSel = CBool(DR_MEMBER("show"))
			If (bSel) Then
				Dim nMemberID As Integer = CInt(DR_MEMBER("member_id"))
				' A member ID that GET_MEMBER does not resolve is skipped without output. Tier-2
				' members are only flagged here so the Lbps pass can print them.
				Dim theMember As CMemberCode = theAppData.GET_MEMBER(nMemberID)
				If Not (theMember Is Nothing) Then
					If (Not theMember.m_bTier2) Then
						If (nLines Mod 2 = 1) Then szOut.Append("  ")
						szOut.AppendFormat("{0,-7:G}=", theMember.m_szMemberCode)
						' The name limit shrinks by however far the code runs past 7 characters; a
						' 9-character code allows 28 name characters. The pad below stays at 30,
						' so only names longer than the limit lose width.
						Dim nDesiredTextLimit As Integer = 30
						If (theMember.m_szMemberCode.Length > 7) Then
							nDesiredTextLimit = nDesiredTextLimit - (theMember.m_szMemberCode.Length - 7)
						End If

						Dim szMemberName As String = theMember.m_szName
						If (szMemberName.Length > nDesiredTextLimit) Then
							szMemberName = szMemberName.Substring(0, nDesiredTextLimit)
						End If

						szOut.AppendFormat("{0,-30:G}", szMemberName)
						nLines += 1
						If ((nLines Mod 2) = 0) Then szOut.Append(vbCrLf)
					Else : bFoundTier2 = True
					End If
				End If
			End If
		Next

		' This closes a row left half-filled by an odd member count.
		If (nLines Mod 2 = 1) Then szOut.Append(vbCrLf)
		szOut.Append(vbCrLf)

		' A second pass over the same rows prints only the tier-2 members under "Lbps:", in the
		' same two-column layout, with nLines reset so the columns start fresh.
		If (bFoundTier2) Then
			szOut.Append("Lbps:")
			szOut.Append(vbCrLf)
			nLines = 0
			For Each DR_MEMBER As DataRow In Me.m_DT_Ticket_Members.Rows
				bSel = CBool(DR_MEMBER("show"))
				If (bSel) Then
					Dim nCode As Integer = CInt(DR_MEMBER("member_id"))
					Dim theMember As CMemberCode = theAppData.GET_MEMBER(nCode)

					If Not (theMember Is Nothing) Then
						If (theMember.m_bTier2) Then
							If (nLines Mod 2 = 1) Then szOut.Append("  ")
							szOut.AppendFormat("{0,-7:G}=", theMember.m_szMemberCode)
							Dim nDesiredTextLimit As Integer = 30
							If (theMember.m_szMemberCode.Length > 7) Then
								nDesiredTextLimit = nDesiredTextLimit - (theMember.m_szMemberCode.Length - 7)
							End If

							Dim szMemberName As String = theMember.m_szName
							If (szMemberName.Length > nDesiredTextLimit) Then
								szMemberName = szMemberName.Substring(0, nDesiredTextLimit)
							End If

							szOut.AppendFormat("{0,-30:G}", szMemberName)
							nLines += 1
							If ((nLines Mod 2) = 0) Then szOut.Append(vbCrLf)
						End If
					End If
				End If
			Next
			If ((nLines Mod 2) = 1) Then szOut.Append(vbCrLf)
		End If

		szOut.Append(vbCrLf)

		Return szOut.ToString

	End Function
#End Region

	''' <summary>
	''' Reads the column pairs lat1/long1 through lat9/long9 of one vertex row and appends a
	''' MapPoint for each usable pair to thePoints, which the caller sees because ArrayList is a
	''' reference type. A pair is skipped if either value is DBNull, or unless latitude is above 0.5
	''' and longitude below -1, which also drops zero pairs.
	''' </summary>
	Private Sub HELPER_GetPoints(ByRef DR As DataRow, ByVal thePoints As ArrayList)
		For nIndex As Integer = 1 To 9
			Dim dLatitude As Double
			Dim dLongitude As Double
			Dim thePoint As PolyMap.MapPoint
			Dim szLatColumn As String = String.Format("lat{0}", nIndex)
			Dim szLonColumn As String = String.Format("long{0}", nIndex)
			If Not IsDBNull(DR(szLatColumn)) AndAlso Not IsDBNull(DR(szLonColumn)) Then
				dLatitude = CDbl(DR(szLatColumn))
				dLongitude = CDbl(DR(szLonColumn))
				If (dLatitude > 0.5) And (dLongitude < -1) Then
					' X takes the longitude and Y the latitude, matching how the formatter prints
					' pt.Y before pt.X.
					thePoint = New PolyMap.MapPoint(dLongitude, dLatitude, "")
					thePoints.Add(thePoint)
				End If
			End If
		Next
	End Sub

End Class
