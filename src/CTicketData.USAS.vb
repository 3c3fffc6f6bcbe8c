' Builds a fixed-width plain-text rendering of one ticket from the DataTables this partial class
' holds: the first row of m_DT_Ticket plus its member, polygon, delivery, update, verify,
' appointment and response tables. Those tables must be filled before the call, and they are only
' read here. Text is built top to bottom in a single StringBuilder. The order is header lines,
' location and address, a grid block, work and caller details, comments and a wrapped member list.
' Three flags then add in-house comments, a per-member flag table, a delivery log and the
' remaining history tables.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Public Class CTicketData

#Region " FORMATTED TICKET TEXT VERSION "
    ''' <summary>
    ''' Returns the whole ticket as one CRLF-separated string. bShowDetailData turns on in-house
    ''' comments (if bShowInhouseComments is also set), the member flag table, polygons, updates,
    ''' verifies, appointments and responses. Deliveries print when either bShowDeliveries or
    ''' bShowDetailData is set. theAppData is only read, for IsWebUser.
    ''' </summary>
    Private Function GetFormattedTicket_USAS(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean, ByVal bShowDeliveries As Boolean, ByVal bShowInhouseComments As Boolean) As String
        Dim sText As StringBuilder = New StringBuilder(8192)
        Dim sSection As String, dtDate As DateTime, drMembers As DataRow
        Dim dtGrid As DataTable, dtMember As DataTable
        ' Only the first ticket row is used. An empty m_DT_Ticket makes Rows(0) throw before any
        ' text is built.
        Dim drTicket As DataRow = m_DT_Ticket.Rows(0)
        Dim bGridEntries As Boolean, bVacuuming As Boolean
        Dim bReMark As Boolean, sBoring As String, sExplosives As String
        Dim sVacuum As String, sDelineated As String
        Dim bShowPolygon As Boolean, bAddPolygon As Boolean, bShowGrid As Boolean
        Dim sMembers As StringBuilder

        dtGrid = m_DT_Ticket_Polygons
        dtMember = m_DT_Ticket_Members
        ' These checks let the method run against tables that lack optional columns. Each missing
        ' column is replaced by a fixed value further down instead of being read.
        bShowPolygon = HELPER_HaveColumn(m_DT_Ticket_Polygons, "show")
        bAddPolygon = HELPER_HaveColumn(m_DT_Ticket_Polygons, "add_operator")
        bVacuuming = HELPER_HaveColumn(m_DT_Ticket, "vacuum")
        bReMark = HELPER_HaveColumn(m_DT_Ticket, "remarks_requested")

        ' With Option Strict Off this is an implicit conversion, so a DBNull "completed" value
        ' throws here. dtDate is reused later, including by the Else branch of the old-ticket
        ' block.
        dtDate = drTicket("completed")
        ' The first line is a fixed literal prefix, then the completed time in 24-hour form, then
        ' ticket-revision, priority, type and lookup.
        sText.Append("MBRCDE 00001A USAS ")
        sText.Append(dtDate.ToString("MM/dd/yyyy HH:mm:ss"))
        sText.Append(" ")
        'tktno
        sText.AppendFormat(" {0}-{1}", drTicket("ticket"), drTicket("revision"))
        sText.AppendFormat(" {0} {1} {2}", drTicket("priority"), drTicket("type"), drTicket("lookup"))
        sText.Append(vbCrLf)
        sText.Append(vbCrLf)
        sText.AppendFormat("Ticket : {0}", drTicket("ticket"))
        sText.AppendFormat(" Date: {0}", dtDate.ToString("MM/dd/yyyy"))
        sText.AppendFormat(" Time: {0}", dtDate.ToString("HH:mm"))
        sText.AppendFormat(" Oper: {0}", drTicket("account"))
        sText.AppendFormat(" Chan: {0}", drTicket("channel"))

        sText.Append(vbCrLf)

        ' When there is no original date, the Else branch prints the current ticket number,
        ' account and revision. It also prints the completed date still held in dtDate, so the Old
        ' Tkt line always appears.
        If Not IsDBNull(drTicket("original_date")) Then
            dtDate = drTicket("original_date")

            sText.AppendFormat("Old Tkt: {0}", drTicket("original_ticket"))
            sText.AppendFormat(" Date: {0}", dtDate.ToString("MM/dd/yyyy"))
            sText.AppendFormat(" Time: {0}", dtDate.ToString("HH:mm"))
            sText.AppendFormat(" Oper: {0}", drTicket("original_account"))
            sText.AppendFormat(" Revision: {0}", drTicket("revision"))
            sText.Append(vbCrLf)
        Else
            sText.AppendFormat("Old Tkt: {0}", drTicket("ticket"))
            sText.AppendFormat(" Date: {0}", dtDate.ToString("MM/dd/yyyy"))
            sText.AppendFormat(" Time: {0}", dtDate.ToString("HH:mm"))
            sText.AppendFormat(" Oper: {0}", drTicket("account"))
            sText.AppendFormat(" Revision: {0}", drTicket("revision"))
            sText.Append(vbCrLf)
        End If
        sText.AppendFormat("State: {0} County: {1} Place: {2}", drTicket("state"), drTicket("county"), drTicket("place"))
        sText.Append(vbCrLf)

        If IsDBNull(drTicket("location")) Then
            sText.Append("Locat:")
            sText.Append(vbCrLf)
        Else
            sSection = CStr(drTicket("location"))
            sSection = String.Format("Locat: {0}", sSection)
            ' The prefixed text is wrapped at 70 columns. Each continuation line then gets "     :
            ' " so its text lines up under the value after "Locat: ".
            sSection = HelperFunc.WordWrap(70, sSection)
            If sSection.IndexOf(vbCrLf) > 0 Then
                sSection = sSection.Replace(vbCrLf, vbCrLf & "     : ")
            End If

            sText.Append(sSection)
            sText.Append(vbCrLf)
        End If

        sText.Append("Address: ")
        If Not IsDBNull(drTicket("st_from_address")) Then
            sSection = CStr(drTicket("st_from_address")).Trim()
            ' A blank or "0" house number is left out so the street prints alone. For example, "0"
            ' with "MAIN ST" gives "Address: MAIN ST".
            If sSection.Length > 0 And Not sSection = "0" Then
                sText.AppendFormat("{0} ", sSection)
            End If
        End If

        If Not IsDBNull(drTicket("street")) Then
            sText.Append(drTicket("street"))
        End If
        sText.Append(vbCrLf)

        sText.Append("X/ST 1 : ")
        If Not IsDBNull(drTicket("cross1")) Then
            sText.Append(drTicket("cross1"))
        End If
        sText.Append(vbCrLf)

        sText.Append("X/ST 2 : ")
        If Not IsDBNull(drTicket("cross2")) Then
            sText.Append(drTicket("cross2"))
        End If
        sText.Append(vbCrLf)

        ' The Delineated flag is taken from white_paint as Y or N and printed only on the first
        ' grid line.
        If CBool(drTicket("white_paint")) Then
            sDelineated = "Y"
        Else
            sDelineated = "N"
        End If

        sText.Append("Grids:")
        ' irow is the next slot (1 to 4) on the current grid line, and icolItemsPerRow counts grid
        ' lines started so far. Each entry is a space plus a name padded to 12, so 13 characters
        ' per slot. Longer names are not cut and push the columns right.
        Dim irow As Integer = 1
        Dim icolItemsPerRow As Integer = 1

        ' Without a "show" column every grid row is printed. With it, only rows whose show value
        ' is true are printed.
        bGridEntries = HELPER_HaveColumn(dtGrid, "show")
        For Each drGrids As DataRow In dtGrid.Rows
            If bGridEntries Then
                bShowGrid = CBool(drGrids("show"))
            Else
                bShowGrid = True
            End If
            If bShowGrid Then
                sSection = CStr(drGrids("name")).Trim().PadRight(12)
                ' Lines after the first repeat the "Grids:" label. The first line's label was
                ' already written before the loop.
                If irow = 1 And icolItemsPerRow > 1 Then sText.Append("Grids:")
                sText.Append(" ")
                sText.Append(sSection)
                irow += 1

                ' After the fourth entry on a line, the line is closed. Only the first line gets
                ' the Delineated suffix. For example, six shown grids give four on line one with
                ' "Delineated: Y", then "Grids:" and two more on line two.
                If irow = 5 Then
                    irow = 1

                    If icolItemsPerRow = 1 Then sText.AppendFormat(" Delineated: {0}", sDelineated)
                    sText.Append(vbCrLf)

                    'now add to number of rows:
                    icolItemsPerRow += 1
                End If
            End If
        Next

        ' If fewer than four grids were shown in total, the empty slots are filled with 13 spaces
        ' each so Delineated keeps its column. Two grids leave irow at 3, so slots 3 and 4 are
        ' padded; no grids pad all four.
        If icolItemsPerRow = 1 And irow < 5 Then
            For idx As Integer = irow To 4
                sText.Append(" ".PadRight(13))
            Next
            sText.AppendFormat(" Delineated: {0}", sDelineated)
        End If

        ' When the last grid line was already closed at exactly four entries, this newline leaves
        ' a blank line after the block.
        sText.Append(vbCrLf)

        sText.Append("Caller GPS: ")
        If Not IsDBNull(drTicket("latitude")) Then
            sSection = CStr(drTicket("latitude"))
            ' Longitude is printed only when latitude holds non-blank text. A null latitude leaves
            ' "Caller GPS:" empty.
            If sSection.Trim().Length > 0 Then
                sText.AppendFormat("{0}/{1}", drTicket("latitude"), drTicket("longitude"))
            End If
        End If
        sText.Append(vbCrLf)
        sText.Append(vbCrLf)
        sBoring = "N"
        ' Explosives is printed as stored, while boring is shown as Y or N. Vacuum defaults to "N"
        ' when the ticket table has no vacuum column.
        sExplosives = CStr(drTicket("explosives"))
        sVacuum = "N"

        If CBool(drTicket("boring")) Then sBoring = "Y"
        If bVacuuming Then sVacuum = CStr(drTicket("vacuum"))
        sText.AppendFormat("Boring: {0}  Explosives: {1}  Vacuum: {2}", sBoring, sExplosives, sVacuum)
        sText.Append(vbCrLf)
        sText.Append(vbCrLf)
        ' Without a remarks_requested column the line reads "(N/A)" rather than a value.
        If bReMark Then
            sText.AppendFormat("Re-Mark: {0}", drTicket("remarks_requested"))
        Else
            sText.Append("Re-Mark: (N/A)")
        End If

        sText.Append(vbCrLf)
        sText.Append(vbCrLf)

        sText.AppendFormat("Work : {0}", drTicket("work_type"))
        sText.Append(vbCrLf)
        dtDate = drTicket("work_date")
        ' Priority text is mapped to a number by prefix: EMER or RUSH give 0, SHRT or SHORT give
        ' 1, and anything else stays 2. For example, "EMERGENCY" prints Priority: 0 and "NORMAL"
        ' prints 2.
        Dim sPriority As String = CStr(drTicket("priority"))
        Dim iPriority As Integer = 2

        If sPriority.StartsWith("EMER") Then iPriority = 0
        If sPriority.StartsWith("RUSH") Then iPriority = 0
        If sPriority.StartsWith("SHRT") Or sPriority.StartsWith("SHORT") Then iPriority = 1

        ' The work date uses a two-digit year here, unlike the four-digit dates elsewhere in the
        ' text.
        sText.AppendFormat("Work date: {0} Time: {1} Hrs notc: {2} Work hrs: {3} Priority: {4}", dtDate.ToString("MM/dd/yy"), dtDate.ToString("HH:mm"), drTicket("hours_notice_clock"), drTicket("hours_notice_business"), iPriority)
        sText.Append(vbCrLf)

        sText.AppendFormat("Instruct : {0}   Permit   : {1}", drTicket("instructions"), drTicket("permit"))
        sText.Append(vbCrLf)

        sText.AppendFormat("Done for : {0}", drTicket("done_for"))
        sText.Append(vbCrLf)

        sText.Append(vbCrLf)
        sText.AppendFormat("Company: {0} Caller: {1}", drTicket("name"), drTicket("caller"))
        sText.Append(vbCrLf)
        sText.AppendFormat("Address: {0}", drTicket("address1"))
        sText.Append(vbCrLf)
        sText.AppendFormat("City&St: {0}, {1} Zip: {2} Fax: {3}", drTicket("city"), drTicket("cstate"), drTicket("zip"), drTicket("fax"))
        sText.Append(vbCrLf)

        sText.AppendFormat("Phone: {0} Ext: {1} Call back: {2}", drTicket("phone"), drTicket("phone_ext"), drTicket("best_time"))
        sText.Append(vbCrLf)

        sText.AppendFormat("Formn: {0} Phone: {1} Ext: {2}", drTicket("contact"), drTicket("contact_phone"), drTicket("contact_phone_ext"))
        sText.Append(vbCrLf)

        sText.AppendFormat("Email: {0}", drTicket("email"))
        sText.Append(vbCrLf)
        sText.Append(vbCrLf)

        sText.Append("                                  COMMENTS")
        sText.Append(vbCrLf)
        sText.Append(vbCrLf)
        If Not IsDBNull(drTicket("remarks")) Then
            sSection = CStr(drTicket("remarks"))
            ' Remarks are wrapped at 80 only when longer than 80. Wrapped lines get no
            ' continuation prefix.
            If sSection.Length > 80 Then
                sSection = HelperFunc.WordWrap(80, sSection)
            End If
            sText.Append(sSection)
            sText.Append(vbCrLf)
        Else
            sText.Append("< NO COMMENTS >")
            sText.Append(vbCrLf)
        End If

        sText.Append(vbCrLf)

        sMembers = New StringBuilder(512)
        sText.Append("Mbrs : ")
        ' Only members whose show flag is true are listed, as codes separated by two spaces. With
        ' none shown, the line holds just "Mbrs : ".
        For Each drMembers In dtMember.Rows
            If CBool(drMembers.Item("show")) Then
                If sMembers.Length > 0 Then
                    sMembers.Append("  ")
                End If
                sMembers.Append(drMembers("code"))
            End If
        Next

        sSection = HelperFunc.WordWrap(79, sMembers.ToString())

        ' Wrapping can leave spaces at the start of continuation lines. Each Replace pass strips
        ' one leading space per line, so the loop repeats until none remain. For example, "A\r\n
        ' B" needs two passes to become "A\r\nB".
        Do While sSection.IndexOf(vbCrLf & " ") > 0
            sSection = sSection.Replace(vbCrLf & " ", vbCrLf)
        Loop
        sText.Append(sSection)
        sText.Append(vbCrLf)
        sText.Append(vbCrLf)

        If bShowDetailData Then
            sText.Append(vbCrLf)
            sText.Append(vbCrLf)

            If bShowInhouseComments Then
                sSection = ""
                If Not IsDBNull(drTicket("comments")) Then
                    sSection = CStr(drTicket("comments"))
                End If

                ' In-house comments wrap at 60. Continuation lines get 14 spaces and a colon,
                ' which matches the width of "IN-HOUSE CMMTS", so the text aligns under the first
                ' line's value. Null comments print the label alone.
                If sSection.Length > 60 Then
                    sSection = HelperFunc.WordWrap(60, sSection)
                End If

                sText.AppendFormat("IN-HOUSE CMMTS: {0}", sSection.Replace(vbCrLf, vbCrLf & "              : "))
                sText.Append(vbCrLf)
                sText.Append(vbCrLf)
            End If

            ' The member flag table is left out for web users and when there are no member rows.
            If Not theAppData.IsWebUser Then
                If dtMember.Rows.Count > 0 Then
                    sText.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Opr Sty Ctr")
                    sText.Append(vbCrLf)
                    sText.Append("========================================================================")
                    sText.Append(vbCrLf)

                    For Each drMembers In dtMember.Rows
                        ' The name is cut to 25 characters and padded to 25, and the code is
                        ' padded to 10, so the flag columns line up under the header.
                        sSection = CStr(drMembers("name"))
                        If sSection.Length > 25 Then
                            sSection = sSection.Substring(0, 25)
                        End If
                        sText.Append(CStr(drMembers.Item("code")).PadRight(10))
                        sText.Append(" ")
                        sText.Append(sSection.PadRight(25))
                        sText.Append(" ")
                        ' Act shows Y when rem_inactive is false, which is the reverse of the
                        ' other columns.
                        sText.Append(IIf(CBool(drMembers("rem_inactive")), "N", "Y"))
                        sText.Append("   ")
                        sText.Append(IIf(CBool(drMembers.Item("show")), "Y", "N"))
                        sText.Append("   ")
                        sText.Append(IIf(CBool(drMembers.Item("deliver")), "Y", "N"))
                        sText.Append("   ")

                        ' Each category column holds two characters, A for the add flag and R for
                        ' the remove flag, with a space when unset. Ctr has only the remove flag.
                        sText.Append(IIf(CBool(drMembers.Item("add_county")), "A", " "))
                        sText.Append(IIf(CBool(drMembers.Item("rem_county")), "R", " "))
                        sText.Append("  ")

                        sText.Append(IIf(CBool(drMembers.Item("add_place")), "A", " "))
                        sText.Append(IIf(CBool(drMembers.Item("rem_place")), "R", " "))
                        sText.Append("  ")

                        sText.Append(IIf(CBool(drMembers.Item("add_polygon")), "A", " "))
                        sText.Append(IIf(CBool(drMembers.Item("rem_polygon")), "R", " "))
                        sText.Append("  ")

                        sText.Append(IIf(CBool(drMembers.Item("add_operator")), "A", " "))
                        sText.Append(IIf(CBool(drMembers.Item("rem_operator")), "R", " "))
                        sText.Append("  ")

                        sText.Append(IIf(CBool(drMembers.Item("add_strategy")), "A", " "))
                        sText.Append(IIf(CBool(drMembers.Item("rem_strategy")), "R", " "))
                        sText.Append("  ")
                        sText.Append(IIf(CBool(drMembers.Item("rem_contractor")), "R", " "))
                        sText.Append("   ")

                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                    sText.Append(vbCrLf)
                End If
            End If
        End If

        Dim drSection As DataRow

        ' The delivery log needs a non-empty m_DT_Ticket_Deliveries. A Nothing table is skipped
        ' rather than read.
        If bShowDeliveries Or bShowDetailData Then
            If Not m_DT_Ticket_Deliveries Is Nothing Then
                If m_DT_Ticket_Deliveries.Rows.Count > 0 Then
                    sText.Append("Member     Name                           Delivered              Seq#  Type SID")
                    sText.Append(vbCrLf)
                    sText.Append("===============================================================================")
                    sText.Append(vbCrLf)
                    For Each drSection In m_DT_Ticket_Deliveries.Rows
                        sSection = CStr(drSection.Item("name"))
                        If sSection.Length > 30 Then
                            sSection = sSection.Substring(0, 30)
                        End If
                        sText.Append(CStr(drSection.Item("code")).PadRight(10))
                        sText.Append(" ")
                        sText.Append(sSection.PadRight(30))
                        sText.Append(" ")
                        ' Delivered times use a 12-hour clock with AM/PM. Names are cut and padded
                        ' to 30 to match the wider Name header.
                        dtDate = CDate(drSection.Item("delivered"))
                        sText.Append(dtDate.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sText.Append(" ")
                        sText.Append(CStr(drSection.Item("sequence")).PadRight(5))
                        sText.Append(" ")
                        sText.Append(CStr(drSection.Item("destination_type")).PadRight(4))
                        sText.Append("  ")
                        sText.Append(CStr(drSection.Item("sys_id")))
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                End If
            End If
        End If

        ' The polygon table lists every polygon row, including those hidden from the grid line
        ' above, with a Show column for that flag.
        If bShowDetailData Then
            If Not m_DT_Ticket_Polygons Is Nothing Then
                If Not m_DT_Ticket_Polygons.Rows.Count = 0 Then
                    sText.Append("Grid             Polygon  Show  Add")
                    sText.Append(vbCrLf)
                    sText.Append("===================================")
                    sText.Append(vbCrLf)
                    For Each drSection In m_DT_Ticket_Polygons.Rows
                        sText.Append(CStr(drSection.Item("name")).PadRight(16))
                        sText.Append(" ")
                        sText.Append(CInt(drSection.Item("polygon")).ToString.PadRight(9))
                        sText.Append(" ")
                        ' added for polygons
                        If bShowPolygon Then
                            sText.Append(IIf(CBool(drSection.Item("show")), "Y", "N"))
                        Else
                            sText.Append("Y")
                        End If
                        sText.Append("    ")
                        If bAddPolygon Then
                            sText.Append(IIf(CBool(drSection.Item("add_operator")), "Y", "N"))
                        Else
                            sText.Append("N")
                        End If
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                End If
            End If

            If Not m_DT_Ticket_Updates Is Nothing Then
                If Not m_DT_Ticket_Updates.Rows.Count = 0 Then
                    sText.Append("Updated                   Ticket    ")
                    sText.Append(vbCrLf)
                    sText.Append("=====================================")
                    sText.Append(vbCrLf)
                    For Each drSection In m_DT_Ticket_Updates.Rows
                        ' The date format gives 22 characters, for example "03/04/2024 01:05:09
                        ' PM", so padding to 25 leaves three spaces before the ticket number.
                        sText.Append(CDate(drSection.Item("updated")).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(25))
                        sText.Append(CStr(drSection.Item("new_ticket")))
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                End If
            End If

            If Not m_DT_Ticket_Verifies Is Nothing Then
                If Not m_DT_Ticket_Verifies.Rows.Count = 0 Then
                    sText.Append("Verified                Ticket        Rev  Account")
                    sText.Append(vbCrLf)
                    sText.Append("==========================================================")
                    sText.Append(vbCrLf)
                    For Each drSection In m_DT_Ticket_Verifies.Rows
                        ' Padding to 22 adds nothing for a normal timestamp. The two following
                        ' spaces make the gap under the header.
                        sText.Append(CDate(drSection.Item("verified")).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(22))
                        sText.Append("  ")
                        sText.Append(CStr(drSection.Item("ticket")).PadRight(12))
                        sText.Append("  ")
                        sText.Append(CStr(drSection.Item("revision")).PadRight(3))
                        sText.Append("  ")
                        sText.Append(CStr(drSection.Item("account")))
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                End If
            End If

            If Not m_DT_Ticket_Appointments Is Nothing Then
                If Not m_DT_Ticket_Appointments.Rows.Count = 0 Then
                    sText.Append("Member        Appointment Date")
                    sText.Append(vbCrLf)
                    sText.Append("==============================")
                    sText.Append(vbCrLf)
                    For Each drSection In m_DT_Ticket_Appointments.Rows
                        sText.Append(CStr(drSection("code")).PadRight(13))
                        sText.Append(" ")
                        sText.Append(CDate(drSection("appointment_date")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                End If
            End If

            Dim drResponses As DataRow

            If Not m_DT_Ticket_Responses Is Nothing Then
                If m_DT_Ticket_Responses.Rows.Count > 0 Then
                    sText.Append("Member        Response   Responded               Scheduled              SysID")
                    sText.Append(vbCrLf)
                    sText.Append("=============================================================================")
                    sText.Append(vbCrLf)
                    For Each drResponses In m_DT_Ticket_Responses.Rows
                        sText.Append(CStr(drResponses("code")).PadRight(14))
                        sText.Append(CStr(drResponses("response")).PadRight(11))
                        sText.Append(CDate(drResponses("responded")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sText.Append("  ")
                        ' A missing scheduled time is replaced by 25 spaces, the 22-character date
                        ' plus its three trailing spaces, so SysID stays aligned.
                        If Not IsDBNull(drResponses("scheduled")) Then
                            sText.Append(CDate(drResponses("scheduled")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                            sText.Append("   ")
                        Else
                            sText.Append("                         ")
                        End If
                        sText.Append(CStr(drResponses("sys_id")))
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                End If
            End If
        End If
        ' The text ends with whatever trailing blank lines the last printed section added.
        Return sText.ToString()
    End Function

#End Region

End Class
