Imports System.Text

Partial Public Class CTicketData

    ''' <summary>
    ''' Builds the plain-text ticket report from the first row of m_DT_Ticket and the ticket's child
    ''' tables, and returns it as one string. The header, address, grids, work, contact, remarks and
    ''' member summary are always written. The member detail table, polygons, updates, verifies,
    ''' appointments and responses are added only when bShowDetailData is set. The deliveries table
    ''' is added when either flag is set. Columns are aligned with fixed-width padding, so changing
    ''' a width means changing its heading and rule line too.
    ''' </summary>
    Private Function GetFormattedTicket_MELTAVEL(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean, ByVal bShowDeliveries As Boolean) As String
        ' The buffer starts with room for 8192 characters and grows by itself if a ticket with
        ' many members or deliveries needs more.
        Dim sbWriter As New StringBuilder(1024 * 8)

        Dim aRow As DataRow

        Dim origTicket As String = ""
        Dim locDate As Date
        Dim bFlagA As Boolean
        Dim bFlagB As Boolean
        Dim dtMem As DataTable
        Dim dtGr As DataTable
        Dim itemcount As Integer
        Dim linecount As Integer
        Dim tkRow As DataRow
        Dim st_From As String
        Dim st_to As String

        ' do initial setup for parsing of data, and define other variables
        tkRow = m_DT_Ticket.Rows(0)

        ' These aliases point at the same tables that the detail sections later read through the
        ' fields. The Grids line and the Members summary both draw from them.
        dtGr = m_DT_Ticket_Polygons
        dtMem = m_DT_Ticket_Members

        ' When original_ticket is null or blank, origTicket stays empty and the whole "Update of"
        ' block below is skipped.
        If Not IsDBNull(tkRow.Item("original_ticket")) Then
            origTicket = CType(tkRow.Item("original_ticket"), String).Trim
        End If
        ' start constructing output message
        sbWriter.AppendFormat("MBRCDE 00001 UNCCa {0} {1}-{2} {3} {4} {5}", Now.ToString("MM/dd/yyyy hh:mm tt"), tkRow.Item("ticket"), tkRow.Item("revision"), tkRow.Item("priority"), tkRow.Item("type"), tkRow.Item("category"))

        ' Two line breaks end the header line written above, which is stamped with the current
        ' clock time rather than a ticket time, and then leave one blank line.
        sbWriter.Append(vbCrLf)
        sbWriter.Append(vbCrLf)
        sbWriter.AppendFormat("Ticket Nbr: {0}-{1}", tkRow.Item("ticket"), tkRow.Item("revision"))
        If origTicket.Length > 0 Then
            sbWriter.AppendFormat(" Update of: {0}", origTicket)
            sbWriter.Append(vbCrLf)
            ' original_date is cast without a null check, so the row must carry it whenever
            ' original_ticket is filled in.
            locDate = CType(tkRow.Item("original_date"), Date)
            sbWriter.AppendFormat("Original Call Date: {0}  Time: {1}  Op: {2}", locDate.ToString("MM/dd/yyyy"), locDate.ToString("hh:mm tt"), tkRow.Item("original_account"))
        End If
        sbWriter.Append(vbCrLf)
        ' locate_by, meet and extended_job are cast directly and must not be null. The "hh"/"tt"
        ' formats give 12-hour time with the culture's AM/PM marker.
        locDate = CType(tkRow.Item("locate_by"), Date)
        bFlagA = CType(tkRow.Item("meet"), Boolean)
        bFlagB = CType(tkRow.Item("extended_job"), Boolean)
        sbWriter.AppendFormat("Locate By Date    : {0}  Time: {1}  Meet: {2}  Extended job: {3}", locDate.ToString("MM/dd/yyyy"), locDate.ToString("hh:mm tt"), IIf(bFlagA, "Y", "N"), IIf(bFlagB, "Y", "N"))
        ' The duration is shown only for extended jobs and is printed exactly as stored.
        If bFlagB Then
            sbWriter.AppendFormat("  Dur: {0}", tkRow.Item("extended_job_duration"))
        End If
        sbWriter.Append(vbCrLf)

        sbWriter.AppendFormat("State: {0}     County: {1}          City: {2}", tkRow.Item("state"), tkRow.Item("county"), tkRow.Item("place"))
        sbWriter.Append(vbCrLf)
        ' The street address becomes a range only when both ends are present and differ. For
        ' example, from "100" and to "200" gives "100-200". From "100" and to "100" stays "100".
        ' An empty from-address ignores the to-address entirely.
        If IsDBNull(tkRow.Item("st_from_address")) Then
            st_From = ""
        Else
            st_From = CType(tkRow.Item("st_from_address"), String).Trim
        End If
        If Not IsDBNull(tkRow.Item("st_to_address")) Then
            st_to = CType(tkRow.Item("st_to_address"), String).Trim
            If st_From.Length > 0 Then
                If st_From <> st_to Then
                    If st_to <> "" Then
                        st_From = String.Format("{0}-{1}", st_From, st_to)
                    End If
                End If
            End If
        End If
        ' A missing address prints as "0", so the Addr column is never blank.
        If st_From.Length = 0 Then st_From = "0"

        sbWriter.AppendFormat("Addr:      {0}  Street: {1}", st_From, tkRow.Item("street"))
        ' st_From is reused for the first cross street. The intersection text is appended only
        ' when cross1 is non-empty after trimming.
        st_From = ""
        If Not IsDBNull(tkRow.Item("cross1")) Then
            st_From = CType(tkRow.Item("cross1"), String).Trim
        End If
        If st_From.Length > 0 Then
            sbWriter.AppendFormat("  Near Intersection(s): {0}", st_From)
        End If

        sbWriter.Append(vbCrLf)

        ' Grid names are written as ": name  " after the "Grids" label, three per line.
        sbWriter.AppendFormat("Grids")

        ' itemcount counts grids on the current line starting from 1, so reaching 4 means three
        ' grids have been written. linecount records whether the first line has been closed yet.
        itemcount = 1       ' initialize item count display to per line
        linecount = 1       ' initialize line count to keep track of how many grids have printed
        For Each aRow In dtGr.Rows
            st_From = CType(aRow.Item("name"), String)
            sbWriter.AppendFormat(": {0}  ", st_From)
            itemcount = itemcount + 1
            ' The legal description goes only at the end of the first full line of three grids.
            ' Later grid lines carry no legal text.
            If itemcount = 4 Then  ' after three grids are written, start a new line
                itemcount = 1
                If linecount = 1 Then
                    sbWriter.AppendFormat("Legal: {0}", CType(tkRow.Item("legal"), String))
                End If
                sbWriter.Append(vbCrLf)
                linecount = linecount + 1
            End If

        Next
        ' When fewer than three grids exist, the first line was never closed. It is padded with
        ' blank ":" slots from itemcount through 4, and then Legal is added. For example, one grid
        ' leaves itemcount at 2, giving three filler slots. No grids gives four.
        If linecount = 1 And itemcount < 4 Then
            For i As Integer = itemcount To 4
                sbWriter.AppendFormat(":              ")
            Next
            sbWriter.AppendFormat("Legal: {0}", CType(tkRow.Item("legal"), String))
        End If
        sbWriter.Append(vbCrLf)

        ' only output Lat/Long if both are filled in on the tickets table
        st_From = ""
        ' Latitude and longitude are read as strings, and the Lat/Long line appears only when both
        ' are non-empty.
        If Not IsDBNull(tkRow.Item("latitude")) Then
            st_From = CType(tkRow.Item("latitude"), String)
        End If

        st_to = ""
        If Not IsDBNull(tkRow.Item("longitude")) Then
            st_to = CType(tkRow.Item("longitude"), String)
        End If

        If st_From.Length > 0 And st_to.Length > 0 Then
            sbWriter.AppendFormat("Lat/Long: {0}/{1}", st_From, st_to)
            sbWriter.Append(vbCrLf)
        End If

        st_From = ""
        If Not IsDBNull(tkRow.Item("work_type")) Then
            st_From = CType(tkRow.Item("work_type"), String).Trim
        End If
        ' The work type is padded to 40 characters so Exp. and Boring line up. A longer value is
        ' kept whole and pushes them to the right.
        If st_From.Length < 40 Then
            st_From = String.Format("{0}{1}", st_From, New String(" "c, 40 - st_From.Length))
        End If
        sbWriter.AppendFormat("Type of Work: {0}", st_From)
        ' Blasting is reported under the "Exp." label. Both flags are cast directly and are
        ' printed as Y or N.
        bFlagA = CType(tkRow.Item("blasting"), Boolean)
        bFlagB = CType(tkRow.Item("boring"), Boolean)
        sbWriter.AppendFormat("  Exp.: {0}  Boring: {1}", IIf(bFlagA, "Y", "N"), IIf(bFlagB, "Y", "N"))
        sbWriter.Append(vbCrLf)

        st_From = ""
        If Not IsDBNull(tkRow.Item("location")) Then
            st_From = CType(tkRow.Item("location"), String)
            st_From = String.Format("Location: {0}", st_From)
            ' The location text, label included, is wrapped at 70 characters. Every line break in
            ' the result then gets a "        : " continuation prefix so wrapped lines sit under
            ' the label. The label means the text never starts with a break, so IndexOf > 0
            ' catches any break.
            st_From = HelperFunc.WordWrap(70, st_From)
            If st_From.IndexOf(vbCrLf) > 0 Then
                st_From = st_From.Replace(vbCrLf, vbCrLf & "        : ")
            End If

            sbWriter.Append(st_From)
            sbWriter.Append(vbCrLf)
        Else
            ' A null location still prints the bare label, so the report keeps the same line
            ' sequence.
            sbWriter.Append("Location: ")
            sbWriter.Append(vbCrLf)
        End If

        ' construct company name, padded with blanks to 40 characters, and caller type
        st_From = New String(" "c, 40)
        ' A null company name leaves the 40 blanks set just above, keeping the Type column in
        ' place. Longer names are not cut.
        If Not IsDBNull(tkRow.Item("name")) Then
            st_From = CType(tkRow.Item("name"), String)
            If st_From.Length < 40 Then
                st_From = String.Format("{0}{1}", st_From, New String(" "c, 40 - st_From.Length))
            End If
        End If
        ' write company name and caller type to output buffer
        sbWriter.AppendFormat("Company : {0}", st_From)
        st_From = ""
        ' A null caller type prints as an empty value after "Type:".
        If Not IsDBNull(tkRow.Item("caller_type")) Then
            st_From = CType(tkRow.Item("caller_type"), String)
        End If
        sbWriter.AppendFormat("  Type: {0}", st_From)
        sbWriter.Append(vbCrLf)

        ' construct caller name, contact name, and phone number listings, 30 blanks used to pad caller name
        st_From = New String(" "c, 30)
        ' A null caller keeps the 30 blanks. PadRight(30) below pads short names but does not
        ' truncate long ones.
        If Not IsDBNull(tkRow.Item("caller")) Then
            st_From = CType(tkRow.Item("caller"), String)
        End If

        st_to = ""
        If Not IsDBNull(tkRow.Item("caller_phone")) Then
            st_to = CType(tkRow.Item("caller_phone"), String)
        End If

        ' write out formatted elements here to buffer
        sbWriter.AppendFormat("Caller  : {0}  Phone: {1}", st_From.PadRight(30), st_to)
        sbWriter.Append(vbCrLf)
        ' The alternate contact line appears only when contact is non-null and non-empty after
        ' trimming. Its phone may still be empty.
        If Not IsDBNull(tkRow.Item("contact")) Then
            st_From = CType(tkRow.Item("contact"), String).Trim
            st_to = ""
            If Not IsDBNull(tkRow.Item("contact_phone")) Then
                st_to = CType(tkRow.Item("contact_phone"), String).Trim
            End If
            If st_From.Length > 0 Then
                sbWriter.AppendFormat("Alt Cont: {0}  Phone: {1}", st_From.PadRight(30), st_to)
                sbWriter.Append(vbCrLf)
            End If
        End If

        st_From = ""
        st_to = ""
        If Not IsDBNull(tkRow.Item("fax")) Then
            st_From = CType(tkRow.Item("fax"), String).Trim
        End If

        If Not IsDBNull(tkRow.Item("email")) Then
            st_to = CType(tkRow.Item("email"), String).Trim
        End If

        ' Fax and email share one line, separated by two spaces only when both are present. The
        ' line break is written only if at least one of them appeared.
        If st_From.Length > 0 Then
            sbWriter.AppendFormat("Fax: {0}", st_From)
        End If
        If st_to.Length > 0 Then
            sbWriter.AppendFormat("{0}Email: {1}", IIf(st_From.Length > 0, "  ", ""), st_to)
        End If
        If st_From.Length > 0 Or st_to.Length > 0 Then
            sbWriter.Append(vbCrLf)
        End If

        st_From = ""
        If Not IsDBNull(tkRow.Item("done_for")) Then
            st_From = CType(tkRow.Item("done_for"), String).Trim
        End If
        ' "Done for" is always printed, even when empty.
        sbWriter.AppendFormat("Done for: {0}", st_From)
        sbWriter.Append(vbCrLf)

        ' format remarks field to wrap on whitespace at 70 characters
        st_From = ""
        ' Remarks use the same 70-column wrap and continuation prefix as Location.
        If Not IsDBNull(tkRow.Item("remarks")) Then
            st_From = CType(tkRow.Item("remarks"), String)
            st_From = String.Format("Remarks: {0}", st_From)
            st_From = HelperFunc.WordWrap(70, st_From)
            If st_From.IndexOf(vbCrLf) > 0 Then
                st_From = st_From.Replace(vbCrLf, vbCrLf & "        : ")
            End If

            sbWriter.Append(st_From)
            sbWriter.Append(vbCrLf)
        Else
            sbWriter.Append("Remarks: ")
            sbWriter.Append(vbCrLf)
        End If

        ' The summary lists codes only for members whose show flag is set, five per line. Each
        ' group starts with a line break and "Members ". For example, seven shown members give a
        ' line of five codes and a line of two. If rows exist but none are shown, nothing is
        ' written here.
        If dtMem.Rows.Count > 0 Then
            itemcount = 1       ' initialize item count display to per line
            linecount = 1       ' initialize line count to keep track of how many lines have printed
            For Each aRow In dtMem.Rows
                If CType(aRow.Item("show"), Boolean) Then
                    If itemcount = 1 Then
                        sbWriter.Append(vbCrLf)
                        sbWriter.Append("Members ")
                    End If
                    st_From = CType(aRow.Item("code"), String).Trim
                    sbWriter.AppendFormat(":{0} ", st_From)

                    itemcount = itemcount + 1
                    ' Resetting itemcount to 1 makes the next shown member open a new "Members "
                    ' line. The last summary line is not ended here; the next section's opening
                    ' break does that.
                    If itemcount = 6 Then  ' after five members are written, start a new line
                        linecount = linecount + 1
                        itemcount = 1       ' reinitialize item count for next line

                    End If
                End If
            Next

        Else
            ' An empty member table still prints an empty "Members:" line.
            sbWriter.Append(vbCrLf)
            sbWriter.Append("Members: ")
            sbWriter.Append(vbCrLf)

        End If

        ' display ticket_members in detail data section of output
        If bShowDetailData Then
            ' The first break ends the open Members line, and the second leaves a blank line
            ' before Comments.
            sbWriter.Append(vbCrLf)
            sbWriter.Append(vbCrLf)

            st_From = ""
            If Not IsDBNull(tkRow.Item("comments")) Then
                st_From = CType(tkRow.Item("comments"), String)
            End If

            ' Comments are wrapped at 60 characters only when longer than 60. Every line break,
            ' including ones already in the stored text, then gets the continuation prefix.
            If st_From.Length > 60 Then
                st_From = HelperFunc.WordWrap(60, st_From)
            End If

            sbWriter.AppendFormat("Comments: {0}", st_From.Replace(vbCrLf, vbCrLf & "        : "))
            sbWriter.Append(vbCrLf)
            sbWriter.Append(vbCrLf)

            ' check to see if have tickets members table to process
            If dtMem.Rows.Count > 0 Then
                ' output heading for ticket members
                sbWriter.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Opr Sty Ctr")
                ' The rule line below is exactly as wide as the heading above it.
                sbWriter.Append(vbCrLf)
                sbWriter.Append("========================================================================")
                sbWriter.Append(vbCrLf)

                ' iterate through members and display formatted member information
                For Each aRow In dtMem.Rows
                    ' Names are cut to 25 characters and codes padded to 10 to fit under "Member"
                    ' and "Name". A code longer than 10 characters shifts the rest of the row.
                    st_From = CType(aRow.Item("name"), String)
                    If st_From.Length > 25 Then
                        st_From = st_From.Substring(0, 25)
                    End If
                    ' write formatted information
                    sbWriter.Append(CType(aRow.Item("code"), String).PadRight(10))
                    sbWriter.Append(" ")
                    sbWriter.Append(st_From.PadRight(25))
                    sbWriter.Append(" ")
                    ' Act shows N when rem_inactive is set and Y otherwise. Show and Dlv copy
                    ' their flags directly.
                    sbWriter.Append(IIf(CType(aRow.Item("rem_inactive"), Boolean), "N", "Y"))
                    sbWriter.Append("   ")
                    sbWriter.Append(IIf(CType(aRow.Item("show"), Boolean), "Y", "N"))
                    sbWriter.Append("   ")
                    sbWriter.Append(IIf(CType(aRow.Item("deliver"), Boolean), "Y", "N"))
                    sbWriter.Append("   ")
                    ' Each of the Cty, Plc, Grd, Opr and Sty columns is two characters: A if the
                    ' add flag is set, R if the remove flag is set, and a blank for each flag that
                    ' is off. For example, both flags set gives "AR".
                    sbWriter.Append(IIf(CType(aRow.Item("add_county"), Boolean), "A", " "))
                    sbWriter.Append(IIf(CType(aRow.Item("rem_county"), Boolean), "R", " "))
                    sbWriter.Append("  ")
                    sbWriter.Append(IIf(CType(aRow.Item("add_place"), Boolean), "A", " "))
                    sbWriter.Append(IIf(CType(aRow.Item("rem_place"), Boolean), "R", " "))
                    sbWriter.Append("  ")
                    sbWriter.Append(IIf(CType(aRow.Item("add_polygon"), Boolean), "A", " "))
                    sbWriter.Append(IIf(CType(aRow.Item("rem_polygon"), Boolean), "R", " "))
                    sbWriter.Append("  ")
                    sbWriter.Append(IIf(CType(aRow.Item("add_operator"), Boolean), "A", " "))
                    sbWriter.Append(IIf(CType(aRow.Item("rem_operator"), Boolean), "R", " "))
                    sbWriter.Append("  ")
                    sbWriter.Append(IIf(CType(aRow.Item("add_strategy"), Boolean), "A", " "))
                    sbWriter.Append(IIf(CType(aRow.Item("rem_strategy"), Boolean), "R", " "))
                    sbWriter.Append("  ")
                    ' Ctr has only a remove flag, so it shows R or a blank.
                    sbWriter.Append(IIf(CType(aRow.Item("rem_contractor"), Boolean), "R", " "))
                    sbWriter.Append("   ")
                    sbWriter.Append(vbCrLf)
                Next
                sbWriter.Append(vbCrLf)
                sbWriter.Append(vbCrLf)
            End If


        End If
        ' display ticket_deliveries information if we are showing details or deliveries information
        If bShowDetailData Or bShowDeliveries Then
            ' The deliveries table may be Nothing. An empty or missing table prints nothing, not
            ' even a heading.
            If Not m_DT_Ticket_Deliveries Is Nothing Then
                If m_DT_Ticket_Deliveries.Rows.Count > 0 Then
                    sbWriter.Append("Member     Name                           Delivered              Seq#  Type SID")
                    sbWriter.Append(vbCrLf)
                    sbWriter.Append("===============================================================================")
                    sbWriter.Append(vbCrLf)
                    For Each aRow In m_DT_Ticket_Deliveries.Rows
                        ' Delivery names are cut to 30 characters to fit the wider Name column of
                        ' this table.
                        st_From = CType(aRow.Item("name"), String)
                        If st_From.Length > 30 Then
                            st_From = st_From.Substring(0, 30)
                        End If
                        sbWriter.Append(CType(aRow.Item("code"), String).PadRight(10))
                        sbWriter.Append(" ")
                        sbWriter.Append(st_From.PadRight(30))
                        sbWriter.Append(" ")
                        ' The delivered timestamp is always 22 characters, which fills the
                        ' "Delivered" column before the sequence number.
                        locDate = CType(aRow.Item("delivered"), Date)
                        sbWriter.Append(locDate.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sbWriter.Append(" ")
                        ' The sequence and destination type are cast to String and padded to 5 and
                        ' 4 characters to sit under "Seq#" and "Type".
                        sbWriter.Append(CType(aRow.Item("sequence"), String).PadRight(5))
                        sbWriter.Append(" ")
                        sbWriter.Append(CType(aRow.Item("destination_type"), String).PadRight(4))
                        sbWriter.Append("  ")
                        sbWriter.Append(CType(aRow.Item("sys_id"), String))
                        sbWriter.Append(vbCrLf)
                    Next
                    sbWriter.Append(vbCrLf)
                End If
            End If
        End If

        ' display ticket_polygon data here
        If bShowDetailData Then
            '  display ticket_polygons here
            If Not m_DT_Ticket_Polygons Is Nothing Then
                ' Each grid row shows its name padded to 16 characters, the polygon number cast to
                ' Integer and padded to 9, and the show flag. The "Add" column is taken from
                ' add_operator.
                If m_DT_Ticket_Polygons.Rows.Count > 0 Then
                    sbWriter.Append("Grid             Polygon  Show  Add")
                    sbWriter.Append(vbCrLf)
                    sbWriter.Append("===================================")
                    sbWriter.Append(vbCrLf)
                    For Each aRow In m_DT_Ticket_Polygons.Rows
                        sbWriter.Append(CType(aRow.Item("name"), String).PadRight(16))
                        sbWriter.Append(" ")
                        sbWriter.Append(CType(aRow.Item("polygon"), Integer).ToString.PadRight(9))
                        sbWriter.Append(" ")
                        sbWriter.Append(IIf(CType(aRow.Item("show"), Boolean), "Y", "N"))
                        sbWriter.Append("    ")
                        sbWriter.Append(IIf(CType(aRow.Item("add_operator"), Boolean), "Y", "N"))
                        sbWriter.Append(vbCrLf)
                    Next
                    sbWriter.Append(vbCrLf)
                End If
            End If

            ' Each update timestamp, 22 characters long, is padded to 25 so the new ticket number
            ' starts under "Ticket".
            If Not m_DT_Ticket_Updates Is Nothing Then
                If m_DT_Ticket_Updates.Rows.Count > 0 Then
                    sbWriter.Append("Updated                   Ticket    ")
                    sbWriter.Append(vbCrLf)
                    sbWriter.Append("=====================================")
                    sbWriter.Append(vbCrLf)
                    For Each aRow In m_DT_Ticket_Updates.Rows
                        sbWriter.Append(CType(aRow.Item("updated"), Date).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(25))
                        sbWriter.Append(CType(aRow.Item("new_ticket"), String))
                        sbWriter.Append(vbCrLf)
                    Next
                    sbWriter.Append(vbCrLf)
                End If
            End If

            ' display ticket_verifies here
            If Not m_DT_Ticket_Verifies Is Nothing Then
                ' In the verify table, type is a Boolean flag printed as Y or N. The ticket number
                ' is padded to 10 and the revision to 3.
                If m_DT_Ticket_Verifies.Rows.Count > 0 Then
                    sbWriter.Append("Verified               Ticket     Rev Type Account")
                    sbWriter.Append(vbCrLf)
                    sbWriter.Append("==================================================")
                    sbWriter.Append(vbCrLf)
                    For Each aRow In m_DT_Ticket_Verifies.Rows
                        sbWriter.Append(CType(aRow.Item("verified"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sbWriter.Append(" ")
                        sbWriter.Append(CType(aRow.Item("ticket"), String).PadRight(10))
                        sbWriter.Append(" ")
                        sbWriter.Append(CType(aRow.Item("revision"), String).PadRight(3))
                        sbWriter.Append(" ")
                        sbWriter.Append(IIf(CType(aRow.Item("type"), Boolean), "Y", "N"))
                        sbWriter.Append("  ")
                        sbWriter.Append(CType(aRow.Item("account"), String))
                        sbWriter.Append(vbCrLf)
                    Next
                    sbWriter.Append(vbCrLf)
                End If
            End If

            ' display ticket_appointments table here
            If Not m_DT_Ticket_Appointments Is Nothing Then
                ' Appointment codes are padded to 13 characters, and one extra space puts the date
                ' under "Appointment Date".
                If m_DT_Ticket_Appointments.Rows.Count > 0 Then
                    sbWriter.Append("Member        Appointment Date")
                    sbWriter.Append(vbCrLf)
                    sbWriter.Append("==============================")
                    sbWriter.Append(vbCrLf)
                    For Each aRow In m_DT_Ticket_Appointments.Rows
                        sbWriter.Append(CType(aRow.Item("code"), String).PadRight(13))
                        sbWriter.Append(" ")
                        sbWriter.Append(CType(aRow.Item("appointment_date"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sbWriter.Append(vbCrLf)
                    Next
                    sbWriter.Append(vbCrLf)
                End If
            End If

            ' display ticket_responses data here
            If Not m_DT_Ticket_Responses Is Nothing Then
                ' The code is padded to 14 characters and the response to 11, with no separators,
                ' to match the heading spacing.
                If m_DT_Ticket_Responses.Rows.Count > 0 Then
                    sbWriter.Append("Member        Response   Responded               Scheduled              SysID")
                    sbWriter.Append(vbCrLf)
                    sbWriter.Append("=============================================================================")
                    sbWriter.Append(vbCrLf)
                    For Each aRow In m_DT_Ticket_Responses.Rows
                        sbWriter.Append(CType(aRow.Item("code"), String).PadRight(14))
                        sbWriter.Append(CType(aRow.Item("response"), String).PadRight(11))
                        sbWriter.Append(CType(aRow.Item("responded"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sbWriter.Append("  ")
                        ' A null scheduled date is replaced by 25 blanks, the 22-character date
                        ' plus its 3 trailing spaces, so SysID stays aligned.
                        If Not IsDBNull(aRow.Item("scheduled")) Then
                            sbWriter.Append(CType(aRow.Item("scheduled"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                            sbWriter.Append("   ")
                        Else
                            sbWriter.Append("                         ")
                        End If
                        sbWriter.Append(CType(aRow.Item("sys_id"), String))
                        sbWriter.Append(vbCrLf)
                    Next
                    sbWriter.Append(vbCrLf)
                End If
            End If
        End If

        ' The whole report is returned as one string with vbCrLf line breaks.
        Return sbWriter.ToString
    End Function

End Class
