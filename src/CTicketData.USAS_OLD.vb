' Builds a fixed-width plain-text rendering of one ticket from DataTables already loaded into this
' CTicketData instance, and returns it as one string with CRLF line breaks. The header, location,
' grid, work, caller, comment and member sections come from row 0 of m_DT_Ticket plus the polygon
' and member tables. When the caller asks for detail data, diagnostic tables for members,
' deliveries, polygons, updates, verifies, appointments and responses are appended after the
' member list. Each of those tables except the member table is printed only if it exists and has
' rows. All tables must be filled before the call, since nothing here reads from the database.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text

Partial Public Class CTicketData

    ''' <summary>
    ''' Returns the formatted ticket text, and bShowDetailData switches on the diagnostic tables.
    ''' Many columns are read with direct casts and no null check, so the row layout must contain
    ''' every column named here, and those columns must hold values.
    ''' </summary>
    Private Function GetFormattedTicket_USAS_OLD( _
            ByVal bShowDetailData As Boolean _
            ) As String

        ' The 8192 capacity is only an initial size, and the builder grows past it when a ticket
        ' has long remarks or many detail rows.
        Dim sb As StringBuilder = New StringBuilder(8192)

        ' Receives the word-wrapped list of member codes built near the end of the main section.
        Dim sTicketVersion As String

        Dim DR_Ticket As DataRow
        Dim DR_Ticket_Polygons As DataRow
        Dim DR_Ticket_Member As DataRow
        Dim sTemp As String
        Dim sDate As String
        Dim sTime As String
        Dim iLen As Integer
        Dim Dt As DateTime

        Dim DT_Ticket_Polygons As DataTable
        Dim DT_Ticket_Members As DataTable

        ' iShown counts the output rows of grid names, starting at 1. iGrids is the next column
        ' slot, from 1 to 3, within the current row.
        Dim iShown As Integer
        Dim iGrids As Integer


        'Set the table object to use
        DR_Ticket = Me.m_DT_Ticket.Rows(0)
        ' The header fields come from row 0 of m_DT_Ticket, so that table must hold at least one
        ' row. The polygon and member tables are read through these local aliases.
        DT_Ticket_Polygons = Me.m_DT_Ticket_Polygons
        DT_Ticket_Members = Me.m_DT_Ticket_Members

        ' The banner stamps the current local time, not a ticket time, so two renderings of the
        ' same ticket differ on this line. It uses a 12-hour clock with AM/PM.
        sb.AppendFormat("MBRCDE 00001 USAS {0} {1}-{2} {3} {4} {5} {6}", _
            Now.ToString("MM/dd/yyyy hh:mm tt"), _
            DR_Ticket("ticket"), _
            DR_Ticket("revision"), _
            DR_Ticket("priority"), _
            DR_Ticket("type"), _
            DR_Ticket("category"), _
            DR_Ticket("lookup"))

        sb.Append(vbCrLf)
        sb.Append(vbCrLf)

        ' These placeholders have the same widths as the formatted values: 10 characters for
        ' MM/dd/yyyy and 8 for hh:mm tt. A ticket with no completed time therefore keeps the same
        ' line layout.
        sDate = "  /  /    "
        sTime = "        "

        If Not IsDBNull(DR_Ticket("completed")) Then
            Dt = CType(DR_Ticket("completed"), DateTime)
            sDate = Dt.ToString("MM/dd/yyyy")
            sTime = Dt.ToString("hh:mm tt")
        End If

        sb.AppendFormat("Ticket : {0} Date: {1} Time: {2} Oper: {3} Chan: {4}", _
            DR_Ticket("ticket"), _
            sDate, _
            sTime, _
            DR_Ticket("account"), _
            DR_Ticket("channel"))

        sb.Append(vbCrLf)

        ' The Old Tkt line appears only when original_date is set. sDate and sTime are overwritten
        ' here, which does not touch the Ticket line because it has already been appended.
        If Not IsDBNull(DR_Ticket("original_date")) Then
            Dt = CType(DR_Ticket("original_date"), DateTime)
            sDate = Dt.ToString("MM/dd/yyyy")
            sTime = Dt.ToString("hh:mm tt")
            sb.AppendFormat("Old Tkt: {0} Date: {1} Time: {2} Oper: {3} Revision: {4}", _
                DR_Ticket("original_ticket"), _
                sDate, _
                sTime, _
                DR_Ticket("original_account"), _
                DR_Ticket("revision"))

            sb.Append(vbCrLf)
        End If

        ' county is cast straight to String and padded to 20 characters so that Place starts in a
        ' fixed column. This requires county to be non-null.
        sb.AppendFormat("State: {0} County: {1} Place: {2}", _
            DR_Ticket("state"), _
            CType(DR_Ticket("county"), String).PadRight(20), _
            DR_Ticket("place"))

        sb.Append(vbCrLf)

        If IsDBNull(DR_Ticket("location")) = True Then
            sb.Append("Locat:")
            sb.Append(vbCrLf)
        Else
            ' The "Locat: " prefix is part of the text being wrapped, so the first line's
            ' 70-character limit includes it.
            sTemp = DR_Ticket("location")
            sTemp = String.Format("Locat: {0}", sTemp)

            sTemp = HelperFunc.WordWrap(70, sTemp)
            ' After each line break the code inserts seven spaces, the width of "Locat: ", so
            ' continuation lines sit under the location text. The text always starts with
            ' "Locat:", so a break never falls at index 0.
            If sTemp.IndexOf(vbCrLf) > 0 Then
                'Pad w/extra spaces on the front end of each lines
                sTemp = sTemp.Replace(vbCrLf, vbCrLf & "       ")
            End If

            sb.Append(sTemp)
            sb.Append(vbCrLf)
        End If

        sb.Append("Address: ")

        ' A house number is printed only when, after trimming, it is non-empty and not "0", and it
        ' is followed by a space before the street. For example, " 0 " is dropped, which leaves
        ' "Address: " followed by the street.
        If Not IsDBNull(DR_Ticket("st_from_address")) Then

            sTemp = CType(DR_Ticket("st_from_address"), String).Trim
            If sTemp.Length > 0 And sTemp <> "0" Then
                sb.AppendFormat("{0} ", sTemp)
            End If
        End If

        If Not IsDBNull(DR_Ticket("street")) Then
            sb.Append(DR_Ticket("street"))
        End If


        sb.Append(vbCrLf)

        ' When cross1 is null the whole X/ST line is left out, with no empty placeholder.
        If Not IsDBNull(DR_Ticket("cross1")) Then
            sb.AppendFormat("X/ST   : {0}", DR_Ticket("cross1"))
            sb.Append(vbCrLf)
        End If

        Dim bWhitePaint As Boolean
        Dim sWhitePaint As String
        ' white_paint is converted without a null check. Its Y/N value is shown as the Delineated
        ' mark beside the grid names.
        bWhitePaint = CType(DR_Ticket("white_paint"), Boolean)

        If bWhitePaint = True Then
            sWhitePaint = "Y"
        Else
            sWhitePaint = "N"
        End If

        sb.Append("Grids: ")

        iGrids = 1
        iShown = 1

        ' Names of polygon rows flagged show are laid out three per line in 13-character columns,
        ' and the Delineated mark follows only the first complete row. With five shown grids, row
        ' one holds names 1 to 3 plus " Delineated: Y" and a CRLF, and row two holds names 4 and 5
        ' with iGrids left at 3.
        For Each DR_Ticket_Polygons In DT_Ticket_Polygons.Rows

            Dim bShow As Boolean

            bShow = CType(DR_Ticket_Polygons("show"), Boolean)

            If bShow = True Then

                sTemp = CType(DR_Ticket_Polygons("name"), String).PadRight(13)
                sb.Append(sTemp)
                iGrids = iGrids + 1
                ' Reaching slot 4 means three names are on the line, so the counter resets and the
                ' line is closed.
                If iGrids = 4 Then
                    iGrids = 1
                    If iShown = 1 Then 'First row of grids
                        'Add Mark 
                        sb.AppendFormat(" Delineated: {0}", sWhitePaint)
                    End If

                    sb.Append(vbCrLf)
                    iShown = iShown + 1
                End If
            End If

        Next 'For Each DR_Ticket_Polygons In DT_Ticket_Polygons.Rows

        ' After the loop iGrids is always between 1 and 3, so this branch runs only when the first
        ' row was never completed and the mark has not yet been written.
        If iShown = 1 And iGrids < 4 Then

            ' The code appends one 13-space blank for each value from the current counter through
            ' 4. Two shown grids leave iGrids at 3, which gives two blanks before the mark, and no
            ' shown grids give four blanks.
            For iGrids = iGrids To 4
                sb.AppendFormat("             ")
            Next

            sb.AppendFormat(" Delineated: {0}", sWhitePaint)

        End If

        ' This ends the last partial row. When the number of shown grids is a multiple of three,
        ' the loop has already ended the line, so a blank line follows.
        sb.Append(vbCrLf)

        sb.AppendFormat("Work : {0}", DR_Ticket("work_type"))
        sb.Append(vbCrLf)

        ' work_date is converted implicitly and must be non-null. Its time uses the 24-hour HH:mm
        ' format, unlike the 12-hour times elsewhere on the ticket.
        Dt = DR_Ticket("work_date")

        sb.AppendFormat("Work date: {0} Time: {1} Hrs notc: {2} Work hrs: {3} Priority: {4}", _
            Dt.ToString("MM/dd/yyyy"), _
            Dt.ToString("HH:mm"), _
            DR_Ticket("hours_notice_clock"), _
            DR_Ticket("hours_notice_business"), _
            DR_Ticket("priority"))

        sb.Append(vbCrLf)
        ' instructions is padded to 30 characters so that Permit lines up, and the cast requires a
        ' non-null value.
        sb.AppendFormat("Instruct : {0}   Permit   : {1}", _
                        CType(DR_Ticket("instructions"), String).PadRight(30), _
                        DR_Ticket("permit"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Done for : {0}", DR_Ticket("done_for"))
        sb.Append(vbCrLf)
        sb.Append(vbCrLf)

        ' The company name is padded to 30 characters so that Caller starts in a fixed column.
        sb.AppendFormat("Company: {0} Caller: {1}", _
                    CType(DR_Ticket("name"), String).PadRight(30), _
                    DR_Ticket("caller"))

        sb.Append(vbCrLf)

        sb.AppendFormat("Address: {0}", DR_Ticket("address1"))

        sb.Append(vbCrLf)

        sb.AppendFormat("Co addr: {0}", DR_Ticket("address2"))

        sb.Append(vbCrLf)
        ' City and cstate are joined with a comma and padded to 30 characters so that Zip aligns.
        ' fax is cast to String before it is passed to HelperFunc.FormatPhone.
        sTemp = String.Format("{0}, {1}", DR_Ticket("city"), DR_Ticket("cstate"))
        sb.AppendFormat("City&St: {0} Zip: {1} Fax: {2}", _
                        sTemp.PadRight(30), _
                        DR_Ticket("zip"), _
                        HelperFunc.FormatPhone(CType(DR_Ticket("fax"), String)))

        sb.Append(vbCrLf)
        sb.AppendFormat("Phone: {0}", DR_Ticket("phone"))

        ' The extension and the call-back time are added to the phone line only when they are
        ' non-null and non-blank after trimming.
        If Not IsDBNull(DR_Ticket("phone_ext")) Then
            sTemp = CType(DR_Ticket("phone_ext"), String).Trim
            iLen = sTemp.Length
            If iLen > 0 Then
                sb.AppendFormat(" Ext: {0}", sTemp)
            End If
        End If

        If Not IsDBNull(DR_Ticket("best_time")) Then
            sTemp = CType(DR_Ticket("best_time"), String).Trim
            iLen = sTemp.Length
            If iLen > 0 Then
                sb.AppendFormat(" Call back: {0}", sTemp)
            End If
        End If

        sb.Append(vbCrLf)

        ' contact is padded to 20 characters so that the contact phone starts in a fixed column.
        sb.AppendFormat("Formn: {0}", CType(DR_Ticket("contact"), String).PadRight(20))
        sb.AppendFormat(" Phone: {0}", DR_Ticket("contact_phone"))

        If Not IsDBNull(DR_Ticket("contact_phone_ext")) Then
            sTemp = CType(DR_Ticket("contact_phone_ext"), String).Trim
            iLen = sTemp.Length
            If iLen > 0 Then
                sb.AppendFormat(" Ext: {0}", sTemp)
            End If
        End If

        sb.Append(vbCrLf)

        ' When email is null or blank the Email line is left out entirely.
        If Not IsDBNull(DR_Ticket("email")) Then
            sTemp = CType(DR_Ticket("email"), String).Trim
            iLen = sTemp.Length
            If iLen > 0 Then
                sb.AppendFormat("Email: {0}", sTemp)
                sb.Append(vbCrLf)
            End If

        End If

        sb.Append(vbCrLf)

        sb.Append("                                  COMMENTS")
        sb.Append(vbCrLf)
        sb.Append(vbCrLf)

        ' Remarks longer than 80 characters are wrapped at 80, and shorter remarks are appended as
        ' they are. Null remarks produce the "< NO COMMENTS >" placeholder instead.
        If Not IsDBNull(DR_Ticket("remarks")) Then
            sTemp = DR_Ticket("remarks")

            If sTemp.Length > 80 Then
                sTemp = HelperFunc.WordWrap(80, sTemp)
            End If

            sb.Append(sTemp)
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
        Else
            sb.Append("< NO COMMENTS >")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
        End If

        Dim sbRecipients As StringBuilder
        sbRecipients = New StringBuilder(512)

        ' Only members flagged show are listed, and their codes are separated by two spaces. The
        ' first code gets no separator because the builder is still empty at that point.
        For Each DR_Ticket_Member In DT_Ticket_Members.Rows

            Dim bShow As Boolean

            '8/22/05 - UPDA had 3 rows for Yadkin County North Carolina (NC5365)
            'Two of the rows have county populated and one has county null
            'Damage and ticket only showed UPDA once.  Test in CTicketData.

            bShow = CType(DR_Ticket_Member("show"), Boolean)

            If bShow = True Then
                If sbRecipients.Length > 0 Then
                    sbRecipients.Append("  ")
                End If

                sbRecipients.Append(DR_Ticket_Member("code"))
            End If
        Next

        ' The member codes are wrapped at 79 characters. Each break is then followed by seven
        ' spaces, the width of "Mbrs : ", so continuation lines align under the first code.
        sTicketVersion = HelperFunc.WordWrap(79, sbRecipients.ToString)

        sb.Append("Mbrs : ")
        sb.Append(sTicketVersion.Replace(vbCrLf, String.Format("{0}       ", vbCrLf)))
        sb.Append(vbCrLf)

        'Source B739858 Start----------------------------
        'Always include Data Selection Criteria -  USAS
        If (bShowDetailData) Then

            ' Two blank lines separate the diagnostic tables from the member list.
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)

            ' Each diagnostic table follows the same pattern: a column header, a rule line, one
            ' fixed-width line per row, and a trailing blank line.
            If DT_Ticket_Members.Rows.Count > 0 Then

                'Write main section header
                sb.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Opr Sty Ctr")
                sb.Append(vbCrLf)

                'Write sub-section header
                sb.Append("========================================================================")
                sb.Append(vbCrLf)

                ' Every member row is listed, including hidden ones. The name is cut to 25
                ' characters and padded so the flag columns align. Act prints N when rem_inactive
                ' is true. Each add/remove pair prints A, R or blanks in a two-character cell.
                For Each DR_Ticket_Member In DT_Ticket_Members.Rows
                    sTemp = CType(DR_Ticket_Member("name"), String)
                    If sTemp.Length > 25 Then
                        sTemp = sTemp.Substring(0, 25)
                    End If
                    sb.Append(CType(DR_Ticket_Member("code"), String).PadRight(10))
                    sb.Append(" ")
                    sb.Append(sTemp.PadRight(25))
                    sb.Append(" ")
                    sb.Append(IIf(CType(DR_Ticket_Member("rem_inactive"), Boolean) = True, "N", "Y"))
                    sb.Append("   ")
                    sb.Append(IIf(CType(DR_Ticket_Member("show"), Boolean), "Y", "N"))
                    sb.Append("   ")
                    sb.Append(IIf(CType(DR_Ticket_Member("deliver"), Boolean), "Y", "N"))
                    sb.Append("   ")
                    sb.Append(IIf(CType(DR_Ticket_Member("add_county"), Boolean), "A", " "))
                    sb.Append(IIf(CType(DR_Ticket_Member("rem_county"), Boolean), "R", " "))
                    sb.Append("  ")
                    sb.Append(IIf(CType(DR_Ticket_Member("add_place"), Boolean), "A", " "))
                    sb.Append(IIf(CType(DR_Ticket_Member("rem_place"), Boolean), "R", " "))
                    sb.Append("  ")
                    sb.Append(IIf(CType(DR_Ticket_Member("add_polygon"), Boolean), "A", " "))
                    sb.Append(IIf(CType(DR_Ticket_Member("rem_polygon"), Boolean), "R", " "))
                    sb.Append("  ")
                    sb.Append(IIf(CType(DR_Ticket_Member("add_operator"), Boolean), "A", " "))
                    sb.Append(IIf(CType(DR_Ticket_Member("rem_operator"), Boolean), "R", " "))
                    sb.Append("  ")
                    sb.Append(IIf(CType(DR_Ticket_Member("add_strategy"), Boolean), "A", " "))
                    sb.Append(IIf(CType(DR_Ticket_Member("rem_strategy"), Boolean), "R", " "))
                    sb.Append("  ")
                    sb.Append(IIf(CType(DR_Ticket_Member("rem_contractor"), Boolean), "R", " "))
                    sb.Append("   ")
                    sb.Append(vbCrLf)
                Next

                sb.Append(vbCrLf)
                sb.Append(vbCrLf)

            End If

            If Not m_DT_Ticket_Deliveries Is Nothing Then

                If m_DT_Ticket_Deliveries.Rows.Count > 0 Then

                    'Write main section header
                    sb.Append("Member     Name                           Delivered              Seq#  Type SID")
                    sb.Append(vbCrLf)

                    'Write sub-section header
                    sb.Append("===============================================================================")
                    sb.Append(vbCrLf)

                    ' DR_Ticket_Member is reused to walk the rows of each diagnostic table.
                    ' Delivery names are cut to 30 characters and padded to 30 so that the
                    ' Delivered timestamp column lines up.
                    For Each DR_Ticket_Member In m_DT_Ticket_Deliveries.Rows
                        sTemp = CType(DR_Ticket_Member("name"), String)
                        If sTemp.Length > 30 Then
                            sTemp = sTemp.Substring(0, 30)
                        End If
                        sb.Append(CType(DR_Ticket_Member("code"), String).PadRight(10))
                        sb.Append(" ")
                        sb.Append(sTemp.PadRight(30))
                        sb.Append(" ")
                        Dim dtvalue As DateTime = DR_Ticket_Member("delivered")
                        sb.Append(dtvalue.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sb.Append(" ")
                        sb.Append(CType(DR_Ticket_Member("sequence"), String).PadRight(5))
                        sb.Append(" ")
                        sb.Append(CType(DR_Ticket_Member("destination_type"), String).PadRight(4))
                        sb.Append("  ")
                        sb.Append(CType(DR_Ticket_Member("sys_id"), String))
                        sb.Append(vbCrLf)
                    Next

                    sb.Append(vbCrLf)
                End If
            End If

            If Not m_DT_Ticket_Polygons Is Nothing Then

                If m_DT_Ticket_Polygons.Rows.Count > 0 Then

                    'Write main section header
                    sb.Append("Grid             Polygon  Show  Add")
                    sb.Append(vbCrLf)

                    'Write sub-section header
                    sb.Append("===================================")
                    sb.Append(vbCrLf)

                    ' Unlike the Grids line, this table lists every polygon row, including rows
                    ' with show set to False. The polygon number is padded to 9 characters.
                    For Each DR_Ticket_Member In m_DT_Ticket_Polygons.Rows
                        sb.Append(CType(DR_Ticket_Member("name"), String).PadRight(16))
                        sb.Append(" ")
                        sb.Append(CType(DR_Ticket_Member("polygon"), Integer).ToString.PadRight(9))
                        sb.Append(" ")
                        sb.Append(IIf(CType(DR_Ticket_Member("show"), Boolean), "Y", "N"))
                        sb.Append("    ")
                        sb.Append(IIf(CType(DR_Ticket_Member("add_operator"), Boolean), "Y", "N"))
                        sb.Append(vbCrLf)
                    Next

                    sb.Append(vbCrLf)
                End If
            End If

            If Not m_DT_Ticket_Updates Is Nothing Then

                If m_DT_Ticket_Updates.Rows.Count > 0 Then

                    'Write main section header
                    sb.Append("Updated                   Ticket    ")
                    sb.Append(vbCrLf)

                    'Write sub-section header
                    sb.Append("=====================================")
                    sb.Append(vbCrLf)

                    ' The 22-character timestamp is padded to 25 characters, which places the new
                    ' ticket number in a fixed column.
                    For Each DR_Ticket_Member In m_DT_Ticket_Updates.Rows
                        Dim dtValue As DateTime = DR_Ticket_Member("updated")
                        sb.Append(dtValue.ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(25))
                        sb.Append(CType(DR_Ticket_Member("new_ticket"), String))
                        sb.Append(vbCrLf)
                    Next
                    sb.Append(vbCrLf)
                End If
            End If

            If Not m_DT_Ticket_Verifies Is Nothing Then

                If m_DT_Ticket_Verifies.Rows.Count > 0 Then

                    sb.Append("Verified                Ticket        Rev  Account")
                    sb.Append(vbCrLf)

                    'Write sub-section header
                    sb.Append("==========================================================")
                    sb.Append(vbCrLf)

                    ' The formatted timestamp is already 22 characters long, so PadRight(22)
                    ' leaves it as it is, and two spaces separate it from the ticket number.
                    For Each DR_Ticket_Member In m_DT_Ticket_Verifies.Rows
                        Dim dtValue As DateTime = DR_Ticket_Member("verified")
                        sb.Append(dtValue.ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(22))
                        sb.Append("  ")
                        sb.Append(CType(DR_Ticket_Member("ticket"), String).PadRight(12))
                        sb.Append("  ")
                        sb.Append(CType(DR_Ticket_Member("revision"), String).PadRight(3))
                        sb.Append("  ")
                        sb.Append(CType(DR_Ticket_Member("account"), String))
                        sb.Append(vbCrLf)
                    Next
                    sb.Append(vbCrLf)
                End If

            End If

            If Not Me.m_DT_Ticket_Appointments Is Nothing Then

                If Me.m_DT_Ticket_Appointments.Rows.Count > 0 Then

                    'Write main section header
                    sb.Append("Member        Appointment Date")
                    sb.Append(vbCrLf)

                    'Write sub-section header
                    sb.Append("==============================")
                    sb.Append(vbCrLf)

                    ' The code is padded to 13 characters, and with the following space the
                    ' appointment date starts at column 14.
                    For Each DR_Ticket_Member In Me.m_DT_Ticket_Appointments.Rows

                        sb.Append(CType(DR_Ticket_Member("code"), String).PadRight(13))
                        sb.Append(" ")
                        Dim dtValue As Date = DR_Ticket_Member("appointment_date")
                        sb.Append(dtValue.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sb.Append(vbCrLf)
                    Next
                    sb.Append(vbCrLf)

                End If
            End If

            If Not Me.m_DT_Ticket_Responses Is Nothing Then

                If Me.m_DT_Ticket_Responses.Rows.Count > 0 Then

                    'Write main section header
                    sb.Append("Member        Response   Responded               Scheduled              SysID")
                    sb.Append(vbCrLf)

                    'Write sub-section header
                    sb.Append("=============================================================================")
                    sb.Append(vbCrLf)

                    ' The code and response are padded to 14 and 11 characters, so the Responded
                    ' timestamp starts at column 25.
                    For Each DR_Ticket_Member In Me.m_DT_Ticket_Responses.Rows
                        sb.Append(CType(DR_Ticket_Member("code"), String).PadRight(14))
                        sb.Append(CType(DR_Ticket_Member("response"), String).PadRight(11))
                        Dim dtValue As Date = DR_Ticket_Member("responded")
                        sb.Append(dtValue.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sb.Append("  ")
                        ' A null scheduled value is replaced by 25 spaces, which equals a
                        ' 22-character timestamp plus the three spaces after it, so SysID stays
                        ' aligned.
                        If Not IsDBNull(DR_Ticket_Member("scheduled")) Then
                            Dim dtValue2 As Date = DR_Ticket_Member("scheduled")
                            sb.Append(dtValue2.ToString("MM/dd/yyyy hh:mm:ss tt"))
                            sb.Append("   ")
                        Else
                            sb.Append("                         ")
                        End If
                        sb.Append(CType(DR_Ticket_Member("sys_id"), String))
                        sb.Append(vbCrLf)
                    Next
                    sb.Append(vbCrLf)

                End If
            End If

        End If
        'Source B739858 End----------------------------

        Return sb.ToString

    End Function

End Class
