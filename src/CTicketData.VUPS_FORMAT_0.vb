' Renders one ticket as fixed-width plain text with CRLF line breaks, reading the first row of
' m_DT_Ticket and the class's polygon, member, delivery, verify, response and update tables. The
' ticket header, dates, location, caller and company block, grid list and member list are always
' written. The per-table detail listings follow only when bShowDetailData is true. All of these
' tables belong to the shared CTicketData instance, so they must be filled before this function
' runs. The function only reads them.
Option Explicit On 

Imports System
Imports System.IO.Directory
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic
Imports TicketSearch.HelperFunc

Partial Public Class CTicketData


#Region "FORMATTED TICKET CODE"
    ' *************************************** VUPS_FORMAT_0
    Private Function GetFormattedTicket_VUPS_FORMAT_0(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean) As String
        ' The 8192-character starting capacity lets a typical ticket be built without the buffer
        ' growing again.
        Dim sb As New System.Text.StringBuilder(8192)

        Dim ii As Integer
        Dim dr As DataRow

        ' Only the first ticket row is read. The table must hold at least one row, or Rows(0)
        ' throws.
        dr = m_DT_Ticket.Rows(0)

        ' Every date is converted up front with CDate. A DBNull in any of these nine columns
        ' throws before any text is built.
        Dim dtOriginal As DateTime = CDate(dr("original_date"))

        Dim dtCompleted As DateTime = CDate(dr("completed"))
        Dim dtStarted As DateTime = CDate(dr("started"))
        Dim dtWorkDate As DateTime = CDate(dr("work_date"))
        Dim dtUpdate As DateTime = CDate(dr("replace_by_date"))
        Dim dtMeetDate As DateTime = CDate(dr("meet_date"))
        Dim dtDueDate As DateTime = CDate(dr("response_due"))
        Dim dtProjectEndDate As DateTime = CDate(dr("project_end_date"))
        Dim dtExpireDate As DateTime = CDate(dr("expires"))


        Dim sAddr As String
        Dim strOriginalTicket As String = ""
        Dim sLine As String

        sAddr = ""

        Dim sCross1 As String
        Dim sCross2 As String

        sCross1 = CStr(dr("cross1")).Trim
        sCross2 = CStr(dr("cross2")).Trim

        Try
            ' Val reads leading digits, so "120A" gives 120 and non-numeric text gives 0. A number
            ' too large for Integer throws and is caught below, leaving no address. For example,
            ' 100 and 120 give "100-120", and 100 and 100 give "100". A from-address of 0 gives an
            ' empty address even when the to-address is set.
            Dim iAddr1 As Integer = Val(CStr(dr("st_from_address")))
            Dim iAddr2 As Integer = Val(CStr(dr("st_to_address")))
            If iAddr1 > 0 Then
                If iAddr1 <> iAddr2 Then
                    sAddr = String.Format("{0}-{1}", iAddr1, iAddr2)
                Else
                    sAddr = iAddr1.ToString
                End If
            End If
        Catch ex As Exception
            sAddr = ""
        End Try

        ' Old Ticket
        If IsDBNull(dr("original_ticket")) = False Then
            ' A DBNull original ticket leaves "Old Tkt No:" empty. A present but blank one falls
            ' back to the current ticket number.
            strOriginalTicket = CStr(dr("original_ticket")).Trim
            If strOriginalTicket.Length = 0 Then
                strOriginalTicket = dr("ticket")
            End If
        End If

        ' SECTION 1:
        sb.AppendFormat("MBRCD 00001 VUPSa {0} {1}-{2}          {3}", dtCompleted.ToString("MM/dd/yy HH:mm:ss"), dr("ticket"), dr("revision"), dr("priority"))
        sb.Append(vbCrLf)
        sb.Append(vbCrLf)
        ' {0,-37:G} left-aligns the ticket-revision in 37 characters. Longer values are not cut,
        ' so the columns after it shift right.
        sb.AppendFormat("Ticket No:  {0,-37:G} {1} {2} {3} {4}", String.Format("{0}-{1}", dr("ticket"), dr("revision")), dr("type"), dr("lookup"), dr("priority"), dr("category"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Transmit        Date: {0}   Time: {1}   Op: {2}", dtCompleted.ToString("MM/dd/yy"), dtCompleted.ToString("hh:mm tt"), dr("account"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Call            Date: {0}   Time: {1}", dtStarted.ToString("MM/dd/yy"), dtStarted.ToString("hh:mm tt"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Requested By    Date: {0}   Time: {1}", dtWorkDate.ToString("MM/dd/yy"), dtWorkDate.ToString("hh:mm tt"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Update By       Date: {0}   Time: {1}", dtUpdate.ToString("MM/dd/yy"), dtUpdate.ToString("hh:mm tt"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Due By          Date: {0}   Time: {1}", dtDueDate.ToString("MM/dd/yy"), dtDueDate.ToString("hh:mm tt"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Expires         Date: {0}   Time: {1}", dtExpireDate.ToString("MM/dd/yy"), dtExpireDate.ToString("hh:mm tt"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Old Tkt No: {0}", strOriginalTicket)
        sb.Append(vbCrLf)
        sb.AppendFormat("Original Call   Date: {0}   Time: {1}   Op: {2}", dtOriginal.ToString("MM/dd/yy"), dtOriginal.ToString("hh:mm tt"), dr("original_account"))
        sb.Append(vbCrLf)

        sb.Append(vbCrLf)
        ' The -21 and -35 widths line up County, Place and State. Wider values push later fields
        ' right rather than being truncated.
        sb.AppendFormat("City/Co:{0,-21:G} Place:{1,-35:G} State:{2}", dr("county"), dr("place"), dr("state"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Address:     {0,-16:G} Street: {1}", sAddr, dr("street"))
        sb.Append(vbCrLf)
        ' Each cross-street line appears only when its trimmed value is non-blank. The
        ' intersection flag rides only on the Cross 1 line, so it is never shown when cross1 is
        ' blank.
        If sCross1.Length > 0 Then
            sb.AppendFormat("Cross 1:     {0,-49:G} Intersection: {1}", sCross1, IIf(CBool(dr("intersection")), "Y", "N"))
            sb.Append(vbCrLf)
        End If
        If sCross2.Length > 0 Then
            sb.AppendFormat("Cross 2:     {0}", sCross2)
            sb.Append(vbCrLf)
        End If

        sb.Append(vbCrLf)
        sb.AppendFormat("Type of Work:   {0}", dr("work_type"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Work Done For:  {0}", dr("done_for"))
        sb.Append(vbCrLf)

        Dim sLocation As String = ""

        If IsDBNull(dr("location")) = False Then
            sLocation = CStr(dr("location"))
            sLine = String.Format("Location:       {0}", sLocation)
            ' WordWrap is given the whole line including the 16-character label "Location:
            ' ". Each later line break is then followed by 16 spaces so continuation text lines up
            ' under the value. This indent is added after wrapping, so it is not counted in the 70
            ' width.
            sLine = HelperFunc.WordWrap(70, sLine)
            If sLine.IndexOf(vbCrLf) > 0 Then
                sLine = sLine.Replace(vbCrLf, vbCrLf & "                ")
            End If
            sb.Append(sLine)
            sb.Append(vbCrLf)
        Else
            ' A null location still writes the label, so the line count of the header block stays
            ' the same.
            sb.Append("Location: ")
            sb.Append(vbCrLf)
        End If

        Dim sInstructions As String

        ' CStr on a DBNull map reference throws, so this column must be non-null. A blank value
        ' prints as "(NONE)".
        sInstructions = CStr(dr("map_reference")).Trim
        If sInstructions.Length = 0 Then
            sInstructions = "(NONE)"
        End If

        sb.AppendFormat("Instructions:   CALLER MAP REF {0}", sInstructions)
        sb.Append(vbCrLf)

        Dim sRemarks As String = ""

        If IsDBNull(dr("remarks")) = False Then
            sRemarks = CStr(dr("remarks"))
            ' Remarks have no label of their own. The 16 leading spaces match the width of
            ' "Instructions:   ", so remarks read as continuation lines of the instructions.
            sLine = String.Format("                {0}", sRemarks)
            sLine = HelperFunc.WordWrap(70, sLine)
            If sLine.IndexOf(vbCrLf) > 0 Then
                sLine = sLine.Replace(vbCrLf, vbCrLf & "                ")
            End If
            sb.Append(sLine)
            sb.Append(vbCrLf)
        End If

        sb.Append(vbCrLf)
        ' Each Boolean column becomes Y or N. CBool throws on DBNull, so these flags must be set.
        sb.AppendFormat("Whitelined: {0}   Blasting: {1}   Boring: {2}", IIf(CBool(dr("white_paint")), "Y", "N"), IIf(CBool(dr("blasting")), "Y", "N"), IIf(CBool(dr("boring")), "Y", "N"))
        sb.Append(vbCrLf)
        sb.Append(vbCrLf)
        sb.AppendFormat("Company:        {0,-45:G} Type: {1}", dr("name"), dr("caller_type"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Co. Address:    {0}", dr("address1"))
        sb.Append(vbCrLf)
        ' The line is skipped when address2 is blank after trimming, but a non-blank value is
        ' printed untrimmed.
        sLine = CStr(dr("address2")).Trim
        If sLine.Length > 0 Then
            sb.AppendFormat("Co. Address 2:  {0}", dr("address2"))
            sb.Append(vbCrLf)
        End If
        sb.AppendFormat("City:           {0}  State:{1}  Zip:{2}", dr("city"), dr("cstate"), dr("zip"))
        sb.Append(vbCrLf)
        sb.AppendFormat("Company Phone:  {0}", HELPER_FormatPhone(CStr(dr("phone"))))
        sb.Append(vbCrLf)
        ' The contact line gains an "Ext:" field only when an extension is present. The fax line
        ' below follows the same rule.
        If CStr(dr("caller_phone_ext")).Trim.Length = 0 Then
            sb.AppendFormat("Contact Name:   {0,-27:G} Contact Phone:{1}", dr("caller"), HELPER_FormatPhone(CStr(dr("caller_phone"))))
        Else
            sb.AppendFormat("Contact Name:   {0,-27:G} Contact Phone:{1} Ext:{2}", dr("caller"), HELPER_FormatPhone(CStr(dr("caller_phone"))), dr("caller_phone_ext"))
        End If
        sb.Append(vbCrLf)
        If CStr(dr("fax_ext")).Trim.Length = 0 Then
            sb.AppendFormat("Call Back Time: {0,-22:G} Contact Fax  :{1}", dr("best_time"), HELPER_FormatPhone(CStr(dr("fax"))))
        Else
            sb.AppendFormat("Call Back Time: {0,-22:G} Contact Fax  :{1} Ext:{2}", dr("best_time"), HELPER_FormatPhone(CStr(dr("fax"))), dr("fax_ext"))
        End If
        sb.Append(vbCrLf)
        ' The email line is left out entirely when the trimmed value is blank.
        If CStr(dr("email")).Trim.Length > 0 Then
            sb.AppendFormat("Email:          {0}", dr("email"))
            sb.Append(vbCrLf)
        End If

        sb.Append(vbCrLf)

        sb.Append("Mapbook:  ")
        sb.Append(vbCrLf)
        sb.Append("Grids:    ")

        ii = 1

        Dim drPolygon As DataRow
        Dim iCount As Integer = 0
        Dim iGridlet As Integer
        Dim strName As String

        ' Grid names are written four per "Grids:" line, each padded to 13 characters plus one
        ' space. The count is checked before appending, so exactly four polygons give one line,
        ' and five give a full line plus one holding a single name. With no polygons, a single
        ' empty "Grids:" line remains.
        For Each drPolygon In m_DT_Ticket_Polygons.Rows
            If iCount = 4 Then
                sb.Append(vbCrLf)
                sb.Append("Grids:    ")
                iCount = 0
            End If
            iGridlet = CInt(drPolygon("gridlet"))
            ' A gridlet from 0 to 55 is appended with a zero-padded two-digit suffix, so name X
            ' with gridlet 7 prints "X-07" and gridlet 12 prints "X-12". Any other gridlet prints
            ' the bare name.
            If iGridlet >= 0 And iGridlet <= 55 Then
                strName = String.Format("{0}-{1}{2}", CStr(drPolygon("name")), IIf(iGridlet < 10, "0", ""), iGridlet)
            Else
                strName = CStr(drPolygon("name"))
            End If

            sb.AppendFormat("{0,-13:G}", strName)
            sb.Append(" ")
            iCount += 1
        Next

        sb.Append(vbCrLf)
        sb.Append(vbCrLf)

        sb.Append("Members:")
        sb.Append(vbCrLf)


        iCount = 0
        ' Only members whose show flag is set are listed, two per line. iCount toggles between 0
        ' and 1 through Mod 2.
        For Each drMember As DataRow In m_DT_Ticket_Members.Rows
            If CBool(drMember("show")) = True Then

                sLine = CStr(drMember("name")).Trim
                ' Names are cut to 28 characters, so the left column is always 6 + 3 + 28 = 37
                ' characters wide when the code fits in 6. The right entry is left unpadded
                ' because it ends the line.
                If sLine.Length > 28 Then
                    sLine = sLine.Substring(0, 28)
                End If

                If iCount = 0 Then
                    sb.AppendFormat("{0,-6:G} = {1,-28:G}", CStr(drMember("code")).Trim, sLine)
                Else
                    sb.AppendFormat(" {0,-6:G} = {1}", CStr(drMember("code")).Trim, sLine)
                    sb.Append(vbCrLf)
                End If
                iCount = (iCount + 1) Mod 2
            End If
        Next

        ' An odd number of shown members leaves the last line open, so it is closed here before
        ' the blank line.
        If iCount = 1 Then
            sb.Append(vbCrLf)
        End If

        sb.Append(vbCrLf)
        sb.Append("Seq No:   1 A")
        sb.Append(vbCrLf)

        ' The sections below are diagnostic listings of every related row, including members
        ' hidden from the list above.
        If bShowDetailData = True Then

            ' MEMBER DATA
            If m_DT_Ticket_Members.Rows.Count > 0 Then
                ' Columns are Y/N for active, shown and delivered. They are followed by add/remove
                ' markers for county, place, polygon, street, operator and strategy, and a remove
                ' marker for contractor.
                sb.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Shp Opr Sty Ctr" & vbCrLf)
                sb.Append("============================================================================" & vbCrLf)

                For Each row As DataRow In m_DT_Ticket_Members.Rows
                    Dim strMemberName As String

                    strMemberName = CStr(row("name"))
                    ' Names are cut to 25 so the fixed columns after them stay aligned.
                    If strMemberName.Length > 25 Then strMemberName = strMemberName.Substring(0, 25)

                    sb.Append(row("code").PadRight(10) & " " & _
                              strMemberName.PadRight(25) & " " & _
                              IIf(CBool(row("rem_inactive")), "N", "Y") & "   " & _
                              IIf(CBool(row("show")), "Y", "N") & "   " & _
                              IIf(CBool(row("deliver")), "Y", "N") & "   ")

                    ' Each pair prints "A" for add and "R" for remove, padded to 4. Both set gives
                    ' "AR", and neither gives four spaces.
                    sb.Append((IIf(CBool(row("add_county")), "A", " ") & IIf(CBool(row("rem_county")), "R", " ")).PadRight(4))
                    sb.Append((IIf(CBool(row("add_place")), "A", " ") & IIf(CBool(row("rem_place")), "R", " ")).PadRight(4))
                    sb.Append((IIf(CBool(row("add_polygon")), "A", " ") & IIf(CBool(row("rem_polygon")), "R", " ")).PadRight(4))
                    sb.Append((IIf(CBool(row("add_street")), "A", " ") & IIf(CBool(row("rem_street")), "R", " ")).PadRight(4))
                    sb.Append((IIf(CBool(row("add_operator")), "A", " ") & IIf(CBool(row("rem_operator")), "R", " ")).PadRight(4))
                    sb.Append((IIf(CBool(row("add_strategy")), "A", " ") & IIf(CBool(row("rem_strategy")), "R", " ")).PadRight(4))
                    sb.Append(IIf(CBool(row("rem_contractor")), "R", " ").PadRight(4) & vbCrLf)
                Next
                sb.Append(vbCrLf)
            End If

            ' DELIVERY DATA
            If m_DT_Ticket_Deliveries IsNot Nothing Then
                If m_DT_Ticket_Deliveries.Rows.Count > 0 Then
                    sb.Append("Member     Name                           Delivered              Seq#  Type SID" & vbCrLf)
                    sb.Append("===============================================================================" & vbCrLf)
                    For Each rowDeliveries As DataRow In m_DT_Ticket_Deliveries.Rows
                        Dim strDeliveryName As String
                        strDeliveryName = CStr(rowDeliveries("name"))
                        ' Names are cut to 30 to hold the Delivered column in place. The VB Format
                        ' function renders the delivery time in 12-hour form with seconds.
                        If strDeliveryName.Length > 30 Then strDeliveryName = strDeliveryName.Substring(0, 30)
                        sb.Append(rowDeliveries("code").ToString.PadRight(10) & " " & _
                                  strDeliveryName.PadRight(30) & " " & _
                                  Format(rowDeliveries("delivered"), "MM/dd/yyyy hh:mm:ss tt") & " " & _
                                  rowDeliveries("sequence").ToString.PadRight(5) & " " & _
                                  rowDeliveries("destination_type").ToString.PadRight(4) & " " & _
                                  rowDeliveries("sys_id") & vbCrLf)
                    Next
                    sb.Append(vbCrLf)
                End If
            End If
            ' POLYGON DATA
            If m_DT_Ticket_Polygons IsNot Nothing Then
                If m_DT_Ticket_Polygons.Rows.Count > 0 Then
                    sb.Append("Grid             Polygon   Show Add" & vbCrLf)
                    sb.Append("===================================" & vbCrLf)
                    For Each rowPolygon As DataRow In m_DT_Ticket_Polygons.Rows
                        ' The Add column here comes from the polygon row's add_operator field.
                        sb.Append(CStr(rowPolygon("name")).PadRight(16) & " " & rowPolygon("polygon").ToString.PadRight(9) & " " & IIf(CBool(rowPolygon("show")), "Y", "N") & "    " & IIf(CBool(rowPolygon("add_operator")), "Y", "N") & vbCrLf)
                    Next
                    sb.Append(vbCrLf)
                End If
            End If

            ' VERIFY DATA
            If m_DT_Ticket_Verifies IsNot Nothing Then
                If m_DT_Ticket_Verifies.Rows.Count > 0 Then
                    sb.Append("Verified Ticket Rev Type Account" & vbCrLf)
                    sb.Append("==================================================" & vbCrLf)
                    For Each rowVerify As DataRow In m_DT_Ticket_Verifies.Rows
                        ' The type value is evaluated as a Boolean to print Y or N. Date, ticket
                        ' and revision are separated by single spaces with fixed pads of 10 and 3.
                        sb.Append(Format(rowVerify("verified"), "MM/dd/yyyy hh:mm:ss tt") & " " & rowVerify("ticket").ToString.PadRight(10) & " " & rowVerify("revision").ToString.PadRight(3) & " " & IIf(rowVerify("type"), " Y ", " N ") & " " & rowVerify("account") & vbCrLf)
                    Next
                    sb.Append(vbCrLf)
                End If
            End If


            ' RESPONSE DATA
            If m_DT_Ticket_Responses IsNot Nothing Then
                If m_DT_Ticket_Responses.Rows.Count > 0 Then
                    sb.Append("Member        Response   Responded               Scheduled              SysID")
                    sb.Append(vbCrLf)
                    sb.Append("=============================================================================")
                    sb.Append(vbCrLf)
                    Dim strResponse As String
                    For Each rowResponse As DataRow In m_DT_Ticket_Responses.Rows
                        strResponse = CStr(rowResponse("response"))
                        sb.Append(CStr(rowResponse("code")).PadRight(14))
                        sb.Append(strResponse.PadRight(11))
                        sb.Append(CDate(rowResponse("responded")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sb.Append("  ")
                        ' The "MM/dd/yyyy hh:mm:ss tt" text is always 22 characters. A scheduled
                        ' date plus 3 spaces therefore takes 25 characters, the same as the 25
                        ' blanks written for a DBNull date, keeping SysID aligned. The responded
                        ' column is converted without a null check, so it must hold a value.
                        If IsDBNull(rowResponse("scheduled")) = False Then
                            sb.Append(CDate(rowResponse("scheduled")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                            sb.Append("   ")
                        Else
                            sb.Append("                         ")
                        End If
                        sb.Append(CStr(rowResponse("sys_id")))
                        sb.Append(vbCrLf)
                    Next
                    sb.Append(vbCrLf)
                End If
            End If
            ' UPDATE DATA
            If m_DT_Ticket_Updates IsNot Nothing Then
                If m_DT_Ticket_Updates.Rows.Count > 0 Then
                    sb.Append("Updated                   Ticket    ")
                    sb.Append(vbCrLf)
                    sb.Append("=====================================")
                    sb.Append(vbCrLf)
                    For Each rowUpdates As DataRow In m_DT_Ticket_Updates.Rows
                        ' Padding the 22-character timestamp to 25 leaves 3 spaces before the new
                        ' ticket number.
                        sb.Append(CDate(rowUpdates("updated")).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(25))
                        sb.Append(CStr(rowUpdates("new_ticket")))
                        sb.Append(vbCrLf)
                    Next
                    sb.Append(vbCrLf)
                End If
            End If

            ' VERIFIED DATA
            If m_DT_Ticket_Verifies IsNot Nothing Then
                If m_DT_Ticket_Verifies.Rows.Count > 0 Then
                    ' This layout prints the same verify rows as column-aligned fields. The
                    ' timestamp already fills 22 characters, so the padding adds nothing, and
                    ' two-space separators follow each field.
                    sb.Append("Verified                Ticket        Rev  Account")
                    sb.Append(vbCrLf)
                    sb.Append("==========================================================")
                    sb.Append(vbCrLf)
                    For Each rowVerified As DataRow In m_DT_Ticket_Verifies.Rows
                        sb.Append(CDate(rowVerified("verified")).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(22))
                        sb.Append("  ")
                        sb.Append(CStr(rowVerified("ticket")).PadRight(12))
                        sb.Append("  ")
                        sb.Append(CStr(rowVerified("revision")).PadRight(3))
                        sb.Append("  ")
                        sb.Append(CStr(rowVerified("account")))
                        sb.Append(vbCrLf)
                    Next
                    sb.Append(vbCrLf)
                End If
            End If
        End If

        ' The result ends with the last section's blank line. Callers receive CRLF line endings
        ' throughout.
        Return sb.ToString()

    End Function
#End Region

End Class
