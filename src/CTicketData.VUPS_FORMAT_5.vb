' Builds a plain-text printout of one ticket from the class's ticket tables and returns it as a
' single string. The main row comes from m_DT_Ticket, with polygon rows feeding the Grids lines
' and member rows feeding the two-column member list. The two flags add optional trailing tables.
' bShowDetailData adds member flags, polygons, verifies, responses and updates, and either flag
' adds deliveries. Each line is appended to one StringBuilder in a fixed top-to-bottom order and
' closed with vbNewLine. theAppData is consulted only to look up member group codes.
Imports System.Text

Partial Public Class CTicketData

    ''' <summary>Returns the ticket formatted as fixed width text of 80 columns</summary>
    Private Function GetFormattedTicket_VUPS_FORMAT_5(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean, ByVal bShowDeliveries As Boolean) As String
        ' dr holds the single ticket row that every header and caller field below is read from.
        Dim dr As DataRow
        Dim bTmp As Boolean
        Dim strTmp As String
        ' The starting capacity of 8192 characters only sizes the buffer and does not limit the
        ' output, because the builder grows as needed.
        Dim t As StringBuilder = New StringBuilder(8192)
        Dim dBegin As Date
        Dim y As Integer
        Dim nCount As Integer

        ' Rows(0) requires m_DT_Ticket to hold at least one row. Any further rows are never read.
        dr = m_DT_Ticket.Rows(0)

        ' The completed time is kept in dBegin because both the header line and the closing Sent
        ' field print it.
        dBegin = dr.Item("completed")

        'line 1
        Dim strTicketNumberString As String = String.Format("{0}-{1}", dr.Item("ticket"), dr.Item("revision"))
        ' The header uses a 24-hour time with seconds. The detail lines below use a 12-hour clock
        ' instead.
        t.AppendFormat("MBRCDE 00001 VUPSa {0} {1} {2} {3} {4}", dBegin.ToString("MM/dd/yy HH:mm:ss"), strTicketNumberString, dr.Item("type"), dr.Item("priority"), dr.Item("lookup"))
        t.Append(vbNewLine)

        t.Append(vbNewLine)

        Dim dtStarted As Date = dr.Item("started")
        Dim strAccount As String = dr.Item("account")
        ' Operator accounts are cut to their first 4 characters, so "ABCDEF" prints as "ABCD".
        ' Shorter accounts print unchanged.
        If (strAccount.Length > 4) Then strAccount = strAccount.Substring(0, 4)
        Dim strTicket As String = CStr(dr.Item("ticket")).Trim
        ' {0,-10:G} left-aligns the trimmed ticket in 10 columns and only pads it, so a longer
        ' ticket pushes the rest of the line right. The "|" between minutes and the AM/PM
        ' designator is a literal that is then removed, so 2:15 PM on March 5, 2024 prints as
        ' "03/05/24 02:15PM".
        t.AppendFormat("Ticket : {0,-10:G} Rev: {1} Taken: {2} Oper: {3}", strTicket, dr.Item("revision"), dtStarted.ToString("MM/dd/yy hh:mm|tt").Replace("|", ""), strAccount)
        t.Append(vbNewLine)
        Dim strOriginalTicket As String = CStr(dr.Item("original_ticket")).Trim
        ' The Old Tkt line is written only when the original ticket number differs from the
        ' current one after both are trimmed.
        If (strOriginalTicket <> strTicket) Then
            Dim dtOriginalStarted As Date = dr.Item("original_date")
            Dim strOriginalAccount As String = dr.Item("original_account")
            If (strOriginalAccount.Length > 4) Then strOriginalAccount = strOriginalAccount.Substring(0, 4)
            t.AppendFormat("Old Tkt: {0,-19:G} Taken: {1} Oper: {2}", strOriginalTicket, dtOriginalStarted.ToString("MM/dd/yy hh:mm|tt").Replace("|", ""), strOriginalAccount)
        End If
        ' This newline is appended whether or not the Old Tkt text was written, so an unchanged
        ' ticket leaves a blank line here.
        t.Append(vbNewLine)
        t.AppendFormat("State: {0} Cnty: {1} Place: {2}", dr.Item("state"), dr.Item("county"), dr.Item("place"))
        t.Append(vbNewLine)

        Dim strSubdivision As String = CStr(dr.Item("subdivision")).Trim
        Dim strLot As String = CStr(dr.Item("lot")).Trim
        ' If a lot is present, both subdivision and lot are printed, even when the subdivision is
        ' empty. If only a subdivision is present, it is printed alone. If neither is present, no
        ' line is written.
        If strLot.Length > 0 Then
            t.AppendFormat("Subdivision: {0}  Lot: {1}", strSubdivision, strLot)
            t.Append(vbNewLine)
        ElseIf strSubdivision.Length > 0 Then
            t.AppendFormat("Subdivision: {0}", strSubdivision)
            t.Append(vbNewLine)
        End If

        t.Append(vbNewLine)

        Dim FromAddress As String = CStr(dr.Item("st_from_address")).Trim
        Dim ToAddress As String = CStr(dr.Item("st_to_address")).Trim
        Dim theAddress As String = ""
        ' Equal from and to numbers collapse to one value, such as "100". Different numbers form a
        ' range, such as "100-120". If both are empty, the address field prints blank.
        If FromAddress = ToAddress Then
            theAddress = FromAddress
        Else
            theAddress = String.Format("{0}-{1}", FromAddress, ToAddress)
        End If
        t.AppendFormat("Address :  {0}  Street: {1}", theAddress, dr.Item("street"))
        t.Append(vbNewLine)

        Dim strCross1 As String = CStr(dr.Item("cross1")).Trim
        Dim strCross2 As String = CStr(dr.Item("cross2")).Trim
        bTmp = dr.Item("intersection")
        ' Cross 2 is printed only inside the Cross 1 branch, so a second cross street without a
        ' first one is never shown.
        If (strCross1.Length > 0) Then
            t.AppendFormat("Cross 1 : {0}  Intersection: {1}", strCross1, IIf(bTmp, "Y", "N"))
            t.Append(vbNewLine)
            If (strCross2.Length > 0) Then
                t.AppendFormat("Cross 2 : {0}", strCross2)
                t.Append(vbNewLine)
            End If
        End If

        Dim bRailroad As Boolean = dr.Item("rr")
        If (bRailroad) Then
            Dim fromMarker As String = CStr(dr.Item("from_rr_marker")).Trim
            Dim toMarker As String = CStr(dr.Item("to_rr_marker")).Trim
            Dim theMarker As String = ""
            ' Mileposts follow the same collapse-or-range rule as the street address above.
            If fromMarker = toMarker Then
                theMarker = fromMarker
            Else
                theMarker = String.Format("{0}-{1}", fromMarker, toMarker)
            End If
            t.AppendFormat("Railroad: Y  Mileposts: {0}  RR sub: {1}", theMarker, dr.Item("rr_subdivision"))
            t.Append(vbNewLine)
        End If

        ' The white_paint, blasting and boring flags go through IIf, which evaluates both Y and N
        ' arguments. Only the truthiness of each field decides which letter is printed.
        t.AppendFormat("Lot side:  {0}  Whitelined: {1}  Blasting: {2}  Boring: {3}", dr.Item("side_of_lot"), IIf(dr.Item("white_paint"), "Y", "N"), IIf(dr.Item("blasting"), "Y", "N"), IIf(dr.Item("boring"), "Y", "N")) ' Lot side:   AA     Whitelined: Y  Blasting: N  Boring: Y
        t.Append(vbNewLine)

        Dim strLocation As String = CStr(dr.Item("location")).Trim
        t.Append("Location: ")
        ' The third argument to DOWRAP is ten characters wide, matching the width of the
        ' "Location: " label that precedes the first chunk.
        t.Append(DOWRAP(strLocation, 70, "        : "))
        t.Append(vbNewLine)

        Dim strInstruct As String = ""
        ' Remarks are the only main-row field checked for DBNull here. A null value becomes an
        ' empty instruction string.
        If Not IsDBNull(dr.Item("remarks")) Then
            strInstruct = CStr(dr.Item("remarks")).Trim
        End If
        ' Remarks that already begin with "CALLER MAP REF" print on the Instruct line itself.
        If strInstruct.StartsWith("CALLER MAP REF") Then
            t.Append("Instruct: ")
            t.Append(DOWRAP(strInstruct, 70, "        : "))
            t.Append(vbNewLine)
        Else
            ' Otherwise, a "(NONE)" placeholder takes the Instruct line and the remarks move to a
            ' continuation line. That continuation line is written even when the remarks are
            ' empty.
            t.Append("Instruct: CALLER MAP REF (NONE)")
            t.Append(vbNewLine)
            t.Append("        : ")
            t.Append(DOWRAP(strInstruct, 70, "        : "))
            t.Append(vbNewLine)
        End If

        t.AppendFormat("WorkType: {0}", dr.Item("work_type"))
        t.Append(vbNewLine)

        t.AppendFormat("Done for: {0}", dr.Item("done_for"))
        t.Append(vbNewLine)

        t.Append(vbNewLine)

        t.AppendFormat("Map book: {0}", dr.Item("map_reference"))
        t.Append(vbNewLine)

        Dim strLat As String = CStr(dr.Item("latitude")).Trim
        Dim strLon As String = CStr(dr.Item("longitude")).Trim
        ' Latitude and longitude print together, gated only on latitude being non-empty.
        If strLat.Length > 0 Then
            t.AppendFormat("Latitude: {0} Longitude: {1}", strLat, strLon)
            t.Append(vbNewLine)
        End If

        ' Only polygon rows whose show flag is set are listed. Each name is left-aligned to 13
        ' columns plus a space, four per line. The counter y resets whenever a new "Grids: " line
        ' starts, so five shown grids give one full line and a second line holding one name. If no
        ' rows are shown, a bare "Grids: " line is left. This loop reads m_DT_Ticket_Polygons
        ' without a Nothing check, so the table must exist.
        t.Append("Grids: ")
        nCount = 1
        y = 0
        For Each gridRow As DataRow In m_DT_Ticket_Polygons.Rows
            If gridRow.Item("show") Then
                If (y = 4) Then
                    t.Append(vbNewLine)
                    t.Append("Grids: ")
                    y = 0
                End If

                strTmp = gridRow.Item("name")
                t.AppendFormat("{0,-13:G}", strTmp)
                t.Append(" ")
                y = y + 1

            End If
        Next

        ' The first newline ends the last Grids line and the second leaves a blank line.
        t.Append(vbNewLine)
        t.Append(vbNewLine)

        Dim bEmergency As Boolean = dr.Item("emergency")
        ' The emergency line, with plan/design flag and license number, is omitted for
        ' non-emergency tickets.
        If (bEmergency) Then
            Dim bPlanDesign As Boolean = dr.Item("plan_design")
            t.AppendFormat("Emergency: Y  P&D: {0}  Lic: {1}", IIf(bPlanDesign, "Y", "N"), dr.Item("license_no"))
            t.Append(vbNewLine)
        End If

        Dim dtWorkDate As Date = dr.Item("work_date")
        Dim dtDueDate As Date = dr.Item("response_due")
        ' Work date and due date use the same pipe-removal trick as the Taken time, giving
        ' "hh:mmAM" with no space.
        t.AppendFormat("Work date: {0}  Due by   : {1}", dtWorkDate.ToString("MM/dd/yy hh:mm|tt").Replace("|", ""), dtDueDate.ToString("MM/dd/yy hh:mm|tt").Replace("|", ""))
        t.Append(vbNewLine)

        Dim bMeet As Boolean = dr.Item("meet")
        If (bMeet) Then
            Dim dtMeetDate As Date = dr.Item("meet_date")
            t.AppendFormat("Meet date: {0}", dtMeetDate.ToString("MM/dd/yy hh:mm|tt").Replace("|", ""))
            Dim dtEndDate As Date = dr.Item("project_end_date")
            ' A project end date prints only when its year is after 2000. Any earlier date, such
            ' as a placeholder default, is left off the meet line.
            If (dtEndDate.Year > 2000) Then
                t.AppendFormat("  Project ends: {0}", dtEndDate.ToString("MM/dd/yy"))
            End If
            t.Append(vbNewLine)
        End If

        Dim strType As String = dr.Item("type")
        Dim strPriority As String = dr.Item("priority")
        ' A ticket of type "3HRS" or priority "EMER" shows only the Sent time. Every other ticket
        ' also shows the expiration and update-by dates. The comparisons are exact and
        ' case-sensitive.
        If strType = "3HRS" Or strPriority = "EMER" Then
            t.AppendFormat("Sent: {0}", dBegin.ToString("MM/dd/yy hh:mm|tt").Replace("|", ""))
            t.Append(vbNewLine)
        Else
            Dim dtExpires As Date = dr.Item("expires")
            Dim dtReplaceBy As Date = dr.Item("replace_by_date")
            t.AppendFormat("Expires  : {0}  Update by: {1}  Sent: {2}", dtExpires.ToString("MM/dd/yy hh:mm|tt").Replace("|", ""), dtReplaceBy.ToString("MM/dd/yy hh:mm|tt").Replace("|", ""), dBegin.ToString("MM/dd/yy hh:mm|tt").Replace("|", ""))
            t.Append(vbNewLine)
        End If

        t.Append(vbNewLine)

        t.AppendFormat("Company : {0}  Type: {1}", dr.Item("name"), dr.Item("caller_type"))
        t.Append(vbNewLine)

        Dim strAddr1 As String = CStr(dr.Item("address1")).Trim
        Dim strPhone As String = CStr(dr.Item("phone")).Trim
        Dim strExt As String = CStr(dr.Item("phone_ext")).Trim
        ' Phone numbers pass through HELPER_FormatPhone. A company extension is appended after a
        ' single space, with no label.
        t.AppendFormat("Co addr : {0} Phone: {1}", strAddr1, HELPER_FormatPhone(strPhone))
        If strExt.Length > 0 Then
            t.Append(" " & strExt)
        End If
        t.Append(vbNewLine)

        Dim strAddr2 As String = CStr(dr.Item("address2")).Trim
        ' The second company address line appears only when non-empty after trimming.
        If strAddr2.Length > 0 Then
            t.AppendFormat("Co addr2: {0}", strAddr2)
            t.Append(vbNewLine)
        End If

        t.AppendFormat("City    : {0} State: {1} Zip: {2}", dr.Item("city"), dr.Item("cstate"), dr.Item("zip"))
        t.Append(vbNewLine)

        ' The caller phone is read without Trim, unlike the other phone fields, before it is
        ' formatted.
        Dim strCallerPhone As String = dr.Item("caller_phone")
        Dim strCallerExt As String = CStr(dr.Item("caller_phone_ext")).Trim
        t.AppendFormat("Caller  : {0} Phone: {1}", dr.Item("caller"), HELPER_FormatPhone(strCallerPhone))
        If strCallerExt.Length > 0 Then
            t.Append(" " & strCallerExt)
        End If
        t.Append(vbNewLine)
        Dim strEmail As String = CStr(dr.Item("email")).Trim
        t.AppendFormat("Call Back Time: {0}", dr.Item("best_time"))
        ' The email is added to the call-back line only when present. Otherwise, that line holds
        ' just the best time.
        If strEmail.Length > 0 Then
            t.AppendFormat("  Email: {0}", strEmail)
        End If
        t.Append(vbNewLine)

        Dim strContact As String = dr.Item("contact")
        ' The field contact block, including its phone and extension, is written only when the
        ' contact name is non-empty. The name is not trimmed, so a value of spaces still counts as
        ' present.
        If strContact.Length > 0 Then
            Dim strContactPhone As String = CStr(dr.Item("contact_phone")).Trim
            Dim strContactExt As String = CStr(dr.Item("contact_phone_ext")).Trim
            t.AppendFormat("Field contact : {0} Phone: {1}", strContact, HELPER_FormatPhone(strContactPhone))
            If strContactExt.Length > 0 Then
                t.Append(" " & strContactExt)
            End If
            t.Append(vbNewLine)
        End If

        Dim strFax As String = CStr(dr.Item("fax")).Trim
        Dim strFaxExt As String = CStr(dr.Item("fax_ext")).Trim
        ' Fax, pager and mobile each print only when their number is non-empty. Their extensions
        ' carry an " Ext: " label, unlike the company, caller and contact extensions.
        If strFax.Length > 0 Then
            t.AppendFormat("Fax     : {0}", HELPER_FormatPhone(strFax))
            If strFaxExt.Length > 0 Then
                t.AppendFormat(" Ext: {0}", strFaxExt)
            End If
            t.Append(vbNewLine)
        End If

        Dim strPager As String = CStr(dr.Item("pager")).Trim
        Dim strPagerExt As String = CStr(dr.Item("pager_ext")).Trim
        If strPager.Length > 0 Then
            t.AppendFormat("Pager   : {0}", HELPER_FormatPhone(strPager))
            If strPagerExt.Length > 0 Then
                t.AppendFormat(" Ext: {0}", strPagerExt)
            End If
            t.Append(vbNewLine)
        End If

        Dim strCell As String = CStr(dr.Item("cell")).Trim
        Dim strCellExt As String = CStr(dr.Item("cell_ext")).Trim
        If strCell.Length > 0 Then
            t.AppendFormat("Mobile  : {0}", HELPER_FormatPhone(strCell))
            If strCellExt.Length > 0 Then
                t.AppendFormat(" Ext: {0}", strCellExt)
            End If
            t.Append(vbNewLine)
        End If

        t.Append(vbNewLine)
        t.Append("Members:")
        t.Append(vbNewLine)

        ' y now tracks the column in the two-column member list: 0 for left and 1 for right.
        y = 0
        Dim strLn As StringBuilder = New StringBuilder(80)
        For Each gridRow As DataRow In m_DT_Ticket_Members.Rows
            ' Only members with show set appear in this summary list. The detail table further
            ' down lists every member row. This loop reads m_DT_Ticket_Members without a Nothing
            ' check, so that table must exist.
            If gridRow.Item("show") Then
                Dim strMemberCode As String = CStr(gridRow.Item("code")).Trim

                '2 columns
                strTmp = strMemberCode
                ' Codes shorter than 7 characters are padded to 7. Longer codes are kept whole and
                ' shift their entry right.
                If strTmp.Length < 7 Then
                    strTmp = strTmp.PadRight(7)
                End If
                t.Append(strTmp)
                t.Append("= ")
                strTmp = CStr(gridRow.Item("description")).Trim
                ' Descriptions are cut to 25 characters.
                If strTmp.Length > 25 Then
                    strTmp = strTmp.Substring(0, 25)
                End If

                Dim strGroupName As String = ""
                ' The group suffix is added only when the description is under 25 characters. A
                ' description that reaches the limit prints without it.
                If (strTmp.Length < 25) Then
                    strGroupName = theAppData.GET_MEMBER_GROUP_CODE(strMemberCode)
                    If (strGroupName.Length = 0) Then
                        ' If the member has no group code, the first 3 characters of the member
                        ' code are used instead. A code shorter than 3 characters is used whole.
                        strGroupName = strMemberCode.Substring(0, Math.Min(3, strMemberCode.Length))
                    End If
                    ' For example, code "ABC", description "WATER CO" and group "GRP" yield "ABC
                    ' = WATER CO (GRP)".
                    strTmp = String.Format("{0} ({1})", strTmp, strGroupName)
                End If

                ' Only the description part of a left-column entry is padded to 39, giving a
                ' 48-character left column when the code fits in 7. The right-column entry is not
                ' padded and ends the line.
                If y = 0 Then strTmp = strTmp.PadRight(39)
                t.Append(strTmp)
                If y = 1 Then
                    t.Append(vbNewLine)
                End If
                ' The Mod 2 toggle alternates entries between left and right, starting a new row
                ' after every second shown member.
                y = (y + 1) Mod 2
            End If
        Next

        ' After an odd number of shown members, the last row holds only a left entry, so it still
        ' needs a line break.
        If y = 1 Then
            t.Append(vbNewLine)
        End If

        t.Append(vbNewLine)

        If (bShowDetailData) Then

            ' The member detail table covers all member rows regardless of show. Act prints "Y"
            ' when rem_inactive is false.
            If m_DT_Ticket_Members.Rows.Count > 0 Then
                t.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Shp Opr Sty Ctr" & vbNewLine)
                t.Append("============================================================================" & vbNewLine)
                For Each gridRow As DataRow In m_DT_Ticket_Members.Rows
                    Dim strName As String = gridRow.Item("name")
                    If strName.Length > 25 Then strName = strName.Substring(0, 25)
                    ' Code is padded to 10 and the name is cut to 25 and then padded to 25,
                    ' keeping the Y/N and A/R columns aligned under the header.
                    t.Append(gridRow.Item("code").PadRight(10))
                    t.Append(" " & strName.PadRight(25))
                    t.Append(" " & IIf(gridRow.Item("rem_inactive"), "N", "Y"))
                    t.Append("   " & IIf(gridRow.Item("show"), "Y", "N"))
                    t.Append("   " & IIf(gridRow.Item("deliver"), "Y", "N"))
                    ' Each criterion cell shows "A" for added, "R" for removed, both, or blanks,
                    ' padded to 4 so every column keeps the same width. The contractor column can
                    ' only show "R".
                    t.Append("   " & (IIf(gridRow.Item("add_county"), "A", " ") & IIf(gridRow.Item("rem_county"), "R", " ")).PadRight(4))
                    t.Append((IIf(gridRow.Item("add_place"), "A", " ") & IIf(gridRow.Item("rem_place"), "R", " ")).PadRight(4))
                    t.Append((IIf(gridRow.Item("add_polygon"), "A", " ") & IIf(gridRow.Item("rem_polygon"), "R", " ")).PadRight(4))
                    t.Append((IIf(gridRow.Item("add_street"), "A", " ") & IIf(gridRow.Item("rem_street"), "R", " ")).PadRight(4))
                    t.Append((IIf(gridRow.Item("add_operator"), "A", " ") & IIf(gridRow.Item("rem_operator"), "R", " ")).PadRight(4))
                    t.Append((IIf(gridRow.Item("add_strategy"), "A", " ") & IIf(gridRow.Item("rem_strategy"), "R", " ")).PadRight(4))
                    t.Append(IIf(gridRow.Item("rem_contractor"), "R", " ").PadRight(4) & vbNewLine)

                Next
                t.Append(vbNewLine)
            End If

        End If

        '''' DELIVERIES SECTION
        If (bShowDetailData Or bShowDeliveries) Then
            ' Deliveries print when either flag is set and the deliveries table exists and has
            ' rows. Names are cut to 30 characters so the timestamp column lines up.
            If (Not (m_DT_Ticket_Deliveries Is Nothing)) AndAlso m_DT_Ticket_Deliveries.Rows.Count > 0 Then
                t.Append("Member     Name                           Delivered              Seq#  Type SID" & vbNewLine)
                t.Append("===============================================================================" & vbNewLine)
                For Each gridRow As DataRow In m_DT_Ticket_Deliveries.Rows
                    Dim strName As String = gridRow.Item("name")
                    If strName.Length > 30 Then strName = strName.Substring(0, 30)
                    ' The delivered time uses a 22-character, 12-hour format with seconds.
                    ' Sequence and destination type are padded to 5 and 4 columns before the
                    ' sys_id.
                    t.Append(gridRow.Item("code").ToString.PadRight(10) & " " & strName.PadRight(30) & " " & Format(gridRow.Item("delivered"), "MM/dd/yyyy hh:mm:ss tt") & " " & gridRow.Item("sequence").ToString.PadRight(5) & " " & gridRow.Item("destination_type").ToString.PadRight(4) & " " & gridRow.Item("sys_id") & vbNewLine)
                Next
                t.Append(vbNewLine)
            End If
        End If

        If (bShowDetailData) Then
            ' The polygon table lists every polygon row, hidden ones included, with show and
            ' add_operator as Y/N. Names are padded to 16 but not cut.
            If Not (m_DT_Ticket_Polygons Is Nothing) AndAlso m_DT_Ticket_Polygons.Rows.Count > 0 Then
                t.Append("Grid             Polygon   Show Add" & vbNewLine)
                t.Append("===================================" & vbNewLine)
                For Each gridRow As DataRow In m_DT_Ticket_Polygons.Rows
                    t.Append(CStr(gridRow.Item("name")).PadRight(16) & " " & gridRow.Item("polygon").ToString.PadRight(9) & " " & IIf(gridRow.Item("show"), "Y", "N") & "    " & IIf(gridRow.Item("add_operator"), "Y", "N") & vbNewLine)
                Next
                t.Append(vbNewLine)
            End If

            ' This first verify table prints the boolean type field as " Y " or " N " after the
            ' ticket and revision.
            If Not (m_DT_Ticket_Verifies Is Nothing) AndAlso m_DT_Ticket_Verifies.Rows.Count > 0 Then
                t.Append("Verified Ticket Rev Type Account" & vbNewLine)
                t.Append("==================================================" & vbNewLine)
                For Each gridRow As DataRow In m_DT_Ticket_Verifies.Rows
                    t.Append(Format(gridRow.Item("verified"), "MM/dd/yyyy hh:mm:ss tt") & " " & gridRow.Item("ticket").ToString.PadRight(10) & " " & gridRow.Item("revision").ToString.PadRight(3) & " " & IIf(gridRow.Item("type"), " Y ", " N ") & " " & gridRow.Item("account") & vbNewLine)
                Next
                t.Append(vbNewLine)
            End If

            If (Not (m_DT_Ticket_Responses Is Nothing)) AndAlso m_DT_Ticket_Responses.Rows.Count > 0 Then
                t.Append("Member        Response   Responded               Scheduled              SysID")
                t.Append(vbNewLine)
                t.Append("=============================================================================")
                t.Append(vbNewLine)
                For Each gridRow As DataRow In m_DT_Ticket_Responses.Rows
                    Dim strStatus As String = gridRow.Item("response")
                    t.Append(CStr(gridRow.Item("code")).PadRight(14))
                    t.Append(strStatus.PadRight(11))
                    ' The responded time is 22 characters wide ("MM/dd/yyyy hh:mm:ss tt") and is
                    ' followed by two spaces.
                    t.Append(CDate(gridRow.Item("responded")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                    t.Append("  ")
                    ' A null scheduled time is replaced by 25 spaces, equal to the 22-character
                    ' timestamp plus its 3-space separator, so SysID stays in the same column
                    ' either way.
                    If Not IsDBNull(gridRow.Item("scheduled")) Then
                        t.Append(CDate(gridRow.Item("scheduled")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        t.Append("   ")
                    Else
                        t.Append("                         ")
                    End If
                    t.Append(CStr(gridRow.Item("sys_id")))
                    t.Append(vbNewLine)
                Next
                t.Append(vbNewLine)
            End If

            If (Not (m_DT_Ticket_Updates Is Nothing)) AndAlso m_DT_Ticket_Updates.Rows.Count > 0 Then
                t.Append("Updated                   Ticket    ")
                t.Append(vbNewLine)
                t.Append("=====================================")
                t.Append(vbNewLine)
                For Each gridRow As DataRow In m_DT_Ticket_Updates.Rows
                    ' The update time is padded to 25 columns before the new ticket number.
                    t.Append(CDate(gridRow.Item("updated")).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(25))
                    t.Append(CStr(gridRow.Item("new_ticket")))
                    t.Append(vbNewLine)
                Next
                t.Append(vbNewLine)
            End If

            ' Verify rows are listed a second time here, in a column layout that omits type.
            ' Whenever verifies exist, both tables appear.
            If Not (m_DT_Ticket_Verifies Is Nothing) AndAlso m_DT_Ticket_Verifies.Rows.Count > 0 Then
                t.Append("Verified                Ticket        Rev  Account")
                t.Append(vbNewLine)
                t.Append("==========================================================")
                t.Append(vbNewLine)
                For Each gridRow As DataRow In m_DT_Ticket_Verifies.Rows
                    ' PadRight(22) matches the timestamp's own length, so the two-space gap alone
                    ' separates it from the ticket column.
                    t.Append(CDate(gridRow.Item("verified")).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(22))
                    t.Append("  ")
                    t.Append(CStr(gridRow.Item("ticket")).PadRight(12))
                    t.Append("  ")
                    t.Append(CStr(gridRow.Item("revision")).PadRight(3))
                    t.Append("  ")
                    t.Append(CStr(gridRow.Item("account")))
                    t.Append(vbNewLine)
                Next
                t.Append(vbNewLine)
            End If

        End If

        ' The returned string ends with whatever newlines the last section wrote. With no optional
        ' sections, it ends with the blank line after the member list.
        Return t.ToString
    End Function

End Class
