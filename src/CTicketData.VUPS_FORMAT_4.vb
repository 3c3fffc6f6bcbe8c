' Builds a fixed-layout plain-text ticket report in one StringBuilder and returns it as a string.
' The ticket fields come from the first row of m_DT_Ticket. Grid and member lists come from
' m_DT_Ticket_Polygons and m_DT_Ticket_Members, and only rows whose "show" column is true are
' listed. When bShowDetailData is set, audit tables for members, polygons, verifies, responses and
' updates are appended; the delivery table is added when either flag is set. The polygon and
' member tables are read without Nothing checks, so both must already hold tables before the call,
' while the other tables are skipped when Nothing or empty.
Imports System.Text

Partial Public Class CTicketData

  ''' <summary>
  ''' theAppData is used for two lookups: the ticket type description in the first line and the
  ''' member group codes in the member list.
  ''' </summary>
  Private Function GetFormattedTicket_VUPS_FORMAT_4(ByRef theAppData As AppData, _
                                                    ByVal bShowDetailData As Boolean, _
                                                    ByVal bShowDeliveries As Boolean) As String

    Dim DR_Ticket As Data.DataRow
    Dim DR_Member As Data.DataRow
    Dim DR_Polygon As Data.DataRow
    Dim DR_Area As Data.DataRow
    Dim DR_Verify As Data.DataRow
    Dim DR_Response As Data.DataRow
    Dim DR_Update As Data.DataRow

    Dim bEMERGENCY As Boolean
    Dim bMEET As Boolean
    Dim bPERMIT As Boolean
    Dim bFirstTimeCaller As Boolean

    Dim sbHeader As New Text.StringBuilder(8192)
    Dim sbField As Text.StringBuilder
    Dim sTemp As String
    Dim sTransmitTime As Date
    Dim sCallTime As Date
    Dim sDueTime As Date
    Dim sUpdateTime As Date
    Dim sExpiresTime As Date
    Dim sMeetTime As Date
    Dim sOriginalTicket As String
    Dim sOriginalTime As Date
    Dim sOriginalOperator As String
    Dim sTransmitOperator As String
    Dim sState As String
    Dim sCounty As String
    Dim sPlace As String
    Dim sSubdivision As String
    Dim sLot As String
    Dim sAddressFROM As String
    Dim sAddressTO As String
    Dim sAddress As String
    Dim sStreet As String
    Dim sCROSS1 As String
    Dim sCROSS2 As String
    Dim sWorkType As String
    Dim sWorkFor As String
    Dim sExcavationArea As String
    Dim sInstructions As String
    Dim sMapReference As String
    Dim sLocation As String
    Dim sPermitNumber As String
    Dim sWhitelined As String
    Dim sBlasting As String
    Dim sBoring As String
    Dim sCompanyName As String
    Dim sCallerType As String
    Dim sCompanyAddress As String
    Dim sCompanyCity As String
    Dim sCompanyState As String
    Dim sCompanyZip As String
    Dim sCompanyPhone As String
    Dim sCompanyExtension As String
    Dim sContactName As String
    Dim sContactPhone As String
    Dim sContactPhoneExt As String
    Dim sEmail As String
    Dim sCallerFax As String
    Dim sCallerFaxExt As String
    Dim sFieldContact As String
    Dim sFieldContactPhone As String
    Dim sFieldContactPhoneExt As String
    Dim sFieldContactPager As String
    Dim sFieldContactPagerExt As String
    Dim sFirstTimeCaller As String
    Dim sTemplate As String
    Dim sTicket As String
    Dim sType As String
    Dim sPriority As String
    Dim sLookup As String
    Dim sCategory As String
    Dim sCallerLatitude As String
    Dim sCallerLongitude As String
    Dim sLicenseNumber As String
    Dim sReference As String

    Dim nValue As Integer
    Dim nCount As Integer
    Dim nIndex As Integer
    Dim sValue As String
    Dim sNameIndex As String
    Dim sItem As String
    Dim bSupress As Boolean

    ' Only the first ticket row is read; an empty m_DT_Ticket makes Rows(0) throw before any text
    ' is built.
    DR_Ticket = m_DT_Ticket.Rows(0)

    ' Placeholders: {0} is the lowercased first character of the ticket text, {1} the transmit
    ' timestamp, {2} the ticket padded to 14 characters and {3} the type description. For ticket
    ' 9809249 with revision 000, {2} is "9809249-000" (11 characters) plus 3 spaces, and {0} is
    ' "9".
    sTemplate = "MBRCOD 00001 VUPS{0} {1} {2,-14:G}          {3}"
    sTicket = String.Format("{0}-{1}", DR_Ticket("ticket"), DR_Ticket("revision"))
    ' Columns assigned directly, with no ToString, are converted implicitly to String, Date or
    ' Boolean, so a DBNull there raises a cast error. Columns read through ToString.Trim turn
    ' DBNull into an empty string, and the later Length checks treat that as an absent value.
    sTransmitTime = DR_Ticket("completed")
    sType = DR_Ticket("type")
    sPriority = DR_Ticket("priority")
    sLookup = DR_Ticket("lookup")
    sCategory = DR_Ticket("category")
    bMEET = DR_Ticket("meet")
    sTransmitOperator = DR_Ticket("account")
    sCallTime = DR_Ticket("started")
    sDueTime = DR_Ticket("response_due")
    ' The update and expiry dates are only printed when their year is after 1980; see the checks
    ' further down.
    sUpdateTime = DR_Ticket("replace_by_date")
    sExpiresTime = DR_Ticket("expires")
    sMeetTime = DR_Ticket("meet_date")
    sOriginalTicket = DR_Ticket("original_ticket").ToString.Trim
    sOriginalTime = DR_Ticket("original_date")
    sOriginalOperator = DR_Ticket("original_account")

    sState = DR_Ticket("state")
    sCounty = DR_Ticket("county")
    sPlace = DR_Ticket("place")
    sSubdivision = DR_Ticket("subdivision").ToString.Trim
    sLot = DR_Ticket("lot").ToString.Trim
    sAddressFROM = DR_Ticket("st_from_address").ToString.Trim
    sAddressTO = DR_Ticket("st_to_address").ToString.Trim
    ' Filled in after the from/to address comparison below.
    sAddress = ""
    sStreet = DR_Ticket("street")
    sCROSS1 = DR_Ticket("cross1").ToString.Trim
    sCROSS2 = DR_Ticket("cross2").ToString.Trim

    sWorkType = DR_Ticket("work_type")
    sWorkFor = DR_Ticket("done_for")
    sCallerLatitude = DR_Ticket("latitude").ToString.Trim
    sCallerLongitude = DR_Ticket("longitude").ToString.Trim
    sLocation = DR_Ticket("location").ToString.Trim
    sInstructions = ""

    bPERMIT = DR_Ticket("permit")

    ' The three work flags default to "N" and are switched to "Y" only by their true row columns
    ' below.
    sWhitelined = "N"
    sBlasting = "N"
    sBoring = "N"

    sCompanyName = DR_Ticket("name")
    sCallerType = DR_Ticket("caller_type")
    sCompanyAddress = DR_Ticket("address1")
    sFirstTimeCaller = "N"
    sCompanyCity = DR_Ticket("city")
    sCompanyState = DR_Ticket("cstate")
    sCompanyZip = DR_Ticket("zip")
    sCompanyPhone = DR_Ticket("phone")
    sCompanyExtension = DR_Ticket("phone_ext")
    sContactName = DR_Ticket("caller")
    sContactPhone = DR_Ticket("caller_phone")
    sContactPhoneExt = DR_Ticket("caller_phone_ext")
    sEmail = DR_Ticket("email")
    sCallerFax = DR_Ticket("fax")
    sCallerFaxExt = DR_Ticket("fax_ext")
    sFieldContact = DR_Ticket("contact").ToString.Trim
    sFieldContactPhone = DR_Ticket("contact_phone")
    sFieldContactPhoneExt = DR_Ticket("contact_phone_ext")
    sFieldContactPager = DR_Ticket("pager")
    sFieldContactPagerExt = DR_Ticket("pager_ext")

    sMapReference = DR_Ticket("map_reference")
    sReference = DR_Ticket("reference")
    sbField = New Text.StringBuilder(80)

    bEMERGENCY = DR_Ticket("emergency")
    nValue = 1
    nCount = 0

    bFirstTimeCaller = DR_Ticket("first_time_caller")
    If bFirstTimeCaller Then sFirstTimeCaller = "Y"

    If DR_Ticket("white_paint") Then sWhitelined = "Y"
    If DR_Ticket("blasting") Then sBlasting = "Y"
    If DR_Ticket("boring") Then sBoring = "Y"

    ' Remarks are read only when not DBNull; otherwise the Instructions line prints an empty
    ' wrapped block.
    If Not IsDBNull(DR_Ticket("remarks")) Then sInstructions = DR_Ticket("remarks").ToString.Trim
    ' Equal from/to numbers print once; different ones print as a range. From "1846" and to "1848"
    ' gives "1846-1848", and both empty gives "".
    If sAddressFROM = sAddressTO Then sAddress = sAddressFROM Else sAddress = String.Format("{0}-{1}", sAddressFROM, sAddressTO)

    ' sTicket always contains the hyphen, so Substring(0, 1) always finds a character. If the
    ' ticket column is empty, that character is the hyphen itself. The timestamp here uses a
    ' 24-hour clock (HH), while the date lines below use 12-hour time with AM/PM.
    sbHeader.AppendFormat(sTemplate, _
                          sTicket.Substring(0, 1).ToLower, _
                          sTransmitTime.ToString("MM/dd/yy HH:mm:ss"), _
                          sTicket, theAppData.GetTicketTypeDescription(sType) _
                          )
    sbHeader.Append(vbNewLine)

    '  MBRCOD 00001 VUPSG 09/22/98 10:12:34  9809249-000  LOC

    sbHeader.Append(vbNewLine)

    ' Type, lookup, priority and category are each padded to 4 characters. Longer values are not
    ' cut, so they push the later columns right.
    sbHeader.AppendFormat("Ticket No:  {0,-14:G}                        {1,-4:G} {2,-4:G} {3,-4:G} {4,-4:G}", _
                          sTicket, _
                          sType, _
                          sLookup, _
                          sPriority, _
                          sCategory _
                         )
    ' The MEET marker goes on the same line as the ticket codes, before the line break.
    If bMEET Then sbHeader.Append(" MEET")

    sbHeader.Append(vbNewLine)

    sbHeader.AppendFormat("Transmit        Date: {0}   Time: {1}   Op: {2}", sTransmitTime.ToString("MM/dd/yy"), sTransmitTime.ToString("hh:mm tt"), sTransmitOperator)
    sbHeader.Append(vbNewLine)

    sbHeader.AppendFormat("Call            Date: {0}   Time: {1}", sCallTime.ToString("MM/dd/yy"), sCallTime.ToString("hh:mm tt"))
    sbHeader.Append(vbNewLine)

    sbHeader.AppendFormat("Due By          Date: {0}   Time: {1}", sDueTime.ToString("MM/dd/yy"), sDueTime.ToString("hh:mm tt"))
    sbHeader.Append(vbNewLine)

    ' A year of 1980 or earlier, including the default DateTime year 1, counts as unset. The
    ' blank-field line is still written, so the line always appears.
    If sUpdateTime.Year > 1980 Then
      sbHeader.AppendFormat("Update By       Date: {0}   Time: {1}", sUpdateTime.ToString("MM/dd/yy"), sUpdateTime.ToString("hh:mm tt"))
      sbHeader.Append(vbNewLine)
    Else
      sbHeader.Append("Update By       Date:            Time:         ")
      sbHeader.Append(vbNewLine)
    End If

    If sExpiresTime.Year > 1980 Then
      sbHeader.AppendFormat("Expires         Date: {0}   Time: {1}", sExpiresTime.ToString("MM/dd/yy"), sExpiresTime.ToString("hh:mm tt"))
      sbHeader.Append(vbNewLine)
    Else
      sbHeader.Append("Expires         Date:            Time:         ")
      sbHeader.Append(vbNewLine)
    End If

    ' The meet date is always read from the row, but its line appears only for meet tickets.
    If bMEET Then
      sbHeader.AppendFormat("Meet            Date: {0}   Time: {1}", sMeetTime.ToString("MM/dd/yy"), sMeetTime.ToString("hh:mm tt"))
      sbHeader.Append(vbNewLine)
    End If

    sbHeader.AppendFormat("Old Tkt No: {0}", sOriginalTicket)
    sbHeader.Append(vbNewLine)

    sbHeader.AppendFormat("Original Call   Date: {0}   Time: {1}   Op: {2}", sOriginalTime.ToString("MM/dd/yy"), sOriginalTime.ToString("hh:mm tt"), sOriginalOperator)
    sbHeader.Append(vbNewLine)
    sbHeader.Append(vbNewLine)

    ' City/Co:JEFFERSON PARISH       Place:ESTELLE SUBDIVISION            State:LA

    sbHeader.AppendFormat("City/Co:{0,-21:G} Place:{1,-35:G} State:{2}", sCounty, sPlace, sState)
    ' Negative alignments in these format strings pad on the right but never truncate. A county
    ' longer than 21 characters shifts Place and State to the right.
    sbHeader.Append(vbNewLine)

    ' Subdivision: PARK ESTELLE      UNIT A-6        Lot: 1846 - 1848

    If sSubdivision.Length > 0 Or sLot.Length > 0 Then
      ' Printed when either subdivision or lot is non-empty. The other field then shows as blank,
      ' because both were trimmed to "" when DBNull.
      sbHeader.AppendFormat("Subdivision: {0,-40:G}  Lot: {1}", sSubdivision, sLot)
      sbHeader.Append(vbNewLine)
    End If

    ' The address is padded to 11. "1846-1848" (9 characters) gets 2 pad spaces plus the 6 literal
    ' spaces before "Street:".
    sbHeader.AppendFormat("Address:     {0,-11:G}      Street: {1}", sAddress, sStreet)
    sbHeader.Append(vbNewLine)

    ' Each cross street gets its own line only when it has text after trimming.
    If sCROSS1.Length > 0 Then
      sbHeader.AppendFormat("Cross 1:     {0}", sCROSS1)
      sbHeader.Append(vbNewLine)
    End If

    If sCROSS2.Length > 0 Then
      sbHeader.AppendFormat("Cross 2:     {0}", sCROSS2)
      sbHeader.Append(vbNewLine)
    End If

    sbHeader.Append(vbNewLine)

    ' Type of Work:   REPAIR OF EXISTING FACILITIES

    sbHeader.AppendFormat("Type of Work:   {0}", sWorkType)
    sbHeader.Append(vbNewLine)

    sbHeader.AppendFormat("Work Done For:  {0}", sWorkFor)
    sbHeader.Append(vbNewLine)

    ' Excavation area

    sbHeader.Append("Excavation area:")
    ' DOWRAP receives a width of 64 and a 16-space string, the same width as the 16-character
    ' "Excavation area:" and "Instructions:   " labels that come before it.
    sbHeader.Append(DOWRAP(sLocation, 64, "                "))
    sbHeader.Append(vbNewLine)
    sbHeader.Append("Instructions:   ")
    sbHeader.Append(DOWRAP(sInstructions, 64, "                "))
    sbHeader.Append(vbNewLine)

    ' One line is written when either coordinate is present; a missing one prints as empty around
    ' the slash.
    If sCallerLatitude.Length > 0 Or sCallerLongitude.Length > 0 Then
      sbHeader.AppendFormat("Caller Lat/Long:{0}/{1}", sCallerLatitude, sCallerLongitude)
      sbHeader.Append(vbNewLine)
    End If

    ' Lic: 245273     Permit: 1914456

    If bPERMIT Then
      ' The license and permit columns are read only for permit tickets, so they are never
      ' converted for other tickets.
      sLicenseNumber = DR_Ticket("license_no")
      sPermitNumber = DR_Ticket("permit_number")
      sbHeader.AppendFormat("Lic: {0,-10:G} Permit: {1}", sLicenseNumber, sPermitNumber)
      sbHeader.Append(vbNewLine)
    End If

    ' The work order line is written only for a non-empty reference.
    If sReference.Length > 0 Then sbHeader.Append("Excavator's WO #: " & sReference & vbNewLine)

    sbHeader.Append(vbNewLine)

    ' Whitelined: N   Blasting: N   Boring: N

    sbHeader.AppendFormat("Whitelined: {0}   Blasting: {1}   Boring: {2}", sWhitelined, sBlasting, sBoring)
    ' The doubled line break separates the work block from the company block.
    sbHeader.Append(vbNewLine)
    sbHeader.Append(vbNewLine)

    ' The company name and address are padded to 40, so "Type:" and "First Time:" line up when the
    ' names are 40 characters or shorter.
    sbHeader.AppendFormat("Company:        {0,-40:G}  Type: {1}", sCompanyName, sCallerType)
    sbHeader.Append(vbNewLine)

    sbHeader.AppendFormat("Co. Address:    {0,-40:G}  First Time: {1}", sCompanyAddress, sFirstTimeCaller)
    sbHeader.Append(vbNewLine)

    sbHeader.AppendFormat("City:           {0,-30:G}  State:{1}  Zip:{2}", sCompanyCity, sCompanyState, sCompanyZip)
    sbHeader.Append(vbNewLine)

    ' Phone numbers go through HelperFunc.FormatPhone, and an extension is appended only when
    ' non-empty.
    sbHeader.AppendFormat("Company Phone:  {0}", HelperFunc.FormatPhone(sCompanyPhone))
    If sCompanyExtension.Length > 0 Then sbHeader.AppendFormat(" Ext:{0}", sCompanyExtension)
    sbHeader.Append(vbNewLine)

    ' The formatted contact phone is padded to 12, so an extension suffix starts at a fixed column
    ' for phones up to that length.
    sbHeader.AppendFormat("Contact Name:   {0,-27:G} Contact Phone:{1,-12:G}", sContactName, HelperFunc.FormatPhone(sContactPhone))
    If sContactPhoneExt.Length > 0 Then sbHeader.AppendFormat(" Ext:{0}", sContactPhoneExt)
    sbHeader.Append(vbNewLine)

    If sEmail.Length > 0 Then
      sbHeader.AppendFormat("Email:          {0}", sEmail)
      sbHeader.Append(vbNewLine)
    End If

    ' The fax line, with its optional extension, appears only when a fax number exists.
    If sCallerFax.Length > 0 Then
      sbHeader.AppendFormat("Contact Fax:    {0,-12:G}", HelperFunc.FormatPhone(sCallerFax))
      If sCallerFaxExt.Length > 0 Then sbHeader.AppendFormat(" Ext:{0}", sCallerFaxExt)
      sbHeader.Append(vbNewLine)
    End If

    If sFieldContact.Length > 0 Then
      sbHeader.AppendFormat("Field Contact:  {0}", sFieldContact)
      sbHeader.Append(vbNewLine)
    End If

    ' One combined line is printed when either the phone or the pager exists. Both extension slots
    ' are always printed, padded, even when empty.
    If sFieldContactPhone.Length > 0 Or sFieldContactPager.Length > 0 Then

      sbHeader.AppendFormat("Fld. Contact Phone:{0,-12:G} Ext:{1,-5:G}  Pager:{2,-12:G} Ext:{3}", _
                            HelperFunc.FormatPhone(sFieldContactPhone), _
                            sFieldContactPhoneExt, _
                            HelperFunc.FormatPhone(sFieldContactPager), _
                            sFieldContactPagerExt _
                           )
      sbHeader.Append(vbNewLine)
    End If

    ' Mapbook:  N/A

    sbHeader.Append(vbNewLine)
    ' The map reference prints as stored, with no check for empty.
    sbHeader.AppendFormat("Mapbook:  {0}", sMapReference)
    sbHeader.Append(vbNewLine)

    ' Grids:    0802A   0802C   0803B   7803B   8401D   0802B   0803D   0903A 

    sbHeader.Append("Grids:    ")

    ' bSupress holds the row's "show" value, and only rows where it is true are listed. nCount
    ' counts the grids on the current line; it is 0 here from its earlier initialization. The wrap
    ' check runs before each append, so 9 shown grids give lines of 4, 4 and 1, and exactly 8
    ' gives no trailing empty "Grids:" line. With no shown grids, a lone "Grids:    " label
    ' remains.
    For Each DR_Polygon In m_DT_Ticket_Polygons.Rows
      bSupress = DR_Polygon("show")
      If bSupress Then
        If nCount = 4 Then
          sbHeader.Append(vbNewLine)
          sbHeader.Append("Grids:    ")
          nCount = 0
        End If

        sNameIndex = DR_Polygon("name")

        ' Each grid takes 14 characters: the name padded to 13 plus a space. Names longer than 13
        ' characters widen their slot.
        sbHeader.AppendFormat("{0,-13:G}", sNameIndex)
        sbHeader.Append(" ")
        nCount = nCount + 1
      End If
    Next
    sbHeader.Append(vbNewLine)
    sbHeader.Append(vbNewLine)

    ' Members:

    sbHeader.Append("Members:")
    sbHeader.Append(vbNewLine)

    ' nCount is reused as the column index (0 = left, 1 = right) for the two-per-line member list.
    nCount = 0
    For Each DR_Area In m_DT_Ticket_Members.Rows
      bSupress = DR_Area("show")
      If bSupress Then
        ' Each entry is the code padded to at least 7 characters, then "= ", then a description
        ' cut to 25 characters.
        sItem = DR_Area("code").ToString.Trim
        sTemp = sItem
        If sTemp.Length < 7 Then sTemp = sTemp.PadRight(7)
        sbHeader.Append(sTemp)
        sbHeader.Append("= ")
        sTemp = DR_Area("description").ToString.Trim
        If sTemp.Length > 25 Then sTemp = sTemp.Substring(0, 25)
        sValue = ""
        ' A description that is 25 characters or longer, whether or not it was cut, gets no group
        ' suffix, and then no group lookup is made.
        If sTemp.Length < 25 Then
          sValue = theAppData.GET_MEMBER_GROUP_CODE(sItem)
          ' With no group code, the first three characters of the member code are used. A code
          ' shorter than three characters is used whole.
          If sValue.Length = 0 Then sValue = sItem.Substring(0, Math.Min(3, sItem.Length))
          sTemp = String.Format("{0} ({1})", sTemp, sValue)
        End If
        ' Left entries are padded to 39, so with a 7-character code the right entry starts at
        ' column 48. Longer codes shift it.
        If nCount = 0 Then sTemp = sTemp.PadRight(39)
        sbHeader.Append(sTemp)
        If nCount = 1 Then sbHeader.Append(vbNewLine)
        ' Mod 2 toggles nCount between 0 and 1, and the newline was written after each right-hand
        ' entry.
        nCount = (nCount + 1) Mod 2
      End If
    Next

    ' An odd number of shown members leaves the last line open; this closes it.
    If nCount = 1 Then
      sbHeader.Append(vbNewLine)
    End If

    sbHeader.Append(vbNewLine)
    sbHeader.Append(vbNewLine)

    ' The detail table lists every member row, shown or not. Act prints "N" when rem_inactive is
    ' true. Each rule column prints "A" for its add flag and "R" for its remove flag, padded to 4:
    ' both set gives "AR  ", only remove gives " R  ", neither gives four spaces. The contractor
    ' column has only a remove flag.
    If bShowDetailData AndAlso m_DT_Ticket_Members.Rows.Count > 0 Then

      sbHeader.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Shp Opr Sty Ctr" & vbNewLine)
      sbHeader.Append("============================================================================" & vbNewLine)

      For Each DR_Area In m_DT_Ticket_Members.Rows

        sTemp = DR_Area("name")
        ' Names longer than 25 characters are cut so the flag columns stay aligned.
        If sTemp.Length > 25 Then sTemp = sTemp.Substring(0, 25)

        sbHeader.Append(DR_Area("code").PadRight(10) & " " & _
                        sTemp.PadRight(25) & " " & _
                        IIf(DR_Area("rem_inactive"), "N", "Y") & "   " & _
                        IIf(DR_Area("show"), "Y", "N") & "   " & _
                        IIf(DR_Area("deliver"), "Y", "N") & "   " _
                       )
        sbHeader.Append((IIf(DR_Area("add_county"), "A", " ") & IIf(DR_Area("rem_county"), "R", " ")).padright(4))
        sbHeader.Append((IIf(DR_Area("add_place"), "A", " ") & IIf(DR_Area("rem_place"), "R", " ")).padright(4))
        sbHeader.Append((IIf(DR_Area("add_polygon"), "A", " ") & IIf(DR_Area("rem_polygon"), "R", " ")).padright(4))
        sbHeader.Append((IIf(DR_Area("add_street"), "A", " ") & IIf(DR_Area("rem_street"), "R", " ")).padright(4))
        sbHeader.Append((IIf(DR_Area("add_operator"), "A", " ") & IIf(DR_Area("rem_operator"), "R", " ")).padright(4))
        sbHeader.Append((IIf(DR_Area("add_strategy"), "A", " ") & IIf(DR_Area("rem_strategy"), "R", " ")).padright(4))
        sbHeader.Append(IIf(DR_Area("rem_contractor"), "R", " ").padright(4) & vbNewLine)
      Next
      sbHeader.Append(vbNewLine)
    End If

    ' Deliveries print under either flag, but only when the table exists and has rows. Names are
    ' cut to 30 characters, and the delivery time uses the 4-digit-year, 12-hour format.
    If (bShowDetailData Or bShowDeliveries) AndAlso Not (m_DT_Ticket_Deliveries Is Nothing) AndAlso m_DT_Ticket_Deliveries.Rows.Count > 0 Then
      sbHeader.Append("Member     Name                           Delivered              Seq#  Type SID" & vbNewLine)
      sbHeader.Append("===============================================================================" & vbNewLine)
      For Each DR_Area In m_DT_Ticket_Deliveries.Rows
        sTemp = DR_Area("name")
        If sTemp.Length > 30 Then sTemp = sTemp.Substring(0, 30)
        sbHeader.Append(DR_Area("code").ToString.PadRight(10) & " " & _
                        sTemp.PadRight(30) & " " & _
                        Format(DR_Area("delivered"), "MM/dd/yyyy hh:mm:ss tt") & " " & _
                        DR_Area("sequence").ToString.PadRight(5) & " " & _
                        DR_Area("destination_type").ToString.PadRight(4) & " " & _
                        DR_Area("sys_id") & vbNewLine _
                       )

      Next
      sbHeader.Append(vbNewLine)
    End If

    ' Each detail table below is skipped when it is Nothing or empty, so any of them may be
    ' absent.
    If bShowDetailData Then

      If Not m_DT_Ticket_Polygons Is Nothing Then
        If m_DT_Ticket_Polygons.Rows.Count > 0 Then
          ' This lists every polygon row, including ones whose show flag kept them out of the
          ' Grids lines above.
          sbHeader.Append("Grid             Polygon   Show Add" & vbNewLine)
          sbHeader.Append("===================================" & vbNewLine)
          For Each DR_Polygon In m_DT_Ticket_Polygons.Rows
            sbHeader.Append(CStr(DR_Polygon("name")).PadRight(16) & " " & _
                            DR_Polygon("polygon").ToString.PadRight(9) & " " & _
                            IIf(DR_Polygon("show"), "Y", "N") & "    " & _
                            IIf(DR_Polygon("add_operator"), "Y", "N") & vbNewLine _
                           )
          Next
          sbHeader.Append(vbNewLine)
        End If
      End If

      ' The verify table is printed here in a compact form, with "type" shown as Y/N. The same
      ' table is printed again in a wider layout further down, so it appears twice whenever it has
      ' rows.
      If Not m_DT_Ticket_Verifies Is Nothing Then
        If m_DT_Ticket_Verifies.Rows.Count > 0 Then
          sbHeader.Append("Verified Ticket Rev Type Account" & vbNewLine)
          sbHeader.Append("==================================================" & vbNewLine)
          For Each DR_Verify In m_DT_Ticket_Verifies.Rows
            sbHeader.Append(Format(DR_Verify("verified"), "MM/dd/yyyy hh:mm:ss tt") & " " & _
                            DR_Verify("ticket").ToString.PadRight(10) & " " & _
                            DR_Verify("revision").ToString.PadRight(3) & " " & _
                            IIf(DR_Verify("type"), " Y ", " N ") & " " & _
                            DR_Verify("account") & vbNewLine _
                           )
          Next
          sbHeader.Append(vbNewLine)
        End If
      End If

      If Not m_DT_Ticket_Responses Is Nothing Then
        If m_DT_Ticket_Responses.Rows.Count > 0 Then
          ' The responded time is always printed. The scheduled time may be DBNull, and then 25
          ' spaces replace the 22-character timestamp plus its 3 trailing spaces, keeping SysID in
          ' the same column.
          sbHeader.Append("Member        Response   Responded               Scheduled              SysID")
          sbHeader.Append(vbNewLine)
          sbHeader.Append("=============================================================================")
          sbHeader.Append(vbNewLine)

          Dim sResponse As String
          Dim dtmResponded As DateTime

          For Each DR_Response In m_DT_Ticket_Responses.Rows
            sResponse = DR_Response("response")
            sbHeader.Append(CStr(DR_Response("code")).PadRight(14))
            sbHeader.Append(sResponse.PadRight(11))
            ' dtmResponded is reused to hold the scheduled time before it is formatted.
            dtmResponded = DR_Response("responded")
            sbHeader.Append(dtmResponded.ToString("MM/dd/yyyy hh:mm:ss tt"))
            sbHeader.Append("  ")
            If Not IsDBNull(DR_Response("scheduled")) Then
              dtmResponded = DR_Response("scheduled")
              sbHeader.Append(dtmResponded.ToString("MM/dd/yyyy hh:mm:ss tt"))
              sbHeader.Append("   ")
            Else
              sbHeader.Append("                         ")
            End If
            sbHeader.Append(CStr(DR_Response("sys_id")))

            sbHeader.Append(vbNewLine)
          Next
          sbHeader.Append(vbNewLine)
        End If
      End If

      If Not m_DT_Ticket_Updates Is Nothing Then
        If m_DT_Ticket_Updates.Rows.Count > 0 Then
          sbHeader.Append("Updated                   Ticket    ")
          sbHeader.Append(vbNewLine)
          sbHeader.Append("=====================================")
          sbHeader.Append(vbNewLine)
          For Each DR_Update In m_DT_Ticket_Updates.Rows
            ' The update time is padded to 25 so the new ticket number starts under the "Ticket"
            ' heading.
            sbHeader.Append(CDate(DR_Update("updated")).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(25))
            sbHeader.Append(CStr(DR_Update("new_ticket")))
            sbHeader.Append(vbNewLine)
          Next
          sbHeader.Append(vbNewLine)
        End If
      End If

      If Not m_DT_Ticket_Verifies Is Nothing Then
        If m_DT_Ticket_Verifies.Rows.Count > 0 Then
          sbHeader.Append("Verified                Ticket        Rev  Account")
          sbHeader.Append(vbNewLine)
          sbHeader.Append("==========================================================")
          sbHeader.Append(vbNewLine)
          For Each DR_Verify In m_DT_Ticket_Verifies.Rows
            ' These columns are padded to 22, 12 and 3 with two-space gaps between them, matching
            ' the headings above.
            sbHeader.Append(CDate(DR_Verify("verified")).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(22))
            sbHeader.Append("  ")
            sbHeader.Append(CStr(DR_Verify("ticket")).PadRight(12))
            sbHeader.Append("  ")
            sbHeader.Append(CStr(DR_Verify("revision")).PadRight(3))
            sbHeader.Append("  ")
            sbHeader.Append(CStr(DR_Verify("account")))
            sbHeader.Append(vbNewLine)
          Next
          sbHeader.Append(vbNewLine)
        End If
      End If

    End If

    ' Assigning to the function name sets the return value, which is the whole report built so
    ' far.
    GetFormattedTicket_VUPS_FORMAT_4 = sbHeader.ToString

  End Function

End Class
